Imports System.Windows.Forms.DataGridView
Partial Public Class FrmQUABELIX3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Grid columns used here: 0 stock, 1 group, 2 code, 3 name, 4 source, 6 Mensure, 7 colour, 8
    ''' quantity, 9 type, 10 NH, 11 VAT, 12 unit price, 13 price from a scale label, 15 note, 17
    ''' Gather, 18 NameE, 19 GNum.
    ''' </summary>
    Private Sub Add_To_DG1()
        ' Under On Error Resume Next a failing step is skipped and the following steps still run.
        ' A bad cell value or a missing row leaves the line partly filled and raises no error.
        On Error Resume Next
        Dim mI As Integer
        With DG1
            ' An empty grid gets one row so that CurrentRow exists for the steps below.
            If .RowCount = 0 Then .Rows.Insert(0)
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                .Focus()
                i = .CurrentRow.Index
                Ok = False
                If Not Is_Scale Then
                    For mI = 0 To .RowCount - 1
                        If .Item(2, mI).Value <> "" Then i = mI
                        ' A scan only adds to an existing line when it is not a scale label,
                        ' column 5 is neither "P" nor "PP", the code in column 2 matches, and
                        ' column 15 is empty. Any other case starts a new line. While looping, i
                        ' moves to the last row that has a code, so new lines go below the last
                        ' filled row and not below the cursor.
                        If .Item(5, mI).Value <> "P" And .Item(5, mI).Value <> "PP" And .Item(2, mI).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString And .Item(15, mI).Value = "" Then
                            j = mI : Ok = True : Exit For
                        End If
                    Next
                End If
                If Ok Then
                    ' CheckBox1 marks a return, so each scan takes one off the quantity instead of
                    ' adding one.
                    If CheckBox1.Checked Then
                        .Item(8, j).Value = Val(.Item(8, j).Value) - 1
                    Else
                        .Item(8, j).Value = Val(.Item(8, j).Value) + 1
                    End If
                    .CurrentCell = .Rows(j).Cells(8)
                    Call Sum_Qty(.CurrentCell.ColumnIndex, .CurrentRow.Index)
                    ' The cursor goes back to the row it was on before the merge. i then points at
                    ' the merged row.
                    .CurrentCell = .Rows(i).Cells(8) : i = j
                Else
                    If .Item(2, i).Value <> "" Then
                        i = i + 1 : .Rows.Insert(i)
                    End If
                    .CurrentCell = .Rows(i).Cells(8)
                    If .Item(0, i).Value = "" Then .Item(0, i).Value = Users_Stock
                    .Item(1, i).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(2, i).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(3, i).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    .Item(4, i).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                    ' DefType decides whether Type1 or Type2 fills column 9.
                    If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                        .Item(9, i).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                    Else
                        .Item(9, i).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                    End If
                    .Item(6, i).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                    .Item(7, i).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                    .Item(10, i).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                    .Item(11, i).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                    .Item(12, i).Value = Get_UPrice(.Item(2, i).Value, _
                                                    SCode, .Item(9, i).Value, TSale.Text, SolM, SMoney, True)
                    .Item(17, i).Value = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)
                    .Item(18, i).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    .Item(19, i).Value = DS.Tables("Stock_A").Rows(0).Item("GNum").ToString
                    If CheckBox1.Checked Then
                        .Item(8, i).Value = -1
                    Else
                        .Item(8, i).Value = 1
                    End If
                    If Is_Scale Then
                        ' A label without a price carries a weight, so the quantity of 1 or -1
                        ' becomes that weight.
                        If Val(BarCode_Price) = 0 Then
                            .Item(8, i).Value = Val(.Item(8, i).Value) * Val(BarCode_Kg)
                        Else
                            ' The label price fills columns 12 and 13 only when the lookup found
                            ' no price. Otherwise it is used to work out the quantity.
                            If Val(.Item(12, i).Value) = 0 Then
                                .Item(12, i).Value = Val(BarCode_Price)
                                .Item(13, i).Value = Val(BarCode_Price)
                            Else
                                ' When the item has its own unit price, the label price is turned
                                ' into a quantity. For example, a label price of 7.50 at a unit
                                ' price of 3.00 gives 2.5, and 10 at 3 gives 3.333 after rounding
                                ' to three places. The sign set above is kept, so a return gives a
                                ' negative weight.
                                .Item(8, i).Value = Val(.Item(8, i).Value) * Math.Round(Val(BarCode_Price) / Val(.Item(12, i).Value), 3)
                            End If
                        End If
                    End If
                    Call Sum_Qty(.CurrentCell.ColumnIndex, .CurrentRow.Index)
                End If
            End If
            BBarCode.Focus()
        End With
    End Sub

    Private Sub BBarCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BBarCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And BBarCode.Text <> "" Then
            ' A scale label is rewritten into a plain lookup key before the search. The weight or
            ' price it carried is left in BarCode_Kg or BarCode_Price for Add_To_DG1.
            BBarCode.Text = Check_Scale_BarCode(BBarCode.Text)
            ' Doubling single quotes keeps a quote in the scanned text inside the SQL string
            ' literal.
            Dim sBarCode As String = Replace(BBarCode.Text, "'", "''")
            ' The text is matched against both serials, the code and both names. Only the first
            ' returned row is used.
            Read_To_DataSet("SELECT * FROM [Stock_A] Where " & _
                            "[Serial1] = '" & sBarCode & "'" & _
                            " Or [Serial2] = '" & sBarCode & "'" & _
                            " Or [Code] = '" & sBarCode & "'" & _
                            " Or [NameA] = '" & sBarCode & "'" & _
                            " Or [NameE] = '" & sBarCode & "'", "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                Add_To_DG1()
            Else : My.Computer.Audio.Play(Application.StartupPath & "\Beep.Wav", AudioPlayMode.Background)
            End If
            ' Clearing DS empties Stock_A, so the next scan cannot reuse this result.
            DS.Clear() : BBarCode.Text = "" : BBarCode.Focus()
        End If
    End Sub

    Private Sub NumInv_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumInv.KeyDown, SDate.KeyDown, _
    SName.KeyDown, Customer.KeyDown, SolH.KeyDown, SolOther.KeyDown, SalesMan.KeyDown, MVAT.KeyDown
        ' Enter moves on like Tab in these header fields.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub

    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                ' The pending edit is written back to the cell that was open (LastCol, LastRow)
                ' before the cursor moves.
                Call PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                If LastCol < DG1.ColumnCount - 1 Then
                    i = DG1.CurrentCell.ColumnIndex
                    Do While i < DG1.ColumnCount - 1
                        i = i + 1
                        If DG1.Columns(i).Visible Then
                            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i) : Exit Do
                        End If
                    Loop
                    ' Past the last column the cursor moves to column 3 of the next row. That row
                    ' inherits the stock in column 0 when its own is empty.
                    If i = DG1.ColumnCount - 1 Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then _
                        DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                Else
                    ' On the last column the cursor moves down only if a row exists below.
                    If Not DG1.CurrentRow.Index + 1 = DG1.RowCount Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then _
                        DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                End If
            Case Keys.Escape : bDoNotEdit = False : Text1.Visible = False : DG1.Focus()
            Case Keys.Up
                Call PSetCellValue(LastCol, LastRow)
                DG1.Focus() : SendKeys.Send("{Up}")
            Case Keys.Down
                Call PSetCellValue(LastCol, LastRow)
                DG1.Focus() : SendKeys.Send("{Down}")
        End Select
    End Sub

    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                Call PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                If LastCol < DG1.ColumnCount - 1 Then
                    i = DG1.CurrentCell.ColumnIndex
                    Do While i < DG1.ColumnCount - 1
                        i = i + 1
                        If DG1.Columns(i).Visible Then
                            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i) : Exit Do
                        End If
                    Loop
                    If i = DG1.ColumnCount - 1 Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then _
                        DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                Else
                    If Not DG1.CurrentRow.Index + 1 = DG1.RowCount Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then _
                        DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                End If
            Case Keys.Escape : bDoNotEdit = False : ACombo1.Visible = False : DG1.Focus()
        End Select
    End Sub

    Private Sub DG1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG1.KeyDown
        On Error Resume Next
        With DG1
            If .RowCount > 0 Then
                If e.KeyCode = Keys.F2 Then
                    Call pEditGrid(Chr(e.KeyCode), .CurrentCell.ColumnIndex, .CurrentCell.RowIndex)
                ElseIf e.KeyCode = Keys.Insert Then
                    ' Insert opens a blank row under the current one and keeps the same column.
                    .Rows.Insert(.CurrentRow.Index + 1)
                    .CurrentCell = .Rows(.CurrentRow.Index + 1).Cells(.CurrentCell.ColumnIndex)
                    Call SumNumbers()
                ElseIf e.KeyCode = Keys.F4 And .CurrentCell.ColumnIndex = 3 Then
                    Call Activation_FrmBL1("", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
                ElseIf e.KeyCode = Keys.F4 And .CurrentCell.ColumnIndex = 15 Then
                    ' Users_Check(36) decides whether the note list is refilled from ACC_T before
                    ' the picker opens.
                    If Users_Check(36) Then Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 10")
                    Activation_Item(1) : ACombo1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value
                ElseIf e.KeyCode = Keys.Enter Then
                    ' Suppressing the key stops the grid's own move-down, so the column-by-column
                    ' move below is the only one.
                    e.SuppressKeyPress = True
                    If .CurrentCell.ColumnIndex < .ColumnCount - 1 Then
                        i = .CurrentCell.ColumnIndex
                        Do While i < .ColumnCount - 1
                            i = i + 1
                            If .Columns(i).Visible Then
                                .CurrentCell = .Rows(.CurrentRow.Index).Cells(i) : Exit Do
                            End If
                        Loop
                        If i = .ColumnCount - 1 Then
                            gStr = .Item(0, .CurrentRow.Index).Value
                            .CurrentCell = .Rows(.CurrentRow.Index + 1).Cells(3)
                            If .Item(0, .CurrentRow.Index).Value = "" Then _
                            .Item(0, .CurrentRow.Index).Value = gStr
                        End If
                    Else
                        If Not .CurrentRow.Index + 1 = .RowCount Then
                            gStr = .Item(0, .CurrentRow.Index).Value
                            .CurrentCell = .Rows(.CurrentRow.Index + 1).Cells(3)
                            If .Item(0, .CurrentRow.Index).Value = "" Then _
                            .Item(0, .CurrentRow.Index).Value = gStr
                        End If
                    End If
                    Application.DoEvents()
                End If
            End If
        End With
    End Sub

    Private Sub DG1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellDoubleClick
        With DG1
            If .CurrentCell.ColumnIndex = 3 Then
                Call Activation_FrmBL1("", .Item(3, .CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
            ElseIf .CurrentCell.ColumnIndex = 15 Then
                If Users_Check(36) Then Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 10")
                Activation_Item(1) : ACombo1.Text = .Item(15, .CurrentRow.Index).Value
            End If
        End With
    End Sub

    Private Sub DG1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellClick
        ' Clicking elsewhere while an edit is open commits it to the cell that was being edited.
        If bDoNotEdit Then Call PSetCellValue(LastCol, LastRow)
    End Sub

    Private Sub DG1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG1.KeyPress
        With DG1 : Call pEditGrid(e.KeyChar, .CurrentCell.ColumnIndex, .CurrentCell.RowIndex) : End With
    End Sub

    Private Sub DG1_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG1.CellFormatting
        With DG1
            .DefaultCellStyle.BackColor = Color.Cyan
            .AlternatingRowsDefaultCellStyle.BackColor = Color.White
        End With
    End Sub

    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SName.KeyPress,
    Customer.KeyPress, Text1.KeyPress, Note.KeyPress, NumInv.KeyPress, SalesMan.KeyPress
        ' Apostrophes are refused in these fields.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

    Private Sub SolH_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SolH.KeyPress,
    SolOther.KeyPress, MVAT.KeyPress
        ' Only backspace, minus, dot and digits are accepted. Val later reads the number from the
        ' start of the text.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else : e.Handled = True
        End If
    End Sub

    Private Sub Label18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label18.Click
        On Error Resume Next
        Dim Key As New FrmKey
        ' The salesman name is limited to 50 characters and the note to 255.
        Key.Text1.MaxLength = 50 : Key.Text1.Text = SalesMan.Text
        If Key.ShowDialog(Me) = DialogResult.OK Then SalesMan.Text = Key.Text1.Text
        BBarCode.Focus()
    End Sub

    Private Sub Label17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label17.Click
        On Error Resume Next
        Dim Key As New FrmKey
        Key.Text1.MaxLength = 255 : Key.Text1.Text = Note.Text
        If Key.ShowDialog(Me) = DialogResult.OK Then Note.Text = Key.Text1.Text
        BBarCode.Focus()
    End Sub

    Private Sub Label20_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label20.Click
        On Error Resume Next
        If Not Users_EmpChk(90) Then Exit Sub
        Dim C As New FrmCalc
        If Val(SolH.Text) < 0 Then C.Label2.Text = "-" Else C.Label2.Text = ""
        C.Label1.Text = "" : C.Text1.Text = SolH.Text
        If C.ShowDialog(Me) = DialogResult.OK Then
            ' Discount and Payment are reset, so entering a plain amount drops any earlier
            ' percentage.
            Discount = 0 : Payment = 0
            ' An empty Label1 means an amount and a set one means a percentage. Label2 "-" makes
            ' the value negative.
            If C.Label1.Text = "" Then
                If C.Label2.Text = "" Then
                    SolH.Text = Val(C.Text1.Text)
                Else : SolH.Text = -Val(C.Text1.Text)
                End If
            Else
                If C.Label2.Text = "" Then
                    Discount = Val(C.Text1.Text)
                Else : Discount = -Val(C.Text1.Text)
                End If
                If Not Discount = 0 Then
                    ' Discount keeps the percentage. For example, a total of 250 at 10 gives 25
                    ' after rounding to Users_Digits. A zero percentage leaves SolH unchanged.
                    SolH.Text = Math.Round(Val(Total.Text) * Discount / 100, Users_Digits)
                End If
            End If
        End If
        BBarCode.Focus()
    End Sub

    Private Sub Label1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label1.Click
        On Error Resume Next
        If Not Users_EmpChk(90) Then Exit Sub
        Dim C As New FrmCalc
        If Val(MVAT.Text) < 0 Then C.Label2.Text = "-" Else C.Label2.Text = ""
        C.Label1.Text = "" : C.Text1.Text = MVAT.Text
        If C.ShowDialog(Me) = DialogResult.OK Then
            Payment = 0
            If C.Label1.Text = "" Then
                If C.Label2.Text = "" Then
                    MVAT.Text = Val(C.Text1.Text)
                Else : MVAT.Text = -Val(C.Text1.Text)
                End If
            Else
                If C.Label2.Text = "" Then
                    ' The tax percentage is taken on Total. For example, 200 at 15 gives 30.
                    MVAT.Text = Math.Round(Val(Total.Text) * Val(C.Text1.Text) / 100, Users_Digits)
                Else : MVAT.Text = -Math.Round(Val(Total.Text) * Val(C.Text1.Text) / 100, Users_Digits)
                End If
            End If
        End If
        BBarCode.Focus()
    End Sub

    Private Sub Label2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label2.Click
        On Error Resume Next
        If Not Users_EmpChk(90) Then Exit Sub
        Dim C As New FrmCalc
        If Val(SolOther.Text) < 0 Then C.Label2.Text = "-" Else C.Label2.Text = ""
        C.Label1.Text = "" : C.Text1.Text = SolOther.Text
        If C.ShowDialog(Me) = DialogResult.OK Then
            ' Other charges are always taken as an amount. Label1 is not read here.
            If C.Label2.Text = "" Then
                SolOther.Text = Val(C.Text1.Text)
            Else : SolOther.Text = -Val(C.Text1.Text)
            End If
        End If
        BBarCode.Focus()
    End Sub

    Private Sub Label8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label8.Click
        On Error Resume Next
        Dim Key As New FrmKey
        Key.Text1.MaxLength = 255 : Key.Text1.Text = Customer.Text
        If Key.ShowDialog(Me) = DialogResult.OK Then
            ' A typed customer name unlinks any customer that was picked before.
            NCustomer = 0 : CCode = "" : Customer.Text = Key.Text1.Text
        End If
        BBarCode.Focus()
    End Sub

    Private Sub GroupBox3_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GroupBox3.MouseDoubleClick
        On Error Resume Next
        Dim Ks As New FrmKey
        Ks.Text1.MaxLength = 25
        If Ks.ShowDialog(Me) = DialogResult.OK Then
            ' Closing with empty text leaves the current customer and discount as they are.
            If Ks.Text1.Text = "" Then Exit Sub
            Dim sKey As String = Replace(Ks.Text1.Text, "'", "''")
            Read_To_DataSet("SELECT * FROM [ACC_B] Where " & _
                        "[Code] = '" & sKey & "'" & _
                        " Or [Identity] = '" & sKey & "'", "ACC_B", DS)
            If DS.Tables("ACC_B").Rows.Count > 0 Then
                ' The account Number becomes Pay, and KindR is read as the discount rate.
                Pay = DS.Tables("ACC_B").Rows(0).Item("Number").ToString
                Discount = Val(DS.Tables("ACC_B").Rows(0).Item("KindR").ToString)
                GroupBox3.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
                Customer.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
            Else
                ' An unknown code clears the customer, discount and SolH and restores the " VIP "
                ' caption.
                Pay = 0 : Discount = 0 : SolH.Text = 0 : GroupBox3.Text = " VIP " : Customer.Text = ""
            End If
            ' SumNumbers recomputes the totals with the new discount.
            DS.Tables("ACC_B").Clear() : SumNumbers()
        End If
    End Sub

    Private Sub GroupBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GroupBox1.MouseDoubleClick
        Dim F As New FrmZNA1
        F.ShowDialog(Me)
        ' The group buttons are disposed and rebuilt after FrmZNA1 closes, so group changes made
        ' there appear at once.
        For k As Integer = 0 To GroupList.Count - 1
            GroupList(k).Dispose()
        Next
        GroupList.Clear() : Call Read_Main_Groups()
    End Sub

End Class
