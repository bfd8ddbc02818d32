''' <summary>
''' Creates a company database on the engine in DatabaseType (Files > New Database, and Create in
''' FrmOpenA). New_Database builds it, fills the first rows with the user typed here as its owner
''' and lists it in DataBase.Mdb; it is then opened from FrmOpenA.
''' </summary>
Public Class FrmNewA

    Private Sub FrmNewA_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        SName.Clear()
        SFile.Clear()
        UserName.Clear()
        PassWord.Clear()
    End Sub

    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        If SName.Text.Trim = "" Then
            MsgBox("! أدخل إسم قاعدة البيانات أولاً", MsgBoxStyle.Exclamation, STitle)
            SName.Focus()
            SName.SelectAll()
        ElseIf SFile.Text.Trim = "" Then
            MsgBox("! أدخل ملف قاعدة البيانات أولاً", MsgBoxStyle.Exclamation, STitle)
            SFile.Focus()
            SFile.SelectAll()
        ElseIf UserName.Text.Trim = "" Then
            MsgBox("! أدخل إسم المستخدم أولاً", MsgBoxStyle.Exclamation, STitle)
            UserName.Focus()
            UserName.SelectAll()
        ElseIf MsgBox(LMessage(8), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            Try
                If New_Database(SName.Text.Trim, SFile.Text.Trim, UserName.Text.Trim, PassWord.Text) Then
                    Me.Cursor = Cursors.Default
                    Me.Close()
                Else
                    ' A database of that name is already there; nothing was made.
                    Me.Cursor = Cursors.Default
                    MsgBox(LMessage(26), MsgBoxStyle.Exclamation, STitle)
                    SFile.Focus()
                    SFile.SelectAll()
                End If
            Catch ex As Exception
                Me.Cursor = Cursors.Default
                GSQLConnection.Close()
                AccessConnection.Close()
                MySQLConnection.Close()
                DataName = ""
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, STitle)
            End Try
        End If
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

End Class
