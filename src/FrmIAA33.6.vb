Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Media
Imports System.IO
Imports System.Drawing.Drawing2D
Partial Public Class FrmIAA33
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the whole report on one page from the current Stock_J rows of T_NumRec. On Error
    ''' Resume Next skips any failing statement and carries on, so a failed query or draw just
    ''' leaves that line off the receipt.
    ''' </summary>
    Private Sub PrintPageHandler(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        On Error Resume Next
        Dim NotMatch As Boolean
        Dim Discount, Tax, Plus As Double
        Dim font9 As New Font("Tahoma", 8)
        Dim font9b As New Font("Tahoma", 8, FontStyle.Bold)
        Dim font14b As New Font("Tahoma", 14, FontStyle.Bold)
        Dim sf As New System.Drawing.StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf.Trimming = StringTrimming.EllipsisCharacter
        sf.FormatFlags = StringFormatFlags.DirectionRightToLeft
        ' The logo fills y 5 to 105, so text starts at 110. Without it, text starts at 10.
        If IO.File.Exists(Application.StartupPath & "\Logo.Png") Then
            e.Graphics.DrawImage(System.Drawing.Image.FromFile((Application.StartupPath & "\Logo.Png")), 70, 5, 135, 100)
            i = 110
        Else
            i = 10
        End If
        sf.Alignment = StringAlignment.Center
        ' The first header line prints only when there is no logo, since i = 10 holds only then.
        If Not Users_ACC_T_Users_Header(0) = "" And i = 10 Then e.Graphics.DrawString(Users_ACC_T_Users_Header(0), font14b, Brushes.Black, New Rectangle(5, i, 265, 20), sf) : i += 20
        If Not Users_ACC_T_Users_Header(1) = "" Then e.Graphics.DrawString(Users_ACC_T_Users_Header(1), font9, Brushes.Black, New Rectangle(5, i, 265, 15), sf) : i += 15
        If Not Users_ACC_T_Users_Header(2) = "" Then e.Graphics.DrawString(Users_ACC_T_Users_Header(2), font9, Brushes.Black, New Rectangle(5, i, 265, 15), sf) : i += 15
        If Not Users_ACC_T_Users_Header(3) = "" Then e.Graphics.DrawString(Users_ACC_T_Users_Header(3), font9, Brushes.Black, New Rectangle(5, i, 265, 15), sf) : i += 15
        If Not Users_ACC_T_Users_Header(4) = "" Then e.Graphics.DrawString(Users_ACC_T_Users_Header(4), font9, Brushes.Black, New Rectangle(5, i, 265, 15), sf) : i += 15
        ' With DirectionRightToLeft, Near places text at the right edge of its rectangle and Far
        ' at the left.
        sf.Alignment = StringAlignment.Near
        i += 10
        e.Graphics.DrawString("الكاشير : " & 1, font9b, Brushes.Black, New Rectangle(5, i, 265, 20), sf)
        sf.Alignment = StringAlignment.Far
        e.Graphics.DrawString("التاريخ : " & SDate.Value, font9b, Brushes.Black, New Rectangle(5, i, 265, 20), sf)
        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("المحاسب : " & Users_UserName, font9b, Brushes.Black, New Rectangle(5, i + 20, 265, 20), sf)
        sf.Alignment = StringAlignment.Far
        e.Graphics.DrawString("الوقت : " & Now.ToShortTimeString, font9b, Brushes.Black, New Rectangle(5, i + 20, 265, 20), sf)
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, i + 40, 265, 20))
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("تقرير المبيعات اليومي : " & NumInv.Text, font9b, Brushes.Black, New Rectangle(5, i + 40, 265, 20), sf)
        ' All three branches run the same grouped query. Only the parameter syntax differs: OleDb
        ' binds "?" by position.
        If DatabaseType = 0 Then
            GSQLCmd = New SqlClient.SqlCommand("SELECT Note, Sum(Payment) AS SPayment, CCode FROM Stock_J Where NumInv = @NumInv Group By Note, CCode Order By CCode, Note", GSQLConnection)
            GSQLCmd.Parameters.AddWithValue("@NumInv", T_NumRec)
            GDR = GSQLCmd.ExecuteReader
            ' Load adds rows to whatever DT already holds, which is why DT is cleared at the end.
            DT.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDb.OleDbCommand("SELECT Note, Sum(Payment) AS SPayment, CCode FROM Stock_J Where NumInv = ? Group By Note, CCode Order By CCode, Note", AccessConnection)
            AccessCmd.Parameters.AddWithValue("?", T_NumRec)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT Note, Sum(Payment) AS SPayment, CCode FROM Stock_J Where NumInv = @NumInv Group By Note, CCode Order By CCode, Note", MySQLConnection)
            MySQLCmd.Parameters.AddWithValue("@NumInv", T_NumRec)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            MyDR.Close()
        End If

        i += 60

        ' J holds the CCode of the group being printed. Starting at 0 makes the first row open a
        ' group unless its CCode reads as 0.
        Dim J As Integer = 0
        NotMatch = False
        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("قسم المبيعات", font9b, Brushes.Black, New Rectangle(5, i, 265, 20), sf) : i += 20
        With DT
            For F As Integer = 0 To .Rows.Count - 1
                ' Rows are ordered by CCode, so one change of CCode marks the start of a new
                ' section. The section's Discount, Tax and Plus totals start again from zero here.
                If J <> Val(.Rows(F).Item("CCode").ToString) Then
                    J = Val(.Rows(F).Item("CCode").ToString)
                    sf.Alignment = StringAlignment.Near
                    ' Only codes 8, 9 and 10 get a section title, but any other code still takes a
                    ' 20-unit line.
                    If J = 8 Then
                        e.Graphics.DrawString("طاولات", font9b, Brushes.Black, New Rectangle(5, i, 265, 20), sf)
                    ElseIf J = 9 Then
                        e.Graphics.DrawString("سفري", font9b, Brushes.Black, New Rectangle(5, i, 265, 20), sf)
                    ElseIf J = 10 Then
                        e.Graphics.DrawString("توصيل", font9b, Brushes.Black, New Rectangle(5, i, 265, 20), sf)
                    End If
                    i += 20
                    Discount = 0
                    Tax = 0
                    Plus = 0
                End If
                ' Discount, tax and extra rows are summed and shown after the section's item rows,
                ' not where they fall in the sort.
                If .Rows(F).Item("Note").ToString = "حسم" Then
                    Discount = Discount + Val(.Rows(F).Item("SPayment").ToString)
                ElseIf .Rows(F).Item("Note").ToString = "ضريبة" Then
                    Tax = Tax + Val(.Rows(F).Item("SPayment").ToString)
                ElseIf .Rows(F).Item("Note").ToString = "إضافي" Then
                    Plus = Plus + Val(.Rows(F).Item("SPayment").ToString)
                Else
                    sf.Alignment = StringAlignment.Near
                    ' Item lines put the label in x 85 to 270 and the amount in x 5 to 85.
                    e.Graphics.DrawString(.Rows(F).Item("Note").ToString, font9, Brushes.Black, New Rectangle(85, i, 185, 20), sf)
                    ' A negative amount prints as its absolute value with a trailing minus, so -3
                    ' prints as "3-".
                    If Val(.Rows(F).Item("SPayment").ToString) < 0 Then e.Graphics.DrawString(Math.Abs(Math.Round(Val(.Rows(F).Item("SPayment").ToString), Users_Digits)) & "-", font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf) Else e.Graphics.DrawString(Math.Round(Val(.Rows(F).Item("SPayment").ToString), Users_Digits), font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf)
                    i += 20
                End If
                ' Looks one row ahead. The section closes on the last row, or when the next row
                ' has a different CCode.
                If F + 1 = .Rows.Count Then
                    NotMatch = True
                ElseIf J <> Val(.Rows(F + 1).Item("CCode").ToString) Then
                    NotMatch = True
                Else
                    NotMatch = False
                End If
                If NotMatch Then
                    If Not Discount = 0 Then

                        sf.Alignment = StringAlignment.Near
                        e.Graphics.DrawString("حسم", font9b, Brushes.Black, New Rectangle(85, i, 185, 20), sf)
                        ' The sign test uses the rounded value. With Users_Digits = 1, -0.04
                        ' rounds to 0 and prints without a minus. Math.Round rounds halves to
                        ' even, so -7.25 prints as "7.2-".
                        If Math.Round(Discount, Users_Digits) < 0 Then e.Graphics.DrawString(Math.Abs(Math.Round(Discount, Users_Digits)) & "-", font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf) Else e.Graphics.DrawString(Math.Round(Discount, Users_Digits), font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf)
                        i += 20
                    End If
                    If Not Tax = 0 Then

                        sf.Alignment = StringAlignment.Near
                        e.Graphics.DrawString("ضريبة", font9b, Brushes.Black, New Rectangle(85, i, 185, 20), sf)
                        If Math.Round(Tax, Users_Digits) < 0 Then e.Graphics.DrawString(Math.Abs(Math.Round(Tax, Users_Digits)) & "-", font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf) Else e.Graphics.DrawString(Math.Round(Tax, Users_Digits), font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf)
                        i += 20
                    End If
                    If Not Plus = 0 Then

                        sf.Alignment = StringAlignment.Near
                        e.Graphics.DrawString("إضافي", font9b, Brushes.Black, New Rectangle(85, i, 185, 20), sf)
                        If Math.Round(Plus, Users_Digits) < 0 Then e.Graphics.DrawString(Math.Abs(Math.Round(Plus, Users_Digits)) & "-", font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf) Else e.Graphics.DrawString(Math.Round(Plus, Users_Digits), font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf)
                        i += 20
                    End If
                    ' The section total comes from Eatin, Takeaway or Delivery, not from the rows
                    ' printed above it.
                    If J = 8 Then
                        e.Graphics.DrawString("المجموع", font9b, Brushes.Black, New Rectangle(115, i, 155, 20), sf)
                        e.Graphics.DrawString(Math.Round(Eatin, Users_Digits), font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf)
                        i += 20
                    ElseIf J = 9 Then
                        e.Graphics.DrawString("المجموع", font9b, Brushes.Black, New Rectangle(115, i, 155, 20), sf)
                        e.Graphics.DrawString(Math.Round(Takeaway, Users_Digits), font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf)
                        i += 20
                    ElseIf J = 10 Then
                        e.Graphics.DrawString("المجموع", font9b, Brushes.Black, New Rectangle(115, i, 155, 20), sf)
                        e.Graphics.DrawString(Math.Round(Delivery, Users_Digits), font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf)
                        i += 20
                    End If
                End If
            Next
        End With

        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, i, 265, 1))
        ' Payment lines are taken from the form's text boxes through Val, and any that read as
        ' zero are left off.
        If Not Val(Money.Text) = 0 Then
            e.Graphics.DrawString("نقداً", font9b, Brushes.Black, New Rectangle(115, i, 155, 20), sf)
            e.Graphics.DrawString(Val(Money.Text), font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf)
            i += 20
        End If
        If Not Val(SolM.Text) = 0 Then
            e.Graphics.DrawString("بطاقة إئتمان", font9b, Brushes.Black, New Rectangle(115, i, 155, 20), sf)
            e.Graphics.DrawString(Val(SolM.Text), font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf)
            i += 20
        End If
        If Not Val(RMoney.Text) = 0 Then
            e.Graphics.DrawString("على الحساب", font9b, Brushes.Black, New Rectangle(115, i, 155, 20), sf)
            e.Graphics.DrawString(Val(RMoney.Text), font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf)
            i += 20
        End If
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, i, 265, 1))
        If Not Val(Total.Text) = 0 Then
            e.Graphics.DrawString("المجموع العام", font9b, Brushes.Black, New Rectangle(115, i, 155, 20), sf)
            e.Graphics.DrawString(Val(Total.Text), font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf)
            i += 20
        End If
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, i, 265, 1))
        ' Everything is drawn on a single page, so a longer list is cut off at the bottom of the
        ' page.
        e.HasMorePages = False
        ' Emptying DT keeps a later print from loading the same rows a second time.
        DT.Clear()
    End Sub

End Class
