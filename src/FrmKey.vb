''' <summary>
''' On-screen keyboard for touch screens. The caller may preload Text1.Text and set
''' Text1.MaxLength before ShowDialog; the keys never write past MaxLength. Only OK returns
''' DialogResult.OK, and then the caller reads Text1.Text.
''' </summary>
Public Class FrmKey
    ''' <summary>
    ''' Set from xLang at load and flipped by CmdLang; Make_Keys reads it to choose the rows.
    ''' </summary>
    Dim Arabic As Boolean          ' Arabic letters shown, else English
    Dim Shift As Boolean           ' English capitals

    Private Sub FrmKey_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' xLang 0 means Arabic keys and right-to-left entry; any other value gives English keys
        ' and English captions.
        Arabic = (xLang = 0)
        If xLang = 0 Then
            Text1.RightToLeft = Windows.Forms.RightToLeft.Yes
        Else
            Me.Text = "Keyboard ..."
            CmdSpace.Text = "Space" : CmdBack.Text = "Back" : CmdClear.Text = "Clear"
            CmdOk.Text = "OK" : CmdCancel.Text = "Cancel"
        End If
        ' Make_Keys reads Arabic, so it must run after the line above sets it.
        Make_Keys()
        ' The caret goes after any preloaded text, so the keys append to it.
        Text1.Select(Text1.TextLength, 0)
    End Sub

    Private Sub Make_Keys()
        Dim Rows() As String
        If Arabic Then
            Rows = New String() {"1234567890", "ضصثقفغعهخحجد", "شسيبلاتنمكط", "ذئءؤرىةوزظأإآ"}
        ElseIf Shift Then
            Rows = New String() {"1234567890", "QWERTYUIOP", "ASDFGHJKL", "ZXCVBNM.-@"}
        Else
            Rows = New String() {"1234567890", "qwertyuiop", "asdfghjkl", "zxcvbnm.-@"}
        End If
        ' Disposing a key removes it from Panel1, so index 0 is always the next old key.
        Do While Panel1.Controls.Count > 0
            Panel1.Controls(0).Dispose()
        Loop
        For R As Integer = 0 To Rows.Length - 1
            For C As Integer = 0 To Rows(R).Length - 1
                Dim B As New Button
                B.Text = Rows(R).Substring(C, 1)
                B.Font = New Font("Tahoma", 12, FontStyle.Bold)
                ' Keys of 46 by 42 on a 48 by 44 grid leave 2-pixel gaps; English 'f' (row 2,
                ' column 3) sits at Left 144, Top 88.
                B.Size = New Size(46, 42)
                B.TabStop = False
                B.UseVisualStyleBackColor = True
                ' Arabic rows start at the right edge, as on an Arabic keyboard.
                If Arabic Then B.Left = Panel1.Width - (C + 1) * 48 Else B.Left = C * 48
                B.Top = R * 44
                AddHandler B.Click, AddressOf Key_Click
                Panel1.Controls.Add(B)
            Next
        Next
        If Arabic Then CmdLang.Text = "English" Else CmdLang.Text = "عربي"
        ' Shift has no Arabic rows, so its button is off there; its value survives the switch back
        ' to English.
        CmdShift.Enabled = Not Arabic
    End Sub

    ''' <summary>
    ''' With MaxLength 10 and 10 characters typed, a key is dropped silently; with 3 of them
    ''' selected, 10 - 3 + 1 = 8 fits and replaces them.
    ''' </summary>
    Private Sub Put_Text(ByVal S As String)
        ' Text typed over a selection replaces it, so only the rest counts against MaxLength.
        If Text1.TextLength - Text1.SelectionLength + S.Length <= Text1.MaxLength Then Text1.SelectedText = S
        Text1.Focus()
    End Sub

    Private Sub Key_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Put_Text(CType(sender, Button).Text)
    End Sub

    Private Sub CmdSpace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSpace.Click
        Put_Text(" ")
    End Sub

    ''' <summary>
    ''' Deletes the selection, else the character before the caret; "abc" with the caret at 2
    ''' becomes "ac" with the caret at 1.
    ''' </summary>
    Private Sub CmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBack.Click
        Dim P As Integer = Text1.SelectionStart
        If Text1.SelectionLength > 0 Then
            Text1.SelectedText = ""
        ElseIf P > 0 Then
            Text1.Text = Text1.Text.Remove(P - 1, 1)
            ' Setting Text moves the caret, so it is put back where the deleted character was.
            Text1.Select(P - 1, 0)
        End If
        Text1.Focus()
    End Sub

    Private Sub CmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdClear.Click
        Text1.Text = ""
        Text1.Focus()
    End Sub

    Private Sub CmdLang_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdLang.Click
        Arabic = Not Arabic
        Make_Keys()
        Text1.Focus()
    End Sub

    Private Sub CmdShift_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdShift.Click
        Shift = Not Shift
        Make_Keys()
        Text1.Focus()
    End Sub
End Class
