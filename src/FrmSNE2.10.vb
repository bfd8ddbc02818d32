Imports System.Data.OleDb
Imports System.Globalization.CultureInfo


Imports vb = Microsoft.VisualBasic
Imports System
Imports CrystalDecisions.CrystalReports.Engine

Partial Public Class FrmSNE2
    Inherits System.Windows.Forms.Form

    Private Sub PrintPageHandler4(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Any failing statement is skipped and the next one runs, so the page still prints when a
        ' lookup finds no row or a cell holds an unexpected value.
        On Error Resume Next
        Dim drawFont, drawFont2, drawFont3, drawFont4 As Font
        Dim Balance As Double = 0
        Dim HKind As Integer = 0
        Dim HVendor As String = "First"
        drawFont = New Font("Tahoma", 8)
        drawFont2 = New Font("Tahoma", 8, FontStyle.Bold)
        drawFont3 = New Font("Tahoma", 14, FontStyle.Bold)
        drawFont4 = New Font("Tahoma", 10, FontStyle.Bold)
        Dim stringFormat As New StringFormat
        stringFormat.Alignment = StringAlignment.Center
        stringFormat.LineAlignment = StringAlignment.Center
        stringFormat.Trimming = StringTrimming.EllipsisCharacter
        stringFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), drawFont3, Brushes.Black, New RectangleF(5, 60, 265, 20), stringFormat)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), drawFont, Brushes.Black, New RectangleF(5, 80, 265, 15), stringFormat)
        If CheckL16.Checked = True Then e.Graphics.DrawString("*** TAKE AWAY ***", drawFont3, Brushes.Black, New RectangleF(5, 95, 265, 30), stringFormat)
        gStr1 = ""
        For r As Integer = 0 To DG1.RowCount - 1
            ' If any row for this station is already marked "PP", this ticket is a follow-up and
            ' its number is suffixed " - Completion".
            If DG1.Item(4, r).Value = Source And DG1.Item(5, r).Value = "PP" Then
                gStr1 = " - Completion"
                Exit For
            End If
        Next
        stringFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("No : " & PayTime.Text & gStr1, drawFont3, Brushes.Black, 20, 130, stringFormat)
        stringFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Source & "*", drawFont2, Brushes.Black, New RectangleF(5, 140, 260, 20), stringFormat)
        stringFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
        e.Graphics.DrawString("Customer : " & Customer.Text, drawFont2, Brushes.Black, New RectangleF(5, 160, 260, 30), stringFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 215, 20))
        stringFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", drawFont2, Brushes.Black, New RectangleF(5, 190, 215, 20), stringFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, 190, 50, 20))
        stringFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", drawFont2, Brushes.Black, New RectangleF(220, 190, 50, 20), stringFormat)
        ' The items table starts below the 20-pixel heading row at y 190.
        i = 210
        With DG1
            For r As Integer = 0 To .RowCount - 1
                ' Column 16 keeps each row's first position so the sort at the end can restore the
                ' grid's order.
                .Item(16, r).Value = r
            Next
        End With

        With DG1
            For r As Integer = 0 To .RowCount - 1
                ' Only rows with a code, with column 17 set and not yet sent are split into their
                ' parts.
                If .Item(2, r).Value <> "" And CBool(.Item(17, r).Value) And .Item(5, r).Value <> "PP" Then
                    ' Single quotes in the code are doubled so they stay inside the SQL string
                    ' literal.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, r).Value & "", "'", "''") & "'", "Stock_A", DS)
                    Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString, "Stock_C", DS)
                    For RRR As Integer = 0 To DS.Tables("Stock_C").Rows.Count - 1
                        DS.Tables("Stock_A").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(RRR).Item("Code").ToString, "'", "''") & "'", "Stock_A", DS)
                        ' Only parts whose own source is this station are added to the grid.
                        If DS.Tables("Stock_A").Rows(0).Item("Source").ToString = Source Then
                            .RowCount = .RowCount + 1
                            ' Column 4 of the parent becomes a count of its parts routed here. Val
                            ' of the station text is the starting value.
                            .Item(4, r).Value = Val(.Item(4, r).Value) + 1
                            ' This marker sorts first under the descending sort below, so the
                            ' added part rows can be stripped after printing.
                            .Item(0, .RowCount - 1).Value = "ZZZZZZZZZZZZZZZZZZZZ"
                            .Item(2, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(RRR).Item("Code").ToString
                            .Item(3, .RowCount - 1).Value = "* " & DS.Tables("Stock_C").Rows(RRR).Item("Name").ToString & " *"
                            .Item(4, .RowCount - 1).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                            .Item(6, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(RRR).Item("Mensure").ToString
                            .Item(7, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(RRR).Item("Color").ToString
                            ' A part's quantity is its quantity per item times the item quantity.
                            ' For example, 2 per item and 3 items gives 6.
                            .Item(8, .RowCount - 1).Value = Val(DS.Tables("Stock_C").Rows(RRR).Item("Qty").ToString) * Val(.Item(8, r).Value)
                            .Item(15, .RowCount - 1).Value = .Item(15, r).Value
                        End If
                    Next

                    ' When every part went to this station, the parent is marked sent so only its
                    ' parts print, and column 4 gets back the parent's own source.
                    If Val(.Item(4, r).Value) = DS.Tables("Stock_C").Rows.Count Then
                        .Item(5, r).Value = "PP"
                        DS.Tables("Stock_A").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, r).Value & "", "'", "''") & "'", "Stock_A", DS)
                        .Item(4, r).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                    End If

                    ' Both tables are emptied so the next row's lookups start empty and Rows(0) is
                    ' that row's result.
                    DS.Tables("Stock_C").Clear()
                    DS.Tables("Stock_A").Clear()
                End If
            Next
            ' Rows are grouped by column 7. A 10-pixel gap goes between groups, and "First" keeps
            ' it off the first group.
            .Sort(.Columns(7), System.ComponentModel.ListSortDirection.Ascending)
            For r As Integer = 0 To .RowCount - 1
                If .Item(2, r).Value <> "" And .Item(4, r).Value = Source And .Item(5, r).Value <> "PP" Then

                    If .Item(7, r).Value <> HVendor Then
                        If HVendor <> "First" Then i = i + 10
                        HVendor = .Item(7, r).Value
                    End If

                    ' Printed rows are marked sent, so a later print of this station leaves them
                    ' out and shows " - Completion".
                    .Item(5, r).Value = "PP"
                    Balance += Val(.Item(8, r).Value)

                    ' With this setting each item gets an extra 30-pixel line for the column 18
                    ' text, so its box is 60 high, or 90 with a note.
                    If Users_Check(27) Then
                        If .Item(15, r).Value <> "" Then
                            HKind = 90
                        Else
                            HKind = 60
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, HKind))
                        stringFormat.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(2, r).Value, drawFont2, Brushes.Black, New RectangleF(5, i, 40, 30), stringFormat)
                        stringFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, r).Value, drawFont4, Brushes.Black, New RectangleF(45, i, 175, 30), stringFormat)

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, HKind))
                        stringFormat.Alignment = StringAlignment.Center
                        ' The quantity is centred in a cell as tall as the item's whole box.
                        e.Graphics.DrawString(.Item(8, r).Value, drawFont4, Brushes.Black, New RectangleF(220, i, 50, HKind), stringFormat)

                        If .Item(18, r).Value <> "" Then
                            stringFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(.Item(18, r).Value, drawFont4, Brushes.Black, New RectangleF(5, i + 30, 215, 30), stringFormat)
                        End If
                        i = i + 30

                        If .Item(15, r).Value <> "" Then
                            stringFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, r).Value, drawFont4, Brushes.Black, New RectangleF(5, i + 30, 215, 30), stringFormat)
                            i = i + 30
                        End If

                    Else

                        If .Item(15, r).Value <> "" Then
                            HKind = 60
                        Else
                            HKind = 30
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, HKind))
                        stringFormat.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(2, r).Value, drawFont2, Brushes.Black, New RectangleF(5, i, 40, 30), stringFormat)
                        stringFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, r).Value, drawFont4, Brushes.Black, New RectangleF(45, i, 175, 30), stringFormat)

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, HKind))
                        stringFormat.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, r).Value, drawFont4, Brushes.Black, New RectangleF(220, i, 50, HKind), stringFormat)
                        If .Item(15, r).Value <> "" Then
                            stringFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, r).Value, drawFont4, Brushes.Black, New RectangleF(5, i + 30, 215, 30), stringFormat)
                            i = i + 30
                        End If

                    End If

                    ' Every item advances at least 30 pixels. The note and column 18 lines add 30
                    ' each.
                    i = i + 30
                End If
            Next

            .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Descending)
            ' The loop bound is the count before removal. Each pass drops row 0 while it still
            ' holds the marker.
            For r As Integer = 0 To .RowCount - 1
                If .Item(0, 0).Value = "ZZZZZZZZZZZZZZZZZZZZ" Then
                    .Rows.RemoveAt(0)
                End If
            Next
            ' Restores the order the grid had before printing.
            .Sort(.Columns(16), System.ComponentModel.ListSortDirection.Ascending)
        End With

        stringFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, 20))
        ' The total of the printed quantities goes under the quantity column.
        e.Graphics.DrawString(Balance, drawFont2, Brushes.Black, New RectangleF(220, i, 50, 20), stringFormat)
        ' When Send is false the copy line is prefixed with "Order".
        If Send = False Then
            stringFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Order " & CPay & " Copy", drawFont2, Brushes.Black, New RectangleF(5, i, 265, 20), stringFormat)
        Else
            stringFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " Copy", drawFont2, Brushes.Black, New RectangleF(5, i, 265, 20), stringFormat)
        End If

        stringFormat.Alignment = StringAlignment.Center
        If SalesMan.Text <> "" Then
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & SalesMan.Text
        Else
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString
        End If
        e.Graphics.DrawString(gStr, drawFont2, Brushes.Black, New RectangleF(5, i + 20, 265, 20), stringFormat)

        If Note.Text.Trim <> "" Then
            stringFormat.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note.Text, drawFont, Brushes.Black, New RectangleF(5, i + 40, 265, 40), stringFormat)
            i = i + 40
        End If

        gStr = ""
        ' The other stations in Sources are listed so staff know the order is split.
        For u As Integer = 0 To Sources.Items.Count - 1
            If Sources.Items(u) <> Source Then
                If gStr = "" Then
                    gStr = "* Also " & Sources.Items(u)
                Else
                    gStr = gStr & " - " & Sources.Items(u)
                End If
            End If
        Next
        If gStr <> "" Then
            gStr = gStr & " *"
            e.Graphics.DrawString(gStr, drawFont2, Brushes.Black, New RectangleF(5, i + 40, 265, 20), stringFormat)
        End If

        ' The ticket is always a single page. Rows that do not fit are cut off, not carried to
        ' another page.
        e.HasMorePages = False

    End Sub

End Class
