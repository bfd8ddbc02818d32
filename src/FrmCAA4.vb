''' <summary>
''' Shows the ACC_Y rows in a grid and lets the user add, edit or delete them. Flex_Ref reloads the
''' shared DataTable through whichever of three database providers DatabaseType selects, then
''' reapplies button permissions and column layout; form load, F5 and P05 all call it. Editing and
''' adding both open FrmDORLEZO4, passing data through New_Edit(5), T_NumRec and Is_Save(5), and the
''' grid reloads only when the dialog sets Is_Save(5). Deleting removes a row from the database
''' through Data_Delete and from the bound table.
''' </summary>
Public Class FrmCAA4
    ''' <summary>
    ''' A single table is reused across refreshes. Flex_Ref clears it before each load so rows are
    ''' not appended twice.
    ''' </summary>
    Dim DT As New DataTable
    ''' <summary>
    ''' P04 depends only on permission. P02 and P03 also need at least one row, so an empty grid
    ''' disables them whatever the permission.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        P04.Enabled = Users_CheckL(141)
        If DG.RowCount > 0 Then
            P02.Enabled = Users_CheckL(142)
            P03.Enabled = Users_CheckL(140)
        Else
            P02.Enabled = False
            P03.Enabled = False
        End If
    End Sub
    Private Sub Flex_Ref()
        ' With Resume Next, a failed query or missing column does not stop the method: the table
        ' stays empty, the remaining lines still run and the cursor is still reset.
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        ' The grid is detached from DT before the table is cleared, and it is rebound only after
        ' Load fills it.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()
        If DatabaseType = 0 Then
            GSQLCmd = New SqlClient.SqlCommand("SELECT [Number], [Money], [RMoney], [SolM], [SolN], [PMoney], [SolO] FROM ACC_Y Order By [Number]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDb.OleDbCommand("SELECT [Number], [Money], [RMoney], [SolM], [SolN], [PMoney], [SolO] FROM ACC_Y Order By [Number]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT Number, Money, RMoney, SolM, SolN, PMoney, SolO FROM ACC_Y Order By Number", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
        End If
        ' This runs after binding so that RowCount reflects the freshly loaded rows.
        S_Enabled()
        ' Column 0 is Number. It is hidden, but the delete and edit handlers still read it as the
        ' row key.
        DG.Columns(0).Visible = False
        DG.Columns(1).HeaderText = "العملة"
        DG.Columns(2).HeaderText = "رمزها"
        DG.Columns(3).HeaderText = "التعادل"
        DG.Columns(4).HeaderText = "المكافئ"
        DG.Columns(5).HeaderText = "الجزء"
        DG.Columns(6).HeaderText = "الدقة"
        DG.Columns(1).Width = 70
        DG.Columns(2).Width = 70
        DG.Columns(3).Width = 70
        DG.Columns(4).Width = 70
        DG.Columns(5).Width = 70
        DG.Columns(6).Width = 70
        ' Only column 1 stretches to fill the spare width; the others stay at 70.
        DG.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Rows alternate between cyan and white.
        DG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    Private Sub FrmCAA4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()

        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()

        End If
    End Sub
    Private Sub FrmCAA4_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Flex_Ref()
    End Sub
    Private Sub FrmCAA4_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The loaded rows are dropped on close; Flex_Ref reloads them the next time the form
        ' loads.
        DT.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    Private Sub P02_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P02.Click
        On Error Resume Next
        If Users_Check(1) Then
            ' 20 combines Yes/No buttons with a critical icon, and 6 is the Yes result. Users
            ' without check 1 skip the prompt because 6 is forced.
            T_NumRec = MsgBox(LMessage(6), 20, STitle)
        Else
            T_NumRec = 6
        End If
        If T_NumRec = 6 Then
            Me.Cursor = Cursors.WaitCursor
            ' Open_Net and Close_Net bracket the whole batch of deletes.
            Call Open_Net()
            For Each row As DataGridViewRow In DG.SelectedRows
                ' Numbers of 1 or lower are protected. For example, a row with Number 1 shows the
                ' warning and stays, while Number 3 is deleted.
                If DG(0, row.Index).Value > 1 Then
                    Call Data_Delete("ACC_Y", " Where [Number] = " & DG(0, row.Index).Value)
                    ' Deleting the DataRowView also removes the row from DT, so the grid updates
                    ' without a reload.
                    CType(row.DataBoundItem, DataRowView).Delete()
                Else
                    MsgBox("لا تستطيع حذف هذه العملة !", 48, STitle)
                End If
            Next
            Me.Cursor = Cursors.Default
            ' The check runs again because the deletes may have emptied the grid.
            Call S_Enabled()
            Call Close_Net()
        End If
    End Sub
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click, DG.MouseDoubleClick
        On Error Resume Next
        ' Without this guard, CurrentRow would be Nothing when the grid is empty.
        If DG.RowCount = 0 Then Exit Sub
        DG.Focus()
        ' FrmDORLEZO4 reads New_Edit(5), T_NumRec and Is_Save(5). Here the edit flag follows the edit
        ' permission, and T_NumRec holds the row's Number, or 0 for a new entry.
        New_Edit(5) = P03.Enabled
        Is_Save(5) = False
        T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
        FrmDORLEZO4.ShowDialog(Me)
        If Is_Save(5) Then
            Call Flex_Ref()
        End If
    End Sub
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        ' Adding is always editable, unlike P03, which passes its own enabled state.
        New_Edit(5) = True
        T_NumRec = 0
        Is_Save(5) = False
        FrmDORLEZO4.ShowDialog(Me)
        If Is_Save(5) Then
            Call Flex_Ref()
        End If
    End Sub
    Private Sub P05_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P05.Click
        Call Flex_Ref()
    End Sub
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' Suppressing the key stops the grid's default Enter handling from moving to the next
            ' row before CurrentRow is read.
            e.SuppressKeyPress = True
            New_Edit(5) = P03.Enabled
            Is_Save(5) = False
            T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
            FrmDORLEZO4.ShowDialog(Me)
            If Is_Save(5) Then
                Call Flex_Ref()
            End If
        End If
    End Sub
End Class
