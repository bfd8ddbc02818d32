#Region "Imports"
Imports System
Imports Microsoft.Win32
Imports System.Security.Permissions
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient.MySqlConnection
Imports MySql.Data.MySqlClient
Imports System.Data.Common
Imports CrystalDecisions.CrystalReports.Engine
Imports POS.My.Resources
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System.Drawing.Text
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Drawing
Imports System.IO.Directory
Imports System.Drawing.Printing
Imports MySql.Data.Types
#End Region
''' <summary>
''' Shows the ACC_A rows for the current CodeR value (taken from Users_Code13) in the grid DG,
''' narrowed by the code and name search boxes and an optional extra filter, and lets the user add,
''' edit, delete, print, export and mark rows. Flex_Ref gets its WHERE clause from Reading_Record,
''' runs one SELECT on the backend chosen by DatabaseType (0 SQL Server, 1 Access, 2 MySQL), and
''' loads the result into the shared DT that the grid is bound to. Get_Fields fills four parallel
''' lists with column names, captions and widths, which Flex_Size_Caption then applies to the grid.
''' Flex_Ref does nothing while Is_SP is False, so Load turns Is_SP on only after Auto_Size. Adding
''' and editing go through FrmANA1 using the globals T_NumRec, New_Edit(0) and Is_Save(0), and the
''' grid reloads whenever Is_Save(0) comes back True.
''' </summary>
Public Class FrmAAA1
#Region "Define Local Variables"
    ''' <summary>
    ''' Holds the old GroupBox1 width first and then the change in width, which the resize handler
    ''' adds to the widths and positions of other controls.
    ''' </summary>
    Dim Xi As Integer                               ' Width Change of the Form
    ''' <summary>
    ''' Grid column 0 is Number and column 1 is the first field of STable, which the delete and edit
    ''' handlers read as the record number and the code.
    ''' </summary>
    Dim DT As New DataTable
    ''' <summary>
    ''' The four lists are index-aligned: item i in each one describes the same grid column.
    ''' </summary>
    Dim Width_List As New ListBox                  ' Define Fields Width
    Dim Field_List As New ListBox                   ' Define Fields Name
    Dim Caption1_List As New ListBox       ' Define Caption Fields
    Dim Caption2_List As New ListBox              ' Define Caption Fields
    ''' <summary>
    ''' Appended directly after SWhere with no separator, so any non-empty value must start with its
    ''' own connector; an empty string means no extra filter.
    ''' </summary>
    Dim TSFilter As String
    ''' <summary>
    ''' SWhere keeps the last WHERE clause Flex_Ref built, and the custom report reuses it. STable
    ''' is placed in the SELECT as the column list after Number.
    ''' </summary>
    Dim SWhere, STable As String

#End Region
#Region "Reading_Record"
    ''' <summary>
    ''' Writes the clause into S1 by reference. Example: SCode "A'1" and an empty SName give " Where
    ''' [Code] Like '%A''1%' And [Name] Like '%%' And [CodeR] = '…'", so an empty box matches every
    ''' non-null value.
    ''' </summary>
    Private Sub Reading_Record(ByRef S1 As String)
        On Error Resume Next
        S1 = " Where [Code] Like '%" & Sql_Text(SCode.Text) & "%' And [Name] Like '%" & Sql_Text(SName.Text) _
        & "%' And [CodeR] = '" & Users_Code13 & "'"
        ' While Is_SP is False, the Number = 0 condition is added to the clause.
        If Is_SP = False Then S1 = S1 & " And [Number] = 0"
        ' For MySQL, the finished clause goes through Replace_MySql before use.
        If DatabaseType = 2 Then S1 = Replace_MySql(S1)
    End Sub
    ''' <summary>
    ''' Doubles single quotes for every backend. On MySQL it also doubles backslashes, because MySQL
    ''' treats a backslash as an escape inside string literals: O'Neil\x becomes O''Neil\\x.
    ''' </summary>
    Private Function Sql_Text(ByVal S As String) As String
        ' Escape a text value written inside quotes in a query
        S = Replace(S, "'", "''")
        If DatabaseType = 2 Then S = Replace(S, "\", "\\")
        Return S
    End Function
#End Region
#Region "Get_Fields"
    ''' <summary>
    ''' Seeds index 0 with Number, a width of 0 and blank captions so it matches grid column 0.
    ''' Read_Records then appends the remaining columns after it.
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
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 1)
    End Sub
