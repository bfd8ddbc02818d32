Imports System.Data.SqlClient

Partial Public Class FrmQUABELIX1
    Inherits System.Windows.Forms.Form

    Private Sub CmdCashs()
        Dim Dates As Date
        If Users_EmpChk(97) Then
            Dates = Now.Date
            ' Before 06:00 the sale is dated the previous day, so sales after midnight stay on the
            ' same business day. For example, 02:30 on the 10th is dated the 9th.
            If Now.Hour <= 5 Then Dates = DateAdd("D", -1, Now.Date)
            If SDate.Value <> Dates Then
                SDate.Value = Dates
                ' The pay-time data is reloaded only when the date actually changed, so repeated
                ' payments on one day skip the reload.
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)

            End If
        End If
        If Users_Check(23) Then
            If Audit.Checked = False Then
                ' With Audit checked, MVAT is added to the net. Without it, the net is total -
                ' SolH + SolOther.
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
            ' Payment is the amount that rounds the net to the nearest multiple of
            ' Users_ACC_T_Num7. For example, net 47.30 with step 0.5 gives Round(94.6)=95, so 47.5
            ' - 47.3 = 0.2. Math.Round rounds midpoints to even, so 47.25 gives 94.5, then 94,
            ' then 47.0, which is an adjustment of -0.25.
            Payment = Math.Round(Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text), Users_Digits)
            If Audit.Checked = False Then
                ' The first net was only needed to find the rounding adjustment. The net is
                ' rebuilt here with Payment added, and SolH is still subtracted.
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If
        ' For cash, the whole rounded net is both the amount due and the cash received. Credit and
        ' debit are zero.
        SolD = SolNet.Text
        SolPay = SolNet.Text
        PCash = SolD
        PCredit = 0
        PDebit = 0
        PayE = "Cash"
        Send = True
        ' Save sets Ok, so the form closes only after a successful save.
        Call Save(True)
        If Ok Then Me.Close()
    End Sub
    Private Sub CmdCash_Click(sender As System.Object, e As System.EventArgs) Handles CmdCash.Click
        Call CmdCashs()
        BBarCode.Focus()
    End Sub
    Private Sub CmdCredit_Click(sender As System.Object, e As System.EventArgs) Handles CmdCredit.Click
        Dim Dates As Date

        If Users_EmpChk(97) Then
            Dates = Now.Date
            If Now.Hour <= 5 Then Dates = DateAdd("D", -1, Now.Date)
            If SDate.Value <> Dates Then
                SDate.Value = Dates
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)

            End If
        End If
        If Users_Check(23) Then
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
            Payment = Math.Round(Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text), Users_Digits)
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If
        ' For card, nothing is taken in cash and the whole net goes to PCredit.
        SolD = 0
        SolPay = SolNet.Text
        PCash = 0
        PCredit = SolPay
        PDebit = 0
        PayE = "Credit"
        Send = True
        Call Save(True)
        BBarCode.Focus()
        If Ok Then Me.Close()
    End Sub
    Private Sub CmdAccount_Click(sender As System.Object, e As System.EventArgs) Handles CmdAccount.Click
        Dim Dates As Date

        If Users_EmpChk(97) Then
            Dates = Now.Date
            If Now.Hour <= 5 Then Dates = DateAdd("D", -1, Now.Date)
            If SDate.Value <> Dates Then
                SDate.Value = Dates
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)

            End If
        End If
        If Users_Check(23) Then
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
            Payment = Math.Round(Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text), Users_Digits)
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If
        ' For on account, only PayE changes here. The SolD, SolPay and P* amounts keep whatever
        ' values they already had.
        PayE = "Debit"
        Send = True
        Call Save(True)
        BBarCode.Focus()
        If Ok Then Me.Close()
    End Sub
    Private Sub CmdCalc_Click(sender As System.Object, e As System.EventArgs) Handles CmdCalc.Click
        Dim Ks As New Calculator

        If Ks.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' The calculator result is applied only to grid columns 8 and above, and only when the
            ' grid has rows.
            If DG1.Rows.Count > 0 AndAlso DG1.CurrentCell.ColumnIndex >= 8 Then
                If Not ELVIZA22 Then
                    ' Columns 12 and 13, and column 8 on rows of type P or PP, are left unchanged
                    ' unless the matching permission is held.
                    If (DG1.CurrentCell.ColumnIndex = 12 Or DG1.CurrentCell.ColumnIndex = 13) And Not Users_EmpChk(91) Then Exit Sub
                    If DG1.Item(5, DG1.CurrentRow.Index).Value = "P" And DG1.CurrentCell.ColumnIndex = 8 And Not Users_Check(17) Then Exit Sub
                    If DG1.Item(5, DG1.CurrentRow.Index).Value = "PP" And DG1.CurrentCell.ColumnIndex = 8 And Not Users_Check(17) Then Exit Sub
                End If
                ' Text1 carries the calculator value into PSetCellValue for the current cell.
                Text1.Text = Ks.LBlDisplay.Text
                Text1.Visible = True
                PSetCellValue(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index)
            End If
        End If

        BBarCode.Focus()
    End Sub

    Private Sub CmdNew_Click(sender As System.Object, e As System.EventArgs) Handles CmdNew.Click
        Dim Ks As FrmSMA3
        ' Ok starts true, so a new bill proceeds when no save prompt appears. It is read again
        ' after S_Save.
        Ok = True
        If CmdCash.Enabled And Users_Check(0) Then
            ' Yes saves and then continues. No continues without saving. Cancel leaves the current
            ' bill as it is.
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.Question + vbYesNoCancel, STitle)
            If T_NumRec = MsgBoxResult.Cancel Then Exit Sub
            Cursor = Cursors.WaitCursor
            If T_NumRec = MsgBoxResult.Yes Then S_Save(False, True) 'النقل إلى المستند إذا لم يتم الحفظ و الإختيار بنعم
        End If
        If Ok Then
            Ks = New FrmSMA3
            Ks.xMain = True
            ' If the FrmSMA3 dialog is cancelled, this form closes. The cursor is reset first
            ' because Exit Sub skips the reset at the end.
            If Ks.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then tFoFo = FoFo Else Cursor = Cursors.Default : Me.Close() : Exit Sub
            New_Edit(18) = True
            ' NumRec 0 marks the bill as new before Fill_Card runs.
            NumRec = 0
            Fill_Card()
            GroupBox1.Focus()
        End If
        Cursor = Cursors.Default
    End Sub
    Private Sub PrintPageHandler1(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)
        On Error Resume Next
        Dim myFont As New System.Drawing.Font("Tahoma", 8)
        Dim myFont1 As New System.Drawing.Font("Tahoma", 8, FontStyle.Bold)
        Dim StringFormat As New StringFormat
        StringFormat.Alignment = StringAlignment.Center
        StringFormat.LineAlignment = StringAlignment.Center
        StringFormat.Trimming = StringTrimming.EllipsisCharacter
        StringFormat.FormatFlags = StringFormatFlags.DirectionRightToLeft
        StringFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString("الرقم : " & PayTime.Text, myFont, Brushes.Black, 30, 10, StringFormat)
        ' Each payment label has its own x position to suit its length.
        If PayE = "Cash" Then
            e.Graphics.DrawString("(نقداً)", myFont, Brushes.Black, 220, 10, StringFormat)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(بطاقة إئتمان)", myFont, Brushes.Black, 180, 10, StringFormat)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(على الحساب)", myFont, Brushes.Black, 175, 10, StringFormat)
        End If
        StringFormat.Alignment = StringAlignment.Near
        If PayE = "Debit" Then
            ' For on account, the account name is printed after the table.
            e.Graphics.DrawString("الطاولة : " & Customer.Text & " - " & SName.Text, myFont1, Brushes.Black, New RectangleF(5, 30, 260, 20), StringFormat)
        Else
            e.Graphics.DrawString("الطاولة : " & Customer.Text, myFont1, Brushes.Black, New RectangleF(5, 30, 260, 20), StringFormat)
        End If
        gStr = "باقي : " & tMensure
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 50, 65, 20))
        e.Graphics.DrawString(gStr, myFont1, Brushes.Black, New RectangleF(5, 50, 65, 20), StringFormat)
        gStr = "مقبوض : " & tColor
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(70, 50, 100, 20))
        e.Graphics.DrawString(gStr, myFont1, Brushes.Black, New RectangleF(70, 50, 100, 20), StringFormat)
        gStr = "مجموع : " & SolNet.Text
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(170, 50, 100, 20))
        e.Graphics.DrawString(gStr, myFont1, Brushes.Black, New RectangleF(170, 50, 100, 20), StringFormat)
        StringFormat.Alignment = StringAlignment.Center
        If SalesMan.Text <> "" Then e.Graphics.DrawString("المضيف : " & SalesMan.Text, myFont1, Brushes.Black, New RectangleF(5, 70, 265, 30), StringFormat)
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, myFont1, Brushes.Black, New RectangleF(5, 90, 265, 30), StringFormat)

        ' The receipt always fits on one page.
        e.HasMorePages = False
    End Sub

End Class
