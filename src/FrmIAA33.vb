Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer
Imports System.Media
Imports System.IO
Imports System.Drawing.Drawing2D
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmIAA33
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled by Reading_Record with the date and CodeInv filter, then shared by the aggregation
    ''' query and every per-group Stock_F sum query in Ref, so both read the same set of rows.
    ''' </summary>
    Dim SWhere As String
    ''' <summary>
    ''' Scratch table reused by Ref and PrintPageHandler; DataTable.Load adds to rows already
    ''' present, so each user clears it when done, and closing the form clears it once more.
    ''' </summary>
    Dim DT As New DataTable
    ''' <summary>
    ''' Select list and GROUP BY clause for the aggregation in Ref, rebuilt on each call in the
    ''' dialect chosen by DatabaseType.
    ''' </summary>
    Dim STable, SGroupBy As String
    ''' <summary>
    ''' Per-type totals computed by SumNumbers from the grid. They are shown in the status strip,
    ''' printed as section totals on the receipt, and stored by CmdSave_Click in the ACC_S fields
    ''' Code1, Name1 and Code2. NoVAT sums ordinary rows whose VAT rate is 0 and is stored in Name2.
    ''' </summary>
    Dim Eatin, Takeaway, Delivery, NoVAT As Double
    ''' <summary>
    ''' Shared DataSet filled by Read_To_DataSet under table names such as "ACC_S", "Stock_J" and
    ''' "Stock_W"; each reader clears the table, or the whole set, after use so the next read starts
    ''' without stale rows.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' True while an overlay editor is open. Activation_Item sets it, PSetCellValue and the Escape
    ''' handlers clear it, and DG_CellClick uses it to commit the pending edit when the user clicks
    ''' elsewhere in the grid.
    ''' </summary>
    Dim bDoNotEdit As Boolean = False
    ''' <summary>
    ''' Column and row of the cell under the overlay, captured when the overlay opens because the
    ''' grid's current cell can move by click or Enter before the value is committed.
    ''' </summary>
    Dim LastCol As Integer
    Dim LastRow As Integer
    ''' <summary>
    ''' Form-level integer shared by several handlers for unrelated values: the CCell result in the
    ''' key handlers, the NumB value in CmdSave_Click and the vertical drawing position in
    ''' PrintPageHandler. Ref and SumNumbers declare a local i that hides this field.
    ''' </summary>
    Dim i As Integer

    ''' <summary>
    ''' Only builds the designer controls; data is loaded later by FrmIAA33_Load and the SDate
    ''' change it triggers.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base class release the form even when disposing the
        ' component container throws.
        Try
            ' Components are released only on an explicit Dispose, not during finalization, when
            ' managed objects may already be collected.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmIAA33))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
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
        Me.Total = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.SolM = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.NoInv = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.RMoney = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Money = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.NumInv = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.SDate = New System.Windows.Forms.DateTimePicker()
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
        Me.GroupBox1.Controls.Add(Me.Total)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.SolM)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.NoInv)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.RMoney)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Money)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.NumInv)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.SDate)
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
        'Total
        '
        Me.Total.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.Total, "Total")
        Me.Total.Name = "Total"
        Me.Total.ReadOnly = True
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.ForeColor = System.Drawing.Color.Navy
        Me.Label7.Name = "Label7"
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
        'NoInv
        '
        Me.NoInv.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.NoInv, "NoInv")
        Me.NoInv.Name = "NoInv"
        Me.NoInv.ReadOnly = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.ForeColor = System.Drawing.Color.Navy
        Me.Label4.Name = "Label4"
        '
        'RMoney
        '
        Me.RMoney.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.RMoney, "RMoney")
        Me.RMoney.Name = "RMoney"
        Me.RMoney.ReadOnly = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.ForeColor = System.Drawing.Color.Navy
        Me.Label2.Name = "Label2"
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
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.ForeColor = System.Drawing.Color.Navy
        Me.Label6.Name = "Label6"
        '
        'SDate
        '
        resources.ApplyResources(Me.SDate, "SDate")
        Me.SDate.CalendarForeColor = System.Drawing.Color.Navy
        Me.SDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.SDate.Name = "SDate"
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
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.Lavender
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.Navy
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DG.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DG.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DGMaden, Me.DGDaen, Me.DGName, Me.DGCode, Me.SGNote, Me.Column1, Me.Column2})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Tahoma", 9.0!)
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG.DefaultCellStyle = DataGridViewCellStyle4
        Me.DG.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DG.EnableHeadersVisualStyles = False
        resources.ApplyResources(Me.DG, "DG")
        Me.DG.MultiSelect = False
        Me.DG.Name = "DG"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.Lavender
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Tahoma", 8.0!)
        DataGridViewCellStyle6.ForeColor = System.Drawing.Color.Navy
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.DG.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG.RowTemplate.ReadOnly = True
        Me.DG.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DG.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DG.StandardTab = True
        '
        'DGMaden
        '
        DataGridViewCellStyle2.NullValue = Nothing
        Me.DGMaden.DefaultCellStyle = DataGridViewCellStyle2
        resources.ApplyResources(Me.DGMaden, "DGMaden")
        Me.DGMaden.Name = "DGMaden"
        Me.DGMaden.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DGDaen
        '
        DataGridViewCellStyle5.NullValue = Nothing
        Me.DGDaen.DefaultCellStyle = DataGridViewCellStyle5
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
        'FrmIAA33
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
        Me.Name = "FrmIAA33"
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
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    ''' <summary>
    ''' Toolbar button that closes the form.
    ''' </summary>
    Friend WithEvents P01 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Prints the grid through ClassPrinterA with a header and footer; S_Enabled disables it when
    ''' the grid is empty or NumInv is blank.
    ''' </summary>
    Friend WithEvents P06 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Reloads the grid through Ref, the same as pressing F5.
    ''' </summary>
    Friend WithEvents P07 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Opens the Excel export dialog for the grid; S_Enabled disables it with no rows or a blank
    ''' NumInv.
    ''' </summary>
    Friend WithEvents P09 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Prints the receipt-style daily report through PrintPageHandler to the printer named by
    ''' Users_Text01.
    ''' </summary>
    Friend WithEvents P10 As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' Date of the summary; a change while Is_SP is True selects the first saved summary for that
    ''' date and reloads the grid.
    ''' </summary>
    Friend WithEvents SDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Sorted drop-down list of saved summary numbers from ACC_S plus one blank entry; picking an
    ''' item reloads the grid when Is_SP is True.
    ''' </summary>
    Friend WithEvents NumInv As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    ''' <summary>
    ''' Read-only result fields filled by SumNumbers; Total is always the sum of Money, SolM and
    ''' RMoney after rounding.
    ''' </summary>
    Friend WithEvents Total As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents SolM As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    ''' <summary>
    ''' Holds the computed tax: each row's amount times its VAT rate, plus the amounts of tax rows.
    ''' </summary>
    Friend WithEvents NoInv As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    ''' <summary>
    ''' Holds only the amounts of rows carrying the unpaid label with payment code 2.
    ''' </summary>
    Friend WithEvents RMoney As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Money As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' Status strip with the three per-type totals; DG_Size gives each label a third of its width.
    ''' </summary>
    Friend WithEvents SubTotal As System.Windows.Forms.StatusStrip
    Friend WithEvents SEatin As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents STakeaway As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SDelivery As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' Save button; S_Enabled enables it only while the grid has rows and ties its visibility to
    ''' ELVIZA22.
    ''' </summary>
    Friend WithEvents CmdSave As System.Windows.Forms.Button
    ''' <summary>
    ''' The grid is edited only from code (EditProgrammatically and a read-only row template); typed
    ''' keys open the Text1 or ACombo1 overlay instead.
    ''' </summary>
    Friend WithEvents DG As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Overlay text box laid over the cell being edited by Activation_Item; PSetCellValue writes
    ''' its text back to the cell.
    ''' </summary>
    Friend WithEvents Text1 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Column 0: sale-type label for type codes 8, 9 and 10.
    ''' </summary>
    Friend WithEvents DGMaden As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Column 1: group or note name; it fills the remaining width, and its text editor allows 255
    ''' characters.
    ''' </summary>
    Friend WithEvents DGDaen As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Column 2: amount; summed by SumNumbers and saved as Payment.
    ''' </summary>
    Friend WithEvents DGName As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Column 3: VAT rate as a percentage, so 15 adds 15% of the amount to the tax total; saved as
    ''' Code.
    ''' </summary>
    Friend WithEvents DGCode As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Column 4: payment label for cash, credit card or on account.
    ''' </summary>
    Friend WithEvents SGNote As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Column 5: type code "08", "09" or "10", kept in step with column 0; saved as CCode and used
    ''' for the per-type totals.
    ''' </summary>
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Column 6: payment code 0, 1 or 2, kept in step with column 4; saved as NumCode and used for
    ''' the payment totals.
    ''' </summary>
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Toolbar button for P02_Click, which folds delivery rows into matching earlier rows and
    ''' removes rows whose amount is 0.
    ''' </summary>
    Friend WithEvents P02 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Overlay combo for columns 0 and 4; its items are replaced each time it opens, and
    ''' PSetCellValue accepts only text equal to one of them.
    ''' </summary>
    Friend WithEvents ACombo1 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Builds the WHERE clause for the selected date into SS and limits rows to CodeInv 8 and
    ''' above; SS is ByRef, so the caller's SWhere receives the result. With DatabaseType 0 it reads
    ''' " Where [Date] = '&lt;date in R_Date format&gt;' And [CodeInv] &gt;= 8".
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next
        If DatabaseType = 0 Then
            ' SQL Server and MySQL take the date as a quoted string, while the OleDb Access path
            ' needs # delimiters.
            SS = " Where [Date] = '" & Format(SDate.Value, R_Date) & "'"
        ElseIf DatabaseType = 1 Then
            SS = " Where [Date] = #" & Format(SDate.Value, R_Date) & "#"
        ElseIf DatabaseType = 2 Then
            SS = " Where [Date] = '" & Format(SDate.Value, R_Date) & "'"
        End If

        SS &= " And [CodeInv] >= 8"

        ' The bracketed names are passed through Replace_MySql for the MySQL connection, as the
        ' other MySQL clauses built in Ref are.
        If DatabaseType = 2 Then SS = Replace_MySql(SS)
    End Sub

    ''' <summary>
    ''' Columns 0, 2, 3 and 4 get a fixed width of 100, and column 1 takes the rest. The three
    ''' status labels split the strip evenly: a width of 901 gives 300.33, which CInt rounds to 300
    ''' each.
    ''' </summary>
    Private Sub DG_Size()
        On Error Resume Next
        With DG
            .Columns(0).Width = 100
            .Columns(2).Width = 100
            .Columns(3).Width = 100
            .Columns(4).Width = 100
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End With

        SEatin.Width = CInt(SubTotal.Width / 3)
        STakeaway.Width = CInt(SubTotal.Width / 3)
        SDelivery.Width = CInt(SubTotal.Width / 3)
    End Sub

    Private Sub Ref()
        ' With On Error Resume Next, a failing statement, such as a read or a conversion of an
        ' empty value, is skipped and the rebuild continues with the next one.
        On Error Resume Next
        Dim i As Integer
        Dim n As String
        Dim BB As Integer
        Dim NCode As Integer
        Dim Jk, Jl As Boolean
        Dim PP As String
        Dim Ii1, J, CountRow As Integer
        Dim SCodeInv As String
        Dim NSol As String
        Dim MSol As String
        Dim I44 As Double
        Dim I55 As Double
        Dim I66 As Double

        ' Removes row 0 once per existing row. The For bound is evaluated once at the start, so
        ' the number of removals equals the starting row count even as RowCount shrinks.
        With DG
            For i = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next
        End With
        DG_Size()

        ' Setting SDate.Value below raises SDate_ValueChanged; with Is_SP False that handler does
        ' nothing, so Ref does not run again from inside itself.
        Is_SP = False
        ' Single quotes in NumInv are doubled so the SQL literal stays well formed.
        Read_To_DataSet("SELECT * FROM [ACC_S] Where [NumInv] = '" & NumInv.Text.Replace("'", "''") & "'", "ACC_S", DS)
        If DS.Tables("ACC_S").Rows.Count > 0 Then
            ' Stored in the shared T_NumRec so CmdSave_Click and PrintPageHandler work on the same
            ' ACC_S record.
            T_NumRec = DS.Tables("ACC_S").Rows(0).Item("Number").ToString
            SDate.Value = DS.Tables("ACC_S").Rows(0).Item("Date").ToString
            ' Lines are read by the header's Number in NumDoc order. CmdSave_Click numbers them 1,
            ' 2, 3 in grid order, so the grid reappears in the order it was saved.
            Read_To_DataSet("SELECT * FROM [Stock_J] Where [NumInv] = " & DS.Tables("ACC_S").Rows(0).Item("Number").ToString & " Order By [NumDoc]", "Stock_J", DS)
            For J = 0 To DS.Tables("Stock_J").Rows.Count - 1
                With DG
                    ' The grid was emptied above, so the row just added has index J.
                    .RowCount = .RowCount + 1
                    ' Maps the type code text to its label; a code other than "08", "09" or "10"
                    ' leaves column 0 empty, while column 5 still receives the code.
                    If DS.Tables("Stock_J").Rows(J).Item("CCode").ToString = "08" Then
                        .Item(0, J).Value = "طاولات"
                    ElseIf DS.Tables("Stock_J").Rows(J).Item("CCode").ToString = "09" Then
                        .Item(0, J).Value = "سفري"
                    ElseIf DS.Tables("Stock_J").Rows(J).Item("CCode").ToString = "10" Then
                        .Item(0, J).Value = "توصيل"
                    End If
                    .Item(1, J).Value = DS.Tables("Stock_J").Rows(J).Item("Note").ToString
                    .Item(2, J).Value = DS.Tables("Stock_J").Rows(J).Item("Payment").ToString
                    .Item(3, J).Value = DS.Tables("Stock_J").Rows(J).Item("Code").ToString
                    ' The NumCode text is compared with 0, 1 and 2 numerically through VB's
                    ' implicit conversion.
                    If DS.Tables("Stock_J").Rows(J).Item("NumCode").ToString = 0 Then
                        .Item(4, J).Value = "نقداً"
                    ElseIf DS.Tables("Stock_J").Rows(J).Item("NumCode").ToString = 1 Then
                        .Item(4, J).Value = "بطاقة إئتمان"
                    ElseIf DS.Tables("Stock_J").Rows(J).Item("NumCode").ToString = 2 Then
                        .Item(4, J).Value = "على الحساب"
                    End If
                    .Item(5, J).Value = DS.Tables("Stock_J").Rows(J).Item("CCode").ToString
                    .Item(6, J).Value = DS.Tables("Stock_J").Rows(J).Item("NumCode").ToString
                End With
            Next
            ' Empties the Stock_J table so a later Ref starts without leftover lines.
            DS.Tables("Stock_J").Clear()
        Else
            ' No saved summary matched, so the day's sales are aggregated. These variables hold
            ' the running state of the walk below: Ii1 is the target grid row, MSol and NCode the
            ' current type label and code, NSol the current PayE, Jk the end-of-group flag and Jl
            ' whether a matching grid row was found.
            Ii1 = -1
            NSol = ""
            Jk = False
            NCode = 0
            MSol = ""
            Jl = False

            Reading_Record(SWhere)
            If DatabaseType = 0 Or DatabaseType = 2 Then
                ' Users_Check(33) selects whether each GG_Total is multiplied or divided by SolM
                ' before summing. Rows whose NoInv equals the fixed label in the query, or whose
                ' QtyIn is nonzero, add 0. The sum is rounded to Users_Digits places.
                If Users_Check(33) Then
                    STable = "[SGroup], Round(Sum(CASE WHEN [NoInv] <> 'أول المدة' And [QtyIn] = 0 THEN GG_Total * [SolM] ELSE 0 END), " & Users_Digits & ") AS SumOut"
                Else
                    STable = "[SGroup], Round(Sum(CASE WHEN [NoInv] <> 'أول المدة' And [QtyIn] = 0 THEN GG_Total / [SolM] ELSE 0 END), " & Users_Digits & ") AS SumOut"
                End If
            ElseIf DatabaseType = 1 Then
                If Users_Check(33) Then
                    ' Access SQL has no CASE expression, so the same rule is written with IIf.
                    STable = "[SGroup], Round(Sum(IIf([NoInv] <> 'أول المدة' And [QtyIn] = 0, GG_Total * [SolM], 0)), " & Users_Digits & ") AS SumOut"
                Else
                    STable = "[SGroup], Round(Sum(IIf([NoInv] <> 'أول المدة' And [QtyIn] = 0, GG_Total / [SolM], 0)), " & Users_Digits & ") AS SumOut"
                End If
            End If
            ' Derives the type label from CodeInv: 8 and 9 get their own labels, and every other
            ' value gets the third, delivery, label.
            If DatabaseType = 0 Or DatabaseType = 2 Then
                STable = STable & ", CASE WHEN [CodeInv] = 8 THEN 'طاولات' WHEN [CodeInv] = 9 THEN 'سفري' ELSE 'توصيل' END AS SCodeInv"
            ElseIf DatabaseType = 1 Then
                STable = STable & ", IIf([CodeInv] = 8, 'طاولات', IIf ([CodeInv] = 9, 'سفري', 'توصيل')) AS SCodeInv"
            End If
            STable = STable & ", [CodeInv], [PayE], [VAT]"
            If DatabaseType = 2 Then STable = Replace_MySql(STable)

            ' GROUP BY repeats the label expression itself because SQL Server and Access do not
            ' accept a SELECT alias there.
            If DatabaseType = 0 Or DatabaseType = 2 Then
                SGroupBy = " Group By [SGroup], CASE WHEN [CodeInv] = 8 THEN 'طاولات' WHEN [CodeInv] = 9 THEN 'سفري' ELSE 'توصيل' END, [CodeInv], [PayE], [VAT]"
            ElseIf DatabaseType = 1 Then
                SGroupBy = " Group By [SGroup], IIf([CodeInv] = 8, 'طاولات', IIf([CodeInv] = 9, 'سفري', 'توصيل')), [CodeInv], [PayE], [VAT]"
            End If
            If DatabaseType = 2 Then SGroupBy = Replace_MySql(SGroupBy)

            ' Each dialect runs the same query with TypeE = '' added. Ordering by CodeInv and then
            ' PayE keeps each type and payment method contiguous, which the end-of-group test
            ' further down depends on.
            If DatabaseType = 0 Then
                GSQLCmd = New SqlCommand("SELECT " & STable & " FROM Stock_F_G" & SWhere & " And TypeE = ''" & SGroupBy & " Order By [CodeInv], [PayE], [SGroup]", GSQLConnection)
                ' The reader is closed straight after loading because the same command object and
                ' connection run the Stock_F sum queries inside the loop.
                GDR = GSQLCmd.ExecuteReader()
                DT.Load(GDR)
                GDR.Close()
            ElseIf DatabaseType = 1 Then
                AccessCmd = New OleDbCommand("SELECT " & STable & " FROM Stock_F_G" & SWhere & " And TypeE = ''" & SGroupBy & " Order By [CodeInv], [PayE], [SGroup]", AccessConnection)
                AccessDR = AccessCmd.ExecuteReader()
                DT.Load(AccessDR)
                AccessDR.Close()
            ElseIf DatabaseType = 2 Then
                ' The MySQL ORDER BY uses bare names because this part of the text is not passed
                ' through Replace_MySql.
                MySQLCmd = New MySqlCommand("SELECT " & STable & " FROM Stock_F_G" & SWhere & " And TypeE = ''" & SGroupBy & " Order By CodeInv, PayE, SGroup", MySQLConnection)
                MyDR = MySQLCmd.ExecuteReader()
                DT.Load(MyDR)
                MyDR.Close()
            End If

            ' Walks the aggregated rows. Each row either merges into an existing grid row or
            ' appends a new one, and the last row of each type and payment group also appends
            ' adjustment rows.
            For BB = 0 To DT.Rows.Count - 1
                ' NCode changes only when the type label changes; it supplies the CodeInv filter
                ' of the group's Stock_F query.
                If MSol <> DT.Rows(BB).Item("SCodeInv").ToString Then
                    MSol = DT.Rows(BB).Item("SCodeInv").ToString
                    NCode = DT.Rows(BB).Item("CodeInv").ToString
                End If
                If NSol <> DT.Rows(BB).Item("PayE").ToString Then NSol = DT.Rows(BB).Item("PayE").ToString

                ' The name shown is Stock_W.UserName for the matching Name when that field is
                ' non-empty, otherwise SGroup itself.
                n = DT.Rows(BB).Item("SGroup").ToString
                Read_To_DataSet("SELECT * FROM Stock_W Where [Name] = '" & n.Replace("'", "''") & "'", "Stock_W", DS)
                If DS.Tables("Stock_W").Rows.Count > 0 Then
                    If Not (DS.Tables("Stock_W").Rows(0).Item("UserName").ToString = "") Then
                        n = DS.Tables("Stock_W").Rows(0).Item("UserName").ToString
                    End If
                End If
                DS.Tables("Stock_W").Clear()

                Jl = False
                SCodeInv = ""
                ' PayE values other than Cash, Credit and Debit leave SCodeInv empty.
                If DT.Rows(BB).Item("PayE").ToString = "Cash" Then SCodeInv = "نقداً"
                If DT.Rows(BB).Item("PayE").ToString = "Credit" Then SCodeInv = "بطاقة إئتمان"
                If DT.Rows(BB).Item("PayE").ToString = "Debit" Then SCodeInv = "على الحساب"

                ' Looks for a grid row with the same name, payment label, type label, VAT and type
                ' code. Groups that map to the same display name therefore merge into one row.
                ' Columns 3 and 5 go through Val, so "08" matches CodeInv 8.
                For CountRow = 0 To DG.RowCount - 1
                    If n = DG.Item(1, CountRow).Value And SCodeInv = DG.Item(4, CountRow).Value And DT.Rows(BB).Item("SCodeInv").ToString = DG.Item(0, CountRow).Value And DT.Rows(BB).Item("VAT").ToString = Val(DG.Item(3, CountRow).Value) And DT.Rows(BB).Item("CodeInv").ToString = Val(DG.Item(5, CountRow).Value) Then
                        Ii1 = CountRow
                        Jl = True : Exit For
                    End If
                Next
                ' With no match, an empty row is appended and becomes the target.
                If Jl = False Then
                    With DG
                        .RowCount = .RowCount + 1
                        Ii1 = DG.RowCount - 1
                    End With
                End If

                With DG
                    .Item(1, Ii1).Value = n
                    .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                    ' Adds the group's SumOut to what the row already holds, rounded to
                    ' Users_Digits. For example, 12.5 plus 7.25 gives 19.75 with 2 digits; a new
                    ' row starts empty, and Val of an empty value is 0.
                    .Item(2, Ii1).Value = Math.Round(Val(.Item(2, Ii1).Value) + Val(DT.Rows(BB).Item("SumOut").ToString), Users_Digits)
                    .Item(3, Ii1).Value = DT.Rows(BB).Item("VAT").ToString
                    ' The payment label and payment code are written together so the display
                    ' (column 4) and SumNumbers (column 6) agree.
                    If DT.Rows(BB).Item("PayE").ToString = "Cash" Then
                        .Item(4, Ii1).Value = "نقداً"
                        .Item(6, Ii1).Value = 0
                    ElseIf DT.Rows(BB).Item("PayE").ToString = "Credit" Then
                        .Item(4, Ii1).Value = "بطاقة إئتمان"
                        .Item(6, Ii1).Value = 1
                    ElseIf DT.Rows(BB).Item("PayE").ToString = "Debit" Then
                        .Item(4, Ii1).Value = "على الحساب"
                        .Item(6, Ii1).Value = 2
                    End If
                    ' CodeInv values other than 8, 9 and 10 leave column 5 unset, so SumNumbers
                    ' counts such a row in none of the three type totals.
                    If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                        .Item(5, Ii1).Value = "08"
                    ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                        .Item(5, Ii1).Value = "09"
                    ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                        .Item(5, Ii1).Value = "10"
                    End If
                End With

                ' A group ends when this is the last row or the next row has a different type
                ' label or PayE. For rows (label A, Cash), (A, Cash), (A, Credit), Jk comes out
                ' False, True, True.
                If BB + 1 = DT.Rows.Count Then
                    Jk = True
                Else
                    If MSol <> DT.Rows(BB + 1).Item("SCodeInv").ToString Then
                        Jk = True
                    ElseIf NSol <> DT.Rows(BB + 1).Item("PayE").ToString Then
                        Jk = True
                    Else
                        Jk = False
                    End If
                End If

                ' At the end of each type and payment group, rows built from Stock_F totals for
                ' the same date filter, CodeInv and PayE are appended.
                If Jk = True Then
                    I44 = 0 : I55 = 0 : I66 = 0
                    ' One aggregate with no GROUP BY, so it returns exactly one row. SSolH, SMVAT
                    ' and SSolOther feed the discount, tax and extra rows. SSolD, Credit (SolPay
                    ' minus SolD) and Debit (SolNet minus SolPay) feed three settlement rows used
                    ' only for Debit groups.
                    PP = "Select Sum(SolH) AS SSolH, Sum(MVAT) AS SMVAT, Sum(SolOther) AS SSolOther, Sum(SolD) AS SSolD, Sum(SolPay - SolD) AS Credit, Sum(SolNet - SolPay) AS Debit From Stock_F" & SWhere & " And CodeInv = " & NCode & " And PayE = '" & NSol & "'"

                    ' The three dialect blocks below are identical apart from the reader object,
                    ' so a change to one must be repeated in the other two.
                    If DatabaseType = 0 Then
                        GSQLCmd.CommandText = PP
                        GDR = GSQLCmd.ExecuteReader()
                        ' A single Read suffices because the aggregate yields one row.
                        GDR.Read()
                        ' The discount total becomes a row with the negated amount, VAT 0 and the
                        ' group's payment method; a total that rounds to 0 adds no row.
                        If Not Math.Round(GDR.Item("SSolH"), Users_Digits) = 0 Then
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = -Math.Round(GDR.Item("SSolH"), Users_Digits)
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "حسم"
                                If DT.Rows(BB).Item("PayE").ToString = "Cash" Then
                                    .Item(4, Ii1).Value = "نقداً"
                                    .Item(6, Ii1).Value = 0
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Credit" Then
                                    .Item(4, Ii1).Value = "بطاقة إئتمان"
                                    .Item(6, Ii1).Value = 1
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Debit" Then
                                    .Item(4, Ii1).Value = "على الحساب"
                                    .Item(6, Ii1).Value = 2
                                End If
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        ' The tax total becomes a row with the tax label; SumNumbers adds rows
                        ' with that label straight to the tax total.
                        If Not Math.Round(GDR.Item("SMVAT"), Users_Digits) = 0 Then
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = Math.Round(GDR.Item("SMVAT"), Users_Digits)
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "ضريبة"
                                If DT.Rows(BB).Item("PayE").ToString = "Cash" Then
                                    .Item(4, Ii1).Value = "نقداً"
                                    .Item(6, Ii1).Value = 0
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Credit" Then
                                    .Item(4, Ii1).Value = "بطاقة إئتمان"
                                    .Item(6, Ii1).Value = 1
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Debit" Then
                                    .Item(4, Ii1).Value = "على الحساب"
                                    .Item(6, Ii1).Value = 2
                                End If
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        ' Extra charges become a row that SumNumbers, like the discount and tax
                        ' rows, leaves out of NoVAT.
                        If Not Math.Round(GDR.Item("SSolOther"), Users_Digits) = 0 Then
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = Math.Round(GDR.Item("SSolOther"), Users_Digits)
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "إضافي"
                                If DT.Rows(BB).Item("PayE").ToString = "Cash" Then
                                    .Item(4, Ii1).Value = "نقداً"
                                    .Item(6, Ii1).Value = 0
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Credit" Then
                                    .Item(4, Ii1).Value = "بطاقة إئتمان"
                                    .Item(6, Ii1).Value = 1
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Debit" Then
                                    .Item(4, Ii1).Value = "على الحساب"
                                    .Item(6, Ii1).Value = 2
                                End If
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        ' For on-account (Debit) groups only, the settled and unsettled parts are
                        ' split out. This row carries the part paid in cash with payment code 0,
                        ' so SumNumbers counts it in Money.
                        If Not Math.Round(GDR.Item("SSolD"), Users_Digits) = 0 And NSol = "Debit" Then
                            I44 = Math.Round(GDR.Item("SSolD"), Users_Digits)
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = I44
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "مسدد نقداً"
                                .Item(4, Ii1).Value = "نقداً"
                                .Item(6, Ii1).Value = 0
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        ' Part paid by card, with payment code 1, which SumNumbers counts in SolM.
                        If Not Math.Round(GDR.Item("Credit"), Users_Digits) = 0 And NSol = "Debit" Then
                            I55 = Math.Round(GDR.Item("Credit"), Users_Digits)
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = I55
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "مسدد بطاقة إئتمان"
                                .Item(4, Ii1).Value = "بطاقة إئتمان"
                                .Item(6, Ii1).Value = 1
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        ' Unpaid part, with payment code 2 and the unpaid label. Only rows with
                        ' that label count toward RMoney, so the on-account sales rows themselves
                        ' add to no payment total.
                        If Not Math.Round(GDR.Item("Debit"), Users_Digits) = 0 And NSol = "Debit" Then
                            I66 = Math.Round(GDR.Item("Debit"), Users_Digits)
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = I66
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "غير مسدد"
                                .Item(4, Ii1).Value = "على الحساب"
                                .Item(6, Ii1).Value = 2
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        ' Closed before the next row's Stock_W read or the next group's query uses
                        ' the connection.
                        GDR.Close()


                    ElseIf DatabaseType = 1 Then
                        ' Same steps for the OleDb connection.
                        AccessCmd.CommandText = PP
                        AccessDR = AccessCmd.ExecuteReader()
                        AccessDR.Read()
                        If Not Math.Round(AccessDR.Item("SSolH"), Users_Digits) = 0 Then
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = -Math.Round(AccessDR.Item("SSolH"), Users_Digits)
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "حسم"
                                If DT.Rows(BB).Item("PayE").ToString = "Cash" Then
                                    .Item(4, Ii1).Value = "نقداً"
                                    .Item(6, Ii1).Value = 0
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Credit" Then
                                    .Item(4, Ii1).Value = "بطاقة إئتمان"
                                    .Item(6, Ii1).Value = 1
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Debit" Then
                                    .Item(4, Ii1).Value = "على الحساب"
                                    .Item(6, Ii1).Value = 2
                                End If
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        If Not Math.Round(AccessDR.Item("SMVAT"), Users_Digits) = 0 Then
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = Math.Round(AccessDR.Item("SMVAT"), Users_Digits)
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "ضريبة"
                                If DT.Rows(BB).Item("PayE").ToString = "Cash" Then
                                    .Item(4, Ii1).Value = "نقداً"
                                    .Item(6, Ii1).Value = 0
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Credit" Then
                                    .Item(4, Ii1).Value = "بطاقة إئتمان"
                                    .Item(6, Ii1).Value = 1
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Debit" Then
                                    .Item(4, Ii1).Value = "على الحساب"
                                    .Item(6, Ii1).Value = 2
                                End If
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        If Not Math.Round(AccessDR.Item("SSolOther"), Users_Digits) = 0 Then
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = Math.Round(AccessDR.Item("SSolOther"), Users_Digits)
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "إضافي"
                                If DT.Rows(BB).Item("PayE").ToString = "Cash" Then
                                    .Item(4, Ii1).Value = "نقداً"
                                    .Item(6, Ii1).Value = 0
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Credit" Then
                                    .Item(4, Ii1).Value = "بطاقة إئتمان"
                                    .Item(6, Ii1).Value = 1
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Debit" Then
                                    .Item(4, Ii1).Value = "على الحساب"
                                    .Item(6, Ii1).Value = 2
                                End If
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        If Not Math.Round(AccessDR.Item("SSolD"), Users_Digits) = 0 And NSol = "Debit" Then
                            I44 = Math.Round(AccessDR.Item("SSolD"), Users_Digits)
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = I44
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "مسدد نقداً"
                                .Item(4, Ii1).Value = "نقداً"
                                .Item(6, Ii1).Value = 0
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        If Not Math.Round(AccessDR.Item("Credit"), Users_Digits) = 0 And NSol = "Debit" Then
                            I55 = Math.Round(AccessDR.Item("Credit"), Users_Digits)
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = I55
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "مسدد بطاقة إئتمان"
                                .Item(4, Ii1).Value = "بطاقة إئتمان"
                                .Item(6, Ii1).Value = 1
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        If Not Math.Round(AccessDR.Item("Debit"), Users_Digits) = 0 And NSol = "Debit" Then
                            I66 = Math.Round(AccessDR.Item("Debit"), Users_Digits)
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = I66
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "غير مسدد"
                                .Item(4, Ii1).Value = "على الحساب"
                                .Item(6, Ii1).Value = 2
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        AccessDR.Close()


                    ElseIf DatabaseType = 2 Then
                        ' Same steps for the MySQL connection; PP is not passed through
                        ' Replace_MySql here.
                        MySQLCmd.CommandText = PP
                        MyDR = MySQLCmd.ExecuteReader()
                        MyDR.Read()
                        If Not Math.Round(MyDR.Item("SSolH"), Users_Digits) = 0 Then
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = -Math.Round(MyDR.Item("SSolH"), Users_Digits)
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "حسم"
                                If DT.Rows(BB).Item("PayE").ToString = "Cash" Then
                                    .Item(4, Ii1).Value = "نقداً"
                                    .Item(6, Ii1).Value = 0
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Credit" Then
                                    .Item(4, Ii1).Value = "بطاقة إئتمان"
                                    .Item(6, Ii1).Value = 1
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Debit" Then
                                    .Item(4, Ii1).Value = "على الحساب"
                                    .Item(6, Ii1).Value = 2
                                End If
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        If Not Math.Round(MyDR.Item("SMVAT"), Users_Digits) = 0 Then
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = Math.Round(MyDR.Item("SMVAT"), Users_Digits)
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "ضريبة"
                                If DT.Rows(BB).Item("PayE").ToString = "Cash" Then
                                    .Item(4, Ii1).Value = "نقداً"
                                    .Item(6, Ii1).Value = 0
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Credit" Then
                                    .Item(4, Ii1).Value = "بطاقة إئتمان"
                                    .Item(6, Ii1).Value = 1
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Debit" Then
                                    .Item(4, Ii1).Value = "على الحساب"
                                    .Item(6, Ii1).Value = 2
                                End If
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        If Not Math.Round(MyDR.Item("SSolOther"), Users_Digits) = 0 Then
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = Math.Round(MyDR.Item("SSolOther"), Users_Digits)
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "إضافي"
                                If DT.Rows(BB).Item("PayE").ToString = "Cash" Then
                                    .Item(4, Ii1).Value = "نقداً"
                                    .Item(6, Ii1).Value = 0
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Credit" Then
                                    .Item(4, Ii1).Value = "بطاقة إئتمان"
                                    .Item(6, Ii1).Value = 1
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Debit" Then
                                    .Item(4, Ii1).Value = "على الحساب"
                                    .Item(6, Ii1).Value = 2
                                End If
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        If Not Math.Round(MyDR.Item("SSolD"), Users_Digits) = 0 And NSol = "Debit" Then
                            I44 = Math.Round(MyDR.Item("SSolD"), Users_Digits)
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = I44
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "مسدد نقداً"
                                .Item(4, Ii1).Value = "نقداً"
                                .Item(6, Ii1).Value = 0
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        If Not Math.Round(MyDR.Item("Credit"), Users_Digits) = 0 And NSol = "Debit" Then
                            I55 = Math.Round(MyDR.Item("Credit"), Users_Digits)
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = I55
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "مسدد بطاقة إئتمان"
                                .Item(4, Ii1).Value = "بطاقة إئتمان"
                                .Item(6, Ii1).Value = 1
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        If Not Math.Round(MyDR.Item("Debit"), Users_Digits) = 0 And NSol = "Debit" Then
                            I66 = Math.Round(MyDR.Item("Debit"), Users_Digits)
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = I66
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "غير مسدد"
                                .Item(4, Ii1).Value = "على الحساب"
                                .Item(6, Ii1).Value = 2
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        MyDR.Close()
                    End If

                End If
            Next

            ' Cleared so a later Ref or the receipt printer loads into an empty table.
            DT.Clear()
        End If
        DS.Clear()
        ' Re-enables the SDate and NumInv change handlers.
        Is_SP = True

        S_Enabled()
        ' Totals are recomputed after every rebuild; otherwise the text boxes and type totals
        ' would keep their previous values.
        SumNumbers()
    End Sub


    ''' <summary>
    ''' Commits whichever overlay is visible into cell (Col, Row), hides it and clears bDoNotEdit.
    ''' Callers pass LastCol and LastRow rather than the current cell, because the grid may have
    ''' moved since the overlay opened.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        Dim X As Integer

        On Error Resume Next
        With DG
            If Text1.Visible = True Then
                ' The amount and VAT columns are stored as numbers through Val, which reads a
                ' leading number and ignores the rest: "12.5x" stores 12.5, and "abc" stores 0.
                If Col = 2 Or Col = 3 Then
                    .Item(Col, Row).Value = Val(Text1.Text)
                    SumNumbers()
                Else
                    .Item(Col, Row).Value = Text1.Text
                End If
                Text1.Visible = False
            ElseIf ACombo1.Visible = True Then
                ' Combo text is accepted only when it equals one of the combo's items; anything
                ' else typed is dropped, and the cell keeps its old value.
                For X = 0 To ACombo1.Items.Count - 1
                    If ACombo1.Text = ACombo1.Items(X) Then
                        .Item(Col, Row).Value = ACombo1.Text
                        ' Keeps the hidden code columns in step with the label: type labels set
                        ' column 5 and payment labels set column 6. One chain can test both sets
                        ' because the labels do not overlap.
                        If .Item(Col, Row).Value = "طاولات" Then
                            .Item(5, Row).Value = "08"
                        ElseIf .Item(Col, Row).Value = "سفري" Then
                            .Item(5, Row).Value = "09"
                        ElseIf .Item(Col, Row).Value = "توصيل" Then
                            .Item(5, Row).Value = "10"
                        ElseIf .Item(Col, Row).Value = "نقداً" Then
                            .Item(6, Row).Value = 0
                        ElseIf .Item(Col, Row).Value = "بطاقة إئتمان" Then
                            .Item(6, Row).Value = 1
                        ElseIf .Item(Col, Row).Value = "على الحساب" Then
                            .Item(6, Row).Value = 2
                        End If
                        SumNumbers()
                    End If
                Next X
                ACombo1.Visible = False
            End If
        End With
        ' Reached on every path, including when no overlay was visible.
        bDoNotEdit = False
    End Sub

    ''' <summary>
    ''' Places an overlay over the current cell: A = 1 shows ACombo1 and A = 2 shows Text1, while
    ''' any other value only records the cell. LastRow and LastCol are stored for PSetCellValue, and
    ''' bDoNotEdit is set so a click elsewhere commits the value.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        Dim r As Rectangle
        bDoNotEdit = True
        LastRow = DG.CurrentCell.RowIndex
        LastCol = DG.CurrentCell.ColumnIndex

        If A = 1 Then
            With DG.CurrentCell
                r = Me.DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
            End With

            ' Combo entries are capped at 20 characters.
            Me.ACombo1.MaxLength = 20
            Me.ACombo1.Size = Me.DG.CurrentCell.Size
            ' The horizontal position is mirrored from the grid's right edge. With DG.Left 10,
            ' DG.Width 700, cell Left 100 and cell Width 120, the overlay's Left is 10 + 700 - 120
            ' - 100 = 490.
            Me.ACombo1.Left = Me.DG.Width - r.Width - r.Left + Me.DG.Left
            Me.ACombo1.Top = r.Top + Me.DG.Top
            Me.ACombo1.BackColor = Me.DG.CurrentCell.Style.BackColor
            Me.ACombo1.ForeColor = Me.DG.CurrentCell.Style.ForeColor
            Me.ACombo1.Visible = True
            ' Focus moves to the overlay so that keys replayed by SendKeys in pEditGrid land
            ' there.
            Me.ACombo1.Focus()
        ElseIf A = 2 Then
            With DG.CurrentCell
                r = Me.DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
            End With

            ' Column 1 text allows 255 characters; the other text columns allow 12.
            If LastCol = 1 Then Me.Text1.MaxLength = 255 Else Me.Text1.MaxLength = 12
            Me.Text1.Size = Me.DG.CurrentCell.Size
            Me.Text1.Left = Me.DG.Width - r.Width - r.Left + Me.DG.Left
            Me.Text1.Top = r.Top + Me.DG.Top
            Me.Text1.BackColor = Me.DG.CurrentCell.Style.BackColor
            Me.Text1.ForeColor = Me.DG.CurrentCell.Style.ForeColor
            Me.Text1.Visible = True
            Me.Text1.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Opens an editor for a key pressed in the grid. Nothing happens when Users_Check(22) is False
    ''' or the key is Enter or Escape. Columns 0 and 4 use the combo, and the other columns use the
    ''' text box.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        If Users_Check(22) = False Then Exit Sub
        If Asc(KeyCode) = 13 Or Asc(KeyCode) = 27 Then Exit Sub
        ' 113 is the value of Keys.F2, which DG_KeyDown passes through Chr; F2 opens the editor
        ' holding the cell's current value instead of replacing it.
        If Asc(KeyCode) = 113 Then
            If Col = 0 Then
                ACombo1.Items.Clear()
                ACombo1.Items.Add("طاولات")
                ACombo1.Items.Add("سفري")
                ACombo1.Items.Add("توصيل")
                Activation_Item(1)
                ACombo1.Text = DG.Item(Col, Row).Value
            ElseIf Col = 4 Then
                ACombo1.Items.Clear()
                ACombo1.Items.Add("نقداً")
                ACombo1.Items.Add("بطاقة إئتمان")
                ACombo1.Items.Add("على الحساب")
                Activation_Item(1)
                ACombo1.Text = DG.Item(Col, Row).Value
            Else
                Activation_Item(2)
                Text1.Text = DG.Item(Col, Row).Value
                ' Moves the caret after the existing text.
                SendKeys.Send("{End}")
            End If
        Else
            ' Any other key starts a fresh entry: the editor opens empty, and the key is replayed
            ' into it with SendKeys so the first typed character is kept.
            If Col = 0 Then
                ACombo1.Items.Clear()
                ACombo1.Items.Add("طاولات")
                ACombo1.Items.Add("سفري")
                ACombo1.Items.Add("توصيل")
                Activation_Item(1)
                ACombo1.Text = ""
                SendKeys.Send(KeyCode)
            ElseIf Col = 4 Then
                ACombo1.Items.Clear()
                ACombo1.Items.Add("نقداً")
                ACombo1.Items.Add("بطاقة إئتمان")
                ACombo1.Items.Add("على الحساب")
                Activation_Item(1)
                ACombo1.Text = ""
                SendKeys.Send(KeyCode)
            Else
                Activation_Item(2)
                Text1.Text = ""
                SendKeys.Send(KeyCode)
                SendKeys.Send("{End}")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Save, merge, print, export and receipt buttons need at least one grid row. Print, export and
    ''' receipt also need a non-empty NumInv.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        If DG.RowCount > 0 Then
            P02.Enabled = True
            P06.Enabled = True
            P09.Enabled = True
            P10.Enabled = True
            cmdSave.Enabled = True
        Else
            P02.Enabled = False
            P06.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
            cmdSave.Enabled = False
        End If
        If NumInv.Text = "" Then
            P06.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
        End If
        ' Visibility follows ELVIZA22 alone, independent of the row count.
        cmdSave.Visible = ELVIZA22
    End Sub

    ''' <summary>
    ''' Recomputes every total from the grid alone, so it can run after any edit, deletion or merge
    ''' without reading the database.
    ''' </summary>
    Private Sub SumNumbers()
        Dim i As Integer
        On Error Resume Next
        Eatin = 0
        Takeaway = 0
        Delivery = 0

        ' Totals in the text boxes are held as text and read back with Val on each addition.
        NoInv.Text = 0
        NoVAT = 0
        Money.Text = 0
        SolM.Text = 0
        RMoney.Text = 0
        Total.Text = 0

        ' With no rows, the loop and rounding are skipped, and the status labels show zeros.
        If DG.RowCount <= 0 Then GoTo line

        For i = 0 To DG.RowCount - 1
            ' Type totals go by column 5; a row with any other code joins none of them.
            If DG.Item(5, i).Value = "08" Then
                Eatin = Eatin + Val(DG.Item(2, i).Value)
            ElseIf DG.Item(5, i).Value = "09" Then
                Takeaway = Takeaway + Val(DG.Item(2, i).Value)
            ElseIf DG.Item(5, i).Value = "10" Then
                Delivery = Delivery + Val(DG.Item(2, i).Value)
            End If
            ' Payment totals go by column 6: 0 to Money, 1 to SolM, and 2 to RMoney only for rows
            ' with the unpaid label. On-account sales rows of 50 plus an unpaid row of 30 add 30
            ' to RMoney, not 80.
            If Val(DG.Item(6, i).Value) = 0 Then
                Money.Text = Val(Money.Text) + Val(DG.Item(2, i).Value)
            ElseIf Val(DG.Item(6, i).Value) = 1 Then
                SolM.Text = Val(SolM.Text) + Val(DG.Item(2, i).Value)
            ElseIf Val(DG.Item(6, i).Value) = 2 And DG.Item(1, i).Value = "غير مسدد" Then
                RMoney.Text = Val(RMoney.Text) + Val(DG.Item(2, i).Value)
            End If
            ' Tax is amount times rate divided by 100, so 200 at rate 15 adds 30. Tax rows have
            ' rate 0, so they count only through the next line.
            NoInv.Text = Val(NoInv.Text) + Val(DG.Item(2, i).Value) * Val(DG.Item(3, i).Value) / 100
            If DG.Item(1, i).Value = "ضريبة" Then NoInv.Text = Val(NoInv.Text) + Val(DG.Item(2, i).Value)

            ' NoVAT sums rows with rate 0, excluding discount, tax and extra rows.
            If Val(DG.Item(3, i).Value) = 0 And DG.Item(1, i).Value <> "حسم" And DG.Item(1, i).Value <> "ضريبة" And DG.Item(1, i).Value <> "إضافي" Then NoVAT = NoVAT + Val(DG.Item(2, i).Value)
        Next i
        NoVAT = Math.Round(NoVAT, Users_Digits)
        Eatin = Math.Round(Eatin, Users_Digits)
        Takeaway = Math.Round(Takeaway, Users_Digits)
        Delivery = Math.Round(Delivery, Users_Digits)
        SolM.Text = Math.Round(Val(SolM.Text), Users_Digits)
        Money.Text = Math.Round(Val(Money.Text), Users_Digits)
        RMoney.Text = Math.Round(Val(RMoney.Text), Users_Digits)
        ' Total is built from the already rounded parts, so it matches their displayed sum.
        Total.Text = Math.Round(Val(Money.Text) + Val(SolM.Text) + Val(RMoney.Text), Users_Digits)
        NoInv.Text = Math.Round(Val(NoInv.Text), Users_Digits)