#End Region
#Region "Auto_Size"
    ''' <summary>
    ''' Loads the field lists first and then sets the form's bounds; the width change raises
    ''' SizeChanged, which lays out the child controls.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Get_Fields()
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub
#End Region
    Private Sub FrmAAA1_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
#Region "Form Resize"
        On Error Resume Next
        ' Example: GroupBox1 at 760 on a form now 1000 wide becomes 960, so Xi = 200. DG and
        ' SubTotal grow by 200, and Label1 and SCode shift right by 200.
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi

        Label1.Left = Label1.Left + Xi
        SCode.Left = SCode.Left + Xi

        SubTotal.Width = SubTotal.Width + Xi
        ' DG takes the height left after the toolstrip, group box and SubTotal, minus a fixed 62.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        TQty.Width = SubTotal.Width / 3
#End Region
    End Sub
#Region "Control Buttons"
    ''' <summary>
    ''' Sets each button from a Users_CheckL right. Buttons that act on rows are turned off when the
    ''' grid is empty.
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
        ' Runs after the If block, so P08 follows Users_CheckL(0) even when the Else branch has
        ' just turned it off.
        P08.Enabled = Users_CheckL(0)
    End Sub
#End Region
#Region "Reading & View All Records in Grid"
    ''' <summary>
    ''' Order matters here: build SWhere, unbind the grid, clear DT, then run the query, load DT,
    ''' rebind, and refresh the buttons and the count label.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        If (Is_SP = False) Then Exit Sub
        Me.Cursor = Cursors.WaitCursor

        'Define Where Condition
        Call Reading_Record(SWhere)

        'Clear Datagridview
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing

        'Define Query Load Datagridview
        DT.Clear()
        ' Under On Error Resume Next, a failing ExecuteReader or Load does not stop the method.
        ' Clearing Err here makes the check after the query report only errors from this load.
        Err.Clear()

        If DatabaseType = 0 Then
            ' Sql Server Database
            GSQLCmd = New SqlClient.SqlCommand("SELECT [Number], " & _
            STable & " FROM ACC_A" & SWhere & TSFilter & " Order By [Code]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle)
            S_Enabled()
        ElseIf DatabaseType = 1 Then
            ' Access Database
            AccessCmd = New OleDb.OleDbCommand("SELECT [Number], " & _
            STable & " FROM ACC_A" & SWhere & TSFilter & " Order By [Code]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle)
            S_Enabled()
        ElseIf DatabaseType = 2 Then
            ' My Sql Database
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT Number, " & _
            STable & " FROM ACC_A" & SWhere & TSFilter & " Order By Code", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle)
            S_Enabled()
        End If

        ' Applies the captions and widths from the parallel lists to the freshly bound columns.
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        If DG.RowCount > 0 Then
            ' The count label is the fixed prefix followed by the number of grid rows.
            TQty.Text = "عدد الحسابات : " & DG.Rows.Count
        Else
            TQty.Text = "عدد الحسابات : 0"
        End If
        Me.Cursor = Cursors.Default
    End Sub
#End Region
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
#Region "DataGridView Format"
        ' Reapplied on every cell-formatting event, giving yellow rows that alternate with white.
        DG.DefaultCellStyle.BackColor = Color.Yellow
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
#End Region
    End Sub
    Private Sub FrmAAA1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
#Region "Special Keys"
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = System.Windows.Forms.Keys.F5 Then
            Flex_Ref()
        End If
#End Region
    End Sub
    Private Sub FrmAAA1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
#Region "Form Load"
        ' An empty where argument clears the SSelect mark on all ACC_A rows, so marks from earlier
        ' sessions do not carry over.
        Data_UpDate("ACC_A", "[SSelect] = ''", "")
        Is_SP = False
        TSFilter = "" ' Not Filter
        Call Auto_Size()
        Is_SP = True
        Call Flex_Ref()
#End Region
    End Sub
    Private Sub FrmAAA1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
#Region "Form Closing"
        DT.Clear()
#End Region
    End Sub
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
#Region "Exit"
        Me.Close()
#End Region
    End Sub
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
#Region "Filter Condition"
        T_NumRec = 1
        ' FrmFilterA reports through the globals PassGo and SFilter, and the grid reloads only
        ' when PassGo comes back True.
        FrmFilterA.ShowDialog(Me)
        If PassGo = True Then TSFilter = SFilter : Flex_Ref()
#End Region
    End Sub
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
#Region "Delete Records"
        On Error Resume Next
        ' When Users_Check(1) is False the code skips the prompt and uses 6, which is the value of
        ' MsgBoxResult.Yes, so deletion goes ahead.
        If Users_Check(1) = True Then
            T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, STitle)
        Else
            T_NumRec = 6
        End If
        If T_NumRec = MsgBoxResult.Yes Or T_NumRec = 6 Then
            Me.Cursor = Cursors.WaitCursor
            ' Each check reuses the command objects from the last Flex_Ref and only changes their
            ' CommandText.
            Open_Net()
            For Each myrow As DataGridViewRow In DG.SelectedRows
                'Search to Link A with Another Transactions
                PassGo = True
                ' Resets Err for each row so an error on an earlier row does not block this one.
                Err.Clear()
                If PassGo = True Then
                    If DatabaseType = 0 Then
                        ' A row is blocked if any ACC_D_E row refers to its code (grid column 1)
                        ' through CodeD or E_Code.
                        GSQLCmd.CommandText = "SELECT * FROM ACC_D_E Where [CodeD] = '" & Sql_Text(DG.Item(1, myrow.Index).Value & "") _
                        & "' OR E_Code = " & "'" & Sql_Text(DG.Item(1, myrow.Index).Value & "") & "'"
                        GDR = GSQLCmd.ExecuteReader
                        GDR.Read()
                        If GDR.HasRows = True Then PassGo = False
                        GDR.Close()
                    ElseIf DatabaseType = 1 Then
                        AccessCmd.CommandText = "SELECT * FROM ACC_D_E Where [CodeD] = '" & Sql_Text(DG.Item(1, myrow.Index).Value & "") _
                        & "' OR E_Code = " & "'" & Sql_Text(DG.Item(1, myrow.Index).Value & "") & "'"
                        AccessDR = AccessCmd.ExecuteReader
                        AccessDR.Read()
                        If AccessDR.HasRows = True Then PassGo = False
                        AccessDR.Close()
                    ElseIf DatabaseType = 2 Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_D_E Where CodeD = '" & Sql_Text(DG.Item(1, myrow.Index).Value & "") _
                        & "' OR E_Code = " & "'" & Sql_Text(DG.Item(1, myrow.Index).Value & "") & "'"
                        MyDR = MySQLCmd.ExecuteReader
                        MyDR.Read()
                        If MyDR.HasRows = True Then PassGo = False
                        MyDR.Close()
                    End If
                End If
                ' A query error counts as a block, so an unverified row is never deleted.
                If Err.Number <> 0 Then PassGo = False
                If PassGo = True Then
                    'Search to Link A with A
                    If DatabaseType = 0 Then
                        ' Second check: the row is blocked if any ACC_A row has this code as its
                        ' CodeR.
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_A] Where [CodeR] = '" & Sql_Text(DG.Item(1, myrow.Index).Value & "") & "'"
                        GDR = GSQLCmd.ExecuteReader
                        GDR.Read()
                        If GDR.HasRows = True Then PassGo = False
                        GDR.Close()
                    ElseIf DatabaseType = 1 Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_A] Where [CodeR] = '" & Sql_Text(DG.Item(1, myrow.Index).Value & "") & "'"
                        AccessDR = AccessCmd.ExecuteReader
                        AccessDR.Read()
                        If AccessDR.HasRows = True Then PassGo = False
                        AccessDR.Close()
                    ElseIf DatabaseType = 2 Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_A Where CodeR = '" & Sql_Text(DG.Item(1, myrow.Index).Value & "") & "'"
                        MyDR = MySQLCmd.ExecuteReader
                        MyDR.Read()
                        If MyDR.HasRows = True Then PassGo = False
                        MyDR.Close()
                    End If
                    If Err.Number <> 0 Then PassGo = False
                    If PassGo = True Then
                        ' Deletes the ACC_A row by Number (grid column 0), then removes the
                        ' Stock_D rows whose CodeA equals the same code.
                        Data_Delete("ACC_A", " Where [Number] = " & DG.Item(0, myrow.Index).Value)
                        Data_Delete("Stock_D", " Where [CodeA] = '" & Sql_Text(DG.Item(1, myrow.Index).Value & "") & "'")
                        ' The row goes through its bound DataRowView: Mono's Rows.RemoveAt leaves the DataTable as it was.
                        CType(myrow.DataBoundItem, DataRowView).Delete()
                    Else
                        MsgBox("لا تستطيع حذف الحساب لوجود حسابات تابعة له", MsgBoxStyle.Exclamation, STitle)
                    End If
                Else
                    MsgBox("لا تستطيع حذف حساب مرتبط بعمليات حسابية", MsgBoxStyle.Exclamation, STitle)
                End If
                ' Keeps the form responsive and repainting between rows of a long selection.
                System.Windows.Forms.Application.DoEvents()
            Next
            Me.Cursor = Cursors.Default
            S_Enabled()
            Close_Net()
            ' Recounts after the loop, because deleted rows leave the bound table.
            If DG.RowCount > 0 Then
                TQty.Text = "عدد الحسابات : " & DG.Rows.Count
            Else
                TQty.Text = "عدد الحسابات : 0"
            End If
        End If
#End Region
    End Sub
    ''' <summary>
    ''' Also handles a double-click on the grid. New_Edit(0) copies P04's enabled state, so a user
    ''' without the edit right can still open the record.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click, DG.MouseDoubleClick
