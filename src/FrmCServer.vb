''' <summary>
''' Edits the settings row ConnectionImport in DataBase.Mdb: the other database that Import
''' (FrmImpA2/FrmImpE2) reads from and Export (FrmExpA1/FrmExpE1) writes to. SType is its engine
''' (0 SQL Server, 1 Access, 2 MySQL) and ServerName its database name, or the file for Access.
''' The callers read the row again through their Check_Connection when this returns OK.
''' </summary>
Public Class FrmCServer
    ''' <summary>
    ''' Whether ConnectionImport had a row at load; CmdOk_Click uses it to choose between UPDATE and
    ''' INSERT.
    ''' </summary>
    Dim Ext As Boolean

    Private Sub FrmCServer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        Cmd.CommandText = "SELECT * FROM ConnectionImport"
        Cmd.Connection = Cn
        DR = Cmd.ExecuteReader
        Ext = DR.Read
        If Ext Then
            ' SType 0 selects Option4, 1 selects Option5, and any other value selects Option6.
            If DR("SType") = 0 Then
                Option4.Checked = True
            ElseIf DR("SType") = 1 Then
                Option5.Checked = True
            Else
                Option6.Checked = True
            End If
            ' OnLocalComputer wins over OnComputerServer; when both are false, Option3 is chosen.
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
        Else
            ' With no stored row, the form starts on Option6 (MySQL) and Option1 (local computer).
            Option6.Checked = True
            Option1.Checked = True
        End If
        ' The reader is closed before its connection, since the connection cannot be closed
        ' cleanly while a reader is still open on it.
        DR.Close()
        CLose_DataBaseAccess(Cn)
    End Sub

    Private Sub CmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBrowse.Click
        FrmMain.OpenFileDialog1.Filter = "Microsoft Office Access Files (*.MDB) | *.MDB|Database Access Files (*.DAT) | *.DAT"
        FrmMain.OpenFileDialog1.FileName = ""
        FrmMain.OpenFileDialog1.Title = LMessage(5)
        FrmMain.OpenFileDialog1.InitialDirectory = ""
        FrmMain.OpenFileDialog1.ValidateNames = False
        FrmMain.OpenFileDialog1.ShowDialog()
        ' FileName is reset to "" above, so a cancelled dialog leaves SafeFileName empty and
        ' nothing changes. A chosen file is stored as its full path in upper case and switches the
        ' engine to Access.
        If FrmMain.OpenFileDialog1.SafeFileName <> "" Then
            ServerName.Text = UCase(FrmMain.OpenFileDialog1.FileName)
            Option5.Checked = True
        End If
    End Sub

    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        Dim SType As Integer
        If Option4.Checked Then
            SType = 0
        ElseIf Option5.Checked Then
            SType = 1
        Else
            ' Option6 and any state with neither Option4 nor Option5 checked are both stored as 2.
            SType = 2
        End If

        PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        Cmd.Connection = Cn
        Cmd.Parameters.Clear()
        ' The table holds one row: it is updated, or written the first time.
        If Ext Then
            Cmd.CommandText = "UPDATE ConnectionImport SET [SType] = ?, [OnLocalComputer] = ?, [OnComputerServer] = ?, [ServerIPAddress] = ?, [UserName] = ?, [UserPassword] = ?, [ServerName] = ?"
        Else
            Cmd.CommandText = "INSERT INTO ConnectionImport ([SType], [OnLocalComputer], [OnComputerServer], [ServerIPAddress], [UserName], [UserPassword], [ServerName]) VALUES (?, ?, ?, ?, ?, ?, ?)"
        End If
        ' The "?" placeholders are positional, so these values must stay in the column order
        ' shared by both statements.
        Cmd.Parameters.AddWithValue("?", SType)
        Cmd.Parameters.AddWithValue("?", Option1.Checked)
        ' Option3 is not stored itself; it is read back as both flags being false.
        Cmd.Parameters.AddWithValue("?", Option2.Checked)
        Cmd.Parameters.AddWithValue("?", ServerIPAddress.Text)
        Cmd.Parameters.AddWithValue("?", UserName.Text)
        Cmd.Parameters.AddWithValue("?", UserPassword.Text)
        Cmd.Parameters.AddWithValue("?", ServerName.Text)
        Cmd.ExecuteNonQuery()
        Cmd.Parameters.Clear()
        CLose_DataBaseAccess(Cn)

        ' Only this path returns OK; CmdCancel_Click closes without setting it, so callers skip
        ' re-reading the row.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

End Class
