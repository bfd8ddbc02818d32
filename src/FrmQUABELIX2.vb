Imports POS.MdlConnection
Imports POS.MdlFunction

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmQUABELIX2
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' One DataSet per form instance; whatever tables it holds live as long as the form does.
    ''' </summary>
    Dim DS As New DataSet
    Dim Pay As Integer = 0
    Dim CPay As Integer = 0
    Dim SFind As String = ""
    Dim SCode As String
    Dim CCode As String
    Dim Section As String
    Dim Source As String
    ''' <summary>
    ''' These ListBoxes are created per form instance and are not added to components, so Dispose
    ''' below does not dispose them.
    ''' </summary>
    Dim Sections As New ListBox
    Dim Sources As New ListBox
    Dim PayE As String = "Cash"
    ''' <summary>
    ''' SolM, Discount and Payment start at 0, and Ok, Send and dano below start False until a
    ''' method sets them.
    ''' </summary>
    Dim SolM, Discount, Payment As Double
    Dim Ok, Send, dano As Boolean
    Dim bDoNotEdit As Boolean = False
    ''' <summary>
    ''' Field initializers run before the constructor body, so these are read once when the form
    ''' instance is created, before InitializeComponent. Later changes to Users_Money1 or
    ''' Users_RmzMoney1 do not reach an open form.
    ''' </summary>
    Dim SMoney As String = Users_Money1
    Dim RMoney As String = Users_RmzMoney1
    ''' <summary>
    ''' i and j are form fields rather than locals, so a loop using them shares its counter with any
    ''' method it calls that also loops on them. All of these start at 0.
    ''' </summary>
    Dim NumRec, NumCode, NCustomer, LastCol, LastRow, i, j, NumB As Integer
    Dim SolD, SolPay, PCash, PCredit, PDebit As Double
    Dim GroupList As New List(Of Button)
    Dim ItemsList As New List(Of Button)
    ''' <summary>
    ''' The port is built with default settings and is not opened here; its port name, speed and
    ''' Open call must come before any Write, which otherwise throws InvalidOperationException. It
    ''' is not added to components, so Dispose below does not close it.
    ''' </summary>
    Dim Pole As New IO.Ports.SerialPort

    ''' <summary>
    ''' Controls, and the handlers wired through their WithEvents fields, exist only after
    ''' InitializeComponent returns; code that reads them belongs after this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base Dispose run even if disposing the components throws.
        Try
            ' When disposing is False the call comes from finalization, where managed objects must
            ' not be touched, so only the base Dispose runs.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
