Imports MySql.Data.MySqlClient
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.IO
Imports System.Drawing.Printing
Imports System.Math
Imports System.Data.SqlClient
Partial Module Module7
    Private Sub PrintPageHandler_A5(ByVal sender As System.Object, ByVal e As PrintPageEventArgs)
        ' Any failing statement, such as a missing header entry, a missing column or a null DS, is
        ' skipped and drawing carries on with the next line, so a bad value leaves a gap rather
        ' than stopping the print.
        On Error Resume Next
        Dim TCount As Integer = 0
        Dim printFont As Font = New Font("Tahoma", 8)
        Dim printFontB As Font = New Font("Tahoma", 8, FontStyle.Bold)
        Dim printFontTitle As Font = New Font("Tahoma", 14, FontStyle.Bold)
        Dim tajF As New StringFormat
        tajF.Alignment = StringAlignment.Center
        tajF.LineAlignment = StringAlignment.Center
        tajF.Trimming = StringTrimming.EllipsisCharacter
        tajF.FormatFlags = StringFormatFlags.DirectionRightToLeft
        tajF.Alignment = StringAlignment.Center
        If File.Exists(Application.StartupPath & "\Logo.Png") = True Then
            e.Graphics.DrawImage(System.Drawing.Image.FromFile(Application.StartupPath & "\Logo.Png"), 70, 5, 135, 100)
            ' i is the module-level vertical cursor. The logo spans 5 to 105, so text starts at
            ' 110.
            i = 110
        Else
            i = 10
        End If
        ' The shop title prints only when no logo was drawn, because i equals 10 only in that
        ' branch.
        If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), printFontTitle, Brushes.Black, New RectangleF(5, i, 265, 20), tajF)
            i = i + 20
        End If
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), printFont, Brushes.Black, New RectangleF(5, i, 265, 15), tajF)
            i = i + 15
        End If
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), printFont, Brushes.Black, New RectangleF(5, i, 265, 15), tajF)
            i = i + 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), printFont, Brushes.Black, New RectangleF(5, i, 265, 15), tajF)
            i = i + 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), printFont, Brushes.Black, New RectangleF(5, i, 265, 15), tajF)
            i = i + 15
        End If
        e.Graphics.DrawString("*** فاتورة ***", printFontTitle, Brushes.Black, New RectangleF(5, i, 265, 30), tajF)
        i = i + 30

        tajF.Alignment = StringAlignment.Far
        i = i + 10
        ' i is not advanced between the number and the date, so both share one row.
        e.Graphics.DrawString("رقم : " & PayTime, printFontTitle, Brushes.Black, 40, i, tajF)


        tajF.Alignment = StringAlignment.Near
        e.Graphics.DrawString("تاريخ الفاتورة " & SCode, printFontB, Brushes.Black, New RectangleF(5, i, 265, 20), tajF)
        ' The rule and the customer row both sit at i + 20. With a 30-high customer box, the next
        ' free row is i + 50.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 1))
        '**************************
        tajF.Alignment = StringAlignment.Near
        e.Graphics.DrawString("الزبون : " & Customer, printFontB, Brushes.Black, New RectangleF(5, i + 20, 260, 30), tajF)
        i = i + 50
        '***********************************************
        gStr = tCodeR
        If gStr <> "" And tMoney <> "" Then
            gStr = gStr & " / " & tMoney
        ElseIf gStr = "" And tMoney <> "" Then
            gStr = tMoney
        End If

        If gStr <> "" And t_Mensure <> "" Then
            gStr = gStr & " / " & t_Mensure
        ElseIf gStr = "" And t_Mensure <> "" Then
            gStr = t_Mensure
        End If

        If gStr <> "" And t_Color <> "" Then
            gStr = gStr & " / " & t_Color
        ElseIf gStr = "" And t_Color <> "" Then
            gStr = t_Color
        End If
        ' The 40-high block is reserved only when at least one part is non-empty.
        If gStr <> "" Then
            tajF.Alignment = StringAlignment.Center
            e.Graphics.DrawString(gStr, printFont, Brushes.Black, New RectangleF(5, i, 265, 40), tajF)
            i = i + 40
        End If

        ' Columns from the left are total 5–55, unit price 55–100, quantity 100–130 and item
        ' 130–270. Item rows below must keep the same x positions and widths.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, 20))
        tajF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("إجمالي", printFontB, Brushes.Black, New RectangleF(5, i, 50, 20), tajF)
        '*************************
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 45, 20))
        tajF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("إفرادي", printFontB, Brushes.Black, New RectangleF(55, i, 45, 20), tajF)
        '*************************
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, i, 30, 20))
        tajF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("كمية", printFontB, Brushes.Black, New RectangleF(100, i, 30, 20), tajF)

        '*************************
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, i, 140, 20))
        tajF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", printFontB, Brushes.Black, New RectangleF(130, i, 140, 20), tajF)

        i = i + 20
        Dim Stock_M As DataTable = DS.Tables("Stock_M")
        ' Rows with an empty Name are skipped and take no vertical space.
        For i_sno As Integer = 0 To DS.Tables("Stock_M").Rows.Count - 1
            If Stock_M.Rows(i_sno).Item("Name").ToString <> "" Then


                ' The box height must match the 30 added to i after each row.
                TCount = 30
                '************************************** Mony
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, TCount))
                tajF.Alignment = StringAlignment.Near
                e.Graphics.DrawString(Stock_M.Rows(i_sno).Item("Total").ToString, printFont, Brushes.Black, New RectangleF(5, i, 50, TCount), tajF)
                '******************************************* UPrice
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 45, TCount))
                tajF.Alignment = StringAlignment.Near
                e.Graphics.DrawString(Stock_M.Rows(i_sno).Item("UPrice").ToString, printFont, Brushes.Black, New RectangleF(55, i, 45, TCount), tajF)
                '*************************
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, i, 30, TCount))
                tajF.Alignment = StringAlignment.Center
                e.Graphics.DrawString(Stock_M.Rows(i_sno).Item("Qty").ToString, printFontB, Brushes.Black, New RectangleF(100, i, 30, TCount), tajF)

                '*************************
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, i, 140, TCount))
                tajF.Alignment = StringAlignment.Near
                e.Graphics.DrawString(Stock_M.Rows(i_sno).Item("Name").ToString, printFont, Brushes.Black, New RectangleF(130, i, 140, TCount), tajF)
                i = i + 30
                '*************************        
            End If
        Next
        Stock_M = Nothing
        tajF.Alignment = StringAlignment.Near
        e.Graphics.DrawString("المجموع", printFontB, Brushes.Black, New RectangleF(130, i, 140, 20), tajF)
        ' Double values become text by implicit conversion, using the current culture's number
        ' format.
        e.Graphics.DrawString(Total, printFontB, Brushes.Black, New RectangleF(5, i, 125, 20), tajF)
        ' The discount row appears only when SolH is non-zero. Net, paid and balance are placed
        ' relative to i, so they move down one row when it is shown.
        If SolH <> 0 Then
            i = i + 20
            e.Graphics.DrawString("الحسم", printFontB, Brushes.Black, New RectangleF(130, i, 140, 20), tajF)
            e.Graphics.DrawString(SolH & "-", printFontB, Brushes.Black, New RectangleF(5, i, 125, 20), tajF)

        End If
        e.Graphics.DrawString("الصافي", printFontB, Brushes.Black, New RectangleF(130, i + 20, 140, 20), tajF)
        e.Graphics.DrawString(SolNet, printFontB, Brushes.Black, New RectangleF(5, i + 20, 125, 20), tajF)

        e.Graphics.DrawString("المقبوض", printFontB, Brushes.Black, New RectangleF(130, i + 40, 140, 20), tajF)
        e.Graphics.DrawString(SolOther, printFontB, Brushes.Black, New RectangleF(5, i + 40, 125, 20), tajF)

        e.Graphics.DrawString("رصيد متبقي", printFontB, Brushes.Black, New RectangleF(130, i + 60, 140, 20), tajF)
        e.Graphics.DrawString(MVAT, printFontB, Brushes.Black, New RectangleF(5, i + 60, 125, 20), tajF)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 80, 265, 1))
        '*************************
        '*************************
        tajF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("تاريخ التسليم " & SName & " - " & PayE, printFontB, Brushes.Black, New RectangleF(5, i + 100, 265, 20), tajF)

        ' 140 clears the delivery row at i + 100, which is 20 high, and leaves a gap before the
        ' footer.
        i = i + 140
        tajF.Alignment = StringAlignment.Center
        ' Up to five footer lines are printed. Empty ones take no space.
        For k As Integer = 0 To 4
            If Users_ACC_T_Users_Footer(k) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(k), printFont, Brushes.Black, New RectangleF(5, i, 265, 15), tajF)
                i = i + 15
            End If
        Next
        ' Everything is drawn on one page, so rows running past the printable area are cut off
        ' rather than continued.
        e.HasMorePages = False
    End Sub
End Module
