Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public Class FrmALE1

    ''' <summary>
    ''' Ek holds the value Users_Check(10) had before the form opened so FormClosing can restore it,
    ''' Xi is scratch space for the width change in SizeChanged, and Ni is the Number of the record
    ''' being edited, which Write_DG reads back.
    ''' </summary>
    Dim Ek As Boolean, Xi As Integer, Ni As Integer
    ''' <summary>
    ''' One table is reused for every refresh: Flex_Ref clears it and reloads it rather than
    ''' creating a new one.
    ''' </summary>
    Dim DT As New DataTable
    ''' <summary>
    ''' Extra SQL text appended right after the CodeR condition in every query. It is empty at load
    ''' and replaced with SFilter when the filter dialog returns PassGo.
    ''' </summary>
    Dim TSFilter As String

    ''' <summary>
    ''' Re-reads the one ACC_A row whose Number equals Ni and copies its fields into columns 1 to 8
    ''' of the current grid row, so an edit can be shown without a full refresh. The column order
    ''' matches Flex_Ref's select list, and column 0 (Number) is left as is. If no row is found,
    ''' reading a field raises an error and control jumps to ErrW.
    ''' </summary>
    Private Sub Write_DG()
        On Error GoTo ErrW
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "SELECT * FROM [ACC_A] Where [Number] = " & Ni
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            DG(1, DG.CurrentRow.Index).Value = GDR("Code")
            DG(2, DG.CurrentRow.Index).Value = GDR("Name")
            DG(3, DG.CurrentRow.Index).Value = GDR("SNoNameE")
            DG(4, DG.CurrentRow.Index).Value = GDR("Rased")
            DG(5, DG.CurrentRow.Index).Value = GDR("RMoney")
            DG(6, DG.CurrentRow.Index).Value = GDR("SRasedE")
            DG(7, DG.CurrentRow.Index).Value = GDR("Phone3")
            DG(8, DG.CurrentRow.Index).Value = GDR("SSelect")
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "SELECT * FROM [ACC_A] Where [Number] = " & Ni
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            DG(1, DG.CurrentRow.Index).Value = AccessDR("Code")
            DG(2, DG.CurrentRow.Index).Value = AccessDR("Name")
            DG(3, DG.CurrentRow.Index).Value = AccessDR("SNoNameE")
            DG(4, DG.CurrentRow.Index).Value = AccessDR("Rased")
            DG(5, DG.CurrentRow.Index).Value = AccessDR("RMoney")
            DG(6, DG.CurrentRow.Index).Value = AccessDR("SRasedE")
            DG(7, DG.CurrentRow.Index).Value = AccessDR("Phone3")
            DG(8, DG.CurrentRow.Index).Value = AccessDR("SSelect")
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "SELECT * FROM ACC_A Where Number = " & Ni
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            DG(1, DG.CurrentRow.Index).Value = MyDR("Code")
            DG(2, DG.CurrentRow.Index).Value = MyDR("Name")
            DG(3, DG.CurrentRow.Index).Value = MyDR("SNoNameE")
            DG(4, DG.CurrentRow.Index).Value = MyDR("Rased")
            DG(5, DG.CurrentRow.Index).Value = MyDR("RMoney")
            DG(6, DG.CurrentRow.Index).Value = MyDR("SRasedE")
            DG(7, DG.CurrentRow.Index).Value = MyDR("Phone3")
            DG(8, DG.CurrentRow.Index).Value = MyDR("SSelect")
            MyDR.Close()
        End If
        Exit Sub
ErrW:
        ' Only a reader that the failing branch left open is closed here. The IsClosed check skips
        ' one that was already closed before the error.
        Dim WMsg As String = Err.Description
        If DatabaseType = 0 AndAlso GDR IsNot Nothing AndAlso Not GDR.IsClosed Then GDR.Close()
        If DatabaseType = 1 AndAlso AccessDR IsNot Nothing AndAlso Not AccessDR.IsClosed Then AccessDR.Close()
        If DatabaseType = 2 AndAlso MyDR IsNot Nothing AndAlso Not MyDR.IsClosed Then MyDR.Close()
        MsgBox(WMsg, MsgBoxStyle.Exclamation)
    End Sub

    ''' <summary>
    ''' Adding (P05) depends only on Users_CheckL(3). Choosing (P03) and editing (P04) need at least
    ''' one row, and editing also needs Users_CheckL(2).
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next

        P05.Enabled = Users_CheckL(3)
        If DG.RowCount > 0 Then
            P03.Enabled = True
            P04.Enabled = Users_CheckL(2)
        Else
            P03.Enabled = False
            P04.Enabled = False
        End If

    End Sub

    Private Sub Flex_Ref()
        On Error Resume Next


        ' Is_SP is False while Load fills SCode and SName, whose TextChanged events would
        ' otherwise run a query for each assignment.
        If Not Is_SP Then Exit Sub
        Cursor = Cursors.WaitCursor


        ' The grid is unbound before DT.Clear so it does not react while the bound table is
        ' emptied.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing

        DT.Clear()
        ' Errors jump to Flex_Err only around the query, so a failed query shows a message and
        ' closes its reader.
        On Error GoTo Flex_Err

        If DatabaseType = 0 Then
            ' Code and Name are matched as substrings (typing 12 searches Like '%12%'), and CodeR
            ' must equal Users_Code13, or the empty string when that is Nothing. Rows come back
            ' sorted by Code.
            GSQLCmd = New SqlCommand("SELECT [Number], [Code], [Name], [SNoNameE], [Rased], [RMoney], [SRasedE], [Phone3], [SSelect] FROM ACC_A Where [Code] Like @Code And [Name] Like @Name And [CodeR] = @CodeR" & TSFilter & " Order By [Code]", GSQLConnection)
            GSQLCmd.Parameters.AddWithValue("@Code", "%" & SCode.Text & "%")
            GSQLCmd.Parameters.AddWithValue("@Name", "%" & SName.Text & "%")
            GSQLCmd.Parameters.AddWithValue("@CodeR", If(Users_Code13, ""))
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            S_Enabled()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDbCommand("SELECT [Number], [Code], [Name], [SNoNameE], [Rased], [RMoney], [SRasedE], [Phone3], [SSelect] FROM ACC_A Where [Code] Like ? And [Name] Like ? And [CodeR] = ?" & TSFilter & " Order By [Code]", AccessConnection)
            AccessCmd.Parameters.AddWithValue("?", "%" & SCode.Text & "%")
            AccessCmd.Parameters.AddWithValue("?", "%" & SName.Text & "%")
            AccessCmd.Parameters.AddWithValue("?", If(Users_Code13, ""))
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            S_Enabled()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySqlCommand("SELECT Number, Code, Name, SNoNameE, Rased, RMoney, SRasedE, Phone3, SSelect FROM ACC_A Where Code Like @Code And Name Like @Name And CodeR = @CodeR" & TSFilter & " Order By Code", MySQLConnection)
            MySQLCmd.Parameters.AddWithValue("@Code", "%" & SCode.Text & "%")
            MySQLCmd.Parameters.AddWithValue("@Name", "%" & SName.Text & "%")
            MySQLCmd.Parameters.AddWithValue("@CodeR", If(Users_Code13, ""))
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            S_Enabled()
        End If
        ' Layout errors are ignored from here on, so a column setting that fails does not stop the
        ' rest of the setup.
        On Error Resume Next

        DG.Columns(1).HeaderText = "Account Code"
        DG.Columns(2).HeaderText = "Account Name"
        DG.Columns(3).HeaderText = "AC Type"
        DG.Columns(4).HeaderText = "Balance"
        DG.Columns(5).HeaderText = "Curr Code"
        DG.Columns(6).HeaderText = "BLNC Type"
        DG.Columns(7).HeaderText = "Mobile No."
        DG.Columns(8).HeaderText = "#"

        ' Column 0 holds Number, which stays hidden but is the key that P04 and DG_Click read.
        DG.Columns(0).Visible = False
        DG.Columns(1).Width = 80
        DG.Columns(3).Width = 55
        DG.Columns(4).Width = 100
        DG.Columns(5).Width = 45
        DG.Columns(6).Width = 40
        DG.Columns(7).Width = 180
        DG.Columns(8).Width = 20

        ' The Balance and BLNC Type columns are shown only when Users_CheckL(6) is True.
        DG.Columns(4).Visible = Users_CheckL(6)
        DG.Columns(6).Visible = Users_CheckL(6)

        DG.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        If DG.RowCount > 0 Then
            TQty.Text = "Accounts Total : " & DG.Rows.Count
        Else
            TQty.Text = "Accounts Total : 0"
        End If
        Cursor = Cursors.Default
        Exit Sub
