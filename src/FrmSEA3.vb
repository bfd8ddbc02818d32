' Runs a point-of-sale payment dialog. It takes the amount due from the global tColor, lets the
' cashier fill Cash and Credit through an on-screen keypad or the keyboard, and recalculates the
' remaining Debit/Balance and the change on every edit. One serial port field, Pole, is opened on
' load, is written by the text-change handler to mirror totals and change on a customer pole
' display, and is closed when the form closes. FF records which of Cash, Credit or CPrint last got
' focus, so keypad presses reach the right box. Print, Enter, Cash, Card and Cash Drawer first try
' to open the cash drawer and then close with OK or Yes; Exit and Escape close with Yes or Cancel.
Imports System.IO.Ports

Public Class FrmSEA3
    ''' <summary>
    ''' Last keypad key, held as a SendKeys string.
    ''' </summary>
    Dim Key As String
    ''' <summary>
    ''' Which box keypad input goes to: 0 Cash, 1 Credit, 2 CPrint, set by their GotFocus handlers.
    ''' It starts at 0, so input goes to Cash before any box is focused.
    ''' </summary>
    Dim FF As Byte = 0
    ''' <summary>
    ''' Set True only by the payment and drawer buttons just before they close; CmdExit and Escape
    ''' read it to choose Yes over Cancel.
    ''' </summary>
    Dim Ok As Boolean
    ''' <summary>
    ''' Customer pole port shared by Open_Pole, Cash_TextChanged and Close_Pole.
    ''' </summary>
    Dim Pole As New SerialPort
    ''' <summary>
    ''' Filled by CmdAccount_Click from the picked account; Customer keeps the first pick.
    ''' </summary>
    Public SCode, Customer As String

    Private Sub Open_Pole()
        ' Any serial or string error skips to the next statement, so a missing or busy port leaves
        ' the form usable and the pole unwritten.
        On Error Resume Next
        If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then ' Customer Pole
            Pole.PortName = Users_ACC_T_ComPort
            Pole.BaudRate = Val(Users_ACC_T_BaudRate)
            Pole.Parity = Parity.None
            Pole.DataBits = 8
            Pole.StopBits = StopBits.One
            ' Port runs at 8 data bits, no parity and one stop bit at the configured baud; Open is
            ' skipped if the port is already open.
            If Not Pole.IsOpen Then Pole.Open()
            If Users_ACC_T_ScreenType = 0 Then ' Normal

                Dim lines As String = ""
                ' Each normal line is MaxChar wide when the currency is one character. The label
                ' is cut and right-aligned to MaxChar-10, two characters of spacing or currency
                ' follow, then the amount right-aligned in 8. With MaxChar 20 and SolNet 12.5 the
                ' label takes 10 columns and the amount is '   12.50'.
                lines = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
                If Users_ACC_T_Currency = "" Then
                    lines = lines.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                Else
                    lines = lines.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                End If
                ' Both lines show SolNet as it stands when this runs.
                lines = lines & Format(Val(SolNet.Text), "0.00").PadLeft(8)
                Pole.Write(lines)
                lines = Mid(Users_ACC_T_AmountDueText, 1, Users_ACC_T_MaxChar - 10)
                If Users_ACC_T_Currency = "" Then
                    lines = lines.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                Else
                    lines = lines.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                End If
                lines = lines & Format(Val(SolNet.Text), "0.00").PadLeft(8)
                Pole.Write(lines)

            Else ' ArabPos

                Dim lines As String = ""
                ' ArabPos mode sends raw characters: first one whose code is the numeric
                ' WelcomeText, then one whose code is MaxChar.
                Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText)))) ' Start Line Char
                Pole.Write(Convert.ToString(ChrW(Users_ACC_T_MaxChar))) ' Max Char  
                ' AmountDueText holds comma-separated character codes. Each non-empty entry
                ' becomes one character, so entries left empty by doubled or trailing commas add
                ' nothing.
                Dim TT() As String = Split(Users_ACC_T_AmountDueText, ",")
                For I As Integer = 0 To TT.Length - 1
                    If TT(I) <> "" Then lines = lines & ChrW(Val(TT(I)))
                Next

                Pole.Write(Convert.ToString(lines))

                Pole.Write(Format(Val(SolNet.Text), "0.00"))

            End If
        End If
    End Sub
    Private Sub Close_Pole()
        ' Errors are ignored so that closing a port that never opened does not interrupt form
        ' closing.
        On Error Resume Next
        ' Close The Pole

        Pole.Close()
        Pole.Dispose()

    End Sub

    ''' <summary>
    ''' Builds one keypad button at the given pixel position. Tag carries the action Key_Click acts
    ''' on, while Text is only what the button shows.
    ''' </summary>
    Private Sub KeyboardButton(ByVal Width As Integer, ByVal Height As Integer, ByVal Top As Integer, ByVal Left As Integer, Optional ByVal Text As String = "", Optional ByVal Tag As String = "")
        Dim B As New Button
        B.Size = New Size(Width, Height)
        B.Location = New Point(Left, Top)
        B.BackColor = Color.Black
        B.ForeColor = Color.White
        B.Cursor = Cursors.Hand
        B.Font = New System.Drawing.Font("Tahoma", 16, FontStyle.Bold)
        B.TextAlign = ContentAlignment.MiddleCenter
        B.Text = Text
        B.Tag = Tag
        AddHandler B.Click, AddressOf Key_Click
        Me.Controls.Add(B)
    End Sub

    Private Sub Key_Click(ByVal Sender As Button, ByVal e As System.EventArgs)
        ' Tags in braces are actions; digit and '.' keys fall to the final Else and send their
        ' Text.
        Key = Sender.Tag
        If Key = "{BACKSPACE}" Then
            Key = Sender.Tag
        ElseIf Key = "{1000}" Then
            ' Denomination keys add straight to the focused amount and exit without SendKeys, so
            ' 50 in Cash becomes 1050. When FF is 2 no branch here exits, so the key reaches the
            ' CPrint branch below and is dropped there.
            If FF = 0 Then
                Cash.Focus()
                Cash.Text = Val(Cash.Text) + 1000
                Exit Sub
            ElseIf FF = 1 Then
                Credit.Focus()
                Credit.Text = Val(Credit.Text) + 1000
                Exit Sub
            End If
        ElseIf Key = "{500}" Then
            If FF = 0 Then
                Cash.Focus()
                Cash.Text = Val(Cash.Text) + 500
                Exit Sub
            ElseIf FF = 1 Then
                Credit.Focus()
                Credit.Text = Val(Credit.Text) + 500
                Exit Sub
            End If
        ElseIf Key = "{100}" Then
            If FF = 0 Then
                Cash.Focus()
                Cash.Text = Val(Cash.Text) + 100
                Exit Sub
            ElseIf FF = 1 Then
                Credit.Focus()
                Credit.Text = Val(Credit.Text) + 100
                Exit Sub
            End If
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
        Else
            Key = Sender.Text
        End If

        ' Focus is set again because clicking the button took it away, and SendKeys types into
        ' whichever control has focus; '{BACKSPACE}' is a valid SendKeys code.
        If FF = 0 Then
            Cash.Focus()
            SendKeys.Send(Key)
        ElseIf FF = 1 Then
            Credit.Focus()
            SendKeys.Send(Key)
        Else
            CPrint.Focus()
            ' CPrint takes only digits, '.' and backspace; other brace tags are dropped.
            If Key.StartsWith("{") And Key <> "{BACKSPACE}" Then Exit Sub
            SendKeys.Send(Key)
        End If

    End Sub

    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        ' 'Printer' means the drawer is driven through OpenCashdrawer. Any other non-empty value
        ' is used as a serial port name that receives 'o' with default port settings. Failures are
        ' swallowed so the form still closes.
        If Users_ACC_T_NumDoc1 = "Printer" Then
            OpenCashdrawer()
        ElseIf Users_ACC_T_NumDoc1 <> "" Then
            ' Open Cash Draw
            Try
                Using SerialPort As New System.IO.Ports.SerialPort
                SerialPort.PortName = Users_ACC_T_NumDoc1
                SerialPort.Open()
                SerialPort.Write("o")
                SerialPort.Close()
                SerialPort.Dispose()
                End Using
            Catch ex As Exception
            End Try
        End If

        ' Print and Enter close with OK, unlike the Yes of the payment buttons, so the caller can
        ' tell them apart.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        ' Yes only if a payment button already set Ok; otherwise Cancel.
        If Ok = True Then
            Me.DialogResult = Windows.Forms.DialogResult.Yes
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
        Me.Close()

    End Sub

    Private Sub FrmSEA3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Escape behaves like CmdExit, and Enter like CmdPrint, including the drawer logic.
        If e.KeyCode = Keys.Escape Then
            If Ok = True Then
                Me.DialogResult = Windows.Forms.DialogResult.Yes
            Else
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            End If
            Me.Close()
        ElseIf e.KeyCode = Keys.Enter Then
            If Users_ACC_T_NumDoc1 = "Printer" Then
                OpenCashdrawer()
            ElseIf Users_ACC_T_NumDoc1 <> "" Then
                ' Open Cash Draw
                Try
                    Using SerialPort As New System.IO.Ports.SerialPort
                    SerialPort.PortName = Users_ACC_T_NumDoc1
                    SerialPort.Open()
                    SerialPort.Write("o")
                    SerialPort.Close()
                    SerialPort.Dispose()
                    End Using
                Catch ex As Exception
                End Try
            End If
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If

    End Sub

    Private Sub FrmSEA3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Vertical offset that moves the whole keypad grid down 100 pixels.
        Dim DD As Integer = 100

        CPrint.Text = Users_ACC_T_Amount2

        ' Cash, Card and Cash Drawer all follow the same user permission.
        CmdCash.Enabled = Users_EmpChk(92)
        CmdCard.Enabled = Users_EmpChk(92)
        CmdCashDrawer.Enabled = Users_EmpChk(92)

        Open_Pole()

        CPrint.Text = Val(Users_Text02)

        Ok = False

        ' tColor carries the amount due into the form; SolNet is the basis of every later
        ' calculation.
        SolNet.Text = Format(Val(tColor), "0.00") ' Text To Payment

        ' The keypad is a 4x4 grid with columns 130 px apart from x 12 and rows 79 px apart.
        ' Digits fill the first three columns, and denominations labelled with the currency symbol
        ' fill the last.
        KeyboardButton(126, 75, 195 + DD, 12, "9", "9")
        KeyboardButton(126, 75, 195 + DD, 142, "8", "8")
        KeyboardButton(126, 75, 195 + DD, 272, "7", "7")
        KeyboardButton(126, 75, 195 + DD, 402, "1000" & Users_RmzMoney1, "{1000}")

        KeyboardButton(126, 75, 274 + DD, 12, "6", "6")
        KeyboardButton(126, 75, 274 + DD, 142, "5", "5")
        KeyboardButton(126, 75, 274 + DD, 272, "4", "4")
        KeyboardButton(126, 75, 274 + DD, 402, "500" & Users_RmzMoney1, "{500}")

        KeyboardButton(126, 75, 353 + DD, 12, "3", "3")
        KeyboardButton(126, 75, 353 + DD, 142, "2", "2")
        KeyboardButton(126, 75, 353 + DD, 272, "1", "1")
        KeyboardButton(126, 75, 353 + DD, 402, "100" & Users_RmzMoney1, "{100}")

        KeyboardButton(126, 75, 432 + DD, 12, "BkSp", "{BACKSPACE}")
        KeyboardButton(126, 75, 432 + DD, 142, ".", ".")
        KeyboardButton(126, 75, 432 + DD, 272, "0", "0")
        KeyboardButton(126, 75, 432 + DD, 402, "50" & Users_RmzMoney1, "{50}")

        ' Initial remaining amount, rounded to Users_Digits decimals.
        Debit.Text = Math.Round(Val(SolNet.Text) - (Val(Credit.Text) + Val(Cash.Text)), Users_Digits)

    End Sub

    Private Sub FrmSEA3_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Close_Pole()
    End Sub

    Private Sub CPrint_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CPrint.GotFocus
        ' Keeps FF in step with focus, so keypad input follows the box last focused.
        FF = 2
    End Sub
    Private Sub Credit_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Credit.GotFocus
        FF = 1
    End Sub
    Private Sub Cash_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cash.GotFocus
        FF = 0
    End Sub

    Private Sub Cash_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cash.TextChanged, Credit.TextChanged
        ' Handles both Cash and Credit. Errors are skipped, including writes to a pole port that
        ' did not open.
        On Error Resume Next
        ' Check the Max Credit
        If Val(SolNet.Text) > 0 Then
            ' Card cannot exceed the amount due: Credit 100 against SolNet 75 becomes 75. The
            ' assignment raises this handler again, and that call passes the cap.
            If Val(Credit.Text) > Val(SolNet.Text) Then
                Credit.Text = Val(SolNet.Text)
            End If
        End If

        ' When underpaid or exact, Debit and Balance hold what is left and change is zero. When
        ' overpaid, change is the excess: Cash 100 against SolNet 75 gives 25.00 change and a 0.00
        ' balance.
        If (Val(Credit.Text) + Val(Cash.Text)) <= Val(SolNet.Text) Then
            Debit.Text = Math.Round(Val(SolNet.Text) - (Val(Credit.Text) + Val(Cash.Text)), Users_Digits)
            Balance.Text = Format(Val(Debit.Text), "0.00")
            VChange.Text = "0.00"
        Else
            Debit.Text = 0
            Balance.Text = "0.00"
            VChange.Text = Math.Round((Val(Credit.Text) + Val(Cash.Text)) - Val(SolNet.Text), Users_Digits)
            VChange.Text = Format(Val(VChange.Text), "0.00")
        End If

        ' While change is due, the pole shows the change line, followed by MaxChar spaces in place
        ' of a second line.
        If Users_ACC_T_Pole = 1 And Val(VChange.Text) <> 0 Then ' Customer Pole
            If Users_ACC_T_ScreenType = 0 Then ' Normal

                Dim lines As String = ""
                lines = Mid(Users_ACC_T_ChangeText, 1, Users_ACC_T_MaxChar - 10)
                If Users_ACC_T_Currency = "" Then
                    lines = lines.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                Else
                    lines = lines.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                End If
                lines = lines & Format(Val(VChange.Text), "0.00").PadLeft(8)
                Pole.Write(lines)
                Pole.Write("".PadLeft(Users_ACC_T_MaxChar, " "))

            Else ' ArabPos

                Dim lines As String = ""
                ' Same ArabPos framing as Open_Pole, with ChangeText giving the label codes.
                Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText)))) ' Start Line Char
                Pole.Write(Convert.ToString(ChrW(Users_ACC_T_MaxChar))) ' Max Char  
                Dim TT() As String = Split(Users_ACC_T_ChangeText, ",")
                For I As Integer = 0 To TT.Length - 1
                    If TT(I) <> "" Then lines = lines & ChrW(Val(TT(I)))
                Next

                Pole.Write(Convert.ToString(lines))

                Pole.Write(Format(Val(VChange.Text), "0.00"))

            End If

        ElseIf Users_ACC_T_Pole = 1 And Val(VChange.Text) = 0 Then

            ' With no change due, the pole goes back to the total, and the amount-due line now
            ' shows the remaining Debit instead of SolNet.
            If Users_ACC_T_ScreenType = 0 Then ' Normal

                Dim lines As String = ""
                lines = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
                If Users_ACC_T_Currency = "" Then
                    lines = lines.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                Else
                    lines = lines.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                End If
                lines = lines & Format(Val(SolNet.Text), "0.00").PadLeft(8)
                Pole.Write(lines)
                lines = Mid(Users_ACC_T_AmountDueText, 1, Users_ACC_T_MaxChar - 10)
                If Users_ACC_T_Currency = "" Then
                    lines = lines.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                Else
                    lines = lines.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                End If
                lines = lines & Format(Val(Debit.Text), "0.00").PadLeft(8)
                Pole.Write(lines)

            Else ' ArabPos

                Dim lines As String = ""
                Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText)))) ' Start Line Char
                Pole.Write(Convert.ToString(ChrW(Users_ACC_T_MaxChar))) ' Max Char  
                Dim TT() As String = Split(Users_ACC_T_AmountDueText, ",")
                For I As Integer = 0 To TT.Length - 1
                    If TT(I) <> "" Then lines = lines & ChrW(Val(TT(I)))
                Next

                Pole.Write(Convert.ToString(lines))

                Pole.Write(Format(Val(Debit.Text), "0.00"))

            End If
        End If

        ' When the pole option is on and a second monitor exists, the paid total and the change
        ' text are passed to Second_Screen.
        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
            Second_Screen.Set_Paid((Val(Credit.Text) + Val(Cash.Text)), VChange.Text)
        End If

    End Sub

    Private Sub CmdCashDrawer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCashDrawer.Click
        If Users_ACC_T_NumDoc1 = "Printer" Then
            OpenCashdrawer()
        ElseIf Users_ACC_T_NumDoc1 <> "" Then
            ' Open Cash Draw
            Try
                Using SerialPort As New System.IO.Ports.SerialPort
                SerialPort.PortName = Users_ACC_T_NumDoc1
                SerialPort.Open()
                SerialPort.Write("o")
                SerialPort.Close()
                SerialPort.Dispose()
                End Using
            Catch ex As Exception
            End Try
        End If

        ' Opens the drawer and closes with Yes without altering the entered amounts.
        Ok = True
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()

    End Sub

    Private Sub CmdCash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCash.Click

        ' With permission 86, a cash payment must cover the whole amount; otherwise a warning
        ' shows and the form stays open.
        If Users_EmpChk(86) And Val(Cash.Text) < Val(SolNet.Text) Then
            MsgBox("أدخل المبلغ المطلوب كاملاً", MsgBoxStyle.Exclamation, STitle) : Exit Sub
        End If

        If Users_ACC_T_NumDoc1 = "Printer" Then
            OpenCashdrawer()
        ElseIf Users_ACC_T_NumDoc1 <> "" Then
            ' Open Cash Draw
            Try
                Using SerialPort As New System.IO.Ports.SerialPort
                SerialPort.PortName = Users_ACC_T_NumDoc1
                SerialPort.Open()
                SerialPort.Write("o")
                SerialPort.Close()
                SerialPort.Dispose()
                End Using
            Catch ex As Exception
            End Try
        End If

        Ok = True
        ' Clearing Credit reruns Cash_TextChanged, so Balance then reflects cash alone, and if it
        ' is still short Cash is raised to the full amount. SolNet 50 with Cash 30 and Credit 20
        ' ends as Cash 50 and Credit 0.
        Credit.Text = 0
        If Val(Balance.Text) > 0 Then Cash.Text = SolNet.Text
        Debit.Text = 0
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()

    End Sub

    Private Sub CmdCard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCard.Click

        ' Same permission 86 check as for cash, applied to Credit.
        If Users_EmpChk(86) And Val(Credit.Text) < Val(SolNet.Text) Then
            MsgBox("أدخل المبلغ المطلوب كاملاً", MsgBoxStyle.Exclamation, STitle) : Exit Sub
        End If

        If Users_ACC_T_NumDoc1 = "Printer" Then
            OpenCashdrawer()
        ElseIf Users_ACC_T_NumDoc1 <> "" Then
            ' Open Cash Draw
            Try
                Using SerialPort As New System.IO.Ports.SerialPort
                SerialPort.PortName = Users_ACC_T_NumDoc1
                SerialPort.Open()
                SerialPort.Write("o")
                SerialPort.Close()
                SerialPort.Dispose()
                End Using
            Catch ex As Exception
            End Try
        End If

        Ok = True
        ' A card payment records the full amount as Credit and zero as cash, whatever was keyed.
        Cash.Text = 0
        Credit.Text = SolNet.Text
        Debit.Text = 0
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub CmdAccount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAccount.Click

        Dim SF As New FrmALA1
        tCode = ""
        tName = ""
        FoFo = 1
        Dim R As Integer = SF.ShowDialog(Me)
        ' 1 and 6 are DialogResult.OK and Yes. Code and name are read from columns 1 and 2 of the
        ' picker's current row before it is disposed.
        If R = 1 Or R = 6 Then
            SCode = SF.DG.Item(1, SF.DG.CurrentRow.Index).Value
            SName.Text = SF.DG.Item(2, SF.DG.CurrentRow.Index).Value
            ' Customer is only filled when empty, so a later pick changes SCode and SName but not
            ' Customer.
            If Customer = "" Then Customer = SF.DG.Item(2, SF.DG.CurrentRow.Index).Value
            ' Yellow marks that an account has been chosen.
            CmdAccount.BackColor = Color.Yellow
        End If
        SF.Dispose()
    End Sub

End Class
