' Takes payment for the amount in SolNet. The operator fills Cash and Credit with the keypad built
' on load or with the keyboard, and each edit recomputes the remaining due (Debit, Balance) and
' the change (VChange). A serial customer display, Pole, is opened on load, rewritten on every
' payment edit and released when the form closes. FF records which of Cash, Credit or CPrint last
' had focus, and keypad clicks are routed to that field. Each closing path may first pulse a cash
' drawer, then returns OK, Yes or Cancel as the DialogResult.
Imports System.Drawing.Printing
Public Class FrmSEE3
    ''' <summary>
    ''' Holds the last keypad button's Tag, or its caption for plain keys, as the key to act on.
    ''' </summary>
    Dim Key As String
    ''' <summary>
    ''' Keypad target: 0 is Cash, 1 is Credit, any other value is CPrint. It starts at 0, so keypad
    ''' input goes to Cash before any field gets focus.
    ''' </summary>
    Dim FF As Byte = 0
    ''' <summary>
    ''' Set only just before the cash-drawer, cash and card buttons close the form. Exit and Escape
    ''' return Yes when it is set and Cancel when it is not.
    ''' </summary>
    Dim Ok As Boolean
    ''' <summary>
    ''' Opened in Open_Pole, written again by Cash_TextChanged, and closed and disposed in
    ''' Close_Pole on FormClosing.
    ''' </summary>
    Dim Pole As New IO.Ports.SerialPort
    ''' <summary>
    ''' Filled from column 1 of the row chosen in the account picker.
    ''' </summary>
    Public SCode As String

    ''' <summary>
    ''' Filled from the picker's column 2 only while still empty, so a value set before the dialog
    ''' opens is kept.
    ''' </summary>
    Public Customer As String


    Private Sub Open_Pole()
        ' Any failure, such as a bad port name or a busy port, skips that statement and carries
        ' on, so later writes fail without notice too.
        On Error Resume Next
        ' Works only when the display flag is 1 and a port name is configured.
        If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
            Pole.PortName = Users_ACC_T_ComPort
            Pole.BaudRate = Val(Users_ACC_T_BaudRate)
            Pole.Parity = IO.Ports.Parity.None
            Pole.DataBits = 8
            Pole.StopBits = IO.Ports.StopBits.One
            If Pole.IsOpen = False Then
                Pole.Open()
            End If
            ' In screen type 0, each line is the label cut and left-padded to MaxChar-10, then a
            ' two-character gap or a space plus the currency, then the amount right-aligned in 8.
            ' For MaxChar 20, "TOTAL" and "$" with 12.5 give "     TOTAL" + " $" + "   12.50",
            ' which is 20 characters.
            If Users_ACC_T_ScreenType = 0 Then
                Dim Tx As String = ""
                Tx = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
                If Users_ACC_T_Currency = "" Then
                    Tx = Tx.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                Else
                    Tx = Tx.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                End If
                Tx = Tx & Format(Val(SolNet.Text), "0.00").PadLeft(8)
                Pole.Write(Tx)
                ' Nothing is paid yet when the form opens, so the amount-due line also shows
                ' SolNet.
                Tx = Mid(Users_ACC_T_AmountDueText, 1, Users_ACC_T_MaxChar - 10)
                If Users_ACC_T_Currency = "" Then
                    Tx = Tx.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                Else
                    Tx = Tx.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                End If
                Tx = Tx & Format(Val(SolNet.Text), "0.00").PadLeft(8)
                Pole.Write(Tx)
            Else
                Dim Tx As String = ""
                Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
                Pole.Write(Convert.ToString(ChrW(Users_ACC_T_MaxChar)))
                Dim Codes() As String = Split(Users_ACC_T_AmountDueText, ",")
                Dim j As Integer
                For j = 0 To Codes.Length - 1
                    If Codes(j) <> "" Then
                        Tx = Tx & ChrW(Val(Codes(j)))
                    End If
                Next
                Pole.Write(Convert.ToString(Tx))
                ' In this mode the amount is sent unpadded, with two decimals.
                Pole.Write(Format(Val(SolNet.Text), "0.00"))
            End If
        End If
    End Sub

    Private Sub Close_Pole()
        ' Errors are ignored, so a port that never opened does not stop the form from closing.
        On Error Resume Next
        Pole.Close()
        Pole.Dispose()
    End Sub


    ''' <summary>
    ''' Adds one absolutely positioned keypad button. Text is the caption and Tag carries the
    ''' meaning Key_Click acts on. All buttons share one click handler.
    ''' </summary>
    Private Sub KeyboardButton(ByVal Width As Integer, ByVal Height As Integer, ByVal Top As Integer, ByVal Left As Integer, Optional ByVal Text As String = "", Optional ByVal Tag As String = "")
        Dim Btn As New Button
        Btn.Size = New Size(Width, Height)
        Btn.Location = New Point(Left, Top)
        Btn.BackColor = Color.Black
        Btn.ForeColor = Color.White
        Btn.Cursor = Cursors.Hand
        Btn.Font = New Font("Tahoma", 16, FontStyle.Bold)
        Btn.TextAlign = ContentAlignment.MiddleCenter
        Btn.Text = Text
        Btn.Tag = Tag
        AddHandler Btn.Click, AddressOf Key_Click
        Me.Controls.Add(Btn)
    End Sub

    ''' <summary>
    ''' A quick-amount tag adds its value to Cash or Credit and returns, so Cash "12.5" plus {20}
    ''' gives 32.5. Setting Text fires Cash_TextChanged, which updates the totals and the display.
    ''' Other keys are sent as keystrokes.
    ''' </summary>
    Private Sub Key_Click(ByVal Sender As Button, ByVal e As System.EventArgs)
        ' Digit buttons carry the same Tag as caption, so the Else branch ends up with the same
        ' value.
        Key = CStr(Sender.Tag)
        If Key = "{BACKSPACE}" Then
            Key = CStr(Sender.Tag)
        ElseIf Key = "{50}" Then
            If FF = 0 Then
                Cash.Focus()
                Cash.Text = Val(Cash.Text) + 50
                Exit Sub
            ElseIf FF = 1 Then
                Credit.Focus()
                Credit.Text = Val(Credit.Text) + 50
                Exit Sub
            End If
        ElseIf Key = "{20}" Then
            If FF = 0 Then
                Cash.Focus()
                Cash.Text = Val(Cash.Text) + 20
                Exit Sub
            ElseIf FF = 1 Then
                Credit.Focus()
                Credit.Text = Val(Credit.Text) + 20
                Exit Sub
            End If
        ElseIf Key = "{10}" Then
            If FF = 0 Then
                Cash.Focus()
                Cash.Text = Val(Cash.Text) + 10
                Exit Sub
            ElseIf FF = 1 Then
                Credit.Focus()
                Credit.Text = Val(Credit.Text) + 10
                Exit Sub
            End If
        ElseIf Key = "{5}" Then
            If FF = 0 Then
                Cash.Focus()
                Cash.Text = Val(Cash.Text) + 5
                Exit Sub
            ElseIf FF = 1 Then
                Credit.Focus()
                Credit.Text = Val(Credit.Text) + 5
                Exit Sub
            End If
        Else
            Key = Sender.Text
        End If

        ' Quick-amount keys have no meaning for the print-copies field.
        If Key <> "{BACKSPACE}" AndAlso Key.StartsWith("{") Then Exit Sub
        ' SendKeys sends to the active control, which is why each branch focuses its target first.
        If FF = 0 Then
            Cash.Focus()
            SendKeys.Send(Key)
        ElseIf FF = 1 Then
            Credit.Focus()
            SendKeys.Send(Key)
        Else
            CPrint.Focus()
            SendKeys.Send(Key)
        End If

    End Sub

    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        ' "Printer" opens the drawer through OpenCashdrawer. Any other non-empty value is taken as
        ' a serial port name and gets the character "o". Port errors are swallowed so the sale
        ' still closes. The same block recurs in the Enter, cash-drawer, cash and card handlers.
        If Users_ACC_T_NumDoc1 = "Printer" Then
            OpenCashdrawer()
        ElseIf Users_ACC_T_NumDoc1 <> "" Then
            Try
                Using sp As New IO.Ports.SerialPort
                sp.PortName = Users_ACC_T_NumDoc1
                sp.Open()
                sp.Write("o")
                sp.Close()
                sp.Dispose()
                End Using
            Catch ex As Exception
            End Try
        End If
        ' OK is returned whatever the drawer did.
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        If Ok = True Then
            DialogResult = DialogResult.Yes
        Else
            DialogResult = DialogResult.Cancel
        End If
        Close()
    End Sub

    ''' <summary>
    ''' Escape mirrors the Exit button and Enter mirrors the Print button.
    ''' </summary>
    Private Sub FrmSEE3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            If Ok Then
                DialogResult = Windows.Forms.DialogResult.Yes
            Else
                DialogResult = Windows.Forms.DialogResult.Cancel
            End If
            Close()
        ElseIf e.KeyCode = Keys.Enter Then

            If Users_ACC_T_NumDoc1 = "Printer" Then
                OpenCashdrawer()
            ElseIf Users_ACC_T_NumDoc1 <> "" Then
                Try
                    Using sp As New IO.Ports.SerialPort
                    sp.PortName = Users_ACC_T_NumDoc1
                    sp.Open()
                    sp.Write("o")
                    sp.Close()
                    sp.Dispose()
                    End Using
                Catch ex As Exception
                End Try
            End If
            DialogResult = Windows.Forms.DialogResult.OK
            Close()
        End If
    End Sub


    Private Sub FrmSEE3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Shifts the whole keypad 100 pixels down. Rows sit 79 pixels apart from 195, and columns
        ' sit 130 pixels apart from 12.
        Dim tCoeff As Integer = 100
        CPrint.Text = Users_ACC_T_Amount2
        ' Permission 92, "Enable Pay Without Printing", gates the buttons that close the sale
        ' without printing; Print and Enter close it with the bill printed.
        CmdCash.Enabled = Users_EmpChk(92)
        CmdCard.Enabled = Users_EmpChk(92)

        CmdCashDrawer.Enabled = Users_EmpChk(92)

        Call Open_Pole()
        CPrint.Text = Val(Users_Text02)
        Ok = False
        ' SolNet is the amount that every payment figure below is measured against, formatted to
        ' two decimals.
        SolNet.Text = Format(Val(tColor), "0.00")
        ' The left column holds the quick-amount keys, with Users_RmzMoney1 added to each caption.
        KeyboardButton(126, 75, 195 + tCoeff, 12, "50" & Users_RmzMoney1, "{50}")
        KeyboardButton(126, 75, 195 + tCoeff, 142, "7", "7")
        KeyboardButton(126, 75, 195 + tCoeff, 272, "8", "8")
        KeyboardButton(126, 75, 195 + tCoeff, 402, "9", "9")
        KeyboardButton(126, 75, 274 + tCoeff, 12, "20" & Users_RmzMoney1, "{20}")
        KeyboardButton(126, 75, 274 + tCoeff, 142, "4", "4")
        KeyboardButton(126, 75, 274 + tCoeff, 272, "5", "5")
        KeyboardButton(126, 75, 274 + tCoeff, 402, "6", "6")
        KeyboardButton(126, 75, 353 + tCoeff, 12, "10" & Users_RmzMoney1, "{10}")
        KeyboardButton(126, 75, 353 + tCoeff, 142, "1", "1")
        KeyboardButton(126, 75, 353 + tCoeff, 272, "2", "2")
        KeyboardButton(126, 75, 353 + tCoeff, 402, "3", "3")
        KeyboardButton(126, 75, 432 + tCoeff, 12, "5" & Users_RmzMoney1, "{5}")
        KeyboardButton(126, 75, 432 + tCoeff, 142, "0", "0")
        KeyboardButton(126, 75, 432 + tCoeff, 272, ".", ".")
        KeyboardButton(126, 75, 432 + tCoeff, 402, "BkSp", "{BACKSPACE}")
        ' Debit starts as SolNet minus whatever Cash and Credit already hold, rounded to
        ' Users_Digits places.
        Debit.Text = Math.Round(Val(SolNet.Text) - (Val(Credit.Text) + Val(Cash.Text)), Users_Digits)
    End Sub


    Private Sub FrmSEE3_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close path, so the port is released however the form ends.
        Call Close_Pole()
    End Sub

    Private Sub CPrint_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CPrint.GotFocus
        FF = 2
    End Sub

    Private Sub Credit_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Credit.GotFocus
        FF = 1
    End Sub

    Private Sub Cash_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cash.GotFocus
        FF = 0
    End Sub

    ''' <summary>
    ''' Handles both payment fields. Errors from parsing or from port writes skip to the next
    ''' statement.
    ''' </summary>
    Private Sub Cash_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cash.TextChanged, Credit.TextChanged
        On Error Resume Next
        ' Credit is capped at the total when the total is positive, so SolNet 40 with Credit 45
        ' resets Credit to 40 and runs this handler again. Cash is not capped, so overpaying shows
        ' as change.
        If Val(SolNet.Text) > 0 Then
            If Val(Credit.Text) > Val(SolNet.Text) Then
                Credit.Text = Val(SolNet.Text)
            End If
        End If
        ' With SolNet 40 and Cash 25, Debit is 15 and Balance is "15.00". With Cash 50, Debit is 0
        ' and VChange is "10.00".
        If (Val(Credit.Text) + Val(Cash.Text)) <= Val(SolNet.Text) Then
            Debit.Text = Math.Round(Val(SolNet.Text) - (Val(Credit.Text) + Val(Cash.Text)), Users_Digits)
            Balance.Text = Format(Val(Debit.Text), "0.00")
            VChange.Text = "0.00"
        Else
            Debit.Text = 0
            Balance.Text = "0.00"
            VChange.Text = Math.Round(Val(Credit.Text) + Val(Cash.Text) - Val(SolNet.Text), Users_Digits)

            VChange.Text = Format(Val(VChange.Text), "0.00")

        End If


        ' When there is change, the display gets the change line and then a blank full-width line.
        ' Otherwise it shows the total and the amount still due.
        If Users_ACC_T_Pole = 1 And Val(VChange.Text) <> 0 Then
            If Users_ACC_T_ScreenType = 0 Then
                Dim Tx As String = ""
                Tx = Mid(Users_ACC_T_ChangeText, 1, Users_ACC_T_MaxChar - 10)
                If Users_ACC_T_Currency = "" Then
                    Tx = Tx.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                Else
                    Tx = Tx.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                End If
                Tx = Tx & Format(Val(VChange.Text), "0.00").PadLeft(8)
                Pole.Write(Tx)
                Pole.Write("".PadLeft(Users_ACC_T_MaxChar, " "))
            Else
                Dim Tx As String = ""
                Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
                Pole.Write(Convert.ToString(ChrW(Users_ACC_T_MaxChar)))
                Dim Codes() As String = Split(Users_ACC_T_ChangeText, ",")
                Dim j As Integer
                For j = 0 To Codes.Length - 1
                    If Codes(j) <> "" Then
                        Tx = Tx & ChrW(Val(Codes(j)))
                    End If
                Next
                Pole.Write(Convert.ToString(Tx))
                Pole.Write(Format(Val(VChange.Text), "0.00"))
            End If
        ElseIf Users_ACC_T_Pole = 1 And Val(VChange.Text) = 0 Then
            If Users_ACC_T_ScreenType = 0 Then
                Dim Tx As String = ""
                Tx = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
                If Users_ACC_T_Currency = "" Then
                    Tx = Tx.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                Else
                    Tx = Tx.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                End If
                Tx = Tx & Format(Val(SolNet.Text), "0.00").PadLeft(8)
                Pole.Write(Tx)
                Tx = Mid(Users_ACC_T_AmountDueText, 1, Users_ACC_T_MaxChar - 10)
                If Users_ACC_T_Currency = "" Then
                    Tx = Tx.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                Else
                    Tx = Tx.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                End If
                Tx = Tx & Format(Val(Debit.Text), "0.00").PadLeft(8)
                Pole.Write(Tx)
            Else
                Dim Tx As String = ""
                Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
                Pole.Write(Convert.ToString(ChrW(Users_ACC_T_MaxChar)))
                Dim Codes() As String = Split(Users_ACC_T_AmountDueText, ",")
                Dim j As Integer
                For j = 0 To Codes.Length - 1
                    If Codes(j) <> "" Then
                        Tx = Tx & ChrW(Val(Codes(j)))
                    End If
                Next
                Pole.Write(Convert.ToString(Tx))
                Pole.Write(Format(Val(Debit.Text), "0.00"))
            End If
        End If
        ' The second screen is updated only when the display flag is on and more than one monitor
        ' is attached.
        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
            Second_Screen.Set_Paid(Val(Credit.Text) + Val(Cash.Text), VChange.Text)
        End If

    End Sub

    ''' <summary>
    ''' Closes with Yes after the drawer pulse, leaving Cash and Credit as entered.
    ''' </summary>
    Private Sub CmdCashDrawer_Click(sender As Object, e As EventArgs) Handles CmdCashDrawer.Click
        If Users_ACC_T_NumDoc1 = "Printer" Then
            OpenCashdrawer()
        ElseIf Users_ACC_T_NumDoc1 <> "" Then
            Try
                Using sp As New IO.Ports.SerialPort
                sp.PortName = Users_ACC_T_NumDoc1
                sp.Open()
                sp.Write("o")
                sp.Close()
                sp.Dispose()
                End Using
            Catch ex As Exception
            End Try
        End If
        Ok = True
        DialogResult = Windows.Forms.DialogResult.Yes
        Close()
    End Sub

    Private Sub CmdCash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCash.Click
        ' When permission 86 is granted, cash that does not cover the total is refused.
        If Users_EmpChk(86) = True And Val(Cash.Text) < Val(SolNet.Text) Then
            MsgBox("Please enter total required Value ", vbExclamation, STitle)
        Else

            If Users_ACC_T_NumDoc1 = "Printer" Then
                OpenCashdrawer()
            ElseIf Users_ACC_T_NumDoc1 <> "" Then
                Try
                    Using sp As New IO.Ports.SerialPort
                    sp.PortName = Users_ACC_T_NumDoc1
                    sp.Open()
                    sp.Write("o")
                    sp.Close()
                    sp.Dispose()
                    End Using
                Catch ex As Exception
                End Try
            End If
            Ok = True
            ' Zeroing Credit fires Cash_TextChanged first, so Balance is already recomputed when
            ' it is tested. With SolNet 40, Cash 30 and Credit 10, Balance becomes 10 and Cash is
            ' raised to 40. Cash that already covers the total stays as typed.
            Credit.Text = 0
            If Val(Balance.Text) > 0 Then
                Cash.Text = SolNet.Text
            End If
            Debit.Text = 0
            DialogResult = Windows.Forms.DialogResult.Yes
            Close()
        End If
    End Sub

    Private Sub CmdCard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCard.Click
        If Users_EmpChk(86) = True And Val(Credit.Text) < Val(SolNet.Text) Then
            MsgBox("Please enter total required Value ", vbExclamation, STitle)
        Else
            If Users_ACC_T_NumDoc1 = "Printer" Then
                OpenCashdrawer()
            ElseIf Users_ACC_T_NumDoc1 <> "" Then
                Try
                    Using sp As New IO.Ports.SerialPort
                    sp.PortName = Users_ACC_T_NumDoc1
                    sp.Open()
                    sp.Write("o")
                    sp.Close()
                    sp.Dispose()
                    End Using
                Catch ex As Exception
                End Try
            End If
            Ok = True
            ' Cash is zeroed and Credit is set to the full total, so the card covers the whole
            ' amount whatever split was typed.
            Cash.Text = 0
            Credit.Text = SolNet.Text
            Debit.Text = 0
            DialogResult = Windows.Forms.DialogResult.Yes
            Close()
        End If
    End Sub

    Private Sub CmdAccount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAccount.Click

        ' Globals are cleared and set before the picker opens. On OK or Yes, columns 1 and 2 of
        ' its current row give the code and name, and the yellow button marks that an account was
        ' chosen.
        Dim Fr As New FrmALE1
        tCode = ""
        tName = ""
        FoFo = 1
        Select Case Fr.ShowDialog(Me)
            Case Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Yes
                SCode = Fr.DG.Item(1, Fr.DG.CurrentRow.Index).Value
                SName.Text = Fr.DG.Item(2, Fr.DG.CurrentRow.Index).Value
                If Customer = "" Then
                    Customer = Fr.DG.Item(2, Fr.DG.CurrentRow.Index).Value
                End If
                CmdAccount.BackColor = Color.Yellow
        End Select
        Fr.Dispose()
    End Sub

End Class
