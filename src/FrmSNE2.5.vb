Imports System.Drawing.Printing
Partial Public Class FrmSNE2
    Inherits System.Windows.Forms.Form


#Region "Save"
    Private Sub S_Save(ByVal IsRef As Boolean, ByVal Net As Boolean)
        ' With Resume Next, a failing read, save or network step does not stop the rest of this
        ' method.
        On Error Resume Next
        Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "'", "ACC_A", DS)
        If DS.Tables("ACC_A").Rows.Count > 0 Then
            NumCode = DS.Tables("ACC_A").Rows(0).Item("Number").ToString
            SName.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
        Else
            NumCode = 0
        End If
        ' This empties every table in DS, so later reads do not see this lookup's rows.
        DS.Clear()
        If Net Then Open_Net()
        If SCode = "" Then
            MsgBox("You cannot save, without the account entry", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, STitle)
            Ok = False
            BBarCode.Focus()
        ElseIf Val(Total.Text) = 0 Then
            MsgBox("You cannot save, without invoice value", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, STitle)
            Ok = False
            BBarCode.Focus()
        Else
            If Net Then
                ' A sent sale with no invoice number fetches one before the older-invoice check.
                If Trim(NumInv.Text) = "" And Send Then Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                If Trim(NumInv.Text) = "" Then
                    Ok = True
                Else
                    Is_Older()
                End If
                ' When Ok is False after the checks above, the number and pay time are read again.
                ' Sent sales keep the current invoice number.
                If Not Ok And Not Send Then
                    Read_NumB_Stock_F("نقاط البيع", NumB, "")
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                ElseIf Not Ok And Send Then
                    Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                End If
            End If
            ' Ok is forced True here whichever way the number branch went, so callers treat any
            ' save that passed both checks as done.
            Ok = True
            SS_Save()
            Garsarex()
            Is_Save(18) = True
            BBarCode.Focus()
            If IsRef Then Ref()
        End If
        ' This runs on every path, including failed checks and calls with Net False.
        Close_Net()
        BBarCode.Focus()
    End Sub
#End Region

