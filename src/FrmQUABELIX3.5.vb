Imports System.IO.Ports
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D
Imports System.Math
Partial Public Class FrmQUABELIX3
    Inherits System.Windows.Forms.Form

    Private Sub S_Save(ByVal IsRef As Boolean, ByVal Net As Boolean)
        ' Any failing statement is skipped, so a failed lookup leaves NumCode and SName unchanged
        ' and the save still runs.
        On Error Resume Next
        ' Single quotes in the code are doubled before it goes into the SQL literal.
        Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "'", "ACC_A", DS)
        If DS.Tables("ACC_A").Rows.Count > 0 Then
            NumCode = DS.Tables("ACC_A").Rows(0).Item("Number").ToString
            SName.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
        Else
            NumCode = 0
        End If
        DS.Clear()

        If Net Then Open_Net()

        ' The account is looked up before this check, so an empty SCode queries ACC_A and gets
        ' NumCode 0 first.
        If SCode = "" Then
            MsgBox("لا تستطيع التخزين والترحيل دون إدخال الحساب", MsgBoxStyle.Exclamation, STitle)
            Ok = False
            BBarCode.Focus()
        ElseIf CDbl(Val(Total.Text)) = 0 Then
            MsgBox("لا تستطيع التخزين والترحيل دون قيمة للفاتورة", MsgBoxStyle.Exclamation, STitle)
            Ok = False
            BBarCode.Focus()
        Else
            If Net Then
                ' A sent invoice with no number gets one here before the check below.
                If Trim(NumInv.Text) = "" And Send Then Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                If Trim(NumInv.Text) = "" Then Ok = True Else Is_Older()

                ' The invoice number and pay time are fetched again only when Ok is still False.
                ' That happens when an existing invoice number is present and Is_Older left Ok
                ' unset.
                If Not Ok And Not Send Then
                    Read_NumB_Stock_F("نقاط البيع", NumB, "")
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                ElseIf Not Ok And Send Then
                    Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                End If
            End If

            ' Ok is always True by this point, whatever Is_Older left in it. Save reads it as "the
            ' invoice was stored".
            Ok = True
            SS_Save()
            Garsarex()
            Is_Save(18) = True
            BBarCode.Focus()
            If IsRef Then Ref()
        End If
        Close_Net()
        BBarCode.Focus()
    End Sub
    Private Sub Save(ByVal IsRef As Boolean)
        On Error Resume Next
        S_Save(IsRef, True)

        If Ok And Send And PayE = "Cash" Then
            Dim Frm_Pay As New FrmSEA2

            tColor = SolNet.Text
            ' The pole port is closed while the dialog is open and reopened afterwards, whatever
            ' the dialog returns.
            Close_Pole()

            ' ShowDialog returns a DialogResult. 1 is OK, which prints. 6 is Yes, which skips
            ' printing. 2 is Cancel, which turns the invoice back into a draft.
            i = Frm_Pay.ShowDialog(Me)
            If i = 1 Then

                If Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
                    Dim Prt As New Printing.PrintDocument
                    tColor = Frm_Pay.SolD.Text
                    tMensure = Frm_Pay.Balance.Text
                    If Users_Check(35) Then
                        Dim t As Double
                        Prt.PrinterSettings.PrinterName = Users_Text01
                        ' Val of a non-numeric copy count is 0, so the loop prints nothing.
                        For t = 1 To CDbl(Val(Frm_Pay.CPrint.Text))
                            ' The handler is attached only for one Print call. This keeps two
                            ' handlers from firing together on the shared PrintDocument.
                            AddHandler Prt.PrintPage, AddressOf PrintPageHandler1
                            Prt.Print()
                            RemoveHandler Prt.PrintPage, AddressOf PrintPageHandler1
                        Next
                    End If

                    Dim l As Double
                    ' This receipt prints whether or not Users_Check(35) allowed the one above.
                    Prt.PrinterSettings.PrinterName = Users_Text01
                    For l = 1 To CDbl(Val(Frm_Pay.CPrint.Text))
                        AddHandler Prt.PrintPage, AddressOf PrintPageHandler2
                        Prt.Print()
                        RemoveHandler Prt.PrintPage, AddressOf PrintPageHandler2
                    Next

                    If Users_Check(25) Then Print_Sections()
                End If

                If CDbl(Val(Frm_Pay.Balance.Text)) <> 0 And Users_Check(14) Then
                    MsgBox("المبلغ المطلوب : " & Val(Frm_Pay.SolNet.Text) & vbCr & "المبلغ المقبوض : " & Val(Frm_Pay.SolD.Text) & vbCr & _
                           "المبلغ المرتجع : " & Val(Frm_Pay.Balance.Text), MsgBoxStyle.Exclamation, STitle)
                End If
            ElseIf i = 6 Then
                If CDbl(Val(Frm_Pay.Balance.Text)) <> 0 And Users_Check(14) Then
                    MsgBox("المبلغ المطلوب : " & Val(Frm_Pay.SolNet.Text) & vbCr & "المبلغ المقبوض : " & Val(Frm_Pay.SolD.Text) & vbCr & _
                           "المبلغ المرتجع : " & Val(Frm_Pay.Balance.Text), MsgBoxStyle.Exclamation, STitle)
                End If
            ElseIf i = 2 Then
                Send = False
                Ok = False
                ' Cancel leaves the stored invoice in place, marked unsent and Draft, and Ok is
                ' False for the caller.
                Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If

            Open_Pole()

        ElseIf Ok And Send And PayE = "Credit" Then

            Dim Frm_Pay As New FrmSEA1

            tColor = SolNet.Text
            Close_Pole()
            tMensure = 0
            i = Frm_Pay.ShowDialog(Me)
            If i = 1 Then

                If Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
                    Dim Prt As New Printing.PrintDocument
                    If Users_Check(35) Then
                        Dim t As Double
                        Prt.PrinterSettings.PrinterName = Users_Text01
                        For t = 1 To CDbl(Val(Frm_Pay.CPrint.Text))
                            AddHandler Prt.PrintPage, AddressOf PrintPageHandler1
                            Prt.Print()
                            RemoveHandler Prt.PrintPage, AddressOf PrintPageHandler1
                        Next
                    End If

                    Dim l As Double
                    Prt.PrinterSettings.PrinterName = Users_Text01
                    For l = 1 To CDbl(Val(Frm_Pay.CPrint.Text))
                        AddHandler Prt.PrintPage, AddressOf PrintPageHandler2
                        Prt.Print()
                        RemoveHandler Prt.PrintPage, AddressOf PrintPageHandler2
                    Next

                    If Users_Check(25) Then Print_Sections()
                End If

            ElseIf i = 2 Then
                Send = False
                Ok = False
                Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If
            Open_Pole()

        ElseIf Ok And Send And PayE = "Debit" Then

            Dim Frm_Pay As New FrmSEA3

            tColor = SolNet.Text
            Close_Pole()
            Frm_Pay.SCode = SCode
            Frm_Pay.SolNet.Text = tColor
            Frm_Pay.Cash.Text = PCash
            Frm_Pay.Credit.Text = PCredit
            Frm_Pay.SName.Text = SName.Text

            Frm_Pay.Customer = Customer.Text
            tMensure = 0
            i = Frm_Pay.ShowDialog(Me)

            If i = 1 Or i = 6 Then

                ' Cash alone, or credit alone, is saved as a plain Cash or Credit sale for the
                ' full net amount. Any other mix, including all zeros, is saved as a split.
                If Val(Frm_Pay.Cash.Text) <> 0 And Val(Frm_Pay.Credit.Text) = 0 And Val(Frm_Pay.Debit.Text) = 0 Then
                    tColor = Val(Frm_Pay.Cash.Text)
                    tMensure = Val(Frm_Pay.VChange.Text)
                    SolD = CDbl(SolNet.Text)
                    SolPay = CDbl(SolNet.Text)
                    PCash = SolD
                    PCredit = 0
                    PDebit = 0
                    PayE = "Cash"
                    ' Net is False here, so S_Save skips Open_Net but still calls Close_Net at its
                    ' end.
                    S_Save(False, False)
                ElseIf Val(Frm_Pay.Cash.Text) = 0 And Val(Frm_Pay.Credit.Text) <> 0 And Val(Frm_Pay.Debit.Text) = 0 Then
                    tColor = Val(Frm_Pay.Credit.Text)
                    tMensure = Val(Frm_Pay.VChange.Text)
                    SolD = 0
                    SolPay = CDbl(SolNet.Text)
                    PCash = 0
                    PCredit = SolPay
                    PDebit = 0
                    PayE = "Credit"
                    S_Save(False, False)
                Else

                    SCode = Frm_Pay.SCode
                    SName.Text = Frm_Pay.SName.Text
                    Customer.Text = Frm_Pay.Customer
                    PCash = Val(Frm_Pay.Cash.Text)
                    PCredit = Val(Frm_Pay.Credit.Text)
                    PDebit = Val(Frm_Pay.Debit.Text)
                    tMensure = Val(Frm_Pay.VChange.Text)
                    tColor = Round(PCash + PCredit, Users_Digits)

                    ' For a mixed payment, change is taken from the cash part only. With a net of
                    ' 100, cash 70, credit 40 and change 10: tColor is 110, SolD is 60, SolPay is
                    ' 100 and PCash is saved as 60.
                    SolD = Round(PCash - Val(tMensure), Users_Digits)
                    SolPay = Round(PCash + PCredit - Val(tMensure), Users_Digits)
                    PCash = Round(PCash - Val(tMensure), Users_Digits)
                    S_Save(False, False)

                    PCash = Val(Frm_Pay.Cash.Text)
                End If

                If i = 1 Then
                    If Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
                        Dim Prt As New Printing.PrintDocument
                        If Users_Check(35) Then
                            Dim t As Double
                            Prt.PrinterSettings.PrinterName = Users_Text01
                            For t = 1 To CDbl(Val(Frm_Pay.CPrint.Text))
                                AddHandler Prt.PrintPage, AddressOf PrintPageHandler1
                                Prt.Print()
                                RemoveHandler Prt.PrintPage, AddressOf PrintPageHandler1
                            Next
                        End If

                        Dim l As Double
                        Prt.PrinterSettings.PrinterName = Users_Text01
                        For l = 1 To CDbl(Val(Frm_Pay.CPrint.Text))
                            AddHandler Prt.PrintPage, AddressOf PrintPageHandler2
                            Prt.Print()
                            RemoveHandler Prt.PrintPage, AddressOf PrintPageHandler2
                        Next

                        If Users_Check(25) Then Print_Sections()
                    End If
                End If
            ElseIf i = 2 Then
                Send = False
                Ok = False
                Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If
            Open_Pole()

        End If
        BBarCode.Focus()
    End Sub
    ''' <summary>
    ''' Prints one ticket per section and then one per source. Each goes to the printer named in the
    ''' matching ACC_Z row. An entry with no ACC_Z row is skipped.
    ''' </summary>
    Private Sub Print_Sections()
        ' This method has no error handler. If one print fails, control returns to Save after the
        ' call, so later sections and sources are not printed.
        Dim Prt As New Printing.PrintDocument
        Dim l As Integer

        Fill_Sections(Section, Sections, DG1, "")

        For l = 0 To Sections.Items.Count - 1
            Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(CStr(Sections.Items(l)), "'", "''") & "'", "ACC_Z", DS)
            If DS.Tables("ACC_Z").Rows.Count > 0 Then
                ' Section is set before Print so the handler sees the entry being printed.
                Section = Sections.Items(l)
                Prt.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                AddHandler Prt.PrintPage, AddressOf PrintPageHandler3
                Prt.Print()
                RemoveHandler Prt.PrintPage, AddressOf PrintPageHandler3
            End If
            ' The table is cleared on every pass, so the row count checks only the current entry.
            DS.Tables("ACC_Z").Clear()
        Next

        Fill_Sources(Source, Sources, DG1, "")

        For l = 0 To Sources.Items.Count - 1
            Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(CStr(Sources.Items(l)), "'", "''") & "'", "ACC_Z", DS)
            If DS.Tables("ACC_Z").Rows.Count > 0 Then
                Source = Sources.Items(l)
                Prt.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                AddHandler Prt.PrintPage, AddressOf PrintPageHandler4
                Prt.Print()
                RemoveHandler Prt.PrintPage, AddressOf PrintPageHandler4
            End If
            DS.Tables("ACC_Z").Clear()
        Next

    End Sub
    Private Sub Read_Customer_VIP()
        On Error Resume Next

        ' A Pay of 0 means no customer, so nothing is read.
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
        ' Once an invoice is sent, the payment buttons stay off unless Users_CheckL(0) allows it.
        If Send And Not Users_CheckL(0) Then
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

        ' Each "If X.Enabled Then" can only narrow a button. A button turned off earlier stays
        ' off.
        If CmdDraftSave.Enabled Then CmdDraftSave.Enabled = Not Send
        If Not New_Edit(18) Then
            CmdPrint2.Enabled = False
            CmdPrint3.Enabled = False
        End If

        SolH.ReadOnly = Not Users_EmpChk(90)
        MVAT.ReadOnly = Not Users_EmpChk(90)
        SolOther.ReadOnly = Not Users_EmpChk(90)
        If CmdAddOrder.Enabled Then CmdAddOrder.Enabled = Users_EmpChk(81)
        CmdInvList.Enabled = Users_EmpChk(82)
        CmdDraftList.Enabled = Users_EmpChk(83)
        If CmdAccount.Enabled Then CmdAccount.Enabled = Users_EmpChk(84)
        If CmdCustomer.Enabled Then CmdCustomer.Enabled = Users_EmpChk(85)
        CmdRound.Visible = Users_Check(23)

        Audit.Enabled = Users_CheckL(106)
        SP.Visible = ELVIZA22

    End Sub
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG1
            Dim StrD As String
            Dim Arr() As String
            Dim l As Integer

            ' Rows with an empty column 2 are skipped entirely, so they are not summed and not
            ' shown on the displays.
            If .Item(2, Row).Value <> "" Then
                ' When column 13 is edited and column 8 is not zero, column 12 is computed back
                ' from column 13. Any other edit rebuilds column 13.
                If Col = 13 And Val(.Item(8, Row).Value) <> 0 Then
                    .Item(12, Row).Value = Round(Val(.Item(13, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                Else
                    ' Column 13 is column 8 times column 12, less column 10 as a percent. For
                    ' example, 3 × 10 = 30, and 5 in column 10 gives 28.5.
                    .Item(13, Row).Value = Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    .Item(13, Row).Value = Round(Val(.Item(13, Row).Value) - Val(.Item(13, Row).Value) * Val(.Item(10, Row).Value) / 100, Users_Digits)
                End If

                ' Add_Free_Item runs only when column 8 itself is edited to a positive value.
                If Users_Check(19) And Val(.Item(8, Row).Value) > 0 And Col = 8 Then Add_Free_Item(NumRec, DG1, SCode)
                SumNumbers()

                If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
                    StrD = ""
                    If Users_ACC_T_Currency = "" Then
                        ' The line is MaxChar − 10 spaces, then two characters of currency or
                        ' blanks, then an 8-wide amount. With MaxChar 20 and a blank currency,
                        ' that is 10 + 2 + 8 = 20 characters, such as "   12.50" at the end.
                        StrD = StrD.PadRight(Users_ACC_T_MaxChar - 10, " ") & "  "
                    Else
                        StrD = StrD.PadRight(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                    End If
                    StrD &= Format$(Val(.Item(12, Row).Value), "0.00").PadLeft(8)

                    If Users_ACC_T_ScreenType = 0 Then
                        Pole.Write(StrD)

                        ' The total text is cut to MaxChar − 10 characters and aligned right, so
                        ' the label ends just before the currency.
                        StrD = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
                        If Users_ACC_T_Currency = "" Then
                            StrD = StrD.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                        Else
                            StrD = StrD.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                        End If
                        StrD &= Format$(Val(SolNet.Text), "0.00").PadLeft(8)
                        Pole.Write(StrD)
                    Else
                        Dim Hex As String = ""

                        ' For this screen type, WelcomeText and MaxChar are sent as single
                        ' character codes, not as text.
                        Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
                        Pole.Write(Convert.ToString(ChrW(Users_ACC_T_MaxChar)))

                        ' TotalText holds comma-separated numeric character codes. Empty entries,
                        ' such as from a trailing comma, are skipped.
                        Arr = Split(Users_ACC_T_TotalText, ",")
                        For l = 0 To Arr.Length - 1
                            If Arr(l) <> "" Then Hex &= ChrW(Val(Arr(l)))
                        Next
                        Pole.Write(Convert.ToString(Hex))
                        Pole.Write(Format$(Val(StrD), "0.00"))
                    End If
                End If

                ' The second screen is updated only when the pole is enabled and more than one
                ' monitor is attached.
                If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
                    Second_Screen.Set_Item(.Item(2, Row).Value, Users_ACC_T_Currency & " " & Format$(Val(.Item(12, Row).Value), "0.00"), DG1, SolNet.Text)
                End If
            End If

        End With

    End Sub

End Class
