Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Drawing.Printing
Partial Public Class FrmQUABELIX1
    Inherits System.Windows.Forms.Form

    Private Sub PrintPageHandler5(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs)
        ' Any failing statement, such as a lookup that returns no row, is skipped and the page
        ' still prints with whatever was drawn so far.
        On Error Resume Next
        Dim ft, fh, fh1, fh2, fh3 As Font, Cut, Cut2 As String, PriKind As Integer, Tot, RRR As Double, PP As Graphics
        Dim StrLeft, StrRight As StringFormat, Rec As RectangleF
        Tot = 0
        PriKind = 0
        Cut = "First"

        ft = New Font("Tahoma", 8)
        fh = New Font("Tahoma", 8, FontStyle.Bold)
        fh1 = New Font("Tahoma", 14, FontStyle.Bold)
        fh2 = New Font("Tahoma", 10, FontStyle.Bold)
        StrLeft = New StringFormat
        StrLeft.Alignment = StringAlignment.Center
        StrLeft.LineAlignment = StringAlignment.Center
        StrLeft.Trimming = StringTrimming.EllipsisCharacter
        StrLeft.FormatFlags = StringFormatFlags.DirectionRightToLeft
        StrLeft.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), fh1, Brushes.Black, New RectangleF(5, 60, 265, 20), StrLeft)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), ft, Brushes.Black, New RectangleF(5, 80, 265, 15), StrLeft)
        gStr1 = ""
        ' If this station already has a printed ("PP") row, a suffix is added to the table line.
        ' This marks the ticket as a follow-up to an earlier one.
        For n As Integer = 0 To DG1.RowCount - 1
            If DG1.Item(4, n).Value = Source And DG1.Item(5, n).Value = "PP" Then
                gStr1 = " - تتمة"
                Exit For
            End If
        Next
        StrLeft.Alignment = StringAlignment.Near
        e.Graphics.DrawString("طاولة رقم : " & Customer.Text & gStr1, fh1, Brushes.Black, 265, 100, StrLeft)
        If CCode.Text <> "" Then
            StrLeft.Alignment = StringAlignment.Far
            e.Graphics.DrawString("عدد الأشخاص : " & CCode.Text, ft, Brushes.Black, New RectangleF(5, 110, 260, 20), StrLeft)
        End If
        StrLeft.Alignment = StringAlignment.Far
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 130, 265, 1))
        e.Graphics.DrawString("*" & Source & "*", fh, Brushes.Black, New RectangleF(5, 130, 260, 30), StrLeft)
        StrLeft.Alignment = StringAlignment.Near
        e.Graphics.DrawString("إسم المضيف : " & SalesMan.Text, fh, Brushes.Black, New RectangleF(5, 130, 260, 30), StrLeft)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 50, 20))
        StrLeft.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الكمية", fh, Brushes.Black, New RectangleF(5, 160, 50, 20), StrLeft)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, 160, 215, 20))
        StrLeft.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", fh, Brushes.Black, New RectangleF(55, 160, 215, 20), StrLeft)

        ' i is the running vertical position. Item rows start just below the header boxes at
        ' y=180.
        i = 180
        With DG1
            For r As Integer = 0 To .RowCount - 1
                ' Column 16 keeps each row's original position, so the final sort on it restores
                ' the grid order after the sorts and removals below.
                .Item(16, r).Value = r
            Next
            For x As Integer = 0 To .RowCount - 1
                ' Only rows with a code, flagged as a set in column 17 and not yet printed are
                ' expanded.
                If .Item(2, x).Value <> "" And CBool(.Item(17, x).Value) And .Item(5, x).Value <> "PP" Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, x).Value), "'", "''") & "'", "Stock_A", DS)
                    ' The set's Number links it to its component rows in Stock_C.
                    Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString, "Stock_C", DS)
                    For y As Integer = 0 To DS.Tables("Stock_C").Rows.Count - 1
                        DS.Tables("Stock_A").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(y).Item("Code").ToString, "'", "''") & "'", "Stock_A", DS)
                        ' Only components whose own Source is this station are added to the grid.
                        If DS.Tables("Stock_A").Rows(0).Item("Source").ToString = Source Then
                            .RowCount = .RowCount + 1
                            ' While a set is expanded, column 4 of its row counts the components
                            ' sent to this station. Val of non-numeric text gives 0, so the count
                            ' starts at 0.
                            .Item(4, x).Value = Val(.Item(4, x).Value) + 1
                            ' This marker makes component rows sort first under the descending
                            ' sort on column 0, so they can be removed after printing.
                            .Item(0, .RowCount - 1).Value = "ZZZZZZZZZZZZZZZZZZZZ"
                            .Item(2, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(y).Item("Code").ToString
                            .Item(3, .RowCount - 1).Value = "* " & DS.Tables("Stock_C").Rows(y).Item("Name").ToString & " *"
                            .Item(4, .RowCount - 1).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                            .Item(6, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(y).Item("Mensure").ToString
                            .Item(7, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(y).Item("Color").ToString
                            ' Component quantity is the per-set quantity times the set quantity,
                            ' e.g. 2 per set × 3 sets = 6.
                            .Item(8, .RowCount - 1).Value = Val(DS.Tables("Stock_C").Rows(y).Item("Qty").ToString) * Val(.Item(8, x).Value)
                            ' The set's note (column 15) carries over to each component.
                            .Item(15, .RowCount - 1).Value = .Item(15, x).Value
                        End If
                    Next
                    ' When every component went to this station, the set row itself is marked
                    ' printed and its Source is read back into column 4.
                    If Val(.Item(4, x).Value) = DS.Tables("Stock_C").Rows.Count Then
                        .Item(5, x).Value = "PP"
                        DS.Tables("Stock_A").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, x).Value), "'", "''") & "'", "Stock_A", DS)
                        .Item(4, x).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                    End If
                    DS.Tables("Stock_C").Clear()
                    DS.Tables("Stock_A").Clear()
                End If
            Next
            ' Sorting by column 7 groups lines by category. Cut holds the current group, and a
            ' 10-unit gap goes between groups but not before the first.
            .Sort(.Columns(7), System.ComponentModel.ListSortDirection.Ascending)
            For x As Integer = 0 To .RowCount - 1
                If .Item(2, x).Value <> "" And .Item(4, x).Value = Source And .Item(5, x).Value <> "PP" Then
                    If .Item(7, x).Value <> Cut Then
                        If Cut <> "First" Then
                            i = i + 10
                        End If
                        Cut = .Item(7, x).Value
                    End If
                    ' Marking the row "PP" stops it being printed again on a later ticket.
                    .Item(5, x).Value = "PP"
                    ' The total is the sum of printed quantities, not of prices.
                    Tot = Tot + Val(.Item(8, x).Value)
                    ' With setting 27 on, every line gets an extra 30-unit band for column 18. Box
                    ' height is 60, or 90 with a note, which matches the total advance of i for
                    ' the row.
                    If Users_Check(27) = True Then
                        If .Item(15, x).Value <> "" Then
                            PriKind = 90
                        Else
                            PriKind = 60
                        End If
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, PriKind))
                        StrLeft.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, x).Value, fh2, Brushes.Black, New RectangleF(5, i, 50, PriKind), StrLeft)
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, PriKind))
                        StrLeft.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, x).Value, fh2, Brushes.Black, New RectangleF(55, i, 215, 30), StrLeft)
                        If .Item(18, x).Value <> "" Then
                            StrLeft.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(.Item(18, x).Value, fh2, Brushes.Black, New RectangleF(55, i + 30, 215, 30), StrLeft)
                        End If
                        i = i + 30
                        If .Item(15, x).Value <> "" Then
                            StrLeft.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, x).Value, fh2, Brushes.Black, New RectangleF(55, i + 30, 215, 30), StrLeft)
                            i = i + 30
                        End If
                    Else
                        ' Without setting 27, box height is 30, or 60 with a note. This is also
                        ' how far i advances.
                        If .Item(15, x).Value <> "" Then
                            PriKind = 60
                        Else
                            PriKind = 30
                        End If
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, PriKind))
                        StrLeft.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, x).Value, fh2, Brushes.Black, New RectangleF(5, i, 50, PriKind), StrLeft)
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, PriKind))
                        StrLeft.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, x).Value, fh2, Brushes.Black, New RectangleF(55, i, 215, 30), StrLeft)
                        If .Item(15, x).Value <> "" Then
                            StrLeft.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, x).Value, fh2, Brushes.Black, New RectangleF(55, i + 30, 215, 30), StrLeft)
                            i = i + 30
                        End If
                    End If
                    i = i + 30
                End If
            Next
            .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Descending)
            ' RowCount is read once at loop start. Each pass removes row 0 only while it still
            ' carries the marker, so all added component rows go and no others do.
            For x As Integer = 0 To .RowCount - 1
                If .Item(0, 0).Value = "ZZZZZZZZZZZZZZZZZZZZ" Then .Rows.RemoveAt(0)
            Next
            ' Restores the original row order saved in column 16.
            .Sort(.Columns(16), System.ComponentModel.ListSortDirection.Ascending)
        End With

        StrLeft.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, 20))
        e.Graphics.DrawString(Tot, fh, Brushes.Black, New RectangleF(5, i, 50, 20), StrLeft)

        ' Send only changes the wording in front of the copy count.
        If Send = False Then
            StrLeft.Alignment = StringAlignment.Near
            e.Graphics.DrawString("طلب " & CPay & " نسخة / الرقم : " & PayTime.Text, fh, Brushes.Black, New RectangleF(5, i, 265, 20), StrLeft)
        Else
            StrLeft.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " نسخة / الرقم : " & PayTime.Text, fh, Brushes.Black, New RectangleF(5, i, 265, 20), StrLeft)
        End If
        StrLeft.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, fh, Brushes.Black, New RectangleF(5, i + 20, 265, 20), StrLeft)

        gStr = ""
        ' Lists every other station in Sources that also received items. The current Source is
        ' left out.
        For x As Integer = 0 To Sources.Items.Count - 1
            If Sources.Items(x) <> Source Then
                If gStr = "" Then
                    gStr = "* يوجد " & Sources.Items(x)
                Else
                    gStr = gStr & " - " & Sources.Items(x)
                End If
            End If
        Next

        If gStr <> "" Then
            gStr = gStr & " *"
            e.Graphics.DrawString(gStr, fh, Brushes.Black, New RectangleF(5, i + 40, 265, 20), StrLeft)
        End If

        ' Each ticket is always a single page, so lines past the paper's end are cut off.
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Prints a cancellation slip for the station named in Section.
    ''' </summary>
    Private Sub PrintPageHandler6(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs)
        On Error Resume Next
        Dim ft, fh, fh1, fh2, fh3 As Font
        Dim StrLeft, StrRight As StringFormat, Rec As RectangleF

        ft = New Font("Tahoma", 8)
        fh = New Font("Tahoma", 8, FontStyle.Bold)
        fh1 = New Font("Tahoma", 14, FontStyle.Bold)
        StrLeft = New StringFormat
        StrLeft.Alignment = StringAlignment.Center
        StrLeft.LineAlignment = StringAlignment.Center
        StrLeft.Trimming = StringTrimming.EllipsisCharacter
        StrLeft.FormatFlags = StringFormatFlags.DirectionRightToLeft
        StrLeft.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), fh1, Brushes.Black, New RectangleF(5, 60, 265, 20), StrLeft)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), ft, Brushes.Black, New RectangleF(5, 80, 265, 15), StrLeft)
        StrLeft.Alignment = StringAlignment.Near
        ' If the invoice number is empty, the slip falls back to PayTime.
        If NumInv.Text = "" Then
            e.Graphics.DrawString("فاتورة رقم : " & PayTime.Text, fh1, Brushes.Black, 265, 100, StrLeft)
        Else
            e.Graphics.DrawString("فاتورة رقم : " & NumInv.Text, fh1, Brushes.Black, 265, 100, StrLeft)
        End If
        e.Graphics.DrawString("طاولة رقم : " & Customer.Text, fh1, Brushes.Black, 265, 130, StrLeft)
        StrLeft.Alignment = StringAlignment.Far
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
        StrLeft.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Section & "*", fh, Brushes.Black, New RectangleF(5, 160, 260, 30), StrLeft)
        StrLeft.Alignment = StringAlignment.Near
        e.Graphics.DrawString("إلغاء الطلب", fh, Brushes.Black, New RectangleF(5, 160, 260, 30), StrLeft)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 265, 1))
        StrLeft.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, fh, Brushes.Black, New RectangleF(5, 190, 265, 20), StrLeft)
        e.HasMorePages = False
    End Sub

End Class
