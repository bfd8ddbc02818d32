Imports System.Reflection
Imports MySql.Data.MySqlClient
Imports POS

''' <summary>
''' What the company-database tests need beyond Company and Ui: the Open list's double-click,
''' the program's InputBox, the rows of DataBase.Mdb's Files table, and dropping a database made
''' through the New Database form (Company drops only the ones it made).
''' </summary>
Friend Module CompanyUi

    ''' <summary>Double-clicks cell (col, row) of a grid, as the Open list's rename and default do.</summary>
    Public Sub DoubleClickCell(ByVal DG As DataGridView, ByVal col As Integer, ByVal row As Integer)
        DG.CurrentCell = DG.Item(col, row)
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(DG, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>The grid row whose FileName column (2) holds file, or -1.</summary>
    Public Function RowOf(ByVal DG As DataGridView, ByVal file As String) As Integer
        For I = 0 To DG.RowCount - 1
            If CStr(DG.Item(2, I).Value) = file Then Return I
        Next
        Return -1
    End Function

    ''' <summary>Runs act, typing text into the InputBox it opens and pressing OK.</summary>
    Public Sub AnswerInputBox(ByVal text As String, ByVal act As Action)
        Dim T As New Timer With {.Interval = 50}
        AddHandler T.Tick, Sub()
                               ' The runtime's InputBox is a plain Form with one TextBox.
                               Dim F = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible AndAlso x.GetType() Is GetType(Form))
                               If F Is Nothing Then Return
                               T.Stop()
                               F.Controls.OfType(Of TextBox)().First().Text = text
                               F.DialogResult = DialogResult.OK
                           End Sub
        T.Start()
        Try
            act()
        Finally
            T.Stop()
            T.Dispose()
        End Try
    End Sub

    ''' <summary>The Files rows of DataBase.Mdb whose FileName is file.</summary>
    Public Function FilesRows(ByVal file As String) As DataTable
        Dim T As New DataTable
        Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        Cmd.Connection = Cn
        Cmd.CommandText = "Select * From [Files] Where [FileName] = ?"
        Cmd.Parameters.Clear()
        Cmd.Parameters.AddWithValue("@FileName", file)
        Dim R = Cmd.ExecuteReader()
        T.Load(R)
        R.Close()
        Cmd.Parameters.Clear()
        CLose_DataBaseAccess(Cn)
        Return T
    End Function

    ''' <summary>Drops a database made through the New Database form, with its Files rows.</summary>
    Public Sub DropCompany(ByVal file As String)
        MySQLConnection.Close()
        DataName = ""
        Using Con As New MySqlConnection("Server=127.0.0.1;Port=3306;User Id=pos;Pwd=pos;")
            Con.Open()
            Using C As New MySqlCommand("DROP DATABASE IF EXISTS `" & file & "`", Con)
                C.ExecuteNonQuery()
            End Using
        End Using
        DeleteFilesRows(file)
    End Sub

    ''' <summary>Takes the Files rows of DataBase.Mdb whose FileName is file off the list.</summary>
    Public Sub DeleteFilesRows(ByVal file As String)
        Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        Cmd.Connection = Cn
        Cmd.CommandText = "Delete From [Files] Where [FileName] = ?"
        Cmd.Parameters.Clear()
        Cmd.Parameters.AddWithValue("@FileName", file)
        Cmd.ExecuteNonQuery()
        Cmd.Parameters.Clear()
        CLose_DataBaseAccess(Cn)
    End Sub

    ''' <summary>Puts a field of DataBase.Mdb's settings row back after a test changed it.</summary>
    Public Sub SetSetting(ByVal field As String, ByVal value As Object)
        Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        Cmd.Connection = Cn
        Cmd.CommandText = "UPDATE ConnectionToServer SET [" & field & "] = ?"
        Cmd.Parameters.Clear()
        Cmd.Parameters.AddWithValue("@" & field, value)
        Cmd.ExecuteNonQuery()
        Cmd.Parameters.Clear()
        CLose_DataBaseAccess(Cn)
    End Sub

    ''' <summary>Asks FrmMain to open its default database again, as its first timer tick does.</summary>
    Public Sub SetDefOpen()
        GetType(FrmMain).GetField("Def_Open", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(Company.Main, True)
    End Sub

    Public Function DefOpen() As Boolean
        Return CBool(GetType(FrmMain).GetField("Def_Open", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Company.Main))
    End Function

    ''' <summary>Adds n invoice headers to the company's Stock_F with a plain INSERT.</summary>
    Public Sub AddInvoices(ByVal C As Company, ByVal n As Integer)
        C.Query("INSERT INTO Stock_F (NumB) VALUES " & String.Join(",", Enumerable.Range(1, n).Select(Function(i) "(" & i & ")")))
    End Sub
End Module
