<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmCalc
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
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Cmd7 = New System.Windows.Forms.Button()
        Me.Cmd8 = New System.Windows.Forms.Button()
        Me.Cmd9 = New System.Windows.Forms.Button()
        Me.CmdBack = New System.Windows.Forms.Button()
        Me.Cmd4 = New System.Windows.Forms.Button()
        Me.Cmd5 = New System.Windows.Forms.Button()
        Me.Cmd6 = New System.Windows.Forms.Button()
        Me.CmdClear = New System.Windows.Forms.Button()
        Me.Cmd1 = New System.Windows.Forms.Button()
        Me.Cmd2 = New System.Windows.Forms.Button()
        Me.Cmd3 = New System.Windows.Forms.Button()
        Me.CmdSign = New System.Windows.Forms.Button()
        Me.CmdDot = New System.Windows.Forms.Button()
        Me.CmdPercent = New System.Windows.Forms.Button()
        Me.Cmd0 = New System.Windows.Forms.Button()
        Me.CmdOk = New System.Windows.Forms.Button()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Red
        Me.Label2.Location = New System.Drawing.Point(12, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 36)
        Me.Label2.TabIndex = 1
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Text1
        '
        Me.Text1.BackColor = System.Drawing.Color.White
        Me.Text1.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text1.ForeColor = System.Drawing.Color.Navy
        Me.Text1.Location = New System.Drawing.Point(56, 12)
        Me.Text1.Name = "Text1"
        Me.Text1.ReadOnly = True
        Me.Text1.Size = New System.Drawing.Size(140, 36)
        Me.Text1.TabIndex = 0
        Me.Text1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Purple
        Me.Label1.Location = New System.Drawing.Point(200, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 36)
        Me.Label1.TabIndex = 2
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Cmd7
        '
        Me.Cmd7.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Cmd7.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd7.Location = New System.Drawing.Point(12, 58)
        Me.Cmd7.Name = "Cmd7"
        Me.Cmd7.Size = New System.Drawing.Size(54, 48)
        Me.Cmd7.TabIndex = 3
        Me.Cmd7.TabStop = False
        Me.Cmd7.Text = "7"
        Me.Cmd7.UseVisualStyleBackColor = True
        '
        'Cmd8
        '
        Me.Cmd8.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Cmd8.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd8.Location = New System.Drawing.Point(70, 58)
        Me.Cmd8.Name = "Cmd8"
        Me.Cmd8.Size = New System.Drawing.Size(54, 48)
        Me.Cmd8.TabIndex = 4
        Me.Cmd8.TabStop = False
        Me.Cmd8.Text = "8"
        Me.Cmd8.UseVisualStyleBackColor = True
        '
        'Cmd9
        '
        Me.Cmd9.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Cmd9.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd9.Location = New System.Drawing.Point(128, 58)
        Me.Cmd9.Name = "Cmd9"
        Me.Cmd9.Size = New System.Drawing.Size(54, 48)
        Me.Cmd9.TabIndex = 5
        Me.Cmd9.TabStop = False
        Me.Cmd9.Text = "9"
        Me.Cmd9.UseVisualStyleBackColor = True
        '
        'CmdBack
        '
        Me.CmdBack.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdBack.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdBack.Location = New System.Drawing.Point(186, 58)
        Me.CmdBack.Name = "CmdBack"
        Me.CmdBack.Size = New System.Drawing.Size(54, 48)
        Me.CmdBack.TabIndex = 6
        Me.CmdBack.TabStop = False
        Me.CmdBack.Text = "<-"
        Me.CmdBack.UseVisualStyleBackColor = True
        '
        'Cmd4
        '
        Me.Cmd4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Cmd4.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd4.Location = New System.Drawing.Point(12, 110)
        Me.Cmd4.Name = "Cmd4"
        Me.Cmd4.Size = New System.Drawing.Size(54, 48)
        Me.Cmd4.TabIndex = 7
        Me.Cmd4.TabStop = False
        Me.Cmd4.Text = "4"
        Me.Cmd4.UseVisualStyleBackColor = True
        '
        'Cmd5
        '
        Me.Cmd5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Cmd5.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd5.Location = New System.Drawing.Point(70, 110)
        Me.Cmd5.Name = "Cmd5"
        Me.Cmd5.Size = New System.Drawing.Size(54, 48)
        Me.Cmd5.TabIndex = 8
        Me.Cmd5.TabStop = False
        Me.Cmd5.Text = "5"
        Me.Cmd5.UseVisualStyleBackColor = True
        '
        'Cmd6
        '
        Me.Cmd6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Cmd6.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd6.Location = New System.Drawing.Point(128, 110)
        Me.Cmd6.Name = "Cmd6"
        Me.Cmd6.Size = New System.Drawing.Size(54, 48)
        Me.Cmd6.TabIndex = 9
        Me.Cmd6.TabStop = False
        Me.Cmd6.Text = "6"
        Me.Cmd6.UseVisualStyleBackColor = True
        '
        'CmdClear
        '
        Me.CmdClear.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdClear.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdClear.Location = New System.Drawing.Point(186, 110)
        Me.CmdClear.Name = "CmdClear"
        Me.CmdClear.Size = New System.Drawing.Size(54, 48)
        Me.CmdClear.TabIndex = 10
        Me.CmdClear.TabStop = False
        Me.CmdClear.Text = "C"
        Me.CmdClear.UseVisualStyleBackColor = True
        '
        'Cmd1
        '
        Me.Cmd1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Cmd1.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd1.Location = New System.Drawing.Point(12, 162)
        Me.Cmd1.Name = "Cmd1"
        Me.Cmd1.Size = New System.Drawing.Size(54, 48)
        Me.Cmd1.TabIndex = 11
        Me.Cmd1.TabStop = False
        Me.Cmd1.Text = "1"
        Me.Cmd1.UseVisualStyleBackColor = True
        '
        'Cmd2
        '
        Me.Cmd2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Cmd2.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd2.Location = New System.Drawing.Point(70, 162)
        Me.Cmd2.Name = "Cmd2"
        Me.Cmd2.Size = New System.Drawing.Size(54, 48)
        Me.Cmd2.TabIndex = 12
        Me.Cmd2.TabStop = False
        Me.Cmd2.Text = "2"
        Me.Cmd2.UseVisualStyleBackColor = True
        '
        'Cmd3
        '
        Me.Cmd3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Cmd3.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd3.Location = New System.Drawing.Point(128, 162)
        Me.Cmd3.Name = "Cmd3"
        Me.Cmd3.Size = New System.Drawing.Size(54, 48)
        Me.Cmd3.TabIndex = 13
        Me.Cmd3.TabStop = False
        Me.Cmd3.Text = "3"
        Me.Cmd3.UseVisualStyleBackColor = True
        '
        'CmdSign
        '
        Me.CmdSign.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdSign.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdSign.Location = New System.Drawing.Point(186, 162)
        Me.CmdSign.Name = "CmdSign"
        Me.CmdSign.Size = New System.Drawing.Size(54, 48)
        Me.CmdSign.TabIndex = 14
        Me.CmdSign.TabStop = False
        Me.CmdSign.Text = "+/-"
        Me.CmdSign.UseVisualStyleBackColor = True
        '
        'CmdDot
        '
        Me.CmdDot.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdDot.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdDot.Location = New System.Drawing.Point(128, 214)
        Me.CmdDot.Name = "CmdDot"
        Me.CmdDot.Size = New System.Drawing.Size(54, 48)
        Me.CmdDot.TabIndex = 15
        Me.CmdDot.TabStop = False
        Me.CmdDot.Text = "."
        Me.CmdDot.UseVisualStyleBackColor = True
        '
        'CmdPercent
        '
        Me.CmdPercent.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdPercent.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdPercent.Location = New System.Drawing.Point(186, 214)
        Me.CmdPercent.Name = "CmdPercent"
        Me.CmdPercent.Size = New System.Drawing.Size(54, 48)
        Me.CmdPercent.TabIndex = 16
        Me.CmdPercent.TabStop = False
        Me.CmdPercent.Text = "%"
        Me.CmdPercent.UseVisualStyleBackColor = True
        '
        'Cmd0
        '
        Me.Cmd0.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Cmd0.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd0.Location = New System.Drawing.Point(12, 214)
        Me.Cmd0.Name = "Cmd0"
        Me.Cmd0.Size = New System.Drawing.Size(112, 48)
        Me.Cmd0.TabIndex = 17
        Me.Cmd0.TabStop = False
        Me.Cmd0.Text = "0"
        Me.Cmd0.UseVisualStyleBackColor = True
        '
        'CmdOk
        '
        Me.CmdOk.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdOk.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdOk.Location = New System.Drawing.Point(12, 270)
        Me.CmdOk.Name = "CmdOk"
        Me.CmdOk.Size = New System.Drawing.Size(112, 48)
        Me.CmdOk.TabIndex = 18
        Me.CmdOk.TabStop = False
        Me.CmdOk.Text = "OK"
        Me.CmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CmdOk.UseVisualStyleBackColor = True
        '
        'CmdCancel
        '
        Me.CmdCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdCancel.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdCancel.Location = New System.Drawing.Point(128, 270)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(112, 48)
        Me.CmdCancel.TabIndex = 19
        Me.CmdCancel.TabStop = False
        Me.CmdCancel.Text = "Cancel"
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdCancel.UseVisualStyleBackColor = True
        '
        'FrmCalc
        '
        Me.AcceptButton = Me.CmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Lavender
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(252, 330)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me.Cmd0)
        Me.Controls.Add(Me.CmdPercent)
        Me.Controls.Add(Me.CmdDot)
        Me.Controls.Add(Me.CmdSign)
        Me.Controls.Add(Me.Cmd3)
        Me.Controls.Add(Me.Cmd2)
        Me.Controls.Add(Me.Cmd1)
        Me.Controls.Add(Me.CmdClear)
        Me.Controls.Add(Me.Cmd6)
        Me.Controls.Add(Me.Cmd5)
        Me.Controls.Add(Me.Cmd4)
        Me.Controls.Add(Me.CmdBack)
        Me.Controls.Add(Me.Cmd9)
        Me.Controls.Add(Me.Cmd8)
        Me.Controls.Add(Me.Cmd7)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.Label2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmCalc"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Number Pad"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Text1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Cmd7 As System.Windows.Forms.Button
    Friend WithEvents Cmd8 As System.Windows.Forms.Button
    Friend WithEvents Cmd9 As System.Windows.Forms.Button
    Friend WithEvents CmdBack As System.Windows.Forms.Button
    Friend WithEvents Cmd4 As System.Windows.Forms.Button
    Friend WithEvents Cmd5 As System.Windows.Forms.Button
    Friend WithEvents Cmd6 As System.Windows.Forms.Button
    Friend WithEvents CmdClear As System.Windows.Forms.Button
    Friend WithEvents Cmd1 As System.Windows.Forms.Button
    Friend WithEvents Cmd2 As System.Windows.Forms.Button
    Friend WithEvents Cmd3 As System.Windows.Forms.Button
    Friend WithEvents CmdSign As System.Windows.Forms.Button
    Friend WithEvents CmdDot As System.Windows.Forms.Button
    Friend WithEvents CmdPercent As System.Windows.Forms.Button
    Friend WithEvents Cmd0 As System.Windows.Forms.Button
    Friend WithEvents CmdOk As System.Windows.Forms.Button
    Friend WithEvents CmdCancel As System.Windows.Forms.Button
End Class
