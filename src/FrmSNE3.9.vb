Imports System.Drawing.Printing
Partial Public Class FrmSNE3
    Inherits System.Windows.Forms.Form

    ''Print
    Private Sub PrintPageHandler3(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' Any failing statement is skipped and drawing goes on, so the page is still printed.
        On Error Resume Next
        Dim aFont As Font
        Dim aFontB As Font
        Dim aFontH As Font
        Dim aFontB3 As Font
        Dim HH As Integer
        Dim Cat As Double = 0
        Dim Str As String
        HH = 0
        Str = "First"
        aFont = New Font("Tahoma", 8)
        aFontB = New Font("Tahoma", 8, FontStyle.Bold)
        aFontH = New Font("Tahoma", 14, FontStyle.Bold)
        aFontB3 = New Font("Tahoma", 10, FontStyle.Bold)
        Dim aFormat As New StringFormat
        aFormat.Alignment = StringAlignment.Center
        aFormat.LineAlignment = StringAlignment.Center
        aFormat.Trimming = StringTrimming.EllipsisCharacter
        aFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), aFontH, Brushes.Black, New RectangleF(5, 60, 265, 20), aFormat)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), aFont, Brushes.Black, New RectangleF(5, 80, 265, 15), aFormat)
        If CheckL16.Checked Then e.Graphics.DrawString("*** DELIVERY ***", aFontH, Brushes.Black, New RectangleF(5, 95, 265, 30), aFormat)
        gStr1 = ""
        For x = 0 To DG1.RowCount - 1
            ' This check runs before any line is marked, so a section that already holds printed
            ' rows gets the Completion suffix.
            If DG1.Item(6, x).Value = Section And (DG1.Item(5, x).Value = "P" Or DG1.Item(5, x).Value = "PP") Then
                gStr1 = " - Completion"
                Exit For
            End If
        Next
        aFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("No : " & PayTime.Text & gStr1, aFontH, Brushes.Black, 20, 130, aFormat)
        aFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Section & "*", aFontB, Brushes.Black, New RectangleF(5, 140, 260, 20), aFormat)
        aFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
        e.Graphics.DrawString("Customer : " & Customer.Text, aFontB, Brushes.Black, New RectangleF(5, 160, 260, 30), aFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 215, 20))
        aFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", aFontB, Brushes.Black, New RectangleF(5, 190, 215, 20), aFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, 190, 50, 20))
        aFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", aFontB, Brushes.Black, New RectangleF(220, 190, 50, 20), aFormat)

        ' i is the running vertical position and starts just under the header row.
        i = 210
        With DG1
            ''Read Numeric Abend
            For Count = 0 To .RowCount - 1
                ' Column 16 gets each row's original index, so the sort at the end can put the
                ' grid back in its original order after sorting by colour and removing the added
                ' part rows.
                .Item(16, Count).Value = Count
            Next

            For Count = 0 To .RowCount - 1
                ' Only combined items (column 17 true) that are not yet printed ("P" or "PP") are
                ' split into their parts.
                If .Item(2, Count).Value <> "" And CBool(.Item(17, Count).Value) And .Item(5, Count).Value <> "P" And .Item(5, Count).Value <> "PP" Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, Count).Value), "'", "''") & "'", "Stock_A", DS)
                    Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString, "Stock_C", DS)
                    For II = 0 To DS.Tables("Stock_C").Rows.Count - 1
                        If DS.Tables("Stock_C").Rows(II).Item("Mensure").ToString = Section Then
                            ' Each part that belongs to this section is added as a new row. Its
                            ' quantity is the part quantity times the parent quantity, for example
                            ' 2 per unit × 3 ordered = 6. The parent's note in column 15 is copied
                            ' to the part.
                            .RowCount = .RowCount + 1
                            ' Column 4 of the parent counts the parts added here, starting from
                            ' its current value.
                            .Item(4, Count).Value = Val(.Item(4, Count).Value) + 1
                            ' This marker value makes the added row sort first in the descending
                            ' sort below, where it is removed.
                            .Item(0, .RowCount - 1).Value = "ZZZZZZZZZZZZZZZZZZZZ"
                            .Item(2, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(II).Item("Code").ToString
                            .Item(3, .RowCount - 1).Value = "* " & DS.Tables("Stock_C").Rows(II).Item("Name").ToString & " *"
                            .Item(6, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(II).Item("Mensure").ToString
                            .Item(7, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(II).Item("Color").ToString
                            .Item(8, .RowCount - 1).Value = Val(DS.Tables("Stock_C").Rows(II).Item("Qty").ToString) * Val(.Item(8, Count).Value)
                            .Item(15, .RowCount - 1).Value = .Item(15, Count).Value
                        End If
                    Next
                    ' When every part of the item went to this section, the parent is marked
                    ' printed and column 4 is set back to the item's Source.
                    If Val(.Item(4, Count).Value) = DS.Tables("Stock_C").Rows.Count Then
                        .Item(5, Count).Value = "P"
                        .Item(4, Count).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                    End If
                    ' Clearing keeps this item's rows out of the next item's lookup.
                    DS.Tables("Stock_C").Clear()
                    DS.Tables("Stock_A").Clear()
                End If
            Next

            ' Lines are grouped by colour. A 10-pixel gap is added between groups, but not before
            ' the first group because of the "First" value.
            .Sort(.Columns(7), System.ComponentModel.ListSortDirection.Ascending)

            For Count = 0 To .RowCount - 1
                If .Item(2, Count).Value <> "" And .Item(6, Count).Value = Section And .Item(5, Count).Value <> "P" And .Item(5, Count).Value <> "PP" Then
                    If .Item(7, Count).Value <> Str Then
                        If Str <> "First" Then i += 10
                        Str = .Item(7, Count).Value
                    End If
                    ' The line is marked printed so a later ticket does not print it again.
                    .Item(5, Count).Value = "P"
                    Cat += Val(.Item(8, Count).Value)
                    ' In this layout each line gets an extra 30-pixel band for column 18, drawn
                    ' right-aligned. The box is 60 high, or 90 with a note.
                    If Users_Check(27) Then
                        If .Item(15, Count).Value <> "" Then
                            HH = 90
                        Else
                            HH = 60
                        End If
                        ''Section
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, HH))
                        aFormat.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(2, Count).Value, aFontB, Brushes.Black, New RectangleF(5, i, 40, 30), aFormat)
                        aFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, Count).Value, aFontB3, Brushes.Black, New RectangleF(45, i, 175, 30), aFormat)

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, HH))
                        aFormat.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, Count).Value, aFontB3, Brushes.Black, New RectangleF(220, i, 50, HH), aFormat)
                        If .Item(18, Count).Value <> "" Then
                            aFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(.Item(18, Count).Value, aFontB3, Brushes.Black, New RectangleF(5, i + 30, 215, 30), aFormat)
                        End If
                        i += 30
                        If .Item(15, Count).Value <> "" Then
                            aFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, Count).Value, aFontB3, Brushes.Black, New RectangleF(5, i + 30, 215, 30), aFormat)
                            i += 30
                        End If
                    Else
                        If .Item(15, Count).Value <> "" Then
                            HH = 60
                        Else
                            HH = 30
                        End If
                        ''Section
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, HH))
                        aFormat.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(2, Count).Value, aFontB, Brushes.Black, New RectangleF(5, i, 40, 30), aFormat)
                        aFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, Count).Value, aFontB3, Brushes.Black, New RectangleF(45, i, 175, 30), aFormat)

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, HH))
                        aFormat.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, Count).Value, aFontB3, Brushes.Black, New RectangleF(220, i, 50, HH), aFormat)
                        If .Item(15, Count).Value <> "" Then
                            aFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, Count).Value, aFontB3, Brushes.Black, New RectangleF(5, i + 30, 215, 30), aFormat)
                            i += 30
                        End If
                    End If
                    i += 30

                End If
            Next

            ' The loop bound is fixed at the start. A row is removed only while the top row is an
            ' added part row.
            .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Descending)
            For Count = 0 To .RowCount - 1
                If .Item(0, 0).Value = "ZZZZZZZZZZZZZZZZZZZZ" Then .Rows.RemoveAt(0)
            Next

            ' Column 16 now holds only original indices, so this sort brings back the order the
            ' grid had before printing.
            .Sort(.Columns(16), System.ComponentModel.ListSortDirection.Ascending)
        End With
        aFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, 20))
        ' The total is the sum of the quantities of the printed lines only.
        e.Graphics.DrawString(Cat, aFontB, Brushes.Black, New RectangleF(220, i, 50, 20), aFormat)
        If Not Send Then
            aFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Order " & CPay & " Copy", aFontB, Brushes.Black, New RectangleF(5, i, 265, 20), aFormat)
        Else
            aFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " Copy", aFontB, Brushes.Black, New RectangleF(5, i, 265, 20), aFormat)
        End If
        aFormat.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, aFontB, Brushes.Black, New RectangleF(5, i + 20, 265, 20), aFormat)

        If Note.Text.Trim <> "" Then
            aFormat.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note.Text, aFont, Brushes.Black, New RectangleF(5, i + 40, 265, 40), aFormat)
            i += 40
        End If

        gStr = ""
        ' Every other section in the list is named, so this station knows the order also goes
        ' elsewhere.
        For AA As Integer = 0 To Sections.Items.Count - 1
            If Sections.Items.Item(AA) <> Section Then
                If gStr = "" Then
                    gStr = "* Also " & Sections.Items.Item(AA)
                Else
                    gStr = gStr & " - " & Sections.Items.Item(AA)
                End If
            End If
        Next
        ' This is drawn at i + 40, and i has already moved down by 40 when a note was printed, so
        ' the two lines do not overlap.
        If gStr <> "" Then gStr = gStr & " *" : e.Graphics.DrawString(gStr, aFontB, Brushes.Black, New RectangleF(5, i + 40, 265, 20), aFormat)

        ' The ticket is always one page. Lines below the page edge are not carried over.
        e.HasMorePages = False
    End Sub


End Class
