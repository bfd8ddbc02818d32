' Stands in for ADODB.Connection on a Jet file: the .mdb named by Data Source= is opened as an SQLite file.
Imports System.Data.OleDb
Imports System.Data.SQLite

Namespace Global.ADODB

    Public Class Connection

        Private _inner As SQLiteConnection

        ' The open SQLite connection that recordsets read from and write to.
        Friend ReadOnly Property Inner As SQLiteConnection
            Get
                If _inner Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
                Return _inner
            End Get
        End Property

        Public ReadOnly Property State As Integer
            Get
                If _inner Is Nothing Then Return ObjectStateEnum.adStateClosed
                Return ObjectStateEnum.adStateOpen
            End Get
        End Property

        ' User, password and options are accepted as ADO does; a Jet file here has no password.
        Public Sub Open(ByVal ConnectionString As String, Optional ByVal UserID As String = "", Optional ByVal Password As String = "", Optional ByVal Options As Integer = -1)
            If _inner IsNot Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is open.")
            _inner = JetSqlite.Open(JetSqlite.FileOf(ConnectionString))
        End Sub

        Public Sub Execute(ByVal CommandText As String)
            JetSqlite.Execute(Inner, CommandText, Nothing)
        End Sub

        Public Sub Close()
            Inner.Dispose()
            _inner = Nothing
        End Sub

    End Class

End Namespace
