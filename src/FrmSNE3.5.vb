Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports Microsoft.SqlServer.Management.Smo

Partial Public Class FrmSNE3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves the invoice when an account code is set and the total is not zero; otherwise it sets
    ''' Ok to False and saves nothing. Net = True opens the connection and re-reads the invoice
    ''' number and pay time. The split-payment path in Save passes False, so it re-saves without
    ''' either step.
    ''' </summary>
    Private Sub S_Save(ByVal IsRef As Boolean, ByVal Net As Boolean)
        On Error Resume Next
        ' Single quotes are doubled so that an account code containing an apostrophe still forms a
        ' valid literal.
        Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "'", "ACC_A", DS)
        If DS.Tables("ACC_A").Rows.Count > 0 Then
            NumCode = DS.Tables("ACC_A").Rows(0).Item("Number").ToString
            SName.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
        Else
            ' An unknown code leaves NumCode at 0, but SCode still passes the empty check below.
            NumCode = 0
        End If
        ' DS is shared by every lookup in this form, so it is cleared before the next
        ' Read_To_DataSet fills it.
        DS.Clear()

        If Net = True Then Open_Net()
        If SCode = "" Then
            MsgBox("You cannot save, without the account entry", MsgBoxStyle.Exclamation, STitle)
            Ok = False
            BBarCode.Focus()
        ElseIf Val(Total.Text) = 0 Then
            MsgBox("You cannot save, without invoice value", MsgBoxStyle.Exclamation, STitle)
            Ok = False
            BBarCode.Focus()
        Else
            If Net = True Then
                ' A sent invoice with no number yet gets one here first, and only then is it
                ' tested below.
                If Trim(NumInv.Text) = "" And Send = True Then Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                ' An empty number skips Is_Older and counts as valid.
                If Trim(NumInv.Text) = "" Then
                    Ok = True
                Else
                    Is_Older()
                End If
                ' When Is_Older leaves Ok False, the number and pay time are read again. Send
                ' decides which number reader is used.
                If Ok = False And Send = False Then
                    Read_NumB_Stock_F("نقاط البيع", NumB, "")
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                ElseIf Ok = False And Send = True Then
                    Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                End If
            End If
            ' Ok is forced to True for every save that passed the checks above, so Save always
            ' goes on to the payment step.
            Ok = True

            ' SS_Save runs before Garsarex so the buttons reflect the Send state after the save.
            SS_Save()
            Garsarex()
            Is_Save(18) = True
            BBarCode.Focus()
            If IsRef Then Ref()
        End If
        ' Runs on every path, including the two rejections, so a connection opened above is always
        ' closed.
        Close_Net()
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' The payment dialog opens only when the save succeeded and the invoice is marked sent.
    ''' ShowDialog results are DialogResult values: 1 = OK, 2 = Cancel, 6 = Yes.
    ''' </summary>
    Private Sub Save(ByVal IsRef As Boolean)
        On Error Resume Next
        S_Save(IsRef, True)

        If Ok = True Then
            If Send = True Then
                If PayE = "Cash" Then
                    Dim Form As New FrmSEE2
                    ' tColor carries the net total into the dialog. After OK it is replaced with
                    ' the received amount, and tMensure with the change.
                    tColor = SolNet.Text
                    ' The pole port is closed while the dialog is open and reopened after every
                    ' outcome.
                    Close_Pole()
                    i = Form.ShowDialog(Me)
                    If i = 1 Then
                        If Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
                            Dim PrintDocument1 As New System.Drawing.Printing.PrintDocument
                            Dim d1 As Double
                            tColor = Form.SolD.Text
                            tMensure = Form.Balance.Text
                            ' Users_Check(35) adds a run with PrintPageHandler1. The
                            ' PrintPageHandler2 run always happens when any printer is installed.
                            ' Both go to Users_Text01.
                            If Users_Check(35) = True Then
                                PrintDocument1.PrinterSettings.PrinterName = Users_Text01
                                ' CPrint is the copy count: "2" prints twice, and "0" or blank
                                ' prints nothing.
                                For d1 = 1 To Val(Form.CPrint.Text)
                                    ' The handler is attached and removed around each Print, so
                                    ' the shared document never holds two handlers at once.
                                    AddHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler1
                                    PrintDocument1.Print()
                                    RemoveHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler1
                                Next
                            End If
                            PrintDocument1.PrinterSettings.PrinterName = Users_Text01
                            For d1 = 1 To Val(Form.CPrint.Text)
                                AddHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler2
                                PrintDocument1.Print()
                                RemoveHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler2
                            Next
                            If Users_Check(25) = True Then Print_Sections()
                        End If

                        If Val(Form.Balance.Text) <> 0 And Users_Check(14) = True Then MsgBox("Required Value : " & Val(Form.SolNet.Text) & Chr(13) & "Received Value : " & Val(Form.SolD.Text) & Chr(13) & "Change Value : " & Val(Form.Balance.Text), MsgBoxStyle.Exclamation, STitle)

                    ElseIf i = 6 Then
                        ' Yes saves without printing but still shows the change.
                        If Val(Form.Balance.Text) <> 0 And Users_Check(14) = True Then MsgBox("Required Value : " & Val(Form.SolNet.Text) & Chr(13) & "Received Value : " & Val(Form.SolD.Text) & Chr(13) & "Change Value : " & Val(Form.Balance.Text), MsgBoxStyle.Exclamation, STitle)

                    ElseIf i = 2 Then
                        ' Cancel reverts the stored invoice to a draft and clears Send, so the
                        ' payment buttons unlock again.
                        Send = False : Ok = False
                        Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
                    End If
                    Open_Pole()

                ElseIf PayE = "Credit" Then
                    Dim Form As New FrmSEE1
                    tColor = SolNet.Text
                    Close_Pole()
                    ' Credit has no change, so tMensure is zeroed.
                    tMensure = 0
                    i = Form.ShowDialog(Me)
                    If i = 1 Then
                        If Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
                            Dim PrintDocument1 As New System.Drawing.Printing.PrintDocument
                            Dim d1 As Double
                            If Users_Check(35) = True Then
                                PrintDocument1.PrinterSettings.PrinterName = Users_Text01
                                For d1 = 1 To Val(Form.CPrint.Text)
                                    AddHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler1
                                    PrintDocument1.Print()
                                    RemoveHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler1
                                Next
                            End If
                            PrintDocument1.PrinterSettings.PrinterName = Users_Text01
                            For d1 = 1 To Val(Form.CPrint.Text)
                                AddHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler2
                                PrintDocument1.Print()
                                RemoveHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler2
                            Next
                            If Users_Check(25) = True Then Print_Sections()
                        End If

                    ElseIf i = 2 Then
                        Send = False : Ok = False
                        Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
                    End If
                    Open_Pole()

                ElseIf PayE = "Debit" Then
                    Dim Form As New FrmSEE3
                    tColor = SolNet.Text
                    Close_Pole()
                    Form.SCode = SCode
                    Form.SolNet.Text = tColor
                    ' PCash and PCredit hold the previous split, so reopening the dialog starts
                    ' from the last tendered amounts.
                    Form.Cash.Text = PCash
                    Form.Credit.Text = PCredit
                    Form.SName.Text = SName.Text
                    Form.Customer = Customer.Text
                    tMensure = 0
                    i = Form.ShowDialog(Me)
                    ' OK and Yes both record the payment; only OK prints.
                    If i = 1 Or i = 6 Then
                        ' Cash alone becomes a plain cash sale and credit alone a plain credit
                        ' sale. Any other mix is saved as a split.
                        If Val(Form.Cash.Text) <> 0 And Val(Form.Credit.Text) = 0 And Val(Form.Debit.Text) = 0 Then
                            tColor = Val(Form.Cash.Text)
                            tMensure = Val(Form.VChange.Text)
                            SolD = SolNet.Text
                            SolPay = SolNet.Text
                            PCash = SolD
                            PCredit = 0 : PDebit = 0
                            PayE = "Cash"
                            S_Save(False, False)

                        ElseIf Val(Form.Cash.Text) = 0 And Val(Form.Credit.Text) <> 0 And Val(Form.Debit.Text) = 0 Then
                            tColor = Val(Form.Credit.Text)
                            tMensure = Val(Form.VChange.Text)
                            SolD = 0
                            SolPay = SolNet.Text
                            PCash = 0
                            PCredit = SolPay : PDebit = 0
                            PayE = "Credit"
                            S_Save(False, False)
                        Else
                            SCode = Form.SCode
                            SName.Text = Form.SName.Text
                            Customer.Text = Form.Customer

                            PCash = Val(Form.Cash.Text)
                            PCredit = Val(Form.Credit.Text)
                            PDebit = Val(Form.Debit.Text)
                            tMensure = Val(Form.VChange.Text)
                            ' Example: Cash 100, Credit 50, change 10 gives tColor 150, SolD 90,
                            ' SolPay 140, and saved PCash 90.
                            tColor = Math.Round(PCash + PCredit, Users_Digits)
                            SolD = Math.Round(PCash - Val(tMensure), Users_Digits)
                            SolPay = Math.Round(PCash + PCredit - Val(tMensure), Users_Digits)
                            PCash = Math.Round(PCash - Val(tMensure), Users_Digits)
                            S_Save(False, False)
                            ' PCash goes back to the tendered 100 after the save, so the next
                            ' dialog opens with what was handed over.
                            PCash = Val(Form.Cash.Text)
                        End If
                        If i = 1 Then
                            If Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
                                Dim PrintDocument1 As New System.Drawing.Printing.PrintDocument
                                Dim d1 As Double
                                If Users_Check(35) = True Then
                                    PrintDocument1.PrinterSettings.PrinterName = Users_Text01
                                    For d1 = 1 To Val(Form.CPrint.Text)
                                        AddHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler1
                                        PrintDocument1.Print()
                                        RemoveHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler1
                                    Next
                                End If
                                PrintDocument1.PrinterSettings.PrinterName = Users_Text01

                                For d1 = 1 To Val(Form.CPrint.Text)
                                    AddHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler2
                                    PrintDocument1.Print()
                                    RemoveHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler2
                                Next
                                If Users_Check(25) = True Then Print_Sections()
                            End If
                        End If
                    ElseIf i = 2 Then
                        Send = False : Ok = False
                        Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
                    End If
                    Open_Pole()
                End If
            End If
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Prints one ticket per section and per source found in the grid. An entry with no ACC_Z row
    ''' is skipped, and that row's UserName is the printer name.
    ''' </summary>
    Private Sub Print_Sections()
        Dim PrintDocument1 As New System.Drawing.Printing.PrintDocument
        Fill_Sections(Section, Sections, DG1, "")
        For i As Integer = 0 To Sections.Items.Count - 1
            Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(Sections.Items(i), "'", "''") & "'", "ACC_Z", DS)
            If DS.Tables("ACC_Z").Rows.Count > 0 Then
                ' Section holds the current entry during each Print call.
                Section = Sections.Items(i)
                PrintDocument1.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                AddHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler3
                PrintDocument1.Print()
                RemoveHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler3
            End If
            ' Only row 0 is read, so the table is emptied before the next entry is looked up.
            DS.Tables("ACC_Z").Clear()
        Next i
        Fill_Sources(Source, Sources, DG1, "")
        For i As Integer = 0 To Sources.Items.Count - 1
            Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(Sources.Items(i), "'", "''") & "'", "ACC_Z", DS)
            If DS.Tables("ACC_Z").Rows.Count > 0 Then
                Source = Sources.Items(i)
                PrintDocument1.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                AddHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler4
                PrintDocument1.Print()
                RemoveHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler4
            End If
            DS.Tables("ACC_Z").Clear()
        Next i
    End Sub

    Private Sub Read_Customer_VIP()
        On Error Resume Next
        ' Pay = 0 means no customer is selected, so nothing is looked up.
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
        ' Once an invoice is sent, the payment buttons stay locked unless Users_CheckL(0) is
        ' granted.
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
        ' A sent invoice can no longer be saved as a draft, even with permission.
        If CmdDraftSave.Enabled = True Then CmdDraftSave.Enabled = Not Send
        ' CmdPrint4 is not affected by New_Edit(18), unlike CmdPrint2 and CmdPrint3.
        If New_Edit(18) = False Then
            CmdPrint2.Enabled = False
            CmdPrint3.Enabled = False
        End If
        SolH.ReadOnly = Not Users_EmpChk(90)
        MVAT.ReadOnly = Not Users_EmpChk(90)
        SolOther.ReadOnly = Not Users_EmpChk(90)
        ' These employee checks only narrow. A button already disabled above is never re-enabled
        ' here.
        If CmdAddOrder.Enabled = True Then CmdAddOrder.Enabled = Users_EmpChk(81)
        CmdInvList.Enabled = Users_EmpChk(82)
        CmdDraftList.Enabled = Users_EmpChk(83)
        If CmdAccount.Enabled = True Then CmdAccount.Enabled = Users_EmpChk(84)
        If CmdCustomer.Enabled = True Then CmdCustomer.Enabled = Users_EmpChk(85)
        CmdRound.Visible = Users_Check(23)
        Audit.Enabled = Users_CheckL(106)
        SP.Visible = ELVIZA22
    End Sub

    ''' <summary>
    ''' Columns: 2 item, 8 quantity, 10 discount percent, 12 price, 13 amount. Rows with an empty
    ''' item cell are ignored.
    ''' </summary>
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        Dim Str1 As String

        With DG1
            If .Item(2, Row).Value <> "" Then
                ' Editing the amount derives the price: 45 over quantity 3 gives 15, with no
                ' discount applied. A zero quantity falls through to the forward calculation.
                If Col = 13 And Val(.Item(8, Row).Value) <> 0 Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                Else
                    ' Quantity 3 at price 10 gives 30, and a 5 percent discount then makes it
                    ' 28.5.
                    .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    .Item(13, Row).Value = Math.Round(Val(.Item(13, Row).Value) - (Val(.Item(13, Row).Value) * Val(.Item(10, Row).Value) / 100), Users_Digits)
                End If
                ' A free item is added only when the quantity column itself was edited to a
                ' positive value.
                If Users_Check(19) = True And Val(.Item(8, Row).Value) > 0 And Col = 8 Then Add_Free_Item(NumRec, DG1, SCode)

                ' Totals are recalculated before the display update so SolNet holds the new net.
                SumNumbers()

                If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
                    Str1 = ""
                    If Users_ACC_T_Currency = "" Then
                        ' Line width is MaxChar: MaxChar - 10 blanks, two characters of currency
                        ' or spaces, then the price padded to 8. With MaxChar 20 and a
                        ' one-character currency, that is 10 + 2 + 8 = 20.
                        Str1 = Str1.PadRight(Users_ACC_T_MaxChar - 10, " ") & "  "
                    Else
                        Str1 = Str1.PadRight(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                    End If
                    Str1 = Str1 & Format(Val(.Item(12, Row).Value), "0.00").PadLeft(8)
                    If Users_ACC_T_ScreenType = 0 Then
                        Pole.Write(Str1)
                        ' The total label is cut to MaxChar - 10 and right-aligned so it lines up
                        ' with the price line.
                        Str1 = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
                        If Users_ACC_T_Currency = "" Then
                            Str1 = Str1.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                        Else
                            Str1 = Str1.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                        End If
                        Str1 = Str1 & Format(Val(SolNet.Text), "0.00").PadLeft(8)
                        Pole.Write(Str1)
                    Else
                        Dim Str2 As String = ""
                        ' For this display type, the settings hold numeric character codes.
                        ' TotalText is a comma-separated code list, and empty entries are skipped.
                        Pole.Write(ChrW(Val(Users_ACC_T_WelcomeText)))
                        Pole.Write(ChrW(Users_ACC_T_MaxChar))
                        Dim resultx() As String = Split(Users_ACC_T_TotalText, ",")
                        For i As Integer = 0 To resultx.Length - 1
                            If resultx(i) <> "" Then Str2 = Str2 & ChrW(Val(resultx(i)))
                        Next
                        Pole.Write(Str2)
                        Pole.Write(Format(Val(Str1), "0.00"))
                    End If
                End If
                ' The second screen is updated only when more than one monitor is attached.
                If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then Second_Screen.Set_Item(.Item(2, Row).Value, Users_ACC_T_Currency & " " & Format(Val(.Item(12, Row).Value), "0.00"), DG1, SolNet.Text)
            End If
        End With

    End Sub

End Class
