<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmCNE1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent has to run before any control field is read, because until then every
    ''' WithEvents field below is Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Form release its window handle and child controls even
        ' when disposing the component container throws.
        Try
            ' Managed components are touched only when disposing is True, because on the finalizer
            ' path they may already be finalized. The null check covers a form whose component
            ' container was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This must run last, after this form's own resources are released, and must receive
            ' the same disposing flag.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtUsers_ACC_T_ToEmail As System.Windows.Forms.TextBox
    Friend WithEvents Label61 As System.Windows.Forms.Label
    Friend WithEvents txtUsers_ACC_T_FromPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label62 As System.Windows.Forms.Label
    Friend WithEvents txtUsers_ACC_T_FromEmail As System.Windows.Forms.TextBox
    Friend WithEvents Label63 As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents List1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents Check15 As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents txtUsers_ACC_T_ACC_A As System.Windows.Forms.TextBox
    Friend WithEvents txtUsers_ACC_T_Part As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Text06 As System.Windows.Forms.TextBox
    Friend WithEvents Name1 As System.Windows.Forms.TextBox
    Friend WithEvents Name13 As System.Windows.Forms.TextBox
    Friend WithEvents Code13 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ACC_T_Num7 As System.Windows.Forms.ComboBox
    Friend WithEvents Check99 As System.Windows.Forms.CheckBox
    Friend WithEvents Name3 As System.Windows.Forms.TextBox
    Friend WithEvents Code3 As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ACC_T_Amount2 As System.Windows.Forms.TextBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtUsers_ACC_T_BarCode7 As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txtUsers_ACC_T_BarCode6 As System.Windows.Forms.TextBox
    Friend WithEvents txtUsers_ACC_T_BarCode5 As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents txtUsers_ACC_T_BarCode4 As System.Windows.Forms.TextBox
    Friend WithEvents txtUsers_ACC_T_BarCode3 As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents txtUsers_ACC_T_BarCode2 As System.Windows.Forms.TextBox
    Friend WithEvents txtUsers_ACC_T_BarCode1 As System.Windows.Forms.TextBox
    Friend WithEvents Label65 As System.Windows.Forms.Label
    ''' <summary>
    ''' The two scale types are a single choice only while both buttons share one parent container.
    ''' </summary>
    Friend WithEvents txtUsers_ACC_T_Scale_Type2 As System.Windows.Forms.RadioButton
    Friend WithEvents txtUsers_ACC_T_Scale_Type1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label66 As System.Windows.Forms.Label
    Friend WithEvents txtUsers_ACC_T_BaudRate As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    ''' <summary>
    ''' The two screen types are a single choice only while both buttons share one parent container.
    ''' </summary>
    Friend WithEvents ScreenType2 As System.Windows.Forms.RadioButton
    Friend WithEvents ScreenType1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label68 As System.Windows.Forms.Label

    ''' <summary>
    ''' Class-level Dim fields are Private. Their initializers run before the constructor body, so
    ''' tDS and List_Id already exist before InitializeComponent runs, and each form instance gets
    ''' its own pair.
    ''' </summary>
    Dim tDS As New DataSet
    ''' <summary>
    ''' NumRec starts at 0 for every new form, since each instance has its own copy.
    ''' </summary>
    Dim NumRec As Long = 0
    ''' <summary>
    ''' An upper bound of 14 gives fifteen elements, indexes 0 through 14, all starting at 0. Any
    ''' index outside 0 to 14 throws IndexOutOfRangeException.
    ''' </summary>
    Dim ListNum(14) As Long
    ''' <summary>
    ''' This ListBox is created here in code, separately from the designer controls above, as a new
    ''' instance for each form.
    ''' </summary>
    Dim List_Id As New ListBox

End Class
