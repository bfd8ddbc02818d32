Imports System.Drawing.Printing

Partial Public Class FrmIAE33
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the whole Z report on a single page. Layout is 265 units wide from x = 5. Labels use
    ''' 5..190 and amounts use 190..270.
    ''' </summary>
    Private Sub PrintPageHandler(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' Any error skips to the next statement. If the query fails, DT stays empty and only the
        ' "Department Sales" heading prints, followed by the payment lines.
        On Error Resume Next
        Dim Font8 As New Font("Tahoma", 8)
        Dim Font8B As New Font("Tahoma", 8, FontStyle.Bold)
        Dim Font14B As New Font("Tahoma", 14, FontStyle.Bold)
        Dim NewMenu As Boolean
        Dim Lang As Integer
        Dim TmpTax As Double, TmpExtra As Double
        Dim TmpDis As Double
        Dim n As Integer
        Dim SF As New StringFormat
        SF.Alignment = StringAlignment.Center
        SF.LineAlignment = StringAlignment.Center
        SF.Trimming = StringTrimming.EllipsisCharacter
        ''''''''''''''''''''''''''' Start Print Header '''''''''''''''
        If IO.File.Exists(Application.StartupPath & "\Logo.Png") Then
            ' The logo fills y 5..105, so text starts at 110. When there is no logo, text starts
            ' at 10.
            e.Graphics.DrawImage(Image.FromFile(Application.StartupPath & "\Logo.Png"), 70, 5, 135, 100)
            i = 110
        Else
            i = 10
        End If
        SF.Alignment = StringAlignment.Center
        ' The first header line is drawn in large type only when no logo was drawn. With a logo,
        ' it is not printed at all.
        If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then e.Graphics.DrawString(Users_ACC_T_Users_Header(0), Font14B, Brushes.Black, New RectangleF(5, i, 265, 20), SF) : i = i + 20
        If Users_ACC_T_Users_Header(1) <> "" Then e.Graphics.DrawString(Users_ACC_T_Users_Header(1), Font8, Brushes.Black, New RectangleF(5, i, 265, 15), SF) : i = i + 15
        If Users_ACC_T_Users_Header(2) <> "" Then e.Graphics.DrawString(Users_ACC_T_Users_Header(2), Font8, Brushes.Black, New RectangleF(5, i, 265, 15), SF) : i = i + 15
        If Users_ACC_T_Users_Header(3) <> "" Then e.Graphics.DrawString(Users_ACC_T_Users_Header(3), Font8, Brushes.Black, New RectangleF(5, i, 265, 15), SF) : i = i + 15
        If Users_ACC_T_Users_Header(4) <> "" Then e.Graphics.DrawString(Users_ACC_T_Users_Header(4), Font8, Brushes.Black, New RectangleF(5, i, 265, 15), SF) : i = i + 15
        SF.Alignment = StringAlignment.Near
        i = i + 10
        e.Graphics.DrawString("POS ID : " & 1, Font8B, Brushes.Black, New RectangleF(5, i, 265, 20), SF)
        SF.Alignment = StringAlignment.Far
        e.Graphics.DrawString("Date : " & SDate.Value, Font8B, Brushes.Black, New RectangleF(5, i, 265, 20), SF)
        SF.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Staff ID : " & Users_UserName, Font8B, Brushes.Black, New RectangleF(5, i + 20, 265, 20), SF)
        SF.Alignment = StringAlignment.Far
        e.Graphics.DrawString("Time : " & Now.ToShortTimeString, Font8B, Brushes.Black, New RectangleF(5, i + 20, 265, 20), SF)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 40, 265, 20))
        SF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Z. Report : " & NumInv.Text, Font8B, Brushes.Black, New RectangleF(5, i + 40, 265, 20), SF)

        ' 0 uses SQL Server, 1 uses OleDb (Access) and 2 uses MySQL. Each branch runs the same
        ' grouped query for the report number.
        If DatabaseType = 0 Then
            GSQLCmd = New SqlClient.SqlCommand("SELECT Note, Sum(Payment) AS SPayment, CCode FROM Stock_J Where NumInv = " & T_NumRec & " Group By Note, CCode Order By CCode, Note", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDb.OleDbCommand("SELECT Note, Sum(Payment) AS SPayment, CCode FROM Stock_J Where NumInv = " & T_NumRec & " Group By Note, CCode Order By CCode, Note", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT Note, Sum(Payment) AS SPayment, CCode FROM Stock_J Where NumInv = " & T_NumRec & " Group By Note, CCode Order By CCode, Note", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            MyDR.Close()
        End If
        i = i + 60
        ' Lang starts at 0, so the first row with a non-zero CCode always opens a section.
        Lang = 0
        NewMenu = False
        SF.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Department Sales", Font8B, Brushes.Black, New RectangleF(5, i, 265, 20), SF)
        i = i + 20
        With DT
            For n = 0 To .Rows.Count - 1
                ' Department sections break only where CCode changes, so the query must keep rows
                ' ordered by CCode. Codes 8, 9 and 10 get a heading. Any other code still adds a
                ' blank 20-unit row and starts a new section.
                If Lang <> Val(.Rows(n)("CCode").ToString) Then
                    Lang = Val(.Rows(n)("CCode").ToString)
                    SF.Alignment = StringAlignment.Near
                    If Lang = 8 Then 'Eat In
                        e.Graphics.DrawString("Eat in", Font8B, Brushes.Black, New RectangleF(5, i, 265, 20), SF)
                    ElseIf Lang = 9 Then ' Take Away
                        e.Graphics.DrawString("Takeaway", Font8B, Brushes.Black, New RectangleF(5, i, 265, 20), SF)
                    ElseIf Lang = 10 Then 'Delivery
                        e.Graphics.DrawString("Delivery", Font8B, Brushes.Black, New RectangleF(5, i, 265, 20), SF)
                    End If
                    i = i + 20
                    TmpDis = 0
                    TmpTax = 0
                    TmpExtra = 0
                End If
                ' Discount, VAT and Extra rows are summed for the section and printed after its
                ' item lines, not in query order. Every other Note is printed as an item line.
                If .Rows(n)("Note").ToString = "Discount" Then
                    TmpDis += Val(.Rows(n)("SPayment").ToString)
                ElseIf .Rows(n)("Note").ToString = "VAT" Then
                    TmpTax += Val(.Rows(n)("SPayment").ToString)
                ElseIf .Rows(n)("Note").ToString = "Extra" Then
                    TmpExtra += Val(.Rows(n)("SPayment").ToString)
                Else
                    SF.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(.Rows(n)("Note").ToString, Font8, Brushes.Black, New RectangleF(5, i, 185, 20), SF)
                    SF.Alignment = StringAlignment.Far
                    ' Negative amounts are printed as the absolute value with a trailing minus,
                    ' e.g. -12.5 prints as "12.50-".
                    If Val(.Rows(n)("SPayment").ToString) < 0 Then
                        e.Graphics.DrawString(Format(Math.Abs(Val(.Rows(n)("SPayment").ToString)), "0.00") & "-", Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
                    Else
                        e.Graphics.DrawString(Format(Val(.Rows(n)("SPayment").ToString), "0.00"), Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
                    End If
                    i = i + 20
                End If
                ' The section footer is drawn on the last row, or when the next row has a
                ' different CCode. It is looked ahead here, so rows with the same CCode must be
                ' adjacent.
                If n + 1 = .Rows.Count Then
                    NewMenu = True
                Else
                    If Lang <> Val(.Rows(n + 1)("CCode").ToString) Then
                        NewMenu = True
                    Else
                        NewMenu = False
                    End If
                End If
                If NewMenu Then
                    If TmpDis <> 0 Then
                        SF.Alignment = StringAlignment.Near
                        e.Graphics.DrawString("Discount", Font8B, Brushes.Black, New RectangleF(5, i, 185, 20), SF)
                        SF.Alignment = StringAlignment.Far
                        ' The amount is rounded to Users_Digits before the sign test. With 2
                        ' digits, -0.004 rounds to zero and prints "0.00" without a minus. Format
                        ' always shows two decimals, whatever Users_Digits is.
                        If Math.Round(TmpDis, Users_Digits) < 0 Then
                            e.Graphics.DrawString(Format(Math.Abs(Math.Round(TmpDis, Users_Digits)), "0.00") & "-", Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
                        Else
                            e.Graphics.DrawString(Format(Math.Round(TmpDis, Users_Digits), "0.00"), Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
                        End If
                        i = i + 20
                    End If
                    If TmpTax <> 0 Then
                        SF.Alignment = StringAlignment.Near
                        e.Graphics.DrawString("VAT", Font8B, Brushes.Black, New RectangleF(5, i, 185, 20), SF)
                        SF.Alignment = StringAlignment.Far
                        If Math.Round(TmpTax, Users_Digits) < 0 Then
                            e.Graphics.DrawString(Format(Math.Abs(Math.Round(TmpTax, Users_Digits)), "0.00") & "-", Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
                        Else
                            e.Graphics.DrawString(Format(Math.Round(TmpTax, Users_Digits), "0.00"), Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
                        End If
                        i = i + 20
                    End If
                    If TmpExtra <> 0 Then
                        SF.Alignment = StringAlignment.Near
                        e.Graphics.DrawString("Extra", Font8B, Brushes.Black, New RectangleF(5, i, 185, 20), SF)
                        SF.Alignment = StringAlignment.Far
                        If Math.Round(TmpExtra, Users_Digits) < 0 Then
                            e.Graphics.DrawString(Format(Math.Abs(Math.Round(TmpExtra, Users_Digits)), "0.00") & "-", Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
                        Else
                            e.Graphics.DrawString(Format(Math.Round(TmpExtra, Users_Digits), "0.00"), Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
                        End If
                        i = i + 20
                    End If
                    If Lang = 8 Then ' Eat In
                        SF.Alignment = StringAlignment.Near
                        e.Graphics.DrawString("Eat in Total", Font8B, Brushes.Black, New RectangleF(5, i, 185, 20), SF)
                        SF.Alignment = StringAlignment.Far
                        ' This total is read from the form field as it stands. It is not the sum
                        ' of the rows drawn above.
                        e.Graphics.DrawString(Format(Math.Round(Eatin, Users_Digits), "0.00"), Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
                        i = i + 20
                    ElseIf Lang = 9 Then 'Take Away
                        SF.Alignment = StringAlignment.Near
                        e.Graphics.DrawString("Takeaway Total", Font8B, Brushes.Black, New RectangleF(5, i, 185, 20), SF)
                        SF.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(Format(Math.Round(Takeaway, Users_Digits), "0.00"), Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
                        i = i + 20
                    ElseIf Lang = 10 Then 'Delivery
                        SF.Alignment = StringAlignment.Near
                        e.Graphics.DrawString("Delivery Total", Font8B, Brushes.Black, New RectangleF(5, i, 185, 20), SF)
                        SF.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(Format(Math.Round(Delivery, Users_Digits), "0.00"), Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
                        i = i + 20
                    End If
                End If
            Next
        End With
        ' A 1-unit-high rectangle serves as a rule line. i is not advanced, so the next line
        ' starts on the rule.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        ' Val reads the leading number of the text. Empty or non-numeric text gives 0, so that
        ' payment line is left out.
        If Val(Money.Text) <> 0 Then
            SF.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Cash", Font8B, Brushes.Black, New RectangleF(5, i, 185, 20), SF)
            SF.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(Money.Text), "0.00"), Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
            i = i + 20
        End If
        If Val(SolM.Text) <> 0 Then
            SF.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Credit Card", Font8B, Brushes.Black, New RectangleF(5, i, 185, 20), SF)
            SF.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(SolM.Text), "0.00"), Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
            i = i + 20
        End If
        If Val(RMoney.Text) <> 0 Then
            SF.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Credit", Font8B, Brushes.Black, New RectangleF(5, i, 185, 20), SF)
            SF.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(RMoney.Text), "0.00"), Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
            i = i + 20
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        If Val(Total.Text) <> 0 Then
            SF.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Grand Total", Font8B, Brushes.Black, New RectangleF(5, i, 185, 20), SF)
            SF.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(Total.Text), "0.00"), Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
            i = i + 20
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))

        ' Nothing continues onto a second page. Content past the bottom of the page is not
        ' printed.
        e.HasMorePages = False
        ' DataTable.Load adds to the rows already in DT. Clearing here stops the next print from
        ' showing this report's rows twice.
        DT.Clear()
    End Sub

End Class
