Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports Microsoft.Win32
Partial Module Module7
    ''' <summary>
    ''' Lists in Sections each ACC_Z Ras value that at least one order item belongs to. A non-empty
    ''' PrintName narrows ACC_Z to that user; an empty one takes every row with a non-empty
    ''' UserName.
    ''' </summary>
    Private Sub Fill_Sections(ByVal PrintName As String)
        ' Any failing statement is skipped and execution goes on. A missing table or closed
        ' connection therefore yields an empty or partial list instead of an error.
        On Error Resume Next
        Dim i, j, k, n As Integer
        Dim FF As Boolean
        If Users_ACC_T_Num2 <> 0 Then
            Data_Delete("Stock_G", " Where [Number] = " & NumRec & " And [TypeE] = 'X'")
            If DS.Tables("Stock_G").Rows.Count > 0 Then
                ' The next number follows the last loaded row: a last Num of "14" gives 15. Val
                ' turns an empty or non-numeric value into 0, which gives 1. With no rows, NumP
                ' keeps its earlier value.
                NumP = Val(DS.Tables("Stock_G").Rows(DS.Tables("Stock_G").Rows.Count - 1).Item("Num").ToString) + 1
            End If
            For i = 0 To DS.Tables("Stock_G").Rows.Count - 1
                ' And does not short-circuit, so every column is read for each row. The Gather
                ' text is converted to Boolean and must read as True or False.
                If DS.Tables("Stock_G").Rows(i).Item("Code").ToString <> "" And DS.Tables("Stock_G").Rows(i).Item("Gather").ToString And DS.Tables("Stock_G").Rows(i).Item("Serial").ToString <> "P" And DS.Tables("Stock_G").Rows(i).Item("Serial").ToString <> "PP" Then
                    Add_Items_Gather(NumRec, "نقاط البيع", SMoney, SolM, Send, DS.Tables("Stock_G").Rows(i).Item("NumCode").ToString, DS.Tables("Stock_G").Rows(i).Item("Stock").ToString, "", "", "", Val(DS.Tables("Stock_G").Rows(i).Item("Qty").ToString), False, 0, True, SDate, DS.Tables("Stock_G").Rows(i).Item("Serial").ToString)
                End If
            Next
        End If
        Sections.Items.Clear()
        If PrintName = "" Then
            ' DatabaseType 0 uses SQL Server, 1 Access through OLE DB, and 2 MySQL; each branch
            ' runs the same query.
            If DatabaseType = 0 Then
                Adapt = New SqlDataAdapter("SELECT * FROM [ACC_Z] Where [UserName] <> ''", GSQLConnection)
                Adapt.Fill(DS, "ACC_Z")
            ElseIf DatabaseType = 1 Then
                AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_Z] Where [UserName] <> ''", AccessConnection)
                AAdapt.Fill(DS, "ACC_Z")
            ElseIf DatabaseType = 2 Then
                MAdapt = New MySqlDataAdapter("SELECT * FROM ACC_Z Where UserName <> ''", MySQLConnection)
                MAdapt.Fill(DS, "ACC_Z")
            End If
        Else
            If DatabaseType = 0 Then
                Adapt = New SqlDataAdapter("SELECT * FROM [ACC_Z] Where [UserName] = @UserName", GSQLConnection)
                Adapt.SelectCommand.Parameters.AddWithValue("@UserName", PrintName)
                Adapt.Fill(DS, "ACC_Z")
            ElseIf DatabaseType = 1 Then
                AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_Z] Where [UserName] = ?", AccessConnection)
                ' OleDb binds parameters by position to "?", so the name given here is ignored.
                ' The order of AddWithValue calls must match the order of the placeholders.
                AAdapt.SelectCommand.Parameters.AddWithValue("@UserName", PrintName)
                AAdapt.Fill(DS, "ACC_Z")
            ElseIf DatabaseType = 2 Then
                MAdapt = New MySqlDataAdapter("SELECT * FROM ACC_Z Where UserName = @UserName", MySQLConnection)
                MAdapt.SelectCommand.Parameters.AddWithValue("@UserName", PrintName)
                MAdapt.Fill(DS, "ACC_Z")
            End If
        End If
        For n = 0 To DS.Tables("ACC_Z").Rows.Count - 1
            Section = DS.Tables("ACC_Z").Rows(n).Item("Ras").ToString
            For j = 0 To DS.Tables("Stock_G").Rows.Count - 1
                ' When Users_ACC_T_Num2 is 0 this test fails for every row. Gathered items then
                ' drop to the ElseIf and are matched only on their own Mensure, without reading
                ' Stock_C.
                If DS.Tables("Stock_G").Rows(j).Item("Code").ToString <> "" And DS.Tables("Stock_G").Rows(j).Item("Gather").ToString And DS.Tables("Stock_G").Rows(j).Item("Serial").ToString <> "P" And DS.Tables("Stock_G").Rows(j).Item("Serial").ToString <> "PP" And Users_ACC_T_Num2 <> 0 Then
                    If DatabaseType = 0 Then
                        Adapt = New SqlDataAdapter("SELECT * FROM [Stock_C] Where [Number] = @Number", GSQLConnection)
                        Adapt.SelectCommand.Parameters.AddWithValue("@Number", DS.Tables("Stock_G").Rows(j).Item("NumCode"))
                        Adapt.Fill(DS, "Stock_C")
                    ElseIf DatabaseType = 1 Then
                        AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_C] Where [Number] = ?", AccessConnection)
                        AAdapt.SelectCommand.Parameters.AddWithValue("@Number", DS.Tables("Stock_G").Rows(j).Item("NumCode"))
                        AAdapt.Fill(DS, "Stock_C")
                    ElseIf DatabaseType = 2 Then
                        MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_C Where Number = @Number", MySQLConnection)
                        MAdapt.SelectCommand.Parameters.AddWithValue("@Number", DS.Tables("Stock_G").Rows(j).Item("NumCode"))
                        MAdapt.Fill(DS, "Stock_C")
                    End If
                    FF = False
                    For k = 0 To DS.Tables("Stock_C").Rows.Count - 1
                        ' One component in this section is enough. Exit For leaves only the
                        ' component loop.
                        If DS.Tables("Stock_C").Rows(k).Item("Mensure").ToString = Section Then
                            Sections.Items.Add(Section)
                            FF = True
                            Exit For
                        End If
                    Next k
                    ' A gathered item whose components name no matching Mensure is still routed by
                    ' its own Mensure.
                    If FF = False And DS.Tables("Stock_G").Rows(j).Item("Mensure").ToString = Section Then
                        Sections.Items.Add(Section)
                        Exit For
                    End If
                    ' Fill adds rows to an existing DataSet table, so Stock_C is emptied after
                    ' each item. Otherwise the next item's components would be tested together
                    ' with this one's.
                    DS.Tables("Stock_C").Clear()
                ElseIf DS.Tables("Stock_G").Rows(j).Item("Code").ToString <> "" And DS.Tables("Stock_G").Rows(j).Item("Serial").ToString <> "P" And DS.Tables("Stock_G").Rows(j).Item("Serial").ToString <> "PP" Then
                    If DS.Tables("Stock_G").Rows(j).Item("Mensure").ToString = Section Then
                        Sections.Items.Add(Section)
                        Exit For
                    End If
                End If
            Next j
        Next n
        ' Emptied for the same append reason, so the next call starts with only the ACC_Z rows it
        ' loads itself.
        DS.Tables("ACC_Z").Clear()
    End Sub
    ''' <summary>
    ''' Works like Fill_Sections but for sources. Gathered items are resolved through their Stock_C
    ''' components to the Source column of Stock_A.
    ''' </summary>
    Private Sub Fill_Sources(ByVal PrintName As String)
        On Error Resume Next
        Dim i, j, k As Integer
        Dim FF As Boolean
        Sources.Items.Clear()
        If PrintName = "" Then
            If DatabaseType = 0 Then
                Adapt = New SqlDataAdapter("SELECT * FROM [ACC_Z] Where [UserName] <> ''", GSQLConnection)
                Adapt.Fill(DS, "ACC_Z")
            ElseIf DatabaseType = 1 Then
                AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_Z] Where [UserName] <> ''", AccessConnection)
                AAdapt.Fill(DS, "ACC_Z")
            ElseIf DatabaseType = 2 Then
                MAdapt = New MySqlDataAdapter("SELECT * FROM ACC_Z Where UserName <> ''", MySQLConnection)
                MAdapt.Fill(DS, "ACC_Z")
            End If
        Else
            If DatabaseType = 0 Then
                Adapt = New SqlDataAdapter("SELECT * FROM [ACC_Z] Where [UserName] = @UserName", GSQLConnection)
                Adapt.SelectCommand.Parameters.AddWithValue("@UserName", PrintName)
                Adapt.Fill(DS, "ACC_Z")
            ElseIf DatabaseType = 1 Then
                AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_Z] Where [UserName] = ?", AccessConnection)
                AAdapt.SelectCommand.Parameters.AddWithValue("@UserName", PrintName)
                AAdapt.Fill(DS, "ACC_Z")
            ElseIf DatabaseType = 2 Then
                MAdapt = New MySqlDataAdapter("SELECT * FROM ACC_Z Where UserName = @UserName", MySQLConnection)
                MAdapt.SelectCommand.Parameters.AddWithValue("@UserName", PrintName)
                MAdapt.Fill(DS, "ACC_Z")
            End If
        End If
        For i = 0 To DS.Tables("ACC_Z").Rows.Count - 1
            Source = DS.Tables("ACC_Z").Rows(i).Item("Ras").ToString
            For j = 0 To DS.Tables("Stock_G").Rows.Count - 1
                ' Unlike Fill_Sections, rows with Serial "P" are counted here; only "PP" is
                ' excluded.
                If DS.Tables("Stock_G").Rows(j).Item("Code").ToString <> "" And DS.Tables("Stock_G").Rows(j).Item("Gather").ToString And DS.Tables("Stock_G").Rows(j).Item("Serial").ToString <> "PP" And Users_ACC_T_Num2 <> 0 Then
                    If DatabaseType = 0 Then
                        Adapt = New SqlDataAdapter("SELECT * FROM [Stock_C] Where [Number] = @Number", GSQLConnection)
                        Adapt.SelectCommand.Parameters.AddWithValue("@Number", DS.Tables("Stock_G").Rows(j).Item("NumCode"))
                        Adapt.Fill(DS, "Stock_C")
                    ElseIf DatabaseType = 1 Then
                        AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_C] Where [Number] = ?", AccessConnection)
                        AAdapt.SelectCommand.Parameters.AddWithValue("@Number", DS.Tables("Stock_G").Rows(j).Item("NumCode"))
                        AAdapt.Fill(DS, "Stock_C")
                    ElseIf DatabaseType = 2 Then
                        MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_C Where Number = @Number", MySQLConnection)
                        MAdapt.SelectCommand.Parameters.AddWithValue("@Number", DS.Tables("Stock_G").Rows(j).Item("NumCode"))
                        MAdapt.Fill(DS, "Stock_C")
                    End If
                    FF = False
                    For k = 0 To DS.Tables("Stock_C").Rows.Count - 1
                        If DatabaseType = 0 Then
                            ' One Stock_A lookup runs per component until a match is found.
                            Adapt = New SqlDataAdapter("SELECT * FROM [Stock_A] Where [Code] = @Code", GSQLConnection)
                            Adapt.SelectCommand.Parameters.AddWithValue("@Code", DS.Tables("Stock_C").Rows(k).Item("Code").ToString)
                            Adapt.Fill(DS, "Stock_A")
                        ElseIf DatabaseType = 1 Then
                            AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_A] Where [Code] = ?", AccessConnection)
                            AAdapt.SelectCommand.Parameters.AddWithValue("@Code", DS.Tables("Stock_C").Rows(k).Item("Code").ToString)
                            AAdapt.Fill(DS, "Stock_A")
                        ElseIf DatabaseType = 2 Then
                            MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_A Where Code = @Code", MySQLConnection)
                            MAdapt.SelectCommand.Parameters.AddWithValue("@Code", DS.Tables("Stock_C").Rows(k).Item("Code").ToString)
                            MAdapt.Fill(DS, "Stock_A")
                        End If
                        ' AndAlso keeps Rows(0) from being read when the code has no Stock_A row.
                        If DS.Tables("Stock_A").Rows.Count > 0 AndAlso DS.Tables("Stock_A").Rows(0).Item("Source").ToString = Source Then
                            Sources.Items.Add(Source)
                            FF = True
                            ' Stock_A is cleared on both the match and the no-match path. Only
                            ' Rows(0) is compared, and a leftover row would stay in that position.
                            DS.Tables("Stock_A").Clear()
                            Exit For
                        End If
                        DS.Tables("Stock_A").Clear()
                    Next k
                    ' For sources, the item's own value is read from its BarCode column. This
                    ' fallback runs only when no component matched.
                    If FF = False And DS.Tables("Stock_G").Rows(j).Item("BarCode").ToString = Source Then
                        Sources.Items.Add(Source)
                        Exit For
                    End If
                    DS.Tables("Stock_C").Clear()
                ElseIf DS.Tables("Stock_G").Rows(j).Item("Code").ToString <> "" And DS.Tables("Stock_G").Rows(j).Item("Serial").ToString <> "PP" Then
                    If DS.Tables("Stock_G").Rows(j).Item("BarCode").ToString = Source Then
                        Sources.Items.Add(Source)
                        Exit For
                    End If
                End If
            Next j
        Next i
        ' Emptied so the next call's Fill does not add to these rows.
        DS.Tables("ACC_Z").Clear()
    End Sub
    ''' <summary>
    ''' Draws the one-page Arabic receipt from the module fields. PayTime, PayE, CodeInv, Customer,
    ''' the totals and the names must be set before printing.
    ''' </summary>
    Private Sub PrintPageHandler_A1(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' A failing draw is skipped, so the rest of the receipt still prints.
        On Error Resume Next
        Dim SF5 As New Font("Tahoma", 8)
        Dim Font2 As New Font("Tahoma", 8, FontStyle.Bold)
        Dim stringFormat3 As New StringFormat
        stringFormat3.Alignment = StringAlignment.Center
        stringFormat3.LineAlignment = StringAlignment.Center
        stringFormat3.Trimming = StringTrimming.EllipsisCharacter
        stringFormat3.FormatFlags = StringFormatFlags.DirectionRightToLeft
        '**************Print By Arabic**************
        stringFormat3.Alignment = StringAlignment.Far
        e.Graphics.DrawString("الرقم : " & PayTime, SF5, Brushes.Black, 30, 10, stringFormat3)
        ' A PayE other than Cash, Credit or Debit prints no payment label.
        If PayE = "Cash" Then
            e.Graphics.DrawString("(نقداً)", SF5, Brushes.Black, 220, 10, stringFormat3)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(بطاقة إئتمان)", SF5, Brushes.Black, 180, 10, stringFormat3)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(على الحساب)", SF5, Brushes.Black, 175, 10, stringFormat3)
        End If
        ' With DirectionRightToLeft set, Near aligns text to the right edge of each rectangle and
        ' Far to the left.
        stringFormat3.Alignment = StringAlignment.Near
        ' CodeInv 8 prints a table, and 9 or 10 prints a customer; any other value leaves this
        ' line blank. SName is added only for Debit tables.
        If CodeInv = 8 Then
            If PayE = "Debit" Then
                e.Graphics.DrawString("الطاولة : " & Customer & " - " & SName, Font2, Brushes.Black, New RectangleF(5, 30, 260, 20), stringFormat3)
            Else
                e.Graphics.DrawString("الطاولة : " & Customer, Font2, Brushes.Black, New RectangleF(5, 30, 260, 20), stringFormat3)
            End If
        ElseIf CodeInv = 9 Then
            e.Graphics.DrawString("الزبون : " & Customer, Font2, Brushes.Black, New RectangleF(5, 30, 260, 20), stringFormat3)
        ElseIf CodeInv = 10 Then
            e.Graphics.DrawString("الزبون : " & Customer, Font2, Brushes.Black, New RectangleF(5, 30, 260, 20), stringFormat3)
        End If
        gStr = "باقي : " & t_Mensure
        ' The three boxes sit side by side: 5+65=70, 70+100=170, 170+100=270, matching the
        ' 265-wide rows below. Read right to left, SolNet comes first.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 50, 65, 20))
        e.Graphics.DrawString(gStr, Font2, Brushes.Black, New RectangleF(5, 50, 65, 20), stringFormat3)

        gStr = "مقبوض : " & t_Color
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(70, 50, 100, 20))
        e.Graphics.DrawString(gStr, Font2, Brushes.Black, New RectangleF(70, 50, 100, 20), stringFormat3)

        gStr = "مجموع : " & SolNet
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(170, 50, 100, 20))
        e.Graphics.DrawString(gStr, Font2, Brushes.Black, New RectangleF(170, 50, 100, 20), stringFormat3)

        stringFormat3.Alignment = StringAlignment.Center
        If SalesMan <> "" Then
            e.Graphics.DrawString("المضيف : " & SalesMan, Font2, Brushes.Black, New RectangleF(5, 70, 265, 30), stringFormat3)
        End If
        ' Date and time are taken when the page is drawn, not from SDate, and use the current
        ' culture's short formats.
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & UserName
        e.Graphics.DrawString(gStr, Font2, Brushes.Black, New RectangleF(5, 90, 265, 30), stringFormat3)
        ' The whole receipt is drawn on this one page; no further page is requested.
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' English version of the same receipt, laid out left to right. Its boxes hold SolNet, t_Color
    ''' and t_Mensure from left to right, the reverse of the Arabic layout.
    ''' </summary>
    Private Sub PrintPageHandler_E1(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        On Error Resume Next
        Dim SF5 As New Font("Tahoma", 8)
        Dim Font2 As New Font("Tahoma", 8, FontStyle.Bold)
        Dim stringFormat3 As New StringFormat
        stringFormat3.Alignment = StringAlignment.Center
        stringFormat3.LineAlignment = StringAlignment.Center
        stringFormat3.Trimming = StringTrimming.EllipsisCharacter
        stringFormat3.Alignment = StringAlignment.Near
        e.Graphics.DrawString("No : " & PayTime, SF5, Brushes.Black, 30, 10, stringFormat3)
        If PayE = "Cash" Then
            e.Graphics.DrawString("(CASH)", SF5, Brushes.Black, 220, 10, stringFormat3)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(CREDIT CARD)", SF5, Brushes.Black, 180, 10, stringFormat3)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(CREDIT)", SF5, Brushes.Black, 200, 10, stringFormat3)
        End If
        If CodeInv = 8 Then
            If PayE = "Debit" Then
                e.Graphics.DrawString("Table : " & Customer & " - " & SName, Font2, Brushes.Black, New RectangleF(5, 30, 260, 20), stringFormat3)
            Else
                e.Graphics.DrawString("Table : " & Customer, Font2, Brushes.Black, New RectangleF(5, 30, 260, 20), stringFormat3)
            End If
        ElseIf CodeInv = 9 Then
            e.Graphics.DrawString("Customer : " & Customer, Font2, Brushes.Black, New RectangleF(5, 30, 260, 20), stringFormat3)
        ElseIf CodeInv = 10 Then
            e.Graphics.DrawString("Customer : " & Customer, Font2, Brushes.Black, New RectangleF(5, 30, 260, 20), stringFormat3)
        End If
        ' The boxes again span 5 to 270: 5+100=105, 105+100=205, 205+65=270.
        gStr = "Req : " & SolNet
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 50, 100, 20))
        e.Graphics.DrawString(gStr, Font2, Brushes.Black, New RectangleF(5, 50, 100, 20), stringFormat3)
        gStr = "Rec : " & t_Color
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(105, 50, 100, 20))
        e.Graphics.DrawString(gStr, Font2, Brushes.Black, New RectangleF(105, 50, 100, 20), stringFormat3)
        gStr = "Ref : " & t_Mensure
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(205, 50, 65, 20))
        e.Graphics.DrawString(gStr, Font2, Brushes.Black, New RectangleF(205, 50, 65, 20), stringFormat3)
        stringFormat3.Alignment = StringAlignment.Center
        If SalesMan <> "" Then
            e.Graphics.DrawString("Waiter : " & SalesMan, Font2, Brushes.Black, New RectangleF(5, 70, 265, 30), stringFormat3)
        End If
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & UserName
        e.Graphics.DrawString(gStr, Font2, Brushes.Black, New RectangleF(5, 90, 265, 30), stringFormat3)
        e.HasMorePages = False
    End Sub
End Module
