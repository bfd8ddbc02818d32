<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Second_Screen
    Inherits System.Windows.Forms.Form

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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LblItem = New System.Windows.Forms.Label()
        Me.LblPrice = New System.Windows.Forms.Label()
        Me.DG = New System.Windows.Forms.DataGridView()
        Me.PanelTotal = New System.Windows.Forms.Panel()
        Me.LblPaid = New System.Windows.Forms.Label()
        Me.LblTotal = New System.Windows.Forms.Label()
        CType(Me.DG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelTotal.SuspendLayout()
        Me.SuspendLayout()
        '
        'LblItem
        '
        Me.LblItem.Dock = System.Windows.Forms.DockStyle.Top
        Me.LblItem.Font = New System.Drawing.Font("Tahoma", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblItem.ForeColor = System.Drawing.Color.White
        Me.LblItem.Location = New System.Drawing.Point(0, 0)
        Me.LblItem.Name = "LblItem"
        Me.LblItem.Size = New System.Drawing.Size(800, 70)
        Me.LblItem.TabIndex = 0
        Me.LblItem.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblPrice
        '
        Me.LblPrice.Dock = System.Windows.Forms.DockStyle.Top
        Me.LblPrice.Font = New System.Drawing.Font("Tahoma", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPrice.ForeColor = System.Drawing.Color.Yellow
        Me.LblPrice.Location = New System.Drawing.Point(0, 70)
        Me.LblPrice.Name = "LblPrice"
        Me.LblPrice.Size = New System.Drawing.Size(800, 50)
        Me.LblPrice.TabIndex = 1
        Me.LblPrice.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DG
        '
        Me.DG.AllowUserToAddRows = False
        Me.DG.AllowUserToDeleteRows = False
        Me.DG.AllowUserToResizeRows = False
        Me.DG.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DG.BackgroundColor = System.Drawing.Color.Navy
        Me.DG.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DG.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DG.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DG.Location = New System.Drawing.Point(0, 120)
        Me.DG.MultiSelect = False
        Me.DG.Name = "DG"
        Me.DG.ReadOnly = True
        Me.DG.RowHeadersVisible = False
        Me.DG.Size = New System.Drawing.Size(800, 370)
        Me.DG.TabIndex = 2
        Me.DG.TabStop = False
        Me.DG.Visible = False
        '
        'PanelTotal
        '
        Me.PanelTotal.Controls.Add(Me.LblPaid)
        Me.PanelTotal.Controls.Add(Me.LblTotal)
        Me.PanelTotal.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelTotal.Location = New System.Drawing.Point(0, 490)
        Me.PanelTotal.Name = "PanelTotal"
        Me.PanelTotal.Size = New System.Drawing.Size(800, 110)
        Me.PanelTotal.TabIndex = 3
        Me.PanelTotal.Visible = False
        '
        'LblPaid
        '
        Me.LblPaid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LblPaid.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPaid.ForeColor = System.Drawing.Color.Yellow
        Me.LblPaid.Location = New System.Drawing.Point(0, 55)
        Me.LblPaid.Name = "LblPaid"
        Me.LblPaid.Size = New System.Drawing.Size(800, 55)
        Me.LblPaid.TabIndex = 1
        Me.LblPaid.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblTotal
        '
        Me.LblTotal.Dock = System.Windows.Forms.DockStyle.Top
        Me.LblTotal.Font = New System.Drawing.Font("Tahoma", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTotal.ForeColor = System.Drawing.Color.White
        Me.LblTotal.Location = New System.Drawing.Point(0, 0)
        Me.LblTotal.Name = "LblTotal"
        Me.LblTotal.Size = New System.Drawing.Size(800, 55)
        Me.LblTotal.TabIndex = 0
        Me.LblTotal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Second_Screen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Navy
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.DG)
        Me.Controls.Add(Me.PanelTotal)
        Me.Controls.Add(Me.LblPrice)
        Me.Controls.Add(Me.LblItem)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "Second_Screen"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Second_Screen"
        CType(Me.DG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelTotal.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LblItem As System.Windows.Forms.Label
    Friend WithEvents LblPrice As System.Windows.Forms.Label
    Friend WithEvents DG As System.Windows.Forms.DataGridView
    Friend WithEvents PanelTotal As System.Windows.Forms.Panel
    Friend WithEvents LblPaid As System.Windows.Forms.Label
    Friend WithEvents LblTotal As System.Windows.Forms.Label
End Class
