' Payment dialog: it shows the amount in tColor as SolNet, lets the user enter SolD, and hands the
' outcome back to the caller through DialogResult. Load sends the amount to a serial pole display
' through Pole and, when more than one screen exists, to Second_Screen. FormClosing closes and
' disposes Pole on every exit path. Print, Enter and the cash-drawer button share one check and
' one drawer-trigger sequence, then close with OK, OK and Yes respectively. Escape and Exit return
' Yes only when Ok is True, otherwise Cancel.
Imports System.IO.Ports


Public Class FrmSEE1
    Private Ok As Boolean
    ''' <summary>
    ''' One port per form instance: it is opened in Open_Pole during Load and released in Close_Pole
    ''' during FormClosing.
    ''' </summary>
    Private Pole As New SerialPort

    Private Sub Open_Pole()

        ' Any failing step, such as a bad port name or a port already in use, is skipped, so the
        ' Second_Screen update below still runs.
        On Error Resume Next
        If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
            Pole.PortName = Users_ACC_T_ComPort
            Pole.BaudRate = Val(Users_ACC_T_BaudRate)
            Pole.Parity = IO.Ports.Parity.None
            Pole.DataBits = 8
            Pole.StopBits = IO.Ports.StopBits.One
            If Pole.IsOpen = False Then
                Pole.Open()
            End If
            ' Each line is built as a label cut and left-padded to MaxChar-10, then a separator,
            ' then the amount padded to 8. With MaxChar 20 and no currency this gives 10+2+8 = 20
            ' characters.
            If Users_ACC_T_ScreenType = 0 Then
                Dim T As String = ""
                T = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
                If Users_ACC_T_Currency = "" Then
                    T = T.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                Else
                    T = T.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                End If
                ' Val("12.5") formatted as "0.00" gives "12.50", padded to "   12.50".
                T = T & Format(Val(tColor), "0.00").PadLeft(8)
                Pole.Write(T)
                T = Mid(Users_ACC_T_AmountDueText, 1, Users_ACC_T_MaxChar - 10)
                If Users_ACC_T_Currency = "" Then
                    T = T.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                Else
                    T = T.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                End If
                T = T & Format(Val(tColor), "0.00").PadLeft(8)
                Pole.Write(T)
            Else
                Dim T As String = ""
                ' Each of these settings is sent as a single character whose code is its numeric
                ' value.
                Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
                Pole.Write(Convert.ToString(ChrW((Users_ACC_T_MaxChar))))
                ' AmountDueText is read as a comma-separated list of character codes. Empty
                ' entries are skipped, so "1,,2" yields two characters.
                Dim Str() As String = Split(Users_ACC_T_AmountDueText, ",")
                For I = 0 To Str.Length - 1
                    If Str(I) <> "" Then
                        T = T & ChrW(Val(Str(I)))
                    End If
                Next I
                Pole.Write(Convert.ToString(T))

                Pole.Write(Format(Val(tColor), "0.00"))
            End If
        End If

        ' This check does not depend on the COM port, so the second screen is updated even when no
        ' pole port is set.
        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
            Second_Screen.Set_Paid(tColor, "")
        End If

    End Sub

    Private Sub Close_Pole()
        On Error Resume Next
        Pole.Close()
        Pole.Dispose()
    End Sub

    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        ' When Users_EmpChk(86) is set, SolD must be at least SolNet. The comparison uses Val, so
        ' non-numeric text counts as 0.
        If Users_EmpChk(86) = True And Val(SolD.Text) < Val(SolNet.Text) Then
            MsgBox("Please enter total required Value ", MsgBoxStyle.Exclamation, STitle)
            Exit Sub
        End If
        If Users_ACC_T_NumDoc1 = "Printer" Then
            OpenCashdrawer()
        ElseIf Users_ACC_T_NumDoc1 <> "" Then
            Try
                Using Sp As New SerialPort
                Sp.PortName = Users_ACC_T_NumDoc1
                Sp.Open()
                Sp.Write("o")
                Sp.Close()
                Sp.Dispose()
                End Using
            Catch ex As Exception

            End Try
        End If
        ' An empty or zero SolD defaults to the full amount before the caller reads it.
        If Val(SolD.Text) = 0 Then SolD.Text = SolNet.Text
        DialogResult = Windows.Forms.DialogResult.OK
        Close()

    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        If Ok = True Then
            DialogResult = Windows.Forms.DialogResult.Yes
        Else
            DialogResult = Windows.Forms.DialogResult.Cancel
        End If
        Close()
    End Sub

    Private Sub FrmSEE1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            If Ok = True Then
                DialogResult = Windows.Forms.DialogResult.Yes
            Else
                DialogResult = Windows.Forms.DialogResult.Cancel
            End If
            Close()
        ElseIf e.KeyCode = Keys.Enter Then
            If Users_EmpChk(86) = True And Val(SolD.Text) < Val(SolNet.Text) Then
                MsgBox("Please enter total required Value ", MsgBoxStyle.Exclamation, STitle)
                Exit Sub
            End If
            If Users_ACC_T_NumDoc1 = "Printer" Then
                OpenCashdrawer()
            ElseIf Users_ACC_T_NumDoc1 <> "" Then
                Try
                    Using Sp As New SerialPort
                    Sp.PortName = Users_ACC_T_NumDoc1
                    Sp.Open()
                    Sp.Write("o")
                    Sp.Close()
                    Sp.Dispose()
                    End Using
                Catch ex As Exception

                End Try
            End If
            If Val(SolD.Text) = 0 Then SolD.Text = SolNet.Text
            DialogResult = Windows.Forms.DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub FrmSEE1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CmdCashDrawer.Enabled = Users_EmpChk(92)
        Ok = False
        ' This reads tColor directly, so it does not depend on SolNet being filled first.
        Open_Pole()
        SolNet.Text = tColor
        CPrint.Text = Users_ACC_T_Amount2
    End Sub

    Private Sub FrmSEE1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Close_Pole()
    End Sub

    Private Sub CmdCashDrawer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCashDrawer.Click
        If Users_EmpChk(86) = True And Val(SolD.Text) < Val(SolNet.Text) Then
            MsgBox("Please enter total required Value ", MsgBoxStyle.Exclamation, STitle)
            Exit Sub
        End If
        If Users_ACC_T_NumDoc1 = "Printer" Then
            OpenCashdrawer()
        ElseIf Users_ACC_T_NumDoc1 <> "" Then
            Try
                Using Sp As New SerialPort
                Sp.PortName = Users_ACC_T_NumDoc1
                Sp.Open()
                Sp.Write("o")
                Sp.Close()
                Sp.Dispose()
                End Using
            Catch ex As Exception

            End Try
        End If
        ' Ok is set only here, immediately before this handler closes the form itself.
        Ok = True
        DialogResult = Windows.Forms.DialogResult.Yes
        Close()
    End Sub

    Private Sub SolD_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolD.TextChanged
        ' This clamps SolD to SolNet. The assignment fires TextChanged again, but the values are
        ' then equal, so it stops.
        If Val(SolD.Text) > Val(SolNet.Text) Then SolD.Text = SolNet.Text
    End Sub
End Class
