''' <summary>
''' Number pad of the POS screens. The caller puts the current value in Text1 and its sign in
''' Label2 ("-" or ""), clears Label1, and after OK reads back Text1 (the magnitude), Label2 (the
''' sign) and Label1 ("" = an amount, "%" = a percent of the total).
''' </summary>
Public Class FrmCalc
    ' True until the first key: that key replaces the value the caller passed in.
    Private Fresh As Boolean = True

    Private Sub FrmCalc_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The sign travels in Label2, so Text1 keeps only the magnitude of a negative value.
        If Label2.Text = "-" And Text1.Text.StartsWith("-") Then Text1.Text = Mid(Text1.Text, 2)
        If xLang = 0 Then
            Me.Text = "لوحة الأرقام"
            CmdOk.Text = "موافق"
            CmdCancel.Text = "إلغاء"
        Else
            Me.Text = "Number Pad"
            CmdOk.Text = "OK"
            CmdCancel.Text = "Cancel"
        End If
    End Sub

    Private Sub Add_Key(ByVal Key As String)
        If Fresh Then Text1.Text = "" : Fresh = False
        If Key = "." And InStr(Text1.Text, ".") > 0 Then Exit Sub
        Text1.Text = Text1.Text & Key
    End Sub

    Private Sub Cmd0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd0.Click, Cmd1.Click, Cmd2.Click, Cmd3.Click, Cmd4.Click, Cmd5.Click, Cmd6.Click, Cmd7.Click, Cmd8.Click, Cmd9.Click, CmdDot.Click
        Add_Key(sender.Text)
    End Sub

    Private Sub CmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBack.Click
        Fresh = False
        If Text1.Text <> "" Then Text1.Text = Text1.Text.Substring(0, Text1.Text.Length - 1)
    End Sub

    Private Sub CmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdClear.Click
        Fresh = False
        Text1.Text = ""
    End Sub

    Private Sub CmdSign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSign.Click
        If Label2.Text = "-" Then Label2.Text = "" Else Label2.Text = "-"
    End Sub

    Private Sub CmdPercent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPercent.Click
        If Label1.Text = "" Then Label1.Text = "%" Else Label1.Text = ""
    End Sub

    Private Sub FrmCalc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' KeyPreview is True, so typed keys work like the buttons whichever control has the focus.
        Select Case e.KeyChar
            Case "0"c To "9"c, "."c
                Add_Key(e.KeyChar)
            Case "-"c
                CmdSign.PerformClick()
            Case "%"c
                CmdPercent.PerformClick()
            Case ChrW(8)
                CmdBack.PerformClick()
            Case Else
                Exit Sub
        End Select
        e.Handled = True
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Enter means OK even while one of the key buttons has the focus.
        If keyData = Keys.Enter Then
            CmdOk.PerformClick()
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
End Class
