Imports System.Drawing.Printing

Partial Public Class FrmQUABELIX2
    Inherits System.Windows.Forms.Form

    Private Sub CmdCustomer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCustomer.Click
        Dim AddCustomer As New FrmALA5
        tCode = ""
        tName = ""
        i = AddCustomer.ShowDialog(Me)

        ' A dialog result of 1 (OK) or 6 (Yes) takes the selected row. Any other result keeps the
        ' current customer, but the totals are still summed again.
        If i = 1 Or i = 6 Then
            CCode = AddCustomer.DG.Item(1, AddCustomer.DG.CurrentRow.Index).Value
            Discount = AddCustomer.DG.Item(9, AddCustomer.DG.CurrentRow.Index).Value
            NCustomer = AddCustomer.DG.Item(0, AddCustomer.DG.CurrentRow.Index).Value
            Customer.Text = AddCustomer.DG.Item(2, AddCustomer.DG.CurrentRow.Index).Value
        End If

        SumNumbers()

        BBarCode.Focus()
    End Sub

    Private Sub CmdDraftSaves()
        On Error Resume Next
        ' These two values are printed on the receipt as received and remaining, so a draft prints
        ' them as 0.
        tColor = 0
        tMensure = 0
        If Users_Check(25) = True Then
            Open_Net()
            ' A blank invoice number skips Is_Older and the re-reads below.
            If Trim(NumInv.Text) = "" Then Ok = True : GoTo 100

            Is_Older()
