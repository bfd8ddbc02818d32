Partial Public Class FrmSNE2
    Inherits System.Windows.Forms.Form

    Private Sub SS_Save()
        ' Under On Error Resume Next, any statement that raises is skipped and the save carries
        ' on, so a failed insert or lookup leaves the rest of the invoice written.
        On Error Resume Next

        Me.Cursor = Cursors.WaitCursor

        Dim SSend As String = "", PaySS As String = ""
        Dim DDD As String, DDD2 As String

        Dim SolReen As Double, CountStock As Double, SolGG As Double
        Dim RowDG1 As Integer, RowDG2 As Integer, RowDG3 As Integer

        DDD = ""
        DDD2 = ""

        ' Payment splits are zeroed only for a sale that has not been sent. A sent sale keeps the
        ' values already held in these fields.
        If Send = False Then
            SolD = 0 : SolPay = 0 : PCash = 0 : PCredit = 0 : PDebit = 0
        End If

        ' When an existing invoice is saved again, its lines and price rows are deleted first, so
        ' the re-inserts below do not duplicate them.
        If NumRec > 0 Then
            Data_Delete("Stock_G", " Where [Number] = " & NumRec)
            ' This filter matches exactly the Stock_D rows written below: CodeB holds a non-empty
            ' item code and NumInv holds NumRec.
            Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " & NumRec)
        End If

        ' For a new invoice, NumB and PayTime are read before the empty header row is created.
        ' NumRec then keys every line and the final header update.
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

        SolGG = 0
        ' NumP numbers the lines of this invoice. It advances once per item, plus once more for
        ' each bundle header line.
        NumP = 1

        With OldDG
            For RowDG1 = 0 To .RowCount - 1
                ' Each pending row is inserted at the same index, so the moved rows end up above
                ' any rows already in DG1, in their original order. Column 16 is not copied.
                DG1.Rows.Insert(RowDG1)
                DG1.Item(0, RowDG1).Value = .Item(0, RowDG1).Value
                DG1.Item(1, RowDG1).Value = .Item(1, RowDG1).Value
                DG1.Item(2, RowDG1).Value = .Item(2, RowDG1).Value
                DG1.Item(3, RowDG1).Value = .Item(3, RowDG1).Value
                DG1.Item(4, RowDG1).Value = .Item(4, RowDG1).Value
                DG1.Item(5, RowDG1).Value = .Item(5, RowDG1).Value
                DG1.Item(6, RowDG1).Value = .Item(6, RowDG1).Value
                DG1.Item(7, RowDG1).Value = .Item(7, RowDG1).Value
                DG1.Item(8, RowDG1).Value = .Item(8, RowDG1).Value
                DG1.Item(9, RowDG1).Value = .Item(9, RowDG1).Value
                DG1.Item(10, RowDG1).Value = .Item(10, RowDG1).Value
                DG1.Item(11, RowDG1).Value = .Item(11, RowDG1).Value
                DG1.Item(12, RowDG1).Value = .Item(12, RowDG1).Value
                DG1.Item(13, RowDG1).Value = .Item(13, RowDG1).Value
                DG1.Item(14, RowDG1).Value = .Item(14, RowDG1).Value
                DG1.Item(15, RowDG1).Value = .Item(15, RowDG1).Value
                DG1.Item(17, RowDG1).Value = .Item(17, RowDG1).Value
                DG1.Item(18, RowDG1).Value = .Item(18, RowDG1).Value
                DG1.Item(19, RowDG1).Value = .Item(19, RowDG1).Value
            Next

            ' The loop bound is fixed when the loop starts, so removing row 0 that many times
            ' empties OldDG.
            For RowDG2 = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next
            Me.CmdAddOrder.BackColor = Color.White

        End With

        SumNumbers()
        With DG1
            For RowDG3 = 0 To .RowCount - 1
                ' Rows with an empty item code are skipped entirely. No lines, stock or price rows
                ' are written for them.
                If .Item(2, RowDG3).Value <> "" Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, RowDG3).Value & "", "'", "''") & "'", "Stock_A", DS)
                    If Users_Check(36) = True Then
                        ' The note is added to ACC_T only once. An existing row with the same
                        ' note, Number 0 and NumK 9 prevents a second insert.
                        Read_To_DataSet("SELECT * FROM [ACC_T] Where [Note] = '" & Replace(.Item(15, RowDG3).Value & "", "'", "''") & "' And [Number] = 0 And [NumK] = 9", "ACC_T", DS)
                        If DS.Tables("ACC_T").Rows.Count = 0 Then
                            Data_Insert("ACC_T", "[Number], [Num], [NumK], [NumDoc], [Amount], [Note]", "0, 0, 9, '', 0, '" & Replace(.Item(15, RowDG3).Value & "", "'", "''") & "'")
                        End If
                        DS.Tables("ACC_T").Clear()
                    End If

                    DDD = Format(SDate.Value, S_Date) : DDD2 = Format(SDate.Value, S_Date)
                    ' This spreads the other charges minus SolH over lines by their share of
                    ' Total. Example: line total 50, SolOther 10, SolH 4, Total 200 gives 50 × 6 /
                    ' 200 = 1.5. A zero Total gives 0 instead of dividing by zero.
                    If Val(Total.Text) <> 0 Then
                        SolReen = Math.Round(Val(.Item(13, RowDG3).Value) * (Val(SolOther.Text) - Val(SolH.Text)) / Val(Total.Text), Users_Digits)
                    Else
                        SolReen = 0
                    End If
                    ' This assumes the code matched a Stock_A row. If nothing matched, the Rows(0)
                    ' reads raise and are skipped.
                    .Item(3, RowDG3).Value = DS.Tables("Stock_A").Rows.Item(0)("NameA").ToString()
                    ' The stored flag text is converted to Boolean here, so it must read as True
                    ' or False.
                    If DS.Tables("Stock_A").Rows.Item(0)("Gather").ToString Then
                        Add_Items_Gather(NumRec, "نقاط البيع", SMoney, Val(SolM), Send, DS.Tables("Stock_A").Rows.Item(0)("Number").ToString, .Item(0, RowDG3).Value, "", "", "", Val(.Item(8, RowDG3).Value), False, CountStock, True, SDate.Value, .Item(5, RowDG3).Value)
                        If Val(.Item(8, RowDG3).Value) <> 0 Then
                            ' This turns the bundle amount into a per-unit price. Example: 30 for
                            ' quantity 3 gives 10. A zero quantity gives 0.
                            CountStock = Math.Round(CountStock / Val(.Item(8, RowDG3).Value), Users_Digits)
                        Else
                            CountStock = 0
                        End If
                        ' The bundle header line is marked with TypeE 'X'. Its price is the
                        ' per-unit amount, and its total is quantity × that amount.
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & Replace(.Item(0, RowDG3).Value & "", "'", "''") & "', '" & Replace(.Item(1, RowDG3).Value & "", "'", "''") & "', " & DS.Tables("Stock_A").Rows.Item(0)("Number").ToString & ", '" & Replace(.Item(2, RowDG3).Value & "", "'", "''") & "', '" & Replace(.Item(3, RowDG3).Value & "", "'", "''") & "', '" & Replace(.Item(5, RowDG3).Value & "", "'", "''") & "', '" & Replace(.Item(4, RowDG3).Value & "", "'", "''") & "', '" & Replace(.Item(15, RowDG3).Value & "", "'", "''") & "', '" & Replace(.Item(6, RowDG3).Value & "", "'", "''") & "', '" & Replace(.Item(7, RowDG3).Value & "", "'", "''") & "', '" & DDD & "', '" & DDD2 & "', '" & Replace(.Item(9, RowDG3).Value & "", "'", "''") & "', 'X', " & "0, 0, " & Val(.Item(8, RowDG3).Value) & ", " & CountStock & ", " & Math.Round(Val(.Item(8, RowDG3).Value) * CountStock, Users_Digits) & ", 0, 0, " & Change_To_String(True))
                        Add_Items_Gather(NumRec, "نقاط البيع", SMoney, Val(SolM), Send, DS.Tables("Stock_A").Rows.Item(0)("Number").ToString, .Item(0, RowDG3).Value, .Item(6, RowDG3).Value, .Item(7, RowDG3).Value, .Item(9, RowDG3).Value, Val(.Item(8, RowDG3).Value), True, CountStock, True, SDate.Value, .Item(5, RowDG3).Value)
                        NumP = NumP + 1
                    End If
                    Add_Items_Balance("نقاط البيع", SMoney, SolM, SolReen, Send, .Item(2, RowDG3).Value, .Item(0, RowDG3).Value, .Item(6, RowDG3).Value, .Item(7, RowDG3).Value, .Item(9, RowDG3).Value, Val(.Item(8, RowDG3).Value), Val(.Item(12, RowDG3).Value), Val(.Item(13, RowDG3).Value), CountStock, NumRec, SDate.Value)
                    ' SolGG sums CountStock across lines and is saved as the header's SolRet.
                    SolGG = Math.Round(SolGG + CountStock, Users_Digits)
                    ' BarCode is taken from column 4 and Serial from column 5, in the reverse of
                    ' the column order.
                    Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & Replace(.Item(0, RowDG3).Value & "", "'", "''") & "', '" & Replace(.Item(1, RowDG3).Value & "", "'", "''") & "', " & DS.Tables("Stock_A").Rows.Item(0)("Number").ToString & ", '" & Replace(.Item(2, RowDG3).Value & "", "'", "''") & "', '" & Replace(.Item(3, RowDG3).Value & "", "'", "''") & "', '" & Replace(.Item(5, RowDG3).Value & "", "'", "''") & "', '" & Replace(.Item(4, RowDG3).Value & "", "'", "''") & "', '" & Replace(.Item(15, RowDG3).Value & "", "'", "''") & "', '" & Replace(.Item(6, RowDG3).Value & "", "'", "''") & "', '" & Replace(.Item(7, RowDG3).Value & "", "'", "''") & "', '" & DDD & "', '" & DDD2 & "', '" & Replace(.Item(9, RowDG3).Value & "", "'", "''") & "', '', " & Val(.Item(10, RowDG3).Value) & ", " & Val(.Item(11, RowDG3).Value) & ", " & Val(.Item(8, RowDG3).Value) & ", " & Val(.Item(12, RowDG3).Value) & ", " & Val(.Item(13, RowDG3).Value) & ", " & Val(.Item(14, RowDG3).Value) & ", " & CountStock & ", " & Change_To_String(DS.Tables("Stock_A").Rows.Item(0)("Gather").ToString))
                    ' A price row is kept only for lines with a non-zero unit price.
                    If Val(.Item(12, RowDG3).Value) <> 0 Then
                        Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", '" & Replace(SCode & "", "'", "''") & "', '" & Replace(.Item(2, RowDG3).Value & "", "'", "''") & "', '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, RowDG3).Value) & ", '" & Replace(SMoney & "", "'", "''") & "', " & Val(SolM) & ", '" & Replace(.Item(9, RowDG3).Value & "", "'", "''") & "'")
                    End If

                    DS.Tables("Stock_A").Clear()
                    NumP = NumP + 1
                    ' A warning is shown for each line saved while PassGo is set, naming that
                    ' line's code and name.
                    If PassGo = True Then
                        MsgBox("The product qty " & .Item(2, RowDG3).Value & " - " & .Item(3, RowDG3).Value & " is negative", MsgBoxStyle.Exclamation, STitle)
                    End If
                End If
            Next
        End With

        If Send = True Then
            SSend = "مرحل"
        Else
            SSend = "غير مرحل"
        End If

        ' The header is written last so its totals reflect every line above. NumOrder is
        ' hour:minute without zero padding, so 9:05 is stored as "9:5".
        Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = 9, [Date] = '" & Format(SDate.Value, S_Date) & "', [NumInv] = '" & Replace(NumInv.Text, "'", "''") & "', [NumOrder] = '" & Now.Hour & ":" & Now.Minute & "', [NoInv] = 'نقاط البيع', [NoInvE] = 'POS Cash', [Total] = " & Val(Total.Text) & ", [SolNet] = " & Val(SolNet.Text) & ", [SolH] = " & Val(SolH.Text) & ", [SolD] = " & SolD & ", [SolPay] = " & SolPay & ", [SolRet] = " & SolGG & ", [MVAT] = " & Val(MVAT.Text) & ", [Discount] = " & Discount & ", [Payment] = " & Payment & ", [SolOther] = " & Val(SolOther.Text) & ", [Money] = '" & Replace(SMoney & "", "'", "''") & "', [RMoney] = '" & Replace(RMoney & "", "'", "''") & "', [SolM] = " & SolM & ", [NumCode] = " & NumCode & ", [Code] = '" & Replace(SCode & "", "'", "''") & "', [Name] = '" & Replace(SName.Text, "'", "''") & "', [NCustomer] = " & NCustomer & ", [CCode] = '" & Replace(CCode & "", "'", "''") & "', [Customer] = '" & Replace(Customer.Text, "'", "''") & "', [TSale] = '" & Replace(To_Arabic(TSale.Text) & "", "'", "''") & "', [TSaleE] = '" & Replace(TSale.Text, "'", "''") & "', [PayTime] = " & Val(PayTime.Text) & ", [TPayE] = '" & Replace(TPay.Text, "'", "''") & "', [Pay] = '" & Pay & "', [TPay] = '" & Replace(To_Arabic(TPay.Text) & "", "'", "''") & "', [Note] = '" & Replace(Note.Text, "'", "''") & "', [SalesMan] = '" & Replace(SalesMan.Text, "'", "''") & "', [Audit] = " & Change_To_String(Audit.Checked) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & SSend & "', [PayE] = '" & Replace(PayE & "", "'", "''") & "', [SSendE] = '" & To_English(SSend) & "', [SP] = " & Change_To_String(False) & ", [UserName] = '" & Replace(Users_UserName & "", "'", "''") & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)

        Garsarex()

        Me.Cursor = Cursors.Default
        Me.Text = "Point of Sale (Takeaway) / " & Users_UserName & " - " & NumB
    End Sub
End Class
