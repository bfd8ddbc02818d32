Imports System.Drawing.Printing

Partial Public Class FrmSNE2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the whole receipt on one page, top to bottom. i is the running vertical position, and
    ''' every block draws relative to it, then moves it down. Content past the page bottom is never
    ''' carried onto another page, because HasMorePages is always set to False.
    ''' </summary>
    Private Sub PrintPageHandler2(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' An error on any line skips only that statement, and printing goes on with the next one.
        On Error Resume Next
        Dim SubH, Ser2, Ser3 As Double
        Dim TG As Integer = 0
        Dim FntN As New Font("Tahoma", 8)
        Dim FntB As New Font("Tahoma", 8, FontStyle.Bold)
        Dim FntH As New Font("Tahoma", 14, FontStyle.Bold)
        Dim FntH2 As New Font("Tahoma", 12, FontStyle.Bold)
        Dim StrFmt As New StringFormat
        StrFmt.Alignment = StringAlignment.Center
        StrFmt.LineAlignment = StringAlignment.Center
        ' Text wider than its cell is cut off with an ellipsis instead of spilling into the next
        ' column.
        StrFmt.Trimming = StringTrimming.EllipsisCharacter
        ' The logo is drawn 135 x 100 at y 5, so the cursor starts at 110 below it. Without a logo
        ' it starts at 10.
        If System.IO.File.Exists(Application.StartupPath & "\Logo.Png") Then
            e.Graphics.DrawImage(Bitmap.FromFile(Application.StartupPath & "\Logo.Png"), 70, 5, 135, 100)
            i = 110
        Else
            i = 10
        End If

        StrFmt.Alignment = StringAlignment.Center

        ' The first header line appears only when there is no logo (i = 10). The logo takes its
        ' place.
        If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), FntH, Brushes.Black, New RectangleF(5, i, 265, 20), StrFmt)
            i += 20
        End If
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), FntN, Brushes.Black, New RectangleF(5, i, 265, 15), StrFmt)
            i += 15
        End If

        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), FntN, Brushes.Black, New RectangleF(5, i, 265, 15), StrFmt)
            i += 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), FntN, Brushes.Black, New RectangleF(5, i, 265, 15), StrFmt)
            i += 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), FntN, Brushes.Black, New RectangleF(5, i, 265, 15), StrFmt)
            i += 15
        End If
        If CheckL16.Checked = True Then
            e.Graphics.DrawString("*** TAKE AWAY ***", FntH, Brushes.Black, New RectangleF(5, i, 265, 30), StrFmt)
            i += 30
        End If
        StrFmt.Alignment = StringAlignment.Near
        i += 10
        e.Graphics.DrawString("No : " & PayTime.Text, FntH, Brushes.Black, 20, i, StrFmt)
        ' "Debit" is labelled "(CREDIT)" here and is shown later as a split of cash, card and
        ' on-account.
        If PayE = "Cash" Then
            e.Graphics.DrawString("(CASH)", FntN, Brushes.Black, 220, i, StrFmt)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(CREDIT CARD)", FntN, Brushes.Black, 180, i, StrFmt)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(CREDIT)", FntN, Brushes.Black, 200, i, StrFmt)
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 1))
        e.Graphics.DrawString("Customer : " & Customer.Text, FntB, Brushes.Black, New RectangleF(5, i + 20, 260, 30), StrFmt)
        ' Users_EmpChk(93) switches between boxed cells and plain horizontal rules. The columns
        ' are Description 5-145, Qty 145-175, Price 175-220 and Amount 220-270.
        If Users_EmpChk(93) = False Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 50, 265, 1))
        End If
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 50, 140, 20))
        StrFmt.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", FntB, Brushes.Black, New RectangleF(5, i + 50, 140, 20), StrFmt)
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i + 50, 30, 20))
        StrFmt.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", FntB, Brushes.Black, New RectangleF(145, i + 50, 30, 20), StrFmt)
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, i + 50, 45, 20))
        StrFmt.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Price", FntB, Brushes.Black, New RectangleF(175, i + 50, 45, 20), StrFmt)
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i + 50, 50, 20))
        StrFmt.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Amount", FntB, Brushes.Black, New RectangleF(220, i + 50, 50, 20), StrFmt)
        i += 70
        If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        With DG1
            For A = 0 To .RowCount - 1
                ' Rows with an empty column 2 print no text, but the rule after them is still
                ' drawn in the rules-only layout.
                If .Item(2, A).Value <> "" Then
                    If Users_Check(20) = True Then
                        ' With Users_Check(20) the price is shown after the row percentage from
                        ' column 10. Example: 50 with 10 gives 50 - 5 = 45, rounded to
                        ' Users_Digits places. The amount column comes straight from column 13.
                        Ser2 = Math.Round(Val(.Item(12, A).Value) - Val(.Item(12, A).Value) * Val(.Item(10, A).Value) / 100, Users_Digits)
                    Else
                        Ser2 = Math.Round(Val(.Item(12, A).Value), Users_Digits)
                    End If

                    Ser3 = Math.Round(Val(.Item(13, A).Value), Users_Digits)
                    ' A row with -1 in column 10 and a zero price prints nothing and takes no
                    ' height, but it still gets the separator rule below.
                    If Val(.Item(10, A).Value) = -1 And Val(.Item(12, A).Value) = 0 Then
                    Else
                        ' With Users_Check(27) each row is 40 high. The second half holds column
                        ' 18, right-aligned under the description. The 20 added here plus the 20
                        ' added after the branch make up that height.
                        If Users_Check(27) Then
                            TG = 40
                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 140, TG))
                            StrFmt.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, A).Value, FntN, Brushes.Black, New RectangleF(5, i, 140, 20), StrFmt)

                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i, 30, TG))
                            StrFmt.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(8, A).Value, FntB, Brushes.Black, New RectangleF(145, i, 30, TG), StrFmt)

                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, i, 45, TG))
                            StrFmt.Alignment = StringAlignment.Far
                            ' Prices and amounts always print with two decimals, whatever
                            ' Users_Digits is.
                            e.Graphics.DrawString(Format(Ser2, "0.00"), FntN, Brushes.Black, New RectangleF(175, i, 45, TG), StrFmt)

                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, TG))
                            StrFmt.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(Ser3, "0.00"), FntN, Brushes.Black, New RectangleF(220, i, 50, TG), StrFmt)

                            If .Item(18, A).Value <> "" Then
                                StrFmt.Alignment = StringAlignment.Far
                                e.Graphics.DrawString(.Item(18, A).Value, FntN, Brushes.Black, New RectangleF(5, i + 20, 140, 20), StrFmt)
                            End If
                            i = i + 20
                        Else
                            TG = 20
                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 140, TG))
                            StrFmt.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, A).Value, FntN, Brushes.Black, New RectangleF(5, i, 140, 20), StrFmt)

                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i, 30, TG))
                            StrFmt.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(8, A).Value, FntB, Brushes.Black, New RectangleF(145, i, 30, TG), StrFmt)

                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, i, 45, TG))
                            StrFmt.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(Ser2, "0.00"), FntN, Brushes.Black, New RectangleF(175, i, 45, TG), StrFmt)

                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, TG))
                            StrFmt.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(Ser3, "0.00"), FntN, Brushes.Black, New RectangleF(220, i, 50, TG), StrFmt)
                        End If
                        i = i + 20
                    End If
                End If
                If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
            Next
        End With
        ' These three amounts stay 0 unless Users_ACC_T_Note5 is set. Each one also needs both its
        ' caption and its amount to be non-empty.
        Dim FDis = 0.0R
        Dim SDis = 0.0R
        Dim TDis = 0.0R
        If Users_ACC_T_Note5 <> "" Then
            If Users_ACC_T_Note2 <> "" And Users_ACC_T_NumDoc2 <> "" Then
                ' An amount with "%" is a percentage of Total minus SolH, otherwise it is a fixed
                ' amount. Example: Total 200, SolH 20 and "5%" give 180 * 5 / 100 = 9.
                If Users_ACC_T_NumDoc2.IndexOf("%") = -1 Then
                    FDis = Val(Users_ACC_T_NumDoc2)
                Else
                    FDis = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc2.Replace("%", "")) / 100, Users_Digits)
                End If

            End If
            If Users_ACC_T_Note3 <> "" And Users_ACC_T_NumDoc3 <> "" Then
                If Users_ACC_T_NumDoc3.IndexOf("%") = -1 Then
                    SDis = Val(Users_ACC_T_NumDoc3)
                Else
                    SDis = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc3.Replace("%", "")) / 100, Users_Digits)
                End If
            End If
            If Users_ACC_T_Note4 <> "" And Users_ACC_T_NumDoc4 <> "" Then
                If Users_ACC_T_NumDoc4.IndexOf("%") = -1 Then
                    TDis = Val(Users_ACC_T_NumDoc4)
                Else
                    TDis = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc4.Replace("%", "")) / 100, Users_Digits)
                End If
            End If
        End If

        '...............Print Total........--------------..........................

        StrFmt.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Sub Total", FntB, Brushes.Black, New RectangleF(5, i, 140, 20), StrFmt)
        StrFmt.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Val(Total.Text), "0.00"), FntB, Brushes.Black, New RectangleF(145, i, 125, 20), StrFmt)
        ' The discount shown is SolH plus Payment. It appears only when it is non-zero and
        ' Users_Check(32) is set.
        SubH = Math.Round(Val(SolH.Text) + Payment, Users_Digits)
        If SubH <> 0 And (Users_Check(32) = True) Then
            i = i + 20
            StrFmt.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Discount", FntB, Brushes.Black, New RectangleF(5, i, 140, 20), StrFmt)
            StrFmt.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(SubH, "0.00") & "-", FntB, Brushes.Black, New RectangleF(145, i, 125, 20), StrFmt)
        End If

        '++++++++++++++++++++++ New VAT ++++++++++++++++++++++++++++++++++++++++++++++++++
        If Users_ACC_T_Note5 <> "" Then


            ' When Note5 is set, the three amounts are taken out of MVAT and each is printed on
            ' its own line. Example: MVAT 30 and FDis 9 give a VAT line of 21.00, then a 9.00 line
            ' under Note2. Lines whose amount is zero are left out.
            If Val(MVAT.Text) - (FDis + SDis + TDis) <> 0 Then
                i = i + 20
                StrFmt.Alignment = StringAlignment.Near
                e.Graphics.DrawString("VAT", FntB, Brushes.Black, New RectangleF(5, i, 140, 20), StrFmt)
                gStr = Format(Val(MVAT.Text) - (FDis + SDis + TDis), "0.00")
                StrFmt.Alignment = StringAlignment.Far
                e.Graphics.DrawString(gStr, FntB, Brushes.Black, New RectangleF(145, i, 125, 20), StrFmt)
            End If


            If FDis <> 0 Then
                i = i + 20
                StrFmt.Alignment = StringAlignment.Near
                e.Graphics.DrawString(Users_ACC_T_Note2, FntB, Brushes.Black, New RectangleF(5, i, 140, 20), StrFmt)
                StrFmt.Alignment = StringAlignment.Far
                e.Graphics.DrawString(Format(FDis, "0.00"), FntB, Brushes.Black, New RectangleF(145, i, 125, 20), StrFmt)
            End If

            If SDis <> 0 Then
                i = i + 20
                StrFmt.Alignment = StringAlignment.Near
                e.Graphics.DrawString(Users_ACC_T_Note3, FntB, Brushes.Black, New RectangleF(5, i, 140, 20), StrFmt)
                StrFmt.Alignment = StringAlignment.Far
                e.Graphics.DrawString(Format(SDis, "0.00"), FntB, Brushes.Black, New RectangleF(145, i, 125, 20), StrFmt)
            End If



            If TDis <> 0 Then
                i = i + 20
                StrFmt.Alignment = StringAlignment.Near
                e.Graphics.DrawString(Users_ACC_T_Note4, FntB, Brushes.Black, New RectangleF(5, i, 140, 20), StrFmt)
                StrFmt.Alignment = StringAlignment.Far
                e.Graphics.DrawString(Format(TDis, "0.00"), FntB, Brushes.Black, New RectangleF(145, i, 125, 20), StrFmt)
            End If

        Else

            If Val(MVAT.Text) <> 0 Then
                i = i + 20
                StrFmt.Alignment = StringAlignment.Near
                e.Graphics.DrawString("VAT", FntB, Brushes.Black, New RectangleF(5, i, 140, 20), StrFmt)
                gStr = Format(Val(MVAT.Text), "0.00")
                StrFmt.Alignment = StringAlignment.Far
                e.Graphics.DrawString(gStr, FntB, Brushes.Black, New RectangleF(145, i, 125, 20), StrFmt)
            End If
        End If
        ' Extra follows the same Users_Check(32) switch as the discount line.
        If Val(SolOther.Text) <> 0 And Users_Check(32) = True Then
            i = i + 20
            StrFmt.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Extra", FntB, Brushes.Black, New RectangleF(5, i, 140, 20), StrFmt)
            StrFmt.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(SolOther.Text), "0.00"), FntB, Brushes.Black, New RectangleF(145, i, 125, 20), StrFmt)
        End If

        StrFmt.Alignment = StringAlignment.Near
        ' Balance and the payment lines are drawn at offsets from i without moving it. Each offset
        ' has to stay in step with the closing rule at i + 80.
        e.Graphics.DrawString("Balance", FntH2, Brushes.Black, New RectangleF(5, i + 20, 140, 20), StrFmt)
        StrFmt.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Val(SolNet.Text), "0.00"), FntH2, Brushes.Black, New RectangleF(145, i + 20, 125, 20), StrFmt)

        ' For "Debit" the receipt shows cash, card and on-account parts plus change. The two i +=
        ' 20 steps push the closing rule to i + 80 just below Change, the same place the other
        ' branch puts it.
        If PayE = "Debit" Then

            StrFmt.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Cash Payment", FntB, Brushes.Black, New RectangleF(5, i + 40, 140, 20), StrFmt)
            StrFmt.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(PCash, "0.00"), FntB, Brushes.Black, New RectangleF(145, i + 40, 125, 20), StrFmt)
            ''''''''''
            i += 20
            StrFmt.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Credit Card Payment", FntB, Brushes.Black, New RectangleF(5, i + 40, 140, 20), StrFmt)
            StrFmt.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(PCredit, "0.00"), FntB, Brushes.Black, New RectangleF(145, i + 40, 125, 20), StrFmt)
            ''''''''''
            StrFmt.Alignment = StringAlignment.Near
            e.Graphics.DrawString("On Account", FntB, Brushes.Black, New RectangleF(5, i + 60, 140, 20), StrFmt)
            StrFmt.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(PDebit, "0.00"), FntB, Brushes.Black, New RectangleF(145, i + 60, 125, 20), StrFmt)
            ''''''''''
            StrFmt.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Change", FntB, Brushes.Black, New RectangleF(5, i + 80, 140, 20), StrFmt)
            StrFmt.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(tMensure), "0.00"), FntB, Brushes.Black, New RectangleF(145, i + 80, 125, 20), StrFmt)
            i += 20
        Else
            StrFmt.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Payment", FntB, Brushes.Black, New RectangleF(5, i + 40, 140, 20), StrFmt)
            StrFmt.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(tColor), "0.00"), FntB, Brushes.Black, New RectangleF(145, i + 40, 125, 20), StrFmt)
            StrFmt.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Change", FntB, Brushes.Black, New RectangleF(5, i + 60, 140, 20), StrFmt)
            StrFmt.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(tMensure), "0.00"), FntB, Brushes.Black, New RectangleF(145, i + 60, 125, 20), StrFmt)
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 80, 265, 1))
        ' The reprint counter is raised and written back to Stock_F each time this page is
        ' rendered, before the copy label is drawn. So the printed count already includes this
        ' print, and nothing is saved when NumRec is 0.
        If NumRec <> 0 Then
            CPay += 1
            Data_UpDate("Stock_F", "[CPay] = " & CPay, " Where [Number] = " & NumRec)
        End If
        ' When Send is False the label reads "Order N Copy", otherwise just "N Copy".
        If Send = False Then
            StrFmt.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Order " & CPay & " Copy", FntB, Brushes.Black, New RectangleF(5, i + 80, 265, 20), StrFmt)

        Else
            StrFmt.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " Copy", FntB, Brushes.Black, New RectangleF(5, i + 80, 265, 20), StrFmt)
        End If
        StrFmt.Alignment = StringAlignment.Center
        ' The time printed is the moment of printing, followed by the current user name.
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, FntB, Brushes.Black, New RectangleF(5, i + 100, 265, 20), StrFmt)
        gStr = "* " & NumInv.Text & " *"
        e.Graphics.DrawString(gStr, FntB, Brushes.Black, New RectangleF(5, i + 120, 265, 20), StrFmt)

        ' Jumps past the copy label, the date line and the invoice number line, so the note starts
        ' clear of them.
        i = i + 160
        ' The note gets one 40-high centered box. Longer text is cut off with an ellipsis.
        If Note.Text.Trim <> "" Then
            StrFmt.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note.Text, FntN, Brushes.Black, New RectangleF(5, i, 265, 40), StrFmt)
            i = i + 40
        End If

        StrFmt.Alignment = StringAlignment.Center
        ' Up to five footer lines, 15 high each. Empty ones take no space.
        For I1 = 0 To 4
            If Users_ACC_T_Users_Footer(I1) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(I1), FntN, Brushes.Black, New RectangleF(5, i, 265, 15), StrFmt)
                i = i + 15
            End If

        Next
        e.HasMorePages = False
    End Sub

End Class
