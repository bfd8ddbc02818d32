Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Partial Module Module7

    ''' <summary>
    ''' Draws the whole ticket for the station in Source on one page. It also marks each listed item
    ''' as printed in the database.
    ''' </summary>
    Private Sub PrintPageHandler_A7(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Any statement that fails, such as a query or a missing column, is skipped and drawing
        ' continues with the next one.
        On Error Resume Next
        Dim FontN, FontR, FontT, FontG As Font
        Dim FlagB As String
        Dim SumH As Double = 0
        Dim H As Integer = 0

        FlagB = "First"
        FontN = New Font("Tahoma", 8)
        FontR = New Font("Tahoma", 8, FontStyle.Bold)
        FontT = New Font("Tahoma", 14, FontStyle.Bold)
        FontG = New Font("Tahoma", 10, FontStyle.Bold)

        ' Create string formatting options
        Dim StringAlign As New StringFormat()
        StringAlign.Alignment = StringAlignment.Center
        StringAlign.LineAlignment = StringAlignment.Center
        StringAlign.Trimming = StringTrimming.EllipsisCharacter
        ' With right-to-left set, Near puts text at the right edge of its box and Far at the left
        ' edge.
        StringAlign.FormatFlags = StringFormatFlags.DirectionRightToLeft

        StringAlign.Alignment = StringAlignment.Center

        'رأس الصفحة
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), FontT, Drawing.Brushes.Black, New RectangleF(5, 60, 265, 20), StringAlign)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), FontN, Drawing.Brushes.Black, New RectangleF(5, 80, 265, 15), StringAlign)

        ' Scans the Stock_G rows still loaded from before. If this station already has a printed
        ' row, the header gets a continuation suffix. This must run before the table is cleared
        ' and reloaded below.
        gStr1 = ""
        For j = 0 To DS.Tables("Stock_G").Rows.Count - 1
            If DS.Tables("Stock_G").Rows(j).Item("BarCode").ToString = Source And DS.Tables("Stock_G").Rows(j).Item("Serial").ToString = "PP" Then
                gStr1 = " - تابع"
                Exit For
            End If
        Next
        ' Each order type draws its own header and leaves i at the top of the first item row: 180
        ' for a table, 210 for the other two.
        If CodeInv = 8 Then

            StringAlign.Alignment = StringAlignment.Near
            e.Graphics.DrawString("طاولة رقم : " & Customer & gStr1, FontT, Drawing.Brushes.Black, 265, 100, StringAlign)

            If CCode <> "" Then
                StringAlign.Alignment = StringAlignment.Far
                e.Graphics.DrawString("عدد الأشخاص : " & CCode, FontN, Drawing.Brushes.Black, New RectangleF(5, 110, 260, 20), StringAlign)
            End If

            StringAlign.Alignment = StringAlignment.Far
            e.Graphics.DrawRectangle(Drawing.Pens.Black, New Rectangle(5, 130, 265, 1))
            ' Uses the same box as the next line, so the station name sits on the left and the
            ' salesman on the right.
            e.Graphics.DrawString("*" & Source & "*", FontR, Drawing.Brushes.Black, New RectangleF(5, 130, 260, 30), StringAlign)

            StringAlign.Alignment = StringAlignment.Near
            e.Graphics.DrawString("إسم المضيف : " & SalesMan, FontR, Drawing.Brushes.Black, New RectangleF(5, 130, 260, 30), StringAlign)

            e.Graphics.DrawRectangle(Drawing.Pens.Black, New Rectangle(5, 160, 50, 20))
            StringAlign.Alignment = StringAlignment.Center
            e.Graphics.DrawString("الكمية", FontR, Drawing.Brushes.Black, New RectangleF(5, 160, 50, 20), StringAlign)
            e.Graphics.DrawRectangle(Drawing.Pens.Black, New Rectangle(55, 160, 215, 20))
            StringAlign.Alignment = StringAlignment.Center
            e.Graphics.DrawString("الصنف", FontR, Drawing.Brushes.Black, New RectangleF(55, 160, 215, 20), StringAlign)
            i = 180
        ElseIf CodeInv = 9 Then
            If Users_Check(16) = True Then
                e.Graphics.DrawString("*** سفري ***", FontT, Drawing.Brushes.Black, New RectangleF(5, 95, 265, 30), StringAlign)
            End If
            e.Graphics.DrawString("طلب رقم : " & PayTime & gStr1, FontT, Drawing.Brushes.Black, 265, 130, StringAlign)

            StringAlign.Alignment = StringAlignment.Far
            e.Graphics.DrawString("* " & Source & " *", FontR, Drawing.Brushes.Black, New RectangleF(5, 140, 260, 20), StringAlign)
            e.Graphics.DrawRectangle(Drawing.Pens.Black, New Rectangle(5, 160, 265, 1))

            StringAlign.Alignment = StringAlignment.Near
            e.Graphics.DrawString("إسم الزبون : " & Customer, FontR, Drawing.Brushes.Black, New RectangleF(5, 160, 260, 30), StringAlign)

            e.Graphics.DrawRectangle(Drawing.Pens.Black, New Rectangle(5, 190, 50, 20))
            StringAlign.Alignment = StringAlignment.Center
            e.Graphics.DrawString("الكمية", FontR, Drawing.Brushes.Black, New RectangleF(5, 190, 50, 20), StringAlign)
            e.Graphics.DrawRectangle(Drawing.Pens.Black, New Rectangle(55, 190, 215, 20))
            StringAlign.Alignment = StringAlignment.Center
            e.Graphics.DrawString("الصنف", FontR, Drawing.Brushes.Black, New RectangleF(55, 190, 215, 20), StringAlign)
            i = 210
        ElseIf CodeInv = 10 Then
            If Users_Check(16) = True Then
                e.Graphics.DrawString("*** توصيل ***", FontT, Drawing.Brushes.Black, New RectangleF(5, 95, 265, 30), StringAlign)
            End If
            StringAlign.Alignment = StringAlignment.Near
            e.Graphics.DrawString("طلب رقم : " & PayTime & gStr1, FontT, Drawing.Brushes.Black, 265, 130, StringAlign)

            StringAlign.Alignment = StringAlignment.Far
            e.Graphics.DrawString("* " & Source & " *", FontR, Drawing.Brushes.Black, New RectangleF(5, 140, 260, 20), StringAlign)
            e.Graphics.DrawRectangle(Drawing.Pens.Black, New Rectangle(5, 160, 265, 1))

            StringAlign.Alignment = StringAlignment.Near
            e.Graphics.DrawString("إسم الزبون : " & Customer, FontR, Drawing.Brushes.Black, New RectangleF(5, 160, 260, 30), StringAlign)

            e.Graphics.DrawRectangle(Drawing.Pens.Black, New Rectangle(5, 190, 50, 20))
            StringAlign.Alignment = StringAlignment.Center
            e.Graphics.DrawString("الكمية", FontR, Drawing.Brushes.Black, New RectangleF(5, 190, 50, 20), StringAlign)
            e.Graphics.DrawRectangle(Drawing.Pens.Black, New Rectangle(55, 190, 215, 20))
            StringAlign.Alignment = StringAlignment.Center
            e.Graphics.DrawString("الصنف", FontR, Drawing.Brushes.Black, New RectangleF(55, 190, 215, 20), StringAlign)
            i = 210
        End If

        ' Reloads this order's rows. Sorting by Color keeps each category together, and the FlagB
        ' grouping below depends on that.
        DS.Tables("Stock_G").Clear()

        If DatabaseType = 0 Then
            Adapt = New SqlDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " Order By [Color]", GSQLConnection)
            Adapt.Fill(DS, "Stock_G")
        ElseIf DatabaseType = 1 Then
            AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " Order By [Color]", AccessConnection)
            AAdapt.Fill(DS, "Stock_G")
        ElseIf DatabaseType = 2 Then
            MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_G Where Number = " & NumRec & " Order By Color", MySQLConnection)
            MAdapt.Fill(DS, "Stock_G")
        End If

        With DS.Tables("Stock_G")
            For n = 0 To .Rows.Count - 1
                ' Type X rows flagged as Gather get no line of their own.
                If .Rows(n).Item("TypeE").ToString = "X" And CBool(.Rows(n).Item("Gather").ToString) = True Then
                ' Lists only rows that have a Code, belong to this station and are not yet
                ' printed.
                ElseIf .Rows(n).Item("Code").ToString <> "" And .Rows(n).Item("BarCode").ToString = Source And .Rows(n).Item("Serial").ToString <> "PP" Then
                    'عناوين البنود
                    If .Rows(n).Item("Color").ToString <> FlagB Then
                        If FlagB <> "First" Then
                            i = i + 10
                        End If
                        FlagB = .Rows(n).Item("Color").ToString
                    End If

                    ' Marks the row printed in the database. The in-memory row keeps its old
                    ' Serial, so this pass still draws it, but the reload at the top of the next
                    ' call skips it.
                    Data_UpDate("Stock_G", "[Serial] = 'PP'", " Where " & "[Number] = " & NumRec & " And [Num] = " & .Rows(n).Item("Num").ToString)
                    ' For a type X item, each Stock_C row under its Code names a gathered row of
                    ' this order, matched by NumCode, which is marked printed too.
                    If .Rows(n).Item("TypeE").ToString = "X" Then
                        If DatabaseType = 0 Then
                            Adapt = New SqlDataAdapter("SELECT * FROM [Stock_C] Where [Code] = @Code", GSQLConnection)
                            Adapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(n).Item("Code").ToString)
                            Adapt.Fill(DS, "Stock_C")
                        ElseIf DatabaseType = 1 Then
                            AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_C] Where [Code] = ?", AccessConnection)
                            AAdapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(n).Item("Code").ToString)
                            AAdapt.Fill(DS, "Stock_C")
                        ElseIf DatabaseType = 2 Then
                            MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_C Where Code = @Code", MySQLConnection)
                            MAdapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(n).Item("Code").ToString)
                            MAdapt.Fill(DS, "Stock_C")
                        End If

                        For k = 0 To DS.Tables("Stock_C").Rows.Count - 1
                            If DatabaseType = 0 Then
                                ' SQL Server has no TRUE keyword, so the bit column is compared
                                ' with the string 'True'. Access and MySQL accept True directly.
                                Data_UpDate("Stock_G", "[Serial] = 'PP'", " Where " & "[Number] = " & NumRec & " And [Gather] = 'True' And [NumCode] = " & DS.Tables("Stock_C").Rows(k).Item("Number").ToString)
                            Else
                                Data_UpDate("Stock_G", "[Serial] = 'PP'", " Where " & "[Number] = " & NumRec & " And [Gather] = True And [NumCode] = " & DS.Tables("Stock_C").Rows(k).Item("Number").ToString)
                            End If
                        Next
                        ' Cleared so the next Fill does not add to the previous item's rows.
                        ' Stock_A is cleared below for the same reason.
                        DS.Tables("Stock_C").Clear()
                    End If

                    ' Val turns an empty or non-numeric Qty into 0, so such rows add nothing to
                    ' the total. A Qty of "2.5" adds 2.5.
                    SumH = SumH + Val(.Rows(n).Item("Qty").ToString)
                    ' With option 27 each item gets a second line for NameE from Stock_A. The box
                    ' is 60 high, or 90 with a note.
                    If Users_Check(27) = True Then
                        'Note
                        If .Rows(n).Item("Note").ToString <> "" Then
                            H = 90
                        Else
                            H = 60
                        End If
                        e.Graphics.DrawRectangle(Drawing.Pens.Black, New Rectangle(5, i, 50, H))
                        StringAlign.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Rows(n).Item("Qty").ToString, FontG, Drawing.Brushes.Black, New RectangleF(5, i, 50, H), StringAlign)
                        e.Graphics.DrawRectangle(Drawing.Pens.Black, New Rectangle(55, i, 215, H))
                        StringAlign.Alignment = StringAlignment.Near
                        If .Rows(n).Item("TypeE").ToString = "X" Then
                            e.Graphics.DrawString("* " & .Rows(n).Item("Name").ToString & " *", FontG, Drawing.Brushes.Black, New RectangleF(55, i, 215, 30), StringAlign)
                        Else
                            e.Graphics.DrawString(.Rows(n).Item("Name").ToString, FontG, Drawing.Brushes.Black, New RectangleF(55, i, 215, 30), StringAlign)
                        End If

                        If DatabaseType = 0 Then
                            Adapt = New SqlDataAdapter("SELECT * FROM [Stock_A] Where [Code] = @Code", GSQLConnection)
                            Adapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(n).Item("Code").ToString)
                            Adapt.Fill(DS, "Stock_A")
                        ElseIf DatabaseType = 1 Then
                            AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_A] Where [Code] = ?", AccessConnection)
                            AAdapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(n).Item("Code").ToString)
                            AAdapt.Fill(DS, "Stock_A")
                        ElseIf DatabaseType = 2 Then
                            MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_A Where Code = @Code", MySQLConnection)
                            MAdapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(n).Item("Code").ToString)
                            MAdapt.Fill(DS, "Stock_A")
                        End If
                        ' Only the first Stock_A row is used. With none, the second line stays
                        ' blank but its space is still taken.
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            StringAlign.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0).Item("NameE").ToString, FontG, Drawing.Brushes.Black, New RectangleF(55, i + 30, 215, 30), StringAlign)
                        End If

                        DS.Tables("Stock_A").Clear()

                        ' The advances add up to H: 30 for the name, 30 for the note if there is
                        ' one, and 30 at the end of the item, giving 60 or 90.
                        i = i + 30
                        'Note
                        If .Rows(n).Item("Note").ToString <> "" Then
                            StringAlign.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Rows(n).Item("Note").ToString, FontG, Drawing.Brushes.Black, New RectangleF(55, i + 30, 215, 30), StringAlign)
                            i = i + 30
                        End If

                    Else

                        ' Without option 27 the box is 30 high, or 60 with a note. The note
                        ' advance plus the final advance add up to the same height.
                        If .Rows(n).Item("Note").ToString <> "" Then
                            H = 60
                        Else
                            H = 30
                        End If

                        e.Graphics.DrawRectangle(Drawing.Pens.Black, New Rectangle(5, i, 50, H))
                        StringAlign.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Rows(n).Item("Qty").ToString, FontG, Drawing.Brushes.Black, New RectangleF(5, i, 50, H), StringAlign)

                        e.Graphics.DrawRectangle(Drawing.Pens.Black, New Rectangle(55, i, 215, H))
                        StringAlign.Alignment = StringAlignment.Near
                        If .Rows(n).Item("TypeE").ToString = "X" Then
                            e.Graphics.DrawString("* " & .Rows(n).Item("Name").ToString & " *", FontG, Drawing.Brushes.Black, New RectangleF(55, i, 215, 30), StringAlign)
                        Else
                            e.Graphics.DrawString(.Rows(n).Item("Name").ToString, FontG, Drawing.Brushes.Black, New RectangleF(55, i, 215, 30), StringAlign)
                        End If

                        'Note
                        If .Rows(n).Item("Note").ToString <> "" Then
                            StringAlign.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Rows(n).Item("Note").ToString, FontG, Drawing.Brushes.Black, New RectangleF(55, i + 30, 215, 30), StringAlign)
                            i = i + 30
                        End If
                    End If
                    i = i + 30
                End If
            Next
        End With

        StringAlign.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Drawing.Pens.Black, New Rectangle(5, i, 50, 20))
        ' The quantity total shares this row with the copies line, which is drawn right-aligned
        ' across the full width.
        e.Graphics.DrawString(SumH, FontR, Drawing.Brushes.Black, New RectangleF(5, i, 50, 20), StringAlign)

        ' When Send is False, the copies line begins with an extra word.
        If Send = False Then
            StringAlign.Alignment = StringAlignment.Near
            e.Graphics.DrawString("طلب " & CPay & " نسخة / الرقم : " & PayTime, FontR, Drawing.Brushes.Black, New RectangleF(5, i, 265, 20), StringAlign)
        Else
            StringAlign.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " نسخة / الرقم : " & PayTime, FontR, Drawing.Brushes.Black, New RectangleF(5, i, 265, 20), StringAlign)
        End If

        StringAlign.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & UserName
        e.Graphics.DrawString(gStr, FontR, Drawing.Brushes.Black, New RectangleF(5, i + 20, 265, 20), StringAlign)
        ' A note takes a box 40 high and pushes the station list down by 40.
        If Note <> "" Then
            StringAlign.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note, FontN, Drawing.Brushes.Black, New RectangleF(5, i + 40, 265, 40), StringAlign)
            i = i + 40
        End If

        ' Lists every other station in Sources. The alignment is still Center from above.
        gStr = ""
        For m = 0 To Sources.Items.Count - 1
            If Sources.Items.Item(m) <> Source Then
                If gStr = "" Then
                    gStr = "* يوجد " & Sources.Items.Item(m)
                Else
                    gStr = gStr & " - " & Sources.Items.Item(m)
                End If
            End If
        Next

        If gStr <> "" Then
            gStr = gStr & " *"
            e.Graphics.DrawString(gStr, FontR, Drawing.Brushes.Black, New RectangleF(5, i + 40, 265, 20), StringAlign)
        End If

        ' The ticket is always one page, and i is never compared with the page height.
        e.HasMorePages = False

    End Sub

End Module
