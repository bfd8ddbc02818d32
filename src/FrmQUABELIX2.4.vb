Imports VB = Microsoft.VisualBasic
Partial Public Class FrmQUABELIX2
    Inherits System.Windows.Forms.Form

    Private Sub SS_Save()
        ' Any failing statement is skipped and the next one runs, so a failed lookup or insert
        ' does not stop the rest of the save.
        On Error Resume Next

        Cursor = Cursors.WaitCursor 'مؤشر الماوس

        Dim NowSend As String, NowSendE As String
        Dim NowDate As String, LastDate As String
        Dim SolRet As Double, SNewCo As Double, SolRetI As Double
        Dim IG As Integer, IR As Integer

        NowSend = "" : NowSendE = "" : NowDate = "" : LastDate = ""

        ' An unposted invoice is saved with zero payment totals; a posted one keeps the payment
        ' totals already held by the form.
        If Send = False Then
            SolD = 0

            SolPay = 0
            PCash = 0
            PCredit = 0
            PDebit = 0
        End If

        ' Re-saving an existing invoice first removes its item lines and its payment rows, so the
        ' inserts below do not duplicate them.
        If NumRec > 0 Then 'تسجيل فاتورة مشتريات ٍجديدة او تعديل فاتورة
            Data_Delete("Stock_G", " Where [Number] = " & NumRec) 'مسح المواد
            'مسح تنفيذ الدفع
            Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " & NumRec)
        End If
        ' A new invoice gets its sequence number and header record here; every later insert is
        ' keyed on NumRec.
        If NumRec = 0 Then 'تسجيل فاتورة مشتريات ٍجديدة 
            If Send = False Then
                Read_NumB_Stock_F("نقاط البيع", NumB, "")
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            ElseIf Send = True Then
                Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)

                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            End If
            ' The header record must exist before the item loop, because the lines reference
            ' NumRec and the header is updated in place at the end.
            NumRec = Add_Rec_Empty(13, "Stock_F") 'اضافة تسجيلة جديدة للاستفسار
        End If
        'حفظ اوامر الفاتورة المؤقتة
        SolRet = 0
        ' Line numbers start at 1 per invoice; a bundled item uses two consecutive numbers, one
        ' for its bundle row and one for its item row.
        NumP = 1
        With OldDG
            'ادخال تسجيلات لوضع الاصناف المؤقت
            For IG = 0 To .RowCount - 1
                'عرض تسجيلات جدول
                DG1.Rows.Insert(IG, New Object() {})

                ' Rows are inserted at IG, so pending lines go ahead of existing grid rows in
                ' their original order. Column 16 is not copied and stays empty.
                DG1.Item(0, IG).Value = .Item(0, IG).Value
                DG1.Item(1, IG).Value = .Item(1, IG).Value
                DG1.Item(2, IG).Value = .Item(2, IG).Value
                DG1.Item(3, IG).Value = .Item(3, IG).Value
                DG1.Item(4, IG).Value = .Item(4, IG).Value
                DG1.Item(5, IG).Value = .Item(5, IG).Value
                DG1.Item(6, IG).Value = .Item(6, IG).Value
                DG1.Item(7, IG).Value = .Item(7, IG).Value
                DG1.Item(8, IG).Value = .Item(8, IG).Value
                DG1.Item(9, IG).Value = .Item(9, IG).Value

                DG1.Item(10, IG).Value = .Item(10, IG).Value
                DG1.Item(11, IG).Value = .Item(11, IG).Value
                DG1.Item(12, IG).Value = .Item(12, IG).Value
                DG1.Item(13, IG).Value = .Item(13, IG).Value
                DG1.Item(14, IG).Value = .Item(14, IG).Value
                DG1.Item(15, IG).Value = .Item(15, IG).Value
                DG1.Item(17, IG).Value = .Item(17, IG).Value
                DG1.Item(18, IG).Value = .Item(18, IG).Value
                DG1.Item(19, IG).Value = .Item(19, IG).Value
            Next
            ' The loop bound is read once, so RemoveAt(0) runs once per original row and empties
            ' the pending grid.
            For IR = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next
            CmdAddOrder.BackColor = Color.White
        End With
        ' Totals are recalculated after the move, because the item loop divides by Total.Text.
        SumNumbers() 'تجميع الارقام

        'كتابة الاصناف
        With DG1
            For IR = 0 To .RowCount - 1
                ' Rows without an item code, such as blank rows, are skipped.
                If .Item(2, IR).Value <> "" Then
                    'قراءة المواد
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Sql_Str(.Item(2, IR).Value) & "'", "Stock_A", DS)

                    'حساب نسبة كل صنف
                    If Users_Check(36) = True Then
                        ' Keeps one ACC_T row with Number 0 and NumK 9 for each distinct note in
                        ' column 15, added only when missing.
                        Read_To_DataSet("SELECT * FROM [ACC_T] Where [Note] = '" & Sql_Str(.Item(15, IR).Value) & "' And [Number] = 0 And [NumK] = 9", "ACC_T", DS)
                        If DS.Tables("ACC_T").Rows.Count = 0 Then
                            Data_Insert("ACC_T", "[Number], [Num], [NumK], [NumDoc], [Amount], [Note]", "0, 0, 9, '', 0, '" & Sql_Str(.Item(15, IR).Value) & "'")
                        End If
                        DS.Tables("ACC_T").Clear()
                    End If

                    'حفظ البيانات 
                    NowSend = Format(SDate.Value, S_Date)
                    NowSendE = Format(SDate.Value, S_Date)
                    If Val(Total.Text) <> 0 Then
                        ' Spreads the extra charge minus SolH over the lines by their share of the
                        ' total. For example, a line total of 25, SolOther 12, SolH 2 and Total
                        ' 100 give 25 × 10 / 100 = 2.5.
                        SNewCo = Math.Round((Val(.Item(13, IR).Value) * (Val(SolOther.Text) - Val(SolH.Text))) / Val(Total.Text), Users_Digits)
                    Else
                        ' A zero invoice total gives no share, which avoids dividing by zero.
                        SNewCo = 0
                    End If
                    ' The item name always comes from Stock_A, replacing what the grid held, and
                    ' uses the first row found.
                    .Item(3, IR).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    If CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString) Then
                        Add_Items_Gather(NumRec, "نقاط البيع", SMoney, Val(SolM), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString,
 .Item(0, IR).Value, "", "", "", Val(.Item(8, IR).Value), False, SolRetI, True, SDate.Value, CStr(.Item(5, IR).Value))
                        ' Turns SolRetI into a per-unit amount. For example, 30 for a quantity of
                        ' 3 gives 10. A zero quantity gives 0.
                        If Val(.Item(8, IR).Value) <> 0 Then
                            SolRetI = Math.Round(SolRetI / Val(.Item(8, IR).Value), Users_Digits)
                        Else
                            SolRetI = 0
                        End If


                        ' The bundle row is marked with TypeE 'X' and Gather true, with zero
                        ' discount and VAT, and its total is quantity × the per-unit SolRetI.
                        Data_Insert("Stock_G",
                "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]",
                NumRec & ", " & NumP & ", '" & Sql_Str(.Item(0, IR).Value) & "', '" & Sql_Str(.Item(1, IR).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & Sql_Str(.Item(2, IR).Value) & "', '" & Sql_Str(.Item(3, IR).Value) & "', '" & Sql_Str(.Item(5, IR).Value) & "', '" & Sql_Str(.Item(4, IR).Value) & "', '" & Sql_Str(.Item(15, IR).Value) & "', '" & Sql_Str(.Item(6, IR).Value) & "', '" & Sql_Str(.Item(7, IR).Value) & "', '" & NowSend & "', '" & NowSendE & "', '" & Sql_Str(.Item(9, IR).Value) & "', 'X', " &
                "0, 0, " & Val(.Item(8, IR).Value) & ", " & SolRetI & ", " & Math.Round(Val(.Item(8, IR).Value) * SolRetI, Users_Digits) & ", 0, 0, " & Change_To_String(True))

                        '*************حساب اقلام تجميع المواد 
                        Add_Items_Gather(NumRec, "نقاط البيع", SMoney, Val(SolM), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString,
 .Item(0, IR).Value, .Item(6, IR).Value, .Item(7, IR).Value,
 .Item(9, IR).Value, Val(.Item(8, IR).Value), True, SolRetI, True, SDate.Value, CStr(.Item(5, IR).Value))
                        ' Advances past the bundle row, so the item row below takes the next
                        ' number.
                        NumP = NumP + 1
                    End If


                    'حساب الاقلام والحسابات
                    Add_Items_Balance("نقاط البيع", SMoney, SolM, SNewCo, Send, .Item(2, IR).Value,
  .Item(0, IR).Value, .Item(6, IR).Value, .Item(7, IR).Value,
  .Item(9, IR).Value, Val(.Item(8, IR).Value), Val(.Item(12, IR).Value), Val(.Item(13, IR).Value), SolRetI, NumRec, SDate.Value)
                    SolRet = Math.Round(SolRet + SolRetI, Users_Digits)

                    '*****كتابة بيانات المواد
                    Data_Insert("Stock_G",
                "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]",
                NumRec & ", " & NumP & ", '" & Sql_Str(.Item(0, IR).Value) & "', '" & Sql_Str(.Item(1, IR).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & Sql_Str(.Item(2, IR).Value) & "', '" & Sql_Str(.Item(3, IR).Value) & "', '" & Sql_Str(.Item(5, IR).Value) & "', '" & Sql_Str(.Item(4, IR).Value) & "', '" & Sql_Str(.Item(15, IR).Value) & "', '" & Sql_Str(.Item(6, IR).Value) & "', '" & Sql_Str(.Item(7, IR).Value) & "', '" & NowSend & "', '" & NowSendE & "', '" & Sql_Str(.Item(9, IR).Value) & "', '', " & Val(.Item(10, IR).Value) & ", " & Val(.Item(11, IR).Value) & ", " & Val(.Item(8, IR).Value) & ", " & Val(.Item(12, IR).Value) & ", " & Val(.Item(13, IR).Value) & ", " & Val(.Item(14, IR).Value) & ", " & SolRetI & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString))
                    ' A payment row is written only for lines with a non-zero unit price.
                    If Val(.Item(12, IR).Value) <> 0 Then
                        '**إدخال المواد في جدول تنفيذ الدفع
                        Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]",
             NumRec & ", '" & Sql_Str(SCode) & "', '" & Sql_Str(.Item(2, IR).Value) & "', '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, IR).Value) & ", '" & Sql_Str(SMoney) & "', " & Val(SolM) & ", '" & Sql_Str(.Item(9, IR).Value) & "'")
                    End If
                    ' Cleared so that Rows(0) on the next pass belongs to the next item only.
                    DS.Tables("Stock_A").Clear()
                    NumP = NumP + 1
                    ' PassGo only adds a warning for a negative quantity; the line is saved either
                    ' way.
                    If PassGo Then MsgBox("كمية المادة " & .Item(2, IR).Value & " - " & .Item(3, IR).Value & " سالبة", vbExclamation + vbOKOnly, STitle)
                End If
            Next
        End With

        ' Arabic posting status stored in SSend; its English form goes to SSendE.
        If Send = True Then
            NowSend = "مرحل"
        Else
            NowSend = "غير مرحل"
        End If
        '*******تعديل بيانات الفاتورة
        'المستودع
        Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = 9, [Date] = '" & Format(SDate.Value, S_Date) & "', [NumInv] = '" & Sql_Str(NumInv.Text) & "', [NumOrder] = '" & VB.Now.Hour & ":" & VB.Now.Minute & "', [NoInv] = 'نقاط البيع', [NoInvE] = 'POS Cash', [Total] = " & Val(Total.Text) & ", [SolNet] = " & Val(SolNet.Text) & ", [SolH] = " & Val(SolH.Text) & ", [SolD] = " & SolD & ", [SolPay] = " & SolPay & ", [SolRet] = " & SolRet & ", [MVAT] = " & Val(MVAT.Text) & ", [Discount] = " & Discount & ", [Payment] = " & Payment & ", [SolOther] = " & Val(SolOther.Text) & ", [Money] = '" & Sql_Str(SMoney) & "', [RMoney] = '" & Sql_Str(RMoney) & "', [SolM] = " & SolM & ", [NumCode] = " & NumCode & ", [Code] = '" & Sql_Str(SCode) & "', [Name] = '" & Sql_Str(SName.Text) & "', [NCustomer] = " & NCustomer & ", [CCode] = '" & Sql_Str(CCode) & "', [Customer] = '" & Sql_Str(Customer.Text) & "', [TSale] = '" & Sql_Str(TSale.Text) & "', [TSaleE] = '" & Sql_Str(To_English(TSale.Text)) & "', [PayTime] = " & Val(PayTime.Text) & ", [TPay] = '" & Sql_Str(TPay.Text) & "', [Pay] = '" & Pay & "', [TPayE] = '" & Sql_Str(To_English(TPay.Text)) & "', [Note] = '" & Sql_Str(Note.Text) & "', [SalesMan] = '" & Sql_Str(SalesMan.Text) & "', [Audit] = " & Change_To_String(Audit.Checked) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & NowSend & "', [PayE] = '" & Sql_Str(PayE) & "', [SSendE] = '" & Sql_Str(To_English(NowSend)) & "', [SP] = " & Change_To_String(False) & ", [UserName] = '" & Sql_Str(Users_UserName) & "', [LastDate] = '" & Format(VB.Now.Date, S_Date) & "'",
                    " Where [Number] = " & NumRec)


        'انهاء منضدة العرض
        Majed()

        Cursor = Cursors.Default 'مؤشر الماوس

        ' The title shows the user and the invoice sequence number NumB.
        Me.Text = "نقاط البيع (سفري) / " & Users_UserName & " - " & NumB

    End Sub

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a quoted SQL literal. Nothing and DBNull
    ''' become an empty string.
    ''' </summary>
    Private Shared Function Sql_Str(ByVal Value As Object) As String
        Return Convert.ToString(Value).Replace("'", "''")
    End Function

End Class
