Imports System
Imports System.Data
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports System.Data.SQLite
''' <summary>
''' Lists the current user's accounts from ACC_A in the grid DG and lets the user filter, add, edit,
''' delete, print, export and mark them, using SQL Server, Access or MySQL according to
''' DatabaseType. On load the form clears the SSelect marks, sizes itself and loads the column
''' layout through Get_Fields, then Flex_Ref builds the WHERE text with Reading_Record, adds
''' TSFilter and reloads the shared DataTable DT. Handlers talk to the other forms through shared
''' globals (T_NumRec, PassGo, Is_Save, New_Edit, tCodeR), setting them before a form opens and
''' reading them after it closes. Flex_Ref runs again whenever a child form reports a save or a
''' filter or layout is accepted.
''' </summary>
Public Class FrmAAE1
    ''' <summary>
    ''' Change in GroupBox1's width during one resize, applied to the other controls.
    ''' </summary>
    Dim Xi As Integer
    ''' <summary>
    ''' DT is bound to DG; Flex_Ref clears and refills it, and deletes go through its rows.
    ''' </summary>
    Dim DT As New DataTable
    ''' <summary>
    ''' The four lists are used as parallel arrays: entry i of each describes grid column i (field,
    ''' width, captions).
    ''' </summary>
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox
    ''' <summary>
    ''' Extra SQL condition text from the filter dialog, added after SWhere; load resets it to
    ''' empty.
    ''' </summary>
    Dim TSFilter As String
    ''' <summary>
    ''' Set by Reading_Record during Flex_Ref and reused by P10 so the report matches the last
    ''' listing.
    ''' </summary>
    Dim SWhere As String
    ''' <summary>
    ''' Placed between "[Number]," and "FROM" in the queries, so it must be SQL column-list text.
    ''' </summary>
    Dim STable As String

    ''' <summary>
    ''' Matches Code and Name as substrings and limits rows to the user's CodeR. Apostrophes are
    ''' doubled so typed text stays inside the literal, e.g. SCode "O'B" gives [Code] Like '%O''B%'.
    ''' Empty boxes give '%%'.
    ''' </summary>
    Private Sub Reading_Record(ByRef S1 As String)
        On Error Resume Next
        S1 = " Where [Code] Like '%" & Replace(SCode.Text, "'", "''") & "%' And [Name] Like '%" & Replace(SName.Text, "'", "''") & "%' And [CodeR] = '" & Users_Code13 & "'"
        ' Adds the Number = 0 condition only when Is_SP is False.
        If Not Is_SP Then S1 = S1 & " And [Number] = 0"
        If DatabaseType = 2 Then S1 = Replace_MySql(S1)
    End Sub
    ''' <summary>
    ''' Index 0 gets Number with width "0" and empty captions, matching the [Number] column that
    ''' every SELECT puts first. Read_Records with 101 then adds the remaining columns.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        Field_List.Items.Add("Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")
        Module1.Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 101)
    End Sub
    ''' <summary>
    ''' Runs while Is_SP is False. It loads the layout and fits the form 20 pixels inside the main
    ''' window.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Get_Fields()
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub
    Private Sub FrmAAE1_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        ' Example: if GroupBox1 widens from 500 to 600, Xi becomes 100. DG and SubTotal then grow
        ' by 100, and Label2 and SName move right by 100.
        Xi = GroupBox1.Width : GroupBox1.Width = Me.Width - 40 : Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi
        Label2.Left = Label2.Left + Xi
        SName.Left = SName.Left + Xi
        SubTotal.Width = SubTotal.Width + Xi
        ' DG takes the height left after the toolbar, the filter group and the total bar, less 62.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        TQty.Width = SubTotal.Width / 3
    End Sub
    ''' <summary>
    ''' Each button follows its own Users_CheckL right. Edit, delete, print and export also need at
    ''' least one grid row.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        P05.Enabled = Users_CheckL(3)
        If DG.RowCount > 0 Then
            P03.Enabled = Users_CheckL(4)
            P04.Enabled = Users_CheckL(2)
            P06.Enabled = Users_CheckL(5)
            P09.Enabled = Users_CheckL(5)
            P10.Enabled = Users_CheckL(5)
        Else
            P03.Enabled = False
            P04.Enabled = False
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
        End If
        ' Set after the If, so P08 follows its right even on an empty grid.
        P08.Enabled = Users_CheckL(0)
    End Sub
    Private Sub Flex_Ref()
        On Error Resume Next
        ' Load keeps Is_SP False until layout is ready, so this exit stops an early reload.
        If Is_SP = False Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Reading_Record(SWhere)
        ' The grid is unbound before DT is cleared so it does not react to the emptied table
        ' during the reload.
        DG.DataBindings.Clear() : DG.DataMember = "" : DG.ClearSelection() : DG.DataSource = Nothing
        DT.Clear()
        ' Cleared here so the Err check after the read shows only this query's error.
        Err.Clear()
        If DatabaseType = 0 Then
            ' Column 0 is the record Number that P04, DG_Click and P03 read as the key. P03 also
            ' reads column 1 as the account code.
            GSQLCmd = New SqlClient.SqlCommand("SELECT [Number], " & STable & " FROM ACC_A" & SWhere & TSFilter & " Order By [Code]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle)
            S_Enabled()

        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDbCommand("SELECT [Number], " & STable & " FROM ACC_A" & SWhere & TSFilter & " Order By [Code]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle)
            S_Enabled()

        ElseIf DatabaseType = 2 Then
            ' MySQL text uses bare names because square brackets are not MySQL identifier quotes.
            MySQLCmd = New MySqlCommand("SELECT Number, " & STable & " FROM ACC_A" & SWhere & TSFilter & " Order By Code", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle)
            S_Enabled()

        End If
        ' Applies captions and widths from the parallel lists to the new columns.
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        If DG.RowCount > 0 Then TQty.Text = "Accounts Total : " & DG.Rows.Count Else TQty.Text = "Accounts Total : 0"
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Sets yellow rows with white alternating rows each time a cell is formatted.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Yellow : DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

#Region "Events"

    Private Sub FrmAAE1_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    Private Sub FrmAAE1_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Clears every SSelect mark before the list is shown, so DG_Click starts from unmarked
        ' rows.
        Data_UpDate("ACC_A", "[SSelect] = ''", "")
        Is_SP = False : TSFilter = "" : Auto_Size()
        Is_SP = True : Flex_Ref()
    End Sub
    Private Sub FrmAAE1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub
    Private Sub P01_Click(sender As Object, e As EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    Private Sub P02_Click(sender As Object, e As EventArgs) Handles P02.Click
        T_NumRec = 101
        FrmFilterE.ShowDialog(Me)
        ' PassGo and SFilter are set by the filter dialog. The filter replaces TSFilter only when
        ' the dialog was accepted.
        If PassGo Then TSFilter = SFilter : Flex_Ref()
    End Sub
    Private Sub P03_Click(sender As Object, e As EventArgs) Handles P03.Click
        On Error Resume Next
        ' MsgBox style 20 is YesNo plus Critical, and 6 is Yes. Without the confirm right,
        ' T_NumRec is set to 6 as if Yes were chosen.
        If Users_Check(1) Then T_NumRec = MsgBox(LMessage(6), 20, STitle) Else T_NumRec = 6
        If T_NumRec = 6 Then
            Me.Cursor = Cursors.WaitCursor
            Open_Net()
            ' For each selected row there are two checks. First, the code must not appear in
            ' ACC_D_E as CodeD or E_Code. Second, no ACC_A row may have it as CodeR. A read error
            ' also blocks the delete, because Err is cleared for each row.
            For Each Row As DataGridViewRow In DG.SelectedRows
                PassGo = True : Err.Clear()
                If PassGo Then
                    If DatabaseType = 0 Then
                        GSQLCmd.CommandText = "SELECT * FROM ACC_D_E Where [CodeD] = '" & Replace(DG.Item(1, Row.Index).Value & "", "'", "''") & "' OR E_Code = " & "'" & Replace(DG.Item(1, Row.Index).Value & "", "'", "''") & "'"
                        GDR = GSQLCmd.ExecuteReader : GDR.Read() : If GDR.HasRows Then PassGo = False
                        GDR.Close()
                    ElseIf DatabaseType = 1 Then
                        AccessCmd.CommandText = "SELECT * FROM ACC_D_E Where [CodeD] = '" & Replace(DG.Item(1, Row.Index).Value & "", "'", "''") & "' OR E_Code = " & "'" & Replace(DG.Item(1, Row.Index).Value & "", "'", "''") & "'"
                        AccessDR = AccessCmd.ExecuteReader : AccessDR.Read() : If AccessDR.HasRows Then PassGo = False
                        AccessDR.Close()
                    ElseIf DatabaseType = 2 Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_D_E Where CodeD = '" & Replace(DG.Item(1, Row.Index).Value & "", "'", "''") & "' OR E_Code = " & "'" & Replace(DG.Item(1, Row.Index).Value & "", "'", "''") & "'"
                        MyDR = MySQLCmd.ExecuteReader : MyDR.Read() : If MyDR.HasRows Then PassGo = False
                        MyDR.Close()
                    End If
                    If Err.Number <> 0 Then PassGo = False
                End If
                If PassGo Then
                    If DatabaseType = 0 Then
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_A] Where [CodeR] = '" & Replace(DG.Item(1, Row.Index).Value & "", "'", "''") & "'"
                        GDR = GSQLCmd.ExecuteReader : GDR.Read() : If GDR.HasRows Then PassGo = False
                        GDR.Close()
                    ElseIf DatabaseType = 1 Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_A] Where [CodeR] = '" & Replace(DG.Item(1, Row.Index).Value & "", "'", "''") & "'"
                        AccessDR = AccessCmd.ExecuteReader : AccessDR.Read() : If AccessDR.HasRows Then PassGo = False
                        AccessDR.Close()
                    ElseIf DatabaseType = 2 Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_A Where CodeR = '" & Replace(DG.Item(1, Row.Index).Value & "", "'", "''") & "'"
                        MyDR = MySQLCmd.ExecuteReader : MyDR.Read() : If MyDR.HasRows Then PassGo = False
                        MyDR.Close()
                    End If
                    If Err.Number <> 0 Then PassGo = False
                    If PassGo Then
                        ' Deletes the account by Number and its Stock_D rows by code, then removes
                        ' the row from DT.
                        Data_Delete("ACC_A", " Where [Number] = " & DG.Item(0, Row.Index).Value)
                        Data_Delete("Stock_D", " Where [CodeA] = '" & Replace(DG.Item(1, Row.Index).Value & "", "'", "''") & "'")
                        ' The row goes through its bound DataRowView: Mono's Rows.RemoveAt leaves the DataTable as it was.
                        CType(Row.DataBoundItem, DataRowView).Delete()
                    Else
                        MsgBox("You can't delete the account for the existence of the accounts of subsidiary", MsgBoxStyle.Exclamation, STitle)
                    End If
                Else
                    MsgBox("You can't delete an account related with journal entry", MsgBoxStyle.Exclamation, STitle)
                End If
                ' Lets the UI repaint between rows during a long multi-row delete.
                Application.DoEvents()
            Next
            Me.Cursor = Cursors.Default
            S_Enabled()
            Close_Net()
            ' The total is counted again after the deletes.
            If DG.RowCount > 0 Then TQty.Text = "Accounts Total : " & DG.Rows.Count Else TQty.Text = "Accounts Total : 0"
        End If
    End Sub
    ''' <summary>
    ''' Also runs on double-click. New_Edit(0) follows P04's enabled state, so without edit rights
    ''' the editor gets False.
    ''' </summary>
    Private Sub P04_Click(sender As Object, e As EventArgs) Handles P04.Click, DG.MouseDoubleClick
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim FrmAP As New FrmANE1
        tCodeR = "" : DG.Focus() : New_Edit(0) = P04.Enabled : Is_Save(0) = False : T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        ' Users_Check(10) opens the editor modeless, and its FormClosed handler does the refresh.
        ' In that case the check below sees the Is_Save(0) = False just set.
        If Users_Check(10) Then AddHandler FrmAP.FormClosed, AddressOf FrmAP_FormClosed : FrmAP.Show(Me) Else FrmAP.ShowDialog(Me)
        If Is_Save(0) Then Flex_Ref()
    End Sub
    Private Sub FrmAP_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        If Is_Save(0) Then Flex_Ref()
    End Sub
    Private Sub P05_Click(sender As Object, e As EventArgs) Handles P05.Click
        On Error Resume Next
        Dim FrmAP As New FrmANE1
        ' T_NumRec 0 with New_Edit True asks the editor for a new account.
        tCodeR = "" : T_NumRec = 0 : Is_Save(0) = False : New_Edit(0) = True
        If Users_Check(10) Then AddHandler FrmAP.FormClosed, AddressOf FrmAP_FormClosed : FrmAP.Show(Me) Else FrmAP.ShowDialog(Me)
        If Is_Save(0) Then Flex_Ref()
    End Sub
    Private Sub P06_Click(sender As Object, e As EventArgs) Handles P06.Click
        ' Header and Footer are globals read by the printer class. The footer repeats the account
        ' count.
        Header = "* Accounts Table *" : Footer = TQty.Text
        ClassPrinterE.Print_DataGridView(DG)
    End Sub
    Private Sub P07_Click(sender As Object, e As EventArgs) Handles P07.Click
        Flex_Ref()
    End Sub
    Private Sub P08_Click(sender As Object, e As EventArgs) Handles P08.Click
        T_NumRec = 101
        FrmFixedE.ShowDialog(Me)
        ' A layout change rebuilds the column lists before the reload so captions match the new
        ' columns.
        If PassGo Then Get_Fields() : Flex_Ref()
    End Sub
    Private Sub P09_Click(sender As Object, e As EventArgs) Handles P09.Click
        ExpExcelE.DG = DG : ExpExcelE.ShowDialog(Me)
    End Sub
    Private Sub P10_Click(sender As Object, e As EventArgs) Handles P10.Click
        Dim DS As New DataSet
        ' Uses the SWhere from the last Flex_Ref with all columns for report 101.
        Read_To_DataSet("SELECT * FROM ACC_A" & SWhere & TSFilter & " Order By [Code]", "ACC_A", DS) : ClassReportE.Print_Crystal(DS, 101, True) : DS.Clear()
    End Sub
    Private Sub SCode_KeyDown(sender As Object, e As KeyEventArgs) Handles SName.KeyDown, SCode.KeyDown
        ' Enter in either search box runs the search.
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub
    Private Sub DG_KeyDown(sender As Object, e As KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' SuppressKeyPress keeps the grid from moving to the next row, so the row that opens
            ' is the one under the cursor.
            e.SuppressKeyPress = True
            Dim FrmAP As New FrmANE1
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value) : tCodeR = "" : New_Edit(0) = P04.Enabled : Is_Save(0) = False
            If Users_Check(10) Then AddHandler FrmAP.FormClosed, AddressOf FrmAP_FormClosed : FrmAP.Show(Me) Else FrmAP.ShowDialog(Me)
            If Is_Save(0) Then Flex_Ref()
        End If
    End Sub
    Private Sub DG_Click(sender As Object, e As EventArgs) Handles DG.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        ' The last grid column is read as the SSelect mark. A click toggles it between "" and "X"
        ' in ACC_A and in the cell, so the grid matches the table without a reload.
        If DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = "" Then
            Data_UpDate("ACC_A", "[SSelect] = 'X'", " Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value))
            DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = "X"
        Else
            Data_UpDate("ACC_A", "[SSelect] = ''", " Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value))
            DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = ""
        End If
    End Sub

#End Region

End Class
