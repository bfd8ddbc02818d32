Imports System.Data.SqlClient
Imports System.Data.Common
Partial Public Class FrmSNE2
    Inherits System.Windows.Forms.Form

    Private Sub CmdCustomer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCustomer.Click
        Dim Cust As New FrmALE5

        tCode = ""
        tName = ""
        i = Cust.ShowDialog(Me)
        ' 1 and 6 are the OK and Yes dialog results. Any other close keeps the previous customer
        ' but still recalculates the totals.
        If i = 1 Or i = 6 Then
            CCode = Cust.DG(1, Cust.DG.CurrentRow.Index).Value
            Discount = Cust.DG(9, Cust.DG.CurrentRow.Index).Value
            NCustomer = Cust.DG(0, Cust.DG.CurrentRow.Index).Value
            Customer.Text = Cust.DG(2, Cust.DG.CurrentRow.Index).Value
        End If
        SumNumbers()
        BBarCode.Focus()

    End Sub
    Private Sub CmdDraftSaves()
        ' A failing step is skipped and the next one runs, so S_Save is still reached after a
        ' failed lookup.
        On Error Resume Next
        ' tColor and tMensure print as Rec and Ref on the order slip.
        tColor = "0"
        tMensure = "0"
        If Users_Check(25) = True Then

            Open_Net()
            ' A blank invoice number sets Ok, so the stored number and pay time are not read
            ' again.
            If Trim(NumInv.Text) = "" Then Ok = True Else Is_Older()
            If Ok = False Then
                Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            End If
            Print_Sections()
            Send = False
            S_Save(True, False)

        Else
            Send = False
            S_Save(True, True)
        End If
    End Sub
    Private Sub CmdDraftSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDraftSave.Click
        CmdDraftSaves()
    End Sub

    Private Sub CmdCashs()
        Dim Dt, Dts As Date
        If Users_EmpChk(97) = True Then
            Dt = Now.Date
            ' Sales before 06:00 belong to the previous business day. A changed date reloads the
            ' pay-time number for that day.
            If Now.Hour <= 5 Then Dt = DateAdd("D", -1, Now.Date)
            If SDate.Value <> Dt Then SDate.Value = Dt : Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If
        If Users_Check(23) = True Then
            If Audit.Checked = False Then
                ' With Audit checked, MVAT is added to the net. Otherwise only Total, SolOther and
                ' the SolH deduction count.
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
            ' Payment is the adjustment to the nearest multiple of Users_ACC_T_Num7 and may be
            ' negative. With 12.37 and a step of 0.05, 247.4 rounds to 247, giving 12.35 and
            ' Payment -0.02. Math.Round here sends exact halves to the even neighbour.
            Payment = Math.Round(Math.Round((Val(SolNet.Text) / Users_ACC_T_Num7)) * Users_ACC_T_Num7 - (Val(SolNet.Text)), Users_Digits)
            If Audit.Checked = False Then
                ' The net is rebuilt from its parts plus Payment, not from the rounded text, so a
                ' second click does not add the adjustment twice.
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If
        ' The SolNet text is converted to Double implicitly, so it must hold a number at this
        ' point.
        SolD = SolNet.Text
        SolPay = SolNet.Text
        PCash = SolD
        PCredit = 0
        PDebit = 0
        PayE = "Cash"
        ' Send True marks a settlement. Draft saves pass False.
        Send = True
        Save(True)
        ' Ok after Save decides whether the screen is cleared for the next invoice.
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
        Dim Dt, Dts As Date
        If Users_EmpChk(97) = True Then
            Dt = Now.Date
            If Now.Hour <= 5 Then Dt = DateAdd("D", -1, Now.Date)
            If SDate.Value <> Dt Then SDate.Value = Dt : Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If
        If Users_Check(23) = True Then
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
            Payment = Math.Round(Math.Round((Val(SolNet.Text) / Users_ACC_T_Num7)) * Users_ACC_T_Num7 - (Val(SolNet.Text)), Users_Digits)
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If
        ' A card payment records nothing as cash. The whole amount goes to PCredit.
        SolD = 0
        SolPay = SolNet.Text
        PCash = 0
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
        Dim Dt, Dts As Date
        If Users_EmpChk(97) = True Then
            Dt = Now.Date
            If Now.Hour <= 5 Then Dt = DateAdd("D", -1, Now.Date)
            If SDate.Value <> Dt Then SDate.Value = Dt : Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If

        If Users_Check(23) = True Then
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
            Payment = Math.Round(Math.Round((Val(SolNet.Text) / Users_ACC_T_Num7)) * Users_ACC_T_Num7 - (Val(SolNet.Text)), Users_Digits)
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If
        ' "Debit" is the on-account settlement and prints as (CREDIT). "Credit" prints as (CREDIT
        ' CARD).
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

    Private Sub CmdCalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCalc.Click
        Dim Calculator As New Calculator
        If Calculator.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' The calculator only writes into columns 8 and up.
            If DG1.Rows.Count > 0 And DG1.CurrentCell.ColumnIndex >= 8 Then
                ' With ELVIZA22 True the permission checks below are skipped.
                If ELVIZA22 = False Then
                    ' Columns 12 and 13 need Users_EmpChk(91). Column 8 on P or PP rows needs
                    ' Users_Check(17).
                    If ((DG1.CurrentCell.ColumnIndex = 12) Or (DG1.CurrentCell.ColumnIndex = 13)) And Users_EmpChk(91) = False Then Exit Sub
                    If DG1(5, DG1.CurrentRow.Index).Value = "P" And DG1.CurrentCell.ColumnIndex = 8 And Users_Check(17) = False Then Exit Sub
                    If DG1(5, DG1.CurrentRow.Index).Value = "PP" And DG1.CurrentCell.ColumnIndex = 8 And Users_Check(17) = False Then Exit Sub
                End If
                ' The result is staged in Text1 for PSetCellValue to write into the current cell.
                Text1.Text = Calculator.LBlDisplay.Text
                Text1.Visible = True
                Call PSetCellValue(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index)
            End If
        End If
        BBarCode.Focus()
    End Sub

    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        ' Ok starts True, so a No answer, or no prompt at all, still clears the screen.
        Ok = True
        If CmdCash.Enabled = True And Users_Check(0) = True Then
            ' MsgBox returns 2 for Cancel, 6 for Yes and 7 for No. No discards the invoice without
            ' saving.
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, STitle)
            If T_NumRec = 2 Then Exit Sub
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
    Private Sub PrintPageHandler1(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        On Error Resume Next
        Dim infoFont As Font = New Font("Tahoma", 8)
        Dim TitleFont As Font = New Font("Tahoma", 8, FontStyle.Bold)
        Dim sf As New StringFormat()
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf.Trimming = StringTrimming.EllipsisCharacter
        sf.Alignment = StringAlignment.Near 'Jauster en fonction du client a gauche , droite ou au centre
        ' Coordinates are in hundredths of an inch, the default printer page unit. The slip stays
        ' within about 270 units across.
        e.Graphics.DrawString("No : " & PayTime.Text, infoFont, Brushes.Black, 30, 10, sf)
        If PayE = "Cash" Then
            e.Graphics.DrawString("(CASH)", infoFont, Brushes.Black, 220, 10, sf)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(CREDIT CARD)", infoFont, Brushes.Black, 180, 10, sf)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(CREDIT)", infoFont, Brushes.Black, 200, 10, sf)
        End If

        e.Graphics.DrawString("Customer : " & Customer.Text, TitleFont, Brushes.Black, New RectangleF(5, 30, 260, 20), sf)
        gStr = "Req : " & SolNet.Text
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 50, 100, 20))
        e.Graphics.DrawString(gStr, TitleFont, Brushes.Black, New RectangleF(5, 50, 100, 20), sf)
        gStr = "Rec : " & tColor
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(105, 50, 100, 20))
        e.Graphics.DrawString(gStr, TitleFont, Brushes.Black, New RectangleF(105, 50, 100, 20), sf)
        gStr = "Ref : " & tMensure
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(205, 50, 65, 20))
        e.Graphics.DrawString(gStr, TitleFont, Brushes.Black, New RectangleF(205, 50, 65, 20), sf)

        ' The waiter and footer lines are centred. The lines above stay left-aligned.
        sf.Alignment = StringAlignment.Center
        If SalesMan.Text <> "" Then e.Graphics.DrawString("Waiter : " & SalesMan.Text, TitleFont, Brushes.Black, New RectangleF(5, 70, 265, 30), sf)

        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, TitleFont, Brushes.Black, New RectangleF(5, 90, 265, 30), sf)
        ' The slip always fits on one page.
        e.HasMorePages = False
    End Sub

End Class