' Jump target for the empty-grid case, so the status labels are always refreshed.
line:
        SEatin.Text = "طاولات : " & Eatin
        STakeaway.Text = "سفري : " & Takeaway
        SDelivery.Text = "توصيل : " & Delivery
    End Sub

    ''' <summary>
    ''' With KeyPreview set, the form sees these keys before the focused control does.
    ''' </summary>
    Private Sub FrmIAA33_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If (e.KeyCode = Keys.F5) Then
            Ref()
        ElseIf (e.KeyCode = Keys.Insert And Users_Check(22) = True) Then
            If DG.RowCount > 0 Then
                ' Insert adds a row below the current one and copies the type label, payment label
                ' and both codes, so the new line belongs to the same type and payment method.
                ' Name, amount and VAT stay blank, and the current cell moves to the same column
                ' in the new row.
                DG.Rows.Insert(DG.CurrentRow.Index + 1)
                DG.Item(0, DG.CurrentRow.Index + 1).Value = DG.Item(0, DG.CurrentRow.Index).Value
                DG.Item(4, DG.CurrentRow.Index + 1).Value = DG.Item(4, DG.CurrentRow.Index).Value
                DG.Item(5, DG.CurrentRow.Index + 1).Value = DG.Item(5, DG.CurrentRow.Index).Value
                DG.Item(6, DG.CurrentRow.Index + 1).Value = DG.Item(6, DG.CurrentRow.Index).Value
                DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(DG.CurrentCell.ColumnIndex)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Is_SP stays False while NumInv is filled so its change handler does not run Ref on a
    ''' half-built list. The blank item lets the user pick no saved summary. SDate is set after
    ''' Is_SP is restored, so when the value changes, SDate_ValueChanged picks the day's first
    ''' summary and runs Ref.
    ''' </summary>
    Private Sub FrmIAA33_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False
        Read_Text(Me.NumInv, "ACC_S", "NumInv")
        NumInv.Items.Add("")
        Is_SP = True
        SDate.Value = Now.Date
    End Sub

    Private Sub FrmIAA33_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Drops any loaded rows when the form closes.
        DT.Clear()
    End Sub


#Region ""

    ''' <summary>
    ''' Enter commits and moves to the cell chosen by CCell; when CCell returns -1, the move goes to
    ''' the next row at the cell CCell gives for -1. Up and Down commit and then replay the arrow
    ''' into the grid, so the selection moves as it would without the overlay.
    ''' </summary>
    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
            ' Escape hides the editor without writing, so the cell keeps its old value.
            Case Keys.Escape
                bDoNotEdit = False
                Text1.Visible = False
                DG.Focus()
            Case Keys.Up
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                SendKeys.Send("{Up}")
            Case Keys.Down
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                SendKeys.Send("{Down}")
        End Select
    End Sub

    ''' <summary>
    ''' Same Enter and Escape handling as Text1; arrow keys are left to the combo so they change its
    ''' selection.
    ''' </summary>
    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                ACombo1.Visible = False
                DG.Focus()
        End Select
    End Sub
