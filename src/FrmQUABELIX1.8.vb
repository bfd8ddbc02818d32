Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.IO

Partial Public Class FrmQUABELIX1

    ''' <summary>
    ''' Draws the whole receipt on a single page, moving the running vertical position i down as
    ''' each block is drawn. HasMorePages is set to False at the end, so a long item list is never
    ''' carried to a second page.
    ''' </summary>
    Private Sub PrintPageHandler2(ByVal sender As Object, _
                        ByVal e As PrintPageEventArgs)
        ' With this in place, any statement that throws is skipped and drawing goes on with the
        ' next one, so a bad cell or missing image leaves a gap rather than stopping the print.
        On Error Resume Next

        Dim aSE, aSH2, aSH3, aSH4, Sa As Double
        Dim n, a As Integer
        Dim aFont As New Font("Tahoma", 8)
        Dim aFontB As New Font("Tahoma", 8, FontStyle.Bold)
        Dim aFontH As New Font("Tahoma", 14, FontStyle.Bold)
        Dim aFontT As New Font("Tahoma", 10, FontStyle.Bold)
        n = 0

        ' With DirectionRightToLeft, Near puts text at the right edge of its box and Far at the
        ' left. The same StringFormat is reused throughout, so Alignment is set again before each
        ' group of draws.
        Dim pFormat As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.DirectionRightToLeft}

        ' The logo fills y 5 to 105, so text starts at 110 below it. Without a logo it starts at
        ' 10.
        If File.Exists(Application.StartupPath & "\Logo.Png") Then
            e.Graphics.DrawImage(Image.FromFile(Application.StartupPath & "\Logo.Png"), 70, 5, 135, 100)
            i = 110
        Else
            i = 10
        End If

        pFormat.Alignment = StringAlignment.Center
        ' The large first header line is printed only when there is no logo, because i is still 10
        ' only in that case.
        If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), aFontH, Brushes.Black, New RectangleF(5, i, 265, 20), pFormat)
            i += 20
        End If
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), aFont, Brushes.Black, New RectangleF(5, i, 265, 15), pFormat)
            i += 15
        End If
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), aFont, Brushes.Black, New RectangleF(5, i, 265, 15), pFormat)
            i += 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), aFont, Brushes.Black, New RectangleF(5, i, 265, 15), pFormat)
            i += 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), aFont, Brushes.Black, New RectangleF(5, i, 265, 15), pFormat)
            i += 15
        End If

        pFormat.Alignment = StringAlignment.Far
        i += 10
        e.Graphics.DrawString("طاولة رقم : " & Customer.Text, aFontH, Brushes.Black, 40, i, pFormat)
        If PayE = "Cash" Then
            e.Graphics.DrawString("(نقداً)", aFont, Brushes.Black, 220, i, pFormat)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(بطاقة إئتمان)", aFont, Brushes.Black, 180, i, pFormat)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(على الحساب)", aFont, Brushes.Black, 175, i, pFormat)
        End If

        If CCode.Text <> "" Then
            i += 20
            pFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("عدد الأشخاص : " & CCode.Text, aFont, Brushes.Black, New RectangleF(5, i, 260, 20), pFormat)
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 1))


        If Pay <> 0 Then
            i += 20
            pFormat.Alignment = StringAlignment.Center
            e.Graphics.DrawString("زبون VIP : " & GroupBox3.Text, aFontB, Brushes.Black, New RectangleF(5, i, 260, 20), pFormat)
        End If
        If PayE = "Debit" Then
            i += 20
            pFormat.Alignment = StringAlignment.Center
            e.Graphics.DrawString("الحساب : " & SName.Text, aFontB, Brushes.Black, New RectangleF(5, i, 260, 20), pFormat)
        End If
        pFormat.Alignment = StringAlignment.Far
        ' The date (Far) and host (Near) share one rectangle and sit at opposite ends of the same
        ' line.
        e.Graphics.DrawString(Now.ToShortDateString, aFontB, Brushes.Black, New RectangleF(5, i + 20, 260, 30), pFormat)
        pFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("المضيف : " & SalesMan.Text, aFont, Brushes.Black, New RectangleF(5, i + 20, 260, 30), pFormat)
        ' Users_EmpChk(93) chooses the table style: True draws a box around every cell, False
        ' draws only a horizontal rule under each row.
        If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 50, 265, 1))

        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 50, 50, 20))
        pFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("إجمالي", aFontB, Brushes.Black, New RectangleF(5, i + 50, 50, 20), pFormat)

        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i + 50, 45, 20))
        pFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("إفرادي", aFontB, Brushes.Black, New RectangleF(55, i + 50, 45, 20), pFormat)

        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, i + 50, 30, 20))
        pFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("كمية", aFontB, Brushes.Black, New RectangleF(100, i + 50, 30, 20), pFormat)

        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, i + 50, 140, 20))
        pFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", aFontB, Brushes.Black, New RectangleF(130, i + 50, 140, 20), pFormat)
        ' The column header row spans i+50 to i+70, so the first item row starts at i+70.
        i += 70
        If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        With DG1
            For n = 0 To .RowCount - 1
                ' A row with an empty column 2 prints nothing. It still reaches NotPay, so a rule
                ' may be drawn again at the same y.
                If .Item(2, n).Value <> "" Then

                    ' When Users_Check(20) is set, the unit price shown has the column 10
                    ' percentage taken off. For example, 50 with 10 gives 50 - 5 = 45.
                    If Users_Check(20) = True Then
                        Sa = Math.Round((Val(.Item(12, n).Value) - Val(.Item(12, n).Value) * Val(.Item(10, n).Value) / 100), Users_Digits)
                    Else
                        Sa = Math.Round((Val(.Item(12, n).Value)), Users_Digits)
                    End If
                    aSE = Math.Round(Val(.Item(13, n).Value), Users_Digits)
                    ' Rows with column 10 = -1 and price 0 are left off the receipt, and i does
                    ' not advance for them. The jump lands on the separator, so in rule mode a
                    ' line is still drawn.
                    If Val(.Item(10, n).Value) = -1 And Val(.Item(12, n).Value) = 0 Then GoTo NotPay
                    ' Users_Check(27) gives each item two lines, 40 high: the name on the first
                    ' and the column 18 text under it. The extra i += 20 here plus the one below
                    ' moves the row down 40.
                    If Users_Check(27) = True Then
                        a = 40

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, a))
                        pFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(aSE, aFont, Brushes.Black, New RectangleF(5, i, 50, a), pFormat)

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 45, a))
                        pFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(Sa, aFont, Brushes.Black, New RectangleF(55, i, 45, a), pFormat)


                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, i, 30, a))
                        pFormat.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, n).Value, aFontB, Brushes.Black, New RectangleF(100, i, 30, a), pFormat)

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, i, 140, a))
                        pFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, n).Value, aFont, Brushes.Black, New RectangleF(130, i, 140, 20), pFormat)
                        If .Item(18, n).Value <> "" Then
                            pFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(.Item(18, n).Value, aFont, Brushes.Black, New RectangleF(130, i + 20, 140, 20), pFormat)
                        End If
                        i += 20
                    Else
                        a = 20

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, a))
                        pFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(aSE, aFont, Brushes.Black, New RectangleF(5, i, 50, a), pFormat)

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 45, a))
                        pFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(Sa, aFont, Brushes.Black, New RectangleF(55, i, 45, a), pFormat)


                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, i, 30, a))
                        pFormat.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, n).Value, aFontB, Brushes.Black, New RectangleF(100, i, 30, a), pFormat)

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, i, 140, a))
                        pFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, n).Value, aFont, Brushes.Black, New RectangleF(130, i, 140, 20), pFormat)
                    End If
                    i += 20
                End If
NotPay:
                If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
            Next
        End With
        aSH2 = 0
        aSH3 = 0
        aSH4 = 0
        ' Each extra charge applies only when both its label and its value are set. A value
        ' containing "%" is a percentage of Total minus SolH, for example 200 - 20 at "10%" gives
        ' 18. Any other value is used as a fixed amount.
        If Users_ACC_T_Note2 <> "" And Users_ACC_T_NumDoc2 <> "" Then
            If Users_ACC_T_NumDoc2.IndexOf("%") = -1 Then
                aSH2 = Val(Users_ACC_T_NumDoc2)
            Else
                aSH2 = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc2.Replace("%", "")) / 100, Users_Digits)
            End If
        End If
        If Users_ACC_T_Note3 <> "" And Users_ACC_T_NumDoc3 <> "" Then
            If Users_ACC_T_NumDoc3.IndexOf("%") = -1 Then
                aSH3 = Val(Users_ACC_T_NumDoc3)
            Else
                aSH3 = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc3.Replace("%", "")) / 100, Users_Digits)
            End If
        End If
        If Users_ACC_T_Note4 <> "" And Users_ACC_T_NumDoc4 <> "" Then
            If Users_ACC_T_NumDoc4.IndexOf("%") = -1 Then
                aSH4 = Val(Users_ACC_T_NumDoc4)
            Else
                aSH4 = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc4.Replace("%", "")) / 100, Users_Digits)
            End If
        End If
        pFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("المجموع", aFont, Brushes.Black, New RectangleF(65, i, 205, 20), pFormat)
        e.Graphics.DrawString(Total.Text, aFont, Brushes.Black, New RectangleF(5, i, 60, 20), pFormat)
        ' The discount shown is SolH plus Payment. It is printed only when nonzero and
        ' Users_Check(32) is set.
        Sa = Math.Round(Val(SolH.Text) + Payment, Users_Digits)
        If Sa <> 0 And Users_Check(32) = True Then
            i += 20
            e.Graphics.DrawString("الحسم", aFont, Brushes.Black, New RectangleF(65, i, 205, 20), pFormat)
            e.Graphics.DrawString(Sa & "-", aFont, Brushes.Black, New RectangleF(5, i, 60, 20), pFormat)
        End If
        ' MVAT includes the three extra charges, so the tax line shows MVAT without them. For
        ' example, MVAT 30 with charges of 18 prints 12. The line is skipped when the result is 0.
        If Val(MVAT.Text) - (aSH2 + aSH3 + aSH4) <> 0 Then
            i += 20
            e.Graphics.DrawString("رسم إنفاق إستهلاكي " & Users_ACC_T_Amount1 & "%", aFont, Brushes.Black, New RectangleF(65, i, 205, 20), pFormat)
            gStr = Val(MVAT.Text) - (aSH2 + aSH3 + aSH4)
            e.Graphics.DrawString(gStr, aFont, Brushes.Black, New RectangleF(5, i, 60, 20), pFormat)
        End If
        If aSH2 <> 0 Then
            i += 20
            e.Graphics.DrawString(Users_ACC_T_Note2, aFont, Brushes.Black, New RectangleF(65, i, 205, 20), pFormat)
            e.Graphics.DrawString(aSH2, aFont, Brushes.Black, New RectangleF(5, i, 60, 20), pFormat)
        End If
        If aSH3 <> 0 Then
            i += 20
            e.Graphics.DrawString(Users_ACC_T_Note3, aFont, Brushes.Black, New RectangleF(65, i, 205, 20), pFormat)
            e.Graphics.DrawString(aSH3, aFont, Brushes.Black, New RectangleF(5, i, 60, 20), pFormat)
        End If
        If aSH4 <> 0 Then
            i += 20
            e.Graphics.DrawString(Users_ACC_T_Note4, aFont, Brushes.Black, New RectangleF(65, i, 205, 20), pFormat)
            e.Graphics.DrawString(aSH4, aFont, Brushes.Black, New RectangleF(5, i, 60, 20), pFormat)
        End If

        If Val(SolOther.Text) <> 0 And Users_Check(32) = True Then
            i += 20
            e.Graphics.DrawString("خدمات إضافية", aFont, Brushes.Black, New RectangleF(65, i, 205, 20), pFormat)
            e.Graphics.DrawString(SolOther.Text, aFont, Brushes.Black, New RectangleF(5, i, 60, 20), pFormat)
        End If
        e.Graphics.DrawString("المجموع النهائي", aFontT, Brushes.Black, New RectangleF(65, i + 20, 205, 20), pFormat)
        pFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString(SolNet.Text, aFontT, Brushes.Black, New RectangleF(5, i + 20, 100, 20), pFormat)
        pFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 100, 20))

        ' The Debit layout has one more payment row than the other layout. The two i += 20 steps
        ' keep the rule at i+80 below the last of these rows.
        If PayE = "Debit" Then
            e.Graphics.DrawString("المقبوض (نقداً)", aFontB, Brushes.Black, New RectangleF(65, i + 40, 205, 20), pFormat)
            e.Graphics.DrawString(PCash, aFontB, Brushes.Black, New RectangleF(5, i + 40, 60, 20), pFormat)
            i += 20
            e.Graphics.DrawString("المقبوض (بطاقة إئتمان)", aFontB, Brushes.Black, New RectangleF(65, i + 40, 205, 20), pFormat)
            e.Graphics.DrawString(PCredit, aFontB, Brushes.Black, New RectangleF(5, i + 40, 60, 20), pFormat)
            e.Graphics.DrawString("على الحساب", aFontB, Brushes.Black, New RectangleF(65, i + 60, 205, 20), pFormat)
            e.Graphics.DrawString(PDebit, aFontB, Brushes.Black, New RectangleF(5, i + 60, 60, 20), pFormat)

            e.Graphics.DrawString("الباقي", aFontB, Brushes.Black, New RectangleF(65, i + 80, 205, 20), pFormat)
            e.Graphics.DrawString(tMensure, aFontB, Brushes.Black, New RectangleF(5, i + 80, 60, 20), pFormat)
            i += 20
        Else
            e.Graphics.DrawString("المقبوض", aFontB, Brushes.Black, New RectangleF(65, i + 40, 205, 20), pFormat)
            e.Graphics.DrawString(tColor, aFontB, Brushes.Black, New RectangleF(5, i + 40, 60, 20), pFormat)
            e.Graphics.DrawString("الباقي", aFontB, Brushes.Black, New RectangleF(65, i + 60, 205, 20), pFormat)
            e.Graphics.DrawString(tMensure, aFontB, Brushes.Black, New RectangleF(5, i + 60, 60, 20), pFormat)
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 80, 265, 1))
        ' The copy count goes up and is saved to Stock_F every time this handler runs for a saved
        ' receipt (NumRec not 0). It is written before it is drawn, so the printed number includes
        ' this copy.
        If NumRec <> 0 Then
            CPay += 1
            Call Data_UpDate("Stock_F", "[CPay] = " & CPay, " Where [Number] = " & NumRec)
        End If
        ' When Send is False, the copy line gets an extra leading word. Otherwise it shows only
        ' the count and PayTime.
        If Send = False Then
            pFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("طلب " & CPay & " نسخة" & " / " & "الرقم : " & PayTime.Text, aFontB, Brushes.Black, New RectangleF(5, i + 80, 265, 20), pFormat)
        Else
            pFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " نسخة" & " / " & "الرقم : " & PayTime.Text, aFontB, Brushes.Black, New RectangleF(5, i + 80, 265, 20), pFormat)
        End If
        pFormat.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, aFontB, Brushes.Black, New RectangleF(5, i + 100, 265, 20), pFormat)
        gStr = "* " & NumInv.Text & " *"
        e.Graphics.DrawString(gStr, aFontB, Brushes.Black, New RectangleF(5, i + 120, 265, 20), pFormat)
        ' Skips past the copy line, the timestamp and the invoice number, drawn at i+80, i+100 and
        ' i+120, and leaves a gap before the footer.
        i += 160
        pFormat.Alignment = StringAlignment.Center
        ' Empty footer entries are skipped without leaving a blank line.
        For a = 0 To 4
            If Users_ACC_T_Users_Footer(a) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(a), aFont, Brushes.Black, New RectangleF(5, i, 265, 15), pFormat)
                i += 15
            End If
        Next
        e.HasMorePages = False
    End Sub

End Class
