''' <summary>
''' Edits the server part of the settings row ConnectionToServer in DataBase.Mdb: where the server
''' is (this computer, a server at an IP address, or an SQL Express server at an IP address), the
''' login and the server name. SType and Lang are left alone. The server connection string is
''' rebuilt from the saved row.
''' </summary>
Public Class FrmServer

    Private Sub FrmServer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        Cmd.CommandText = "SELECT * FROM ConnectionToServer"
        Cmd.Connection = Cn
        DR = Cmd.ExecuteReader
        If DR.Read Then
            If CBool(DR("OnLocalComputer")) Then
                Option1.Checked = True
            ElseIf CBool(DR("OnComputerServer")) Then
                Option2.Checked = True
            Else
                Option3.Checked = True
            End If
            ServerIPAddress.Text = DR("ServerIPAddress").ToString
            UserName.Text = DR("UserName").ToString
            UserPassword.Text = DR("UserPassword").ToString
            ServerName.Text = DR("ServerName").ToString
        End If
        DR.Close()
        CLose_DataBaseAccess(Cn)
    End Sub

    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        Cmd.Connection = Cn
        Cmd.Parameters.Clear()
        ' The table holds one row, so no WHERE clause is needed.
        Cmd.CommandText = "UPDATE ConnectionToServer SET [OnLocalComputer] = ?, [OnComputerServer] = ?, [ServerIPAddress] = ?, [UserName] = ?, [UserPassword] = ?, [ServerName] = ?"
        Cmd.Parameters.AddWithValue("?", Option1.Checked)
        Cmd.Parameters.AddWithValue("?", Option2.Checked)
        Cmd.Parameters.AddWithValue("?", ServerIPAddress.Text)
        Cmd.Parameters.AddWithValue("?", UserName.Text)
        Cmd.Parameters.AddWithValue("?", UserPassword.Text)
        Cmd.Parameters.AddWithValue("?", ServerName.Text)
        Cmd.ExecuteNonQuery()
        Cmd.Parameters.Clear()
        CLose_DataBaseAccess(Cn)

        Read_SrvrConnectionString()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

End Class