100:

            If Not Ok Then
                Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            End If

            ' Sections are printed before the draft is saved.
            Print_Sections()

            Send = False
            S_Save(True)
        Else
            Send = False
            S_Save(True, True)
        End If
    End Sub

    Private Sub CmdDraftSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDraftSave.Click
        CmdDraftSaves()
    End Sub

    Private Sub CmdCashs()
        If Users_EmpChk(97) = True Then
            Dim Yesterday As Date = Now.Date
            ' Up to 05:59 the sale is dated to the previous day, so a shift that runs past
            ' midnight keeps one business date.
            If Now.Hour <= 5 Then Yesterday = DateAdd("D", -1, Now.Date)


            ' PayTime is read again only after the date changes, because it is looked up by
            ' SDate.Value.
            If SDate.Value <> Yesterday Then SDate.Value = Yesterday : Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If

        If Users_Check(23) = True Then

            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
            ' Rounds the net total to the nearest multiple of Users_ACC_T_Num7 and keeps the
            ' difference in Payment. For example, with a net of 12.37 and a step of 0.25, 12.37 /
            ' 0.25 = 49.48 rounds to 49, and 49 * 0.25 = 12.25, so Payment is -0.12. Math.Round
            ' rounds halves to even by default.
            Payment = Math.Round((Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7) - Val(SolNet.Text), Users_Digits)

            If Audit.Checked = False Then
                ' The net is rebuilt with Payment added in, so the 12.37 from the example becomes
                ' 12.25. SolD and SolPay below read this rebuilt value.
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If

        ' If Users_Check(23) is false, SolNet keeps whatever value it already showed. The
        ' assignment converts the label text to Double.
        SolD = SolNet.Text
        SolPay = SolNet.Text

        ' A cash sale puts the whole net into PCash and zero into the other two tenders.
        PCash = SolD
        PCredit = 0
        PDebit = 0

        PayE = "Cash"
        Send = True
        Save(True)

        If Ok = True Then
            New_Edit(18) = True
            NumRec = 0
            Fill_Card()
            GroupBox1.Focus()
        End If
    End Sub

    Private Sub CmdCash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCash.Click
        CmdCashs()

        BBarCode.Focus()
    End Sub

    Private Sub CmdCredit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCredit.Click

        If Users_EmpChk(97) = True Then
            Dim Yesterday As Date = Now.Date
            If Now.Hour <= 5 Then Yesterday = DateAdd("D", -1, Now.Date)


            If SDate.Value <> Yesterday Then SDate.Value = Yesterday : Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If

        If Users_Check(23) = True Then

            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
            Payment = Math.Round((Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7) - Val(SolNet.Text), Users_Digits)

            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If

        SolD = 0
        SolPay = SolNet.Text

        PCash = 0
        ' A card sale puts the net into PCredit and leaves SolD at 0.
        PCredit = SolPay
        PDebit = 0

        PayE = "Credit"
        Send = True
        Save(True)

        If Ok = True Then
            New_Edit(18) = True
            NumRec = 0
            Fill_Card()
        End If

        BBarCode.Focus()
    End Sub

    Private Sub CmdAccount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAccount.Click
        If Users_EmpChk(97) = True Then
            Dim Yesterday As Date = Now.Date
            If Now.Hour <= 5 Then Yesterday = DateAdd("D", -1, Now.Date)


            If SDate.Value <> Yesterday Then SDate.Value = Yesterday : Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If

        If Users_Check(23) = True Then

            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
            Payment = Math.Round((Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7) - Val(SolNet.Text), Users_Digits)

            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If

        PayE = "Debit"
        Send = True
        Save(True)

        If Ok = True Then
            New_Edit(18) = True
            NumRec = 0
            Fill_Card()
        End If

        BBarCode.Focus()
    End Sub

    Private Sub CmdCalc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCalc.Click
        Dim Calc As New Calculator
        If Calc.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' Only cells at column index 8 or higher take a calculator result.
            If DG1.Rows.Count > 0 And DG1.CurrentCell.ColumnIndex >= 8 Then
                If ELVIZA22 = False Then
                    ' Columns 12 and 13 also need Users_EmpChk(91).
                    If (DG1.CurrentCell.ColumnIndex = 12 Or DG1.CurrentCell.ColumnIndex = 13) And Users_EmpChk(91) = False Then Exit Sub
                    ' Rows marked "P" or "PP" in column 5 need Users_Check(17) before column 8 can
                    ' change.
                    If DG1.Item(5, DG1.CurrentRow.Index).Value = "P" And DG1.CurrentCell.ColumnIndex = 8 And Users_Check(17) = False Then Exit Sub
                    If DG1.Item(5, DG1.CurrentRow.Index).Value = "PP" And DG1.CurrentCell.ColumnIndex = 8 And Users_Check(17) = False Then Exit Sub
                End If
                ' The calculator result goes through Text1 into PSetCellValue for the current
                ' cell.
                Text1.Text = Calc.LBlDisplay.Text
                Text1.Visible = True
                PSetCellValue(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index)
            End If
        End If
        BBarCode.Focus()
    End Sub

    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        ' Ok is set first, so a No reply still clears the form without saving.
        Ok = True

        If CmdCash.Enabled = True And Users_Check(0) = True Then
            ' AbortRetryIgnore (2) plus OkCancel (1) gives 3, which is the Yes/No/Cancel button
            ' set. The reply is then 2 for Cancel, 6 for Yes and 7 for No.
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Question + MsgBoxStyle.OkCancel, STitle)

            If T_NumRec = 2 Then Exit Sub
            ' The cursor is set only after the Cancel exit, so it is never left as a wait cursor.
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = 6 Then S_Save(False, True)
        End If

        If Ok = True Then
            New_Edit(18) = True
            NumRec = 0
            Fill_Card()
            GroupBox1.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub PrintPageHandler1(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        On Error Resume Next

        Dim Fnt As New System.Drawing.Font("Tahoma", 8)
        Dim FntB As New System.Drawing.Font("Tahoma", 8, FontStyle.Bold)

        Dim sf As New StringFormat()
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf.Trimming = StringTrimming.EllipsisCharacter
        sf.FormatFlags = StringFormatFlags.DirectionRightToLeft
        ' This replaces the Center alignment set above. With the right-to-left flag, Far anchors
        ' the text at the given point.
        sf.Alignment = StringAlignment.Far

        e.Graphics.DrawString("الرقم : " & PayTime.Text, Fnt, Brushes.Black, 30, 10, sf)
        ' Each branch jumps to 100, so at most one payment label is printed. The x position
        ' differs for each label.
        If PayE = "Cash" Then e.Graphics.DrawString("(نقداً)", Fnt, Brushes.Black, 220, 10, sf) : GoTo 100
        If PayE = "Credit" Then e.Graphics.DrawString("(بطاقة إئتمان)", Fnt, Brushes.Black, 180, 10, sf) : GoTo 100
        If PayE = "Debit" Then e.Graphics.DrawString("(على الحساب)", Fnt, Brushes.Black, 175, 10, sf) : GoTo 100
100:
        sf.Alignment = StringAlignment.Near

        e.Graphics.DrawString("الزبون : " & Customer.Text, FntB, Brushes.Black, New RectangleF(5, 30, 260, 20), sf)

        gStr = "باقي : " & tMensure
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 50, 65, 20))
        e.Graphics.DrawString(gStr, FntB, Brushes.Black, New RectangleF(5, 50, 65, 20), sf)

        gStr = "مقبوض : " & tColor
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(70, 50, 100, 20))
        e.Graphics.DrawString(gStr, FntB, Brushes.Black, New RectangleF(70, 50, 100, 20), sf)

        gStr = "مجموع : " & SolNet.Text
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(170, 50, 100, 20))
        e.Graphics.DrawString(gStr, FntB, Brushes.Black, New RectangleF(170, 50, 100, 20), sf)

        sf.Alignment = StringAlignment.Center
        If SalesMan.Text <> "" Then e.Graphics.DrawString("المضيف : " & SalesMan.Text, FntB, Brushes.Black, New RectangleF(5, 70, 265, 30), sf)

        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, FntB, Brushes.Black, New RectangleF(5, 90, 265, 30), sf)

        ' The receipt always fits on one page.
        e.HasMorePages = False
    End Sub

End Class
