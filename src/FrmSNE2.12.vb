Partial Public Class FrmSNE2
    Inherits System.Windows.Forms.Form

    Private Sub CmdRound_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRound.Click
        If Audit.Checked = False Then
            ' The net is first rebuilt without Payment, so the adjustment comes from the unrounded
            ' amount. Pressing round again gives the same result rather than adding to it.
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
        Else
            ' When Audit is checked, MVAT is added to the net; when unchecked, it is left out.
            SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
        End If

        ' Rounds the net to the nearest multiple of Users_ACC_T_Num7 and keeps the difference as
        ' the adjustment. For example, a net of 12.37 with a step of 0.25 gives 12.37 / 0.25 =
        ' 49.48, which rounds to 49, so the net becomes 12.25 and Payment is -0.12. Math.Round
        ' sends exact halves to the even multiple.
        Payment = Math.Round((Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text)), Users_Digits)

        If Audit.Checked = False Then
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
        End If
        BBarCode.Focus()
    End Sub

    Private Sub CmdCashDrawer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCashDrawer.Click
        ' "Printer" opens the drawer through the printer. Any other non-empty value is used as a
        ' serial port name, and an empty value opens nothing.
        If Users_ACC_T_NumDoc1 = "Printer" Then
            OpenCashdrawer()
        ElseIf Users_ACC_T_NumDoc1 <> "" Then
            ' Serial errors are ignored, so the focus still returns to the barcode box.
            Try
                Dim sp As New System.IO.Ports.SerialPort
                sp.PortName = Users_ACC_T_NumDoc1
                sp.Open()
                sp.Write("o")
                sp.Close()
                sp.Dispose()
            Catch ex As Exception
            End Try
        End If
        BBarCode.Focus()
    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim Mg As Integer
        ' With Users_Check(12), the sale is saved without asking when there are records, and an
        ' empty sale just closes. Otherwise, Users_Check(3) asks Yes/No/Cancel: Yes saves, No
        ' closes without saving, and Cancel stays.
        If CmdCash.Enabled = True And Users_Check(12) = True And NumRec <> 0 Then
            ' Ok is set True here, and the form closes only if it is still True after S_Save.
            Ok = True
            S_Save(False, True)
            If Ok = True Then
                Me.Close()
            End If
        ElseIf Users_Check(12) = True And NumRec = 0 Then
            Me.Close()
        ElseIf CmdCash.Enabled = True And Users_Check(3) = True Then
            Mg = MsgBox(LMessage(17), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle)
            If Mg = MsgBoxResult.Cancel Then
                Exit Sub
            Else
                Ok = True
                Me.Cursor = Cursors.WaitCursor
                If Mg = MsgBoxResult.Yes Then S_Save(False, True)
                Me.Cursor = Cursors.Default
                If Ok = True Then
                    Me.Close()
                End If
            End If
        Else
            Me.Close()
        End If
    End Sub

    Sub ButtonHandler(ByVal sender As Button, ByVal e As System.EventArgs)
        Dim xButton As Button, cDefaultColor As Color
        If sender.Name = "btn_Main_Group" Then
            ' Each button keeps its normal colour in Tag, and this restores it before the pressed
            ' one is highlighted.
            For Each xButton In Panel2.Controls
                xButton.BackColor = xButton.Tag
            Next
            sender.BackColor = Color.Cyan
            Read_Groups(sender.Text)
            GroupBox4.Text = " " & sender.Text & " "
        ElseIf sender.Name = "btn_Return" Then
            For Each xButton In Panel2.Controls
                xButton.BackColor = xButton.Tag
            Next
            sender.BackColor = Color.Cyan
            Read_Main_Groups()
            GroupBox4.Text = " Products "
        ElseIf sender.Name = "btn_Group" Then
            For Each xButton In Panel2.Controls
                xButton.BackColor = xButton.Tag
            Next
            sender.BackColor = Color.Cyan
            Read_Items(sender.Text)
            GroupBox4.Text = " " & sender.Text & " "
        ElseIf sender.Name = "btn_Item" And New_Edit(18) = True Then
            For Each xButton In Panel1.Controls
                xButton.BackColor = xButton.Tag
            Next
            sender.BackColor = Color.Yellow

            ' The item button's TabIndex carries the product Number. It is an Integer, so it is
            ' concatenated without quotes.
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & sender.TabIndex, "Stock_A", DS)
            ' Cleared so the added product can merge with an existing line.
            Is_Scale = False
            Add_To_DG1()
            DS.Clear()
        End If
    End Sub

    Private Sub FrmSNE2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim sp As System.IO.Ports.SerialPort
        Dim Mg As Integer
        Dim iCol, iRow, Col, Row As Integer

        If e.KeyCode = Keys.F10 And CmdCash.Enabled = True Then
            CmdCashs()
        ElseIf e.Alt And e.KeyCode = Keys.Z And CmdDraftSave.Enabled = True Then
            CmdDraftSaves()
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled = True Then
            CmdNew.Focus()
            ' Sending Enter to the focused button runs its click.
            SendKeys.Send("{Enter}")
        ElseIf e.Alt And e.KeyCode = Keys.C And CmdPrint1.Enabled = True Then
            Dim SaveDoc As New Printing.PrintDocument
            tColor = "0"
            tMensure = "0"
            SaveDoc.PrinterSettings.PrinterName = Users_Text01
            AddHandler SaveDoc.PrintPage, AddressOf PrintPageHandler2
            SaveDoc.Print()
            RemoveHandler SaveDoc.PrintPage, AddressOf PrintPageHandler2
            BBarCode.Focus()
        ElseIf e.Alt And e.KeyCode = Keys.S And CmdRound.Enabled = True And CmdRound.Visible = True Then
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If

            Payment = Math.Round((Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text)), Users_Digits)

            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
            BBarCode.Focus()
        ElseIf e.Alt And e.KeyCode = Keys.X Then
            If Users_ACC_T_NumDoc1 = "Printer" Then
                OpenCashdrawer()
            ElseIf Users_ACC_T_NumDoc1 <> "" Then
                Try
                    sp = New System.IO.Ports.SerialPort
                    sp.PortName = Users_ACC_T_NumDoc1
                    sp.Open()
                    sp.Write("o")
                    sp.Close()
                    sp.Dispose()
                Catch ex As Exception
                End Try
            End If
            BBarCode.Focus()

        ElseIf e.Alt And e.KeyCode = Keys.D Then
            ' Same close rules as CmdExit_Click.
            If CmdCash.Enabled = True And Users_Check(12) = True And NumRec <> 0 Then
                Ok = True
                S_Save(False, True)
                If Ok = True Then
                    Me.Close()
                End If
            ElseIf Users_Check(12) = True And NumRec = 0 Then
                Me.Close()
            ElseIf CmdCash.Enabled = True And Users_Check(3) = True Then
                Mg = MsgBox(LMessage(17), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle)
                If Mg = MsgBoxResult.Cancel Then
                    Exit Sub
                Else
                    Ok = True
                    Me.Cursor = Cursors.WaitCursor
                    If Mg = MsgBoxResult.Yes Then S_Save(False, True)
                    Me.Cursor = Cursors.Default
                    If Ok = True Then
                        Me.Close()
                    End If
                End If
            Else
                Me.Close()
            End If
            BBarCode.Focus()

        ElseIf e.KeyCode = Keys.F11 And SFind <> "" Then
            ' Searches forward from the cell right of the current one, skipping hidden columns.
            ' Later rows start from column 0, and the search does not wrap back to the top.
            iCol = DG1.CurrentCell.ColumnIndex + 1
            iRow = DG1.CurrentRow.Index
            For Row = iRow To DG1.RowCount - 1
                For Col = iCol To DG1.ColumnCount - 1
                    If Not DG1.Columns(Col).Visible Then Continue For
                    Ok = (InStr(DG1.Rows(Row).Cells(Col).FormattedValue, SFind) <> 0)
                    If Ok = True Then
                        DG1.Rows(Row).Cells(Col).Selected = True
                        DG1.Focus()
                        Exit Sub
                    End If
                Next
                iCol = 0
            Next
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub

    Private Sub FrmSNE2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' While dano is False, edits to SolH, MVAT and SolOther do not trigger SumNumbers, so
        ' filling the form does not recalculate.
        dano = False

        NumRec = T_NumRec
        Read_Text(SalesMan, "Stock_F", "SalesMan")
        SFind = ""
        Auto_Size()

        Fill_Card()
    End Sub

    Private Sub FrmSNE2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Close_Pole()

        ' Resets the second screen only when the pole setting is 1 and a second monitor exists.
        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
            Second_Screen.Set_Size(0)
        End If
    End Sub

    Private Sub Audit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.CheckedChanged
        SumNumbers()
    End Sub

    Private Sub SolH_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolH.TextChanged, MVAT.TextChanged, SolOther.TextChanged
        If dano = True Then SumNumbers()
    End Sub

    Private Sub Add_To_DG1()
        ' Any failing step in this routine is skipped silently and the rest still runs.
        On Error Resume Next
        Dim k As Integer, xDataGrid As DataGridView

        xDataGrid = DG1
        ' Makes sure a row exists before CurrentRow is read below.
        If xDataGrid.RowCount = 0 Then xDataGrid.Rows.Insert(0)

        If DS.Tables("Stock_A").Rows.Count > 0 Then
            xDataGrid.Focus()
            i = xDataGrid.CurrentRow.Index
            Ok = False
            If Is_Scale = False Then
                For k = 0 To xDataGrid.RowCount - 1
                    ' i ends on the last row that holds a code, so a new product is inserted after
                    ' the last filled line.
                    If xDataGrid.Item(2, k).Value <> "" Then i = k
                    ' A scan adds to an existing line only if the code matches, column 5 is not
                    ' "P" or "PP", and column 15 is empty. Scale items skip this search and always
                    ' get their own line.
                    If xDataGrid.Item(5, k).Value <> "P" And xDataGrid.Item(5, k).Value <> "PP" And xDataGrid.Item(2, k).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString And xDataGrid.Item(15, k).Value = "" Then
                        j = k
                        Ok = True
                        Exit For
                    End If
                Next k
            End If
            If Ok = True Then
                If CheckBox1.Checked = True Then
                    xDataGrid.Item(8, j).Value = Val(xDataGrid.Item(8, j).Value) - 1
                Else
                    xDataGrid.Item(8, j).Value = Val(xDataGrid.Item(8, j).Value) + 1
                End If
                ' Moves to the merged row so Sum_Qty recalculates that row, then returns the
                ' cursor.
                xDataGrid.CurrentCell = xDataGrid.Rows(j).Cells(8)
                Sum_Qty(xDataGrid.CurrentCell.ColumnIndex, xDataGrid.CurrentRow.Index)
                xDataGrid.CurrentCell = xDataGrid.Rows(i).Cells(8)
                i = j
            Else
                ' An empty current row is reused. A filled one gets a new row inserted after it.
                If xDataGrid.Item(2, i).Value <> "" Then
                    i = i + 1
                    xDataGrid.Rows.Insert(i)
                End If
                xDataGrid.CurrentCell = xDataGrid.Rows(i).Cells(8)
                ' An existing value in column 0 is kept, and only an empty one gets Users_Stock.
                If xDataGrid.Item(0, i).Value = "" Then xDataGrid.Item(0, i).Value = Users_Stock
                xDataGrid.Item(1, i).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                xDataGrid.Item(2, i).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                xDataGrid.Item(3, i).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                xDataGrid.Item(4, i).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                ' DefType text is converted to Boolean, choosing Type1 when true and Type2
                ' otherwise.
                If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                    xDataGrid.Item(9, i).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                Else
                    xDataGrid.Item(9, i).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                End If
                xDataGrid.Item(6, i).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                xDataGrid.Item(7, i).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                xDataGrid.Item(10, i).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                xDataGrid.Item(11, i).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                xDataGrid.Item(12, i).Value = Get_UPrice(xDataGrid.Item(2, i).Value, SCode, xDataGrid.Item(9, i).Value, TSale.Text, SolM, SMoney, True)
                xDataGrid.Item(17, i).Value = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)
                xDataGrid.Item(18, i).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                xDataGrid.Item(19, i).Value = DS.Tables("Stock_A").Rows(0).Item("GNum").ToString
                ' When CheckBox1 is checked, lines go in with negative quantities, and the merge
                ' above subtracts one instead of adding one.
                If CheckBox1.Checked = True Then
                    xDataGrid.Item(8, i).Value = -1
                Else
                    xDataGrid.Item(8, i).Value = 1
                End If
                ' For weighed barcodes with no price, the quantity is multiplied by the weight. If
                ' a price is present and the product has no unit price, the barcode price becomes
                ' the price. Otherwise the quantity is price / unit price to 3 decimals, e.g. 7.50
                ' / 3.00 = 2.5.
                If Is_Scale = True Then
                    If Val(BarCode_Price) = 0 Then
                        xDataGrid.Item(8, i).Value = Val(xDataGrid.Item(8, i).Value) * Val(BarCode_Kg)
                    Else
                        If Val(xDataGrid.Item(12, i).Value) = 0 Then
                            xDataGrid.Item(12, i).Value = Val(BarCode_Price)
                            xDataGrid.Item(13, i).Value = Val(BarCode_Price)
                        Else
                            xDataGrid.Item(8, i).Value = Val(xDataGrid.Item(8, i).Value) * Math.Round(Val(BarCode_Price) / Val(xDataGrid.Item(12, i).Value), 3)
                        End If
                    End If
                End If
                Sum_Qty(xDataGrid.CurrentCell.ColumnIndex, xDataGrid.CurrentRow.Index)
            End If
        End If
        BBarCode.Focus()
        xDataGrid = Nothing
    End Sub

    Private Sub BBarCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BBarCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And BBarCode.Text <> "" Then
            BBarCode.Text = Check_Scale_BarCode(BBarCode.Text)
            ' Single quotes are doubled because the text goes into quoted SQL literals.
            Dim sBarCode As String = Replace(BBarCode.Text, "'", "''")

            ' One entry is matched against both serials, the code, and both names. Only the first
            ' returned row is used.
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Serial1] = '" & sBarCode & "' Or [Serial2] = '" & sBarCode & "' Or [Code] = '" & sBarCode & "' Or [NameA] = '" & sBarCode & "' Or [NameE] = '" & sBarCode & "'", "Stock_A", DS)

            If DS.Tables("Stock_A").Rows.Count > 0 Then
                Add_To_DG1()
            Else
                ' When nothing matches, the beep from the application folder is played and the
                ' grid is left unchanged.
                My.Computer.Audio.Play(Application.StartupPath & "\Beep.Wav", AudioPlayMode.Background)
            End If
            ' Cleared so this lookup's rows do not carry over to the next scan or button.
            DS.Clear()
            BBarCode.Text = ""
            BBarCode.Focus()
        End If
    End Sub

    Private Sub NumInv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SDate.KeyDown, NumInv.KeyDown, Customer.KeyDown, SName.KeyDown, SalesMan.KeyDown, SolH.KeyDown, MVAT.KeyDown, SolOther.KeyDown
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub

    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                ' Writes the editor's text to the cell it was opened over, not the current cell.
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                If LastCol < DG1.ColumnCount - 1 Then
                    i = DG1.CurrentCell.ColumnIndex
                    Do While i < DG1.ColumnCount - 1
                        i = i + 1
                        If DG1.Columns(i).Visible = True Then
                            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                            Exit Do
                        End If
                    Loop

                    ' After the last visible column, the cursor moves to column 3 of the next row
                    ' and copies column 0 into it if empty.
                    If i = DG1.ColumnCount - 1 Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                Else
                    ' On the last row, Enter commits without moving down.
                    If DG1.CurrentRow.Index + 1 <> DG1.RowCount Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                End If
            Case Keys.Escape
                ' Escape hides the editor without writing its text back.
                bDoNotEdit = False
                Text1.Visible = False
                DG1.Focus()
            Case Keys.Up
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                SendKeys.Send("{Up}")
            Case Keys.Down
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                SendKeys.Send("{Down}")
        End Select
    End Sub
End Class
