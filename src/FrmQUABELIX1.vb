Imports System.IO.Ports
Imports System.Security.Cryptography
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Management
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports MySql.Data.MySqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmQUABELIX1
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents CmdCancel As System.Windows.Forms.Button

    ''' <summary>
    ''' Numeric and Boolean fields without an initializer start at 0 or False, and they keep their
    ''' values between sales unless code resets them.
    ''' </summary>
    Dim tFoFo As Integer
    Dim DS As New DataSet
    Dim Pay As Integer = 0
    Dim CPay As Integer = 0
    Dim SFind As String = ""
    Dim SCode As String = ""
    Dim Section As String
    Dim Source As String
    ''' <summary>
    ''' These ListBox objects are built when the form is constructed, before InitializeComponent
    ''' runs. They exist even though the designer never places them on the form.
    ''' </summary>
    Dim Sections As New ListBox
    Dim Sources As New ListBox
    ''' <summary>
    ''' This payment kind applies until something assigns PayE, so it holds for the first sale after
    ''' the form opens.
    ''' </summary>
    Dim PayE As String = "Cash"
    Dim SolM, Discount, Payment As Double
    Dim Ok, Send, dano As Boolean
    Dim bDoNotEdit As Boolean = False
    ''' <summary>
    ''' Field initializers run once, when the form is instanced. A later change to Users_Money1 or
    ''' Users_RmzMoney1 does not reach an open form.
    ''' </summary>
    Dim SMoney As String = Users_Money1
    Dim RMoney As String = Users_RmzMoney1
    Dim NumRec, NumCode, NCustomer, LastCol, LastRow As Integer
    Dim i, j As Integer
    Dim NumB As Integer
    Dim SolD As Double
    Dim SolPay As Double
    Dim PCash, PCredit, PDebit As Double
    ''' <summary>
    ''' Both lists start empty and are owned by this form instance.
    ''' </summary>
    Private GroupList As New List(Of Button)
    Private ItemsList As New List(Of Button)
    ''' <summary>
    ''' A new SerialPort starts closed. Its port name and line settings must be set before it is
    ''' opened.
    ''' </summary>
    Dim Pole As New System.IO.Ports.SerialPort

    ''' <summary>
    ''' InitializeComponent creates every designer control. Code that reads or writes a control
    ''' belongs after this call, never in a field initializer.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Form release its handle and child controls even when
        ' disposing the component container throws.
        Try
            ' When disposing is False the call comes from the finalizer, so other managed objects
            ' must not be touched. The container is Nothing when no designer component was
            ' registered with it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This must run on both paths and must come last, so the form's own cleanup runs
            ' before the base class tears down the window.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
