Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports MySql.Data.MySqlClient
Imports ADODB
Imports System.Management
Imports Microsoft.SqlServer.Management.Smo
Imports Analog
Imports System.Math
Imports MySqlBackup
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSNE1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False the call comes from the finalizer, and managed objects such
            ' as the component container must not be touched then.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Running the base Dispose in Finally keeps the form's own handle and resources
            ' released even when disposing the component container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents CmdCancel As System.Windows.Forms.Button

    Dim tFoFo As Integer
    ''' <summary>
    ''' One DataSet serves the whole form, so tables added to it stay until the form is disposed or
    ''' they are removed.
    ''' </summary>
    Dim DS As DataSet = New DataSet
    ''' <summary>
    ''' Pay and CPay both start at zero for every new form.
    ''' </summary>
    Dim Pay As Integer = 0
    Dim CPay As Integer = 0
    Dim SFind As String = ""
    Dim SCode As String = ""
    Dim Section As String
    Dim Source As String
    ''' <summary>
    ''' These ListBox objects are created here rather than in InitializeComponent and serve the
    ''' form's code as lists for Section and Source values.
    ''' </summary>
    Dim Sections As New ListBox
    Dim Sources As New ListBox
    ''' <summary>
    ''' A new invoice starts with the payment kind set to "Cash".
    ''' </summary>
    Dim PayE As String = "Cash"
    Dim SolM As Double
    Dim Discount As Double
    Dim Payment As Double
    Dim Ok As Boolean
    Dim Send As Boolean
    Dim dano As Boolean
    ''' <summary>
    ''' Editing is allowed until something sets this flag.
    ''' </summary>
    Dim bDoNotEdit As Boolean = False
    ''' <summary>
    ''' Field initializers run when the form is constructed, so this holds whatever Users_Money1
    ''' contains at that moment, and later changes to Users_Money1 do not reach this form.
    ''' </summary>
    Dim SMoney As String = Users_Money1
    ''' <summary>
    ''' This is captured at construction in the same way as SMoney, from Users_RmzMoney1.
    ''' </summary>
    Dim RMoney As String = Users_RmzMoney1
    Dim NumRec As Integer
    Dim NumCode As Integer
    Dim NCustomer As Integer
    Dim LastCol As Integer
    Dim LastRow As Integer
    ''' <summary>
    ''' These counters live on the form, so every method using them shares the same values, and a
    ''' loop that calls another method using i or j will have its counter changed.
    ''' </summary>
    Dim i, j As Integer
    Dim NumB As Integer
    Dim SolD As Double
    Dim SolPay As Double
    Dim PCash As Double
    Dim PCredit As Double
    Dim PDebit As Double
    ''' <summary>
    ''' Both button lists start empty for each form instance.
    ''' </summary>
    Dim GroupList As New List(Of Button)
    Dim ItemsList As New List(Of Button)
    ''' <summary>
    ''' The port is created with the SerialPort default settings and is not open, so port name, baud
    ''' rate and opening are left to the code that uses it.
    ''' </summary>
    Dim Pole As New IO.Ports.SerialPort

    ''' <summary>
    ''' Field initializers such as DS, Pole, the lists and SMoney run before this body, but the
    ''' controls exist only after InitializeComponent returns, so any code touching them must come
    ''' after that call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
