' Lists the rows of table ACC_Y in a grid and lets the user add, edit or delete them. Rows are
' read through SQL Server, Access or MySQL, as chosen by the shared DatabaseType. Flex_Ref refills
' the shared DataTable, then calls S_Enabled so the buttons follow both Users_CheckL results and
' the row count. Add and edit set New_Edit(5), Is_Save(5) and T_NumRec before opening FrmCNE4
' modally. The grid reloads only when that dialog leaves Is_Save(5) true; deletion updates the
' bound table in place instead.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports MySql.Data.MySqlClient

Public Class FrmCAE4

    ''' <summary>
    ''' DT is cleared and refilled on each refresh rather than recreated, so the grid must be
    ''' unbound first.
    ''' </summary>
    Dim DT As New DataTable

    Private Sub S_Enabled()
        On Error Resume Next

        P04.Enabled = Users_CheckL(141)
        ' Edit and delete need a row, so with an empty grid both stay disabled whatever the
        ' permission checks return; add depends only on Users_CheckL(141).
        If DG.RowCount > 0 Then
            P02.Enabled = Users_CheckL(142)
            P03.Enabled = Users_CheckL(140)
        Else '---Do There is Not Record
            P02.Enabled = False
            P03.Enabled = False
        End If
    End Sub
    Private Sub Flex_Ref()
        On Error Resume Next

        Me.Cursor = Cursors.WaitCursor
        ' Dropping the binding before DT.Clear keeps the grid from tracking the table while it is
        ' emptied and reloaded.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()

        ' For any DatabaseType other than 0, 1 or 2, no query runs and DT stays empty.
        If DatabaseType = 0 Then
            GSQLCmd = New SqlCommand("SELECT [Number], [Money], [RMoney], [SolM], [SolN], [PMoney], [SolO] FROM ACC_Y Order By [Number]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader()

            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
        ElseIf DatabaseType = 1 Then 'Access
            AccessCmd = New OleDbCommand("SELECT [Number], [Money], [RMoney], [SolM], [SolN], [PMoney], [SolO] FROM ACC_Y Order By [Number]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader()

            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then 'MySQL
            MySQLCmd = New MySqlCommand("SELECT Number, Money, RMoney, SolM, SolN, PMoney, SolO FROM ACC_Y Order By Number", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader()

            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
        End If

        S_Enabled()

        ' Column 0 is Number, the key read by delete and edit but hidden from view; column 1 takes
        ' the leftover width.
        DG.Columns(0).Visible = False
        DG.Columns(1).HeaderText = "Currency"
        DG.Columns(2).HeaderText = "Code"
        DG.Columns(3).HeaderText = "Unit"
        DG.Columns(4).HeaderText = "Equality"
        DG.Columns(5).HeaderText = "Part"
        DG.Columns(6).HeaderText = "Smallness"
        DG.Columns(1).Width = 70
        DG.Columns(2).Width = 70
        DG.Columns(3).Width = 70
        DG.Columns(4).Width = 70
        DG.Columns(5).Width = 70
        DG.Columns(6).Width = 70
        DG.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' These grid-wide styles are reapplied on every cell formatting event, giving alternating
        ' cyan and white rows.
        DG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    Private Sub FrmCAE4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    Private Sub FrmCAE4_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Flex_Ref()
    End Sub
    Private Sub FrmCAE4_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        On Error Resume Next

        ' The prompt appears only when Users_Check(1) is true; otherwise T_NumRec is set to 6, the
        ' value MsgBox returns for Yes, so deletion goes ahead unasked.
        If Users_Check(1) Then
            T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, STitle)
        Else
            T_NumRec = 6
        End If

        If T_NumRec = 6 Then
            Me.Cursor = Cursors.WaitCursor
            Open_Net()
            Dim Row As DataGridViewRow
            For Each Row In DG.SelectedRows
                ' Rows with Number 1 or below are refused; for example, Number 3 is deleted from
                ' ACC_Y and then removed from DT through its DataRowView, while Number 1 only
                ' shows the message.
                If DG(0, Row.Index).Value > 1 Then
                    Call Data_Delete("ACC_Y", " Where [Number] = " & DG(0, Row.Index).Value)
                    CType(Row.DataBoundItem, DataRowView).Delete()
                Else
                    MsgBox("You can't delete this currency !", MsgBoxStyle.Exclamation, STitle)
                End If
            Next
            Me.Cursor = Cursors.Default
            ' Buttons are re-evaluated because deleting the last row must disable edit and delete.
            S_Enabled()
            Close_Net()
        End If
    End Sub
    Private Sub P03_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P03.Click, DG.MouseDoubleClick
        On Error Resume Next

        If DG.RowCount = 0 Then Exit Sub

        DG.Focus()

        ' The dialog gets the current P03 state, which reflects Users_CheckL(140), and T_NumRec
        ' carries the selected row's Number; a double-click on the grid also lands here.
        New_Edit(5) = P03.Enabled
        Is_Save(5) = False
        T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
        FrmCNE4.ShowDialog(Me)

        If Is_Save(5) Then
            Flex_Ref()
        End If

    End Sub
    Private Sub P04_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next

        New_Edit(5) = True
        ' New_Edit(5) True with T_NumRec 0 tells FrmCNE4 to start a new record.
        T_NumRec = 0
        Is_Save(5) = False
        FrmCNE4.ShowDialog(Me)

        If Is_Save(5) Then
            Flex_Ref()
        End If

    End Sub
    Private Sub P05_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P05.Click
        Flex_Ref()
    End Sub

#Region "DataGridView"
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next

        ' Enter opens the same dialog as P03; suppressing the key stops the grid from moving to
        ' the next row first.
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            e.SuppressKeyPress = True
            New_Edit(5) = P03.Enabled
            Is_Save(5) = False
            T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
            FrmCNE4.ShowDialog(Me)
            If Is_Save(5) Then
                Flex_Ref()
            End If
        End If
    End Sub
#End Region
End Class
