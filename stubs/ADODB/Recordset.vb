' Stands in for ADODB.Recordset, RecordsetClass, Fields and Field on a Jet file: the rows of a query, and records added with AddNew written to the file on Update.
Imports System.Data.OleDb
Imports System.Data.SQLite
Imports System.Text.RegularExpressions

Namespace Global.ADODB

    Public Class Recordset

        Private _cn As SQLiteConnection
        Private _rows As DataTable
        Private _table As String
        Private _canUpdate As Boolean
        Private _pos As Integer
        Private _new As DataRow
        Private _set As List(Of String)

        Private ReadOnly Property Rows As DataRowCollection
            Get
                If _rows Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
                Return _rows.Rows
            End Get
        End Property

        ' The record the fields read and write: the one being added, else the current one.
        Friend ReadOnly Property Current As DataRow
            Get
                If _new IsNot Nothing Then Return _new
                If _pos < 0 OrElse _pos >= Rows.Count Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
                Return Rows(_pos)
            End Get
        End Property

        Friend ReadOnly Property Columns As DataColumnCollection
            Get
                If _rows Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
                Return _rows.Columns
            End Get
        End Property

        Public ReadOnly Property State As Integer
            Get
                If _rows Is Nothing Then Return ObjectStateEnum.adStateClosed
                Return ObjectStateEnum.adStateOpen
            End Get
        End Property

        ' Reads every row of the query. Records can be added only when the lock type allows
        ' changes (ADO's default is read-only); they go to the table named after FROM.
        Public Sub Open(Optional ByVal Source As Object = Nothing, Optional ByVal ActiveConnection As Object = Nothing, Optional ByVal CursorType As CursorTypeEnum = CursorTypeEnum.adOpenUnspecified, Optional ByVal LockType As LockTypeEnum = LockTypeEnum.adLockUnspecified, Optional ByVal Options As Integer = -1)
            If _rows IsNot Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is open.")
            Dim sql As String = CStr(Source)
            ' ADO also accepts a connection string as ActiveConnection, but here it must be a
            ' Connection from this namespace; anything else fails the cast.
            Dim cn As SQLiteConnection = CType(ActiveConnection, Connection).Inner
            Dim t As New DataTable()
            Using c As SQLiteCommand = JetSqlite.Command(cn, JetSqlite.Translate(sql), Nothing), a As New SQLiteDataAdapter(c)
                a.Fill(t)
            End Using
            Dim m As Match = Regex.Match(sql, "\bFROM\s+(\[[^\]]*\]|[^\s;]+)", RegexOptions.IgnoreCase)
            If m.Success Then _table = m.Groups(1).Value Else _table = Nothing
            _canUpdate = LockType <> LockTypeEnum.adLockReadOnly AndAlso LockType <> LockTypeEnum.adLockUnspecified
            _cn = cn
            _rows = t
            _pos = 0
            _new = Nothing
        End Sub

        Public Sub Close()
            If _rows Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
            _rows = Nothing
            _new = Nothing
            _cn = Nothing
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                Return _pos >= Rows.Count
            End Get
        End Property

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(Me)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                Return Fields(Index)
            End Get
        End Property

        ' As in ADO, moving away from a record being added saves it first.
        Public Sub MoveNext()
            Update()
            If EOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
            _pos += 1
        End Sub

        Public Sub MoveLast()
            Update()
            If Rows.Count = 0 Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
            _pos = Rows.Count - 1
        End Sub

        Public Sub AddNew()
            Update()
            If Not _canUpdate OrElse _table Is Nothing Then Throw New InvalidOperationException("Current Recordset does not support updating.")
            _new = _rows.NewRow()
            _set = New List(Of String)
        End Sub

        ' Sets a field of the record being added, converted to the column's type the way Jet
        ' converts (a value that does not convert is an error and the field keeps its default).
        Friend Sub SetValue(ByVal column As DataColumn, ByVal value As Object)
            ' ADO also lets an updatable recordset change its current record in place, but here a
            ' field can only be written on a record begun with AddNew, and any other write throws.
            If _new Is Nothing Then Throw New NotSupportedException("Only a record started with AddNew can be changed here.")
            _new(column) = ToColumnType(value, column.DataType)
            If Not _set.Contains(column.ColumnName) Then _set.Add(column.ColumnName)
        End Sub

        Private Shared Function ToColumnType(ByVal value As Object, ByVal type As Type) As Object
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return DBNull.Value
            Select Case Type.GetTypeCode(type)
                Case TypeCode.String : Return CStr(value)
                Case TypeCode.Boolean : Return CBool(value)
                Case TypeCode.Byte : Return CByte(value)
                Case TypeCode.Int16 : Return CShort(value)
                Case TypeCode.Int32 : Return CInt(value)
                Case TypeCode.Int64 : Return CLng(value)
                Case TypeCode.Single : Return CSng(value)
                Case TypeCode.Double : Return CDbl(value)
                Case TypeCode.Decimal : Return CDec(value)
                Case TypeCode.DateTime : Return CDate(value)
                Case Else : Return value
            End Select
        End Function

        ' Writes the record started by AddNew and makes it the current record, read back from the
        ' file so that its AutoNumber and default values show. With no record being added there
        ' is nothing to save.
        Public Sub Update()
            ' ADO's Update can also take field names and values to set. This one takes no
            ' arguments and only saves a pending AddNew.
            If _new Is Nothing Then Return
            Dim row As DataRow = _new
            Dim names As List(Of String) = _set
            _new = Nothing
            Dim values As New List(Of Object)
            For Each n As String In names
                values.Add(row(n))
            Next
            Dim sql As String = "INSERT INTO " & _table
            If names.Count = 0 Then
                sql &= " DEFAULT VALUES"
            Else
                sql &= " ([" & String.Join("], [", names) & "]) VALUES (" & String.Join(", ", Enumerable.Repeat("?", names.Count)) & ")"
            End If
            Using c As SQLiteCommand = JetSqlite.Command(_cn, sql, values)
                c.ExecuteNonQuery()
            End Using
            Using c As SQLiteCommand = JetSqlite.Command(_cn, "SELECT * FROM " & _table & " WHERE rowid = ?", New Object() {_cn.LastInsertRowId})
                Using r As SQLiteDataReader = c.ExecuteReader()
                    If r.Read() Then
                        For i As Integer = 0 To r.FieldCount - 1
                            If _rows.Columns.Contains(r.GetName(i)) Then row(r.GetName(i)) = r.GetValue(i)
                        Next
                    End If
                End Using
            End Using
            _rows.Rows.Add(row)
            _pos = _rows.Rows.Count - 1
        End Sub

    End Class

    Public Class RecordsetClass
        Inherits Recordset
    End Class

    Public Class Fields

        Private ReadOnly _rs As Recordset

        Friend Sub New(ByVal rs As Recordset)
            _rs = rs
        End Sub

        ' A field by name.
        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                ' ADO finds a field by name or by ordinal, but here the index is always turned
                ' into text and looked up as a column name. An ordinal such as 0 is found only if
                ' a column is named "0"; otherwise it throws.
                Dim c As DataColumn = _rs.Columns(CStr(Index))
                If c Is Nothing Then Throw New ArgumentException("Item cannot be found in the collection corresponding to the requested name or ordinal.")
                Return New Field(_rs, c)
            End Get
        End Property

    End Class

    Public Class Field

        Private ReadOnly _rs As Recordset
        Private ReadOnly _column As DataColumn

        Friend Sub New(ByVal rs As Recordset, ByVal column As DataColumn)
            _rs = rs
            _column = column
        End Sub

        Public Property Value As Object
            Get
                Return _rs.Current(_column)
            End Get
            Set(ByVal value As Object)
                _rs.SetValue(_column, value)
            End Set
        End Property

    End Class

End Namespace
