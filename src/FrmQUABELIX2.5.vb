Imports System.Drawing.Printing, System.IO, System.Data.OleDb
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Partial Public Class FrmQUABELIX2
    Inherits System.Windows.Forms.Form

    Private Sub S_Save(ByVal IsRef As Boolean, ByVal Net As Boolean)
        On Error Resume Next
        ' The account lookup runs before any check, so SName is refreshed even when the save is
        ' then refused. Quotes are doubled so a code containing an apostrophe stays inside the SQL
        ' literal. NumCode falls back to 0 when no account row matches.
        Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "'", "ACC_A", DS)
        If DS.Tables("ACC_A").Rows.Count > 0 Then
            NumCode = DS.Tables("ACC_A").Rows(0).Item("Number").ToString
            SName.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
        Else
            NumCode = 0
        End If
        ' DS is shared by every lookup on this form, so it is emptied before the next
        ' Read_To_DataSet call.
        DS.Clear()
        If Net = True Then Call Open_Net()
        If SCode = "" Then
            MsgBox("لا تستطيع التخزين والترحيل دون إدخال الحساب", MsgBoxStyle.Exclamation, STitle)
            Ok = False : BBarCode.Focus()
        ElseIf Val(Total.Text) = 0 Then
            MsgBox("لا تستطيع التخزين والترحيل دون قيمة للفاتورة", MsgBoxStyle.Exclamation, STitle)
            Ok = False : BBarCode.Focus()
        Else
            If Net = True Then
                ' When posting a new invoice that has no number yet, the number is fetched first,
                ' so the Is_Older check below sees a filled NumInv.
                If Trim(NumInv.Text) = "" And Send = True Then Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                ' An empty number means a new invoice and counts as Ok. Otherwise Is_Older decides
                ' Ok, and a False result makes the number and pay time be read again below.
                If Trim(NumInv.Text) = "" Then Ok = True Else Call Is_Older()
                If Ok = False And Send = False Then
                    Read_NumB_Stock_F("نقاط البيع", NumB, "")
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                ElseIf Ok = False And Send = True Then
                    Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                End If
            End If
            ' Ok is set True again here because Save reads it after this call to decide whether to
            ' open a payment dialog. Ok stays False only when the account or total check failed.
            Ok = True : Call SS_Save()
            Call Garsarex()
            Is_Save(18) = True
            BBarCode.Focus()
            ' The form is refreshed only when the caller asks for it. The nested saves in Save
            ' pass False.
            If IsRef = True Then Call Ref()
        End If
        Call Close_Net()
        BBarCode.Focus()
    End Sub
    Private Sub Save(ByVal IsRef As Boolean)
        On Error Resume Next
        ' Only a posted invoice (Send) that saved Ok goes on to payment. PayE picks the dialog.
        Call S_Save(IsRef, True)
        If Ok = True And Send = True And PayE = "Cash" Then
            Dim PP As New FrmSEA2, vPrint As PrintDocument, I3 As Double
            ' tColor carries the net total into the dialog. The pole is closed while the dialog is
            ' open and reopened after it, whatever the result.
            tColor = SolNet.Text : Call Close_Pole()
            i = PP.ShowDialog(Me)
            If i = DialogResult.OK Then
                ' With no printer installed, nothing is printed, but the change message below
                ' still shows.
                If PrinterSettings.InstalledPrinters.Count > 0 Then
                    vPrint = New PrintDocument
                    ' The paid amount and the change from the dialog replace tColor and tMensure
                    ' before printing starts.
                    tColor = PP.SolD.Text : tMensure = PP.Balance.Text
                    '-------------------------------------------------------------------
                    If Users_Check(35) = True Then
                        vPrint.PrinterSettings.PrinterName = Users_Text01
                        ' Val returns a Double, so a copy count of 2.5 prints 2 copies. An empty
                        ' or zero count prints none.
                        For I3 = 1 To Val(PP.CPrint.Text)
                            ' The handler is removed after each Print, so every copy raises it
                            ' once and handlers never pile up on the shared PrintDocument.
                            AddHandler vPrint.PrintPage, AddressOf PrintPageHandler1 : vPrint.Print()
                            RemoveHandler vPrint.PrintPage, AddressOf PrintPageHandler1
                        Next
                    End If
                    '-------------------------------------------------------------------
                    vPrint.PrinterSettings.PrinterName = Users_Text01
                    ' This receipt always prints. The one above needs Users_Check(35). Both go to
                    ' Users_Text01.
                    For I3 = 1 To Val(PP.CPrint.Text)
                        AddHandler vPrint.PrintPage, AddressOf PrintPageHandler2 : vPrint.Print()
                        RemoveHandler vPrint.PrintPage, AddressOf PrintPageHandler2
                    Next
                    '-------------------------------------------------------------------
                    If Users_Check(25) = True Then Call Print_Sections()
                End If
                If Val(PP.Balance.Text) <> 0 And Users_Check(14) = True Then
                    MsgBox("المبلغ المطلوب : " & Val(PP.SolNet.Text) & vbCr & "المبلغ المقبوض : " & Val(PP.SolD.Text) & _
                           vbCr & "المبلغ المرتجع : " & Val(PP.Balance.Text), MsgBoxStyle.Exclamation, STitle)
                End If
            ElseIf i = DialogResult.Yes Then
                ' Yes saves without printing but still reports the change.
                If Val(PP.Balance.Text) <> 0 And Users_Check(14) = True Then
                    MsgBox("المبلغ المطلوب : " & Val(PP.SolNet.Text) & vbCr & "المبلغ المقبوض : " & Val(PP.SolD.Text) & _
                           vbCr & "المبلغ المرتجع : " & Val(PP.Balance.Text), MsgBoxStyle.Exclamation, STitle)
                End If
            ElseIf i = DialogResult.Cancel Then
                ' Cancel turns the saved invoice back into an unposted draft. Send is cleared
                ' first, so the stored [Send] value is False.
                Send = False : Ok = False
                Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If
            Call Open_Pole()
        ElseIf Ok = True And Send = True And PayE = "Credit" Then
            Dim PP As New FrmSEA1, vPrint As PrintDocument, I3 As Double
            tColor = SolNet.Text : Call Close_Pole()
            ' A credit sale has no change, so tMensure is zeroed before the dialog.
            tMensure = 0 : i = PP.ShowDialog(Me)
            If i = DialogResult.OK Then
                If PrinterSettings.InstalledPrinters.Count > 0 Then
                    vPrint = New PrintDocument
                    '-------------------------------------------------------------------
                    If Users_Check(35) = True Then
                        vPrint.PrinterSettings.PrinterName = Users_Text01
                        For I3 = 1 To Val(PP.CPrint.Text)
                            AddHandler vPrint.PrintPage, AddressOf PrintPageHandler1 : vPrint.Print()
                            RemoveHandler vPrint.PrintPage, AddressOf PrintPageHandler1
                        Next
                    End If
                    '-------------------------------------------------------------------
                    vPrint.PrinterSettings.PrinterName = Users_Text01
                    For I3 = 1 To Val(PP.CPrint.Text)
                        AddHandler vPrint.PrintPage, AddressOf PrintPageHandler2 : vPrint.Print()
                        RemoveHandler vPrint.PrintPage, AddressOf PrintPageHandler2
                    Next
                    '-------------------------------------------------------------------
                    If Users_Check(25) = True Then Call Print_Sections()
                End If
            ElseIf i = DialogResult.Cancel Then
                Send = False : Ok = False
                Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If
            Call Open_Pole()
        ElseIf Ok = True And Send = True And PayE = "Debit" Then
            Dim PP As New FrmSEA3, vPrint As PrintDocument, I3 As Double
            tColor = SolNet.Text : Call Close_Pole()
            PP.SCode = SCode : PP.SolNet.Text = tColor
            ' The dialog opens with the current split, so a second pass starts from the amounts
            ' entered before.
            PP.Cash.Text = PCash : PP.Credit.Text = PCredit
            PP.SName.Text = SName.Text : PP.Customer = Customer.Text
            tMensure = 0 : i = PP.ShowDialog(Me)
            ' OK and Yes both save the split. Only OK prints.
            If i = DialogResult.OK Or i = DialogResult.Yes Then
                ' A payment that is only cash is stored as a plain cash sale at the full net
                ' total. The entered change is kept only in tMensure.
                If Val(PP.Cash.Text) <> 0 And Val(PP.Credit.Text) = 0 And Val(PP.Debit.Text) = 0 Then
                    tColor = Val(PP.Cash.Text) : tMensure = Val(PP.VChange.Text)
                    '-------------------------------------------------------
                    SolD = SolNet.Text : SolPay = SolNet.Text
                    PCash = SolD : PCredit = 0 : PDebit = 0 : PayE = "Cash"
                    Call S_Save(False, False)
                ElseIf Val(PP.Cash.Text) = 0 And Val(PP.Credit.Text) <> 0 And Val(PP.Debit.Text) = 0 Then
                    tColor = Val(PP.Credit.Text) : tMensure = Val(PP.VChange.Text)
                    '-------------------------------------------------------
                    SolD = 0 : SolPay = SolNet.Text
                    PCash = 0 : PCredit = SolPay : PDebit = 0 : PayE = "Credit"
                    Call S_Save(False, False)
                Else
                    ' A real split takes the account and customer chosen in the dialog. For
                    ' example, cash 100, credit 50 and change 10 give tColor 150, SolD 90, SolPay
                    ' 140 and a saved PCash of 90.
                    SCode = PP.SCode : SName.Text = PP.SName.Text
                    Customer.Text = PP.Customer : PCash = Val(PP.Cash.Text)
                    PCredit = Val(PP.Credit.Text) : PDebit = Val(PP.Debit.Text)
                    tMensure = Val(PP.VChange.Text)
                    tColor = Math.Round(PCash + PCredit, Users_Digits)
                    SolD = Math.Round(PCash - Val(tMensure), Users_Digits)
                    SolPay = Math.Round(PCash + PCredit - Val(tMensure), Users_Digits)
                    PCash = Math.Round(PCash - Val(tMensure), Users_Digits)
                    Call S_Save(False, False)
                    ' PCash goes back to the entered cash after the save, so the next dialog opens
                    ' with 100 rather than 90.
                    PCash = Val(PP.Cash.Text)
                End If
                If i = DialogResult.OK Then
                    If PrinterSettings.InstalledPrinters.Count > 0 Then
                        vPrint = New PrintDocument
                        '-------------------------------------------------------------------
                        If Users_Check(35) = True Then
                            vPrint.PrinterSettings.PrinterName = Users_Text01
                            For I3 = 1 To Val(PP.CPrint.Text)
                                AddHandler vPrint.PrintPage, AddressOf PrintPageHandler1 : vPrint.Print()
                                RemoveHandler vPrint.PrintPage, AddressOf PrintPageHandler1
                            Next
                        End If
                        '-------------------------------------------------------------------
                        vPrint.PrinterSettings.PrinterName = Users_Text01
                        For I3 = 1 To Val(PP.CPrint.Text)
                            AddHandler vPrint.PrintPage, AddressOf PrintPageHandler2 : vPrint.Print()
                            RemoveHandler vPrint.PrintPage, AddressOf PrintPageHandler2
                        Next
                        '-------------------------------------------------------------------
                        If Users_Check(25) = True Then Call Print_Sections()
                    End If
                End If
            ElseIf i = DialogResult.Cancel Then
                Send = False : Ok = False
                Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If
            Call Open_Pole()
        End If
        BBarCode.Focus()
    End Sub
    Private Sub Print_Sections()
        Dim vPrint As New PrintDocument, i1 As Integer, i2 As Integer
        ' Each section or source on the invoice prints to the printer named in its ACC_Z row.
        ' Entries with no row are skipped.
        Fill_Sections(Section, Sections, DG1, "")
        For i1 = 0 To Sections.Items.Count - 1
            Call Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(CStr(Sections.Items(i1)), "'", "''") & "'", "ACC_Z", DS)
            If DS.Tables("ACC_Z").Rows.Count > 0 Then
                ' Section is set before Print and keeps the last printed value afterwards.
                Section = Sections.Items(i1)
                vPrint.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                AddHandler vPrint.PrintPage, AddressOf PrintPageHandler3
                vPrint.Print()
                RemoveHandler vPrint.PrintPage, AddressOf PrintPageHandler3
            End If
            ' The ACC_Z table is emptied so the next entry's lookup does not see this row.
            DS.Tables("ACC_Z").Clear()
        Next
        Fill_Sources(Source, Sources, DG1, "")
        For i2 = 0 To Sources.Items.Count - 1
            Call Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(CStr(Sources.Items(i2)), "'", "''") & "'", "ACC_Z", DS)
            If DS.Tables("ACC_Z").Rows.Count > 0 Then
                Source = Sources.Items(i2)
                vPrint.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                AddHandler vPrint.PrintPage, AddressOf PrintPageHandler4
                vPrint.Print()
                RemoveHandler vPrint.PrintPage, AddressOf PrintPageHandler4
            End If
            DS.Tables("ACC_Z").Clear()
        Next
    End Sub
    Private Sub Read_Customer_VIP()
        On Error Resume Next
        ' Pay 0 means no VIP customer, so the form is left unchanged.
        If Pay = 0 Then Exit Sub
        Read_To_DataSet("SELECT * FROM [ACC_B] Where [Number] = " & Pay, "ACC_B", DS)
        If DS.Tables("ACC_B").Rows.Count > 0 Then
            GroupBox3.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
            Customer.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
        End If
        DS.Tables("ACC_B").Clear()
    End Sub
    Private Sub Garsarex()
        On Error Resume Next
        ' Once an invoice is posted, the payment buttons stay disabled unless Users_CheckL(0)
        ' allows them.
        If Send = True And Users_CheckL(0) = False Then
            CmdCash.Enabled = False : CmdCredit.Enabled = False : CmdAccount.Enabled = False
        Else
            CmdCash.Enabled = Users_Check(24) : CmdCredit.Enabled = Users_Check(24) : CmdAccount.Enabled = Users_Check(24)
        End If
        CmdNew.Enabled = Users_CheckL(103) : CmdCancel.Visible = Users_Check(20)
        CmdDraftSave.Enabled = New_Edit(18)
        CmdPrint1.Enabled = Users_Check(34) : CmdPrint2.Enabled = Users_CheckL(105) : CmdPrint3.Enabled = Users_CheckL(105)
        CmdPrint4.Enabled = Users_CheckL(105) : CmdCashDrawer.Enabled = Users_Check(9)
        ' A draft can be saved only while the invoice is unposted, and only when New_Edit(18)
        ' allows it.
        If CmdDraftSave.Enabled = True Then CmdDraftSave.Enabled = (Send = False)
        ' Without New_Edit(18), CmdPrint2 and CmdPrint3 are disabled even when Users_CheckL(105)
        ' enabled them.
        If New_Edit(18) = False Then
            CmdPrint2.Enabled = False : CmdPrint3.Enabled = False
        End If
        SolH.ReadOnly = Not Users_EmpChk(90) : MVAT.ReadOnly = Not Users_EmpChk(90) : SolOther.ReadOnly = Not Users_EmpChk(90)
        ' This can only narrow CmdAddOrder. Once disabled, it is not re-enabled here on later
        ' calls.
        If CmdAddOrder.Enabled = True Then CmdAddOrder.Enabled = Users_EmpChk(81)
        CmdInvList.Enabled = Users_EmpChk(82) : CmdDraftList.Enabled = Users_EmpChk(83)
        If CmdAccount.Enabled = True Then CmdAccount.Enabled = Users_EmpChk(84)
        CmdRound.Visible = Users_Check(23) : Audit.Enabled = Users_CheckL(106)
        SP.Visible = ELVIZA22
    End Sub
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        Dim Xi As String, Xn As String, Xw() As String, Xj As Integer
        With DG1
            ' Rows with an empty column 2 are not priced or shown.
            If .Item(2, Row).Value <> "" Then
                ' Editing the line total (column 13) derives the unit price as total divided by
                ' quantity. With zero quantity, the total is recomputed instead.
                If Col = 13 And Not Val(.Item(8, Row).Value) = 0 Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                Else
                    ' Line total is quantity times price, less the column 10 percentage. For
                    ' example, 3 × 20 = 60, and a 10 discount gives 54. Each step rounds to
                    ' Users_Digits.
                    .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    .Item(13, Row).Value = Math.Round(Val(.Item(13, Row).Value) - Val(.Item(13, Row).Value) * Val(.Item(10, Row).Value) / 100, Users_Digits)
                End If
                ' A free item is added only when the quantity column itself is edited to a
                ' positive value.
                If Users_Check(19) = True And Val(.Item(8, Row).Value) > 0 And Col = 8 Then
                    Call Add_Free_Item(NumRec, DG1, SCode)
                End If
                ' This runs before the display writes, which read SolNet.Text.
                Call SumNumbers()
                If Users_ACC_T_Pole = 1 And Not Users_ACC_T_ComPort = "" Then
                    Xi = ""
                    If Users_ACC_T_Currency = "" Then
                        ' The width is MaxChar − 10, then 2 characters of currency or blanks, then
                        ' an 8-wide price. With MaxChar 20 and a one-character currency, that
                        ' fills exactly 20 characters.
                        Xi = Xi.PadRight(Users_ACC_T_MaxChar - 10, " ") & "  "
                    Else
                        Xi = Xi.PadRight(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                    End If
                    Xi = Xi & Format(Val(.Item(12, Row).Value), "0.00").PadLeft(8)
                    If Users_ACC_T_ScreenType = 0 Then
                        Pole.Write(Xi)
                        ' The total caption is cut to MaxChar − 10 and right-aligned, so it lines
                        ' up with the price line above.
                        Xi = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
                        If Users_ACC_T_Currency = "" Then
                            Xi = Xi.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                        Else
                            Xi = Xi.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                        End If
                        Xi = Xi & Format(Val(SolNet.Text), "0.00").PadLeft(8)
                        Pole.Write(Xi)
                    Else
                        Xn = ""
                        ' On this screen type, the welcome and total settings hold numeric
                        ' character codes. The total codes are comma-separated, and empty entries
                        ' are skipped.
                        Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
                        Pole.Write(Convert.ToString(ChrW(Users_ACC_T_MaxChar)))
                        Xw = Split(Users_ACC_T_TotalText, ",")
                        For Xj = 0 To Xw.Length - 1
                            If Not Xw(Xj) = "" Then Xn = Xn & ChrW(Val(Xw(Xj)))
                        Next
                        Pole.Write(Convert.ToString(Xn))
                        Pole.Write(Format(Val(Xi), "0.00"))
                    End If
                End If
                ' The second monitor is updated whenever the pole setting is 1 and more than one
                ' screen exists, even when no COM port is set.
                If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
                    Second_Screen.Set_Item(.Item(2, Row).Value, Users_ACC_T_Currency & " " & Format(Val(.Item(12, Row).Value), "0.00"), DG1, SolNet.Text)
                End If
            End If
        End With
    End Sub
End Class
