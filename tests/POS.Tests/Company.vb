Imports MySql.Data.MySqlClient
Imports POS

''' <summary>
''' A company database of its own for one test: made through the program's New Database code on
''' the local MariaDB, opened and signed in through FrmMain's Files > Open the way a user does, and
''' dropped with its Files row afterwards. The main window is shown once for the whole run, since
''' closing it ends the process.
''' </summary>
Public Class Company
    Implements IDisposable

    Public Const User As String = "admin"
    Public Const Password As String = "1"
    Public ReadOnly Name As String
    Public ReadOnly File As String

    Public Shared ReadOnly Property Main As FrmMain
        Get
            Dim F = POS.My.MyProject.Forms.FrmMain
            If Not F.Visible Then
                F.Show()
                ' The first tick of the main timer looks for a default database: let it pass.
                Dim DefOpen = GetType(FrmMain).GetField("Def_Open", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                Dim Until = DateTime.Now.AddSeconds(30)
                Do While CBool(DefOpen.GetValue(F)) And DateTime.Now < Until
                    Ui.Pump()
                    Threading.Thread.Sleep(20)
                Loop
            End If
            Return F
        End Get
    End Property

    ''' <summary>Makes the company in language lang (0 Arabic, 1 English) and signs its first user in.</summary>
    Public Sub New(Optional ByVal lang As Integer = 1, Optional ByVal signIn As Boolean = True)
        SetLanguage(lang)
        File = "T" & Guid.NewGuid().ToString("N").Substring(0, 10).ToUpper()
        Name = "Test " & File
        Assert.True(New_Database(Name, File, User, Password), "New_Database failed")
        If signIn Then Open()
    End Sub

    ''' <summary>Sets the language through FrmMain's language switch, as a user does.</summary>
    Public Shared Sub SetLanguage(ByVal lang As Integer)
        Dim M = Main
        If xLang <> lang Then M.xLangMenu.PerformClick() : Ui.Pump()
        Assert.Equal(lang, xLang)
    End Sub

    ''' <summary>Files > Open Database, pick this company, sign in as the first user.</summary>
    Public Sub Open(Optional ByVal pass As String = Password)
        Dim M = Main
        If xLang = 0 Then
            Ui.OnForm(Of FrmOpenA)(Sub(F) OpenPicked(F.DG, F.CmdOk))
            Ui.OnForm(Of FrmPassA)(Sub(F) SignIn(F.UserName, F.PassWord, F.CmdOk, pass))
        Else
            Ui.OnForm(Of FrmOpenE)(Sub(F) OpenPicked(F.DG, F.CmdOk))
            Ui.OnForm(Of FrmPassE)(Sub(F) SignIn(F.UserName, F.PassWord, F.CmdOk, pass))
        End If
        Ui.Run(Sub() M.MenuF2.PerformClick())
        Assert.Equal(File, DataName)
    End Sub

    Private Sub OpenPicked(ByVal DG As DataGridView, ByVal Ok As Button)
        For I = 0 To DG.RowCount - 1
            If CStr(DG.Item(2, I).Value) = File Then
                DG.CurrentCell = DG.Item(1, I)
                Ok.PerformClick()
                Return
            End If
        Next
        Throw New Exception(File & " is not in the Open list")
    End Sub

    Public Shared Sub SignIn(ByVal UserName As Control, ByVal PassWord As TextBox, ByVal Ok As Button, ByVal pass As String)
        UserName.Text = User
        PassWord.Text = pass
        Ok.PerformClick()
    End Sub

    ''' <summary>Runs SQL on this company's database through a connection of the test's own.</summary>
    Public Function Query(ByVal sql As String) As DataTable
        Using Con As New MySqlConnection("Server=127.0.0.1;Port=3306;User Id=pos;Pwd=pos;Database=" & File & ";")
            Con.Open()
            Dim T As New DataTable
            Using A As New MySqlDataAdapter(sql, Con)
                A.Fill(T)
            End Using
            Return T
        End Using
    End Function

    Public Function Scalar(ByVal sql As String) As Object
        Dim T = Query(sql)
        Return If(T.Rows.Count = 0, Nothing, T.Rows(0)(0))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' FrmMain and the customer display it shows on a second monitor stay open for the whole run.
        For Each F In Application.OpenForms.Cast(Of Form)().Where(Function(x) Not TypeOf x Is FrmMain AndAlso Not TypeOf x Is Second_Screen).ToList()
            F.Close()
        Next
        Ui.Dispose_Shown()
        GSQLConnection.Close()
        AccessConnection.Close()
        MySQLConnection.Close()
        DataName = ""
        Using Con As New MySqlConnection("Server=127.0.0.1;Port=3306;User Id=pos;Pwd=pos;")
            Con.Open()
            Using C As New MySqlCommand("DROP DATABASE IF EXISTS `" & File & "`", Con)
                C.ExecuteNonQuery()
            End Using
        End Using
        ' Each company's connection string has its own pool: free the idle connections, so that a
        ' long run does not reach the server's connection limit.
        MySqlConnection.ClearAllPools()
        Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        Cmd.Connection = Cn
        Cmd.CommandText = "Delete From [Files] Where [FileName] = ?"
        Cmd.Parameters.Clear()
        Cmd.Parameters.AddWithValue("@FileName", File)
        Cmd.ExecuteNonQuery()
        Cmd.Parameters.Clear()
        CLose_DataBaseAccess(Cn)
    End Sub
End Class
