Imports System.IO.Ports
Imports System.Drawing.Printing
Imports System.Data.OleDb
Partial Public Class FrmQUABELIX1
    Inherits System.Windows.Forms.Form

    Private Sub S_Save(ByVal IsRef As Boolean, ByVal Net As Boolean)
        On Error Resume Next
        ' Apostrophes are doubled so the code fits inside the SQL string literal.
        Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "'", "ACC_A", DS)
        ' NumCode becomes 0 when no ACC_A row matches. SName is overwritten before validation
        ' runs.
        If DS.Tables("ACC_A").Rows.Count > 0 Then NumCode = DS.Tables("ACC_A").Rows(0).Item("Number").ToString : SName.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString Else NumCode = 0
        DS.Clear()
        If Net Then Open_Net()
        If SCode = "" Then
            MsgBox("لا تستطيع التخزين والترحيل دون إدخال الحساب", MsgBoxStyle.Exclamation, STitle) : Ok = False : BBarCode.Focus()
        ElseIf Val(Total.Text) = 0 Then
            MsgBox("لا تستطيع التخزين والترحيل دون قيمة للفاتورة", MsgBoxStyle.Exclamation, STitle) : Ok = False : BBarCode.Focus()
        Else
            If Net Then
                ' A sent invoice with no number gets one here before the numbering check.
                If Trim(NumInv.Text) = "" And Send Then Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                If Trim(NumInv.Text) = "" Then Ok = True Else Is_Older()
                ' When the check leaves Ok False, a fresh number and pay time are read, using the
                ' send path or the draft path according to Send.
                If Not Ok And Not Send Then
                    Read_NumB_Stock_F("نقاط البيع", NumB, "")
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                ElseIf Not Ok And Send Then
                    Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                End If
            End If

            ' Ok is forced True here whatever the numbering check above left, so every invoice
            ' that passes validation is saved.
            Ok = True
            SS_Save()
            Garsarex()

            Is_Save(18) = True
            BBarCode.Focus()
            If IsRef Then Ref()
        End If
        ' Close_Net runs even when Net is False or validation failed.
        Close_Net()
        BBarCode.Focus()
    End Sub
    Private Sub Save(ByVal IsRef As Boolean)
        On Error Resume Next
        S_Save(IsRef, True)
        ' Ok and Send must both be True after S_Save for any payment dialog to open.
        If Ok And Send And PayE = "Cash" Then
            Dim FrmSEA2 As New FrmSEA2
            tColor = SolNet.Text
            ' The pole port stays closed while the dialog is open. It is reopened after every
            ' outcome, including Cancel.
            Close_Pole()
            ' ShowDialog returns a DialogResult. 1 (OK) saves and prints, 6 (Yes) saves without
            ' printing, and 2 (Cancel) turns the invoice back into a draft.
            i = FrmSEA2.ShowDialog(Me)
            If i = 1 Then
                If PrinterSettings.InstalledPrinters.Count > 0 Then
                    Dim Print As New PrintDocument
                    ' tColor and tMensure are overwritten with the tendered amount and the change
                    ' before any page prints.
                    tColor = FrmSEA2.SolD.Text
                    tMensure = FrmSEA2.Balance.Text
                    If Users_Check(35) Then
                        Print.PrinterSettings.PrinterName = Users_Text01
                        ' When CPrint is empty or zero, Val returns 0 and no copies print.
                        For J As Double = 1 To Val(FrmSEA2.CPrint.Text)
                            ' The handler is added and removed around each Print call, so only one
                            ' handler is attached when a page prints.
                            AddHandler Print.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler1)
                            Print.Print()
                            RemoveHandler Print.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler1)
                        Next
                    End If
                    Print.PrinterSettings.PrinterName = Users_Text01
                    For J As Double = 1 To Val(FrmSEA2.CPrint.Text)
                        AddHandler Print.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler2)
                        Print.Print()
                        RemoveHandler Print.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler2)
                    Next
                    If Users_Check(25) Then Print_Sections()
                End If
                If Val(FrmSEA2.Balance.Text) <> 0 And Users_Check(14) Then MsgBox("المبلغ المطلوب : " & Val(FrmSEA2.SolNet.Text) & vbCr & "المبلغ المقبوض : " & Val(FrmSEA2.SolD.Text) & vbCr & "المبلغ المرتجع : " & Val(FrmSEA2.Balance.Text), MsgBoxStyle.Exclamation, STitle)
            ElseIf i = 6 Then
                If Val(FrmSEA2.Balance.Text) <> 0 And Users_Check(14) Then MsgBox("المبلغ المطلوب : " & Val(FrmSEA2.SolNet.Text) & vbCr & "المبلغ المقبوض : " & Val(FrmSEA2.SolD.Text) & vbCr & "المبلغ المرتجع : " & Val(FrmSEA2.Balance.Text), MsgBoxStyle.Exclamation, STitle)
            ElseIf i = 2 Then
                ' The invoice was already stored as sent, so Cancel rewrites that Stock_F row back
                ' to draft.
                Send = False : Ok = False : Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If
            Open_Pole()
        ElseIf Ok And Send And PayE = "Credit" Then
            Dim FrmSEA1 As New FrmSEA1
            tColor = SolNet.Text
            Close_Pole()
            ' tMensure is reset so a change value left over from an earlier cash sale is not
            ' carried into this one.
            tMensure = 0
            i = FrmSEA1.ShowDialog(Me)
            If i = 1 Then
                If PrinterSettings.InstalledPrinters.Count > 0 Then
                    Dim Print As New PrintDocument
                    If Users_Check(35) Then
                        Print.PrinterSettings.PrinterName = Users_Text01
                        For J As Double = 1 To Val(FrmSEA1.CPrint.Text)
                            AddHandler Print.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler1)
                            Print.Print()
                            RemoveHandler Print.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler1)
                        Next
                    End If
                    Print.PrinterSettings.PrinterName = Users_Text01
                    For J As Double = 1 To Val(FrmSEA1.CPrint.Text)
                        AddHandler Print.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler2)
                        Print.Print()
                        RemoveHandler Print.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler2)
                    Next
                    If Users_Check(25) Then Print_Sections()
                End If
            ElseIf i = 2 Then
                Send = False : Ok = False : Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If
            Open_Pole()

        ElseIf Ok And Send And PayE = "Debit" Then
            Dim FrmSEA3 As New FrmSEA3
            tColor = SolNet.Text
            Close_Pole()
            FrmSEA3.SCode = SCode
            FrmSEA3.SolNet.Text = tColor
            FrmSEA3.Cash.Text = PCash
            FrmSEA3.Credit.Text = PCredit
            FrmSEA3.SName.Text = SName.Text
            FrmSEA3.Customer = Customer.Text
            tMensure = 0
            i = FrmSEA3.ShowDialog(Me)
            ' OK and Yes both save the split payment, but only OK prints.
            If i = 1 Or i = 6 Then
                ' Cash alone, or credit alone, is saved as a plain cash or credit invoice instead
                ' of a split one.
                If Val(FrmSEA3.Cash.Text) <> 0 And Val(FrmSEA3.Credit.Text) = 0 And Val(FrmSEA3.Debit.Text) = 0 Then
                    tColor = Val(FrmSEA3.Cash.Text) : tMensure = Val(FrmSEA3.VChange.Text)
                    SolD = SolNet.Text : SolPay = SolNet.Text : PCash = SolD : PCredit = 0 : PDebit = 0
                    PayE = "Cash"
                    ' Net is False on this second save, so the connection is not reopened and no
                    ' new number is read. Close_Net still runs inside S_Save, and Ref is not
                    ' called.
                    S_Save(False, False)
                ElseIf Val(FrmSEA3.Cash.Text) = 0 And Val(FrmSEA3.Credit.Text) <> 0 And Val(FrmSEA3.Debit.Text) = 0 Then
                    tColor = Val(FrmSEA3.Credit.Text) : tMensure = Val(FrmSEA3.VChange.Text)
                    SolD = 0 : SolPay = SolNet.Text : PCash = 0 : PCredit = SolPay : PDebit = 0
                    PayE = "Credit"
                    S_Save(False, False)
                Else
                    ' The dialog may change the account, so SCode and SName are taken from it
                    ' before saving.
                    SCode = FrmSEA3.SCode
                    SName.Text = FrmSEA3.SName.Text
                    PCash = Val(FrmSEA3.Cash.Text) : PCredit = Val(FrmSEA3.Credit.Text) : PDebit = Val(FrmSEA3.Debit.Text)
                    tMensure = Val(FrmSEA3.VChange.Text)
                    tColor = Math.Round(PCash + PCredit, Users_Digits)
                    ' Worked example: cash 100, credit 50, change 10 gives tColor 150, SolD 90,
                    ' SolPay 140, and PCash 90 for the save.
                    SolD = Math.Round(PCash - Val(tMensure), Users_Digits) : SolPay = Math.Round(PCash + PCredit - Val(tMensure), Users_Digits) : PCash = Math.Round(PCash - Val(tMensure), Users_Digits)
                    S_Save(False, False)
                    ' PCash goes back to the cash typed in the dialog once the save has used the
                    ' net-of-change figure.
                    PCash = Val(FrmSEA3.Cash.Text)
                End If
                If i = 1 Then
                    If PrinterSettings.InstalledPrinters.Count > 0 Then
                        Dim Print3 As New PrintDocument
                        If Users_Check(35) Then
                            Print3.PrinterSettings.PrinterName = Users_Text01
                            For J As Double = 1 To Val(FrmSEA3.CPrint.Text)
                                AddHandler Print3.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler1)
                                Print3.Print()
                                RemoveHandler Print3.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler1)
                            Next
                        End If
                        Print3.PrinterSettings.PrinterName = Users_Text01
                        For J As Double = 1 To Val(FrmSEA3.CPrint.Text)
                            AddHandler Print3.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler2)
                            Print3.Print()
                            RemoveHandler Print3.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler2)
                        Next
                        If Users_Check(25) Then Print_Sections()
                    End If
                End If
            ElseIf i = 2 Then
                Send = False : Ok = False : Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If
            Open_Pole()
        End If
        BBarCode.Focus()
    End Sub
    ''' <summary>
    ''' This has no error handler, so a failure here goes up to the caller's On Error Resume Next.
    ''' Any remaining section and source tickets are then skipped.
    ''' </summary>
    Private Sub Print_Sections()
        Dim Print As New Drawing.Printing.PrintDocument
        Fill_Sections(Section, Sections, DG1, "")
        For X As Integer = 0 To Sections.Items.Count - 1
            Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(CStr(Sections.Items(X)), "'", "''") & "'", "ACC_Z", DS)
            ' A section with no matching ACC_Z row prints no ticket. Section is set before
            ' printing, and the printer name comes from the UserName column.
            If DS.Tables("ACC_Z").Rows.Count > 0 Then Section = Sections.Items(X) : Print.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString : AddHandler Print.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler3) : Print.Print() : RemoveHandler Print.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler3)
            ' The table is cleared after each lookup so Rows(0) always belongs to the current
            ' section or source.
            DS.Tables("ACC_Z").Clear()
        Next
        Fill_Sources(Source, Sources, DG1, "")
        For X As Integer = 0 To Sources.Items.Count - 1
            Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(CStr(Sources.Items(X)), "'", "''") & "'", "ACC_Z", DS)
            If DS.Tables("ACC_Z").Rows.Count > 0 Then Source = Sources.Items(X) : Print.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString : AddHandler Print.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler5) : Print.Print() : RemoveHandler Print.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler5)
            DS.Tables("ACC_Z").Clear()
        Next
    End Sub
    Private Sub Read_Customer_VIP()
        On Error Resume Next
        ' Pay 0 means no customer is linked, so no lookup is made.
        If Pay = 0 Then Exit Sub
        Read_To_DataSet("SELECT * FROM [ACC_B] Where [Number] = " & Pay, "ACC_B", DS)
        If DS.Tables("ACC_B").Rows.Count > 0 Then GroupBox3.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
        DS.Tables("ACC_B").Clear()
    End Sub

    Private Sub Garsarex()
        On Error Resume Next
        ' A sent invoice locks the payment buttons unless Users_CheckL(0) allows it.
        If Send And Not Users_CheckL(0) Then CmdCash.Enabled = False : CmdCredit.Enabled = False : CmdAccount.Enabled = False Else CmdCash.Enabled = Users_Check(24) : CmdCredit.Enabled = Users_Check(24) : CmdAccount.Enabled = Users_Check(24)
        CmdNew.Enabled = Users_CheckL(103)
        CmdCancel.Visible = Users_Check(20)
        CmdDraftSave.Enabled = New_Edit(18)
        CmdPrint1.Enabled = Users_Check(34)
        CmdPrint2.Enabled = Users_CheckL(105)
        CmdPrint3.Enabled = Users_CheckL(105)
        CmdTransfer.Enabled = Users_EmpChk(87)
        CmdCombine.Enabled = Users_Check(30)
        CmdCashDrawer.Enabled = Users_Check(9)
        ' This only narrows an enabled button, so a sent invoice can never be saved as a draft.
        If CmdDraftSave.Enabled Then CmdDraftSave.Enabled = Not Send
        ' This overrides the right checks on the two print buttons above.
        If New_Edit(18) = False Then CmdPrint2.Enabled = False : CmdPrint3.Enabled = False
        SolH.ReadOnly = Not Users_EmpChk(90)
        MVAT.ReadOnly = Not Users_EmpChk(90)
        SolOther.ReadOnly = Not Users_EmpChk(90)
        ' Both of these narrow the state set earlier, so a button already disabled stays disabled.
        If CmdAddOrder.Enabled Then CmdAddOrder.Enabled = Users_EmpChk(81)
        CmdInvList.Enabled = Users_EmpChk(82)
        CmdDraftList.Enabled = Users_EmpChk(83)
        If CmdAccount.Enabled Then CmdAccount.Enabled = Users_EmpChk(84)
        CmdRound.Visible = Users_Check(23)
        Audit.Enabled = Users_CheckL(106)
        SP.Visible = ELVIZA22
    End Sub
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG1
            If .Item(2, Row).Value <> "" Then
                ' Editing the total (column 13) derives the price from it. Example: 50 / 4 = 12.5.
                ' A zero in column 8 falls to the other branch and resets column 13 to 0.
                If Col = 13 And Val(.Item(8, Row).Value) <> 0 Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                Else
                    .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    ' Column 10 is a percent discount. Example: 3 × 10 = 30, less 10% = 27.
                    .Item(13, Row).Value = Math.Round(Val(.Item(13, Row).Value) - (Val(.Item(13, Row).Value) * Val(.Item(10, Row).Value) / 100), Users_Digits)
                End If
                ' A free item is added only when column 8 itself was edited to a positive value.
                If Users_Check(19) = True And Val(.Item(8, Row).Value) > 0 And Col = 8 Then Add_Free_Item(NumRec, DG1, SCode)
                SumNumbers()
                If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
                    Dim POut1 As String = ""
                    ' The line is MaxChar - 10 spaces, then 2 currency or blank characters, then 8
                    ' for the price. With MaxChar 20 that is 10 + 2 + 8.
                    If Users_ACC_T_Currency = "" Then POut1 &= POut1.PadRight((Users_ACC_T_MaxChar - 10), " ") & "  " Else POut1 &= POut1.PadRight((Users_ACC_T_MaxChar - 10), " ") & " " & Users_ACC_T_Currency
                    POut1 &= Format(Val(.Item(12, Row).Value), "0.00").PadLeft(8)
                    If Users_ACC_T_ScreenType = 0 Then
                        Pole.Write(POut1)
                        POut1 = Mid(Users_ACC_T_TotalText, 1, (Users_ACC_T_MaxChar - 10))
                        If Users_ACC_T_Currency = "" Then POut1 = POut1.PadLeft((Users_ACC_T_MaxChar - 10), " ") & "  " Else POut1 = POut1.PadLeft((Users_ACC_T_MaxChar - 10), " ") & " " & Users_ACC_T_Currency
                        POut1 &= Format(Val(SolNet.Text), "0.00").PadLeft(8)
                        Pole.Write(POut1)
                    Else
                        Dim POut3 As String = ""
                        Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
                        Pole.Write(Convert.ToString(ChrW(Users_ACC_T_MaxChar)))
                        ' Each comma-separated entry is a character code. Empty entries, such as
                        ' from a trailing comma, are skipped.
                        Dim Text() As String = Split(Users_ACC_T_TotalText, ",")
                        For J As Integer = 0 To Text.Length - 1
                            If Text(J) <> "" Then POut3 &= ChrW(Val(Text(J)))
                        Next
                        Pole.Write(Convert.ToString(POut3))
                        Pole.Write(Format(Val(POut1), "0.00"))
                    End If
                End If
                ' The second screen is updated only with the pole setting on and more than one
                ' monitor attached.
                If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
                    Call My.Forms.Second_Screen.Set_Item(.Item(2, Row).Value, Users_ACC_T_Currency & " " & Format(Val(.Item(12, Row).Value), "0.00"), DG1, SolNet.Text)
                End If
            End If
        End With
    End Sub
End Class
