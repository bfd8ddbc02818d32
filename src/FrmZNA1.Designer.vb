<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmZNA1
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ACC_T_NumDoc17 = New System.Windows.Forms.NumericUpDown()
        Me.ACC_T_Note17 = New System.Windows.Forms.NumericUpDown()
        Me.ACC_T_Num17 = New System.Windows.Forms.NumericUpDown()
        Me.ACC_T_NumDoc18 = New System.Windows.Forms.NumericUpDown()
        Me.ACC_T_Note18 = New System.Windows.Forms.NumericUpDown()
        Me.ACC_T_Num18 = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.CmdSave = New System.Windows.Forms.Button()
        Me.CmdExit = New System.Windows.Forms.Button()
        CType(Me.ACC_T_NumDoc17, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ACC_T_Note17, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ACC_T_Num17, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ACC_T_NumDoc18, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ACC_T_Note18, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ACC_T_Num18, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ACC_T_NumDoc17)
        Me.GroupBox1.Controls.Add(Me.ACC_T_Note17)
        Me.GroupBox1.Controls.Add(Me.ACC_T_Num17)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Purple
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(210, 130)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " المجموعات "
        '
        'ACC_T_NumDoc17
        '
        Me.ACC_T_NumDoc17.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ACC_T_NumDoc17.Location = New System.Drawing.Point(12, 26)
        Me.ACC_T_NumDoc17.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.ACC_T_NumDoc17.Minimum = New Decimal(New Integer() {40, 0, 0, 0})
        Me.ACC_T_NumDoc17.Name = "ACC_T_NumDoc17"
        Me.ACC_T_NumDoc17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACC_T_NumDoc17.Size = New System.Drawing.Size(90, 23)
        Me.ACC_T_NumDoc17.TabIndex = 0
        Me.ACC_T_NumDoc17.Value = New Decimal(New Integer() {120, 0, 0, 0})
        '
        'ACC_T_Note17
        '
        Me.ACC_T_Note17.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ACC_T_Note17.Location = New System.Drawing.Point(12, 60)
        Me.ACC_T_Note17.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
        Me.ACC_T_Note17.Minimum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.ACC_T_Note17.Name = "ACC_T_Note17"
        Me.ACC_T_Note17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACC_T_Note17.Size = New System.Drawing.Size(90, 23)
        Me.ACC_T_Note17.TabIndex = 1
        Me.ACC_T_Note17.Value = New Decimal(New Integer() {60, 0, 0, 0})
        '
        'ACC_T_Num17
        '
        Me.ACC_T_Num17.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ACC_T_Num17.Location = New System.Drawing.Point(12, 94)
        Me.ACC_T_Num17.Maximum = New Decimal(New Integer() {72, 0, 0, 0})
        Me.ACC_T_Num17.Minimum = New Decimal(New Integer() {6, 0, 0, 0})
        Me.ACC_T_Num17.Name = "ACC_T_Num17"
        Me.ACC_T_Num17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACC_T_Num17.Size = New System.Drawing.Size(90, 23)
        Me.ACC_T_Num17.TabIndex = 2
        Me.ACC_T_Num17.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Navy
        Me.Label1.Location = New System.Drawing.Point(116, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 20)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "العرض : "
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Navy
        Me.Label2.Location = New System.Drawing.Point(116, 63)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 20)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "الارتفاع : "
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Navy
        Me.Label3.Location = New System.Drawing.Point(116, 97)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(84, 20)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "حجم الخط : "
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ACC_T_NumDoc18)
        Me.GroupBox2.Controls.Add(Me.ACC_T_Note18)
        Me.GroupBox2.Controls.Add(Me.ACC_T_Num18)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Purple
        Me.GroupBox2.Location = New System.Drawing.Point(232, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(210, 130)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = " الأصناف "
        '
        'ACC_T_NumDoc18
        '
        Me.ACC_T_NumDoc18.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ACC_T_NumDoc18.Location = New System.Drawing.Point(12, 26)
        Me.ACC_T_NumDoc18.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.ACC_T_NumDoc18.Minimum = New Decimal(New Integer() {40, 0, 0, 0})
        Me.ACC_T_NumDoc18.Name = "ACC_T_NumDoc18"
        Me.ACC_T_NumDoc18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACC_T_NumDoc18.Size = New System.Drawing.Size(90, 23)
        Me.ACC_T_NumDoc18.TabIndex = 0
        Me.ACC_T_NumDoc18.Value = New Decimal(New Integer() {120, 0, 0, 0})
        '
        'ACC_T_Note18
        '
        Me.ACC_T_Note18.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ACC_T_Note18.Location = New System.Drawing.Point(12, 60)
        Me.ACC_T_Note18.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
        Me.ACC_T_Note18.Minimum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.ACC_T_Note18.Name = "ACC_T_Note18"
        Me.ACC_T_Note18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACC_T_Note18.Size = New System.Drawing.Size(90, 23)
        Me.ACC_T_Note18.TabIndex = 1
        Me.ACC_T_Note18.Value = New Decimal(New Integer() {80, 0, 0, 0})
        '
        'ACC_T_Num18
        '
        Me.ACC_T_Num18.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ACC_T_Num18.Location = New System.Drawing.Point(12, 94)
        Me.ACC_T_Num18.Maximum = New Decimal(New Integer() {72, 0, 0, 0})
        Me.ACC_T_Num18.Minimum = New Decimal(New Integer() {6, 0, 0, 0})
        Me.ACC_T_Num18.Name = "ACC_T_Num18"
        Me.ACC_T_Num18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACC_T_Num18.Size = New System.Drawing.Size(90, 23)
        Me.ACC_T_Num18.TabIndex = 2
        Me.ACC_T_Num18.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Navy
        Me.Label4.Location = New System.Drawing.Point(116, 29)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(84, 20)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "العرض : "
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Navy
        Me.Label5.Location = New System.Drawing.Point(116, 63)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(84, 20)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "الارتفاع : "
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Navy
        Me.Label6.Location = New System.Drawing.Point(116, 97)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(84, 20)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "حجم الخط : "
        '
        'CmdSave
        '
        Me.CmdSave.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdSave.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.CmdSave.Location = New System.Drawing.Point(232, 152)
        Me.CmdSave.Name = "CmdSave"
        Me.CmdSave.Size = New System.Drawing.Size(104, 28)
        Me.CmdSave.TabIndex = 2
        Me.CmdSave.Text = "حفظ"
        Me.CmdSave.UseVisualStyleBackColor = True
        '
        'CmdExit
        '
        Me.CmdExit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdExit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.CmdExit.Location = New System.Drawing.Point(338, 152)
        Me.CmdExit.Name = "CmdExit"
        Me.CmdExit.Size = New System.Drawing.Size(104, 28)
        Me.CmdExit.TabIndex = 3
        Me.CmdExit.Text = "إغلاق"
        Me.CmdExit.UseVisualStyleBackColor = True
        '
        'FrmZNA1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(454, 192)
        Me.Controls.Add(Me.CmdExit)
        Me.Controls.Add(Me.CmdSave)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmZNA1"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.RightToLeftLayout = True
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "أحجام أزرار نقطة البيع ..."
        CType(Me.ACC_T_NumDoc17, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ACC_T_Note17, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ACC_T_Num17, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ACC_T_NumDoc18, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ACC_T_Note18, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ACC_T_Num18, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ACC_T_NumDoc17 As System.Windows.Forms.NumericUpDown
    Friend WithEvents ACC_T_Note17 As System.Windows.Forms.NumericUpDown
    Friend WithEvents ACC_T_Num17 As System.Windows.Forms.NumericUpDown
    Friend WithEvents ACC_T_NumDoc18 As System.Windows.Forms.NumericUpDown
    Friend WithEvents ACC_T_Note18 As System.Windows.Forms.NumericUpDown
    Friend WithEvents ACC_T_Num18 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents CmdSave As System.Windows.Forms.Button
    Friend WithEvents CmdExit As System.Windows.Forms.Button
End Class
