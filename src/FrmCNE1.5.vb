Partial Public Class FrmCNE1
    Inherits System.Windows.Forms.Form

    Private Sub Users_List_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Users_List.SelectedIndexChanged
        ' List_Id runs parallel to Users_List, so the same index gives the record id of the chosen
        ' name. Both lists must keep the same order and length.
        List_Id.SelectedIndex = Users_List.SelectedIndex
        NumRec = List_Id.Items(List_Id.SelectedIndex)
        Read_Card()
    End Sub
    Private Sub CmdEdit1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdEdit1.Click
        On Error Resume Next
        FrmMain.FolderBrowserDialog1.ShowDialog()
        ' An empty path means nothing was chosen, and Text04 keeps its value.
        If Not FrmMain.FolderBrowserDialog1.SelectedPath = "" Then
            ' The path is stored with a trailing backslash. "C:\Data" becomes "C:\Data\", while
            ' "C:\" already ends with one and is kept as it is.
            If Mid(FrmMain.FolderBrowserDialog1.SelectedPath, Len(FrmMain.FolderBrowserDialog1.SelectedPath), 1) = "\" Then
                Text04.Text = FrmMain.FolderBrowserDialog1.SelectedPath
            Else
                Text04.Text = FrmMain.FolderBrowserDialog1.SelectedPath & "\"
            End If
        End If
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim X As New FrmUserE
        If X.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' NumRec is saved and restored around Read_Card, so the fields show the other user's
            ' card while the form's current record stays the one picked in Users_List.
            T_NumRec = NumRec
            X.List_Id.SelectedIndex = X.List1.SelectedIndex
            NumRec = X.List_Id.Items(X.List_Id.SelectedIndex)

            Read_Card()
            NumRec = T_NumRec
        End If
    End Sub
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        S_Save()
    End Sub
    
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim Q As Integer
        If Users_Check(3) = True Then
            ' OkCancel (1) plus AbortRetryIgnore (2) gives 3, the YesNoCancel style, which is why
            ' Yes and Cancel are tested. No closes without saving.
            Q = MsgBox(LMessage(17), MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore, STitle)
            If Q = MsgBoxResult.Cancel Then Exit Sub
            If Q = MsgBoxResult.Yes Then S_Save()
            Me.Close()
        Else
            Me.Close()
        End If
    End Sub
    Private Sub FrmCNE1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            CmdExit.Focus()
            ' Escape and F10 press the buttons through focus and Enter, so the same Click handlers
            ' run, including the save prompt on exit.
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub
    Private Sub FrmCNE1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Read_Group(SGroup)
        Read_Stock(Stock)
        Read_SMoney(Money)
        Read_SMoney(Money1)
        Read_Printer(Text01)
        Read_Printer(Text02)
        Read_Printer(Text03)
        Read_Users()
        Check15.Visible = ELVIZA22
        Check99.Visible = ELVIZA22
        ' Setting index 0 raises SelectedIndexChanged and loads the first user's card. Read_Users
        ' must add at least one entry, or this line throws.
        Users_List.SelectedIndex = 0
    End Sub
    Private Sub Title1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Title1.KeyPress, Title2.KeyPress, Title3.KeyPress, ACC_T_NumDoc1.KeyPress, ACC_T_NumDoc2.KeyPress, ACC_T_NumDoc3.KeyPress, ACC_T_Note2.KeyPress, ACC_T_NumDoc4.KeyPress, ACC_T_Note3.KeyPress, ACC_T_Note4.KeyPress, ACC_T_Users_Footer0.KeyPress, ACC_T_Users_Footer1.KeyPress, ACC_T_Users_Footer2.KeyPress, ACC_T_Users_Footer3.KeyPress, ACC_T_Users_Footer4.KeyPress, ACC_T_Users_Header0.KeyPress, ACC_T_Users_Header1.KeyPress, ACC_T_Users_Header2.KeyPress, ACC_T_Users_Header3.KeyPress, ACC_T_Users_Header4.KeyPress, txtUsers_ACC_T_FromEmail.KeyPress, txtUsers_ACC_T_FromPassword.KeyPress, txtUsers_ACC_T_ToEmail.KeyPress, txtUsers_ACC_T_ComPort.KeyPress, txtUsers_ACC_T_WelcomeText.KeyPress, txtUsers_ACC_T_AmountDueText.KeyPress, txtUsers_ACC_T_TotalText.KeyPress, txtUsers_ACC_T_ChangeText.KeyPress, txtUsers_ACC_T_Currency.KeyPress, Name13.KeyPress, Name1.KeyPress, Name3.KeyPress, Text06.KeyPress, Text04.KeyPress
        ' Only the single quote is rejected; every other key passes.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
    Private Sub Code1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Code1.KeyPress, Code3.KeyPress, Text05.KeyPress, txtUsers_ACC_T_InvDigit.KeyPress, txtUsers_ACC_T_MaxChar.KeyPress, txtUsers_ACC_T_Year.KeyPress
        ' This allows backspace (8), minus (45) and digits (48–57).
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then e.Handled = False Else e.Handled = True
    End Sub
    Private Sub NH_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ACC_T_NumDoc6.KeyPress, ACC_T_Amount6.KeyPress, ACC_T_Amount5.KeyPress, ACC_T_Amount1.KeyPress
        ' This is the same as the integer filter, plus the period (46) for decimals.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then e.Handled = False Else e.Handled = True
    End Sub
End Class
