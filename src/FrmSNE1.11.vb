Imports System.Drawing.Printing

Partial Public Class FrmSNE1
    Inherits System.Windows.Forms.Form


#Region "Events"

    Private Sub PrintPageHandler5(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' A failing statement is skipped and the next one runs. For example, a code with no
        ' Stock_A row makes Rows(0) throw, and printing continues with the values that are already
        ' there.
        On Error Resume Next
        Dim ft As Font
        Dim font_H, font_C As Font
        Dim font_ST As Font
        Dim y As String
        Dim NN As Integer

        Dim Total_Qty As Double = 0

        NN = 0
        y = "First"

        ft = New Font("Tahoma", 8)
        font_H = New Font("Tahoma", 8, FontStyle.Bold)
        font_C = New Font("Tahoma", 14, FontStyle.Bold)
        font_ST = New Font("Tahoma", 10, FontStyle.Bold)

        Dim sf As New StringFormat()
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf.Trimming = StringTrimming.EllipsisCharacter

        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), font_C, Brushes.Black, New RectangleF(5, 60, 265, 20), sf)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), ft, Brushes.Black, New RectangleF(5, 80, 265, 15), sf)


        gStr1 = ""
        ' If any line of this station was already sent, this ticket is a follow-up and the number
        ' gets " - Completion".
        For i As Integer = 0 To DG1.RowCount - 1
            If DG1.Item(4, i).Value = Source And DG1.Item(5, i).Value = "PP" Then
                gStr1 = " - Completion"
                Exit For
            End If
        Next

        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("No : " & Customer.Text & gStr1, font_C, Brushes.Black, 20, 100, sf)

        If Not CCode.Text = "" Then
            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString("Persons Qty : " & CCode.Text, ft, Brushes.Black, New RectangleF(5, 110, 260, 20), sf)
        End If

        sf.Alignment = StringAlignment.Far
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 130, 265, 1))
        ' The station name is right-aligned and the waiter left-aligned in the same rectangle, so
        ' both share one line.
        e.Graphics.DrawString("*" & Source & "*", font_H, Brushes.Black, New RectangleF(5, 130, 260, 30), sf)

        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Waiter : " & SalesMan.Text, font_H, Brushes.Black, New RectangleF(5, 130, 260, 30), sf)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 215, 20))
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", font_H, Brushes.Black, New RectangleF(5, 160, 215, 20), sf)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, 160, 50, 20))
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", font_H, Brushes.Black, New RectangleF(220, 160, 50, 20), sf)

        ' The class field i is the vertical print position from here on. The loop above uses its
        ' own local i.
        i = 180
        With DG1
            ' Column 16 keeps each row's original position, so the final sort on it restores the
            ' grid order after the colour sort and the removal of added rows.
            For i4 As Integer = 0 To .RowCount - 1
                .Item(16, i4).Value = i4
            Next
            For i0 As Integer = 0 To .RowCount - 1

                ' Only coded set rows (column 17) not yet sent are expanded into their Stock_C
                ' components.
                If .Item(2, i0).Value <> "" And CBool(.Item(17, i0).Value) And .Item(5, i0).Value <> "PP" Then

                    ' Single quotes are doubled so the code can sit inside the SQL string literal.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, i0).Value), "'", "''") & "'", "Stock_A", DS)
                    Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & DS.Tables("Stock_A").Rows(0)("Number").ToString, "Stock_C", DS)

                    For i1 As Integer = 0 To DS.Tables("Stock_C").Rows.Count - 1
                        DS.Tables("Stock_A").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(i1)("Code").ToString, "'", "''") & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows(0)("Source").ToString = Source Then
                            .RowCount += 1
                            ' Column 4 of the set row holds its station name; Val of that name
                            ' plus one per matching component turns it into a count of components
                            ' routed to this station.
                            .Item(4, i0).Value = Val(.Item(4, i0).Value) + 1
                            ' Rows added for set components carry this marker in column 0, so the
                            ' descending sort on column 0 later brings them to the top and the
                            ' clean-up loop removes them again.
                            .Item(0, .RowCount - 1).Value = "ZZZZZZZZZZZZZZZZZZZZ"
                            .Item(2, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(i1)("Code").ToString
                            .Item(3, .RowCount - 1).Value = "* " & DS.Tables("Stock_C").Rows(i1)("Name").ToString & " *"
                            .Item(4, .RowCount - 1).Value = DS.Tables("Stock_A").Rows(0)("Source").ToString
                            .Item(6, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(i1)("Mensure").ToString
                            .Item(7, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(i1)("Color").ToString
                            ' Component quantity is the per-set quantity times the set quantity in
                            ' column 8, e.g. 2 per set with 3 sets ordered gives 6.
                            .Item(8, .RowCount - 1).Value = Val(DS.Tables("Stock_C").Rows(i1)("Qty").ToString) * Val(.Item(8, i0).Value)
                            ' The set's note in column 15 goes with each component, so it prints
                            ' under each one.
                            .Item(15, .RowCount - 1).Value = .Item(15, i0).Value
                        End If
                    Next
                    ' When every component of the set goes to this station, the set row is marked
                    ' sent and column 4 gets back the set's own station from Stock_A.
                    If Val(.Item(4, i0).Value) = DS.Tables("Stock_C").Rows.Count Then
                        .Item(5, i0).Value = "PP"

                        DS.Tables("Stock_A").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, i0).Value), "'", "''") & "'", "Stock_A", DS)

                        .Item(4, i0).Value = DS.Tables("Stock_A").Rows(0)("Source").ToString
                    End If
                    DS.Tables("Stock_C").Clear()
                    DS.Tables("Stock_A").Clear()
                End If
            Next

            ' Sorting by colour groups the lines. A change of colour adds a 10-pixel gap, and the
            ' "First" value of y keeps a gap from being added before the first group.
            .Sort(.Columns(7), System.ComponentModel.ListSortDirection.Ascending)

            For i0 As Integer = 0 To .RowCount - 1
                If .Item(2, i0).Value <> "" And .Item(4, i0).Value = Source And .Item(5, i0).Value <> "PP" Then

                    If .Item(7, i0).Value <> y Then
                        If Not y = "First" Then
                            i += 10
                        End If
                        y = .Item(7, i0).Value
                    End If

                    ' Marking the row "PP" keeps it off later tickets for this station. Total_Qty
                    ' only sums the lines printed on this ticket.
                    .Item(5, i0).Value = "PP"
                    Total_Qty += Val(.Item(8, i0).Value)

                    If Users_Check(27) Then
                        If Not .Item(15, i0).Value = "" Then
                            NN = 90
                        Else
                            NN = 60
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, NN))
                        sf.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(2, i0).Value, font_H, Brushes.Black, New RectangleF(5, i, 40, 30), sf)
                        sf.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, i0).Value, font_ST, Brushes.Black, New RectangleF(45, i, 175, 30), sf)
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, NN))
                        sf.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, i0).Value, font_ST, Brushes.Black, New RectangleF(220, i, 50, NN), sf)

                        If Not .Item(18, i0).Value = "" Then
                            sf.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(.Item(18, i0).Value, font_ST, Brushes.Black, New RectangleF(5, i + 30, 215, 30), sf)
                        End If

                        ' The note is drawn at i + 30 after this step, which puts it under the
                        ' column 18 line. Together with the 30 added below, the advance is 60 or
                        ' 90 and matches the box height NN.
                        i += 30
                        If Not .Item(15, i0).Value = "" Then
                            sf.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, i0).Value, font_ST, Brushes.Black, New RectangleF(5, i + 30, 215, 30), sf)
                            i += 30
                        End If
                    Else
                        If Not .Item(15, i0).Value = "" Then
                            NN = 60
                        Else
                            NN = 30
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, NN))
                        sf.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(2, i0).Value, font_H, Brushes.Black, New RectangleF(5, i, 40, 30), sf)
                        sf.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, i0).Value, font_ST, Brushes.Black, New RectangleF(45, i, 175, 30), sf)
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, NN))
                        sf.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, i0).Value, font_ST, Brushes.Black, New RectangleF(220, i, 50, NN), sf)

                        ' The advance here is 30, or 60 with a note, which matches NN in this
                        ' layout.
                        If Not .Item(15, i0).Value = "" Then
                            sf.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, i0).Value, font_ST, Brushes.Black, New RectangleF(5, i + 30, 215, 30), sf)
                            i += 30
                        End If
                    End If

                    i += 30
                End If
            Next

            .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Descending)
            For i0 As Integer = 0 To .RowCount - 1
                If .Item(0, 0).Value = "ZZZZZZZZZZZZZZZZZZZZ" Then
                    .Rows.RemoveAt(0)
                End If
            Next
            .Sort(.Columns(16), System.ComponentModel.ListSortDirection.Ascending)
        End With

        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, 20))
        e.Graphics.DrawString(Total_Qty, font_H, Brushes.Black, New RectangleF(220, i, 50, 20), sf)

        If Not Send Then
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Order " & CPay & " Copy / No. " & PayTime.Text, font_H, Brushes.Black, New RectangleF(5, i, 265, 20), sf)
        Else
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " Copy / No. " & PayTime.Text, font_H, Brushes.Black, New RectangleF(5, i, 265, 20), sf)
        End If

        sf.Alignment = StringAlignment.Center
        If Not SalesMan.Text = "" Then
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & SalesMan.Text
        Else
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString
        End If
        e.Graphics.DrawString(gStr, font_H, Brushes.Black, New RectangleF(5, i + 20, 265, 20), sf)

        gStr = ""
        ' The other stations from Sources are listed so the kitchen knows the order is split, e.g.
        ' "* Also Bar - Grill *".
        For i2 As Integer = 0 To Sources.Items.Count - 1
            If Not Sources.Items(i2) = Source Then
                If gStr = "" Then
                    gStr = "* Also " & Sources.Items(i2)
                Else
                    gStr &= " - " & Sources.Items(i2)
                End If
            End If
        Next

        If Not gStr = "" Then
            gStr &= " *"
            e.Graphics.DrawString(gStr, font_H, Brushes.Black, New RectangleF(5, i + 40, 265, 20), sf)
        End If

        ' The ticket is always one page. Lines below the page edge are not printed.
        e.HasMorePages = False
    End Sub

    Private Sub PrintPageHandler6(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        On Error Resume Next
        Dim font_N, font_H, font_C As Font

        font_N = New Font("Tahoma", 8)
        font_H = New Font("Tahoma", 8, FontStyle.Bold)
        font_C = New Font("Tahoma", 14, FontStyle.Bold)

        Dim sf As New StringFormat()
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf.Trimming = StringTrimming.EllipsisCharacter

        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), font_C, Brushes.Black, New RectangleF(5, 60, 265, 20), sf)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), font_N, Brushes.Black, New RectangleF(5, 80, 265, 15), sf)

        sf.Alignment = StringAlignment.Near
        ' An empty invoice number falls back to PayTime.
        If NumInv.Text = "" Then
            e.Graphics.DrawString("Invoice No : " & PayTime.Text, font_C, Brushes.Black, 20, 100, sf)
        Else
            e.Graphics.DrawString("Invoice No : " & NumInv.Text, font_C, Brushes.Black, 20, 100, sf)
        End If
        e.Graphics.DrawString("No : " & Customer.Text, font_C, Brushes.Black, 20, 130, sf)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
        sf.Alignment = StringAlignment.Far
        ' The cancellation slip shows Section, not Source.
        e.Graphics.DrawString("*" & Section & "*", font_H, Brushes.Black, New RectangleF(5, 160, 260, 30), sf)
        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Cancel Order", font_H, Brushes.Black, New RectangleF(5, 160, 260, 30), sf)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 265, 1))

        sf.Alignment = StringAlignment.Center
        If Not SalesMan.Text = "" Then
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & SalesMan.Text
        Else
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString
        End If
        e.Graphics.DrawString(gStr, font_H, Brushes.Black, New RectangleF(5, 190, 265, 20), sf)

        e.HasMorePages = False
    End Sub
#End Region


End Class
