' Stands in for System.Data.OleDb.OleDbCommand: Jet SQL with ? parameters, run on the SQLite file of its connection.
Imports System.Data.Common
Imports System.Data.SQLite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbCommand
        Inherits DbCommand

        Private _commandText As String = ""
        Private _commandTimeout As Integer = 30
        Private _commandType As CommandType = CommandType.Text
        Private _connection As OleDbConnection
        Private ReadOnly _parameters As New OleDbParameterCollection()

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String)
            _commandText = cmdText
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            _commandText = cmdText
            _connection = connection
        End Sub

        Public Overrides Property CommandText As String
            Get
                Return _commandText
            End Get
            Set(ByVal value As String)
                _commandText = value
            End Set
        End Property

        ''' <summary>
        ''' The timeout is stored but never passed to the SQLite command, so it limits nothing here.
        ''' In OleDb it bounds how long a command may run.
        ''' </summary>
        Public Overrides Property CommandTimeout As Integer
            Get
                Return _commandTimeout
            End Get
            Set(ByVal value As Integer)
                _commandTimeout = value
            End Set
        End Property

        ''' <summary>
        ''' The type is stored but never read, so every command runs as SQL text, whatever type is
        ''' set.
        ''' </summary>
        Public Overrides Property CommandType As CommandType
            Get
                Return _commandType
            End Get
            Set(ByVal value As CommandType)
                _commandType = value
            End Set
        End Property

        Public Shadows Property Connection As OleDbConnection
            Get
                Return _connection
            End Get
            Set(ByVal value As OleDbConnection)
                _connection = value
            End Set
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return _connection
            End Get
            Set(ByVal value As DbConnection)
                _connection = CType(value, OleDbConnection)
            End Set
        End Property

        Public Shadows ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return _parameters
            End Get
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return _parameters
            End Get
        End Property

        ''' <summary>
        ''' No transaction can be attached here. OleDb commands join the transaction begun on their
        ''' connection.
        ''' </summary>
        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return Nothing
            End Get
            Set(ByVal value As DbTransaction)
                If value IsNot Nothing Then Throw New NotSupportedException()
            End Set
        End Property

        Public Overrides Property DesignTimeVisible As Boolean

        Public Overrides Property UpdatedRowSource As UpdateRowSource

        ''' <summary>
        ''' Cancel does nothing here, and neither does Prepare below.
        ''' </summary>
        Public Overrides Sub Cancel()
        End Sub

        Public Overrides Sub Prepare()
        End Sub

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New OleDbParameter()
        End Function

        Private Function Values() As List(Of Object)
            Dim v As New List(Of Object)
            For Each p As OleDbParameter In _parameters
                v.Add(p.Value)
            Next
            Return v
        End Function

        Private Function Open() As SQLiteConnection
            If _connection Is Nothing Then Throw New InvalidOperationException("The command has no connection.")
            Return _connection.Inner
        End Function

        Public Shadows Function ExecuteReader() As OleDbDataReader
            Return ExecuteReader(CommandBehavior.Default)
        End Function

        Public Shadows Function ExecuteReader(ByVal behavior As CommandBehavior) As OleDbDataReader
            Dim c As SQLiteCommand = JetSqlite.Command(Open(), JetSqlite.Translate(_commandText), Values())
            Return New OleDbDataReader(c, c.ExecuteReader(behavior))
        End Function

        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
            Return ExecuteReader(behavior)
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Return JetSqlite.Execute(Open(), _commandText, Values())
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Using c As SQLiteCommand = JetSqlite.Command(Open(), JetSqlite.Translate(_commandText), Values())
                Return c.ExecuteScalar()
            End Using
        End Function

    End Class

End Namespace
