Imports System.IO.Ports

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSNE3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent must run before any code touches a control, because every control field
    ''' below stays Nothing until then.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base Dispose run even if disposing the component container throws.
        Try
            ' The components field is Nothing when the designer created no container-owned
            ' components, so it is checked before use.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#Region "Varibales"
    ''' <summary>
    ''' Pay and CPay start at 0 and SFind at an empty string, so they need no null check before
    ''' their first use.
    ''' </summary>
    Dim DS As New DataSet, Pay As Integer = 0, CPay As Integer = 0, SFind As String = ""
    ''' <summary>
    ''' In VB, one As clause types every name before it, so all four are Strings and start as
    ''' Nothing rather than an empty string.
    ''' </summary>
    Dim SCode, CCode, Section, Source As String
    ''' <summary>
    ''' These ListBox instances are created here as fields, apart from the designer's controls.
    ''' </summary>
    Dim Sections As New ListBox
    Dim Sources As New ListBox
    ''' <summary>
    ''' Only PayE is a String, defaulting to "Cash". SolM, Discount and Payment are Doubles that
    ''' start at 0.
    ''' </summary>
    Dim PayE As String = "Cash", SolM, Discount, Payment As Double
    ''' <summary>
    ''' All three flags start as False.
    ''' </summary>
    Dim Ok, Send, dano As Boolean
    Dim bDoNotEdit As Boolean = False
    ''' <summary>
    ''' Field initializers run once, when the form is constructed, so SMoney keeps the value
    ''' Users_Money1 had then and does not follow later changes.
    ''' </summary>
    Dim SMoney As String = Users_Money1
    ''' <summary>
    ''' RMoney is captured the same way, once per form instance.
    ''' </summary>
    Dim RMoney As String = Users_RmzMoney1
    Dim NumRec As Integer
    Dim NumCode As Integer
    Dim NCustomer As Integer
    Dim LastCol As Integer
    Dim LastRow As Integer
    ''' <summary>
    ''' i and j are fields rather than locals, so every method that uses them shares them. A method
    ''' that calls another one using the same counter finds it overwritten on return.
    ''' </summary>
    Dim i As Integer
    Dim j As Integer
    Dim NumB As Integer
    ''' <summary>
    ''' All five totals are Doubles starting at 0. Binary floating point can leave small residues,
    ''' for example 0.1 + 0.2 gives 0.30000000000000004.
    ''' </summary>
    Dim SolD, SolPay, PCash, PCredit, PDebit As Double
    Private GroupList As New List(Of Button)
    Private ItemsList As New List(Of Button)
    ''' <summary>
    ''' A new SerialPort starts closed with default settings, COM1 at 9600 baud, 8 data bits, no
    ''' parity and one stop bit. It must be configured and opened before writing, and another open
    ''' handle on the same COM port makes Open fail.
    ''' </summary>
    Dim Pole As New System.IO.Ports.SerialPort
#End Region
End Class
