' Lets the user choose which toolbar buttons show and edit each one's caption and width, then
' writes them back to the Tools table of DataBase.Mdb. Load reads every row in Serial_Number order
' into the three lists. Picking a row fills the two text boxes, and typing in them writes into the
' hidden lists at that row. OK walks the lists by index, so the lists must stay the same length
' and order from Load to OK.
Imports System.Data.Oledb
''' <summary>
''' Arabic twin of FrmFixed2: the same toolbar chooser, writing the Arabic set of [Tools]
''' (Tool_Caption2, Tool_Width) that Read_Tools applies when xLang is 0. List2 and List3 are hidden
''' lists kept parallel to List1, holding each button's caption and width at the same index.
''' </summary>
Public Class FrmFixed1
    Dim DataSet1 As New DataSet
    Dim DataRc As New OleDbDataAdapter

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        Dim i As Integer
        If MsgBox("هل أنت متأكد من التطبيق ؟", vbQuestion + vbYesNo, STitle) = vbYes Then
            ' Load closed the connection, so OK opens it again for the shared Cmd.
            PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
            Cmd.Connection = Cn
            For i = 0 To List1.Items.Count - 1
                If List1.GetItemChecked(i) = False Then
                    ' A width of 0 hides the button; Load ticks only rows whose width is above 0.
                    List3.Items(i) = 0
                ElseIf Val(List3.Items(i)) = 0 Then
                    ' A hidden button ticked again gets back the seeded width of 80.
                    List3.Items(i) = 80
                End If

                Cmd.CommandText = "UPDATE [Tools] SET [Tool_Caption2] = ?, [Tool_Width] = ? Where [Serial_Number] = ?"
                Cmd.Parameters.Clear()
                Cmd.Parameters.AddWithValue("?", List2.Items(i).ToString)
                Cmd.Parameters.AddWithValue("?", Val(List3.Items(i)))
                ' The row is found by index plus one, so Serial_Number is taken to run 1, 2, 3 in
                ' load order: the third item (i = 2) updates Serial_Number 3.
                Cmd.Parameters.AddWithValue("?", i + 1)
                Cmd.ExecuteNonQuery()
            Next i
            Cmd.Parameters.Clear()

            CLose_DataBaseAccess(Cn)
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

    Private Sub FrmFixed1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        List1.Items.Clear()
        List2.Items.Clear()
        List3.Items.Clear()
        PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        DataRc = New OleDbDataAdapter("Select * From [Tools] Order By [Serial_Number]", Cn)
        DataRc.Fill(DataSet1, "Tools")
        CLose_DataBaseAccess(Cn)

        With DataSet1.Tables("Tools")
            For i = 0 To .Rows.Count - 1
                ' The width text is compared as a number: "80" is ticked, "0" is not.
                If .Rows(i)("Tool_Width").ToString > 0 Then
                    List1.Items.Add(.Rows(i).Item("Tool_Caption2").ToString, True)
                Else
                    List1.Items.Add(.Rows(i).Item("Tool_Caption2").ToString, False)
                End If

                List2.Items.Add(.Rows(i).Item("Tool_Caption2").ToString)
                List3.Items.Add(.Rows(i).Item("Tool_Width").ToString)
            Next i
        End With
        ' Emptying the table stops a second Load on the same form from adding the rows twice.
        DataSet1.Clear()
        ' Setting the index raises SelectedIndexChanged, which fills the text boxes for the first
        ' button.
        List1.SelectedIndex = 0
        PassGo = False
    End Sub

    Private Sub List1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.SelectedIndexChanged
        ' Keeping the hidden lists on the same index makes the TextChanged handlers write to the
        ' selected button.
        List2.SelectedIndex = List1.SelectedIndex
        List3.SelectedIndex = List1.SelectedIndex
        Field_Caption2.Text = List2.Items(List2.SelectedIndex)
        Field_Width.Text = List3.Items(List3.SelectedIndex)
    End Sub

    Private Sub Field_Caption2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Field_Caption2.TextChanged
        List2.Items(List2.SelectedIndex) = Field_Caption2.Text
    End Sub

    Private Sub Field_Width_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Field_Width.TextChanged
        ' Val turns an empty or cleared box into 0; if that button stays ticked, OK stores 80
        ' instead.
        List3.Items(List3.SelectedIndex) = Val(Field_Width.Text)
    End Sub

    Private Sub Field_Caption2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Field_Caption2.KeyPress
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

    Private Sub Field_Width_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Field_Width.KeyPress
        'allow digits (0-9), minus and BackSpace only
        If (Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57)) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
End Class
