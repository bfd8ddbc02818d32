Imports System.Data.SqlClient
Imports ADODB
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

#Region "Read Menu Click Event"

    ''' <summary>
    ''' Any xLang other than 0 opens the FrmIAE24 variant. When Users_Check(10) is true the screen
    ''' opens modeless and the main window stays usable; otherwise it is modal and blocks until
    ''' closed.
    ''' </summary>
    Private Sub MenuS24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuS24.Click
        If xLang = 0 Then
            Dim FrmNew As New FrmIAA24
            If Users_Check(10) Then
                ' The four shared values are cleared before Show or ShowDialog, so when the form
                ' loads it finds them empty rather than holding values left by an earlier screen.
                tGroup = ""
                tColor = ""
                tMensure = ""
                tCode = ""
                FrmNew.Show(Me)
            Else
                tGroup = ""
                tColor = ""
                tMensure = ""
                tCode = ""
                FrmNew.ShowDialog(Me)
            End If
        Else
            Dim FrmNew As New FrmIAE24
            If Users_Check(10) Then
                tGroup = ""
                tColor = ""
                tMensure = ""
                tCode = ""
                FrmNew.Show(Me)
            Else
                tGroup = ""
                tColor = ""
                tMensure = ""
                tCode = ""
                FrmNew.ShowDialog(Me)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only tGroup is cleared before this screen opens.
    ''' </summary>
    Private Sub MenuS25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuS25.Click
        If xLang = 0 Then
            Dim FrmNew As New FrmIAA25
            If Users_Check(10) Then
                tGroup = ""
                FrmNew.Show(Me)
            Else
                tGroup = ""
                FrmNew.ShowDialog(Me)
            End If
        Else
            Dim FrmNew As New FrmIAE25
            If Users_Check(10) Then
                tGroup = ""
                FrmNew.Show(Me)
            Else
                tGroup = ""
                FrmNew.ShowDialog(Me)
            End If
        End If
    End Sub
    Private Sub MenuS27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuS27.Click
        If xLang = 0 Then
            Dim FrmNew As New FrmIAA27
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        Else
            Dim FrmNew As New FrmIAE27
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        End If
    End Sub
    Private Sub MenuS28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuS28.Click
        If xLang = 0 Then
            Dim FrmNew As New FrmIAA28
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        Else
            Dim FrmNew As New FrmIAE28
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        End If
    End Sub
    Private Sub MenuS31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolS31.Click, MenuS31.Click
        If xLang = 0 Then
            Dim FrmNew As New FrmIAA31
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        Else
            Dim FrmNew As New FrmIAE31
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        End If
    End Sub
    Private Sub MenuS32_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolS32.Click, MenuS32.Click
        If xLang = 0 Then
            Dim FrmNew As New FrmIAA32
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        Else
            Dim FrmNew As New FrmIAE32
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        End If
    End Sub
    Private Sub MenuS33_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolS33.Click, MenuS33.Click
        If xLang = 0 Then
            Dim FrmNew As New FrmIAA33
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        Else
            Dim FrmNew As New FrmIAE33
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        End If
    End Sub
    Private Sub MenuS34_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuS34.Click
        If xLang = 0 Then
            Dim FrmNew As New FrmIAA34
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        Else
            Dim FrmNew As New FrmIAE34
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        End If
    End Sub

    Private Sub MenuS4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuS4.Click
        If xLang = 0 Then
            Dim FrmNew As New FrmIAA4
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        Else
            Dim FrmNew As New FrmIAE4
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        End If
    End Sub
    Private Sub MenuZ1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuZ1.Click
        ' Shell's default style starts the calculator minimized with focus, and the call returns
        ' without waiting for it to exit.
        Shell("Calc.exe")
    End Sub
    Private Sub MenuZ2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuZ2.Click
        If xLang = 0 Then FrmStrA.ShowDialog(Me) Else FrmStrE.ShowDialog(Me)
    End Sub
    Private Sub MenuZ3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuZ3.Click
        FrmAbout.ShowDialog(Me)
    End Sub
    Private Sub MenuZ4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuZ4.Click
        If xLang = 0 Then
            Dim FrmNew As New FrmZAA4
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        Else
            Dim FrmNew As New FrmZAE4
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        End If
    End Sub
    Private Sub MenuZZ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuZZ.Click
        ' "Printer" sends the drawer through OpenCashdrawer. Any other non-empty value is used as
        ' a serial port name. When the value is empty, the click does nothing.
        If Users_ACC_T_NumDoc1 = "Printer" Then
            OpenCashdrawer()
        ElseIf Users_ACC_T_NumDoc1 <> "" Then
            Try
                ' Only the port name is set, so the port opens with SerialPort defaults: 9600
                ' baud, 8 data bits, no parity, one stop bit.
                Dim CasDra As New IO.Ports.SerialPort
                CasDra.PortName = Users_ACC_T_NumDoc1
                CasDra.Open()
                CasDra.Write("o")
                CasDra.Close()
                CasDra.Dispose()
            Catch ex As Exception
            End Try
        End If

    End Sub

#End Region

    Private Sub Panel1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseDoubleClick, Label1.MouseDoubleClick
        ' Does nothing while DataName is empty.
        If DataName = "" Then Exit Sub
        If xLang = 0 Then
            Dim FrmNew As New FrmPanelA
            FrmNew.ShowDialog(Me)
            ' ShowDialog blocks, so Panel_Open becomes True only after the panel dialog has
            ' closed. Nothing here resets it.
            Panel_Open = True
        Else
            Dim FrmNew As New FrmPanelE
            FrmNew.ShowDialog(Me)
            Panel_Open = True
        End If
    End Sub
    Private Sub Panel1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.MouseEnter
        ' Timer2 is paused while the pointer is over the panel or its label and restarted when the
        ' pointer leaves.
        Timer2.Stop()
    End Sub
    Private Sub Panel1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.MouseLeave
        Timer2.Start()
    End Sub
    Private Sub Label1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label1.MouseEnter
        Timer2.Stop()
    End Sub
    Private Sub Label1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label1.MouseLeave
        Timer2.Start()
    End Sub
    Private Sub xLangMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xLangMenu.Click
        PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        If xLang = 0 Then
            ' The stored value is flipped against the current xLang and applied to every row of
            ' the table. Any xLang other than 0 writes 0, so it only swings between 0 and 1.
            Cmd.CommandText = "Update [ConnectionToServer] Set [Lang] = 1"
        Else
            Cmd.CommandText = "Update [ConnectionToServer] Set [Lang] = 0"
        End If
        Cmd.Connection = Cn
        Cmd.ExecuteNonQuery()
        Cn.Close()
        View_By_Lang()
        Read_Tools()
        ' With a data name set, the title reads like "Title < admin > - Shop".
        If DataName = "" Then
            Text = LMessage(0)
        Else
            Text = LMessage(0) & " < " & Users_UserName & " > - " & NameData
        End If
    End Sub
    Private Sub ToolStrip1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ToolStrip1.MouseDoubleClick
        If xLang = 0 Then
            FrmFixed1.ShowDialog()
        Else
            FrmFixed2.ShowDialog()
        End If
        ' Runs only after the modal dialog closes.
        Read_Tools()
    End Sub

End Class
