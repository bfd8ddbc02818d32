Imports System.Drawing.Printing
Partial Public Class FrmQUABELIX2
    Inherits System.Windows.Forms.Form

    Private Sub PrintPageHandler2(ByVal sender As Object, _
                             ByVal e As PrintPageEventArgs)
        ' Any statement that throws is skipped and drawing goes on with the next one, so a bad
        ' cell or a missing setting leaves a gap on the receipt instead of stopping the print.
        On Error Resume Next

        Dim n As Integer = 0
        Dim f10 As New Font("Tahoma", 8)
        Dim f10B As New Font("Tahoma", 8, FontStyle.Bold)
        Dim f14B As New Font("Tahoma", 14, FontStyle.Bold)
        Dim f10BU As New Font("Tahoma", 10, FontStyle.Bold)
        Dim DFormat As New StringFormat()
        DFormat.Alignment = StringAlignment.Center
        DFormat.LineAlignment = StringAlignment.Center
        DFormat.Trimming = StringTrimming.EllipsisCharacter
        ' With right-to-left set, Near puts text at the right edge of its box and Far puts it at
        ' the left, so every Near/Far choice below is mirrored.
        DFormat.FormatFlags = StringFormatFlags.DirectionRightToLeft
        If System.IO.File.Exists(Application.StartupPath & "\Logo.Png") = True Then
            e.Graphics.DrawImage(Image.FromFile(Application.StartupPath & "\Logo.Png"), 70, 5, 135, 100)
            ' i is the running vertical position. The logo sits at y 5 with height 100, so text
            ' starts at 110 below it, or at 10 when there is no logo file.
            i = 110
        Else
            i = 10
        End If

        DFormat.Alignment = StringAlignment.Center
        ' The large first header line is printed only when there is no logo, because it is tested
        ' against i = 10.
        If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), f14B, Brushes.Black, New RectangleF(5, i, 265, 20), DFormat) : i = i + 20
        End If
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), f10, Brushes.Black, New RectangleF(5, i, 265, 15), DFormat) : i = i + 15
        End If
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), f10, Brushes.Black, New RectangleF(5, i, 265, 15), DFormat) : i = i + 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), f10, Brushes.Black, New RectangleF(5, i, 265, 15), DFormat) : i = i + 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), f10, Brushes.Black, New RectangleF(5, i, 265, 15), DFormat) : i = i + 15
        End If
        ' The takeaway mark takes a 30-high band, and header lines take 15 each.
        If CheckL16.Checked = True Then e.Graphics.DrawString("*** سفري ***", f14B, Brushes.Black, New RectangleF(5, i, 265, 30), DFormat) : i = i + 30
        'رقم الفاتوره
        DFormat.Alignment = StringAlignment.Far : i = i + 10
        e.Graphics.DrawString("رقم : " & PayTime.Text, f14B, Brushes.Black, 40, i, DFormat)
        If PayE = "Cash" Then e.Graphics.DrawString("(نقداً)", f10, Brushes.Black, 220, i, DFormat)
        If PayE = "Credit" Then e.Graphics.DrawString("(بطاقة إئتمان)", f10, Brushes.Black, 180, i, DFormat)
        If PayE = "Debit" Then e.Graphics.DrawString("(على الحساب)", f10, Brushes.Black, 175, i, DFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 1))
        'اسم العميل
        DFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("الزبون : " & Customer.Text, f10B, Brushes.Black, New RectangleF(5, i + 20, 260, 30), DFormat)
        ' When this flag is set, every cell is boxed. Otherwise only horizontal rules are drawn.
        ' The columns span x 5–55, 55–100, 100–130 and 130–270, which together fill the 265 width.
        If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 50, 265, 1))
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 50, 50, 20))
        DFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("إجمالي", f10B, Brushes.Black, New RectangleF(5, i + 50, 50, 20), DFormat)

        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i + 50, 45, 20))
        DFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("إفرادي", f10B, Brushes.Black, New RectangleF(55, i + 50, 45, 20), DFormat)

        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, i + 50, 30, 20))
        DFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("كمية", f10B, Brushes.Black, New RectangleF(100, i + 50, 30, 20), DFormat)

        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, i + 50, 140, 20))
        DFormat.Alignment = StringAlignment.Center
        ' 70 covers the 50-high invoice and customer band plus the 20-high column header row.
        e.Graphics.DrawString("الصنف", f10B, Brushes.Black, New RectangleF(130, i + 50, 140, 20), DFormat) : i = i + 70

        If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        Dim r, k As Integer
        Dim Val1, Val2 As Double
        With DG1
            For r = 0 To .RowCount - 1
                ' Rows with an empty column 2 print nothing, but they still get the rule drawn at
                ' the end of the loop.
                If .Item(2, r).Value <> "" Then
                    If Users_Check(20) = True Then
                        ' Column 12 is reduced by column 10 as a percent, so 50 with 10 gives 45,
                        ' rounded to Users_Digits.
                        Val2 = Val(.Item(12, r).Value) - (Val(.Item(12, r).Value) * Val(.Item(10, r).Value) / 100)
                        Val2 = (Math.Round(Val2, Users_Digits))
                    Else
                        Val2 = (Math.Round(Val(.Item(12, r).Value), Users_Digits))
                    End If

                    Val1 = (Math.Round(Val(.Item(13, r).Value), Users_Digits))
                    ' Rows with column 10 = -1 and column 12 = 0 are left out of the printout but
                    ' keep their rule line.
                    If Val(.Item(10, r).Value) = -1 And Val(.Item(12, r).Value) = 0 Then
                    Else
                        If Users_Check(27) = True Then
                            ' This is a two-line row. The name goes on the first 20, and column 18
                            ' goes under it when it is not empty. Together with the step after the
                            ' branch, i moves 40 in total.
                            n = 40
                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, n))
                            DFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(Val1, f10, Brushes.Black, New RectangleF(5, i, 50, n), DFormat)

                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 45, n))
                            DFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(Val2, f10, Brushes.Black, New RectangleF(55, i, 45, n), DFormat)

                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, i, 30, n))
                            DFormat.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(8, r).Value, f10B, Brushes.Black, New RectangleF(100, i, 30, n), DFormat)

                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, i, 140, n))
                            DFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, r).Value, f10, Brushes.Black, New RectangleF(130, i, 140, 20), DFormat)
                            If .Item(18, r).Value <> "" Then
                                DFormat.Alignment = StringAlignment.Far
                                e.Graphics.DrawString(.Item(18, r).Value, f10, Brushes.Black, New RectangleF(130, i + 20, 140, 20), DFormat)
                            End If
                            i = i + 20
                        Else
                            n = 20
                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, n))
                            DFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(Val1, f10, Brushes.Black, New RectangleF(5, i, 50, n), DFormat)

                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 45, n))
                            DFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(Val2, f10, Brushes.Black, New RectangleF(55, i, 45, n), DFormat)

                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, i, 30, n))
                            DFormat.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(8, r).Value, f10B, Brushes.Black, New RectangleF(100, i, 30, n), DFormat)

                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, i, 140, n))
                            DFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, r).Value, f10, Brushes.Black, New RectangleF(130, i, 140, 20), DFormat)
                        End If
                        ' A one-line row moves i by 20, and the two-line branch above has already
                        ' added its extra 20.
                        i = i + 20
                    End If
                End If
                If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
            Next
        End With
        Dim Set1, Set2, Set3 As Double

        Set1 = 0 : Set2 = 0 : Set3 = 0

        ' The three fee amounts are worked out only when Note5 is set. Otherwise they stay 0, and
        ' the tax line below uses Amount5 instead.
        If Users_ACC_T_Note5 <> "" Then

            If Users_ACC_T_Note2 <> "" And Users_ACC_T_NumDoc2 <> "" Then
                ' A value without % is a fixed amount. With %, it is a share of Total minus SolH:
                ' Total 200, SolH 20 and "5%" give 180 * 5 / 100 = 9.
                If Users_ACC_T_NumDoc2.IndexOf("%") = -1 Then
                    Set1 = Val(Users_ACC_T_NumDoc2)
                Else
                    Set1 = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc2.Replace("%", ""))) / 100, Users_Digits)
                End If
            End If
            If Users_ACC_T_Note3 <> "" And Users_ACC_T_NumDoc3 <> "" Then
                If Users_ACC_T_NumDoc3.IndexOf("%") = -1 Then
                    Set2 = Val(Users_ACC_T_NumDoc3)
                Else
                    Set2 = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc3.Replace("%", ""))) / 100, Users_Digits)
                End If
            End If
            If Users_ACC_T_Note4 <> "" And Users_ACC_T_NumDoc4 <> "" Then
                If Users_ACC_T_NumDoc4.IndexOf("%") = -1 Then
                    Set3 = Val(Users_ACC_T_NumDoc4)
                Else
                    Set3 = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc4.Replace("%", ""))) / 100, Users_Digits)
                End If
            End If

        End If


        DFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("المجموع", f10, Brushes.Black, New RectangleF(65, i, 205, 20), DFormat)

        e.Graphics.DrawString(Total.Text, f10, Brushes.Black, New RectangleF(5, i, 60, 20), DFormat)

        ' The discount line shows SolH plus Payment, and it is printed only when that sum is not 0
        ' and Users_Check(32) is set.
        Val2 = Math.Round(Val(SolH.Text) + Payment, Users_Digits)

        If Val2 <> 0 And Users_Check(32) = True Then
            i = i + 20
            e.Graphics.DrawString("الحسم", f10, Brushes.Black, New RectangleF(65, i, 205, 20), DFormat)
            e.Graphics.DrawString(Val2 & "-", f10, Brushes.Black, New RectangleF(5, i, 60, 20), DFormat)
        End If
        If Users_ACC_T_Note5 = "" Then
            If Not Val(MVAT.Text) = 0 Then
                i = i + 20
                e.Graphics.DrawString("رسم إنفاق إستهلاكي " & Users_ACC_T_Amount5 & "%", f10, Brushes.Black, New RectangleF(65, i, 205, 20), DFormat)
                e.Graphics.DrawString(MVAT.Text, f10, Brushes.Black, New RectangleF(5, i, 60, 20), DFormat)
            End If
        Else
            ' Only the part of MVAT not taken by the three fees is printed here: MVAT 30 with fees
            ' 9 and 5 prints 16.
            If Val(MVAT.Text) - (Set1 + Set2 + Set3) <> 0 Then
                i = i + 20
                e.Graphics.DrawString("رسم إنفاق إستهلاكي " & Users_ACC_T_Amount1 & "%", f10, Brushes.Black, New RectangleF(65, i, 205, 20), DFormat)
                gStr = Val(MVAT.Text) - (Set1 + Set2 + Set3)
                e.Graphics.DrawString(gStr, f10, Brushes.Black, New RectangleF(5, i, 60, 20), DFormat)

            End If
            If Set1 <> 0 Then
                i = i + 20
                e.Graphics.DrawString(Users_ACC_T_Note2, f10, Brushes.Black, New RectangleF(65, i, 205, 20), DFormat)
                e.Graphics.DrawString(Set1, f10, Brushes.Black, New RectangleF(5, i, 60, 20), DFormat)
            End If
            If Set2 <> 0 Then
                i = i + 20
                e.Graphics.DrawString(Users_ACC_T_Note3, f10, Brushes.Black, New RectangleF(65, i, 205, 20), DFormat)
                e.Graphics.DrawString(Set2, f10, Brushes.Black, New RectangleF(5, i, 60, 20), DFormat)
            End If
            If Set3 <> 0 Then
                i = i + 20
                e.Graphics.DrawString(Users_ACC_T_Note4, f10, Brushes.Black, New RectangleF(65, i, 205, 20), DFormat)
                e.Graphics.DrawString(Set3, f10, Brushes.Black, New RectangleF(5, i, 60, 20), DFormat)

            End If
        End If
        If Val(SolOther.Text) <> 0 And Users_Check(32) = True Then
            i = i + 20
            e.Graphics.DrawString("خدمات إضافية", f10, Brushes.Black, New RectangleF(65, i, 205, 20), DFormat)

            e.Graphics.DrawString(SolOther.Text, f10, Brushes.Black, New RectangleF(5, i, 60, 20), DFormat)
        End If


        ' The final total is drawn at i + 20 without moving i, so the payment rows below are
        ' placed by offsets from the same i.
        e.Graphics.DrawString("المجموع النهائي", f10BU, Brushes.Black, New RectangleF(65, i + 20, 205, 20), DFormat)

        DFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString(SolNet.Text, f10BU, Brushes.Black, New RectangleF(5, i + 20, 100, 20), DFormat)

        DFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 100, 20))

        ' In this branch, i is moved 20 twice, once in the middle and once at the end. After that,
        ' the rule at i + 80 lands 20 below the last of the four rows, which is the same gap the
        ' two-row branch gets.
        If PayE = "Debit" Then

            e.Graphics.DrawString("المقبوض (نقداً)", f10B, Brushes.Black, New RectangleF(65, i + 40, 205, 20), DFormat)
            e.Graphics.DrawString(PCash, f10B, Brushes.Black, New RectangleF(5, i + 40, 60, 20), DFormat)
            i = i + 20
            e.Graphics.DrawString("المقبوض (بطاقة إئتمان)", f10B, Brushes.Black, New RectangleF(65, i + 40, 205, 20), DFormat)
            e.Graphics.DrawString(PCredit, f10B, Brushes.Black, New RectangleF(5, i + 40, 60, 20), DFormat)

            e.Graphics.DrawString("على الحساب", f10B, Brushes.Black, New RectangleF(65, i + 60, 205, 20), DFormat)
            e.Graphics.DrawString(PDebit, f10B, Brushes.Black, New RectangleF(5, i + 60, 60, 20), DFormat)

            e.Graphics.DrawString("الباقي", f10B, Brushes.Black, New RectangleF(65, i + 80, 205, 20), DFormat)
            e.Graphics.DrawString(tMensure, f10B, Brushes.Black, New RectangleF(5, i + 80, 60, 20), DFormat)
            i = i + 20

        Else
            e.Graphics.DrawString("المقبوض", f10B, Brushes.Black, New RectangleF(65, i + 40, 205, 20), DFormat)
            e.Graphics.DrawString(tColor, f10B, Brushes.Black, New RectangleF(5, i + 40, 60, 20), DFormat)

            e.Graphics.DrawString("الباقي", f10B, Brushes.Black, New RectangleF(65, i + 60, 205, 20), DFormat)
            e.Graphics.DrawString(tMensure, f10B, Brushes.Black, New RectangleF(5, i + 60, 60, 20), DFormat)

        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 80, 265, 1))

        ' The count goes up and is written to Stock_F on every call of this handler, so each
        ' rendering of the page adds one. When NumRec is 0, nothing is stored, but the current
        ' CPay is still printed.
        If NumRec <> 0 Then
            CPay = CPay + 1 : Data_UpDate("Stock_F", "[CPay] = " & CPay, " Where [Number] = " & NumRec)
        End If
        ' The copy line is worded differently depending on Send. Both wordings print the count
        ' just updated.
        If Not Send Then
            DFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("طلب " & CPay & " نسخة", f10B, Brushes.Black, New RectangleF(5, i + 80, 265, 20), DFormat)
        Else
            DFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " نسخة", f10B, Brushes.Black, New RectangleF(5, i + 80, 265, 20), DFormat)
        End If

        DFormat.Alignment = StringAlignment.Center
        ' This uses the clock at the moment of rendering, not the invoice time.
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, f10B, Brushes.Black, New RectangleF(5, i + 100, 265, 20), DFormat)
        gStr = "* " & NumInv.Text & " *"
        e.Graphics.DrawString(gStr, f10B, Brushes.Black, New RectangleF(5, i + 120, 265, 20), DFormat)

        ' 160 clears the copy line, the date line and the invoice-number line at +80, +100 and
        ' +120, plus spacing before the note.
        i = i + 160

        If Note.Text.Trim <> "" Then
            DFormat.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note.Text, f10, Brushes.Black, New RectangleF(5, i, 265, 40), DFormat)
            i = i + 40
        End If
        DFormat.Alignment = StringAlignment.Center

        ' Only non-empty footer lines take space, 15 each, so blank settings leave no gaps.
        For k = 0 To 4
            If Users_ACC_T_Users_Footer(k) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(k), f10, Brushes.Black, New RectangleF(5, i, 265, 15), DFormat) : i = i + 15
            End If
        Next

        ' Everything is drawn on this single page, and rows that fall below the printable area are
        ' not carried to another page.
        e.HasMorePages = False

    End Sub
End Class
