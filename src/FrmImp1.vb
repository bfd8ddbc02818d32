' Gives the user a Backup and a Restore button for the current database. Both handlers borrow the
' file dialogs owned by FrmMain and set their filter from DatabaseType. They then hand the chosen
' path to Database_BackUp or Database_Restore, showing a busy cursor and status text while the
' call runs. A restore with DatabaseType 0 ends the whole application; otherwise the form just
' closes.
Imports System.Data.Odbc
Imports System.IO
Public Class FrmImp1

    Private Sub FrmImp1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs on load, so it has finished before either button can be clicked.
        Call Read_SrvrConnectionString()
        Label1.Text = "Select Backup or Restore Button ..."
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

    Private Sub CmdBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBackup.Click
        Dim IndexSQLServer As Boolean = False
        ' The dialog belongs to FrmMain and is reused, so clearing FileName keeps it from
        ' proposing the previously chosen file.
        FrmMain.SaveFileDialog1.FileName = ""
        ' A DatabaseType other than 0, 1 or 2 leaves whatever filter the shared dialog last had.
        If DatabaseType = 0 Then
            FrmMain.SaveFileDialog1.Filter = "SQL Server Database Backup Files (*.BAK) | *.BAK"
        ElseIf DatabaseType = 1 Then
            FrmMain.SaveFileDialog1.Filter = "Database Access Backup Files (*.BAK) | *.BAK"
        ElseIf DatabaseType = 2 Then
            FrmMain.SaveFileDialog1.Filter = "MySQL Server Database Backup Files (*.BAK) | *.BAK"
        End If
        If FrmMain.SaveFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Me.Cursor = Cursors.WaitCursor
            ' Any existing file at the chosen path is removed before Database_BackUp runs.
            If File.Exists(FrmMain.SaveFileDialog1.FileName) Then File.Delete(FrmMain.SaveFileDialog1.FileName)
            Label1.Text = "Database Backup ..."
            ' Repaints the status label now, because the following call blocks the UI thread until
            ' it returns.
            Me.Update()
            Database_BackUp(FrmMain.SaveFileDialog1.FileName)
            Me.Cursor = Cursors.Default
            Label1.Text = "Select Backup or Restore Button ..."
            If Not IndexSQLServer Then
                MessageBox.Show(LMessage(9), STitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
            End If
        End If
    End Sub

    Private Sub CmdRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRestore.Click
        Dim IndexSQLServer As Boolean = False
        FrmMain.OpenFileDialog1.FileName = ""
        If DatabaseType = 0 Then
            FrmMain.OpenFileDialog1.Filter = "SQL Server Database Backup Files (*.BAK) | *.BAK"
        ElseIf DatabaseType = 1 Then
            FrmMain.OpenFileDialog1.Filter = "Database Access Backup Files (*.BAK) | *.BAK"
        ElseIf DatabaseType = 2 Then
            FrmMain.OpenFileDialog1.Filter = "MySQL Server Database Backup Files (*.BAK) | *.BAK"
        End If
        If FrmMain.OpenFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Me.Cursor = Cursors.WaitCursor
            Label1.Text = "Database Restore ..."
            Me.Update()
            ' The chosen file is only read as the source, so nothing is deleted first.
            Database_Restore(FrmMain.OpenFileDialog1.FileName)
            Me.Cursor = Cursors.Default
            Label1.Text = "Select Backup or Restore Button ..."
            If Not IndexSQLServer Then MessageBox.Show(LMessage(10), STitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' For DatabaseType 0, all three connections are closed and End stops the program at
            ' once; types 1 and 2 only close this form.
            If Not IndexSQLServer And DatabaseType = 0 Then
                MessageBox.Show(LMessage(11), STitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                GSQLConnection.Close()
                AccessConnection.Close()
                MySQLConnection.Close()
                End
            ElseIf Not IndexSQLServer And DatabaseType <> 0 Then
                Me.Close()
            End If
        End If
    End Sub

End Class
