' Stands in for the COM class JRO.JetEngine (found by CreateObject("JRO.JetEngine")): compacts a Jet file, here an SQLite file.
Imports System.Data.OleDb
Imports System.Data.SQLite

Namespace Global.JRO

    Public Class JetEngine

        ' Writes a compacted copy of the source file to the destination file. Both are given as
        ' Jet connection strings. As with Jet, the destination must not exist yet.
        Public Sub CompactDatabase(ByVal SourceConnection As String, ByVal DestConnection As String)
            Dim destination As String = JetSqlite.FileOf(DestConnection)
            If IO.File.Exists(destination) Then Throw New IO.IOException("Database already exists: " & destination)
            Using cn As SQLiteConnection = JetSqlite.Open(JetSqlite.FileOf(SourceConnection))
                Using c As SQLiteCommand = JetSqlite.Command(cn, "VACUUM INTO ?", New Object() {destination})
                    c.ExecuteNonQuery()
                End Using
            End Using
        End Sub

    End Class

End Namespace
