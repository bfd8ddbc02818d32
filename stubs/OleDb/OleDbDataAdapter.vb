' Stands in for System.Data.OleDb.OleDbDataAdapter: fills data sets from a Jet query run on SQLite.
Imports System.Data.Common

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbDataAdapter
        Inherits DbDataAdapter
        Implements IDbDataAdapter

        Private _selectCommand As OleDbCommand

        Public Sub New()
        End Sub

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            _selectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        ''' <summary>
        ''' Only the select command has a typed property here, while OleDbDataAdapter also offers
        ''' typed insert, update and delete commands.
        ''' </summary>
        Public Shadows Property SelectCommand As OleDbCommand
            Get
                Return _selectCommand
            End Get
            Set(ByVal value As OleDbCommand)
                _selectCommand = value
            End Set
        End Property

        ' Fill finds the command through the interface.
        Private Property IDbDataAdapter_SelectCommand As IDbCommand Implements IDbDataAdapter.SelectCommand
            Get
                Return _selectCommand
            End Get
            Set(ByVal value As IDbCommand)
                _selectCommand = CType(value, OleDbCommand)
            End Set
        End Property

    End Class

End Namespace
