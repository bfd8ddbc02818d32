Partial Public Class FrmQUABELIX3
    Inherits System.Windows.Forms.Form

    '********************************************************************
    Private Sub SS_Save()
        ' Errors do not stop the save: a failing statement is skipped and the next one runs, so
        ' the header update still happens.
        On Error Resume Next
        Cursor = Cursors.WaitCursor
        Dim K, M, S1, S2 As String
        Dim Disc As Double
        Dim Solex, TRet As Double
        Dim i As Integer
        S1 = "" : S2 = ""
        K = "" : M = ""
        ' Paid totals restart at zero only for an unposted save. A posted save keeps the values
        ' already set.
        If Send = False Then
            SolD = 0
            SolPay = 0
            PCash = 0
            PCredit = 0
            PDebit = 0
        End If
        ' On a resave, the invoice's old lines and price rows are deleted first, so rewriting them
        ' adds no duplicates.
        If NumRec > 0 Then
            Data_Delete("Stock_G", " Where [Number] = " & NumRec)
            Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " & NumRec)
        End If
        ' A new invoice takes its NumB series from the posted or unposted path. It then gets an
        ' empty Stock_F header, and every insert below is keyed on that NumRec.
        If NumRec = 0 Then
            If Send = False Then
                Read_NumB_Stock_F("نقاط البيع", NumB, "")
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            ElseIf Send = True Then
                Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            End If
            NumRec = Add_Rec_Empty(13, "Stock_F")
        End If


        TRet = 0
        NumP = 1
        With OldDG


            For i = 0 To .RowCount - 1
                ' Order lines are inserted at the top of DG1 in their original order, ahead of
                ' rows already there. Column 16 is not copied.
                DG1.Rows.Insert(i)


                DG1(0, i).Value = .Item(0, i).Value
                DG1(1, i).Value = .Item(1, i).Value
                DG1(2, i).Value = .Item(2, i).Value
                DG1(3, i).Value = .Item(3, i).Value
                DG1(4, i).Value = .Item(4, i).Value
                DG1(5, i).Value = .Item(5, i).Value
                DG1(6, i).Value = .Item(6, i).Value
                DG1(7, i).Value = .Item(7, i).Value
                DG1(8, i).Value = .Item(8, i).Value
                DG1(9, i).Value = .Item(9, i).Value
                DG1(10, i).Value = .Item(10, i).Value
                DG1(11, i).Value = .Item(11, i).Value
                DG1(12, i).Value = .Item(12, i).Value
                DG1(13, i).Value = .Item(13, i).Value
                DG1(14, i).Value = .Item(14, i).Value
                DG1(15, i).Value = .Item(15, i).Value

                DG1(17, i).Value = .Item(17, i).Value
                DG1(18, i).Value = .Item(18, i).Value
                DG1(19, i).Value = .Item(19, i).Value


            Next
            ' The loop bound is read once, so removing row 0 that many times empties OldDG.
            For i = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next
            CmdAddOrder.BackColor = Color.White
        End With
        ' Runs after the move, so Total includes the moved lines before Solex uses it.
        Call SumNumbers()

        With DG1
            For i = 0 To .RowCount - 1
                ' Rows with no item code are neither looked up nor written.
                If .Item(2, i).Value <> "" Then

                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlText(.Item(2, i).Value) & "'", "Stock_A", DS)
                    If Users_Check(36) = True Then
                        ' Each Note value is kept once in ACC_T with Number 0 and NumK 10.
                        Read_To_DataSet("SELECT * FROM [ACC_T] Where [Note] = '" & SqlText(.Item(15, i).Value) & "' And [Number] = 0 And [NumK] = 10", "ACC_T", DS)
                        If DS.Tables("ACC_T").Rows.Count = 0 Then
                            Call Data_Insert("ACC_T", "[Number], [Num], [NumK], [NumDoc], [Amount], [Note]", "0, 0, 10, '', 0, '" & SqlText(.Item(15, i).Value) & "'")
                        End If
                        DS.Tables("ACC_T").Clear()
                    End If

                    ' Both line dates are the invoice date.
                    S1 = Format(SDate.Value, S_Date)
                    S2 = Format(SDate.Value, S_Date)
                    If Val(Total.Text) <> 0 Then
                        Solex = Math.Round((Val(.Item(13, i).Value) * (Val(SolOther.Text) - Val(SolH.Text))) / Val(Total.Text), Users_Digits)
                    Else
                        Solex = 0
                    End If

                    ' The name from the item master replaces the name on the grid.
                    .Item(3, i).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    ' Gather items get two calls. The first, with False, fills Disc, which becomes
                    ' a per-unit value. A 'X' row is then written, and the second call runs with
                    ' True. For example, Disc 30 and quantity 3 give UPrice 10 and Total 30.
                    If DS.Tables("Stock_A").Rows(0).Item("Gather").ToString = True Then
                        Add_Items_Gather(NumRec, "نقاط البيع", SMoney, Val(SolM), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, .Item(0, i).Value, "", "", "", Val(.Item(8, i).Value), False, Disc, True, SDate.Value, .Item(5, i).Value)
                        If Val(.Item(8, i).Value) <> 0 Then
                            Disc = Math.Round(Disc / Val(.Item(8, i).Value), Users_Digits)
                        Else
                            Disc = 0
                        End If
                        Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & SqlText(.Item(0, i).Value) & "', '" & SqlText(.Item(1, i).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & SqlText(.Item(2, i).Value) & "', '" & SqlText(.Item(3, i).Value) & "', '" & SqlText(.Item(5, i).Value) & "', '" & SqlText(.Item(4, i).Value) & "', '" & SqlText(.Item(15, i).Value) & "', '" & SqlText(.Item(6, i).Value) & "', '" & SqlText(.Item(7, i).Value) & "', '" & S1 & "', '" & S2 & "', '" & SqlText(.Item(9, i).Value) & "', 'X', " & "0, 0, " & Val(.Item(8, i).Value) & ", " & Disc & ", " & Math.Round(Val(.Item(8, i).Value) * Disc, Users_Digits) & ", 0, 0, " & Change_To_String(True))
                        Add_Items_Gather(NumRec, "نقاط البيع", SMoney, Val(SolM), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, .Item(0, i).Value, .Item(6, i).Value, .Item(7, i).Value, .Item(9, i).Value, Val(.Item(8, i).Value), True, Disc, True, SDate.Value, .Item(5, i).Value)
                        ' The extra 'X' row takes its own Num, so the line row below gets the next
                        ' one.
                        NumP = NumP + 1
                    End If
                    Add_Items_Balance("نقاط البيع", SMoney, SolM, Solex, Send, .Item(2, i).Value, .Item(0, i).Value, .Item(6, i).Value, .Item(7, i).Value, .Item(9, i).Value, Val(.Item(8, i).Value), Val(.Item(12, i).Value), Val(.Item(13, i).Value), Disc, NumRec, SDate.Value)

                    ' SolRet on the header is the rounded sum of every line's Disc.
                    TRet = Math.Round(TRet + Disc, Users_Digits)

                    Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & SqlText(.Item(0, i).Value) & "', '" & SqlText(.Item(1, i).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & SqlText(.Item(2, i).Value) & "', '" & SqlText(.Item(3, i).Value) & "', '" & SqlText(.Item(5, i).Value) & "', '" & SqlText(.Item(4, i).Value) & "', '" & SqlText(.Item(15, i).Value) & "', '" & SqlText(.Item(6, i).Value) & "', '" & SqlText(.Item(7, i).Value) & "', '" & S1 & "', '" & S2 & "', '" & SqlText(.Item(9, i).Value) & "', " & "'', " & Val(.Item(10, i).Value) & ", " & Val(.Item(11, i).Value) & ", " & Val(.Item(8, i).Value) & ", " & Val(.Item(12, i).Value) & ", " & Val(.Item(13, i).Value) & ", " & Val(.Item(14, i).Value) & ", " & Disc & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString))
                    ' A price row is written only when the unit price is non-zero.
                    If Val(.Item(12, i).Value) <> 0 Then
                        Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", '" & SqlText(SCode) & "', '" & SqlText(.Item(2, i).Value) & "', '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, i).Value) & ", '" & SqlText(SMoney) & "', " & Val(SolM) & ", '" & SqlText(.Item(9, i).Value) & "'")
                    End If
                    ' Emptied before the next row's lookup, because each row reads Rows(0).
                    DS.Tables("Stock_A").Clear()

                    NumP = NumP + 1
                    If PassGo = True Then
                        MsgBox("كمية المادة " & .Item(2, i).Value & " - " & .Item(3, i).Value & " سالبة", MsgBoxStyle.Exclamation, STitle)
                    End If
                End If
            Next

        End With
        If Send = True Then
            K = "مرحل"
        Else
            K = "غير مرحل"
        End If

        ' NumOrder holds the save time as hour:minute without padding, e.g. 9:5. LastDate is
        ' today's date, not SDate. SP is always written as False.
        Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = 10, [Date] = '" & Format(SDate.Value, S_Date) & "', [NumInv] = '" & SqlText(NumInv.Text) & "', [NumOrder] = '" & Now.Hour & ":" & Now.Minute & "', [NoInv] = 'نقاط البيع', [NoInvE] = 'POS Cash', [Total] = " & Val(Total.Text) & ", [SolNet] = " & Val(SolNet.Text) & ", [SolH] = " & Val(SolH.Text) & ", [SolD] = " & SolD & ", [SolPay] = " & SolPay & ", [SolRet] = " & TRet & ", [MVAT] = " & Val(MVAT.Text) & ", [Discount] = " & Discount & ", [Payment] = " & Payment & ", [SolOther] = " & Val(SolOther.Text) & ", [Money] = '" & SqlText(SMoney) & "', [RMoney] = '" & SqlText(RMoney) & "', [SolM] = " & SolM & ", [NumCode] = " & NumCode & ", [Code] = '" & SqlText(SCode) & "', [Name] = '" & SqlText(SName.Text) & "', [NCustomer] = " & NCustomer & ", [CCode] = '" & SqlText(CCode) & "', [Customer] = '" & SqlText(Customer.Text) & "', [TSale] = '" & SqlText(TSale.Text) & "', [TSaleE] = '" & SqlText(To_English(TSale.Text)) & "', [PayTime] = " & Val(PayTime.Text) & ", [TPay] = '" & SqlText(TPay.Text) & "', [Pay] = '" & Pay & "', [TPayE] = '" & SqlText(To_English(TPay.Text)) & "', [Note] = '" & SqlText(Note.Text) & "', [SalesMan] = '" & SqlText(SalesMan.Text) & "', [Audit] = " & Change_To_String(Audit.Checked) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & SqlText(K) & "', [PayE] = '" & SqlText(PayE) & "', [SSendE] = '" & SqlText(To_English(K)) & "', [SP] = " & Change_To_String(False) & ", [UserName] = '" & SqlText(Users_UserName) & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)

        Call Garsarex()

        Cursor = Cursors.Default
        Text = "نقاط البيع (توصيل) / " & Users_UserName & " - " & NumB
    End Sub

    Private Function SqlText(ByVal Value As Object) As String
        ' Doubles single quotes so the value can sit inside a SQL string literal. Nothing becomes
        ' an empty string.
        Return Convert.ToString(Value).Replace("'", "''")
    End Function

End Class
