''' <summary>
''' Shows the rows of table ACC_Z (Number, Ras, UserName) in grid DG, sorted by Ras, and lets the
''' user add, edit or delete them. Flex_Ref reloads DT from whichever backend DatabaseType selects
''' (0 SQL Server, 1 OleDb, 2 MySQL), then S_Enabled sets which buttons are available from
''' Users_CheckL and the row count. Adding and editing open FrmDORLEZO7 as a modal dialog, passing
''' it the mode in New_Edit(4) and the record number in T_NumRec (0 for a new record); the grid
''' reloads only if the dialog sets Is_Save(4). Deleting a row first looks in Stock_A and then
''' Stock_G for rows whose Mensure equals that row's Ras, and removes the row only when neither
''' lookup finds a match.
''' </summary>
Public Class FrmCAA7
    ''' <summary>
    ''' Holds the loaded ACC_Z rows and is bound to DG; Flex_Ref empties and refills it on every
    ''' reload.
    ''' </summary>
    Dim DT As New DataTable
    ''' <summary>
    ''' P04 depends only on permission, while P02 and P03 also need at least one row, so an empty
    ''' grid disables them whatever the permissions allow.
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
    ''' The grid is unbound before DT is cleared, so it does not follow the table while it is being
    ''' emptied and refilled; under On Error Resume Next a failing step is skipped and the remaining
    ''' lines still run.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()
        ' Each backend runs the same query: bracketed identifiers for SQL Server and Access, plain
        ' ones for MySQL. The reader is closed once DT.Load has consumed it.
        If DatabaseType = 0 Then
            GSQLCmd = New SqlClient.SqlCommand("SELECT [Number], [Ras], [UserName] FROM ACC_Z Order By [Ras]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT : GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDb.OleDbCommand("SELECT [Number], [Ras], [UserName] FROM ACC_Z Order By [Ras]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT : AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT Number, Ras, UserName FROM ACC_Z Order By Ras", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT : MyDR.Close()
        End If
        ' Column indexes follow the SELECT order: 0 is Number (hidden, but used as the key by edit
        ' and delete), 1 is Ras (fills the remaining width) and 2 is UserName (fixed at 250).
        S_Enabled()
        DG.Columns(2).Width = 250
        DG.Columns(0).Visible = False

        DG.Columns(1).HeaderText = "القسم"
        DG.Columns(2).HeaderText = "الطابعة"
        DG.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sets the grid-wide styles on every formatting event, which gives cyan and white alternating
    ''' rows.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
            DG.DefaultCellStyle.BackColor = Color.Cyan
            DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Escape closes the form and F5 reloads the grid.
    ''' </summary>
    Private Sub FrmCAA7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub

    Private Sub FrmCAA7_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Flex_Ref()
    End Sub
    Private Sub FrmCAA7_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Asks for confirmation only when Users_Check(1) is true; otherwise T_NumRec is set to 6, the
    ''' value MsgBox returns for Yes, so the deletion goes ahead without asking.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        On Error Resume Next
        If Users_Check(1) Then
            T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, STitle)
        Else
            T_NumRec = 6
        End If
        If T_NumRec = 6 Then
            Me.Cursor = Cursors.WaitCursor
            ' The loop reuses the command objects last created by Flex_Ref and changes only their
            ' CommandText and parameters.
            Call Open_Net()
            Dim V As DataGridViewRow
            For Each V In DG.SelectedRows
                ' Resetting PassGo and Err for each selected row keeps an error from an earlier
                ' row from blocking this one.
                PassGo = True
                Err.Clear()
                If PassGo Then
                    ' Compares the row's Ras cell with Stock_A.Mensure; appending "" turns a null
                    ' cell into an empty string. Access binds the parameter by position through ?,
                    ' so its name there plays no part.
                    If DatabaseType = 0 Then
                        GSQLCmd.CommandText = "SELECT * FROM Stock_A Where [Mensure] = @Mensure"
                        GSQLCmd.Parameters.Clear()
                        GSQLCmd.Parameters.AddWithValue("@Mensure", DG.Item(1, V.Index).Value & "")
                        GDR = GSQLCmd.ExecuteReader : GDR.Read()
                        If GDR.HasRows Then PassGo = False
                        GDR.Close()
                        GSQLCmd.Parameters.Clear()
                    ElseIf DatabaseType = 1 Then
                        AccessCmd.CommandText = "SELECT * FROM Stock_A Where [Mensure] = ?"
                        AccessCmd.Parameters.Clear()
                        AccessCmd.Parameters.AddWithValue("@Mensure", DG.Item(1, V.Index).Value & "")
                        AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
                        If AccessDR.HasRows Then PassGo = False
                        AccessDR.Close()
                        AccessCmd.Parameters.Clear()
                    ElseIf DatabaseType = 2 Then
                        MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Mensure = @Mensure"
                        MySQLCmd.Parameters.Clear()
                        MySQLCmd.Parameters.AddWithValue("@Mensure", DG.Item(1, V.Index).Value & "")
                        MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
                        If MyDR.HasRows Then PassGo = False
                        MyDR.Close()
                        MySQLCmd.Parameters.Clear()
                    End If
                End If
                ' An error raised during the lookup also blocks the deletion, so a failed query
                ' never leads to a delete.
                If Err.Number <> 0 Then PassGo = False
                ' The Stock_G check runs only when Stock_A had no match.
                If PassGo Then
                    If DatabaseType = 0 Then
                        GSQLCmd.CommandText = "SELECT * FROM Stock_G Where [Mensure] = @Mensure"
                        GSQLCmd.Parameters.Clear()
                        GSQLCmd.Parameters.AddWithValue("@Mensure", DG.Item(1, V.Index).Value & "")
                        GDR = GSQLCmd.ExecuteReader : GDR.Read()
                        If GDR.HasRows Then PassGo = False
                        GDR.Close()
                        GSQLCmd.Parameters.Clear()
                    ElseIf DatabaseType = 1 Then
                        AccessCmd.CommandText = "SELECT * FROM Stock_G Where [Mensure] = ?"
                        AccessCmd.Parameters.Clear()
                        AccessCmd.Parameters.AddWithValue("@Mensure", DG.Item(1, V.Index).Value & "")
                        AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
                        If AccessDR.HasRows Then PassGo = False
                        AccessDR.Close()
                        AccessCmd.Parameters.Clear()
                    ElseIf DatabaseType = 2 Then
                        MySQLCmd.CommandText = "SELECT * FROM Stock_G Where Mensure = @Mensure"
                        MySQLCmd.Parameters.Clear()
                        MySQLCmd.Parameters.AddWithValue("@Mensure", DG.Item(1, V.Index).Value & "")
                        MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
                        If MyDR.HasRows Then PassGo = False
                        MyDR.Close()
                        MySQLCmd.Parameters.Clear()
                    End If
                End If
                If Err.Number <> 0 Then PassGo = False
                ' Example: a selected row with Number 12 and Ras X is deleted from ACC_Z only when
                ' neither stock table has Mensure = X; otherwise a warning is shown and the row
                ' stays. Deleting the DataRowView removes the row from the grid without a reload.
                If PassGo Then
                    Call Data_Delete("ACC_Z", " Where [Number] = " & DG.Item(0, V.Index).Value)
                    CType(V.DataBoundItem, DataRowView).Delete()
                Else
                    MsgBox("لا تستطيع حذف القسم لوجود مواد مرتبطة به", MsgBoxStyle.Exclamation, STitle)
                End If
                ' Lets the window repaint between rows.
                Application.DoEvents()
            Next
            Me.Cursor = Cursors.Default
            ' The deletions may have emptied the grid, so the button states are recomputed.
            S_Enabled()
            Call Close_Net()
        End If
    End Sub

    ''' <summary>
    ''' Also handles double-clicks on the grid; New_Edit(4) receives P03's enabled state, so a
    ''' double-click still opens the dialog when P03 is disabled, passing False. Val turns a null
    ''' Number into 0.
    ''' </summary>
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click, DG.MouseDoubleClick
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        DG.Focus()
        New_Edit(4) = P03.Enabled
        Is_Save(4) = False
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        FrmDORLEZO7.ShowDialog(Me)
        If Is_Save(4) Then Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' A new record is signalled by New_Edit(4) = True together with T_NumRec = 0.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        New_Edit(4) = True
        T_NumRec = 0
        Is_Save(4) = False
        FrmDORLEZO7.ShowDialog(Me)
        If Is_Save(4) Then Call Flex_Ref()
    End Sub

    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Enter opens the current row the same way P03 does; SuppressKeyPress stops the grid's own
    ''' Enter handling, so the key press does not move the grid before the dialog opens.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            e.SuppressKeyPress = True
            New_Edit(4) = P03.Enabled
            Is_Save(4) = False
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            FrmDORLEZO7.ShowDialog(Me)
            If Is_Save(4) Then Call Flex_Ref()
        End If
    End Sub
End Class
