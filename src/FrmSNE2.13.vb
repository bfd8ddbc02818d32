Imports MySql.Data.MySqlClient
Imports System.Windows.Forms.DataGridView

Partial Public Class FrmSNE2
    Inherits System.Windows.Forms.Form

    Private Sub ACombo1_KeyDown(ByVal sender As Object, _
         ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        ' With On Error Resume Next, a failing step such as moving past the final row is skipped
        ' and the rest of the handler still runs.
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                ' Writes the combo's value into the cell that was being edited before focus goes
                ' back to the grid.
                Call PSetCellValue(LastCol, LastRow)
                Me.DG1.Focus()
                If LastCol < DG1.ColumnCount - 1 Then
                    i = Me.DG1.CurrentCell.ColumnIndex
                    ' Skips hidden columns. If the search ends on the last column index, the
                    ' cursor wraps to column 3 of the next row.
                    Do Until i >= DG1.ColumnCount - 1
                        i = i + 1
                        If Me.DG1.Columns(i).Visible Then
                            Me.DG1.CurrentCell = Me.DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                            Exit Do
                        End If
                    Loop
                    If i = DG1.ColumnCount - 1 Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        ' A new row with an empty column 0 inherits the previous row's column 0
                        ' value.
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                Else
                    ' On the last column, the cursor wraps only when a following row exists.
                    If DG1.CurrentRow.Index + 1 <> DG1.RowCount Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                End If
            Case Keys.Escape
                bDoNotEdit = False
                ACombo1.Visible = False
                Me.DG1.Focus()
        End Select
    End Sub
    Private Sub DG1_KeyDown(ByVal sender As Object, _
         ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG1.KeyDown
        On Error Resume Next
        If DG1.RowCount <= 0 Then Exit Sub
        If e.KeyCode = Keys.F2 Then
            pEditGrid(Chr(e.KeyCode), DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
        ElseIf e.KeyCode = Keys.Insert Then
            ' Inserts a blank row below the current one and moves to it in the same column. The
            ' totals are then recomputed.
            DG1.Rows.Insert(DG1.CurrentRow.Index + 1)
            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
            SumNumbers()
        ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 3 Then
            Call Activation_FrmBL1("", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
        ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 15 Then
            If Users_Check(36) Then
                Call Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 9")
            End If
            Call Activation_Item(1)
            ACombo1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.Enter Then
            ' Stops the grid's own Enter handling so the cursor moves only by the column walk
            ' below.
            e.SuppressKeyPress = True
            If DG1.CurrentCell.ColumnIndex < DG1.ColumnCount - 1 Then
                i = Me.DG1.CurrentCell.ColumnIndex
                Do Until i >= DG1.ColumnCount - 1
                    i = i + 1
                    If Me.DG1.Columns(i).Visible Then
                        Me.DG1.CurrentCell = Me.DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                        Exit Do
                    End If
                Loop
                If i = DG1.ColumnCount - 1 Then
                    gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                    If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                End If
            Else
                If DG1.CurrentRow.Index + 1 <> DG1.RowCount Then
                    gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                    If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                End If
            End If
            Application.DoEvents()
        End If
    End Sub
    Private Sub DG1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellDoubleClick
        If DG1.CurrentCell.ColumnIndex = 3 Then
            Call Activation_FrmBL1("", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
        ElseIf DG1.CurrentCell.ColumnIndex = 15 Then
            If Users_Check(36) Then
                Call Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 9")
            End If
            Call Activation_Item(1)
            ACombo1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value
        End If
    End Sub
    Private Sub DG1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellClick
        ' A pending combo edit is committed to its own cell before the click moves the current
        ' cell.
        If bDoNotEdit Then
            Call PSetCellValue(LastCol, LastRow)
        End If
    End Sub
    Private Sub DG1_KeyPress(ByVal sender As Object, _
         ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG1.KeyPress
        pEditGrid(e.KeyChar, DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
    End Sub
    Private Sub DG1_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG1.CellFormatting
        DG1.DefaultCellStyle.BackColor = Color.PowderBlue
        DG1.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress, NumInv.KeyPress, Customer.KeyPress, SName.KeyPress, SalesMan.KeyPress, Note.KeyPress
        ' This only filters typed keys; a value pasted into these fields can still contain a
        ' single quote.
        If e.KeyChar = "'" Then
            e.Handled = True
        End If
    End Sub
    Private Sub SolH_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MVAT.KeyPress, SolH.KeyPress, SolOther.KeyPress
        ' Allows backspace (8), minus (45), point (46) and digits. And binds tighter than Or, so
        ' the range test groups correctly. Repeated minus or point signs still get through, and
        ' Val reads up to the first invalid character: "1.2.3" becomes 1.2. Pasted text bypasses
        ' this check.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57 Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    Private Sub Label18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label18.Click
        On Error Resume Next
        Dim F As New FrmKey
        F.Text1.MaxLength = 50
        F.Text1.Text = SalesMan.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SalesMan.Text = F.Text1.Text
        End If
        BBarCode.Focus()
    End Sub
    Private Sub Label17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label17.Click
        On Error Resume Next
        Dim F As New FrmKey
        F.Text1.MaxLength = 255
        F.Text1.Text = Note.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Note.Text = F.Text1.Text
        End If
        BBarCode.Focus()
    End Sub
    Private Sub Label20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label20.Click
        On Error Resume Next
        If Users_EmpChk(90) = False Then Exit Sub
        Dim F As New FrmCalc
        If Val(SolH.Text) < 0 Then
            F.Label2.Text = "-"
        Else
            F.Label2.Text = ""
        End If
        F.Label1.Text = ""
        F.Text1.Text = SolH.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' Choosing a new discount resets any stored discount rate and payment.
            Discount = 0
            Payment = 0
            ' FrmCalc returns the sign in Label2 ("-" or empty) and the mode in Label1: empty
            ' means Text1 is an amount, anything else means a percentage of Total.
            If F.Label1.Text = "" Then
                If F.Label2.Text = "" Then
                    SolH.Text = Val(F.Text1.Text)
                Else
                    SolH.Text = -Val(F.Text1.Text)
                End If
            Else
                If F.Label2.Text = "" Then
                    Discount = Val(F.Text1.Text)
                Else
                    Discount = -Val(F.Text1.Text)
                End If
                ' In percent mode the amount is a share of Total, rounded to Users_Digits places:
                ' Total 250 at 10% gives 25. A zero percentage leaves SolH as it was.
                If Discount <> 0 Then SolH.Text = Math.Round(Val(Total.Text) * Discount / 100, Users_Digits)
            End If
        End If
        BBarCode.Focus()
    End Sub
    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        On Error Resume Next
        If Users_EmpChk(90) = False Then Exit Sub
        Dim F As New FrmCalc
        If Val(MVAT.Text) < 0 Then
            F.Label2.Text = "-"
        Else
            F.Label2.Text = ""
        End If
        F.Label1.Text = ""
        F.Text1.Text = MVAT.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Payment = 0
            If F.Label1.Text = "" Then
                If F.Label2.Text = "" Then
                    MVAT.Text = Val(F.Text1.Text)
                Else
                    MVAT.Text = -Val(F.Text1.Text)
                End If
            Else
                If F.Label2.Text = "" Then
                    ' In percent mode VAT is a share of Total: Total 200 at 15% with Users_Digits
                    ' 2 gives 30. Unlike the discount, a zero percentage sets VAT to 0.
                    MVAT.Text = Math.Round(Val(Total.Text) * Val(F.Text1.Text) / 100, Users_Digits)
                Else
                    MVAT.Text = -Math.Round(Val(Total.Text) * Val(F.Text1.Text) / 100, Users_Digits)
                End If
            End If
        End If
        BBarCode.Focus()
    End Sub
    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click
        On Error Resume Next
        If Users_EmpChk(90) = False Then Exit Sub
        Dim F As New FrmCalc
        If Val(SolOther.Text) < 0 Then
            F.Label2.Text = "-"
        Else
            F.Label2.Text = ""
        End If
        F.Label1.Text = ""
        F.Text1.Text = SolOther.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' Only the sign is read here, so a percentage chosen in the dialog is still stored as
            ' a plain amount.
            If F.Label2.Text = "" Then
                SolOther.Text = Val(F.Text1.Text)
            Else
                SolOther.Text = -Val(F.Text1.Text)
            End If
        End If
    End Sub
    Private Sub Label8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label8.Click
        On Error Resume Next
        Dim F As New FrmKey
        F.Text1.MaxLength = 255
        F.Text1.Text = Customer.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' A typed name is not tied to a stored customer, so the stored number and code are
            ' cleared.
            NCustomer = 0
            CCode = ""
            Customer.Text = F.Text1.Text
        End If
        BBarCode.Focus()
    End Sub
    Private Sub GroupBox3_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GroupBox3.MouseDoubleClick
        On Error Resume Next
        Dim F As New FrmKey
        F.Text1.MaxLength = 25
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' An empty entry leaves the current customer, discount and Pay untouched.
            If F.Text1.Text = "" Then Exit Sub
            ' Quotes are doubled so the entered text stays inside the SQL string literals. A match
            ' on either Code or Identity is accepted, and only the first row is used.
            Call Read_To_DataSet("SELECT * FROM [ACC_B] Where [Code] = '" & Replace(F.Text1.Text, "'", "''") & "' Or [Identity] = '" & Replace(F.Text1.Text, "'", "''") & "'", "ACC_B", DS)
            If DS.Tables("ACC_B").Rows.Count > 0 Then
                Pay = DS.Tables("ACC_B").Rows(0).Item("Number").ToString
                Discount = Val(DS.Tables("ACC_B").Rows(0).Item("KindR").ToString)
                GroupBox3.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
                Customer.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
            Else
                ' With no match, the form falls back to no customer: Pay, Discount and the
                ' discount amount are all zeroed before the totals are recomputed.
                Pay = 0
                Discount = 0
                SolH.Text = 0
                GroupBox3.Text = " VIP "
                Customer.Text = ""
            End If
            DS.Tables("ACC_B").Clear()
            Call SumNumbers()
        End If
    End Sub
    Private Sub GroupBox1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GroupBox1.MouseDoubleClick
        Dim F As New FrmZNE1
        F.ShowDialog(Me)
        ' Disposing each button removes it from its parent, and clearing the list keeps
        ' Read_Main_Groups from adding to stale entries.
        For j As Integer = 0 To GroupList.Count - 1
            GroupList(j).Dispose()
        Next
        GroupList.Clear()
        Call Read_Main_Groups()
    End Sub
End Class
