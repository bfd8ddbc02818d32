' Lists the ACC_Z records (Number, Ras, UserName) in a grid and lets the user add, edit or delete
' them, using whichever of the three backends DatabaseType selects. Flex_Ref reloads the shared
' DataTable DT into the grid and then calls S_Enabled, which sets the buttons from the permission
' checks and the row count. Adding and editing hand state to FrmCNE7 through New_Edit(4), T_NumRec
' and Is_Save(4), and the list reloads only when Is_Save(4) comes back True. Deleting first checks
' each selected row's Ras value against Mensure in Stock_A and Stock_G.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public Class FrmCAE7

    ''' <summary>
    ''' One DataTable is kept for the life of the form and emptied before each reload rather than
    ''' replaced.
    ''' </summary>
    Dim DT As New DataTable

    ''' <summary>
    ''' P04 depends only on Users_CheckL(145). P02 and P03 also need at least one row, so an empty
    ''' grid always disables them.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        P04.Enabled = Users_CheckL(145)
        If DG.RowCount > 0 Then
            P02.Enabled = Users_CheckL(146)
            P03.Enabled = Users_CheckL(144)
        Else
            P02.Enabled = False
            P03.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Under On Error Resume Next a failed query just moves on. The grid can then end up unbound
    ''' with zero rows, which makes S_Enabled disable P02 and P03.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Cursor = Cursors.WaitCursor
        ' The grid is detached from DT before it is cleared, and each branch rebinds it after
        ' DT.Load.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()
        ' 0 uses SQL Server, 1 uses Access through OleDb and 2 uses MySQL, which gets the
        ' unbracketed names. Any other value leaves DT empty.
        If DatabaseType = 0 Then
            GSQLCmd = New SqlClient.SqlCommand("SELECT [Number], [Ras], [UserName] FROM ACC_Z Order By [Ras]", GSQLConnection) : GDR = GSQLCmd.ExecuteReader()
            DT.Load(GDR) : DG.DataSource = DT : GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDbCommand("SELECT [Number], [Ras], [UserName] FROM ACC_Z Order By [Ras]", AccessConnection) : AccessDR = AccessCmd.ExecuteReader()
            DT.Load(AccessDR) : DG.DataSource = DT : AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySqlCommand("SELECT Number, Ras, UserName FROM ACC_Z Order By Ras", MySQLConnection) : MyDR = MySQLCmd.ExecuteReader()
            DT.Load(MyDR) : DG.DataSource = DT : MyDR.Close()
        End If
        S_Enabled()
        ' The column indexes follow the SELECT order: 0 is Number (hidden, used as the key), 1 is
        ' Ras shown as Section, and 2 is UserName shown as Printer.
        DG.Columns(2).Width = 250
        DG.Columns(0).Visible = False
        DG.Columns(1).HeaderText = "Section"
        DG.Columns(2).HeaderText = "Printer"
        DG.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Cursor = Cursors.Default
    End Sub

    Private Sub DG_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub FrmCAE7_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    Private Sub FrmCAE7_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Flex_Ref()
    End Sub

    Private Sub FrmCAE7_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        On Error Resume Next
        ' The user is asked to confirm with LMessage(6) only when Users_Check(1) is true.
        ' Otherwise deletion goes ahead unasked.
        If Users_Check(1) Then
            T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, STitle)
        Else
            T_NumRec = MsgBoxResult.Yes
        End If
        If T_NumRec = MsgBoxResult.Yes Then
            ' The loop reuses the global command objects last created in Flex_Ref, changing only
            ' CommandText and parameters.
            Cursor = Cursors.WaitCursor : Open_Net()
            For Each item As DataGridViewRow In DG.SelectedRows
                PassGo = True
                ' Errors are cleared per row so one row's failure doesn't block the next. Any
                ' error raised during the checks then counts as a reason not to delete.
                Err.Clear()
                If PassGo Then
                    If DatabaseType = 0 Then
                        GSQLCmd.Parameters.Clear()
                        GSQLCmd.CommandText = "SELECT * FROM Stock_A Where [Mensure] = @Mensure"
                        ' Cells(1) holds Ras; appending "" turns a DBNull value into an empty
                        ' string.
                        GSQLCmd.Parameters.AddWithValue("@Mensure", DG.Rows(item.Index).Cells(1).Value & "")
                        GDR = GSQLCmd.ExecuteReader() : GDR.Read()
                        ' A single matching Stock_A row is enough to keep the section.
                        If GDR.HasRows Then PassGo = False
                        GDR.Close() : GSQLCmd.Parameters.Clear()
                    ElseIf DatabaseType = 1 Then
                        AccessCmd.Parameters.Clear()
                        AccessCmd.CommandText = "SELECT * FROM Stock_A Where [Mensure] = ?"
                        AccessCmd.Parameters.AddWithValue("?", DG.Rows(item.Index).Cells(1).Value & "")
                        AccessDR = AccessCmd.ExecuteReader() : AccessDR.Read()
                        If AccessDR.HasRows Then PassGo = False
                        AccessDR.Close() : AccessCmd.Parameters.Clear()
                    ElseIf DatabaseType = 2 Then
                        MySQLCmd.Parameters.Clear()
                        MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Mensure = @Mensure"
                        MySQLCmd.Parameters.AddWithValue("@Mensure", DG.Rows(item.Index).Cells(1).Value & "")
                        MyDR = MySQLCmd.ExecuteReader() : MyDR.Read()
                        If MyDR.HasRows Then PassGo = False
                        MyDR.Close() : MySQLCmd.Parameters.Clear()
                    End If
                End If
                If Err.Number <> 0 Then PassGo = False
                If PassGo Then
                    If DatabaseType = 0 Then
                        GSQLCmd.Parameters.Clear()
                        GSQLCmd.CommandText = "SELECT * FROM Stock_G Where [Mensure] = @Mensure"
                        GSQLCmd.Parameters.AddWithValue("@Mensure", DG.Rows(item.Index).Cells(1).Value & "")
                        GDR = GSQLCmd.ExecuteReader() : GDR.Read()
                        If GDR.HasRows Then PassGo = False
                        GDR.Close() : GSQLCmd.Parameters.Clear()
                    ElseIf DatabaseType = 1 Then
                        AccessCmd.Parameters.Clear()
                        AccessCmd.CommandText = "SELECT * FROM Stock_G Where [Mensure] = ?"
                        AccessCmd.Parameters.AddWithValue("?", DG.Rows(item.Index).Cells(1).Value & "")
                        AccessDR = AccessCmd.ExecuteReader() : AccessDR.Read()
                        If AccessDR.HasRows Then PassGo = False
                        AccessDR.Close() : AccessCmd.Parameters.Clear()
                    ElseIf DatabaseType = 2 Then
                        MySQLCmd.Parameters.Clear()
                        MySQLCmd.CommandText = "SELECT * FROM Stock_G Where Mensure = @Mensure"
                        MySQLCmd.Parameters.AddWithValue("@Mensure", DG.Rows(item.Index).Cells(1).Value & "")
                        MyDR = MySQLCmd.ExecuteReader() : MyDR.Read()
                        If MyDR.HasRows Then PassGo = False
                        MyDR.Close() : MySQLCmd.Parameters.Clear()
                    End If
                End If
                If Err.Number <> 0 Then PassGo = False
                If PassGo Then
                    ' For example, an unused section with Number 7 is removed from ACC_Z by Number
                    ' = 7. Deleting its DataRowView then drops it from DT, so the grid updates
                    ' without a reload. Val returns 0 for non-numeric text.
                    Data_Delete("ACC_Z", " Where [Number] = " & Val(DG.Rows(item.Index).Cells(0).Value)) : CType(item.DataBoundItem, DataRowView).Delete()
                Else
                    ' One message is shown per blocked row, so three used sections selected give
                    ' three messages.
                    MsgBox("You can't delete section of related substances", vbExclamation, STitle)
                End If
                ' DoEvents keeps the form responsive between rows.
                Application.DoEvents()
            Next
            ' S_Enabled runs again so that removing the last row disables P02 and P03.
            Cursor = Cursors.Default : S_Enabled() : Close_Net()
        End If
    End Sub

    ''' <summary>
    ''' A double-click on the grid reaches this handler even when P03 is disabled; New_Edit(4) then
    ''' gets False. T_NumRec carries the current row's Number.
    ''' </summary>
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click, DG.MouseDoubleClick
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        DG.Focus()
        New_Edit(4) = P03.Enabled : Is_Save(4) = False : T_NumRec = CInt(Val(DG.Item(0, DG.CurrentRow.Index).Value)) : FrmCNE7.ShowDialog(Me)
        If Is_Save(4) Then Flex_Ref()
    End Sub

    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        ' New_Edit(4) is True and T_NumRec is 0, so no existing record number is passed to
        ' FrmCNE7.
        New_Edit(4) = True : T_NumRec = 0 : Is_Save(4) = False : FrmCNE7.ShowDialog(Me)
        If Is_Save(4) Then Flex_Ref()
    End Sub

    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Enter follows the same path as P03. SuppressKeyPress stops the grid's default Enter
    ''' handling, which would otherwise move the current row before it is read.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            e.SuppressKeyPress = True
            New_Edit(4) = P03.Enabled : Is_Save(4) = False : T_NumRec = CInt(Val(DG.Item(0, DG.CurrentRow.Index).Value)) : FrmCNE7.ShowDialog(Me)
            If Is_Save(4) Then Flex_Ref()
        End If
    End Sub

End Class
