Partial Public Class FrmSNE3
    Inherits System.Windows.Forms.Form

    Private Sub PrintPageHandler4(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Any statement that throws is skipped and drawing goes on, so a failed lookup or cast
        ' below leaves a partial ticket rather than ending the print.
        On Error Resume Next
        Dim T As String = "First"
        Dim iTot As Double = 0.0
        Dim iHead As Integer = 0
        Dim FontBody, FontBody7, FontBody5, FontBody4 As Font
        FontBody = New Font("Tahoma", 8)
        FontBody7 = New Font("Tahoma", 8, FontStyle.Bold)
        FontBody5 = New Font("Tahoma", 14, FontStyle.Bold)
        FontBody4 = New Font("Tahoma", 10, FontStyle.Bold)

        Dim format5 As New StringFormat()
        format5.Alignment = StringAlignment.Center
        format5.LineAlignment = StringAlignment.Center
        format5.Trimming = StringTrimming.EllipsisCharacter
        format5.Alignment = StringAlignment.Center

        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), FontBody5, Brushes.Black, New Rectangle(5, 60, 265, 20), format5)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), FontBody, Brushes.Black, New Rectangle(5, 80, 265, 15), format5)
        If CheckL16.Checked = True Then
            e.Graphics.DrawString("*** DELIVERY ***", FontBody5, Brushes.Black, New Rectangle(5, 95, 265, 30), format5)
        End If

        ' If any row for this station is already marked "PP", this ticket follows an earlier one,
        ' and the order number gets the " - Completion" suffix.
        gStr1 = ""
        For i As Integer = 0 To DG1.RowCount - 1
            If DG1.Item(4, i).Value = Source And DG1.Item(5, i).Value = "PP" Then
                gStr1 = " - Completion"
                Exit For
            End If
        Next
        format5.Alignment = StringAlignment.Near
        e.Graphics.DrawString("No : " & PayTime.Text & gStr1, FontBody5, Brushes.Black, 20, 130, format5)
        format5.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Source & "*", FontBody7, Brushes.Black, New Rectangle(5, 140, 260, 20), format5)
        format5.Alignment = StringAlignment.Near
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
        e.Graphics.DrawString("Customer : " & Customer.Text, FontBody7, Brushes.Black, New Rectangle(5, 160, 260, 30), format5)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 215, 20))
        format5.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", FontBody7, Brushes.Black, New Rectangle(5, 190, 215, 20), format5)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, 190, 50, 20))
        format5.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", FontBody7, Brushes.Black, New Rectangle(220, 190, 50, 20), format5)
        ' From here on, i is the vertical drawing position. Item rows start at 210, just under the
        ' header cells at 190–210.
        i = 210
        With DG1
            ' Column 16 keeps each row's original position, so the last sort can put the grid back
            ' in its order after the other sorts.
            For j = 0 To .RowCount - 1
                .Item(16, j).Value = j
            Next
            For j = 0 To .RowCount - 1
                ' Rows with column 17 set are expanded into their parts from Stock_C. A part row
                ' is added only when the part's station is this ticket's Source.
                If .Item(2, j).Value <> "" And CBool(.Item(17, j).Value) And .Item(5, j).Value <> "PP" Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, j).Value), "'", "''") & "'", "Stock_A", DS)
                    ' This takes the first Stock_A match, so the code must exist in Stock_A.
                    Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString, "Stock_C", DS)
                    For k As Integer = 0 To DS.Tables("Stock_C").Rows.Count - 1
                        DS.Tables("Stock_A").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & DS.Tables("Stock_C").Rows(k).Item("Code").ToString.Replace("'", "''") & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows(0).Item("Source").ToString = Source Then
                            .RowCount += 1
                            ' Column 4 of the parent is used as a counter of parts routed here.
                            ' Val of a station name gives 0 as the starting count.
                            .Item(4, j).Value = Val(.Item(4, j).Value) + 1
                            ' This marker in column 0 lets the descending sort below bring every
                            ' added part row to the top, where it is removed after printing.
                            .Item(0, .RowCount - 1).Value = "ZZZZZZZZZZZZZZZZZZZZ"
                            .Item(2, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(k).Item("Code").ToString
                            .Item(3, .RowCount - 1).Value = "* " & DS.Tables("Stock_C").Rows(k).Item("Name").ToString & " *"
                            .Item(4, .RowCount - 1).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                            .Item(6, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(k).Item("Mensure").ToString
                            .Item(7, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(k).Item("Color").ToString
                            ' A part's quantity is its quantity per combo times the parent's
                            ' quantity; for example, 2 per combo × 3 ordered = 6.
                            .Item(8, .RowCount - 1).Value = Val(DS.Tables("Stock_C").Rows(k).Item("Qty").ToString) * Val(.Item(8, j).Value)
                            .Item(15, .RowCount - 1).Value = .Item(15, j).Value
                        End If
                    Next
                    ' When every part goes to this station, the parent is marked "PP" so it is not
                    ' printed itself. Its column 4 is then set back to its station from Stock_A.
                    If Val(.Item(4, j).Value) = DS.Tables("Stock_C").Rows.Count Then
                        .Item(5, j).Value = "PP"
                        DS.Tables("Stock_A").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, j).Value), "'", "''") & "'", "Stock_A", DS)
                        .Item(4, j).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                    End If
                    DS.Tables("Stock_C").Clear()
                    DS.Tables("Stock_A").Clear()
                End If
            Next
            ' Sorting on column 7 groups rows by category. Starting T at "First" means no gap is
            ' added before the first group.
            .Sort(.Columns(7), System.ComponentModel.ListSortDirection.Ascending)
            For j = 0 To .RowCount - 1
                If .Item(2, j).Value <> "" And .Item(4, j).Value = Source And .Item(5, j).Value <> "PP" Then
                    If .Item(7, j).Value <> T Then
                        If T <> "First" Then i += 10
                        T = .Item(7, j).Value
                    End If
                    ' Marking the row "PP" keeps it off this station's later tickets and makes
                    ' them show "Completion".
                    .Item(5, j).Value = "PP"
                    iTot += Val(.Item(8, j).Value)
                    ' Each box height matches the total advance of i for the row. With this option
                    ' it is 60, or 90 with a note; otherwise it is 30, or 60 with a note.
                    If Users_Check(27) = True Then
                        If .Item(15, j).Value <> "" Then
                            iHead = 90
                        Else
                            iHead = 60
                        End If
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, iHead))
                        format5.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(2, j).Value, FontBody7, Brushes.Black, New Rectangle(5, i, 40, 30), format5)
                        format5.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, j).Value, FontBody4, Brushes.Black, New Rectangle(45, i, 175, 30), format5)
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, iHead))
                        format5.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, j).Value, FontBody4, Brushes.Black, New Rectangle(220, i, 50, iHead), format5)
                        If .Item(18, j).Value <> "" Then
                            format5.Alignment = StringAlignment.Far
                            ' The column 18 text is drawn right-aligned on the second line of the
                            ' box.
                            e.Graphics.DrawString(.Item(18, j).Value, FontBody4, Brushes.Black, New Rectangle(5, i + 30, 215, 30), format5)
                        End If
                        i += 30
                        If .Item(15, j).Value <> "" Then
                            format5.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, j).Value, FontBody4, Brushes.Black, New Rectangle(5, i + 30, 215, 30), format5)
                            i += 30
                        End If
                    Else
                        If .Item(15, j).Value <> "" Then
                            iHead = 60
                        Else
                            iHead = 30
                        End If
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, iHead))
                        format5.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(2, j).Value, FontBody7, Brushes.Black, New Rectangle(5, i, 40, 30), format5)
                        format5.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, j).Value, FontBody4, Brushes.Black, New Rectangle(45, i, 175, 30), format5)
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, iHead))
                        format5.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, j).Value, FontBody4, Brushes.Black, New Rectangle(220, i, 50, iHead), format5)
                        If .Item(15, j).Value <> "" Then
                            format5.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, j).Value, FontBody4, Brushes.Black, New Rectangle(5, i + 30, 215, 30), format5)
                            i += 30
                        End If
                    End If
                    i += 30
                End If
            Next
            .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Descending)
            ' The loop checks only the top row. After the descending sort, all marker rows sit
            ' together at the top, so they are removed one by one until a normal row is reached.
            For j = 0 To .RowCount - 1
                If .Item(0, 0).Value = "ZZZZZZZZZZZZZZZZZZZZ" Then .Rows.RemoveAt(0)
            Next
            .Sort(.Columns(16), System.ComponentModel.ListSortDirection.Ascending)
        End With
        format5.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, 20))
        ' The total is the sum of printed quantities, including the expanded parts.
        e.Graphics.DrawString(iTot, FontBody7, Brushes.Black, New Rectangle(220, i, 50, 20), format5)
        ' When Send is False, the copy line reads "Order N Copy"; otherwise it reads "N Copy".
        If Send = False Then
            format5.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Order " & CPay & " Copy", FontBody7, Brushes.Black, New Rectangle(5, i, 265, 20), format5)
        Else
            format5.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " Copy", FontBody7, Brushes.Black, New Rectangle(5, i, 265, 20), format5)
        End If
        format5.Alignment = StringAlignment.Center

        If SalesMan.Text <> "" Then
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & SalesMan.Text
        Else
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString
        End If
        e.Graphics.DrawString(gStr, FontBody7, Brushes.Black, New Rectangle(5, i + 20, 265, 20), format5)
        If Note.Text.Trim <> "" Then
            format5.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note.Text, FontBody, Brushes.Black, New Rectangle(5, i + 40, 265, 40), format5)
            ' This moves the other-stations line below the 40-pixel note area.
            i += 40
        End If

        gStr = ""
        ' Every station in Sources other than this one is listed, for example "* Also Bar - Grill
        ' *".
        For j As Integer = 0 To Sources.Items.Count - 1
            If Sources.Items(j) <> Source Then
                If gStr = "" Then
                    gStr = "* Also " & Sources.Items(j)
                Else
                    gStr = gStr & " - " & Sources.Items(j)
                End If
            End If
        Next
        If gStr <> "" Then
            gStr = gStr & " *"
            e.Graphics.DrawString(gStr, FontBody7, Brushes.Black, New Rectangle(5, i + 40, 265, 20), format5)
        End If

        ' The ticket is always printed on one page. Rows past the page bottom are not carried
        ' over.
        e.HasMorePages = False


    End Sub

End Class