#Region "Save"
    Private Sub Save(ByVal IsRef As Boolean)
        On Error Resume Next
        Dim PrtDocP As PrintDocument

        S_Save(IsRef, True)

        ' The payment dialogs open only when the save passed its checks and the sale is being
        ' sent.
        If Ok And Send = True And PayE = "Cash" Then

            Dim Cash As New FrmSEE2

            tColor = SolNet.Text
            ' The customer display stays closed while the payment dialog is open. Every branch
            ' reopens it after the dialog.
            Close_Pole()
            i = Cash.ShowDialog(Me)
            ' Result 1 (OK) saves and prints, 6 (Yes) only shows the change, and 2 (Cancel)
            ' reverts to draft.
            If i = 1 Then
                ' With no printer installed, nothing is printed, but the sale stays saved.
                If PrinterSettings.InstalledPrinters.Count > 0 Then
                    PrtDocP = New PrintDocument
                    ' tColor and tMensure now carry the received amount and the change for the
                    ' printed receipt.
                    tColor = Cash.SolD.Text
                    tMensure = Cash.Balance.Text

                    If Users_Check(35) Then
                        'Print 2
                        PrtDocP.PrinterSettings.PrinterName = Users_Text01
                        ' The copy count comes from the dialog. A blank or zero count prints
                        ' nothing. The loop variable is local, so the dialog result in the field i
                        ' is not changed.
                        For i As Double = 1 To Val(Cash.CPrint.Text)
                            ' The handler is added and removed around each Print. If it stayed
                            ' attached, the next Print would raise the page event twice.
                            AddHandler PrtDocP.PrintPage, AddressOf PrintPageHandler1
                            PrtDocP.Print()
                            RemoveHandler PrtDocP.PrintPage, AddressOf PrintPageHandler1
                        Next
                    End If

                    ' The main receipt always prints. The extra receipt above depends on right 35.
                    PrtDocP.PrinterSettings.PrinterName = Users_Text01

                    For i As Double = 1 To Val(Cash.CPrint.Text)
                        AddHandler PrtDocP.PrintPage, AddressOf PrintPageHandler2
                        PrtDocP.Print()
                        RemoveHandler PrtDocP.PrintPage, AddressOf PrintPageHandler2
                    Next

                    If Users_Check(25) Then
                        Print_Sections()
                    End If

                End If
                If Val(Cash.Balance.Text) <> 0 And Users_Check(14) Then MsgBox("Required Value : " & Val(Cash.SolNet.Text) & vbCr & _
                "Received Value : " & Val(Cash.SolD.Text) & vbCr & _
                "Change Value : " & Val(Cash.Balance.Text), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, STitle)

            ElseIf i = 6 Then
                If Val(Cash.Balance.Text) <> 0 And Users_Check(14) Then MsgBox("Required Value : " & Val(Cash.SolNet.Text) & vbCr & _
                "Received Value : " & Val(Cash.SolD.Text) & vbCr & _
                "Change Value : " & Val(Cash.Balance.Text), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, STitle)

            ElseIf i = 2 Then
                ' Cancel in the payment dialog turns the sale that was just saved back into a
                ' draft. Ok False keeps the caller from treating it as completed.
                Send = False : Ok = False
                Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If

            Open_Pole()

        ElseIf Ok And Send = True And PayE = "Credit" Then

            Dim Credit As New FrmSEE1

            tColor = SolNet.Text
            Close_Pole()
            tMensure = 0
            i = Credit.ShowDialog(Me)
            If i = 1 Then
                If PrinterSettings.InstalledPrinters.Count > 0 Then
                    PrtDocP = New PrintDocument

                    If Users_Check(35) Then
                        'Print 2
                        PrtDocP.PrinterSettings.PrinterName = Users_Text01
                        For i As Double = 1 To Val(Credit.CPrint.Text)
                            AddHandler PrtDocP.PrintPage, AddressOf PrintPageHandler1
                            PrtDocP.Print()
                            RemoveHandler PrtDocP.PrintPage, AddressOf PrintPageHandler1
                        Next
                    End If

                    PrtDocP.PrinterSettings.PrinterName = Users_Text01

                    For i As Double = 1 To Val(Credit.CPrint.Text)
                        AddHandler PrtDocP.PrintPage, AddressOf PrintPageHandler2
                        PrtDocP.Print()
                        RemoveHandler PrtDocP.PrintPage, AddressOf PrintPageHandler2
                    Next

                    If Users_Check(25) Then
                        Print_Sections()
                    End If

                End If

            ElseIf i = 2 Then
                Send = False : Ok = False
                Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If
            Open_Pole()

        ElseIf Ok And Send = True And PayE = "Debit" Then

            Dim Credit_Cash_Debit As New FrmSEE3

            tColor = SolNet.Text
            Close_Pole()
            Credit_Cash_Debit.SCode = SCode
            Credit_Cash_Debit.SolNet.Text = tColor
            Credit_Cash_Debit.Cash.Text = PCash
            Credit_Cash_Debit.Credit.Text = PCredit
            Credit_Cash_Debit.SName.Text = SName.Text
            Credit_Cash_Debit.Customer = Customer.Text
            tMensure = 0
            i = Credit_Cash_Debit.ShowDialog(Me)
            ' Both OK and Yes save the split. Only OK prints.
            If i = 1 Or i = 6 Then

                ' If only one of the three amounts is non-zero, the sale is saved as a plain cash
                ' or credit sale. Only a real mix takes the split path below.
                If Val(Credit_Cash_Debit.Cash.Text) <> 0 And Val(Credit_Cash_Debit.Credit.Text) = 0 And Val(Credit_Cash_Debit.Debit.Text) = 0 Then
                    tColor = Val(Credit_Cash_Debit.Cash.Text)
                    tMensure = Val(Credit_Cash_Debit.VChange.Text)
                    SolD = SolNet.Text
                    SolPay = SolNet.Text
                    PCash = SolD
                    PCredit = 0
                    PDebit = 0
                    PayE = "Cash"
                    ' The network is not reopened and the screen is not refreshed. The outer save
                    ' already handled both.
                    S_Save(False, False)
                ElseIf Val(Credit_Cash_Debit.Cash.Text) = 0 And Val(Credit_Cash_Debit.Credit.Text) <> 0 And Val(Credit_Cash_Debit.Debit.Text) = 0 Then
                    tColor = Val(Credit_Cash_Debit.Credit.Text)
                    tMensure = Val(Credit_Cash_Debit.VChange.Text)
                    SolD = 0
                    SolPay = SolNet.Text
                    PCash = 0
                    PCredit = SolPay
                    PDebit = 0
                    PayE = "Credit"
                    S_Save(False, False)
                Else
                    SCode = Credit_Cash_Debit.SCode
                    SName.Text = Credit_Cash_Debit.SName.Text
                    Customer.Text = Credit_Cash_Debit.Customer
                    PCash = Val(Credit_Cash_Debit.Cash.Text)
                    PCredit = Val(Credit_Cash_Debit.Credit.Text)
                    PDebit = Val(Credit_Cash_Debit.Debit.Text)
                    tMensure = Val(Credit_Cash_Debit.VChange.Text)
                    ' Worked example with Cash 100, Credit 50, change 20 and two digits: tColor
                    ' 150, SolD 80, SolPay 130, PCash 80.
                    tColor = Math.Round(PCash + PCredit, Users_Digits)
                    SolD = Math.Round(PCash - Val(tMensure), Users_Digits)
                    SolPay = Math.Round(PCash + PCredit - Val(tMensure), Users_Digits)
                    PCash = Math.Round(PCash - Val(tMensure), Users_Digits)
                    S_Save(False, False)
                    ' The mixed split was reduced by the change for saving. Putting the entered
                    ' cash back lets the dialog show the amount as typed the next time it opens.
                    PCash = Val(Credit_Cash_Debit.Cash.Text)
                End If

                If i = 1 Then

                    If PrinterSettings.InstalledPrinters.Count > 0 Then
                        PrtDocP = New PrintDocument

                        If Users_Check(35) Then
                            'Print 2
                            PrtDocP.PrinterSettings.PrinterName = Users_Text01
                            For i As Double = 1 To Val(Credit_Cash_Debit.CPrint.Text)
                                AddHandler PrtDocP.PrintPage, AddressOf PrintPageHandler1
                                PrtDocP.Print()
                                RemoveHandler PrtDocP.PrintPage, AddressOf PrintPageHandler1
                            Next
                        End If

                        PrtDocP.PrinterSettings.PrinterName = Users_Text01

                        For i As Double = 1 To Val(Credit_Cash_Debit.CPrint.Text)
                            AddHandler PrtDocP.PrintPage, AddressOf PrintPageHandler2
                            PrtDocP.Print()
                            RemoveHandler PrtDocP.PrintPage, AddressOf PrintPageHandler2
                        Next

                        If Users_Check(25) Then
                            Print_Sections()
                        End If

                    End If

                End If

            ElseIf i = 2 Then
                Send = False : Ok = False
                Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If
            Open_Pole()

        End If

        BBarCode.Focus()

    End Sub
