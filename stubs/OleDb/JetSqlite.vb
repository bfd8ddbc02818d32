' Stands in for the Jet 4.0 engine under the OleDb, ADODB and JRO stand-ins: an .mdb file is an SQLite file here.
Imports System.Data.SQLite
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Global.System.Data.OleDb

    Friend NotInheritable Class JetSqlite

        Private Sub New()
        End Sub

        ' The file named by Data Source= in a Jet connection string, with "\" turned into "/" so
        ' the native SQLite library finds it, and found as Windows finds it, whatever the case of
        ' the folders and the file that already exist.
        Friend Shared Function FileOf(ByVal connectionString As String) As String
            Dim m As Match = Regex.Match(connectionString, "Data Source\s*=\s*([^;]*)", RegexOptions.IgnoreCase)
            If Not m.Success Then Throw New ArgumentException("The connection string names no Data Source.")
            Return Existing(m.Groups(1).Value.Trim().Trim(""""c).Replace("\", "/"))
        End Function

        Private Shared Function Existing(ByVal path As String) As String
            If IO.File.Exists(path) OrElse IO.Directory.Exists(path) Then Return path
            Dim folder As String = IO.Path.GetDirectoryName(path)
            If String.IsNullOrEmpty(folder) Then Return path
            folder = Existing(folder)
            Dim name As String = IO.Path.GetFileName(path)
            If IO.Directory.Exists(folder) Then
                For Each entry As String In IO.Directory.EnumerateFileSystemEntries(folder)
                    If String.Equals(IO.Path.GetFileName(entry), name, StringComparison.OrdinalIgnoreCase) Then Return entry
                Next
            End If
            Return IO.Path.Combine(folder, name)
        End Function

        ' Opens the file. As with Jet, a file that is not there is an error, not a new database.
        Friend Shared Function Open(ByVal file As String) As SQLiteConnection
            Dim b As New SQLiteConnectionStringBuilder()
            b.DataSource = file
            b.FailIfMissing = True
            Dim cn As New SQLiteConnection(b.ConnectionString)
            cn.Open()
            cn.BindFunction(New SQLiteFunctionAttribute("jet_date", 1, FunctionType.Scalar), New SQLiteInvokeDelegate(AddressOf ToDate), Nothing)
            Dates(cn)
            Return cn
        End Function

        ' As Jet, text written into a Date/Time column is stored as a date: after each insert and
        ' update, TEMP triggers of this connection turn every date column of the row with jet_date.
        Private Shared Sub Dates(ByVal cn As SQLiteConnection)
            Dim t As New DataTable()
            Using c As SQLiteCommand = Command(cn, "SELECT m.name, group_concat('[' || p.name || '] = jet_date([' || p.name || '])', ', ') FROM sqlite_master m, pragma_table_info(m.name) p WHERE m.type = 'table' AND p.type LIKE '%date%' GROUP BY m.name", Nothing), a As New SQLiteDataAdapter(c)
                a.Fill(t)
            End Using
            For Each r As DataRow In t.Rows
                For Each e As String In {"INSERT", "UPDATE"}
                    Using c As SQLiteCommand = Command(cn, "CREATE TEMP TRIGGER IF NOT EXISTS [jet_" & e & "_" & CStr(r(0)) & "] AFTER " & e & " ON main.[" & CStr(r(0)) & "] BEGIN UPDATE [" & CStr(r(0)) & "] SET " & CStr(r(1)) & " WHERE rowid = NEW.rowid; END", Nothing)
                        c.ExecuteNonQuery()
                    End Using
                Next
            Next
        End Sub

        ' Text in the current culture's date form (dd/MM/yyyy, with or without a time) becomes the
        ' text that dates are stored as; other values stay as they are.
        Private Shared Function ToDate(ByVal name As String, ByVal args As Object()) As Object
            Dim d As Date
            If TypeOf args(0) Is String AndAlso Date.TryParse(CStr(args(0)), CultureInfo.CurrentCulture, DateTimeStyles.None, d) Then Return d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
            Return args(0)
        End Function

        ' A command whose ? placeholders take the values in order, as Jet binds them.
        Friend Shared Function Command(ByVal cn As SQLiteConnection, ByVal sql As String, ByVal values As IEnumerable) As SQLiteCommand
            Dim c As New SQLiteCommand(sql, cn)
            If values IsNot Nothing Then
                For Each v As Object In values
                    Dim p As New SQLiteParameter()
                    If v Is Nothing Then p.Value = DBNull.Value Else p.Value = v
                    c.Parameters.Add(p)
                Next
            End If
            Return c
        End Function

        ' Runs a statement that returns no rows. INSERT INTO t IN 'file' SELECT ... writes into the
        ' table of the other file, which is attached for the time of the statement.
        Friend Shared Function Execute(ByVal cn As SQLiteConnection, ByVal sql As String, ByVal values As IEnumerable) As Integer
            Dim m As Match = Regex.Match(sql, "^\s*INSERT\s+INTO\s+(\[[^\]]*\]|\S+)\s+IN\s+'([^']*)'\s+(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If Not m.Success Then
                Using c As SQLiteCommand = Command(cn, Translate(sql), values)
                    Execute = c.ExecuteNonQuery()
                End Using
                If Regex.IsMatch(sql, "^\s*CREATE\s+TABLE\b", RegexOptions.IgnoreCase) Then Dates(cn)
                Return Execute
            End If
            Dim other As String = FileOf("Data Source=" & m.Groups(2).Value)
            If Not IO.File.Exists(other) Then Throw New IO.FileNotFoundException("Could not find file '" & m.Groups(2).Value & "'.", other)
            Using c As SQLiteCommand = Command(cn, "ATTACH DATABASE ? AS [jet_in]", New Object() {other})
                c.ExecuteNonQuery()
            End Using
            Try
                Using c As SQLiteCommand = Command(cn, "INSERT INTO [jet_in]." & m.Groups(1).Value & " " & Translate(m.Groups(3).Value), values)
                    Return c.ExecuteNonQuery()
                End Using
            Finally
                Using c As SQLiteCommand = Command(cn, "DETACH DATABASE [jet_in]", Nothing)
                    c.ExecuteNonQuery()
                End Using
            End Try
        End Function

        ' Jet SQL to SQLite SQL, for what the program sends: [names], ? and True/False and IIf()
        ' are the same in both. Outside quotes and brackets, #m/d/yyyy# becomes the text that dates
        ' are stored as, & joins strings, and @name is a parameter taken by position like ?.
        ' "Delete * From" loses the *, and in CREATE TABLE smalldatetime becomes datetime and a
        ' Yes/No column (bit NOT NULL) gets No when no value is given.
        Friend Shared Function Translate(ByVal sql As String) As String
            Dim s As String = Regex.Replace(sql, "^\s*DELETE\s+\*\s+FROM\b", "DELETE FROM", RegexOptions.IgnoreCase)
            Dim o As New StringBuilder(s.Length + 16)
            Dim i As Integer = 0
            Do While i < s.Length
                Dim ch As Char = s(i)
                Dim j As Integer
                Select Case ch
                    Case "'"c
                        j = i + 1
                        Do While j < s.Length
                            If s(j) = "'"c Then
                                If j + 1 < s.Length AndAlso s(j + 1) = "'"c Then
                                    j += 1
                                Else
                                    Exit Do
                                End If
                            End If
                            j += 1
                        Loop
                        j = Math.Min(j, s.Length - 1)
                        o.Append(s, i, j - i + 1)
                        i = j + 1
                    Case "["c
                        j = s.IndexOf("]"c, i)
                        If j < 0 Then j = s.Length - 1
                        o.Append(s, i, j - i + 1)
                        i = j + 1
                    Case "#"c
                        j = s.IndexOf("#"c, i + 1)
                        If j < 0 Then Throw New ArgumentException("Unclosed date literal in: " & sql)
                        Dim d As Date = Date.Parse(s.Substring(i + 1, j - i - 1), CultureInfo.InvariantCulture)
                        o.Append("'").Append(d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)).Append("'")
                        i = j + 1
                    Case "&"c
                        o.Append("||")
                        i += 1
                    Case "@"c
                        j = i + 1
                        Do While j < s.Length AndAlso (Char.IsLetterOrDigit(s(j)) OrElse s(j) = "_"c)
                            j += 1
                        Loop
                        o.Append("?")
                        i = j
                    Case Else
                        o.Append(ch)
                        i += 1
                End Select
            Loop
            s = o.ToString()
            If Regex.IsMatch(s, "^\s*CREATE\s+TABLE\b", RegexOptions.IgnoreCase) Then
                s = Regex.Replace(s, "\bsmalldatetime\b", "datetime", RegexOptions.IgnoreCase)
                s = Regex.Replace(s, "\bbit\s+NOT\s+NULL\b", "bit NOT NULL DEFAULT 0", RegexOptions.IgnoreCase)
            End If
            Return s
        End Function

    End Class

End Namespace
