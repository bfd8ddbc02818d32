''' <summary>
''' Shows the Stock_W records (Number, Code, Name, UserName, Note) in a grid and manages them
''' through one of three database providers, chosen by DatabaseType (0 SqlClient, 1 OleDb, 2 MySQL).
''' Flex_Ref reloads the shared DataTable DT, binds it to DG, and then calls S_Enabled to switch the
''' buttons by row count and user permission. Adding and editing go through the modal FrmDORLEZO3,
''' which gets its input from the shared T_NumRec, New_Edit(7) and Is_Save(7). After an edit, only
''' the current row is re-read; after an add, the whole grid is reloaded. Deleting first checks
''' Stock_A and Stock_G for references to each selected row.
''' </summary>
Public Class FrmCAA3

    Dim Xi As Integer
    ''' <summary>
    ''' Holds the Number key of the current row, which Write_DG reads before it builds its query.
    ''' </summary>
    Dim Ni As Integer

    ''' <summary>
    ''' One table is reused for every refresh, and DG stays bound to it, so deleting a DataRowView
    ''' here also removes the row from the grid.
    ''' </summary>
    Dim DT As New DataTable

#Region "Row Color"
    ''' <summary>
    ''' Re-reads the current row's record by its hidden Number key and copies Code, Name, UserName
    ''' and Note into grid columns 1 to 4, so an edit shows without a full reload.
    ''' </summary>
    Private Sub Write_DG()
        '================================================
        On Error Resume Next
        '================================================
        Ni = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        ' The three branches differ only in provider and identifier quoting: brackets for
        ' SqlClient and OleDb, none for MySQL.
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "SELECT * FROM [Stock_W] Where [Number] = " & Ni
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            DG.Item(1, DG.CurrentRow.Index).Value = GDR("Code")
            DG.Item(2, DG.CurrentRow.Index).Value = GDR("Name")
            DG.Item(3, DG.CurrentRow.Index).Value = GDR("UserName")
            DG.Item(4, DG.CurrentRow.Index).Value = GDR("Note")
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "SELECT * FROM [Stock_W] Where [Number] = " & Ni
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            DG.Item(1, DG.CurrentRow.Index).Value = AccessDR("Code")
            DG.Item(2, DG.CurrentRow.Index).Value = AccessDR("Name")
            DG.Item(3, DG.CurrentRow.Index).Value = AccessDR("UserName")
            DG.Item(4, DG.CurrentRow.Index).Value = AccessDR("Note")
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "SELECT * FROM Stock_W Where Number = " & Ni
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            DG.Item(1, DG.CurrentRow.Index).Value = MyDR("Code")
            DG.Item(2, DG.CurrentRow.Index).Value = MyDR("Name")
            DG.Item(3, DG.CurrentRow.Index).Value = MyDR("UserName")
            DG.Item(4, DG.CurrentRow.Index).Value = MyDR("Note")
            MyDR.Close()
        End If
    End Sub

    ''' <summary>
    ''' Add depends only on permission 137. Delete (138) and edit (136) also need at least one row,
    ''' and print and export need only rows.
    ''' </summary>
    Private Sub S_Enabled()
        '=================
        On Error Resume Next
        '===================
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
    ''' Unbinds and clears the grid before emptying DT, so the grid does not show the table while it
    ''' is being refilled. Rows come back ordered by Code.
    ''' </summary>
    Private Sub Flex_Ref()
        '===========================
        On Error Resume Next
        '================================================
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
            AccessCmd = New OleDb.OleDbCommand("SELECT [Number], [Code], [Name], [UserName], [Note] FROM Stock_W Order By [Code]", AccessConnection)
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
        ' Runs after loading so the button states match the new row count.
        S_Enabled()
        ' Headers are set by position, which relies on the SELECT order Number, Code, Name,
        ' UserName, Note.
        DG.Columns(1).HeaderText = "الرمز"
        DG.Columns(2).HeaderText = "إسم المجموعة"
        DG.Columns(3).HeaderText = "مجموعة رئيسية"
        DG.Columns(4).HeaderText = "ملف الصورة"

        ' Number is hidden because it is used only as the key for edit and delete.
        DG.Columns(0).Visible = False
        DG.Columns(1).Width = 60
        DG.Columns(2).Width = 150
        ' The last column takes whatever width the fixed-width columns leave.
        DG.Columns(4).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        DG.Columns(3).Width = 150
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sets grid-wide colours on each formatting event, giving alternating cyan and white rows.
    ''' </summary>
    Private Sub DG_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
