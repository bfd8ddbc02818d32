Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

''' <summary>
''' Lists the databases on the server of SrvrConnectionString for the engine in DatabaseType
''' (SQL Server or MySQL). On OK the caller reads the chosen name from List1.Text.
''' </summary>
Public Class FrmLServer

    ''' <summary>
    ''' Only DatabaseType 0 (SQL Server) and 2 (MySQL) are listed; any other value leaves the list
    ''' empty.
    ''' </summary>
    Private Sub FrmLServer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        List1.Items.Clear()
        Try
            If DatabaseType = 0 Then
                Dim Con As New SqlConnection(SrvrConnectionString)
                Con.Open()
                ' Database ids 1 to 4 are the system databases.
                GSQLCmd = New SqlCommand("SELECT [name] FROM sys.databases Where [database_id] > 4 Order By [name]", Con)
                GDR = GSQLCmd.ExecuteReader
                Do While GDR.Read
                    List1.Items.Add(GDR("name").ToString)
                Loop
                GDR.Close()
                Con.Close()
            ElseIf DatabaseType = 2 Then
                Dim Con As New MySqlConnection(SrvrConnectionString)
                Con.Open()
                ' Leaves out the MySQL built-in schemas by name and sorts like the SQL Server
                ' branch.
                MySQLCmd = New MySqlCommand("SELECT SCHEMA_NAME FROM information_schema.SCHEMATA Where SCHEMA_NAME Not In ('information_schema', 'mysql', 'performance_schema', 'sys') Order By SCHEMA_NAME", Con)
                MyDR = MySQLCmd.ExecuteReader
                Do While MyDR.Read
                    List1.Items.Add(MyDR("SCHEMA_NAME").ToString)
                Loop
                MyDR.Close()
                Con.Close()
            End If
        Catch ex As Exception
            ' An error is only shown; the form still opens with any names read before it.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, STitle)
        End Try
        ' Preselecting the first name lets OK work at once; with an empty list OK does nothing.
        If List1.Items.Count > 0 Then List1.SelectedIndex = 0
    End Sub

    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        ' So the caller sees DialogResult.OK only with a name in List1.Text.
        If List1.SelectedIndex < 0 Then Exit Sub
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub List1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.DoubleClick
        ' Double-click goes through CmdOk and so through the same selection check.
        CmdOk.PerformClick()
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        ' Closing a modal dialog without setting DialogResult returns Cancel to the caller.
        Me.Close()
    End Sub

End Class
