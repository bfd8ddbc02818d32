' Shows a table of daily sales reports for a date range and an optional invoice-number filter,
' reading from SQL Server, Access or MySQL depending on DatabaseType. Flex_Ref drives every view:
' Reading_Record builds the shared WHERE text into SWhere, Flex_Ref loads either one row per
' report from ACC_S or one row per day from Stock_F into the grid, then runs a second query over
' the same filter for the totals labels. The load, key, button and option handlers all end by
' calling Flex_Ref, so the grid and totals always come from the same SWhere. P02 reverses and
' deletes the stock records in the date range.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public Class FrmIAA34

    Dim Ok As Boolean = False
    ''' <summary>
    ''' Filter text written by Reading_Record and reused by both the grid query and the totals query
    ''' in Flex_Ref, so the two always cover the same rows.
    ''' </summary>
    Dim SWhere As String = ""
    ''' <summary>
    ''' DT1 holds the per-report rows from ACC_S; DT2 holds the per-day rows grouped from Stock_F.
    ''' Only one is bound to the grid at a time.
    ''' </summary>
    Dim DT1 As New DataTable
    Dim DT2 As New DataTable

    ''' <summary>
    ''' Builds the WHERE clause into the caller's variable through ByRef. Access needs # around
    ''' dates while SQL Server and MySQL take quoted strings, and both ends of Between are
    ''' inclusive.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next

        If DatabaseType = 0 Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = 1 Then
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = 2 Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        End If

        Dim SNumInv As String = NumInv.Text
        ' Backslashes are doubled only for MySQL, and this comes before the quote doubling. For
        ' example, NumInv O'B becomes Like '%O''B%'. An empty box gives Like '%%', which matches
        ' every non-null NumInv.
        If DatabaseType = 2 Then SNumInv = SNumInv.Replace("\", "\\")
        SNumInv = SNumInv.Replace("'", "''")
        SS = SS & " And [NumInv] Like '%" & SNumInv & "%'"
        ' Is_SP is false only while Load runs Get_Dates, so in normal use this extra Number = 0
        ' condition is not added.
        If Is_SP = False Then SS = SS & " And [Number] = 0"
        ' The MySQL rewrite runs only after every piece, bracketed names included, has been
        ' appended.
        If DatabaseType = 2 Then SS = Replace_MySql(SS)
    End Sub

    Private Sub S_Enabled()
        On Error Resume Next
        ' Printing and Excel export are only offered when the grid has rows.
        If DG.RowCount > 0 Then P06.Enabled = True Else P06.Enabled = False
        If DG.RowCount > 0 Then P09.Enabled = True Else P09.Enabled = False

        ' The delete button and its separator follow ELVIZA22.
        P02.Visible = ELVIZA22
        ToolStripSeparator2.Visible = ELVIZA22
    End Sub
    ''' <summary>
    ''' Reloads the grid and totals for the current dates, invoice text and view option. It rebuilds
    ''' SWhere first, then unbinds the grid and empties both tables before loading fresh rows.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        Reading_Record(SWhere)

        DG.DataBindings.Clear()
        DG.DataMember = ""

        DT1.Clear()
        DG.ClearSelection()
        ' The grid is unbound before DT2 is cleared, so clearing does not act on a table the grid
        ' is still showing.
        DG.DataSource = Nothing

        DT2.Clear()

        If DatabaseType = 0 Then
            ' Option1 lists each ACC_S row as stored. The other option groups Stock_F by Date and
            ' derives the payment split.
            If Option1.Checked = True Then
                GSQLCmd = New SqlCommand("SELECT [Number], [NumInv], [Date], [Money], [SolM], [RMoney], [Code1], [Name1], [Code2], [Total], [NoInv], [Name2] FROM ACC_S" & SWhere & " Order By [Date]", GSQLConnection)
                GDR = GSQLCmd.ExecuteReader
                DT1.Load(GDR)
                DG.DataSource = DT1
                GDR.Close()
                S_Enabled()
            Else
                ' Per day, cash is Sum(SolD), card is SolPay minus SolD and on-account is SolNet
                ' minus SolPay. For example, SolNet 100, SolPay 80 and SolD 50 give cash 50, card
                ' 30 and account 20, which add back to the 100 in STotal. Service type is split by
                ' exact TSaleE text.
                GSQLCmd = New SqlCommand("SELECT Max([Number]) AS MNumber, Count([NumInv]) AS CNumInv, [Date], Round(Sum([SolD]), 2) AS SCash, Round(Sum([SolPay] - [SolD]), 2) AS SCredit, Round(Sum([SolNet] - [SolPay]), 2) AS SDebit, Round(Sum(CASE WHEN [TSaleE] = 'Eat in Price' THEN [SolNet] ELSE 0 END), 2) AS SEatin, Round(Sum(CASE WHEN [TSaleE] = 'Takeaway Price' THEN [SolNet] ELSE 0 END), 2) AS STakeaway, Round(Sum(CASE WHEN [TSaleE] = 'Delivery Price' THEN [SolNet] ELSE 0 END), 2) AS SDelivery, Round(Sum([SolNet]), 2) AS STotal, Round(Sum([MVAT]), 2) AS SMVAT, Round(Sum([SolH]), 2) AS SSolH FROM Stock_F" & SWhere & " Group By [Date] Order By [Date]", GSQLConnection)
                GDR = GSQLCmd.ExecuteReader
                DT2.Load(GDR)
                DG.DataSource = DT2
                GDR.Close()
                S_Enabled()
            End If
        ElseIf DatabaseType = 1 Then
            If Option1.Checked = True Then
                AccessCmd = New OleDbCommand("SELECT [Number], [NumInv], [Date], [Money], [SolM], [RMoney], [Code1], [Name1], [Code2], [Total], [NoInv], [Name2] FROM ACC_S" & SWhere & " Order By [Date]", AccessConnection)
                AccessDR = AccessCmd.ExecuteReader
                DT1.Load(AccessDR)
                DG.DataSource = DT1
                AccessDR.Close()
                S_Enabled()
            Else
                ' Same daily grouping as the SQL Server branch, with IIf in place of CASE because
                ' this runs through OleDb on Access.
                AccessCmd = New OleDbCommand("SELECT Max([Number]) AS MNumber, Count([NumInv]) AS CNumInv, [Date], Round(Sum([SolD]), 2) AS SCash, Round(Sum([SolPay] - [SolD]), 2) AS SCredit, Round(Sum([SolNet] - [SolPay]), 2) AS SDebit, Round(Sum(IIf([TSaleE] = 'Eat in Price', [SolNet], 0)), 2) AS SEatin, Round(Sum(IIf([TSaleE] = 'Takeaway Price', [SolNet], 0)), 2) AS STakeaway, Round(Sum(IIf([TSaleE] = 'Delivery Price', [SolNet], 0)), 2) AS SDelivery, Round(Sum([SolNet]), 2) AS STotal, Round(Sum([MVAT]), 2) AS SMVAT, Round(Sum([SolH]), 2) AS SSolH FROM Stock_F" & SWhere & " Group By [Date] Order By [Date]", AccessConnection)
                AccessDR = AccessCmd.ExecuteReader
                DT2.Load(AccessDR)
                DG.DataSource = DT2
                AccessDR.Close()
                S_Enabled()
            End If
        ElseIf DatabaseType = 2 Then
            If Option1.Checked = True Then
                MySQLCmd = New MySqlCommand("SELECT Number, NumInv, Date, Money, SolM, RMoney, Code1, Name1, Code2, Total, NoInv, Name2 FROM ACC_S" & SWhere & " Order By Date", MySQLConnection)
                MyDR = MySQLCmd.ExecuteReader
                DT1.Load(MyDR)
                DG.DataSource = DT1
                MyDR.Close()
                S_Enabled()
            Else
                ' MySQL form of the daily grouping, with unbracketed column names.
                MySQLCmd = New MySqlCommand("SELECT Max(Number) AS MNumber, Count(NumInv) AS CNumInv, Date, Round(Sum(SolD), 2) AS SCash, Round(Sum(SolPay - SolD), 2) AS SCredit, Round(Sum(SolNet - SolPay), 2) AS SDebit, Round(Sum(CASE WHEN TSaleE = 'Eat in Price' THEN SolNet ELSE 0 END), 2) AS SEatin, Round(Sum(CASE WHEN TSaleE = 'Takeaway Price' THEN SolNet ELSE 0 END), 2) AS STakeaway, Round(Sum(CASE WHEN TSaleE = 'Delivery Price' THEN SolNet ELSE 0 END), 2) AS SDelivery, Round(Sum(SolNet), 2) AS STotal, Round(Sum(MVAT), 2) AS SMVAT, Round(Sum(SolH), 2) AS SSolH FROM Stock_F" & SWhere & " Group By Date Order By Date", MySQLConnection)
                MyDR = MySQLCmd.ExecuteReader
                DT2.Load(MyDR)
                DG.DataSource = DT2
                MyDR.Close()
                S_Enabled()
            End If
        End If

        ' Headers are set by position, and both query shapes return twelve columns in matching
        ' order. Index 0 is Number or MNumber, index 1 is NumInv or the per-day count, index 2 is
        ' Date, and so on up to index 11.
        DG.Columns(1).HeaderText = "رقم التقرير"
        DG.Columns(2).HeaderText = "تاريخ التقرير"
        DG.Columns(3).HeaderText = "نقداً"
        DG.Columns(4).HeaderText = "بطاقة إئتمان"
        DG.Columns(5).HeaderText = "على الحساب"
        DG.Columns(6).HeaderText = "طاولات"
        DG.Columns(7).HeaderText = "سفري"
        DG.Columns(8).HeaderText = "توصيل"
        DG.Columns(9).HeaderText = "الإجمالي"
        DG.Columns(10).HeaderText = "الضريبة"
        ' Column 11 is Name2 in the per-report view and Sum(SolH) in the daily view, so its
        ' caption and the NoVAT tooltip change with the option.
        If Option1.Checked = True Then
            NoVAT.ToolTipText = "الإجمالي بدون ضريبة"
            DG.Columns(11).HeaderText = "بدون ضريبة"
        Else
            NoVAT.ToolTipText = "إجمالي الحسم"
            DG.Columns(11).HeaderText = "إجمالي الحسم"
        End If

        ' The hidden column 0 carries the record number. Column 1 absorbs the width left over
        ' after the fixed 80-pixel columns.
        DG.Columns(0).Visible = False
        DG.Columns(2).Width = 80
        DG.Columns(3).Width = 80
        DG.Columns(4).Width = 80
        DG.Columns(5).Width = 80
        DG.Columns(6).Width = 80
        DG.Columns(7).Width = 80
        DG.Columns(8).Width = 80
        DG.Columns(9).Width = 80
        DG.Columns(10).Width = 80
        DG.Columns(11).Width = 80
        DG.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        ' Totals are only queried when rows exist. With an empty grid, every label is set to 0
        ' without touching the database.
        If DG.RowCount > 0 Then
            TQty.Text = "التقارير : " & DG.Rows.Count
            ' Labels are blanked first. If a sum comes back as DBNull, Math.Round fails and On
            ' Error Resume Next skips that assignment, so the label stays blank instead of showing
            ' the previous value.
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
                If Option1.Checked = True Then
                    ' The command object from the grid load is reused with new text on the same
                    ' connection. In the per-report view the text-held amounts are cast to float
                    ' before summing. The aliases reuse the daily view's names, so SCard here is
                    ' Sum(SolM).
                    GSQLCmd.CommandText = "Select Sum(CAST([Money] AS float)) AS SCash, Sum([SolM]) AS SCard, Sum(CAST([RMoney] AS float)) AS SCredit, Sum([Total]) AS STotal, Sum(CAST([NoInv] AS float)) AS SVAT, Sum(CAST([Code1] AS float)) AS Eatin, Sum(CAST([Name1] AS float)) AS Takeaway, Sum(CAST([Code2] AS float)) AS Delivery, Sum(CAST([Name2] AS float)) AS NoVAT From [ACC_S]" & SWhere
                Else
                    GSQLCmd.CommandText = "Select Round(Sum([SolD]), 2) AS SCash, Round(Sum([SolPay] - [SolD]), 2) AS SCard, Round(Sum([SolNet] - [SolPay]), 2) AS SCredit, Round(Sum(CASE WHEN [TSaleE] = 'Eat in Price' THEN [SolNet] ELSE 0 END), 2) AS Eatin, Round(Sum(CASE WHEN [TSaleE] = 'Takeaway Price' THEN [SolNet] ELSE 0 END), 2) AS Takeaway, Round(Sum(CASE WHEN [TSaleE] = 'Delivery Price' THEN [SolNet] ELSE 0 END), 2) AS Delivery, Round(Sum([SolNet]), 2) AS STotal, Round(Sum([MVAT]), 2) AS SVAT, Round(Sum([SolH]), 2) AS NoVAT FROM Stock_F" & SWhere
                End If

                GDR = GSQLCmd.ExecuteReader
                GDR.Read()

                ' Every sum is rounded again to the user's Users_Digits decimal places for
                ' display. The daily query has already rounded to 2 places in SQL.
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
                If Option1.Checked = True Then
                    ' Access sums the text-held columns through Val, which reads the leading
                    ' number of each value.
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
                If Option1.Checked = True Then
                    ' MySQL casts each text-held column to DECIMAL with Users_Digits decimal
                    ' places, spliced into the SQL. With Users_Digits 3 this gives DECIMAL(12, 3),
                    ' which allows nine digits before the point.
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
            TQty.Text = "التقارير : 0"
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

        ' The ten labels share the SubTotal strip in equal tenths. A 1000-pixel strip gives each
        ' label 100 pixels.
        TQty.Width = Math.Round(SubTotal.Width / 10)
        Cash.Width = Math.Round(SubTotal.Width / 10)
        Card.Width = Math.Round(SubTotal.Width / 10)
        Credit.Width = Math.Round(SubTotal.Width / 10)
        Total.Width = Math.Round(SubTotal.Width / 10)
        VAT.Width = Math.Round(SubTotal.Width / 10)
        Eatin.Width = Math.Round(SubTotal.Width / 10)
        Takeaway.Width = Math.Round(SubTotal.Width / 10)
        Delivery.Width = Math.Round(SubTotal.Width / 10)
        NoVAT.Width = Math.Round(SubTotal.Width / 10)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs for every cell painted. It sets cyan as the default row colour and white for alternate
    ''' rows across the whole grid, not just the formatted cell.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub FrmIAA34_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Is_SP is cleared only around Get_Dates, which receives both date pickers and the ACC_S table
    ''' name. It is restored before the first load, so the Number = 0 condition in Reading_Record
    ''' does not apply to that load.
    ''' </summary>
    Private Sub FrmIAA34_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False
        Get_Dates(FDate.Value, TDate.Value, "ACC_S")
        Is_SP = True
        Flex_Ref()
    End Sub

    Private Sub FrmIAA34_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Emptying both tables on close releases the loaded rows along with the form.
        DT1.Clear()
        DT2.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Deletes every Stock_F record in the date range with CodeInv 8 or above, after confirmation.
    ''' It filters only on FDate and TDate, not on the invoice text or the view option. Each
    ''' record's item lines are reversed before its rows are deleted.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P02.Click
        On Error Resume Next
        If MsgBox("هل أنت متأكد ؟", MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            Dim DS As New DataSet
            Dim DA As SqlDataAdapter
            Dim DA1 As OleDbDataAdapter
            Dim MyDA As MySqlDataAdapter

            Me.Cursor = Cursors.WaitCursor
            ' Open_Net runs before any adapter fills, and Close_Net only after the last delete.
            ' Flex_Ref then reloads the grid once the connection step is done.
            Open_Net()
            Dim i, k As Integer

            If DatabaseType = 0 Then
                DA = New SqlDataAdapter("SELECT * FROM [Stock_F] Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "' And [CodeInv] >= 8", GSQLConnection)
                DA.Fill(DS, "Stock_F")
            ElseIf DatabaseType = 1 Then
                DA1 = New OleDbDataAdapter("SELECT * FROM [Stock_F] Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "# And [CodeInv] >= 8", AccessConnection)
                DA1.Fill(DS, "Stock_F")
            ElseIf DatabaseType = 2 Then
                MyDA = New MySqlDataAdapter("SELECT * FROM Stock_F Where Date Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "' And CodeInv >= 8", MySQLConnection)
                MyDA.Fill(DS, "Stock_F")
            End If
            For i = 0 To DS.Tables("Stock_F").Rows.Count - 1
                ' Err is reset per record, so a failure while reversing one record blocks only
                ' that record's deletion.
                Err.Clear()
                ' T_NumRec holds the current record number and is spliced into every per-record
                ' query and delete below.
                T_NumRec = DS.Tables("Stock_F").Rows(i).Item("Number").ToString

                If DatabaseType = 0 Then
                    DA = New SqlDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & T_NumRec & " Order By [Num]", GSQLConnection)
                    DA.Fill(DS, "Stock_G")
                ElseIf DatabaseType = 1 Then
                    DA1 = New OleDbDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & T_NumRec & " Order By [Num]", AccessConnection)
                    DA1.Fill(DS, "Stock_G")
                ElseIf DatabaseType = 2 Then
                    MyDA = New MySqlDataAdapter("SELECT * FROM Stock_G Where Number = " & T_NumRec & " Order By Num", MySQLConnection)
                    MyDA.Fill(DS, "Stock_G")
                End If

                For k = 0 To DS.Tables("Stock_G").Rows.Count - 1
                    ' Lines with an empty TypeE go through Remove_Items_Balance, which also gets
                    ' the header's Total, SolOther and SolH and the line's SolRet. Other lines go
                    ' through Remove_Items_Gather, which also gets the line's Gather value.
                    If DS.Tables("Stock_G").Rows(k).Item("TypeE").ToString = "" Then
                        Remove_Items_Balance(DS.Tables("Stock_F").Rows(i).Item("NoInv").ToString, DS.Tables("Stock_F").Rows(i).Item("Money").ToString, DS.Tables("Stock_F").Rows(i).Item("SolM").ToString, DS.Tables("Stock_F").Rows(i).Item("Total").ToString, DS.Tables("Stock_F").Rows(i).Item("SolOther").ToString, DS.Tables("Stock_F").Rows(i).Item("SolH").ToString, DS.Tables("Stock_F").Rows(i).Item("Send").ToString, DS.Tables("Stock_G").Rows(k).Item("Code").ToString, DS.Tables("Stock_G").Rows(k).Item("Stock").ToString, DS.Tables("Stock_G").Rows(k).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(k).Item("Color").ToString, DS.Tables("Stock_G").Rows(k).Item("Type").ToString, DS.Tables("Stock_G").Rows(k).Item("Qty").ToString, DS.Tables("Stock_G").Rows(k).Item("Total").ToString, DS.Tables("Stock_G").Rows(k).Item("SolRet").ToString, DS.Tables("Stock_F").Rows(i).Item("Number").ToString)
                    Else
                        Remove_Items_Gather(DS.Tables("Stock_F").Rows(i).Item("NoInv").ToString, DS.Tables("Stock_F").Rows(i).Item("Money").ToString, DS.Tables("Stock_F").Rows(i).Item("SolM").ToString, DS.Tables("Stock_F").Rows(i).Item("Send").ToString, DS.Tables("Stock_G").Rows(k).Item("Code").ToString, DS.Tables("Stock_G").Rows(k).Item("Stock").ToString, DS.Tables("Stock_G").Rows(k).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(k).Item("Color").ToString, DS.Tables("Stock_G").Rows(k).Item("Type").ToString, DS.Tables("Stock_G").Rows(k).Item("Qty").ToString, DS.Tables("Stock_G").Rows(k).Item("Total").ToString, DS.Tables("Stock_G").Rows(k).Item("Gather").ToString, DS.Tables("Stock_F").Rows(i).Item("Number").ToString)
                    End If
                Next
                ' Fill appends to an existing table, so without this clear the next record's loop
                ' would see this record's lines again.
                DS.Tables("Stock_G").Clear()
                ' Only when every reversal for this record succeeded are its Stock_D, Stock_F and
                ' Stock_G rows removed. Stock_D also requires a non-zero NumInv.
                If Err.Number = 0 Then
                    Data_Delete("Stock_D", " Where [NumInv] <> 0 And [NumInv] = " & T_NumRec)
                    Data_Delete("Stock_F", " Where [Number] = " & T_NumRec)
                    Data_Delete("Stock_G", " Where [Number] = " & T_NumRec)
                End If
            Next

            DS.Clear()
            Me.Cursor = Cursors.Default
            Close_Net()
            Flex_Ref()
        End If
    End Sub

    Private Sub P06_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Header and Footer are shared values read by the printer class, so they must be set
        ' before Print_DataGridView. The footer joins the ten totals labels, separated by four
        ' spaces, in the order shown.
        Header = "جدول التقارير اليومية - خلال الفترة من " & FDate.Value & " ولغاية " & TDate.Value
        Footer = TQty.Text & "    " & Cash.Text & "    " & Card.Text & "    " & Credit.Text & "    " & Eatin.Text & "    " & Takeaway.Text & "    " & Delivery.Text & "    " & Total.Text & "    " & VAT.Text & "    " & NoVAT.Text
        ClassPrinterA.Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        ' Calls Get_Dates again on both date pickers and reloads, without changing Is_SP as Load
        ' does.
        Get_Dates(FDate.Value, TDate.Value, "ACC_S")
        Flex_Ref()
    End Sub

    Private Sub P09_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P09.Click
        ' The export form receives this grid before it opens as a dialog owned by this form.
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Pressing Enter in the invoice box or either date picker applies the filter at once.
    ''' </summary>
    Private Sub NumInv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumInv.KeyDown, TDate.KeyDown, FDate.KeyDown
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' A change to either view option rebuilds the grid in the other shape, along with its headers
    ''' and totals.
    ''' </summary>
    Private Sub Option1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Option1.CheckedChanged, Option2.CheckedChanged
        Flex_Ref()
    End Sub

End Class
