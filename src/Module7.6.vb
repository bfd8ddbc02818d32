Imports System.Drawing.Printing

Imports MySql.Data.MySqlClient

Partial Module Module7
    ''' <summary>
    ''' Draws the kitchen ticket for one Section of order NumRec as a single page. Before it runs,
    ''' DS must already contain a Stock_G table, because it is read and cleared before being
    ''' refilled.
    ''' </summary>
    Private Sub PrintPageHandler_A3(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' Any failing statement is skipped and drawing resumes at the next one, so a failed query
        ' or missing column leaves gaps on the ticket instead of stopping the print.
        On Error Resume Next
            Dim Namefont, Codefont, CodefontT, CodefontTT As Font
            Dim Variantf As String
            Dim IndexF As Integer
            Dim w, x, z As Integer : Dim TQ As Double
            TQ = 0 : IndexF = 0 : Variantf = "First"
            Namefont = New Font("Tahoma", 8) : Codefont = New Font("Tahoma", 8, FontStyle.Bold) : CodefontT = New Font("Tahoma", 14, FontStyle.Bold) : CodefontTT = New Font("Tahoma", 10, FontStyle.Bold)
            Dim sf As New StringFormat
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            sf.Trimming = StringTrimming.EllipsisCharacter
            ' With DirectionRightToLeft set, Near aligns text to the right edge and Far to the
            ' left edge.
            sf.FormatFlags = StringFormatFlags.DirectionRightToLeft
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), CodefontT, Brushes.Black, New RectangleF(5, 60, 265, 20), sf)
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), Namefont, Brushes.Black, New RectangleF(5, 80, 265, 15), sf)
            ' This must run before Stock_G is reloaded below. It checks the rows already in
            ' memory: if any item of this section is already marked P or PP, a suffix is added
            ' after the table or order number.
            gStr1 = ""
            For x = 0 To DS.Tables("Stock_G").Rows.Count - 1
                If DS.Tables("Stock_G").Rows(x)("Mensure").ToString() = Section And (DS.Tables("Stock_G").Rows(x)("Serial").ToString() = "P" Or DS.Tables("Stock_G").Rows(x)("Serial").ToString() = "PP") Then : gStr1 = " - تتمة" : Exit For : End If
            Next
            ' CodeInv 8 prints the table header, and 9 and 10 print the order header. Any other
            ' value draws no header and leaves i at whatever it held before.
            If CodeInv = 8 Then
            sf.Alignment = StringAlignment.Near : e.Graphics.DrawString("طاولة رقم : " & Customer & gStr1, CodefontT, Brushes.Black, 265, 100, sf)
            If CCode <> "" Then : sf.Alignment = StringAlignment.Far : e.Graphics.DrawString("عدد الأشخاص : " & CCode, Namefont, Brushes.Black, New RectangleF(5, 110, 260, 20), sf) : End If
            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 130, 265, 1))
            e.Graphics.DrawString("*" & Section & "*", Codefont, Brushes.Black, New RectangleF(5, 130, 260, 30), sf)
            sf.Alignment = StringAlignment.Near : e.Graphics.DrawString("إسم المضيف : " & SalesMan, Codefont, Brushes.Black, New RectangleF(5, 130, 260, 30), sf)
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 50, 20)) : sf.Alignment = StringAlignment.Center : e.Graphics.DrawString("الكمية", Codefont, Brushes.Black, New RectangleF(5, 160, 50, 20), sf)
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, 160, 215, 20)) : sf.Alignment = StringAlignment.Center : e.Graphics.DrawString("الصنف", Codefont, Brushes.Black, New RectangleF(55, 160, 215, 20), sf)
            ' Item rows start at y 180 here, and at 210 for the order headers because of their
            ' extra customer line.
            i = 180
        ElseIf CodeInv = 9 Then
                If Users_Check(16) = True Then : e.Graphics.DrawString("*** سفري ***", CodefontT, Brushes.Black, New RectangleF(5, 95, 265, 30), sf) : End If
                sf.Alignment = StringAlignment.Near : e.Graphics.DrawString("طلب رقم : " & PayTime & gStr1, CodefontT, Brushes.Black, 265, 130, sf) : sf.Alignment = StringAlignment.Far : e.Graphics.DrawString("* " & Section & " *", Codefont, Brushes.Black, New RectangleF(5, 140, 260, 20), sf)
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1)) : sf.Alignment = StringAlignment.Near : e.Graphics.DrawString("إسم الزبون : " & Customer, Codefont, Brushes.Black, New RectangleF(5, 160, 260, 30), sf)
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 50, 20)) : sf.Alignment = StringAlignment.Center : e.Graphics.DrawString("الكمية", Codefont, Brushes.Black, New RectangleF(5, 190, 50, 20), sf)
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, 190, 215, 20)) : sf.Alignment = StringAlignment.Center : e.Graphics.DrawString("الصنف", Codefont, Brushes.Black, New RectangleF(55, 190, 215, 20), sf) : i = 210
            ElseIf CodeInv = 10 Then
                If Users_Check(16) = True Then : e.Graphics.DrawString("*** توصيل ***", CodefontT, Brushes.Black, New RectangleF(5, 95, 265, 30), sf) : End If
                sf.Alignment = StringAlignment.Near : e.Graphics.DrawString("طلب رقم : " & PayTime & gStr1, CodefontT, Brushes.Black, 265, 130, sf) : sf.Alignment = StringAlignment.Far : e.Graphics.DrawString("* " & Section & " *", Codefont, Brushes.Black, New RectangleF(5, 140, 260, 20), sf)
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1)) : sf.Alignment = StringAlignment.Near : e.Graphics.DrawString("إسم الزبون : " & Customer, Codefont, Brushes.Black, New RectangleF(5, 160, 260, 30), sf)
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 50, 20)) : sf.Alignment = StringAlignment.Center : e.Graphics.DrawString("الكمية", Codefont, Brushes.Black, New RectangleF(5, 190, 50, 20), sf)
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, 190, 215, 20)) : sf.Alignment = StringAlignment.Center : e.Graphics.DrawString("الصنف", Codefont, Brushes.Black, New RectangleF(55, 190, 215, 20), sf) : i = 210
        End If
            ' Reloaded on every call. Items marked printed by an earlier rendering are skipped, so
            ' a second rendering shows only items added since then.
            DS.Tables("Stock_G").Clear()
            If DatabaseType = 0 Then
                ' Sorting by Color keeps rows of one group together, so the group spacing below is
                ' added once per group.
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
            For w = 0 To .Rows.Count - 1
                ' Rows that are both X and Gather never print on their own. They are marked
                ' printed through their combo row.
                If .Rows(w)("TypeE").ToString = "X" And .Rows(w)("Gather").ToString Then : Continue For : End If
                ' Only rows with a Code, in this section and not yet marked P or PP, are printed.
                If .Rows(w)("Code").ToString <> "" And .Rows(w)("Mensure").ToString = Section And .Rows(w)("Serial").ToString <> "P" And .Rows(w)("Serial").ToString <> "PP" Then
                If .Rows(w)("Color").ToString <> Variantf Then
                    ' The "First" marker skips the 10-pixel gap before the first group.
                    If Variantf <> "First" Then : i += 10 : End If : Variantf = .Rows(w)("Color").ToString
                End If
                ' The row is marked printed in the database before it is drawn. The in-memory row
                ' keeps its old Serial, so it still prints in this pass.
                Data_UpDate("Stock_G", "[Serial] = 'P'", " Where [Number] = " & NumRec & " And [Num] = " & .Rows(w)("Num").ToString)
                If .Rows(w)("TypeE").ToString = "X" Then
                    If DatabaseType = 0 Then
                        Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_C] Where [Code] = @Code", GSQLConnection)
                        Adapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(w)("Code").ToString)
                        Adapt.Fill(DS, "Stock_C")
                    ElseIf DatabaseType = 1 Then
                        AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_C] Where [Code] = ?", AccessConnection)
                        AAdapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(w)("Code").ToString)
                        AAdapt.Fill(DS, "Stock_C")
                    ElseIf DatabaseType = 2 Then
                        MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_C Where Code = @Code", MySQLConnection)
                        MAdapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(w)("Code").ToString)
                        MAdapt.Fill(DS, "Stock_C")
                    End If
                    For z = 0 To DS.Tables("Stock_C").Rows.Count - 1 'Stock_C
                        If DatabaseType = 0 Then
                            ' On SQL Server, Gather is compared with the string 'True'. The other
                            ' databases use the boolean literal.
                            Data_UpDate("Stock_G", "[Serial] = 'P'", " Where [Number] = " & NumRec & " And [Gather] = 'True' And [NumCode] = " & DS.Tables("Stock_C").Rows(z)("Number").ToString)
                        Else
                            Data_UpDate("Stock_G", "[Serial] = 'P'", " Where [Number] = " & NumRec & " And [Gather] = True And [NumCode] = " & DS.Tables("Stock_C").Rows(z)("Number").ToString)
                        End If
                    Next z
                    ' Cleared so the next combo's rows do not pile onto this one's.
                    DS.Tables("Stock_C").Clear()
                    End If
                ' Val turns a non-numeric Qty into 0. For example, quantities "2" and "1.5" total
                ' 3.5.
                TQ += Val(.Rows(w)("Qty").ToString)
                If Users_Check(27) = True Then
                    ' Box heights match how far i advances. Without a note, 30 + 30 = 60. With a
                    ' note, a further 30 gives 90.
                    If .Rows(w)("Note").ToString <> "" Then : IndexF = 90 : Else : IndexF = 60 : End If
                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, IndexF)) : sf.Alignment = StringAlignment.Center : e.Graphics.DrawString(.Rows(w)("Qty").ToString, CodefontTT, Brushes.Black, New RectangleF(5, i, 50, IndexF), sf)
                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, IndexF)) : sf.Alignment = StringAlignment.Near
                    If .Rows(w)("TypeE").ToString = "X" Then : e.Graphics.DrawString("* " & .Rows(w)("Name").ToString & " *", CodefontTT, Brushes.Black, New RectangleF(55, i, 215, 30), sf) : Else : e.Graphics.DrawString(.Rows(w)("Name").ToString, CodefontTT, Brushes.Black, New RectangleF(55, i, 215, 30), sf) : End If
                    If DatabaseType = 0 Then
                        Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_A] Where [Code] = @Code", GSQLConnection)
                        Adapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(w)("Code").ToString)
                        Adapt.Fill(DS, "Stock_A")
                    ElseIf DatabaseType = 1 Then
                        AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_A] Where [Code] = ?", AccessConnection)
                        AAdapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(w)("Code").ToString)
                        AAdapt.Fill(DS, "Stock_A")
                    ElseIf DatabaseType = 2 Then
                        MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_A Where Code = @Code", MySQLConnection)
                        MAdapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(w)("Code").ToString)
                        MAdapt.Fill(DS, "Stock_A")
                    End If
                    ' Rows(0) must belong to this item, which is why the table is cleared after
                    ' each use.
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        sf.Alignment = StringAlignment.Far : e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0)("NameE").ToString, CodefontTT, Brushes.Black, New RectangleF(55, i + 30, 215, 30), sf)
                    End If
                    DS.Tables("Stock_A").Clear() : i += 30
                    If .Rows(w)("Note").ToString <> "" Then
                        sf.Alignment = StringAlignment.Near : e.Graphics.DrawString(.Rows(w)("Note").ToString, CodefontTT, Brushes.Black, New RectangleF(55, i + 30, 215, 30), sf) : i += 30
                    End If
                Else
                    ' The box is 30 tall, or 60 with a note, matching the 30-pixel step at the end
                    ' of the row plus 30 for a note.
                    If .Rows(w)("Note").ToString <> "" Then : IndexF = 60 : Else : IndexF = 30 : End If
                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, IndexF)) : sf.Alignment = StringAlignment.Center : e.Graphics.DrawString(.Rows(w)("Qty").ToString, CodefontTT, Brushes.Black, New RectangleF(5, i, 50, IndexF), sf)
                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, IndexF)) : sf.Alignment = StringAlignment.Near
                    If .Rows(w)("TypeE").ToString = "X" Then : e.Graphics.DrawString("* " & .Rows(w)("Name").ToString & " *", CodefontTT, Brushes.Black, New RectangleF(55, i, 215, 30), sf) : Else : e.Graphics.DrawString(.Rows(w)("Name").ToString, CodefontTT, Brushes.Black, New RectangleF(55, i, 215, 30), sf) : End If
                    If .Rows(w)("Note").ToString <> "" Then
                        sf.Alignment = StringAlignment.Near : e.Graphics.DrawString(.Rows(w)("Note").ToString, CodefontTT, Brushes.Black, New RectangleF(55, i + 30, 215, 30), sf) : i += 30
                    End If
                End If
                i += 30
                End If
            Next w
            End With
        ' The total quantity and the copy line share one row. The copy text is right-aligned
        ' across the full width.
        sf.Alignment = StringAlignment.Center : e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, 20)) : e.Graphics.DrawString(TQ, Codefont, Brushes.Black, New RectangleF(5, i, 50, 20), sf)
        If Send = False Then
            sf.Alignment = StringAlignment.Near : e.Graphics.DrawString("طلب " & CPay & " نسخة / الرقم : " & PayTime, Codefont, Brushes.Black, New RectangleF(5, i, 265, 20), sf)
        Else
            sf.Alignment = StringAlignment.Near : e.Graphics.DrawString(CPay & " نسخة / الرقم : " & PayTime, Codefont, Brushes.Black, New RectangleF(5, i, 265, 20), sf)
        End If
        sf.Alignment = StringAlignment.Center
        ' The date and user line sits 20 below the total row.
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & UserName : e.Graphics.DrawString(gStr, Codefont, Brushes.Black, New RectangleF(5, i + 20, 265, 20), sf)
        ' The note takes rows i+40 to i+80. Raising i by 40 pushes the section list below it to
        ' i+80.
        If Note <> "" Then : sf.Alignment = StringAlignment.Center : e.Graphics.DrawString(Note, Namefont, Brushes.Black, New RectangleF(5, i + 40, 265, 40), sf) : i += 40 : End If
        gStr = ""
        ' Lists every other section in Sections so the kitchen knows the order has items
        ' elsewhere.
        For w = 0 To Sections.Items.Count - 1
            If Sections.Items(w) <> Section Then
                If gStr = "" Then : gStr = "* يوجد " & Sections.Items(w) : Else : gStr = gStr & " - " & Sections.Items(w) : End If
            End If
        Next
        If gStr <> "" Then : gStr = gStr & " *" : e.Graphics.DrawString(gStr, Codefont, Brushes.Black, New RectangleF(5, i + 40, 265, 20), sf) : End If
        ' The ticket is always a single page.
        e.HasMorePages = False
    End Sub
End Module
