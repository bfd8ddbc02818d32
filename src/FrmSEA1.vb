''' <summary>
''' Shows a sale amount taken from tColor on an optional serial pole display and lets the user enter
''' a paid amount in SolD, which is capped at SolNet. The form then closes with a dialog result that
''' tells the caller how it ended. Load copies tColor into SolNet and opens the Pole port through
''' Open_Pole, and FormClosing releases that port through Close_Pole. The print button and the
''' Return key close with OK, and the cash drawer button closes with Yes. Each of these three first
''' runs the same paid-amount check and cash-drawer pulse.
''' </summary>
Public Class FrmSEA1
    ''' <summary>
    ''' Set to False on load and to True only by the cash drawer button. Exit and Escape turn it
    ''' into Yes rather than Cancel.
    ''' </summary>
    Private Ok As Boolean
    ''' <summary>
    ''' Configured and opened in Open_Pole, then closed and disposed when the form closes.
    ''' </summary>
    Dim Pole As New System.IO.Ports.SerialPort

#Region " Pole Display Operations "
    Private Sub Open_Pole()
        ' Any failure, such as a wrong or busy port name, continues at the next statement. The
        ' form still loads, and the later writes fail silently.
        On Error Resume Next
        If (Users_ACC_T_Pole = 1) And (Users_ACC_T_ComPort <> "") Then   ' check if pole display present or not
            Pole.PortName = Users_ACC_T_ComPort
            ' Val turns the stored text into a number, so non-numeric text gives a baud rate of 0.
            Pole.BaudRate = Val(Users_ACC_T_BaudRate)
            Pole.Parity = IO.Ports.Parity.None
            Pole.DataBits = 8
            Pole.StopBits = IO.Ports.StopBits.One
            If Pole.IsOpen = False Then
                Pole.Open()
            End If

            ' Screen type 0 sends two fixed-width text lines. Any other value sends raw character
            ' codes followed by the bare amount.
            If Users_ACC_T_ScreenType = 0 Then

                'POS
                Dim s As String = ""
                ' With MaxChar 20, the label is cut and left-padded to 10 characters and followed
                ' by two characters of spacing or currency. The amount is padded to 8, so the line
                ' totals 20 when the currency is one character.
                s = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
                If Users_ACC_T_Currency = "" Then
                    s = s.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                Else
                    s = s.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                End If
                ' A tColor of "12.5" is formatted as "12.50" and padded to "   12.50".
                s = s & Format(Val(tColor), "0.00").PadLeft(8)
                Pole.Write(s)
                s = Mid(Users_ACC_T_AmountDueText, 1, Users_ACC_T_MaxChar - 10)
                If Users_ACC_T_Currency = "" Then
                    s = s.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                Else
                    s = s.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                End If
                s = s & Format(Val(tColor), "0.00").PadLeft(8)
                Pole.Write(s)
            Else

                'POA
                Dim s As String = ""
                ' Here the welcome text is read as a number and sent as one character with that
                ' code. MaxChar is also sent as a character code.
                Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
                Pole.Write(Convert.ToString(ChrW(Users_ACC_T_MaxChar)))

                ' The amount-due text holds comma-separated codes, so "27,64" sends two
                ' characters. Empty entries from doubled commas are skipped.
                Dim ss() As String = Split(Users_ACC_T_AmountDueText, ",")
                For i As Integer = 0 To ss.Length - 1
                    If ss(i) <> "" Then
                        s = s & ChrW(Val(ss(i)))
                    End If
                Next
                Pole.Write(Convert.ToString(s))
                Pole.Write(Format(Val(tColor), "0.00"))
            End If


        End If

        'send to second screen
        If (Users_ACC_T_Pole = 1) And (Screen.AllScreens.Length > 1) Then
            ' This runs even if the serial port failed. It needs only the Pole flag and more than
            ' one monitor.
            Second_Screen.Set_Paid(tColor, "")
        End If

    End Sub

    Private Sub Close_Pole()
        On Error Resume Next
        ' Errors are ignored here, so a port that never opened does not stop the form from
        ' closing.
        Pole.Close()                                                      ' Close com port
        Pole.Dispose()
    End Sub


#End Region

    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        ' When Users_EmpChk(86) is True, a paid amount below the net amount blocks closing. Empty
        ' text counts as 0.
        If Users_EmpChk(86) = True And Val(SolD.Text) < Val(SolNet.Text) Then
            MsgBox("أدخل المبلغ المطلوب كاملاً", MsgBoxStyle.Exclamation, STitle)
            Exit Sub
        End If
        If Users_ACC_T_NumDoc1 = "Printer" Then
            Call OpenCashdrawer()
        ElseIf Users_ACC_T_NumDoc1 <> "" Then
            Try
                ' Only the port name is set, so all other port settings keep their defaults. Any
                ' exception is swallowed, and the form still closes.
                Using sp As New System.IO.Ports.SerialPort
                sp.PortName = Users_ACC_T_NumDoc1
                sp.Open()
                Call sp.Write("o")
                sp.Close()
                sp.Dispose()
                End Using
            Catch ex As Exception
            End Try
        End If
        ' An empty or zero paid amount is treated as paid in full.
        If Val(SolD.Text) = 0 Then
            SolD.Text = SolNet.Text
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        If Ok = True Then
            Me.DialogResult = Windows.Forms.DialogResult.Yes
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
        Me.Close()
    End Sub

    Private Sub FrmSEA1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            If Ok = True Then
                Me.DialogResult = Windows.Forms.DialogResult.Yes
            Else
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            End If
            Me.Close()
        ElseIf e.KeyCode = Keys.Return Then
            ' Return repeats the print button's steps exactly.
            If Users_EmpChk(86) = True And Val(SolD.Text) < Val(SolNet.Text) Then
                MsgBox("أدخل المبلغ المطلوب كاملاً", MsgBoxStyle.Exclamation, STitle)
                Exit Sub
            End If
            If Users_ACC_T_NumDoc1 = "Printer" Then
                Call OpenCashdrawer()
            ElseIf Users_ACC_T_NumDoc1 <> "" Then
                Try
                    Using sp As New System.IO.Ports.SerialPort
                    sp.PortName = Users_ACC_T_NumDoc1
                    sp.Open()
                    Call sp.Write("o")
                    sp.Close()
                    sp.Dispose()
                    End Using
                Catch ex As Exception
                End Try
            End If
            If Val(SolD.Text) = 0 Then
                SolD.Text = SolNet.Text
            End If
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub


    Private Sub FrmSEA1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Users_EmpChk(92) decides whether the drawer button can be used.
        CmdCashDrawer.Enabled = Users_EmpChk(92)
        Ok = False
        ' Open_Pole reads tColor directly, so it can run before SolNet is filled.
        Open_Pole()
        SolNet.Text = tColor
        CPrint.Text = Users_ACC_T_Amount2
    End Sub

    Private Sub FrmSEA1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Close_Pole()
    End Sub

    Private Sub CmdCashDrawer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCashDrawer.Click
        If Users_EmpChk(86) = True And Val(SolD.Text) < Val(SolNet.Text) Then
            MsgBox("أدخل المبلغ المطلوب كاملاً", MsgBoxStyle.Exclamation, STitle)
            Exit Sub
        End If
        If Users_ACC_T_NumDoc1 = "Printer" Then
            Call OpenCashdrawer()
        ElseIf Users_ACC_T_NumDoc1 <> "" Then
            Try
                Using sp As New System.IO.Ports.SerialPort
                sp.PortName = Users_ACC_T_NumDoc1
                sp.Open()
                Call sp.Write("o")
                sp.Close()
                sp.Dispose()
                End Using
            Catch ex As Exception
            End Try
        End If
        ' Lets the caller tell this exit apart from OK and Cancel.
        Ok = True
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub SolD_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolD.TextChanged
        ' With a net amount of 50, typing 60 replaces the text with 50. That change fires this
        ' handler again, which then finds the values equal and stops.
        If Val(SolD.Text) > Val(SolNet.Text) Then
            SolD.Text = SolNet.Text
        End If
    End Sub
End Class
