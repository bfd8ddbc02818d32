''' <summary>
''' About box (Services > About Program): the program's title as the main window shows it
''' (LMessage(0)) and the version of this build.
''' </summary>
Public Class FrmAbout

    Private Sub FrmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.Text = LMessage(0)
        If xLang = 0 Then
            Me.RightToLeft = Windows.Forms.RightToLeft.Yes
            Me.Text = "حول البرنامج"
            Label2.Text = "الإصدار : " & My.Application.Info.Version.ToString
            CmdOk.Text = "موافق"
        Else
            Me.RightToLeft = Windows.Forms.RightToLeft.No
            Me.Text = "About Program ..."
            Label2.Text = "Version : " & My.Application.Info.Version.ToString
            CmdOk.Text = "OK"
        End If
    End Sub
End Class
