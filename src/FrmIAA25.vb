''' <summary>
''' A form that gathers a date range, an item group, an optional account code and a currency, copies
''' the matching grouped stock movements into a new table in the local Temp.mdb, and then opens
''' FrmINA25. CmdOk_Click runs MoveAC first. MoveAC builds the filter in S1, reads Stock_F_G through
''' the backend that DatabaseType selects into DT1, and hands each row to Add_To_Ti. Add_To_Ti
''' writes the row into TDataRc, either copying its amounts or rescaling them by the rate ratio R1.
''' The hidden list boxes must stay index-aligned with SMoney so that choosing a currency picks up
''' its matching rate and RMoney text.
''' </summary>
Public Class FrmIAA25
    Dim R1 As Double
    ''' <summary>
    ''' S1 holds the extra WHERE clauses. CN counts the rows written in one run, serves as each
    ''' row's Number, and is shown in the form title.
    ''' </summary>
    Dim S1 As String, CN As Integer

    Dim DS As New DataSet
    Dim DT1 As New DataTable
    Dim TDataRc As ADODB.Recordset = New ADODB.Recordset
    ''' <summary>
    ''' These lists are never displayed. Each item sits at the same index as its currency in SMoney
    ''' and holds that currency's RMoney text or rate.
    ''' </summary>
    Dim LRMoney As New ListBox, LSolM As New ListBox
    '##############################################################################################################################
    Private Function SqlStr(ByVal S As String) As String
        ' Doubles quotes, and for MySQL backslashes, so the text stays inside its literal.
        If DatabaseType = DatabaseTypes.MySqlServer Then S = S.Replace("\", "\\")
        ' Example: O'Neil becomes O''Neil. On MySQL the backslash is doubled first, so a\b becomes
        ' a\\b before the quotes are handled.
        Return S.Replace("'", "''")
    End Function
    Private Sub Add_To_Ti(ByVal Sam As Byte, ByVal X As Integer)
        ' If a field assignment fails, it is skipped and the remaining fields and the Update still
        ' run.
        On Error Resume Next
        With TDataRc
            .AddNew()
            ' CN is incremented before it is stored, so Number starts at 1 in each run.
            CN = CN + 1
            .Fields("Number").Value = CN
            .Fields("NumInv").Value = DT1.Rows(X).Item("Number").ToString
            .Fields("RecInv").Value = DT1.Rows(X).Item("NumInv").ToString
            .Fields("CodeInv").Value = DT1.Rows(X).Item("CodeInv").ToString
            .Fields("NoInv").Value = DT1.Rows(X).Item("TSale").ToString
            .Fields("Date").Value = DT1.Rows(X).Item("Date").ToString
            ' The row is already in the selected currency, so its totals are kept and only the
            ' selected RMoney and rate are stamped on it.
            If DT1.Rows(X).Item("Money").ToString = SMoney.Text Then
                .Fields("Money").Value = SMoney.Text
                .Fields("RMoney").Value = RMoney.Text
                .Fields("SolM").Value = Val(SolM.Text)
                .Fields("Total").Value = DT1.Rows(X).Item("SGG_Total").ToString
                .Fields("SolRet").Value = DT1.Rows(X).Item("SG_SolRet").ToString
            Else
                ' Users_Check(33) sets which way the rates divide. Example: with a row rate of 4
                ' and a selected rate of 2, R1 is 2 when the check is true and 0.5 otherwise, so a
                ' total of 100 becomes 200 or 50.
                If Users_Check(33) = True Then
                    R1 = Val(DT1.Rows(X).Item("SolM").ToString) / Val(SolM.Text)
                Else
                    R1 = Val(SolM.Text) / Val(DT1.Rows(X).Item("SolM").ToString)
                End If
                ' When the extra entry added on load is selected, no conversion happens. Each row
                ' keeps its own currency, RMoney, rate and totals, and R1 is not used.
                If SMoney.Text = "مختلفة" Then
                    .Fields("Money").Value = DT1.Rows(X).Item("Money").ToString
                    .Fields("RMoney").Value = DT1.Rows(X).Item("RMoney").ToString
                    .Fields("SolM").Value = DT1.Rows(X).Item("SolM").ToString
                    .Fields("Total").Value = DT1.Rows(X).Item("SGG_Total").ToString
                    .Fields("SolRet").Value = DT1.Rows(X).Item("SG_SolRet").ToString
                Else
                    .Fields("Money").Value = SMoney.Text
                    .Fields("RMoney").Value = RMoney.Text
                    .Fields("SolM").Value = Val(SolM.Text)
                    ' The string total is implicitly converted to a number, multiplied by R1 and
                    ' rounded to Users_Digits places.
                    .Fields("Total").Value = System.Math.Round(DT1.Rows(X).Item("SGG_Total").ToString * R1, Users_Digits)
                    .Fields("SolRet").Value = System.Math.Round(DT1.Rows(X).Item("SG_SolRet").ToString * R1, Users_Digits)
                End If
            End If

            .Fields("CodeA").Value = DT1.Rows(X).Item("Code").ToString
            .Fields("NameA").Value = DT1.Rows(X).Item("Name").ToString
            .Fields("CCode").Value = DT1.Rows(X).Item("CCode").ToString
            .Fields("Customer").Value = DT1.Rows(X).Item("Customer").ToString
            .Fields("NoteA").Value = DT1.Rows(X).Item("Note").ToString
            .Fields("Stock").Value = DT1.Rows(X).Item("Stock").ToString
            .Fields("SGroup").Value = DT1.Rows(X).Item("SGroup").ToString

            ' The query groups away item detail, so the item-level columns get zeros or empty
            ' strings.
            .Fields("NumCodeI").Value = 0
            .Fields("UPrice").Value = 0
            .Fields("CodeI").Value = ""
            .Fields("NameI").Value = ""
            .Fields("Type").Value = ""
            .Fields("Serial").Value = ""
            .Fields("Note").Value = DT1.Rows(X).Item("G_Note").ToString
            .Fields("Mensure").Value = ""
            .Fields("Color").Value = ""
            .Fields("Discount").Value = 0
            .Fields("VAT").Value = 0

            .Fields("QtyIn").Value = DT1.Rows(X).Item("SQtyIn").ToString
            .Fields("QtyOut").Value = DT1.Rows(X).Item("SQtyOut").ToString
            .Fields("SSend").Value = DT1.Rows(X).Item("SSend").ToString
            ' Both Date1 and Date2 take the single movement date, and the two Rased columns start
            ' at zero.
            .Fields("Date1").Value = DT1.Rows(X).Item("Date").ToString
            .Fields("Date2").Value = DT1.Rows(X).Item("Date").ToString
            .Fields("Rased1").Value = 0
            .Fields("Rased2").Value = 0
            .Update()
        End With
        ' The running count in the title repaints because of the DoEvents call in MoveAC's loop.
        Me.Text = "حركة مجموعة محددة ..." & CN
    End Sub
    '##############################################################################################################################
    Private Sub MoveAC()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        ' S1 is built with +=, so without this reset a second run would repeat the filters. CN
        ' restarts the row numbering.
        S1 = "" : CN = 0
        ' The connection may still be open from an earlier run, so it is closed before being
        ' reopened.
        If dbTemp.State = ADODB.ObjectStateEnum.adStateOpen Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb", "", "", -1)
        ' Each run writes to a freshly named table returned by Get_TableName.
        TTi = Get_TableName()
        Create_Tables(TTi, 1)

        ' The group filter is always added. CmdOk is enabled by SGroup_SelectedIndexChanged only
        ' when the group text is non-empty.
        S1 += " And [SGroup] = '" & SqlStr(SGroup.Text) & "'"
        ' The test is on SName, not SCode. The account filter applies only when SCode_TextChanged
        ' resolved the code to a name, so an unknown code adds no filter.
        If SName.Text <> "" Then S1 += " And [Code] = '" & SqlStr(SCode.Text) & "'"
        S1 += " And [NoInv] <> 'نموذج صنع' And [CodeInv] <> 4"

        ' S1 uses bracketed names while the MySQL query below uses bare names, so S1 goes through
        ' Replace_MySql before it is joined.
        If DatabaseType = DatabaseTypes.MySqlServer Then S1 = Replace_MySql(S1)

        ' This opens the new, empty temporary table so that Add_To_Ti can call AddNew on it.
        Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi & "]")


        'Get Information 
        If DatabaseType = DatabaseTypes.SqlServer Then
            ' Every non-summed column, including the VAT expression, is repeated in GROUP BY. Each
            ' distinct movement and account combination therefore becomes one row with summed
            ' quantities and totals, and only CodeInv 6 keeps its VAT.
            GSQLCmd = New SqlClient.SqlCommand("Select [Number], [NumInv], [CodeInv], [TSale], [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock], SGroup , [G_Note], Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([GG_Total]) AS SGG_Total, Sum([G_SolRet]) AS SG_SolRet, [SSend], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END AS SVAT From Stock_F_G WHERE [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "'" & S1 & " Group By [Number], [NumInv], [CodeInv], [TSale], [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock], SGroup , [G_Note], [SSend], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END Order By [Date], [Number]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            ' Load adds to whatever DT1 already holds, which is why MoveAC clears DT1 at its end.
            DT1.Load(GDR) : GDR.Close()
        ElseIf DatabaseType = DatabaseTypes.Access Then
            ' Access wraps dates in # and uses IIf where the other backends use CASE.
            AccessCmd = New OleDb.OleDbCommand("Select [Number], [NumInv], [CodeInv], [TSale], [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock], SGroup , [G_Note], Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([GG_Total]) AS SGG_Total, Sum([G_SolRet]) AS SG_SolRet, [SSend], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0) AS SVAT From Stock_F_G WHERE [Date] >= #" & Format(FDate.Value, R_Date) & "# And [Date] <= #" & Format(TDate.Value, R_Date) & "#" & S1 & " Group By [Number], [NumInv], [CodeInv], [TSale], [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock], SGroup , [G_Note], [SSend], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0) Order By [Date], [Number]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT1.Load(AccessDR) : AccessDR.Close()
        ElseIf DatabaseType = DatabaseTypes.MySqlServer Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("Select Number, NumInv, CodeInv, TSale , Date, Money, RMoney, SolM, Code, Name, CCode, Customer, Note, Stock, SGroup, G_Note, Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut, Sum(GG_Total) AS SGG_Total, Sum(G_SolRet) AS SG_SolRet, SSend , TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END AS SVAT From Stock_F_G WHERE Date >= '" & Format(FDate.Value, R_Date) & "' And Date <= '" & Format(TDate.Value, R_Date) & "'" & S1 & " Group By Number, NumInv, CodeInv, TSale , Date, Money, RMoney, SolM, Code, Name, CCode, Customer, Note, Stock, SGroup, G_Note, SSend , TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END Order By Date, Number", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT1.Load(MyDR) : MyDR.Close()
        End If

        ' DoEvents lets the title counter repaint while rows are added. The form is disabled
        ' meanwhile, so a second OK cannot re-enter MoveAC.
        Me.Enabled = False
        ' Rows arrive ordered by Date and then Number, so CN numbers them in date order.
        For I As Integer = 0 To DT1.Rows.Count - 1
            Add_To_Ti(1, I)
            Application.DoEvents()
        Next
        Me.Enabled = True
        ' Clearing DT1 stops the next click from copying these rows again.
        DT1.Clear()
        TDataRc.Close() : dbTemp.Close()
        Me.Cursor = Cursors.Default
    End Sub
    '##############################################################################################################################
    Private Sub FrmIAA25_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Read_Money(SMoney, LRMoney, LSolM)
        ' The extra entry is added to all three lists at once so their indexes stay aligned. Its
        ' rate is 1 and its RMoney is empty.
        SMoney.Items.Add("مختلفة") : LRMoney.Items.Add("") : LSolM.Items.Add("1")
        ' Selecting this entry by default means no rescaling unless the user picks a currency.
        SMoney.Text = "مختلفة"
        Read_Group(SGroup)
        SName.Text = ""
        ' The group comes back from tGroup, which CmdOk_Click sets.
        SGroup.Text = tGroup
    End Sub
    '##############################################################################################################################
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        Dim FrmIA As New FrmINA25
        ' The temporary table is filled before FrmINA25 is shown. Resetting the title drops the
        ' row counter.
        MoveAC() : Me.Text = "حركة مجموعة محددة ..."
        ' These shared globals carry the selections out of the form. tGroup also seeds the group
        ' on the next Load.
        tColor = SCode.Text & " - " & SName.Text : tCodeR = SMoney.Text : tGroup = SGroup.Text
        F_Date = FDate.Value : T_Date = TDate.Value
        ' Users_Check(10) decides whether FrmINA25 opens modeless or modal.
        If Users_Check(10) = True Then
            FrmIA.Show(Me)
        Else
            FrmIA.ShowDialog(Me)
        End If
    End Sub
    '##############################################################################################################################
    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub
    '##############################################################################################################################
    Private Sub SCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SCode.TextChanged
        On Error Resume Next
        If SCode.Text <> "" Then
            ' The code is passed as parameter @P0 rather than being concatenated into the SQL.
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = @P0", "ACC_A", DS, SCode.Text)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                SName.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
            Else
                SName.Text = ""
            End If
            ' The table is cleared after each lookup so its rows cannot be read as the next
            ' lookup's result.
            DS.Tables("ACC_A").Clear()
        Else
            SName.Text = ""
        End If
    End Sub
    '##############################################################################################################################
    Private Sub SCode_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        ' Because the operator is And rather than AndAlso, Users_CheckL(1) is evaluated on every
        ' key press.
        If e.KeyCode = Keys.F4 And Users_CheckL(1) = True Then
            Dim FrmA As New FrmALA1, T As Integer
            tCode = SCode.Text : tName = SName.Text : FoFo = 0
            T = FrmA.ShowDialog(Me)
            ' ShowDialog results 1 and 6 are OK and Yes. The code is taken from column 1 of the
            ' current grid row, and setting SCode fires the name lookup.
            If T = 1 Or T = 6 Then SCode.Text = FrmA.Dg.Item(1, FrmA.Dg.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub SMoney_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        ' The matching indexes pick the selected currency's rate and RMoney text out of the hidden
        ' lists.
        LRMoney.SelectedIndex = SMoney.SelectedIndex : LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text
        RMoney.Text = LRMoney.Text
    End Sub

    Private Sub SolM_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolM.TextChanged
        ' A zero or non-numeric rate resets to 1, so the selected rate is never zero when
        ' Add_To_Ti divides by it. The event fires again once, then stops because Val("1") is not
        ' zero.
        If Val(SolM.Text) = 0 Then SolM.Text = 1
    End Sub

    Private Sub SGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SGroup.SelectedIndexChanged
        ' Running with no group would add a filter for an empty group, so OK is disabled until a
        ' group is chosen.
        If SGroup.Text = "" Then
            CmdOk.Enabled = False
        Else
            CmdOk.Enabled = True
        End If
    End Sub

End Class
