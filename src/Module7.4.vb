Imports System.Drawing.Printing
Imports System.Math
Imports System.Management
Imports System.IO
Imports System.IO.Ports
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient

Partial Module Module7

    ''' <summary>
    ''' This is the PrintPage handler for the receipt. It reads module-level order state (CodeInv,
    ''' Customer, PayE, Total, MVAT, SolH, SolNet and others) and takes the item lines from
    ''' DS.Tables("Stock_G"). C is the running vertical position, and every block adds its own
    ''' height to it. The layout is 265 units wide, starting at x = 5.
    ''' </summary>
    Private Sub PrintPageHandler_A2(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        ' A failing statement, such as a missing DataSet table, a database error or an unreadable
        ' logo file, is skipped and drawing carries on. The receipt can then come out with
        ' sections missing rather than raising an error.
        On Error Resume Next

        Dim gAmount, T_Total1, T_Total2, T_Total3 As Double

        Dim C1 As Integer

        Dim Font8, FontB8, FontB14, FontB10 As Drawing.Font

        Dim sF As Drawing.StringFormat

        C1 = 0

        Font8 = New Drawing.Font("Tahoma", 8)

        FontB8 = New Drawing.Font("Tahoma", 8, FontStyle.Bold)

        FontB14 = New Drawing.Font("Tahoma", 14, FontStyle.Bold)

        FontB10 = New Drawing.Font("Tahoma", 10, FontStyle.Bold)

        sF = New Drawing.StringFormat

        sF.Alignment = StringAlignment.Center

        sF.LineAlignment = StringAlignment.Center

        sF.Trimming = StringTrimming.EllipsisCharacter

        ' With DirectionRightToLeft, Near aligns to the right edge and Far to the left. The item
        ' columns therefore run from the name at the right, through quantity and unit price, to
        ' the line total at the left. Labels sit on the right and amounts on the left.
        sF.FormatFlags = StringFormatFlags.DirectionRightToLeft

        sF.Alignment = StringAlignment.Center

        ' The logo is drawn 135 by 100 at y = 5, so the header starts at 110. Without a logo the
        ' header starts at 10.
        If System.IO.File.Exists(Application.StartupPath & "\Logo.Png") Then

            e.Graphics.DrawImage(System.Drawing.Image.FromFile(Application.StartupPath & "\Logo.Png"), 70, 5, 135, 100)

            C = 110

        Else

            C = 10

        End If

        ' The large first header line prints only when there is no logo.
        If Users_ACC_T_Users_Header(0) <> "" And C = 10 Then

            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), FontB14, System.Drawing.Brushes.Black, New RectangleF(5, C, 265, 20), sF) : C += 20

        End If

        If Users_ACC_T_Users_Header(1) <> "" Then

            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 265, 15), sF) : C += 15

        End If

        If Users_ACC_T_Users_Header(2) <> "" Then

            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 265, 15), sF) : C += 15

        End If

        If Users_ACC_T_Users_Header(3) <> "" Then

            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 265, 15), sF) : C += 15

        End If

        If Users_ACC_T_Users_Header(4) <> "" Then

            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 265, 15), sF) : C += 15

        End If

        ' CodeInv 8 prints a table number, 9 a takeaway order and 10 a delivery order. Each draws
        ' its own header row for the item grid.
        If CodeInv = 8 Then
            sF.Alignment = StringAlignment.Far : C += 10
            e.Graphics.DrawString("طاولة رقم : " & Customer, FontB14, System.Drawing.Brushes.Black, 40, C, sF)
            ' PayE is matched against "Cash", "Credit" and "Debit". Any other value prints no
            ' payment tag. The x positions differ to fit each tag's width.
            If PayE = "Cash" Then
                e.Graphics.DrawString("(نقداً)", Font8, System.Drawing.Brushes.Black, 220, C, sF)
            ElseIf PayE = "Credit" Then
                e.Graphics.DrawString("(بطاقة إئتمان)", Font8, System.Drawing.Brushes.Black, 180, C, sF)
            ElseIf PayE = "Debit" Then
                e.Graphics.DrawString("(على الحساب)", Font8, System.Drawing.Brushes.Black, 175, C, sF)
            End If
            ' For table orders, CCode is printed on the persons line. For delivery orders, the
            ' same field is used further down as an ACC_B code.
            If CCode <> "" Then
                C += 20
                sF.Alignment = StringAlignment.Near
                e.Graphics.DrawString("عدد الأشخاص : " & CCode, Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 260, 20), sF)
            End If
            e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C + 20, 265, 1))
            ' A nonzero Pay is looked up as an ACC_B Number, and that row's Name is printed on the
            ' VIP line.
            If Pay <> 0 Then
                Read_To_DataSet("SELECT * FROM [ACC_B] Where [Number] = " & Pay, "ACC_B", DS)
                If DS.Tables("ACC_B").Rows.Count > 0 Then
                    C += 20 : sF.Alignment = StringAlignment.Center
                    e.Graphics.DrawString("زبون VIP : " & DS.Tables("ACC_B").Rows(0)("Name").ToString, FontB8, System.Drawing.Brushes.Black, New RectangleF(5, C, 260, 20), sF)
                End If
                ' The ACC_B table in the shared DS is emptied after the lookup.
                DS.Tables("ACC_B").Clear()
            End If
            If PayE = "Debit" Then
                C += 20 : sF.Alignment = StringAlignment.Center
                e.Graphics.DrawString("الحساب : " & SName, FontB8, System.Drawing.Brushes.Black, New RectangleF(5, C, 260, 20), sF)
            End If
            ' The date and SalesMan share one rectangle. Far and Near put them at opposite ends of
            ' the same line.
            sF.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Now.ToShortDateString, FontB8, System.Drawing.Brushes.Black, New RectangleF(5, C + 20, 260, 30), sF)
            sF.Alignment = StringAlignment.Near
            e.Graphics.DrawString("المضيف : " & SalesMan, Font8, System.Drawing.Brushes.Black, New RectangleF(5, C + 20, 260, 30), sF)
            ' When Users_EmpChk(93) is set, each column is drawn as a boxed cell. Otherwise a
            ' 1-unit-high rectangle rules a line across the full width. Every header and item row
            ' below follows the same rule.
            If Users_EmpChk(93) = False Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C + 50, 265, 1))
            End If
            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C + 50, 50, 20))
            End If
            sF.Alignment = StringAlignment.Center
            e.Graphics.DrawString("إجمالي", FontB8, System.Drawing.Brushes.Black, New RectangleF(5, C + 50, 50, 20), sF)
            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(55, C + 50, 45, 20))
            End If
            sF.Alignment = StringAlignment.Center
            e.Graphics.DrawString("إفرادي", FontB8, System.Drawing.Brushes.Black, New RectangleF(55, C + 50, 45, 20), sF)
            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(100, C + 50, 30, 20))
            End If
            sF.Alignment = StringAlignment.Center
            e.Graphics.DrawString("كمية", FontB8, System.Drawing.Brushes.Black, New RectangleF(100, C + 50, 30, 20), sF)
            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(130, C + 50, 140, 20))
            End If
            sF.Alignment = StringAlignment.Center
            e.Graphics.DrawString("الصنف", FontB8, System.Drawing.Brushes.Black, New RectangleF(130, C + 50, 140, 20), sF)
            ' The column headings sit at C + 50 and are 20 high, so adding 70 starts the items
            ' just below them.
            C += 70
        ElseIf CodeInv = 9 Then
            ' Users_Check(16) adds the banner line above the order number.
            If Users_Check(16) Then
                e.Graphics.DrawString("*** سفري ***", FontB14, System.Drawing.Brushes.Black, New RectangleF(5, C, 265, 30), sF)
                C += 30
            End If
            sF.Alignment = StringAlignment.Far : C += 10
            e.Graphics.DrawString("رقم : " & PayTime, FontB14, System.Drawing.Brushes.Black, 40, C, sF)
            If PayE = "Cash" Then
                e.Graphics.DrawString("(نقداً)", Font8, System.Drawing.Brushes.Black, 220, C, sF)
            ElseIf PayE = "Credit" Then
                e.Graphics.DrawString("(بطاقة إئتمان)", Font8, System.Drawing.Brushes.Black, 180, C, sF)
            ElseIf PayE = "Debit" Then
                e.Graphics.DrawString("(على الحساب)", Font8, System.Drawing.Brushes.Black, 175, C, sF)
            End If
            e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C + 20, 265, 1))
            sF.Alignment = StringAlignment.Near
            e.Graphics.DrawString("الزبون : " & Customer, FontB8, System.Drawing.Brushes.Black, New RectangleF(5, C + 20, 260, 30), sF)
            If Users_EmpChk(93) = False Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C + 50, 265, 1))
            End If
            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C + 50, 50, 20))
            End If
            sF.Alignment = StringAlignment.Center
            e.Graphics.DrawString("إجمالي", FontB8, System.Drawing.Brushes.Black, New RectangleF(5, C + 50, 50, 20), sF)
            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(55, C + 50, 45, 20))
            End If
            sF.Alignment = StringAlignment.Center
            e.Graphics.DrawString("إفرادي", FontB8, System.Drawing.Brushes.Black, New RectangleF(55, C + 50, 45, 20), sF)
            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(100, C + 50, 30, 20))
            End If
            sF.Alignment = StringAlignment.Center
            e.Graphics.DrawString("كمية", FontB8, System.Drawing.Brushes.Black, New RectangleF(100, C + 50, 30, 20), sF)
            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(130, C + 50, 140, 20))
            End If
            sF.Alignment = StringAlignment.Center
            e.Graphics.DrawString("الصنف", FontB8, System.Drawing.Brushes.Black, New RectangleF(130, C + 50, 140, 20), sF)
            C += 70
        ElseIf CodeInv = 10 Then
            If Users_Check(16) Then
                e.Graphics.DrawString("*** توصيل ***", FontB14, System.Drawing.Brushes.Black, New RectangleF(5, C, 265, 30), sF)
                C += 30
            End If
            sF.Alignment = StringAlignment.Far : C += 10
            e.Graphics.DrawString("رقم : " & PayTime, FontB14, System.Drawing.Brushes.Black, 40, C, sF)
            If PayE = "Cash" Then
                e.Graphics.DrawString("(نقداً)", Font8, System.Drawing.Brushes.Black, 220, C, sF)
            ElseIf PayE = "Credit" Then
                e.Graphics.DrawString("(بطاقة إئتمان)", Font8, System.Drawing.Brushes.Black, 180, C, sF)
            ElseIf PayE = "Debit" Then
                e.Graphics.DrawString("(على الحساب)", Font8, System.Drawing.Brushes.Black, 175, C, sF)
            End If
            e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C + 20, 265, 1))
            sF.Alignment = StringAlignment.Near
            e.Graphics.DrawString("الزبون : " & Customer, FontB8, System.Drawing.Brushes.Black, New RectangleF(5, C + 20, 260, 30), sF)
            ' The column headings for delivery orders go below the optional address line, so C
            ' moves here instead of using fixed offsets.
            C += 50
            ' The delivery address line is Note when Note is set. Only when Note is empty is it
            ' built from the customer's account.
            gStr = Note
            ' For Debit, the ACC_A row matched by SCode gives Addr3, Addr4, Addr6 and Phone3.
            ' Non-empty parts are joined with " / ". For example, "Main St", "", "Floor 2" and
            ' "555" give "Main St / Floor 2 / 555". Single quotes are doubled to keep SCode inside
            ' the SQL string literal.
            If PayE = "Debit" And gStr = "" Then
                Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "'", "ACC_A", DS)
                If DS.Tables("ACC_A").Rows.Count > 0 Then
                    gStr = DS.Tables("ACC_A").Rows(0)("Addr3").ToString
                    If gStr <> "" And DS.Tables("ACC_A").Rows(0)("Addr4").ToString <> "" Then
                        gStr &= " / " & DS.Tables("ACC_A").Rows(0)("Addr4").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0)("Addr4").ToString <> "" Then
                        gStr = DS.Tables("ACC_A").Rows(0)("Addr4").ToString
                    End If
                    If gStr <> "" And DS.Tables("ACC_A").Rows(0)("Addr6").ToString <> "" Then
                        gStr &= " / " & DS.Tables("ACC_A").Rows(0)("Addr6").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0)("Addr6").ToString <> "" Then
                        gStr = DS.Tables("ACC_A").Rows(0)("Addr6").ToString
                    End If
                    If gStr <> "" And DS.Tables("ACC_A").Rows(0)("Phone3").ToString <> "" Then
                        gStr &= " / " & DS.Tables("ACC_A").Rows(0)("Phone3").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0)("Phone3").ToString <> "" Then
                        gStr = DS.Tables("ACC_A").Rows(0)("Phone3").ToString
                    End If
                End If
                DS.Tables("ACC_A").Clear()
            ElseIf NCustomer <> 0 And gStr = "" Then
                Read_To_DataSet("SELECT * FROM [ACC_B] Where [Code] = '" & Replace(CCode, "'", "''") & "'", "ACC_B", DS)
                If DS.Tables("ACC_B").Rows.Count > 0 Then
                    gStr = DS.Tables("ACC_B").Rows(0)("Addr3").ToString
                    If gStr <> "" And DS.Tables("ACC_B").Rows(0)("Addr4").ToString <> "" Then
                        gStr &= " / " & DS.Tables("ACC_B").Rows(0)("Addr4").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0)("Addr4").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0)("Addr4").ToString
                    End If
                    If gStr <> "" And DS.Tables("ACC_B").Rows(0)("Addr5").ToString <> "" Then
                        gStr &= " / " & DS.Tables("ACC_B").Rows(0)("Addr5").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0)("Addr5").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0)("Addr5").ToString
                    End If
                    If gStr <> "" And DS.Tables("ACC_B").Rows(0)("Addr6").ToString <> "" Then
                        gStr &= " / " & DS.Tables("ACC_B").Rows(0)("Addr6").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0)("Addr6").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0)("Addr6").ToString
                    End If
                    If gStr <> "" And DS.Tables("ACC_B").Rows(0)("Phone3").ToString <> "" Then
                        gStr &= " / " & DS.Tables("ACC_B").Rows(0)("Phone3").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0)("Phone3").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0)("Phone3").ToString
                    End If
                End If
                DS.Tables("ACC_B").Clear()
            End If
            If gStr <> "" Then
                sF.Alignment = StringAlignment.Center
                e.Graphics.DrawString(gStr, Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 265, 40), sF)
                C += 40
            End If
            If Users_EmpChk(93) = False Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C, 265, 1))
            End If
            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C, 50, 20))
            End If
            sF.Alignment = StringAlignment.Center
            e.Graphics.DrawString("إجمالي", FontB8, System.Drawing.Brushes.Black, New RectangleF(5, C, 50, 20), sF)
            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(55, C, 45, 20))
            End If
            sF.Alignment = StringAlignment.Center
            e.Graphics.DrawString("إفرادي", FontB8, System.Drawing.Brushes.Black, New RectangleF(55, C, 45, 20), sF)
            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(100, C, 30, 20))
            End If
            sF.Alignment = StringAlignment.Center
            e.Graphics.DrawString("كمية", FontB8, System.Drawing.Brushes.Black, New RectangleF(100, C, 30, 20), sF)
            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(130, C, 140, 20))
            End If
            sF.Alignment = StringAlignment.Center
            e.Graphics.DrawString("الصنف", FontB8, System.Drawing.Brushes.Black, New RectangleF(130, C, 140, 20), sF)
            C += 20
        End If
        If Users_EmpChk(93) = False Then
            e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C, 265, 1))
        End If


        With DS.Tables("Stock_G")

            For X As Integer = 0 To DS.Tables("Stock_G").Rows.Count - 1

                If .Rows(X)("Code").ToString = "" Then Continue For

                If Users_Check(20) Then
                    ' When Users_Check(20) is on, the unit price is shown after the row's percent
                    ' discount. For example, UPrice 12.5 with Discount 10 and Users_Digits 2 gives
                    ' 12.5 - 1.25 = 11.25.
                    T_Total2 = Round(Val(.Rows(X)("UPrice").ToString) - Val(.Rows(X)("UPrice").ToString) * Val(.Rows(X)("Discount").ToString) / 100, Users_Digits)
                Else
                    T_Total2 = Round(Val(.Rows(X)("UPrice").ToString), Users_Digits)
                End If
                T_Total3 = Round(Val(.Rows(X)("Total").ToString), Users_Digits)

                ' Rows with Discount -1 and UPrice 0 are left off the receipt. So are rows with an
                ' empty Code.
                If Val(.Rows(X)("Discount").ToString) = -1 And Val(.Rows(X)("UPrice").ToString) = 0 Then
                    Continue For
                End If

                ' With Users_Check(27), each item takes two 20-unit lines. The second line shows
                ' the Stock_A NameE for the item's code. C moves 20 here and 20 more after the
                ' branch, 40 in all.
                If Users_Check(27) Then

                    C1 = 40
                    If Users_EmpChk(93) Then
                        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C, 50, C1))
                    End If
                    sF.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(CStr(T_Total3), Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 50, C1), sF)
                    If Users_EmpChk(93) Then
                        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(55, C, 45, C1))
                    End If
                    sF.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(CStr(T_Total2), Font8, System.Drawing.Brushes.Black, New RectangleF(55, C, 45, C1), sF)
                    If Users_EmpChk(93) Then
                        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(100, C, 30, C1))
                    End If
                    sF.Alignment = StringAlignment.Center
                    e.Graphics.DrawString(.Rows(X)("Qty").ToString, FontB8, System.Drawing.Brushes.Black, New RectangleF(100, C, 30, C1), sF)
                    If Users_EmpChk(93) Then
                        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(130, C, 140, C1))
                    End If
                    sF.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(.Rows(X)("Name").ToString, Font8, System.Drawing.Brushes.Black, New RectangleF(130, C, 140, 20), sF)

                    ' DatabaseType picks the provider: 0 uses SqlClient, 1 uses OleDb and 2 uses
                    ' MySql. Each fills the same DS table "Stock_A".
                    If DatabaseType = 0 Then
                        Adapt = New SqlDataAdapter("SELECT * FROM [Stock_A] Where [Code] = @Code", GSQLConnection)
                        Adapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(X)("Code").ToString)
                        Adapt.Fill(DS, "Stock_A")
                    ElseIf DatabaseType = 1 Then
                        AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_A] Where [Code] = ?", AccessConnection)
                        AAdapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(X)("Code").ToString)
                        AAdapt.Fill(DS, "Stock_A")
                    ElseIf DatabaseType = 2 Then
                        MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_A Where Code = @Code", MySQLConnection)
                        MAdapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(X)("Code").ToString)
                        MAdapt.Fill(DS, "Stock_A")
                    End If

                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        sF.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0)("NameE").ToString, Font8, System.Drawing.Brushes.Black, New RectangleF(130, C + 20, 140, 20), sF)

                    End If
                    ' The Stock_A table is emptied after each item. If it were not, Fill would
                    ' keep adding rows and Rows(0) would stay on the first item's NameE for every
                    ' later row.
                    DS.Tables("Stock_A").Clear()
                    C += 20
                Else

                    C1 = 20
                    If Users_EmpChk(93) Then
                        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C, 50, C1))
                    End If
                    sF.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(CStr(T_Total3), Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 50, C1), sF)
                    If Users_EmpChk(93) Then
                        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(55, C, 45, C1))
                    End If
                    sF.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(CStr(T_Total2), Font8, System.Drawing.Brushes.Black, New RectangleF(55, C, 45, C1), sF)
                    If Users_EmpChk(93) Then
                        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(100, C, 30, C1))
                    End If
                    sF.Alignment = StringAlignment.Center
                    e.Graphics.DrawString(.Rows(X)("Qty").ToString, FontB8, System.Drawing.Brushes.Black, New RectangleF(100, C, 30, C1), sF)
                    If Users_EmpChk(93) Then
                        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(130, C, 140, C1))
                    End If
                    sF.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(.Rows(X)("Name").ToString, Font8, System.Drawing.Brushes.Black, New RectangleF(130, C, 140, 20), sF)

                End If

                C += 20

                If Users_EmpChk(93) = False Then
                    e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C, 265, 1))
                End If

            Next

        End With

        ' Inside the item loop T_Total2 and T_Total3 held the last printed row's unit price and
        ' line total. Without this reset those values would print below as extra charges.
        T_Total1 = 0 : T_Total2 = 0 : T_Total3 = 0

        ' Extra charges apply to every table order (CodeInv 8), but to CodeInv 9 or 10 only when
        ' Users_ACC_T_Note5 or Users_ACC_T_Note6 is set. A NumDoc value without "%" is a fixed
        ' amount. With "%" it is a percent of Total less SolH. For example, Total 100, SolH 10 and
        ' "5%" give (100 - 10) * 5 / 100 = 4.5. Val reads only the leading number, so text that
        ' does not start with one gives 0.
        If CodeInv = 8 Or (CodeInv = 9 And Users_ACC_T_Note5 <> "") Or (CodeInv = 10 And Users_ACC_T_Note6 <> "") Then  ' أجور إضافية

            If Users_ACC_T_Note2 <> "" And Users_ACC_T_NumDoc2 <> "" Then
                If Users_ACC_T_NumDoc2.IndexOf("%") = -1 Then
                    T_Total1 = Val(Users_ACC_T_NumDoc2)
                Else
                    T_Total1 = Round((Total - SolH) * (Val(Users_ACC_T_NumDoc2.Replace("%", ""))) / 100, Users_Digits)
                End If
            End If

            If Users_ACC_T_Note3 <> "" And Users_ACC_T_NumDoc3 <> "" Then
                If Users_ACC_T_NumDoc3.IndexOf("%") = -1 Then
                    T_Total2 = Val(Users_ACC_T_NumDoc3)
                Else
                    T_Total2 = Round((Total - SolH) * (Val(Users_ACC_T_NumDoc3.Replace("%", ""))) / 100, Users_Digits)
                End If
            End If

            If Users_ACC_T_Note4 <> "" And Users_ACC_T_NumDoc4 <> "" Then
                If Users_ACC_T_NumDoc4.IndexOf("%") = -1 Then
                    T_Total3 = Val(Users_ACC_T_NumDoc4)
                Else
                    T_Total3 = Round((Total - SolH) * (Val(Users_ACC_T_NumDoc4.Replace("%", ""))) / 100, Users_Digits)
                End If
            End If

        End If

        sF.Alignment = StringAlignment.Near
        e.Graphics.DrawString("المجموع", Font8, System.Drawing.Brushes.Black, New RectangleF(65, C, 205, 20), sF)
        e.Graphics.DrawString(CStr(Total), Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 60, 20), sF)
        ' The discount line shows SolH plus Payment with a trailing "-". It is left out when that
        ' sum rounds to 0.
        gAmount = Round(SolH + Payment, Users_Digits)

        If gAmount <> 0 Then

            C += 20

            e.Graphics.DrawString("الحسم", Font8, System.Drawing.Brushes.Black, New RectangleF(65, C, 205, 20), sF)
            e.Graphics.DrawString(gAmount & "-", Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 60, 20), sF)

        End If

        ' The tax line prints MVAT with the extra charges taken out. For example, MVAT 14.5 less
        ' charges of 4.5 prints 10. When CodeInv 9 or 10 has no Note5 or Note6, the charges block
        ' above was skipped and all three totals are 0. That case therefore prints the whole MVAT
        ' with rate Users_ACC_T_Amount5 or Users_ACC_T_Amount6. The other cases use
        ' Users_ACC_T_Amount1.
        If CodeInv = 8 Then
            If MVAT - (T_Total1 + T_Total2 + T_Total3) <> 0 Then

                C += 20

                e.Graphics.DrawString("رسم إنفاق إستهلاكي " & CStr(Users_ACC_T_Amount1) & "%", Font8, System.Drawing.Brushes.Black, New RectangleF(65, C, 205, 20), sF)
                gStr = CStr(MVAT - (T_Total1 + T_Total2 + T_Total3))
                e.Graphics.DrawString(gStr, Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 60, 20), sF)

            End If
        ElseIf CodeInv = 9 And Users_ACC_T_Note5 = "" Then
            If MVAT <> 0 Then

                C += 20

                e.Graphics.DrawString("رسم إنفاق إستهلاكي " & CStr(Users_ACC_T_Amount5) & "%", Font8, System.Drawing.Brushes.Black, New RectangleF(65, C, 205, 20), sF)
                gStr = CStr(MVAT - (T_Total1 + T_Total2 + T_Total3))
                e.Graphics.DrawString(gStr, Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 60, 20), sF)

            End If
        ElseIf CodeInv = 9 And Users_ACC_T_Note5 <> "" Then
            If MVAT - (T_Total1 + T_Total2 + T_Total3) <> 0 Then

                C += 20

                e.Graphics.DrawString("رسم إنفاق إستهلاكي " & CStr(Users_ACC_T_Amount1) & "%", Font8, System.Drawing.Brushes.Black, New RectangleF(65, C, 205, 20), sF)
                gStr = CStr(MVAT - (T_Total1 + T_Total2 + T_Total3))
                e.Graphics.DrawString(gStr, Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 60, 20), sF)

            End If
        ElseIf CodeInv = 10 And Users_ACC_T_Note6 = "" Then
            If MVAT <> 0 Then

                C += 20

                e.Graphics.DrawString("رسم إنفاق إستهلاكي " & CStr(Users_ACC_T_Amount6) & "%", Font8, System.Drawing.Brushes.Black, New RectangleF(65, C, 205, 20), sF)
                gStr = CStr(MVAT - (T_Total1 + T_Total2 + T_Total3))
                e.Graphics.DrawString(gStr, Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 60, 20), sF)

            End If
        ElseIf CodeInv = 10 And Users_ACC_T_Note6 <> "" Then
            If MVAT - (T_Total1 + T_Total2 + T_Total3) <> 0 Then

                C += 20

                e.Graphics.DrawString("رسم إنفاق إستهلاكي " & CStr(Users_ACC_T_Amount1) & "%", Font8, System.Drawing.Brushes.Black, New RectangleF(65, C, 205, 20), sF)
                gStr = CStr(MVAT - (T_Total1 + T_Total2 + T_Total3))
                e.Graphics.DrawString(gStr, Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 60, 20), sF)

            End If
        End If

        If T_Total1 <> 0 Then

            C += 20

            e.Graphics.DrawString(Users_ACC_T_Note2, Font8, System.Drawing.Brushes.Black, New RectangleF(65, C, 205, 20), sF)
            e.Graphics.DrawString(CStr(T_Total1), Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 60, 20), sF)

        End If

        If T_Total2 <> 0 Then

            C += 20

            e.Graphics.DrawString(Users_ACC_T_Note3, Font8, System.Drawing.Brushes.Black, New RectangleF(65, C, 205, 20), sF)
            e.Graphics.DrawString(T_Total2, Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 60, 20), sF)

        End If

        If T_Total3 <> 0 Then

            C += 20

            e.Graphics.DrawString(Users_ACC_T_Note4, Font8, System.Drawing.Brushes.Black, New RectangleF(65, C, 205, 20), sF)
            e.Graphics.DrawString(CStr(T_Total3), Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 60, 20), sF)

        End If

        ' When SolOther is set, it prints with the extra-services label for CodeInv 8 or 9. For
        ' other types it prints with the delivery-fee label.
        If SolOther Then

            C += 20

            If CodeInv = 8 Or CodeInv = 9 Then
                e.Graphics.DrawString("خدمات إضافية", Font8, System.Drawing.Brushes.Black, New RectangleF(65, C, 205, 20), sF)
            Else
                e.Graphics.DrawString("أجور توصيل", Font8, System.Drawing.Brushes.Black, New RectangleF(65, C, 205, 20), sF)
            End If
            e.Graphics.DrawString(CStr(SolOther), Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 60, 20), sF)

        End If

        ' The final total SolNet is boxed in the left 100 units.
        e.Graphics.DrawString("المجموع النهائي", FontB10, System.Drawing.Brushes.Black, New RectangleF(65, C + 20, 205, 20), sF)
        sF.Alignment = StringAlignment.Center
        e.Graphics.DrawString(CStr(SolNet), FontB10, System.Drawing.Brushes.Black, New RectangleF(5, C + 20, 100, 20), sF)
        sF.Alignment = StringAlignment.Near
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C + 20, 100, 20))

        e.Graphics.DrawString("المقبوض", FontB8, System.Drawing.Brushes.Black, New RectangleF(65, C + 40, 205, 20), sF)
        ' t_Color is printed as the amount paid and t_Mensure as the change.
        e.Graphics.DrawString(t_Color, FontB8, System.Drawing.Brushes.Black, New RectangleF(5, C + 40, 60, 20), sF)
        e.Graphics.DrawString("الباقي", FontB8, System.Drawing.Brushes.Black, New RectangleF(65, C + 60, 205, 20), sF)
        e.Graphics.DrawString(t_Mensure, FontB8, System.Drawing.Brushes.Black, New RectangleF(5, C + 60, 60, 20), sF)
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C + 80, 265, 1))

        ' This runs on every rendering of the page. Each pass adds one to CPay and writes it to
        ' the Stock_F row NumRec before the count is printed below. When NumRec is 0, the count is
        ' printed but not saved.
        If NumRec <> 0 Then
            CPay += 1
            Data_UpDate("Stock_F", "[CPay] = " & CPay, " Where [Number] = " & NumRec)
        End If

        ' When Send is False, the copy count line carries the request prefix.
        If Send = False Then
            sF.Alignment = StringAlignment.Near
            e.Graphics.DrawString("طلب " & CStr(CPay) & " نسخة / الرقم : " & PayTime, FontB8, System.Drawing.Brushes.Black, New RectangleF(5, C + 80, 265, 20), sF)
        Else
            sF.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CStr(CPay) & " نسخة / الرقم : " & PayTime, FontB8, System.Drawing.Brushes.Black, New RectangleF(5, C + 80, 265, 20), sF)
        End If
        sF.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & UserName
        e.Graphics.DrawString(gStr, FontB8, System.Drawing.Brushes.Black, New RectangleF(5, C + 100, 265, 20), sF)
        gStr = "* " & NumInv & " *"
        e.Graphics.DrawString(gStr, FontB8, System.Drawing.Brushes.Black, New RectangleF(5, C + 120, 265, 20), sF)

        ' The copy line, date line and NumInv line take 60 units below C + 100. The 160 places the
        ' note just under them.
        C = C + 160

        If Note <> "" Then
            sF.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note, Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 265, 40), sF)
            C = C + 40
        End If

        sF.Alignment = StringAlignment.Center

        ' Up to five footer lines, each 15 high. Empty entries take no space.
        For X As Integer = 0 To 4
            If Users_ACC_T_Users_Footer(X) <> "" Then
                e.Graphics.DrawString("" & Users_ACC_T_Users_Footer(X), Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 265, 15), sF)
                C = C + 15
            End If
        Next

        ' The whole receipt is one page. Anything drawn past the bottom of the page is cut off.
        e.HasMorePages = False

    End Sub

End Module
