Imports System.Drawing.Printing

Partial Public Class FrmQUABELIX1
    Inherits System.Windows.Forms.Form

    Private Sub PrintPageHandler3(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        On Error Resume Next

        Dim Total As Double = 0
        Dim t1 As Integer = 0
        Dim LastItem As String = "First"

        Dim font1 As New Font("Tahoma", 8)
        Dim font2 As New Font("Tahoma", 8, FontStyle.Bold)
        Dim font3 As New Font("Tahoma", 14, FontStyle.Bold)
        Dim font4 As New Font("Tahoma", 10, FontStyle.Bold)

        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf.Trimming = StringTrimming.EllipsisCharacter
        sf.FormatFlags = StringFormatFlags.DirectionRightToLeft
        sf.Alignment = StringAlignment.Center

        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), font3, Brushes.Black, New Rectangle(5, 60, 265, 20), sf)

        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), font1, Brushes.Black, New Rectangle(5, 80, 265, 15), sf)

        gStr1 = ""

        ' A section counts as already printed when any of its rows has "P" or "PP" in column 5,
        ' and then a suffix is added to the table heading.
        For r As Integer = 0 To DG1.RowCount - 1
            If DG1.Item(6, r).Value = Section And (DG1.Item(5, r).Value = "P" Or DG1.Item(5, r).Value = "PP") Then
                gStr1 = " - تتمة"
                Exit For
            End If
        Next

        sf.Alignment = StringAlignment.Near
        ' With right-to-left layout, Near alignment anchors text at its right edge, so point 265
        ' is where the heading ends.
        e.Graphics.DrawString("طاولة رقم : " & Customer.Text & gStr1, font3, Brushes.Black, 265, 100, sf)

        If CCode.Text <> "" Then
            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString("عدد الأشخاص : " & CCode.Text, font1, Brushes.Black, New Rectangle(5, 110, 260, 20), sf)
        End If

        sf.Alignment = StringAlignment.Far
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 130, 265, 1))

        ' The section name and the host name share one rectangle: the section is aligned Far and
        ' the host Near, so they sit at opposite ends.
        e.Graphics.DrawString("*" & Section & "*", font2, Brushes.Black, New Rectangle(5, 130, 260, 30), sf)

        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("إسم المضيف : " & Me.SalesMan.Text, font2, Brushes.Black, New Rectangle(5, 130, 260, 30), sf)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 50, 20))
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الكمية", font2, Brushes.Black, New Rectangle(5, 160, 50, 20), sf)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, 160, 215, 20))
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", font2, Brushes.Black, New Rectangle(55, 160, 215, 20), sf)

        i = 180

        With DG1
            ' Column 16 keeps each row's original index, so the sort at the end can restore the
            ' grid order after the sorts below.
            For r As Integer = 0 To .RowCount - 1
                .Item(16, r).Value = r
            Next

            For r As Integer = 0 To .RowCount - 1
                ' Combo expansion runs only on rows that have a code, have column 17 set and are
                ' not yet printed.
                If .Item(2, r).Value <> "" And CBool(.Item(17, r).Value) And .Item(5, r).Value <> "P" And .Item(5, r).Value <> "PP" Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, r).Value & "", "'", "''") & "'", "Stock_A", DS)
                    Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString, "Stock_C", DS)
                    For ii As Integer = 0 To DS.Tables("Stock_C").Rows.Count - 1
                        If DS.Tables("Stock_C").Rows(ii).Item("Mensure").ToString = Section Then
                            ' One temporary row is added for each component that belongs to this
                            ' section.
                            .RowCount = .RowCount + 1
                            ' Column 4 of the parent counts the components routed here.
                            .Item(4, r).Value = Val(.Item(4, r).Value) + 1
                            ' The sentinel in column 0 marks the row as temporary, so it can be
                            ' found and removed after printing.
                            .Item(0, .RowCount - 1).Value = "ZZZZZZZZZZZZZZZZZZZZ"
                            .Item(2, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(ii).Item("Code").ToString
                            .Item(3, .RowCount - 1).Value = "* " & DS.Tables("Stock_C").Rows(ii).Item("Name").ToString & " *"
                            .Item(6, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(ii).Item("Mensure").ToString
                            .Item(7, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(ii).Item("Color").ToString
                            ' Component quantity times parent quantity, e.g. 2 per combo × 3
                            ' combos = 6.
                            .Item(8, .RowCount - 1).Value = Val(DS.Tables("Stock_C").Rows(ii).Item("Qty").ToString) * Val(.Item(8, r).Value)
                            .Item(15, .RowCount - 1).Value = .Item(15, r).Value
                        End If
                    Next
                    ' The parent is marked printed only when its count reaches the number of
                    ' components, and column 4 then takes the Source value from Stock_A.
                    If Val(.Item(4, r).Value) = DS.Tables("Stock_C").Rows.Count Then
                        .Item(5, r).Value = "P"
                        .Item(4, r).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                    End If
                    ' The tables are emptied so the next row's lookup reads only its own results
                    ' from Rows(0).
                    DS.Tables("Stock_C").Clear()
                    DS.Tables("Stock_A").Clear()
                End If
            Next

            ' Sorting by column 7 groups rows of the same colour so the gap below falls between
            ' groups.
            .Sort(.Columns(7), System.ComponentModel.ListSortDirection.Ascending)

            For r As Integer = 0 To .RowCount - 1
                If .Item(2, r).Value <> "" And .Item(6, r).Value = Section And .Item(5, r).Value <> "P" And .Item(5, r).Value <> "PP" Then
                    If .Item(7, r).Value <> LastItem Then
                        ' A 10-unit gap goes between colour groups, never above the first one.
                        If LastItem <> "First" Then
                            i += 10
                        End If
                        LastItem = .Item(7, r).Value
                    End If
                    ' Marking the row "P" keeps it off later tickets and makes later tickets for
                    ' this section get the heading suffix.
                    .Item(5, r).Value = "P"
                    Total += Val(.Item(8, r).Value)
                    ' The box height always equals the total advance of i for the row. With this
                    ' option it is 60, or 90 with a note: 30 + 30 + 30. Otherwise it is 30, or 60
                    ' with a note.
                    If Users_Check(27) = True Then

                        If .Item(15, r).Value <> "" Then
                            t1 = 90
                        Else
                            t1 = 60
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, t1))
                        sf.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, r).Value, font4, Brushes.Black, New Rectangle(5, i, 50, t1), sf)

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, t1))
                        sf.Alignment = StringAlignment.Near

                        e.Graphics.DrawString(.Item(3, r).Value, font4, Brushes.Black, New Rectangle(55, i, 215, 30), sf)
                        If .Item(18, r).Value <> "" Then
                            sf.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(.Item(18, r).Value, font4, Brushes.Black, New Rectangle(55, i + 30, 215, 30), sf)
                        End If

                        i += 30

                        If .Item(15, r).Value <> "" Then
                            sf.Alignment = StringAlignment.Near
                            ' i has already moved 30, so the note lands 60 below the row top,
                            ' under the column 18 line.
                            e.Graphics.DrawString(.Item(15, r).Value, font4, Brushes.Black, New Rectangle(55, i + 30, 215, 30), sf)
                            i += 30
                        End If
                    Else
                        If .Item(15, r).Value <> "" Then
                            t1 = 60
                        Else
                            t1 = 30
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, t1))
                        sf.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, r).Value, font4, Brushes.Black, New Rectangle(5, i, 50, t1), sf)

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, t1))
                        sf.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, r).Value, font4, Brushes.Black, New Rectangle(55, i, 215, 30), sf)

                        If .Item(15, r).Value <> "" Then
                            sf.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, r).Value, font4, Brushes.Black, New Rectangle(55, i + 30, 215, 30), sf)
                            i += 30
                        End If
                    End If
                    i += 30
                End If
            Next
            ' Descending order on column 0 brings the sentinel rows to the top, where the loop
            ' removes them one at a time from index 0.
            .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Descending)
            For r As Integer = 0 To .RowCount - 1
                If .Item(0, 0).Value = "ZZZZZZZZZZZZZZZZZZZZ" Then
                    .Rows.RemoveAt(0)
                End If
            Next
            ' The original row order is restored from the indexes saved in column 16.
            .Sort(.Columns(16), System.ComponentModel.ListSortDirection.Ascending)
        End With

        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, 20))
        e.Graphics.DrawString(Total, font2, Brushes.Black, New Rectangle(5, i, 50, 20), sf)
        ' Send chooses between the two heading forms for the copy count and number.
        If Send = False Then
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("طلب " & CPay & " نسخة / الرقم : " & PayTime.Text, font2, Brushes.Black, New Rectangle(5, i, 265, 20), sf)
        Else
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " نسخة / الرقم : " & PayTime.Text, font2, Brushes.Black, New Rectangle(5, i, 265, 20), sf)
        End If

        sf.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, font2, Brushes.Black, New Rectangle(5, i + 20, 265, 20), sf)

        gStr = ""

        ' Every other section in Sections is listed, so this ticket tells the kitchen that other
        ' sections also have orders.
        For r As Integer = 0 To Sections.Items.Count - 1
            If Sections.Items(r) <> Section Then
                If gStr = "" Then
                    gStr = "* يوجد " & Sections.Items(r)
                Else
                    gStr = gStr & " - " & Sections.Items(r)
                End If
            End If
        Next

        If gStr <> "" Then
            gStr &= " *"
            e.Graphics.DrawString(gStr, font2, Brushes.Black, New Rectangle(5, i + 40, 265, 20), sf)
        End If

        ' Each ticket is always a single page.
        e.HasMorePages = False

    End Sub

    Private Sub PrintPageHandler4(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        On Error Resume Next

        Dim font1 As New Font("Tahoma", 8)
        Dim font2 As New Font("Tahoma", 8, FontStyle.Bold)
        Dim font3 As New Font("Tahoma", 14, FontStyle.Bold)

        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf.Trimming = StringTrimming.EllipsisCharacter
        sf.FormatFlags = StringFormatFlags.DirectionRightToLeft
        sf.Alignment = StringAlignment.Center

        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), font3, Brushes.Black, New Rectangle(5, 60, 265, 20), sf)

        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), font1, Brushes.Black, New Rectangle(5, 80, 265, 15), sf)

        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("طاولة رقم : " & Me.Customer.Text, font3, Brushes.Black, 265, 100, sf)

        sf.Alignment = StringAlignment.Far
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 130, 265, 1))

        sf.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Section & "*", font2, Brushes.Black, New Rectangle(5, 130, 260, 30), sf)

        sf.Alignment = StringAlignment.Near
        ' gStr1 is shared with PrintPageHandler3, which overwrites it, so this shows whatever
        ' value was assigned last.
        e.Graphics.DrawString("تبديل الطاولة : " & gStr1, font2, Brushes.Black, New Rectangle(5, 130, 260, 30), sf)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
        sf.Alignment = StringAlignment.Center

        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, font2, Brushes.Black, New Rectangle(5, 160, 265, 20), sf)

        e.HasMorePages = False

    End Sub
End Class
