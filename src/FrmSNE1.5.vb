Partial Public Class FrmSNE1
    Inherits System.Windows.Forms.Form

    Private Function SqlStr(ByVal V As Object) As String
        Return Replace(Convert.ToString(V), "'", "''")
    End Function

    Private Sub SS_Save()
        On Error Resume Next
        Cursor = Cursors.WaitCursor
        Dim SMT, DT As String
        SMT = "" : DT = ""
        Dim I, J As Integer
        Dim N, CS1 As Double
        If Send = False Then
            SolD = 0 : SolPay = 0 : PCash = 0 : PCredit = 0 : PDebit = 0
        End If
        If NumRec > 0 Then
            Data_Delete("Stock_G", " Where [Number] = " & NumRec)
            Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " & NumRec)
        End If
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
        Dim NSolRet As Double : NSolRet = 0 : NumP = 1
        With OldDG
            For I = 0 To .RowCount - 1
                DG1.Rows.Insert(I, New Object() {})
                DG1.Item(0, I).Value = .Item(0, I).Value
                DG1.Item(1, I).Value = .Item(1, I).Value
                DG1.Item(2, I).Value = .Item(2, I).Value
                DG1.Item(3, I).Value = .Item(3, I).Value
                DG1.Item(4, I).Value = .Item(4, I).Value
                DG1.Item(5, I).Value = .Item(5, I).Value
                DG1.Item(6, I).Value = .Item(6, I).Value
                DG1.Item(7, I).Value = .Item(7, I).Value
                DG1.Item(8, I).Value = .Item(8, I).Value
                DG1.Item(9, I).Value = .Item(9, I).Value
                DG1.Item(10, I).Value = .Item(10, I).Value
                DG1.Item(11, I).Value = .Item(11, I).Value
                DG1.Item(12, I).Value = .Item(12, I).Value
                DG1.Item(13, I).Value = .Item(13, I).Value
                DG1.Item(14, I).Value = .Item(14, I).Value
                DG1.Item(15, I).Value = .Item(15, I).Value
                DG1.Item(17, I).Value = .Item(17, I).Value
                DG1.Item(18, I).Value = .Item(18, I).Value
                DG1.Item(19, I).Value = .Item(19, I).Value
            Next
            For J = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next
            CmdAddOrder.BackColor = Color.White
        End With
        SumNumbers()
        With DG1
            For J = 0 To .RowCount - 1 'تسجيل الأصناف
                If .Item(2, J).Value <> "" Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlStr(.Item(2, J).Value) & "'", "Stock_A", DS)
                    If Users_Check(36) Then
                        Read_To_DataSet("SELECT * FROM [ACC_T] Where [Note] = '" & SqlStr(.Item(15, J).Value) & "' And [Number] = 0 And [NumK] = 8", "ACC_T", DS)
                        If DS.Tables("ACC_T").Rows.Count = 0 Then
                            Data_Insert("ACC_T", "[Number], [Num], [NumK], [NumDoc], [Amount], [Note]", "0, 0, 8, '', 0, '" & SqlStr(.Item(15, J).Value) & "'")
                        End If
                        DS.Tables("ACC_T").Clear()
                    End If
                    DT = Format(SDate.Value, S_Date)
                    SMT = Format(SDate.Value, S_Date)
                    If Val(Total.Text) <> 0 Then
                        N = Math.Round(Val(.Item(13, J).Value) * (Val(SolOther.Text) - Val(SolH.Text)) / Val(Total.Text), Users_Digits)
                    Else
                        N = 0
                    End If
                    .Item(3, J).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    If DS.Tables("Stock_A").Rows(0).Item("Gather").ToString Then
                        Add_Items_Gather(NumRec, "نقاط البيع", SMoney, Val(SolM), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, .Item(0, J).Value, "", "", "", Val(.Item(8, J).Value), False, CS1, True, SDate.Value, .Item(5, J).Value)
                        If Val(.Item(8, J).Value) <> 0 Then
                            CS1 = Math.Round(CS1 / Val(.Item(8, J).Value), Users_Digits)
                        Else
                            CS1 = 0
                        End If
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & SqlStr(.Item(0, J).Value) & "', '" & SqlStr(.Item(1, J).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & SqlStr(.Item(2, J).Value) & "', '" & SqlStr(.Item(3, J).Value) & "', '" & SqlStr(.Item(5, J).Value) & "', '" & SqlStr(.Item(4, J).Value) & "', '" & SqlStr(.Item(15, J).Value) & "', '" & SqlStr(.Item(6, J).Value) & "', '" & SqlStr(.Item(7, J).Value) & "', '" & DT & "', '" & SMT & "', '" & SqlStr(.Item(9, J).Value) & "', 'X', 0, 0, " & Val(.Item(8, J).Value) & ", " & CS1 & ", " & Math.Round(Val(.Item(8, J).Value) * CS1, Users_Digits) & ", 0, 0, " & Change_To_String(True))
                        Add_Items_Gather(NumRec, "نقاط البيع", SMoney, Val(SolM), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, .Item(0, J).Value, .Item(6, J).Value, .Item(7, J).Value, .Item(9, J).Value, Val(.Item(8, J).Value), True, CS1, True, SDate.Value, .Item(5, J).Value)
                        NumP = NumP + 1
                    End If
                    Add_Items_Balance("نقاط البيع", SMoney, SolM, N, Send, .Item(2, J).Value, .Item(0, J).Value, .Item(6, J).Value, .Item(7, J).Value, .Item(9, J).Value, Val(.Item(8, J).Value), Val(.Item(12, J).Value), Val(.Item(13, J).Value), CS1, NumRec, SDate.Value)
                    NSolRet = Math.Round(NSolRet + CS1, Users_Digits)
                    Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & SqlStr(.Item(0, J).Value) & "', '" & SqlStr(.Item(1, J).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & SqlStr(.Item(2, J).Value) & "', '" & SqlStr(.Item(3, J).Value) & "', '" & SqlStr(.Item(5, J).Value) & "', '" & SqlStr(.Item(4, J).Value) & "', '" & SqlStr(.Item(15, J).Value) & "', '" & SqlStr(.Item(6, J).Value) & "', '" & SqlStr(.Item(7, J).Value) & "', '" & DT & "', '" & SMT & "', '" & SqlStr(.Item(9, J).Value) & "', '', " & Val(.Item(10, J).Value) & ", " & Val(.Item(11, J).Value) & ", " & Val(.Item(8, J).Value) & ", " & Val(.Item(12, J).Value) & ", " & Val(.Item(13, J).Value) & ", " & Val(.Item(14, J).Value) & ", " & CS1 & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString))
                    If Val(.Item(12, J).Value) <> 0 Then
                        Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", '" & SCode & "', '" & SqlStr(.Item(2, J).Value) & "', '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, J).Value) & ", '" & SMoney & "', " & Val(SolM) & ", '" & SqlStr(.Item(9, J).Value) & "'")
                    End If
                    DS.Tables("Stock_A").Clear() : NumP = NumP + 1
                    If PassGo Then MsgBox("The product qty " & .Item(2, J).Value & " - " & .Item(3, J).Value & " is negative", MsgBoxStyle.Exclamation, STitle)
                End If
            Next
        End With
        If Send = True Then
            SMT = "مرحل"
        Else
            SMT = "غير مرحل"
        End If
        Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = 8, [Date] = '" & Format(SDate.Value, S_Date) & "', [NumInv] = '" & Replace(NumInv.Text, "'", "''") & "', [NumOrder] = '" & Now.Hour & ":" & Now.Minute & "', [NoInv] = 'نقاط البيع', [NoInvE] = 'POS Cash', [Total] = " & Val(Total.Text) & ", [SolNet] = " & Val(SolNet.Text) & ", [SolH] = " & Val(SolH.Text) & ", [SolD] = " & SolD & ", [SolPay] = " & SolPay & ", [SolRet] = " & NSolRet & ", [MVAT] = " & Val(MVAT.Text) & ", [Discount] = " & Discount & ", [Payment] = " & Payment & ", [SolOther] = " & Val(SolOther.Text) & ", [Money] = '" & SMoney & "', [RMoney] = '" & RMoney & "', [SolM] = " & SolM & ", [NumCode] = " & NumCode & ", [Code] = '" & SCode & "', [Name] = '" & Replace(SName.Text, "'", "''") & "', [NCustomer] = " & NCustomer & ", [CCode] = '" & Replace(CCode.Text, "'", "''") & "', [Customer] = '" & Replace(Customer.Text, "'", "''") & "', [TSale] = '" & To_Arabic(TSale.Text) & "', [TSaleE] = '" & TSale.Text & "', [PayTime] = " & Val(PayTime.Text) & ", [TPayE] = '" & TPay.Text & "', [Pay] = '" & Pay & "', [TPay] = '" & To_Arabic(TPay.Text) & "', [Note] = '" & Replace(Note.Text, "'", "''") & "', [SalesMan] = '" & Replace(SalesMan.Text, "'", "''") & "', [Audit] = " & Change_To_String(Audit.Checked) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & SMT & "', [PayE] = '" & PayE & "', [SSendE] = '" & To_English(SMT) & "', [SP] = " & Change_To_String(False) & ", [UserName] = '" & Users_UserName & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
        Majed() : Cursor = Cursors.Default
        Me.Text = "Point of Sale (Eat in) / " & Users_UserName & " - " & NumB

    End Sub
End Class
