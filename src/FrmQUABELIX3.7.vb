Imports System.Drawing.Printing
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient

Partial Public Class FrmQUABELIX3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the whole receipt as one page on a 265-unit-wide strip starting at x = 5. The
    ''' class-level field i is the vertical cursor. Each block draws at i and then moves i down by
    ''' the height it used.
    ''' </summary>
    Private Sub PrintPageHandler2(ByVal sender As Object, _
    ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' From here on, any statement that fails is skipped and drawing carries on. A bad cell
        ' value or a failed database call leaves that item out instead of stopping the page.
        On Error Resume Next

        Dim D, K, M, Gdiscunt As Double
        Dim g As Integer = 0
        Dim InvFont As Font = New Font("Tahoma", 8)
        Dim InvBFont As Font = New Font("Tahoma", 8, FontStyle.Bold)
        Dim InvBHFont As Font = New Font("Tahoma", 14, FontStyle.Bold)
        Dim InvMMFont As Font = New Font("Tahoma", 10, FontStyle.Bold)
        Dim MK, MK2 As Integer
        Dim DR As System.Drawing.StringFormat = New StringFormat
        DR.Alignment = StringAlignment.Center
        DR.LineAlignment = StringAlignment.Center
        DR.Trimming = StringTrimming.EllipsisCharacter
        ' With right-to-left set, Near means the right edge and Far means the left edge. So every
        ' Near block below lines up on the right side of its box.
        DR.FormatFlags = StringFormatFlags.DirectionRightToLeft
        ' The logo takes the box from y = 5 to y = 105, so the text starts at 110 below it.
        ' Without a logo the text starts at 10.
        If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\Logo.Png") = True Then
            e.Graphics.DrawImage(Image.FromFile(System.Windows.Forms.Application.StartupPath & "\Logo.Png"), 70, 5, 135, 100)
            i = 110
        Else
            i = 10
        End If
        DR.Alignment = StringAlignment.Center

        If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), InvBHFont, Brushes.Black, New RectangleF(5, i, 265, 20), DR)
            i += 20
        End If
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), InvFont, Brushes.Black, New RectangleF(5, i, 265, 15), DR)
            i += 15
        End If
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), InvFont, Brushes.Black, New RectangleF(5, i, 265, 15), DR)
            i += 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), InvFont, Brushes.Black, New RectangleF(5, i, 265, 15), DR)
            i += 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), InvFont, Brushes.Black, New RectangleF(5, i, 265, 15), DR)
            i += 15
        End If
        If CheckL16.Checked = True Then
            e.Graphics.DrawString("*** توصيل ***", InvBHFont, Brushes.Black, New RectangleF(5, i, 265, 30), DR)
            i += 30
        End If
        DR.Alignment = StringAlignment.Far
        i += 10
        e.Graphics.DrawString("رقم : " & PayTime.Text, InvBHFont, Brushes.Black, 40, i, DR)
        If PayE = "Cash" Then
            e.Graphics.DrawString("(نقداً)", InvFont, Brushes.Black, 220, i, DR)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(بطاقة إئتمان)", InvFont, Brushes.Black, 180, i, DR)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(على الحساب)", InvFont, Brushes.Black, 175, i, DR)
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 1))
        DR.Alignment = StringAlignment.Near
        e.Graphics.DrawString("الزبون : " & Customer.Text, InvBFont, Brushes.Black, New RectangleF(5, i + 20, 260, 30), DR)

        i = i + 50
        ' The note text, when present, replaces any address lookup. A Debit sale reads the ACC_A
        ' account by SCode. Otherwise a nonzero NCustomer reads ACC_B by CCode.
        gStr = Note.Text
        If PayE = "Debit" And gStr = "" Then
            ' Single quotes are doubled so the code stays one SQL string literal.
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "'", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                ' Non-empty fields are joined with " / " and empty ones are skipped. For example,
                ' Addr3 "", Addr4 "A" and Addr6 "B" give "A / B".
                gStr = DS.Tables("ACC_A").Rows(0)("Addr3").ToString
                If gStr <> "" And DS.Tables("ACC_A").Rows(0)("Addr4").ToString <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0)("Addr4").ToString
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0)("Addr4").ToString <> "" Then
                    gStr = DS.Tables("ACC_A").Rows(0)("Addr4").ToString
                End If
                If gStr <> "" And DS.Tables("ACC_A").Rows(0)("Addr6").ToString <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0)("Addr6").ToString
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0)("Addr6").ToString <> "" Then
                    gStr = DS.Tables("ACC_A").Rows(0)("Addr6").ToString
                End If
                If gStr <> "" And DS.Tables("ACC_A").Rows(0)("Phone3").ToString <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0)("Phone3").ToString
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0)("Phone3").ToString <> "" Then
                    gStr = DS.Tables("ACC_A").Rows(0)("Phone3").ToString
                End If
            End If
            ' The tables are cleared so that later reads into DS do not find these rows.
            DS.Clear()
        ElseIf NCustomer <> 0 And gStr = "" Then
            Read_To_DataSet("SELECT * FROM [ACC_B] Where [Code] = '" & Replace(CCode, "'", "''") & "'", "ACC_B", DS)
            If DS.Tables("ACC_B").Rows.Count > 0 Then
                gStr = DS.Tables("ACC_B").Rows(0)("Addr3").ToString
                If gStr <> "" And DS.Tables("ACC_B").Rows(0)("Addr4").ToString <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0)("Addr4").ToString
                ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0)("Addr4").ToString <> "" Then
                    gStr = DS.Tables("ACC_B").Rows(0)("Addr4").ToString
                End If
                If gStr <> "" And DS.Tables("ACC_B").Rows(0)("Addr5").ToString <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0)("Addr5").ToString
                ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0)("Addr5").ToString <> "" Then
                    gStr = DS.Tables("ACC_B").Rows(0)("Addr5").ToString
                End If
                If gStr <> "" And DS.Tables("ACC_B").Rows(0)("Addr6").ToString <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0)("Addr6").ToString
                ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0)("Addr6").ToString <> "" Then
                    gStr = DS.Tables("ACC_B").Rows(0)("Addr6").ToString
                End If
                If gStr <> "" And DS.Tables("ACC_B").Rows(0)("Phone3").ToString <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0)("Phone3").ToString
                ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0)("Phone3").ToString <> "" Then
                    gStr = DS.Tables("ACC_B").Rows(0)("Phone3").ToString
                End If
            End If
            DS.Clear()
        End If

        If gStr <> "" Then
            DR.Alignment = StringAlignment.Center
            ' The address gets a fixed 40-unit box. Text that does not fit is cut with an
            ' ellipsis.
            e.Graphics.DrawString(gStr, InvFont, Brushes.Black, New RectangleF(5, i, 265, 40), DR)
            i += 40
        End If

        ' When flag 93 is set, every column cell gets a drawn box. When it is clear, only
        ' horizontal rules separate the rows. Every row below follows the same pair of checks.
        If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, 20))
        DR.Alignment = StringAlignment.Center
        ' The columns are total 5–55, unit price 55–100, quantity 100–130 and item 130–270. The
        ' row cells below must use the same x ranges.
        e.Graphics.DrawString("إجمالي", InvBFont, Brushes.Black, New RectangleF(5, i, 50, 20), DR)
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 45, 20))
        DR.Alignment = StringAlignment.Center
        e.Graphics.DrawString("إفرادي", InvBFont, Brushes.Black, New RectangleF(55, i, 45, 20), DR)
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, i, 30, 20))
        DR.Alignment = StringAlignment.Center
        e.Graphics.DrawString("كمية", InvBFont, Brushes.Black, New RectangleF(100, i, 30, 20), DR)
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, i, 140, 20))
        DR.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", InvBFont, Brushes.Black, New RectangleF(130, i, 140, 20), DR)
        i += 20

        If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        With DG1
            For MK = 0 To .RowCount - 1
                ' Rows with an empty column 2 print nothing, but they still get the separator rule
                ' at COC1.
                If .Item(2, MK).Value <> "" Then
                    ' Column 10 is applied as a percentage off the unit price. For example, a
                    ' price of 200 with 10 in column 10 gives 200 − 20 = 180, rounded to
                    ' Users_Digits places.
                    If Users_Check(20) = True Then 'Value Discunt
                        M = Math.Round(Val(.Item(12, MK).Value) - (Val(.Item(12, MK).Value) * Val(.Item(10, MK).Value) / 100), Users_Digits)
                    Else
                        M = Math.Round(Val(.Item(12, MK).Value), Users_Digits)
                    End If
                    K = Math.Round(Val(.Item(13, MK).Value), Users_Digits)
                    ' A row with −1 in column 10 and a zero price is skipped without advancing i.
                    If Val(.Item(10, MK).Value) = -1 And Val(.Item(12, MK).Value) = 0 Then
                        GoTo COC1
                    End If
                    ' In two-line mode a row is 40 high. The item name goes in the top 20, and
                    ' column 18 goes below it on the left of the item cell. i advances 20 here and
                    ' 20 more after the If.
                    If Users_Check(27) = True Then ' Two Line
                        g = 40
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, g))
                        DR.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(K, InvFont, Brushes.Black, New RectangleF(5, i, 50, g), DR)

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 45, g))
                        DR.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(M, InvFont, Brushes.Black, New RectangleF(55, i, 45, g), DR)

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, i, 30, g))
                        DR.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, MK).Value, InvBFont, Brushes.Black, New RectangleF(100, i, 30, g), DR)

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, i, 140, g))
                        DR.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, MK).Value, InvFont, Brushes.Black, New RectangleF(130, i, 140, 20), DR)

                        If .Item(18, MK).Value <> "" Then
                            DR.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(.Item(18, MK).Value, InvFont, Brushes.Black, New RectangleF(130, i + 20, 140, 20), DR)
                        End If
                        i = i + 20
                    Else
                        g = 20
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, g))
                        DR.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(K, InvFont, Brushes.Black, New RectangleF(5, i, 50, g), DR)

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 45, g))
                        DR.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(M, InvFont, Brushes.Black, New RectangleF(55, i, 45, g), DR)

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, i, 30, g))
                        DR.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, MK).Value, InvBFont, Brushes.Black, New RectangleF(100, i, 30, g), DR)

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, i, 140, g))
                        DR.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, MK).Value, InvFont, Brushes.Black, New RectangleF(130, i, 140, 20), DR)
                    End If
                    i = i + 20
                End If
COC1:
                If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
            Next
        End With

        ' D, K and M are reused for up to three extra fees. They print only when note 6 is set.
        D = 0 : K = 0 : M = 0
        If Users_ACC_T_Note6 <> "" Then
            If Users_ACC_T_Note2 <> "" And Users_ACC_T_NumDoc2 <> "" Then
                ' A value without "%" is a fixed amount. A value with "%" is a percentage of Total
                ' minus SolH. For example, Total 1000, SolH 100 and "5%" give 45.
                If Users_ACC_T_NumDoc2.IndexOf("%") = -1 Then
                    D = Val(Users_ACC_T_NumDoc2)
                Else
                    D = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc2.Replace("%", "")) / 100, Users_Digits)
                End If
            End If
            If Users_ACC_T_Note3 <> "" And Users_ACC_T_NumDoc3 <> "" Then
                If Users_ACC_T_NumDoc3.IndexOf("%") = -1 Then
                    K = Val(Users_ACC_T_NumDoc3)
                Else
                    K = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc3.Replace("%", "")) / 100, Users_Digits)
                End If
            End If
            If Users_ACC_T_Note4 <> "" And Users_ACC_T_NumDoc4 <> "" Then
                If Users_ACC_T_NumDoc4.IndexOf("%") = -1 Then
                    M = Val(Users_ACC_T_NumDoc4)
                Else
                    M = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc4.Replace("%", "")) / 100, Users_Digits)
                End If
            End If
        End If

        DR.Alignment = StringAlignment.Near
        e.Graphics.DrawString("المجموع", InvFont, Brushes.Black, New RectangleF(65, i, 205, 20), DR)
        e.Graphics.DrawString(Total.Text, InvFont, Brushes.Black, New RectangleF(5, i, 60, 20), DR)

        ' The discount shown is SolH plus Payment. The minus sign comes after the number because
        ' the line reads right to left.
        Gdiscunt = Math.Round(Val(SolH.Text) + Payment, Users_Digits)
        If Gdiscunt <> 0 And Users_Check(32) = True Then
            i = i + 20
            e.Graphics.DrawString("الحسم", InvFont, Brushes.Black, New RectangleF(65, i, 205, 20), DR)
            e.Graphics.DrawString(Gdiscunt & "-", InvFont, Brushes.Black, New RectangleF(5, i, 60, 20), DR)
        End If

        If Users_ACC_T_Note6 = "" Then
            If Val(MVAT.Text) <> 0 Then
                i = i + 20
                e.Graphics.DrawString("رسم إنفاق إستهلاكي " & Users_ACC_T_Amount6 & "%", InvFont, Brushes.Black, New RectangleF(65, i, 205, 20), DR)
                e.Graphics.DrawString(MVAT.Text, InvFont, Brushes.Black, New RectangleF(5, i, 60, 20), DR)
            End If
        Else
            ' With extra fees configured, the tax line shows MVAT less D + K + M, with the Amount1
            ' rate. For example, MVAT 150 with D 45 prints 105. Without them, the full MVAT prints
            ' with the Amount6 rate.
            If Val(MVAT.Text) - (D + K + M) <> 0 Then
                i = i + 20
                e.Graphics.DrawString("رسم إنفاق إستهلاكي " & Users_ACC_T_Amount1 & "%", InvFont, Brushes.Black, New RectangleF(65, i, 205, 20), DR)
                gStr = Val(MVAT.Text) - (D + K + M)
                e.Graphics.DrawString(gStr, InvFont, Brushes.Black, New RectangleF(5, i, 60, 20), DR)
            End If
            If D <> 0 Then
                i = i + 20
                e.Graphics.DrawString(Users_ACC_T_Note2, InvFont, Brushes.Black, New RectangleF(65, i, 205, 20), DR)
                e.Graphics.DrawString(D, InvFont, Brushes.Black, New RectangleF(5, i, 60, 20), DR)
            End If
            If K <> 0 Then
                i = i + 20
                e.Graphics.DrawString(Users_ACC_T_Note3, InvFont, Brushes.Black, New RectangleF(65, i, 205, 20), DR)
                e.Graphics.DrawString(K, InvFont, Brushes.Black, New RectangleF(5, i, 60, 20), DR)
            End If
            If M <> 0 Then
                i = i + 20
                e.Graphics.DrawString(Users_ACC_T_Note4, InvFont, Brushes.Black, New RectangleF(65, i, 205, 20), DR)
                e.Graphics.DrawString(M, InvFont, Brushes.Black, New RectangleF(5, i, 60, 20), DR)
            End If
        End If

        If Val(SolOther.Text) <> 0 And Users_Check(32) = True Then
            i = i + 20
            e.Graphics.DrawString("أجور توصيل", InvFont, Brushes.Black, New RectangleF(65, i, 205, 20), DR)
            e.Graphics.DrawString(SolOther.Text, InvFont, Brushes.Black, New RectangleF(5, i, 60, 20), DR)
        End If
        ' The final total and the lines after it are placed at fixed offsets from i, without
        ' moving i.
        e.Graphics.DrawString("المجموع النهائي", InvMMFont, Brushes.Black, New RectangleF(65, i + 20, 205, 20), DR)
        DR.Alignment = StringAlignment.Center
        e.Graphics.DrawString(SolNet.Text, InvMMFont, Brushes.Black, New RectangleF(5, i + 20, 100, 20), DR)
        DR.Alignment = StringAlignment.Near
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 100, 20))

        ' The Debit layout has two more lines than the cash layout. The two i += 20 steps push the
        ' rule and everything after it down by 40.
        If PayE = "Debit" Then
            e.Graphics.DrawString("المقبوض (نقداً)", InvBFont, Brushes.Black, New RectangleF(65, i + 40, 205, 20), DR)
            e.Graphics.DrawString(PCash, InvBFont, Brushes.Black, New RectangleF(5, i + 40, 60, 20), DR)

            i += 20

            e.Graphics.DrawString("المقبوض (بطاقة إئتمان)", InvBFont, Brushes.Black, New RectangleF(65, i + 40, 205, 20), DR)
            e.Graphics.DrawString(PCredit, InvBFont, Brushes.Black, New RectangleF(5, i + 40, 60, 20), DR)
            e.Graphics.DrawString("على الحساب", InvBFont, Brushes.Black, New RectangleF(65, i + 60, 205, 20), DR)
            e.Graphics.DrawString(PDebit, InvBFont, Brushes.Black, New RectangleF(5, i + 60, 60, 20), DR)
            e.Graphics.DrawString("الباقي", InvBFont, Brushes.Black, New RectangleF(65, i + 80, 205, 20), DR)
            e.Graphics.DrawString(tMensure, InvBFont, Brushes.Black, New RectangleF(5, i + 80, 60, 20), DR)

            i += 20
        Else
            e.Graphics.DrawString("المقبوض", InvBFont, Brushes.Black, New RectangleF(65, i + 40, 205, 20), DR)
            e.Graphics.DrawString(tColor, InvBFont, Brushes.Black, New RectangleF(5, i + 40, 60, 20), DR)

            e.Graphics.DrawString("الباقي", InvBFont, Brushes.Black, New RectangleF(65, i + 60, 205, 20), DR)
            e.Graphics.DrawString(tMensure, InvBFont, Brushes.Black, New RectangleF(5, i + 60, 60, 20), DR)
        End If

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 80, 265, 1))

        ' The copy counter goes up and is written to Stock_F on every call of this handler, but
        ' only for a receipt with a nonzero NumRec. Otherwise the current CPay prints unchanged.
        If NumRec <> 0 Then
            CPay += 1
            Data_UpDate("Stock_F", "[CPay] = " & CPay, " Where [Number] = " & NumRec)
        End If
        ' When Send is False, the copy line carries a prefix word before the count.
        If Send = False Then
            DR.Alignment = StringAlignment.Near
            e.Graphics.DrawString("طلب " & CPay & " نسخة", InvBFont, Brushes.Black, New RectangleF(5, i + 80, 265, 20), DR)
        Else
            DR.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " نسخة", InvBFont, Brushes.Black, New RectangleF(5, i + 80, 265, 20), DR)
        End If

        DR.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, InvBFont, Brushes.Black, New RectangleF(5, i + 100, 265, 20), DR)
        gStr = "* " & NumInv.Text & " *"
        e.Graphics.DrawString(gStr, InvBFont, Brushes.Black, New RectangleF(5, i + 120, 265, 20), DR)

        i = i + 160
        ' The note is printed here even when it was already printed above in place of the address.
        If Trim(Note.Text) <> "" Then
            DR.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note.Text, InvFont, Brushes.Black, New RectangleF(5, i, 265, 40), DR)
            i += 40
        End If
        DR.Alignment = StringAlignment.Center
        For MK2 = 0 To 4
            If Users_ACC_T_Users_Footer(MK2) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(MK2), InvFont, Brushes.Black, New RectangleF(5, i, 265, 15), DR)
                i += 15
            End If
        Next

        ' Everything goes on this single page. Content past the bottom edge is not carried to
        ' another page.
        e.HasMorePages = False
    End Sub
End Class
