' Builds a stock statement for one item group. It reads grouped movement rows from Stock_F_G for a
' date range, copies them into a temporary Jet table, and then opens FrmINE25. CmdOk_Click calls
' MoveAC, which queries in the dialect chosen by DatabaseType (0 SqlClient, 1 OleDb, 2 MySql) into
' DT1 and calls Add_To_Ti once per row. The currency combo SMoney is kept index-aligned with the
' hidden lists LRMoney and LSolM. The chosen filters reach the next form only through shared
' globals, which are set after MoveAC returns.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public Class FrmIAE25
    ''' <summary>
    ''' Conversion ratio between a row's SolM and the form's SolM, recomputed for each row whose
    ''' currency differs from SMoney.
    ''' </summary>
    Dim R1 As Double
    Dim S1 As String
    ''' <summary>
    ''' Running value for the temp table's Number field. MoveAC resets it to 0, so numbering follows
    ''' the query's date and number order.
    ''' </summary>
    Dim CN As Integer
    Dim DS As New DataSet
    Dim DT1 As New DataTable
    Dim TDataRc As New ADODB.Recordset
    ''' <summary>
    ''' LRMoney and LSolM hold one entry per SMoney item at the same index, so selecting a currency
    ''' by index picks its RMoney and SolM.
    ''' </summary>
    Dim LRMoney As New ListBox
    Dim LSolM As New ListBox

    ''' <summary>
    ''' Doubles single quotes so text can sit inside a quoted literal, for example O'Neil becomes
    ''' O''Neil. For MySQL, backslashes are also doubled first, so a\b becomes a\\b.
    ''' </summary>
    Private Function SqlStr(ByVal S As String) As String
        If DatabaseType = 2 Then S = S.Replace("\", "\\")
        Return S.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Appends one temp record from DT1 row X. Because of On Error Resume Next, a failing field
    ''' assignment is skipped and the record is still written by Update.
    ''' </summary>
    Private Sub Add_To_Ti(ByVal Sam As Byte, ByVal X As Integer)
        On Error Resume Next
        With TDataRc
            .AddNew()
            CN = CN + 1
            .Fields("Number").Value = CN
            .Fields("NumInv").Value = DT1.Rows(X)("Number").ToString
            .Fields("RecInv").Value = DT1.Rows(X)("NumInv").ToString
            .Fields("CodeInv").Value = DT1.Rows(X)("CodeInv").ToString
            .Fields("NoInv").Value = DT1.Rows(X)("TSaleE").ToString
            .Fields("Date").Value = DT1.Rows(X)("Date").ToString
            ' A row already in the selected currency keeps its summed totals unchanged and takes
            ' the form's RMoney and SolM.
            If DT1.Rows(X)("Money").ToString = SMoney.Text Then
                .Fields("Money").Value = SMoney.Text
                .Fields("RMoney").Value = RMoney.Text
                .Fields("SolM").Value = Val(SolM.Text)
                .Fields("Total").Value = DT1.Rows(X)("SGG_Total").ToString
                .Fields("SolRet").Value = DT1.Rows(X)("SG_SolRet").ToString
            Else
                ' Users_Check(33) chooses the direction of the ratio. For example, with row SolM 4
                ' and form SolM 2, the ratio is 2 and a Total of 100 becomes 200; the other
                ' direction gives 0.5, so 100 becomes 50.
                If Users_Check(33) = True Then
                    R1 = Val(DT1.Rows(X)("SolM").ToString) / Val(SolM.Text)
                Else
                    R1 = Val(SolM.Text) / Val(DT1.Rows(X)("SolM").ToString)
                End If
                ' With "Different", each row keeps its own currency, rate and unscaled totals.
                If SMoney.Text = "Different" Then
                    .Fields("Money").Value = DT1.Rows(X)("Money").ToString
                    .Fields("RMoney").Value = DT1.Rows(X)("RMoney").ToString
                    .Fields("SolM").Value = DT1.Rows(X)("SolM").ToString
                    .Fields("Total").Value = DT1.Rows(X)("SGG_Total").ToString
                    .Fields("SolRet").Value = DT1.Rows(X)("SG_SolRet").ToString
                Else
                    .Fields("Money").Value = SMoney.Text
                    .Fields("RMoney").Value = RMoney.Text
                    .Fields("SolM").Value = Val(SolM.Text)
                    ' Rescaled totals are rounded to Users_Digits decimals.
                    .Fields("Total").Value = Math.Round(CDbl(DT1.Rows(X)("SGG_Total").ToString) * R1, CInt(Users_Digits))
                    .Fields("SolRet").Value = Math.Round(CDbl(DT1.Rows(X)("SG_SolRet").ToString) * R1, CInt(Users_Digits))
                End If
            End If
            .Fields("CodeA").Value = DT1.Rows(X)("Code").ToString
            .Fields("NameA").Value = DT1.Rows(X)("Name").ToString
            .Fields("CCode").Value = DT1.Rows(X)("CCode").ToString
            .Fields("Customer").Value = DT1.Rows(X)("Customer").ToString
            .Fields("NoteA").Value = DT1.Rows(X)("Note").ToString
            .Fields("Stock").Value = DT1.Rows(X)("Stock").ToString
            .Fields("SGroup").Value = DT1.Rows(X)("SGroup").ToString
            ' Item-level fields are blanked or zeroed because each row is a per-invoice,
            ' per-account summary rather than an item line.
            .Fields("NumCodeI").Value = 0
            .Fields("UPrice").Value = 0
            .Fields("CodeI").Value = ""
            .Fields("NameI").Value = ""
            .Fields("Type").Value = ""
            .Fields("Serial").Value = ""
            .Fields("Note").Value = DT1.Rows(X)("G_Note").ToString
            .Fields("Mensure").Value = ""
            .Fields("Color").Value = ""
            .Fields("Discount").Value = 0
            .Fields("VAT").Value = 0
            .Fields("QtyIn").Value = DT1.Rows(X)("SQtyIn").ToString
            .Fields("QtyOut").Value = DT1.Rows(X)("SQtyOut").ToString
            .Fields("SSend").Value = DT1.Rows(X)("SSendE").ToString
            .Fields("Date1").Value = DT1.Rows(X)("Date").ToString
            .Fields("Date2").Value = DT1.Rows(X)("Date").ToString
            .Fields("Rased1").Value = 0
            .Fields("Rased2").Value = 0
            .Update()
            ' The title shows how many rows have been copied so far.
            Me.Text = "Category Statement ..." & CN
        End With
    End Sub

    Private Sub MoveAC()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        S1 = ""
        CN = 0
        ' Closes a connection left open by an earlier run before opening the temp database again.
        If dbTemp.State = ADODB.ObjectStateEnum.adStateOpen Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")
        TTi = Get_TableName()
        Create_Tables(TTi, 1)

        ' The group filter is always applied. S1 starts with " And" so it can be appended straight
        ' after the date condition.
        S1 = S1 & " And [SGroup] = '" & SqlStr(SGroup.Text) & "'"

        ' The account filter applies only when SName is filled, which happens when SCode matched
        ' an ACC_A record.
        If SName.Text <> "" Then
            S1 = S1 & " And [Code] = '" & SqlStr(SCode.Text) & "'"
        End If
        ' Excludes rows with one fixed NoInv text and rows with CodeInv 4.
        S1 = S1 & " And [NoInv] <> 'نموذج صنع' And [CodeInv] <> 4"
        If DatabaseType = 2 Then S1 = Replace_MySql(S1)
        Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi & "]")
        ' The three query variants match except in dialect: # date delimiters and IIf for Access,
        ' CASE and quoted dates elsewhere. Grouping by every non-summed column sums quantities and
        ' totals per invoice line. SVAT carries VAT only when CodeInv is 6.
        If DatabaseType = 0 Then
            GSQLCmd = New SqlCommand("Select [Number], [NumInv], [CodeInv], TSaleE , [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock], SGroup , [G_Note], Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([GG_Total]) AS SGG_Total, Sum([G_SolRet]) AS SG_SolRet, SSendE , [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END AS SVAT From Stock_F_G WHERE [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "'" & S1 & " Group By [Number], [NumInv], [CodeInv], TSaleE , [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock], SGroup , [G_Note], SSendE , [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END Order By [Date], [Number]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT1.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDbCommand("Select [Number], [NumInv], [CodeInv], TSaleE , [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock], SGroup , [G_Note], Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([GG_Total]) AS SGG_Total, Sum([G_SolRet]) AS SG_SolRet, SSendE , [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0) AS SVAT From Stock_F_G WHERE [Date] >= #" & Format(FDate.Value, R_Date) & "# And [Date] <= #" & Format(TDate.Value, R_Date) & "#" & S1 & " Group By [Number], [NumInv], [CodeInv], TSaleE , [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock], SGroup , [G_Note], SSendE , [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0) Order By [Date], [Number]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT1.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySqlCommand("Select Number, NumInv, CodeInv, TSaleE, Date, Money, RMoney, SolM, Code, Name, CCode, Customer, Note, Stock, SGroup, G_Note, Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut, Sum(GG_Total) AS SGG_Total, Sum(G_SolRet) AS SG_SolRet, SSendE, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END AS SVAT From Stock_F_G WHERE Date >= '" & Format(FDate.Value, R_Date) & "' And Date <= '" & Format(TDate.Value, R_Date) & "'" & S1 & " Group By Number, NumInv, CodeInv, TSaleE, Date, Money, RMoney, SolM, Code, Name, CCode, Customer, Note, Stock, SGroup, G_Note, SSendE, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END Order By Date, Number", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT1.Load(MyDR)
            MyDR.Close()
        End If
        ' The form is disabled while DoEvents runs, so a second OK cannot re-enter MoveAC.
        Me.Enabled = False
        ' DoEvents after each row lets the title counter repaint during long loads.
        For X As Integer = 0 To DT1.Rows.Count - 1
            Add_To_Ti(1, X)
            Application.DoEvents()
        Next
        Me.Enabled = True
        ' DataTable.Load adds to existing rows, so clearing DT1 stops the next run from repeating
        ' this run's rows.
        DT1.Clear()
        TDataRc.Close()
        dbTemp.Close()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub FrmIAE25_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Read_Money(SMoney, LRMoney, LSolM)
        ' "Different" is added together with a blank RMoney and a SolM of "1", so the three lists
        ' stay aligned at the same index.
        SMoney.Items.Add("Different")
        LRMoney.Items.Add("")
        LSolM.Items.Add("1")
        SMoney.Text = "Different"
        Read_Group(SGroup)
        SName.Text = ""
        ' Restores the group used on the previous run from the shared tGroup.
        SGroup.Text = tGroup
    End Sub

    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        Dim FrmID As New FrmINE25
        ' The temp table is filled before the globals below are set and FrmINE25 is shown.
        MoveAC()
        Me.Text = "Category Statement ..."
        tColor = SCode.Text & " - " & SName.Text
        tCodeR = SMoney.Text
        tGroup = SGroup.Text
        F_Date = FDate.Value
        T_Date = TDate.Value
        ' Users_Check(10) decides whether the statement opens modeless or modal.
        If Users_Check(10) = True Then
            FrmID.Show(Me)
        Else
            FrmID.ShowDialog(Me)
        End If
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

    Private Sub SCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SCode.TextChanged
        On Error Resume Next
        If SCode.Text <> "" Then
            ' Looks up the account name for the typed code. If nothing matches, or the code is
            ' empty, SName is cleared, which also turns off the account filter in MoveAC.
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = @P0", "ACC_A", DS, SCode.Text)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                SName.Text = DS.Tables("ACC_A").Rows(0)("Name").ToString
            Else
                SName.Text = ""
            End If
            ' Clears the cached table so the next lookup's row count reflects only that query.
            DS.Tables("ACC_A").Clear()
        Else
            SName.Text = ""
        End If
    End Sub

    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        ' F4 opens the account picker when Users_CheckL(1) allows it. Column 1 of the chosen row
        ' is copied into SCode, and the TextChanged handler then fills SName.
        If e.KeyCode = Keys.F4 And Users_CheckL(1) = True Then
            Dim FrmID As New FrmALE1
            tCode = SCode.Text
            tName = SName.Text
            FoFo = 0
            Dim iRes As Integer = FrmID.ShowDialog(Me)
            If iRes = vbOK Or iRes = vbYes Then
                SCode.Text = FrmID.DG.Item(1, FrmID.DG.CurrentRow.Index).Value
            End If
        End If
    End Sub

    Private Sub SMoney_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        ' Copies the rate and SolM stored at the same index as the selected currency.
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text
        RMoney.Text = LRMoney.Text
    End Sub

    Private Sub SolM_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolM.TextChanged
        ' Replaces a zero or non-numeric SolM with 1, so the ratio in Add_To_Ti never divides by a
        ' zero form value. Setting the text fires this handler again, but Val gives 1, so it
        ' stops.
        If Val(SolM.Text) = 0 Then SolM.Text = 1
    End Sub

    Private Sub SGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SGroup.SelectedIndexChanged
        ' OK is enabled only when a group is chosen, since MoveAC always filters on SGroup.
        If SGroup.Text = "" Then
            CmdOk.Enabled = False
        Else
            CmdOk.Enabled = True
        End If
    End Sub
End Class
