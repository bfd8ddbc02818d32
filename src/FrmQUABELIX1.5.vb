Imports System.Math
Partial Public Class FrmQUABELIX1
    Inherits System.Windows.Forms.Form

    Private Sub SS_Save()
        ' Any failing statement is skipped and the next one runs, so later inserts and the header
        ' update still happen.
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        Dim Date1, Date2 As String

        Dim SSend As String = ""
        Dim SSendE As String = ""
        Dim S, R, P As Integer
        Dim SumD As Double

        Date1 = ""
        Date2 = ""

        ' The payment breakdown is cleared only for unposted invoices; posted ones keep their
        ' values for the header update.
        If Not Send Then
            SolD = 0
            SolPay = 0
            PCash = 0
            PCredit = 0
            PDebit = 0
        End If
        ' Re-saving an existing invoice drops its item lines and price-history rows first, so the
        ' loop below can insert them again without duplicates.
        If NumRec > 0 Then
            Call Data_Delete("Stock_G", " Where [Number] = " & NumRec)
            Call Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " & NumRec)
        End If
        ' A new invoice gets its number and pay time before the empty header row is created;
        ' NumRec then keys every insert below.
        If NumRec = 0 Then
            If Not Send Then
                Call Read_NumB_Stock_F("نقاط البيع", NumB, "")
                Call Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)

            ElseIf Send Then
                Call Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                Call Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)

            End If
            NumRec = Add_Rec_Empty(13, "Stock_F")
        End If


        Dim SumRet As Double = 0
        ' NumP numbers the lines from 1; a bundle takes two numbers, one for its header line and
        ' one for the item line.
        NumP = 1
        With (OldDG)
            ' Pending order rows are inserted at the top of DG1 in their original order; column 16
            ' is not copied.
            For S = 0 To .RowCount - 1
                DG1.Rows.Insert(S)
                DG1.Item(0, S).Value = .Item(0, S).Value
                DG1.Item(1, S).Value = .Item(1, S).Value
                DG1.Item(2, S).Value = .Item(2, S).Value
                DG1.Item(3, S).Value = .Item(3, S).Value
                DG1.Item(4, S).Value = .Item(4, S).Value
                DG1.Item(5, S).Value = .Item(5, S).Value
                DG1.Item(6, S).Value = .Item(6, S).Value
                DG1.Item(7, S).Value = .Item(7, S).Value
                DG1.Item(8, S).Value = .Item(8, S).Value
                DG1.Item(9, S).Value = .Item(9, S).Value
                DG1.Item(10, S).Value = .Item(10, S).Value
                DG1.Item(11, S).Value = .Item(11, S).Value
                DG1.Item(12, S).Value = .Item(12, S).Value
                DG1.Item(13, S).Value = .Item(13, S).Value
                DG1.Item(14, S).Value = .Item(14, S).Value
                DG1.Item(15, S).Value = .Item(15, S).Value
                DG1.Item(17, S).Value = .Item(17, S).Value
                DG1.Item(18, S).Value = .Item(18, S).Value
                DG1.Item(19, S).Value = .Item(19, S).Value
            Next
            ' The loop bound is fixed at the start, so removing row 0 each time empties OldDG.
            For P = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next
            CmdAddOrder.BackColor = Color.White
        End With

        ' This must run after the merge, because the loop below reads Total.Text.
        Call SumNumbers()

        With (DG1)
            For R = 0 To .RowCount - 1
                ' Rows with an empty code are skipped and get no line number.
                If .Item(2, R).Value <> "" Then
                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlText(.Item(2, R).Value) & "'", "Stock_A", DS)
                    If Users_Check(36) = True Then
                        Call Read_To_DataSet("SELECT * FROM [ACC_T] Where [Note] = '" & SqlText(.Item(15, R).Value) & "' And [Number] = 0 And [NumK] = 8", "ACC_T", DS)
                        ' A line note gets one ACC_T row with Number 0 and NumK 8, added only when
                        ' none exists yet.
                        If DS.Tables("ACC_T").Rows.Count = 0 Then
                            Call Data_Insert("ACC_T", "[Number], [Num], [NumK], [NumDoc], [Amount], [Note]", "0, 0, 8, '', 0, '" & SqlText(.Item(15, R).Value) & "'")
                        End If
                        DS.Tables("ACC_T").Clear()

                    End If
                    Date1 = Format(SDate.Value, S_Date)
                    Date2 = Format(SDate.Value, S_Date)



                    If Val(Total.Text) <> 0 Then
                        SumD = Round(Val(.Item(13, R).Value) * (Val(SolOther.Text) - Val(SolH.Text)) / Val(Total.Text), Users_Digits)
                    Else
                        SumD = 0

                    End If
                    ' Rows(0) expects the code to exist in Stock_A. The line name is always
                    ' replaced by the item's NameA.
                    .Item(3, R).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString

                    Dim AA As Double
                    If DS.Tables("Stock_A").Rows(0)("Gather").ToString Then
                        Call Add_Items_Gather(NumRec, "نقاط البيع", SMoney, Val(SolM), Send, DS.Tables("Stock_A").Rows(0)("Number").ToString, .Item(0, R).Value, "", "", "", Val(.Item(8, R).Value), False, AA, True, SDate.Value, .Item(5, R).Value)

                        ' AA comes back as the bundle total and becomes a unit price. For example,
                        ' 30 over quantity 3 gives 10. A zero quantity gives 0.
                        If Val(.Item(8, R).Value) <> 0 Then
                            AA = Round(AA / Val(.Item(8, R).Value), Users_Digits)
                        Else
                            AA = 0
                        End If

                        ' The bundle header line is marked TypeE 'X' with zero discount and VAT,
                        ' and Total = Qty × AA.
                        Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & SqlText(.Item(0, R).Value) & "', '" & SqlText(.Item(1, R).Value) & "', " & DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & SqlText(.Item(2, R).Value) & "', '" & SqlText(.Item(3, R).Value) & "', '" & SqlText(.Item(5, R).Value) & "', '" & SqlText(.Item(4, R).Value) & "', '" & SqlText(.Item(15, R).Value) & "', '" & SqlText(.Item(6, R).Value) & "', '" & SqlText(.Item(7, R).Value) & "', '" & Date1 & "', '" & Date2 & "', '" & SqlText(.Item(9, R).Value) & "', 'X', " & "0, 0, " & Val(.Item(8, R).Value) & ", " & AA & ", " & Round(Val(.Item(8, R).Value) * AA, Users_Digits) & ", 0, 0, " & Change_To_String(True))


                        Call Add_Items_Gather(NumRec, "نقاط البيع", SMoney, Val(SolM), Send, DS.Tables("Stock_A").Rows(0)("Number").ToString, .Item(0, R).Value, .Item(6, R).Value, .Item(7, R).Value, .Item(9, R).Value, Val(.Item(8, R).Value), True, AA, True, SDate.Value, .Item(5, R).Value)
                        NumP = NumP + 1
                    End If
                    Call Add_Items_Balance("نقاط البيع", SMoney, SolM, SumD, Send, .Item(2, R).Value, .Item(0, R).Value, .Item(6, R).Value, .Item(7, R).Value, .Item(9, R).Value, Val(.Item(8, R).Value), Val(.Item(12, R).Value), Val(.Item(13, R).Value), AA, NumRec, SDate.Value)
                    ' The SumRet sum of AA is written to the header's SolRet.
                    SumRet = Round(SumRet + AA, Users_Digits)
                    Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & SqlText(.Item(0, R).Value) & "', '" & SqlText(.Item(1, R).Value) & "', " & DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & SqlText(.Item(2, R).Value) & "', '" & SqlText(.Item(3, R).Value) & "', '" & SqlText(.Item(5, R).Value) & "', '" & SqlText(.Item(4, R).Value) & "', '" & SqlText(.Item(15, R).Value) & "', '" & SqlText(.Item(6, R).Value) & "', '" & SqlText(.Item(7, R).Value) & "', '" & Date1 & "', '" & Date2 & "', '" & SqlText(.Item(9, R).Value) & "', '', " & Val(.Item(10, R).Value) & ", " & Val(.Item(11, R).Value) & ", " & Val(.Item(8, R).Value) & ", " & Val(.Item(12, R).Value) & ", " & Val(.Item(13, R).Value) & ", " & Val(.Item(14, R).Value) & ", " & AA & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0)("Gather").ToString))
                    ' Price history is recorded only when the unit price is nonzero.
                    If Val(.Item(12, R).Value) <> 0 Then
                        Call Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", '" & SqlText(SCode) & "', '" & SqlText(.Item(2, R).Value) & "', '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, R).Value) & ", '" & SqlText(SMoney) & "', " & Val(SolM) & ", '" & SqlText(.Item(9, R).Value) & "'")
                    End If

                    ' The table is cleared so the next row's Rows(0) is that row's item.
                    DS.Tables("Stock_A").Clear()
                    NumP = NumP + 1

                    ' This is only a warning; the save goes on.
                    If PassGo Then
                        MsgBox("كمية المادة " & .Item(2, R).Value & " - " & .Item(3, R).Value & " سالبة", vbExclamation + vbOKOnly, STitle)
                    End If

                End If
            Next
        End With

        If Send Then
            SSend = "مرحل"
        Else
            SSend = "غير مرحل"
        End If

        ' NumOrder holds the save time without zero padding, so 9:05 is stored as "9:5". SP is
        ' always written as False.
        Call Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = 8, [Date] = '" & Format(SDate.Value, S_Date) & "', [NumInv] = '" & SqlText(NumInv.Text) & "', [NumOrder] = '" & Now.Hour & ":" & Now.Minute & "', [NoInv] = 'نقاط البيع', [NoInvE] = 'POS Cash', " & "[Total] = " & Val(Total.Text) & ", [SolNet] = " & Val(SolNet.Text) & ", [SolH] = " & Val(SolH.Text) & ", [SolD] = " & SolD & ", [SolPay] = " & SolPay & ", [SolRet] = " & SumRet & ", [MVAT] = " & Val(MVAT.Text) & ", [Discount] = " & Discount & ", [Payment] = " & Payment & ", [SolOther] = " & Val(SolOther.Text) & ", [Money] = '" & SqlText(SMoney) & "', [RMoney] = '" & SqlText(RMoney) & "', [SolM] = " & SolM & ", [NumCode] = " & NumCode & ", [Code] = '" & SqlText(SCode) & "', [Name] = '" & SqlText(SName.Text) & "', [NCustomer] = " & NCustomer & ", [CCode] = '" & SqlText(CCode.Text) & "', " & "[Customer] = '" & SqlText(Customer.Text) & "', [TSale] = '" & SqlText(TSale.Text) & "', [TSaleE] = '" & SqlText(To_English(TSale.Text)) & "', [PayTime] = " & Val(PayTime.Text) & ", [TPay] = '" & SqlText(TPay.Text) & "', [Pay] = '" & Pay & "', [TPayE] = '" & SqlText(To_English(TPay.Text)) & "', [Note] = '" & SqlText(Note.Text) & "', [SalesMan] = '" & SqlText(SalesMan.Text) & "', [Audit] = " & Change_To_String(Audit.Checked) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & SSend & "', [PayE] = '" & SqlText(PayE) & "', [SSendE] = '" & SqlText(To_English(SSend)) & "', [SP] = " & Change_To_String(False) & ", " & "[UserName] = '" & SqlText(Users_UserName) & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)

        Call Garsarex()
        Me.Cursor = Cursors.Default
        Me.Text = "نقاط البيع (طاولات) / " & Users_UserName & " - " & NumB
    End Sub

    ''' <summary>
    ''' Doubling single quotes keeps values inside SQL string literals. Nothing and DBNull become an
    ''' empty string.
    ''' </summary>
    Private Function SqlText(ByVal V As Object) As String
        Return Convert.ToString(V).Replace("'", "''")
    End Function
End Class
