Imports MySql.Data.MySqlClient
Imports MySql.Data
Partial Public Class FrmIAE33
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the open editor's value back to the cell where editing began, not the current cell,
    ''' which may have moved since.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Int32, ByVal Row As Int32)
        On Error Resume Next
        Dim j As Int32 : Dim Q As DataGridView = DG
        If Text1.Visible = True Then
            ' Amount (2) and rate (3) are stored as numbers; Val turns non-numeric input into 0.
            If Col = 2 Or Col = 3 Then
                Q.Item(Col, Row).Value = Val(Text1.Text) : SumNumbers()
            Else
                Q.Item(Col, Row).Value = Text1.Text
            End If
            Text1.Visible = False
        ElseIf ACombo1.Visible = True Then
            For j = 0 To ACombo1.Items.Count - 1
                ' A combo value is stored only if it exactly matches a list item; anything else
                ' typed is dropped.
                If ACombo1.Text = ACombo1.Items(j) Then
                    Q.Item(Col, Row).Value = ACombo1.Text
                    ' The hidden columns keep codes for the chosen text: column 5 holds the order
                    ' type code (08, 09, 10) and column 6 the payment code (0, 1, 2). SumNumbers
                    ' reads only these codes.
                    If Q.Item(Col, Row).Value = "Eat in" Then
                        Q.Item(5, Row).Value = "08"
                    ElseIf Q.Item(Col, Row).Value = "Takeaway" Then
                        Q.Item(5, Row).Value = "09"
                    ElseIf Q.Item(Col, Row).Value = "Delivery" Then
                        Q.Item(5, Row).Value = "10"
                    ElseIf Q.Item(Col, Row).Value = "Cash" Then
                        Q.Item(6, Row).Value = CInt(0)
                    ElseIf Q.Item(Col, Row).Value = "Credit Card" Then
                        Q.Item(6, Row).Value = CInt(1)
                    ElseIf Q.Item(Col, Row).Value = "Credit" Then
                        Q.Item(6, Row).Value = CInt(2)
                    End If
                    SumNumbers()
                End If
            Next : ACombo1.Visible = False
        End If : bDoNotEdit = False : Q = Nothing
    End Sub

    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        ' Marks an editor as open and records its cell, so a later click or key commits to the
        ' right place.
        bDoNotEdit = True : LastRow = DG.CurrentCell.RowIndex : LastCol = DG.CurrentCell.ColumnIndex
        If A = 1 Then
            Dim Cell As DataGridViewCell = DG.CurrentCell
            Dim pos As System.Drawing.Rectangle = DG.GetCellDisplayRectangle(Cell.ColumnIndex, Cell.RowIndex, True)
            ACombo1.MaxLength = 20
            ACombo1.Size = DG.CurrentCell.Size
            ' The grid's cell rectangle is relative to the grid, so the grid's offset is added;
            ' this assumes the editor shares the grid's parent.
            ACombo1.Left = pos.Left + DG.Left
            ACombo1.Top = pos.Top + DG.Top
            ACombo1.BackColor = DG.CurrentCell.Style.BackColor
            ACombo1.ForeColor = DG.CurrentCell.Style.ForeColor
            ACombo1.Visible = True
            ACombo1.Focus()
        ElseIf A = 2 Then
            Dim Cell As DataGridViewCell = DG.CurrentCell
            Dim pos As System.Drawing.Rectangle = DG.GetCellDisplayRectangle(Cell.ColumnIndex, Cell.RowIndex, True)
            ' Column 1 is the free-text description; the other text columns are short numbers.
            If LastCol = 1 Then
                Text1.MaxLength = 255
            Else
                Text1.MaxLength = 12
            End If : Text1.Size = DG.CurrentCell.Size
            Text1.Left = pos.Left + DG.Left
            Text1.Top = pos.Top + DG.Top
            Text1.BackColor = DG.CurrentCell.Style.BackColor
            Text1.ForeColor = DG.CurrentCell.Style.ForeColor
            Text1.Visible = True : Text1.Focus()
        End If
    End Sub

    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Int32, ByVal Row As Int32)
        On Error Resume Next
        ' Editing needs permission 22; without it keys do nothing.
        If Users_Check(22) = False Then Exit Sub
        ' Enter and Escape are handled by the KeyDown handlers and must not open an editor.
        If Asc(KeyCode) <> 13 And Asc(KeyCode) <> Keys.Escape Then
            If Asc(KeyCode) = Keys.F2 Then
                If Col = 0 Then
                    ACombo1.Items.Clear() : ACombo1.Items.Add("Eat in") : ACombo1.Items.Add("Takeaway")
                    ACombo1.Items.Add("Delivery") : Activation_Item(1) : ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 4 Then
                    ACombo1.Items.Clear() : ACombo1.Items.Add("Cash") : ACombo1.Items.Add("Credit Card")
                    ACombo1.Items.Add("Credit") : Activation_Item(1) : ACombo1.Text = DG.Item(Col, Row).Value
                Else
                    Activation_Item(2) : Text1.Text = DG.Item(Col, Row).Value : SendKeys.Send("{End}")
                End If
            Else
                If Col = 0 Then
                    ACombo1.Items.Clear() : ACombo1.Items.Add("Eat in") : ACombo1.Items.Add("Takeaway")
                    ACombo1.Items.Add("Delivery") : Activation_Item(1) : ACombo1.Text = ""
                    ' The typed key opened the editor, so it is replayed into the empty editor to
                    ' become its first character.
                    SendKeys.Send(KeyCode)
                ElseIf Col = 4 Then
                    ACombo1.Items.Clear() : ACombo1.Items.Add("Cash") : ACombo1.Items.Add("Credit Card")
                    ACombo1.Items.Add("Credit") : Activation_Item(1) : ACombo1.Text = ""
                    SendKeys.Send(KeyCode)
                Else
                    Activation_Item(2) : Text1.Text = "" : SendKeys.Send(KeyCode) : SendKeys.Send("{End}")
                End If
            End If
        End If
    End Sub

    Private Sub S_Enabled()
        On Error Resume Next
        If DG.RowCount > 0 Then
            P02.Enabled = True : P06.Enabled = True
            P09.Enabled = True : P10.Enabled = True
            CmdSave.Enabled = True
        Else
            P02.Enabled = False : P06.Enabled = False
            P09.Enabled = False : P10.Enabled = False
            CmdSave.Enabled = False
        End If
        ' P06, P09 and P10 also need a NumInv value, even when rows exist.
        If NumInv.Text = "" Then P06.Enabled = False : P09.Enabled = False : P10.Enabled = False
        CmdSave.Visible = ELVIZA22
    End Sub

    Private Sub SumNumbers()
        On Error Resume Next
        Dim j As Int32
        Money.Text = 0 : SolM.Text = 0 : RMoney.Text = 0 : COLDSTARTER = 0
        NoInv.Text = 0 : Total.Text = 0 : Eatin = 0 : Takeaway = 0 : Delivery = 0 : NoVAT = 0
        If DG.RowCount > 0 Then
            For j = 0 To DG.RowCount - 1
                If DG.Item(5, j).Value = "08" Then
                    Eatin = Eatin + Val(DG.Item(2, j).Value)
                ElseIf DG.Item(5, j).Value = "09" Then
                    Takeaway = Takeaway + Val(DG.Item(2, j).Value)
                ElseIf DG.Item(5, j).Value = "10" Then
                    Delivery = Delivery + Val(DG.Item(2, j).Value)
                End If
                ' A blank or non-numeric payment code reads as 0 through Val, so such rows count
                ' as cash.
                If Val(DG.Item(6, j).Value) = 0 Then
                    'Cash
                    Money.Text = Val(Money.Text) + Val(DG.Item(2, j).Value)
                ElseIf Val(DG.Item(6, j).Value) = 1 Then
                    'Credit Card
                    SolM.Text = Val(SolM.Text) + Val(DG.Item(2, j).Value)
                ElseIf Val(DG.Item(6, j).Value) = 2 And DG.Item(1, j).Value = "UnPaid" Then
                    'Credit
                    RMoney.Text = Val(RMoney.Text) + Val(DG.Item(2, j).Value)
                End If
                ' VAT per row is amount times rate over 100, e.g. 50 at rate 20 gives 10. Rows
                ' described "VAT" also add their full amount.
                NoInv.Text = Val(NoInv.Text) + (Val(DG.Item(2, j).Value) * Val(DG.Item(3, j).Value)) / 100
                If DG.Item(1, j).Value = "VAT" Then NoInv.Text = Val(NoInv.Text) + Val(DG.Item(2, j).Value)
                ' Zero-rated sales are rows with rate 0, leaving out Discount, VAT and Extra
                ' adjustment rows.
                If Val(DG.Item(3, j).Value) = 0 And DG.Item(1, j).Value <> "Discount" And DG.Item(1, j).Value <> "VAT" And DG.Item(1, j).Value <> "Extra" _
                Then NoVAT = NoVAT + Val(DG.Item(2, j).Value)
                ' Cold starters count only on takeaway (09) and delivery (10) rows. COLDSTARTER is
                ' a string, so it is summed through Val.
                If (DG.Item(5, j).Value = "09" Or DG.Item(5, j).Value = "10") And DG.Item(1, j).Value = "COLD STARTER" Then
                    COLDSTARTER = Val(COLDSTARTER) + Val(DG.Item(2, j).Value)
                End If
            Next : NoVAT = Math.Round(NoVAT, Users_Digits) : Eatin = Math.Round(Eatin, Users_Digits)
            Takeaway = Math.Round(Takeaway, Users_Digits) : Delivery = Math.Round(Delivery, Users_Digits)
            SolM.Text = Math.Round(Val(SolM.Text), Users_Digits)
            Money.Text = Math.Round(Val(Money.Text), Users_Digits)
            COLDSTARTER = Math.Round(Val(COLDSTARTER), Users_Digits)
            RMoney.Text = Math.Round(Val(RMoney.Text), Users_Digits)
            ' Total is cash plus card plus unpaid credit only.
            Total.Text = Math.Round(Val(Money.Text) + Val(SolM.Text) + Val(RMoney.Text), Users_Digits)
            NoInv.Text = Math.Round(Val(NoInv.Text), Users_Digits)
        End If : SEatin.Text = "Eat in : " & Eatin : STakeaway.Text = "Takeaway : " & Takeaway : SDelivery.Text = "Delivery : " & Delivery
    End Sub

    Private Sub FrmIAE33_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F5 Then
            Call Ref()
        ElseIf e.KeyCode = Keys.Insert And Users_Check(22) = True Then
            If DG.RowCount > 0 Then
                ' The new row sits below the current one and copies its order type, payment and
                ' their codes; description, amount and rate stay empty for entry.
                DG.Rows.Insert(DG.CurrentRow.Index + 1)
                DG.Item(0, DG.CurrentRow.Index + 1).Value = DG.Item(0, DG.CurrentRow.Index).Value
                DG.Item(4, DG.CurrentRow.Index + 1).Value = DG.Item(4, DG.CurrentRow.Index).Value
                DG.Item(5, DG.CurrentRow.Index + 1).Value = DG.Item(5, DG.CurrentRow.Index).Value
                DG.Item(6, DG.CurrentRow.Index + 1).Value = DG.Item(6, DG.CurrentRow.Index).Value
                DG.CurrentCell = DG.Rows.Item(DG.CurrentRow.Index + 1).Cells(DG.CurrentCell.ColumnIndex)
            End If
        End If
    End Sub

    Private Sub FrmIAE33_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The blank NumInv item lets the user select none, which disables P06, P09 and P10.
        Is_SP = False : Call Read_Text(NumInv, "ACC_S", "NumInv") : NumInv.Items.Add("")
        Is_SP = True : SDate.Value = Now.Date
    End Sub

    Private Sub FrmIAE33_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call DT.Clear()
    End Sub

    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                Call PSetCellValue(LastCol, LastRow)
                ' Moves to the column CCell returns; -1 means wrap to the first column CCell gives
                ' for the next row.
                DG.Focus() : i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    DG.CurrentCell = DG.Rows.Item(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                Else
                    DG.CurrentCell = DG.Rows.Item(DG.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                ' Escape closes the editor without writing to the cell.
                bDoNotEdit = False : Text1.Visible = False : DG.Focus()
            Case Keys.Up
                Call PSetCellValue(LastCol, LastRow)
                ' The value is committed before the grid moves, so the edit is not lost.
                DG.Focus() : SendKeys.Send("{Up}")
            Case Keys.Down
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus() : SendKeys.Send("{Down}")
        End Select
    End Sub

    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus() : i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    DG.CurrentCell = DG.Rows.Item(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                Else
                    DG.CurrentCell = DG.Rows.Item(DG.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False : ACombo1.Visible = False : DG.Focus()
        End Select
    End Sub

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If DG.RowCount > 0 Then
            If e.KeyCode = Keys.F2 Then
                Call pEditGrid(Chr(e.KeyCode), Me.DG.CurrentCell.ColumnIndex, Me.DG.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.F8 And Users_Check(22) = True Then
                ' Deleting a row changes the totals, so they are recomputed at once.
                DG.Rows.RemoveAt(DG.CurrentRow.Index) : Call SumNumbers()
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 0 And Users_Check(22) = True Then
                ACombo1.Items.Clear() : ACombo1.Items.Add("Eat in") : ACombo1.Items.Add("Takeaway")
                ACombo1.Items.Add("Delivery") : Activation_Item(1) : ACombo1.Text = DG.Item(0, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 4 And Users_Check(22) = True Then
                ACombo1.Items.Clear() : ACombo1.Items.Add("Cash") : ACombo1.Items.Add("Credit Card") : ACombo1.Items.Add("Credit")
                Activation_Item(1) : ACombo1.Text = DG.Item(4, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.Enter Then
                ' Suppressing the key stops the grid's own Enter move, which would otherwise add a
                ' second move down.
                e.SuppressKeyPress = True : i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    DG.CurrentCell = DG.Rows.Item(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                Else
                    DG.CurrentCell = DG.Rows.Item(DG.CurrentRow.Index).Cells(i)
                End If
                Application.DoEvents()
            End If
        End If
    End Sub

    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.CurrentCell.ColumnIndex = 0 And Users_Check(22) = True Then
            ACombo1.Items.Clear() : ACombo1.Items.Add("Eat in") : ACombo1.Items.Add("Takeaway")
            ACombo1.Items.Add("Delivery") : Activation_Item(1) : ACombo1.Text = DG.Item(0, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 4 And Users_Check(22) = True Then
            ACombo1.Items.Clear() : ACombo1.Items.Add("Cash") : ACombo1.Items.Add("Credit Card") : ACombo1.Items.Add("Credit")
            Activation_Item(1) : ACombo1.Text = DG.Item(4, DG.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub DG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        On Error Resume Next
        ' Clicking another cell while an editor is open commits it to the cell it was opened on.
        If bDoNotEdit = True Then Call PSetCellValue(LastCol, LastRow)
    End Sub

    Private Sub DG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG.KeyPress
        On Error Resume Next
        ' Every character key is routed here; pEditGrid decides whether it opens an editor.
        Call pEditGrid(e.KeyChar, Me.DG.CurrentCell.ColumnIndex, Me.DG.CurrentCell.RowIndex)
    End Sub

    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        'Highlight alternate cell backcolor
        ' Set the backcolor for every other row.
        DG.DefaultCellStyle.BackColor = Color.Cyan
        ' Set the alternating backcolor.
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
End Class
