' Shows a product statement as a grid over a temporary Jet table, with labels under the grid for
' quantities in and sold, input and sales values, profit and profit ratio. On load the form copies
' global selection values into its captions, builds the column lists in Get_Fields, takes its
' table name from TTi and calls Flex_Ref. Flex_Ref fills the grid and then runs two aggregate
' queries, one for ordinary rows grouped by Type and one for 'Correction Items' rows, to compute
' the totals. The filter and column dialogs change TSFilter or the column lists and then call
' Flex_Ref again. Closing the form drops the temporary table.
Imports System.Drawing.Printing
Imports System.Data.OleDb
Public Class FrmINE24
    ''' <summary>
    ''' DataSet1 holds the grid rows, DataSet2 the per-Type sums and DataSet3 the correction-row
    ''' sums; each is cleared before it is reused so a Fill does not append to old rows.
    ''' </summary>
    Dim DataSet1 As New DataSet
    Dim DataSet2 As New DataSet
    Dim DataSet3 As New DataSet
    ''' <summary>
    ''' Set from TTi on load; names the temporary table that is queried, copied into the report and
    ''' dropped on close.
    ''' </summary>
    Dim TableName As String = ""
    ''' <summary>
    ''' NumCode keeps the T_NumRec value seen at load, because the filter and column handlers
    ''' overwrite T_NumRec with 129 and P04 must restore it.
    ''' </summary>
    Dim i, Xi, NumCode As Integer
    Dim Width_List, Field_List As New ListBox
    ''' <summary>
    ''' SQL fragment pasted straight after "Where [Number] &gt; 0" in every query, so it must begin
    ''' with its own space and connector; empty means no extra filter.
    ''' </summary>
    Dim TSFilter As String
    ''' <summary>
    ''' Passed to Read_Records and then spliced into Flex_Ref's SELECT between [Number] and
    ''' [NumInv], so it must read as a comma-separated column list.
    ''' </summary>
    Private STable As String
    Dim LastCol, LastRow As Integer
    Dim Caption1_List, Caption2_List As New ListBox
    Dim DataRc As New OleDbDataAdapter
    ''' <summary>
    ''' Suffix 1 holds figures from the first Type group and suffix 2 from the second; Qn is
    ''' quantity in, Qt quantity sold, Sn input value and St sales value.
    ''' </summary>
    Dim Qn1, Qn2, Qt1, Qt2 As Double
    Dim Sn1, Sn2, St1, St2 As Double
    Dim SR1, SR2 As Double
    ''' <summary>
    ''' Rebuilds four parallel lists, so index k in each describes grid column k; the order must
    ''' match Flex_Ref's SELECT: Number first, then the record-129 fields, then NumInv and CodeInv
    ''' last, which Open_Form reads by position.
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
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 129)
        Field_List.Items.Add("NumInv")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")
        Field_List.Items.Add("CodeInv")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")

        ' SolRet gets width 0, like the helper columns, when the user lacks permission 0, matching
        ' the hidden profit labels in S_Enabled.
        For i = 0 To Field_List.Items.Count - 1
            Select Case Field_List.Items.Item(i)
                Case "SolRet"
                    If Users_CheckL(0) = False Then
                        Width_List.Items.Item(i) = 0
                    End If
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the column lists, then fits the form inside the main window with a 20-pixel margin.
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
    ''' Xi first holds the old group box width and then the change. For example, a box going from
    ''' 800 to 900 gives Xi = 100, so the grid, SubTotal and AMoney's position all move by 100.
    ''' </summary>
    Private Sub FrmINE24_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width

        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi
        AMoney.Left = AMoney.Left + Xi
        SubTotal.Width = SubTotal.Width + Xi
        ' The grid takes whatever height is left after the toolbar, group box, totals strip and a
        ' 62-pixel margin.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' The six total labels share the strip equally, each one sixth of its width.
        TQtyIn.Width = SubTotal.Width / 6
        TQtyOut.Width = SubTotal.Width / 6
        SumIn.Width = SubTotal.Width / 6
        SumOut.Width = SubTotal.Width / 6
        SumRet.Width = SubTotal.Width / 6
        NH.Width = SubTotal.Width / 6

    End Sub
    ''' <summary>
    ''' With rows present, print, export and report are enabled by permission; with none they are
    ''' all off.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        If DG.RowCount > 0 Then
            P04.Enabled = Users_CheckL(12)
            P06.Enabled = Users_CheckL(162)
            P09.Enabled = Users_CheckL(162)
            P12.Enabled = Users_CheckL(162)
        Else
            P04.Enabled = False
            P12.Enabled = False
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
        End If
        ' Set after the If, so it overrides the False given to P08 above; the column dialog and
        ' profit labels depend only on permission 0.
        P08.Enabled = Users_CheckL(0)
        NH.Visible = Users_CheckL(0)
        SumRet.Visible = Users_CheckL(0)

    End Sub
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        ' Clearing first makes Fill replace the rows instead of appending them.
        DataSet1.Clear()
        TempCon.Open()
        ' The grid is detached before the refill and rebound after it.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        ' Column order here must match Field_List from Get_Fields.
        DataRc = New OleDbDataAdapter("SELECT [Number], " & STable & ", [NumInv], [CodeInv] FROM [" & TableName & "] Where [Number] > 0" & TSFilter & " Order By [Number]", TempCon)
        DataRc.Fill(DataSet1, TableName)
        DG.DataSource = DataSet1
        DG.DataMember = TableName
        S_Enabled()
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        ' Labels are reset first so an empty result shows zeros, not the totals from the last
        ' refresh.
        TQtyIn.Text = "Total In : 0"
        SumIn.Text = "Input Value : 0"
        TQtyOut.Text = "Total Sales : 0"
        SumOut.Text = "Sales Value : 0"
        SumRet.Text = "Profit Value : 0"
        NH.Text = "Profit Ratio : 0"
        If DG.RowCount > 0 Then
            ' Permission 33 decides whether Total and SolRet are multiplied or divided by SolM
            ' when the values are converted.
            If Users_Check(33) = True Then
                ' Ordinary rows only: TotalIn sums rows with no quantity out, TotalOut rows with
                ' no quantity in, one result row per Type.
                DataRc = New OleDbDataAdapter("Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([SolRet] * [SolM]) AS SumRet, Sum(IIf ([QtyOut] = 0, [Total] * [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0, [Total] * [SolM], 0)) AS TotalOut, [Type] From [" & TableName & "] Where [Number] > 0" & TSFilter & " And [NoInv] <> 'Correction Items' Group By [Type]", TempCon)
            Else
                DataRc = New OleDbDataAdapter("Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([SolRet] / [SolM]) AS SumRet, Sum(IIf ([QtyOut] = 0, [Total] / [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0, [Total] / [SolM], 0)) AS TotalOut, [Type] From [" & TableName & "] Where [Number] > 0" & TSFilter & " And [NoInv] <> 'Correction Items' Group By [Type]", TempCon)
            End If
            DataRc.Fill(DataSet2, TableName)
            If Users_Check(33) = True Then
                ' Correction rows are split by direction. A row with QtyOut 5 and QtyIn 0 adds 5
                ' to SQtyOut2 and its Total to TotalIn1 and TotalOut2, while rows where QtyIn
                ' exceeds QtyOut feed SQtyIn2 and SQtyOut1.
                DataRc = New OleDbDataAdapter("Select Sum(IIf ([QtyOut] > [QtyIn], [QtyIn], 0)) AS SQtyIn1, Sum(IIf ([QtyOut] > [QtyIn], 0, [QtyIn])) AS SQtyIn2, Sum(IIf ([QtyOut] < [QtyIn], [QtyOut], 0)) AS SQtyOut1, Sum(IIf ([QtyOut] < [QtyIn], 0, [QtyOut])) AS SQtyOut2, Sum(IIf ([QtyOut] > [QtyIn], [Total] * [SolM], 0)) AS TotalIn1, Sum(IIf ([QtyOut] > [QtyIn], 0, [Total] * [SolM])) AS TotalIn2, Sum(IIf ([QtyOut] < [QtyIn], [Total] * [SolM], 0)) AS TotalOut1, Sum(IIf ([QtyOut] < [QtyIn], 0, [Total] * [SolM])) AS TotalOut2 From [" & TableName & "] Where [Number] > 0" & TSFilter & " And [NoInv] = 'Correction Items'", TempCon)
            Else
                DataRc = New OleDbDataAdapter("Select Sum(IIf ([QtyOut] > [QtyIn], [QtyIn], 0)) AS SQtyIn1, Sum(IIf ([QtyOut] > [QtyIn], 0, [QtyIn])) AS SQtyIn2, Sum(IIf ([QtyOut] < [QtyIn], [QtyOut], 0)) AS SQtyOut1, Sum(IIf ([QtyOut] < [QtyIn], 0, [QtyOut])) AS SQtyOut2, Sum(IIf ([QtyOut] > [QtyIn], [Total] / [SolM], 0)) AS TotalIn1, Sum(IIf ([QtyOut] > [QtyIn], 0, [Total] / [SolM])) AS TotalIn2, Sum(IIf ([QtyOut] < [QtyIn], [Total] / [SolM], 0)) AS TotalOut1, Sum(IIf ([QtyOut] < [QtyIn], 0, [Total] / [SolM])) AS TotalOut2 From [" & TableName & "] Where [Number] > 0" & TSFilter & " And [NoInv] = 'Correction Items'", TempCon)
            End If
            DataRc.Fill(DataSet3, TableName)
            Qn1 = 0
            Qn2 = 0
            Qt1 = 0
            Qt2 = 0

            Sn1 = 0
            Sn2 = 0
            St1 = 0
            St2 = 0
            SR1 = 0
            SR2 = 0

            ' Only the first two Type groups are read: row 0 feeds the 1 totals and row 1 the 2
            ' totals, and any further groups are ignored.
            If DataSet2.Tables(TableName).Rows.Count > 0 Then
                Qn1 = Math.Round(Val(DataSet2.Tables(TableName).Rows(0).Item("SQtyIn").ToString), Users_Digits)
                Qt1 = Math.Round(Val(DataSet2.Tables(TableName).Rows(0).Item("SQtyOut").ToString), Users_Digits)
                Sn1 = Math.Round(Val(DataSet2.Tables(TableName).Rows(0).Item("TotalIn").ToString), Users_Digits)
                St1 = Math.Round(Val(DataSet2.Tables(TableName).Rows(0).Item("TotalOut").ToString), Users_Digits)
                SR1 = Math.Round(Val(DataSet2.Tables(TableName).Rows(0).Item("SumRet").ToString), Users_Digits)
            End If
            If DataSet2.Tables(TableName).Rows.Count > 1 Then
                Qn2 = Math.Round(Val(DataSet2.Tables(TableName).Rows(1).Item("SQtyIn").ToString), Users_Digits)
                Qt2 = Math.Round(Val(DataSet2.Tables(TableName).Rows(1).Item("SQtyOut").ToString), Users_Digits)
                Sn2 = Math.Round(Val(DataSet2.Tables(TableName).Rows(1).Item("TotalIn").ToString), Users_Digits)
                St2 = Math.Round(Val(DataSet2.Tables(TableName).Rows(1).Item("TotalOut").ToString), Users_Digits)
                SR2 = Math.Round(Val(DataSet2.Tables(TableName).Rows(1).Item("SumRet").ToString), Users_Digits)
            End If
            ' Correction sums are added on top of both sets, each result rounded again to
            ' Users_Digits.
            If DataSet3.Tables(TableName).Rows.Count > 0 Then
                Qn1 = Math.Round(Qn1 + Val(DataSet3.Tables(TableName).Rows(0).Item("SQtyIn1").ToString), Users_Digits)
                Qt1 = Math.Round(Qt1 + Val(DataSet3.Tables(TableName).Rows(0).Item("SQtyOut1").ToString), Users_Digits)
                Sn1 = Math.Round(Sn1 + Val(DataSet3.Tables(TableName).Rows(0).Item("TotalIn1").ToString), Users_Digits)
                St1 = Math.Round(St1 + Val(DataSet3.Tables(TableName).Rows(0).Item("TotalOut1").ToString), Users_Digits)

                Qn2 = Math.Round(Qn2 + Val(DataSet3.Tables(TableName).Rows(0).Item("SQtyIn2").ToString), Users_Digits)
                Qt2 = Math.Round(Qt2 + Val(DataSet3.Tables(TableName).Rows(0).Item("SQtyOut2").ToString), Users_Digits)
                Sn2 = Math.Round(Sn2 + Val(DataSet3.Tables(TableName).Rows(0).Item("TotalIn2").ToString), Users_Digits)
                St2 = Math.Round(St2 + Val(DataSet3.Tables(TableName).Rows(0).Item("TotalOut2").ToString), Users_Digits)

            End If
            ' The second figure shows only when set 2 has quantities: Qn1 = 10 with Qn2 = 0 gives
            ' "Total In : 10", and Qn2 = 3 gives "10/3".
            If Qn2 = 0 And Qt2 = 0 Then
                TQtyIn.Text = "Total In : " & Qn1
                TQtyOut.Text = "Total Sales : " & Qt1
            Else
                TQtyIn.Text = "Total In : " & Qn1 & "/" & Qn2
                TQtyOut.Text = "Total Sales : " & Qt1 & "/" & Qt2
            End If
            SumIn.Text = "Input Value : " & Format(Math.Round(Sn1 + Sn2, Users_Digits), "0.00")
            SumOut.Text = "Sales Value : " & Format(Math.Round(St1 + St2, Users_Digits), "0.00")
            SumRet.Text = "Profit Value : " & Format(Math.Round(SR1 + SR2, Users_Digits), "0.00")
            ' Ratio is profit × 100 / sales, so 25 profit on 200 sales gives 12.5 %. With zero
            ' sales the label keeps its reset value of 0.
            If (St1 + St2) <> 0 Then
                NH.Text = "Profit Ratio : " & Math.Round(((SR1 + SR2) * 100) / (St1 + St2), Users_Digits) & " %"
            End If
            ' Cleared so the next refresh's Fill starts from empty tables.
            DataSet2.Clear()
            DataSet3.Clear()
        End If
        TempCon.Close()
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Escape closes the form and F5 runs the same refresh as P07.
    ''' </summary>
    Private Sub FrmINE24_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Global values are appended to the designer captions, which act as prefixes.
    ''' </summary>
    Private Sub FrmINE24_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        NameI.Text = NameI.Text & tGroup & " - " & tCode & " - " & tName
        SMoney.Text = SMoney.Text & tCodeR
        AMoney.Text = AMoney.Text & tMoney
        SName.Text = SName.Text & tColor
        ' TSFilter must be empty before the first query.
        TSFilter = ""
        Auto_Size()
        TableName = TTi
        ' Captured before any handler overwrites T_NumRec.
        NumCode = T_NumRec
        Flex_Ref()
        Me.Text = "Product Statement - From " & F_Date & " To " & T_Date
    End Sub

    ''' <summary>
    ''' Reopens dbTemp on Temp.mdb to drop this form's table, so the table lasts only as long as the
    ''' form. Without On Error, a failure here raises an error.
    ''' </summary>
    Private Sub FrmINE24_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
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
        ' 129 tells the dialog which field set to use, the same one Get_Fields reads.
        T_NumRec = 129
        FrmFilterE.ShowDialog(Me)
        ' PassGo means the dialog was accepted; its SFilter then drives the grid, the totals and
        ' P12.
        If PassGo = True Then
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next

        Dim FrmBN As New FrmBNE1
        ' The other form reads the global slots set here, including T_NumRec restored from NumCode
        ' and a search query for Stock_A.
        New_Edit(3) = P04.Enabled
        Is_Save(3) = False
        T_NumRec = NumCode
        GSearch(1) = "SELECT Number FROM Stock_A Order By Code"

        ' Permission 10 chooses a modeless form over a modal one; Open_Form follows the same rule.
        If Users_Check(10) Then
            FrmBN.Show(Me)
        Else
            FrmBN.ShowDialog(Me)
        End If

    End Sub

    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Header and footer come from the labels, so the printout carries the totals as last
        ' shown.
        Header = "Statement For " & NameI.Text & " - From " & F_Date & " To " & T_Date
        Footer = TQtyIn.Text & "    " & SumIn.Text & "    " & TQtyOut.Text & "    " & SumOut.Text & "    " & SumRet.Text & "    " & NH.Text
        ClassPrinterE.Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Flex_Ref()
    End Sub

    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 129
        FrmFixedE.ShowDialog(Me)
        If PassGo = True Then
            ' The column lists are rebuilt before requerying because the SELECT depends on them.
            Get_Fields()
            Flex_Ref()
        End If
    End Sub

    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub

    Private Sub P12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P12.Click
        On Error Resume Next

        ' Builds the report in Report.mdb: it empties Save and FrmIN24, writes one Save row of
        ' captions and totals, and copies the filtered temp rows into FrmIN24.
        Dim RS As New ADODB.Recordset
        If dbTemp.State = ADODB.ObjectStateEnum.adStateOpen Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb")
        dbTemp.Execute("Delete * From [Save]")
        dbTemp.Execute("Delete * From FrmIN24")
        ' The header row is written only when Open_Rec returns 0.
        If Open_Rec(dbTemp, RS, "Select * From [Save]") = 0 Then
            RS.AddNew()
            RS.Fields("FDate").Value = F_Date
            RS.Fields("TDate").Value = T_Date
            RS.Fields("SMoney").Value = SMoney.Text
            RS.Fields("AMoney").Value = AMoney.Text
            RS.Fields("SName").Value = NameI.Text
            RS.Fields("Text01").Value = TQtyIn.Text
            RS.Fields("Text02").Value = TQtyOut.Text
            RS.Fields("Text03").Value = SumIn.Text
            RS.Fields("Text04").Value = SumOut.Text
            RS.Fields("Text05").Value = SumRet.Text
            RS.Fields("Text06").Value = NH.Text
            RS.Update()
        End If
        RS.Close()
        dbTemp.Close()

        ' dbTemp is reopened on Temp.mdb, and INSERT … IN writes across into Report.mdb; SELECT *
        ' needs FrmIN24 to have matching columns.
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")
        dbTemp.Execute("INSERT INTO FrmIN24 IN '" & Application.StartupPath & "\Report\Report.mdb' SELECT * FROM [" & TableName & "] Where [Number] > 0" & TSFilter & " Order By [Number]")
        dbTemp.Close()
        '
        ReportCon.Open()
        ' Both report tables are loaded into DataReportSet for report 166, which is cleared
        ' afterwards so the next report starts empty.
        DataReportAdapter = New OleDbDataAdapter("SELECT * FROM [FrmIN24]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "FrmIN24")
        DataReportAdapter = New OleDbDataAdapter("SELECT * FROM [Save]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "Save")
        ReportCon.Close()
        ClassReportE.Print_Crystal(DataReportSet, 166, False)
        DataReportSet.Clear()

    End Sub

    ''' <summary>
    ''' Reads the last grid column into tNumInv and the next-to-last into T_NumRec, relying on the
    ''' column order from Get_Fields. A value of 8, 9 or 10 picks the form to open, and any other
    ''' value opens nothing.
    ''' </summary>
    Private Sub Open_Form()
        On Error Resume Next
        tNumInv = DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value
        T_NumRec = DG.Item(DG.ColumnCount - 2, DG.CurrentRow.Index).Value
        New_Edit(18) = Users_CheckL(102)
        Select Case tNumInv
            Case 8
                Dim FrmSN As New FrmSNE1
                If Users_Check(10) Then
                    FrmSN.Show(Me)
                Else
                    FrmSN.ShowDialog(Me)
                End If
            Case 9
                Dim FrmSN As New FrmSNE2
                If Users_Check(10) Then
                    FrmSN.Show(Me)
                Else
                    FrmSN.ShowDialog(Me)
                End If
            Case 10
                Dim FrmSN As New FrmSNE3
                If Users_Check(10) Then
                    FrmSN.Show(Me)
                Else
                    FrmSN.ShowDialog(Me)
                End If
        End Select
    End Sub

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        ' SuppressKeyPress stops Enter from moving to the next row before the current row is read.
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            e.SuppressKeyPress = True
            Open_Form()
        End If
    End Sub

    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then
            Open_Form()
        End If
    End Sub

    ''' <summary>
    ''' Sets the grid-wide alternating row colours on every formatting event; the values are the
    ''' same each time.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White

    End Sub
End Class
