''' <summary>
''' Collects the amount a customer hands over against a net amount and shows the change, keeping a
''' serial customer display in step. Load fills the net and printed amounts, opens the display port
''' and builds an on-screen keypad. Keypad clicks either add fixed sums to the tendered box or
''' replay a keystroke into whichever of SolD or CPrint last had focus. Every change to SolD or
''' SolNet recomputes Balance and rewrites the display. The form closes with OK from print or Enter,
''' Yes from the cash-drawer button, and Yes or Cancel from Exit or Escape; the port is closed on
''' every close.
''' </summary>
Public Class FrmSEA2
    ''' <summary>
    ''' Set from the clicked button's Tag, then replaced by the button's Text for plain keys, and
    ''' passed to SendKeys.
    ''' </summary>
    Dim Key As String
    ''' <summary>
    ''' FF is True after SolD gets focus and False after CPrint does, so the keypad knows where to
    ''' send keys. Ok is set only by the cash-drawer button and decides whether Exit returns Yes or
    ''' Cancel.
    ''' </summary>
    Dim FF As Boolean, Ok As Boolean
    ''' <summary>
    ''' Shared by Open_Pole and SolNet_TextChanged, which both write to it, and released by
    ''' Close_Pole when the form closes.
    ''' </summary>
    Dim Pole As New IO.Ports.SerialPort

    ''' <summary>
    ''' Errors are ignored, so a missing or busy port skips the writes without stopping the form
    ''' from loading. The port is set to 8 data bits, no parity and one stop bit at the configured
    ''' baud rate, and opened only if not already open.
    ''' </summary>
    Private Sub Open_Pole()
        On Error Resume Next
        If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
            Pole.PortName = Users_ACC_T_ComPort
            Pole.BaudRate = Val(Users_ACC_T_BaudRate)
            Pole.Parity = IO.Ports.Parity.None
            Pole.DataBits = 8
            Pole.StopBits = IO.Ports.StopBits.One
            If Pole.IsOpen = False Then Pole.Open()
            ' Text mode writes two rows: a total row and an amount-due row, both showing tColor.
            ' Each row is the label cut and left-padded to MaxChar-10, then two separator
            ' characters, then the amount right-aligned in 8. With MaxChar 20, a one-character
            ' currency and tColor 12.5, this gives a 10-character label, a space, the currency and
            ' "   12.50", for 20 characters.
            If Users_ACC_T_ScreenType = 0 Then
                Dim TStr As String = ""
                TStr = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
                If Users_ACC_T_Currency = "" Then
                    TStr = TStr.PadLeft(Users_ACC_T_MaxChar - 10, CChar(" ")) & "  "
                Else
                    TStr = TStr.PadLeft(Users_ACC_T_MaxChar - 10, CChar(" ")) & " " & Users_ACC_T_Currency
                End If
                TStr = TStr & Format(Val(tColor), "0.00").PadLeft(8)
                Pole.Write(TStr)
                TStr = Mid(Users_ACC_T_AmountDueText, 1, Users_ACC_T_MaxChar - 10)
                If Users_ACC_T_Currency = "" Then
                    TStr = TStr.PadLeft(Users_ACC_T_MaxChar - 10, CChar(" ")) & "  "
                Else
                    TStr = TStr.PadLeft(Users_ACC_T_MaxChar - 10, CChar(" ")) & " " & Users_ACC_T_Currency
                End If
                TStr = TStr & Format(Val(tColor), "0.00").PadLeft(8)
                Pole.Write(TStr)
            Else
                ' In this mode, WelcomeText is read as a number and sent as one character, and
                ' MaxChar is also sent as a character. AmountDueText is a comma list of character
                ' codes, and empty items are skipped, so "5,,7" sends two characters. The amount
                ' follows with no padding.
                Dim TStr As String = ""
                Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
                Pole.Write(Convert.ToString(ChrW(Users_ACC_T_MaxChar))) 'الترقيم 
                Dim Arr As String() = Split(Users_ACC_T_AmountDueText, ",")
                Dim i As Integer
                For i = 0 To Arr.Length - 1
                    If Arr(i) <> "" Then
                        TStr = TStr & ChrW(Val(Arr(i)))
                    End If
                Next
                Pole.Write(Convert.ToString(TStr))
                Pole.Write(Format(Val(tColor), "0.00")) 'كتابة المبالغ
            End If
        End If
    End Sub

    ''' <summary>
    ''' Errors are ignored so the form can still close when the port was never opened.
    ''' </summary>
    Private Sub Close_Pole()
        On Error Resume Next
        Pole.Close()
        Pole.Dispose()
    End Sub

    ''' <summary>
    ''' Adds one keypad button at the given position. Tag holds the command that Key_Click matches
    ''' and Text is only the label, so a label can carry a currency symbol while the tag stays
    ''' fixed.
    ''' </summary>
    Private Sub KeyboardButton(ByVal Width As Integer, ByVal Height As Integer, ByVal Top As Integer, ByVal Left As Integer, Optional ByVal Text As String = "", Optional ByVal Tag As String = "")
        Dim Button As New Button
        With Button
            .Size = New Size(Width, Height)
            .Location = New Point(Left, Top)
            .BackColor = Color.Black
            .ForeColor = Color.White
            .Cursor = Cursors.Hand
            .Font = New Font("Tahoma", 16, FontStyle.Bold)
            .TextAlign = ContentAlignment.MiddleCenter
            .Text = Text
            AddHandler Button.Click, AddressOf Key_Click
            .Tag = Tag
        End With
        Me.Controls.Add(Button)
    End Sub

    ''' <summary>
    ''' Amount tags add their value to SolD and return without sending any keys. For example, SolD
    ''' "120" with {50} becomes "170". {BACKSPACE} keeps its tag, which SendKeys reads as the
    ''' Backspace key. Any other button sends its own Text.
    ''' </summary>
    Private Sub Key_Click(ByVal Sender As Button, ByVal e As EventArgs)
        Key = CStr(Sender.Tag)
        If Key = "{BACKSPACE}" Then
            Key = CStr(Sender.Tag)
        ElseIf Key = "{1000}" Then
            SolD.Focus()
            SolD.Text = Val(SolD.Text) + CDbl(1000)
            Exit Sub
        ElseIf Key = "{500}" Then
            SolD.Focus()
            SolD.Text = Val(SolD.Text) + CDbl(500)
            Exit Sub
        ElseIf Key = "{100}" Then
            SolD.Focus()
            SolD.Text = Val(SolD.Text) + CDbl(100)
            Exit Sub
        ElseIf Key = "{50}" Then
            SolD.Focus()
            SolD.Text = Val(SolD.Text) + CDbl(50)
            Exit Sub
        Else
            Key = Sender.Text
        End If
        ' Clicking the button took focus, so focus is first moved back to the box that last had
        ' it; otherwise SendKeys would type into the wrong control.
        If FF Then
            SolD.Focus()
            SendKeys.Send(Key)
        Else
            CPrint.Focus()
            SendKeys.Send(Key)
        End If
    End Sub

    ''' <summary>
    ''' When employee check 86 is on, a tendered amount below the net amount shows a warning and
    ''' keeps the form open.
    ''' </summary>
    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        If Users_EmpChk(86) = True And Val(SolD.Text) < Val(SolNet.Text) Then
            MsgBox("أدخل المبلغ المطلوب كاملاً", MsgBoxStyle.Exclamation, STitle)
            Exit Sub
        End If
        ' "Printer" opens the drawer through OpenCashdrawer. Any other non-empty value is used as
        ' a serial port name, and "o" is written to it. Port errors are swallowed, so payment
        ' still completes.
        If Users_ACC_T_NumDoc1 = "Printer" Then
            OpenCashdrawer()
        ElseIf Users_ACC_T_NumDoc1 <> "" Then
            Try
                Using COM As New IO.Ports.SerialPort
                COM.PortName = Users_ACC_T_NumDoc1
                COM.Open()
                COM.Write("o")
                COM.Close()
                COM.Dispose()
                End Using
            Catch ex As Exception

            End Try
        End If
        ' An empty or zero tendered amount is recorded as exactly the net amount, so the caller
        ' reads a full payment with no change.
        If Val(SolD.Text) = 0 Then SolD.Text = SolNet.Text
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns Yes if the cash-drawer path already set Ok, otherwise Cancel.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        If Ok = True Then Me.DialogResult = Windows.Forms.DialogResult.Yes Else Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Escape behaves like CmdExit and Enter behaves like CmdPrint, with the same payment check,
    ''' drawer step and zero-tendered fill.
    ''' </summary>
    Private Sub FrmSEA2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            If Ok = True Then Me.DialogResult = Windows.Forms.DialogResult.Yes Else Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        ElseIf e.KeyCode = Keys.Enter Then
            If Users_EmpChk(86) = True And Val(SolD.Text) < Val(SolNet.Text) Then
                MsgBox("أدخل المبلغ المطلوب كاملاً", MsgBoxStyle.Exclamation, STitle)
                Exit Sub
            End If
            If Users_ACC_T_NumDoc1 = "Printer" Then
                OpenCashdrawer()
            ElseIf Users_ACC_T_NumDoc1 <> "" Then
                Try
                    Using COM As New IO.Ports.SerialPort
                    COM.PortName = Users_ACC_T_NumDoc1
                    COM.Open()
                    COM.Write("o")
                    COM.Close()
                    COM.Dispose()
                    End Using
                Catch ex As Exception

                End Try
            End If
            If Val(SolD.Text) = 0 Then SolD.Text = SolNet.Text
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' The port is opened before SolNet.Text is set, because that assignment raises
    ''' SolNet_TextChanged, which writes to the port.
    ''' </summary>
    Private Sub FrmSEA2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CPrint.Text = Users_ACC_T_Amount2
        Call Open_Pole()
        SolNet.Text = tColor

        ' Starts each showing with Ok cleared, so Exit returns Cancel unless the cash-drawer
        ' button is used.
        Ok = False
        CmdCashDrawer.Enabled = Users_EmpChk(92)

        ' This is a 4x4 grid of 126x80 buttons. Columns sit 130 pixels apart and rows 84 apart,
        ' leaving 4-pixel gaps. The right column holds the amount buttons.
        Call KeyboardButton(126, 80, 195, 12, "9", "9")
        Call KeyboardButton(126, 80, 195, 142, "8", "8")
        Call KeyboardButton(126, 80, 195, 272, "7", "7")
        Call KeyboardButton(126, 80, 195, 402, "1000" & Users_RmzMoney1, "{1000}")

        Call KeyboardButton(126, 80, 279, 12, "6", "6")
        Call KeyboardButton(126, 80, 279, 142, "5", "5")
        Call KeyboardButton(126, 80, 279, 272, "4", "4")
        Call KeyboardButton(126, 80, 279, 402, "500" & Users_RmzMoney1, "{500}")

        Call KeyboardButton(126, 80, 363, 12, "3", "3")
        Call KeyboardButton(126, 80, 363, 142, "2", "2")
        Call KeyboardButton(126, 80, 363, 272, "1", "1")
        Call KeyboardButton(126, 80, 363, 402, "100" & Users_RmzMoney1, "{100}")

        Call KeyboardButton(126, 80, 447, 12, "BkSp", "{BACKSPACE}")
        Call KeyboardButton(126, 80, 447, 142, ".", ".")
        Call KeyboardButton(126, 80, 447, 272, "0", "0")
        Call KeyboardButton(126, 80, 447, 402, "50" & Users_RmzMoney1, "{50}")
    End Sub

    ''' <summary>
    ''' Runs on every close path, so the display port is released however the form ends.
    ''' </summary>
    Private Sub FrmSEA2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call Close_Pole()
    End Sub

    Private Sub CPrint_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CPrint.GotFocus
        FF = False
    End Sub

    Private Sub SolD_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolD.GotFocus
        FF = True
    End Sub

    ''' <summary>
    ''' Handles both SolD and SolNet. Balance is tendered minus net, rounded to Users_Digits: 200
    ''' against 187.5 with 2 digits gives 12.5. Errors are ignored, so a failed display write does
    ''' not stop the update.
    ''' </summary>
    Private Sub SolNet_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolD.TextChanged, SolNet.TextChanged
        On Error Resume Next
        Balance.Text = Math.Round((Val(SolD.Text) - Val(SolNet.Text)), Users_Digits)

        ' With a non-zero tendered amount, the display shows the change instead of the total.
        If Users_ACC_T_Pole = 1 And Val(SolD.Text) <> 0 Then
            If Users_ACC_T_ScreenType = 0 Then
                Dim TStr As String = ""
                TStr = Mid(Users_ACC_T_ChangeText, 1, Users_ACC_T_MaxChar - 10)
                If Users_ACC_T_Currency = "" Then
                    TStr = TStr.PadLeft(Users_ACC_T_MaxChar - 10, CChar(" ")) & "  "
                Else
                    TStr = TStr.PadLeft(Users_ACC_T_MaxChar - 10, CChar(" ")) & " " & Users_ACC_T_Currency
                End If
                TStr = TStr & Format(Val(Balance.Text), "0.00").PadLeft(8)
                Pole.Write(TStr)
                ' Writes a row of MaxChar spaces to blank the second display row, which would
                ' otherwise still hold the amount due.
                Pole.Write("".PadLeft(Users_ACC_T_MaxChar, CChar(" ")))
            Else
                Dim TStr As String = ""
                Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
                Pole.Write(Convert.ToString(ChrW(Users_ACC_T_MaxChar))) 'الترقيم
                Dim Arr As String() = Split(Users_ACC_T_ChangeText, ",")
                Dim i As Integer
                For i = 0 To Arr.Length - 1
                    If Arr(i) <> "" Then
                        TStr = TStr & ChrW(Val(Arr(i)))
                    End If
                Next
                Pole.Write(Convert.ToString(TStr))
                Pole.Write(Format(Val(Balance.Text), "0.00")) 'كتابة المبالغ
            End If
        ElseIf Users_ACC_T_Pole = 1 And Val(SolD.Text) = 0 Then
            If Users_ACC_T_ScreenType = 0 Then
                Dim TStr As String = ""
                TStr = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
                If Users_ACC_T_Currency = "" Then
                    TStr = TStr.PadLeft(Users_ACC_T_MaxChar - 10, CChar(" ")) & "  "
                Else
                    TStr = TStr.PadLeft(Users_ACC_T_MaxChar - 10, CChar(" ")) & " " & Users_ACC_T_Currency
                End If
                TStr = TStr & Format(Val(tColor), "0.00").PadLeft(8)
                Pole.Write(TStr)
                TStr = Mid(Users_ACC_T_AmountDueText, 1, Users_ACC_T_MaxChar - 10)
                If Users_ACC_T_Currency = "" Then
                    TStr = TStr.PadLeft(Users_ACC_T_MaxChar - 10, CChar(" ")) & "  "
                Else
                    TStr = TStr.PadLeft(Users_ACC_T_MaxChar - 10, CChar(" ")) & " " & Users_ACC_T_Currency
                End If
                TStr = TStr & Format(Val(tColor), "0.00").PadLeft(8)
                Pole.Write(TStr)
            Else
                Dim TStr As String = ""
                Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
                Pole.Write(Convert.ToString(ChrW(Users_ACC_T_MaxChar))) 'الترقيم 
                Dim Arr As String() = Split(Users_ACC_T_AmountDueText, ",")
                Dim i As Integer
                For i = 0 To Arr.Length - 1
                    If Arr(i) <> "" Then
                        TStr = TStr & ChrW(Val(Arr(i)))
                    End If
                Next
                Pole.Write(Convert.ToString(TStr))
                Pole.Write(Format(Val(tColor), "0.00")) 'كتابة المبالغ
            End If
        End If

        ' When more than one monitor is attached, the tendered and balance text are also passed to
        ' Second_Screen.Set_Paid.
        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then Second_Screen.Set_Paid(SolD.Text, Balance.Text)
    End Sub

    ''' <summary>
    ''' Runs the same payment check and drawer opening as CmdPrint, but returns Yes and leaves SolD
    ''' unchanged. Load enables the button only when employee check 92 is on.
    ''' </summary>
    Private Sub CmdCashDrawer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCashDrawer.Click
        If Users_EmpChk(86) = True And Val(SolD.Text) < Val(SolNet.Text) Then
            MsgBox("أدخل المبلغ المطلوب كاملاً", MsgBoxStyle.Exclamation, STitle)
            Exit Sub
        End If
        If Users_ACC_T_NumDoc1 = "Printer" Then
            OpenCashdrawer()
        ElseIf Users_ACC_T_NumDoc1 <> "" Then
            Try
                Using COM As New IO.Ports.SerialPort
                COM.PortName = Users_ACC_T_NumDoc1
                COM.Open()
                COM.Write("o")
                COM.Close()
                COM.Dispose()
                End Using
            Catch ex As Exception

            End Try
        End If
        Ok = True
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

End Class
