''' <summary>
''' Lets the user pick, rename, flag, add, delete and open a database entry from the Files table of
''' the local DataBase.Mdb, showing only entries whose SType matches the shared DatabaseType.
''' Ref_Flex reloads the grid after each change to the list or the type. Open_Database connects
''' through GeneralConnection, may apply a Stock_F row-count check, then shows FrmPassA. The form
''' shares state with the rest of the program through globals: PassGo carries each step's success,
''' DataName holds the chosen file, and Cn/Cmd are reused for every local query. Every exit path
''' except a successful open leaves DataName empty.
''' </summary>
Public Class FrmOpenA
    Dim DataSet1 As New DataSet
    Dim DataRc As New OleDb.OleDbDataAdapter

    Private Sub Ref_Flex()
        ' Errors do not stop the method; only an error raised by the open or fill is reported, and
        ' the grid is still rebound and formatted afterwards.
        On Error Resume Next
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        ' Fill appends to an existing table, so the old rows are cleared first; without this each
        ' refresh would duplicate the list.
        DataSet1.Clear()

        Err.Clear()
        PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        DataRc = New OleDb.OleDbDataAdapter("Select * From [Files] Where [SType] = " & DatabaseType, Cn)
        DataRc.Fill(DataSet1, "Files")
        If Err.Number <> 0 Then
            MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, STitle)
            Err.Clear()
        End If

        CLose_DataBaseAccess(Cn)
        DG.DataSource = DataSet1
        DG.DataMember = "Files"

        ' Column 0 is the record Id that the update and delete handlers read from the current row,
        ' so it stays in the grid but hidden.
        DG.Columns(0).Visible = False
        DG.Columns(4).Visible = False
        DG.Columns(1).HeaderText = "قاعدة البيانات"
        DG.Columns(2).HeaderText = "ملف قاعدة البيانات"
        DG.Columns(3).HeaderText = "افتراضي"

        DG.Columns(1).Width = 260
        DG.Columns(3).Width = 70

        DG.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        DG.Columns(1).ReadOnly = True
        DG.Columns(2).ReadOnly = True
        DG.Columns(3).ReadOnly = False

        DG.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        ' With an empty list, only New is enabled, whatever Users_CheckL returns; with rows, New
        ' and Delete depend on Users_CheckL(169).
        If DG.RowCount > 0 Then
            CmdOk.Enabled = True
            CmdEdit.Enabled = True
            CmdNew.Enabled = Users_CheckL(169)
            CmdDel.Enabled = Users_CheckL(169)

        Else
            CmdOk.Enabled = False
            CmdEdit.Enabled = False
            CmdNew.Enabled = True
            CmdDel.Enabled = False
        End If
        DG.Focus()

        ' Type 1 uses the Access command objects in Open_Database, so the server settings button
        ' is hidden for it.
        If DatabaseType = 1 Then
            CmdServer.Visible = False
        Else
            CmdServer.Visible = True
        End If

    End Sub

    Private Sub Open_Database()

        ' An empty grid has no CurrentRow, so the method returns before reading one.
        If DG.RowCount = 0 Then Exit Sub

        DG.Focus()
        NameData = DG.Item(1, DG.CurrentRow.Index).Value
        DataName = DG.Item(2, DG.CurrentRow.Index).Value

        ' GeneralConnection sets PassGo, which decides every branch below.
        GeneralConnection(DataName, True)
        If PassGo = True Then
            ' The Stock_F check runs only when Get_Flash_Serial returns an empty string.
            If Get_Flash_Serial() = "" Then
                Dim rs As New DataTable
                ' Only the command objects matching DatabaseType are used; for any other value rs
                ' stays empty, counts 0 and passes.
                If DatabaseType = 0 Then

                    GDR = Nothing
                    GSQLCmd.CommandType = CommandType.Text
                    GSQLCmd.CommandText = "SELECT * FROM Stock_F"
                    GDR = GSQLCmd.ExecuteReader
                    rs.Load(GDR)
                    GDR.Close()

                ElseIf DatabaseType = 1 Then

                    AccessDR = Nothing
                    AccessCmd.CommandType = CommandType.Text
                    AccessCmd.CommandText = "SELECT * FROM Stock_F"
                    AccessDR = AccessCmd.ExecuteReader
                    rs.Load(AccessDR)
                    AccessDR.Close()

                ElseIf DatabaseType = 2 Then

                    MyDR = Nothing
                    MySQLCmd.CommandType = CommandType.Text
                    MySQLCmd.CommandText = "SELECT * FROM Stock_F"
                    MyDR = MySQLCmd.ExecuteReader
                    rs.Load(MyDR)
                    MyDR.Close()

                End If

                ' Example: 150 rows in Stock_F sets PassGo to False, and opening then goes ahead
                ' only if the registry value Num equals Get_Serial(MacAddress); 100 rows or fewer
                ' passes.
                If rs.Rows.Count > 100 Then
                    PassGo = False
                Else
                    PassGo = True
                End If
                rs.Clear()

                If PassGo = False Then
                    If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\" & STitle, "Num", "0") = Get_Serial(MacAddress) Then
                        PassGo = True
                    End If
                End If
            End If

            If PassGo = True Then
                LPass = False
                ' FrmPassA is expected to set PassGo; a False result closes all three connection
                ' kinds so none stays open.
                FrmPassA.ShowDialog(Me)

                If Not PassGo Then
                    DataName = ""
                    GSQLConnection.Close()
                    AccessConnection.Close()
                    MySQLConnection.Close()
                Else
                    ' Backup_Dealy runs only after a successful password step, just before the
                    ' form closes with DataName still set.
                    Backup_Dealy()
                    Me.Close()
                End If
            Else
                MsgBox(LMessage(1), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, STitle)

                DataName = ""
                GSQLConnection.Close()
                AccessConnection.Close()
                MySQLConnection.Close()
            End If

        Else
            ' GeneralConnection failed, so no database name is left selected.
            DataName = ""
        End If

    End Sub

    Private Sub FrmOpenA_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Checking an option button here can raise the shared CheckedChanged handler, which saves
        ' the type and refreshes before Ref_Flex runs again below.
        If DatabaseType = 0 Then
            Option1.Checked = True
        ElseIf DatabaseType = 1 Then
            Option2.Checked = True
        ElseIf DatabaseType = 2 Then
            Option3.Checked = True
        End If
        Ref_Flex()
    End Sub

    Private Sub DG_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG.DoubleClick
        ' Double-clicking column 1 renames the entry; double-clicking column 3 toggles its default
        ' flag. Other columns do nothing.
        If DG.RowCount > 0 AndAlso DG.CurrentCell.ColumnIndex = 1 Then

            Dim TxtI As String = DG.Item(1, DG.CurrentRow.Index).Value
            TxtI = InputBox(LMessage(4), STitle, TxtI)
            ' InputBox returns an empty string on Cancel, so a cancelled or blanked name leaves
            ' the record unchanged.
            If Not TxtI = "" Then
                PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
                Cmd.Connection = Cn
                Cmd.Parameters.Clear()
                ' The new name goes in as a parameter; the Id from hidden column 0 selects the
                ' row.
                Cmd.CommandText = "UPDATE [Files] SET DataName = ? Where [Id] = " & DG.Item(0, DG.CurrentRow.Index).Value
                Cmd.Parameters.AddWithValue("@DataName", TxtI)
                Cmd.ExecuteNonQuery()
                Cmd.Parameters.Clear()
                CLose_DataBaseAccess(Cn)
                ' The grid cell is set directly so the change shows without a full reload.
                DG.Item(1, DG.CurrentRow.Index).Value = TxtI
            End If
        ElseIf DG.RowCount > 0 AndAlso DG.CurrentCell.ColumnIndex = 3 Then

            ' The cell is toggled first, and the new value is then written to the Type column of
            ' that record.
            If DG.Item(3, DG.CurrentRow.Index).Value Then
                DG.Item(3, DG.CurrentRow.Index).Value = False
            Else
                DG.Item(3, DG.CurrentRow.Index).Value = True
            End If

            PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
            Cmd.Connection = Cn
            Cmd.CommandText = "UPDATE [Files] SET [Type] = " & DG.Item(3, DG.CurrentRow.Index).Value & " Where [Id] = " & DG.Item(0, DG.CurrentRow.Index).Value
            Cmd.ExecuteNonQuery()
            CLose_DataBaseAccess(Cn)

        End If
    End Sub

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            Open_Database()
        End If
    End Sub

    Private Sub CmdServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdServer.Click
        FrmServer.ShowDialog(Me)
        ' The server dialog may use DataName, so it is cleared afterwards to keep this form's exit
        ' rule.
        DataName = ""
    End Sub

    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        Open_Database()
    End Sub

    Private Sub CmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdEdit.Click
        On Error Resume Next
        ' Types 0 and 2 pick a database name from FrmLServer's list; other types pick a .DAT file
        ' from disk. Either way the value is upper-cased and stored as FileName.
        If DatabaseType = 0 Or DatabaseType = 2 Then
            If FrmLServer.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                DataName = UCase(FrmLServer.List1.Text)

                Err.Clear()
                PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
                Cmd.Connection = Cn
                Cmd.Parameters.Clear()
                Cmd.CommandText = "UPDATE [Files] SET FileName = ? Where [Id] = " & DG.Item(0, DG.CurrentRow.Index).Value
                Cmd.Parameters.AddWithValue("@FileName", DataName)
                ' If opening the local database raised an error, the update is skipped, and the
                ' message below reports it instead of changing the grid.
                If Err.Number = 0 Then Cmd.ExecuteNonQuery()
                Cmd.Parameters.Clear()
                CLose_DataBaseAccess(Cn)

                If Err.Number = 0 Then
                    DG.Item(2, DG.CurrentRow.Index).Value = DataName
                Else
                    MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, STitle)
                End If
            End If
        Else
            FrmMain.OpenFileDialog1.Filter = "Database Access Files (*.DAT) | *.DAT"
            ' FileName is emptied before showing the dialog, so an empty SafeFileName afterwards
            ' means the user cancelled.
            FrmMain.OpenFileDialog1.FileName = ""
            FrmMain.OpenFileDialog1.Title = LMessage(5)
            FrmMain.OpenFileDialog1.InitialDirectory = Application.StartupPath & "\Data"
            FrmMain.OpenFileDialog1.ValidateNames = False
            FrmMain.OpenFileDialog1.ShowDialog()
            If FrmMain.OpenFileDialog1.SafeFileName <> "" Then

                DataName = UCase(FrmMain.OpenFileDialog1.FileName)

                Err.Clear()
                PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
                Cmd.Connection = Cn
                Cmd.Parameters.Clear()
                Cmd.CommandText = "UPDATE [Files] SET FileName = ? Where [Id] = " & DG.Item(0, DG.CurrentRow.Index).Value
                Cmd.Parameters.AddWithValue("@FileName", DataName)
                If Err.Number = 0 Then Cmd.ExecuteNonQuery()
                Cmd.Parameters.Clear()
                CLose_DataBaseAccess(Cn)

                If Err.Number = 0 Then
                    DG.Item(2, DG.CurrentRow.Index).Value = DataName
                Else
                    MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, STitle)
                End If

            End If
        End If
        ' Whichever branch ran, DataName is left empty, because only Open_Database should leave a
        ' selection behind.
        DataName = ""
    End Sub

    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        ' Disposed once closed, as in FrmMain's New Database.
        FrmNewA.ShowDialog(Me)
        FrmNewA.Dispose()
        DataName = ""
        ' Reloads the grid so an entry added in FrmNewA appears and the button states are
        ' recomputed.
        Ref_Flex()
    End Sub

    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        If MsgBox(LMessage(6), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then

            PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
            Cmd.Connection = Cn
            ' Focus is set before CurrentRow is read, so the Id comes from the grid's current row.
            DG.Focus()
            Cmd.CommandText = "Delete From [Files] Where [Id] = " & DG.Item(0, DG.CurrentRow.Index).Value
            Cmd.ExecuteNonQuery()
            CLose_DataBaseAccess(Cn)
            DataName = ""
            Ref_Flex()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        DataName = ""
        Me.Close()
    End Sub

    ''' <summary>
    ''' One handler serves all three option buttons. Changing the selection can raise it for both
    ''' the unchecked and the checked button; each run reads the same final state.
    ''' </summary>
    Private Sub Option1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Option3.CheckedChanged, Option2.CheckedChanged, Option1.CheckedChanged
        If Option1.Checked = True Then
            DatabaseType = 0
        ElseIf Option2.Checked = True Then
            DatabaseType = 1
        ElseIf Option3.Checked = True Then
            DatabaseType = 2
        End If

        PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        Cmd.Connection = Cn
        ' The statement has no Where clause, so every row of ConnectionToServer gets the new
        ' SType.
        Cmd.CommandText = "UPDATE ConnectionToServer SET [SType] = " & DatabaseType
        Cmd.ExecuteNonQuery()
        Cn.Close()

        ' Reloads the list, filtered by the type just chosen.
        Ref_Flex()
    End Sub

End Class
