Partial Public Class FrmQUABELIX3
    Inherits System.Windows.Forms.Form

    Private Sub PrintPageHandler3(ByVal sender As Object, _
            ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        ' Any statement that throws is skipped and the next one runs, so each later step must
        ' still make sense if an earlier one did nothing.
        On Error Resume Next
        '********تعريف الخطوط***************
        Dim printFont As Font
        Dim printFont1 As Font
        Dim printFont2 As Font
        Dim printFont3 As Font
        Dim Total As Double = 0.0
        Dim SizeRow As Integer = 0
        Dim i1 As Integer
        Dim Group As String = "First"
        printFont = New Font("Tahoma", 8)
        printFont1 = New Font("Tahoma", 8, FontStyle.Bold)
        printFont2 = New Font("Tahoma", 14, FontStyle.Bold)
        printFont3 = New Font("Tahoma", 10, FontStyle.Bold)

        Dim printFormat As New StringFormat() '' مخصص لرسم النصوص
        printFormat.Alignment = StringAlignment.Center  '' توسيط النص افقيا في المنطقة المخصصة
        printFormat.LineAlignment = StringAlignment.Center '' توسيط النص عموديا
        printFormat.Trimming = StringTrimming.EllipsisCharacter '' مخصص للاختزال مع ايقونة ثلاث نقاط
        printFormat.FormatFlags = StringFormatFlags.DirectionRightToLeft ' تحديد الاتجاه من اليمين الى اليسار
        printFormat.Alignment = StringAlignment.Center  'المحاذاة

        e.Graphics.DrawString(CStr(Users_ACC_T_Users_Header(0)), printFont2, Brushes.Black, New RectangleF(5, 60, 265, 20), printFormat)
        e.Graphics.DrawString(CStr(Users_ACC_T_Users_Header(2)), printFont, Brushes.Black, New RectangleF(5, 80, 265, 15), printFormat)

        If CheckL16.Checked Then
            e.Graphics.DrawString("*** توصيل ***", printFont2, Brushes.Black, New RectangleF(5, 95, 265, 30), printFormat)
        End If

        ' Reset so a suffix from an earlier page is not reused.
        gStr1 = ""

        ' A row of this section already marked P or PP means part of the order was printed before,
        ' so the order number gets the continuation suffix.
        For i1 = 0 To DG1.RowCount - 1
            If DG1.Item(6, i1).Value = Section And (DG1.Item(5, i1).Value = "P" Or DG1.Item(5, i1).Value = "PP") Then
                gStr1 = " - تتمة"
                Exit For
            End If
        Next i1

        printFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("طلب رقم : " & PayTime.Text & gStr1, printFont2, Brushes.Black, 265, 130, printFormat)

        printFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Section & "*", printFont1, Brushes.Black, New RectangleF(5, 140, 260, 20), printFormat) ''Section 

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
        printFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("إسم الزبون : " & Customer.Text, printFont1, Brushes.Black, New RectangleF(5, 160, 260, 30), printFormat) ''Customer Name :Customer 

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 50, 20))
        printFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الكمية", printFont1, Brushes.Black, New RectangleF(5, 190, 50, 20), printFormat)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, 190, 215, 20))
        printFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", printFont1, Brushes.Black, New RectangleF(55, 190, 215, 20), printFormat)

        '''ترقيم عناصر الليست
        i = 210
        ' Item rows start at 210, just under the header row drawn from 190 to 210.
        With DG1
            For i1 = 0 To .RowCount - 1
                ' Column 16 keeps each row's original position so the order can be restored after
                ' the sorts below.
                .Item(16, i1).Value = i1
            Next i1

            For i1 = 0 To .RowCount - 1
                ' Items with a code, column 17 set and not yet printed are split into their
                ' Stock_C components. Only components for this section become temporary rows.
                If .Item(2, i1).Value <> "" And CBool(.Item(17, i1).Value) And .Item(5, i1).Value <> "P" And .Item(5, i1).Value <> "PP" Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, i1).Value), "'", "''") & "'", "Stock_A", DS)

                    Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & DS.Tables!Stock_A.Rows(0).Item("Number").ToString, "Stock_C", DS)
                    For i2 = 0 To DS.Tables!Stock_C.Rows.Count - 1
                        If DS.Tables!Stock_C.Rows(i2).Item("Mensure").ToString = Section Then

                            .RowCount = .RowCount + 1
                            ' Column 4 counts how many of this item's components belong to this
                            ' section.
                            .Item(4, i1).Value = Val(.Item(4, i1).Value) + 1
                            ' This marker puts the temporary row first in the descending sort
                            ' below, where such rows are removed after drawing.
                            .Item(0, .RowCount - 1).Value = "ZZZZZZZZZZZZZZZZZZZZ"

                            .Item(2, .RowCount - 1).Value = DS.Tables!Stock_C.Rows(i2).Item("Code").ToString
                            .Item(3, .RowCount - 1).Value = "* " & DS.Tables!Stock_C.Rows(i2).Item("Name").ToString & " *"

                            .Item(6, .RowCount - 1).Value = DS.Tables!Stock_C.Rows(i2).Item("Mensure").ToString
                            .Item(7, .RowCount - 1).Value = DS.Tables!Stock_C.Rows(i2).Item("Color").ToString
                            ' Component quantity times item quantity. For example, 2 per item and
                            ' 3 items prints 6.
                            .Item(8, .RowCount - 1).Value = Val(DS.Tables!Stock_C.Rows(i2).Item("Qty").ToString) * Val(.Item(8, i1).Value)
                            .Item(15, .RowCount - 1).Value = .Item(15, i1).Value
                        End If
                    Next

                    ' When every component belongs to this section, the item itself counts as
                    ' printed and column 4 takes the item's Source.
                    If Val(.Item(4, i1).Value) = DS.Tables!Stock_C.Rows.Count Then
                        .Item(5, i1).Value = "P"
                        .Item(4, i1).Value = DS.Tables!Stock_A.Rows(0).Item("Source").ToString
                    End If

                    ' Both tables are emptied here, so the next item's Rows(0) and Rows.Count
                    ' refer only to its own lookup.
                    DS.Tables!Stock_C.Clear()
                    DS.Tables!Stock_A.Clear()
                End If
            Next i1

            ' Sorting on column 7 groups rows by type. A change of group adds a 10 unit gap, but
            ' not before the first group.
            .Sort(.Columns(7), System.ComponentModel.ListSortDirection.Ascending)
            For i1 = 0 To .RowCount - 1
                If .Item(2, i1).Value <> "" And .Item(6, i1).Value = Section And .Item(5, i1).Value <> "P" And .Item(5, i1).Value <> "PP" Then

                    If .Item(7, i1).Value <> Group Then
                        If Group <> "First" Then i += 10

                        Group = .Item(7, i1).Value
                    End If

                    ' Marked P so these rows are skipped on the next print and cause the
                    ' continuation suffix there.
                    .Item(5, i1).Value = "P"
                    Total = Total + Val(.Item(8, i1).Value)

                    ' This layout gives each item two 30 unit lines, the second for column 18,
                    ' plus a third when column 15 holds notes: 60 or 90 in all.
                    If Users_Check(27) Then
                        If .Item(15, i1).Value <> "" Then
                            SizeRow = 90
                        Else
                            SizeRow = 60
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, SizeRow))
                        printFormat.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, i1).Value, printFont3, Brushes.Black, New RectangleF(5, i, 50, SizeRow), printFormat)

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, SizeRow))
                        printFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, i1).Value, printFont3, Brushes.Black, New RectangleF(55, i, 215, 30), printFormat)

                        If .Item(18, i1).Value <> "" Then
                            printFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(.Item(18, i1).Value, printFont3, Brushes.Black, New RectangleF(55, i + 30, 215, 30), printFormat)
                        End If

                        i = i + 30

                        If .Item(15, i1).Value <> "" Then
                            printFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, i1).Value, printFont3, Brushes.Black, New RectangleF(55, i + 30, 215, 30), printFormat)
                            i = i + 30
                        End If

                    Else
                        ' One 30 unit line, or 60 when column 15 holds notes.
                        If .Item(15, i1).Value <> "" Then
                            SizeRow = 60
                        Else
                            SizeRow = 30
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, SizeRow))
                        printFormat.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, i1).Value, printFont3, Brushes.Black, New RectangleF(5, i, 50, SizeRow), printFormat)

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, SizeRow))
                        printFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, i1).Value, printFont3, Brushes.Black, New RectangleF(55, i, 215, 30), printFormat)

                        If .Item(15, i1).Value <> "" Then
                            printFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, i1).Value, printFont3, Brushes.Black, New RectangleF(55, i + 30, 215, 30), printFormat)
                            i = i + 30
                        End If
                    End If

                    i = i + 30
                End If
            Next i1

            ' Descending order brings the marker rows to index 0. The loop keeps removing the top
            ' row only while it still carries the marker.
            .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Descending)
            For i1 = 0 To .RowCount - 1
                If .Item(0, 0).Value = "ZZZZZZZZZZZZZZZZZZZZ" Then .Rows.RemoveAt(0)
            Next i1

            ' Restores the grid to the row order it had before this page was drawn.
            .Sort(.Columns(16), System.ComponentModel.ListSortDirection.Ascending)
        End With

        printFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, 20))
        e.Graphics.DrawString(Total, printFont1, Brushes.Black, New RectangleF(5, i, 50, 20), printFormat)

        If Not Send Then
            printFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("طلب " & CPay & " نسخة", printFont1, Brushes.Black, New RectangleF(5, i, 265, 20), printFormat)
        Else
            printFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " نسخة", printFont1, Brushes.Black, New RectangleF(5, i, 265, 20), printFormat)
        End If

        printFormat.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, printFont1, Brushes.Black, New RectangleF(5, i + 20, 265, 20), printFormat)

        If Note.Text.Trim <> "" Then
            printFormat.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note.Text, printFont, Brushes.Black, New RectangleF(5, i + 40, 265, 40), printFormat)

            ' Moves the sections line below the 40 unit note.
            i = i + 40
        End If

        gStr = ""
        ' Lists every other section in the order. When this is the only section, nothing is
        ' printed.
        For i1 = 0 To Sections.Items.Count - 1
            If Sections.Items(i1) <> Section Then
                If gStr = "" Then
                    gStr = "* يوجد " & Sections.Items(i1)
                Else
                    gStr = gStr & " - " & Sections.Items(i1)
                End If
            End If
        Next
        If gStr <> "" Then
            gStr = gStr & " *"

            printFormat.Alignment = StringAlignment.Center
            e.Graphics.DrawString(gStr, printFont1, Brushes.Black, New RectangleF(5, i + 40, 265, 20), printFormat)
        End If

        ' The whole ticket is one page, so anything drawn past the page edge is not carried over.
        e.HasMorePages = False
    End Sub
End Class
