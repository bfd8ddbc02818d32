Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Module Module7
    ''' <summary>
    ''' Dim at module level is Private, so these fields are visible only inside Module7.
    ''' </summary>
    Dim DS As New DataSet
    Dim Adapt As New SqlDataAdapter
    Dim AAdapt As New OleDbDataAdapter
    Dim MAdapt As New MySqlDataAdapter
    ''' <summary>
    ''' Evaluated once, on first use of the module, so it holds that day's date at midnight and does
    ''' not advance while the program keeps running.
    ''' </summary>
    Dim SDate As Date = Now.Date
    Dim SMoney As String
    Dim NumInv As String
    Dim PayTime As String
    Dim PayE As String
    Dim Customer As String
    Dim SCode As String
    Dim SName As String
    Dim NumRec As Integer
    Dim CodeInv As Integer
    Dim CPay As Integer
    Dim Pay As Integer
    Dim NCustomer As Integer
    Dim SolNet As Double
    Dim Total As Double
    Dim SolH As Double
    Dim MVAT As Double
    Dim SolOther As Double
    Dim SolM As Double
    Dim Payment As Double
    Dim Sections As New ListBox
    Dim Sources As New ListBox
    Dim Section As String
    Dim Source As String
    Dim gStr As String
    Dim t_Mensure As String
    Dim t_Color As String
    Dim CCode As String
    Dim SalesMan As String
    Dim Note As String
    Dim UserName As String
    Dim Send As Boolean
    Dim Audit As Boolean
    Dim i As Integer
End Module
