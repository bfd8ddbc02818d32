' Shows a filtered statement of a temporary Access table in a grid, with quantity, value and
' profit totals in labels beneath it. On load the form takes the table name from TTi, builds the
' column lists in Get_Fields and fills the grid in Flex_Ref. The filter, fixed-column and refresh
' actions rerun Flex_Ref, which reads the shared TableName and TSFilter. Printing, Excel export
' and the Crystal report reuse the grid or the same filtered rows. Closing the form drops the
' temporary table from Temp.mdb.
Imports System.Data.OleDb

Public Class FrmINE25
    Dim i As Integer, Xi As Integer
    Dim DataSet1 As New DataSet
    Dim DataSet2 As New DataSet
    ''' <summary>
    ''' TSFilter is appended right after "[Number] &gt; 0" in every query, so it must be empty or
    ''' start with a conjunction. STable is spliced verbatim between [Number] and [NumInv], so it
    ''' must be a comma-separated column list.
    ''' </summary>
    Dim TableName As String = "", TSFilter As String, STable As String
    ''' <summary>
    ''' These four lists are kept parallel: index i in each describes the same grid column, so items
    ''' must always be added to all four together.
    ''' </summary>
    Dim Width_List As New ListBox, Field_List As New ListBox
    Dim Caption1_List As New ListBox, Caption2_List As New ListBox
    Dim LastCol As Integer, LastRow As Integer
    ''' <summary>
    ''' DataRc is reused for the grid query and then for the totals query.
    ''' </summary>
    Dim DataRc As New OleDbDataAdapter, Qn As Double
    Dim Qt As Double, SR As Double
    Dim Sn As Double, St As Double

    ''' <summary>
    ''' Column order is Number, then the fields Read_Records adds for record 130, then NumInv and
    ''' CodeInv. This matches the SELECT in Flex_Ref, and Open_Form relies on the last two
    ''' positions.
    ''' </summary>
    Private Sub Get_Fields() 'Fields List
        On Error Resume Next

        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        Field_List.Items.Add("Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 130)

        Field_List.Items.Add("NumInv")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")

        Field_List.Items.Add("CodeInv")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")

        ' The SolRet column gets width 0 without permission 0, the same permission that hides the
        ' profit labels in S_Enabled.
        For i = 0 To Field_List.Items.Count - 1
            Select Case Field_List.Items(i) 'Titles
                Case "SolRet"
                    If Users_CheckL(0) = False Then Width_List.Items(i) = 0

            End Select
        Next

    End Sub
    ''' <summary>
    ''' Get_Fields must run before the first Flex_Ref, because Flex_Size_Caption reads the lists it
    ''' fills. The form is then placed inside FrmMain with a 20-pixel margin.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Get_Fields()
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub
    ''' <summary>
    ''' The group box's width change is added to the grid and subtotal panel so their offsets stay
    ''' fixed. For example, a group box going from 500 to 760 gives Xi = 260, and the grid widens by
    ''' 260.
    ''' </summary>
    Private Sub FrmINE25_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi
        SubTotal.Width = SubTotal.Width + Xi
        ' The grid takes the height left after the toolbar, group box, subtotal panel and a
        ' 62-pixel margin.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62

        ' The six total labels each take one sixth of the subtotal panel.
        TQtyIn.Width = SubTotal.Width / 6
        TQtyOut.Width = SubTotal.Width / 6
        SumIn.Width = SubTotal.Width / 6
        SumOut.Width = SubTotal.Width / 6
        SumRet.Width = SubTotal.Width / 6
        NH.Width = SubTotal.Width / 6
    End Sub
    ''' <summary>
    ''' Print, export and report need rows and permission 162. P08 and the profit labels depend only
    ''' on permission 0, which overrides the False set in the empty branch.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        If DG.RowCount > 0 Then
            P06.Enabled = Users_CheckL(162)
            P09.Enabled = Users_CheckL(162)
            P12.Enabled = Users_CheckL(162)
        Else
            P12.Enabled = False
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
        End If
        P08.Enabled = Users_CheckL(0)
        NH.Visible = Users_CheckL(0)
        SumRet.Visible = Users_CheckL(0)
    End Sub
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        ' Fill appends rows, so the old rows are cleared first.
        DataSet1.Clear()
        TempCon.Open()
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        ' The column order here must match Get_Fields, or captions, widths and Open_Form's
        ' positional reads go to the wrong columns.
        DataRc = New OleDbDataAdapter("SELECT [Number], " & STable & ", [NumInv], [CodeInv] FROM [" & TableName & "] Where [Number] > 0" & TSFilter & " Order By [Number]", TempCon)
        ' Under On Error Resume Next, clearing first means the message reports only a failure of
        ' this Fill.
        Err.Clear()
        DataRc.Fill(DataSet1, TableName)
        If Err.Number <> 0 Then MsgBox(Err.Description)
        DG.DataSource = DataSet1
        DG.DataMember = TableName
        S_Enabled()
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)

        ' The labels are reset so that an empty result shows zeros instead of stale totals.
        TQtyIn.Text = "Total In : 0"
        SumIn.Text = "Input Value : 0"
        TQtyOut.Text = "Total Sales : 0"
        SumOut.Text = "Sales Value : 0"
        SumRet.Text = "Profit Value : 0"
        NH.Text = "Profit Ratio : 0"

        If DG.RowCount > 0 Then
            ' Permission 33 chooses multiplying or dividing values by SolM. For example, Total 100
            ' with SolM 2 gives 200 or 50. Rows with QtyOut = 0 count as input value, and rows
            ' with QtyIn = 0 count as sales value. 'Correction Items' rows are excluded from every
            ' total.
            If Users_Check(33) = True Then
                DataRc = New OleDbDataAdapter("Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([SolRet] * [SolM]) AS SumRet, Sum(IIf ([QtyOut] = 0, [Total] * [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0, [Total] * [SolM], 0)) AS TotalOut From [" & TableName & "] Where [Number] > 0" & TSFilter & " And [NoInv] <> 'Correction Items'", TempCon)
            Else
                DataRc = New OleDbDataAdapter("Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([SolRet] / [SolM]) AS SumRet, Sum(IIf ([QtyOut] = 0, [Total] / [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0, [Total] / [SolM], 0)) AS TotalOut From [" & TableName & "] Where [Number] > 0" & TSFilter & " And [NoInv] <> 'Correction Items'", TempCon)
            End If

            DataRc.Fill(DataSet2, TableName)
            Qn = 0
            Qt = 0
            Sn = 0
            St = 0
            SR = 0
            If DataSet2.Tables(TableName).Rows.Count > 0 Then
                ' Val of an empty string is 0, so a null sum becomes 0 instead of raising an
                ' error.
                Qn = Math.Round(Val(DataSet2.Tables(TableName).Rows(0)("SQtyIn").ToString), Users_Digits)
                Qt = Math.Round(Val(DataSet2.Tables(TableName).Rows(0)("SQtyOut").ToString), Users_Digits)
                Sn = Math.Round(Val(DataSet2.Tables(TableName).Rows(0)("TotalIn").ToString), Users_Digits)
                St = Math.Round(Val(DataSet2.Tables(TableName).Rows(0)("TotalOut").ToString), Users_Digits)
                SR = Math.Round(Val(DataSet2.Tables(TableName).Rows(0)("SumRet").ToString), Users_Digits)
            End If
            TQtyIn.Text = "Total In : " & Qn
            TQtyOut.Text = "Total Sales : " & Qt
            SumIn.Text = "Input Value : " & Format(Math.Round(Sn, Users_Digits), "0.00")
            SumOut.Text = "Sales Value : " & Format(Math.Round(St, Users_Digits), "0.00")
            SumRet.Text = "Profit Value : " & Format(Math.Round(SR, Users_Digits), "0.00")
            ' The ratio is only computed for nonzero sales. For example, SR 25 and St 200 give
            ' "12.5 %".
            If St <> 0 Then NH.Text = "Profit Ratio : " & Math.Round(SR * 100 / St, Users_Digits) & " %"
            ' DataSet2 is cleared so the next totals Fill starts from an empty table.
            DataSet2.Clear()
        End If

        TempCon.Close()
        Me.Cursor = Cursors.Default

    End Sub
    Private Sub FrmINE25_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' The labels get the global group, code and colour values appended. TableName must be set
    ''' before Flex_Ref, and an empty TSFilter shows every row with Number &gt; 0.
    ''' </summary>
    Private Sub FrmINE25_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        NameI.Text &= tGroup
        SMoney.Text &= tCodeR
        SName.Text &= tColor
        TSFilter = ""
        Auto_Size()
        TableName = TTi
        Flex_Ref()
        Me.Text = "Category Statement - From " & F_Date & " To " & T_Date
    End Sub
    ''' <summary>
    ''' The ADODB connection is reopened on Temp.mdb because P12 may have left it pointing at
    ''' Report.mdb.
    ''' </summary>
    Private Sub FrmINE25_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If dbTemp.State = ADODB.ObjectStateEnum.adStateOpen Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")
        dbTemp.Execute("Drop table [" & TableName & "]")
        dbTemp.Close()
        DataSet1.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        ' Record number 130 is the same one Get_Fields reads columns for. The filter dialog
        ' returns through PassGo and SFilter.
        T_NumRec = 130
        FrmFilterE.ShowDialog(Me)
        If PassGo = True Then
            ' The filter is kept in TSFilter so later refreshes and the report use it too.
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub
    Private Sub P06_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Header and Footer are set before printing. The footer repeats the current total labels.
        Header = "Statement For " & NameI.Text & " - From " & F_Date & " To " & T_Date
        Footer = TQtyIn.Text & "    " & SumIn.Text & "    " & TQtyOut.Text & "    " & SumOut.Text & "    " & SumRet.Text & "    " & NH.Text
        Print_DataGridView(DG)
    End Sub
    Private Sub P07_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P07.Click
        Flex_Ref()
    End Sub
    Private Sub P08_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 130
        FrmFixedE.ShowDialog(Me)
        If PassGo = True Then
            ' The field lists are rebuilt before refreshing, because the dialog may have changed
            ' the columns.
            Get_Fields()
            Flex_Ref()
        End If
    End Sub
    Private Sub P09_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P09.Click
        ' The export form is handed this grid directly.
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub
    Private Sub P12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P12.Click
        On Error Resume Next
        Dim AdoRds As New ADODB.Recordset
        If dbTemp.State = ADODB.ObjectStateEnum.adStateOpen Then dbTemp.Close()

        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb")
        ' Both report tables are emptied first; if either delete fails, the method stops before
        ' writing anything.
        dbTemp.Execute("Delete * From [Save]")
        dbTemp.Execute("Delete * From FrmIN24")
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            If dbTemp.State = ADODB.ObjectStateEnum.adStateOpen Then dbTemp.Close()
            Exit Sub
        End If
        ' When Open_Rec returns 0, one Save row is written holding the dates, names and the
        ' current total label texts.
        If Open_Rec(dbTemp, AdoRds, "Select * From [Save]") = 0 Then
            AdoRds.AddNew()
            AdoRds.Fields("FDate").Value = F_Date
            AdoRds.Fields("TDate").Value = T_Date
            AdoRds.Fields("SMoney").Value = SMoney.Text
            AdoRds.Fields("SName").Value = NameI.Text

            AdoRds.Fields("Text01").Value = TQtyIn.Text
            AdoRds.Fields("Text02").Value = TQtyOut.Text
            AdoRds.Fields("Text03").Value = SumIn.Text
            AdoRds.Fields("Text04").Value = SumOut.Text
            AdoRds.Fields("Text05").Value = SumRet.Text
            AdoRds.Fields("Text06").Value = NH.Text
            AdoRds.Update()
        End If
        AdoRds.Close()
        dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")
        ' The IN clause copies the temporary table's rows straight into Report.mdb, using the same
        ' filter and order as the grid.
        dbTemp.Execute("INSERT INTO FrmIN24 IN '" & Application.StartupPath & "\Report\Report.mdb" & "' SELECT * FROM [" & TableName & "] Where [Number] > 0" & TSFilter & " Order By [Number]")
        dbTemp.Close()
        ReportCon.Open()
        DataReportAdapter = New OleDbDataAdapter("SELECT * FROM [FrmIN24]", ReportCon)
        ' Both report tables are loaded into DataReportSet, passed to Print_Crystal with report
        ' 167, and then cleared.
        DataReportAdapter.Fill(DataReportSet, "FrmIN24")

        DataReportAdapter = New OleDbDataAdapter("SELECT * FROM [Save]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "Save")

        ReportCon.Close()

        Print_Crystal(DataReportSet, 167, False)
        DataReportSet.Clear()
    End Sub
    Private Sub Open_Form()
        On Error Resume Next
        ' CodeInv, the last column, goes to tNumInv, and NumInv, the second-to-last column, goes
        ' to T_NumRec.
        tNumInv = DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value
        T_NumRec = DG(DG.ColumnCount - 2, DG.CurrentRow.Index).Value

        New_Edit(18) = Users_CheckL(102)
        ' Codes 8, 9 and 10 each open their own entry form, and other codes open nothing.
        ' Permission 10 chooses a modeless window over a modal one.
        Select Case tNumInv
            Case 8
                Dim SNT As New FrmSNE1

                If Users_Check(10) = True Then
                    SNT.Show(Me)
                Else
                    SNT.ShowDialog(Me)
                End If
            Case 9
                Dim SNT As New FrmSNE2

                If Users_Check(10) = True Then
                    SNT.Show(Me)
                Else
                    SNT.ShowDialog(Me)
                End If
            Case 10
                Dim SNT As New FrmSNE3

                If Users_Check(10) = True Then
                    SNT.Show(Me)
                Else
                    SNT.ShowDialog(Me)
                End If
        End Select
    End Sub
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        ' The key press is suppressed so that Enter opens the row without also moving the grid to
        ' the next row.
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            e.SuppressKeyPress = True
            Open_Form()
        End If
    End Sub
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then Open_Form()
    End Sub
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' These styles are reapplied on every cell-formatting event, giving alternating lavender
        ' and white rows.
        DG.DefaultCellStyle.BackColor = Color.LavenderBlush
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
End Class
