''' <summary>
''' Lists the database entries stored in the local DataBase.Mdb table Files for the current
''' DatabaseType, and lets the user open, rename, relink, flag, add or delete them. Ref_Flex reloads
''' the grid from that table and decides which buttons work. Each edit opens the local Access file
''' through Open_DatabaseAccess, runs one statement on the shared Cn and Cmd, and closes it again.
''' Open_Database passes the selected FileName to GeneralConnection, applies a row-count gate on
''' Stock_F, then shows FrmPassE, and closes this form only if PassGo is still True. The shared
''' globals DataName, PassGo and DatabaseType carry state to and from other forms.
''' </summary>
Public Class FrmOpenE

    ''' <summary>
    ''' Holds the Files table bound to DG. The same instance is cleared and refilled on every
    ''' refresh.
    ''' </summary>
    Dim DataSet1 As New System.Data.DataSet
    Dim DataRc As New System.Data.OleDb.OleDbDataAdapter

    Private Sub Ref_Flex()
        ' Errors do not stop the refresh. The Err check after Fill reports a load failure, and the
        ' grid setup below still runs.
        On Error Resume Next
        DG.DataBindings.Clear()
        DG.DataMember = ("")
        DG.ClearSelection()
        DG.DataSource = Nothing
        DataSet1.Clear()
        Err.Clear()
        PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        ' Filtering on SType means only the entries for the selected server kind are listed.
        DataRc = New Data.OleDb.OleDbDataAdapter("Select * From [Files] Where [SType] = " & DatabaseType, Cn)
        DataRc.Fill(DataSet1, "Files")
        If Err.Number <> 0 Then
            MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, STitle)
            Err.Clear()
        End If
        ' The connection is closed before binding because the DataSet keeps its own copy of the
        ' rows.
        CLose_DataBaseAccess(Cn)
        DG.DataSource = DataSet1
        DG.DataMember = "Files"

        ' Columns are addressed by position. Column 0 supplies the Id used by every UPDATE and
        ' DELETE below, and column 3 is what gets written to [Type].
        DG.Columns(0).Visible = False
        DG.Columns(4).Visible = False
        DG.Columns(1).HeaderText = "DataName"
        DG.Columns(2).HeaderText = "FileName"
        DG.Columns(3).HeaderText = "Default"
        DG.Columns(1).Width = 260
        DG.Columns(3).Width = 70
        DG.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        DG.Columns(1).ReadOnly = True
        DG.Columns(2).ReadOnly = True
        DG.Columns(3).ReadOnly = False

        DG.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ' With an empty list, only New is enabled, whatever Users_CheckL returns. With rows
        ' present, New and Delete follow Users_CheckL(169).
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
        If DatabaseType = 1 Then
            CmdServer.Visible = False
        Else
            CmdServer.Visible = True
        End If
    End Sub
    Private Sub Open_Database()
        Dim Tb As New DataTable
        ' Without a row there is no current row to read, so nothing happens.
        If DG.RowCount = 0 Then Exit Sub
        DG.Focus()
        ' GeneralConnection connects to the FileName in column 2 and sets PassGo. On failure,
        ' DataName is reset so callers see no open database.
        NameData = DG.Item(1, Me.DG.CurrentRow.Index).Value
        DataName = DG.Item(2, Me.DG.CurrentRow.Index).Value
        GeneralConnection(DataName, True)
        If PassGo = False Then
            DataName = ""
            Exit Sub
        End If
        ' The row-count gate runs only when Get_Flash_Serial returns an empty string. Each branch
        ' reads Stock_F through the reader for the active DatabaseType.
        If Get_Flash_Serial() = "" Then
            If DatabaseType = 0 Then
                GDR = Nothing
                GSQLCmd.CommandType = CommandType.Text
                GSQLCmd.CommandText = "SELECT * FROM Stock_F"
                GDR = GSQLCmd.ExecuteReader
                Tb.Load(GDR)
                GDR.Close()
            ElseIf DatabaseType = 1 Then
                AccessDR = Nothing
                AccessCmd.CommandType = CommandType.Text
                AccessCmd.CommandText = "SELECT * FROM Stock_F"
                AccessDR = AccessCmd.ExecuteReader
                Tb.Load(AccessDR)
                AccessDR.Close()
            ElseIf DatabaseType = 2 Then
                MyDR = Nothing
                MySQLCmd.CommandType = CommandType.Text
                MySQLCmd.CommandText = "SELECT * FROM Stock_F"
                MyDR = MySQLCmd.ExecuteReader
                Tb.Load(MyDR)
                MyDR.Close()
            End If

            ' For example, 100 rows gives True, while 101 rows gives False and falls through to
            ' the registry check.
            If Tb.Rows.Count > 100 Then
                PassGo = False
            Else
                PassGo = True
            End If
            Tb.Clear()

            If PassGo = False Then
                ' Reads Num under the STitle key, defaulting to "0". If it equals
                ' Get_Serial(MacAddress), the gate is passed despite the row count.
                If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\" & STitle, "Num", "0") = Get_Serial(MacAddress) Then
                    PassGo = True
                End If
            End If
        End If
        If PassGo = True Then
            ' FrmPassE may set PassGo to False, which is checked right after it closes.
            LPass = False
            FrmPassE.ShowDialog(Me)
            If PassGo = False Then
                DataName = ""
                ' All three connections are closed regardless of which one GeneralConnection
                ' opened.
                GSQLConnection.Close()
                AccessConnection.Close()
                MySQLConnection.Close()
                Exit Sub
            End If
            ' On success DataName stays set, so whoever opened this form can use it.
            Backup_Dealy()
            Me.Close()
        Else
            MsgBox(LMessage(1), vbExclamation, STitle)
            DataName = ""
            GSQLConnection.Close()
            AccessConnection.Close()
            MySQLConnection.Close()
        End If
    End Sub
    Private Sub FrmOpenE_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Checking Option1 or Option2 here can raise Option1_CheckedChanged, which saves the type
        ' and reloads the list before Ref_Flex loads it again.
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
        Dim dn As String
        ' Double-clicking column 1 renames the entry. Double-clicking column 3 toggles its Default
        ' flag.
        If DG.RowCount > 0 AndAlso DG.CurrentCell.ColumnIndex = 1 Then
            dn = DG.Item(1, Me.DG.CurrentRow.Index).Value
            dn = InputBox(LMessage(4), STitle, dn)
            ' An empty reply, which includes pressing Cancel, leaves the name unchanged.
            If dn = "" Then Exit Sub
            PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
            Cmd.Connection = Cn
            ' OleDb binds ? parameters by position, so the parameter name itself is not matched.
            Cmd.CommandText = "UPDATE [Files] SET DataName = ? Where [Id] = " & DG.Item(0, Me.DG.CurrentRow.Index).Value
            Cmd.Parameters.Clear()
            Cmd.Parameters.AddWithValue("@DataName", dn)
            Cmd.ExecuteNonQuery()
            Cmd.Parameters.Clear()
            CLose_DataBaseAccess(Cn)
            ' Only the grid cell is updated, so the list is not reloaded.
            DG.Item(1, Me.DG.CurrentRow.Index).Value = dn
        ElseIf DG.RowCount > 0 AndAlso DG.CurrentCell.ColumnIndex = 3 Then
            ' The cell is flipped first, and its new value is then concatenated into the UPDATE of
            ' [Type].
            If CBool(DG.Item(3, Me.DG.CurrentRow.Index).Value) = True Then
                DG.Item(3, Me.DG.CurrentRow.Index).Value = False
            Else
                DG.Item(3, Me.DG.CurrentRow.Index).Value = True
            End If
            PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
            Cmd.Connection = Cn
            Cmd.CommandText = "UPDATE [Files] SET [Type] = " & DG.Item(3, Me.DG.CurrentRow.Index).Value & " Where [Id] = " & DG.Item(0, Me.DG.CurrentRow.Index).Value
            Cmd.ExecuteNonQuery()
            CLose_DataBaseAccess(Cn)
        End If
    End Sub

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Suppressing the key stops the grid from moving to the next row before the current
            ' one is opened.
            e.SuppressKeyPress = True
            Open_Database()
        End If
    End Sub
    Private Sub CmdServer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdServer.Click
        FrmServer.ShowDialog(Me)
        DataName = ""
    End Sub
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        Open_Database()
    End Sub

    Private Sub CmdEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdEdit.Click
        ' The Err.Number checks below decide both whether the UPDATE runs and whether the grid
        ' cell is changed.
        On Error Resume Next

        ' Types 0 and 2 pick a name from the FrmLServer list. Type 1 picks a .DAT file from disk.
        If DatabaseType = 0 Or DatabaseType = 2 Then
            If FrmLServer.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                DataName = UCase(FrmLServer.List1.Text)
                Err.Clear()
                PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
                Cmd.Connection = Cn
                Cmd.CommandText = "UPDATE [Files] SET FileName = ? Where [Id] = " & DG.Item(0, Me.DG.CurrentRow.Index).Value
                Cmd.Parameters.Clear()
                Cmd.Parameters.AddWithValue("@FileName", DataName)
                ' The statement runs only if nothing failed since Err.Clear, such as opening the
                ' local file.
                If Err.Number = 0 Then Cmd.ExecuteNonQuery()
                Cmd.Parameters.Clear()
                CLose_DataBaseAccess(Cn)
                If Err.Number = 0 Then
                    DG.Item(2, Me.DG.CurrentRow.Index).Value = DataName
                Else
                    MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, STitle)
                End If
            End If
        Else
            FrmMain.OpenFileDialog1.Filter = "Database Access Files (*.DAT) | *.DAT"
            FrmMain.OpenFileDialog1.FileName = ""
            FrmMain.OpenFileDialog1.Title = LMessage(5)
            FrmMain.OpenFileDialog1.InitialDirectory = Application.StartupPath & "\Data"
            ' Turning off name validation lets the dialog return a name without the usual
            ' file-name checks.
            FrmMain.OpenFileDialog1.ValidateNames = False
            FrmMain.OpenFileDialog1.ShowDialog()
            ' Because FileName was blanked first, a cancelled dialog leaves SafeFileName empty and
            ' nothing is written.
            If FrmMain.OpenFileDialog1.SafeFileName <> "" Then
                ' Stores the full path in upper case, not just the file name.
                DataName = UCase(FrmMain.OpenFileDialog1.FileName)
                Err.Clear()
                PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
                Cmd.Connection = Cn
                Cmd.CommandText = "UPDATE [Files] SET FileName = ? Where [Id] = " & DG.Item(0, Me.DG.CurrentRow.Index).Value
                Cmd.Parameters.Clear()
                Cmd.Parameters.AddWithValue("@FileName", DataName)
                If Err.Number = 0 Then Cmd.ExecuteNonQuery()
                Cmd.Parameters.Clear()
                CLose_DataBaseAccess(Cn)
                If Err.Number = 0 Then
                    DG.Item(2, Me.DG.CurrentRow.Index).Value = DataName
                Else
                    MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, STitle)
                End If
            End If
        End If
        ' DataName was only used as scratch here, so it is cleared on every exit.
        DataName = ""
    End Sub

    Private Sub CmdNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        ' Disposed once closed, as in FrmMain's New Database.
        FrmNewE.ShowDialog(Me)
        FrmNewE.Dispose()
        DataName = ""
        ' Reloads the list so the new entry shows and the button states are recomputed.
        Ref_Flex()
    End Sub

    Private Sub CmdDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        ' Deletes the Files row whose Id is in column 0 of the current row, but only after the
        ' user confirms.
        If MsgBox(LMessage(6), vbCritical Or vbYesNo, STitle) = vbYes Then
            PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
            Cmd.Connection = Cn
            DG.Focus()
            Cmd.CommandText = "Delete From [Files] Where [Id] = " & DG.Item(0, Me.DG.CurrentRow.Index).Value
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
    ''' Option3 is not in the Handles list, so checking it alone does not run this handler.
    ''' </summary>
    Private Sub Option1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Option2.CheckedChanged, Option1.CheckedChanged
        If Option1.Checked = True Then
            DatabaseType = 0
        ElseIf Option2.Checked = True Then
            DatabaseType = 1
        ElseIf Option3.Checked = True Then
            DatabaseType = 2
        End If
        PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        Cmd.Connection = Cn
        ' This UPDATE has no WHERE clause, so every row of ConnectionToServer gets the new SType.
        Cmd.CommandText = "UPDATE ConnectionToServer SET [SType] = " & DatabaseType
        Cmd.ExecuteNonQuery()
        Cn.Close()
        ' Reloading lists the entries for the newly chosen type and shows or hides the Server
        ' button.
        Ref_Flex()
    End Sub


End Class
