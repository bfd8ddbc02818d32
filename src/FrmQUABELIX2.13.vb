Partial Public Class FrmQUABELIX2
    Inherits System.Windows.Forms.Form

    Private Sub ACombo1_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case 13
                ' Writes the combo value into the cell it was opened for before moving away.
                Call PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                If LastCol < DG1.ColumnCount - 1 Then
                    i = DG1.CurrentCell.ColumnIndex
                    ' Moves to the next visible column. If i reaches the last index, the next test
                    ' sends the caret to column 3 of the following row.
                    While i < DG1.ColumnCount - 1
                        i = i + 1
                        If DG1.Columns(i).Visible Then
                            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                            Exit While
                        End If
                    End While
                    If i = DG1.ColumnCount - 1 Then
                        ' An empty column 0 on the new row inherits the value from the row left
                        ' behind.
                        gStr = DG1(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1(0, DG1.CurrentRow.Index).Value = "" Then DG1(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                Else
                    ' On the last row Enter does nothing, so no row past the end is addressed.
                    If DG1.CurrentRow.Index + 1 <> DG1.RowCount Then
                        gStr = DG1(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1(0, DG1.CurrentRow.Index).Value = "" Then DG1(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                End If
            ' Escape hides the combo without writing its value.
            Case 27
                bDoNotEdit = False
                ACombo1.Visible = False
                DG1.Focus()
        End Select
    End Sub
    Private Sub DG1_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles DG1.KeyDown
        On Error Resume Next
        If DG1.RowCount > 0 Then
            If e.KeyCode = Keys.F2 Then
                ' Keys.F2 is 113, so the character passed is Chr(113).
                Call pEditGrid(Chr(e.KeyCode), DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.Insert Then
                ' The blank row goes below the current one, the caret keeps its column, and the
                ' totals are recomputed.
                DG1.Rows.Insert(DG1.CurrentRow.Index + 1)
                DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
                Call SumNumbers()
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 3 Then
                Call Activation_FrmBL1("", DG1(3, DG1.CurrentRow.Index).Value, DG1(1, DG1.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 15 Then
                ' The combo is filled from ACC_T notes only when Users_Check(36) passes.
                If Users_Check(36) Then Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 9")
                Call Activation_Item(1)
                ACombo1.Text = DG1(15, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.Enter Then
                ' Suppressing the key stops the grid's own Enter move, so only the navigation
                ' below runs.
                e.SuppressKeyPress = True
                If DG1.CurrentCell.ColumnIndex < DG1.ColumnCount - 1 Then
                    i = DG1.CurrentCell.ColumnIndex
                    While i < DG1.ColumnCount - 1
                        i = i + 1
                        If DG1.Columns(i).Visible Then
                            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                            Exit While
                        End If
                    End While
                    If i = DG1.ColumnCount - 1 Then
                        gStr = DG1(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1(0, DG1.CurrentRow.Index).Value = "" Then DG1(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                Else
                    If DG1.CurrentRow.Index + 1 <> DG1.RowCount Then
                        gStr = DG1(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1(0, DG1.CurrentRow.Index).Value = "" Then DG1(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                End If
                Application.DoEvents()
            End If
        End If
    End Sub
    Private Sub DG1_CellDoubleClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellDoubleClick
        If DG1.CurrentCell.ColumnIndex = 3 Then
            Call Activation_FrmBL1("", DG1(3, DG1.CurrentRow.Index).Value, DG1(1, DG1.CurrentRow.Index).Value, 0)
        ElseIf DG1.CurrentCell.ColumnIndex = 15 Then
            If Users_Check(36) Then Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 9")
            Call Activation_Item(1)
            ACombo1.Text = DG1(15, DG1.CurrentRow.Index).Value
        End If
    End Sub
    Private Sub DG1_CellClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellClick
        ' Clicking elsewhere while the combo edit is pending commits it first.
        If bDoNotEdit Then Call PSetCellValue(LastCol, LastRow)
    End Sub
    Private Sub DG1_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DG1.KeyPress
        Call pEditGrid(e.KeyChar, DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
    End Sub

    Private Sub DG1_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG1.CellFormatting
        ' These styles are grid-wide and are reset on every formatting event. Alternate rows show
        ' white.
        DG1.DefaultCellStyle.BackColor = Color.PowderBlue
        DG1.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub SName_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress, NumInv.KeyPress, Customer.KeyPress, SName.KeyPress, SalesMan.KeyPress, Note.KeyPress
        ' Typed apostrophes are dropped in these text fields.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
    Private Sub SolH_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles SolH.KeyPress, SolOther.KeyPress, MVAT.KeyPress
        ' Allows backspace (8), minus (45), dot (46) and digits 48 to 57 only. And binds tighter
        ' than Or, so the range test applies only to the digits.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57 Then e.Handled = False Else e.Handled = True
    End Sub

    Private Sub Label18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label18.Click
        On Error Resume Next
        Dim fNewSeason As New FrmKey
        fNewSeason.Text1.MaxLength = 50
        fNewSeason.Text1.Text = SalesMan.Text
        If fNewSeason.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SalesMan.Text = fNewSeason.Text1.Text
        End If
        BBarCode.Focus()
    End Sub

    Private Sub Label17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label17.Click
        On Error Resume Next
        Dim fNewSeason As New FrmKey
        fNewSeason.Text1.MaxLength = 255
        fNewSeason.Text1.Text = Note.Text
        If fNewSeason.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Note.Text = fNewSeason.Text1.Text
        End If
        BBarCode.Focus()
    End Sub

    Private Sub Label20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label20.Click
        On Error Resume Next
        If Not Users_EmpChk(90) Then Exit Sub
        Dim Frm As New FrmCalc
        If Val(SolH.Text) < 0 Then Frm.Label2.Text = "-" Else Frm.Label2.Text = ""
        Frm.Label1.Text = ""
        Frm.Text1.Text = SolH.Text
        If Frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' Both are reset before the dialog result is applied, so a plain amount clears any
            ' stored percent.
            Discount = 0
            Payment = 0
            If Frm.Label1.Text = "" Then
                If Frm.Label2.Text = "" Then SolH.Text = Val(Frm.Text1.Text) Else SolH.Text = -Val(Frm.Text1.Text)
            Else
                If Frm.Label2.Text = "" Then
                    Discount = Val(Frm.Text1.Text)
                Else
                    Discount = -Val(Frm.Text1.Text)
                End If
                ' In percent mode the discount is taken from the current total. For example, Total
                ' 200 and 5 gives SolH 10, rounded to Users_Digits. A zero percent leaves SolH
                ' unchanged.
                If Discount <> 0 Then SolH.Text = Math.Round(Val(Total.Text) * Discount / 100, Users_Digits)
            End If
        End If
        BBarCode.Focus()
    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        On Error Resume Next
        If Not Users_EmpChk(90) Then Exit Sub
        Dim Frm As New FrmCalc
        If Val(MVAT.Text) < 0 Then Frm.Label2.Text = "-" Else Frm.Label2.Text = ""
        Frm.Label1.Text = ""
        Frm.Text1.Text = MVAT.Text
        If Frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Payment = 0
            If Frm.Label1.Text = "" Then
                If Frm.Label2.Text = "" Then MVAT.Text = Val(Frm.Text1.Text) Else MVAT.Text = -Val(Frm.Text1.Text)
            Else
                If Frm.Label2.Text = "" Then
                    ' The VAT percent is applied to the total. For example, Total 200 and 15 gives
                    ' 30.
                    MVAT.Text = Math.Round(Val(Total.Text) * Val(Frm.Text1.Text) / 100, Users_Digits)
                Else
                    MVAT.Text = -Math.Round(Val(Total.Text) * Val(Frm.Text1.Text) / 100, Users_Digits)
                End If
            End If
        End If
        BBarCode.Focus()
    End Sub

    Private Sub Label2_Click(sender As System.Object, e As System.EventArgs) Handles Label2.Click
        On Error Resume Next
        If Not Users_EmpChk(90) Then Exit Sub
        Dim Frm As New FrmCalc
        If Val(SolOther.Text) < 0 Then Frm.Label2.Text = "-" Else Frm.Label2.Text = ""
        Frm.Label1.Text = ""
        Frm.Text1.Text = SolOther.Text
        If Frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' The percent mode is ignored here, so other charges are always taken as an amount.
            If Frm.Label2.Text = "" Then SolOther.Text = Val(Frm.Text1.Text) Else SolOther.Text = -Val(Frm.Text1.Text)
        End If
        BBarCode.Focus()
    End Sub

    Private Sub Label8_Click(sender As System.Object, e As System.EventArgs) Handles Label8.Click
        On Error Resume Next
        Dim fNewSeason As New FrmKey
        fNewSeason.Text1.MaxLength = 255
        fNewSeason.Text1.Text = Customer.Text
        If fNewSeason.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' A typed customer is no longer tied to a looked-up account, so the number and code
            ' are cleared.
            NCustomer = 0
            CCode = ""
            Customer.Text = fNewSeason.Text1.Text
        End If
        BBarCode.Focus()
    End Sub

    Private Sub GroupBox3_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GroupBox3.MouseDoubleClick
        On Error Resume Next
        Dim frmNew1 As New FrmKey
        frmNew1.Text1.MaxLength = 25
        If frmNew1.ShowDialog(Me) = DialogResult.OK Then
            ' An empty key leaves the customer and discount as they were.
            If frmNew1.Text1.Text = "" Then Exit Sub
            ' Single quotes are doubled so the key can sit inside the SQL string literal, so A'1
            ' becomes A''1.
            Dim sKey As String = Replace(frmNew1.Text1.Text, "'", "''")
            ' A card matches on either Code or Identity, and only the first row returned is used.
            Read_To_DataSet("SELECT * FROM [ACC_B] Where [Code] = '" & sKey & "' Or [Identity] = '" & sKey & "'", "ACC_B", DS)
            If DS.Tables("ACC_B").Rows.Count > 0 Then
                Pay = DS.Tables("ACC_B").Rows(0).Item("Number").ToString
                Discount = Val(DS.Tables("ACC_B").Rows(0).Item("KindR").ToString)
                GroupBox3.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
                Customer.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
            Else
                ' If no card matches, the discount and SolH go back to 0 and the caption goes back
                ' to " VIP ".
                Pay = 0
                Discount = 0
                SolH.Text = 0
                GroupBox3.Text = " VIP "
                Customer.Text = ""
            End If
            ' The rows are cleared once read, which leaves the table empty between lookups.
            DS.Tables("ACC_B").Clear()
            Call SumNumbers()
        End If
    End Sub

    Private Sub GroupBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GroupBox1.MouseDoubleClick
        Dim frNew As New FrmZNA1
        frNew.ShowDialog(Me)

        ' This local i shadows the form field i, so the grid navigation index is untouched.
        Dim i As Integer

        ' The old group buttons are disposed and the list is emptied before Read_Main_Groups
        ' rebuilds them. This happens after FrmZNA1 closes, whatever its result.
        For i = 0 To GroupList.Count - 1
            GroupList(i).Dispose()
        Next i

        GroupList.Clear()

        Read_Main_Groups()
    End Sub
End Class
