Imports System.IO.File
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmDORLEZO1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False the call comes from the finalizer, where other managed
            ' objects may already be finalized, so the container is left alone. The Nothing check
            ' covers a form that has no container.
            If disposing AndAlso components IsNot Nothing Then
                ' Disposes every component held in the container along with it.
                components.Dispose()
            End If
        Finally
            ' In Finally, so the base form still releases its handle and child controls even when
            ' disposing the container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Private fields like this one are reachable only from this form's own code; other forms have
    ''' to go through members of this class.
    ''' </summary>
    Private WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Private WithEvents ACC_T_NumDoc6 As System.Windows.Forms.TextBox
    Private WithEvents Check5 As System.Windows.Forms.CheckBox
    Private WithEvents ACC_T_Amount6 As System.Windows.Forms.TextBox
    Private WithEvents Label47 As System.Windows.Forms.Label
    Private WithEvents Label48 As System.Windows.Forms.Label
    Private WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Private WithEvents Check7 As System.Windows.Forms.CheckBox
    Private WithEvents ACC_T_Amount5 As System.Windows.Forms.TextBox
    Private WithEvents Label46 As System.Windows.Forms.Label
    Private WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents Label41 As System.Windows.Forms.Label
    Private WithEvents ACC_T_Note2 As System.Windows.Forms.TextBox
    Private WithEvents Check26 As System.Windows.Forms.CheckBox
    Private WithEvents Label42 As System.Windows.Forms.Label
    Private WithEvents Label43 As System.Windows.Forms.Label
    Private WithEvents ACC_T_NumDoc2 As System.Windows.Forms.TextBox
    Private WithEvents ACC_T_Note3 As System.Windows.Forms.TextBox
    Private WithEvents ACC_T_NumDoc3 As System.Windows.Forms.TextBox
    Private WithEvents Label44 As System.Windows.Forms.Label
    Private WithEvents ACC_T_Note4 As System.Windows.Forms.TextBox
    Private WithEvents ACC_T_NumDoc4 As System.Windows.Forms.TextBox
    Private WithEvents ACC_T_Amount1 As System.Windows.Forms.TextBox
    Private WithEvents Label45 As System.Windows.Forms.Label
    Private WithEvents ACC_T_Num6 As System.Windows.Forms.CheckBox
    Private WithEvents ACC_T_Num5 As System.Windows.Forms.CheckBox
    Private WithEvents ACC_T_Num1 As System.Windows.Forms.CheckBox
    Private WithEvents ACC_T_Users_Footer4 As System.Windows.Forms.TextBox
    Private WithEvents ACC_T_Users_Footer3 As System.Windows.Forms.TextBox
    Private WithEvents ACC_T_Users_Footer2 As System.Windows.Forms.TextBox
    Private WithEvents ACC_T_Users_Footer1 As System.Windows.Forms.TextBox
    Private WithEvents ACC_T_Users_Footer0 As System.Windows.Forms.TextBox
    Private WithEvents Label50 As System.Windows.Forms.Label
    Private WithEvents ACC_T_Users_Header4 As System.Windows.Forms.TextBox
    Private WithEvents ACC_T_Users_Header3 As System.Windows.Forms.TextBox
    Private WithEvents ACC_T_Users_Header2 As System.Windows.Forms.TextBox
    Private WithEvents ACC_T_Users_Header1 As System.Windows.Forms.TextBox
    Private WithEvents ACC_T_Users_Header0 As System.Windows.Forms.TextBox
    Private WithEvents Label49 As System.Windows.Forms.Label
    Private WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents ACC_T_NumDoc1 As System.Windows.Forms.TextBox
    Private WithEvents Check8 As System.Windows.Forms.CheckBox
    Private WithEvents ACC_T_Note6 As System.Windows.Forms.CheckBox
    Private WithEvents ACC_T_Note5 As System.Windows.Forms.CheckBox
    Private WithEvents txtUsers_ACC_T_InvDigit As System.Windows.Forms.TextBox
    Private WithEvents txtUsers_ACC_T_Year As System.Windows.Forms.TextBox
    Private WithEvents Label64 As System.Windows.Forms.Label
    Private WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Private WithEvents List1 As System.Windows.Forms.CheckedListBox
    Private WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Private WithEvents Label59 As System.Windows.Forms.Label
    Private WithEvents Option2 As System.Windows.Forms.RadioButton
    Private WithEvents Option1 As System.Windows.Forms.RadioButton
    Private WithEvents Label60 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_ToEmail As System.Windows.Forms.TextBox
    Private WithEvents Label61 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_FromPassword As System.Windows.Forms.TextBox
    Private WithEvents Label62 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_FromEmail As System.Windows.Forms.TextBox
    Private WithEvents Label63 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_Currency As System.Windows.Forms.TextBox
    Private WithEvents Label58 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_ChangeText As System.Windows.Forms.TextBox
    Private WithEvents Label57 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_TotalText As System.Windows.Forms.TextBox
    Private WithEvents Label56 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_AmountDueText As System.Windows.Forms.TextBox
    Private WithEvents Label55 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_WelcomeText As System.Windows.Forms.TextBox
    Private WithEvents Label54 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_ComPort As System.Windows.Forms.TextBox
    Private WithEvents Label52 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_MaxChar As System.Windows.Forms.TextBox
    Private WithEvents Label53 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_Pole As System.Windows.Forms.CheckBox
    Private WithEvents Check15 As System.Windows.Forms.CheckBox
    Private WithEvents Button1 As System.Windows.Forms.Button
    Private WithEvents txtUsers_ACC_T_ACC_A As System.Windows.Forms.TextBox
    Private WithEvents txtUsers_ACC_T_Part As System.Windows.Forms.TextBox
    Private WithEvents Label6 As System.Windows.Forms.Label
    Private WithEvents Text06 As System.Windows.Forms.TextBox
    Private WithEvents Name1 As System.Windows.Forms.TextBox
    Private WithEvents Name13 As System.Windows.Forms.TextBox
    Private WithEvents Code13 As System.Windows.Forms.TextBox
    Private WithEvents Label11 As System.Windows.Forms.Label
    Private WithEvents ACC_T_Num7 As System.Windows.Forms.ComboBox
    Private WithEvents Check99 As System.Windows.Forms.CheckBox
    Private WithEvents Name3 As System.Windows.Forms.TextBox
    Private WithEvents Code3 As System.Windows.Forms.TextBox
    Private WithEvents Label28 As System.Windows.Forms.Label
    Private WithEvents Label7 As System.Windows.Forms.Label
    Private WithEvents ACC_T_Amount2 As System.Windows.Forms.TextBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Private WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Private WithEvents Label10 As System.Windows.Forms.Label
    Private WithEvents Label14 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_BarCode7 As System.Windows.Forms.ComboBox
    Private WithEvents Label16 As System.Windows.Forms.Label
    Private WithEvents Label17 As System.Windows.Forms.Label
    Private WithEvents Label19 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_BarCode6 As System.Windows.Forms.TextBox
    Private WithEvents txtUsers_ACC_T_BarCode5 As System.Windows.Forms.TextBox
    Private WithEvents Label21 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_BarCode4 As System.Windows.Forms.TextBox
    Private WithEvents txtUsers_ACC_T_BarCode3 As System.Windows.Forms.TextBox
    Private WithEvents Label23 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_BarCode2 As System.Windows.Forms.TextBox
    Private WithEvents txtUsers_ACC_T_BarCode1 As System.Windows.Forms.TextBox
    Private WithEvents Label65 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_Scale_Type2 As System.Windows.Forms.RadioButton
    Private WithEvents txtUsers_ACC_T_Scale_Type1 As System.Windows.Forms.RadioButton
    Private WithEvents Label66 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_BaudRate As System.Windows.Forms.TextBox
    Private WithEvents Label25 As System.Windows.Forms.Label
    Private WithEvents ScreenType2 As System.Windows.Forms.RadioButton
    Private WithEvents ScreenType1 As System.Windows.Forms.RadioButton
    Private WithEvents Label68 As System.Windows.Forms.Label

    ''' <summary>
    ''' Starts with no tables, so code that reads a table by index or name must fill it first.
    ''' </summary>
    Dim tDS As New DataSet
    ''' <summary>
    ''' Long is 64-bit, so this count has room far beyond the Integer limit of 2,147,483,647.
    ''' </summary>
    Dim NumRec As Long = 0
    ''' <summary>
    ''' The bound is the upper index, not the length: this gives 15 slots, 0 through 14, all
    ''' starting at 0.
    ''' </summary>
    Dim ListNum(14) As Long
    ''' <summary>
    ''' Declared without WithEvents, so a Handles clause cannot attach to its events; any handler
    ''' has to be wired with AddHandler.
    ''' </summary>
    Dim List_Id As New ListBox

    ''' <summary>
    ''' Every WithEvents control field is Nothing until InitializeComponent runs, so any code added
    ''' to this constructor that touches a control must come after this call. The field initializers
    ''' at the end of the class have already run before this body.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
