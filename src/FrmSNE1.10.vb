Partial Public Class FrmSNE1
    Inherits System.Windows.Forms.Form

    Private Sub PrintPageHandler3(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Any statement that fails is skipped and drawing carries on, so the page still prints.
        On Error Resume Next
        Dim Qty As Double = 0
        Dim RH As Integer = 0
        Dim txt1 As String = "First"
        Dim printFont As New Font("Tahoma", 8)
        Dim printFontB As New Font("Tahoma", 8, FontStyle.Bold)
        Dim printFontB4 As New Font("Tahoma", 14, FontStyle.Bold)
        Dim printFontB2 As New Font("Tahoma", 10, FontStyle.Bold)
        Dim FMT As New StringFormat
        FMT.Alignment = StringAlignment.Center
        FMT.LineAlignment = StringAlignment.Center
        FMT.Trimming = StringTrimming.EllipsisCharacter

        FMT.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), printFontB4, System.Drawing.Brushes.Black, New RectangleF(5, 60, 265, 20), FMT)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), printFont, System.Drawing.Brushes.Black, New RectangleF(5, 80, 265, 15), FMT)

        gStr1 = ""
        For v = 0 To DG1.RowCount - 1
            ' A row of this section already marked "P" or "PP" means part of the order was sent
            ' before, so the heading adds " - Completion".
            If DG1.Item(6, v).Value = Section And (DG1.Item(5, v).Value = "P" Or DG1.Item(5, v).Value = "PP") Then
                gStr1 = " - Completion"
                Exit For
            End If
        Next
        FMT.Alignment = StringAlignment.Near
        e.Graphics.DrawString("No : " & Customer.Text & gStr1 & "", printFontB4, System.Drawing.Brushes.Black, 20, 100, FMT)
        If CCode.Text <> "" Then
            FMT.Alignment = StringAlignment.Far
            e.Graphics.DrawString("Persons Qty : " & CCode.Text, printFont, System.Drawing.Brushes.Black, New RectangleF(5, 110, 260, 20), FMT)
        End If
        FMT.Alignment = StringAlignment.Far
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 130, 265, 1))
        e.Graphics.DrawString("*" & Section & "*", printFontB, System.Drawing.Brushes.Black, New RectangleF(5, 130, 260, 30), FMT)
        FMT.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Waiter : " & SalesMan.Text, printFontB, System.Drawing.Brushes.Black, New RectangleF(5, 130, 260, 30), FMT)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 215, 20))
        FMT.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", printFontB, System.Drawing.Brushes.Black, New RectangleF(5, 160, 215, 20), FMT)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, 160, 50, 20))
        FMT.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", printFontB, System.Drawing.Brushes.Black, New RectangleF(220, 160, 50, 20), FMT)

        ' i is the running top edge of the next line, starting under the header row at 160 + 20.
        i = 180
        With DG1
            For v = 0 To .RowCount - 1
                ' Column 16 keeps each row's original index, so the final sort can restore the
                ' grid order after the colour sort and the removal of component rows.
                .Item(16, v).Value = v
            Next
            For v = 0 To .RowCount - 1
                If .Item(2, v).Value <> "" And CBool(.Item(17, v).Value) And .Item(5, v).Value <> "P" And .Item(5, v).Value <> "PP" Then

                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DG1.Item(2, v).Value & "", "'", "''") & "'", "Stock_A", DS)
                    Call Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString, "Stock_C", DS)

                    For z = 0 To DS.Tables("Stock_C").Rows.Count - 1
                        If DS.Tables("Stock_C").Rows(z).Item("Mensure").ToString = Section Then
                            .RowCount += 1
                            ' Column 4 counts this item's components sent so far and keeps
                            ' counting across the prints for other sections. For example, with
                            ' three components, two here and one elsewhere, the count reaches 3
                            ' after both prints.
                            DG1.Item(4, v).Value = Val(DG1.Item(4, v).Value) + 1
                            ' This marker tags the row as a temporary component line. The
                            ' descending sort on column 0 below brings such rows to the top, where
                            ' they are removed after printing.
                            DG1.Item(0, DG1.RowCount - 1).Value = "ZZZZZZZZZZZZZZZZZZZZ"
                            DG1.Item(2, DG1.RowCount - 1).Value = DS.Tables("Stock_C").Rows(z).Item("Code").ToString
                            DG1.Item(3, DG1.RowCount - 1).Value = "* " & DS.Tables("Stock_C").Rows(z).Item("Name").ToString & " *"
                            DG1.Item(6, DG1.RowCount - 1).Value = DS.Tables("Stock_C").Rows(z).Item("Mensure").ToString
                            DG1.Item(7, DG1.RowCount - 1).Value = DS.Tables("Stock_C").Rows(z).Item("Color").ToString
                            ' A component's quantity is its recipe quantity times the ordered
                            ' quantity, e.g. 0.5 per dish with 4 dishes ordered gives 2.
                            DG1.Item(8, DG1.RowCount - 1).Value = Val(DS.Tables("Stock_C").Rows(z).Item("Qty").ToString) * Val(DG1.Item(8, v).Value)
                            DG1.Item(15, DG1.RowCount - 1).Value = DG1.Item(15, v).Value
                        End If
                    Next
                    ' The parent is marked "P" only once every component has been counted. Column
                    ' 4 then gets back the item's Source value.
                    If Val(DG1.Item(4, v).Value) = DS.Tables("Stock_C").Rows.Count Then
                        DG1.Item(5, v).Value = "P"
                        DG1.Item(4, v).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                    End If
                    ' Emptying both tables keeps Rows(0) and the row count tied to the next item
                    ' looked up.
                    DS.Tables("Stock_C").Clear()
                    DS.Tables("Stock_A").Clear()
                End If
            Next
            ' Sorting on colour groups the items. "First" keeps the gap of 10 from being added
            ' before the first group.
            .Sort(.Columns(7), System.ComponentModel.ListSortDirection.Ascending)
            For v = 0 To .RowCount - 1
                If .Item(2, v).Value <> "" And .Item(6, v).Value = Section And .Item(5, v).Value <> "P" And .Item(5, v).Value <> "PP" Then
                    If .Item(7, v).Value <> txt1 Then
                        If txt1 <> "First" Then
                            i = i + 10
                        End If
                        txt1 = .Item(7, v).Value
                    End If
                    ' Marked rows are skipped by later prints and count toward the " - Completion"
                    ' heading.
                    DG1.Item(5, v).Value = "P"
                    Qty += Val(DG1.Item(8, v).Value)
                    ' Option 27 gives each line a second 30-high band for the column 18 text. A
                    ' line then takes 60, or 90 with a note, instead of 30 or 60.
                    If Users_Check(27) = True Then
                        If DG1.Item(15, v).Value <> "" Then
                            RH = 90
                        Else
                            RH = 60
                        End If
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, RH))
                        FMT.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(2, v).Value, printFontB, System.Drawing.Brushes.Black, New RectangleF(5, i, 40, 30), FMT)
                        FMT.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, v).Value, printFontB2, System.Drawing.Brushes.Black, New RectangleF(45, i, 175, 30), FMT)
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, RH))
                        FMT.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, v).Value, printFontB2, System.Drawing.Brushes.Black, New RectangleF(220, i, 50, RH), FMT)
                        If .Item(18, v).Value <> "" Then
                            FMT.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(.Item(18, v).Value, printFontB2, System.Drawing.Brushes.Black, New RectangleF(5, i + 30, 215, 30), FMT)
                        End If
                        i += 30
                        If DG1.Item(15, v).Value <> "" Then
                            FMT.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, v).Value, printFontB2, System.Drawing.Brushes.Black, New RectangleF(5, i + 30, 215, 30), FMT)
                            i += 30

                        End If
                    Else
                        If DG1.Item(15, v).Value <> "" Then
                            RH = 60
                        Else
                            RH = 30
                        End If
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, RH))
                        FMT.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(2, v).Value, printFontB, System.Drawing.Brushes.Black, New RectangleF(5, i, 40, 30), FMT)
                        FMT.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, v).Value, printFontB2, System.Drawing.Brushes.Black, New RectangleF(45, i, 175, 30), FMT)
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, RH))
                        FMT.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, v).Value, printFontB2, System.Drawing.Brushes.Black, New RectangleF(220, i, 50, RH), FMT)
                        If DG1.Item(15, v).Value <> "" Then
                            FMT.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, v).Value, printFontB2, System.Drawing.Brushes.Black, New RectangleF(5, i + 30, 215, 30), FMT)
                            i += 30
                        End If
                    End If
                    i += 30
                End If
            Next
            .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Descending)
            ' The row count is read once, so this loop runs enough times to remove every marker
            ' row, and it removes nothing once row 0 is an ordinary row.
            For v = 0 To .RowCount - 1
                If DG1.Item(0, 0).Value = "ZZZZZZZZZZZZZZZZZZZZ" Then
                    .Rows.RemoveAt(0)
                End If
            Next
            .Sort(.Columns(16), System.ComponentModel.ListSortDirection.Ascending)
        End With
        FMT.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, 20))
        ' The total shares its line with the copy text, which is drawn in the left part.
        e.Graphics.DrawString(Qty, printFontB, System.Drawing.Brushes.Black, New RectangleF(220, i, 50, 20), FMT)
        If Send = False Then
            FMT.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Order " & CPay & " Copy / No. " & PayTime.Text, printFontB, System.Drawing.Brushes.Black, New RectangleF(5, i, 265, 20), FMT)
        Else
            FMT.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " Copy / No. " & PayTime.Text, printFontB, System.Drawing.Brushes.Black, New RectangleF(5, i, 265, 20), FMT)
        End If
        FMT.Alignment = StringAlignment.Center
        gStr = "" & Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName & ""
        e.Graphics.DrawString(gStr, printFontB, System.Drawing.Brushes.Black, New RectangleF(5, i + 20, 265, 20), FMT)
        gStr = ""
        ' Lists the other sections held in Sections, so this station sees where else the order
        ' went.
        For v = 0 To Sections.Items.Count - 1
            If Sections.Items(v) <> Section Then
                If gStr = "" Then
                    gStr = "* Also " & Sections.Items(v)
                Else
                    gStr = gStr & " - " & Sections.Items(v)
                End If
            End If
        Next
        If gStr <> "" Then
            gStr = gStr & " *"
            e.Graphics.DrawString(gStr, printFontB, System.Drawing.Brushes.Black, New RectangleF(5, i + 40, 265, 20), FMT)
        End If
        ' Each ticket is a single page.
        e.HasMorePages = False
    End Sub
    Private Sub PrintPageHandler4(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        On Error Resume Next
        Dim printFont As New Font("Tahoma", 8)
        Dim printFontB As New Font("Tahoma", 8, FontStyle.Bold)
        Dim printFontB4 As New Font("Tahoma", 14, FontStyle.Bold)
        Dim FMT As New StringFormat
        FMT.Alignment = StringAlignment.Center
        FMT.LineAlignment = StringAlignment.Center
        FMT.Trimming = StringTrimming.EllipsisCharacter

        FMT.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), printFontB4, System.Drawing.Brushes.Black, New RectangleF(5, 60, 265, 20), FMT)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), printFont, System.Drawing.Brushes.Black, New RectangleF(5, 80, 265, 15), FMT)

        FMT.Alignment = StringAlignment.Near
        e.Graphics.DrawString("No : " & Customer.Text, printFontB4, System.Drawing.Brushes.Black, 20, 100, FMT)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 130, 265, 1))
        FMT.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Section & "*", printFontB, System.Drawing.Brushes.Black, New RectangleF(5, 130, 260, 30), FMT)
        FMT.Alignment = StringAlignment.Near
        ' gStr1 is the shared value also written by PrintPageHandler3. This ticket prints whatever
        ' it holds when the page is drawn.
        e.Graphics.DrawString("Change Table No : " & gStr1, printFontB, System.Drawing.Brushes.Black, New RectangleF(5, 130, 260, 30), FMT)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
        FMT.Alignment = StringAlignment.Center
        ' Without a waiter, only the date and time are printed.
        If SalesMan.Text <> "" Then
            gStr = "" & Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & SalesMan.Text & ""
        Else
            gStr = "" & Now.ToShortDateString & " " & Now.ToShortTimeString & ""
        End If
        e.Graphics.DrawString(gStr, printFontB, System.Drawing.Brushes.Black, New RectangleF(5, 160, 265, 20), FMT)
        e.HasMorePages = False
    End Sub
End Class
