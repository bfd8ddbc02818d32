Imports System.Data
Imports System.Data.SqlClient
Imports POS.MdlConnection
Imports POS.MdlR
Imports POS.MdlL
Imports POS.Rec
Imports POS.MdlAccount

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmQUABELIX3
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base class release its handle and controls even if disposing the
        ' component list throws.
        Try
            ' The component list is released only on an explicit Dispose, not from the finalizer.
            ' It stays Nothing when the designer added no components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Created once per form instance, before the constructor runs. It lives as long as the form,
    ''' so it keeps whatever was loaded into it between operations on this screen.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Pay and CPay start at zero for every new form instance.
    ''' </summary>
    Dim Pay As Integer = 0
    Dim CPay As Integer = 0
    Dim SFind As String = ""
    Dim SCode As String
    Dim CCode As String
    Dim Section As String
    Dim Source As String
    ''' <summary>
    ''' Created with the form but not placed on it here, so they hold items without being shown.
    ''' </summary>
    Dim Sections As New ListBox
    Dim Sources As New ListBox
    ''' <summary>
    ''' Payment method starts as "Cash" until the user picks another.
    ''' </summary>
    Dim PayE As String = "Cash"
    ''' <summary>
    ''' Starts False, so edits are allowed when the form opens.
    ''' </summary>
    Dim bDoNotEdit As Boolean = False
    ''' <summary>
    ''' Read once when the form is created, before InitializeComponent. If Users_Money1 changes
    ''' later, this form keeps the old value until it is reopened.
    ''' </summary>
    Dim SMoney As String = Users_Money1
    ''' <summary>
    ''' Same rule as SMoney: Users_RmzMoney1 is read once when the form is created.
    ''' </summary>
    Dim RMoney As String = Users_RmzMoney1
    Dim NumRec As Integer
    Dim NumCode As Integer
    Dim NCustomer As Integer
    Dim LastCol As Integer
    Dim LastRow As Integer
    Dim i As Integer
    Dim j As Integer
    Dim NumB As Integer
    Dim SolD As Double
    Dim SolPay As Double
    Dim PCash As Double
    Dim PCredit As Double
    Dim PDebit As Double
    ''' <summary>
    ''' These lists only refer to buttons. Clearing a list neither removes those buttons from the
    ''' form nor disposes them.
    ''' </summary>
    Dim GroupList As New List(Of Button)
    Dim ItemsList As New List(Of Button)
    Dim SolM As Double
    Dim Discount As Double
    Dim Payment As Double
    Dim Ok As Boolean
    Dim Send As Boolean
    Dim dano As Boolean
    ''' <summary>
    ''' Port for the customer display, created once for each form. It is not in the components list,
    ''' so the Dispose override above neither closes nor disposes it. Whoever opens it must close
    ''' it.
    ''' </summary>
    Dim Pole As New System.IO.Ports.SerialPort

    ''' <summary>
    ''' Field initializers have already run when InitializeComponent is called. Code that reads
    ''' controls must come after it, because the controls do not exist before then.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
