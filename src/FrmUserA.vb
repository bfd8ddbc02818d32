''' <summary>
''' Lets the user pick one entry from the Users table. Load fills List1 with names and List_Id with
''' their Numbers, then disables OK until a name is selected, and selection changes keep OK in step.
''' OK, a double-click and Enter all end in CmdOk, which returns DialogResult.OK only with a
''' selection, while Cancel returns DialogResult.Cancel.
''' </summary>
Public Class FrmUserA

    ''' <summary>
    ''' List1 shows the user names and List_Id holds their Numbers in the same order, so the caller
    ''' reads the chosen user's Number at List1's index.
    ''' </summary>
    Private Sub Read_Users()
        ' Errors in the read do not reach the caller; the form still opens.
        On Error Resume Next
        Dim DS As New DataSet
        List1.Items.Clear()
        List_Id.Items.Clear()
        Read_To_DataSet("SELECT [Number], [UserName] FROM [Users] Order By [Number]", "Users", DS)
        For I As Integer = 0 To DS.Tables("Users").Rows.Count - 1
            List_Id.Items.Add(DS.Tables("Users").Rows(I).Item("Number"))
            List1.Items.Add(DS.Tables("Users").Rows(I).Item("UserName").ToString)
        Next
        DS.Clear()
    End Sub

    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        If List1.SelectedIndex < 0 Then Exit Sub
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub List1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.SelectedIndexChanged
        CmdOk.Enabled = (List1.SelectedIndex >= 0)
    End Sub

    Private Sub List1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.DoubleClick
        CmdOk.PerformClick()
    End Sub

    Private Sub List1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles List1.KeyDown
        If e.KeyCode = Keys.Enter Then CmdOk.PerformClick()
    End Sub

    Private Sub FrmUserA_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Read_Users()
        ' Set after Read_Users, so OK starts off until a name is picked.
        CmdOk.Enabled = False
    End Sub

End Class
