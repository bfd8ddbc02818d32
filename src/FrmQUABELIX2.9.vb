Imports System.Data.OleDb
Partial Public Class FrmQUABELIX2
    Inherits System.Windows.Forms.Form

#Region "Printing Occations"


    Private Sub PrintPageHandler3(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Any failing statement is skipped and drawing continues with the next one.
        On Error Resume Next
        Dim font1, font2, font3 As Font
        Dim Status As String
        Dim Hegiht As Integer
        Dim x As Integer
        Dim Tot As Double = 0
        Hegiht = 0
        Status = "First"
        font1 = New Font("Tahoma", 8)
        font2 = New Font("Tahoma", 8, FontStyle.Bold)
        font3 = New Font("Tahoma", 14, FontStyle.Bold)
        Dim font4 As Font = New Font("Tahoma", 10, FontStyle.Bold)
        Dim format As StringFormat = New StringFormat
        format.Alignment = StringAlignment.Center
        format.LineAlignment = StringAlignment.Center
        format.Trimming = StringTrimming.EllipsisCharacter
        format.FormatFlags = StringFormatFlags.DirectionRightToLeft
        format.Alignment = StringAlignment.Center

        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), font3, Brushes.Black, New RectangleF(5, 60, 265, 20), format)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), font1, Brushes.Black, New RectangleF(5, 80, 265, 15), format)
        If CheckL16.Checked = True Then e.Graphics.DrawString("*** " & "سفري" & " ***", font3, Brushes.Black, New RectangleF(5, 95, 265, 30), format)
        ' Printing Order Code
        gStr1 = ""
        Dim y As Integer
        For y = 0 To DG1.RowCount - 1
            ' If any row of this section was already printed, the order number is marked as a
            ' continuation.
            If DG1.Item(6, y).Value = Section And (DG1.Item(5, y).Value = "P" Or DG1.Item(5, y).Value = "PP") Then
                gStr1 = " - تتمة"
                Exit For
            End If
        Next
        format.Alignment = StringAlignment.Near
        e.Graphics.DrawString("طلب رقم : " & PayTime.Text & gStr1, font3, Brushes.Black, 265, 130, format)

        format.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Section & "*", font2, Brushes.Black, New RectangleF(5, 140, 260, 20), format)


        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
        format.Alignment = StringAlignment.Near
        e.Graphics.DrawString("إسم الزبون : " & Customer.Text, font2, Brushes.Black, New RectangleF(5, 160, 260, 30), format)


        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 50, 20))
        format.Alignment = StringAlignment.Center
        Dim k As Integer
        e.Graphics.DrawString("الكمية", font2, Brushes.Black, New RectangleF(5, 190, 50, 20), format)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, 190, 215, 20))
        e.Graphics.DrawString("الصنف", font2, Brushes.Black, New RectangleF(55, 190, 215, 20), format)
        i = 210


        With DG1
            For x = 0 To .RowCount - 1
                ' Column 16 keeps each row's original position so the grid can be put back in its
                ' original order once the sorts below have run.
                .Item(16, x).Value = x
            Next
            For x = 0 To .RowCount - 1
                ' Only rows that have a code, have column 17 set, and are not yet marked "P" or
                ' "PP" are expanded into components.
                If .Item(2, x).Value <> "" And CBool(.Item(17, x).Value) And .Item(5, x).Value <> "P" And .Item(5, x).Value <> "PP" Then
                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, x).Value), "'", "''") & "'", "Stock_A", DS)
                    Call Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString, "Stock_C", DS)
                    For k = 0 To DS.Tables("Stock_C").Rows.Count - 1
                        If DS.Tables("Stock_C").Rows(k).Item("Mensure").ToString = Section Then
                            .RowCount = .RowCount + 1
                            ' Column 4 of the parent row counts how many of its components belong
                            ' to this section. If every component does, the parent is marked
                            ' printed and column 4 is set back to the item's Source.
                            .Item(4, x).Value = Val(.Item(4, x).Value) + 1
                            ' This marker in column 0 tags the temporary component rows. The
                            ' descending sort further down brings them to the top so they can be
                            ' removed after printing.
                            .Item(0, .RowCount - 1).Value = "ZZZZZZZZZZZZZZZZZZZZ"
                            .Item(2, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(k).Item("Code").ToString
                            .Item(3, .RowCount - 1).Value = "* " & DS.Tables("Stock_C").Rows(k).Item("Name").ToString & " *"
                            .Item(6, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(k).Item("Mensure").ToString
                            .Item(7, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(k).Item("Color").ToString
                            ' A component's quantity is its recipe quantity times the parent's
                            ' ordered quantity. For example, 2 per unit with 3 ordered gives 6.
                            .Item(8, .RowCount - 1).Value = Val(DS.Tables("Stock_C").Rows(k).Item("Qty").ToString) * Val(.Item(8, x).Value)
                            .Item(15, .RowCount - 1).Value = .Item(15, x).Value
                        End If
                    Next
                    If Val(.Item(4, x).Value) = DS.Tables("Stock_C").Rows.Count Then
                        .Item(5, x).Value = "P"
                        .Item(4, x).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                    End If
                    ' Both tables are emptied after each item so the next item's lookups start
                    ' from empty tables.
                    DS.Tables("Stock_C").Clear()
                    DS.Tables("Stock_A").Clear()
                End If
            Next
            ' Sorting For Group
            .Sort(.Columns(7), System.ComponentModel.ListSortDirection.Ascending)

            For x = 0 To .RowCount - 1
                If .Item(2, x).Value <> "" And .Item(6, x).Value = Section And .Item(5, x).Value <> "P" And .Item(5, x).Value <> "PP" Then
                    If .Item(7, x).Value <> Status Then
                        If Status <> "First" Then i += 10
                        Status = .Item(7, x).Value
                    End If
                    ' Rows are marked printed here. A later print of the same order skips them,
                    ' and the header shows the continuation mark.
                    .Item(5, x).Value = "P"
                    Tot += Val(.Item(8, x).Value)
                    If Users_Check(27) = True Then
                        ' With this option on, each row takes 60 pixels, or 90 when it has a note.
                        ' The extra 30 leave room for the column 18 text under the name.
                        If .Item(15, x).Value <> "" Then Hegiht = 90 Else Hegiht = 60
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, Hegiht))
                        format.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, x).Value, font4, Brushes.Black, New RectangleF(5, i, 50, Hegiht), format)
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, Hegiht))
                        format.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, x).Value, font4, Brushes.Black, New RectangleF(55, i, 215, 30), format)
                        If .Item(18, x).Value <> "" Then
                            format.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(.Item(18, x).Value, font4, Brushes.Black, New RectangleF(55, i + 30, 215, 30), format)
                        End If
                        i += 30
                        If .Item(15, x).Value <> "" Then
                            format.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, x).Value, font4, Brushes.Black, New RectangleF(55, i + 30, 215, 30), format)
                            i += 30
                        End If
                    Else
                        If .Item(15, x).Value <> "" Then Hegiht = 60 Else Hegiht = 30
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, Hegiht))
                        format.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, x).Value, font4, Brushes.Black, New RectangleF(5, i, 50, Hegiht), format)
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, Hegiht))
                        format.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, x).Value, font4, Brushes.Black, New RectangleF(55, i, 215, 30), format)
                        If .Item(15, x).Value <> "" Then
                            format.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, x).Value, font4, Brushes.Black, New RectangleF(55, i + 30, 215, 30), format)
                            i += 30
                        End If
                    End If
                    i += 30
                End If
            Next
            .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Descending)
            For x = 0 To .RowCount - 1
                ' The loop removes row 0 while it still holds the marker. This relies on no real
                ' row sorting above the marker in descending order.
                If .Item(0, 0).Value = "ZZZZZZZZZZZZZZZZZZZZ" Then .Rows.RemoveAt(0)
            Next
            ' Sorting on column 16 restores the order the rows had before printing.
            .Sort(.Columns(16), System.ComponentModel.ListSortDirection.Ascending)
        End With


        format.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, 20))
        ' The total is the sum of the quantities of the rows printed for this section.
        e.Graphics.DrawString(Tot, font2, Brushes.Black, New RectangleF(5, i, 50, 20), format)

        'Copies Number
        If Send = False Then
            format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("طلب " & CPay & " نسخة", font2, Brushes.Black, New RectangleF(5, i, 265, 20), format)
        Else
            format.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " نسخة", font2, Brushes.Black, New RectangleF(5, i, 265, 20), format)
        End If

        format.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, font2, Brushes.Black, New RectangleF(5, i + 20, 265, 20), format)

        'Print Notes
        If Note.Text.Trim <> "" Then
            format.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note.Text, font1, Brushes.Black, New RectangleF(5, i + 40, 265, 40), format)
            i += 40
        End If
        gStr = ""
        Dim t As Integer
        ' Every section in the list other than this one is named in the footer, so the kitchen
        ' knows the order has other parts.
        For t = 0 To Sections.Items.Count - 1
            If Sections.Items(t) <> Section Then
                If gStr = "" Then
                    gStr = "* يوجد " & Sections.Items(t)
                Else
                    gStr = gStr & " - " & Sections.Items(t)
                End If
            End If
        Next
        If gStr <> "" Then
            gStr = gStr & " " & "*"
            e.Graphics.DrawString(gStr, font2, Brushes.Black, New RectangleF(5, i + 40, 265, 20), format)
        End If

        'End Printing
        e.HasMorePages = False


    End Sub


#End Region


End Class
