' Stands in for MySqlBackup.NET: dumps the database of a MySqlCommand's connection to a .sql file and loads such a file back.
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Global.MySql.Data.MySqlClient

    Public Class MySqlBackup
        Implements IDisposable

        Private ReadOnly _command As MySqlCommand

        ' The command's Connection (open, on the database to dump or load) may be set later.
        Public Sub New(ByVal cmd As MySqlCommand)
            _command = cmd
        End Sub

        ' Writes every table (CREATE TABLE and its rows as INSERTs) and then every view.
        Public Sub ExportToFile(ByVal filePath As String)
            ' Only tables and views are collected, while MySqlBackup.NET by default also exports
            ' stored routines, triggers and events.
            Dim tables As New List(Of String)
            Dim views As New List(Of String)
            For Each r As Object() In Query("SHOW FULL TABLES")
                If CStr(r(1)) = "VIEW" Then views.Add(CStr(r(0))) Else tables.Add(CStr(r(0)))
            Next
            Using w As New IO.StreamWriter(filePath, False, New UTF8Encoding(False))
                w.WriteLine("-- Database " & _command.Connection.Database & ", " & Date.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture))
                w.WriteLine("SET FOREIGN_KEY_CHECKS = 0;")
                For Each t As String In tables
                    w.WriteLine()
                    w.WriteLine("DROP TABLE IF EXISTS " & Name(t) & ";")
                    w.WriteLine(CStr(Query("SHOW CREATE TABLE " & Name(t))(0)(1)) & ";")
                    WriteRows(w, t)
                Next
                ' A view that uses another view comes after it.
                Dim definitions As New Dictionary(Of String, String)
                For Each v As String In views
                    definitions(v) = Regex.Replace(CStr(Query("SHOW CREATE VIEW " & Name(v))(0)(1)), "DEFINER=`[^`]*`@`[^`]*`\s*", "")
                Next
                Dim pending As New List(Of String)(views)
                Do While pending.Count > 0
                    Dim ready As List(Of String) = pending.Where(Function(v) Not pending.Any(Function(u) u <> v AndAlso definitions(v).Contains(Name(u)))).ToList()
                    If ready.Count = 0 Then ready = New List(Of String)(pending)
                    For Each v As String In ready
                        w.WriteLine()
                        w.WriteLine("DROP VIEW IF EXISTS " & Name(v) & ";")
                        w.WriteLine(definitions(v) & ";")
                        pending.Remove(v)
                    Next
                Loop
                w.WriteLine()
                w.WriteLine("SET FOREIGN_KEY_CHECKS = 1;")
            End Using
        End Sub

        ' Runs the statements of a file written by ExportToFile on the command's database.
        Public Sub ImportFromFile(ByVal filePath As String)
            ' Statements are cut at every unquoted semicolon and DELIMITER lines are not
            ' understood, unlike MySqlBackup.NET. A file that holds routine bodies would therefore
            ' be split inside them.
            For Each statement As String In Statements(IO.File.ReadAllText(filePath, Encoding.UTF8))
                _command.CommandText = statement
                _command.ExecuteNonQuery()
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Private Shared Function Name(ByVal s As String) As String
            Return "`" & s.Replace("`", "``") & "`"
        End Function

        Private Function Query(ByVal sql As String) As List(Of Object())
            Dim rows As New List(Of Object())
            _command.CommandText = sql
            Using r As MySqlDataReader = _command.ExecuteReader()
                Do While r.Read()
                    Dim values(r.FieldCount - 1) As Object
                    r.GetValues(values)
                    rows.Add(values)
                Loop
            End Using
            Return rows
        End Function

        ' The rows of a table as INSERT statements of up to about 256 KB each.
        Private Sub WriteRows(ByVal w As IO.StreamWriter, ByVal table As String)
            Dim sb As New StringBuilder()
            _command.CommandText = "SELECT * FROM " & Name(table)
            Using r As MySqlDataReader = _command.ExecuteReader()
                Do While r.Read()
                    If sb.Length = 0 Then sb.Append("INSERT INTO ").Append(Name(table)).Append(" VALUES") Else sb.Append(",")
                    sb.AppendLine().Append("(")
                    For i As Integer = 0 To r.FieldCount - 1
                        If i > 0 Then sb.Append(", ")
                        sb.Append(Literal(r.GetValue(i), r.GetDataTypeName(i)))
                    Next
                    sb.Append(")")
                    If sb.Length > 262144 Then
                        w.WriteLine(sb.Append(";").ToString())
                        sb.Clear()
                    End If
                Loop
            End Using
            If sb.Length > 0 Then w.WriteLine(sb.Append(";").ToString())
        End Sub

        Private Shared Function Literal(ByVal v As Object, ByVal typeName As String) As String
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return "NULL"
            If TypeOf v Is Boolean Then Return If(CBool(v), "1", "0")
            If TypeOf v Is Date Then
                If typeName.ToUpperInvariant() = "DATE" Then Return "'" & CDate(v).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & "'"
                Return "'" & CDate(v).ToString("yyyy-MM-dd HH:mm:ss.FFFFFF", CultureInfo.InvariantCulture).TrimEnd("."c) & "'"
            End If
            If TypeOf v Is TimeSpan Then Return "'" & CType(v, TimeSpan).ToString() & "'"
            If TypeOf v Is Byte() Then
                Dim b As Byte() = CType(v, Byte())
                If b.Length = 0 Then Return "''"
                Return "0x" & BitConverter.ToString(b).Replace("-", "")
            End If
            If TypeOf v Is Double Then Return CDbl(v).ToString("R", CultureInfo.InvariantCulture)
            If TypeOf v Is Single Then Return CSng(v).ToString("R", CultureInfo.InvariantCulture)
            If TypeOf v Is String Then Return "'" & MySqlHelper.EscapeString(CStr(v)) & "'"
            If TypeOf v Is IConvertible AndAlso TypeOf v IsNot Char Then Return Convert.ToString(v, CultureInfo.InvariantCulture)
            Return "'" & MySqlHelper.EscapeString(v.ToString()) & "'"
        End Function

        ' Splits SQL text at the semicolons that are outside quotes; "-- " comment lines are dropped.
        Private Shared Function Statements(ByVal text As String) As List(Of String)
            Dim list As New List(Of String)
            Dim sb As New StringBuilder()
            Dim quote As Char = Nothing
            Dim i As Integer = 0
            Do While i < text.Length
                Dim ch As Char = text(i)
                If quote <> Nothing Then
                    sb.Append(ch)
                    If ch = "\"c AndAlso quote <> "`"c AndAlso i + 1 < text.Length Then
                        i += 1
                        sb.Append(text(i))
                    ElseIf ch = quote Then
                        quote = Nothing
                    End If
                ElseIf ch = "'"c OrElse ch = """"c OrElse ch = "`"c Then
                    quote = ch
                    sb.Append(ch)
                ElseIf ch = "-"c AndAlso String.CompareOrdinal(text, i, "-- ", 0, 3) = 0 Then
                    Dim e As Integer = text.IndexOf(ControlChars.Lf, i)
                    If e < 0 Then e = text.Length
                    i = e
                    Continue Do
                ElseIf ch = ";"c Then
                    If sb.ToString().Trim() <> "" Then list.Add(sb.ToString().Trim())
                    sb.Clear()
                Else
                    sb.Append(ch)
                End If
                i += 1
            Loop
            If sb.ToString().Trim() <> "" Then list.Add(sb.ToString().Trim())
            Return list
        End Function

    End Class

End Namespace