#Region "Edit Record"
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim FMain As New FrmANA1
        tCodeR = ""
        DG.Focus()
        New_Edit(0) = P04.Enabled
        Is_Save(0) = False
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        ' With Users_Check(10) the editor opens modeless, so the Is_Save check below runs while
        ' Is_Save(0) is still False. In that case the reload comes from FMain_FormClosed.
        If Users_Check(10) = True Then
            AddHandler FMain.FormClosed, AddressOf FMain_FormClosed
            FMain.Show(Me)
        Else
            FMain.ShowDialog(Me)
        End If
        If Is_Save(0) = True Then Flex_Ref()
#End Region
    End Sub
    ''' <summary>
    ''' Attached only to editors opened modeless. It reloads the grid when the editor saved.
    ''' </summary>
    Private Sub FMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        If Is_Save(0) = True Then Flex_Ref()
    End Sub
    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
#Region "New Record"
        On Error Resume Next
        Dim FMain As New FrmANA1
        tCodeR = ""
        ' A T_NumRec of 0 tells FrmANA1 to start a new record, where editing uses the selected
        ' Number.
        T_NumRec = 0
        Is_Save(0) = False
        New_Edit(0) = True
        If Users_Check(10) = True Then
            AddHandler FMain.FormClosed, AddressOf FMain_FormClosed
            FMain.Show(Me)
        Else
            FMain.ShowDialog(Me)
        End If
        If Is_Save(0) = True Then Flex_Ref()
#End Region
    End Sub
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
#Region "Print DataGridView"
        ' Header and Footer are shared values set before the print call.
        Header = "* قائمة بطاقات الحسابات *"
        Footer = TQty.Text
        ClassPrinterA.Print_DataGridView(DG)
#End Region
    End Sub
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
#Region "Refreshing"
        Flex_Ref()
#End Region
    End Sub
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
#Region "Fixed Reading & View All Records in Grid"
        T_NumRec = 1
        FrmFixedA.ShowDialog(Me)
        ' Rebuilds the field lists before reloading, so the grid's captions and widths are re-read
        ' before the query uses STable.
        If PassGo = True Then Get_Fields() : Flex_Ref()
#End Region
    End Sub
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
#Region "Export Data To Microsoft Excel"
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
#End Region
    End Sub
    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
#Region "Print Custom"
        Dim DS As New DataSet
        ' Selects every column using the SWhere from the last Flex_Ref plus the current filter.
        Read_To_DataSet("SELECT * FROM ACC_A" & SWhere & TSFilter & " Order By [Code]", "ACC_A", DS)
        ClassReportA.Print_Crystal(DS, 1, True)
        DS.Clear()
#End Region
    End Sub
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown
#Region "SSCode,SSName_KeyDown"
        ' Pressing Enter in either search box reruns the query with the new text.
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then Flex_Ref()
#End Region
    End Sub
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles DG.KeyDown
#Region "Editing Record in Grid"
        On Error Resume Next
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' Stops the DataGridView's default Enter action of moving to the next row, so the
            ' editor opens for the current row.
            e.SuppressKeyPress = True
            Dim FMain As New FrmANA1
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            tCodeR = ""
            New_Edit(0) = P04.Enabled
            Is_Save(0) = False
            If Users_Check(10) = True Then
                AddHandler FMain.FormClosed, AddressOf FMain_FormClosed
                FMain.Show(Me)
            Else
                FMain.ShowDialog(Me)
            End If
            If Is_Save(0) = True Then Flex_Ref()
        End If
#End Region
    End Sub
    Private Sub DG_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DG.Click
#Region "Select Multi Records"
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        ' Treats the last grid column as the SSelect mark and toggles it: blank becomes 'X' and
        ' 'X' becomes blank. The database is updated first, then the cell.
        If DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = "" Then
            Data_UpDate("ACC_A", "[SSelect] = 'X'", " Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value))
            DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = "X"
        Else
            Data_UpDate("ACC_A", "[SSelect] = ''", " Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value))
            DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = ""
        End If
#End Region
    End Sub
End Class
