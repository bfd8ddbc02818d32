Partial Public Class FrmSNE3
    Inherits System.Windows.Forms.Form


    Private Sub CmdCustomer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCustomer.Click
        Dim X As New FrmALE5
        tCode = "" : tName = ""
        i = X.ShowDialog(Me)
        ' 1 and 6 are DialogResult.OK and DialogResult.Yes.
        If i = 1 Or i = 6 Then
            CCode = X.DG.Item(1, X.DG.CurrentRow.Index).Value
            Discount = X.DG.Item(9, X.DG.CurrentRow.Index).Value
            NCustomer = X.DG.Item(0, X.DG.CurrentRow.Index).Value
            Customer.Text = X.DG.Item(2, X.DG.CurrentRow.Index).Value
        End If
        ' This runs even when the dialog was cancelled.
        SumNumbers() : BBarCode.Focus()
    End Sub

    Private Sub CmdDraftSaves()
        ' Any failing step is skipped, and the save still runs.
        On Error Resume Next
        ' These are printed on the receipt as Rec and Ref.
        tColor = 0 : tMensure = 0
        If Users_Check(25) Then
            Open_Net()
            ' A blank invoice number counts as a new invoice. Otherwise Is_Older is called first.
            If Trim(NumInv.Text) = "" Then
                Ok = True
            Else
                Is_Older()
            End If
            If Not Ok Then
                Read_NumB_Stock_F(LMessage(9), NumB, NumInv.Text)
                Read_PayTime_Stock_F(LMessage(9), SDate.Value, TPay.Text, PayTime.Text)
            End If
            Print_Sections()
            Send = False : S_Save(True, False)
        Else
            Send = False : S_Save(True, True)
        End If
    End Sub


    Private Sub CmdDraftSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDraftSave.Click
        CmdDraftSaves()
    End Sub

    Private Sub CmdCashs()
        Dim X As Date
        If Users_EmpChk(97) Then
            ' Sales made before 06:00 are dated to the previous day. The date only changes when
            ' Users_EmpChk(97) allows it.
            X = Now.Date : If Now.Hour <= 5 Then X = DateAdd("D", -1, Now.Date)
            If SDate.Value <> X Then
                SDate.Value = X
                ' The pay time is reread whenever the date moves, so the receipt number matches
                ' the new date.
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            End If
        End If
        If Users_Check(23) Then
            If Not Audit.Checked Then
                SolNet.Text = Math.Round((Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text)), Users_Digits)
            Else
                SolNet.Text = Math.Round((Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text)), Users_Digits)
            End If
            ' Rounds the net to the nearest multiple of Users_ACC_T_Num7 and keeps only the
            ' difference. For example, a net of 12.30 with a step of 0.25 gives 49.2, rounded to
            ' 49, which is 12.25, so Payment is -0.05. Math.Round uses banker's rounding by
            ' default, so exact halves go to the even multiple.
            Payment = Math.Round(Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text), Users_Digits)
            If Not Audit.Checked Then
                ' The same sum as above plus Payment, so SolNet becomes the rounded amount due.
                ' With Audit checked, MVAT is included.
                SolNet.Text = Math.Round((Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text)), Users_Digits)
            Else
                SolNet.Text = Math.Round((Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text)), Users_Digits)
            End If
        End If

        ' A cash sale puts the whole net into PCash and clears the credit and debit parts.
        SolD = SolNet.Text : SolPay = SolNet.Text
        PCash = SolD : PCredit = 0 : PDebit = 0
        PayE = "Cash"
        ' Payment buttons save with Send True, while drafts save with Send False.
        Send = True
        Save(True)
        ' The screen resets for a new invoice only if Ok is still True after the save.
        If Ok Then
            New_Edit(18) = True
            NumRec = 0
            Fill_Card()
            GroupBox1.Focus()
        End If
    End Sub

    Private Sub CmdCash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCash.Click
        CmdCashs() : BBarCode.Focus()
    End Sub

    Private Sub CmdCredit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCredit.Click
        Dim X As Date
        If Users_EmpChk(97) Then
            X = Now.Date : If Now.Hour <= 5 Then X = DateAdd("D", -1, Now.Date)
            If SDate.Value <> X Then
                SDate.Value = X
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            End If
        End If
        If Users_Check(23) Then
            If Not Audit.Checked Then
                SolNet.Text = Math.Round((Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text)), Users_Digits)
            Else
                SolNet.Text = Math.Round((Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text)), Users_Digits)
            End If
            Payment = Math.Round(Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text), Users_Digits)
            If Not Audit.Checked Then
                SolNet.Text = Math.Round((Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text)), Users_Digits)
            Else
                SolNet.Text = Math.Round((Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text)), Users_Digits)
            End If
        End If

        ' A card sale puts the whole net into PCredit, with nothing in cash.
        SolD = 0 : SolPay = SolNet.Text : PCash = 0 : PCredit = SolPay : PDebit = 0
        PayE = "Credit"
        Send = True
        Save(True)
        If Ok Then
            New_Edit(18) = True
            NumRec = 0
            Fill_Card()
        End If
        BBarCode.Focus()
    End Sub

    Private Sub CmdAccount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAccount.Click
        Dim X As Date
        If Users_EmpChk(97) Then
            X = Now.Date : If Now.Hour <= 5 Then X = DateAdd("D", -1, Now.Date)
            If SDate.Value <> X Then
                SDate.Value = X
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            End If
        End If
        If Users_Check(23) Then
            If Not Audit.Checked Then
                SolNet.Text = Math.Round((Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text)), Users_Digits)
            Else
                SolNet.Text = Math.Round((Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text)), Users_Digits)
            End If
            Payment = Math.Round(Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text), Users_Digits)
            If Not Audit.Checked Then
                SolNet.Text = Math.Round((Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text)), Users_Digits)
            Else
                SolNet.Text = Math.Round((Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text)), Users_Digits)
            End If
        End If
        PayE = "Debit"
        Send = True
        Save(True)
        If Ok Then
            New_Edit(18) = True
            NumRec = 0
            Fill_Card()
        End If
        BBarCode.Focus()
    End Sub

    Private Sub CmdCalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCalc.Click
        Dim X As New Calculator
        If X.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' The calculator fills only column 8 and later columns. SAMER22 bypasses the
            ' permission checks below.
            If DG1.Rows.Count > 0 And DG1.CurrentCell.ColumnIndex >= 8 Then
                If Not SAMER22 Then
                    ' Each Exit Sub here also skips returning focus to the barcode box.
                    If (DG1.CurrentCell.ColumnIndex = 12 Or DG1.CurrentCell.ColumnIndex = 13) And Not Users_EmpChk(91) Then Exit Sub
                    ' Column 8 on rows marked "P" or "PP" needs Users_Check(17).
                    If DG1.Item(5, DG1.CurrentRow.Index).Value = "P" And DG1.CurrentCell.ColumnIndex = 8 And Not Users_Check(17) Then Exit Sub
                    If DG1.Item(5, DG1.CurrentRow.Index).Value = "PP" And DG1.CurrentCell.ColumnIndex = 8 And Not Users_Check(17) Then Exit Sub
                End If
                Text1.Text = X.LBlDisplay.Text : Text1.Visible = True
                PSetCellValue(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index)
            End If
        End If
        BBarCode.Focus()
    End Sub

    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        Ok = True
        ' The prompt appears only while CmdCash is enabled and Users_Check(0) allows it.
        If CmdCash.Enabled And Users_Check(0) Then
            ' AbortRetryIgnore (2) plus OkCancel (1) is 3, which is YesNoCancel. The reply is 6
            ' for Yes, 7 for No and 2 for Cancel.
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel, STitle)
            ' Cancel leaves the invoice as it is, before the cursor changes.
            If T_NumRec = 2 Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            ' Only Yes saves. No still starts a new invoice, because Ok was set True above.
            If T_NumRec = 6 Then S_Save(False, True)
        End If
        If Ok Then
            New_Edit(18) = True
            NumRec = 0
            Fill_Card()
            GroupBox1.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub


    Private Sub PrintPageHandler1(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        On Error Resume Next
        Dim myFont As New Font("Tahoma", 8)
        Dim Font2 As New Font("Tahoma", 8, FontStyle.Bold)
        Dim strFormat As New StringFormat
        strFormat.Alignment = StringAlignment.Center
        strFormat.LineAlignment = StringAlignment.Center
        strFormat.Trimming = StringTrimming.EllipsisCharacter
        ' This overrides the centre alignment set above, so the header lines are left-aligned.
        ' Vertical centring still applies.
        strFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("No : " & PayTime.Text, myFont, Brushes.Black, 30, 10, strFormat)
        ' PayE "Credit" prints as "(CREDIT CARD)" and "Debit" prints as "(CREDIT)". The x offsets
        ' differ only to fit each label's length.
        If PayE = "Cash" Then
            e.Graphics.DrawString("(CASH)", myFont, Brushes.Black, 220, 10, strFormat)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(CREDIT CARD)", myFont, Brushes.Black, 180, 10, strFormat)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(CREDIT)", myFont, Brushes.Black, 200, 10, strFormat)
        End If
        ' Long names are cut with an ellipsis to fit the 260-unit width.
        e.Graphics.DrawString("Customer : " & Customer.Text, Font2, Brushes.Black, New RectangleF(5, 30, 260, 20), strFormat)
        gStr = "Req : " & SolNet.Text
        ' The three boxes sit side by side at x 5 to 105, 105 to 205 and 205 to 270.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 50, 100, 20))
        e.Graphics.DrawString(gStr, Font2, Brushes.Black, New RectangleF(5, 50, 100, 20), strFormat)

        gStr = "Rec : " & tColor
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(105, 50, 100, 20))
        e.Graphics.DrawString(gStr, Font2, Brushes.Black, New RectangleF(105, 50, 100, 20), strFormat)

        gStr = "Ref : " & tMensure
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(205, 50, 65, 20))
        e.Graphics.DrawString(gStr, Font2, Brushes.Black, New RectangleF(205, 50, 65, 20), strFormat)

        ' From here on, lines are centred across the 265-unit width.
        strFormat.Alignment = StringAlignment.Center
        If SalesMan.Text <> "" Then
            e.Graphics.DrawString("Waiter : " & SalesMan.Text, Font2, Brushes.Black, New RectangleF(5, 70, 265, 30), strFormat)
        End If
        ' This stamp uses the print time, not SDate.
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, Font2, Brushes.Black, New RectangleF(5, 90, 265, 30), strFormat)
        ' The receipt is always a single page.
        e.HasMorePages = False
    End Sub

End Class
