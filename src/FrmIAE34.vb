' Lists Z-report data for a date range and an optional NumInv filter, either as ACC_S rows or as
' per-date totals built from Stock_F, with grand totals in a row of fields below. Every query is
' written three times, and DatabaseType picks the SQL dialect: 0 uses SQL Server syntax, 1 uses
' Access syntax through OLE DB with # dates and IIf/Val, and 2 uses MySQL. Reading_Record builds
' the shared SWhere filter, and Flex_Ref applies it to both the grid query and the totals query.
' Most events end by calling Flex_Ref. P02 reverses and deletes the sales in the range and then
' reloads.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public Class FrmIAE34

    Private Ok As Boolean = False
    '=========================================================
    Private SWhere As String = ""
    '=========================================================
    Private DT1 As New DataTable
    Private DT2 As New DataTable
    '========================================================
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next
        ' Only the date delimiter changes between dialects: quotes for SQL Server and MySQL, # for
        ' Access.
        If DatabaseType = 0 Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = 1 Then
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = 2 Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        End If
        Dim SNum As String = Replace(NumInv.Text, "'", "''")
        ' Starts again from NumInv.Text, so quotes are doubled only once. Backslashes are doubled
        ' first because MySQL treats a backslash as an escape inside string literals.
        If DatabaseType = 2 Then SNum = Replace(Replace(NumInv.Text, "\", "\\"), "'", "''")
        ' An empty NumInv gives Like '%%', which matches every row whose NumInv is not null.
        SS = SS & " And [NumInv] Like '%" & SNum & "%'"
        If Not Is_SP Then SS = SS & " And [Number] = 0"
        ' The clause is written with bracketed names, and on MySQL it is passed through
        ' Replace_MySql before use.
        If DatabaseType = 2 Then SS = Replace_MySql(SS)
    End Sub
    '=========================================================
    Private Sub S_Enabled()
        On Error Resume Next
        If DG.RowCount > 0 Then
            P06.Enabled = True
            P09.Enabled = True
        Else
            P06.Enabled = False
            P09.Enabled = False
        End If
        '===============================
        P02.Visible = ELVIZA22
        ToolStripSeparator2.Visible = ELVIZA22
    End Sub
    '=========================================================
    Private Sub Flex_Ref()
        ' A failing query or column lookup is skipped, so the grid can keep the values from the
        ' previous load, and a total that cannot be read is left blank.
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        '=====================================
        Reading_Record(SWhere)
        '=====================================
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DT1.Clear()
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT2.Clear()
        '==================================================
        If DatabaseType = 0 Then
            ' Option1 lists the ACC_S rows one by one, and the other option groups Stock_F by
            ' date.
            If Option1.Checked Then
                GSQLCmd = New SqlCommand("SELECT [Number], [NumInv], [Date], [Money], [SolM], [RMoney], [Code1], [Name1], [Code2], [Total], [NoInv], [Name2], [NoInvE] FROM ACC_S" & SWhere & " Order By [Date]", GSQLConnection)
                GDR = GSQLCmd.ExecuteReader
                ' Load copies the reader's rows into DT1 before it is bound. The reader is then
                ' closed so the shared command can run the totals query later.
                DT1.Load(GDR)
                DG.DataSource = DT1
                GDR.Close()
                S_Enabled()
            Else
                ' Gives one row per date. Cash is SolD, card is SolPay - SolD, and credit is
                ' SolNet - SolPay. For example, SolNet 100, SolPay 80 and SolD 50 give cash 50,
                ' card 30 and credit 20. SolNet is also split by the exact TSaleE text, so a sale
                ' with any other TSaleE text counts in the total but in none of the three split
                ' columns.
                GSQLCmd = New SqlCommand("SELECT Max([Number]) AS MNumber, Count([NumInv]) AS CNumInv, [Date], Round(Sum([SolD]), 2) AS SCash, Round(Sum([SolPay] - [SolD]), 2) AS SCredit, Round(Sum([SolNet] - [SolPay]), 2) AS SDebit, Round(Sum(CASE WHEN [TSaleE] = 'Eat in Price' THEN [SolNet] ELSE 0 END), 2) AS SEatin, Round(Sum(CASE WHEN [TSaleE] = 'Takeaway Price' THEN [SolNet] ELSE 0 END), 2) AS STakeaway, Round(Sum(CASE WHEN [TSaleE] = 'Delivery Price' THEN [SolNet] ELSE 0 END), 2) AS SDelivery, Round(Sum([SolNet]), 2) AS STotal, Round(Sum([MVAT]), 2) AS SMVAT, Round(Sum([SolH]), 2) AS SSolH FROM Stock_F" & SWhere & " Group By [Date] Order By [Date]", GSQLConnection)
                GDR = GSQLCmd.ExecuteReader
                DT2.Load(GDR)
                DG.DataSource = DT2
                GDR.Close()
                S_Enabled()
            End If
        ElseIf DatabaseType = 1 Then
            If Option1.Checked Then
                AccessCmd = New OleDbCommand("SELECT [Number], [NumInv], [Date], [Money], [SolM], [RMoney], [Code1], [Name1], [Code2], [Total], [NoInv], [Name2], [NoInvE] FROM ACC_S" & SWhere & " Order By [Date]", AccessConnection)
                AccessDR = AccessCmd.ExecuteReader
                DT1.Load(AccessDR)
                DG.DataSource = DT1
                AccessDR.Close()
                S_Enabled()
            Else
                ' Same summary as the SQL Server query, with IIf in place of CASE for Access.
                AccessCmd = New OleDbCommand("SELECT Max([Number]) AS MNumber, Count([NumInv]) AS CNumInv, [Date], Round(Sum([SolD]), 2) AS SCash, Round(Sum([SolPay] - [SolD]), 2) AS SCredit, Round(Sum([SolNet] - [SolPay]), 2) AS SDebit, Round(Sum(IIf([TSaleE] = 'Eat in Price', [SolNet], 0)), 2) AS SEatin, Round(Sum(IIf([TSaleE] = 'Takeaway Price', [SolNet], 0)), 2) AS STakeaway, Round(Sum(IIf([TSaleE] = 'Delivery Price', [SolNet], 0)), 2) AS SDelivery, Round(Sum([SolNet]), 2) AS STotal, Round(Sum([MVAT]), 2) AS SMVAT, Round(Sum([SolH]), 2) AS SSolH FROM Stock_F" & SWhere & " Group By [Date] Order By [Date]", AccessConnection)
                AccessDR = AccessCmd.ExecuteReader
                DT2.Load(AccessDR)
                DG.DataSource = DT2
                AccessDR.Close()
                S_Enabled()
            End If
        ElseIf DatabaseType = 2 Then
            If Option1.Checked Then
                ' Same column list without brackets, since MySQL does not accept bracketed names.
                MySQLCmd = New MySqlCommand("SELECT Number, NumInv, Date, Money, SolM, RMoney, Code1, Name1, Code2, Total, NoInv, Name2, NoInvE FROM ACC_S" & SWhere & " Order By Date", MySQLConnection)
                MyDR = MySQLCmd.ExecuteReader
                DT1.Load(MyDR)
                DG.DataSource = DT1
                MyDR.Close()
                S_Enabled()
            Else
                MySQLCmd = New MySqlCommand("SELECT Max(Number) AS MNumber, Count(NumInv) AS CNumInv, Date, Round(Sum(SolD), 2) AS SCash, Round(Sum(SolPay - SolD), 2) AS SCredit, Round(Sum(SolNet - SolPay), 2) AS SDebit, Round(Sum(CASE WHEN TSaleE = 'Eat in Price' THEN SolNet ELSE 0 END), 2) AS SEatin, Round(Sum(CASE WHEN TSaleE = 'Takeaway Price' THEN SolNet ELSE 0 END), 2) AS STakeaway, Round(Sum(CASE WHEN TSaleE = 'Delivery Price' THEN SolNet ELSE 0 END), 2) AS SDelivery, Round(Sum(SolNet), 2) AS STotal, Round(Sum(MVAT), 2) AS SMVAT, Round(Sum(SolH), 2) AS SSolH FROM Stock_F" & SWhere & " Group By Date Order By Date", MySQLConnection)
                MyDR = MySQLCmd.ExecuteReader
                DT2.Load(MyDR)
                DG.DataSource = DT2
                MyDR.Close()
                S_Enabled()
            End If
        End If
        '====================
        DG.Columns.Item(1).HeaderText = "Report No."
        DG.Columns.Item(2).HeaderText = "Report Date"
        DG.Columns.Item(3).HeaderText = "Cash"
        DG.Columns.Item(4).HeaderText = "Credit Card"
        DG.Columns.Item(5).HeaderText = "Credit"
        DG.Columns.Item(6).HeaderText = "Eatin"
        DG.Columns.Item(7).HeaderText = "Takeaway"
        DG.Columns.Item(8).HeaderText = "Delivery"
        DG.Columns.Item(9).HeaderText = "Total"
        DG.Columns.Item(10).HeaderText = "VAT"
        ' Only the listing has a column 12 (NoInvE), so that index is touched only in this branch.
        ' Column 11 and the NoVAT tooltip change meaning with the mode.
        If Option1.Checked Then
            NoVAT.ToolTipText = "Total Without VAT"
            DG.Columns.Item(11).HeaderText = "Without VAT"
            DG.Columns.Item(12).HeaderText = "COLD STARTER"
            DG.Columns.Item(12).Width = 80
        Else
            NoVAT.ToolTipText = "Total Discount"
            DG.Columns.Item(11).HeaderText = "Total Discount"
        End If
        ' Column 0 (Number or MNumber) is hidden, and column 1 takes up the width left over.
        DG.Columns.Item(0).Visible = False
        DG.Columns.Item(2).Width = 80
        DG.Columns.Item(3).Width = 80
        DG.Columns.Item(4).Width = 80
        DG.Columns.Item(5).Width = 80
        DG.Columns.Item(6).Width = 80
        DG.Columns.Item(7).Width = 80
        DG.Columns.Item(8).Width = 80
        DG.Columns.Item(9).Width = 80
        DG.Columns.Item(10).Width = 80
        DG.Columns.Item(11).Width = 80
        DG.Columns.Item(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        '===========================================
        If DG.RowCount > 0 Then
            ' Counts the rows now in DG, so it shows the number of listed rows or the number of
            ' dates, depending on the mode.
            TQty.Text = "Reports : " & DG.Rows.Count
            Cash.Text = ""
            Card.Text = ""
            Credit.Text = ""
            Total.Text = ""
            VAT.Text = ""
            Eatin.Text = ""
            Takeaway.Text = ""
            Delivery.Text = ""
            NoVAT.Text = ""

            If DatabaseType = 0 Then
                If Option1.Checked Then
                    ' Several ACC_S columns are cast to float before summing, so text values add
                    ' up as numbers. SolM and Total are summed as they are.
                    GSQLCmd.CommandText = "Select Sum(CAST([Money] AS float)) AS SCash, Sum([SolM]) AS SCard, Sum(CAST([RMoney] AS float)) AS SCredit, Sum([Total]) AS STotal, Sum(CAST([NoInv] AS float)) AS SVAT, Sum(CAST([Code1] AS float)) AS Eatin, Sum(CAST([Name1] AS float)) AS Takeaway, Sum(CAST([Code2] AS float)) AS Delivery, Sum(CAST([Name2] AS float)) AS NoVAT From [ACC_S]" & SWhere
                Else
                    ' Reuses the grouped query's formulas without Group By, so these totals match
                    ' the sum of the grid rows up to the per-date rounding to 2 places.
                    GSQLCmd.CommandText = "Select Round(Sum([SolD]), 2) AS SCash, Round(Sum([SolPay] - [SolD]), 2) AS SCard, Round(Sum([SolNet] - [SolPay]), 2) AS SCredit, Round(Sum(CASE WHEN [TSaleE] = 'Eat in Price' THEN [SolNet] ELSE 0 END), 2) AS Eatin, Round(Sum(CASE WHEN [TSaleE] = 'Takeaway Price' THEN [SolNet] ELSE 0 END), 2) AS Takeaway, Round(Sum(CASE WHEN [TSaleE] = 'Delivery Price' THEN [SolNet] ELSE 0 END), 2) AS Delivery, Round(Sum([SolNet]), 2) AS STotal, Round(Sum([MVAT]), 2) AS SVAT, Round(Sum([SolH]), 2) AS NoVAT FROM Stock_F" & SWhere
                End If
                GDR = GSQLCmd.ExecuteReader
                ' An aggregate query without Group By returns one row, so a single Read is enough.
                GDR.Read()
                ' Each total is rounded to Users_Digits places before it is shown.
                NoVAT.Text = Math.Round(GDR("NoVAT"), Users_Digits)
                Cash.Text = Math.Round(GDR("SCash"), Users_Digits)
                Card.Text = Math.Round(GDR("SCard"), Users_Digits)
                Credit.Text = Math.Round(GDR("SCredit"), Users_Digits)
                Total.Text = Math.Round(GDR("STotal"), Users_Digits)
                VAT.Text = Math.Round(GDR("SVAT"), Users_Digits)
                Eatin.Text = Math.Round(GDR("Eatin"), Users_Digits)
                Takeaway.Text = Math.Round(GDR("Takeaway"), Users_Digits)
                Delivery.Text = Math.Round(GDR("Delivery"), Users_Digits)
                GDR.Close()
            ElseIf DatabaseType = 1 Then
                If Option1.Checked Then
                    ' Val turns the text columns into numbers in Access, in the same role as CAST
                    ' in the other dialects.
                    AccessCmd.CommandText = "Select Sum(Val([Money])) AS SCash, Sum([SolM]) AS SCard, Sum(Val([RMoney])) AS SCredit, Sum([Total]) AS STotal, Sum(Val([NoInv])) AS SVAT, Sum(Val([Code1])) AS Eatin, Sum(Val([Name1])) AS Takeaway, Sum(Val([Code2])) AS Delivery, Sum(Val([Name2])) AS NoVAT From [ACC_S]" & SWhere
                Else
                    AccessCmd.CommandText = "SELECT Round(Sum([SolD]), 2) AS SCash, Round(Sum([SolPay] - [SolD]), 2) AS SCard, Round(Sum([SolNet] - [SolPay]), 2) AS SCredit, Round(Sum(IIf([TSaleE] = 'Eat in Price', [SolNet], 0)), 2) AS Eatin, Round(Sum(IIf([TSaleE] = 'Takeaway Price', [SolNet], 0)), 2) AS Takeaway, Round(Sum(IIf([TSaleE] = 'Delivery Price', [SolNet], 0)), 2) AS Delivery, Round(Sum([SolNet]), 2) AS STotal, Round(Sum([MVAT]), 2) AS SVAT, Round(Sum([SolH]), 2) AS NoVAT FROM Stock_F" & SWhere
                End If
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                NoVAT.Text = Math.Round(AccessDR("NoVAT"), Users_Digits)
                Cash.Text = Math.Round(AccessDR("SCash"), Users_Digits)
                Card.Text = Math.Round(AccessDR("SCard"), Users_Digits)
                Credit.Text = Math.Round(AccessDR("SCredit"), Users_Digits)
                Total.Text = Math.Round(AccessDR("STotal"), Users_Digits)
                VAT.Text = Math.Round(AccessDR("SVAT"), Users_Digits)
                Eatin.Text = Math.Round(AccessDR("Eatin"), Users_Digits)
                Takeaway.Text = Math.Round(AccessDR("Takeaway"), Users_Digits)
                Delivery.Text = Math.Round(AccessDR("Delivery"), Users_Digits)
                AccessDR.Close()
            ElseIf DatabaseType = 2 Then
                If Option1.Checked Then
                    ' The DECIMAL scale comes from Users_Digits. For example, 2 gives DECIMAL(12,
                    ' 2), which allows up to 10 digits before the point.
                    MySQLCmd.CommandText = "Select Sum(CAST(Money AS DECIMAL(12, " & Users_Digits & "))) AS SCash, Sum(SolM) AS SCard, Sum(CAST(RMoney AS DECIMAL(12, " & Users_Digits & "))) AS SCredit, Sum(Total) AS STotal, Sum(CAST(NoInv AS DECIMAL(12, " & Users_Digits & "))) AS SVAT, Sum(CAST(Code1 AS DECIMAL(12, " & Users_Digits & "))) AS Eatin, Sum(CAST(Name1 AS DECIMAL(12, " & Users_Digits & "))) AS Takeaway, Sum(CAST(Code2 AS DECIMAL(12, " & Users_Digits & "))) AS Delivery, Sum(CAST(Name2 AS DECIMAL(12, " & Users_Digits & "))) AS NoVAT From ACC_S" & SWhere
                Else
                    MySQLCmd.CommandText = "SELECT Round(Sum(SolD), 2) AS SCash, Round(Sum(SolPay - SolD), 2) AS SCard, Round(Sum(SolNet - SolPay), 2) AS SCredit, Round(Sum(CASE WHEN TSaleE = 'Eat in Price' THEN SolNet ELSE 0 END), 2) AS Eatin, Round(Sum(CASE WHEN TSaleE = 'Takeaway Price' THEN SolNet ELSE 0 END), 2) AS Takeaway, Round(Sum(CASE WHEN TSaleE = 'Delivery Price' THEN SolNet ELSE 0 END), 2) AS Delivery, Round(Sum(SolNet), 2) AS STotal, Round(Sum(MVAT), 2) AS SVAT, Round(Sum(SolH), 2) AS NoVAT FROM Stock_F" & SWhere
                End If
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                NoVAT.Text = Math.Round(MyDR("NoVAT"), Users_Digits)
                Cash.Text = Math.Round(MyDR("SCash"), Users_Digits)
                Card.Text = Math.Round(MyDR("SCard"), Users_Digits)
                Credit.Text = Math.Round(MyDR("SCredit"), Users_Digits)
                Total.Text = Math.Round(MyDR("STotal"), Users_Digits)
                VAT.Text = Math.Round(MyDR("SVAT"), Users_Digits)
                Eatin.Text = Math.Round(MyDR("Eatin"), Users_Digits)
                Takeaway.Text = Math.Round(MyDR("Takeaway"), Users_Digits)
                Delivery.Text = Math.Round(MyDR("Delivery"), Users_Digits)
                MyDR.Close()
            End If
        Else
            ' With no rows, every field shows 0 and no totals query is run.
            TQty.Text = "Reports : 0"
            Cash.Text = "0"
            Card.Text = "0"
            Credit.Text = "0"
            Total.Text = "0"
            VAT.Text = "0"
            Eatin.Text = "0"
            Takeaway.Text = "0"
            Delivery.Text = "0"
            NoVAT.Text = "0"
        End If
        ' Each of the ten fields gets a tenth of SubTotal's width. For example, 1000 px gives 100
        ' each, and 1005 px gives 100.5, which the Integer assignment rounds to 100.
        TQty.Width = SubTotal.Width / 10
        Cash.Width = SubTotal.Width / 10
        Card.Width = SubTotal.Width / 10
        Credit.Width = SubTotal.Width / 10
        Total.Width = SubTotal.Width / 10
        VAT.Width = SubTotal.Width / 10
        Eatin.Width = SubTotal.Width / 10
        Takeaway.Width = SubTotal.Width / 10
        Delivery.Width = SubTotal.Width / 10
        NoVAT.Width = SubTotal.Width / 10
        Me.Cursor = Cursors.Default
    End Sub
    '=========================================================
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Runs on every cell-format event and sets the grid-wide styles each time, giving rows
        ' that alternate between cyan and white.
        DG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    '=========================================================
    Private Sub FrmIAE34_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' Escape closes the form, and F5 reloads with the current filter.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    '=========================================================
    Private Sub FrmIAE34_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Get_Dates runs with Is_SP False. The flag is then set True right before Flex_Ref, so
        ' this first load does not add the Number = 0 condition.
        Is_SP = False
        Get_Dates(FDate.Value, TDate.Value, "ACC_S")
        Is_SP = True
        Flex_Ref()
    End Sub
    '=========================================================
    Private Sub FrmIAE34_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Empties both tables when the form closes.
        DT1.Clear()
        DT2.Clear()
    End Sub
    '=========================================================
    Private Sub P01_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    '=========================================================
    Private Sub P02_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P02.Click
        ' Errors do not stop the loop. They are checked through Err.Number after each step, so one
        ' failing sale does not stop the others.
        On Error Resume Next
        Dim Answer As Short
        ' Nothing is deleted unless the user answers Yes.
        Answer = MsgBox("Are You Sure ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle)
        If Answer <> MsgBoxResult.Yes Then Exit Sub
        '=======================================================
        Dim DatS As New DataSet : DatS = New DataSet
        Dim DatSI As New SqlDataAdapter : DatSI = New SqlDataAdapter
        Dim DatSIE As New OleDbDataAdapter : DatSIE = New OleDbDataAdapter
        Dim DatSIM As New MySqlDataAdapter : DatSIM = New MySqlDataAdapter
        Me.Cursor = Cursors.WaitCursor
        ' Paired with Close_Net at the end, and the reload happens only after Close_Net.
        Open_Net()
        '=======================================================
        If DatabaseType = 0 Then
            ' Selects by date range and CodeInv >= 8 only. It does not use SWhere, so the NumInv
            ' text and the Number condition shown in the grid play no part in what gets deleted.
            DatSI = New SqlDataAdapter("SELECT * FROM [Stock_F] Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "' And [CodeInv] >= 8", GSQLConnection)
            DatSI.Fill(DatS, "Stock_F")
        ElseIf DatabaseType = 1 Then
            DatSIE = New OleDbDataAdapter("SELECT * FROM [Stock_F] Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "# And [CodeInv] >= 8", AccessConnection)
            DatSIE.Fill(DatS, "Stock_F")
        ElseIf DatabaseType = 2 Then
            DatSIM = New MySqlDataAdapter("SELECT * FROM Stock_F Where Date Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "' And CodeInv >= 8", MySQLConnection)
            DatSIM.Fill(DatS, "Stock_F")
        End If
        '=======================================================
        Dim w As Integer
        Dim W2 As Integer
        ' Each sale's lines are processed first, and its rows are deleted only if every step
        ' succeeded.
        For w = 0 To DatS.Tables("Stock_F").Rows.Count - 1
            T_NumRec = DatS.Tables("Stock_F").Rows(w).Item("Number").ToString
            ' Cleared so that an error from the previous sale does not mark this one as failed.
            Err.Clear()
            Dim RevFailed As Boolean = False
            If DatabaseType = 0 Then
                DatSI = New SqlDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & T_NumRec & " Order By [Num]", GSQLConnection)
                ' Fills the same "Stock_G" table in DatS each time. Because it is cleared after
                ' each sale, it only ever holds the current sale's lines.
                DatSI.Fill(DatS, "Stock_G")
            ElseIf DatabaseType = 1 Then
                DatSIE = New OleDbDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & T_NumRec & " Order By [Num]", AccessConnection)
                DatSIE.Fill(DatS, "Stock_G")
            ElseIf DatabaseType = 2 Then
                DatSIM = New MySqlDataAdapter("SELECT * FROM Stock_G Where Number = " & T_NumRec & " Order By Num", MySQLConnection)
                DatSIM.Fill(DatS, "Stock_G")
            End If
            If Err.Number <> 0 Then RevFailed = True
            For W2 = 0 To DatS.Tables("Stock_G").Rows.Count - 1
                ' Lines with an empty TypeE go to Remove_Items_Balance, which is given header
                ' values including SolOther and SolH. All other lines go to Remove_Items_Gather,
                ' which is given their Gather value.
                If DatS.Tables("Stock_G").Rows(W2).Item("TypeE").ToString = "" Then
                    Remove_Items_Balance(DatS.Tables("Stock_F").Rows(w).Item("NoInv").ToString, DatS.Tables("Stock_F").Rows(w).Item("Money").ToString, DatS.Tables("Stock_F").Rows(w).Item("SolM").ToString, DatS.Tables("Stock_F").Rows(w).Item("Total").ToString, DatS.Tables("Stock_F").Rows(w).Item("SolOther").ToString, DatS.Tables("Stock_F").Rows(w).Item("SolH").ToString, DatS.Tables("Stock_F").Rows(w).Item("Send").ToString, DatS.Tables("Stock_G").Rows(W2).Item("Code").ToString, DatS.Tables("Stock_G").Rows(W2).Item("Stock").ToString, DatS.Tables("Stock_G").Rows(W2).Item("Mensure").ToString, DatS.Tables("Stock_G").Rows(W2).Item("Color").ToString, DatS.Tables("Stock_G").Rows(W2).Item("Type").ToString, DatS.Tables("Stock_G").Rows(W2).Item("Qty").ToString, DatS.Tables("Stock_G").Rows(W2).Item("Total").ToString, DatS.Tables("Stock_G").Rows(W2).Item("SolRet").ToString, DatS.Tables("Stock_F").Rows(w).Item("Number").ToString)
                Else
                    Remove_Items_Gather(DatS.Tables("Stock_F").Rows(w).Item("NoInv").ToString, DatS.Tables("Stock_F").Rows(w).Item("Money").ToString, DatS.Tables("Stock_F").Rows(w).Item("SolM").ToString, DatS.Tables("Stock_F").Rows(w).Item("Send").ToString, DatS.Tables("Stock_G").Rows(W2).Item("Code").ToString, DatS.Tables("Stock_G").Rows(W2).Item("Stock").ToString, DatS.Tables("Stock_G").Rows(W2).Item("Mensure").ToString, DatS.Tables("Stock_G").Rows(W2).Item("Color").ToString, DatS.Tables("Stock_G").Rows(W2).Item("Type").ToString, DatS.Tables("Stock_G").Rows(W2).Item("Qty").ToString, DatS.Tables("Stock_G").Rows(W2).Item("Total").ToString, DatS.Tables("Stock_G").Rows(W2).Item("Gather").ToString, DatS.Tables("Stock_F").Rows(w).Item("Number").ToString)
                End If
                ' Under Resume Next, an error in either call shows up only through Err.Number, so
                ' it is recorded here for this sale.
                If Err.Number <> 0 Then RevFailed = True
            Next
            DatS.Tables("Stock_G").Clear()
            ' A sale whose lines were not all reversed keeps its rows.
            If Not RevFailed Then
                ' Removes the sale's Stock_D rows (never those with NumInv 0), then its header,
                ' then its lines, all keyed by T_NumRec.
                Data_Delete("Stock_D", " Where [NumInv] <> 0 And [NumInv] = " & T_NumRec)
                Data_Delete("Stock_F", " Where [Number] = " & T_NumRec)
                Data_Delete("Stock_G", " Where [Number] = " & T_NumRec)
            End If
        Next
        ' The dataset is emptied, and Flex_Ref runs after the connection work is closed, so the
        ' grid shows what is left after the deletions.
        DatS.Clear()
        Me.Cursor = Cursors.Default
        Close_Net()
        Flex_Ref()
    End Sub
    '=========================================================
    Private Sub P06_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P06.Click
        ' Header and Footer are read by ClassPrinterE when printing. The footer joins the count
        ' and the totals with four spaces between them.
        Header = "Z. Reports Table - From " & FDate.Value & " To " & TDate.Value
        Footer = TQty.Text & "    " & Cash.Text & "    " & Card.Text & "    " & Credit.Text & "    " & Eatin.Text & "    " & Takeaway.Text & "    " & Delivery.Text & "    " & Total.Text & "    " & VAT.Text & "    " & NoVAT.Text
        ClassPrinterE.Print_DataGridView(DG)
    End Sub
    '=========================================================
    Private Sub P07_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P07.Click
        ' Resets FDate and TDate through Get_Dates, then reloads. Is_SP is left as it is.
        Get_Dates(FDate.Value, TDate.Value, "ACC_S")
        Flex_Ref()
    End Sub
    '=========================================================
    Private Sub P09_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P09.Click
        ' Hands DG to the ExpExcelE form and shows it modally.
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub
    '=========================================================
    Private Sub NumInv_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles NumInv.KeyDown, FDate.KeyDown, TDate.KeyDown
        ' Pressing Enter in the NumInv, FDate or TDate field reloads with the new filter.
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub
    '=========================================================
    Private Sub Option1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Option1.CheckedChanged, Option2.CheckedChanged
        ' A change on either option reloads in the mode that is now selected.
        Flex_Ref()
    End Sub
    '=========================================================

End Class
