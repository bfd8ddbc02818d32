' Builds, edits, saves and prints a daily Z. report of sales split by order type (Eat in,
' Takeaway, Delivery) and payment method, against SQL Server, Access or MySQL when DatabaseType is
' 0, 1 or 2. Ref fills the grid DG in one of two ways: from a saved report (an ACC_S header plus
' its Stock_J lines), or, when no saved report matches NumInv, by aggregating the day's sales from
' Stock_F_G and Stock_F. SumNumbers then derives the cash, card, credit, VAT and per-type totals
' shown in the text boxes and status strip. Cells are edited through the overlaid Text1 and
' ACombo1 editors. CmdSave writes the grid to Stock_J and the totals to ACC_S, and
' PrintPageHandler prints the saved lines as a slip. The shared flag Is_SP is cleared around
' programmatic changes to NumInv and SDate so that their change handlers do not rebuild the grid
' in the middle of an update.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports POS.Module1
Imports POS.MdlConnection
Imports ADODB
Imports System.Data.SqlClient
Imports MySql.Data
Imports System.Drawing.Printing

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmIAE33
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents P01 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents SubTotal As System.Windows.Forms.StatusStrip
    Friend WithEvents SEatin As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents STakeaway As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SDelivery As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents P06 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P07 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P09 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P10 As System.Windows.Forms.ToolStripButton
    Friend WithEvents SDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' List of saved report numbers taken from ACC_S, plus one empty item; because it is a
    ''' DropDownList, assigning Text selects the matching item, and the empty item lets the form
    ''' show "no saved report".
    ''' </summary>
    Friend WithEvents NumInv As System.Windows.Forms.ComboBox
    Friend WithEvents SolM As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Money As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents RMoney As System.Windows.Forms.TextBox
    Friend WithEvents Total As System.Windows.Forms.TextBox
    Friend WithEvents NoInv As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents CmdSave As System.Windows.Forms.Button
    ''' <summary>
    ''' The rest of the form addresses the grid columns by index: 0 order type label, 1 note or
    ''' group name, 2 amount, 3 VAT rate in percent, 4 payment label, 5 order type code
    ''' "08"/"09"/"10", 6 payment code 0 cash, 1 credit card, 2 credit.
    ''' </summary>
    Friend WithEvents DG As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Text1 and ACombo1 are floating editors that Activation_Item places over the current grid
    ''' cell, because the grid itself is in programmatic edit mode.
    ''' </summary>
    Friend WithEvents Text1 As System.Windows.Forms.TextBox
    Friend WithEvents DGMaden As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGDaen As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SGNote As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents P02 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ACombo1 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' WHERE clause built by Reading_Record for the selected date; both the grouped sales query and
    ''' the per-block Stock_F totals query in Ref reuse it.
    ''' </summary>
    Dim SWhere As String
    ''' <summary>
    ''' Shared by Ref and PrintPageHandler, which each load into it and clear it afterwards;
    ''' DataTable.Load adds to whatever rows are already there, so the clearing keeps one run's rows
    ''' out of the next.
    ''' </summary>
    Dim DT As New DataTable
    ''' <summary>
    ''' SELECT column list for Stock_F_G, rebuilt by Ref in the dialect of the current database.
    ''' </summary>
    Dim STable As String
    ''' <summary>
    ''' GROUP BY clause that matches STable, also rebuilt by Ref for each dialect.
    ''' </summary>
    Dim SGroupBy As String
    ''' <summary>
    ''' Per-type totals, plus NoVAT, the total of rows that have a zero VAT rate and are not
    ''' Discount, VAT or Extra lines; SumNumbers recomputes them, CmdSave stores them in ACC_S and
    ''' the printed slip uses them for its section totals.
    ''' </summary>
    Dim Eatin, Takeaway, Delivery, NoVAT As Double
    ''' <summary>
    ''' Holds the named tables ACC_S, Stock_J, Stock_W, Stock_F and Stock_G that Read_To_DataSet
    ''' fills; the code clears each one after use.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' True while an overlay editor is open; Activation_Item sets it, and PSetCellValue or Escape
    ''' clear it, so DG_CellClick knows a pending edit has to be committed.
    ''' </summary>
    Dim bDoNotEdit As Boolean = False
    ''' <summary>
    ''' The cell that was current when editing began; commits always go back to this cell, even if
    ''' the grid's current cell has moved since.
    ''' </summary>
    Dim LastCol, LastRow As Integer
    ''' <summary>
    ''' A single shared integer reused as a column index from CCell, as the NumB value in CmdSave
    ''' and as the vertical print position in PrintPageHandler, so its value means nothing from one
    ''' call to the next.
    ''' </summary>
    Dim i As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmIAE33))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.P01 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.P02 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.P06 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.P10 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.P09 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.P07 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CmdSave = New System.Windows.Forms.Button()
        Me.NoInv = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Total = New System.Windows.Forms.TextBox()
        Me.RMoney = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SolM = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Money = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.NumInv = New System.Windows.Forms.ComboBox()
        Me.SDate = New System.Windows.Forms.DateTimePicker()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SubTotal = New System.Windows.Forms.StatusStrip()
        Me.SEatin = New System.Windows.Forms.ToolStripStatusLabel()
        Me.STakeaway = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SDelivery = New System.Windows.Forms.ToolStripStatusLabel()
        Me.DG = New System.Windows.Forms.DataGridView()
        Me.DGMaden = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGDaen = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGCode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SGNote = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.ACombo1 = New System.Windows.Forms.ComboBox()
        Me.ToolStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SubTotal.SuspendLayout()
        CType(Me.DG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P01, Me.ToolStripSeparator1, Me.P02, Me.ToolStripSeparator2, Me.P06, Me.ToolStripSeparator9, Me.P10, Me.ToolStripSeparator6, Me.P09, Me.ToolStripSeparator7, Me.P07, Me.ToolStripSeparator12})
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        '
        'P01
        '
        resources.ApplyResources(Me.P01, "P01")
        Me.P01.ForeColor = System.Drawing.Color.Purple
        Me.P01.Name = "P01"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'P02
        '
        resources.ApplyResources(Me.P02, "P02")
        Me.P02.ForeColor = System.Drawing.Color.Purple
        Me.P02.Name = "P02"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'P06
        '
        resources.ApplyResources(Me.P06, "P06")
        Me.P06.ForeColor = System.Drawing.Color.Purple
        Me.P06.Name = "P06"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        resources.ApplyResources(Me.ToolStripSeparator9, "ToolStripSeparator9")
        '
        'P10
        '
        resources.ApplyResources(Me.P10, "P10")
        Me.P10.ForeColor = System.Drawing.Color.Purple
        Me.P10.Name = "P10"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        resources.ApplyResources(Me.ToolStripSeparator6, "ToolStripSeparator6")
        '
        'P09
        '
        resources.ApplyResources(Me.P09, "P09")
        Me.P09.ForeColor = System.Drawing.Color.Purple
        Me.P09.Name = "P09"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        resources.ApplyResources(Me.ToolStripSeparator7, "ToolStripSeparator7")
        '
        'P07
        '
        resources.ApplyResources(Me.P07, "P07")
        Me.P07.ForeColor = System.Drawing.Color.Purple
        Me.P07.Name = "P07"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        resources.ApplyResources(Me.ToolStripSeparator12, "ToolStripSeparator12")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CmdSave)
        Me.GroupBox1.Controls.Add(Me.NoInv)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Total)
        Me.GroupBox1.Controls.Add(Me.RMoney)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.SolM)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Money)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.NumInv)
        Me.GroupBox1.Controls.Add(Me.SDate)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.ForeColor = System.Drawing.Color.Purple
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'CmdSave
        '
        Me.CmdSave.Cursor = System.Windows.Forms.Cursors.Hand
        resources.ApplyResources(Me.CmdSave, "CmdSave")
        Me.CmdSave.Name = "CmdSave"
        Me.CmdSave.UseVisualStyleBackColor = True
        '
        'NoInv
        '
        Me.NoInv.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.NoInv, "NoInv")
        Me.NoInv.Name = "NoInv"
        Me.NoInv.ReadOnly = True
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.ForeColor = System.Drawing.Color.Navy
        Me.Label6.Name = "Label6"
        '
        'Total
        '
        Me.Total.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.Total, "Total")
        Me.Total.Name = "Total"
        Me.Total.ReadOnly = True
        '
        'RMoney
        '
        Me.RMoney.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.RMoney, "RMoney")
        Me.RMoney.Name = "RMoney"
        Me.RMoney.ReadOnly = True
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.ForeColor = System.Drawing.Color.Navy
        Me.Label7.Name = "Label7"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.ForeColor = System.Drawing.Color.Navy
        Me.Label2.Name = "Label2"
        '
        'SolM
        '
        Me.SolM.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.SolM, "SolM")
        Me.SolM.Name = "SolM"
        Me.SolM.ReadOnly = True
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.ForeColor = System.Drawing.Color.Navy
        Me.Label5.Name = "Label5"
        '
        'Money
        '
        Me.Money.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.Money, "Money")
        Me.Money.Name = "Money"
        Me.Money.ReadOnly = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.ForeColor = System.Drawing.Color.Navy
        Me.Label1.Name = "Label1"
        '
        'NumInv
        '
        Me.NumInv.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.NumInv.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.NumInv.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.NumInv, "NumInv")
        Me.NumInv.FormattingEnabled = True
        Me.NumInv.Name = "NumInv"
        Me.NumInv.Sorted = True
        '
        'SDate
        '
        resources.ApplyResources(Me.SDate, "SDate")
        Me.SDate.CalendarForeColor = System.Drawing.Color.Navy
        Me.SDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.SDate.Name = "SDate"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.ForeColor = System.Drawing.Color.Navy
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.ForeColor = System.Drawing.Color.Navy
        Me.Label3.Name = "Label3"
        '
        'SubTotal
        '
        Me.SubTotal.BackColor = System.Drawing.Color.Black
        Me.SubTotal.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SEatin, Me.STakeaway, Me.SDelivery})
        resources.ApplyResources(Me.SubTotal, "SubTotal")
        Me.SubTotal.Name = "SubTotal"
        Me.SubTotal.ShowItemToolTips = True
        Me.SubTotal.SizingGrip = False
        '
        'SEatin
        '
        resources.ApplyResources(Me.SEatin, "SEatin")
        Me.SEatin.AutoToolTip = True
        Me.SEatin.ForeColor = System.Drawing.Color.Yellow
        Me.SEatin.Name = "SEatin"
        '
        'STakeaway
        '
        resources.ApplyResources(Me.STakeaway, "STakeaway")
        Me.STakeaway.AutoToolTip = True
        Me.STakeaway.ForeColor = System.Drawing.Color.Yellow
        Me.STakeaway.Name = "STakeaway"
        '
        'SDelivery
        '
        resources.ApplyResources(Me.SDelivery, "SDelivery")
        Me.SDelivery.AutoToolTip = True
        Me.SDelivery.ForeColor = System.Drawing.Color.Yellow
        Me.SDelivery.Name = "SDelivery"
        '
        'DG
        '
        Me.DG.AllowUserToAddRows = False
        Me.DG.AllowUserToDeleteRows = False
        Me.DG.AllowUserToOrderColumns = True
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DG.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Lavender
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Navy
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DG.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DG.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DGMaden, Me.DGDaen, Me.DGName, Me.DGCode, Me.SGNote, Me.Column1, Me.Column2})
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Tahoma", 9.0!)
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG.DefaultCellStyle = DataGridViewCellStyle6
        Me.DG.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DG.EnableHeadersVisualStyles = False
        resources.ApplyResources(Me.DG, "DG")
        Me.DG.MultiSelect = False
        Me.DG.Name = "DG"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.Lavender
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Tahoma", 8.0!)
        DataGridViewCellStyle7.ForeColor = System.Drawing.Color.Navy
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG.RowHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.DG.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG.RowTemplate.ReadOnly = True
        Me.DG.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DG.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DG.StandardTab = True
        '
        'DGMaden
        '
        DataGridViewCellStyle8.NullValue = Nothing
        Me.DGMaden.DefaultCellStyle = DataGridViewCellStyle8
        resources.ApplyResources(Me.DGMaden, "DGMaden")
        Me.DGMaden.Name = "DGMaden"
        Me.DGMaden.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DGDaen
        '
        DataGridViewCellStyle9.NullValue = Nothing
        Me.DGDaen.DefaultCellStyle = DataGridViewCellStyle9
        resources.ApplyResources(Me.DGDaen, "DGDaen")
        Me.DGDaen.Name = "DGDaen"
        Me.DGDaen.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DGName
        '
        resources.ApplyResources(Me.DGName, "DGName")
        Me.DGName.Name = "DGName"
        Me.DGName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DGCode
        '
        resources.ApplyResources(Me.DGCode, "DGCode")
        Me.DGCode.Name = "DGCode"
        Me.DGCode.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'SGNote
        '
        resources.ApplyResources(Me.SGNote, "SGNote")
        Me.SGNote.Name = "SGNote"
        Me.SGNote.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column1
        '
        resources.ApplyResources(Me.Column1, "Column1")
        Me.Column1.Name = "Column1"
        '
        'Column2
        '
        resources.ApplyResources(Me.Column2, "Column2")
        Me.Column2.Name = "Column2"
        '
        'Text1
        '
        resources.ApplyResources(Me.Text1, "Text1")
        Me.Text1.Name = "Text1"
        '
        'ACombo1
        '
        Me.ACombo1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ACombo1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        resources.ApplyResources(Me.ACombo1, "ACombo1")
        Me.ACombo1.FormattingEnabled = True
        Me.ACombo1.Name = "ACombo1"
        '
        'FrmIAE33
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Lavender
        Me.Controls.Add(Me.ACombo1)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.SubTotal)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.DG)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "FrmIAE33"
        Me.ShowInTaskbar = False
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.SubTotal.ResumeLayout(False)
        Me.SubTotal.PerformLayout()
        CType(Me.DG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    ''' <summary>
    ''' Builds the date filter for SDate in the caller's string: quoted for SQL Server and MySQL,
    ''' #-delimited for Access, each formatted with R_Date; MySQL text then passes through
    ''' Replace_MySql like the other MySQL strings in this form.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        ' On Error Resume Next
        If DatabaseType = 0 Then
            SS = " Where [Date] = '" & Format(SDate.Value, R_Date) & "'"
        ElseIf DatabaseType = 1 Then
            SS = " Where [Date] = #" & Format(SDate.Value, R_Date) & "#"
        ElseIf DatabaseType = 2 Then
            SS = " Where [Date] = '" & Format(SDate.Value, R_Date) & "'"
        End If
        ' Restricts rows to order codes 8 and above, which the queries in Ref label 8 Eat in, 9
        ' Takeaway and anything else Delivery.
        SS &= " And [CodeInv] >= 8"
        If DatabaseType = 2 Then SS = Replace_MySql(SS)
    End Sub
    ''' <summary>
    ''' Gives columns 0, 2, 3 and 4 a fixed width of 100 and lets column 1 fill the rest; columns 5
    ''' and 6 keep their designer widths. Each status label gets a third of the strip, so a 600-wide
    ''' strip gives 200 per label.
    ''' </summary>
    Private Sub DG_Size()
        ' On Error Resume Next
        With DG 'تحديد أحجام الأعمدة في الجدول الفرعي
            .Columns(0).Width = 100
            .Columns(2).Width = 100
            .Columns(3).Width = 100
            .Columns(4).Width = 100
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End With
        SEatin.Width = SubTotal.Width / 3
        STakeaway.Width = SubTotal.Width / 3
        SDelivery.Width = SubTotal.Width / 3
    End Sub

    ''' <summary>
    ''' Reloads the grid for the current NumInv. A saved report is copied row by row from Stock_J.
    ''' If there is none, the day's sales are grouped by group name, order type, payment and VAT
    ''' rate, and each order type/payment block is followed by its Discount, VAT and Extra rows
    ''' (plus, for credit sales, the paid and unpaid split). On Error Resume Next means a failing
    ''' statement is skipped and the method carries on to S_Enabled and SumNumbers.
    ''' </summary>
    Private Sub Ref()
        On Error Resume Next

        Dim I, J As Integer, TT As String
        Dim NowNum, ID As Integer
        Dim Add_It, Add_New As Boolean
        Dim Past_PayE, Past_CodeInv As String, NewCodeInv As Integer

        Dim LRange1, LRange2, LRange3 As Double
        Dim TPayE As String
        Dim SJ1 As String

        With DG

            ' Always removes row 0; the loop bound is read once at the start, so the loop runs
            ' once per row even though RowCount shrinks with each removal.
            For I = 0 To DG.RowCount - 1
                DG.Rows.RemoveAt(0)
            Next

            DG_Size()

            ' Is_SP is cleared so that setting SDate below does not fire SDate_ValueChanged and
            ' call Ref again while this run is still filling the grid.
            Is_SP = False
            ' ACC_S is matched on its text NumInv label, with single quotes doubled so the value
            ' stays inside the SQL literal.
            Read_To_DataSet("SELECT * FROM [ACC_S] Where [NumInv] = '" & Replace(NumInv.Text, "'", "''") & "'", "ACC_S", DS)

            If DS.Tables("ACC_S").Rows.Count > 0 Then

                ' T_NumRec becomes the saved report's record number; PrintPageHandler later reads
                ' Stock_J by it, and CmdSave rewrites the lines under it.
                T_NumRec = DS.Tables("ACC_S").Rows(0).Item("Number").ToString

                ' Moves the date picker to the saved report's date; the suppressed flag keeps this
                ' from triggering a reload.
                SDate.Value = DS.Tables("ACC_S").Rows(0).Item("Date").ToString

                'Get Data
                Read_To_DataSet("SELECT * FROM [Stock_J] Where [NumInv] = " & DS.Tables("ACC_S").Rows(0).Item("Number").ToString & " Order By [NumDoc]", "Stock_J", DS)

                ' Stock_J.NumInv holds ACC_S.Number, not the text label, and the rows come back in
                ' NumDoc order, which CmdSave writes as the 1-based grid position, so the saved
                ' row order is reproduced.
                For J = 0 To DS.Tables("Stock_J").Rows.Count - 1

                    ' The grid was emptied above, so the row added here always has index J.
                    .RowCount = .RowCount + 1

                    ' Turns the stored type code back into its label; a code other than 08, 09 or
                    ' 10 leaves column 0 blank.
                    If DS.Tables("Stock_J").Rows(J).Item("CCode").ToString = "08" Then
                        DG(0, J).Value = "Eat in"
                    ElseIf DS.Tables("Stock_J").Rows(J).Item("CCode").ToString = "09" Then
                        DG(0, J).Value = "Takeaway"
                    ElseIf DS.Tables("Stock_J").Rows(J).Item("CCode").ToString = "10" Then
                        DG(0, J).Value = "Delivery"
                    End If

                    DG(1, J).Value = DS.Tables("Stock_J").Rows(J).Item("Note").ToString
                    DG(2, J).Value = DS.Tables("Stock_J").Rows(J).Item("Payment").ToString
                    ' The Code field holds the VAT rate that CmdSave stored from column 3, so it
                    ' goes back into the rate column.
                    DG(3, J).Value = DS.Tables("Stock_J").Rows(J).Item("Code").ToString

                    ' NumCode is the stored payment code 0, 1 or 2; VB converts the string for the
                    ' numeric comparison.
                    If DS.Tables("Stock_J").Rows(J).Item("NumCode").ToString = 0 Then
                        DG(4, J).Value = "Cash"
                    ElseIf DS.Tables("Stock_J").Rows(J).Item("NumCode").ToString = 1 Then
                        DG(4, J).Value = "Credit Card"
                    ElseIf DS.Tables("Stock_J").Rows(J).Item("NumCode").ToString = 2 Then
                        DG(4, J).Value = "Credit"
                    End If

                    DG(5, J).Value = DS.Tables("Stock_J").Rows(J).Item("CCode").ToString
                    DG(6, J).Value = DS.Tables("Stock_J").Rows(J).Item("NumCode").ToString

                Next

                DS.Tables("Stock_J").Clear()
            Else

                ' No saved report: rebuild the grid from the day's sales.
                NowNum = -1

                Past_PayE = ""
                Add_New = False

                LRange1 = 0
                LRange2 = 0
                LRange3 = 0

                Past_CodeInv = ""
                NewCodeInv = 0

                ' Fills SWhere with the date and order-type filter used by both queries below.
                Reading_Record(SWhere)

                If DatabaseType = 0 Or DatabaseType = 2 Then
                    ' Users_Check(33) decides whether GG_Total is multiplied or divided by SolM:
                    ' GG_Total 10 with SolM 2 gives 20 or 5. Rows whose NoInv equals the fixed
                    ' marker that the GROUP BY labels 'Balance', or whose QtyIn is non-zero, add
                    ' 0. The sum is rounded to Users_Digits.
                    If Users_Check(33) = True Then
                        STable = "[SGroup], Round(Sum(CASE WHEN [NoInv] <> 'أول المدة' And [QtyIn] = 0 THEN GG_Total * [SolM] ELSE 0 END), " & Users_Digits & ") AS SumOut"
                    Else
                        STable = "[SGroup], Round(Sum(CASE WHEN [NoInv] <> 'أول المدة' And [QtyIn] = 0 THEN GG_Total / [SolM] ELSE 0 END), " & Users_Digits & ") AS SumOut"
                    End If
                ElseIf DatabaseType = 1 Then
                    ' Access has no CASE, so the same expression is written with IIf.
                    If Users_Check(33) = True Then
                        STable = "[SGroup], Round(Sum(IIf([NoInv] <> 'أول المدة' And [QtyIn] = 0, GG_Total * [SolM], 0)), " & Users_Digits & ") AS SumOut"
                    Else
                        STable = "[SGroup], Round(Sum(IIf([NoInv] <> 'أول المدة' And [QtyIn] = 0, GG_Total / [SolM], 0)), " & Users_Digits & ") AS SumOut"
                    End If
                End If

                ' SCodeInv is the order type label that the grid shows in column 0 and that the
                ' merge search compares against.
                If DatabaseType = 0 Or DatabaseType = 2 Then
                    STable = STable & ", CASE WHEN [CodeInv] = 8 THEN 'Eat in' WHEN [CodeInv] = 9 THEN 'Takeaway' ELSE 'Delivery' END AS SCodeInv"
                ElseIf DatabaseType = 1 Then
                    STable = STable & ", IIf([CodeInv] = 8, 'Eat in', IIf ([CodeInv] = 9, 'Takeaway', 'Delivery')) AS SCodeInv"
                End If

                ' CodeInv, PayE and VAT are selected so that each result row carries its block
                ' keys and its rate into the grid.
                STable = STable & ", [CodeInv], [PayE], [VAT]"

                If DatabaseType = 2 Then STable = Replace_MySql(STable)

                ' Each result row stands for one combination of group, order type label, CodeInv,
                ' payment method and VAT rate.
                If DatabaseType = 0 Or DatabaseType = 2 Then
                    SGroupBy = " Group By [SGroup], CASE WHEN [NoInv] = 'أول المدة' THEN 'Balance' WHEN [CodeInv] = 8 THEN 'Eat in' WHEN [CodeInv] = 9 THEN 'Takeaway' ELSE 'Delivery' END, [CodeInv], [PayE], [VAT]"
                ElseIf DatabaseType = 1 Then
                    SGroupBy = " Group By [SGroup], IIf([NoInv] = 'أول المدة', 'Balance', IIf([CodeInv] = 8, 'Eat in', IIf([CodeInv] = 9, 'Takeaway', 'Delivery'))), [CodeInv], [PayE], [VAT]"
                End If

                If DatabaseType = 2 Then SGroupBy = Replace_MySql(SGroupBy)

                ' The result is sorted by CodeInv, then PayE, then SGroup, so all rows of one
                ' order type and payment method sit together; the block-end test further down
                ' depends on this order. Only lines with an empty TypeE are summed.
                If DatabaseType = 0 Then

                    GSQLCmd = New SqlClient.SqlCommand("SELECT " & STable & " FROM Stock_F_G" & SWhere & " And TypeE = ''" & SGroupBy & " Order By [CodeInv], [PayE], [SGroup]", GSQLConnection)

                    GDR = GSQLCmd.ExecuteReader

                    DT.Load(GDR)

                    GDR.Close()
                ElseIf DatabaseType = 1 Then

                    ' Access version of the same query, run on AccessConnection.
                    AccessCmd = New OleDbCommand("SELECT " & STable & " FROM Stock_F_G" & SWhere & " And TypeE = ''" & SGroupBy & " Order By [CodeInv], [PayE], [SGroup]", AccessConnection)

                    AccessDR = AccessCmd.ExecuteReader

                    DT.Load(AccessDR)

                    AccessDR.Close()

                ElseIf DatabaseType = 2 Then

                    ' MySQL version; the ORDER BY is written without brackets because it is not
                    ' passed through Replace_MySql.
                    MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT " & STable & " FROM Stock_F_G" & SWhere & " And TypeE = ''" & SGroupBy & " Order By CodeInv, PayE, SGroup", MySQLConnection)

                    MyDR = MySQLCmd.ExecuteReader

                    DT.Load(MyDR)

                    MyDR.Close()
                End If

                For J = 0 To DT.Rows.Count - 1

                    ' Past_CodeInv and Past_PayE remember the current block's label and payment
                    ' method, so the look-ahead further down can tell where the block ends.
                    If Past_CodeInv <> DT.Rows(J).Item("SCodeInv").ToString Then
                        Past_CodeInv = DT.Rows(J).Item("SCodeInv").ToString
                        NewCodeInv = DT.Rows(J).Item("CodeInv").ToString
                    End If

                    If Past_PayE <> DT.Rows(J).Item("PayE").ToString Then
                        Past_PayE = DT.Rows(J).Item("PayE").ToString
                    End If

                    ' NewCodeInv is the numeric order code used in the per-block Stock_F totals
                    ' query.
                    NewCodeInv = DT.Rows(J).Item("CodeInv").ToString

                    ' TT is the name shown in column 1; it starts as the group name and may be
                    ' replaced by the lookup below.
                    TT = DT.Rows(J).Item("SGroup").ToString

                    ' If Stock_W has a row with this group Name and a non-empty UserName, that
                    ' UserName is shown instead. Several groups that map to the same UserName then
                    ' meet in the merge search below and are added together.
                    Read_To_DataSet("SELECT * FROM Stock_W Where [Name] = '" & Replace(TT, "'", "''") & "'", "Stock_W", DS)
                    If DS.Tables("Stock_W").Rows.Count > 0 Then
                        If DS.Tables("Stock_W").Rows(0).Item("UserName").ToString <> "" Then TT = DS.Tables("Stock_W").Rows(0).Item("UserName").ToString
                    End If
                    DS.Tables("Stock_W").Clear()

                    Add_It = False
                    TPayE = ""

                    ' Translates PayE (Cash, Credit, Debit) into the grid labels Cash, Credit Card
                    ' and Credit; any other PayE leaves the label empty.
                    If DT.Rows(J).Item("PayE").ToString = "Cash" Then TPayE = "Cash"
                    If DT.Rows(J).Item("PayE").ToString = "Credit" Then TPayE = "Credit Card"
                    If DT.Rows(J).Item("PayE").ToString = "Debit" Then TPayE = "Credit"

                    ' Looks for an existing row with the same name, payment label, order type
                    ' label and VAT rate; the first match takes this amount instead of a new row
                    ' being added.
                    For ID = 0 To .RowCount - 1
                        If TT = DG(1, ID).Value = True And _
                            TPayE = DG(4, ID).Value = True And _
                            DT.Rows(J).Item("SCodeInv").ToString = DG(0, ID).Value = True And CDbl(DT.Rows(J).Item("VAT").ToString) = Val(DG(3, ID).Value) = True Then
                            NowNum = ID
                            Add_It = True
                            Exit For
                        End If
                    Next

                    ' No match found, so a row is appended and becomes the target.
                    If Add_It = False Then
                        .RowCount = .RowCount + 1
                        NowNum = DG.RowCount - 1
                    End If

                    DG(1, NowNum).Value = TT
                    DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                    ' Adds to what the row already holds; a new row's empty cell counts as 0
                    ' through Val. An existing 12.5 plus a SumOut of 7.25 gives 19.75, rounded to
                    ' Users_Digits.
                    DG(2, NowNum).Value = Math.Round(Val(DG(2, NowNum).Value) + Val(DT.Rows(J).Item("SumOut").ToString), Users_Digits)
                    DG(3, NowNum).Value = DT.Rows(J).Item("VAT").ToString

                    ' Sets the payment label and its code in the hidden column 6; SumNumbers sorts
                    ' amounts into cash, card and credit by that code.
                    If DT.Rows(J).Item("PayE").ToString = "Cash" Then
                        DG(4, NowNum).Value = "Cash"
                        DG(6, NowNum).Value = 0
                    ElseIf DT.Rows(J).Item("PayE").ToString = "Credit" Then
                        DG(4, NowNum).Value = "Credit Card"
                        DG(6, NowNum).Value = 1
                    ElseIf DT.Rows(J).Item("PayE").ToString = "Debit" Then
                        DG(4, NowNum).Value = "Credit"
                        DG(6, NowNum).Value = 2
                    End If

                    ' Stores the two-digit type code string that SumNumbers and P02 compare
                    ' against.
                    If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                        DG(5, NowNum).Value = "08"
                    ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                        DG(5, NowNum).Value = "09"
                    ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                        DG(5, NowNum).Value = "10"
                    End If

                    ' The block ends at the last row or where the next row has a different order
                    ' type or payment method. For rows (8,Cash,A), (8,Cash,B), (8,Credit,A) the
                    ' block ends after the second row and again after the third.
                    If J + 1 = DT.Rows.Count Then
                        Add_New = True
                    ElseIf Past_CodeInv <> DT.Rows(J + 1).Item("SCodeInv").ToString Then
                        Add_New = True
                    ElseIf Past_PayE <> DT.Rows(J + 1).Item("PayE").ToString Then
                        Add_New = True
                    Else
                        Add_New = False
                    End If

                    If Add_New = True Then

                        ' The paid and unpaid amounts are reset for each block.
                        LRange1 = 0
                        LRange2 = 0
                        LRange3 = 0

                        ' Per-block invoice totals from Stock_F for the same date, CodeInv and
                        ' PayE: SolH is the discount, MVAT the VAT, SolOther the extra. SolD,
                        ' SolPay minus SolD, and SolNet minus SolPay give cash paid, card paid and
                        ' unpaid; SolNet 100, SolPay 60, SolD 40 gives 40, 20 and 40.
                        SJ1 = "Select Sum(SolH) AS SSolH, Sum(MVAT) AS SMVAT, Sum(SolOther) AS SSolOther, Sum(SolD) AS SSolD, Sum(SolPay - SolD) AS Credit, Sum(SolNet - SolPay) AS Debit From Stock_F" & SWhere & " And CodeInv = " & NewCodeInv & " And PayE = '" & Replace(Past_PayE, "'", "''") & "'"

                        ' Reuses the command object created for the grouped query, changing only
                        ' its text; the aggregate returns a single row, so one Read is enough.
                        If DatabaseType = 0 Then

                            GSQLCmd.CommandText = SJ1

                            GDR = GSQLCmd.ExecuteReader

                            GDR.Read()

                            ' Adds a Discount row with the amount negated, so an SSolH of 5.5
                            ' becomes -5.5. Its rate is 0, so SumNumbers adds no VAT for it, and
                            ' it takes the block's payment method.
                            If Math.Round(GDR.Item("SSolH"), Users_Digits) <> 0 Then

                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = -Math.Round(GDR.Item("SSolH"), Users_Digits)
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "Discount"

                                If DT.Rows(J).Item("PayE").ToString = "Cash" Then
                                    DG(4, NowNum).Value = "Cash"
                                    DG(6, NowNum).Value = 0
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Credit" Then
                                    DG(4, NowNum).Value = "Credit Card"
                                    DG(6, NowNum).Value = 1
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Debit" Then
                                    DG(4, NowNum).Value = "Credit"
                                    DG(6, NowNum).Value = 2
                                End If

                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            ' Adds a VAT row; SumNumbers adds any row noted "VAT" straight into
                            ' the VAT total.
                            If Math.Round(GDR.Item("SMVAT"), Users_Digits) <> 0 Then

                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = Math.Round(GDR.Item("SMVAT"), Users_Digits)
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "VAT"

                                If DT.Rows(J).Item("PayE").ToString = "Cash" Then
                                    DG(4, NowNum).Value = "Cash"
                                    DG(6, NowNum).Value = 0
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Credit" Then
                                    DG(4, NowNum).Value = "Credit Card"
                                    DG(6, NowNum).Value = 1
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Debit" Then
                                    DG(4, NowNum).Value = "Credit"
                                    DG(6, NowNum).Value = 2
                                End If

                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            ' Adds an Extra row for the block's extra charges, with rate 0 and the
                            ' block's payment method.
                            If Math.Round(GDR.Item("SSolOther"), Users_Digits) <> 0 Then

                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = Math.Round(GDR.Item("SSolOther"), Users_Digits)
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "Extra"

                                If DT.Rows(J).Item("PayE").ToString = "Cash" Then
                                    DG(4, NowNum).Value = "Cash"
                                    DG(6, NowNum).Value = 0
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Credit" Then
                                    DG(4, NowNum).Value = "Credit Card"
                                    DG(6, NowNum).Value = 1
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Debit" Then
                                    DG(4, NowNum).Value = "Credit"
                                    DG(6, NowNum).Value = 2
                                End If

                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            ' Credit blocks only: the cash part that was actually paid becomes its
                            ' own row with cash payment code 0, so SumNumbers counts it under
                            ' Money.
                            If Math.Round(GDR.Item("SSolD"), Users_Digits) <> 0 And DT.Rows(J).Item("PayE").ToString = "Debit" Then

                                LRange1 = Math.Round(GDR.Item("SSolD"), Users_Digits)
                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = LRange1
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "Cash Paid"
                                DG(4, NowNum).Value = "Cash"
                                DG(6, NowNum).Value = 0
                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            ' Credit blocks only: the part paid by card, with payment code 1, so
                            ' it counts under SolM.
                            If Math.Round(GDR.Item("Credit"), Users_Digits) <> 0 And DT.Rows(J).Item("PayE").ToString = "Debit" Then

                                LRange2 = Math.Round(GDR.Item("Credit"), Users_Digits)
                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = LRange2
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "Credit Card Paid"
                                DG(4, NowNum).Value = "Credit Card"
                                DG(6, NowNum).Value = 1
                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            ' Credit blocks only: the unpaid rest. SumNumbers adds only rows with
                            ' code 2 and the note "UnPaid" into RMoney.
                            If Math.Round(GDR.Item("Debit"), Users_Digits) <> 0 And DT.Rows(J).Item("PayE").ToString = "Debit" Then

                                LRange3 = Math.Round(GDR.Item("Debit"), Users_Digits)
                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = LRange3
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "UnPaid"
                                DG(4, NowNum).Value = "Credit"
                                DG(6, NowNum).Value = 2
                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            ' The reader is closed so the connection is free for the next
                            ' ExecuteReader in this loop.
                            GDR.Close()
                        ElseIf DatabaseType = 1 Then

                            ' Access path, identical to the SQL Server path above apart from the
                            ' command and reader objects.
                            AccessCmd.CommandText = SJ1

                            AccessDR = AccessCmd.ExecuteReader

                            AccessDR.Read()

                            If Math.Round(AccessDR.Item("SSolH"), Users_Digits) <> 0 Then

                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = -Math.Round(AccessDR.Item("SSolH"), Users_Digits)
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "Discount"

                                If DT.Rows(J).Item("PayE").ToString = "Cash" Then
                                    DG(4, NowNum).Value = "Cash"
                                    DG(6, NowNum).Value = 0
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Credit" Then
                                    DG(4, NowNum).Value = "Credit Card"
                                    DG(6, NowNum).Value = 1
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Debit" Then
                                    DG(4, NowNum).Value = "Credit"
                                    DG(6, NowNum).Value = 2
                                End If

                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            If Math.Round(AccessDR.Item("SMVAT"), Users_Digits) <> 0 Then

                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = Math.Round(AccessDR.Item("SMVAT"), Users_Digits)
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "VAT"

                                If DT.Rows(J).Item("PayE").ToString = "Cash" Then
                                    DG(4, NowNum).Value = "Cash"
                                    DG(6, NowNum).Value = 0
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Credit" Then
                                    DG(4, NowNum).Value = "Credit Card"
                                    DG(6, NowNum).Value = 1
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Debit" Then
                                    DG(4, NowNum).Value = "Credit"
                                    DG(6, NowNum).Value = 2
                                End If

                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            If Math.Round(AccessDR.Item("SSolOther"), Users_Digits) <> 0 Then

                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = Math.Round(AccessDR.Item("SSolOther"), Users_Digits)
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "Extra"

                                If DT.Rows(J).Item("PayE").ToString = "Cash" Then
                                    DG(4, NowNum).Value = "Cash"
                                    DG(6, NowNum).Value = 0
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Credit" Then
                                    DG(4, NowNum).Value = "Credit Card"
                                    DG(6, NowNum).Value = 1
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Debit" Then
                                    DG(4, NowNum).Value = "Credit"
                                    DG(6, NowNum).Value = 2
                                End If

                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            If Math.Round(AccessDR.Item("SSolD"), Users_Digits) <> 0 And DT.Rows(J).Item("PayE").ToString = "Debit" Then

                                LRange1 = Math.Round(AccessDR.Item("SSolD"), Users_Digits)
                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = LRange1
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "Cash Paid"
                                DG(4, NowNum).Value = "Cash"
                                DG(6, NowNum).Value = 0
                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            If Math.Round(AccessDR.Item("Credit"), Users_Digits) <> 0 And DT.Rows(J).Item("PayE").ToString = "Debit" Then

                                LRange2 = Math.Round(AccessDR.Item("Credit"), Users_Digits)
                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = LRange2
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "Credit Card Paid"
                                DG(4, NowNum).Value = "Credit Card"
                                DG(6, NowNum).Value = 1
                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            If Math.Round(AccessDR.Item("Debit"), Users_Digits) <> 0 And DT.Rows(J).Item("PayE").ToString = "Debit" Then

                                LRange3 = Math.Round(AccessDR.Item("Debit"), Users_Digits)
                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = LRange3
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "UnPaid"
                                DG(4, NowNum).Value = "Credit"
                                DG(6, NowNum).Value = 2
                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            AccessDR.Close()
                        ElseIf DatabaseType = 2 Then

                            ' MySQL path, identical to the SQL Server path apart from the command
                            ' and reader objects.
                            MySQLCmd.CommandText = SJ1

                            MyDR = MySQLCmd.ExecuteReader

                            MyDR.Read()

                            If Math.Round(MyDR.Item("SSolH"), Users_Digits) <> 0 Then

                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = -Math.Round(MyDR.Item("SSolH"), Users_Digits)
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "Discount"

                                If DT.Rows(J).Item("PayE").ToString = "Cash" Then
                                    DG(4, NowNum).Value = "Cash"
                                    DG(6, NowNum).Value = 0
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Credit" Then
                                    DG(4, NowNum).Value = "Credit Card"
                                    DG(6, NowNum).Value = 1
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Debit" Then
                                    DG(4, NowNum).Value = "Credit"
                                    DG(6, NowNum).Value = 2
                                End If

                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            If Math.Round(MyDR.Item("SMVAT"), Users_Digits) <> 0 Then

                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = Math.Round(MyDR.Item("SMVAT"), Users_Digits)
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "VAT"

                                If DT.Rows(J).Item("PayE").ToString = "Cash" Then
                                    DG(4, NowNum).Value = "Cash"
                                    DG(6, NowNum).Value = 0
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Credit" Then
                                    DG(4, NowNum).Value = "Credit Card"
                                    DG(6, NowNum).Value = 1
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Debit" Then
                                    DG(4, NowNum).Value = "Credit"
                                    DG(6, NowNum).Value = 2
                                End If

                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            If Math.Round(MyDR.Item("SSolOther"), Users_Digits) <> 0 Then

                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = Math.Round(MyDR.Item("SSolOther"), Users_Digits)
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "Extra"

                                If DT.Rows(J).Item("PayE").ToString = "Cash" Then
                                    DG(4, NowNum).Value = "Cash"
                                    DG(6, NowNum).Value = 0
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Credit" Then
                                    DG(4, NowNum).Value = "Credit Card"
                                    DG(6, NowNum).Value = 1
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Debit" Then
                                    DG(4, NowNum).Value = "Credit"
                                    DG(6, NowNum).Value = 2
                                End If

                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            If Math.Round(MyDR.Item("SSolD"), Users_Digits) <> 0 And DT.Rows(J).Item("PayE").ToString = "Debit" Then

                                LRange1 = Math.Round(MyDR.Item("SSolD"), Users_Digits)
                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = LRange1
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "Cash Paid"
                                DG(4, NowNum).Value = "Cash"
                                DG(6, NowNum).Value = 0
                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            If Math.Round(MyDR.Item("Credit"), Users_Digits) <> 0 And DT.Rows(J).Item("PayE").ToString = "Debit" Then

                                LRange2 = Math.Round(MyDR.Item("Credit"), Users_Digits)
                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = LRange2
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "Credit Card Paid"
                                DG(4, NowNum).Value = "Credit Card"
                                DG(6, NowNum).Value = 1
                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            If Math.Round(MyDR.Item("Debit"), Users_Digits) <> 0 And DT.Rows(J).Item("PayE").ToString = "Debit" Then

                                LRange3 = Math.Round(MyDR.Item("Debit"), Users_Digits)
                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = LRange3
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "UnPaid"
                                DG(4, NowNum).Value = "Credit"
                                DG(6, NowNum).Value = 2
                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            MyDR.Close()
                        End If

                    End If

                Next

                ' Empties DT so the next Ref or print starts with no leftover rows.
                DT.Clear()

            End If

            ' Clears every table held in DS.
            DS.Clear()

            Is_SP = True

        End With

        ' Updates the button states for the new row count, then recomputes all totals from the
        ' grid.
        S_Enabled()
        SumNumbers()

    End Sub


    ''' <summary>
    ''' Copies the open overlay editor's value into the cell at Col, Row (the remembered LastCol,
    ''' LastRow), hides the editor and clears bDoNotEdit.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Int32, ByVal Row As Int32)
        On Error Resume Next
        Dim j As Int32 : Dim Q As DataGridView = DG
        If Text1.Visible = True Then
            ' The amount and rate columns are stored as numbers through Val, which reads up to the
            ' first character that is not part of a number, so "12.5x" becomes 12.5. Only these
            ' two columns recompute the totals here.
            If Col = 2 Or Col = 3 Then
                Q.Item(Col, Row).Value = Val(Text1.Text) : SumNumbers()
            Else
                Q.Item(Col, Row).Value = Text1.Text
            End If
            Text1.Visible = False
        ElseIf ACombo1.Visible = True Then
            ' The combo text is accepted only if it equals one of the listed items exactly;
            ' otherwise the cell is left unchanged, but the editor is still hidden.
            For j = 0 To ACombo1.Items.Count - 1
                If ACombo1.Text = ACombo1.Items(j) Then
                    Q.Item(Col, Row).Value = ACombo1.Text
                    ' Keeps the hidden code columns in step with the label: order type labels set
                    ' column 5 to "08", "09" or "10", and payment labels set column 6 to 0, 1 or
                    ' 2.
                    If Q.Item(Col, Row).Value = "Eat in" Then
                        Q.Item(5, Row).Value = "08"
                    ElseIf Q.Item(Col, Row).Value = "Takeaway" Then
                        Q.Item(5, Row).Value = "09"
                    ElseIf Q.Item(Col, Row).Value = "Delivery" Then
                        Q.Item(5, Row).Value = "10"
                    ElseIf Q.Item(Col, Row).Value = "Cash" Then
                        Q.Item(6, Row).Value = CInt(0)
                    ElseIf Q.Item(Col, Row).Value = "Credit Card" Then
                        Q.Item(6, Row).Value = CInt(1)
                    ElseIf Q.Item(Col, Row).Value = "Credit" Then
                        Q.Item(6, Row).Value = CInt(2)
                    End If
                    SumNumbers()
                End If
            Next : ACombo1.Visible = False
        End If : bDoNotEdit = False : Q = Nothing
    End Sub

    ''' <summary>
    ''' Opens an editor over the current cell: A = 1 for the combo, A = 2 for the text box. Grid
    ''' cell coordinates are shifted by the grid's position to get form coordinates. The combo is
    ''' limited to 20 characters; the text box allows 255 on the note column and 12 elsewhere.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        ' The flag and the target cell are recorded before the editor appears, so a click on the
        ' grid commits the edit to this cell.
        bDoNotEdit = True : LastRow = DG.CurrentCell.RowIndex : LastCol = DG.CurrentCell.ColumnIndex
        If A = 1 Then
            Dim Cell As DataGridViewCell = DG.CurrentCell
            Dim pos As System.Drawing.Rectangle = DG.GetCellDisplayRectangle(Cell.ColumnIndex, Cell.RowIndex, True)
            ACombo1.MaxLength = 20
            ACombo1.Size = DG.CurrentCell.Size
            ACombo1.Left = pos.Left + DG.Left
            ACombo1.Top = pos.Top + DG.Top
            ACombo1.BackColor = DG.CurrentCell.Style.BackColor
            ACombo1.ForeColor = DG.CurrentCell.Style.ForeColor
            ACombo1.Visible = True
            ACombo1.Focus()
        ElseIf A = 2 Then
            Dim Cell As DataGridViewCell = DG.CurrentCell
            Dim pos As System.Drawing.Rectangle = DG.GetCellDisplayRectangle(Cell.ColumnIndex, Cell.RowIndex, True)
            If LastCol = 1 Then
                Text1.MaxLength = 255
            Else
                Text1.MaxLength = 12
            End If : Text1.Size = DG.CurrentCell.Size
            Text1.Left = pos.Left + DG.Left
            Text1.Top = pos.Top + DG.Top
            Text1.BackColor = DG.CurrentCell.Style.BackColor
            Text1.ForeColor = DG.CurrentCell.Style.ForeColor
            Text1.Visible = True : Text1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Starts an edit only if Users_Check(22) allows it. KeyCode is the typed character from
    ''' DG_KeyPress, or the F2 key code passed as a character by DG_KeyDown. Enter (13) and Escape
    ''' do nothing here, because the key handlers deal with them.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Int32, ByVal Row As Int32)
        On Error Resume Next
        If Users_Check(22) = False Then Exit Sub
        If Asc(KeyCode) <> 13 And Asc(KeyCode) <> Keys.Escape Then
            ' F2 opens the editor holding the cell's current value; for the text box, End puts the
            ' caret after the existing text.
            If Asc(KeyCode) = Keys.F2 Then
                If Col = 0 Then
                    ACombo1.Items.Clear() : ACombo1.Items.Add("Eat in") : ACombo1.Items.Add("Takeaway")
                    ACombo1.Items.Add("Delivery") : Activation_Item(1) : ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 4 Then
                    ACombo1.Items.Clear() : ACombo1.Items.Add("Cash") : ACombo1.Items.Add("Credit Card")
                    ACombo1.Items.Add("Credit") : Activation_Item(1) : ACombo1.Text = DG.Item(Col, Row).Value
                Else
                    Activation_Item(2) : Text1.Text = DG.Item(Col, Row).Value : SendKeys.Send("{End}")
                End If
            Else
                ' A typed character opens an empty editor, and SendKeys sends the character again
                ' so that it lands as the first character in the editor that now has focus.
                If Col = 0 Then
                    ACombo1.Items.Clear() : ACombo1.Items.Add("Eat in") : ACombo1.Items.Add("Takeaway")
                    ACombo1.Items.Add("Delivery") : Activation_Item(1) : ACombo1.Text = ""
                    SendKeys.Send(KeyCode)
                ElseIf Col = 4 Then
                    ACombo1.Items.Clear() : ACombo1.Items.Add("Cash") : ACombo1.Items.Add("Credit Card")
                    ACombo1.Items.Add("Credit") : Activation_Item(1) : ACombo1.Text = ""
                    SendKeys.Send(KeyCode)
                Else
                    Activation_Item(2) : Text1.Text = "" : SendKeys.Send(KeyCode) : SendKeys.Send("{End}")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Printing, export, merging (P02) and saving need at least one row. Both prints and the export
    ''' also need a report number, and the P10 slip reads saved Stock_J lines by T_NumRec. CmdSave
    ''' is shown or hidden according to ELVIZA22.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        If DG.RowCount > 0 Then
            P02.Enabled = True : P06.Enabled = True
            P09.Enabled = True : P10.Enabled = True
            CmdSave.Enabled = True
        Else
            P02.Enabled = False : P06.Enabled = False
            P09.Enabled = False : P10.Enabled = False
            CmdSave.Enabled = False
        End If
        If NumInv.Text = "" Then P06.Enabled = False : P09.Enabled = False : P10.Enabled = False
        CmdSave.Visible = ELVIZA22
    End Sub

    ''' <summary>
    ''' Recomputes every total from the grid: per order type by column 5, per payment method by
    ''' column 6, the VAT total, NoVAT and COLDSTARTER. Results are rounded to Users_Digits, and the
    ''' status labels are updated even when the grid is empty.
    ''' </summary>
    Private Sub SumNumbers()
        On Error Resume Next
        Dim j As Int32
        ' Starts from zero on each call, so the results never depend on an earlier run.
        Money.Text = 0 : SolM.Text = 0 : RMoney.Text = 0 : COLDSTARTER = 0
        NoInv.Text = 0 : Total.Text = 0 : Eatin = 0 : Takeaway = 0 : Delivery = 0 : NoVAT = 0
        If DG.RowCount > 0 Then
            For j = 0 To DG.RowCount - 1
                If DG.Item(5, j).Value = "08" Then
                    Eatin = Eatin + Val(DG.Item(2, j).Value)
                ElseIf DG.Item(5, j).Value = "09" Then
                    Takeaway = Takeaway + Val(DG.Item(2, j).Value)
                ElseIf DG.Item(5, j).Value = "10" Then
                    Delivery = Delivery + Val(DG.Item(2, j).Value)
                End If
                ' An empty payment code reads as 0 through Val, so such a row is counted as cash.
                If Val(DG.Item(6, j).Value) = 0 Then
                    'Cash
                    Money.Text = Val(Money.Text) + Val(DG.Item(2, j).Value)
                ElseIf Val(DG.Item(6, j).Value) = 1 Then
                    'Credit Card
                    SolM.Text = Val(SolM.Text) + Val(DG.Item(2, j).Value)
                ElseIf Val(DG.Item(6, j).Value) = 2 And DG.Item(1, j).Value = "UnPaid" Then
                    'Credit
                    RMoney.Text = Val(RMoney.Text) + Val(DG.Item(2, j).Value)
                End If
                ' The VAT total adds amount times rate divided by 100 for each row (50 at 20 adds
                ' 10), and then adds the amounts of rows noted "VAT" directly.
                NoInv.Text = Val(NoInv.Text) + (Val(DG.Item(2, j).Value) * Val(DG.Item(3, j).Value)) / 100
                If DG.Item(1, j).Value = "VAT" Then NoInv.Text = Val(NoInv.Text) + Val(DG.Item(2, j).Value)
                ' Adds every rate-0 row that is not Discount, VAT or Extra to NoVAT; this includes
                ' the paid and unpaid split rows that Ref adds at rate 0.
                If Val(DG.Item(3, j).Value) = 0 And DG.Item(1, j).Value <> "Discount" And DG.Item(1, j).Value <> "VAT" And DG.Item(1, j).Value <> "Extra" _
                Then NoVAT = NoVAT + Val(DG.Item(2, j).Value)
                ' COLDSTARTER totals Takeaway and Delivery rows noted "COLD STARTER"; CmdSave
                ' stores it in NoInvE.
                If (DG.Item(5, j).Value = "09" Or DG.Item(5, j).Value = "10") And DG.Item(1, j).Value = "COLD STARTER" Then
                    COLDSTARTER = Val(COLDSTARTER) + Val(DG.Item(2, j).Value)
                End If
            Next : NoVAT = Math.Round(NoVAT, Users_Digits) : Eatin = Math.Round(Eatin, Users_Digits)
            Takeaway = Math.Round(Takeaway, Users_Digits) : Delivery = Math.Round(Delivery, Users_Digits)
            SolM.Text = Math.Round(Val(SolM.Text), Users_Digits)
            Money.Text = Math.Round(Val(Money.Text), Users_Digits)
            COLDSTARTER = Math.Round(Val(COLDSTARTER), Users_Digits)
            RMoney.Text = Math.Round(Val(RMoney.Text), Users_Digits)
            ' The grand total is the sum of the three payment boxes, not of the per-type totals:
            ' Money 40, SolM 20 and RMoney 40 give 100.
            Total.Text = Math.Round(Val(Money.Text) + Val(SolM.Text) + Val(RMoney.Text), Users_Digits)
            NoInv.Text = Math.Round(Val(NoInv.Text), Users_Digits)
        End If : SEatin.Text = "Eat in : " & Eatin : STakeaway.Text = "Takeaway : " & Takeaway : SDelivery.Text = "Delivery : " & Delivery
    End Sub

    ''' <summary>
    ''' KeyPreview lets the form see keys before the grid: F5 reloads, and Insert adds a line below
    ''' the current one if the user may edit.
    ''' </summary>
    Private Sub FrmIAE33_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F5 Then
            Call Ref()
        ElseIf e.KeyCode = Keys.Insert And Users_Check(22) = True Then
            If DG.RowCount > 0 Then
                ' The new row copies the order type and payment columns (0, 4, 5, 6) from the row
                ' above, and leaves note, amount and rate empty.
                DG.Rows.Insert(DG.CurrentRow.Index + 1)
                DG.Item(0, DG.CurrentRow.Index + 1).Value = DG.Item(0, DG.CurrentRow.Index).Value
                DG.Item(4, DG.CurrentRow.Index + 1).Value = DG.Item(4, DG.CurrentRow.Index).Value
                DG.Item(5, DG.CurrentRow.Index + 1).Value = DG.Item(5, DG.CurrentRow.Index).Value
                DG.Item(6, DG.CurrentRow.Index + 1).Value = DG.Item(6, DG.CurrentRow.Index).Value
                DG.CurrentCell = DG.Rows.Item(DG.CurrentRow.Index + 1).Cells(DG.CurrentCell.ColumnIndex)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Read_Text fills NumInv from ACC_S.NumInv, and an empty item is added so SDate_ValueChanged
    ''' can select "no saved report". Is_SP is back on before SDate is set, so a date change here
    ''' can load that day's report.
    ''' </summary>
    Private Sub FrmIAE33_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False : Call Read_Text(NumInv, "ACC_S", "NumInv") : NumInv.Items.Add("")
        Is_SP = True : SDate.Value = Now.Date
    End Sub

    ''' <summary>
    ''' Empties the shared table when the form closes.
    ''' </summary>
    Private Sub FrmIAE33_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call DT.Clear()
    End Sub

    ''' <summary>
    ''' Enter commits and moves to the cell given by CCell, where -1 means the next row at the
    ''' column CCell returns for -1. Escape drops the edit. Up and Down commit, then send the arrow
    ''' key on to the grid.
    ''' </summary>
    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus() : i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    DG.CurrentCell = DG.Rows.Item(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                Else
                    DG.CurrentCell = DG.Rows.Item(DG.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False : Text1.Visible = False : DG.Focus()
            Case Keys.Up
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus() : SendKeys.Send("{Up}")
            Case Keys.Down
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus() : SendKeys.Send("{Down}")
        End Select
    End Sub

    ''' <summary>
    ''' Same behaviour as the text editor for Enter and Escape; arrow keys are left to the combo so
    ''' it can change its selection.
    ''' </summary>
    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus() : i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    DG.CurrentCell = DG.Rows.Item(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                Else
                    DG.CurrentCell = DG.Rows.Item(DG.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False : ACombo1.Visible = False : DG.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' With rows present: F2 starts an edit, F8 deletes the current row and recomputes, and F4 on
    ''' column 0 or 4 opens the combo with the cell's value. Enter is suppressed and moves to the
    ''' cell that CCell gives.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If DG.RowCount > 0 Then
            If e.KeyCode = Keys.F2 Then
                Call pEditGrid(Chr(e.KeyCode), Me.DG.CurrentCell.ColumnIndex, Me.DG.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.F8 And Users_Check(22) = True Then
                DG.Rows.RemoveAt(DG.CurrentRow.Index) : Call SumNumbers()
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 0 And Users_Check(22) = True Then
                ACombo1.Items.Clear() : ACombo1.Items.Add("Eat in") : ACombo1.Items.Add("Takeaway")
                ACombo1.Items.Add("Delivery") : Activation_Item(1) : ACombo1.Text = DG.Item(0, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 4 And Users_Check(22) = True Then
                ACombo1.Items.Clear() : ACombo1.Items.Add("Cash") : ACombo1.Items.Add("Credit Card") : ACombo1.Items.Add("Credit")
                Activation_Item(1) : ACombo1.Text = DG.Item(4, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.Enter Then
                e.SuppressKeyPress = True : i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    DG.CurrentCell = DG.Rows.Item(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                Else
                    DG.CurrentCell = DG.Rows.Item(DG.CurrentRow.Index).Cells(i)
                End If
                ' DoEvents lets the grid process the change of current cell before the key event
                ' returns.
                Application.DoEvents()
            End If
        End If
    End Sub

    ''' <summary>
    ''' A double click on the order type or payment column opens the matching combo with that cell's
    ''' current value, if the user may edit.
    ''' </summary>
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.CurrentCell.ColumnIndex = 0 And Users_Check(22) = True Then
            ACombo1.Items.Clear() : ACombo1.Items.Add("Eat in") : ACombo1.Items.Add("Takeaway")
            ACombo1.Items.Add("Delivery") : Activation_Item(1) : ACombo1.Text = DG.Item(0, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 4 And Users_Check(22) = True Then
            ACombo1.Items.Clear() : ACombo1.Items.Add("Cash") : ACombo1.Items.Add("Credit Card") : ACombo1.Items.Add("Credit")
            Activation_Item(1) : ACombo1.Text = DG.Item(4, DG.CurrentRow.Index).Value
        End If
    End Sub

    ''' <summary>
    ''' Clicking the grid while an editor is open commits that editor to the cell where editing
    ''' started, not to the cell that was clicked.
    ''' </summary>
    Private Sub DG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        On Error Resume Next
        If bDoNotEdit = True Then Call PSetCellValue(LastCol, LastRow)
    End Sub

    ''' <summary>
    ''' Every typed character is sent to pEditGrid, so typing on a cell starts an edit there.
    ''' </summary>
    Private Sub DG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG.KeyPress
        On Error Resume Next
        Call pEditGrid(e.KeyChar, Me.DG.CurrentCell.ColumnIndex, Me.DG.CurrentCell.RowIndex)
    End Sub

    ''' <summary>
    ''' Runs on each cell formatting event and resets the grid colours: cyan rows alternating with
    ''' white.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        'Highlight alternate cell backcolor
        ' Set the backcolor for every other row.
        DG.DefaultCellStyle.BackColor = Color.Cyan
        ' Set the alternating backcolor.
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' String field used as a number through Val; SumNumbers fills it and CmdSave writes it to
    ''' NoInvE.
    ''' </summary>
    Dim COLDSTARTER$

    ''' <summary>
    ''' After a yes/no confirmation, CmdSave may first delete the day's source invoices, then writes
    ''' the grid to Stock_J under a new or existing ACC_S record. The closing update stores the VAT
    ''' total in NoInv, COLDSTARTER in NoInvE, the payment totals in Total, Money, RMoney and SolM,
    ''' and Eatin, Takeaway, Delivery and NoVAT in Code1, Name1, Code2 and Name2. On Error Resume
    ''' Next skips any failing statement and carries on.
    ''' </summary>
    Private Sub CmdSave_Click(sender As Object, e As System.EventArgs) Handles CmdSave.Click
        On Error Resume Next
        ' Answering No leaves everything unchanged.
        If MsgBox(LMessage(31), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = vbNo Then Exit Sub
        Cursor = Cursors.WaitCursor : Call Open_Net()
        ' ================================================== Logical \ Stock_F
        Dim N%, K%, M%
        ' If Users_EmpChk(99) allows it, every Stock_F invoice for the date with CodeInv 8 or
        ' above (the same filter as Reading_Record) is undone line by line and deleted.
        If Users_EmpChk(99) = True Then
            If DatabaseType = 0 Then
                Call Read_To_DataSet("SELECT * FROM [Stock_F] Where [Date] = '" & Format(SDate.Value, R_Date) & "' And [CodeInv] >= 8", "Stock_F", DS)
            ElseIf DatabaseType = 1 Then
                Call Read_To_DataSet("SELECT * FROM [Stock_F] Where [Date] = #" & Format(SDate.Value, R_Date) & "# And [CodeInv] >= 8", "Stock_F", DS)
            ElseIf DatabaseType = 2 Then
                Call Read_To_DataSet("SELECT * FROM [Stock_F] Where [Date] = '" & Format(SDate.Value, R_Date) & "' And [CodeInv] >= 8", "Stock_F", DS)
            End If
            For N = 0 To DS.Tables("Stock_F").Rows.Count - 1
                T_NumRec = DS.Tables("Stock_F").Rows(N).Item("Number").ToString
                Call Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & T_NumRec & " Order By [Num]", "Stock_G", DS)
                For K = 0 To DS.Tables("Stock_G").Rows.Count - 1
                    ' Lines with an empty TypeE, which are the ones Ref aggregates, go through
                    ' Remove_Items_Balance with the invoice's money fields; the other lines go
                    ' through Remove_Items_Gather with their Gather value.
                    If DS.Tables("Stock_G").Rows(K).Item("TypeE").ToString = "" Then
                        Call Remove_Items_Balance(DS.Tables("Stock_F").Rows(N).Item("NoInv").ToString, DS.Tables("Stock_F").Rows(N).Item("Money").ToString, _
                                                   DS.Tables("Stock_F").Rows(N).Item("SolM").ToString, DS.Tables("Stock_F").Rows(N).Item("Total").ToString, _
                                                   DS.Tables("Stock_F").Rows(N).Item("SolOther").ToString, DS.Tables("Stock_F").Rows(N).Item("SolH").ToString, _
                                                    DS.Tables("Stock_F").Rows(N).Item("Send").ToString, _
                                                   DS.Tables("Stock_G").Rows(K).Item("Code").ToString, DS.Tables("Stock_G").Rows(K).Item("Stock").ToString, _
                                                   DS.Tables("Stock_G").Rows(K).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(K).Item("Color").ToString, DS.Tables("Stock_G").Rows(K).Item("Type").ToString, _
                                                   DS.Tables("Stock_G").Rows(K).Item("Qty").ToString, DS.Tables("Stock_G").Rows(K).Item("Total").ToString, DS.Tables("Stock_G").Rows(K).Item("SolRet").ToString, _
                                                   DS.Tables("Stock_F").Rows(N).Item("Number").ToString)
                    Else
                        Call Remove_Items_Gather(DS.Tables("Stock_F").Rows(N).Item("NoInv").ToString, DS.Tables("Stock_F").Rows(N).Item("Money").ToString, _
                                                   DS.Tables("Stock_F").Rows(N).Item("SolM").ToString, DS.Tables("Stock_F").Rows(N).Item("Send").ToString, _
                                                   DS.Tables("Stock_G").Rows(K).Item("Code").ToString, DS.Tables("Stock_G").Rows(K).Item("Stock").ToString, _
                                                   DS.Tables("Stock_G").Rows(K).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(K).Item("Color").ToString, DS.Tables("Stock_G").Rows(K).Item("Type").ToString, _
                                                   DS.Tables("Stock_G").Rows(K).Item("Qty").ToString, DS.Tables("Stock_G").Rows(K).Item("Total").ToString, _
                                                   DS.Tables("Stock_G").Rows(K).Item("Gather").ToString, _
                                                   DS.Tables("Stock_F").Rows(N).Item("Number").ToString)
                    End If
                Next
                DS.Tables("Stock_G").Clear()
                ' Deletes the invoice's Stock_D, Stock_F and Stock_G rows by its number; the
                ' Stock_D delete also requires NumInv to be non-zero.
                Call Data_Delete("Stock_D", " Where [NumInv] <> 0 And [NumInv] = " & T_NumRec)
                Call Data_Delete("Stock_F", " Where [Number] = " & T_NumRec)
                Call Data_Delete("Stock_G", " Where [Number] = " & T_NumRec)
            Next
            DS.Tables("Stock_F").Clear()
        End If
        ' ================================================== Logical \ ACC_S
        If NumInv.Text <> "" Then ' Write
            ' Looks up an existing saved report by its text label.
            Call Read_To_DataSet("SELECT * FROM [ACC_S] Where [NumInv] = '" & Replace(NumInv.Text, "'", "''") & "'", "ACC_S", DS)
            If DS.Tables("ACC_S").Rows.Count > 0 Then ' Write
                ' Reuses the report's NumB and Number, and deletes its old Stock_J lines so the
                ' rewrite replaces them instead of adding to them.
                i = DS.Tables("ACC_S").Rows(0).Item("NumB").ToString
                T_NumRec = DS.Tables("ACC_S").Rows(0).Item("Number").ToString
                Call Data_Delete("Stock_J", " Where [NumInv] = " & T_NumRec)
            Else ' New Writing To DataBase
                ' A T_NumRec of 0 marks a report that has not been saved yet.
                T_NumRec = 0 : i = 0
            End If
            DS.Clear()
        Else ' New Writing To DataBase
            ' No label at all also means a new report.
            T_NumRec = 0 : i = 0
        End If

        If T_NumRec = 0 Then ' New Writing To DataBase
            ' i goes to Read_NumB_ACC_S, and Add_Rec_Empty creates the ACC_S record and returns
            ' its number. The label is "Z" followed by i (i = 17 gives "Z17"). It is added and
            ' selected with Is_SP off, so NumInv_SelectedIndexChanged does not run Ref and rebuild
            ' the grid before it is written.
            Call Read_NumB_ACC_S(i)
            T_NumRec = Add_Rec_Empty(5, "ACC_S") : Is_SP = False : NumInv.Items.Add("Z" & i) : NumInv.Text = "Z" & i : Is_SP = True
        End If

        ' ================================================== Logical \ Stock_J
        With DG
            ' Each grid row becomes one Stock_J line: NumDoc is the 1-based position, NumCode
            ' column 6, Code the rate from column 3, CCode column 5, Payment column 2 and Note
            ' column 1, with the date formatted by S_Date. Ref reads the same mapping back.
            For M = 0 To .RowCount - 1
                Call Data_Insert("Stock_J", "[NumInv], [NumDoc], [NumCode], [Code], [CCode], [Date], [Payment], [Note]", _
                                  T_NumRec & ", " & M + 1 & ", " & Val(.Item(6, M).Value) & ", '" & Val(.Item(3, M).Value) & "', '" & Replace(.Item(5, M).Value & "", "'", "''") & "', '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(2, M).Value) & ", '" & Replace(.Item(1, M).Value & "", "'", "''") & "'")
            Next
        End With

        ' ================================================== Logical \ ACC_S
        Call Data_UpDate("ACC_S", "[NumB] = " & i & ", [Date] = '" & Format(SDate.Value, S_Date) & "', [NumInv] = '" & Replace(NumInv.Text, "'", "''") & "', [NoInv] = '" & Val(NoInv.Text) & "', [NoInvE] = '" & Val(COLDSTARTER) & _
                         "', [Total] = " & Val(Total.Text) & ", [Money] = '" & Val(Money.Text) & "', [RMoney] = '" & Val(RMoney.Text) & "', [SolM] = " & Val(SolM.Text) & _
                         ", [Code1] = '" & Eatin & "', [Name1] = '" & Takeaway & "', [Code2] = '" & Delivery & "', [Name2] = '" & NoVAT & "'" & _
                         ", [SP] = " & Change_To_String(False) & _
                         ", [UserName] = '" & Replace(Users_UserName, "'", "''") & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & T_NumRec)

        ' ================================================== Logical \ Empty
        Cursor = Cursors.Default : Call Close_Net()
        ' The report now has a label, so the print and export buttons become available.
        Call S_Enabled()
    End Sub
    ''' <summary>
    ''' Closes the form.
    ''' </summary>
    Private Sub P01_Click(sender As Object, e As System.EventArgs) Handles P01.Click
        Close()
    End Sub
    ''' <summary>
    ''' Merges Delivery lines into matching earlier lines and removes rows whose amount ends up
    ''' zero. The outer loop walks up from the bottom and stops at the first row that is not
    ''' Delivery; Ref sorts by order code, so its Delivery rows sit at the bottom.
    ''' </summary>
    Private Sub P02_Click(sender As Object, e As System.EventArgs) Handles P02.Click
        On Error Resume Next
        Dim N%, K%, M%
        With DG
            For N = .RowCount - 1 To 0 Step -1
                If .Item(5, N).Value = "10" And N > 0 Then
                    For K = N - 1 To 0 Step -1
                        ' The target must not be Eat in and must match payment code, payment
                        ' label, rate and note. Takeaway "Pizza" cash 30 plus Delivery "Pizza"
                        ' cash 12 gives 42 on the Takeaway row. The Delivery row is then set to 0,
                        ' so any further matches above it add nothing.
                        If .Item(5, K).Value <> "08" And .Item(6, N).Value = .Item(6, K).Value And .Item(4, N).Value = .Item(4, K).Value And .Item(3, N).Value = .Item(3, K).Value And .Item(1, N).Value = .Item(1, K).Value Then
                            .Item(2, K).Value = Math.Round(Val(.Item(2, K).Value) + Val(.Item(2, N).Value), CInt(Users_Digits))
                            .Item(2, N).Value = 0
                        End If
                    Next
                Else
                    Exit For
                End If
            Next
            ' Second pass: the current cell walks down the grid, and rows whose amount is 0 are
            ' removed.
            .CurrentCell = .Rows(0).Cells(0)
            For M = 0 To .RowCount - 1
                If .Item(2, .CurrentRow.Index).Value = 0 Then
                    .Rows.RemoveAt(.CurrentRow.Index)
                End If
                .CurrentCell = .Rows(.CurrentRow.Index + 1).Cells(0)
            Next
            ' Returns to the top row and recomputes the totals for the merged grid.
            DG.CurrentCell = DG.Rows(0).Cells(0)
            Call SumNumbers()
        End With
    End Sub

    ''' <summary>
    ''' Sets the Header and Footer used by ClassPrinterE.Print_DataGridView; the footer repeats the
    ''' per-type, payment, grand and VAT totals shown on screen.
    ''' </summary>
    Private Sub P06_Click(sender As Object, e As System.EventArgs) Handles P06.Click
        Header = "Z. Report - " & SDate.Value & " : " & NumInv.Text
        Footer = SEatin.Text & "    " & STakeaway.Text & "    " & SDelivery.Text & _
            "    Cash : " & Val(Money.Text) & "    Credit Card : " & Val(SolM.Text) & "    Credit : " & Val(RMoney.Text) & "    Grand Total : " & Val(Total.Text) & "    VAT Total : " & Val(NoInv.Text)
        Call ClassPrinterE.Print_DataGridView(DG)
    End Sub
    ''' <summary>
    ''' Reloads the current report.
    ''' </summary>
    Private Sub P07_Click(sender As Object, e As System.EventArgs) Handles P07.Click
        Call Ref()
    End Sub

    ''' <summary>
    ''' Passes the grid to the ExpExcelE dialog and shows it modally.
    ''' </summary>
    Private Sub P09_Click(sender As Object, e As System.EventArgs) Handles P09.Click
        ExpExcelE.DG = DG : ExpExcelE.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Prints the slip on the printer named in Users_Text01. The page handler is attached for this
    ''' one Print and removed afterwards, so repeated clicks do not attach it more than once.
    ''' </summary>
    Private Sub P10_Click(sender As Object, e As System.EventArgs) Handles P10.Click
        Dim PD As New Printing.PrintDocument
        With PD
            .PrinterSettings.PrinterName = Users_Text01
            AddHandler .PrintPage, AddressOf PrintPageHandler
            .Print()
            RemoveHandler .PrintPage, AddressOf PrintPageHandler
        End With
    End Sub

    ''' <summary>
    ''' Picking a report loads it, unless the change was made by code with Is_SP off.
    ''' </summary>
    Private Sub NumInv_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles NumInv.SelectedIndexChanged
        If Is_SP = True Then Call Ref()
    End Sub
    ''' <summary>
    ''' On a date change, NumInv is set to the first saved report found for that date, or to the
    ''' empty item when there is none, with Is_SP off so that no reload happens yet. Ref then runs
    ''' exactly once.
    ''' </summary>
    Private Sub SDate_ValueChanged(sender As Object, e As System.EventArgs) Handles SDate.ValueChanged
        If Is_SP = True Then
            Is_SP = False
            ' Access needs # around date literals; the other databases use quotes.
            If DatabaseType = 1 Then
                Call Read_To_DataSet("SELECT * FROM [ACC_S] Where [Date] = #" & Format(SDate.Value, R_Date) & "#", "ACC_S", DS)
            Else
                Call Read_To_DataSet("SELECT * FROM [ACC_S] Where [Date] = '" & Format(SDate.Value, R_Date) & "'", "ACC_S", DS)
            End If
            If DS.Tables("ACC_S").Rows.Count > 0 Then
                NumInv.Text = DS.Tables("ACC_S").Rows(0).Item("NumInv").ToString
            Else
                ' Selects the empty item added in Load, so Ref rebuilds the grid from that day's
                ' sales.
                NumInv.Text = ""
            End If
            DS.Clear()
            Is_SP = True
            Call Ref()
        End If
    End Sub


    ''' <summary>
    ''' Draws the Z. report slip on a single page, 265 points wide: logo or header lines, report
    ''' details, saved lines grouped by order type with their Discount, VAT and Extra subtotals and
    ''' section totals, then the payment and grand totals. The field i serves as the running
    ''' vertical position.
    ''' </summary>
    Private Sub PrintPageHandler(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        ' The page unit is set to points first; after that, any failing drawing or query step is
        ' skipped.
        On Error Resume Next
        Dim Font8 As New Font("Tahoma", 8)
        Dim Font8B As New Font("Tahoma", 8, FontStyle.Bold)
        Dim Font14B As New Font("Tahoma", 14, FontStyle.Bold)
        Dim NewMenu As Boolean
        Dim Lang As Integer
        Dim TmpTax As Double, TmpExtra As Double
        Dim TmpDis As Double
        Dim n As Integer
        ' One StringFormat is reused for all text, with its Alignment switched before each call:
        ' Near for left, Far for right, Center for centred.
        Dim SF As New StringFormat
        SF.Alignment = StringAlignment.Center
        SF.LineAlignment = StringAlignment.Center
        SF.Trimming = StringTrimming.EllipsisCharacter
        ''''''''''''''''''''''''''' Start Print Header '''''''''''''''
        If IO.File.Exists(Application.StartupPath & "\Logo.Png") Then
            ' The logo takes up the top 100 points, so text starts at y = 110 instead of 10.
            e.Graphics.DrawImage(Image.FromFile(Application.StartupPath & "\Logo.Png"), 70, 5, 135, 100)
            i = 110
        Else
            i = 10
        End If
        SF.Alignment = StringAlignment.Center
        ' The large first header line is printed only when there is no logo, since i is still 10
        ' in that case.
        If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then e.Graphics.DrawString(Users_ACC_T_Users_Header(0), Font14B, Brushes.Black, New RectangleF(5, i, 265, 20), SF) : i = i + 20
        If Users_ACC_T_Users_Header(1) <> "" Then e.Graphics.DrawString(Users_ACC_T_Users_Header(1), Font8, Brushes.Black, New RectangleF(5, i, 265, 15), SF) : i = i + 15
        If Users_ACC_T_Users_Header(2) <> "" Then e.Graphics.DrawString(Users_ACC_T_Users_Header(2), Font8, Brushes.Black, New RectangleF(5, i, 265, 15), SF) : i = i + 15
        If Users_ACC_T_Users_Header(3) <> "" Then e.Graphics.DrawString(Users_ACC_T_Users_Header(3), Font8, Brushes.Black, New RectangleF(5, i, 265, 15), SF) : i = i + 15
        If Users_ACC_T_Users_Header(4) <> "" Then e.Graphics.DrawString(Users_ACC_T_Users_Header(4), Font8, Brushes.Black, New RectangleF(5, i, 265, 15), SF) : i = i + 15
        SF.Alignment = StringAlignment.Near
        i = i + 10
        ' POS ID and date share one 20-point band, one aligned left and one right; staff and time
        ' fill the next band.
        e.Graphics.DrawString("POS ID : " & 1, Font8B, Brushes.Black, New RectangleF(5, i, 265, 20), SF)
        SF.Alignment = StringAlignment.Far
        e.Graphics.DrawString("Date : " & SDate.Value, Font8B, Brushes.Black, New RectangleF(5, i, 265, 20), SF)
        SF.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Staff ID : " & Users_UserName, Font8B, Brushes.Black, New RectangleF(5, i + 20, 265, 20), SF)
        SF.Alignment = StringAlignment.Far
        e.Graphics.DrawString("Time : " & Now.ToShortTimeString, Font8B, Brushes.Black, New RectangleF(5, i + 20, 265, 20), SF)
        ' A framed 20-point box holding the report label sits 40 points below the details.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 40, 265, 20))
        SF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Z. Report : " & NumInv.Text, Font8B, Brushes.Black, New RectangleF(5, i + 40, 265, 20), SF)

        ' Sums the saved Stock_J lines for T_NumRec by note and type code, sorted by type and then
        ' note. The slip therefore shows the last saved or loaded lines, while its section totals
        ' and payment totals come from the on-screen fields.
        If DatabaseType = 0 Then
            GSQLCmd = New SqlClient.SqlCommand("SELECT Note, Sum(Payment) AS SPayment, CCode FROM Stock_J Where NumInv = " & T_NumRec & " Group By Note, CCode Order By CCode, Note", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDb.OleDbCommand("SELECT Note, Sum(Payment) AS SPayment, CCode FROM Stock_J Where NumInv = " & T_NumRec & " Group By Note, CCode Order By CCode, Note", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT Note, Sum(Payment) AS SPayment, CCode FROM Stock_J Where NumInv = " & T_NumRec & " Group By Note, CCode Order By CCode, Note", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            MyDR.Close()
        End If
        ' Moves below the framed box, which starts 40 points down and is 20 points high.
        i = i + 60
        Lang = 0
        NewMenu = False
        SF.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Department Sales", Font8B, Brushes.Black, New RectangleF(5, i, 265, 20), SF)
        i = i + 20
        With DT
            For n = 0 To .Rows.Count - 1
                ' A new section starts whenever CCode changes; Lang starts at 0, so the first row
                ' always opens one, and the Discount, VAT and Extra accumulators are reset.
                If Lang <> Val(.Rows(n)("CCode").ToString) Then
                    Lang = Val(.Rows(n)("CCode").ToString)
                    SF.Alignment = StringAlignment.Near
                    If Lang = 8 Then 'Eat In
                        e.Graphics.DrawString("Eat in", Font8B, Brushes.Black, New RectangleF(5, i, 265, 20), SF)
                    ElseIf Lang = 9 Then ' Take Away
                        e.Graphics.DrawString("Takeaway", Font8B, Brushes.Black, New RectangleF(5, i, 265, 20), SF)
                    ElseIf Lang = 10 Then 'Delivery
                        e.Graphics.DrawString("Delivery", Font8B, Brushes.Black, New RectangleF(5, i, 265, 20), SF)
                    End If
                    i = i + 20
                    TmpDis = 0
                    TmpTax = 0
                    TmpExtra = 0
                End If
                ' Discount, VAT and Extra are held back and printed at the end of their section;
                ' every other line is printed with its name in a 185-wide left column and its
                ' amount in an 80-wide right column.
                If .Rows(n)("Note").ToString = "Discount" Then
                    TmpDis += Val(.Rows(n)("SPayment").ToString)
                ElseIf .Rows(n)("Note").ToString = "VAT" Then
                    TmpTax += Val(.Rows(n)("SPayment").ToString)
                ElseIf .Rows(n)("Note").ToString = "Extra" Then
                    TmpExtra += Val(.Rows(n)("SPayment").ToString)
                Else
                    SF.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(.Rows(n)("Note").ToString, Font8, Brushes.Black, New RectangleF(5, i, 185, 20), SF)
                    SF.Alignment = StringAlignment.Far
                    ' Negative amounts are printed as the absolute value followed by a minus sign,
                    ' so -3.2 prints as "3.20-".
                    If Val(.Rows(n)("SPayment").ToString) < 0 Then
                        e.Graphics.DrawString(Format(Math.Abs(Val(.Rows(n)("SPayment").ToString)), "0.00") & "-", Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
                    Else
                        e.Graphics.DrawString(Format(Val(.Rows(n)("SPayment").ToString), "0.00"), Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
                    End If
                    i = i + 20
                End If
                ' The section ends at the last row or where the next row's CCode differs.
                If n + 1 = .Rows.Count Then
                    NewMenu = True
                Else
                    If Lang <> Val(.Rows(n + 1)("CCode").ToString) Then
                        NewMenu = True
                    Else
                        NewMenu = False
                    End If
                End If
                If NewMenu Then
                    If TmpDis <> 0 Then
                        SF.Alignment = StringAlignment.Near
                        e.Graphics.DrawString("Discount", Font8B, Brushes.Black, New RectangleF(5, i, 185, 20), SF)
                        SF.Alignment = StringAlignment.Far
                        If Math.Round(TmpDis, Users_Digits) < 0 Then
                            e.Graphics.DrawString(Format(Math.Abs(Math.Round(TmpDis, Users_Digits)), "0.00") & "-", Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
                        Else
                            e.Graphics.DrawString(Format(Math.Round(TmpDis, Users_Digits), "0.00"), Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
                        End If
                        i = i + 20
                    End If
                    If TmpTax <> 0 Then
                        SF.Alignment = StringAlignment.Near
                        e.Graphics.DrawString("VAT", Font8B, Brushes.Black, New RectangleF(5, i, 185, 20), SF)
                        SF.Alignment = StringAlignment.Far
                        If Math.Round(TmpTax, Users_Digits) < 0 Then
                            e.Graphics.DrawString(Format(Math.Abs(Math.Round(TmpTax, Users_Digits)), "0.00") & "-", Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
                        Else
                            e.Graphics.DrawString(Format(Math.Round(TmpTax, Users_Digits), "0.00"), Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
                        End If
                        i = i + 20
                    End If
                    If TmpExtra <> 0 Then
                        SF.Alignment = StringAlignment.Near
                        e.Graphics.DrawString("Extra", Font8B, Brushes.Black, New RectangleF(5, i, 185, 20), SF)
                        SF.Alignment = StringAlignment.Far
                        If Math.Round(TmpExtra, Users_Digits) < 0 Then
                            e.Graphics.DrawString(Format(Math.Abs(Math.Round(TmpExtra, Users_Digits)), "0.00") & "-", Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
                        Else
                            e.Graphics.DrawString(Format(Math.Round(TmpExtra, Users_Digits), "0.00"), Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
                        End If
                        i = i + 20
                    End If
                    ' The section total comes from the Eatin, Takeaway or Delivery field computed
                    ' by SumNumbers, not from the lines printed above it.
                    If Lang = 8 Then ' Eat In
                        SF.Alignment = StringAlignment.Near
                        e.Graphics.DrawString("Eat in Total", Font8B, Brushes.Black, New RectangleF(5, i, 185, 20), SF)
                        SF.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(Format(Math.Round(Eatin, Users_Digits), "0.00"), Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
                        i = i + 20
                    ElseIf Lang = 9 Then 'Take Away
                        SF.Alignment = StringAlignment.Near
                        e.Graphics.DrawString("Takeaway Total", Font8B, Brushes.Black, New RectangleF(5, i, 185, 20), SF)
                        SF.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(Format(Math.Round(Takeaway, Users_Digits), "0.00"), Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
                        i = i + 20
                    ElseIf Lang = 10 Then 'Delivery
                        SF.Alignment = StringAlignment.Near
                        e.Graphics.DrawString("Delivery Total", Font8B, Brushes.Black, New RectangleF(5, i, 185, 20), SF)
                        SF.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(Format(Math.Round(Delivery, Users_Digits), "0.00"), Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
                        i = i + 20
                    End If
                End If
            Next
        End With
        ' A 1-point-high rectangle draws a rule across the slip.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        ' Each payment line is printed only when its box is non-zero.
        If Val(Money.Text) <> 0 Then
            SF.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Cash", Font8B, Brushes.Black, New RectangleF(5, i, 185, 20), SF)
            SF.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(Money.Text), "0.00"), Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
            i = i + 20
        End If
        If Val(SolM.Text) <> 0 Then
            SF.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Credit Card", Font8B, Brushes.Black, New RectangleF(5, i, 185, 20), SF)
            SF.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(SolM.Text), "0.00"), Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
            i = i + 20
        End If
        If Val(RMoney.Text) <> 0 Then
            SF.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Credit", Font8B, Brushes.Black, New RectangleF(5, i, 185, 20), SF)
            SF.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(RMoney.Text), "0.00"), Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
            i = i + 20
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        If Val(Total.Text) <> 0 Then
            SF.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Grand Total", Font8B, Brushes.Black, New RectangleF(5, i, 185, 20), SF)
            SF.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(Total.Text), "0.00"), Font8B, Brushes.Black, New RectangleF(190, i, 80, 20), SF)
            i = i + 20
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))

        ' The slip always fits on one page; DT is emptied so the next Ref or print starts clean.
        e.HasMorePages = False
        DT.Clear()
    End Sub

End Class
