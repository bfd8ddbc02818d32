Imports POS.Module2

Partial Public Class FrmDORLEZO1
    Inherits System.Windows.Forms.Form

    Private Sub Users_List_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Users_List.SelectedIndexChanged
        ' List_Id holds the record numbers in the same order as the names in Users_List, so both
        ' lists must keep the same count and order.
        List_Id.SelectedIndex = Users_List.SelectedIndex
        NumRec = List_Id.Items(List_Id.SelectedIndex)
        Read_Card()
    End Sub

    Private Sub CmdEdit1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdEdit1.Click
        On Error Resume Next
        FrmMain.FolderBrowserDialog1.ShowDialog()
        If FrmMain.FolderBrowserDialog1.SelectedPath <> "" Then
            ' Add a trailing backslash so file names can be appended directly: "D:\Backup" becomes
            ' "D:\Backup\", while a drive root like "D:\" is kept as is.
            If Mid$(FrmMain.FolderBrowserDialog1.SelectedPath, Len(FrmMain.FolderBrowserDialog1.SelectedPath), 1) <> "\" Then
                Text04.Text = FrmMain.FolderBrowserDialog1.SelectedPath & "\"
            Else
                Text04.Text = FrmMain.FolderBrowserDialog1.SelectedPath
            End If
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Form As New FrmUserA
        If Form.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' Load another user's settings into the fields, then restore NumRec, so the fields
            ' show that user's values while NumRec stays on the user chosen in Users_List.
            MdlConnection.T_NumRec = NumRec
            Form.List_Id.SelectedIndex = Form.List1.SelectedIndex
            NumRec = Form.List_Id.Items(Form.List_Id.SelectedIndex)
            Read_Card()
            NumRec = MdlConnection.T_NumRec
        End If
    End Sub

    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        S_Save()
    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim I As Integer
        'حالة الاستثناء
        If Users_Check(3) = True Then
            ' Yes saves and then closes, No closes without saving, and Cancel keeps the form open.
            I = MsgBox(LMessage(17), vbQuestion + vbYesNoCancel, STitle)
            If I = vbCancel Then Exit Sub
            If I = vbYes Then S_Save()
            Me.Close()
            'حالة عدم الاستثناء
        Else
            Me.Close()
        End If
    End Sub

    Private Sub FrmDORLEZO1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then   'إذا كانت القيمة المدخلة تساوي مفتاح زر ESC
            CmdExit.Focus()
            ' Escape presses CmdExit, so closing always goes through the unsaved-changes prompt.
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then    'F10 حفظ
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub

    Private Sub FrmDORLEZO1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Read_Group(SGroup)
        Call Read_Stock(Stock)
        Call Read_SMoney(Money)
        Call Read_SMoney(Money1)
        Call Read_Printer(Text01)
        Call Read_Printer(Text02)
        Call Read_Printer(Text03)

        'إضافة عناصر الشاشة للائحة المستخدم
        Read_Users()

        Check15.Visible = ELVIZA22
        Check99.Visible = ELVIZA22

        ' Fill the combo boxes before this line, because changing the selection loads the first
        ' user's card. An empty user list throws here.
        Users_List.SelectedIndex = 0
    End Sub

    Private Sub Title1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Title3.KeyPress, Title2.KeyPress, Title1.KeyPress, Text04.KeyPress, ACC_T_Note2.KeyPress, ACC_T_NumDoc2.KeyPress, ACC_T_Note3.KeyPress, ACC_T_NumDoc3.KeyPress, ACC_T_Note4.KeyPress, ACC_T_NumDoc4.KeyPress, ACC_T_Users_Footer4.KeyPress, ACC_T_Users_Footer3.KeyPress, ACC_T_Users_Footer2.KeyPress, ACC_T_Users_Footer1.KeyPress, ACC_T_Users_Footer0.KeyPress, ACC_T_Users_Header4.KeyPress, ACC_T_Users_Header3.KeyPress, ACC_T_Users_Header2.KeyPress, ACC_T_Users_Header1.KeyPress, ACC_T_Users_Header0.KeyPress, ACC_T_NumDoc1.KeyPress, txtUsers_ACC_T_ToEmail.KeyPress, txtUsers_ACC_T_FromPassword.KeyPress, txtUsers_ACC_T_FromEmail.KeyPress, txtUsers_ACC_T_Currency.KeyPress, txtUsers_ACC_T_ChangeText.KeyPress, txtUsers_ACC_T_TotalText.KeyPress, txtUsers_ACC_T_AmountDueText.KeyPress, txtUsers_ACC_T_WelcomeText.KeyPress, txtUsers_ACC_T_ComPort.KeyPress, Text06.KeyPress, Name1.KeyPress, Name13.KeyPress, Name3.KeyPress
        ' Swallow the apostrophe key only. Pasted text does not raise KeyPress.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

    Private Sub Code1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUsers_ACC_T_MaxChar.KeyPress, txtUsers_ACC_T_InvDigit.KeyPress, txtUsers_ACC_T_Year.KeyPress, Code1.KeyPress, Code3.KeyPress, Text05.KeyPress
        ' Accept only backspace, minus and digits. And binds tighter than Or, so the digit range
        ' is tested as one unit. A minus is accepted at any position, so "1-2" can be typed.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57 Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub NH_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ACC_T_Amount5.KeyPress, ACC_T_Amount6.KeyPress, ACC_T_NumDoc6.KeyPress, ACC_T_Amount1.KeyPress
        ' Also accepts a dot, and more than one dot can be typed.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57 Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

End Class
