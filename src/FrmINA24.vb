Imports System.Data.OleDb
''' <summary>
''' Form that lists the rows of one temporary table, shows totals of quantities, values and SolRet
''' under the grid, and offers filtering, printing, export, a report and opening a linked form. It
''' owns that table: closing the form drops it from Temp.mdb.
''' </summary>
Public Class FrmINA24
    ''' <summary>
    ''' DataSet1 backs the grid. DataSet2 takes the per-Type totals of rows whose NoInv differs from
    ''' the marker value, and DataSet3 takes the totals of the marked rows. Both are cleared after
    ''' each refresh.
    ''' </summary>
    Dim DataSet1 As New DataSet, DataSet2 As New DataSet, DataSet3 As New DataSet
    Dim TableName As String = ""
    ''' <summary>
    ''' i and Xi are scratch values. NumCode keeps the T_NumRec value seen at load, because P02 and
    ''' P08 overwrite T_NumRec with 29 and P04 must hand the original back.
    ''' </summary>
    Dim i, Xi, NumCode As Integer
    Dim Width_List As New ListBox, Field_List As New ListBox
    ''' <summary>
    ''' TSFilter is spliced straight after "[Number] &gt; 0" in every query, so it is either empty
    ''' or starts with " And". STable is spliced into the SELECT list between Number and NumInv.
    ''' </summary>
    Dim TSFilter, STable As String
    Dim LastCol, LastRow As Integer
    ''' <summary>
    ''' The four lists run in parallel: item n of each describes grid column n.
    ''' </summary>
    Dim Caption1_List As New ListBox, Caption2_List As New ListBox
    ''' <summary>
    ''' In the Double pairs, suffix 1 comes from the first grouped row and suffix 2 from the second.
    ''' Qn and Qt hold QtyIn and QtyOut, Sn and St hold the TotalIn and TotalOut values, and SR
    ''' holds the SolRet sum.
    ''' </summary>
    Dim DataRc As New OleDbDataAdapter, Qn1, Qn2, Qt1, Qt2, SR1, Sn1, Sn2, St1, St2, SR2 As Double
    ''' <summary>
    ''' Builds the column lists in the same order as the SELECT in Flex_Ref: Number, then the
    ''' entries Read_Records adds for list 29, then NumInv and CodeInv. The first and last two get
    ''' width 0, and Open_Form depends on NumInv and CodeInv staying the last two columns.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear() : Width_List.Items.Clear() : Caption1_List.Items.Clear() : Caption2_List.Items.Clear()
        Field_List.Items.Add("Number") : Width_List.Items.Add("0") : Caption1_List.Items.Add("") : Caption2_List.Items.Add("")
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 29)
        Field_List.Items.Add("NumInv") : Width_List.Items.Add("0") : Caption1_List.Items.Add("") : Caption2_List.Items.Add("")
        Field_List.Items.Add("CodeInv") : Width_List.Items.Add("0") : Caption1_List.Items.Add("") : Caption2_List.Items.Add("")
        ' A SolRet column gets width 0, which hides it, unless Users_CheckL(0) holds.
        For i = 0 To Field_List.Items.Count - 1
            Select Case Field_List.Items(i)
                Case "SolRet"
                    If Not Users_CheckL(0) Then Width_List.Items(i) = 0
            End Select
        Next
    End Sub
    Private Sub Auto_Size()
        On Error Resume Next
        ' Setting Width and Height here raises SizeChanged, which lays out the controls.
        Get_Fields() : Me.Top = 20 : Me.Left = 20 : Me.Width = FrmMain.ToolStrip1.Width - 40 : Me.Height = FrmMain.Height - 40
    End Sub
    Private Sub FrmINA24_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        ' Xi becomes the change in GroupBox1 width. For example, a 800 box in a form resized to
        ' 1000 becomes 960, so Xi = 160, the grid widens by 160 and the right-side labels shift by
        ' 160.
        Xi = GroupBox1.Width : GroupBox1.Width = Me.Width - 40 : Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi : NameI.Left = NameI.Left + Xi : SName.Left = SName.Left + Xi
        SMoney.Left = SMoney.Left + Xi
        SubTotal.Width = SubTotal.Width + Xi
        ' The grid takes the height left after the toolbar, group box and totals strip, minus a 62
        ' margin.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' The six total labels share SubTotal equally: a width of 900 gives 150 each.
        TQtyIn.Width = SubTotal.Width / 6 : TQtyOut.Width = SubTotal.Width / 6
        SumIn.Width = SubTotal.Width / 6 : SumOut.Width = SubTotal.Width / 6
        SumRet.Width = SubTotal.Width / 6 : NH.Width = SubTotal.Width / 6
    End Sub
    Private Sub S_Enabled()
        On Error Resume Next
        ' The row-dependent buttons follow permission checks only when the grid has rows. P08 is
        ' set again below whatever the row count, so the False given to it here does not last.
        If DG.RowCount > 0 Then
            P04.Enabled = Users_CheckL(12) : P06.Enabled = Users_CheckL(162) : P09.Enabled = Users_CheckL(162) : P12.Enabled = Users_CheckL(162)
        Else
            P04.Enabled = False : P12.Enabled = False : P06.Enabled = False : P08.Enabled = False : P09.Enabled = False
        End If
        P08.Enabled = Users_CheckL(0) : NH.Visible = Users_CheckL(0) : SumRet.Visible = Users_CheckL(0)
    End Sub
    Private Sub Flex_Ref()
        On Error Resume Next
        ' Refresh order: clear the old rows, unbind the grid, refill, apply captions and widths,
        ' reset the totals labels to 0, then compute totals only when rows exist.
        Me.Cursor = Cursors.WaitCursor : DataSet1.Clear() : TempCon.Open()
        DG.DataBindings.Clear() : DG.DataMember = "" : DG.ClearSelection() : DG.DataSource = Nothing
        DataRc = New OleDbDataAdapter("SELECT [Number], " & STable & ", [NumInv], [CodeInv] FROM [" & TableName & "] Where [Number] > 0" & TSFilter & " Order By [Number]", TempCon)
        ' Filling into DataSet1 after Clear replaces the rows instead of appending them.
        DataRc.Fill(DataSet1, TableName) : DG.DataSource = DataSet1 : DG.DataMember = TableName
        S_Enabled() : Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        TQtyIn.Text = "مجموع الإدخال : 0" : SumIn.Text = "قيمة الإدخال : 0" : TQtyOut.Text = "مجموع المبيعات : 0" : SumOut.Text = "قيمة المبيعات : 0"
        SumRet.Text = "قيمة الربح : 0" : NH.Text = "نسبة الربح : 0"
        If DG.RowCount > 0 Then
            ' Users_Check(33) decides whether Total and SolRet are multiplied or divided by SolM.
            ' A Total of 100 with SolM 4 gives 400 in the first query and 25 in the second.
            If Users_Check(33) Then
                ' Groups by Type, leaving out marked rows. Total counts toward TotalIn only on
                ' rows with QtyOut = 0, and toward TotalOut only on rows with QtyIn = 0.
                DataRc = New OleDbDataAdapter("Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([SolRet] * [SolM]) AS SumRet, Sum(IIf ([QtyOut] = 0, [Total] * [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0, [Total] * [SolM], 0)) AS TotalOut, [Type] From [" & TableName & "] Where [Number] > 0" & TSFilter & " And [NoInv] <> 'تصحيح' Group By [Type]", TempCon)
            Else
                DataRc = New OleDbDataAdapter("Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([SolRet] / [SolM]) AS SumRet, Sum(IIf ([QtyOut] = 0, [Total] / [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0, [Total] / [SolM], 0)) AS TotalOut, [Type] From [" & TableName & "] Where [Number] > 0" & TSFilter & " And [NoInv] <> 'تصحيح' Group By [Type]", TempCon)
            End If
            DataRc.Fill(DataSet2, TableName)
            If Users_Check(33) Then
                ' For marked rows each side is routed by which quantity is larger. A row with
                ' QtyIn 5, QtyOut 2 and Total 70 adds 5 to SQtyIn2, 2 to SQtyOut1, and 70 to
                ' TotalIn2 and TotalOut1. When both quantities are equal, both go to the 2
                ' columns.
                DataRc = New OleDbDataAdapter("Select Sum(IIf ([QtyOut] > [QtyIn], [QtyIn], 0)) AS SQtyIn1, Sum(IIf ([QtyOut] > [QtyIn], 0, [QtyIn])) AS SQtyIn2, Sum(IIf ([QtyOut] < [QtyIn], [QtyOut], 0)) AS SQtyOut1, Sum(IIf ([QtyOut] < [QtyIn], 0, [QtyOut])) AS SQtyOut2, Sum(IIf ([QtyOut] > [QtyIn], [Total] * [SolM], 0)) AS TotalIn1, Sum(IIf ([QtyOut] > [QtyIn], 0, [Total] * [SolM])) AS TotalIn2, Sum(IIf ([QtyOut] < [QtyIn], [Total] * [SolM], 0)) AS TotalOut1, Sum(IIf ([QtyOut] < [QtyIn], 0, [Total] * [SolM])) AS TotalOut2 From [" & TableName & "] Where [Number] > 0" & TSFilter & " And [NoInv] = 'تصحيح'", TempCon)
            Else
                DataRc = New OleDbDataAdapter("Select Sum(IIf ([QtyOut] > [QtyIn], [QtyIn], 0)) AS SQtyIn1, Sum(IIf ([QtyOut] > [QtyIn], 0, [QtyIn])) AS SQtyIn2, Sum(IIf ([QtyOut] < [QtyIn], [QtyOut], 0)) AS SQtyOut1, Sum(IIf ([QtyOut] < [QtyIn], 0, [QtyOut])) AS SQtyOut2, Sum(IIf ([QtyOut] > [QtyIn], [Total] / [SolM], 0)) AS TotalIn1, Sum(IIf ([QtyOut] > [QtyIn], 0, [Total] / [SolM])) AS TotalIn2, Sum(IIf ([QtyOut] < [QtyIn], [Total] / [SolM], 0)) AS TotalOut1, Sum(IIf ([QtyOut] < [QtyIn], 0, [Total] / [SolM])) AS TotalOut2 From [" & TableName & "] Where [Number] > 0" & TSFilter & " And [NoInv] = 'تصحيح'", TempCon)
            End If
            DataRc.Fill(DataSet3, TableName)
            ' The pairs are zeroed so a refresh with fewer groups does not keep stale values.
            Qn1 = 0 : Qn2 = 0 : Qt1 = 0 : Qt2 = 0 : Sn1 = 0 : Sn2 = 0 : St1 = 0 : St2 = 0 : SR1 = 0 : SR2 = 0
            ' Only the first two Type groups are read. An empty SUM becomes an empty string, and
            ' Val turns that into 0.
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
            ' The marked-row sums are added onto the matching pair and rounded again.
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
            ' The second quantity is shown only when present: Qn1 10 and Qn2 3 give "10/3".
            If Qn2 = 0 And Qt2 = 0 Then
                TQtyIn.Text = "مجموع الإدخال : " & Qn1 : TQtyOut.Text = "مجموع المبيعات : " & Qt1
            Else
                TQtyIn.Text = "مجموع الإدخال : " & Qn1 & "/" & Qn2 : TQtyOut.Text = "مجموع المبيعات : " & Qt1 & "/" & Qt2
            End If
            SumIn.Text = "قيمة الإدخال : " & Math.Round(Sn1 + Sn2, Users_Digits) : SumOut.Text = "قيمة المبيعات : " & Math.Round(St1 + St2, Users_Digits)
            SumRet.Text = "قيمة الربح : " & Math.Round(SR1 + SR2, Users_Digits)
            ' The percentage is SolRet over the out value: 50 against 200 gives 25 %. With a zero
            ' out value the label keeps the 0 set earlier.
            If St1 + St2 <> 0 Then NH.Text = "نسبة الربح : " & Math.Round(((SR1 + SR2) * 100) / (St1 + St2), Users_Digits) & " %"
            ' Clearing is needed because the next Fill into the same table names would otherwise
            ' add rows to the old ones.
            DataSet2.Clear() : DataSet3.Clear()
        End If : TempCon.Close() : Me.Cursor = Cursors.Default
    End Sub
    Private Sub FrmINA24_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Appends the selection globals to the labels' design text. Auto_Size runs before Flex_Ref so
    ''' the column lists exist when captions are applied.
    ''' </summary>
    Private Sub FrmINA24_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        NameI.Text = NameI.Text & tGroup & " - " & tCode & " - " & tName : SMoney.Text = SMoney.Text & tCodeR : AMoney.Text = AMoney.Text & tMoney
        SName.Text = SName.Text & tColor : TSFilter = ""
        Auto_Size() : TableName = TTi : NumCode = T_NumRec : Flex_Ref()
        Me.Text = "حركة مادة محددة - خلال الفترة من " & F_Date & " ولغاية " & T_Date
    End Sub
    ''' <summary>
    ''' Drops the form's temporary table through a fresh connection to Temp.mdb, closing any open
    ''' one first.
    ''' </summary>
    Private Sub FrmINA24_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If dbTemp.State = ADODB.ObjectStateEnum.adStateOpen Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")
        dbTemp.Execute("Drop table [" & TableName & "]") : dbTemp.Close()
        DataSet1.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    Private Sub P02_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P02.Click
        ' The filter dialog is told list 29. In a single-line If both statements after Then are
        ' conditional, so the grid refreshes only when PassGo is set.
        T_NumRec = 29 : FrmFilterA.ShowDialog(Me)
        If PassGo Then TSFilter = SFilter : Flex_Ref()
    End Sub
    Private Sub P04_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        ' Restores T_NumRec from NumCode and passes P04's permission state on through New_Edit(3).
        Dim Frm As New FrmBNA1 : New_Edit(3) = P04.Enabled : Is_Save(3) = False : T_NumRec = NumCode
        GSearch(1) = "SELECT Number FROM Stock_A Order By Code"
        ' Users_Check(10) chooses a modeless or a modal window; Open_Form uses the same choice.
        If Users_Check(10) Then
            Frm.Show(Me)
        Else
            Frm.ShowDialog(Me)
        End If
    End Sub
    Private Sub P06_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Header and Footer are shared values picked up by the grid printer, so they must be set
        ' before printing.
        Header = "حركة " & NameI.Text & " - خلال الفترة من " & F_Date & " ولغاية " & T_Date
        Footer = TQtyIn.Text & "    " & SumIn.Text & "    " & TQtyOut.Text & "    " & SumOut.Text & "    " & SumRet.Text & "    " & NH.Text
        ClassPrinterA.Print_DataGridView(DG)
    End Sub
    Private Sub P07_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P07.Click
        Flex_Ref()
    End Sub
    Private Sub P08_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P08.Click
        ' Same as the filter path, but rebuilds the column lists first so changed fields show up.
        T_NumRec = 29 : FrmFixedA.ShowDialog(Me)
        If PassGo Then Get_Fields() : Flex_Ref()
    End Sub
    Private Sub P09_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelA.DG = DG : ExpExcelA.ShowDialog(Me)
    End Sub
    Private Sub P12_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P12.Click
        On Error Resume Next
        Dim Rs As New ADODB.Recordset
        If dbTemp.State = ADODB.ObjectStateEnum.adStateOpen Then dbTemp.Close()
        ' Empties both report tables, then writes one Save row holding the dates and label texts,
        ' but only when Open_Rec returns False.
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb") : dbTemp.Execute("Delete * From [Save]")
        dbTemp.Execute("Delete * From FrmIN24") : If Open_Rec(dbTemp, Rs, "Select * From [Save]") = False Then
            Rs.AddNew() : Rs.Fields("FDate").Value = F_Date : Rs.Fields("TDate").Value = T_Date : Rs.Fields("SMoney").Value = SMoney.Text
            Rs.Fields("AMoney").Value = AMoney.Text : Rs.Fields("SName").Value = NameI.Text : Rs.Fields("Text01").Value = TQtyIn.Text
            Rs.Fields("Text02").Value = TQtyOut.Text : Rs.Fields("Text03").Value = SumIn.Text : Rs.Fields("Text04").Value = SumOut.Text
            Rs.Fields("Text05").Value = SumRet.Text : Rs.Fields("Text06").Value = NH.Text & "ِ" : Rs.Update()
        End If : Rs.Close() : dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")
        ' Copies rows with the same filter and order as the grid into Report.mdb, so the report
        ' matches the screen.
        dbTemp.Execute("INSERT INTO FrmIN24 IN '" & Application.StartupPath & "\Report\Report.mdb' SELECT * FROM [" & TableName & "] Where [Number] > 0" & TSFilter & " Order By [Number]") : dbTemp.Close()
        ' Both tables are loaded into DataReportSet for report 66, and the set is cleared
        ' afterwards for the next run.
        ReportCon.Open() : DataReportAdapter = New OleDbDataAdapter("SELECT * FROM [FrmIN24]", ReportCon) : DataReportAdapter.Fill(DataReportSet, "FrmIN24")
        DataReportAdapter = New OleDbDataAdapter("SELECT * FROM [Save]", ReportCon) : DataReportAdapter.Fill(DataReportSet, "Save") : ReportCon.Close()
        ClassReportA.Print_Crystal(DataReportSet, 66, False) : DataReportSet.Clear()
    End Sub
    Private Sub Open_Form()
        On Error Resume Next
        ' Reads the last column (CodeInv) into tNumInv and the second last (NumInv) into T_NumRec
        ' from the current row.
        tNumInv = DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value : T_NumRec = DG(DG.ColumnCount - 2, DG.CurrentRow.Index).Value
        New_Edit(18) = Users_CheckL(102)
        ' Only the values 8, 9 and 10 open a form; any other value does nothing.
        Select Case tNumInv
            Case 8
                Dim Frm As New FrmQUABELIX1
                If Users_Check(10) Then Frm.Show(Me) Else Frm.ShowDialog(Me)
            Case 9
                Dim Frm As New FrmQUABELIX2
                If Users_Check(10) Then Frm.Show(Me) Else Frm.ShowDialog(Me)
            Case 10
                Dim Frm As New FrmQUABELIX3
                If Users_Check(10) Then Frm.Show(Me) Else Frm.ShowDialog(Me)
        End Select
    End Sub
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        ' Suppressing the key keeps Enter from moving the grid to the next row before Open_Form
        ' reads CurrentRow.
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then e.SuppressKeyPress = True : Open_Form()
    End Sub
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then Open_Form()
    End Sub
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Resets the grid-wide styles, which gives cyan rows alternating with white.
        DG.DefaultCellStyle.BackColor = Color.Cyan : DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
End Class
