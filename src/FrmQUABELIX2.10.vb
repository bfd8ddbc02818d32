Partial Public Class FrmQUABELIX2
    Inherits System.Windows.Forms.Form

#Region "PrintHandler"
    Private Sub PrintPageHandler4(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Any failing statement, such as a lookup that returns no row, is skipped and drawing
        ' carries on, so the page is never aborted part way.
        On Error Resume Next
        Dim Font8 As New Font("Tahoma", 8)
        Dim FontBold8 As New Font("Tahoma", 8, FontStyle.Bold)
        Dim FontBold14 As New Font("Tahoma", 14, FontStyle.Bold)
        Dim FontBold10 As New Font("Tahoma", 10, FontStyle.Bold)

        Dim D1 As Double = 0

        Dim PS4 As Integer = 0

        Dim Last As String = "First"

        Dim SF As New StringFormat()
        SF.Alignment = StringAlignment.Center
        SF.LineAlignment = StringAlignment.Center
        SF.Trimming = StringTrimming.EllipsisCharacter

        ' Right-to-left layout for the Arabic text, which reverses the meaning of Near and Far
        ' below.
        SF.FormatFlags = StringFormatFlags.DirectionRightToLeft
        SF.Alignment = StringAlignment.Center

        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), FontBold14, Brushes.Black, New RectangleF(5, 60, 265, 20), SF)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), Font8, Brushes.Black, New RectangleF(5, 80, 265, 15), SF)

        If CheckL16.Checked = True Then
            e.Graphics.DrawString("*** " & "سفري" & " ***", FontBold14, Brushes.Black, New RectangleF(5, 95, 265, 30), SF)
        End If
        ' Adds a suffix to the order number when any row of this station was already marked "PP"
        ' by an earlier print.
        gStr1 = ""
        For r4 As Integer = 0 To DG1.RowCount - 1
            If DG1.Item(4, r4).Value = Source And DG1.Item(5, r4).Value = "PP" Then
                gStr1 = " - تتمة"
                Exit For
            End If
        Next

        SF.Alignment = StringAlignment.Near
        e.Graphics.DrawString("طلب رقم : " & Me.PayTime.Text & gStr1, FontBold14, Brushes.Black, 265, 130, SF)

        SF.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Source & "*", FontBold8, Brushes.Black, New RectangleF(5, 140, 260, 20), SF)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
        SF.Alignment = StringAlignment.Near
        e.Graphics.DrawString("إسم الزبون : " & Me.Customer.Text, FontBold8, Brushes.Black, New RectangleF(5, 160, 260, 30), SF)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 50, 20))
        SF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الكمية", FontBold8, Brushes.Black, New RectangleF(5, 190, 50, 20), SF)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, 190, 215, 20))
        SF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", FontBold8, Brushes.Black, New RectangleF(55, 190, 215, 20), SF)
        ' i is the running vertical position in page units, advanced after each drawn block.
        i = 210

        With DG1
            For r4 As Integer = 0 To .RowCount - 1
                .Item(16, r4).Value = r4
            Next
            For r4 As Integer = 0 To .RowCount - 1
                ' Only rows with a code, flagged in column 17 and not yet printed ("PP") are
                ' expanded into their set parts.
                If .Item(2, r4).Value <> "" And CBool(.Item(17, r4).Value) And .Item(5, r4).Value <> "PP" Then

                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(Convert.ToString(.Item(2, r4).Value), "'", "''") & "'", "Stock_A", DS)

                    Call Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & DS.Tables("Stock_A").Rows(0)("Number").ToString, "Stock_C", DS)
                    ' Each part is looked up in Stock_A on its own, and only parts whose Source is
                    ' this station get a temporary row.
                    For r5 As Integer = 0 To DS.Tables("Stock_C").Rows.Count - 1
                        ' Cleared so Rows(0) is not left over from the previous lookup.
                        DS.Tables("Stock_A").Clear()
                        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(r5)("Code").ToString, "'", "''") & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows(0)("Source").ToString = Source Then
                            .RowCount += 1
                            .Item(4, r4).Value = Val(.Item(4, r4).Value) + 1
                            .Item(0, .RowCount - 1).Value = "ZZZZZZZZZZZZZZZZZZZZ"
                            .Item(2, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(r5)("Code").ToString
                            .Item(3, .RowCount - 1).Value = "* " & DS.Tables("Stock_C").Rows(r5)("Name").ToString & " *"

                            .Item(4, .RowCount - 1).Value = DS.Tables("Stock_A").Rows(0)("Source").ToString
                            .Item(6, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(r5)("Mensure").ToString
                            .Item(7, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(r5)("Color").ToString

                            ' Part quantity is the per-set Qty times the set's quantity. For
                            ' example, 2 per set and 3 sets gives 6.
                            .Item(8, .RowCount - 1).Value = Val(DS.Tables("Stock_C").Rows(r5)("Qty").ToString) * Val(.Item(8, r4).Value)

                            .Item(15, .RowCount - 1).Value = .Item(15, r4).Value
                        End If
                    Next
                    ' When every part belongs to this station, the parent row is marked printed
                    ' and its column 4 is set back to its own Source.
                    If Val(.Item(4, r4).Value) = DS.Tables("Stock_C").Rows.Count Then
                        .Item(5, r4).Value = "PP"

                        DS.Tables("Stock_A").Clear()
                        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(Convert.ToString(.Item(2, r4).Value), "'", "''") & "'", "Stock_A", DS)
                        .Item(4, r4).Value = DS.Tables("Stock_A").Rows(0)("Source").ToString

                    End If
                    DS.Tables("Stock_C").Clear()
                    DS.Tables("Stock_A").Clear()
                End If
            Next

            .Sort(.Columns(7), System.ComponentModel.ListSortDirection.Ascending)

            For r4 As Integer = 0 To .RowCount - 1
                If .Item(2, r4).Value <> "" And .Item(4, r4).Value = Source And .Item(5, r4).Value <> "PP" Then
                    If .Item(7, r4).Value <> Last Then
                        If Last <> "First" Then
                            i += 10
                        End If
                        Last = .Item(7, r4).Value
                    End If
                    .Item(5, r4).Value = "PP"
                    D1 += Val(.Item(8, r4).Value)
                    ' This layout leaves room for a second line from column 18, so boxes are 60
                    ' high, or 90 with a note, instead of 30 or 60.
                    If Users_Check(27) = True Then

                        If .Item(15, r4).Value <> "" Then PS4 = 90 Else PS4 = 60
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, PS4))
                        SF.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, r4).Value, FontBold10, Brushes.Black, New RectangleF(5, i, 50, PS4), SF)

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, PS4))
                        SF.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, r4).Value, FontBold10, Brushes.Black, New RectangleF(55, i, 215, 30), SF)

                        If .Item(18, r4).Value <> "" Then
                            SF.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(.Item(18, r4).Value, FontBold10, Brushes.Black, New RectangleF(55, i + 30, 215, 30), SF)

                        End If

                        i += 30

                        If .Item(15, r4).Value <> "" Then
                            SF.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, r4).Value, FontBold10, Brushes.Black, New RectangleF(55, i + 30, 215, 30), SF)
                            i += 30
                        End If
                    Else
                        If .Item(15, r4).Value <> "" Then
                            PS4 = 60
                        Else
                            PS4 = 30
                        End If
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, PS4))
                        SF.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, r4).Value, FontBold10, Brushes.Black, New RectangleF(5, i, 50, PS4), SF)

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, PS4))
                        SF.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, r4).Value, FontBold10, Brushes.Black, New RectangleF(55, i, 215, 30), SF)
                        If .Item(15, r4).Value <> "" Then
                            SF.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, r4).Value, FontBold10, Brushes.Black, New RectangleF(55, i + 30, 215, 30), SF)
                            i += 30
                        End If
                    End If
                    i += 30
                End If
            Next

            .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Descending)

            For r4 As Integer = 0 To .RowCount - 1
                ' Always checks row 0, because after the descending sort all marker rows are at
                ' the top.
                If .Item(0, 0).Value = "ZZZZZZZZZZZZZZZZZZZZ" Then
                    .Rows.RemoveAt(0)
                End If
            Next
            .Sort(.Columns(16), System.ComponentModel.ListSortDirection.Ascending)
        End With

        SF.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, 20))
        ' Total of the printed quantities for this station.
        e.Graphics.DrawString(D1, FontBold8, Brushes.Black, New RectangleF(5, i, 50, 20), SF)

        ' Send selects which copy-count wording is printed.
        If Send = False Then
            SF.Alignment = StringAlignment.Near
            e.Graphics.DrawString("طلب " & CPay & " نسخة", FontBold8, Brushes.Black, New RectangleF(5, i, 265, 20), SF)

        Else
            SF.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " نسخة", FontBold8, Brushes.Black, New RectangleF(5, i, 265, 20), SF)

        End If
        SF.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, FontBold8, Brushes.Black, New RectangleF(5, i + 20, 265, 20), SF)

        If Note.Text.Trim <> "" Then
            SF.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note.Text, Font8, Brushes.Black, New RectangleF(5, i + 40, 265, 40), SF)
            i += 40
        End If
        gStr = ""
        ' Lists every other station in Sources so the kitchen knows the order has parts elsewhere.
        For r7 As Integer = 0 To Sources.Items.Count - 1
            If Sources.Items(r7) <> Source Then
                If gStr = "" Then
                    gStr = "* يوجد " & Sources.Items(r7)
                Else
                    gStr &= " - " & Sources.Items(r7)
                End If
            End If
        Next
        If gStr <> "" Then
            gStr &= " *"
            e.Graphics.DrawString(gStr, FontBold8, Brushes.Black, New RectangleF(5, i + 40, 265, 20), SF)
        End If
        ' The ticket is always a single page, and anything drawn past the page edge is lost.
        e.HasMorePages = False
    End Sub
#End Region

End Class
