''' <summary>
''' The password dialog. With LPass False it signs a user in after a company database has opened:
''' the user's rights and options are loaded and PassGo is set to True. With LPass True it lets a
''' user authorise one action for the signed-in user: the user typed here must hold the Constants
''' flag named in LPass_Users_F, and Del_UserName takes that user's name. The signed-in user is
''' not changed then. PassGo stays False when the dialog is cancelled.
''' </summary>
Public Class FrmPassA
    Dim DS As New DataSet

    Private Sub FrmPassA_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        PassGo = False
        DS.Clear()
        Read_To_DataSet("SELECT * FROM [Users] Order By [Number]", "Users", DS)
        UserName.Items.Clear()
        For I As Integer = 0 To DS.Tables("Users").Rows.Count - 1
            UserName.Items.Add(DS.Tables("Users").Rows(I)("UserName").ToString)
        Next
        If UserName.Items.Count > 0 Then UserName.SelectedIndex = 0
        PassWord.Clear()
        PassWord.Select()
    End Sub

    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        Dim Row As DataRow = Nothing

        For Each R As DataRow In DS.Tables("Users").Rows
            If R("UserName").ToString = UserName.Text Then
                Row = R
                Exit For
            End If
        Next

        If Row Is Nothing OrElse Not Pass_Check(PassWord.Text, Row("PassWord").ToString) Then
            MsgBox(LMessage(7), MsgBoxStyle.Exclamation, STitle)
            PassWord.Focus()
            PassWord.SelectAll()
        ElseIf LPass = False Then
            Read_Users_Data(Row("Number"))
            Read_Constants()
            ' Deleted POS lines are logged under this name unless another user authorises them.
            Del_UserName = Users_UserName
            PassGo = True
            Me.Close()
        ElseIf Read_Users_Check(Row("Number"), LPass_Users_F) Then
            Del_UserName = Row("UserName").ToString
            PassGo = True
            Me.Close()
        Else
            MsgBox(LMessage(35), MsgBoxStyle.Exclamation, STitle)
            PassWord.Focus()
            PassWord.SelectAll()
        End If
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        PassGo = False
        Me.Close()
    End Sub

End Class
