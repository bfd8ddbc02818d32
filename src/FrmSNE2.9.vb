Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports System

Partial Public Class FrmSNE2
    Inherits System.Windows.Forms.Form

#Region " Print "
    Private Sub PrintPageHandler3(ByVal sender As Object, ByVal e As PrintPageEventArgs)

        ' Any failing statement is skipped and drawing goes on, so one bad row does not stop the
        ' ticket.
        On Error Resume Next

        Dim B12_8 As Font
        Dim B12_8_B As Font, B16_BD As Font
        Dim B10_BD As Font
        Dim CopyT As String
        Dim R As Integer
        Dim y As Integer
        Dim j As Integer
        Dim G As Double = 0
        Dim u As Integer = 0

        CopyT = "First"

        B12_8 = New Font("Tahoma", 8)
        B12_8_B = New Font("Tahoma", 8, FontStyle.Bold)
        B16_BD = New Font("Tahoma", 14, FontStyle.Bold)
        B10_BD = New Font("Tahoma", 10, FontStyle.Bold)
        Dim StrF As New StringFormat

        StrF.Alignment = StringAlignment.Center
        StrF.LineAlignment = StringAlignment.Center
        StrF.Trimming = StringTrimming.EllipsisCharacter
        StrF.Alignment = StringAlignment.Center

        '-----------
        '---Head---
        '-----------

        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), B16_BD, Brushes.Black, New RectangleF(5, 60, 265, 20), StrF)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), B12_8, Brushes.Black, New RectangleF(5, 80, 265, 15), StrF)

        If CheckL16.Checked Then
            e.Graphics.DrawString("*** TAKE AWAY ***", B16_BD, Brushes.Black, New RectangleF(5, 95, 265, 30), StrF)
        End If

        gStr1 = ""

        For R = 0 To DG1.RowCount - 1
            ' "Completion" is added when this section already has a printed row ("P"/"PP"). This
            ' check runs before the loop below marks anything in this pass.
            If DG1.Item(6, R).Value = Section And (DG1.Item(5, R).Value = "P" Or DG1.Item(5, R).Value = "PP") Then
                gStr1 = " - Completion"
                Exit For
            End If
        Next

        StrF.Alignment = StringAlignment.Near
        e.Graphics.DrawString("No : " & (PayTime.Text) & gStr1, B16_BD, Brushes.Black, 20, 130, StrF)

        StrF.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Section & "*", B10_BD, Brushes.Black, New RectangleF(5, 140, 260, 20), StrF)

        '----- Customer
        StrF.Alignment = StringAlignment.Near
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
        e.Graphics.DrawString(("Customer : " & Customer.Text), B10_BD, Brushes.Black, New RectangleF(5, 160, 260, 30), StrF)

        '----- Head
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 215, 20))
        StrF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", B10_BD, Brushes.Black, New RectangleF(5, 190, 215, 20), StrF)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, 190, 50, 20))
        StrF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", B10_BD, Brushes.Black, New RectangleF(220, 190, 50, 20), StrF)

        i = 210
        With DG1
            For y = 0 To .RowCount - 1
                ' Store each row's original position in column 16 so the sort by column 16 after
                ' printing can put the grid back in its starting order.
                .Item(16, y).Value = y
            Next

            For y = 0 To .RowCount - 1
                ' A set meal (column 17 True) with a code and not yet printed ("P"/"PP") is split
                ' into its parts from Stock_C, using the Number found in Stock_A.
                If .Item(2, y).Value <> "" And .Item(17, y).Value = True And .Item(5, y).Value <> "P" And .Item(5, y).Value <> "PP" Then
                    ' Single quotes in the code are doubled so they stay inside the SQL string
                    ' literal.
                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, y).Value.ToString, "'", "''") & "'", "Stock_A", DS)
                    Call Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString, "Stock_C", DS)

                    For j = 0 To DS.Tables("Stock_C").Rows.Count - 1
                        If DS.Tables("Stock_C").Rows(j).Item("Mensure").ToString = Section Then
                            ' Each part that belongs to this section becomes a temporary grid row,
                            ' and column 4 of the set meal counts the parts added.
                            .RowCount = .RowCount + 1

                            .Item(4, y).Value = Val(.Item(4, y).Value) + 1
                            ' This marker puts the temporary rows at the top of the descending
                            ' sort on column 0, where the cleanup loop removes them.
                            .Item(0, .RowCount - 1).Value = "ZZZZZZZZZZZZZZZZZZZZ"
                            .Item(2, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(j).Item("Code").ToString
                            .Item(3, .RowCount - 1).Value = "* " & DS.Tables("Stock_C").Rows(j).Item("Name").ToString & " *"
                            .Item(6, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(j).Item("Mensure").ToString
                            .Item(7, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(j).Item("Color").ToString
                            ' A part's quantity is its Qty per set times the set meal's quantity.
                            ' For example, 2 per set with 3 ordered gives 6.
                            .Item(8, .RowCount - 1).Value = Val(DS.Tables("Stock_C").Rows(j).Item("Qty").ToString) * Val(.Item(8, y).Value)
                            .Item(15, .RowCount - 1).Value = .Item(15, y).Value
                        End If
                    Next

                    ' When the count equals the number of parts, the set meal is marked printed
                    ' and column 4 is set to the Stock_A Source.
                    If Val(.Item(4, y).Value) = DS.Tables("Stock_C").Rows.Count Then
                        .Item(5, y).Value = "P"
                        .Item(4, y).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                    End If

                    ' Both tables are emptied after each set meal, so every lookup starts from
                    ' empty tables.
                    DS.Tables("Stock_C").Clear()
                    DS.Tables("Stock_A").Clear()
                End If
            Next

            ' Sorting by column 7 groups the lines, and a 10-pixel gap is left between groups.
            .Sort(.Columns(7), System.ComponentModel.ListSortDirection.Ascending)

            For y = 0 To .RowCount - 1
                If .Item(2, y).Value <> "" And .Item(6, y).Value = Section And .Item(5, y).Value <> "P" And .Item(5, y).Value <> "PP" Then
                    If .Item(7, y).Value <> CopyT Then
                        ' "First" means no group has started yet, so no gap goes above the first
                        ' line.
                        If CopyT <> "First" Then
                            i = i + 10
                        End If
                        CopyT = .Item(7, y).Value
                    End If
                    ' Marked printed so later prints skip this line and show "Completion".
                    .Item(5, y).Value = "P"

                    G = G + Val(.Item(8, y).Value)

                    ' Users_Check(27) chooses the taller layout, which adds a 30-pixel band for
                    ' column 18. Boxes are 90 or 60 high, against 60 or 30 in the short layout.
                    If Users_Check(27) Then

                        If .Item(15, y).Value <> "" Then
                            u = 90
                        Else
                            u = 60
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, u))
                        StrF.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(2, y).Value, B10_BD, Brushes.Black, New RectangleF(5, i, 40, 30), StrF)

                        StrF.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, y).Value, B10_BD, Brushes.Black, New RectangleF(45, i, 175, 30), StrF)
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, u))
                        StrF.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, y).Value, B10_BD, Brushes.Black, New RectangleF(220, i, 50, u), StrF)

                        If .Item(18, y).Value <> "" Then
                            StrF.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(.Item(18, y).Value, B10_BD, Brushes.Black, New RectangleF(5, i + 30, 215, 30), StrF)
                        End If

                        ' In the tall layout this step and the one below move down 60 in total,
                        ' plus 30 more when there is a note.
                        i = i + 30

                        If .Item(15, y).Value <> "" Then
                            StrF.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, y).Value, B10_BD, Brushes.Black, New RectangleF(5, i + 30, 215, 30), StrF)
                            i = i + 30
                        End If

                    Else

                        If .Item(15, y).Value <> "" Then
                            u = 60
                        Else
                            u = 30
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, u))
                        StrF.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(2, y).Value, B12_8_B, Brushes.Black, New RectangleF(5, i, 40, 30), StrF)

                        StrF.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, y).Value, B10_BD, Brushes.Black, New RectangleF(45, i, 175, 30), StrF)
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, u))
                        StrF.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, y).Value, B10_BD, Brushes.Black, New RectangleF(220, i, 50, u), StrF)

                        If .Item(15, y).Value <> "" Then
                            StrF.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, y).Value, B10_BD, Brushes.Black, New RectangleF(5, i + 30, 215, 30), StrF)
                            i = i + 30
                        End If

                    End If

                    i = i + 30

                End If
            Next

            ' The temporary rows are removed from row 0 while it still holds the marker. The loop
            ' count is fixed at the row count when the loop starts.
            .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Descending)
            For y = 0 To .RowCount - 1
                If .Item(0, 0).Value = "ZZZZZZZZZZZZZZZZZZZZ" Then
                    .Rows.RemoveAt(0)
                End If
            Next
            .Sort(.Columns(16), System.ComponentModel.ListSortDirection.Ascending)

        End With

        StrF.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, 20))
        ' G adds up the quantities of every printed line, part rows included.
        e.Graphics.DrawString(G, B12_8_B, Brushes.Black, New RectangleF(220, i, 50, 20), StrF)

        If Send = False Then
            StrF.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Order " & CPay & " Copy", B12_8_B, Brushes.Black, New RectangleF(5, i, 265, 20), StrF)
        Else
            StrF.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " Copy", B12_8_B, Brushes.Black, New RectangleF(5, i, 265, 20), StrF)
        End If

        StrF.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, B12_8_B, Brushes.Black, New RectangleF(5, i + 20, 265, 20), StrF)

        If Note.Text.Trim <> "" Then
            StrF.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note.Text, B12_8, Brushes.Black, New RectangleF(5, i + 40, 265, 40), StrF)
            i = i + 40
        End If

        gStr = ""

        ' Lists the order's other sections so the kitchen knows other tickets exist.
        For j = 0 To Sections.Items.Count - 1
            If Sections.Items(j) <> Section Then
                If gStr = "" Then
                    gStr = "* Also " & Sections.Items(j)
                Else
                    gStr = gStr & " - " & Sections.Items(j)
                End If
            End If
        Next

        If gStr <> "" Then
            gStr = gStr & " *"
            e.Graphics.DrawString(gStr, B12_8_B, Brushes.Black, New RectangleF(5, i + 40, 265, 20), StrF)
        End If

        ' The ticket is always printed on one page, so text below the page edge is lost.
        e.HasMorePages = False

    End Sub

#End Region

End Class
