<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Calculator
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
        Me.LBlDisplay = New System.Windows.Forms.Label()
        Me.Cmd7 = New System.Windows.Forms.Button()
        Me.Cmd8 = New System.Windows.Forms.Button()
        Me.Cmd9 = New System.Windows.Forms.Button()
        Me.CmdDiv = New System.Windows.Forms.Button()
        Me.Cmd4 = New System.Windows.Forms.Button()
        Me.Cmd5 = New System.Windows.Forms.Button()
        Me.Cmd6 = New System.Windows.Forms.Button()
        Me.CmdMul = New System.Windows.Forms.Button()
        Me.Cmd1 = New System.Windows.Forms.Button()
        Me.Cmd2 = New System.Windows.Forms.Button()
        Me.Cmd3 = New System.Windows.Forms.Button()
        Me.CmdSub = New System.Windows.Forms.Button()
        Me.Cmd0 = New System.Windows.Forms.Button()
        Me.CmdDot = New System.Windows.Forms.Button()
        Me.CmdEqual = New System.Windows.Forms.Button()
        Me.CmdAdd = New System.Windows.Forms.Button()
        Me.CmdClear = New System.Windows.Forms.Button()
        Me.CmdBack = New System.Windows.Forms.Button()
        Me.CmdOk = New System.Windows.Forms.Button()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LBlDisplay
        '
        Me.LBlDisplay.BackColor = System.Drawing.Color.White
        Me.LBlDisplay.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBlDisplay.Font = New System.Drawing.Font("Tahoma", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LBlDisplay.ForeColor = System.Drawing.Color.Navy
        Me.LBlDisplay.Location = New System.Drawing.Point(12, 12)
        Me.LBlDisplay.Name = "LBlDisplay"
        Me.LBlDisplay.Size = New System.Drawing.Size(236, 44)
        Me.LBlDisplay.TabIndex = 0
        Me.LBlDisplay.Text = "0"
        Me.LBlDisplay.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Cmd7
        '
        Me.Cmd7.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Cmd7.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd7.Location = New System.Drawing.Point(12, 64)
        Me.Cmd7.Name = "Cmd7"
        Me.Cmd7.Size = New System.Drawing.Size(56, 50)
        Me.Cmd7.TabIndex = 1
        Me.Cmd7.TabStop = False
        Me.Cmd7.Text = "7"
        Me.Cmd7.UseVisualStyleBackColor = True
        '
        'Cmd8
        '
        Me.Cmd8.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Cmd8.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd8.Location = New System.Drawing.Point(72, 64)
        Me.Cmd8.Name = "Cmd8"
        Me.Cmd8.Size = New System.Drawing.Size(56, 50)
        Me.Cmd8.TabIndex = 2
        Me.Cmd8.TabStop = False
        Me.Cmd8.Text = "8"
        Me.Cmd8.UseVisualStyleBackColor = True
        '
        'Cmd9
        '
        Me.Cmd9.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Cmd9.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd9.Location = New System.Drawing.Point(132, 64)
        Me.Cmd9.Name = "Cmd9"
        Me.Cmd9.Size = New System.Drawing.Size(56, 50)
        Me.Cmd9.TabIndex = 3
        Me.Cmd9.TabStop = False
        Me.Cmd9.Text = "9"
        Me.Cmd9.UseVisualStyleBackColor = True
        '
        'CmdDiv
        '
        Me.CmdDiv.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdDiv.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdDiv.Location = New System.Drawing.Point(192, 64)
        Me.CmdDiv.Name = "CmdDiv"
        Me.CmdDiv.Size = New System.Drawing.Size(56, 50)
        Me.CmdDiv.TabIndex = 4
        Me.CmdDiv.TabStop = False
        Me.CmdDiv.Text = "/"
        Me.CmdDiv.UseVisualStyleBackColor = True
        '
        'Cmd4
        '
        Me.Cmd4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Cmd4.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd4.Location = New System.Drawing.Point(12, 118)
        Me.Cmd4.Name = "Cmd4"
        Me.Cmd4.Size = New System.Drawing.Size(56, 50)
        Me.Cmd4.TabIndex = 5
        Me.Cmd4.TabStop = False
        Me.Cmd4.Text = "4"
        Me.Cmd4.UseVisualStyleBackColor = True
        '
        'Cmd5
        '
        Me.Cmd5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Cmd5.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd5.Location = New System.Drawing.Point(72, 118)
        Me.Cmd5.Name = "Cmd5"
        Me.Cmd5.Size = New System.Drawing.Size(56, 50)
        Me.Cmd5.TabIndex = 6
        Me.Cmd5.TabStop = False
        Me.Cmd5.Text = "5"
        Me.Cmd5.UseVisualStyleBackColor = True
        '
        'Cmd6
        '
        Me.Cmd6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Cmd6.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd6.Location = New System.Drawing.Point(132, 118)
        Me.Cmd6.Name = "Cmd6"
        Me.Cmd6.Size = New System.Drawing.Size(56, 50)
        Me.Cmd6.TabIndex = 7
        Me.Cmd6.TabStop = False
        Me.Cmd6.Text = "6"
        Me.Cmd6.UseVisualStyleBackColor = True
        '
        'CmdMul
        '
        Me.CmdMul.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdMul.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdMul.Location = New System.Drawing.Point(192, 118)
        Me.CmdMul.Name = "CmdMul"
        Me.CmdMul.Size = New System.Drawing.Size(56, 50)
        Me.CmdMul.TabIndex = 8
        Me.CmdMul.TabStop = False
        Me.CmdMul.Text = "*"
        Me.CmdMul.UseVisualStyleBackColor = True
        '
        'Cmd1
        '
        Me.Cmd1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Cmd1.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd1.Location = New System.Drawing.Point(12, 172)
        Me.Cmd1.Name = "Cmd1"
        Me.Cmd1.Size = New System.Drawing.Size(56, 50)
        Me.Cmd1.TabIndex = 9
        Me.Cmd1.TabStop = False
        Me.Cmd1.Text = "1"
        Me.Cmd1.UseVisualStyleBackColor = True
        '
        'Cmd2
        '
        Me.Cmd2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Cmd2.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd2.Location = New System.Drawing.Point(72, 172)
        Me.Cmd2.Name = "Cmd2"
        Me.Cmd2.Size = New System.Drawing.Size(56, 50)
        Me.Cmd2.TabIndex = 10
        Me.Cmd2.TabStop = False
        Me.Cmd2.Text = "2"
        Me.Cmd2.UseVisualStyleBackColor = True
        '
        'Cmd3
        '
        Me.Cmd3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Cmd3.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd3.Location = New System.Drawing.Point(132, 172)
        Me.Cmd3.Name = "Cmd3"
        Me.Cmd3.Size = New System.Drawing.Size(56, 50)
        Me.Cmd3.TabIndex = 11
        Me.Cmd3.TabStop = False
        Me.Cmd3.Text = "3"
        Me.Cmd3.UseVisualStyleBackColor = True
        '
        'CmdSub
        '
        Me.CmdSub.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdSub.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdSub.Location = New System.Drawing.Point(192, 172)
        Me.CmdSub.Name = "CmdSub"
        Me.CmdSub.Size = New System.Drawing.Size(56, 50)
        Me.CmdSub.TabIndex = 12
        Me.CmdSub.TabStop = False
        Me.CmdSub.Text = "-"
        Me.CmdSub.UseVisualStyleBackColor = True
        '
        'Cmd0
        '
        Me.Cmd0.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Cmd0.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd0.Location = New System.Drawing.Point(12, 226)
        Me.Cmd0.Name = "Cmd0"
        Me.Cmd0.Size = New System.Drawing.Size(56, 50)
        Me.Cmd0.TabIndex = 13
        Me.Cmd0.TabStop = False
        Me.Cmd0.Text = "0"
        Me.Cmd0.UseVisualStyleBackColor = True
        '
        'CmdDot
        '
        Me.CmdDot.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdDot.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdDot.Location = New System.Drawing.Point(72, 226)
        Me.CmdDot.Name = "CmdDot"
        Me.CmdDot.Size = New System.Drawing.Size(56, 50)
        Me.CmdDot.TabIndex = 14
        Me.CmdDot.TabStop = False
        Me.CmdDot.Text = "."
        Me.CmdDot.UseVisualStyleBackColor = True
        '
        'CmdEqual
        '
        Me.CmdEqual.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdEqual.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdEqual.Location = New System.Drawing.Point(132, 226)
        Me.CmdEqual.Name = "CmdEqual"
        Me.CmdEqual.Size = New System.Drawing.Size(56, 50)
        Me.CmdEqual.TabIndex = 15
        Me.CmdEqual.TabStop = False
        Me.CmdEqual.Text = "="
        Me.CmdEqual.UseVisualStyleBackColor = True
        '
        'CmdAdd
        '
        Me.CmdAdd.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdAdd.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdAdd.Location = New System.Drawing.Point(192, 226)
        Me.CmdAdd.Name = "CmdAdd"
        Me.CmdAdd.Size = New System.Drawing.Size(56, 50)
        Me.CmdAdd.TabIndex = 16
        Me.CmdAdd.TabStop = False
        Me.CmdAdd.Text = "+"
        Me.CmdAdd.UseVisualStyleBackColor = True
        '
        'CmdClear
        '
        Me.CmdClear.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdClear.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdClear.Location = New System.Drawing.Point(12, 280)
        Me.CmdClear.Name = "CmdClear"
        Me.CmdClear.Size = New System.Drawing.Size(56, 50)
        Me.CmdClear.TabIndex = 17
        Me.CmdClear.TabStop = False
        Me.CmdClear.Text = "C"
        Me.CmdClear.UseVisualStyleBackColor = True
        '
        'CmdBack
        '
        Me.CmdBack.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdBack.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdBack.Location = New System.Drawing.Point(72, 280)
        Me.CmdBack.Name = "CmdBack"
        Me.CmdBack.Size = New System.Drawing.Size(56, 50)
        Me.CmdBack.TabIndex = 18
        Me.CmdBack.TabStop = False
        Me.CmdBack.Text = "<-"
        Me.CmdBack.UseVisualStyleBackColor = True
        '
        'CmdOk
        '
        Me.CmdOk.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdOk.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdOk.Location = New System.Drawing.Point(132, 280)
        Me.CmdOk.Name = "CmdOk"
        Me.CmdOk.Size = New System.Drawing.Size(56, 50)
        Me.CmdOk.TabIndex = 19
        Me.CmdOk.TabStop = False
        Me.CmdOk.Text = "OK"
        Me.CmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CmdOk.UseVisualStyleBackColor = True
        '
        'CmdCancel
        '
        Me.CmdCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdCancel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdCancel.Location = New System.Drawing.Point(192, 280)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(56, 50)
        Me.CmdCancel.TabIndex = 20
        Me.CmdCancel.TabStop = False
        Me.CmdCancel.Text = "Cancel"
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdCancel.UseVisualStyleBackColor = True
        '
        'Calculator
        '
        Me.AcceptButton = Me.CmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Lavender
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(260, 342)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me.CmdBack)
        Me.Controls.Add(Me.CmdClear)
        Me.Controls.Add(Me.CmdAdd)
        Me.Controls.Add(Me.CmdEqual)
        Me.Controls.Add(Me.CmdDot)
        Me.Controls.Add(Me.Cmd0)
        Me.Controls.Add(Me.CmdSub)
        Me.Controls.Add(Me.Cmd3)
        Me.Controls.Add(Me.Cmd2)
        Me.Controls.Add(Me.Cmd1)
        Me.Controls.Add(Me.CmdMul)
        Me.Controls.Add(Me.Cmd6)
        Me.Controls.Add(Me.Cmd5)
        Me.Controls.Add(Me.Cmd4)
        Me.Controls.Add(Me.CmdDiv)
        Me.Controls.Add(Me.Cmd9)
        Me.Controls.Add(Me.Cmd8)
        Me.Controls.Add(Me.Cmd7)
        Me.Controls.Add(Me.LBlDisplay)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Calculator"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Calculator"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LBlDisplay As System.Windows.Forms.Label
    Friend WithEvents Cmd7 As System.Windows.Forms.Button
    Friend WithEvents Cmd8 As System.Windows.Forms.Button
    Friend WithEvents Cmd9 As System.Windows.Forms.Button
    Friend WithEvents CmdDiv As System.Windows.Forms.Button
    Friend WithEvents Cmd4 As System.Windows.Forms.Button
    Friend WithEvents Cmd5 As System.Windows.Forms.Button
    Friend WithEvents Cmd6 As System.Windows.Forms.Button
    Friend WithEvents CmdMul As System.Windows.Forms.Button
    Friend WithEvents Cmd1 As System.Windows.Forms.Button
    Friend WithEvents Cmd2 As System.Windows.Forms.Button
    Friend WithEvents Cmd3 As System.Windows.Forms.Button
    Friend WithEvents CmdSub As System.Windows.Forms.Button
    Friend WithEvents Cmd0 As System.Windows.Forms.Button
    Friend WithEvents CmdDot As System.Windows.Forms.Button
    Friend WithEvents CmdEqual As System.Windows.Forms.Button
    Friend WithEvents CmdAdd As System.Windows.Forms.Button
    Friend WithEvents CmdClear As System.Windows.Forms.Button
    Friend WithEvents CmdBack As System.Windows.Forms.Button
    Friend WithEvents CmdOk As System.Windows.Forms.Button
    Friend WithEvents CmdCancel As System.Windows.Forms.Button
End Class
