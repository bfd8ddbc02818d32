Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
''' <summary>
''' Custom filter for the list screen whose number the caller puts in T_NumRec. The fields are that
''' screen's rows of the List table. Each condition the user adds becomes " And field op value";
''' OK joins them into SFilter ("" when there are none, which removes the filter) and sets PassGo.
''' The callers append SFilter to their SQL as it is, or turn it into a HAVING clause by dropping
''' its first five characters (" And "). Cancel leaves PassGo False.
''' </summary>
Public Class FrmFilterE
    Dim DT As New DataTable
    Dim My_Sql As Boolean
    Dim Oper() As String = {" = ", " <> ", " > ", " >= ", " < ", " <= ", " Like ", " Like "}

    Private Sub FrmFilterE_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PassGo = False
        List1.Items.Clear()
        List2.Items.Clear()
        SField.Items.Clear()
        SValue.Text = ""
        ' Screens 129 and 130 (Arabic 29 and 30) list a table of Temp.mdb, so their filter is Jet
        ' text whatever the company database is.
        My_Sql = (DatabaseType = 2 And T_NumRec Mod 100 <> 29 And T_NumRec Mod 100 <> 30)
        DT = New DataTable
        If DatabaseType = 0 Then
            Dim Cmd0 As New SqlCommand("SELECT [Field_Name], [Field_Caption2], [Field_Type] FROM [List] Where [Table_Number] = @Num Order By [Serial_Number]", GSQLConnection)
            Cmd0.Parameters.AddWithValue("@Num", T_NumRec)
            Dim R0 As SqlDataReader = Cmd0.ExecuteReader
            DT.Load(R0) : R0.Close()
        ElseIf DatabaseType = 1 Then
            Dim Cmd1 As New OleDbCommand("SELECT [Field_Name], [Field_Caption2], [Field_Type] FROM [List] Where [Table_Number] = ? Order By [Serial_Number]", AccessConnection)
            Cmd1.Parameters.AddWithValue("?", T_NumRec)
            Dim R1 As OleDbDataReader = Cmd1.ExecuteReader
            DT.Load(R1) : R1.Close()
        ElseIf DatabaseType = 2 Then
            Dim Cmd2 As New MySqlCommand("SELECT Field_Name, Field_Caption2, Field_Type FROM List Where Table_Number = @Num Order By Serial_Number", MySQLConnection)
            Cmd2.Parameters.AddWithValue("@Num", T_NumRec)
            Dim R2 As MySqlDataReader = Cmd2.ExecuteReader
            DT.Load(R2) : R2.Close()
        End If
        For Each Row As DataRow In DT.Rows
            If Row("Field_Caption2").ToString <> "" Then
                SField.Items.Add(Row("Field_Caption2").ToString)
            Else
                SField.Items.Add(Row("Field_Name").ToString)
            End If
        Next
        If SField.Items.Count > 0 Then SField.SelectedIndex = 0
        SOper.SelectedIndex = 0
    End Sub

    Private Function Sql_Text(ByVal S As String) As String
        ' Escape a text value written inside quotes in the filter
        S = Replace(S, "'", "''")
        If My_Sql Then S = Replace(S, "\", "\\")
        Return S
    End Function

    Private Sub CmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAdd.Click
        If SField.SelectedIndex < 0 Or SOper.SelectedIndex < 0 Then Exit Sub
        Dim F As String = DT.Rows(SField.SelectedIndex)("Field_Name").ToString
        Dim T As String = DT.Rows(SField.SelectedIndex)("Field_Type").ToString
        Dim V As String
        ' A calculated field "expression AS Alias" is compared by its expression.
        If InStrRev(F, " AS ", -1, CompareMethod.Text) > 0 Then F = Mid(F, 1, InStrRev(F, " AS ", -1, CompareMethod.Text) - 1)
        ' A plain column name is quoted for the engine; an expression goes in as it is.
        If Not F Like "*[!A-Za-z0-9_]*" Then
            If My_Sql Then F = "`" & F & "`" Else F = "[" & F & "]"
        End If
        ' Field_Type "N" is a number and "D" a date; anything else is compared as text. The two
        ' Like operators always compare text: "contains" and "begins with".
        If SOper.SelectedIndex = 6 Then
            V = "'%" & Sql_Text(SValue.Text) & "%'"
        ElseIf SOper.SelectedIndex = 7 Then
            V = "'" & Sql_Text(SValue.Text) & "%'"
        ElseIf T = "N" Then
            V = Trim(Str(Val(SValue.Text)))
        ElseIf T = "D" And IsDate(SValue.Text) Then
            V = "'" & Format(CDate(SValue.Text), R_Date) & "'"
        Else
            V = "'" & Sql_Text(SValue.Text) & "'"
        End If
        List2.Items.Add(F & Oper(SOper.SelectedIndex) & V)
        List1.Items.Add(SField.Text & " " & SOper.Text & " " & SValue.Text)
        SValue.Text = ""
    End Sub

    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        Dim i As Integer = List1.SelectedIndex
        If i < 0 Then Exit Sub
        List1.Items.RemoveAt(i)
        List2.Items.RemoveAt(i)
    End Sub

    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        ' A value typed but not yet added (Enter comes straight here) counts as one more condition.
        If SValue.Text <> "" Then CmdAdd_Click(CmdAdd, e)
        SFilter = ""
        For Each S As String In List2.Items
            SFilter = SFilter & " And " & S
        Next
        PassGo = True
        Me.Close()
    End Sub
End Class
