Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
''' <summary>
''' Column chooser for the list screen whose number the caller puts in T_NumRec: that screen's rows
''' of the List table in Serial_Number order (the rows Read_Records lays the grid out from). List2
''' and List3 are hidden lists kept parallel to List1, holding each column's caption and width at
''' the same index. Apply writes Field_Caption2 and Field_Width back and sets PassGo, so the caller
''' reads its layout again; Cancel leaves PassGo False.
''' </summary>
Public Class FrmFixedA
    Dim DT As New DataTable

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        Dim i As Integer
        If MsgBox("هل أنت متأكد من تطبيق التعديلات ؟", vbQuestion + vbYesNo, STitle) = vbYes Then
            For i = 0 To List1.Items.Count - 1
                If List1.GetItemChecked(i) = False Then
                    ' A width of 0 is how a hidden column is stored.
                    List3.Items(i) = 0
                ElseIf Val(List3.Items(i)) = 0 Then
                    ' A hidden column ticked again gets its default width back.
                    List3.Items(i) = Val(DT.Rows(i)("Def_Field_Width").ToString)
                    If Val(List3.Items(i)) = 0 Then List3.Items(i) = 100
                End If
                If DatabaseType = 0 Then
                    Dim Cmd0 As New SqlCommand("UPDATE [List] SET [Field_Caption2] = @Caption, [Field_Width] = @Width Where [Id] = @Id", GSQLConnection)
                    Cmd0.Parameters.AddWithValue("@Caption", List2.Items(i).ToString)
                    Cmd0.Parameters.AddWithValue("@Width", CInt(Val(List3.Items(i))))
                    Cmd0.Parameters.AddWithValue("@Id", DT.Rows(i)("Id"))
                    Cmd0.ExecuteNonQuery()
                ElseIf DatabaseType = 1 Then
                    ' OLE DB parameters bind by position, in the order of the placeholders.
                    Dim Cmd1 As New OleDbCommand("UPDATE [List] SET [Field_Caption2] = ?, [Field_Width] = ? Where [Id] = ?", AccessConnection)
                    Cmd1.Parameters.AddWithValue("?", List2.Items(i).ToString)
                    Cmd1.Parameters.AddWithValue("?", CInt(Val(List3.Items(i))))
                    Cmd1.Parameters.AddWithValue("?", DT.Rows(i)("Id"))
                    Cmd1.ExecuteNonQuery()
                ElseIf DatabaseType = 2 Then
                    Dim Cmd2 As New MySqlCommand("UPDATE List SET Field_Caption2 = @Caption, Field_Width = @Width Where Id = @Id", MySQLConnection)
                    Cmd2.Parameters.AddWithValue("@Caption", List2.Items(i).ToString)
                    Cmd2.Parameters.AddWithValue("@Width", CInt(Val(List3.Items(i))))
                    Cmd2.Parameters.AddWithValue("@Id", DT.Rows(i)("Id"))
                    Cmd2.ExecuteNonQuery()
                End If
            Next i
            PassGo = True
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

    Private Sub FrmFixedA_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PassGo = False
        List1.Items.Clear()
        List2.Items.Clear()
        List3.Items.Clear()
        DT = New DataTable
        If DatabaseType = 0 Then
            Dim Cmd0 As New SqlCommand("SELECT [Id], [Field_Name], [Field_Caption2], [Field_Width], [Def_Field_Width] FROM [List] Where [Table_Number] = @Num Order By [Serial_Number]", GSQLConnection)
            Cmd0.Parameters.AddWithValue("@Num", T_NumRec)
            Dim R0 As SqlDataReader = Cmd0.ExecuteReader
            DT.Load(R0) : R0.Close()
        ElseIf DatabaseType = 1 Then
            Dim Cmd1 As New OleDbCommand("SELECT [Id], [Field_Name], [Field_Caption2], [Field_Width], [Def_Field_Width] FROM [List] Where [Table_Number] = ? Order By [Serial_Number]", AccessConnection)
            Cmd1.Parameters.AddWithValue("?", T_NumRec)
            Dim R1 As OleDbDataReader = Cmd1.ExecuteReader
            DT.Load(R1) : R1.Close()
        ElseIf DatabaseType = 2 Then
            Dim Cmd2 As New MySqlCommand("SELECT Id, Field_Name, Field_Caption2, Field_Width, Def_Field_Width FROM List Where Table_Number = @Num Order By Serial_Number", MySQLConnection)
            Cmd2.Parameters.AddWithValue("@Num", T_NumRec)
            Dim R2 As MySqlDataReader = Cmd2.ExecuteReader
            DT.Load(R2) : R2.Close()
        End If

        With DT
            For i As Integer = 0 To .Rows.Count - 1
                ' A width above 0 is what marks the column as shown when the dialog loads. A column
                ' with no caption is listed by its field name.
                If .Rows(i)("Field_Caption2").ToString <> "" Then
                    List1.Items.Add(.Rows(i)("Field_Caption2").ToString, Val(.Rows(i)("Field_Width").ToString) > 0)
                Else
                    List1.Items.Add(.Rows(i)("Field_Name").ToString, Val(.Rows(i)("Field_Width").ToString) > 0)
                End If
                List2.Items.Add(.Rows(i)("Field_Caption2").ToString)
                List3.Items.Add(Val(.Rows(i)("Field_Width").ToString))
            Next i
        End With
        ' This raises SelectedIndexChanged, which fills the text boxes.
        If List1.Items.Count > 0 Then List1.SelectedIndex = 0
    End Sub

    Private Sub List1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.SelectedIndexChanged
        If List1.SelectedIndex < 0 Then Exit Sub
        List2.SelectedIndex = List1.SelectedIndex
        List3.SelectedIndex = List1.SelectedIndex
        Field_Caption2.Text = List2.Items(List2.SelectedIndex)
        ' Setting the text fires Field_Width_TextChanged, which writes Val of it back into List3.
        Field_Width.Text = List3.Items(List3.SelectedIndex)
    End Sub

    Private Sub Field_Caption2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Field_Caption2.TextChanged
        If List2.SelectedIndex < 0 Then Exit Sub
        List2.Items(List2.SelectedIndex) = Field_Caption2.Text
    End Sub

    Private Sub Field_Width_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Field_Width.TextChanged
        If List3.SelectedIndex < 0 Then Exit Sub
        List3.Items(List3.SelectedIndex) = Val(Field_Width.Text)
    End Sub

    Private Sub Field_Width_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Field_Width.KeyPress
        'allow digits (0-9) and BackSpace only
        If (Asc(e.KeyChar) = 8 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57)) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
End Class
