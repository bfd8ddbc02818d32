Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Partial Module Module7

    ''' <summary>
    ''' Draws the whole ticket for one station (Source) and one order (NumRec) on a single page.
    ''' Every row printed here is marked 'PP' in the database, so the next ticket for the same order
    ''' shows only rows added since.
    ''' </summary>
    Private Sub PrintPageHandler_E7(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        On Error Resume Next
        Dim TotalQty As Double = 0
        Dim RowHeight As Integer = 0
        Dim LastColor As String = "First"
        Dim fYellow As New Font("Tahoma", 8)
        Dim fBold As New Font("Tahoma", 8, FontStyle.Bold)
        Dim fBold16 As New Font("Tahoma", 14, FontStyle.Bold)
        Dim fBold8 As New Font("Tahoma", 10, FontStyle.Bold)
        Dim X As Integer
        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf.Trimming = StringTrimming.EllipsisCharacter
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), fBold16, Brushes.Black, New RectangleF(5, 60, 265, 20), sf)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), fYellow, Brushes.Black, New RectangleF(5, 80, 265, 15), sf)
        gStr1 = ""
        ' This must run before the table is cleared and refilled below. It reads the rows already
        ' loaded: if any row for this station is already marked 'PP', the ticket is a follow-up
        ' and the number gets " - Completion".
        For X = 0 To DS.Tables("Stock_G").Rows.Count - 1
            If DS.Tables("Stock_G").Rows(X).Item("BarCode").ToString = Source And DS.Tables("Stock_G").Rows(X).Item("Serial").ToString = "PP" Then
                gStr1 = " - Completion"
                Exit For
            End If
        Next
        ' 8 prints the table layout with waiter and persons count; 9 and 10 differ only in the
        ' banner text. Each branch sets i to the top of the first item row (180 or 210). Any other
        ' value prints no header and leaves i at its previous value.
        If CodeInv = 8 Then
            sf.Alignment = StringAlignment.Near
            ' With a point origin, LineAlignment Center centers the text vertically on y = 100
            ' rather than placing its top there.
            e.Graphics.DrawString("No : " & Customer & gStr1, fBold16, Brushes.Black, 20, 100, sf)
            If CCode <> "" Then
                sf.Alignment = StringAlignment.Far
                e.Graphics.DrawString("Persons Qty : " & CCode, fYellow, Brushes.Black, New RectangleF(5, 110, 260, 20), sf)
            End If
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 130, 265, 1))
            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString("*" & Source & "*", fBold, Brushes.Black, New RectangleF(5, 130, 260, 30), sf)
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Waiter : " & SalesMan, fBold, Brushes.Black, New RectangleF(5, 130, 260, 30), sf)
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 215, 20))
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Description", fBold, Brushes.Black, New RectangleF(5, 160, 215, 20), sf)
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, 160, 50, 20))
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Qty", fBold, Brushes.Black, New RectangleF(220, 160, 50, 20), sf)
            i = 180
        ElseIf CodeInv = 9 Then
            If Users_Check(16) Then
                ' The shared StringFormat still has Center alignment from above, so the banner is
                ' centered.
                e.Graphics.DrawString("*** TAKE AWAY ***", fBold16, Brushes.Black, New RectangleF(5, 95, 265, 30), sf)
            End If
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("No : " & PayTime & gStr1, fBold16, Brushes.Black, 20, 130, sf)
            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString("*" & Source & "*", fBold, Brushes.Black, New RectangleF(5, 140, 260, 20), sf)
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
            e.Graphics.DrawString("Customer : " & Customer, fBold, Brushes.Black, New RectangleF(5, 160, 260, 30), sf)
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 215, 20))
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Description", fBold, Brushes.Black, New RectangleF(5, 190, 215, 20), sf)
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, 190, 50, 20))
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Qty", fBold, Brushes.Black, New RectangleF(220, 190, 50, 20), sf)
            i = 210
        ElseIf CodeInv = 10 Then ' Delivery Orders
            If Users_Check(16) Then
                e.Graphics.DrawString("*** DELIVERY ***", fBold16, Brushes.Black, New RectangleF(5, 95, 265, 30), sf)
            End If
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("No : " & PayTime & gStr1, fBold16, Brushes.Black, 20, 130, sf)
            sf.Alignment = StringAlignment.Far

            e.Graphics.DrawString("*" & Source & "*", fBold, Brushes.Black, New RectangleF(5, 140, 260, 20), sf)
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
            e.Graphics.DrawString("Customer : " & Customer, fBold, Brushes.Black, New RectangleF(5, 160, 260, 30), sf)
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 215, 20))
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Description", fBold, Brushes.Black, New RectangleF(5, 190, 215, 20), sf)
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, 190, 50, 20))
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Qty", fBold, Brushes.Black, New RectangleF(220, 190, 50, 20), sf)
            i = 210
        End If
        ' Reload only this order's rows, sorted by Color, so items of one color print together.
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
            For X = 0 To .Rows.Count - 1
                ' Rows that are both kit type "X" and gathered are skipped here. Printing their
                ' kit row marks them 'PP' below.
                If .Rows(X).Item("TypeE").ToString = "X" And CBool(.Rows(X).Item("Gather").ToString) = True Then
                    Continue For
                End If
                ' Only rows with a code that belong to this station and are not yet printed.
                If .Rows(X).Item("Code").ToString <> "" And .Rows(X).Item("BarCode").ToString = Source And .Rows(X).Item("Serial").ToString <> "PP" Then
                    If .Rows(X).Item("Color").ToString <> LastColor Then
                        ' Start a new color group with a 10-unit gap, but not before the first
                        ' group.
                        If LastColor <> "First" Then
                            i = i + 10
                        End If
                        LastColor = .Rows(X).Item("Color").ToString
                    End If
                    ' The database row is marked printed before it is drawn. The in-memory row
                    ' keeps its old Serial.
                    Call Data_UpDate("Stock_G", "[Serial] = 'PP'", " Where [Number] = " & NumRec & " And [Num] = " & .Rows(X).Item("Num").ToString)
                    If .Rows(X).Item("TypeE").ToString = "X" Then 'Complete Kit
                        ' Load the kit's parts so the gathered rows of this order that belong to
                        ' it are also marked printed. They then never print on their own.
                        If DatabaseType = 0 Then
                            Adapt = New SqlDataAdapter("SELECT * FROM [Stock_C] Where [Code] = @Code", GSQLConnection)
                            Adapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(X).Item("Code").ToString)
                            Adapt.Fill(DS, "Stock_C")
                        ElseIf DatabaseType = 1 Then
                            AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_C] Where [Code] = ?", AccessConnection)
                            AAdapt.SelectCommand.Parameters.AddWithValue("?", .Rows(X).Item("Code").ToString)
                            AAdapt.Fill(DS, "Stock_C")
                        ElseIf DatabaseType = 2 Then
                            MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_C Where Code = @Code", MySQLConnection)
                            MAdapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(X).Item("Code").ToString)
                            MAdapt.Fill(DS, "Stock_C")
                        End If
                        For X1 As Integer = 0 To DS.Tables("Stock_C").Rows.Count - 1
                            If DatabaseType = 0 Then
                                ' On SQL Server Gather is compared with the string 'True'; the
                                ' other databases take a boolean literal.
                                Call Data_UpDate("Stock_G", "[Serial] = 'PP'", " Where [Number] = " & NumRec & " And [Gather] = 'True' And [NumCode] = " & DS.Tables("Stock_C").Rows(X1).Item("Number").ToString)
                            Else
                                Call Data_UpDate("Stock_G", "[Serial] = 'PP'", " Where [Number] = " & NumRec & " And [Gather] = True And [NumCode] = " & DS.Tables("Stock_C").Rows(X1).Item("Number").ToString)
                            End If
                        Next
                        ' Cleared so the next kit's fill does not add to these rows.
                        DS.Tables("Stock_C").Clear()
                    End If
                    TotalQty += Val(.Rows(X).Item("Qty").ToString)
                    ' Option 27 adds a second line with the item's name from Stock_A. Box heights
                    ' match the later advances of i. For example, with a note the box is 90 tall
                    ' and i moves 30 (name line) + 30 (note) + 30 (end of row) = 90.
                    If Users_Check(27) Then
                        If .Rows(X).Item("Note").ToString <> "" Then
                            RowHeight = 90
                        Else
                            RowHeight = 60
                        End If
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, RowHeight))
                        sf.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Rows(X).Item("Code").ToString, fBold, Brushes.Black, New RectangleF(5, i, 40, 30), sf)
                        sf.Alignment = StringAlignment.Near
                        If .Rows(X).Item("TypeE").ToString = "X" Then
                            e.Graphics.DrawString("* " & .Rows(X).Item("Name").ToString & " *", fBold8, Brushes.Black, New RectangleF(55, i, 175, 30), sf)
                        Else
                            e.Graphics.DrawString(.Rows(X).Item("Name").ToString, fBold8, Brushes.Black, New RectangleF(55, i, 175, 30), sf)
                        End If
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, RowHeight))
                        sf.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Rows(X).Item("Qty").ToString, fBold8, Brushes.Black, New RectangleF(220, i, 50, RowHeight), sf)
                        If DatabaseType = 0 Then
                            Adapt = New SqlDataAdapter("SELECT * FROM [Stock_A] Where [Code] = @Code", GSQLConnection)
                            Adapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(X).Item("Code").ToString)
                            Adapt.Fill(DS, "Stock_A")
                        ElseIf DatabaseType = 1 Then
                            AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_A] Where [Code] = ?", AccessConnection)
                            AAdapt.SelectCommand.Parameters.AddWithValue("?", .Rows(X).Item("Code").ToString)
                            AAdapt.Fill(DS, "Stock_A")
                        ElseIf DatabaseType = 2 Then
                            MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_A Where Code = @Code", MySQLConnection)
                            MAdapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(X).Item("Code").ToString)
                            MAdapt.Fill(DS, "Stock_A")
                        End If
                        ' Only the first matching Stock_A row is used.
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            sf.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0).Item("NameE").ToString, fBold8, Brushes.Black, New RectangleF(5, i + 30, 215, 30), sf)
                        End If
                        ' Cleared so the next item's lookup starts empty.
                        DS.Tables("Stock_A").Clear()
                        i = i + 30
                        If .Rows(X).Item("Note").ToString <> "" Then
                            sf.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Rows(X).Item("Note").ToString, fBold8, Brushes.Black, New RectangleF(5, i + 30, 215, 30), sf)
                            i = i + 30
                        End If
                    Else
                        ' Without option 27 a row is 30 tall, or 60 when a note line is added
                        ' under it.
                        If .Rows(X).Item("Note").ToString <> "" Then
                            RowHeight = 60
                        Else
                            RowHeight = 30
                        End If
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, RowHeight))
                        sf.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Rows(X).Item("Code").ToString, fBold, Brushes.Black, New RectangleF(5, i, 40, 30), sf)
                        sf.Alignment = StringAlignment.Near
                        If .Rows(X).Item("TypeE").ToString = "X" Then
                            e.Graphics.DrawString("* " & .Rows(X).Item("Name").ToString & " *", fBold8, Brushes.Black, New RectangleF(55, i, 175, 30), sf)
                        Else
                            e.Graphics.DrawString(.Rows(X).Item("Name").ToString, fBold8, Brushes.Black, New RectangleF(55, i, 175, 30), sf)
                        End If
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, RowHeight))
                        sf.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Rows(X).Item("Qty").ToString, fBold8, Brushes.Black, New RectangleF(220, i, 50, RowHeight), sf)
                        If .Rows(X).Item("Note").ToString <> "" Then
                            sf.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Rows(X).Item("Note").ToString, fBold8, Brushes.Black, New RectangleF(5, i + 30, 215, 30), sf)
                            i = i + 30
                        End If
                    End If
                    i = i + 30
                End If
            Next
        End With
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, 20))
        ' The total sits in the Qty column directly under the last row, on the same line as the
        ' copy text.
        e.Graphics.DrawString(TotalQty, fBold, Brushes.Black, New RectangleF(220, i, 50, 20), sf)
        If Not Send Then
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Order " & CPay & " Copy" & " / No. " & PayTime, fBold, Brushes.Black, New RectangleF(5, i, 265, 20), sf)
        Else
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " Copy" & " / No. " & PayTime, fBold, Brushes.Black, New RectangleF(5, i, 265, 20), sf)
        End If
        sf.Alignment = StringAlignment.Center
        ' Date and time follow the current culture's short formats.
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & UserName
        e.Graphics.DrawString(gStr, fBold, Brushes.Black, New RectangleF(5, i + 20, 265, 20), sf)
        ' The note takes a 40-unit block. Moving i down by 40 keeps the station list below it.
        If Note <> "" Then
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note, fYellow, Brushes.Black, New RectangleF(5, i + 40, 265, 40), sf)
            i = i + 40
        End If
        gStr = ""
        ' Lists every other station on the order. For example, items A, B, C with Source B give "*
        ' Also A - C *".
        For ii As Integer = 0 To Sources.Items.Count - 1
            If Sources.Items(ii) <> Source Then
                If gStr = "" Then
                    gStr = "* Also " & Sources.Items(ii)
                Else
                    gStr = gStr & " - " & Sources.Items(ii)
                End If
            End If
        Next
        If gStr <> "" Then
            gStr = gStr & " *"
            e.Graphics.DrawString(gStr, fBold, Brushes.Black, New RectangleF(5, i + 40, 265, 20), sf)
        End If
        ' Always a single page. A long order is drawn past the bottom edge rather than continued
        ' on another page.
        e.HasMorePages = False
    End Sub
End Module
