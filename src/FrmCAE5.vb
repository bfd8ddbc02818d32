' Shows the rows of ACC_X in a grid, with the name column labelled Table and the note column
' labelled Persons, and lets the user add, bulk-create, edit and delete them. Flex_Ref reloads the
' shared DataTable from whichever backend DatabaseType selects, then S_Enabled sets the buttons
' from permission checks and the row count. Adding and editing are handed to FrmCNE5 through
' shared state: New_Edit(6), T_NumRec and Is_Save(6) are set before ShowDialog, and the grid
' reloads only if Is_Save(6) comes back True.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Public Class FrmCAE5
    ''' <summary>
    ''' One table lives as long as the form; Flex_Ref clears and refills it on each reload, and
    ''' closing the form empties it.
    ''' </summary>
    Dim DT As New DataTable()
    Private Sub S_Enabled()
        On Error Resume Next
        P04.Enabled = Users_CheckL(149)
        P06.Enabled = Users_CheckL(149)
        ' Delete and edit act on selected or current rows, so they also need at least one row; add
        ' and bulk-add depend on permission 149 alone.
        If DG.RowCount > 0 Then
            P02.Enabled = Users_CheckL(150)
            P03.Enabled = Users_CheckL(148)
        Else
            P02.Enabled = False
            P03.Enabled = False
        End If
    End Sub
    Private Sub Flex_Ref()
        ' Under On Error Resume Next a failed query does not stop the method, so the later steps,
        ' including restoring the cursor, still run.
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()
        ' The query is the same for each backend; the MySQL version drops the square brackets,
        ' which MySQL does not accept around identifiers.
        If DatabaseType = 0 Then	'SQL Server
            GSQLCmd = New SqlCommand("SELECT [Number], [UserName], [Note] FROM ACC_X Order By [Number]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
        ElseIf DatabaseType = 1 Then	'Access
            AccessCmd = New OleDbCommand("SELECT [Number], [UserName], [Note] FROM ACC_X Order By [Number]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then 'Mysql
            MySQLCmd = New MySqlCommand("SELECT Number, UserName, Note FROM ACC_X Order By Number", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
        End If

        ' Called after loading so delete and edit follow the new row count.
        S_Enabled()
        DG.Columns(2).Width = 250
        ' Number stays in the grid though hidden, because delete and edit read it from column 0 as
        ' the record key.
        DG.Columns(0).Visible = False
        DG.Columns(1).HeaderText = "Table"
        DG.Columns(2).HeaderText = "Persons"
        DG.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Cyan rows alternate with white ones.
        DG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    Private Sub FrmCAE5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    Private Sub FrmCAE5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Flex_Ref()
    End Sub
    Private Sub FrmCAE5_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        'Delete
        On Error Resume Next
        ' Confirmation is asked only when Users_Check(1) is true; otherwise deletion goes ahead at
        ' once.
        If Users_Check(1) Then
            T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle)
        Else
            T_NumRec = MsgBoxResult.Yes
        End If
        If T_NumRec = MsgBoxResult.Yes Then
            Dim DGR As DataGridViewRow
            Me.Cursor = Cursors.WaitCursor
            Call Open_Net()
            For Each DGR In DG.SelectedRows
                ' Each selected row is deleted in the database by its Number, then removed from DT
                ' so the grid updates without a reload.
                Data_Delete("ACC_X", " Where [Number] = " & DG.Item(0, DGR.Index).Value)
                CType(DGR.DataBoundItem, DataRowView).Delete()
            Next
            Me.Cursor = Cursors.Default
            S_Enabled()
            Call Close_Net()
        End If
    End Sub
    Private Sub P03_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P03.Click, DG.MouseDoubleClick
        'Edite
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        DG.Focus()
        ' Double-click also reaches here, so the dialog gets False when editing is not permitted.
        New_Edit(6) = P03.Enabled
        Is_Save(6) = False
        ' T_NumRec passes the current row's Number to FrmCNE5.
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        FrmCNE5.ShowDialog(Me)
        If Is_Save(6) Then Call Flex_Ref()
    End Sub
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        New_Edit(6) = True
        ' A zero T_NumRec together with New_Edit(6) set to True asks FrmCNE5 for a new record.
        T_NumRec = 0
        Is_Save(6) = False
        FrmCNE5.ShowDialog(Me)
        If Is_Save(6) Then Call Flex_Ref()
    End Sub
    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        Call Flex_Ref()
    End Sub
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        'Add Table
        On Error Resume Next
        Dim I, N As Integer
        Dim S As String = ""
        ' Val returns 0 for cancelled or non-numeric input, which ends the method. For example, N
        ' = 3, name "Table" and first number 5 create Table5, Table6 and Table7.
        N = Val(InputBox("Type Numbers Of Tables ...", STitle, 1))
        If N > 0 Then
            S = InputBox("Type Name Of Table ...", STitle, "Table")
            I = Val(InputBox("Type Fist Number Of Table ...", STitle, 1))
            If I > 0 Then
                For X As Integer = 1 To N
                    ' Add_Rec_Empty returns the new record's Number, which the update uses to set
                    ' its name; single quotes in the name are doubled.
                    T_NumRec = Add_Rec_Empty(18, "ACC_X")
                    Data_UpDate("ACC_X", "[UserName] = '" & S.Replace("'", "''") & CStr(I) & "'", " Where [Number] = " & CStr(T_NumRec))
                    I = I + 1
                Next
                Call Flex_Ref()
            End If
        End If
    End Sub
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        ' Enter opens the same edit dialog as P03_Click; suppressing the key stops the grid from
        ' moving to the next row.
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            e.SuppressKeyPress = True
            New_Edit(6) = P03.Enabled
            Is_Save(6) = False
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            FrmCNE5.ShowDialog(Me)
            If Is_Save(6) Then Call Flex_Ref()
        End If
    End Sub
End Class
