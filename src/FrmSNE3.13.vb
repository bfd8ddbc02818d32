Partial Public Class FrmSNE3
    Inherits System.Windows.Forms.Form

#Region "Add_To_DG1"
    ''' <summary>
    ''' Adds the first row of DS.Tables("Stock_A") to the invoice, or raises the quantity of a line
    ''' already holding that code. Only row 0 is read, so when a lookup matches several stock rows
    ''' the others are ignored.
    ''' </summary>
    Private Sub Add_To_DG1()
        ' Any failing step is skipped and the rest still runs, so a bad cell value can leave a
        ' line partly filled instead of raising an error.
        On Error Resume Next
        Dim dg As DataGridView, K As Integer
        dg = DG1
        ' An empty grid gets one blank row so that CurrentRow exists for the index reads below.
        If dg.RowCount = 0 Then dg.Rows.Insert(0)
        If DS.Tables("Stock_A").Rows.Count > 0 Then
            dg.Focus()
            i = dg.CurrentRow.Index
            Ok = False
            '***********************************
            If Not Is_Scale Then
                ' Scale labels never merge into an existing line; each weighed label gets a row of
                ' its own. The loop also moves i to the last row that has a code, so a new line
                ' goes after it.
                For K = 0 To dg.RowCount - 1
                    If dg.Item(2, K).Value <> "" Then i = K
                    ' A line is merged only when its code matches, column 5 is neither "P" nor
                    ' "PP", and column 15 is empty.
                    If dg.Item(5, K).Value <> "P" And dg.Item(5, K).Value <> "PP" _
                        And dg.Item(2, K).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString And dg.Item(15, K).Value = "" Then
                        j = K : Ok = True : Exit For
                    End If
                Next
            End If
            '*******************************
            If Ok = True Then
                ' While CheckBox1 is ticked, each scan takes one off the quantity instead of
                ' adding one.
                If CheckBox1.Checked = True Then
                    dg.Item(8, j).Value = Val(dg.Item(8, j).Value) - 1
                Else
                    dg.Item(8, j).Value = Val(dg.Item(8, j).Value) + 1
                End If
                ' Sum_Qty works on the current row, so the cursor is moved to the matched row
                ' first and then moved back to row i.
                dg.CurrentCell = dg.Rows(j).Cells(8)
                Sum_Qty(dg.CurrentCell.ColumnIndex, dg.CurrentRow.Index)
                dg.CurrentCell = dg.Rows(i).Cells(8)
                i = j
            Else
                ' A row that already has a code is kept, and the item goes into a new row below
                ' it. A blank row is reused.
                If dg.Item(2, i).Value <> "" Then
                    i = i + 1 : dg.Rows.Insert(i)
                End If
                dg.CurrentCell = dg.Rows(i).Cells(8)
                ' Column 0 keeps any value already there and otherwise gets Users_Stock.
                If dg.Item(0, i).Value = "" Then dg.Item(0, i).Value = Users_Stock
                dg.Item(1, i).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                dg.Item(2, i).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                dg.Item(3, i).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                dg.Item(4, i).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                    dg.Item(9, i).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                Else
                    dg.Item(9, i).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                End If
                dg.Item(6, i).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                dg.Item(7, i).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                dg.Item(10, i).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                dg.Item(11, i).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                ' The price lookup reads column 9, so the type must be set above before this line
                ' runs.
                dg.Item(12, i).Value = Get_UPrice(dg.Item(2, i).Value, SCode, dg.Item(9, i).Value, TSale.Text, SolM, SMoney, True)
                dg.Item(17, i).Value = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)
                dg.Item(18, i).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                dg.Item(19, i).Value = DS.Tables("Stock_A").Rows(0).Item("GNum").ToString
                If CheckBox1.Checked = True Then
                    dg.Item(8, i).Value = -1
                Else
                    dg.Item(8, i).Value = 1
                End If
                If Is_Scale Then
                    ' With no price on the label, the weight scales the quantity, e.g. -1 x 0.750
                    ' gives -0.75.
                    If Val(BarCode_Price) = 0 Then
                        dg.Item(8, i).Value = Val(dg.Item(8, i).Value) * Val(BarCode_Kg)
                    Else
                        ' An item with no unit price takes the label price in columns 12 and 13,
                        ' and its quantity stays at +/-1.
                        If Val(dg.Item(12, i).Value) = 0 Then
                            dg.Item(12, i).Value = Val(BarCode_Price)
                            dg.Item(13, i).Value = Val(BarCode_Price)
                        Else
                            ' Otherwise the quantity is label price / unit price rounded to 3
                            ' places, e.g. 7.50 / 2.50 = 3.000 and 10 / 3 = 3.333.
                            dg.Item(8, i).Value = Val(dg.Item(8, i).Value) * Math.Round((Val(BarCode_Price) / Val(dg.Item(12, i).Value)), 3)
                        End If
                    End If
                End If
                Sum_Qty(dg.CurrentCell.ColumnIndex, dg.CurrentRow.Index)
            End If
        End If
        ' Focus goes back to the barcode box so the next scan can follow at once.
        BBarCode.Focus()
        dg = Nothing

    End Sub
#End Region
#Region "BBarCode_KeyDown"
    Private Sub BBarCode_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles BBarCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And BBarCode.Text <> "" Then
            BBarCode.Text = Check_Scale_BarCode(BBarCode.Text)
            ' Single quotes are doubled because the text is joined into SQL string literals.
            Dim sKey As String = Replace(BBarCode.Text, "'", "''")
            ' One key is matched against both serials, the code and both names.
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Serial1] = '" & sKey _
                      & "' Or [Serial2] = '" & sKey _
                      & "' Or [Code] = '" & sKey _
                      & "' Or [NameA] = '" & sKey _
                      & "' Or [NameE] = '" & sKey & "'", "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                Add_To_DG1()
            Else
                ' When nothing matches, Beep.Wav is played from the program folder without
                ' blocking input.
                My.Computer.Audio.Play(Application.StartupPath & "\Beep.Wav", AudioPlayMode.Background)
            End If
            ' This empties every table in DS, not only Stock_A.
            DS.Clear()
            BBarCode.Text = ""
            BBarCode.Focus()
        End If
    End Sub
#End Region
#Region "NumInv_KeyDown"
    Private Sub NumInv_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles SDate.KeyDown, SalesMan.KeyDown, SolOther.KeyDown, Customer.KeyDown, SName.KeyDown, SolH.KeyDown, MVAT.KeyDown, NumInv.KeyDown
        ' Enter acts as Tab in these header fields.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub
#End Region
#Region "Text1_KeyDown"
    ''' <summary>
    ''' Text1 is the overlay editor for a grid cell. Up, Down and Return write its value back
    ''' through PSetCellValue, while Escape hides it without writing.
    ''' </summary>
    Private Sub Text1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Down
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                SendKeys.Send("{Down}")
            Case Keys.Up
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                SendKeys.Send("{Up}")
            Case Keys.Escape
                bDoNotEdit = False
                Text1.Visible = False
                DG1.Focus()
            Case Keys.Return
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                ' This Return navigation is repeated in ACombo1_KeyDown and DG1_KeyDown, so any
                ' change must be made in all three places. It moves to the next visible column.
                ' Once i reaches the last column, visible or not, it jumps to column 3 of the next
                ' row.
                If LastCol < (DG1.ColumnCount - 1) Then
                    i = DG1.CurrentCell.ColumnIndex
                    Do While i < (DG1.ColumnCount - 1)
                        i = i + 1
                        If DG1.Columns(i).Visible = True Then
                            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                            Exit Do
                        End If
                    Loop
                    If i = (DG1.ColumnCount - 1) Then
                        ' Column 0 of the previous row is carried down into the next row when that
                        ' cell is blank.
                        gStr = DG1.Item(0, (DG1.CurrentRow.Index)).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, (DG1.CurrentRow.Index)).Value = "" Then DG1.Item(0, (DG1.CurrentRow.Index)).Value = gStr
                    End If
                Else
                    ' At the last column, the cursor moves down only when another row exists.
                    If DG1.CurrentRow.Index + 1 <> DG1.RowCount Then
                        gStr = DG1.Item(0, (DG1.CurrentRow.Index)).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, (DG1.CurrentRow.Index)).Value = "" Then DG1.Item(0, (DG1.CurrentRow.Index)).Value = gStr
                    End If
                End If
        End Select
    End Sub
#End Region
#Region "ACombo1_KeyDown"
    ''' <summary>
    ''' ACombo1 is the drop-down editor for column 15. Return writes its value back and Escape hides
    ''' it without writing.
    ''' </summary>
    Private Sub ACombo1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Return
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                If LastCol < (DG1.ColumnCount - 1) Then
                    i = DG1.CurrentCell.ColumnIndex
                    Do While i < (DG1.ColumnCount - 1)
                        i = i + 1
                        If DG1.Columns(i).Visible = True Then
                            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                            Exit Do
                        End If
                    Loop
                    If i = (DG1.ColumnCount - 1) Then
                        gStr = DG1.Item(0, (DG1.CurrentRow.Index)).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, (DG1.CurrentRow.Index)).Value = "" Then DG1.Item(0, (DG1.CurrentRow.Index)).Value = gStr
                    End If
                Else
                    If DG1.CurrentRow.Index + 1 <> DG1.RowCount Then
                        gStr = DG1.Item(0, (DG1.CurrentRow.Index)).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, (DG1.CurrentRow.Index)).Value = "" Then DG1.Item(0, (DG1.CurrentRow.Index)).Value = gStr
                    End If
                End If
            Case Keys.Escape
                bDoNotEdit = False
                ACombo1.Visible = False
                DG1.Focus()
        End Select
    End Sub
#End Region

#Region "DG1_KeyDown"
    Private Sub DG1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles DG1.KeyDown
        On Error Resume Next
        If (DG1.RowCount > 0) Then
            If e.KeyCode = Keys.F2 Then
                pEditGrid(Chr(e.KeyCode), DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.Insert Then
                ' Inserts a blank row below the current one, keeps the column, and recomputes the
                ' totals.
                DG1.Rows.Insert(DG1.CurrentRow.Index + 1)
                DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
                SumNumbers()
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 3 Then
                Activation_FrmBL1("", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 15 Then
                ' The note list is loaded from ACC_T only when Users_Check(36) passes; otherwise
                ' ACombo1 keeps its current items.
                If Users_Check(36) = True Then Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 10")
                Activation_Item(1)
                ACombo1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.Enter Then
                ' This stops the grid's own Enter handling, so only the navigation below moves the
                ' cursor.
                e.SuppressKeyPress = True
                If DG1.CurrentCell.ColumnIndex < (DG1.ColumnCount - 1) Then
                    i = DG1.CurrentCell.ColumnIndex
                    Do While i < (DG1.ColumnCount - 1)
                        i = i + 1
                        If DG1.Columns(i).Visible = True Then
                            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                            Exit Do
                        End If
                    Loop
                    If i = (DG1.ColumnCount - 1) Then
                        gStr = DG1.Item(0, (DG1.CurrentRow.Index)).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, (DG1.CurrentRow.Index)).Value = "" Then DG1.Item(0, (DG1.CurrentRow.Index)).Value = gStr
                    End If
                Else
                    If DG1.CurrentRow.Index + 1 <> DG1.RowCount Then
                        gStr = DG1.Item(0, (DG1.CurrentRow.Index)).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, (DG1.CurrentRow.Index)).Value = "" Then DG1.Item(0, (DG1.CurrentRow.Index)).Value = gStr
                    End If
                End If
                Application.DoEvents()
            End If
        End If
    End Sub
#End Region
#Region "DG1_CellDoubleClick"
    Private Sub DG1_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellDoubleClick
        Select Case DG1.CurrentCell.ColumnIndex
            Case 3
                Activation_FrmBL1("", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
            Case 15
                If Users_Check(36) = True Then Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 10")
                Activation_Item(1)
                ACombo1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value
        End Select
    End Sub
#End Region
#Region "DG1_CellClick"
    Private Sub DG1_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellClick
        ' An edit still open in an overlay is written to its cell before the click moves on.
        If bDoNotEdit = True Then PSetCellValue(LastCol, LastRow)
    End Sub
#End Region
#Region "DG1_KeyPress"
    Private Sub DG1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DG1.KeyPress
        pEditGrid(e.KeyChar, DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
    End Sub
#End Region
#Region "DG1_CellFormatting"
    Private Sub DG1_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG1.CellFormatting
        DG1.DefaultCellStyle.BackColor = Color.Cyan
        DG1.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
#End Region
#Region "SName_KeyPress"
    Private Sub SName_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress, SName.KeyPress, NumInv.KeyPress, Customer.KeyPress, Note.KeyPress, SalesMan.KeyPress
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
#End Region
#Region "SolH_KeyPress"
    Private Sub SolH_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles SolOther.KeyPress, MVAT.KeyPress, SolH.KeyPress
        ' Only backspace, '-', '.' and digits are accepted. Val later reads only the leading
        ' number, so "1.2.3" counts as 1.2.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
#End Region
#Region "Label18_Click"
    Private Sub Label18_Click(sender As System.Object, e As System.EventArgs) Handles Label18.Click
        On Error Resume Next
        Dim FrmKey As New FrmKey
        FrmKey.Text1.MaxLength = 50
        FrmKey.Text1.Text = SalesMan.Text
        If FrmKey.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SalesMan.Text = FrmKey.Text1.Text
        End If
        BBarCode.Focus()
    End Sub
#End Region
#Region "Label17_Click"
    Private Sub Label17_Click(sender As System.Object, e As System.EventArgs) Handles Label17.Click
        On Error Resume Next
        Dim FrmKey As New FrmKey
        FrmKey.Text1.MaxLength = 255
        FrmKey.Text1.Text = Note.Text
        If FrmKey.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Note.Text = FrmKey.Text1.Text
        End If
        BBarCode.Focus()
    End Sub
#End Region
#Region "Label20_Click"
    Private Sub Label20_Click(sender As System.Object, e As System.EventArgs) Handles Label20.Click
        On Error Resume Next
        ' Users_EmpChk(90) gates the discount, VAT and extra-charge dialogs.
        If Users_EmpChk(90) = False Then Exit Sub
        Dim FrmCalc As New FrmCalc
        ' FrmCalc.Label2 carries the sign and a non-empty Label1 selects percent mode.
        If Val(SolH.Text) < 0 Then FrmCalc.Label2.Text = "-" Else FrmCalc.Label2.Text = ""
        FrmCalc.Label1.Text = ""
        FrmCalc.Text1.Text = SolH.Text
        If FrmCalc.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' Discount and Payment are reset on every OK, even when the amount is entered
            ' directly.
            Discount = 0
            Payment = 0
            If FrmCalc.Label1.Text = "" Then
                If FrmCalc.Label2.Text = "" Then SolH.Text = Val(FrmCalc.Text1.Text) Else SolH.Text = -Val(FrmCalc.Text1.Text)
            Else
                If FrmCalc.Label2.Text = "" Then Discount = Val(FrmCalc.Text1.Text) Else Discount = -Val(FrmCalc.Text1.Text)
                ' In percent mode the discount is Total x percent / 100 rounded to Users_Digits,
                ' e.g. 250 and 10 give 25. A 0 percent leaves SolH as it was.
                If Discount <> 0 Then SolH.Text = Math.Round(((Val(Total.Text) * Discount) / 100), Users_Digits)
            End If
        End If
        BBarCode.Focus()
    End Sub
#End Region
#Region "Label1_Click"
    Private Sub Label1_Click(sender As System.Object, e As System.EventArgs) Handles Label1.Click
        On Error Resume Next
        If Users_EmpChk(90) = False Then Exit Sub
        Dim FrmCalc As New FrmCalc
        If Val(MVAT.Text) < 0 Then FrmCalc.Label2.Text = "-" Else FrmCalc.Label2.Text = ""
        FrmCalc.Label1.Text = ""
        FrmCalc.Text1.Text = MVAT.Text
        If FrmCalc.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Payment = 0
            If FrmCalc.Label1.Text = "" Then
                If FrmCalc.Label2.Text = "" Then MVAT.Text = Val(FrmCalc.Text1.Text) Else MVAT.Text = -Val(FrmCalc.Text1.Text)
            Else
                If FrmCalc.Label2.Text = "" Then
                    ' The VAT is a percentage of Total, e.g. 200 and 15 give 30. Discount is left
                    ' untouched here.
                    MVAT.Text = Math.Round(((Val(Total.Text) * Val(FrmCalc.Text1.Text)) / 100), Users_Digits)
                Else
                    MVAT.Text = -Math.Round(((Val(Total.Text) * Val(FrmCalc.Text1.Text)) / 100), Users_Digits)
                End If
            End If
        End If
        BBarCode.Focus()
    End Sub
#End Region
#Region "Label2_Click"
    Private Sub Label2_Click(sender As System.Object, e As System.EventArgs) Handles Label2.Click
        On Error Resume Next
        If Users_EmpChk(90) = False Then Exit Sub
        Dim FrmCalc As New FrmCalc
        If Val(SolOther.Text) < 0 Then FrmCalc.Label2.Text = "-" Else FrmCalc.Label2.Text = ""
        FrmCalc.Label1.Text = ""
        FrmCalc.Text1.Text = SolOther.Text
        If FrmCalc.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' Only an amount is taken here; Label1 is not read.
            If FrmCalc.Label2.Text = "" Then SolOther.Text = Val(FrmCalc.Text1.Text) Else SolOther.Text = -Val(FrmCalc.Text1.Text)
        End If
        BBarCode.Focus()
    End Sub
#End Region
#Region "Label8_Click"
    Private Sub Label8_Click(sender As System.Object, e As System.EventArgs) Handles Label8.Click
        On Error Resume Next
        Dim FrmKey As New FrmKey
        FrmKey.Text1.MaxLength = 255
        FrmKey.Text1.Text = Customer.Text
        If FrmKey.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' A typed customer name clears NCustomer and CCode, so the name no longer refers to a
            ' stored customer.
            NCustomer = 0
            CCode = ""
            Customer.Text = FrmKey.Text1.Text
        End If
        BBarCode.Focus()
    End Sub
#End Region
#Region "GroupBox3_MouseDoubleClick"
    Private Sub GroupBox3_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles GroupBox3.MouseDoubleClick
        On Error Resume Next
        Dim FrmKey As New FrmKey
        FrmKey.Text1.MaxLength = 25
        If FrmKey.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' An empty entry leaves the current VIP settings unchanged.
            If FrmKey.Text1.Text = "" Then
                Exit Sub
            End If
            Dim sKey As String = Replace(FrmKey.Text1.Text, "'", "''")
            ' Looks up a VIP customer by Code or Identity. Only the first matching row is used.
            Read_To_DataSet("SELECT * FROM [ACC_B] Where [Code] = '" & sKey & "' Or [Identity] = '" & sKey & "'", "ACC_B", DS)
            If DS.Tables("ACC_B").Rows.Count > 0 Then
                Pay = DS.Tables("ACC_B").Rows(0).Item("Number").ToString
                Discount = Val(DS.Tables("ACC_B").Rows(0).Item("KindR").ToString)
                GroupBox3.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
                Customer.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
            Else
                ' With no match, Pay, Discount and SolH all return to 0 and the caption to " VIP
                ' ".
                Pay = 0
                Discount = 0
                SolH.Text = 0
                GroupBox3.Text = " VIP "
                Customer.Text = ""
            End If
            DS.Tables("ACC_B").Clear()
            ' Totals are recomputed after Discount changes, in both branches.
            SumNumbers()
        End If
    End Sub
#End Region
#Region "GroupBox1_MouseDoubleClick"
    Private Sub GroupBox1_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles GroupBox1.MouseDoubleClick
        Dim FrmZNE1 As New FrmZNE1
        FrmZNE1.ShowDialog(Me)
        ' The group buttons are disposed and the list is cleared before Read_Main_Groups rebuilds
        ' it, so groups edited in FrmZNE1 show without duplicates.
        For Index As Integer = 0 To GroupList.Count - 1
            GroupList(Index).Dispose()
        Next
        GroupList.Clear()
        Read_Main_Groups()
    End Sub
#End Region
End Class
