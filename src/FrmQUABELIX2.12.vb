Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports Microsoft.SqlServer.Management.Collections
Imports Microsoft.SqlServer.Management.Smo.Broker
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.IO.Ports

Partial Public Class FrmQUABELIX2
    Inherits System.Windows.Forms.Form

    '-------------------------------------------------------------------------------------------------------------
    ' Calculate Round OK
    '-------------------------------------------------------------------------------------------------------------
    Private Sub CmdRound_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRound.Click
        ' The unrounded net must be computed first because Payment is derived from it. When Audit
        ' is checked, MVAT is added.
        If Audit.Checked = False Then : SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
        Else : SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits) : End If
        ' Payment is the signed adjustment that moves the net to the nearest multiple of
        ' Users_ACC_T_Num7. For example, a net of 12.37 with a step of 0.25 gives 12.37 / 0.25 =
        ' 49.48, which rounds to 49, giving 12.25 and a Payment of -0.12. Math.Round rounds exact
        ' halves to the even neighbour.
        Payment = Math.Round(Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text), Users_Digits)
        ' The net is rebuilt from the same inputs plus Payment, so it now lands on the rounding
        ' step.
        If Audit.Checked = False Then : SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
        Else : SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits) : End If
        BBarCode.Focus()
    End Sub
    Private Sub CmdCashDrawer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCashDrawer.Click
        ' "Printer" opens the drawer through the receipt printer. Any other non-empty value is
        ' used as a serial port name, and empty means no drawer.
        If Users_ACC_T_NumDoc1 = "Printer" Then
            Call OpenCashdrawer()
        ElseIf Users_ACC_T_NumDoc1 <> "" Then
            ' Port errors are swallowed, so a missing drawer does not interrupt the sale.
            Try
                Dim Serial As New SerialPort
                Serial.PortName = Users_ACC_T_NumDoc1
                Serial.Open()
                Serial.Write("o")
                Serial.Close()
                Serial.Dispose()
            Catch exp As Exception
            End Try
        End If
        BBarCode.Focus()
    End Sub
    '-------------------------------------------------------------------------------------------------------------
    ' Exit Form
    '-------------------------------------------------------------------------------------------------------------
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        ' With Users_Check(12) the sale is saved without asking. The form closes only if Ok is
        ' still True after S_Save returns.
        If CmdCash.Enabled And Users_Check(12) And NumRec <> 0 Then : Ok = True : Call S_Save(False, True) : If Ok Then : Close() : End If
        ElseIf Users_Check(12) And NumRec = 0 Then : Close()
        ElseIf CmdCash.Enabled And Users_Check(3) Then
            Dim Db_msg As Integer
            ' Yes saves and then closes, No closes without saving, and Cancel keeps the form open.
            Db_msg = MsgBox(LMessage(17), vbQuestion + MsgBoxStyle.YesNoCancel, STitle)
            If Db_msg = vbCancel Then : Exit Sub
            Else : Ok = True : Me.Cursor = Cursors.WaitCursor
                If Db_msg = vbYes Then : Call S_Save(False, True) : End If
                Me.Cursor = Cursors.Default : If Ok Then : Close() : End If
            End If
        Else : Close() : End If
    End Sub
    Public Sub ButtonHandler(ByVal sender As Button, ByVal e As System.EventArgs)
        ' Buttons are told apart by Name, not by instance.
        If sender.Name = "btn_Main_Group" Then
            Dim Buttons As Button
            For Each Buttons In Panel2.Controls
                ' Every control in the panel must be a Button whose Tag holds its normal colour.
                ' The loop restores all of them before one is highlighted.
                Buttons.BackColor = Buttons.Tag
            Next
            sender.BackColor = Color.Cyan : Read_Groups(sender.Text) : GroupBox4.Text = " " & sender.Text & " "
        ElseIf sender.Name = "btn_Return" Then
            Dim Buttons As Button
            For Each Buttons In Panel2.Controls
                Buttons.BackColor = Buttons.Tag
            Next
            sender.BackColor = Color.Cyan : Read_Main_Groups() : GroupBox4.Text = " الأصناف "
        ElseIf sender.Name = "btn_Group" Then
            Dim Buttons As Button
            For Each Buttons In Panel2.Controls
                Buttons.BackColor = Buttons.Tag
            Next
            sender.BackColor = Color.Cyan : Read_Items(sender.Text) : GroupBox4.Text = " " & sender.Text & " "
        ElseIf sender.Name = "btn_Item" And New_Edit(18) Then : Dim Buttons As Button
            For Each Buttons In Panel1.Controls
                Buttons.BackColor = Buttons.Tag
            Next
            sender.BackColor = Color.Yellow
            ' The item button's TabIndex carries the Stock_A Number.
            Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & sender.TabIndex, "Stock_A", DS)
            ' Is_Scale is cleared so leftover scale data does not change the quantity of a picked
            ' item.
            Is_Scale = False : Add_To_DG1() : DS.Clear()
        End If
    End Sub
    Private Sub FrmQUABELIX2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F9 and F12 press their buttons through focus plus Enter, so each button's own enabled
        ' checks and handler apply.
        If e.KeyCode = Keys.F10 And CmdCash.Enabled Then : CmdCashs()
        ElseIf e.Alt And e.KeyCode = Keys.Z And CmdDraftSave.Enabled Then : CmdDraftSaves()
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled Then : CmdNew.Focus() : SendKeys.Send("{Enter}")
        ElseIf e.Alt And e.KeyCode = Keys.C And CmdPrint1.Enabled Then
            Dim PD As New System.Drawing.Printing.PrintDocument : tColor = 0 : tMensure = 0
            PD.PrinterSettings.PrinterName = Users_Text01
            AddHandler PD.PrintPage, AddressOf PrintPageHandler2 : PD.Print()
            RemoveHandler PD.PrintPage, AddressOf PrintPageHandler2
            BBarCode.Focus()
        ElseIf e.Alt And e.KeyCode = Keys.S And CmdRound.Enabled And CmdRound.Visible Then
            If Audit.Checked = False Then : SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else : SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits) : End If
            Payment = Math.Round(Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text), Users_Digits)
            If Audit.Checked = False Then : SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else : SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits) : End If
            BBarCode.Focus()
        ElseIf e.Alt And e.KeyCode = Keys.X Then
            If Users_ACC_T_NumDoc1 = "Printer" Then
                Call OpenCashdrawer()
            ElseIf Users_ACC_T_NumDoc1 <> "" Then
                Try
                    Dim Serial As New SerialPort
                    Serial.PortName = Users_ACC_T_NumDoc1
                    Serial.Open() : Serial.Write("o") : Serial.Close() : Serial.Dispose()
                Catch exp As Exception
                End Try
            End If
            BBarCode.Focus()
        ElseIf e.Alt And e.KeyCode = Keys.D Then : Dim Db_msg As Integer
            If CmdCash.Enabled And Users_Check(12) And NumRec <> 0 Then : Ok = True : Call S_Save(False, True) : If Ok Then : Close() : End If
            ElseIf Users_Check(12) And NumRec = 0 Then : Close()
            ElseIf CmdCash.Enabled And Users_Check(3) Then
                Db_msg = MsgBox(LMessage(17), vbQuestion + MsgBoxStyle.YesNoCancel, STitle)
                If Db_msg = vbCancel Then : Exit Sub
                Else : Ok = True : Me.Cursor = Cursors.WaitCursor
                    If Db_msg = vbYes Then : Call S_Save(False, True) : End If
                    Me.Cursor = Cursors.Default : If Ok Then : Close() : End If
                End If
            Else : Close() : End If
            BBarCode.Focus()
        ElseIf e.KeyCode = Keys.F11 And SFind <> "" Then
            ' Find-next begins one column to the right of the current cell. Hidden columns are
            ' skipped, and the search stops at the last row without wrapping to the top.
            Dim col As Integer = DG1.CurrentCell.ColumnIndex + 1
            For row As Integer = DG1.CurrentRow.Index To DG1.RowCount - 1
                For col = col To DG1.ColumnCount - 1
                    If Not DG1.Columns(col).Visible Then Continue For
                    ' InStr returns a position, and any nonzero value converts to True.
                    Ok = InStr(DG1.Rows(row).Cells(col).FormattedValue, SFind)
                    If Ok Then
                        DG1.Rows(row).Cells(col).Selected = True : DG1.Focus() : Exit Sub
                    End If
                Next
                ' Rows after the first are searched from column 0.
                col = 0
            Next
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus() : SendKeys.Send("{Enter}")
        End If
    End Sub

    Private Sub FrmQUABELIX2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' While dano is False, edits to SolH, SolOther and MVAT do not trigger SumNumbers.
        dano = False : NumRec = T_NumRec : Read_Text(SalesMan, "Stock_F", "SalesMan") : SFind = ""
        Auto_Size() : Fill_Card()
    End Sub
    Private Sub FrmQUABELIX2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Close_Pole()
        ' The second screen is reset only when the pole setting is 1 and more than one screen is
        ' attached.
        If Users_ACC_T_Pole = 1 And System.Windows.Forms.Screen.AllScreens.Length > 1 Then : Second_Screen.Set_Size(0)
        End If
    End Sub
    Private Sub Audit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.CheckedChanged
        Call SumNumbers()
    End Sub
    Private Sub SolH_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolH.TextChanged, SolOther.TextChanged, MVAT.TextChanged
        If dano Then : Call SumNumbers() : End If
    End Sub
    Private Sub Add_To_DG1()
        ' Any error moves on to the next statement, so later steps still run after a failed one.
        On Error Resume Next
        With DG1
            ' A row must exist so that CurrentRow is not Nothing below.
            If .RowCount = 0 Then : .Rows.Insert(0) : End If
            If DS.Tables("Stock_A").Rows.Count > 0 Then : .Focus()
                ' i starts at the current row. The loop then moves it to the last row that has a
                ' code, so new lines go after the last filled row.
                i = .CurrentRow.Index : Ok = False
                If Not Is_Scale Then
                    For k As Integer = 0 To .RowCount - 1
                        If .Item(2, k).Value <> "" Then : i = k : End If
                        ' A scanned item is merged into an existing line only when the code
                        ' matches, column 5 is neither "P" nor "PP", and column 15 is empty. Scale
                        ' barcodes never merge, so each weighed pack gets its own line.
                        If .Item(5, k).Value <> "P" And .Item(5, k).Value <> "PP" And .Item(2, k).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString And .Item(15, k).Value = "" Then : j = k : Ok = True : Exit For : End If
                    Next
                End If
                If Ok = True Then
                    If CheckBox1.Checked Then
                        ' When CheckBox1 is checked, quantities are counted down and new lines
                        ' start at -1 instead of 1.
                        .Item(8, j).Value = Val(.Item(8, j).Value) - 1
                    Else
                        .Item(8, j).Value = Val(.Item(8, j).Value) + 1
                    End If
                    ' Sum_Qty runs on the merged row j. The current cell is then returned to row
                    ' i, and i is left pointing at j.
                    .CurrentCell = .Rows(j).Cells(8) : Sum_Qty(.CurrentCell.ColumnIndex, .CurrentRow.Index) : .CurrentCell = .Rows(i).Cells(8) : i = j
                Else
                    ' A new row is inserted only when row i already holds a code. Otherwise the
                    ' empty row is reused.
                    If .Item(2, i).Value <> "" Then : i = i + 1 : .Rows.Insert(i) : End If
                    .CurrentCell = .Rows(i).Cells(8) : If .Item(0, i).Value = "" Then : .Item(0, i).Value = Users_Stock : End If
                    .Item(1, i).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    .Item(2, i).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                    .Item(3, i).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    .Item(4, i).Value = DS.Tables("Stock_A").Rows(0)("Source").ToString
                    ' The DefType text is converted to Boolean and selects Type1 over Type2. Text
                    ' that is not a Boolean or a number raises an error, which On Error Resume
                    ' Next skips.
                    If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                        .Item(9, i).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                    Else : .Item(9, i).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                    End If
                    .Item(6, i).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                    .Item(7, i).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                    .Item(10, i).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString : .Item(11, i).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                    .Item(12, i).Value = Get_UPrice(.Item(2, i).Value, SCode, .Item(9, i).Value, TSale.Text, SolM, SMoney, True)
                    .Item(17, i).Value = CBool(DS.Tables("Stock_A").Rows(0)("Gather").ToString) : .Item(18, i).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                    .Item(19, i).Value = DS.Tables("Stock_A").Rows(0)("GNum").ToString
                    If CheckBox1.Checked Then
                        .Item(8, i).Value = -1
                    Else
                        .Item(8, i).Value = 1
                    End If
                    ' With no price in the barcode, the quantity is the sign times BarCode_Kg. If
                    ' the item has no unit price, the barcode price becomes the price and the
                    ' quantity stays at the sign. Otherwise the quantity is the barcode price over
                    ' the unit price, to 3 places: for example, 7.50 / 3.00 gives 2.5.
                    If Is_Scale Then
                        If Val(BarCode_Price) = 0 Then
                            .Item(8, i).Value = Val(.Item(8, i).Value) * Val(BarCode_Kg)
                        Else
                            If Val(.Item(12, i).Value) = 0 Then
                                .Item(12, i).Value = Val(BarCode_Price) : .Item(13, i).Value = Val(BarCode_Price)
                            Else
                                .Item(8, i).Value = Val(.Item(8, i).Value) * Math.Round(Val(BarCode_Price) / Val(.Item(12, i).Value), 3)
                            End If
                        End If
                    End If
                    Sum_Qty(.CurrentCell.ColumnIndex, .CurrentRow.Index)
                End If
            End If
            BBarCode.Focus()
        End With
    End Sub
    Private Sub BBarCode_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BBarCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And BBarCode.Text <> "" Then
            ' Add_To_DG1 reads Is_Scale, BarCode_Kg and BarCode_Price after this call.
            BBarCode.Text = Check_Scale_BarCode(BBarCode.Text)
            ' A quote is doubled to keep it inside the SQL literal. One text is matched against
            ' both serials, the code and both names, and Add_To_DG1 uses only the first matching
            ' row.
            Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Serial1] = '" & Replace(BBarCode.Text, "'", "''") & "' Or [Serial2] = '" & Replace(BBarCode.Text, "'", "''") & "' Or [Code] = '" & Replace(BBarCode.Text, "'", "''") & "' Or [NameA] = '" & Replace(BBarCode.Text, "'", "''") & "' Or [NameE] = '" & Replace(BBarCode.Text, "'", "''") & "'", "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count > 0 Then : Add_To_DG1()
            Else : My.Computer.Audio.Play(Application.StartupPath & "\Beep.Wav", AudioPlayMode.Background) : End If
            ' The DataSet and the box are cleared whether or not a match was found, so the next
            ' scan starts empty.
            DS.Clear() : BBarCode.Text = "" : BBarCode.Focus()
        End If
    End Sub
    Private Sub NumInv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SDate.KeyDown, NumInv.KeyDown, Customer.KeyDown, SName.KeyDown, SalesMan.KeyDown, SolH.KeyDown, SolOther.KeyDown, MVAT.KeyDown
        ' Enter acts as Tab in these fields.
        If e.KeyCode = Keys.Enter Then : SendKeys.Send("{TAB}") : End If
    End Sub
    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                ' The edit is written back to the cell it came from before the grid moves.
                PSetCellValue(LastCol, LastRow) : DG1.Focus()
                If LastCol < DG1.ColumnCount - 1 Then
                    i = DG1.CurrentCell.ColumnIndex
                    ' Enter moves to the next visible column.
                    While i < DG1.ColumnCount - 1
                        i = i + 1
                        If DG1.Columns(i).Visible Then : DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i) : Exit While : End If
                    End While
                    ' Reaching the last column moves to column 3 of the next row. That row
                    ' inherits column 0 when its own value is blank.
                    If i = DG1.ColumnCount - 1 Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value : DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then : DG1.Item(0, DG1.CurrentRow.Index).Value = gStr : End If
                    End If
                Else
                    ' On the last row, Enter does not move.
                    If DG1.CurrentRow.Index + 1 <> DG1.RowCount Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value : DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then : DG1.Item(0, DG1.CurrentRow.Index).Value = gStr : End If
                    End If
                End If
            ' Escape hides the editor without writing its text back.
            Case Keys.Escape : bDoNotEdit = False : Text1.Visible = False : DG1.Focus()
            ' Up and Down commit the edit first, then pass the key on to the grid.
            Case Keys.Up : PSetCellValue(LastCol, LastRow) : DG1.Focus() : SendKeys.Send("{Up}")
            Case Keys.Down : PSetCellValue(LastCol, LastRow) : DG1.Focus() : SendKeys.Send("{Down}")
        End Select
    End Sub

End Class
