' A payment dialog in which the cashier enters the tendered amount (SolD) against the net amount
' due (SolNet, taken from tColor), sees the change in Balance, and closes the form with a
' DialogResult that tells the caller what happened. On load it builds an on-screen keypad and
' sends the total and amount due to a customer pole display through the shared Pole serial port.
' Every change to SolD or SolNet rewrites that display and, when there are several monitors, the
' second screen. The print button, the Enter key and the cash-drawer button all run the same
' drawer-opening steps: OpenCashdrawer for "Printer", or a single "o" written to the serial port
' named in Users_ACC_T_NumDoc1. Pole is opened in Open_Pole and released in FormClosing.
Imports System.IO.Ports

Public Class FrmSEE2
    ''' <summary>
    ''' Holds what Key_Click sends: the button Tag for special keys, otherwise the button Text.
    ''' </summary>
    Dim Key As String
    ''' <summary>
    ''' True when SolD last had focus and False when CPrint did, so keypad presses go back to that
    ''' box.
    ''' </summary>
    Dim FF As Boolean
    ''' <summary>
    ''' Set True only by the cash-drawer button; it makes Escape or Exit return Yes instead of
    ''' Cancel.
    ''' </summary>
    Dim Ok As Boolean
    ''' <summary>
    ''' Shared by Open_Pole, the text-change handler and Close_Pole; only Open_Pole opens it.
    ''' </summary>
    Private Pole As New SerialPort
    Private Sub Open_Pole()
        ' Any failure, such as a busy or bad port name, is skipped silently and the following
        ' writes are still tried, so the form opens without a working display.
        On Error Resume Next
        If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
            Pole.PortName = Users_ACC_T_ComPort
            Pole.BaudRate = Val(Users_ACC_T_BaudRate)
            Pole.Parity = Parity.None
            Pole.DataBits = 8
            Pole.StopBits = StopBits.One
            If Pole.IsOpen = False Then Pole.Open()
            ' Text mode writes two lines, each made of a label cut by Mid and right-padded to
            ' MaxChar-10, then two characters (two spaces, or a space and the currency), then the
            ' amount padded to 8. With MaxChar 20, a one-character currency and tColor 12.5, the
            ' first line is "     Total $   12.50", exactly 20 characters.
            If Users_ACC_T_ScreenType = 0 Then
                Dim S As String = ""
                S = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
                If Users_ACC_T_Currency = "" Then
                    S = S.PadLeft(Users_ACC_T_MaxChar - 10, " ") + "  "
                Else
                    S = S.PadLeft(Users_ACC_T_MaxChar - 10, " ") + " " + Users_ACC_T_Currency
                End If
                S += Format(Val(tColor), "0.00").PadLeft(8)
                Pole.Write(S)
                S = Mid(Users_ACC_T_AmountDueText, 1, Users_ACC_T_MaxChar - 10)
                If Users_ACC_T_Currency = "" Then
                    S = S.PadLeft(Users_ACC_T_MaxChar - 10, " ") + "  "
                Else
                    S = S.PadLeft(Users_ACC_T_MaxChar - 10, " ") + " " + Users_ACC_T_Currency
                End If
                S += Format(Val(tColor), "0.00").PadLeft(8)
                Pole.Write(S)
            Else
                ' In the other mode, WelcomeText is read as a number and sent as one character,
                ' MaxChar is sent as a character, and AmountDueText is read as comma-separated
                ' character codes. For example, "65,66" sends "AB". The amount follows unpadded.
                Dim S As String = ""
                Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
                Pole.Write(Convert.ToString(ChrW(Users_ACC_T_MaxChar)))
                Dim ChangeArr() As String = Split(Users_ACC_T_AmountDueText, ",")
                For Nt = 0 To ChangeArr.Length - 1
                    ' Empty entries, such as those from trailing or doubled commas, add nothing.
                    If ChangeArr(Nt) <> "" Then
                        S += ChrW(Val(ChangeArr(Nt)))
                    End If
                Next
                Pole.Write(S)
                Pole.Write(Format(Val(tColor), "0.00"))
            End If
        End If
    End Sub
    Private Sub Close_Pole()
        ' Errors are ignored, so closing a port that never opened raises nothing. After Dispose,
        ' Pole cannot be reused.
        On Error Resume Next
        Pole.Close()
        Pole.Dispose()
    End Sub
    Private Sub KeyboardButton(ByVal Width As Integer, ByVal Height As Integer, ByVal Top As Integer, _
                               ByVal Left As Integer, Optional ByVal Text As String = "", Optional ByVal Tag As String = "")
        ' Every keypad button shares Key_Click. Text is what is shown and, for digit keys, what
        ' gets typed; Tag marks the quick-cash and backspace keys.
        Dim Tails As New Button
        Tails.Size = New Size(Width, Height)
        Tails.Location = New Point(Left, Top)
        Tails.BackColor = Color.Black
        Tails.ForeColor = Color.White
        Tails.Cursor = Cursors.Hand
        Tails.Font = New Font("Tahoma", 16, FontStyle.Bold)
        Tails.TextAlign = ContentAlignment.MiddleCenter
        Tails.Text = (Text)
        Tails.Tag = (Tag)
        AddHandler Tails.Click, AddressOf Key_Click
        Controls.Add(Tails)
    End Sub
    Private Sub Key_Click(ByVal Sender As System.Windows.Forms.Button, ByVal e As System.EventArgs)
        ' Quick-cash tags add their amount straight to SolD and return without a keystroke; for
        ' example, "15" and then "{20}" gives 35. "{BACKSPACE}" passes through as a SendKeys code,
        ' and any other key sends its Text, which here is only digits or ".".
        Key = Sender.Tag
        If Key = "{BACKSPACE}" Then
            Key = Sender.Tag
        ElseIf Key = "{50}" Then
            SolD.Focus()
            SolD.Text = Val(SolD.Text) + 50
            Exit Sub
        ElseIf Key = "{20}" Then
            SolD.Focus()
            SolD.Text = Val(SolD.Text) + 20
            Exit Sub
        ElseIf Key = "{10}" Then
            SolD.Focus()
            SolD.Text = Val(SolD.Text) + 10
            Exit Sub
        ElseIf Key = "{5}" Then
            SolD.Focus()
            SolD.Text = Val(SolD.Text) + 5
            Exit Sub
        Else
            Key = Sender.Text
        End If
        ' Clicking the button takes focus, so the target box is focused again before SendKeys,
        ' which types into the focused control.
        If FF Then
            SolD.Focus()
            SendKeys.Send(Key)
        Else
            CPrint.Focus()
            SendKeys.Send(Key)
        End If
    End Sub

    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        ' When permission 86 is set, an underpayment is refused before the drawer opens or the
        ' form closes.
        If Users_EmpChk(86) = True And Val(SolD.Text) < Val(SolNet.Text) Then _
            MsgBox("Please enter total required Value ", MsgBoxStyle.Exclamation, STitle) : Exit Sub
        If Users_ACC_T_NumDoc1 = "Printer" Then
            OpenCashdrawer()
        ElseIf Users_ACC_T_NumDoc1 <> "" Then
            ' Any exception from the drawer port is swallowed, so a missing drawer never blocks
            ' the payment. Finally disposes again in case Open or Write threw.
            Dim Pro As SerialPort = Nothing
            Try
                Pro = New SerialPort
                Pro.PortName = Users_ACC_T_NumDoc1
                Pro.Open()
                Pro.Write("o")
                Pro.Close()
                Pro.Dispose()
            Catch ex As Exception
            Finally
                Try
                    If Pro IsNot Nothing Then Pro.Dispose()
                Catch ex As Exception
                End Try
            End Try
        End If
        ' A zero tender counts as exact payment, so a caller reading SolD gets the net amount.
        If Val(SolD.Text) = 0 Then _
            SolD.Text = SolNet.Text
        DialogResult = Windows.Forms.DialogResult.OK : Me.Close()
    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        ' Yes only after the cash-drawer button set Ok; otherwise Cancel.
        If Ok = True Then DialogResult = Windows.Forms.DialogResult.Yes _
        Else DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub FrmSEE2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            If Ok = True Then DialogResult = Windows.Forms.DialogResult.Yes _
            Else DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        ElseIf e.KeyCode = Keys.Enter Then
            If Users_EmpChk(86) = True And Val(SolD.Text) < Val(SolNet.Text) Then _
                MsgBox("Please enter total required Value ", MsgBoxStyle.Exclamation, STitle) : Exit Sub
            If Users_ACC_T_NumDoc1 = "Printer" Then
                OpenCashdrawer()
            ElseIf Users_ACC_T_NumDoc1 <> "" Then
                Dim Pro As SerialPort = Nothing
                Try
                    Pro = New SerialPort
                    Pro.PortName = Users_ACC_T_NumDoc1
                    Pro.Open()
                    Pro.Write("o")
                    Pro.Close()
                    Pro.Dispose()
                Catch ex As Exception
                Finally
                    Try
                        If Pro IsNot Nothing Then Pro.Dispose()
                    Catch ex As Exception
                    End Try
                End Try
            End If
            If Val(SolD.Text) = 0 Then _
                SolD.Text = SolNet.Text
            DialogResult = Windows.Forms.DialogResult.OK : Me.Close()
        End If
    End Sub

    Private Sub FrmSEE2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Open_Pole runs before SolNet is filled because setting SolNet.Text fires
        ' SolNet_TextChanged, which writes to Pole.
        CPrint.Text = Users_ACC_T_Amount2
        Open_Pole()
        SolNet.Text = (tColor)
        Ok = False
        CmdCashDrawer.Enabled = (Users_EmpChk(92))
        ' A 4x4 grid of 126x80 buttons with 4-pixel gaps, at lefts 12/142/272/402 and tops
        ' 195/279/363/447. The left column holds quick-cash amounts labelled with the
        ' Users_RmzMoney1 suffix.
        KeyboardButton(126, 80, 195, 12, ("50" & Users_RmzMoney1), "{50}")
        KeyboardButton(126, 80, 195, 142, "7", "7")
        KeyboardButton(126, 80, 195, 272, "8", "8")
        KeyboardButton(126, 80, 195, 402, "9", "9")
        KeyboardButton(126, 80, 279, 12, ("20" & Users_RmzMoney1), "{20}")
        KeyboardButton(126, 80, 279, 142, "4", "4")
        KeyboardButton(126, 80, 279, 272, "5", "5")
        KeyboardButton(126, 80, 279, 402, "6", "6")
        KeyboardButton(126, 80, 363, 12, ("10" & Users_RmzMoney1), "{10}")
        KeyboardButton(126, 80, 363, 142, "1", "1")
        KeyboardButton(126, 80, 363, 272, "2", "2")
        KeyboardButton(126, 80, 363, 402, "3", "3")
        KeyboardButton(126, 80, 447, 12, ("5" & Users_RmzMoney1), "{5}")
        KeyboardButton(126, 80, 447, 142, "0", "0")
        KeyboardButton(126, 80, 447, 272, ".", ".")
        KeyboardButton(126, 80, 447, 402, "BkSp", "{BACKSPACE}")
    End Sub

    Private Sub FrmSEE2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close path, whether OK, Yes, Cancel or Escape, so the pole port is always
        ' released.
        Close_Pole()
    End Sub

    Private Sub CPrint_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CPrint.GotFocus
        ' Sends keypad input to CPrint.
        FF = False
    End Sub

    Private Sub SolD_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolD.GotFocus
        ' Sends keypad input to SolD.
        FF = True
    End Sub

    Private Sub SolNet_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolNet.TextChanged, SolD.TextChanged
        On Error Resume Next
        ' Change is tendered minus net, rounded to Users_Digits; for example, 50 - 37.25 gives
        ' 12.75. It is negative while underpaid.
        Balance.Text = Math.Round(Val(SolD.Text) - Val(SolNet.Text), Users_Digits)
        ' With a nonzero tender, text mode shows the change line followed by a blank MaxChar-wide
        ' line over the second row.
        If Users_ACC_T_Pole = 1 And Val(SolD.Text) <> 0 Then
            If Users_ACC_T_ScreenType = 0 Then
                Dim S As String = ""
                S = Mid(Users_ACC_T_ChangeText, 1, Users_ACC_T_MaxChar - 10)
                If Users_ACC_T_Currency = "" Then
                    S = S.PadLeft(Users_ACC_T_MaxChar - 10, " ") + "  "
                Else
                    S = S.PadLeft(Users_ACC_T_MaxChar - 10, " ") + " " + Users_ACC_T_Currency
                End If
                S += Format(Val(Balance.Text), "0.00").PadLeft(8)
                Pole.Write(S)
                Pole.Write("".PadLeft(Users_ACC_T_MaxChar, " "))
            Else
                Dim S As String = ""
                Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
                Pole.Write(Convert.ToString(ChrW(Users_ACC_T_MaxChar)))
                Dim ChangeArr() As String = Split(Users_ACC_T_ChangeText, ",")
                For Nt = 0 To ChangeArr.Length - 1
                    If ChangeArr(Nt) <> "" Then
                        S += ChrW(Val(ChangeArr(Nt)))
                    End If
                Next
                Pole.Write(S)
                Pole.Write(Format(Val(Balance.Text), "0.00"))
            End If
        ElseIf Users_ACC_T_Pole = 1 And Val(SolD.Text) = 0 Then
            If Users_ACC_T_ScreenType = 0 Then
                Dim S As String = ""
                S = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
                If Users_ACC_T_Currency = "" Then
                    S = S.PadLeft(Users_ACC_T_MaxChar - 10, " ") + "  "
                Else
                    S = S.PadLeft(Users_ACC_T_MaxChar - 10, " ") + " " + Users_ACC_T_Currency
                End If
                S += Format(Val(tColor), "0.00").PadLeft(8)
                Pole.Write(S)
                S = Mid(Users_ACC_T_AmountDueText, 1, Users_ACC_T_MaxChar - 10)
                If Users_ACC_T_Currency = "" Then
                    S = S.PadLeft(Users_ACC_T_MaxChar - 10, " ") + "  "
                Else
                    S = S.PadLeft(Users_ACC_T_MaxChar - 10, " ") + " " + Users_ACC_T_Currency
                End If
                S += Format(Val(tColor), "0.00").PadLeft(8)
                Pole.Write(S)
            Else
                Dim st As String = ""
                Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
                Pole.Write(Convert.ToString(ChrW(Users_ACC_T_MaxChar)))
                Dim ChangeArr() As String = Split(Users_ACC_T_AmountDueText, ",")
                For Nt = 0 To ChangeArr.Length - 1
                    If ChangeArr(Nt) <> "" Then
                        st += ChrW(Val(ChangeArr(Nt)))
                    End If
                Next
                Pole.Write(st)
                Pole.Write(Format(Val(tColor), "0.00"))
            End If
        End If
        ' The second screen is updated only when the pole is enabled and more than one monitor
        ' exists.
        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
            Second_Screen.Set_Paid(SolD.Text, Balance.Text)
        End If
    End Sub

    Private Sub CmdCashDrawer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCashDrawer.Click
        ' Same underpayment check and drawer opening as printing, but SolD is left as entered and
        ' the form closes with Yes.
        If Users_EmpChk(86) = True And Val(SolD.Text) < Val(SolNet.Text) Then _
            MsgBox("Please enter total required Value ", MsgBoxStyle.Exclamation, STitle) : Exit Sub
        If Users_ACC_T_NumDoc1 = "Printer" Then
            OpenCashdrawer()
        ElseIf Users_ACC_T_NumDoc1 <> "" Then
            Dim Pro As SerialPort = Nothing
            Try
                Pro = New SerialPort
                Pro.PortName = Users_ACC_T_NumDoc1
                Pro.Open()
                Pro.Write("o")
                Pro.Close()
                Pro.Dispose()
            Catch ex As Exception
            Finally
                Try
                    If Pro IsNot Nothing Then Pro.Dispose()
                Catch ex As Exception
                End Try
            End Try
        End If
        Ok = True
        DialogResult = Windows.Forms.DialogResult.Yes : Me.Close()
    End Sub

End Class
