Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports MySql.Data.MySqlClient
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports Microsoft.VisualBasic.Compatibility.VB6

''' <summary>
''' Dim makes these fields private to this module, created once per run.
''' </summary>
Module Module5
    Dim DS As DataSet = New DataSet
    Dim TDataRc As New ADODB.Recordset
    Dim TDataRc1 As New ADODB.Recordset
End Module
