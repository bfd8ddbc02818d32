Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms

Partial Public Class FrmSNE1
    Inherits System.Windows.Forms.Form

    Private Sub CmdCashs()
        Dim MyDate As DateTime

        Dim MinDate As DateTime
        Dim MaxDate As DateTime


        If Users_EmpChk(97) Then
            MyDate = Now.Date
            ' Sales made from midnight up to 05:59 are booked on the previous day's date.
            If Now.Hour <= 5 Then
                MyDate = DateAdd("D", -1, Now.Date)
            End If
            ' The pay-time number is reloaded only when the date really changes, so PayTime stays
            ' tied to SDate.
            If SDate.Value <> MyDate Then : SDate.Value = MyDate : Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text) : End If
        End If

        If Users_Check(23) Then
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
            ' Payment is the rounding adjustment that moves the net total to the nearest multiple
            ' of Users_ACC_T_Num7, so it can be negative. For example, 12.37 with a step of 0.25
            ' gives 12.37 / 0.25 = 49.48, which rounds to 49, then 12.25 - 12.37 = -0.12.
            ' Math.Round sends exact halves to the even number.
            Payment = Math.Round(Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text), Users_Digits)
            If Audit.Checked = False Then
                ' The net is rebuilt from the source fields plus the adjustment, so Payment is not
                ' applied twice to SolNet.
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If
        ' The whole net is booked as cash, so both card and account amounts are zeroed.
        SolD = SolNet.Text : SolPay = SolNet.Text
        PCash = SolD : PCredit = 0 : PDebit = 0

        PayE = "Cash"
        Send = True
        Save(True)
        ' Ok is read after Save, so the form stays open whenever Ok is False at that point.
        If Ok Then Me.Close()
    End Sub
    Private Sub CmdCash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCash.Click
        CmdCashs()
        BBarCode.Focus()
    End Sub
    Private Sub CmdCredit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCredit.Click
        Dim MyDate As DateTime
        Dim MinDate As DateTime
        Dim MaxDate As DateTime


        If Users_EmpChk(97) Then
            MyDate = Now.Date
            If Now.Hour <= 5 Then
                MyDate = DateAdd("D", -1, Now.Date)
            End If
            If SDate.Value <> MyDate Then : SDate.Value = MyDate : Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text) : End If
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

        ' For card payment the cash amount SolD stays 0 and the full net goes to PCredit.
        SolD = 0 : SolPay = SolNet.Text : PCash = 0 : PCredit = SolPay : PDebit = 0

        PayE = "Credit"
        Send = True
        Save(True)
        BBarCode.Focus()
        If Ok Then Me.Close()
    End Sub

    Private Sub CmdAccount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAccount.Click
        Dim MyDate As DateTime
        Dim MinDate As DateTime
        Dim MaxDate As DateTime


        If Users_EmpChk(97) Then
            MyDate = Now.Date
            If Now.Hour <= 5 Then
                MyDate = DateAdd("D", -1, Now.Date)
            End If
            If SDate.Value <> MyDate Then : SDate.Value = MyDate : Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text) : End If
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
        ' This path sets none of SolD, SolPay, PCash, PCredit or PDebit, so Save sees whatever
        ' values they already hold.
        PayE = "Debit"
        Send = True
        Save(True)
        BBarCode.Focus()
        If Ok Then Me.Close()
    End Sub

    Private Sub CmdCalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCalc.Click
        Dim Calc As New Calculator
        If Calc.ShowDialog(Me) = DialogResult.OK Then
            ' Only columns 8 and above take a calculator result. When ELVIZA22 is set, the
            ' permission checks below are skipped.
            If DG1.Rows.Count > 0 And DG1.CurrentCell.ColumnIndex >= 8 Then
                If Not ELVIZA22 Then
                    ' Columns 12 and 13 need permission 91. On rows typed "P" or "PP", column 8
                    ' needs permission 17.
                    If (DG1.CurrentCell.ColumnIndex = 12 Or DG1.CurrentCell.ColumnIndex = 13) And Not Users_EmpChk(91) Then
                        Exit Sub
                    ElseIf DG1.Item(5, DG1.CurrentRow.Index).Value = "P" And DG1.CurrentCell.ColumnIndex = 8 And Not Users_Check(17) Then
                        Exit Sub
                    ElseIf DG1.Item(5, DG1.CurrentRow.Index).Value = "PP" And DG1.CurrentCell.ColumnIndex = 8 And Not Users_Check(17) Then
                        Exit Sub
                    End If
                End If
                ' The result goes through Text1 so PSetCellValue writes it the same way as typed
                ' input.
                Text1.Text = Calc.LBlDisplay.Text
                Text1.Visible = True
                PSetCellValue(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index)
            End If
        End If
        BBarCode.Focus()
    End Sub
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        ' Ok starts True so a new order can begin when no save prompt is shown.
        Ok = True
        If CmdCash.Enabled And Users_Check(0) = True Then
            ' Cancel aborts. Yes saves the current order first. No drops it and continues.
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, STitle)
            If T_NumRec = MsgBoxResult.Cancel Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = MsgBoxResult.Yes Then S_Save(False, True)
        End If
        If Ok Then
            Dim NewInv As New FrmSME3
            NewInv.xMain = True
            If NewInv.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                tFoFo = FoFo
            Else
                Me.Cursor = Cursors.Default
                ' If the new-invoice dialog is not confirmed, this screen closes instead of
                ' staying on the old order.
                Me.Close() : Exit Sub
            End If
            New_Edit(18) = True
            ' Record number 0 makes the next save treat the order as new.
            NumRec = 0
            Fill_Card()
            GroupBox1.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub PrintPageHandler1(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' A failing drawing call is skipped and the rest of the slip still prints.
        On Error Resume Next
        Dim MyFont As New Font("Tahoma", 8)
        Dim Myfont1 As New Font("Tahoma", 8, FontStyle.Bold)
        Dim Str As StringFormat = New StringFormat()
        Str.Alignment = StringAlignment.Center
        Str.LineAlignment = StringAlignment.Center
        Str.Trimming = StringTrimming.EllipsisCharacter
        ' Near replaces the Center set above for the header and amount boxes. Center is restored
        ' below for the waiter and footer lines.
        Str.Alignment = StringAlignment.Near
        e.Graphics.DrawString("No : " & PayTime.Text, MyFont, Brushes.Black, 30, 10, Str)
        ' "Credit" prints as CREDIT CARD and "Debit" (customer account) prints as CREDIT.
        If PayE = "Cash" Then
            e.Graphics.DrawString("(CASH)", MyFont, Brushes.Black, 220, 10, Str)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(CREDIT CARD)", MyFont, Brushes.Black, 180, 10, Str)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(CREDIT)", MyFont, Brushes.Black, 200, 10, Str)
        End If
        ' Account slips add SName after the table so the charged account is shown.
        If PayE = "Debit" Then
            e.Graphics.DrawString("Table : " & Customer.Text & " - " & SName.Text, Myfont1, Brushes.Black, New RectangleF(5, 30, 260, 20), Str)
        Else
            e.Graphics.DrawString("Table : " & Customer.Text, Myfont1, Brushes.Black, New RectangleF(5, 30, 260, 20), Str)
        End If
        gStr = "Req : " & SolNet.Text
        ' The three boxes sit side by side from x=5 to x=270 (100 + 100 + 65 wide).
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 50, 100, 20))
        e.Graphics.DrawString(gStr, Myfont1, Brushes.Black, New RectangleF(5, 50, 100, 20), Str)
        gStr = "Rec : " & tColor
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(105, 50, 100, 20))
        e.Graphics.DrawString(gStr, Myfont1, Brushes.Black, New RectangleF(105, 50, 100, 20), Str)
        gStr = "Ref : " & tMensure
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(205, 50, 65, 20))
        e.Graphics.DrawString(gStr, Myfont1, Brushes.Black, New RectangleF(205, 50, 65, 20), Str)
        Str.Alignment = StringAlignment.Center
        If SalesMan.Text <> "" Then
            e.Graphics.DrawString("Waiter : " & SalesMan.Text, Myfont1, Brushes.Black, New RectangleF(5, 70, 265, 30), Str)
        End If
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, Myfont1, Brushes.Black, New RectangleF(5, 90, 265, 30), Str)
        ' The slip always fits on one page.
        e.HasMorePages = False
    End Sub
End Class
