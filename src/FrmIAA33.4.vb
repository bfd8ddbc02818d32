Partial Public Class FrmIAA33
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the overlay editor's value into the cell where editing began, not the current cell.
    ''' Combo text that matches no list item is discarded and the cell keeps its old value.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        Dim X As Integer

        On Error Resume Next
        With DG
            If Text1.Visible = True Then
                ' Amount and rate are stored as numbers via Val, so text like "abc" becomes 0.
                If Col = 2 Or Col = 3 Then
                    .Item(Col, Row).Value = Val(Text1.Text)
                    SumNumbers()
                Else
                    .Item(Col, Row).Value = Text1.Text
                End If
                Text1.Visible = False
            ElseIf ACombo1.Visible = True Then
                For X = 0 To ACombo1.Items.Count - 1
                    If ACombo1.Text = ACombo1.Items(X) Then
                        .Item(Col, Row).Value = ACombo1.Text
                        ' Each order-type label also sets its code in column 5 (08, 09, 10), and
                        ' each payment label sets column 6 (0, 1, 2); SumNumbers groups only by
                        ' these codes.
                        If .Item(Col, Row).Value = "طاولات" Then
                            .Item(5, Row).Value = "08"
                        ElseIf .Item(Col, Row).Value = "سفري" Then
                            .Item(5, Row).Value = "09"
                        ElseIf .Item(Col, Row).Value = "توصيل" Then
                            .Item(5, Row).Value = "10"
                        ElseIf .Item(Col, Row).Value = "نقداً" Then
                            .Item(6, Row).Value = 0
                        ElseIf .Item(Col, Row).Value = "بطاقة إئتمان" Then
                            .Item(6, Row).Value = 1
                        ElseIf .Item(Col, Row).Value = "على الحساب" Then
                            .Item(6, Row).Value = 2
                        End If
                        SumNumbers()
                    End If
                Next X
                ACombo1.Visible = False
            End If
        End With
        bDoNotEdit = False
    End Sub

    ''' <summary>
    ''' A = 1 opens the combo and A = 2 the text box over the current cell. Any other value only
    ''' records the position and sets bDoNotEdit.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        Dim r As Rectangle
        bDoNotEdit = True
        LastRow = DG.CurrentCell.RowIndex
        LastCol = DG.CurrentCell.ColumnIndex

        If A = 1 Then
            With DG.CurrentCell
                r = Me.DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
            End With

            Me.ACombo1.MaxLength = 20
            Me.ACombo1.Size = Me.DG.CurrentCell.Size
            ' Mirrors the cell's horizontal position inside the grid: with a grid width of 500 and
            ' a cell at left 100, width 80, the overlay sits at 320 + DG.Left.
            Me.ACombo1.Left = Me.DG.Width - r.Width - r.Left + Me.DG.Left
            Me.ACombo1.Top = r.Top + Me.DG.Top
            Me.ACombo1.BackColor = Me.DG.CurrentCell.Style.BackColor
            Me.ACombo1.ForeColor = Me.DG.CurrentCell.Style.ForeColor
            Me.ACombo1.Visible = True
            Me.ACombo1.Focus()
        ElseIf A = 2 Then
            With DG.CurrentCell
                r = Me.DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
            End With

            If LastCol = 1 Then Me.Text1.MaxLength = 255 Else Me.Text1.MaxLength = 12
            Me.Text1.Size = Me.DG.CurrentCell.Size
            Me.Text1.Left = Me.DG.Width - r.Width - r.Left + Me.DG.Left
            Me.Text1.Top = r.Top + Me.DG.Top
            Me.Text1.BackColor = Me.DG.CurrentCell.Style.BackColor
            Me.Text1.ForeColor = Me.DG.CurrentCell.Style.ForeColor
            Me.Text1.Visible = True
            Me.Text1.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Opens an editor only when Users_Check(22) passes.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        If Users_Check(22) = False Then Exit Sub
        ' Enter and Escape must not open an editor.
        If Asc(KeyCode) = 13 Or Asc(KeyCode) = 27 Then Exit Sub
        ' 113 is the value DG_KeyDown passes for F2. F2 edits the existing value; any other key
        ' opens an empty editor.
        If Asc(KeyCode) = 113 Then
            If Col = 0 Then
                ACombo1.Items.Clear()
                ACombo1.Items.Add("طاولات")
                ACombo1.Items.Add("سفري")
                ACombo1.Items.Add("توصيل")
                Activation_Item(1)
                ACombo1.Text = DG.Item(Col, Row).Value
            ElseIf Col = 4 Then
                ACombo1.Items.Clear()
                ACombo1.Items.Add("نقداً")
                ACombo1.Items.Add("بطاقة إئتمان")
                ACombo1.Items.Add("على الحساب")
                Activation_Item(1)
                ACombo1.Text = DG.Item(Col, Row).Value
            Else
                Activation_Item(2)
                Text1.Text = DG.Item(Col, Row).Value
                ' Puts the caret after the existing text.
                SendKeys.Send("{End}")
            End If
        Else
            If Col = 0 Then
                ACombo1.Items.Clear()
                ACombo1.Items.Add("طاولات")
                ACombo1.Items.Add("سفري")
                ACombo1.Items.Add("توصيل")
                Activation_Item(1)
                ACombo1.Text = ""
                ' Replays the typed key into the newly focused editor, so the first keystroke is
                ' not lost.
                SendKeys.Send(KeyCode)
            ElseIf Col = 4 Then
                ACombo1.Items.Clear()
                ACombo1.Items.Add("نقداً")
                ACombo1.Items.Add("بطاقة إئتمان")
                ACombo1.Items.Add("على الحساب")
                Activation_Item(1)
                ACombo1.Text = ""
                SendKeys.Send(KeyCode)
            Else
                Activation_Item(2)
                Text1.Text = ""
                SendKeys.Send(KeyCode)
                SendKeys.Send("{End}")
            End If
        End If
    End Sub

    Private Sub S_Enabled()
        On Error Resume Next
        If DG.RowCount > 0 Then
            P02.Enabled = True
            P06.Enabled = True
            P09.Enabled = True
            P10.Enabled = True
            cmdSave.Enabled = True
        Else
            P02.Enabled = False
            P06.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
            cmdSave.Enabled = False
        End If
        ' With no invoice number chosen, P06, P09 and P10 stay disabled even when rows exist.
        If NumInv.Text = "" Then
            P06.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
        End If
        ' Visibility follows ELVIZA22 alone, independent of the row count.
        cmdSave.Visible = ELVIZA22
    End Sub

    ''' <summary>
    ''' Recomputes every total from the grid rows; called after each cell commit and row delete.
    ''' </summary>
    Private Sub SumNumbers()
        Dim i As Integer
        On Error Resume Next
        Eatin = 0
        Takeaway = 0
        Delivery = 0

        NoInv.Text = 0
        NoVAT = 0
        Money.Text = 0
        SolM.Text = 0
        RMoney.Text = 0
        Total.Text = 0

        ' An empty grid still refreshes the status labels, showing zeros.
        If DG.RowCount <= 0 Then GoTo line

        For i = 0 To DG.RowCount - 1
            If DG.Item(5, i).Value = "08" Then
                Eatin = Eatin + Val(DG.Item(2, i).Value)
            ElseIf DG.Item(5, i).Value = "09" Then
                Takeaway = Takeaway + Val(DG.Item(2, i).Value)
            ElseIf DG.Item(5, i).Value = "10" Then
                Delivery = Delivery + Val(DG.Item(2, i).Value)
            End If
            If Val(DG.Item(6, i).Value) = 0 Then
                Money.Text = Val(Money.Text) + Val(DG.Item(2, i).Value)
            ElseIf Val(DG.Item(6, i).Value) = 1 Then
                SolM.Text = Val(SolM.Text) + Val(DG.Item(2, i).Value)
            ElseIf Val(DG.Item(6, i).Value) = 2 And DG.Item(1, i).Value = "غير مسدد" Then
                RMoney.Text = Val(RMoney.Text) + Val(DG.Item(2, i).Value)
            End If
            ' Tax per row is amount times rate: 50 at 15 gives 7.5. Rows carrying the tax label in
            ' column 1 also add their whole amount.
            NoInv.Text = Val(NoInv.Text) + Val(DG.Item(2, i).Value) * Val(DG.Item(3, i).Value) / 100
            If DG.Item(1, i).Value = "ضريبة" Then NoInv.Text = Val(NoInv.Text) + Val(DG.Item(2, i).Value)

            ' Zero-rate rows count as untaxed sales, except rows whose column 1 holds one of the
            ' three adjustment labels.
            If Val(DG.Item(3, i).Value) = 0 And DG.Item(1, i).Value <> "حسم" And DG.Item(1, i).Value <> "ضريبة" And DG.Item(1, i).Value <> "إضافي" Then NoVAT = NoVAT + Val(DG.Item(2, i).Value)
        Next i
        NoVAT = Math.Round(NoVAT, Users_Digits)
        Eatin = Math.Round(Eatin, Users_Digits)
        Takeaway = Math.Round(Takeaway, Users_Digits)
        Delivery = Math.Round(Delivery, Users_Digits)
        SolM.Text = Math.Round(Val(SolM.Text), Users_Digits)
        Money.Text = Math.Round(Val(Money.Text), Users_Digits)
        RMoney.Text = Math.Round(Val(RMoney.Text), Users_Digits)
        ' Total is the sum of the already rounded cash, card and unpaid amounts.
        Total.Text = Math.Round(Val(Money.Text) + Val(SolM.Text) + Val(RMoney.Text), Users_Digits)
        NoInv.Text = Math.Round(Val(NoInv.Text), Users_Digits)
line:
        SEatin.Text = "طاولات : " & Eatin
        STakeaway.Text = "سفري : " & Takeaway
        SDelivery.Text = "توصيل : " & Delivery
    End Sub

    Private Sub FrmIAA33_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If (e.KeyCode = Keys.F5) Then
            Ref()
        ElseIf (e.KeyCode = Keys.Insert And Users_Check(22) = True) Then
            If DG.RowCount > 0 Then
                ' The new row goes below the current one. The current row index does not move, so
                ' CurrentRow.Index + 1 is the new row.
                DG.Rows.Insert(DG.CurrentRow.Index + 1)
                ' Copies the order type and payment labels and codes, so the new row falls in the
                ' same totals. Amount, rate and text start empty, so the totals stay unchanged
                ' until they are edited.
                DG.Item(0, DG.CurrentRow.Index + 1).Value = DG.Item(0, DG.CurrentRow.Index).Value
                DG.Item(4, DG.CurrentRow.Index + 1).Value = DG.Item(4, DG.CurrentRow.Index).Value
                DG.Item(5, DG.CurrentRow.Index + 1).Value = DG.Item(5, DG.CurrentRow.Index).Value
                DG.Item(6, DG.CurrentRow.Index + 1).Value = DG.Item(6, DG.CurrentRow.Index).Value
                DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(DG.CurrentCell.ColumnIndex)
            End If
        End If
    End Sub
    Private Sub FrmIAA33_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Is_SP is held False only while Read_Text fills NumInv.
        Is_SP = False
        Read_Text(Me.NumInv, "ACC_S", "NumInv")
        ' The blank entry lets the invoice number be cleared.
        NumInv.Items.Add("")
        Is_SP = True
        SDate.Value = Now.Date
    End Sub

    Private Sub FrmIAA33_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub


#Region ""

    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                ' Commits first, then moves to the next column from CCell. A result of -1 wraps to
                ' the next row.
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                ' Closes without writing; clearing the flag stops a later grid click from
                ' committing this text.
                bDoNotEdit = False
                Text1.Visible = False
                DG.Focus()
            Case Keys.Up
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                ' Sent after focus returns, so the grid moves the row rather than the text box.
                SendKeys.Send("{Up}")
            Case Keys.Down
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                SendKeys.Send("{Down}")
        End Select
    End Sub

    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                ACombo1.Visible = False
                DG.Focus()
        End Select
    End Sub
#End Region

#Region "Grids Handles"

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If DG.RowCount > 0 Then
            If e.KeyCode = Keys.F2 Then
                pEditGrid(Chr(e.KeyCode), DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.F8 And Users_Check(22) = True Then
                DG.Rows.RemoveAt(DG.CurrentRow.Index)
                ' Totals are refreshed at once so the removed row no longer counts.
                SumNumbers()
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 0 And Users_Check(22) = True Then
                ACombo1.Items.Clear()
                ACombo1.Items.Add("طاولات")
                ACombo1.Items.Add("سفري")
                ACombo1.Items.Add("توصيل")
                Activation_Item(1)
                ACombo1.Text = DG.Item(0, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 4 And Users_Check(22) = True Then
                ACombo1.Items.Clear()
                ACombo1.Items.Add("نقداً")
                ACombo1.Items.Add("بطاقة إئتمان")
                ACombo1.Items.Add("على الحساب")
                Activation_Item(1)
                ACombo1.Text = DG.Item(4, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.Enter Then
                ' Stops the grid from also handling Enter; the move is done here through CCell.
                e.SuppressKeyPress = True
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
                Application.DoEvents()
            End If
        End If
    End Sub

    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.CurrentCell.ColumnIndex = 0 And Users_Check(22) = True Then
            ACombo1.Items.Clear()
            ACombo1.Items.Add("طاولات")
            ACombo1.Items.Add("سفري")
            ACombo1.Items.Add("توصيل")
            Activation_Item(1)
            ACombo1.Text = DG.Item(0, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 4 And Users_Check(22) = True Then
            ACombo1.Items.Clear()
            ACombo1.Items.Add("نقداً")
            ACombo1.Items.Add("بطاقة إئتمان")
            ACombo1.Items.Add("على الحساب")
            Activation_Item(1)
            ACombo1.Text = DG.Item(4, DG.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub DG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        On Error Resume Next
        If bDoNotEdit = True Then PSetCellValue(LastCol, LastRow)
    End Sub

    Private Sub DG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG.KeyPress
        On Error Resume Next
        pEditGrid(e.KeyChar, DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
    End Sub

    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
#End Region
End Class
