Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
''' <summary>
''' Sizes of the touch buttons of the POS screens (English twin of FrmZNA1): ACC_T row 17 holds the
''' category buttons and row 18 the product buttons, each as NumDoc = width, Note = height and
''' Num = font size. The POS screen rebuilds its buttons after this dialog closes.
''' </summary>
Public Class FrmZNE1

    Private Sub FrmZNE1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A value outside a box's range leaves the box at its default.
        On Error Resume Next
        ACC_T_NumDoc17.Value = Val(Users_ACC_T_NumDoc17)
        ACC_T_Note17.Value = Val(Users_ACC_T_Note17)
        ACC_T_Num17.Value = Val(Users_ACC_T_Num17)
        ACC_T_NumDoc18.Value = Val(Users_ACC_T_NumDoc18)
        ACC_T_Note18.Value = Val(Users_ACC_T_Note18)
        ACC_T_Num18.Value = Val(Users_ACC_T_Num18)
    End Sub

    Private Sub FrmZNE1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview is True: Esc closes and F10 saves through the buttons.
        If e.KeyCode = Keys.Escape Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F10 Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub

    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        Call Open_Net()
        Save_Row(17, ACC_T_Num17.Value, ACC_T_Note17.Value, ACC_T_NumDoc17.Value)
        Save_Row(18, ACC_T_Num18.Value, ACC_T_Note18.Value, ACC_T_NumDoc18.Value)
        Call Close_Net()

        ' The POS screens read the globals, so they take the new sizes without a new sign-in.
        Users_ACC_T_NumDoc17 = CStr(ACC_T_NumDoc17.Value)
        Users_ACC_T_Note17 = CStr(ACC_T_Note17.Value)
        Users_ACC_T_Num17 = CInt(ACC_T_Num17.Value)
        Users_ACC_T_NumDoc18 = CStr(ACC_T_NumDoc18.Value)
        Users_ACC_T_Note18 = CStr(ACC_T_Note18.Value)
        Users_ACC_T_Num18 = CInt(ACC_T_Num18.Value)
        Me.Close()
    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes one ACC_T settings row (the row must exist, as rows 1 to 25 do).
    ''' </summary>
    Private Sub Save_Row(ByVal Number As Integer, ByVal Num As Integer, ByVal Note As String, ByVal NumDoc As String)
        If DatabaseType = 0 Then
            Dim SCmd As New SqlCommand("UPDATE [ACC_T] SET [Num] = @Num, [Note] = @Note, [NumDoc] = @NumDoc Where [Number] = @Number", GSQLConnection)
            SCmd.Parameters.AddWithValue("@Num", Num)
            SCmd.Parameters.AddWithValue("@Note", Note)
            SCmd.Parameters.AddWithValue("@NumDoc", NumDoc)
            SCmd.Parameters.AddWithValue("@Number", Number)
            SCmd.ExecuteNonQuery()
        ElseIf DatabaseType = 1 Then
            ' OLE DB parameters bind by position, in the order of the placeholders.
            Dim ACmd As New OleDbCommand("UPDATE [ACC_T] SET [Num] = ?, [Note] = ?, [NumDoc] = ? Where [Number] = ?", AccessConnection)
            ACmd.Parameters.AddWithValue("?", Num)
            ACmd.Parameters.AddWithValue("?", Note)
            ACmd.Parameters.AddWithValue("?", NumDoc)
            ACmd.Parameters.AddWithValue("?", Number)
            ACmd.ExecuteNonQuery()
        ElseIf DatabaseType = 2 Then
            Dim MCmd As New MySqlCommand("UPDATE ACC_T SET Num = @Num, Note = @Note, NumDoc = @NumDoc Where Number = @Number", MySQLConnection)
            MCmd.Parameters.AddWithValue("@Num", Num)
            MCmd.Parameters.AddWithValue("@Note", Note)
            MCmd.Parameters.AddWithValue("@NumDoc", NumDoc)
            MCmd.Parameters.AddWithValue("@Number", Number)
            MCmd.ExecuteNonQuery()
        End If
    End Sub
End Class
