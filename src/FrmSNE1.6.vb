#Region "Imports"
Imports ADODB
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.Compatibility
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data.OleDb
Imports Microsoft
Imports System.IO.Ports
#End Region

Partial Public Class FrmSNE1
    Inherits System.Windows.Forms.Form

#Region "SaleNEW"
    ''' <summary>
    ''' Saves the invoice for the account in SCode. Net = False skips the connection open and all
    ''' numbering, so a second call reuses the invoice number already set. Close_Net still runs on
    ''' every path, including the validation exits.
    ''' </summary>
    Private Sub S_Save(ByVal IsRef As Boolean, ByVal Net As Boolean)
        ' Errors do not stop the sequence: later steps, including Close_Net and the focus reset,
        ' still run.
        On Error Resume Next
        ' Single quotes are doubled so the code can sit inside the SQL string literal.
        Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "'", "ACC_A", DS)
        If DS.Tables("ACC_A").Rows.Count > 0 Then
            NumCode = DS.Tables("ACC_A").Rows(0).Item("Number").ToString
            SName.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
        Else
            ' An unknown account code leaves NumCode at 0; the empty-code check below is what
            ' blocks the save, not this lookup.
            NumCode = 0
        End If
        ' The shared DataSet is emptied so ACC_A rows do not linger for the next reader of DS.
        DS.Clear()
        If Net Then
            Open_Net()
        End If
        If SCode = "" Then
            MsgBox("You cannot save, without the account entry", 48, STitle)
            Ok = False
            BBarCode.Focus()
        Else
            If Val(Total.Text) = 0 Then
                MsgBox("You cannot save, without invoice value", 48, STitle)
                Ok = False
                BBarCode.Focus()
            Else
                If Net Then
                    ' An invoice being sent without a number gets one from the send variant before
                    ' the age check.
                    If Trim(NumInv.Text) = "" And Send Then
                        Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                    End If
                    ' An invoice still without a number counts as new; otherwise Ok is left to
                    ' Is_Older.
                    If Trim(NumInv.Text) = "" Then Ok = True Else Call Is_Older()
                    ' When Ok is false here, the number and pay time are read again; only the send
                    ' variant passes the current NumInv.Text.
                    If Not Ok And Not Send Then
                        Read_NumB_Stock_F("نقاط البيع", NumB, "")
                        Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                    ElseIf Not Ok And Send Then
                        Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                        Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                    End If
                End If
                ' Ok is forced true before SS_Save, so callers see a completed save whatever the
                ' numbering check returned.
                Ok = True
                Call SS_Save()
                Call Garsarex()
                Is_Save(18) = True
                BBarCode.Focus()
                If IsRef Then Ref()
            End If
        End If
        Close_Net()
        BBarCode.Focus()
    End Sub
    Private Sub Save(ByVal IsRef As Boolean)
        On Error Resume Next
        S_Save(IsRef, True)
        ' Payment dialogs open only after a successful save of a sent invoice; drafts return here
        ' without one.
        If Ok = True And Send = True And PayE = "Cash" Then
            Dim frm As New FrmSEE2
            ' tColor and tMensure are shared values carried into the dialogs and print handlers,
            ' so each branch sets them before showing or printing.
            tColor = SolNet.Text
            ' The pole is closed while the dialog is open and reopened after every outcome,
            ' including cancel.
            Call Close_Pole()
            i = frm.ShowDialog(Me)
            If i = MsgBoxResult.Ok Then
                ' With no printer installed, printing is skipped silently and the change message
                ' still shows.
                If Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
                    Dim Doc As New Printing.PrintDocument
                    tColor = frm.SolD.Text
                    tMensure = frm.Balance.Text
                    If Users_Check(35) = True Then
                        Doc.PrinterSettings.PrinterName = Users_Text01
                        ' Val of an empty or zero copy count gives no copies. The handler is added
                        ' and removed around each Print so it is attached once per page run
                        ' instead of piling up.
                        For k As Double = 1 To Val(frm.CPrint.Text)
                            AddHandler Doc.PrintPage, AddressOf PrintPageHandler1
                            Doc.Print()
                            RemoveHandler Doc.PrintPage, AddressOf PrintPageHandler1
                        Next
                    End If
                    Doc.PrinterSettings.PrinterName = Users_Text01
                    For k As Double = 1 To Val(frm.CPrint.Text)
                        AddHandler Doc.PrintPage, AddressOf PrintPageHandler2
                        Doc.Print()
                        RemoveHandler Doc.PrintPage, AddressOf PrintPageHandler2
                    Next
                    If Users_Check(25) = True Then Call Print_Sections()
                End If
                If Val(frm.Balance.Text) <> 0 And Users_Check(14) Then
                    MsgBox("Required Value : " & Val(frm.SolNet.Text) & Chr(13) & "Received Value : " & Val(frm.SolD.Text) & Chr(13) & "Change Value : " & Val(frm.Balance.Text), 48, STitle)
                End If
            ElseIf i = MsgBoxResult.Yes Then
                If Val(frm.Balance.Text) <> 0 And Users_Check(14) Then
                    MsgBox("Required Value : " & Val(frm.SolNet.Text) & Chr(13) & "Received Value : " & Val(frm.SolD.Text) & Chr(13) & "Change Value : " & Val(frm.Balance.Text), 48, STitle)
                End If
            ElseIf i = MsgBoxResult.Cancel Then
                ' Cancel turns the already saved invoice back into an unsent draft.
                Send = False
                Ok = False
                Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If
            Call Open_Pole()
        ElseIf Ok = True And Send = True And PayE = "Credit" Then
            Dim frm As New FrmSEE1
            tColor = SolNet.Text
            Call Close_Pole()
            ' Credit has no change amount, so tMensure is zeroed before the dialog and the print
            ' handlers.
            tMensure = 0
            i = frm.ShowDialog(Me)
            If i = MsgBoxResult.Ok Then
                If Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
                    Dim Doc As New Printing.PrintDocument
                    If Users_Check(35) = True Then
                        Doc.PrinterSettings.PrinterName = Users_Text01
                        For k As Double = 1 To Val(frm.CPrint.Text)
                            AddHandler Doc.PrintPage, AddressOf PrintPageHandler1
                            Doc.Print()
                            RemoveHandler Doc.PrintPage, AddressOf PrintPageHandler1
                        Next
                    End If
                    Doc.PrinterSettings.PrinterName = Users_Text01
                    For k As Double = 1 To Val(frm.CPrint.Text)
                        AddHandler Doc.PrintPage, AddressOf PrintPageHandler2
                        Doc.Print()
                        RemoveHandler Doc.PrintPage, AddressOf PrintPageHandler2
                    Next
                    If Users_Check(25) = True Then Call Print_Sections()
                End If
            ElseIf i = MsgBoxResult.Cancel Then
                Send = False
                Ok = False
                Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If
            Call Open_Pole()
        ElseIf Ok = True And Send = True And PayE = "Debit" Then
            Dim frm As New FrmSEE3
            tColor = SolNet.Text
            Call Close_Pole()
            ' The split dialog starts from the current account and the previous cash and credit
            ' amounts.
            frm.SCode = SCode
            frm.SolNet.Text = tColor
            frm.Cash.Text = PCash
            frm.Credit.Text = PCredit
            frm.SName.Text = SName.Text
            frm.Customer = Customer.Text
            tMensure = 0
            i = frm.ShowDialog(Me)
            If i = MsgBoxResult.Ok Or i = MsgBoxResult.Yes Then
                ' A split entered as all cash or all credit is saved as that single payment type,
                ' and PayE changes with it.
                If Val(frm.Cash.Text) <> 0 And Val(frm.Credit.Text) = 0 And Val(frm.Debit.Text) = 0 Then
                    tColor = Val(frm.Cash.Text)
                    tMensure = Val(frm.VChange.Text)
                    SolD = SolNet.Text
                    SolPay = SolNet.Text
                    PCash = SolD
                    PCredit = 0
                    PDebit = 0
                    PayE = "Cash"
                    Call S_Save(False, False)
                ElseIf Val(frm.Cash.Text) = 0 And Val(frm.Credit.Text) <> 0 And Val(frm.Debit.Text) = 0 Then
                    tColor = Val(frm.Credit.Text)
                    tMensure = Val(frm.VChange.Text)
                    SolD = 0
                    SolPay = SolNet.Text
                    PCash = 0
                    PCredit = SolPay
                    PDebit = 0
                    PayE = "Credit"
                    Call S_Save(False, False)
                Else
                    ' Only a real split takes the account from the dialog, so SCode may change
                    ' here.
                    SCode = frm.SCode
                    SName.Text = frm.SName.Text
                    PCash = Val(frm.Cash.Text)
                    PCredit = Val(frm.Credit.Text)
                    PDebit = Val(frm.Debit.Text)
                    tMensure = Val(frm.VChange.Text)
                    ' Example with Cash 100, Credit 50, change 10 and two digits: tColor 150, SolD
                    ' 90, SolPay 140, and PCash saved as 90.
                    tColor = Math.Round(PCash + PCredit, Users_Digits)
                    SolD = Math.Round(PCash - Val(tMensure), Users_Digits)
                    SolPay = Math.Round(PCash + PCredit - Val(tMensure), Users_Digits)
                    PCash = Math.Round(PCash - Val(tMensure), Users_Digits)
                    Call S_Save(False, False)
                    ' PCash goes back to the entered cash after the save, so reopening the dialog
                    ' shows 100 rather than 90.
                    PCash = Val(frm.Cash.Text)
                End If
                ' Printing happens only on Ok; Yes saves the split without a receipt.
                If i = MsgBoxResult.Ok Then
                    If Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
                        Dim Doc As New Printing.PrintDocument
                        If Users_Check(35) = True Then
                            Doc.PrinterSettings.PrinterName = Users_Text01
                            For k As Double = 1 To Val(frm.CPrint.Text)
                                AddHandler Doc.PrintPage, AddressOf PrintPageHandler1
                                Doc.Print()
                                RemoveHandler Doc.PrintPage, AddressOf PrintPageHandler1
                            Next
                        End If
                        Doc.PrinterSettings.PrinterName = Users_Text01
                        For k As Double = 1 To Val(frm.CPrint.Text)
                            AddHandler Doc.PrintPage, AddressOf PrintPageHandler2
                            Doc.Print()
                            RemoveHandler Doc.PrintPage, AddressOf PrintPageHandler2
                        Next
                        If Users_Check(25) = True Then Call Print_Sections()
                    End If
                End If
            ElseIf i = MsgBoxResult.Cancel Then
                Send = False
                Ok = False
                Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If
            Call Open_Pole()
        End If
        BBarCode.Focus()
    End Sub
    Private Sub Print_Sections()
        Dim Doc As New Printing.PrintDocument
        ' Each distinct section in the grid prints its own ticket on the printer named in
        ' ACC_Z.UserName for that section. A section with no ACC_Z row prints nothing.
        Fill_Sections(Section, Sections, DG1, "")
        For k As Integer = 0 To Sections.Items.Count - 1
            Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(Sections.Items(k), "'", "''") & "'", "ACC_Z", DS)
            If DS.Tables("ACC_Z").Rows.Count > 0 Then
                ' Section holds the current entry while its ticket prints.
                Section = Sections.Items(k)
                Doc.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                AddHandler Doc.PrintPage, AddressOf PrintPageHandler3
                Doc.Print()
                RemoveHandler Doc.PrintPage, AddressOf PrintPageHandler3
            End If
            ' The table is cleared every pass so Rows(0) always belongs to the current lookup.
            DS.Tables("ACC_Z").Clear()
        Next
        ' Sources follow the same pattern with their own handler, after all section tickets.
        Fill_Sources(Source, Sources, DG1, "")
        For k As Integer = 0 To Sources.Items.Count - 1
            Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(Sources.Items(k), "'", "''") & "'", "ACC_Z", DS)
            If DS.Tables("ACC_Z").Rows.Count > 0 Then
                Source = Sources.Items(k)
                Doc.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                AddHandler Doc.PrintPage, AddressOf PrintPageHandler5
                Doc.Print()
                RemoveHandler Doc.PrintPage, AddressOf PrintPageHandler5
            End If
            DS.Tables("ACC_Z").Clear()
        Next
    End Sub
    Private Sub Read_Customer_VIP()
        On Error Resume Next
        ' Pay is an integer placed in the SQL unquoted; 0 means no customer group to show.
        If Pay = 0 Then Exit Sub
        Read_To_DataSet("SELECT * FROM [ACC_B] Where [Number] = " & Pay, "ACC_B", DS)
        If DS.Tables("ACC_B").Rows.Count > 0 Then
            GroupBox3.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
        End If
        DS.Tables("ACC_B").Clear()
    End Sub
    Private Sub Garsarex()
        On Error Resume Next
        ' A sent invoice locks the payment buttons unless Users_CheckL(0) allows it.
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
        CmdTransfer.Enabled = Users_EmpChk(87)
        CmdCombine.Enabled = Users_Check(30)
        CmdCashDrawer.Enabled = Users_Check(9)
        ' The If X.Enabled lines can only disable a button, so they must come after the base
        ' assignments above.
        If CmdDraftSave.Enabled = True Then CmdDraftSave.Enabled = Not (Send)
        ' New_Edit(18) overrides the Users_CheckL(105) print rights.
        If New_Edit(18) = False Then
            CmdPrint2.Enabled = False
            CmdPrint3.Enabled = False
        End If
        SolH.ReadOnly = Not (Users_EmpChk(90))
        MVAT.ReadOnly = Not (Users_EmpChk(90))
        SolOther.ReadOnly = Not (Users_EmpChk(90))
        ' CmdAddOrder is never enabled here; it keeps the state set elsewhere unless this check
        ' turns it off.
        If CmdAddOrder.Enabled = True Then CmdAddOrder.Enabled = Users_EmpChk(81)
        CmdInvList.Enabled = Users_EmpChk(82)
        CmdDraftList.Enabled = Users_EmpChk(83)
        If CmdAccount.Enabled = True Then CmdAccount.Enabled = Users_EmpChk(84)
        CmdRound.Visible = Users_Check(23)
        Audit.Enabled = Users_CheckL(106)
        SP.Visible = ELVIZA22
    End Sub
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        Dim ns As String
        With DG1
            ' Rows with an empty or unset item cell are skipped.
            If .Rows(Row).Cells(2).Value <> "" Then
                ' Editing the line total (cell 13) with a nonzero quantity recomputes the price as
                ' total / quantity, for example 33.75 / 3 = 11.25.
                If Col = 13 And Val(.Rows(Row).Cells(8).Value) <> 0 Then
                    .Rows(Row).Cells(12).Value = Math.Round(Val(.Rows(Row).Cells(13).Value) / Val(.Rows(Row).Cells(8).Value), Users_Digits)
                Else
                    ' Otherwise total = quantity × price less the cell 10 percent. Example: 3 ×
                    ' 12.5 = 37.5, less 10% = 33.75.
                    .Rows(Row).Cells(13).Value = Math.Round(Val(.Rows(Row).Cells(8).Value) * Val(.Rows(Row).Cells(12).Value), Users_Digits)
                    .Rows(Row).Cells(13).Value = Math.Round(Val(.Rows(Row).Cells(13).Value) - (Val(.Rows(Row).Cells(13).Value) * Val(.Rows(Row).Cells(10).Value) / 100), Users_Digits)
                End If
                ' A free item is added only when the quantity column itself is edited to a
                ' positive value.
                If Users_Check(19) = True And Val(.Rows(Row).Cells(8).Value) > 0 And Col = 8 Then Call Add_Free_Item(NumRec, DG1, SCode)
                Call SumNumbers()
                If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
                    ns = ""
                    If Users_ACC_T_Currency = "" Then
                        ' The line is MaxChar - 10 padding, two characters of currency or spaces,
                        ' then an 8-wide amount. With MaxChar 20 and a one-character currency,
                        ' that is 10 + 2 + 8 = 20.
                        ns = ns.PadRight(Users_ACC_T_MaxChar - 10, " ") & "  "
                    Else
                        ns = ns.PadRight(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                    End If
                    ns = ns & Format(Val(.Rows(Row).Cells(12).Value), "0.00").PadLeft(8)
                    If Users_ACC_T_ScreenType = 0 Then
                        Pole.Write(ns)
                        ' The total label is cut to MaxChar - 10 characters so the amount still
                        ' fits on the line.
                        ns = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
                        If Users_ACC_T_Currency = "" Then
                            ns = ns.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                        Else
                            ns = ns.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                        End If
                        ns = ns & Format(Val(SolNet.Text), "0.00").PadLeft(8)
                        Pole.Write(ns)
                    Else
                        Dim s As String = ""
                        ' On this display type the settings hold character codes: WelcomeText and
                        ' MaxChar are sent as single characters.
                        Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
                        Pole.Write(Convert.ToString(ChrW(Users_ACC_T_MaxChar)))
                        ' TotalText is a comma-separated list of codes; empty entries are skipped.
                        ' The local i hides the form field i.
                        Dim y() As String = Split(Users_ACC_T_TotalText, ","), i As Integer
                        For i = 0 To y.Length - 1
                            If y(i) <> "" Then s = s & Convert.ToString(ChrW(Val(y(i))))
                        Next
                        Pole.Write(Convert.ToString(s))
                        Pole.Write(Format(Val(ns), "0.00"))
                    End If
                End If
                ' The second screen depends only on the pole setting and the monitor count, not on
                ' a COM port.
                If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
                    Second_Screen.Set_Item(.Rows(Row).Cells(2).Value, Users_ACC_T_Currency & " " & Format(Val(.Rows(Row).Cells(12).Value), "0.00"), DG1, SolNet.Text)
                End If
            End If
        End With
    End Sub
#End Region
End Class
