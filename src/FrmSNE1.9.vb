Imports System.Data.SqlClient
Imports System.IO
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Data.SQLite
Imports MySql.Data.MySqlClient
Partial Public Class FrmSNE1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the whole receipt on one page. The field i is the running vertical position in page
    ''' units, and each block moves it down by its own height.
    ''' </summary>
    Private Sub PrintPageHandler2(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Any statement that throws is skipped and drawing carries on, so a bad cell or missing
        ' value leaves a gap instead of stopping the print.
        On Error Resume Next
        Dim RowHeight As Integer = 0
        Dim FntCompName As New Font("Tahoma", 8)
        Dim FntHead As New Font("Tahoma", 8, FontStyle.Bold)
        Dim FntHead1 As New Font("Tahoma", 14, FontStyle.Bold)
        Dim FntHead2 As New Font("Tahoma", 12, FontStyle.Bold)
        Dim FormatRight As New StringFormat
        Dim S1 As Double
        Dim S2 As Double
        Dim S3 As Double
        Dim S4 As Double
        Dim S5 As Double
        ' One StringFormat is shared by every draw, so each draw sets Alignment first.
        ' LineAlignment stays Center throughout, so text drawn at a point (as in the order-number
        ' line) is centred vertically on i, not hung below it.
        FormatRight.Alignment = StringAlignment.Center
        FormatRight.LineAlignment = StringAlignment.Center
        FormatRight.Trimming = StringTrimming.EllipsisCharacter

        ' The logo fills y 5 to 105, so text starts at 110 under it, or at 10 when there is no
        ' logo file.
        If File.Exists(Application.StartupPath & "\Logo.Png") = True Then
            e.Graphics.DrawImage(Image.FromFile(Application.StartupPath & "\Logo.Png"), 70, 5, 135, 100)
            i = 110
        Else
            i = 10
        End If


        FormatRight.Alignment = StringAlignment.Center
        If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), FntHead1, Brushes.Black, New RectangleF(5, i, 265, 20), FormatRight)
            i = i + 20
        End If
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), FntCompName, Brushes.Black, New RectangleF(5, i, 265, 15), FormatRight)
            i = i + 15
        End If

        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), FntCompName, Brushes.Black, New RectangleF(5, i, 265, 15), FormatRight)
            i = i + 15
        End If

        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), FntCompName, Brushes.Black, New RectangleF(5, i, 265, 15), FormatRight)
            i = i + 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), FntCompName, Brushes.Black, New RectangleF(5, i, 265, 15), FormatRight)
            i = i + 15
        End If

        FormatRight.Alignment = StringAlignment.Near
        i = i + 10
        ' The payment label shares the order-number line. Its x is chosen per label length so it
        ' ends near the right edge. "Debit" is labelled "(CREDIT)" and later gets the
        ' split-payment block.
        e.Graphics.DrawString("No : " & Customer.Text, FntHead1, Brushes.Black, 20, i, FormatRight)
        If PayE = "Cash" Then
            e.Graphics.DrawString("(CASH)", FntCompName, Brushes.Black, 220, i, FormatRight)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(CREDIT CARD)", FntCompName, Brushes.Black, 180, i, FormatRight)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(CREDIT)", FntCompName, Brushes.Black, 200, i, FormatRight)
        End If

        If CCode.Text <> "" Then
            i = i + 20
            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Persons Qty : " & CCode.Text, FntCompName, Brushes.Black, New RectangleF(5, i, 260, 20), FormatRight)

        End If

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 1))

        If Pay <> 0 Then
            i = i + 20
            FormatRight.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Customer VIP : " & GroupBox3.Text, FntHead, Brushes.Black, New RectangleF(5, i, 260, 20), FormatRight)

        End If
        If PayE = "Debit" Then
            i = i + 20
            FormatRight.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Account : " & SName.Text, FntHead, Brushes.Black, New RectangleF(5, i, 260, 20), FormatRight)

        End If
        FormatRight.Alignment = StringAlignment.Far
        ' The date is right-aligned and the waiter left-aligned in the same row, and i is not
        ' advanced between them.
        e.Graphics.DrawString(Now.ToShortDateString, FntHead, Brushes.Black, New RectangleF(5, i + 20, 260, 30), FormatRight)


        FormatRight.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Waiter : " & SalesMan.Text, FntCompName, Brushes.Black, New RectangleF(5, i + 20, 260, 30), FormatRight)


        ' Users_EmpChk(93) switches between boxed cells (True) and thin horizontal rules (False).
        ' The columns are Description 5–145, Qty 145–175, Price 175–220 and Amount 220–270.
        If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 50, 265, 1))

        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 50, 140, 20))
        FormatRight.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", FntHead, Brushes.Black, New RectangleF(5, i + 50, 140, 20), FormatRight)

        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i + 50, 30, 20))
        FormatRight.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", FntHead, Brushes.Black, New RectangleF(145, i + 50, 30, 20), FormatRight)


        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, i + 50, 45, 20))
        FormatRight.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Price", FntHead, Brushes.Black, New RectangleF(175, i + 50, 45, 20), FormatRight)


        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i + 50, 50, 20))
        FormatRight.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Amount", FntHead, Brushes.Black, New RectangleF(220, i + 50, 50, 20), FormatRight)

        ' The heading row sits at i+50 with height 20, so item rows start at i+70.
        i = i + 70
        If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        With DG1
            For Y = 0 To .RowCount - 1
                ' Rows with an empty column 2 draw nothing and do not move i, but the rule below
                ' is still drawn at the same y.
                If .Item(2, Y).Value <> "" Then
                    If Users_Check(20) = True Then
                        ' With Users_Check(20), the unit price shown is net of the percentage in
                        ' column 10. For example, 12.50 with 10 gives 12.50 - 1.25 = 11.25. It is
                        ' rounded to Users_Digits but always printed with two decimals.
                        S1 = Math.Round(Val(.Item(12, Y).Value) - Val(.Item(12, Y).Value) * Val(.Item(10, Y).Value) / 100, Users_Digits)
                    Else
                        S1 = Math.Round(Val(.Item(12, Y).Value), Users_Digits)
                    End If

                    S2 = Math.Round(Val(.Item(13, Y).Value), Users_Digits)

                    ' Rows with column 10 = -1 and a zero price are not printed and take no
                    ' height.
                    If Val(.Item(10, Y).Value) = -1 And Val(.Item(12, Y).Value) = 0 Then

                    Else


                        ' With Users_Check(27), each item takes 40 units: 20 inside this branch
                        ' and 20 after it. Column 18 prints right-aligned in the second line under
                        ' the description.
                        If Users_Check(27) = True Then
                            RowHeight = 40
                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 140, RowHeight))
                            FormatRight.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, Y).Value, FntCompName, Brushes.Black, New RectangleF(5, i, 140, 20), FormatRight)


                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i, 30, RowHeight))
                            FormatRight.Alignment = StringAlignment.Center

                            e.Graphics.DrawString(.Item(8, Y).Value, FntHead, Brushes.Black, New RectangleF(145, i, 30, RowHeight), FormatRight)

                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, i, 45, RowHeight))
                            FormatRight.Alignment = StringAlignment.Far

                            e.Graphics.DrawString(Format(S1, "0.00"), FntCompName, Brushes.Black, New RectangleF(175, i, 45, RowHeight), FormatRight)


                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, RowHeight))
                            FormatRight.Alignment = StringAlignment.Far

                            e.Graphics.DrawString(Format(S2, "0.00"), FntCompName, Brushes.Black, New RectangleF(220, i, 50, RowHeight), FormatRight)
                            If .Item(18, Y).Value <> "" Then

                                FormatRight.Alignment = StringAlignment.Far

                                e.Graphics.DrawString(.Item(18, Y).Value, FntCompName, Brushes.Black, New RectangleF(5, i + 20, 140, 20), FormatRight)
                            End If

                            i = i + 20
                        Else
                            RowHeight = 20
                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 140, RowHeight))
                            FormatRight.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, Y).Value, FntCompName, Brushes.Black, New RectangleF(5, i, 140, 20), FormatRight)


                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i, 30, RowHeight))
                            FormatRight.Alignment = StringAlignment.Center

                            e.Graphics.DrawString(.Item(8, Y).Value, FntHead, Brushes.Black, New RectangleF(145, i, 30, RowHeight), FormatRight)

                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, i, 45, RowHeight))
                            FormatRight.Alignment = StringAlignment.Far

                            e.Graphics.DrawString(Format(S1, "0.00"), FntCompName, Brushes.Black, New RectangleF(175, i, 45, RowHeight), FormatRight)


                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, RowHeight))
                            FormatRight.Alignment = StringAlignment.Far

                            e.Graphics.DrawString(Format(S2, "0.00"), FntCompName, Brushes.Black, New RectangleF(220, i, 50, RowHeight), FormatRight)


                        End If
                        i = i + 20
                    End If

                End If
                If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
            Next
        End With
        ' The three extra charges are reset for every page render. Each one is computed only when
        ' both its label and its value are set.
        S3 = 0
        S4 = 0
        S5 = 0
        If Users_ACC_T_Note2 <> "" And Users_ACC_T_NumDoc2 <> "" Then

            ' A value without "%" is a fixed amount. Otherwise it is a percentage of Total minus
            ' SolH. For example, "5%" with Total 200 and SolH 20 gives 180 × 5 / 100 = 9.00.
            If Users_ACC_T_NumDoc2.IndexOf("%") = -1 Then
                S3 = Val(Users_ACC_T_NumDoc2)
            Else

                S3 = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc2.Replace("%", "")) / 100, Users_Digits)

            End If


        End If
        If Users_ACC_T_Note3 <> "" And Users_ACC_T_NumDoc3 <> "" Then

            If Users_ACC_T_NumDoc3.IndexOf("%") = -1 Then
                S4 = Val(Users_ACC_T_NumDoc3)
            Else

                S4 = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc3.Replace("%", "")) / 100, Users_Digits)

            End If


        End If

        If Users_ACC_T_Note4 <> "" And Users_ACC_T_NumDoc4 <> "" Then

            If Users_ACC_T_NumDoc4.IndexOf("%") = -1 Then
                S5 = Val(Users_ACC_T_NumDoc4)
            Else

                S5 = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc4.Replace("%", "")) / 100, Users_Digits)

            End If


        End If

        FormatRight.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Sub Total", FntHead, Brushes.Black, New RectangleF(5, i, 140, 20), FormatRight)

        FormatRight.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Val(Total.Text), "0.00"), FntHead, Brushes.Black, New RectangleF(145, i, 125, 20), FormatRight)
        ' S1 is reused here for the discount, which is SolH plus Payment. It prints with a
        ' trailing minus.
        S1 = Math.Round(Val(SolH.Text) + Payment, Users_Digits)

        ' The Discount line and the Extra line both depend on Users_Check(32). With it off,
        ' neither prints even when nonzero.
        If S1 <> 0 And Users_Check(32) = True Then
            i = i + 20

            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Discount", FntHead, Brushes.Black, New RectangleF(5, i, 140, 20), FormatRight)

            FormatRight.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(S1, "0.00") & "-", FntHead, Brushes.Black, New RectangleF(145, i, 125, 20), FormatRight)

        End If


        ' The VAT line shows MVAT minus the three extra charges, because those charges get their
        ' own lines below. For example, MVAT 15 with a 9.00 charge prints VAT 6.00. The line is
        ' skipped when the difference is zero.
        If Val(MVAT.Text) - (S3 + S4 + S5) <> 0 Then
            i = i + 20
            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString("VAT", FntHead, Brushes.Black, New RectangleF(5, i, 140, 20), FormatRight)

            gStr = Format(Val(MVAT.Text) - (S3 + S4 + S5), "0.00")
            FormatRight.Alignment = StringAlignment.Far
            e.Graphics.DrawString(gStr, FntHead, Brushes.Black, New RectangleF(145, i, 125, 20), FormatRight)
        End If

        If S3 <> 0 Then
            i = i + 20
            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString(Users_ACC_T_Note2, FntHead, Brushes.Black, New RectangleF(5, i, 140, 20), FormatRight)

            FormatRight.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(S3, "0.00"), FntHead, Brushes.Black, New RectangleF(145, i, 125, 20), FormatRight)


        End If
        If S4 <> 0 Then
            i = i + 20
            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString(Users_ACC_T_Note3, FntHead, Brushes.Black, New RectangleF(5, i, 140, 20), FormatRight)

            FormatRight.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(S4, "0.00"), FntHead, Brushes.Black, New RectangleF(145, i, 125, 20), FormatRight)


        End If

        If S5 <> 0 Then
            i = i + 20
            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString(Users_ACC_T_Note4, FntHead, Brushes.Black, New RectangleF(5, i, 140, 20), FormatRight)

            FormatRight.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(S5, "0.00"), FntHead, Brushes.Black, New RectangleF(145, i, 125, 20), FormatRight)


        End If
        If Val(SolOther.Text) <> 0 And Users_Check(32) = True Then
            i = i + 20
            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Extra", FntHead, Brushes.Black, New RectangleF(5, i, 140, 20), FormatRight)

            FormatRight.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(SolOther.Text), "0.00"), FntHead, Brushes.Black, New RectangleF(145, i, 125, 20), FormatRight)


        End If

        ' Balance is drawn at i+20 without moving i. The payment lines below are placed by offsets
        ' from the same i.
        FormatRight.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Balance", FntHead2, Brushes.Black, New RectangleF(5, i + 20, 140, 20), FormatRight)

        FormatRight.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Val(SolNet.Text), "0.00"), FntHead2, Brushes.Black, New RectangleF(145, i + 20, 125, 20), FormatRight)
        ' In the split-payment branch i advances 20 twice, and the rows use offsets i+40 to i+80.
        ' In both branches the rule at i+80 ends up just below the Change row.
        If PayE = "Debit" Then

            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Cash Payment", FntHead, Brushes.Black, New RectangleF(5, i + 40, 140, 20), FormatRight)

            FormatRight.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(PCash, "0.00"), FntHead, Brushes.Black, New RectangleF(145, i + 40, 125, 20), FormatRight)
            i = i + 20

            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Credit Card Payment", FntHead, Brushes.Black, New RectangleF(5, i + 40, 140, 20), FormatRight)

            FormatRight.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(PCredit, "0.00"), FntHead, Brushes.Black, New RectangleF(145, i + 40, 125, 20), FormatRight)

            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString("On Account", FntHead, Brushes.Black, New RectangleF(5, i + 60, 140, 20), FormatRight)

            FormatRight.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(PDebit, "0.00"), FntHead, Brushes.Black, New RectangleF(145, i + 60, 125, 20), FormatRight)

            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Change", FntHead, Brushes.Black, New RectangleF(5, i + 80, 140, 20), FormatRight)

            FormatRight.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(tMensure), "0.00"), FntHead, Brushes.Black, New RectangleF(145, i + 80, 125, 20), FormatRight)


            i = i + 20
        Else

            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Payment", FntHead, Brushes.Black, New RectangleF(5, i + 40, 140, 20), FormatRight)


            FormatRight.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(tColor), "0.00"), FntHead, Brushes.Black, New RectangleF(145, i + 40, 125, 20), FormatRight)

            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Change", FntHead, Brushes.Black, New RectangleF(5, i + 60, 140, 20), FormatRight)

            FormatRight.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(tMensure), "0.00"), FntHead, Brushes.Black, New RectangleF(145, i + 60, 125, 20), FormatRight)
        End If

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 80, 265, 1))
        ' Every run of this handler counts as one more printed copy and stores the count on the
        ' Stock_F record. When NumRec is 0 the count is neither raised nor stored.
        If NumRec <> 0 Then
            CPay = CPay + 1
            Data_UpDate("Stock_F", "[CPay] = " & CPay, " Where [Number] = " & NumRec)
        End If

        ' When Send is False the copy line is prefixed with "Order".
        If Send = False Then
            FormatRight.Alignment = StringAlignment.Near
            ' This line starts on the same y as the rule above it, so the rule sits on top of the
            ' text row.
            e.Graphics.DrawString("Order " & CPay & " Copy / No. " & PayTime.Text, FntHead, Brushes.Black, New RectangleF(5, i + 80, 265, 20), FormatRight)
        Else
            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " Copy / No. " & PayTime.Text, FntHead, Brushes.Black, New RectangleF(5, i + 80, 265, 20), FormatRight)
        End If

        FormatRight.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, FntHead, Brushes.Black, New RectangleF(5, i + 100, 265, 20), FormatRight)
        gStr = "* " & NumInv.Text & " *"

        e.Graphics.DrawString(gStr, FntHead, Brushes.Black, New RectangleF(5, i + 120, 265, 20), FormatRight)
        ' Skips past the timestamp row (i+100) and the invoice row (i+120), leaving a gap before
        ' the footer.
        i = i + 160
        FormatRight.Alignment = StringAlignment.Center
        For t = 0 To 4
            If Users_ACC_T_Users_Footer(t) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(t), FntCompName, Brushes.Black, New RectangleF(5, i, 265, 15), FormatRight)
                i = i + 15
            End If
        Next
        ' No second page is ever requested. Anything below the page's printable area is not
        ' continued.
        e.HasMorePages = False

    End Sub
End Class
