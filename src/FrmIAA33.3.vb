Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Partial Public Class FrmIAA33
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills DG either from a saved invoice or by rebuilding the summary from stock records. Grid
    ''' columns are 0 service label, 1 name, 2 amount, 3 VAT or code, 4 payment label, 5 service
    ''' code and 6 payment code.
    ''' </summary>
    Private Sub Ref()
        ' Every failing statement is skipped and the next one runs, so a failed query leaves a
        ' partial grid and Is_SP still ends up True.
        On Error Resume Next
        Dim i As Integer
        Dim n As String
        Dim BB As Integer
        Dim NCode As Integer
        Dim Jk, Jl As Boolean
        Dim PP As String
        Dim Ii1, J, CountRow As Integer
        Dim SCodeInv As String
        Dim NSol As String
        Dim MSol As String
        Dim I44 As Double
        Dim I55 As Double
        Dim I66 As Double

        ' The bound is read once and each pass removes row 0, so every starting row goes; removing
        ' at i would skip every other row.
        With DG
            For i = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next
        End With
        DG_Size()

        ' Is_SP stays False while the grid is being rebuilt and is set back to True at the end.
        Is_SP = False
        ' Which path runs depends only on whether ACC_S has a record for this NumInv. If it does,
        ' the saved lines are shown as stored; otherwise the summary is rebuilt from stock
        ' records.
        Read_To_DataSet("SELECT * FROM [ACC_S] Where [NumInv] = '" & NumInv.Text.Replace("'", "''") & "'", "ACC_S", DS)
        If DS.Tables("ACC_S").Rows.Count > 0 Then
            T_NumRec = DS.Tables("ACC_S").Rows(0).Item("Number").ToString
            SDate.Value = DS.Tables("ACC_S").Rows(0).Item("Date").ToString
            ' Number goes into the SQL unquoted, so it must be numeric text. Order By NumDoc keeps
            ' the saved line order.
            Read_To_DataSet("SELECT * FROM [Stock_J] Where [NumInv] = " & DS.Tables("ACC_S").Rows(0).Item("Number").ToString & " Order By [NumDoc]", "Stock_J", DS)
            For J = 0 To DS.Tables("Stock_J").Rows.Count - 1
                With DG
                    ' The grid was emptied at the start and gains one row per pass, so grid row J
                    ' pairs with Stock_J row J.
                    .RowCount = .RowCount + 1
                    ' CCode is compared as text, so "8" without the leading zero leaves column 0
                    ' empty.
                    If DS.Tables("Stock_J").Rows(J).Item("CCode").ToString = "08" Then
                        .Item(0, J).Value = "طاولات"
                    ElseIf DS.Tables("Stock_J").Rows(J).Item("CCode").ToString = "09" Then
                        .Item(0, J).Value = "سفري"
                    ElseIf DS.Tables("Stock_J").Rows(J).Item("CCode").ToString = "10" Then
                        .Item(0, J).Value = "توصيل"
                    End If
                    .Item(1, J).Value = DS.Tables("Stock_J").Rows(J).Item("Note").ToString
                    .Item(2, J).Value = DS.Tables("Stock_J").Rows(J).Item("Payment").ToString
                    .Item(3, J).Value = DS.Tables("Stock_J").Rows(J).Item("Code").ToString
                    ' The 0/1/2 codes and their labels match what the rebuild path writes into
                    ' columns 6 and 4. Column 5 carries the same service code, and column 3 takes
                    ' the Code field where the rebuild puts the VAT value, so both paths give the
                    ' grid the same shape.
                    If DS.Tables("Stock_J").Rows(J).Item("NumCode").ToString = 0 Then
                        .Item(4, J).Value = "نقداً"
                    ElseIf DS.Tables("Stock_J").Rows(J).Item("NumCode").ToString = 1 Then
                        .Item(4, J).Value = "بطاقة إئتمان"
                    ElseIf DS.Tables("Stock_J").Rows(J).Item("NumCode").ToString = 2 Then
                        .Item(4, J).Value = "على الحساب"
                    End If
                    .Item(5, J).Value = DS.Tables("Stock_J").Rows(J).Item("CCode").ToString
                    .Item(6, J).Value = DS.Tables("Stock_J").Rows(J).Item("NumCode").ToString
                End With
            Next
            DS.Tables("Stock_J").Clear()
        Else
            ' MSol and NSol start empty, so the first DT row always starts a new block, since the
            ' label expression never yields an empty string.
            Ii1 = -1
            NSol = ""
            Jk = False
            NCode = 0
            MSol = ""
            Jl = False

            ' The queries below append " And ..." to SWhere, so after Reading_Record it must
            ' already hold a Where clause.
            Reading_Record(SWhere)
            ' DatabaseType 0 is SQL Server, 1 is Access and 2 is MySQL, as the connections below
            ' show. Access has no CASE, so it uses IIf.
            If DatabaseType = 0 Or DatabaseType = 2 Then
                ' Users_Check(33) chooses whether GG_Total is multiplied or divided by SolM.
                ' GG_Total 12.5 with SolM 2 gives 25 in the first case and 6.25 in the second.
                ' Only rows with QtyIn = 0 and a NoInv other than 'أول المدة' count toward SumOut.
                If Users_Check(33) Then
                    STable = "[SGroup], Round(Sum(CASE WHEN [NoInv] <> 'أول المدة' And [QtyIn] = 0 THEN GG_Total * [SolM] ELSE 0 END), " & Users_Digits & ") AS SumOut"
                Else
                    STable = "[SGroup], Round(Sum(CASE WHEN [NoInv] <> 'أول المدة' And [QtyIn] = 0 THEN GG_Total / [SolM] ELSE 0 END), " & Users_Digits & ") AS SumOut"
                End If
            ElseIf DatabaseType = 1 Then
                If Users_Check(33) Then
                    STable = "[SGroup], Round(Sum(IIf([NoInv] <> 'أول المدة' And [QtyIn] = 0, GG_Total * [SolM], 0)), " & Users_Digits & ") AS SumOut"
                Else
                    STable = "[SGroup], Round(Sum(IIf([NoInv] <> 'أول المدة' And [QtyIn] = 0, GG_Total / [SolM], 0)), " & Users_Digits & ") AS SumOut"
                End If
            End If
            If DatabaseType = 0 Or DatabaseType = 2 Then
                ' The label is built in SQL so that rows group and sort by it. Any CodeInv other
                ' than 8 and 9 falls under توصيل.
                STable = STable & ", CASE WHEN [CodeInv] = 8 THEN 'طاولات' WHEN [CodeInv] = 9 THEN 'سفري' ELSE 'توصيل' END AS SCodeInv"
            ElseIf DatabaseType = 1 Then
                STable = STable & ", IIf([CodeInv] = 8, 'طاولات', IIf ([CodeInv] = 9, 'سفري', 'توصيل')) AS SCodeInv"
            End If
            ' PayE and VAT are both selected and grouped, so each DT row stands for one group,
            ' service, payment method and VAT rate.
            STable = STable & ", [CodeInv], [PayE], [VAT]"
            ' For MySQL the select list is passed through Replace_MySql, and the same is done to
            ' the Group By below.
            If DatabaseType = 2 Then STable = Replace_MySql(STable)

            ' The Group By repeats the label expression instead of the SCodeInv alias because SQL
            ' Server and Access do not accept a select alias there. Keep it identical to the one
            ' in STable.
            If DatabaseType = 0 Or DatabaseType = 2 Then
                SGroupBy = " Group By [SGroup], CASE WHEN [CodeInv] = 8 THEN 'طاولات' WHEN [CodeInv] = 9 THEN 'سفري' ELSE 'توصيل' END, [CodeInv], [PayE], [VAT]"
            ElseIf DatabaseType = 1 Then
                SGroupBy = " Group By [SGroup], IIf([CodeInv] = 8, 'طاولات', IIf([CodeInv] = 9, 'سفري', 'توصيل')), [CodeInv], [PayE], [VAT]"
            End If
            If DatabaseType = 2 Then SGroupBy = Replace_MySql(SGroupBy)

            If DatabaseType = 0 Then
                ' The Order By here is what the block detection further down depends on; keep
                ' CodeInv and PayE as its leading keys.
                GSQLCmd = New SqlCommand("SELECT " & STable & " FROM Stock_F_G" & SWhere & " And TypeE = ''" & SGroupBy & " Order By [CodeInv], [PayE], [SGroup]", GSQLConnection)
                GDR = GSQLCmd.ExecuteReader()
                DT.Load(GDR)
                GDR.Close()
            ElseIf DatabaseType = 1 Then
                AccessCmd = New OleDbCommand("SELECT " & STable & " FROM Stock_F_G" & SWhere & " And TypeE = ''" & SGroupBy & " Order By [CodeInv], [PayE], [SGroup]", AccessConnection)
                AccessDR = AccessCmd.ExecuteReader()
                DT.Load(AccessDR)
                AccessDR.Close()
            ElseIf DatabaseType = 2 Then
                ' This Order By does not pass through Replace_MySql, so it is written without the
                ' square brackets that MySQL would reject.
                MySQLCmd = New MySqlCommand("SELECT " & STable & " FROM Stock_F_G" & SWhere & " And TypeE = ''" & SGroupBy & " Order By CodeInv, PayE, SGroup", MySQLConnection)
                MyDR = MySQLCmd.ExecuteReader()
                DT.Load(MyDR)
                MyDR.Close()
            End If

            For BB = 0 To DT.Rows.Count - 1
                ' NCode is taken from the row where the service label changes, and the totals
                ' query uses it for the whole block.
                If MSol <> DT.Rows(BB).Item("SCodeInv").ToString Then
                    MSol = DT.Rows(BB).Item("SCodeInv").ToString
                    NCode = DT.Rows(BB).Item("CodeInv").ToString
                End If
                If NSol <> DT.Rows(BB).Item("PayE").ToString Then NSol = DT.Rows(BB).Item("PayE").ToString

                ' The grid shows Stock_W's UserName for the group when one is set, and the SGroup
                ' text otherwise. The merge test below uses this display name.
                n = DT.Rows(BB).Item("SGroup").ToString
                Read_To_DataSet("SELECT * FROM Stock_W Where [Name] = '" & n.Replace("'", "''") & "'", "Stock_W", DS)
                If DS.Tables("Stock_W").Rows.Count > 0 Then
                    If Not (DS.Tables("Stock_W").Rows(0).Item("UserName").ToString = "") Then
                        n = DS.Tables("Stock_W").Rows(0).Item("UserName").ToString
                    End If
                End If
                ' Emptied after each lookup so that the Rows.Count test on the next pass depends
                ' only on that pass's query.
                DS.Tables("Stock_W").Clear()

                Jl = False
                SCodeInv = ""
                ' PayE values other than Cash, Credit and Debit leave this label empty and leave
                ' columns 4 and 6 unset below.
                If DT.Rows(BB).Item("PayE").ToString = "Cash" Then SCodeInv = "نقداً"
                If DT.Rows(BB).Item("PayE").ToString = "Credit" Then SCodeInv = "بطاقة إئتمان"
                If DT.Rows(BB).Item("PayE").ToString = "Debit" Then SCodeInv = "على الحساب"

                ' DT rows are already unique per SGroup, service, CodeInv, PayE and VAT. A match
                ' can only arise when n, after the UserName substitution, equals a name already in
                ' the grid, as when two groups share one UserName. Their amounts then add up in
                ' column 2 instead of making two rows. The VAT and CodeInv tests compare text to
                ' numbers, so "5" and 5 count as equal.
                For CountRow = 0 To DG.RowCount - 1
                    If n = DG.Item(1, CountRow).Value And SCodeInv = DG.Item(4, CountRow).Value And DT.Rows(BB).Item("SCodeInv").ToString = DG.Item(0, CountRow).Value And DT.Rows(BB).Item("VAT").ToString = Val(DG.Item(3, CountRow).Value) And DT.Rows(BB).Item("CodeInv").ToString = Val(DG.Item(5, CountRow).Value) Then
                        Ii1 = CountRow
                        Jl = True : Exit For
                    End If
                Next
                If Jl = False Then
                    With DG
                        .RowCount = .RowCount + 1
                        Ii1 = DG.RowCount - 1
                    End With
                End If

                With DG
                    .Item(1, Ii1).Value = n
                    .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                    ' Val of an empty new cell is 0, so a new row starts from SumOut, while a
                    ' matched row adds to its amount. With Users_Digits 2, 10.25 plus 4.5 gives
                    ' 14.75.
                    .Item(2, Ii1).Value = Math.Round(Val(.Item(2, Ii1).Value) + Val(DT.Rows(BB).Item("SumOut").ToString), Users_Digits)
                    .Item(3, Ii1).Value = DT.Rows(BB).Item("VAT").ToString
                    If DT.Rows(BB).Item("PayE").ToString = "Cash" Then
                        .Item(4, Ii1).Value = "نقداً"
                        .Item(6, Ii1).Value = 0
                    ElseIf DT.Rows(BB).Item("PayE").ToString = "Credit" Then
                        .Item(4, Ii1).Value = "بطاقة إئتمان"
                        .Item(6, Ii1).Value = 1
                    ElseIf DT.Rows(BB).Item("PayE").ToString = "Debit" Then
                        .Item(4, Ii1).Value = "على الحساب"
                        .Item(6, Ii1).Value = 2
                    End If
                    ' Column 5 holds the service code as the two-digit text that the saved path
                    ' reads from CCode.
                    If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                        .Item(5, Ii1).Value = "08"
                    ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                        .Item(5, Ii1).Value = "09"
                    ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                        .Item(5, Ii1).Value = "10"
                    End If
                End With

                ' Jk marks the last row of a run that shares one service label and one PayE, found
                ' by looking one row ahead. This depends on the Order By CodeInv, PayE keeping
                ' each run together. If a run were split, the totals query would run again for the
                ' same pair, and its discount, tax and settlement rows would appear twice.
                If BB + 1 = DT.Rows.Count Then
                    Jk = True
                Else
                    If MSol <> DT.Rows(BB + 1).Item("SCodeInv").ToString Then
                        Jk = True
                    ElseIf NSol <> DT.Rows(BB + 1).Item("PayE").ToString Then
                        Jk = True
                    Else
                        Jk = False
                    End If
                End If

                If Jk = True Then
                    I44 = 0 : I55 = 0 : I66 = 0
                    ' The totals come from Stock_F, not Stock_F_G, for one service code and one
                    ' payment method, under the same SWhere filter. Credit is what was paid beyond
                    ' SolD, and Debit is what stayed unpaid. For example, SolNet 100, SolPay 60
                    ' and SolD 40 give SSolD 40, Credit 20 and Debit 40, which add back to 100.
                    PP = "Select Sum(SolH) AS SSolH, Sum(MVAT) AS SMVAT, Sum(SolOther) AS SSolOther, Sum(SolD) AS SSolD, Sum(SolPay - SolD) AS Credit, Sum(SolNet - SolPay) AS Debit From Stock_F" & SWhere & " And CodeInv = " & NCode & " And PayE = '" & NSol & "'"

                    If DatabaseType = 0 Then
                        ' The command created for the grouped query is reused with new text, so
                        ' the DatabaseType branch here must match the one that created it.
                        GSQLCmd.CommandText = PP
                        GDR = GSQLCmd.ExecuteReader()
                        GDR.Read()
                        ' A total that rounds to 0 adds no row, and the tax and extra rows below
                        ' follow the same rule.
                        If Not Math.Round(GDR.Item("SSolH"), Users_Digits) = 0 Then
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                ' Discount goes in as a negative amount so that column 2 nets out:
                                ' SSolH 15 shows as -15, while tax and extras stay positive.
                                ' Column 3 is 0 on these rows because they belong to no VAT rate.
                                .Item(2, Ii1).Value = -Math.Round(GDR.Item("SSolH"), Users_Digits)
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "حسم"
                                If DT.Rows(BB).Item("PayE").ToString = "Cash" Then
                                    .Item(4, Ii1).Value = "نقداً"
                                    .Item(6, Ii1).Value = 0
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Credit" Then
                                    .Item(4, Ii1).Value = "بطاقة إئتمان"
                                    .Item(6, Ii1).Value = 1
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Debit" Then
                                    .Item(4, Ii1).Value = "على الحساب"
                                    .Item(6, Ii1).Value = 2
                                End If
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        If Not Math.Round(GDR.Item("SMVAT"), Users_Digits) = 0 Then
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = Math.Round(GDR.Item("SMVAT"), Users_Digits)
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "ضريبة"
                                If DT.Rows(BB).Item("PayE").ToString = "Cash" Then
                                    .Item(4, Ii1).Value = "نقداً"
                                    .Item(6, Ii1).Value = 0
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Credit" Then
                                    .Item(4, Ii1).Value = "بطاقة إئتمان"
                                    .Item(6, Ii1).Value = 1
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Debit" Then
                                    .Item(4, Ii1).Value = "على الحساب"
                                    .Item(6, Ii1).Value = 2
                                End If
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        If Not Math.Round(GDR.Item("SSolOther"), Users_Digits) = 0 Then
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = Math.Round(GDR.Item("SSolOther"), Users_Digits)
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "إضافي"
                                If DT.Rows(BB).Item("PayE").ToString = "Cash" Then
                                    .Item(4, Ii1).Value = "نقداً"
                                    .Item(6, Ii1).Value = 0
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Credit" Then
                                    .Item(4, Ii1).Value = "بطاقة إئتمان"
                                    .Item(6, Ii1).Value = 1
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Debit" Then
                                    .Item(4, Ii1).Value = "على الحساب"
                                    .Item(6, Ii1).Value = 2
                                End If
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        ' Not binds to the comparison before And is applied, so this reads
                        ' "rounded SSolD is not 0, and the block is Debit". The three settlement
                        ' rows are only added to on-account blocks.
                        If Not Math.Round(GDR.Item("SSolD"), Users_Digits) = 0 And NSol = "Debit" Then
                            I44 = Math.Round(GDR.Item("SSolD"), Users_Digits)
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = I44
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "مسدد نقداً"
                                ' Settlement rows take the payment label and code of how the
                                ' amount was settled, not the block's Debit, so column 4 differs
                                ' from the rows above them.
                                .Item(4, Ii1).Value = "نقداً"
                                .Item(6, Ii1).Value = 0
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        If Not Math.Round(GDR.Item("Credit"), Users_Digits) = 0 And NSol = "Debit" Then
                            I55 = Math.Round(GDR.Item("Credit"), Users_Digits)
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = I55
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "مسدد بطاقة إئتمان"
                                .Item(4, Ii1).Value = "بطاقة إئتمان"
                                .Item(6, Ii1).Value = 1
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        If Not Math.Round(GDR.Item("Debit"), Users_Digits) = 0 And NSol = "Debit" Then
                            I66 = Math.Round(GDR.Item("Debit"), Users_Digits)
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = I66
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "غير مسدد"
                                .Item(4, Ii1).Value = "على الحساب"
                                .Item(6, Ii1).Value = 2
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        ' The reader must be closed before the next block's ExecuteReader, because
                        ' one connection carries only one open reader at a time (without MARS for
                        ' SQL Server).
                        GDR.Close()


                    ElseIf DatabaseType = 1 Then
                        ' Same rows, in the same order, as the SQL Server branch; keep the three
                        ' copies in step.
                        AccessCmd.CommandText = PP
                        AccessDR = AccessCmd.ExecuteReader()
                        AccessDR.Read()
                        If Not Math.Round(AccessDR.Item("SSolH"), Users_Digits) = 0 Then
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = -Math.Round(AccessDR.Item("SSolH"), Users_Digits)
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "حسم"
                                If DT.Rows(BB).Item("PayE").ToString = "Cash" Then
                                    .Item(4, Ii1).Value = "نقداً"
                                    .Item(6, Ii1).Value = 0
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Credit" Then
                                    .Item(4, Ii1).Value = "بطاقة إئتمان"
                                    .Item(6, Ii1).Value = 1
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Debit" Then
                                    .Item(4, Ii1).Value = "على الحساب"
                                    .Item(6, Ii1).Value = 2
                                End If
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        If Not Math.Round(AccessDR.Item("SMVAT"), Users_Digits) = 0 Then
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = Math.Round(AccessDR.Item("SMVAT"), Users_Digits)
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "ضريبة"
                                If DT.Rows(BB).Item("PayE").ToString = "Cash" Then
                                    .Item(4, Ii1).Value = "نقداً"
                                    .Item(6, Ii1).Value = 0
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Credit" Then
                                    .Item(4, Ii1).Value = "بطاقة إئتمان"
                                    .Item(6, Ii1).Value = 1
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Debit" Then
                                    .Item(4, Ii1).Value = "على الحساب"
                                    .Item(6, Ii1).Value = 2
                                End If
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        If Not Math.Round(AccessDR.Item("SSolOther"), Users_Digits) = 0 Then
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = Math.Round(AccessDR.Item("SSolOther"), Users_Digits)
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "إضافي"
                                If DT.Rows(BB).Item("PayE").ToString = "Cash" Then
                                    .Item(4, Ii1).Value = "نقداً"
                                    .Item(6, Ii1).Value = 0
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Credit" Then
                                    .Item(4, Ii1).Value = "بطاقة إئتمان"
                                    .Item(6, Ii1).Value = 1
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Debit" Then
                                    .Item(4, Ii1).Value = "على الحساب"
                                    .Item(6, Ii1).Value = 2
                                End If
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        If Not Math.Round(AccessDR.Item("SSolD"), Users_Digits) = 0 And NSol = "Debit" Then
                            I44 = Math.Round(AccessDR.Item("SSolD"), Users_Digits)
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = I44
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "مسدد نقداً"
                                .Item(4, Ii1).Value = "نقداً"
                                .Item(6, Ii1).Value = 0
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        If Not Math.Round(AccessDR.Item("Credit"), Users_Digits) = 0 And NSol = "Debit" Then
                            I55 = Math.Round(AccessDR.Item("Credit"), Users_Digits)
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = I55
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "مسدد بطاقة إئتمان"
                                .Item(4, Ii1).Value = "بطاقة إئتمان"
                                .Item(6, Ii1).Value = 1
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        If Not Math.Round(AccessDR.Item("Debit"), Users_Digits) = 0 And NSol = "Debit" Then
                            I66 = Math.Round(AccessDR.Item("Debit"), Users_Digits)
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = I66
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "غير مسدد"
                                .Item(4, Ii1).Value = "على الحساب"
                                .Item(6, Ii1).Value = 2
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        AccessDR.Close()


                    ElseIf DatabaseType = 2 Then
                        ' Same rows, in the same order, as the SQL Server branch; keep the three
                        ' copies in step.
                        MySQLCmd.CommandText = PP
                        MyDR = MySQLCmd.ExecuteReader()
                        MyDR.Read()
                        If Not Math.Round(MyDR.Item("SSolH"), Users_Digits) = 0 Then
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = -Math.Round(MyDR.Item("SSolH"), Users_Digits)
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "حسم"
                                If DT.Rows(BB).Item("PayE").ToString = "Cash" Then
                                    .Item(4, Ii1).Value = "نقداً"
                                    .Item(6, Ii1).Value = 0
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Credit" Then
                                    .Item(4, Ii1).Value = "بطاقة إئتمان"
                                    .Item(6, Ii1).Value = 1
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Debit" Then
                                    .Item(4, Ii1).Value = "على الحساب"
                                    .Item(6, Ii1).Value = 2
                                End If
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        If Not Math.Round(MyDR.Item("SMVAT"), Users_Digits) = 0 Then
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = Math.Round(MyDR.Item("SMVAT"), Users_Digits)
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "ضريبة"
                                If DT.Rows(BB).Item("PayE").ToString = "Cash" Then
                                    .Item(4, Ii1).Value = "نقداً"
                                    .Item(6, Ii1).Value = 0
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Credit" Then
                                    .Item(4, Ii1).Value = "بطاقة إئتمان"
                                    .Item(6, Ii1).Value = 1
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Debit" Then
                                    .Item(4, Ii1).Value = "على الحساب"
                                    .Item(6, Ii1).Value = 2
                                End If
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        If Not Math.Round(MyDR.Item("SSolOther"), Users_Digits) = 0 Then
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = Math.Round(MyDR.Item("SSolOther"), Users_Digits)
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "إضافي"
                                If DT.Rows(BB).Item("PayE").ToString = "Cash" Then
                                    .Item(4, Ii1).Value = "نقداً"
                                    .Item(6, Ii1).Value = 0
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Credit" Then
                                    .Item(4, Ii1).Value = "بطاقة إئتمان"
                                    .Item(6, Ii1).Value = 1
                                ElseIf DT.Rows(BB).Item("PayE").ToString = "Debit" Then
                                    .Item(4, Ii1).Value = "على الحساب"
                                    .Item(6, Ii1).Value = 2
                                End If
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        If Not Math.Round(MyDR.Item("SSolD"), Users_Digits) = 0 And NSol = "Debit" Then
                            I44 = Math.Round(MyDR.Item("SSolD"), Users_Digits)
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = I44
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "مسدد نقداً"
                                .Item(4, Ii1).Value = "نقداً"
                                .Item(6, Ii1).Value = 0
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        If Not Math.Round(MyDR.Item("Credit"), Users_Digits) = 0 And NSol = "Debit" Then
                            I55 = Math.Round(MyDR.Item("Credit"), Users_Digits)
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = I55
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "مسدد بطاقة إئتمان"
                                .Item(4, Ii1).Value = "بطاقة إئتمان"
                                .Item(6, Ii1).Value = 1
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        If Not Math.Round(MyDR.Item("Debit"), Users_Digits) = 0 And NSol = "Debit" Then
                            I66 = Math.Round(MyDR.Item("Debit"), Users_Digits)
                            With DG
                                .RowCount = .RowCount + 1
                                Ii1 = DG.RowCount - 1
                                .Item(0, Ii1).Value = DT.Rows(BB).Item("SCodeInv").ToString
                                .Item(2, Ii1).Value = I66
                                .Item(3, Ii1).Value = 0
                                .Item(1, Ii1).Value = "غير مسدد"
                                .Item(4, Ii1).Value = "على الحساب"
                                .Item(6, Ii1).Value = 2
                                If DT.Rows(BB).Item("CodeInv").ToString = 8 Then
                                    .Item(5, Ii1).Value = "08"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 9 Then
                                    .Item(5, Ii1).Value = "09"
                                ElseIf DT.Rows(BB).Item("CodeInv").ToString = 10 Then
                                    .Item(5, Ii1).Value = "10"
                                End If
                            End With
                        End If
                        MyDR.Close()
                    End If

                End If
            Next

            ' DataTable.Load adds to whatever DT already holds, so it is emptied here for the next
            ' call.
            DT.Clear()
        End If
        DS.Clear()
        Is_SP = True

        ' These run after the grid is complete, so they see every row, including the discount, tax
        ' and settlement rows.
        S_Enabled()
        SumNumbers()
    End Sub

End Class
