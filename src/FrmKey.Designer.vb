<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmKey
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
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.CmdLang = New System.Windows.Forms.Button()
        Me.CmdShift = New System.Windows.Forms.Button()
        Me.CmdSpace = New System.Windows.Forms.Button()
        Me.CmdBack = New System.Windows.Forms.Button()
        Me.CmdClear = New System.Windows.Forms.Button()
        Me.CmdOk = New System.Windows.Forms.Button()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Text1
        '
        Me.Text1.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Text1.ForeColor = System.Drawing.Color.Navy
        Me.Text1.Location = New System.Drawing.Point(12, 12)
        Me.Text1.Name = "Text1"
        Me.Text1.Size = New System.Drawing.Size(624, 30)
        Me.Text1.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Location = New System.Drawing.Point(12, 54)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(624, 176)
        Me.Panel1.TabIndex = 1
        '
        'CmdLang
        '
        Me.CmdLang.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdLang.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.CmdLang.Location = New System.Drawing.Point(12, 236)
        Me.CmdLang.Name = "CmdLang"
        Me.CmdLang.Size = New System.Drawing.Size(94, 42)
        Me.CmdLang.TabIndex = 2
        Me.CmdLang.TabStop = False
        Me.CmdLang.Text = "English"
        Me.CmdLang.UseVisualStyleBackColor = True
        '
        'CmdShift
        '
        Me.CmdShift.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdShift.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.CmdShift.Location = New System.Drawing.Point(112, 236)
        Me.CmdShift.Name = "CmdShift"
        Me.CmdShift.Size = New System.Drawing.Size(94, 42)
        Me.CmdShift.TabIndex = 3
        Me.CmdShift.TabStop = False
        Me.CmdShift.Text = "Shift"
        Me.CmdShift.UseVisualStyleBackColor = True
        '
        'CmdSpace
        '
        Me.CmdSpace.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdSpace.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.CmdSpace.Location = New System.Drawing.Point(212, 236)
        Me.CmdSpace.Name = "CmdSpace"
        Me.CmdSpace.Size = New System.Drawing.Size(224, 42)
        Me.CmdSpace.TabIndex = 4
        Me.CmdSpace.TabStop = False
        Me.CmdSpace.Text = "مسافة"
        Me.CmdSpace.UseVisualStyleBackColor = True
        '
        'CmdBack
        '
        Me.CmdBack.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdBack.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.CmdBack.Location = New System.Drawing.Point(442, 236)
        Me.CmdBack.Name = "CmdBack"
        Me.CmdBack.Size = New System.Drawing.Size(94, 42)
        Me.CmdBack.TabIndex = 5
        Me.CmdBack.TabStop = False
        Me.CmdBack.Text = "حذف حرف"
        Me.CmdBack.UseVisualStyleBackColor = True
        '
        'CmdClear
        '
        Me.CmdClear.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdClear.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.CmdClear.Location = New System.Drawing.Point(542, 236)
        Me.CmdClear.Name = "CmdClear"
        Me.CmdClear.Size = New System.Drawing.Size(94, 42)
        Me.CmdClear.TabIndex = 6
        Me.CmdClear.TabStop = False
        Me.CmdClear.Text = "مسح"
        Me.CmdClear.UseVisualStyleBackColor = True
        '
        'CmdOk
        '
        Me.CmdOk.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CmdOk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.CmdOk.Location = New System.Drawing.Point(376, 290)
        Me.CmdOk.Name = "CmdOk"
        Me.CmdOk.Size = New System.Drawing.Size(126, 36)
        Me.CmdOk.TabIndex = 7
        Me.CmdOk.Text = "موافق"
        Me.CmdOk.UseVisualStyleBackColor = True
        '
        'CmdCancel
        '
        Me.CmdCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.CmdCancel.Location = New System.Drawing.Point(510, 290)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(126, 36)
        Me.CmdCancel.TabIndex = 8
        Me.CmdCancel.Text = "إلغاء الأمر"
        Me.CmdCancel.UseVisualStyleBackColor = True
        '
        'FrmKey
        '
        Me.AcceptButton = Me.CmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Lavender
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(648, 338)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me.CmdClear)
        Me.Controls.Add(Me.CmdBack)
        Me.Controls.Add(Me.CmdSpace)
        Me.Controls.Add(Me.CmdShift)
        Me.Controls.Add(Me.CmdLang)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Text1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmKey"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "لوحة المفاتيح ..."
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Text1 As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents CmdLang As System.Windows.Forms.Button
    Friend WithEvents CmdShift As System.Windows.Forms.Button
    Friend WithEvents CmdSpace As System.Windows.Forms.Button
    Friend WithEvents CmdBack As System.Windows.Forms.Button
    Friend WithEvents CmdClear As System.Windows.Forms.Button
    Friend WithEvents CmdOk As System.Windows.Forms.Button
    Friend WithEvents CmdCancel As System.Windows.Forms.Button
End Class
