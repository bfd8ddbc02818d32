Partial Public Class FrmSNE3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns "" for Nothing or DBNull and doubles each single quote, so the value can sit inside
    ''' a '...' literal in the SQL text built below.
    ''' </summary>
    Private Function SqlText(ByVal Value As Object) As String
        If Value Is Nothing OrElse IsDBNull(Value) Then Return ""
        Return CStr(Value).Replace("'", "''")
    End Function

    Private Sub SS_Save()
        ' A failing statement is skipped and the save goes on, so later inserts and the header
        ' update still run after an earlier error.
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        Dim NameA, LDate, EDate, APrint As String
        Dim Accrual, STax As Double
        APrint = "" : NameA = ""
        LDate = "" : EDate = ""
        ' Unposted saves reset the payment split to zero; posted saves keep the values already
        ' held in these fields.
        If Send = False Then
            SolD = 0 : SolPay = 0 : PCash = 0 : PCredit = 0 : PDebit = 0
        End If
        ' Re-saving an existing invoice removes its old line rows and price rows first, so the
        ' inserts below do not duplicate them.
        If NumRec > 0 Then
            Call Data_Delete("Stock_G", " Where [Number] = " & NumRec)
            Call Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " & NumRec)
        End If
        If NumRec = 0 Then
            ' Posted saves take the number from the NumInv text; both paths read the pay time
            ' before the empty header record is created.
            If Send = False Then
                Call Read_NumB_Stock_F("نقاط البيع", NumB, "") 'Get Num Invoice If Receive
                Call Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            ElseIf Send = True Then
                Call Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                Call Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            End If
            ' The new header record's number is kept in NumRec; every line row below points to it,
            ' and the header fields are written last by updating this record.
            NumRec = Add_Rec_Empty(13, "Stock_F")
        End If
        Dim SolRet As Double = 0
        'Get Order
        Dim x, y, z As Integer
        '----------------------------------------------------------------
        NumP = 1
        ' Pending order lines go to the top of DG1 in their original order, ahead of rows already
        ' there. Column 16 is not copied.
        With OldDG
            For x = 0 To .RowCount - 1
                DG1.Rows.Insert(x)
                DG1.Item(0, x).Value = .Item(0, x).Value
                DG1.Item(1, x).Value = .Item(1, x).Value
                DG1.Item(2, x).Value = .Item(2, x).Value
                DG1.Item(3, x).Value = .Item(3, x).Value
                DG1.Item(4, x).Value = .Item(4, x).Value
                DG1.Item(5, x).Value = .Item(5, x).Value
                DG1.Item(6, x).Value = .Item(6, x).Value
                DG1.Item(7, x).Value = .Item(7, x).Value
                DG1.Item(8, x).Value = .Item(8, x).Value
                DG1.Item(9, x).Value = .Item(9, x).Value
                DG1.Item(10, x).Value = .Item(10, x).Value
                DG1.Item(11, x).Value = .Item(11, x).Value
                DG1.Item(12, x).Value = .Item(12, x).Value
                DG1.Item(13, x).Value = .Item(13, x).Value
                DG1.Item(14, x).Value = .Item(14, x).Value
                DG1.Item(15, x).Value = .Item(15, x).Value
                DG1.Item(17, x).Value = .Item(17, x).Value
                DG1.Item(18, x).Value = .Item(18, x).Value
                DG1.Item(19, x).Value = .Item(19, x).Value
            Next
            ' The row count is read once when the loop starts, so removing row 0 that many times
            ' empties OldDG.
            For y = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next
            CmdAddOrder.BackColor = Color.White
        End With
        ' Totals are recalculated after the merge, so the Total used in the tax share includes the
        ' moved lines.
        SumNumbers()
        '-- Insert Items --------------------------
        With DG1
            For z = 0 To .RowCount - 1
                ' Rows with an empty item code are skipped and get no Num.
                If .Item(2, z).Value <> "" Then
                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlText(.Item(2, z).Value) & "'", "Stock_A", DS)
                    If MdlConnection.Users_Check(36) = True Then
                        Call Read_To_DataSet("SELECT * FROM [ACC_T] Where [Note] = '" & SqlText(.Item(15, z).Value) & "' And [Number] = 0 And [NumK] = 10", "ACC_T", DS)
                        ' The ACC_T row for this note is added only if it is missing, so repeated
                        ' notes do not create duplicates.
                        If DS.Tables("ACC_T").Rows.Count = 0 Then : Call Data_Insert("ACC_T", "[Number], [Num], [NumK], [NumDoc], [Amount], [Note]", "0, 0, 10, '', 0, '" & SqlText(.Item(15, z).Value) & "'") : End If
                        ' Emptied so each row's check sees only its own lookup.
                        DS.Tables("ACC_T").Clear()
                    End If
                    LDate = Format(SDate.Value, S_Date)
                    EDate = Format(SDate.Value, S_Date)
                    '------------------------------------------
                    If Val(Total.Text) <> 0 Then
                        ' Gives this line its share of (SolOther - SolH) in proportion to its
                        ' total. For example, a line of 50 on a Total of 200, with SolOther 30 and
                        ' SolH 10, gets 50 * 20 / 200 = 5. A zero Total gives 0 instead of
                        ' dividing by zero.
                        STax = Math.Round(Val(.Item(13, z).Value) * (Val(SolOther.Text) - Val(SolH.Text)) / Val(Total.Text), Users_Digits)
                    Else
                        STax = 0
                    End If
                    .Item(3, z).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    If DS.Tables("Stock_A").Rows(0).Item("Gather").ToString = True Then
                        ' Accrual is read after this call and turned into a per-unit cost. For
                        ' example, 30 for a qty of 3 gives 10.
                        Call Add_Items_Gather(NumRec, "نقاط البيع", SMoney, Val(SolM), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, CStr(.Item(0, z).Value), "", "", "", Val(.Item(8, z).Value), False, Accrual, True, SDate.Value, CStr(.Item(5, z).Value))
                        If Val(.Item(8, z).Value) <> 0 Then
                            Accrual = Math.Round(Accrual / Val(.Item(8, z).Value), Users_Digits)
                        Else
                            Accrual = 0
                        End If
                        ' Bundle header row: TypeE 'X', no discount or VAT, and Total = qty * unit
                        ' cost. The second call below records the parts with the full details.
                        Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", "" & NumRec & ", " & NumP & ", '" & SqlText(.Item(0, z).Value) & "', '" & SqlText(.Item(1, z).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & SqlText(.Item(2, z).Value) & "', '" & SqlText(.Item(3, z).Value) & "', '" & SqlText(.Item(5, z).Value) & "', '" & SqlText(.Item(4, z).Value) & "', '" & SqlText(.Item(15, z).Value) & "', '" & SqlText(.Item(6, z).Value) & "', '" & SqlText(.Item(7, z).Value) & "', '" & LDate & "', '" & EDate & "', '" & SqlText(.Item(9, z).Value) & "', 'X', 0, 0, " & Val(.Item(8, z).Value) & ", " & Accrual & ", " & Math.Round(Val(.Item(8, z).Value) * Accrual, Users_Digits) & ", 0, 0, " & Change_To_String(True))
                        Call Add_Items_Gather(NumRec, "نقاط البيع", SMoney, Val(SolM), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, CStr(.Item(0, z).Value), CStr(.Item(6, z).Value), CStr(.Item(7, z).Value), CStr(.Item(9, z).Value), Val(.Item(8, z).Value), True, Accrual, True, SDate.Value, CStr(.Item(5, z).Value))
                        ' The bundle header and the item row each take their own Num.
                        NumP = NumP + 1
                    End If
                    Call Add_Items_Balance("نقاط البيع", SMoney, SolM, STax, Send, .Item(2, z).Value, .Item(0, z).Value, .Item(6, z).Value, .Item(7, z).Value, .Item(9, z).Value, Val(.Item(8, z).Value), Val(.Item(12, z).Value), Val(.Item(13, z).Value), Accrual, NumRec, SDate.Value)
                    ' SolRet is the running sum of Accrual and is stored in the invoice header.
                    SolRet = Math.Round(SolRet + Accrual, Users_Digits)
                    Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", "" & NumRec & ", " & NumP & ", '" & SqlText(.Item(0, z).Value) & "', '" & SqlText(.Item(1, z).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & SqlText(.Item(2, z).Value) & "', '" & SqlText(.Item(3, z).Value) & "', '" & SqlText(.Item(5, z).Value) & "', '" & SqlText(.Item(4, z).Value) & "', '" & SqlText(.Item(15, z).Value) & "', '" & SqlText(.Item(6, z).Value) & "', '" & SqlText(.Item(7, z).Value) & "', '" & LDate & "', '" & EDate & "', '" & SqlText(.Item(9, z).Value) & "', '', " & Val(.Item(10, z).Value) & ", " & Val(.Item(11, z).Value) & ", " & Val(.Item(8, z).Value) & ", " & Val(.Item(12, z).Value) & ", " & Val(.Item(13, z).Value) & ", " & Val(.Item(14, z).Value) & ", " & Accrual & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString))
                    '----------------------------------------------------------------------------------
                    If Val(.Item(12, z).Value) <> 0 Then
                        ' A price row is written only for a nonzero unit price. CodeB holds the
                        ' item code, which the delete at the start of the save matches.
                        Call Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", "" & NumRec & ", '" & SCode & "', '" & SqlText(.Item(2, z).Value) & "', '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, z).Value) & ", '" & SMoney & "', " & Val(SolM) & ", '" & SqlText(.Item(9, z).Value) & "'")
                    End If
                    '----------------------
                    DS.Tables("Stock_A").Clear()
                    NumP = NumP + 1
                    ' This warning does not stop the save; the row has already been written.
                    If PassGo = True Then MsgBox("The product qty " & .Item(2, z).Value & " - " & .Item(3, z).Value & " is negative", MsgBoxStyle.Exclamation, STitle)
                End If
            Next
        End With
        '-- Insert Invoice --------------------------
        If Send = True Then : APrint = "مرحل" : Else : APrint = "غير مرحل" : End If
        '---
        Call Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = 10, [Date] = '" & Format(SDate.Value, S_Date) & "', [NumInv] = '" & SqlText(NumInv.Text) & "', [NumOrder] = '" & Now.Hour & ":" & Now.Minute & "', [NoInv] = 'نقاط البيع', [NoInvE] = 'POS Cash', [Total] = " & Val(Total.Text) & ", [SolNet] = " & Val(SolNet.Text) & ", [SolH] = " & Val(SolH.Text) & ", [SolD] = " & SolD & ", [SolPay] = " & SolPay & ", [SolRet] = " & SolRet & ", [MVAT] = " & Val(MVAT.Text) & ", [Discount] = " & Discount & ", [Payment] = " & Payment & ", [SolOther] = " & Val(SolOther.Text) & ", [Money] = '" & SMoney & "', [RMoney] = '" & RMoney & "', [SolM] = " & SolM & ", [NumCode] = " & NumCode & ", [Code] = '" & SCode & "', [Name] = '" & SqlText(SName.Text) & "', [NCustomer] = " & NCustomer & ", [CCode] = '" & CCode & "', [Customer] = '" & SqlText(Customer.Text) & "', [TSale] = '" & SqlText(To_Arabic(TSale.Text)) & "', [TSaleE] = '" & SqlText(TSale.Text) & "', [PayTime] = " & Val(PayTime.Text) & ", [TPayE] = '" & SqlText(TPay.Text) & "', [Pay] = '" & Pay & "', [TPay] = '" & SqlText(To_Arabic(TPay.Text)) & "', [Note] = '" & SqlText(Note.Text) & "', [SalesMan] = '" & SqlText(SalesMan.Text) & "', [Audit] = " & Change_To_String(Audit.Checked) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & APrint & "', [PayE] = '" & PayE & "', [SSendE] = '" & To_English(APrint) & "', [SP] = " & Change_To_String(False) & ", [UserName] = '" & Users_UserName & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
        Call Garsarex()
        Me.Cursor = Cursors.Default
        ' The title shows the saving user and the invoice's NumB.
        Me.Text = "Point of Sale (Delivery) / " & Users_UserName & " - " & NumB
    End Sub

End Class
