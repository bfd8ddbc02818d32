' Lists the rows of the Stock_W table in a grid and lets the user add, edit, delete, print and
' export them, against one of three back ends chosen by DatabaseType (0 SqlClient, 1 OleDb, 2
' MySQL). Flex_Ref reloads the whole table into DT, binds it to DG and then calls S_Enabled to set
' which buttons are usable. Adding and editing go through the FrmCNE3 dialog, which is handed its
' input through the shared T_NumRec, New_Edit(7) and Is_Save(7). After a saved edit, Write_DG
' refreshes only the current row, while a saved new record triggers a full reload. Deletion first
' checks Stock_A and Stock_G for references, and most procedures swallow errors with On Error
' Resume Next.
Imports System.Data.OleDb

Public Class FrmCAE3
    ''' <summary>
    ''' Ni holds the Number key that Write_DG reads from the grid's hidden first column.
    ''' </summary>
    Dim Xi, Ni As Integer
    ''' <summary>
    ''' DT stays the same object for the form's lifetime and is cleared rather than replaced on each
    ''' reload.
    ''' </summary>
    Dim DT As New DataTable

    ''' <summary>
    ''' Re-reads the current row from Stock_W by its Number and writes Code, Name, UserName and Note
    ''' into grid cells 1 to 4, so one saved edit shows without reloading the table. It reuses
    ''' whichever shared command object is current instead of building a new one.
    ''' </summary>
    Private Sub Write_DG()
        On Error Resume Next
        ' Val turns an empty or non-numeric cell into 0. A key that matches no row makes Read
        ' return False, the field reads then fail, and On Error Resume Next skips them, leaving
        ' the cells unchanged.
        Ni = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        If DatabaseType = 0 Then
            ' Ni is an Integer, so only digits are concatenated into the SQL text.
            GSQLCmd.CommandText = "SELECT * FROM [Stock_W] Where [Number] = " & Ni
            GDR = GSQLCmd.ExecuteReader()
            GDR.Read()
            DG.Item(1, DG.CurrentRow.Index).Value = GDR("Code")
            DG.Item(2, DG.CurrentRow.Index).Value = GDR("Name")
            DG.Item(3, DG.CurrentRow.Index).Value = GDR("UserName")
            DG.Item(4, DG.CurrentRow.Index).Value = GDR("Note")
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "SELECT * FROM [Stock_W] Where [Number] = " & Ni
            AccessDR = AccessCmd.ExecuteReader()
            AccessDR.Read()
            DG.Item(1, DG.CurrentRow.Index).Value = AccessDR("Code")
            DG.Item(2, DG.CurrentRow.Index).Value = AccessDR("Name")
            DG.Item(3, DG.CurrentRow.Index).Value = AccessDR("UserName")
            DG.Item(4, DG.CurrentRow.Index).Value = AccessDR("Note")
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            ' The MySQL branch drops the square brackets, which MySQL does not accept as
            ' identifier quotes.
            MySQLCmd.CommandText = "SELECT * FROM Stock_W Where Number = " & Ni
            MyDR = MySQLCmd.ExecuteReader()
            MyDR.Read()
            DG.Item(1, DG.CurrentRow.Index).Value = MyDR("Code")
            DG.Item(2, DG.CurrentRow.Index).Value = MyDR("Name")
            DG.Item(3, DG.CurrentRow.Index).Value = MyDR("UserName")
            DG.Item(4, DG.CurrentRow.Index).Value = MyDR("Note")
            MyDR.Close()
        End If
    End Sub

    ''' <summary>
    ''' Adding (P05) depends only on Users_CheckL(137). Deleting (P03) and editing (P04) need at
    ''' least one row plus Users_CheckL(138) and Users_CheckL(136). Printing and export need only a
    ''' row.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next

        P05.Enabled = Users_CheckL(137)
        If DG.RowCount > 0 Then
            P03.Enabled = Users_CheckL(138)
            P04.Enabled = Users_CheckL(136)
            P06.Enabled = True
            P09.Enabled = True
        Else
            P03.Enabled = False
            P04.Enabled = False
            P06.Enabled = False
            P09.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch. The grid is unbound before DT is cleared and rebound only
    ''' after DT.Load has filled it. Each call also replaces the shared command objects that
    ''' Write_DG and P03_Click later reuse.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next

        Me.Cursor = Cursors.WaitCursor
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()
        If DatabaseType = 0 Then
            GSQLCmd = New SqlClient.SqlCommand("SELECT [Number], [Code], [Name], [UserName], [Note] FROM Stock_W Order By [Code]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDbCommand("SELECT [Number], [Code], [Name], [UserName], [Note] FROM Stock_W Order By [Code]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT Number, Code, Name, UserName, Note FROM Stock_W Order By Code", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
        End If
        ' Runs after the load, so the button states follow the new row count.
        S_Enabled()
        ' Column indices follow the SELECT order: 0 Number (hidden), 1 Code, 2 Name, 3 UserName, 4
        ' Note. If the load failed and no columns exist, these lines error and are skipped.
        DG.Columns(1).HeaderText = "Code"
        DG.Columns(2).HeaderText = "Category Name"
        DG.Columns(3).HeaderText = "Category Main"
        DG.Columns(4).HeaderText = "Images Filename"
        DG.Columns(0).Visible = False
        DG.Columns(1).Width = 60
        DG.Columns(2).Width = 150
        DG.Columns(4).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        DG.Columns(3).Width = 150
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs on every cell format and sets the grid-wide styles, giving cyan rows alternating with
    ''' white.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub FrmCAE3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub

    Private Sub FrmCAE3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Flex_Ref()
    End Sub

    Private Sub FrmCAE3_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Confirmation is asked only when Users_Check(1) is true. Otherwise T_NumRec is set to 6, the
    ''' MsgBoxResult.Yes value, so the deletion proceeds unasked.
    ''' </summary>
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        On Error Resume Next
        If Users_Check(1) Then
            T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle)
        Else
            T_NumRec = 6
        End If
        If T_NumRec = 6 Then
            Me.Cursor = Cursors.WaitCursor
            Call Open_Net()
            For Each T1 As DataGridViewRow In DG.SelectedRows
                PassGo = True
                ' Clearing Err for each row keeps an error from an earlier row from blocking this
                ' one.
                Err.Clear()
                If PassGo = True Then
                    If DatabaseType = 0 Then
                        GSQLCmd.CommandText = "SELECT * FROM Stock_A Where [GCode] = @GCode"
                        GSQLCmd.Parameters.Clear()
                        ' A Stock_A row whose GCode equals this row's Code (column 1) counts as a
                        ' reference.
                        GSQLCmd.Parameters.AddWithValue("@GCode", DG.Item(1, T1.Index).Value)
                        GDR = GSQLCmd.ExecuteReader()
                        GDR.Read()
                        ' HasRows is true whenever the query returned any row, whatever Read did.
                        If GDR.HasRows Then PassGo = False
                        GDR.Close()
                        GSQLCmd.Parameters.Clear()
                    ElseIf DatabaseType = 1 Then
                        AccessCmd.CommandText = "SELECT * FROM Stock_A Where [GCode] = ?"
                        AccessCmd.Parameters.Clear()
                        AccessCmd.Parameters.AddWithValue("@GCode", DG.Item(1, T1.Index).Value)
                        AccessDR = AccessCmd.ExecuteReader()
                        AccessDR.Read()
                        If AccessDR.HasRows Then PassGo = False
                        AccessDR.Close()
                        AccessCmd.Parameters.Clear()
                    ElseIf DatabaseType = 2 Then
                        MySQLCmd.CommandText = "SELECT * FROM Stock_A Where GCode = @GCode"
                        MySQLCmd.Parameters.Clear()
                        MySQLCmd.Parameters.AddWithValue("@GCode", DG.Item(1, T1.Index).Value)
                        MyDR = MySQLCmd.ExecuteReader()
                        MyDR.Read()
                        If MyDR.HasRows Then PassGo = False
                        MyDR.Close()
                        MySQLCmd.Parameters.Clear()
                    End If
                End If
                If PassGo = True Then
                    If DatabaseType = 0 Then
                        GSQLCmd.CommandText = "SELECT * FROM Stock_G Where [SGroup] = @SGroup"
                        GSQLCmd.Parameters.Clear()
                        ' A Stock_G row whose SGroup equals this row's Name (column 2) also counts
                        ' as a reference.
                        GSQLCmd.Parameters.AddWithValue("@SGroup", DG.Item(2, T1.Index).Value)
                        GDR = GSQLCmd.ExecuteReader()
                        GDR.Read()
                        If GDR.HasRows Then PassGo = False
                        GDR.Close()
                        GSQLCmd.Parameters.Clear()
                    ElseIf DatabaseType = 1 Then
                        AccessCmd.CommandText = "SELECT * FROM Stock_G Where [SGroup] = ?"
                        AccessCmd.Parameters.Clear()
                        AccessCmd.Parameters.AddWithValue("@SGroup", DG.Item(2, T1.Index).Value)
                        AccessDR = AccessCmd.ExecuteReader()
                        AccessDR.Read()
                        If AccessDR.HasRows Then PassGo = False
                        AccessDR.Close()
                        AccessCmd.Parameters.Clear()
                    ElseIf DatabaseType = 2 Then
                        MySQLCmd.CommandText = "SELECT * FROM Stock_G Where SGroup = @SGroup"
                        MySQLCmd.Parameters.Clear()
                        MySQLCmd.Parameters.AddWithValue("@SGroup", DG.Item(2, T1.Index).Value)
                        MyDR = MySQLCmd.ExecuteReader()
                        MyDR.Read()
                        If MyDR.HasRows Then PassGo = False
                        MyDR.Close()
                        MySQLCmd.Parameters.Clear()
                    End If
                End If
                ' Any error during the checks blocks the deletion, because a failed query could
                ' hide a reference.
                If Err.Number <> 0 Then PassGo = False
                If PassGo = True Then
                    ' The database row is removed first, then the bound DataRowView is deleted
                    ' from DT, so the grid drops it without a reload.
                    Call Data_Delete("Stock_W", " Where [Number] = " & DG.Item(0, T1.Index).Value)
                    CType(T1.DataBoundItem, DataRowView).Delete()
                Else
                    MsgBox("You can't delete category of related substances", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, STitle)
                End If
                ' Lets the UI repaint between rows of a large selection.
                Application.DoEvents()
            Next
            Me.Cursor = Cursors.Default
            ' Runs after the loop, so the buttons turn off if the deletes emptied the grid.
            Call S_Enabled()
            Call Close_Net()
        End If
    End Sub

    ''' <summary>
    ''' Also handles double-clicks, which bypass a disabled P04 button. For that reason P04.Enabled
    ''' is passed to the dialog as New_Edit(7) rather than assumed true.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click, DG.MouseDoubleClick
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        DG.Focus()
        New_Edit(7) = P04.Enabled
        ' Reset before the dialog opens, so only a save inside FrmCNE3 can make the row refresh.
        Is_Save(7) = False
        ' T_NumRec hands the dialog the Number of the record to open.
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        FrmCNE3.ShowDialog(Me)
        If Is_Save(7) Then
            Call Write_DG()
        End If
    End Sub

    Private Sub P05_Click(sender As System.Object, e As System.EventArgs) Handles P05.Click
        On Error Resume Next
        ' T_NumRec of 0 with New_Edit(7) True opens the dialog for a new record.
        T_NumRec = 0
        Is_Save(7) = False
        New_Edit(7) = True
        FrmCNE3.ShowDialog(Me)
        If Is_Save(7) Then
            ' A full reload, not Write_DG, places the new row in its Code order.
            Call Flex_Ref()
        End If
    End Sub

    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' The shared Header and Footer are blanked before the grid is handed to ClassPrinterE.
        Header = ""
        Footer = ""
        Call ClassPrinterE.Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(sender As System.Object, e As System.EventArgs) Handles P07.Click
        Call Flex_Ref()
    End Sub

    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ' The export dialog is given the grid itself through its DG property.
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Enter follows the same edit path as P04_Click.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' Suppressing the key stops the grid from moving down a row, so CurrentRow is still
            ' the edited row when Write_DG runs.
            e.SuppressKeyPress = True
            New_Edit(7) = P04.Enabled
            Is_Save(7) = False
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            FrmCNE3.ShowDialog(Me)
            If Is_Save(7) Then
                Call Write_DG()
            End If
        End If
    End Sub
End Class