Flex_Err:
        Cursor = Cursors.Default
        If DatabaseType = 0 AndAlso GDR IsNot Nothing Then GDR.Close()
        If DatabaseType = 1 AndAlso AccessDR IsNot Nothing Then AccessDR.Close()
        If DatabaseType = 2 AndAlso MyDR IsNot Nothing Then MyDR.Close()
        MsgBox(Err.Description, MsgBoxStyle.Critical)
    End Sub

    ''' <summary>
    ''' Runs on every cell format and resets the grid-wide styles: yellow rows alternating with
    ''' white.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Yellow
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub FrmALE1_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        On Error Resume Next

        ' Xi turns into the grid's width change, and the search box and total bar grow by the same
        ' amount. For example, if the grid goes from 760 to 860, Xi is 100 and SName gains 100.
        ' The grid height takes what is left after the toolbar, group box, total bar and a
        ' 62-pixel margin.
        GroupBox1.Width = Me.Width - 40
        Xi = DG.Width
        DG.Width = GroupBox1.Width
        Xi = DG.Width - Xi
        SName.Width = SName.Width + Xi
        SubTotal.Width = SubTotal.Width + Xi
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        TQty.Width = SubTotal.Width / 3
    End Sub

    Private Sub FrmALE1_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Escape cancels and closes, and F5 re-runs the query with the current search text and
        ' filter.
        If e.KeyCode = Keys.Escape Then
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    Private Sub FrmALE1_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Clears the SSelect marks in ACC_A with no Where clause before anything is shown, so
        ' every mark starts empty in this session.
        Call Data_UpDate("ACC_A", "[SSelect] = ''", "")
        Is_SP = False

        TSFilter = ""
        ' Users_Check(10) is forced to False while this form is open, and its earlier value is
        ' kept in Ek for FormClosing.
        Ek = Users_Check(10)
        Users_Check(10) = False

        SCode.Text = tCode
        SName.Text = tName


        ' After the search boxes are filled from tCode and tName, refreshes are allowed again and
        ' one query loads the grid.
        Is_SP = True
        Flex_Ref()
    End Sub

    Private Sub FrmALE1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Users_Check(10) = Ek
    End Sub

    Private Sub P01_Click(sender As Object, e As EventArgs) Handles P01.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub P02_Click(sender As Object, e As EventArgs) Handles P02.Click
        ' 101 is passed to the filter dialog through T_NumRec. Only when it sets PassGo does its
        ' SFilter become part of the query.
        T_NumRec = 101
        FrmFilterE.ShowDialog(Me)
        If PassGo Then
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub

    Private Sub P03_Click(sender As Object, e As EventArgs) Handles P03.Click
        ' Closes with Yes, which is a different result from the OK returned by Enter and
        ' double-click.
        If DG.RowCount > 0 Then
            DialogResult = Windows.Forms.DialogResult.Yes
            DG.Focus()
            Close()
        End If
    End Sub

    Private Sub P04_Click(sender As Object, e As EventArgs) Handles P04.Click
        On Error Resume Next
        Dim FrmANE1 As New FrmANE1

        ' Passes the hidden Number of the current row to the edit form through T_NumRec, and keeps
        ' it in Ni for Write_DG. Edit mode follows P04.Enabled. After a save, only the current row
        ' is rewritten, so it must still be the same row when the dialog returns.
        tCodeR = "" ' Edit Code
        DG.Focus()
        New_Edit(0) = P04.Enabled
        Is_Save(0) = False
        T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
        Ni = T_NumRec
        FrmANE1.ShowDialog(Me)
        If Is_Save(0) Then
            Write_DG()
        End If
    End Sub

    Private Sub P05_Click(sender As Object, e As EventArgs) Handles P05.Click
        On Error Resume Next
        Dim FrmANE1 As New FrmANE1
        ' T_NumRec 0 with New_Edit True opens the form for a new record. After a save the whole
        ' grid is reloaded, because the new row's place in the Code order is not known here.
        tCodeR = "" ' Add Code
        T_NumRec = 0
        Is_Save(0) = False
        New_Edit(0) = True
        FrmANE1.ShowDialog(Me)
        If Is_Save(0) Then
            Flex_Ref()
        End If

    End Sub

    Private Sub P06_Click(sender As Object, e As EventArgs) Handles P06.Click
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Each keystroke in either search box runs a new query.
    ''' </summary>
    Private Sub SCode_TextChanged(sender As Object, e As EventArgs) Handles SCode.TextChanged, SName.TextChanged
        Call Flex_Ref()
    End Sub

    Private Sub SCode_KeyDown(sender As Object, e As KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown
        If e.KeyCode = Keys.Enter Then
            DG.Focus()
        End If
    End Sub

    Private Sub DG_KeyDown(sender As Object, e As KeyEventArgs) Handles DG.KeyDown
        ' Suppressing the key keeps the grid from moving to the next row before the form closes
        ' with OK.
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            e.SuppressKeyPress = True
            DialogResult = Windows.Forms.DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub DG_MouseDoubleClick(sender As Object, e As EventArgs) Handles DG.MouseDoubleClick
        If DG.RowCount > 0 Then
            DialogResult = Windows.Forms.DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub DG_Click(sender As Object, e As EventArgs) Handles DG.Click
        On Error Resume Next
        ' Toggles the mark in the last column (SSelect): an empty cell becomes X and anything else
        ' becomes empty. The table row found by the hidden Number is updated first, then the grid
        ' cell, so no refresh is needed.
        If DG.RowCount = 0 Then Exit Sub
        If DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = "" Then
            Call Data_UpDate("ACC_A", "[SSelect] = 'X'", " Where [Number] = " & Val(DG(0, DG.CurrentRow.Index).Value))
            DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = "X"
        Else
            Call Data_UpDate("ACC_A", "[SSelect] = ''", " Where [Number] = " & Val(DG(0, DG.CurrentRow.Index).Value))
            DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = ""
        End If
    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click
        ' Opens the key-entry dialog with the current code text. On OK the new text goes back into
        ' SCode, and its TextChanged event runs the query.
        On Error Resume Next
        Dim nD As New FrmKey
        nD.Text1.Text = SCode.Text
        If nD.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SCode.Text = nD.Text1.Text
        End If
    End Sub

    Private Sub Label2_Click(sender As Object, e As EventArgs) Handles Label2.Click
        ' Works the same way for SName: OK writes the dialog text back, which triggers a refresh.
        On Error Resume Next
        Dim nD As New FrmKey
        nD.Text1.Text = SName.Text
        If nD.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SName.Text = nD.Text1.Text
        End If
    End Sub

End Class