#End Region

#Region "Print_Sections"
    ''' <summary>
    ''' One ticket is printed per section, then one per source, for the items in the grid. A name
    ''' with no ACC_Z row is skipped.
    ''' </summary>
    Private Sub Print_Sections()

        ' One document is reused, and only its printer name changes per ticket.
        Dim PrtDoc As New Printing.PrintDocument

        Fill_Sections(Section, Sections, DG1, "")
        For i As Integer = 0 To Sections.Items.Count - 1
            ' Quotes are doubled so that a name containing an apostrophe still matches.
            Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(CStr(Sections.Items(i)), "'", "''") & "'", "ACC_Z", DS)
            If DS.Tables("ACC_Z").Rows.Count > 0 Then
                ' Section holds the current name while its ticket is printed.
                Section = Sections.Items(i)
                PrtDoc.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                AddHandler PrtDoc.PrintPage, AddressOf PrintPageHandler3
                PrtDoc.Print()
                RemoveHandler PrtDoc.PrintPage, AddressOf PrintPageHandler3
            End If
            ' Clearing the table keeps one name's row from being read for the next.
            DS.Tables("ACC_Z").Clear()
        Next

        Fill_Sources(Source, Sources, DG1, "")
        For i As Integer = 0 To Sources.Items.Count - 1
            Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(CStr(Sources.Items(i)), "'", "''") & "'", "ACC_Z", DS)
            If DS.Tables("ACC_Z").Rows.Count > 0 Then
                Source = Sources.Items(i)
                PrtDoc.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                AddHandler PrtDoc.PrintPage, AddressOf PrintPageHandler4
                PrtDoc.Print()
                RemoveHandler PrtDoc.PrintPage, AddressOf PrintPageHandler4
            End If
            DS.Tables("ACC_Z").Clear()
        Next

    End Sub
#End Region

#Region "Read_Customer_VIP"
    Private Sub Read_Customer_VIP()
        On Error Resume Next
        ' Pay 0 means no customer is chosen, so nothing is read.
        If Pay = 0 Then Exit Sub
        Read_To_DataSet("SELECT * FROM [ACC_B] Where [Number] = " & Pay, "ACC_B", DS)
        If DS.Tables("ACC_B").Rows.Count > 0 Then
            GroupBox3.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
            Customer.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
        End If
        DS.Tables("ACC_B").Clear()
    End Sub
#End Region

