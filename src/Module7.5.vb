Partial Module Module7
    Private Sub PrintPageHandler_E2(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Any failing statement, such as a missing DataSet table, a bad field value or a query
        ' error, is skipped silently and drawing carries on. A fault therefore shows up as a blank
        ' or partial section on the receipt, not as an exception.
        On Error Resume Next
        Dim SoltOth As Double, SoltOth2 As Double, SoltOth3 As Double
        Dim Font As Font, FontB As Font, Fontb2 As Font, FontE As Font
        Dim Height As Integer = 0

        Font = New Font("Tahoma", 8)
        FontB = New Font("Tahoma", 8, FontStyle.Bold)
        Fontb2 = New Font("Tahoma", 14, FontStyle.Bold)
        FontE = New Font("Tahoma", 12, FontStyle.Bold)

        Dim sf As New StringFormat()
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center

        ' All text boxes have a fixed height. Text that does not fit ends in an ellipsis instead
        ' of running into the next row.
        sf.Trimming = StringTrimming.EllipsisCharacter

        ' With a logo, text starts at 110 so it clears the 100-high image drawn at y 5.
        If System.IO.File.Exists(Application.StartupPath & "\Logo.Png") Then
            e.Graphics.DrawImage(System.Drawing.Image.FromFile(Application.StartupPath & "\Logo.Png"), 70, 5, 135, 100)
            txtMargin = 110
        Else
            txtMargin = 10
        End If

        sf.Alignment = StringAlignment.Center
        ' The large first header line prints only when there is no logo. A margin of exactly 10
        ' means the logo branch was not taken.
        If Users_ACC_T_Users_Header(0) <> "" And txtMargin = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), Fontb2, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 265, 20), sf)
            txtMargin += 20
        End If

        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), Font, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 265, 15), sf)
            txtMargin += 15
        End If

        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), Font, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 265, 15), sf)
            txtMargin += 15
        End If

        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), Font, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 265, 15), sf)
            txtMargin += 15
        End If

        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), Font, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 265, 15), sf)
            txtMargin += 15
        End If

        ' Dine-in prints Customer as the order number, while take-away and delivery print PayTime.
        ' Any other CodeInv skips the order block and column headings, and item rows start right
        ' under the shop header.
        If CodeInv = 8 Then
            sf.Alignment = StringAlignment.Near
            txtMargin += 10
            e.Graphics.DrawString("No : " & Customer, Fontb2, System.Drawing.Brushes.Black, 20, txtMargin, sf)
            If PayE = "Cash" Then
                e.Graphics.DrawString("(CASH)", Font, System.Drawing.Brushes.Black, 220, txtMargin, sf)
            ElseIf PayE = "Credit" Then
                e.Graphics.DrawString("(CREDIT CARD)", Font, System.Drawing.Brushes.Black, 180, txtMargin, sf)
            ElseIf PayE = "Debit" Then
                ' "Debit" prints as "(CREDIT)" and "Credit" as "(CREDIT CARD)". Each label's x
                ' position is chosen so its right end sits near the right edge.
                e.Graphics.DrawString("(CREDIT)", Font, System.Drawing.Brushes.Black, 200, txtMargin, sf)
            End If


            If CCode <> "" Then
                txtMargin += 20
                sf.Alignment = StringAlignment.Near
                e.Graphics.DrawString("Persons Qty : " & CCode, Font, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 260, 20), sf)
            End If
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, txtMargin + 20, 265, 1))
            If Pay <> 0 Then
                ' Pay, when non-zero, is looked up as an ACC_B Number to print the VIP customer's
                ' name.
                Read_To_DataSet("SELECT * FROM [ACC_B] Where [Number] = " & Pay, "ACC_B", DS)
                If DS.Tables("ACC_B").Rows.Count > 0 Then
                    txtMargin += 20
                    sf.Alignment = StringAlignment.Center
                    e.Graphics.DrawString("Customer VIP : " & DS.Tables("ACC_B").Rows(0).Item("Name").ToString, FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 260, 20), sf)
                End If
                ' The table is left empty, so a later ACC_B read that takes Rows(0) cannot see
                ' this row.
                DS.Tables("ACC_B").Clear()
            End If

            If PayE = "Debit" Then
                txtMargin += 20
                sf.Alignment = StringAlignment.Center
                e.Graphics.DrawString("Account : " & SName, FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 260, 20), sf)
            End If
            sf.Alignment = StringAlignment.Far
            ' Date and waiter share one rectangle. Far versus Near alignment puts them on the same
            ' line at opposite ends.
            e.Graphics.DrawString(Now.ToShortDateString, FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin + 20, 260, 30), sf)
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Waiter : " & SalesMan, Font, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin + 20, 260, 30), sf)

            ' Setting 93 switches between a boxed grid and full-width one-pixel rules. The column
            ' boxes are Description 5–145, Qty 145–175, Price 175–220 and Amount 220–270, matching
            ' the 265-wide rules.
            If Not Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, txtMargin + 50, 265, 1))
            End If

            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, txtMargin + 50, 140, 20))
            End If
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Description", FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin + 50, 140, 20), sf)

            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, txtMargin + 50, 30, 20))
            End If
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Qty", FontB, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin + 50, 30, 20), sf)

            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, txtMargin + 50, 45, 20))
            End If
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Price", FontB, System.Drawing.Brushes.Black, New RectangleF(175, txtMargin + 50, 45, 20), sf)

            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, txtMargin + 50, 50, 20))
            End If
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Amount", FontB, System.Drawing.Brushes.Black, New RectangleF(220, txtMargin + 50, 50, 20), sf)

            ' 70 covers the number line (20), the date/waiter line (30) and the column headings
            ' (20).
            txtMargin += 70
        ElseIf CodeInv = 9 Then 'TAKE
            If Users_Check(16) Then
                e.Graphics.DrawString("*** TAKE AWAY ***", Fontb2, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 265, 30), sf)
                txtMargin += 30
            End If
            sf.Alignment = StringAlignment.Near
            txtMargin += 10
            e.Graphics.DrawString("No : " & PayTime, Fontb2, System.Drawing.Brushes.Black, 20, txtMargin, sf)
            If PayE = "Cash" Then
                e.Graphics.DrawString("(CASH)", Font, System.Drawing.Brushes.Black, 220, txtMargin, sf)
            ElseIf PayE = "Credit" Then
                e.Graphics.DrawString("(CREDIT CARD)", Font, System.Drawing.Brushes.Black, 180, txtMargin, sf)
            ElseIf PayE = "Debit" Then
                e.Graphics.DrawString("(CREDIT)", Font, System.Drawing.Brushes.Black, 200, txtMargin, sf)
            End If

            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, txtMargin + 20, 265, 1))
            e.Graphics.DrawString("Customer : " & Customer, FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin + 20, 260, 30), sf)

            If Not Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, txtMargin + 50, 265, 1))
            End If

            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, txtMargin + 50, 140, 20))
            End If
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Description", FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin + 50, 140, 20), sf)

            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, txtMargin + 50, 30, 20))
            End If
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Qty", FontB, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin + 50, 30, 20), sf)

            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, txtMargin + 50, 45, 20))
            End If
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Price", FontB, System.Drawing.Brushes.Black, New RectangleF(175, txtMargin + 50, 45, 20), sf)

            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, txtMargin + 50, 50, 20))
            End If
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Amount", FontB, System.Drawing.Brushes.Black, New RectangleF(220, txtMargin + 50, 50, 20), sf)
            txtMargin += 70

        ElseIf CodeInv = 10 Then 'DELIVERY
            If Users_Check(16) Then
                e.Graphics.DrawString("*** DELIVERY ***", Fontb2, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 265, 30), sf)
                txtMargin += 30
            End If
            sf.Alignment = StringAlignment.Near
            txtMargin += 10
            e.Graphics.DrawString("No : " & PayTime, Fontb2, System.Drawing.Brushes.Black, 20, txtMargin, sf)
            If PayE = "Cash" Then
                e.Graphics.DrawString("(CASH)", Font, System.Drawing.Brushes.Black, 220, txtMargin, sf)
            ElseIf PayE = "Credit" Then
                e.Graphics.DrawString("(CREDIT CARD)", Font, System.Drawing.Brushes.Black, 180, txtMargin, sf)
            ElseIf PayE = "Debit" Then
                e.Graphics.DrawString("(CREDIT)", Font, System.Drawing.Brushes.Black, 200, txtMargin, sf)
            End If

            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, txtMargin + 20, 265, 1))
            e.Graphics.DrawString("Customer : " & Customer, FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin + 20, 260, 30), sf)
            ' 50 moves past the number line and the customer line, so the address or headings
            ' follow directly.
            txtMargin += 50
            gStr = Note
            ' A non-empty Note is used as the delivery address and suppresses both lookups.
            ' Otherwise a debit order reads ACC_A by SCode and joins Addr3, Addr4, Addr6 and
            ' Phone3. A non-zero NCustomer instead reads ACC_B by CCode.
            If PayE = "Debit" And gStr = "" Then
                Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "'", "ACC_A", DS)
                If DS.Tables("ACC_A").Rows.Count > 0 Then
                    gStr = DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString
                    ' Blank fields are skipped so no separator dangles: Addr3 "A", empty Addr4 and
                    ' Addr6 "C" give "A / C".
                    If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString <> "" Then
                        gStr = DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString
                    End If
                    If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Addr6").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr6").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Addr6").ToString <> "" Then
                        gStr = DS.Tables("ACC_A").Rows(0).Item("Addr6").ToString
                    End If
                    If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString <> "" Then
                        gStr = DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString
                    End If
                End If
                DS.Tables("ACC_A").Clear()
            ElseIf NCustomer <> 0 And gStr = "" Then
                Read_To_DataSet("SELECT * FROM [ACC_B] Where [Code] = '" & Replace(CCode, "'", "''") & "'", "ACC_B", DS)
                If DS.Tables("ACC_B").Rows.Count > 0 Then
                    ' ACC_B also contributes Addr5, which the ACC_A branch leaves out.
                    gStr = DS.Tables("ACC_B").Rows(0).Item("Addr3").ToString
                    If gStr <> "" And DS.Tables("ACC_B").Rows(0).Item("Addr4").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0).Item("Addr4").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0).Item("Addr4").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0).Item("Addr4").ToString
                    End If
                    If gStr <> "" And DS.Tables("ACC_B").Rows(0).Item("Addr5").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0).Item("Addr5").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0).Item("Addr5").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0).Item("Addr5").ToString
                    End If
                    If gStr <> "" And DS.Tables("ACC_B").Rows(0).Item("Addr6").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0).Item("Addr6").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0).Item("Addr6").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0).Item("Addr6").ToString
                    End If
                    If gStr <> "" And DS.Tables("ACC_B").Rows(0).Item("Phone3").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0).Item("Phone3").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0).Item("Phone3").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0).Item("Phone3").ToString
                    End If
                End If
                DS.Tables("ACC_B").Clear()
            End If
            If gStr <> "" Then
                sf.Alignment = StringAlignment.Center
                ' The address box is 40 high, room for about two lines at this font. The ellipsis
                ' trimming applies to anything longer.
                e.Graphics.DrawString(gStr, Font, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 265, 40), sf)
                txtMargin = txtMargin + 40
            End If


            If Not Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, txtMargin, 265, 1))
            End If

            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, txtMargin, 140, 20))
            End If
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Description", FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 140, 20), sf)

            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, txtMargin, 30, 20))
            End If
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Qty", FontB, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin, 30, 20), sf)

            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, txtMargin, 45, 20))
            End If
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Price", FontB, System.Drawing.Brushes.Black, New RectangleF(175, txtMargin, 45, 20), sf)

            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, txtMargin, 50, 20))
            End If
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Amount", FontB, System.Drawing.Brushes.Black, New RectangleF(220, txtMargin, 50, 20), sf)
            txtMargin += 20
        End If

        If Not Users_EmpChk(93) Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, txtMargin, 265, 1))
        End If

        Dim GPrice As Double, GAmount As Double, QList As DataTable

        ' Stock_G must already hold the order's item rows. Rows with an empty Code draw nothing,
        ' but the rule below each loop pass is still drawn.
        QList = DS.Tables("Stock_G")
        For i = 0 To DS.Tables("Stock_G").Rows.Count - 1
            If QList.Rows(i).Item("Code").ToString <> "" Then
                If Users_Check(20) Then
                    ' When setting 20 is on, the shown unit price is net of the line's percent
                    ' discount: UPrice 10 with Discount 15 prints 8.50. Amount is always the
                    ' stored Total and is never recomputed from the shown price.
                    GPrice = Math.Round(Val(QList.Rows(i).Item("UPrice").ToString) - (Val(QList.Rows(i).Item("UPrice").ToString) * Val(QList.Rows(i).Item("Discount").ToString) / 100), Users_Digits)
                Else
                    GPrice = Math.Round(Val(QList.Rows(i).Item("UPrice").ToString), Users_Digits)
                End If
                GAmount = Math.Round(Val(QList.Rows(i).Item("Total").ToString), Users_Digits)
                ' A line with Discount -1 and a zero unit price is not drawn and does not advance
                ' the position. The rule below it still lands where the previous rule was, so no
                ' gap appears.
                If Val(QList.Rows(i).Item("Discount").ToString) = -1 And Val(QList.Rows(i).Item("UPrice").ToString) = 0 Then
                Else
                    If Users_Check(27) Then
                        ' Two-line item rows: cell borders are 40 high, and the stock record's
                        ' NameE goes right-aligned under the name. The extra 20 here plus the
                        ' common 20 below advance the position 40 in total.
                        Height = 40

                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, txtMargin, 140, Height))
                        End If
                        sf.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(QList.Rows(i).Item("Name").ToString, Font, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 140, 20), sf)

                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, txtMargin, 30, Height))
                        End If
                        sf.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(QList.Rows(i).Item("Qty").ToString, FontB, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin, 30, Height), sf)

                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, txtMargin, 45, Height))
                        End If
                        sf.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(Format(GPrice, "0.00"), Font, System.Drawing.Brushes.Black, New RectangleF(175, txtMargin, 45, Height), sf)

                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, txtMargin, 50, Height))
                        End If
                        sf.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(Format(GAmount, "0.00"), Font, System.Drawing.Brushes.Black, New RectangleF(220, txtMargin, 50, Height), sf)

                        ' DatabaseType picks the provider: 0 is SQL Server, 1 is OleDb with a
                        ' positional "?" parameter, 2 is MySQL. Any other value fills nothing, and
                        ' the Stock_A read below fails under the error handler.
                        If DatabaseType = 0 Then
                            Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_A] Where [Code] = @Code", GSQLConnection)
                            Adapt.SelectCommand.Parameters.AddWithValue("@Code", QList.Rows(i).Item("Code").ToString)
                            Adapt.Fill(DS, "Stock_A")
                        ElseIf DatabaseType = 1 Then
                            AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_A] Where [Code] = ?", AccessConnection)
                            AAdapt.SelectCommand.Parameters.AddWithValue("?", QList.Rows(i).Item("Code").ToString)
                            AAdapt.Fill(DS, "Stock_A")
                        ElseIf DatabaseType = 2 Then
                            MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Stock_A Where Code = @Code", MySQLConnection)
                            MAdapt.SelectCommand.Parameters.AddWithValue("@Code", QList.Rows(i).Item("Code").ToString)
                            MAdapt.Fill(DS, "Stock_A")
                        End If

                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            sf.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0).Item("NameE").ToString, Font, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin + 20, 140, 20), sf)
                        End If
                        ' DataAdapter.Fill adds rows to an existing table. Clearing it here keeps
                        ' Rows(0) on the next item pointing at that item's stock record instead of
                        ' the first one ever loaded.
                        DS.Tables("Stock_A").Clear()
                        txtMargin += 20
                    Else
                        Height = 20

                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, txtMargin, 140, Height))
                        End If
                        sf.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(QList.Rows(i).Item("Name").ToString, Font, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 140, 20), sf)

                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, txtMargin, 30, Height))
                        End If
                        sf.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(QList.Rows(i).Item("Qty").ToString, FontB, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin, 30, Height), sf)

                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, txtMargin, 45, Height))
                        End If
                        sf.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(Format(GPrice, "0.00"), Font, System.Drawing.Brushes.Black, New RectangleF(175, txtMargin, 45, Height), sf)

                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, txtMargin, 50, Height))
                        End If
                        sf.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(Format(GAmount, "0.00"), Font, System.Drawing.Brushes.Black, New RectangleF(220, txtMargin, 50, Height), sf)

                    End If
                    txtMargin += 20
                End If
            End If
            If Not Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, txtMargin, 265, 1))
            End If
        Next

        QList = Nothing

        SoltOth = 0
        SoltOth2 = 0
        SoltOth3 = 0

        ' Service charges apply to dine-in always, and to take-away or delivery only when Note5 or
        ' Note6 is set. Each charge needs both a label and a value. A value with "%" is a percent
        ' of Total minus SolH, otherwise a fixed amount. For example, "10%" with Total 200 and
        ' SolH 20 gives 18.00, while "5" gives 5.00.
        If CodeInv = 8 Or (CodeInv = 9 And Users_ACC_T_Note5 <> "") Or (CodeInv = 10 And Users_ACC_T_Note6 <> "") Then
            If Users_ACC_T_Note2 <> "" And Users_ACC_T_NumDoc2 <> "" Then
                If Users_ACC_T_NumDoc2.IndexOf("%") = -1 Then
                    SoltOth = Val(Users_ACC_T_NumDoc2)
                Else
                    SoltOth = Math.Round(((Total - SolH) * Val(Users_ACC_T_NumDoc2.Replace("%", "")) / 100), Users_Digits)
                End If
            End If
            If Users_ACC_T_Note3 <> "" And Users_ACC_T_NumDoc3 <> "" Then
                If Users_ACC_T_NumDoc3.IndexOf("%") = -1 Then
                    SoltOth2 = Val(Users_ACC_T_NumDoc3)
                Else
                    SoltOth2 = Math.Round(((Total - SolH) * Val(Users_ACC_T_NumDoc3.Replace("%", "")) / 100), Users_Digits)
                End If
            End If
            If Users_ACC_T_Note4 <> "" And Users_ACC_T_NumDoc4 <> "" Then
                If Users_ACC_T_NumDoc4.IndexOf("%") = -1 Then
                    SoltOth3 = Val(Users_ACC_T_NumDoc4)
                Else
                    SoltOth3 = Math.Round(((Total - SolH) * Val(Users_ACC_T_NumDoc4.Replace("%", "")) / 100), Users_Digits)
                End If
            End If
        End If

        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Sub Total", FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 140, 20), sf)

        sf.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Total, "0.00"), FontB, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin, 125, 20), sf)

        ' The discount shown is SolH plus Payment, printed with a trailing minus sign. A total of
        ' zero hides the line.
        GAmount = Math.Round(SolH + Payment, Users_Digits)
        If GAmount <> 0 Then
            txtMargin += 20
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Discount", FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 140, 20), sf)

            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(GAmount, "0.00") & "-", FontB, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin, 125, 20), sf)
        End If
        ' The VAT line prints MVAT minus the three charges, which get their own lines below. MVAT
        ' 30 with charges of 18 prints 12.00. The line is hidden when that difference is exactly
        ' zero.
        If Not (MVAT - (SoltOth + SoltOth2 + SoltOth3)) = 0 Then
            txtMargin += 20
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("VAT", FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 140, 20), sf)

            gStr = Format(MVAT - (SoltOth + SoltOth2 + SoltOth3), "0.00")
            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString(gStr, FontB, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin, 125, 20), sf)
        End If
        If SoltOth <> 0 Then
            txtMargin += 20
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString(Users_ACC_T_Note2, FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 140, 20), sf)

            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(SoltOth, "0.00"), FontB, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin, 125, 20), sf)
        End If
        If SoltOth2 <> 0 Then
            txtMargin += 20
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString(Users_ACC_T_Note3, FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 140, 20), sf)

            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(SoltOth2, "0.00"), FontB, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin, 125, 20), sf)
        End If

        If SoltOth3 <> 0 Then
            txtMargin += 20
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString(Users_ACC_T_Note4, FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 140, 20), sf)

            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(SoltOth3, "0.00"), FontB, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin, 125, 20), sf)
        End If
        If SolOther <> 0 Then
            txtMargin += 20
            sf.Alignment = StringAlignment.Near
            ' SolOther is labelled "Extra" for dine-in and take-away, and "Delivery" otherwise.
            If CodeInv = 8 Or CodeInv = 9 Then
                e.Graphics.DrawString("Extra", FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 140, 20), sf)
            Else
                e.Graphics.DrawString("Delivery", FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 140, 20), sf)
            End If

            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(SolOther, "0.00"), FontB, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin, 125, 20), sf)
        End If
        sf.Alignment = StringAlignment.Near
        ' The totals block is placed at fixed offsets of 20 to 120 from the current position. That
        ' position only advances once, by 160, after the invoice number.
        e.Graphics.DrawString("Balance", FontE, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin + 20, 140, 20), sf)

        sf.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(SolNet, "0.00"), FontE, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin + 20, 125, 20), sf)

        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Payment", FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin + 40, 140, 20), sf)

        sf.Alignment = StringAlignment.Far
        ' Payment and change are parsed with Val, so a non-numeric value prints 0.00.
        e.Graphics.DrawString(Format(Val(t_Color), "0.00"), FontB, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin + 40, 125, 20), sf)

        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Change", FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin + 60, 140, 20), sf)

        sf.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Val(t_Mensure), "0.00"), FontB, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin + 60, 125, 20), sf)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, txtMargin + 80, 265, 1))

        If NumRec <> 0 Then
            ' The copy counter goes up and is saved to Stock_F every time this page is rendered,
            ' before the copy line below is drawn. The printed number therefore includes this
            ' copy: a counter at 0 prints "1 Copy". Each render counts, whatever its purpose.
            CPay += 1
            Data_UpDate("Stock_F", "[CPay] = " & CPay, " Where [Number] = " & NumRec)
        End If

        If Not Send Then
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Order " & CPay & " Copy / No. " & PayTime, FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin + 80, 265, 20), sf)
        Else
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " Copy / No. " & PayTime, FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin + 80, 265, 20), sf)
        End If


        sf.Alignment = StringAlignment.Center

        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & UserName

        e.Graphics.DrawString(gStr, FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin + 100, 265, 20), sf)

        gStr = "* " & NumInv & " *"
        e.Graphics.DrawString(gStr, FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin + 120, 265, 20), sf)

        txtMargin += 160

        sf.Alignment = StringAlignment.Center
        If Note <> "" Then
            e.Graphics.DrawString(Note, Font, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 265, 40), sf)
            txtMargin += 40
        End If

        sf.Alignment = StringAlignment.Center
        ' Footer lines print in order 0 to 4. Blank entries take no space.
        For i = 0 To 4
            If Users_ACC_T_Users_Footer(i) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(i), Font, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 265, 15), sf)
                txtMargin += 15
            End If
        Next

        ' The receipt is always a single page. Content beyond the page height is cut off rather
        ' than continued.
        e.HasMorePages = False

    End Sub


End Module