#End Region

#Region "Grids Handles"

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        ' Keys are ignored while the grid is empty, since every branch uses the current cell or
        ' row.
        If DG.RowCount > 0 Then
            ' F2 opens the editor holding the cell's current value.
            If e.KeyCode = Keys.F2 Then
                pEditGrid(Chr(e.KeyCode), DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.F8 And Users_Check(22) = True Then
                ' F8 deletes the current row and recomputes totals; it requires Users_Check(22).
                DG.Rows.RemoveAt(DG.CurrentRow.Index)
                SumNumbers()
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 0 And Users_Check(22) = True Then
                ACombo1.Items.Clear()
                ACombo1.Items.Add("طاولات")
                ACombo1.Items.Add("سفري")
                ACombo1.Items.Add("توصيل")
                Activation_Item(1)
                ACombo1.Text = DG.Item(0, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 4 And Users_Check(22) = True Then
                ACombo1.Items.Clear()
                ACombo1.Items.Add("نقداً")
                ACombo1.Items.Add("بطاقة إئتمان")
                ACombo1.Items.Add("على الحساب")
                Activation_Item(1)
                ACombo1.Text = DG.Item(4, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.Enter Then
                ' Suppressing the key stops the grid's own Enter handling; the lines below then
                ' move the current cell the same way the overlay handlers do.
                e.SuppressKeyPress = True
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
                Application.DoEvents()
            End If
        End If
    End Sub

    ''' <summary>
    ''' A double-click opens the combo on columns 0 and 4 only; text columns need a key press or F2.
    ''' </summary>
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.CurrentCell.ColumnIndex = 0 And Users_Check(22) = True Then
            ACombo1.Items.Clear()
            ACombo1.Items.Add("طاولات")
            ACombo1.Items.Add("سفري")
            ACombo1.Items.Add("توصيل")
            Activation_Item(1)
            ACombo1.Text = DG.Item(0, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 4 And Users_Check(22) = True Then
            ACombo1.Items.Clear()
            ACombo1.Items.Add("نقداً")
            ACombo1.Items.Add("بطاقة إئتمان")
            ACombo1.Items.Add("على الحساب")
            Activation_Item(1)
            ACombo1.Text = DG.Item(4, DG.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub DG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        On Error Resume Next
        ' A click while an overlay is open commits the value into the cell being edited (LastCol,
        ' LastRow), not into the clicked cell.
        If bDoNotEdit = True Then PSetCellValue(LastCol, LastRow)
    End Sub

    Private Sub DG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG.KeyPress
        On Error Resume Next
        ' Each character typed in the grid goes to pEditGrid, which opens an editor and replays
        ' the character into it.
        pEditGrid(e.KeyChar, DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
    End Sub

    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Row colours are assigned from this handler, which runs for each cell as it is formatted.
        DG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
#End Region

    ''' <summary>
    ''' After confirmation, writes the summary in four steps. When Users_EmpChk(99) holds, it
    ''' reverses and deletes every Stock_F sale for the date with CodeInv 8 or above, along with its
    ''' Stock_G and Stock_D rows. It then finds the ACC_S header for NumInv or creates one, replaces
    ''' the header's Stock_J lines with the grid rows, and updates the header with the totals.
    ''' </summary>
    Private Sub CmdSave_Click(sender As System.Object, e As System.EventArgs) Handles CmdSave.Click
        On Error Resume Next
        If MsgBox(LMessage(31), vbYesNo + vbQuestion, STitle) = vbYes Then
            Me.Cursor = Cursors.WaitCursor

            ' Open_Net is paired with Close_Net at the end of the save.
            Call Open_Net()

            'Delete Stock_D, Stock_F & Stock_G If Exist
            If Users_EmpChk(99) Then
                If DatabaseType = 0 Then
                    Call Read_To_DataSet("SELECT * FROM [Stock_F] Where [Date] = '" & Format(SDate.Value, R_Date) & "' And [CodeInv] >= 8", "Stock_F", DS)
                ElseIf DatabaseType = 1 Then
                    Call Read_To_DataSet("SELECT * FROM [Stock_F] Where [Date] = #" & Format(SDate.Value, R_Date) & "# And [CodeInv] >= 8", "Stock_F", DS)
                ElseIf DatabaseType = 2 Then
                    Call Read_To_DataSet("SELECT * FROM [Stock_F] Where [Date] = '" & Format(SDate.Value, R_Date) & "' And [CodeInv] >= 8", "Stock_F", DS)
                End If
                Dim j As Integer
                Dim o As Integer
                For j = 0 To DS.Tables("Stock_F").Rows.Count - 1
                    T_NumRec = DS.Tables("Stock_F").Rows(j).Item("Number").ToString
                    Call Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & T_NumRec & " Order By [Num]", "Stock_G", DS)
                    For o = 0 To DS.Tables("Stock_G").Rows.Count - 1
                        ' Each Stock_G line is undone by Remove_Items_Balance when TypeE is empty,
                        ' otherwise by Remove_Items_Gather, using values from the header and line
                        ' rows loaded above; this runs before those rows are deleted below.
                        If DS.Tables("Stock_G").Rows(o).Item("TypeE").ToString = "" Then
                            Call Remove_Items_Balance(DS.Tables("Stock_F").Rows(j).Item("NoInv").ToString, DS.Tables("Stock_F").Rows(j).Item("Money").ToString, DS.Tables("Stock_F").Rows(j).Item("SolM").ToString, DS.Tables("Stock_F").Rows(j).Item("Total").ToString, DS.Tables("Stock_F").Rows(j).Item("SolOther").ToString, DS.Tables("Stock_F").Rows(j).Item("SolH").ToString, DS.Tables("Stock_F").Rows(j).Item("Send").ToString, DS.Tables("Stock_G").Rows(o).Item("Code").ToString, DS.Tables("Stock_G").Rows(o).Item("Stock").ToString, DS.Tables("Stock_G").Rows(o).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(o).Item("Color").ToString, DS.Tables("Stock_G").Rows(o).Item("Type").ToString, DS.Tables("Stock_G").Rows(o).Item("Qty").ToString, DS.Tables("Stock_G").Rows(o).Item("Total").ToString, DS.Tables("Stock_G").Rows(o).Item("SolRet").ToString, DS.Tables("Stock_F").Rows(j).Item("Number").ToString)
                        Else
                            Call Remove_Items_Gather(DS.Tables("Stock_F").Rows(j).Item("NoInv").ToString, DS.Tables("Stock_F").Rows(j).Item("Money").ToString, DS.Tables("Stock_F").Rows(j).Item("SolM").ToString, DS.Tables("Stock_F").Rows(j).Item("Send").ToString, DS.Tables("Stock_G").Rows(o).Item("Code").ToString, DS.Tables("Stock_G").Rows(o).Item("Stock").ToString, DS.Tables("Stock_G").Rows(o).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(o).Item("Color").ToString, DS.Tables("Stock_G").Rows(o).Item("Type").ToString, DS.Tables("Stock_G").Rows(o).Item("Qty").ToString, DS.Tables("Stock_G").Rows(o).Item("Total").ToString, DS.Tables("Stock_G").Rows(o).Item("Gather").ToString, DS.Tables("Stock_F").Rows(j).Item("Number").ToString)
                        End If
                    Next o
                    DS.Tables("Stock_G").Clear()
                    ' Only rows for this header number are deleted, and the [NumInv] <> 0 test
                    ' keeps Stock_D rows with NumInv 0 out of the deletion.
                    Call Data_Delete("Stock_D", " Where [NumInv] <> 0 And [NumInv] = " & T_NumRec)
                    Call Data_Delete("Stock_F", " Where [Number] = " & T_NumRec)
                    Call Data_Delete("Stock_G", " Where [Number] = " & T_NumRec)
                Next j
                DS.Tables("Stock_F").Clear()
            End If

            ' An existing header keeps its NumB and Number; its old Stock_J lines are deleted
            ' because every grid row is inserted again below.
            If NumInv.Text <> "" Then
                Call Read_To_DataSet("SELECT * FROM [ACC_S] Where [NumInv] = '" & Replace(NumInv.Text, "'", "''") & "'", "ACC_S", DS)
                If DS.Tables("ACC_S").Rows.Count > 0 Then
                    i = DS.Tables("ACC_S").Rows(0).Item("NumB").ToString
                    T_NumRec = DS.Tables("ACC_S").Rows(0).Item("Number").ToString
                    Call Data_Delete("Stock_J", " Where [NumInv] = " & T_NumRec)
                Else
                    T_NumRec = 0
                    i = 0
                End If
                DS.Clear()
            Else
                T_NumRec = 0
                i = 0
            End If

            ' With no header found, a new ACC_S record is created and named "Z" followed by i as
            ' left by Read_NumB_ACC_S, so i = 7 gives "Z7". Is_SP is False while that name is
            ' added and selected, so NumInv's change handler does not reload the grid before it is
            ' saved.
            If T_NumRec = 0 Then
                Call Read_NumB_ACC_S(i)
                'Add New Invoice
                T_NumRec = Add_Rec_Empty(5, "ACC_S")
                Is_SP = False
                NumInv.Items.Add("Z" & i)
                NumInv.Text = "Z" & i
                Is_SP = True
            End If

            Dim k As Integer
            For k = 0 To DG.RowCount - 1
                ' Each grid row becomes one Stock_J line numbered k + 1 (1, 2, 3 and so on), the
                ' order Ref reads back. The VAT rate goes into Code and the type code into CCode,
                ' both as text; the amount and payment code are stored as numbers through Val.
                Call Data_Insert("Stock_J", "[NumInv], [NumDoc], [NumCode], [Code], [CCode], [Date], [Payment], [Note]", "" & T_NumRec & ", " & (k + 1) & ", " & Val(DG.Item(6, k).Value) & ", '" & Val(DG.Item(3, k).Value) & "', '" & Replace(DG.Item(5, k).Value & "", "'", "''") & "', '" & Format(SDate.Value, S_Date) & "', " & Val(DG.Item(2, k).Value) & ", '" & Replace(DG.Item(1, k).Value & "", "'", "''") & "'")
            Next k

            ' Header fields take the totals exactly as SumNumbers last left them. Eatin, Takeaway,
            ' Delivery and NoVAT go into Code1, Name1, Code2 and Name2, and SP is written as False
            ' through Change_To_String.
            Call Data_UpDate("ACC_S", "[NumB] = " & i & ", [Date] = '" & Format(SDate.Value, S_Date) & "', [NumInv] = '" & Replace(NumInv.Text, "'", "''") & "', [NoInv] = '" & Val(NoInv.Text) & "', [Total] = " & Val(Total.Text) & ", [Money] = '" & Val(Money.Text) & "', [RMoney] = '" & Val(RMoney.Text) & "', [SolM] = " & Val(SolM.Text) & ", [Code1] = '" & Eatin & "', [Name1] = '" & Takeaway & "', [Code2] = '" & Delivery & "', [Name2] = '" & NoVAT & "', [SP] = " & Change_To_String(False) & ", [UserName] = '" & Users_UserName & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & T_NumRec)

            Me.Cursor = Cursors.Default
            Call Close_Net()
            ' Refreshes the buttons, since NumInv may have just become non-empty.
            Call S_Enabled()
        End If
    End Sub

    Private Sub P01_Click(sender As System.Object, e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Folds delivery rows (type code "10") into earlier rows with the same payment code, payment
    ''' label, VAT and name, provided the earlier row is not type "08". It then removes rows whose
    ''' amount is 0 and recomputes totals.
    ''' </summary>
    Private Sub P02_Click(sender As System.Object, e As System.EventArgs) Handles P02.Click
        On Error Resume Next
        Dim j As Integer
        With DG
            ' Scans from the bottom and stops at the first non-delivery row, so only the trailing
            ' block of delivery rows is folded. Ref appends groups in CodeInv order, which puts
            ' delivery groups last.
            For j = .RowCount - 1 To 0 Step -1
                If (.Item(5, j).Value = "10" And j > 0) Then
                    Dim o As Integer
                    ' The nearest matching row above receives the amount; the delivery row is then
                    ' 0, so later matches add nothing. A takeaway Cash row "X" of 20 above a
                    ' delivery Cash row "X" of 5 becomes 25, and the delivery row becomes 0.
                    For o = j - 1 To 0 Step -1
                        If (.Item(5, o).Value <> "08" And .Item(6, j).Value = .Item(6, o).Value And .Item(4, j).Value = .Item(4, o).Value And .Item(3, j).Value = .Item(3, o).Value And .Item(1, j).Value = .Item(1, o).Value) Then
                            .Item(2, o).Value = Math.Round(Val(.Item(2, o).Value) + Val(.Item(2, j).Value), Users_Digits)
                            .Item(2, j).Value = 0
                        End If
                    Next o
                Else
                    Exit For
                End If
            Next j

            .CurrentCell = .Rows.Item(0).Cells(0)
            ' The second pass moves CurrentCell down the grid and removes the current row when its
            ' amount equals 0.
            For j = 0 To .RowCount - 1
                If .Item(2, .CurrentRow.Index).Value = 0 Then
                    .Rows.RemoveAt(.CurrentRow.Index)
                End If
                .CurrentCell = .Rows.Item(.CurrentRow.Index + 1).Cells(0)
            Next j
            DG.CurrentCell = DG.Rows.Item(0).Cells(0)

            Call SumNumbers()
        End With
    End Sub

    Private Sub P06_Click(sender As System.Object, e As System.EventArgs) Handles P06.Click
        ' Header and Footer are shared values set just before the call; the footer repeats the
        ' type totals and the payment, grand and tax totals from SumNumbers.
        Header = "تقرير المبيعات اليومي - " & SDate.Value & " : " & NumInv.Text
        Footer = SEatin.Text & "    " & STakeaway.Text & "    " & SDelivery.Text & "    نقداً : " & Val(Money.Text) & "    بطاقة إئتمان : " & Val(SolM.Text) & "    على الحساب : " & Val(RMoney.Text) & "    الإجمالي : " & Val(Total.Text) & "    مجموع الضريبة : " & Val(NoInv.Text)

        Call ClassPrinterA.Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(sender As System.Object, e As System.EventArgs) Handles P07.Click
        Call Ref()
    End Sub

    Private Sub P09_Click(sender As System.Object, e As System.EventArgs) Handles P09.Click
        ' The grid is handed to the export dialog before the dialog is shown modally.
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub

    Private Sub P10_Click(sender As System.Object, e As System.EventArgs) Handles P10.Click
        ' The handler is attached only for this print and removed afterwards, so repeated clicks
        ' never attach it twice; Print raises the page events before it returns.
        Dim PS As New Drawing.Printing.PrintDocument
        PS.PrinterSettings.PrinterName = Users_Text01
        AddHandler PS.PrintPage, AddressOf PrintPageHandler
        PS.Print()
        RemoveHandler PS.PrintPage, AddressOf PrintPageHandler
    End Sub

    Private Sub NumInv_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles NumInv.SelectedIndexChanged
        ' Is_SP is False while code fills or sets NumInv, which stops this handler from reloading
        ' at those times.
        If Is_SP Then
            Call Ref()
        End If
    End Sub

    Private Sub SDate_ValueChanged(sender As System.Object, e As System.EventArgs) Handles SDate.ValueChanged
        ' Is_SP is cleared during the lookup so setting NumInv.Text does not start Ref through
        ' NumInv's handler; Ref then runs once with the flag restored.
        If Is_SP Then
            Is_SP = False
            If DatabaseType = 1 Then
                ' The Access path needs # around the date, and the other two take a quoted string.
                ' The first matching summary is selected. With none, NumInv becomes blank, and Ref
                ' aggregates from sales unless a saved summary has an empty NumInv.
                Call Read_To_DataSet("SELECT * FROM [ACC_S] Where [Date] = #" & Format(SDate.Value, R_Date) & "#", "ACC_S", DS)
            Else
                Call Read_To_DataSet("SELECT * FROM [ACC_S] Where [Date] = '" & Format(SDate.Value, R_Date) & "'", "ACC_S", DS)
            End If
            If DS.Tables("ACC_S").Rows.Count > 0 Then
                NumInv.Text = DS.Tables("ACC_S").Rows(0).Item("NumInv").ToString
            Else
                NumInv.Text = ""
            End If
            DS.Clear()
            Is_SP = True
            Call Ref()
        End If
    End Sub


    ''' <summary>
    ''' Draws a one-page receipt 265 points wide: an optional logo and header lines, cashier, date,
    ''' accountant and time, a boxed title, per-type sections from the saved Stock_J lines of
    ''' T_NumRec, and the payment totals. Item lines come from the database, but section and payment
    ''' totals come from SumNumbers' grid values, so unsaved edits change the totals but not the
    ''' lines.
    ''' </summary>
    Private Sub PrintPageHandler(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim NotMatch As Boolean
        Dim Discount, Tax, Plus As Double
        Dim font9 As New Font("Tahoma", 8)
        Dim font9b As New Font("Tahoma", 8, FontStyle.Bold)
        Dim font14b As New Font("Tahoma", 14, FontStyle.Bold)
        ' With DirectionRightToLeft, Near places text at the right edge of its rectangle and Far
        ' at the left, so labels sit on the right and amounts on the left.
        Dim sf As New System.Drawing.StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf.Trimming = StringTrimming.EllipsisCharacter
        sf.FormatFlags = StringFormatFlags.DirectionRightToLeft
        ' i is the vertical pen position: 110 below a logo drawn 100 high at 5, otherwise 10.
        If IO.File.Exists(Application.StartupPath & "\Logo.Png") Then
            e.Graphics.DrawImage(System.Drawing.Image.FromFile((Application.StartupPath & "\Logo.Png")), 70, 5, 135, 100)
            i = 110
        Else
            i = 10
        End If
        sf.Alignment = StringAlignment.Center
        If Not Users_ACC_T_Users_Header(0) = "" And i = 10 Then e.Graphics.DrawString(Users_ACC_T_Users_Header(0), font14b, Brushes.Black, New Rectangle(5, i, 265, 20), sf) : i += 20
        If Not Users_ACC_T_Users_Header(1) = "" Then e.Graphics.DrawString(Users_ACC_T_Users_Header(1), font9, Brushes.Black, New Rectangle(5, i, 265, 15), sf) : i += 15
        If Not Users_ACC_T_Users_Header(2) = "" Then e.Graphics.DrawString(Users_ACC_T_Users_Header(2), font9, Brushes.Black, New Rectangle(5, i, 265, 15), sf) : i += 15
        If Not Users_ACC_T_Users_Header(3) = "" Then e.Graphics.DrawString(Users_ACC_T_Users_Header(3), font9, Brushes.Black, New Rectangle(5, i, 265, 15), sf) : i += 15
        If Not Users_ACC_T_Users_Header(4) = "" Then e.Graphics.DrawString(Users_ACC_T_Users_Header(4), font9, Brushes.Black, New Rectangle(5, i, 265, 15), sf) : i += 15
        sf.Alignment = StringAlignment.Near
        i += 10
        ' The left and right strings share one rectangle, and their alignment alone separates
        ' them.
        e.Graphics.DrawString("الكاشير : " & 1, font9b, Brushes.Black, New Rectangle(5, i, 265, 20), sf)
        sf.Alignment = StringAlignment.Far
        e.Graphics.DrawString("التاريخ : " & SDate.Value, font9b, Brushes.Black, New Rectangle(5, i, 265, 20), sf)
        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("المحاسب : " & Users_UserName, font9b, Brushes.Black, New Rectangle(5, i + 20, 265, 20), sf)
        sf.Alignment = StringAlignment.Far
        e.Graphics.DrawString("الوقت : " & Now.ToShortTimeString, font9b, Brushes.Black, New Rectangle(5, i + 20, 265, 20), sf)
        ' The title box is 20 high and starts 40 below the top of the two info rows.
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, i + 40, 265, 20))
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("تقرير المبيعات اليومي : " & NumInv.Text, font9b, Brushes.Black, New Rectangle(5, i + 40, 265, 20), sf)
        If DatabaseType = 0 Then
            ' Stock_J lines for T_NumRec are summed per Note and CCode and ordered by code and
            ' then note, so each type forms one contiguous section.
            GSQLCmd = New SqlClient.SqlCommand("SELECT Note, Sum(Payment) AS SPayment, CCode FROM Stock_J Where NumInv = @NumInv Group By Note, CCode Order By CCode, Note", GSQLConnection)
            GSQLCmd.Parameters.AddWithValue("@NumInv", T_NumRec)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDb.OleDbCommand("SELECT Note, Sum(Payment) AS SPayment, CCode FROM Stock_J Where NumInv = ? Group By Note, CCode Order By CCode, Note", AccessConnection)
            AccessCmd.Parameters.AddWithValue("?", T_NumRec)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT Note, Sum(Payment) AS SPayment, CCode FROM Stock_J Where NumInv = @NumInv Group By Note, CCode Order By CCode, Note", MySQLConnection)
            MySQLCmd.Parameters.AddWithValue("@NumInv", T_NumRec)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            MyDR.Close()
        End If

        ' Moves past the info rows and the title box: 40 to the box's top plus its 20 height.
        i += 60

        ' J holds the current type code; starting at 0 makes the first row open a section.
        Dim J As Integer = 0
        NotMatch = False
        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("قسم المبيعات", font9b, Brushes.Black, New Rectangle(5, i, 265, 20), sf) : i += 20
        With DT
            For F As Integer = 0 To .Rows.Count - 1
                ' A new code prints the type heading and resets the discount, tax and extra
                ' accumulators for that section.
                If J <> Val(.Rows(F).Item("CCode").ToString) Then
                    J = Val(.Rows(F).Item("CCode").ToString)
                    sf.Alignment = StringAlignment.Near
                    If J = 8 Then
                        e.Graphics.DrawString("طاولات", font9b, Brushes.Black, New Rectangle(5, i, 265, 20), sf)
                    ElseIf J = 9 Then
                        e.Graphics.DrawString("سفري", font9b, Brushes.Black, New Rectangle(5, i, 265, 20), sf)
                    ElseIf J = 10 Then
                        e.Graphics.DrawString("توصيل", font9b, Brushes.Black, New Rectangle(5, i, 265, 20), sf)
                    End If
                    i += 20
                    Discount = 0
                    Tax = 0
                    Plus = 0
                End If
                ' Discount, tax and extra lines are accumulated and printed at the end of the
                ' section, while every other note is printed at once.
                If .Rows(F).Item("Note").ToString = "حسم" Then
                    Discount = Discount + Val(.Rows(F).Item("SPayment").ToString)
                ElseIf .Rows(F).Item("Note").ToString = "ضريبة" Then
                    Tax = Tax + Val(.Rows(F).Item("SPayment").ToString)
                ElseIf .Rows(F).Item("Note").ToString = "إضافي" Then
                    Plus = Plus + Val(.Rows(F).Item("SPayment").ToString)
                Else
                    sf.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(.Rows(F).Item("Note").ToString, font9, Brushes.Black, New Rectangle(85, i, 185, 20), sf)
                    ' Negative amounts print as the absolute value followed by "-", so -12.5
                    ' prints as "12.5-".
                    If Val(.Rows(F).Item("SPayment").ToString) < 0 Then e.Graphics.DrawString(Math.Abs(Math.Round(Val(.Rows(F).Item("SPayment").ToString), Users_Digits)) & "-", font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf) Else e.Graphics.DrawString(Math.Round(Val(.Rows(F).Item("SPayment").ToString), Users_Digits), font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf)
                    i += 20
                End If
                ' A section ends when this is the last row or the next row has a different CCode,
                ' the same lookahead Ref uses for its groups.
                If F + 1 = .Rows.Count Then
                    NotMatch = True
                ElseIf J <> Val(.Rows(F + 1).Item("CCode").ToString) Then
                    NotMatch = True
                Else
                    NotMatch = False
                End If
                If NotMatch Then
                    If Not Discount = 0 Then

                        sf.Alignment = StringAlignment.Near
                        e.Graphics.DrawString("حسم", font9b, Brushes.Black, New Rectangle(85, i, 185, 20), sf)
                        If Math.Round(Discount, Users_Digits) < 0 Then e.Graphics.DrawString(Math.Abs(Math.Round(Discount, Users_Digits)) & "-", font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf) Else e.Graphics.DrawString(Math.Round(Discount, Users_Digits), font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf)
                        i += 20
                    End If
                    If Not Tax = 0 Then

                        sf.Alignment = StringAlignment.Near
                        e.Graphics.DrawString("ضريبة", font9b, Brushes.Black, New Rectangle(85, i, 185, 20), sf)
                        If Math.Round(Tax, Users_Digits) < 0 Then e.Graphics.DrawString(Math.Abs(Math.Round(Tax, Users_Digits)) & "-", font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf) Else e.Graphics.DrawString(Math.Round(Tax, Users_Digits), font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf)
                        i += 20
                    End If
                    If Not Plus = 0 Then

                        sf.Alignment = StringAlignment.Near
                        e.Graphics.DrawString("إضافي", font9b, Brushes.Black, New Rectangle(85, i, 185, 20), sf)
                        If Math.Round(Plus, Users_Digits) < 0 Then e.Graphics.DrawString(Math.Abs(Math.Round(Plus, Users_Digits)) & "-", font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf) Else e.Graphics.DrawString(Math.Round(Plus, Users_Digits), font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf)
                        i += 20
                    End If
                    ' The section total is the grid's total for that type, not a sum of the lines
                    ' printed above it.
                    If J = 8 Then
                        e.Graphics.DrawString("المجموع", font9b, Brushes.Black, New Rectangle(115, i, 155, 20), sf)
                        e.Graphics.DrawString(Math.Round(Eatin, Users_Digits), font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf)
                        i += 20
                    ElseIf J = 9 Then
                        e.Graphics.DrawString("المجموع", font9b, Brushes.Black, New Rectangle(115, i, 155, 20), sf)
                        e.Graphics.DrawString(Math.Round(Takeaway, Users_Digits), font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf)
                        i += 20
                    ElseIf J = 10 Then
                        e.Graphics.DrawString("المجموع", font9b, Brushes.Black, New Rectangle(115, i, 155, 20), sf)
                        e.Graphics.DrawString(Math.Round(Delivery, Users_Digits), font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf)
                        i += 20
                    End If
                End If
            Next
        End With

        ' Rectangles 1 unit high serve as divider lines.
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, i, 265, 1))
        ' Payment totals are taken from the text boxes, and zero totals are left off the receipt.
        If Not Val(Money.Text) = 0 Then
            e.Graphics.DrawString("نقداً", font9b, Brushes.Black, New Rectangle(115, i, 155, 20), sf)
            e.Graphics.DrawString(Val(Money.Text), font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf)
            i += 20
        End If
        If Not Val(SolM.Text) = 0 Then
            e.Graphics.DrawString("بطاقة إئتمان", font9b, Brushes.Black, New Rectangle(115, i, 155, 20), sf)
            e.Graphics.DrawString(Val(SolM.Text), font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf)
            i += 20
        End If
        If Not Val(RMoney.Text) = 0 Then
            e.Graphics.DrawString("على الحساب", font9b, Brushes.Black, New Rectangle(115, i, 155, 20), sf)
            e.Graphics.DrawString(Val(RMoney.Text), font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf)
            i += 20
        End If
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, i, 265, 1))
        If Not Val(Total.Text) = 0 Then
            e.Graphics.DrawString("المجموع العام", font9b, Brushes.Black, New Rectangle(115, i, 155, 20), sf)
            e.Graphics.DrawString(Val(Total.Text), font9b, Brushes.Black, New Rectangle(5, i, 80, 20), sf)
            i += 20
        End If
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, i, 265, 1))
        ' Everything is drawn on a single page.
        e.HasMorePages = False
        ' Emptied so later loads into DT start without these rows.
        DT.Clear()
    End Sub

End Class