#Region "Garsarex"
    Private Sub Garsarex()
        On Error Resume Next

        ' Once a sale is sent, the payment buttons stay locked unless the user has right 0.
        If Send = True And Users_CheckL(0) = False Then
            CmdCash.Enabled = False
            CmdCredit.Enabled = False
            CmdAccount.Enabled = False
        Else
            CmdCash.Enabled = Users_Check(24)
            CmdCredit.Enabled = Users_Check(24)
            CmdAccount.Enabled = Users_Check(24)
        End If
        CmdNew.Enabled = Users_CheckL(103)
        CmdCancel.Visible = Users_Check(20)
        CmdDraftSave.Enabled = New_Edit(18)
        CmdPrint1.Enabled = Users_Check(34)
        CmdPrint2.Enabled = Users_CheckL(105)
        CmdPrint3.Enabled = Users_CheckL(105)
        CmdPrint4.Enabled = Users_CheckL(105)
        CmdCashDrawer.Enabled = Users_Check(9)
        ' A sent sale cannot be saved as a draft again.
        If CmdDraftSave.Enabled = True Then CmdDraftSave.Enabled = Not Send
        ' Without edit right 18, the second and third prints are off whatever right 105 gives.
        If New_Edit(18) = False Then
            CmdPrint2.Enabled = False
            CmdPrint3.Enabled = False
        End If

        SolH.ReadOnly = Not Users_EmpChk(90)
        MVAT.ReadOnly = Not Users_EmpChk(90)
        SolOther.ReadOnly = Not Users_EmpChk(90)

        ' These checks can only turn a button off. They never re-enable one that is already
        ' disabled.
        If CmdAddOrder.Enabled = True Then CmdAddOrder.Enabled = Users_EmpChk(81)
        CmdInvList.Enabled = Users_EmpChk(82)
        CmdDraftList.Enabled = Users_EmpChk(83)
        If CmdAccount.Enabled = True Then CmdAccount.Enabled = Users_EmpChk(84)
        CmdRound.Visible = Users_Check(23)
        Audit.Enabled = Users_CheckL(106)

        SP.Visible = ELVIZA22

    End Sub
#End Region

#Region "Sum_Qty"
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next

        Dim Sql1 As String
        Dim Sql2 As String
        Dim Myarr() As String
        Dim Lp As Integer

        With DG1
            ' Rows with an empty column 2 are not recalculated.
            If .Item(2, Row).Value <> "" Then

                'حساب التطابق بين الكميات والأسعار كنتيجة النهائية

                If Col = 13 And Val(.Item(8, Row).Value) <> 0 Then    ' a / b = c
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                Else
                    ' Otherwise column 13 is column 8 × column 12 less the column 10 percent. For
                    ' example, 3 × 10 = 30, less 10% gives 27.
                    .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    .Item(13, Row).Value = Math.Round(Val(.Item(13, Row).Value) - (Val(.Item(13, Row).Value) * Val(.Item(10, Row).Value) / 100), Users_Digits)
                End If

                ' A free item is added only for a positive value typed into column 8 while right
                ' 19 is on.
                If Users_Check(19) = True And Val(.Item(8, Row).Value) > 0 And Col = 8 Then Add_Free_Item(NumRec, DG1, SCode)

                ' The totals are summed before the display line, so SolNet already includes this
                ' row.
                SumNumbers()

                If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then

                    Sql1 = ""

                    If Users_ACC_T_Currency = "" Then
                        ' With no currency, the line is MaxChar - 10 spaces, then 2 spaces, then
                        ' an 8-wide price. For MaxChar 20 that is 10 + 2 + 8 = 20 characters.
                        Sql1 = Sql1.PadRight(Users_ACC_T_MaxChar - 10, " ") & "  "
                    Else
                        Sql1 = Sql1.PadRight(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                    End If

                    Sql1 &= Format(Val(.Item(12, Row).Value), "0.00").PadLeft(8)

                    If Users_ACC_T_ScreenType = 0 Then

                        Pole.Write((Sql1))
                        Sql1 = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)

                        If Users_ACC_T_Currency = "" Then
                            Sql1 = Sql1.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                        Else
                            Sql1 = Sql1.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                        End If

                        Sql1 &= Format(Val(SolNet.Text), "0.00").PadLeft(8)
                        Pole.Write((Sql1))

                    Else

                        Sql2 = ""
                        ' WelcomeText is read as a number and sent as a single character.
                        Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
                        Pole.Write(Convert.ToString(ChrW(Users_ACC_T_MaxChar)))
                        ' TotalText is a comma list of character codes. Empty entries are skipped.
                        Myarr = Split(Users_ACC_T_TotalText, ",")
                        For Lp = 0 To Myarr.Length - 1
                            If Myarr(Lp) <> "" Then Sql2 &= ChrW(Val(Myarr(Lp)))
                        Next
                        Pole.Write(Convert.ToString(Sql2))
                        Pole.Write(Format(Val(Sql1), "0.00"))

                    End If

                End If

                ' The second screen is updated only when more than one monitor is attached.
                If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then Second_Screen.Set_Item(.Item(2, Row).Value, Users_ACC_T_Currency & " " & Format(Val(.Item(12, Row).Value), "0.00"), DG1, SolNet.Text)
            End If
        End With

    End Sub
#End Region

End Class
