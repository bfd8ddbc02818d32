Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports adodb

Partial Module Module7

    ''' <summary>
    ''' PrintPage handler for one section's kitchen ticket. It reads module-level state (DS,
    ''' Section, NumRec, CodeInv, Customer, PayTime, Sections and so on), which must be set before
    ''' printing starts. On Error Resume Next skips any failing statement and drawing carries on.
    ''' </summary>
    Private Sub PrintPageHandler_E3(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        On Error Resume Next
        Dim hFont As Font
        Dim hFont_1 As Font
        Dim hFont_2 As Font
        Dim hFont_3 As Font

        Dim N_Pay As Double = 0
        Dim H As Integer = 0
        Dim OldType As String = "First"
        hFont = New Font("Tahoma", 8)
        hFont_1 = New Font("Tahoma", 8, FontStyle.Bold)
        hFont_2 = New Font("Tahoma", 14, FontStyle.Bold)
        hFont_3 = New Font("Tahoma", 10, FontStyle.Bold)

        'Printing Param
        Dim format As StringFormat = New StringFormat()
        format.Alignment = StringAlignment.Center
        format.LineAlignment = StringAlignment.Center
        format.Trimming = StringTrimming.EllipsisCharacter
        Dim k As Integer

        ' This scans the rows DS holds before the reload further down. Items marked as printed
        ' during this pass therefore do not affect the " - Completion" suffix.
        gStr1 = ""
        For k = 0 To DS.Tables("Stock_G").Rows.Count - 1
            If DS.Tables("Stock_G").Rows(k).Item("Mensure").ToString = Section And (DS.Tables("Stock_G").Rows(k).Item("Serial").ToString = "P" Or DS.Tables("Stock_G").Rows(k).Item("Serial").ToString = "PP") Then
                gStr1 = " - Completion"
                Exit For
            End If
        Next

        format.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), hFont_2, Brushes.Black, New RectangleF(5, 60, 265, 20), format)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), hFont, Brushes.Black, New RectangleF(5, 80, 265, 15), format)

        ' 8 is the table layout, 9 is take away and 10 is delivery. For the table layout, Customer
        ' is shown as the number and CCode as the persons count. Any other CodeInv draws no header
        ' and leaves the module-level i at whatever it last held.
        If CodeInv = 8 Then
            format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("No : " + Customer + gStr1, hFont_2, Brushes.Black, 20, 100, format)
            If CCode <> "" Then
                format.Alignment = StringAlignment.Far
                e.Graphics.DrawString("Persons Qty : " + CCode, hFont, Brushes.Black, New RectangleF(5, 110, 260, 20), format)
            End If
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 130, 265, 1))
            format.Alignment = StringAlignment.Far
            e.Graphics.DrawString("*" + Section + "*", hFont_1, Brushes.Black, New RectangleF(5, 130, 260, 30), format)
            format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Waiter : " + SalesMan, hFont_1, Brushes.Black, New RectangleF(5, 130, 260, 30), format)

            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 215, 20))
            format.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Description", hFont_1, Brushes.Black, New RectangleF(5, 160, 215, 20), format)
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, 160, 50, 20))
            format.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Qty", hFont_1, Brushes.Black, New RectangleF(220, 160, 50, 20), format)
            ' i is the running y position. Item rows start just below the column headings.
            i = 180
        ElseIf CodeInv = 9 Then
            If Users_Check(16) Then
                e.Graphics.DrawString("*** TAKE AWAY ***", hFont_2, Brushes.Black, New RectangleF(5, 95, 265, 30), format)
            End If
            format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("No : " + PayTime + gStr1, hFont_2, Brushes.Black, 20, 130, format)
            format.Alignment = StringAlignment.Far
            e.Graphics.DrawString("*" + Section + "*", hFont_1, Brushes.Black, New RectangleF(5, 140, 260, 20), format)

            format.Alignment = StringAlignment.Near
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
            e.Graphics.DrawString("Customer : " + Customer, hFont_1, Brushes.Black, New RectangleF(5, 160, 260, 30), format)

            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 215, 20))
            format.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Description", hFont_1, Brushes.Black, New RectangleF(5, 190, 215, 20), format)
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, 190, 50, 20))
            format.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Qty", hFont_1, Brushes.Black, New RectangleF(220, 190, 50, 20), format)
            i = 210
        ElseIf CodeInv = 10 Then
            If Users_Check(16) Then
                e.Graphics.DrawString("*** DELIVERY ***", hFont_2, Brushes.Black, New RectangleF(5, 95, 265, 30), format)
            End If
            format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("No : " + PayTime + gStr1, hFont_2, Brushes.Black, 20, 130, format)
            format.Alignment = StringAlignment.Far
            e.Graphics.DrawString("*" + Section + "*", hFont_1, Brushes.Black, New RectangleF(5, 140, 260, 20), format)

            format.Alignment = StringAlignment.Near
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
            e.Graphics.DrawString("Customer : " + Customer, hFont_1, Brushes.Black, New RectangleF(5, 160, 260, 30), format)

            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 215, 20))
            format.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Description", hFont_1, Brushes.Black, New RectangleF(5, 190, 215, 20), format)
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, 190, 50, 20))
            format.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Qty", hFont_1, Brushes.Black, New RectangleF(220, 190, 50, 20), format)
            i = 210
        End If
        ' Fill appends rows, so the table is cleared first. Ordering by Color keeps each Color
        ' group together so the gaps below fall between groups.
        DS.Tables("Stock_G").Clear()
        If DatabaseType = 0 Then
            Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " Order By [Color]", GSQLConnection)
            Adapt.Fill(DS, "Stock_G")
        ElseIf DatabaseType = 1 Then
            AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " Order By [Color]", AccessConnection)
            AAdapt.Fill(DS, "Stock_G")
        ElseIf DatabaseType = 2 Then
            MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_G Where Number = " & NumRec & " Order By Color", MySQLConnection)
            MAdapt.Fill(DS, "Stock_G")
        End If
        With DS.Tables("Stock_G")
            For N As Integer = 0 To .Rows.Count - 1
                ' Gathered "X" rows are skipped here. They are marked as printed together with
                ' their parent item below.
                If .Rows(N).Item("TypeE").ToString = "X" And .Rows(N).Item("Gather").ToString Then Continue For
                ' Only rows for this section that have a code and are not yet marked "P" or "PP"
                ' are printed.
                If .Rows(N).Item("Code").ToString <> "" And .Rows(N).Item("Mensure").ToString = Section And .Rows(N).Item("Serial").ToString <> "P" And .Rows(N).Item("Serial").ToString <> "PP" Then
                    ' Adds a 10-pixel gap whenever Color changes. The "First" sentinel stops a gap
                    ' before the first group.
                    If .Rows(N).Item("Color").ToString <> OldType Then
                        If OldType <> "First" Then
                            i = i + 10
                        End If
                        OldType = .Rows(N).Item("Color").ToString
                    End If
                    ' Each row is marked as printed while the page is drawn, so a later ticket for
                    ' this order skips it.
                    Data_UpDate("Stock_G", "[Serial] = 'P'", " Where [Number] = " & NumRec & " And [Num] = " & .Rows(N).Item("Num").ToString)
                    ' For an "X" item, the gathered rows linked through Stock_C (NumCode =
                    ' Stock_C.Number) are marked as well.
                    If .Rows(N).Item("TypeE").ToString = "X" Then
                        If DatabaseType = 0 Then
                            Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_C] Where [Code] = @Code", GSQLConnection)
                            Adapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(N).Item("Code").ToString)
                            Adapt.Fill(DS, "Stock_C")
                        ElseIf DatabaseType = 1 Then
                            AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_C] Where [Code] = ?", AccessConnection)
                            AAdapt.SelectCommand.Parameters.AddWithValue("?", .Rows(N).Item("Code").ToString)
                            AAdapt.Fill(DS, "Stock_C")
                        ElseIf DatabaseType = 2 Then
                            MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_C Where Code = @Code", MySQLConnection)
                            MAdapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(N).Item("Code").ToString)
                            MAdapt.Fill(DS, "Stock_C")
                        End If
                        For NN As Integer = 0 To DS.Tables("Stock_C").Rows.Count - 1
                            ' SQL Server compares the bit column with the literal 'True'. Access
                            ' and MySQL take the bare True.
                            If DatabaseType = 0 Then
                                Data_UpDate("Stock_G", "[Serial] = 'P'", " Where [Number] = " & NumRec & " And [Gather] = 'True' And [NumCode] = " & DS.Tables("Stock_C").Rows(NN).Item("Number").ToString)
                            Else
                                Data_UpDate("Stock_G", "[Serial] = 'P'", " Where [Number] = " & NumRec & " And [Gather] = True And [NumCode] = " & DS.Tables("Stock_C").Rows(NN).Item("Number").ToString)
                            End If
                        Next
                        ' Fill appends, so this table must be emptied before the next "X" item's
                        ' lookup.
                        DS.Tables("Stock_C").Clear()
                    End If

                    ' Val turns a non-numeric Qty into 0, so "2.5" adds 2.5 and "abc" adds
                    ' nothing.
                    N_Pay = N_Pay + Val(.Rows(N).Item("Qty").ToString)
                    ' In the second-language layout, each item gets a 30-pixel name line and a
                    ' 30-pixel line for NameE, plus 30 more for a note. H must match the total
                    ' advance of i: 30 + 30 + 30 = 90 with a note, 60 without.
                    If Users_Check(27) = True Then
                        If .Rows(N).Item("Note").ToString <> "" Then
                            H = 90
                        Else
                            H = 60
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, H))
                        format.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Rows(N).Item("Code").ToString, hFont_1, Brushes.Black, New RectangleF(5, i, 40, 30), format)
                        format.Alignment = StringAlignment.Near
                        If .Rows(N).Item("TypeE").ToString = "X" Then
                            e.Graphics.DrawString("* " + .Rows(N).Item("Name").ToString + " *", hFont_3, Brushes.Black, New RectangleF(55, i, 175, 30), format)
                        Else
                            e.Graphics.DrawString(.Rows(N).Item("Name").ToString, hFont_3, Brushes.Black, New RectangleF(55, i, 175, 30), format)
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, H))
                        format.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Rows(N).Item("Qty").ToString, hFont_3, Brushes.Black, New RectangleF(220, i, 50, H), format)

                        If DatabaseType = 0 Then
                            Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_A] Where [Code] = @Code", GSQLConnection)
                            Adapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(N).Item("Code").ToString)
                            Adapt.Fill(DS, "Stock_A")
                        ElseIf DatabaseType = 1 Then
                            AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_A] Where [Code] = ?", AccessConnection)
                            AAdapt.SelectCommand.Parameters.AddWithValue("?", .Rows(N).Item("Code").ToString)
                            AAdapt.Fill(DS, "Stock_A")
                        ElseIf DatabaseType = 2 Then
                            MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_A Where Code = @Code", MySQLConnection)
                            MAdapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(N).Item("Code").ToString)
                            MAdapt.Fill(DS, "Stock_A")
                        End If
                        ' Only the first matching Stock_A row is used. With no match the NameE
                        ' line stays blank, but its space is still taken.
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            format.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0).Item("NameE").ToString, hFont_3, Brushes.Black, New RectangleF(5, i + 30, 215, 30), format)
                        End If
                        ' Cleared so the next item's lookup does not see this item's rows.
                        DS.Tables("Stock_A").Clear()

                        i = i + 30
                        If .Rows(N).Item("Note").ToString <> "" Then
                            format.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Rows(N).Item("Note").ToString, hFont_3, Brushes.Black, New RectangleF(5, i + 30, 215, 30), format)
                            i = i + 30
                        End If
                    Else
                        ' In the single-language layout, a row is 30 pixels, or 60 with a note
                        ' line under the name.
                        If .Rows(N).Item("Note").ToString <> "" Then
                            H = 60
                        Else
                            H = 30
                        End If
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, H))
                        format.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Rows(N).Item("Code").ToString, hFont_1, Brushes.Black, New RectangleF(5, i, 40, 30), format)
                        format.Alignment = StringAlignment.Near
                        If .Rows(N).Item("TypeE").ToString = "X" Then
                            e.Graphics.DrawString("* " + .Rows(N).Item("Name").ToString + " *", hFont_3, Brushes.Black, New RectangleF(55, i, 175, 30), format)
                        Else
                            e.Graphics.DrawString(.Rows(N).Item("Name").ToString, hFont_3, Brushes.Black, New RectangleF(55, i, 175, 30), format)
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, H))
                        format.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Rows(N).Item("Qty").ToString, hFont_3, Brushes.Black, New RectangleF(220, i, 50, H), format)
                        If .Rows(N).Item("Note").ToString <> "" Then
                            format.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Rows(N).Item("Note").ToString, hFont_3, Brushes.Black, New RectangleF(5, i + 30, 215, 30), format)
                            i = i + 30
                        End If
                    End If
                    ' Closes the row. Together with any note step above, i ends exactly at the
                    ' bottom of the drawn box.
                    i = i + 30
                End If
            Next
        End With
        format.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, 20))
        ' The quantity total sits in the Qty column directly under the last item row.
        e.Graphics.DrawString(N_Pay, hFont_1, Brushes.Black, New RectangleF(220, i, 50, 20), format)
        ' When Send is False, the copy line gets an "Order" prefix, for example "Order 2 Copy /
        ' No. 15".
        If Send = False Then
            format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Order " & CPay & " Copy / No. " & PayTime, hFont_1, Brushes.Black, New RectangleF(5, i, 265, 20), format)
        Else
            format.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " Copy / No. " & PayTime, hFont_1, Brushes.Black, New RectangleF(5, i, 265, 20), format)
        End If

        'Print Time / User / Print Some Note.
        format.Alignment = StringAlignment.Center

        gStr = Now().ToShortDateString & " " & Now().ToShortTimeString & " - " & UserName
        e.Graphics.DrawString(gStr, hFont_1, Brushes.Black, New RectangleF(5, i + 20, 265, 20), format)
        If Note <> "" Then
            format.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note, hFont, Brushes.Black, New RectangleF(5, i + 40, 265, 40), format)
            ' Shifts i by 40 so the sections line below is drawn under the note instead of over
            ' it.
            i = i + 40
        End If
        gStr = ""
        ' Lists every other section in the order. For example, with Sections Kitchen, Bar and
        ' Grill and Section Bar, it prints "* Also Kitchen - Grill *". Nothing is printed when
        ' this is the only section.
        For D As Integer = 0 To Sections.Items.Count - 1
            If Sections.Items(D) <> Section Then
                If gStr = "" Then
                    gStr = "* Also " & Sections.Items(D)
                Else
                    gStr = gStr & " - " & Sections.Items(D)
                End If
            End If
        Next
        If gStr <> "" Then
            gStr = gStr & " *"
            e.Graphics.DrawString(gStr, hFont_1, Brushes.Black, New RectangleF(5, i + 40, 265, 20), format)
        End If
        ' The ticket is always one page. Rows that pass the bottom edge are not continued on
        ' another page.
        e.HasMorePages = False
    End Sub
End Module
