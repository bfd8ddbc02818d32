' Lists joined Stock_F and Stock_M rows for a date range and a product-name search, on one of
' three database kinds chosen by DatabaseType (0 SqlClient, 1 OleDb, 2 MySQL). Flex_Ref asks
' Reading_Record for a WHERE clause, stores it in SWhere, loads the rows into DT, binds DT to DG,
' and then runs a sum query with the same SWhere to fill the three total labels. Double-clicking a
' row, or pressing Enter on it, reads its Stock_F header into DS and opens one of three forms
' chosen by CodeInv. If Is_Save(18) is set afterwards, the list is refreshed. The print and export
' buttons work from DG and the total labels.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data
Imports MySql.Data.MySqlClient

Public Class FrmIAE4
    ''' <summary>
    ''' Holds GroupBox1's width before a resize, then the change in width, so DG and SName grow or
    ''' shrink by the same amount.
    ''' </summary>
    Dim Xi As Integer
    Dim DS As New DataSet
    Dim DT As New DataTable
    ''' <summary>
    ''' Rebuilt on every refresh and shared by the row query and the sum query, so the list and its
    ''' totals always use the same filter.
    ''' </summary>
    Dim SWhere As String = ""

    ''' <summary>
    ''' Writes the clause through ByRef SS. Date literals are quoted for types 0 and 2 and wrapped
    ''' in # for OleDb, and both bounds are formatted with R_Date.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        ' Any failing step is skipped, so SS is left as far as it was built.
        On Error Resume Next
        If DatabaseType = 0 Then

            SS = " Where Stock_F.Date Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"

        ElseIf DatabaseType = 1 Then

            SS = " Where Stock_F.Date Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"

        ElseIf DatabaseType = 2 Then

            SS = " Where Stock_F.Date Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"

        End If

        ' Doubling quotes turns a search such as A'B into A''B, so the literal stays closed. MySQL
        ' also treats backslash as an escape, so it is doubled for type 2 only.
        Dim SearchName As String = Replace(SName.Text, "'", "''")
        If DatabaseType = 2 Then SearchName = Replace(SearchName, "\", "\\")
        ' The value is wrapped in % on both sides, so it matches anywhere in the name. An empty
        ' SName gives '%%', which matches every non-null name.
        SS = SS & " And Stock_M.Name Like '%" & SearchName & "%'"

        ' When Is_SP is False, only rows whose Stock_F.Number is 0 pass.
        If Is_SP = False Then
            SS = SS & " And Stock_F.Number = 0"
        End If

        ' Applied last, to the whole finished clause, for MySQL only.
        If DatabaseType = 2 Then
            SS = Replace_MySql(SS)
        End If

    End Sub

    ''' <summary>
    ''' Places the form 20 in from the top-left of FrmMain and makes it 40 smaller than FrmMain's
    ''' toolstrip width and FrmMain's height.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub

    ''' <summary>
    ''' Example: GroupBox1 is 600 wide and the form becomes 900 wide, so GroupBox1 becomes 860, Xi
    ''' is 260, and DG and SName each gain 260. DG's height is what is left after the other bars and
    ''' a 62 margin.
    ''' </summary>
    Private Sub FrmIAE4_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi

        SName.Width = SName.Width + Xi

        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62

        TQty.Width = SubTotal.Width / 3
        Qty.Width = SubTotal.Width / 3
        Total.Width = SubTotal.Width / 3
    End Sub

    ''' <summary>
    ''' P06 and P09 are enabled only when rows exist, and then only as Users_CheckL(166) allows.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        If DG.RowCount > 0 Then
            P06.Enabled = Users_CheckL(166)
            P09.Enabled = Users_CheckL(166)
        Else
            P06.Enabled = False
            P09.Enabled = False
        End If

    End Sub

    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        Reading_Record(SWhere)

        ' The grid is unbound before DT is cleared and reloaded. DT.Clear removes rows but keeps
        ' the columns that Load fills again.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()

        If DatabaseType = 0 Then

            GSQLCmd = New SqlCommand("SELECT Stock_F.Number, Stock_F.PayTime, Stock_F.Date, Stock_M.Name, Stock_M.Qty, Stock_M.UPrice, Stock_M.Total, Stock_M.Note, Stock_F.Customer FROM Stock_F INNER JOIN Stock_M ON Stock_F.Number = Stock_M.Number" & SWhere & " Order By Stock_F.Date, Stock_F.Number", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader

            DT.Load(GDR)

            DG.DataSource = DT

            ' The reader is closed before the sum query below reuses the same command and
            ' connection.
            GDR.Close()
            S_Enabled()

        ElseIf DatabaseType = 1 Then

            AccessCmd = New OleDbCommand("SELECT Stock_F.Number, Stock_F.PayTime, Stock_F.Date, Stock_M.Name, Stock_M.Qty, Stock_M.UPrice, Stock_M.Total, Stock_M.Note, Stock_F.Customer FROM Stock_F INNER JOIN Stock_M ON Stock_F.Number = Stock_M.Number" & SWhere & " Order By Stock_F.Date, Stock_F.Number", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader

            DT.Load(AccessDR)

            DG.DataSource = DT

            AccessDR.Close()
            S_Enabled()

        ElseIf DatabaseType = 2 Then

            MySQLCmd = New MySqlCommand("SELECT Stock_F.Number, Stock_F.PayTime, Stock_F.Date, Stock_M.Name, Stock_M.Qty, Stock_M.UPrice, Stock_M.Total, Stock_M.Note, Stock_F.Customer FROM Stock_F INNER JOIN Stock_M ON Stock_F.Number = Stock_M.Number" & SWhere & " Order By Stock_F.Date, Stock_F.Number", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader

            DT.Load(MyDR)

            DG.DataSource = DT

            MyDR.Close()
            S_Enabled()

        End If
        ' Columns are addressed by their position in the SELECT. Column 0, Stock_F.Number, is
        ' hidden but is still read by the row handlers, and Name (3) fills the remaining width.
        DG.Columns(1).HeaderText = "Invoice No"
        DG.Columns(2).HeaderText = "Invoice Date"
        DG.Columns(3).HeaderText = "Product Name"
        DG.Columns(4).HeaderText = "Qty"
        DG.Columns(5).HeaderText = "Unit Price"
        DG.Columns(6).HeaderText = "Total Amount"
        DG.Columns(7).HeaderText = "UserName"
        DG.Columns(8).HeaderText = "Customer Name"
        DG.Columns(0).Visible = False
        DG.Columns(1).Width = 70
        DG.Columns(2).Width = 90
        DG.Columns(7).Width = 200
        DG.Columns(4).Width = 60
        DG.Columns(5).Width = 70
        DG.Columns(6).Width = 80
        DG.Columns(8).Width = 150
        DG.Columns(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        ' The totals are reset first, so an empty result shows zeros. The sum query runs only when
        ' rows exist.
        TQty.Text = "Qty Lines : 0"
        Qty.Text = "Qty : 0"
        Total.Text = "Total : 0"

        If DG.RowCount > 0 Then
            TQty.Text = "Qty Lines : " & DG.Rows.Count
            ' With Users_Digits = 2, a sum of 12.3456 is shown as 12.35.
            Dim STR As String = "Select Sum(Stock_M.Qty) AS SQty, Sum(Stock_M.Total) AS STotal From Stock_F INNER JOIN Stock_M ON Stock_F.Number = Stock_M.Number" & SWhere
            If DatabaseType = 0 Then

                GSQLCmd.CommandText = STR
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()

                Qty.Text = "Qty : " & Math.Round(GDR("SQty"), Users_Digits)
                Total.Text = "Total : " & Math.Round(GDR("STotal"), Users_Digits)

                GDR.Close()
            ElseIf DatabaseType = 1 Then
                AccessCmd.CommandText = STR
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()

                Qty.Text = "Qty : " & Math.Round(AccessDR("SQty"), Users_Digits)
                Total.Text = "Total : " & Math.Round(AccessDR("STotal"), Users_Digits)

                AccessDR.Close()
            ElseIf DatabaseType = 2 Then
                MySQLCmd.CommandText = STR
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()

                Qty.Text = "Qty : " & Math.Round(MyDR("SQty"), Users_Digits)
                Total.Text = "Total : " & Math.Round(MyDR("STotal"), Users_Digits)

                MyDR.Close()
            End If
        End If

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Sets the whole grid's colours on every formatting event: violet rows, with alternate
        ' rows white.
        DG.DefaultCellStyle.BackColor = Color.Violet
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub FrmIAE4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape closes the form and F5 reloads with the current filters.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Is_SP is False only while Get_Dates runs. It is True before the first Flex_Ref, so that load
    ''' has no Number = 0 restriction.
    ''' </summary>
    Private Sub FrmIAE4_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Auto_Size()
        Is_SP = True
        Call Flex_Ref()
    End Sub

    Private Sub FrmIAA4_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' The printout gets a header with the date range and a footer copied from the three total
        ' labels.
        Header = "Products Cancel Table - From " & FDate.Value & " To " & TDate.Value
        Footer = TQty.Text & "    " & Qty.Text & "    " & Total.Text
        Call ClassPrinterE.Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        ' Resets FDate and TDate through Get_Dates, then reloads.
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Call Flex_Ref()
    End Sub

    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub

    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown, TDate.KeyDown, FDate.KeyDown
        ' Shared by SName, FDate and TDate, so Enter in any of them reloads the list.
        If e.KeyCode = Keys.Enter Then Call Flex_Ref()
    End Sub

    Private Sub DG_MouseDoubleClick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DG.MouseDoubleClick
        On Error Resume Next
        ' Does nothing without rows or when ELVIZA22 is False. Or evaluates both sides.
        If DG.RowCount = 0 Or ELVIZA22 = False Then Exit Sub
        DG.Focus()

        New_Edit(18) = ELVIZA22

        ' Reset here so that only a save made in the opened form can trigger the refresh at the
        ' end.
        Is_Save(18) = False
        tNoInv = "POS Cash"

        ' The record number comes from hidden column 0. Val gives 0 for text that is not numeric.
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & T_NumRec, "Stock_F", DS)

        ' CodeInv 8, 9 and 10 open FrmSNE1, FrmSNE2 and FrmSNE3. Any other value opens nothing.
        ' When Users_Check(10) is True, Show returns at once, so the Is_Save(18) test below runs
        ' before that form closes. ShowDialog waits.
        If DS.Tables("Stock_F").Rows(0).Item("CodeInv").ToString = 8 Then
            Dim POSForm As New FrmSNE1
            If Users_Check(10) = True Then
                POSForm.Show(Me)
            Else
                POSForm.ShowDialog(Me)
            End If
        ElseIf DS.Tables("Stock_F").Rows(0).Item("CodeInv").ToString = 9 Then
            Dim POSForm As New FrmSNE2
            If Users_Check(10) = True Then
                POSForm.Show(Me)
            Else
                POSForm.ShowDialog(Me)
            End If
        ElseIf DS.Tables("Stock_F").Rows(0).Item("CodeInv").ToString = 10 Then
            Dim POSForm As New FrmSNE3
            If Users_Check(10) = True Then
                POSForm.Show(Me)
            Else
                POSForm.ShowDialog(Me)
            End If
        End If
        ' Empties DS so this record's rows are not kept for the next open.
        DS.Clear()
        If Is_Save(18) Then Call Flex_Ref()
    End Sub

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        ' Works like the double-click. And evaluates every operand.
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 And ELVIZA22 = True Then

            Is_Save(18) = False
            tNoInv = "POS Cash"
            ' Stops the grid from handling Enter and moving down a row, so CurrentRow is still the
            ' row the user chose.
            e.SuppressKeyPress = True

            New_Edit(18) = ELVIZA22

            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & T_NumRec, "Stock_F", DS)

            If DS.Tables("Stock_F").Rows(0).Item("CodeInv").ToString = 8 Then
                Dim POSForm As New FrmSNE1
                If Users_Check(10) = True Then
                    POSForm.Show(Me)
                Else
                    POSForm.ShowDialog(Me)
                End If
            ElseIf DS.Tables("Stock_F").Rows(0).Item("CodeInv").ToString = 9 Then
                Dim POSForm As New FrmSNE2
                If Users_Check(10) = True Then
                    POSForm.Show(Me)
                Else
                    POSForm.ShowDialog(Me)
                End If
            ElseIf DS.Tables("Stock_F").Rows(0).Item("CodeInv").ToString = 10 Then
                Dim POSForm As New FrmSNE3
                If Users_Check(10) = True Then
                    POSForm.Show(Me)
                Else
                    POSForm.ShowDialog(Me)
                End If
            End If
            DS.Clear()
            ' Reloads only when the opened form set Is_Save(18).
            If Is_Save(18) Then Call Flex_Ref()
        End If
    End Sub
End Class
