Imports ADODB
Imports System.Data.OleDb

Public Class FrmINA25

    Dim i As Integer
    Dim Xi As Integer

    Dim DataSet1 As New DataSet
    Dim DataSet2 As New DataSet
    Dim TableName As String = ""

    ''' <summary>
    ''' Width_List, Field_List and the two caption lists are parallel: item i of each describes the
    ''' same grid column, so items must always be added to all four together.
    ''' </summary>
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox

    ''' <summary>
    ''' Appended straight after "[Number] &gt; 0" in every query, so it must be empty or start with
    ''' a connector such as " And ".
    ''' </summary>
    Dim TSFilter As String
    ''' <summary>
    ''' Spliced unbracketed into the SELECT list between [Number] and [NumInv], so it must be
    ''' comma-separated column text.
    ''' </summary>
    Dim STable As String

    Dim LastCol As Integer
    Dim LastRow As Integer

    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox

    Dim DataRc As New OleDb.OleDbDataAdapter

    ''' <summary>
    ''' Totals from Flex_Ref's aggregate query: Qn is SQtyIn, Qt is SQtyOut, Sn is TotalIn, St is
    ''' TotalOut and SR is SumRet.
    ''' </summary>
    Dim Qn As Double
    Dim Qt As Double
    Dim SR As Double
    Dim Sn As Double
    Dim St As Double
    ''' <summary>
    ''' Builds the column lists in the same order as Flex_Ref's SELECT: Number first, then the
    ''' columns Read_Records adds for set 30, then NumInv and CodeInv last. The three fixed columns
    ''' get width 0.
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

        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 30)

        Field_List.Items.Add("NumInv")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")

        Field_List.Items.Add("CodeInv")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")

        ' When Users_CheckL(0) is false, the SolRet column gets width 0, the same as the fixed
        ' columns.
        For i As Integer = 0 To Field_List.Items.Count - 1
            Select Case Field_List.Items(i)
                Case "SolRet"
                    If Not Users_CheckL(0) Then
                        Width_List.Items(i) = 0
                    End If
            End Select
        Next

    End Sub
    ''' <summary>
    ''' Changing Width and Height here raises SizeChanged, which lays out the controls.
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
    ''' Xi is how much GroupBox1 grew, and every other control shifts or stretches by that amount.
    ''' For example, a 500 px group box on an 800 px form becomes 760, so Xi is 260: the grid and
    ''' SubTotal widen by 260 and the three labels move right by 260.
    ''' </summary>
    Private Sub FrmINA25_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi

        DG.Width = DG.Width + Xi
        NameI.Left = NameI.Left + Xi
        SName.Left = SName.Left + Xi
        SMoney.Left = SMoney.Left + Xi

        SubTotal.Width = SubTotal.Width + Xi

        ' The grid takes the height left after the tool strip, group box and totals bar, less a 62
        ' px margin.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' The six total labels each take one sixth of SubTotal, so a 600 px bar gives 100 px each.
        TQtyIn.Width = CInt(SubTotal.Width / 6)
        TQtyOut.Width = CInt(SubTotal.Width / 6)
        SumIn.Width = CInt(SubTotal.Width / 6)
        SumOut.Width = CInt(SubTotal.Width / 6)
        SumRet.Width = CInt(SubTotal.Width / 6)
        NH.Width = CInt(SubTotal.Width / 6)

    End Sub
    ''' <summary>
    ''' Print, export and report are enabled only when the grid has rows and Users_CheckL(162)
    ''' allows them.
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

        ' These run after both branches, so P08, NH and SumRet depend only on Users_CheckL(0),
        ' whatever the row count.
        P08.Enabled = Users_CheckL(0)
        NH.Visible = Users_CheckL(0)
        SumRet.Visible = Users_CheckL(0)
    End Sub
    ''' <summary>
    ''' Reloads the grid from the temporary table, then computes the totals bar with a second
    ''' aggregate query on the same filter. TempCon is opened and closed within this call.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor

        DataSet1.Clear()

        TempCon.Open()

        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing

        DataRc = New OleDb.OleDbDataAdapter("SELECT [Number], " & STable & ", [NumInv], [CodeInv] FROM [" & TableName & "] Where [Number] > 0" & TSFilter & " Order By [Number]", TempCon)

        ' Clearing Err here means the message box reports only a failure of the Fill.
        Err.Clear()
        DataRc.Fill(DataSet1, TableName)
        If Err.Number <> 0 Then MsgBox(Err.Description)
        DG.DataSource = DataSet1
        DG.DataMember = TableName

        S_Enabled()
        ' Runs after binding, so the grid's columns exist when sizes and captions are applied.
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)

        ' The labels are reset first, so an empty result still shows zeros.
        TQtyIn.Text = "مجموع الإدخال : 0"
        SumIn.Text = "قيمة الإدخال : 0"

        TQtyOut.Text = "مجموع المبيعات : 0"
        SumOut.Text = "قيمة المبيعات : 0"

        SumRet.Text = "قيمة الربح : 0"
        NH.Text = "نسبة الربح : 0"

        If DG.RowCount > 0 Then

            ' Users_Check(33) decides whether values are multiplied or divided by SolM. TotalIn
            ' sums rows with no QtyOut, TotalOut sums rows with no QtyIn, and rows whose NoInv
            ' matches the literal are left out of the totals though the grid still shows them.
            If Users_Check(33) Then
                DataRc = New OleDb.OleDbDataAdapter("Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([SolRet] * [SolM]) AS SumRet, Sum(IIf ([QtyOut] = 0, [Total] * [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0, [Total] * [SolM], 0)) AS TotalOut From [" & TableName & "] Where [Number] > 0" & TSFilter & " And [NoInv] <> 'تصحيح'", TempCon)
            Else
                DataRc = New OleDb.OleDbDataAdapter("Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([SolRet] / [SolM]) AS SumRet, Sum(IIf ([QtyOut] = 0, [Total] / [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0, [Total] / [SolM], 0)) AS TotalOut From [" & TableName & "] Where [Number] > 0" & TSFilter & " And [NoInv] <> 'تصحيح'", TempCon)
            End If

            DataRc.Fill(DataSet2, TableName)

            Qn = 0
            Qt = 0
            Sn = 0
            St = 0
            SR = 0

            If DataSet2.Tables(TableName).Rows.Count > 0 Then
                ' A sum over no rows comes back as DBNull, and ToString then Val turns that into
                ' 0.
                Qn = Math.Round(Val(DataSet2.Tables(TableName).Rows(0)("SQtyIn").ToString), Users_Digits)
                Qt = Math.Round(Val(DataSet2.Tables(TableName).Rows(0)("SQtyOut").ToString), Users_Digits)
                Sn = Math.Round(Val(DataSet2.Tables(TableName).Rows(0)("TotalIn").ToString), Users_Digits)
                St = Math.Round(Val(DataSet2.Tables(TableName).Rows(0)("TotalOut").ToString), Users_Digits)
                SR = Math.Round(Val(DataSet2.Tables(TableName).Rows(0)("SumRet").ToString), Users_Digits)
            End If

            TQtyIn.Text = "مجموع الإدخال : " & Qn
            TQtyOut.Text = "مجموع المبيعات : " & Qt

            SumIn.Text = "قيمة الإدخال : " & Math.Round(Sn, Users_Digits)
            SumOut.Text = "قيمة المبيعات : " & Math.Round(St, Users_Digits)

            SumRet.Text = "قيمة الربح : " & Math.Round(SR, Users_Digits)

            ' The profit ratio is SR over St as a percentage: SR 50 and St 400 give 12.5 %. When
            ' St is 0 the label keeps its zero text.
            If St <> 0 Then NH.Text = "نسبة الربح : " & Math.Round(SR * 100 / St, Users_Digits) & " %"

            ' Fill appends to an existing table, so clearing keeps Rows(0) as this refresh's sums
            ' on the next call.
            DataSet2.Clear()

        End If

        TempCon.Close()
        Me.Cursor = Cursors.Default

    End Sub
    Private Sub FrmINA25_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' TableName must be set before Flex_Ref because every query uses it. Get_Fields, called
    ''' through Auto_Size, does not use it.
    ''' </summary>
    Private Sub FrmINA25_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        NameI.Text = NameI.Text & tGroup
        SMoney.Text = SMoney.Text & tCodeR
        SName.Text = SName.Text & tColor

        TSFilter = ""
        Auto_Size()

        TableName = TTi

        Flex_Ref()
        Me.Text = "حركة مجموعة محددة - خلال الفترة من " & F_Date & " ولغاية " & T_Date
    End Sub
    ''' <summary>
    ''' An already open dbTemp is closed first so it can be reopened on Temp.mdb, where this form's
    ''' table is then dropped.
    ''' </summary>
    Private Sub FrmINA25_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If dbTemp.State = ObjectStateEnum.adStateOpen Then dbTemp.Close()

        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")
        dbTemp.Execute("Drop table [" & TableName & "]")
        dbTemp.Close()
        DataSet1.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        ' T_NumRec 30 matches the column set Get_Fields reads. PassGo and SFilter are set by the
        ' dialog.
        T_NumRec = 30
        FrmFilterA.ShowDialog(Me)

        If PassGo Then
            TSFilter = SFilter
            Flex_Ref()
        End If

    End Sub
    Private Sub P06_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Header and Footer are filled before printing. The footer joins the six total label
        ' texts.
        Header = "حركة " & NameI.Text & " - خلال الفترة من " & F_Date & " ولغاية " & T_Date
        Footer = TQtyIn.Text & "    " & SumIn.Text & "    " & TQtyOut.Text & "    " & SumOut.Text & "    " & SumRet.Text & "    " & NH.Text
        ClassPrinterA.Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P07.Click
        Flex_Ref()
    End Sub

    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 30
        FrmFixedA.ShowDialog(Me)

        If PassGo Then
            ' Get_Fields runs before Flex_Ref so the SELECT list and the parallel lists are
            ' rebuilt together.
            Get_Fields()
            Flex_Ref()
        End If
    End Sub

    Private Sub P09_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub


    ''' <summary>
    ''' Fills Report.mdb for report 67. It empties Save and FrmIN24, writes one Save row of dates
    ''' and total label texts, copies the filtered rows into FrmIN24, then loads both tables into
    ''' DataReportSet.
    ''' </summary>
    Private Sub P12_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P12.Click
        On Error Resume Next
        Dim RsTemp As Recordset = New RecordsetClass

        If dbTemp.State = ObjectStateEnum.adStateOpen Then dbTemp.Close()

        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb")
        dbTemp.Execute("Delete * From [Save]")
        dbTemp.Execute("Delete * From FrmIN24")
        ' If either delete fails, the message is shown and the connection closed before exiting.
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            If dbTemp.State = ObjectStateEnum.adStateOpen Then dbTemp.Close()
            Exit Sub
        End If

        ' The summary row is written only when Open_Rec returns 0.
        If Open_Rec(dbTemp, RsTemp, "Select * From [Save]") = 0 Then
            RsTemp.AddNew()
            RsTemp("FDate").Value = F_Date
            RsTemp("TDate").Value = T_Date
            RsTemp("SMoney").Value = SMoney.Text
            RsTemp("SName").Value = NameI.Text
            RsTemp("Text01").Value = TQtyIn.Text
            RsTemp("Text02").Value = TQtyOut.Text
            RsTemp("Text03").Value = SumIn.Text
            RsTemp("Text04").Value = SumOut.Text
            RsTemp("Text05").Value = SumRet.Text
            RsTemp("Text06").Value = NH.Text & "ِ"
            RsTemp.Update()
        End If

        RsTemp.Close()
        dbTemp.Close()

        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")

        ' Uses the grid's filter and order so the report rows match what is displayed.
        dbTemp.Execute("INSERT INTO FrmIN24 IN '" & Application.StartupPath & "\Report\Report.mdb' SELECT * FROM [" & TableName & "] Where [Number] > 0" & TSFilter & " Order By [Number]")
        dbTemp.Close()

        ReportCon.Open()
        DataReportAdapter = New OleDbDataAdapter("SELECT * FROM [FrmIN24]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "FrmIN24")

        DataReportAdapter = New OleDbDataAdapter("SELECT * FROM [Save]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "Save")
        ReportCon.Close()

        ClassReportA.Print_Crystal(DataReportSet, 67, False)
        ' Cleared so the next report does not append to these rows.
        DataReportSet.Clear()

    End Sub
    ''' <summary>
    ''' The last grid column (CodeInv) goes to tNumInv and the one before it (NumInv) to T_NumRec,
    ''' so Get_Fields must keep those two last. A value of 8, 9 or 10 picks the form to open, and
    ''' any other value opens nothing. Users_Check(10) chooses modeless over modal.
    ''' </summary>
    Private Sub Open_Form()
        On Error Resume Next
        tNumInv = DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value
        T_NumRec = DG(DG.ColumnCount - 2, DG.CurrentRow.Index).Value
        New_Edit(18) = Users_CheckL(102)

        Select Case tNumInv
            Case 8
                Dim FrmC As New FrmQUABELIX1
                If Users_Check(10) Then
                    FrmC.Show(Me)
                Else
                    FrmC.ShowDialog(Me)
                End If

            Case 9
                Dim FrmC As New FrmQUABELIX2
                If Users_Check(10) Then
                    FrmC.Show(Me)
                Else
                    FrmC.ShowDialog(Me)
                End If

            Case 10
                Dim FrmC As New FrmQUABELIX3
                If Users_Check(10) Then
                    FrmC.Show(Me)
                Else
                    FrmC.ShowDialog(Me)

                End If

        End Select

    End Sub
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' Suppressing the key stops Enter from moving to the next row, so CurrentRow stays the
            ' row being opened.
            e.SuppressKeyPress = True
            Open_Form()
        End If

    End Sub
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then Open_Form()
    End Sub
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting

        ' Sets grid-wide styles on each formatted cell, giving alternating LavenderBlush and White
        ' rows.
        DG.DefaultCellStyle.BackColor = Color.LavenderBlush
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White

    End Sub
End Class
