Imports System.Data.Odbc
Imports System.Data.DataTable
Imports System.Data.DataRow
Imports System.Data.DataView
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Math
Imports System.Drawing.Printing
Imports System.Net.Security
Imports System.Net.Mail
Imports System.Security.Cryptography.X509Certificates
Imports System.Management

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSNE2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent must run first: until it does, every WithEvents control field below is
    ''' Nothing, and any code that touches one throws.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form is always disposed, even if disposing the component
        ' list throws.
        Try
            ' When disposing is False the call comes from finalization, and other managed objects
            ' must not be touched, so the component list is only disposed on an explicit Dispose.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Dim DS As New DataSet
    ''' <summary>
    ''' Pay and CPay start at zero for each new form.
    ''' </summary>
    Dim Pay As Integer = 0
    Dim CPay As Integer = 0
    Dim SFind As String = ""
    Dim SCode As String
    Dim CCode As String
    Dim Section As String
    Dim Source As String
    ''' <summary>
    ''' These ListBox objects are created with the form and are not among the designer's controls,
    ''' so they start empty and hidden.
    ''' </summary>
    Dim Sections As New ListBox
    Dim Sources As New ListBox
    ''' <summary>
    ''' Starts as "Cash" so a payment type string exists before any payment button has been pressed.
    ''' </summary>
    Dim PayE As String = "Cash"
    Dim SolM As Double
    Dim Discount As Double
    Dim Payment As Double
    Dim Ok As Boolean
    Dim Send As Boolean
    Dim dano As Boolean
    ''' <summary>
    ''' Starts False, so editing is allowed until code sets it.
    ''' </summary>
    Dim bDoNotEdit As Boolean = False
    ''' <summary>
    ''' Field initializers run when the form is constructed, before the constructor body, so these
    ''' two copy Users_Money1 and Users_RmzMoney1 as they stand at that moment; later changes to
    ''' those values are not seen by an open form.
    ''' </summary>
    Dim SMoney As String = Users_Money1
    Dim RMoney As String = Users_RmzMoney1
    Dim NumRec As Integer
    Dim NumCode As Integer
    Dim NCustomer As Integer
    Dim LastCol As Integer
    Dim LastRow As Integer
    ''' <summary>
    ''' These counters are shared by every method of the form, so a loop that uses one must not call
    ''' another method that also uses it.
    ''' </summary>
    Dim i As Integer
    Dim j As Integer
    Dim NumB As Integer
    Dim SolD As Double
    Dim SolPay As Double
    Dim PCash As Double
    Dim PCredit As Double
    Dim PDebit As Double
    ''' <summary>
    ''' Both button lists start empty for each new form.
    ''' </summary>
    Dim GroupList As New List(Of Button)
    Dim ItemsList As New List(Of Button)
    ''' <summary>
    ''' The port object exists from form creation but stays closed, with default settings, until
    ''' code configures it and calls Open.
    ''' </summary>
    Dim Pole As New IO.Ports.SerialPort
End Class
