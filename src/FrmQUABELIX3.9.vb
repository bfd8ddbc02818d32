Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports MySql.Data.MySqlClient
Imports Microsoft
Imports CrystalDecisions
Imports CrystalDecisions.Shared
Partial Public Class FrmQUABELIX3
    Inherits System.Windows.Forms.Form

    Private Sub PrintPageHandler4(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' Any failing statement is skipped and the next one runs, so a lookup that finds no row
        ' leaves that step undone while the ticket still prints.
        On Error Resume Next

        Dim F, F1, F1A, F2 As Font
        Dim PC As String
        Dim Back As Integer
        Dim Sum As Double = 0
        Back = 0
        PC = "First"

        F = New Font("Tahoma", 8)
        F1 = New Font("Tahoma", 8, FontStyle.Bold)
        F1A = New Font("Tahoma", 14, FontStyle.Bold)
        F2 = New Font("Tahoma", 10, FontStyle.Bold)
        Dim SF As New StringFormat
        SF.Alignment = StringAlignment.Center
        SF.LineAlignment = StringAlignment.Center
        SF.Trimming = StringTrimming.EllipsisCharacter
        ' With right-to-left layout, Near means the right edge and Far the left edge of each box.
        SF.FormatFlags = StringFormatFlags.DirectionRightToLeft
        SF.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), F1A, Brushes.Black, New RectangleF(5, 60, 265, 20), SF)

        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), F, Brushes.Black, New RectangleF(5, 80, 265, 15), SF)
        If CheckL16.Checked Then
            e.Graphics.DrawString("*** توصيل ***", F1A, Brushes.Black, New RectangleF(5, 95, 265, 30), SF)
        End If

        ' If any row of this station is already marked PP, this ticket continues an earlier one
        ' and the order number gets a suffix.
        gStr1 = ""
        For Row As Integer = 0 To DG1.RowCount - 1
            If DG1.Item(4, Row).Value = Source And _
             DG1.Item(5, Row).Value = "PP" Then
                gStr1 = " - تتمة"
                Exit For
            End If
        Next

        SF.Alignment = StringAlignment.Near
        e.Graphics.DrawString("طلب رقم : " & PayTime.Text & gStr1, F1A, Brushes.Black, 265, 130, SF)
        SF.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Source & "*", F1, Brushes.Black, New RectangleF(5, 140, 260, 20), SF)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))

        SF.Alignment = StringAlignment.Near
        e.Graphics.DrawString("إسم الزبون : " & Customer.Text, F1, Brushes.Black, New RectangleF(5, 160, 260, 30), SF)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 50, 20))
        SF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الكمية", F1, Brushes.Black, New RectangleF(5, 190, 50, 20), SF)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, 190, 215, 20))
        SF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", F1, Brushes.Black, New RectangleF(55, 190, 215, 20), SF)

        i = 210
        With DG1

            ' Column 16 keeps each row's original position so the order can be restored after the
            ' sorts below.
            For j As Integer = 0 To .RowCount - 1
                .Item(16, j).Value = j
            Next

            ' Composite items (column 17) are expanded into component rows for this station; rows
            ' already printed are skipped.
            For Row As Integer = 0 To .RowCount - 1
                If .Item(2, Row).Value <> "" And CBool(.Item(17, Row).Value) And _
                    .Item(5, Row).Value <> "PP" Then

                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, Row).Value), "'", "''") & "'", "Stock_A", DS)
                    Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & DS.Tables("Stock_A").Rows(0)("Number").ToString, "Stock_C", DS)
                    For Z1 As Integer = 0 To DS.Tables("Stock_C").Rows.Count - 1
                        ' The table is emptied before each lookup so Rows(0) can only come from
                        ' this component's query.
                        DS.Tables("Stock_A").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(Z1)("Code").ToString, "'", "''") & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows(0)("Source").ToString = Source Then
                            .RowCount = .RowCount + 1
                            ' Column 4 of the parent counts the components sent to this station;
                            ' the count starts from Val of the stored source text.
                            .Item(4, Row).Value = Val(.Item(4, Row).Value) + 1
                            ' Marks the added row so the descending sort below brings it to the
                            ' top for removal.
                            .Item(0, .RowCount - 1).Value = "ZZZZZZZZZZZZZZZZZZZZ"
                            .Item(2, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(Z1)("Code").ToString
                            .Item(3, .RowCount - 1).Value = "* " & DS.Tables("Stock_C").Rows(Z1)("Name").ToString & " *"
                            .Item(4, .RowCount - 1).Value = DS.Tables("Stock_A").Rows(0)("Source").ToString
                            .Item(6, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(Z1)("Mensure").ToString
                            .Item(7, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(Z1)("Color").ToString
                            ' Component quantity times the ordered quantity, e.g. 2 per unit and 3
                            ' ordered gives 6.
                            .Item(8, .RowCount - 1).Value = Val(DS.Tables("Stock_C").Rows(Z1)("Qty").ToString) * Val(.Item(8, Row).Value)
                            .Item(15, .RowCount - 1).Value = .Item(15, Row).Value
                        End If
                    Next
                    ' When every component belongs to this station, the parent itself is not
                    ' printed and its source is read back into column 4.
                    If Val(.Item(4, Row).Value) = DS.Tables("Stock_C").Rows.Count Then
                        .Item(5, Row).Value = "PP"
                        DS.Tables("Stock_A").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, Row).Value), "'", "''") & "'", "Stock_A", DS)
                        .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Source").ToString
                    End If
                    DS.Tables("Stock_C").Clear()
                    DS.Tables("Stock_A").Clear()
                End If
            Next

            ' Sorting by colour groups the items; a 10 pixel gap is added at each colour change
            ' but not before the first group.
            .Sort(.Columns(7), System.ComponentModel.ListSortDirection.Ascending)

            For Row As Integer = 0 To .RowCount - 1
                If .Item(2, Row).Value <> "" And .Item(4, Row).Value = Source And _
                        .Item(5, Row).Value <> "PP" Then
                    If Not .Item(7, Row).Value = PC Then
                        If Not PC = "First" Then i += 10
                        PC = .Item(7, Row).Value
                    End If
                    ' The PP mark stops the row from printing again and makes later tickets show
                    ' the continuation suffix.
                    .Item(5, Row).Value = "PP"

                    Sum = Sum + Val(.Item(8, Row).Value)
                    ' This layout adds a line for column 18. The box height matches how far i
                    ' advances: 60, or 90 with a note in column 15. The other layout uses 30, or
                    ' 60.
                    If Users_Check(27) Then
                        If Not .Item(15, Row).Value = "" Then
                            Back = 90
                        Else
                            Back = 60
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, Back))
                        SF.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, Row).Value, F2, Brushes.Black, _
                                        New RectangleF(5, i, 50, Back), SF)
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, Back))
                        SF.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, Row).Value, F2, Brushes.Black, _
                                    New RectangleF(55, i, 215, 30), SF)

                        If Not .Item(18, Row).Value = "" Then
                            SF.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(.Item(18, Row).Value, F2, Brushes.Black, _
                                            New RectangleF(55, i + 30, 215, 30), SF)
                        End If
                        i += 30

                        If Not .Item(15, Row).Value = "" Then
                            SF.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, Row).Value, F2, Brushes.Black, _
                                            New RectangleF(55, i + 30, 215, 30), SF)
                            i += 30
                        End If
                    Else
                        If Not .Item(15, Row).Value = "" Then
                            Back = 60
                        Else
                            Back = 30
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, Back))
                        SF.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, Row).Value, F2, Brushes.Black, _
                                        New RectangleF(5, i, 50, Back), SF)
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, Back))
                        SF.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, Row).Value, F2, Brushes.Black, _
                                    New RectangleF(55, i, 215, 30), SF)

                        If Not .Item(15, Row).Value = "" Then
                            SF.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, Row).Value, F2, Brushes.Black, _
                                            New RectangleF(55, i + 30, 215, 30), SF)
                            i += 30
                        End If
                    End If

                    i += 30

                End If
            Next

            ' Marked component rows sort first, so removing row 0 while it carries the mark drops
            ' all of them. The loop bound is fixed at the starting row count, so there are enough
            ' passes.
            .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Descending)

            For Row As Integer = 0 To .RowCount - 1
                If .Item(0, 0).Value = "ZZZZZZZZZZZZZZZZZZZZ" Then
                    .Rows.RemoveAt(0)
                End If
            Next

            ' Restores the grid to its order before printing.
            .Sort(.Columns(16), System.ComponentModel.ListSortDirection.Ascending)

        End With

        SF.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, 20))

        ' The quantity total sits under the quantity column, on the same line as the copy count.
        e.Graphics.DrawString(Sum, F1, Brushes.Black, _
                              New RectangleF(5, i, 50, 20), SF)

        If Not Send Then
            SF.Alignment = StringAlignment.Near
            e.Graphics.DrawString("طلب " & CPay & " نسخة", F1, Brushes.Black, _
                            New RectangleF(5, i, 265, 20), SF)

        Else
            SF.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " نسخة", F1, Brushes.Black, _
                            New RectangleF(5, i, 265, 20), SF)
        End If

        SF.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & _
        Users_UserName
        e.Graphics.DrawString(gStr, F1, Brushes.Black, _
                            New RectangleF(5, i + 20, 265, 20), SF)

        If Not Note.Text.Trim = "" Then
            SF.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note.Text, F, Brushes.Black, _
                                              New RectangleF(5, i + 40, 265, 40), SF)
            ' A note pushes the other-stations line down by 40.
            i += 40
        End If
        gStr = ""
        ' Lists every station other than this one so staff know the order has more parts.
        For Row As Integer = 0 To Sources.Items.Count - 1
            If Not Sources.Items(Row) = Source Then
                If gStr = "" Then
                    gStr = "* يوجد " & Sources.Items(Row)
                Else
                    gStr = gStr & " - " & Sources.Items(Row)
                End If
            End If

        Next
        If Not gStr = "" Then
            gStr = gStr & " *"
            e.Graphics.DrawString(gStr, F1, Brushes.Black, _
                                  New RectangleF(5, i + 40, 265, 20), SF)
        End If


        ' The ticket always fits on a single page.
        e.HasMorePages = False
    End Sub
End Class
