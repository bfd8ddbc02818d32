Partial Module Module7


    ''' <summary>
    ''' Lays out the Arabic slip on a 265-wide strip starting at x=5, all on one page. The quantity
    ''' column runs from 5 to 55 and the item column from 55 to 270.
    ''' </summary>
    Private Sub PrintPageHandler_A4(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        On Error Resume Next
        Dim SFont, SFont1, SFontB, SFontB1 As Font
        Dim My_Qty As Double = 0
        Dim RH As Integer = 0
        Dim j As Integer

        SFont = New Font("Tahoma", 8)
        SFont1 = New Font("Tahoma", 8, FontStyle.Bold)
        SFontB = New Font("Tahoma", 14, FontStyle.Bold)
        SFontB1 = New Font("Tahoma", 10, FontStyle.Bold)

        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf.Trimming = StringTrimming.EllipsisCharacter
        ' With right-to-left set, Near aligns text to the right edge of its box and Far to the
        ' left. So the date on the next lines sits at the right.
        sf.FormatFlags = StringFormatFlags.DirectionRightToLeft

        sf.Alignment = StringAlignment.Center

        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), SFontB, Brushes.Black, New RectangleF(5, 60, 265, 20), sf)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), SFont, Brushes.Black, New RectangleF(5, 80, 265, 15), sf)
        e.Graphics.DrawString("*** طلبية ***", SFontB, Brushes.Black, New RectangleF(5, 95, 265, 30), sf)

        sf.Alignment = StringAlignment.Far
        e.Graphics.DrawString("رقم : " & PayTime, SFontB, Brushes.Black, 40, 130, sf)

        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("تاريخ الطلب " & SCode, SFont1, Brushes.Black, New RectangleF(5, 130, 265, 40), sf)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))

        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("الزبون : " & Customer, SFont1, Brushes.Black, New RectangleF(5, 160, 260, 30), sf)
        i = 190

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, 20))
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الكمية", SFont1, Brushes.Black, New RectangleF(5, i, 50, 20), sf)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, 20))
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", SFont1, Brushes.Black, New RectangleF(55, i, 215, 20), sf)
        i = i + 20

        Dim Tab_Lines As DataTable
        Tab_Lines = DS.Tables("Stock_M")


        ' Rows with an empty Name are neither drawn nor added to the total.
        For j = 0 To DS.Tables("Stock_M").Rows.Count - 1

            If Tab_Lines.Rows(j).Item("Name").ToString <> "" Then
                ' Val reads only a leading number, so "3 pcs" counts as 3 and non-numeric text
                ' counts as 0.
                My_Qty += Val(Tab_Lines.Rows(j).Item("Qty").ToString)

                If Tab_Lines.Rows(j).Item("Note").ToString <> "" Then
                    ' A row with a note is 60 high: the name takes the top 30 and the note the
                    ' bottom 30. Starting at i=210, such a row ends at 270, and a row without a
                    ' note ends at 240.
                    RH = 60
                Else
                    RH = 30
                End If

                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, RH))
                sf.Alignment = StringAlignment.Center
                e.Graphics.DrawString(Tab_Lines.Rows(j).Item("Qty").ToString, SFontB1, Brushes.Black, New RectangleF(5, i, 50, RH), sf)

                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, RH))
                sf.Alignment = StringAlignment.Near
                ' The name box stays 30 high even when the row is 60, so the note can be drawn
                ' below it.
                e.Graphics.DrawString(Tab_Lines.Rows(j).Item("Name").ToString, SFontB1, Brushes.Black, New RectangleF(55, i, 215, 30), sf)

                If Tab_Lines.Rows(j).Item("Note").ToString <> "" Then
                    sf.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(Tab_Lines.Rows(j).Item("Note").ToString, SFontB1, Brushes.Black, New RectangleF(55, i + 30, 215, 30), sf)
                    i = i + 30
                End If
                i = i + 30
            End If
        Next
        Tab_Lines = Nothing
        sf.Alignment = StringAlignment.Center

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, 20))
        ' The total sits under the quantity column, directly after the last row.
        e.Graphics.DrawString(My_Qty, SFont1, Brushes.Black, New RectangleF(5, i, 50, 20), sf)


        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("تاريخ التسليم " & SName & " - " & PayE, SFontB1, Brushes.Black, New RectangleF(5, i + 20, 265, 20), sf)


        If Note <> "" Then
            sf.Alignment = StringAlignment.Center
            ' The box is 100 high. Longer notes are cut off with an ellipsis by the trimming set
            ' above.
            e.Graphics.DrawString(Note, SFontB1, Brushes.Black, New RectangleF(5, i + 40, 265, 100), sf)
        End If

        ' Everything goes on one page. Rows that run past the bottom are not carried to another
        ' page.
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' The English slip mirrors the Arabic layout. Description runs from 5 to 220 and Qty from 220
    ''' to 270. With no right-to-left flag, Near means the left edge.
    ''' </summary>
    Private Sub PrintPageHandler_E4(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        On Error Resume Next
        Dim SFont, SFont1, SFontB, SFontB1 As Font
        Dim My_Qty As Double = 0
        Dim RH As Integer = 0
        Dim j As Integer

        SFont = New Font("Tahoma", 8)
        SFont1 = New Font("Tahoma", 8, FontStyle.Bold)
        SFontB = New Font("Tahoma", 14, FontStyle.Bold)
        SFontB1 = New Font("Tahoma", 10, FontStyle.Bold)

        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf.Trimming = StringTrimming.EllipsisCharacter

        sf.Alignment = StringAlignment.Center

        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), SFontB, Brushes.Black, New RectangleF(5, 60, 265, 20), sf)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), SFont, Brushes.Black, New RectangleF(5, 80, 265, 15), sf)
        e.Graphics.DrawString("*** ORDER ***", SFontB, Brushes.Black, New RectangleF(5, 95, 265, 30), sf)

        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("No : " & PayTime, SFontB, Brushes.Black, 20, 130, sf)

        sf.Alignment = StringAlignment.Far
        e.Graphics.DrawString("Order Date " & SCode, SFont1, Brushes.Black, New RectangleF(5, 130, 265, 40), sf)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))

        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Customer : " & Customer, SFont1, Brushes.Black, New RectangleF(5, 160, 260, 30), sf)
        i = 190

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, 20))
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", SFont1, Brushes.Black, New RectangleF(5, i, 215, 20), sf)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, 20))
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", SFont1, Brushes.Black, New RectangleF(220, i, 50, 20), sf)
        i = i + 20

        Dim Tab_Lines As DataTable
        Tab_Lines = DS.Tables("Stock_M")


        For j = 0 To DS.Tables("Stock_M").Rows.Count - 1

            If Tab_Lines.Rows(j).Item("Name").ToString <> "" Then
                My_Qty += Val(Tab_Lines.Rows(j).Item("Qty").ToString)

                If Tab_Lines.Rows(j).Item("Note").ToString <> "" Then
                    RH = 60
                Else
                    RH = 30
                End If

                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, RH))
                sf.Alignment = StringAlignment.Near
                ' The name box is 30 high, leaving the lower half of a 60-high row for the note.
                e.Graphics.DrawString(Tab_Lines.Rows(j).Item("Name").ToString, SFontB1, Brushes.Black, New RectangleF(5, i, 215, 30), sf)

                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, RH))
                sf.Alignment = StringAlignment.Center
                e.Graphics.DrawString(Tab_Lines.Rows(j).Item("Qty").ToString, SFontB1, Brushes.Black, New RectangleF(220, i, 50, RH), sf)

                If Tab_Lines.Rows(j).Item("Note").ToString <> "" Then
                    sf.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(Tab_Lines.Rows(j).Item("Note").ToString, SFontB1, Brushes.Black, New RectangleF(5, i + 30, 215, 30), sf)
                    i = i + 30
                End If
                i = i + 30
            End If
        Next
        Tab_Lines = Nothing
        sf.Alignment = StringAlignment.Center

        ' The total is drawn in the Qty column, under the last row.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, 20))
        e.Graphics.DrawString(My_Qty, SFont1, Brushes.Black, New RectangleF(220, i, 50, 20), sf)


        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Due Date " & SName & " - " & PayE, SFontB1, Brushes.Black, New RectangleF(5, i + 20, 265, 20), sf)


        If Note <> "" Then
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note, SFontB1, Brushes.Black, New RectangleF(5, i + 40, 265, 100), sf)
        End If

        e.HasMorePages = False
    End Sub

End Module
