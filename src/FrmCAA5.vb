''' <summary>
''' Lists the rows of table ACC_X (Number, UserName, Note) in a grid and lets the user delete the
''' selected rows, open FrmDORLEZO5 to edit or add a row, or create a numbered batch of rows.
''' Flex_Ref reloads DT through whichever provider DatabaseType selects and then calls S_Enabled to
''' set which buttons are available. The edit and add paths share state through globals: New_Edit(6)
''' and T_NumRec are set before the dialog opens, and Is_Save(6) is read afterward to decide whether
''' to reload. Escape closes the form and F5 reloads it.
''' </summary>
Public Class FrmCAA5
    ''' <summary>
    ''' Kept for the form's lifetime and cleared before each load so rows from earlier loads do not
    ''' pile up.
    ''' </summary>
    Dim DT As New DataTable 'DataTable Names

    Private Sub S_Enabled()
        On Error Resume Next
        P04.Enabled = Users_CheckL(149)
        P06.Enabled = Users_CheckL(149)
        ' Edit and delete need a row to act on, so they are disabled on an empty grid whatever the
        ' permission check returns.
        If DG.RowCount > 0 Then
            P02.Enabled = Users_CheckL(150)
            P03.Enabled = Users_CheckL(148)
        Else
            P02.Enabled = False
            P03.Enabled = False
        End If
    End Sub

    Private Sub Flex_Ref()

        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        ' The grid is unbound before DT is cleared and refilled, and DataSource is set back to DT
        ' after each Load.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()
        ' The values 0, 1 and 2 choose SQL Server, OLE DB and MySQL, and the MySQL query leaves
        ' out the brackets. Any other value leaves DT empty.
        If DatabaseType = 0 Then
            GSQLCmd = New SqlClient.SqlCommand("SELECT [Number], [UserName], [Note] FROM ACC_X Order By [Number]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR) : DG.DataSource = DT : GDR.Close()

        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDb.OleDbCommand("SELECT [Number], [UserName], [Note] FROM ACC_X Order By [Number]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR) : DG.DataSource = DT : AccessDR.Close()

        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT Number, UserName, Note FROM ACC_X Order By Number", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR) : DG.DataSource = DT : MyDR.Close()
        End If

        S_Enabled()
        ' Column indexes follow the SELECT order: 0 is Number (hidden, used as the key), 1 is
        ' UserName and 2 is Note.
        DG.Columns(2).Width = 250
        DG.Columns(0).Visible = False : DG.Columns(1).HeaderText = "الطاولة" : DG.Columns(2).HeaderText = "الأشخاص"
        DG.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub DG_CellFormatting(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' These styles are set again on every cell formatting event.
        DG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White

    End Sub

    Private Sub FrmCAA5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    Private Sub FrmCAA5_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Flex_Ref()
    End Sub

    Private Sub FrmCAA5_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        On Error Resume Next
        If Users_Check(1) = True Then
            ' The user is asked to confirm only when Users_Check(1) is True. Otherwise deletion
            ' goes ahead without asking.
            T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, STitle)
        Else
            T_NumRec = MsgBoxResult.Yes
        End If
        If T_NumRec = MsgBoxResult.Yes Then
            'إضافة مسح مظلل
            Me.Cursor = Cursors.WaitCursor()
            Open_Net()
            For Each MyRows As DataGridViewRow In DG.SelectedRows()
                ' Each selected row is deleted in the database by its Number from column 0. It is
                ' then removed from DT through its bound DataRowView, so the grid updates without
                ' a reload.
                Data_Delete("ACC_X", " Where [Number] = " & DG.Item(0, MyRows.Index).Value)
                CType(MyRows.DataBoundItem, DataRowView).Delete()
            Next
            Me.Cursor = Cursors.Default()
            S_Enabled()
            Close_Net()
        End If

    End Sub

    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click, DG.MouseDoubleClick
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        DG.Focus()
        ' The dialog's mode follows P03.Enabled, and T_NumRec carries the current row's Number.
        New_Edit(6) = P03.Enabled

        Is_Save(6) = False
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        FrmDORLEZO5.ShowDialog(Me)
        If Is_Save(6) = True Then
            Flex_Ref()
        End If

    End Sub

    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next

        New_Edit(6) = True
        ' T_NumRec is zeroed because the dialog opens in add mode with no existing row.
        T_NumRec = 0
        Is_Save(6) = False
        FrmDORLEZO5.ShowDialog(Me)
        If Is_Save(6) = True Then
            Flex_Ref()
        End If
    End Sub

    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        Flex_Ref()

    End Sub

    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        On Error Resume Next
        Dim I, TT As Integer, FT As String = ""
        ' Val turns cancelled or non-numeric input into 0, which skips row creation.
        TT = Val(InputBox("... أدخل عدد الطاولات", STitle, 1))
        If TT > 0 Then
            FT = InputBox("... أدخل إسم الطاولة", STitle, "طاولة")
            I = Val(InputBox("... أدخل رقم أول طاولة", STitle, 1))
            If I > 0 Then
                ' For example, TT 3, name "T" and I 5 create rows named T5, T6 and T7. Each empty
                ' row's number from Add_Rec_Empty is used to set its UserName, and quotes in the
                ' name are doubled for the SQL literal.
                For M As Integer = 1 To TT
                    T_NumRec = Add_Rec_Empty(18, "ACC_X")
                    Data_UpDate("ACC_X", "[UserName] = '" & Replace(FT, "'", "''") & I & "'", " Where [Number] = " & T_NumRec)
                    I = I + 1
                Next
                Flex_Ref()
            End If
        End If
    End Sub

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        ' Enter repeats the edit path of P03_Click. SuppressKeyPress keeps the grid from handling
        ' the key itself.
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            e.SuppressKeyPress = True
            New_Edit(6) = P03.Enabled
            Is_Save(6) = False
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            FrmDORLEZO5.ShowDialog(Me)
            If Is_Save(6) = True Then
                Flex_Ref()
            End If
        End If
    End Sub
End Class
