<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents MenuF7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuA5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem17 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuZ4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolS1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents AnalogClock1 As Global.Analog.AnalogClock
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents ToolI2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolS31 As System.Windows.Forms.ToolStripButton
    Friend WithEvents xLangMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuF8 As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' This control comes from the Microsoft.VisualBasic.Compatibility library, so the project must
    ''' keep that reference for the form to load.
    ''' </summary>
    Friend WithEvents FileListBox1 As Microsoft.VisualBasic.Compatibility.VB6.FileListBox
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuA1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuS1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuS11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuS12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuS13 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuS14 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuS2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuS21 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuS22 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuS24 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuS25 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuS27 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuS28 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuS3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuS31 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuS32 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuS33 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuF9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuS34 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuS4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuZZ As System.Windows.Forms.ToolStripMenuItem

#Region "Fields"
    Dim DS As New DataSet
    ''' <summary>
    ''' Now.Date is read once when the form is constructed and has its time part cut to 00:00. A
    ''' form built at 23:50 keeps that day after midnight unless code assigns this field again.
    ''' </summary>
    Dim SDate As Date = Now.Date
    Dim Def_Open As Boolean = True
    ''' <summary>
    ''' There is one adapter per database provider, and each accepts only its own provider's command
    ''' and connection types. Field initializers run before the body of Sub New, so all three
    ''' adapters exist before any control is created.
    ''' </summary>
    Dim Adapt As New SqlClient.SqlDataAdapter
    Dim AAdapt As New OleDb.OleDbDataAdapter
    Dim MAdapt As New MySql.Data.MySqlClient.MySqlDataAdapter
    Dim Panel_Open As Boolean = False
#End Region

    ''' <summary>
    ''' With an explicit constructor, this call is what creates the controls declared above. Without
    ''' it every WithEvents field stays Nothing and no Handles-clause handler is attached.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base Form still releases its window handle and child controls
        ' even if disposing the component container throws.
        Try
            ' Only an explicit Dispose (disposing True) releases managed components. During
            ' finalization other managed objects may already be collected. The Nothing check
            ' covers a container that was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Must run for both values of disposing, and after the container has been released.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
