Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports MySql.Data
Imports System.Drawing.Printing
Imports System.IO.Ports
Imports System.IO
Imports Microsoft.Office.Interop
Imports System.Data.SQLite
Imports System.Data.Sql
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Windows
Partial Module Module7

    Private Sub PrintPageHandler_E5(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Any exception moves on to the next statement, so a failed draw, a missing "Stock_M"
        ' table or an unreadable logo leaves a gap in the slip instead of stopping the print job.
        On Error Resume Next
        Dim ionlhiln As System.Drawing.Font, iontlhi As System.Drawing.Font, iontlhib As System.Drawing.Font
        Dim tHeight As Int32 = 0
        ionlhiln = New System.Drawing.Font("Tahoma", 8)
        iontlhi = New System.Drawing.Font("Tahoma", 8, FontStyle.Bold)
        iontlhib = New System.Drawing.Font("Tahoma", 14, FontStyle.Bold)
        Dim strFormat As New StringFormat
        strFormat.Alignment = StringAlignment.Center
        strFormat.LineAlignment = StringAlignment.Center
        strFormat.Trimming = StringTrimming.EllipsisCharacter

        If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\Logo.Png") Then
            e.Graphics.DrawImage(Image.FromFile(System.Windows.Forms.Application.StartupPath & "\Logo.Png"), 70, 5, 135, 100)
            ' The logo occupies y 5 to 105, so text starts at 110; without a logo it starts at 10.
            i = 110
        Else
            i = 10
        End If

        strFormat.Alignment = StringAlignment.Center
        ' The shop name in header 0 is printed only when no logo was drawn (i still 10), so the
        ' logo takes its place.
        If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), iontlhib, Brushes.Black, New RectangleF(5, i, 265, 20), strFormat)
            i = i + 20
        End If
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), ionlhiln, Brushes.Black, New RectangleF(5, i, 265, 15), strFormat)
            i = i + 15
        End If
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), ionlhiln, Brushes.Black, New RectangleF(5, i, 265, 15), strFormat)
            i = i + 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), ionlhiln, Brushes.Black, New RectangleF(5, i, 265, 15), strFormat)
            i = i + 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), ionlhiln, Brushes.Black, New RectangleF(5, i, 265, 15), strFormat)
            i = i + 15
        End If
        e.Graphics.DrawString("*** INVOICE ***", iontlhib, Brushes.Black, New RectangleF(5, i, 265, 30), strFormat)
        i = i + 30

        strFormat.Alignment = StringAlignment.Near
        i = i + 10
        e.Graphics.DrawString("No : " & PayTime, iontlhib, Brushes.Black, 20, i, strFormat)

        strFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString("Invoice Date " & SCode, iontlhi, Brushes.Black, New RectangleF(5, i, 265, 20), strFormat)
        ' A rectangle one unit high serves as a horizontal rule under the number and date row.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 1))

        strFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Customer : " & Customer, iontlhi, Brushes.Black, New RectangleF(5, i + 20, 260, 30), strFormat)
        ' Skips the 20-unit number row and the 30-unit customer row drawn at i + 20.
        i = i + 50
        ' Joins the non-empty values of tCodeR, tMoney, t_Mensure and t_Color with " / ". For
        ' example, "A", "", "L", "" gives "A / L". When all four are empty the line and its 40
        ' units are skipped.
        gStr = tCodeR
        If gStr <> "" And tMoney <> "" Then
            gStr = gStr & " / " & tMoney
        Else
            If gStr = "" And tMoney <> "" Then
                gStr = tMoney
            End If
        End If
        If gStr <> "" And t_Mensure <> "" Then
            gStr = gStr & " / " & t_Mensure
        Else
            If gStr = "" And t_Mensure <> "" Then
                gStr = t_Mensure
            End If
        End If
        If gStr <> "" And t_Color <> "" Then
            gStr = gStr & " / " & t_Color
        Else
            If gStr = "" And t_Color <> "" Then
                gStr = t_Color
            End If
        End If
        If gStr <> "" Then
            strFormat.Alignment = StringAlignment.Center
            e.Graphics.DrawString(gStr, ionlhiln, Brushes.Black, New RectangleF(5, i, 265, 40), strFormat)
            i = i + 40
        End If

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 140, 20))
        strFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", iontlhi, Brushes.Black, New RectangleF(5, i, 140, 20), strFormat)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i, 30, 20))

        strFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", iontlhi, Brushes.Black, New RectangleF(145, i, 30, 20), strFormat)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, i, 45, 20))

        strFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Price", iontlhi, Brushes.Black, New RectangleF(175, i, 45, 20), strFormat)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, 20))

        strFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Amount", iontlhi, Brushes.Black, New RectangleF(220, i, 50, 20), strFormat)
        i = i + 20
        With DS.Tables("Stock_M")
            ' Rows with an empty Name are not printed. Every printed row is a fixed 30 high, and
            ' longer names are trimmed with an ellipsis rather than wrapped.
            For xr As Int32 = 0 To DS.Tables("Stock_M").Rows.Count - 1
                If .Rows(xr)("Name").ToString <> "" Then
                    tHeight = 30
                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 140, tHeight))
                    strFormat.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(.Rows(xr)("Name").ToString, ionlhiln, Brushes.Black, New RectangleF(5, i, 140, tHeight), strFormat)

                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i, 30, tHeight))
                    strFormat.Alignment = StringAlignment.Center
                    ' The layout width is tHeight (30), which matches the 30-wide Qty column only
                    ' while the row height stays 30.
                    e.Graphics.DrawString(.Rows(xr)("Qty").ToString, iontlhi, Brushes.Black, New RectangleF(145, i, tHeight, tHeight), strFormat)

                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, i, 45, tHeight))
                    strFormat.Alignment = StringAlignment.Far
                    ' Val reads the leading number with "." as the decimal point, so non-numeric
                    ' text prints as 0.00. For example, "12.5" prints as 12.50.
                    e.Graphics.DrawString(Format(Val(.Rows(xr)("UPrice").ToString), "0.00"), ionlhiln, Brushes.Black, New RectangleF(175, i, 45, tHeight), strFormat)

                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, tHeight))
                    strFormat.Alignment = StringAlignment.Far
                    e.Graphics.DrawString(Format(Val(.Rows(xr)("Total").ToString), "0.00"), ionlhiln, Brushes.Black, New RectangleF(220, i, 50, tHeight), strFormat)
                    i = i + 30
                End If
            Next
        End With

        strFormat.Alignment = StringAlignment.Near

        e.Graphics.DrawString("Sub Total", iontlhi, Brushes.Black, New RectangleF(5, i, 140, 20), strFormat)
        strFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Total, "0.00"), iontlhi, Brushes.Black, New RectangleF(145, i, 125, 20), strFormat)

        ' i advances only when there is a discount, so the rows below use offsets from i and move
        ' up by 20 when there is none.
        If SolH <> 0 Then
            i = i + 20
            strFormat.Alignment = StringAlignment.Near

            e.Graphics.DrawString("Discount", iontlhi, Brushes.Black, New RectangleF(5, i, 140, 20), strFormat)
            strFormat.Alignment = StringAlignment.Far
            ' The trailing "-" marks the discount as a deduction.
            e.Graphics.DrawString(Format(SolH, "0.00") & "-", iontlhi, Brushes.Black, New RectangleF(145, i, 125, 20), strFormat)
        End If
        strFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Balance", iontlhi, Brushes.Black, New RectangleF(5, i + 20, 140, 20), strFormat)
        strFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(SolNet, "0.00"), iontlhi, Brushes.Black, New RectangleF(145, i + 20, 125, 20), strFormat)

        strFormat.Alignment = StringAlignment.Near

        e.Graphics.DrawString("Payment", iontlhi, Brushes.Black, New RectangleF(5, i + 40, 140, 20), strFormat)
        strFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(SolOther, "0.00"), iontlhi, Brushes.Black, New RectangleF(145, i + 40, 125, 20), strFormat)

        strFormat.Alignment = StringAlignment.Near

        e.Graphics.DrawString("Balance Due", iontlhi, Brushes.Black, New RectangleF(5, i + 60, 140, 20), strFormat)
        strFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(MVAT, "0.00"), iontlhi, Brushes.Black, New RectangleF(145, i + 60, 125, 20), strFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 80, 265, 1))

        strFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Due Date " & SName & " - " & PayE, iontlhi, Brushes.Black, New RectangleF(5, i + 100, 265, 20), strFormat)

        ' Moves past Balance (i+20), Payment (i+40), Balance Due (i+60), the rule (i+80) and Due
        ' Date (i+100), leaving a 20-unit gap before the footer.
        i = i + 140
        strFormat.Alignment = StringAlignment.Center
        ' Up to five footer lines, with empty ones leaving no gap.
        For g As Int32 = 0 To 4
            If Users_ACC_T_Users_Footer(g) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(g), ionlhiln, Brushes.Black, New RectangleF(5, i, 265, 15), strFormat)
                i = i + 15
            End If
        Next

        ' The slip is always one page, so rows beyond the page height are not continued.
        e.HasMorePages = False
    End Sub

    Private Sub PrintPageHandler_A6(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        On Error Resume Next

        Dim ionlhiln As System.Drawing.Font = New System.Drawing.Font("Tahoma", 8)
        Dim iontlhi As System.Drawing.Font = New System.Drawing.Font("Tahoma", 8, FontStyle.Bold)
        Dim iontlhib As System.Drawing.Font = New System.Drawing.Font("Tahoma", 14, FontStyle.Bold)
        Dim strFormat As New StringFormat
        strFormat.Alignment = StringAlignment.Center
        strFormat.LineAlignment = StringAlignment.Center
        strFormat.Trimming = StringTrimming.EllipsisCharacter
        ' Right-to-left reverses the alignments: Near is the right edge and Far is the left edge.
        strFormat.FormatFlags = StringFormatFlags.DirectionRightToLeft
        strFormat.Alignment = StringAlignment.Center
        ' This slip uses fixed positions from y 60 and draws headers 0 and 2 even when they are
        ' empty. No logo is drawn here.
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), iontlhib, Brushes.Black, New RectangleF(5, 60, 265, 20), strFormat)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), ionlhiln, Brushes.Black, New RectangleF(5, 80, 265, 15), strFormat)
        strFormat.Alignment = StringAlignment.Near
        ' The point origin at x 265 is the right-hand counterpart of the x 20 used in the English
        ' slip, so the text runs leftward from the right edge.
        e.Graphics.DrawString("طاولة رقم : " & Customer, iontlhib, Brushes.Black, 265, 100, strFormat)
        strFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 130, 265, 1))
        strFormat.Alignment = StringAlignment.Far
        ' Section and the table label share one rectangle. Far puts Section at the left and Near
        ' puts the label at the right.
        e.Graphics.DrawString("*" & Section & "*", iontlhi, Brushes.Black, New RectangleF(5, 130, 260, 30), strFormat)
        strFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("تبديل الطاولة : " & gStr1, iontlhi, Brushes.Black, New RectangleF(5, 130, 260, 30), strFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))

        strFormat.Alignment = StringAlignment.Center
        ' Overwrites the module-level gStr and stamps the current local time in the machine's
        ' short date and time formats, not the time of the move.
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & UserName
        e.Graphics.DrawString(gStr, iontlhi, Brushes.Black, New RectangleF(5, 160, 265, 20), strFormat)
        e.HasMorePages = False
    End Sub

    Private Sub PrintPageHandler_E6(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        On Error Resume Next

        Dim ionlhiln As System.Drawing.Font = New System.Drawing.Font("Tahoma", 8)
        Dim iontlhi As System.Drawing.Font = New System.Drawing.Font("Tahoma", 8, FontStyle.Bold)
        Dim iontlhib As System.Drawing.Font = New System.Drawing.Font("Tahoma", 14, FontStyle.Bold)
        Dim strFormat As New StringFormat
        strFormat.Alignment = StringAlignment.Center
        strFormat.LineAlignment = StringAlignment.Center
        strFormat.Trimming = StringTrimming.EllipsisCharacter

        strFormat.Alignment = StringAlignment.Center

        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), iontlhib, Brushes.Black, New RectangleF(5, 60, 265, 20), strFormat)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), ionlhiln, Brushes.Black, New RectangleF(5, 80, 265, 15), strFormat)

        strFormat.Alignment = StringAlignment.Near

        ' Drawn at a point with no layout rectangle, so a long value is neither trimmed nor
        ' centred.
        e.Graphics.DrawString("No : " & Customer, iontlhib, Brushes.Black, 20, 100, strFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 130, 265, 1))
        e.Graphics.DrawString("Change Table No : " & gStr1, iontlhi, Brushes.Black, New RectangleF(5, 130, 260, 30), strFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))

        strFormat.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & UserName
        e.Graphics.DrawString(gStr, iontlhi, Brushes.Black, New RectangleF(5, 160, 265, 20), strFormat)
        e.HasMorePages = False
    End Sub
End Module