#End Region

#Region "Elements Tool"
    ''' <summary>
    ''' Escape closes the form and F5 reloads the grid.
    ''' </summary>
    Private Sub FrmCAA3_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    Private Sub FrmCAA3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Flex_Ref()
    End Sub

    Private Sub FrmCAA3_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Empties the table on close, so the next open starts from no rows until Flex_Ref runs.
        DT.Clear()
    End Sub

    Private Sub P01_Click(sender As System.Object, e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Asks for confirmation only when Users_Check(1) is true; otherwise the answer is set to 6,
    ''' the Yes result, and deletion goes ahead without asking.
    ''' </summary>
    Private Sub P03_Click(sender As Object, e As EventArgs) Handles P03.Click
        '===================================================
        On Error Resume Next
        '================================================
        If Users_Check(1) Then
            T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle)
        Else
            T_NumRec = 6
        End If

        If T_NumRec <> 6 Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        ' Open_Net and Close_Net bracket the whole loop of checks and deletes.
        Call Open_Net()
        Dim SelRow As DataGridViewRow

        ' Each selected row is judged on its own. It is deleted only if no Stock_A row has GCode
        ' equal to its Code and no Stock_G row has SGroup equal to its Name. For example, code
        ' "A1" used by any Stock_A row blocks the delete and shows the warning.
        For Each SelRow In DG.SelectedRows
            PassGo = True
            ' Clears any earlier error so that one failed row does not block the next, because the
            ' Err.Number test below decides the outcome.
            Err.Clear()

            '============== Usage ================
            If PassGo Then
                If DatabaseType = 0 Then
                    GSQLCmd.CommandText = "SELECT * FROM Stock_A Where [GCode] = @GCode"
                    GSQLCmd.Parameters.Clear()
                    GSQLCmd.Parameters.AddWithValue("@GCode", DG.Item(1, SelRow.Index).Value)
                    GDR = GSQLCmd.ExecuteReader
                    GDR.Read()
                    If GDR.HasRows Then PassGo = False
                    GDR.Close()
                    GSQLCmd.Parameters.Clear()
                ElseIf DatabaseType = 1 Then
                    AccessCmd.CommandText = "SELECT * FROM Stock_A Where [GCode] = ?"
                    AccessCmd.Parameters.Clear()
                    AccessCmd.Parameters.AddWithValue("?", DG.Item(1, SelRow.Index).Value)
                    AccessDR = AccessCmd.ExecuteReader
                    AccessDR.Read()
                    If AccessDR.HasRows Then PassGo = False
                    AccessDR.Close()
                    AccessCmd.Parameters.Clear()
                ElseIf DatabaseType = 2 Then
                    MySQLCmd.CommandText = "SELECT * FROM Stock_A Where GCode = @GCode"
                    MySQLCmd.Parameters.Clear()
                    MySQLCmd.Parameters.AddWithValue("@GCode", DG.Item(1, SelRow.Index).Value)
                    MyDR = MySQLCmd.ExecuteReader
                    MyDR.Read()
                    If MyDR.HasRows Then PassGo = False
                    MyDR.Close()
                    MySQLCmd.Parameters.Clear()
                End If
            End If

            '============== Usage Group ================
            If PassGo Then
                If DatabaseType = 0 Then
                    GSQLCmd.CommandText = "SELECT * FROM Stock_G Where [SGroup] = @SGroup"
                    GSQLCmd.Parameters.Clear()
                    GSQLCmd.Parameters.AddWithValue("@SGroup", DG.Item(2, SelRow.Index).Value)
                    GDR = GSQLCmd.ExecuteReader
                    GDR.Read()
                    If GDR.HasRows Then PassGo = False
                    GDR.Close()
                    GSQLCmd.Parameters.Clear()
                ElseIf DatabaseType = 1 Then
                    AccessCmd.CommandText = "SELECT * FROM Stock_G Where [SGroup] = ?"
                    AccessCmd.Parameters.Clear()
                    AccessCmd.Parameters.AddWithValue("?", DG.Item(2, SelRow.Index).Value)
                    AccessDR = AccessCmd.ExecuteReader
                    AccessDR.Read()
                    If AccessDR.HasRows Then PassGo = False
                    AccessDR.Close()
                    AccessCmd.Parameters.Clear()
                ElseIf DatabaseType = 2 Then
                    MySQLCmd.CommandText = "SELECT * FROM Stock_G Where SGroup = @SGroup"
                    MySQLCmd.Parameters.Clear()
                    MySQLCmd.Parameters.AddWithValue("@SGroup", DG.Item(2, SelRow.Index).Value)
                    MyDR = MySQLCmd.ExecuteReader
                    MyDR.Read()
                    If MyDR.HasRows Then PassGo = False
                    MyDR.Close()
                    MySQLCmd.Parameters.Clear()
                End If
            End If
            ' With On Error Resume Next, a failed check query would leave PassGo True; this makes
            ' any error block the delete.
            If Err.Number <> 0 Then PassGo = False

            If PassGo Then
                ' Deletes the record by Number, then removes the bound row from DT so the grid
                ' updates without a reload.
                Call Data_Delete("Stock_W", " Where [Number] = " & DG.Item(0, SelRow.Index).Value)
                CType(SelRow.DataBoundItem, DataRowView).Delete()
            Else
                MsgBox("لا تستطيع حذف المجموعة لوجود مواد مرتبطة بها", MsgBoxStyle.Exclamation, STitle)
            End If

            ' Lets the form repaint between rows while a long selection is processed.
            Application.DoEvents()
        Next
        Me.Cursor = Cursors.Default
        ' Re-evaluates the buttons in case the deletions emptied the grid.
        S_Enabled()
        Close_Net()
    End Sub

    ''' <summary>
    ''' Handles both the button and a double-click on the grid. It passes the row's Number in
    ''' T_NumRec and P04's enabled state in New_Edit(7).
    ''' </summary>
    Private Sub P04_Click(sender As Object, e As EventArgs) Handles P04.Click, DG.MouseDoubleClick
        '===================================================
        On Error Resume Next
        '================================================
        If DG.RowCount = 0 Then Exit Sub

        DG.Focus()
        New_Edit(7) = P04.Enabled
        ' Reset first, so that only a save made in the dialog triggers Write_DG.
        Is_Save(7) = False
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        FrmDORLEZO3.ShowDialog(Me)

        If Is_Save(7) Then Write_DG()
    End Sub

    Private Sub P05_Click(sender As Object, e As EventArgs) Handles P05.Click
        '===================================================
        On Error Resume Next
        '================================================
        T_NumRec = 0
        Is_Save(7) = False
        New_Edit(7) = True
        FrmDORLEZO3.ShowDialog(Me)

        ' A full reload places the new record in its Code order.
        If Is_Save(7) Then Flex_Ref()
    End Sub

    Private Sub P06_Click(sender As Object, e As EventArgs) Handles P06.Click
        ' Clears the shared Header and Footer before printing the grid.
        Header = ""
        Footer = ""
        ClassPrinterA.Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(sender As Object, e As EventArgs) Handles P07.Click
        Flex_Ref()
    End Sub

    Private Sub P09_Click(sender As Object, e As EventArgs) Handles P09.Click
        ' The export form needs the grid reference before it is shown.
        ExpExcelA.DG = Me.DG
        ExpExcelA.ShowDialog(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Enter opens the same edit flow as P04.
    ''' </summary>
    Private Sub DG_KeyDown(sender As Object, e As KeyEventArgs) Handles DG.KeyDown
        '================================================
        On Error Resume Next
        '===================================================
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' Suppressing the key stops the grid from moving to the next row before CurrentRow is
            ' read.
            e.SuppressKeyPress = True
            New_Edit(7) = P04.Enabled
            Is_Save(7) = False
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            FrmDORLEZO3.ShowDialog(Me)

            If Is_Save(7) Then Write_DG()
        End If
    End Sub

End Class
