Imports POS.Module1
Imports POS.MdlConnection
Imports ADODB
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class FrmIAE33
    Inherits System.Windows.Forms.Form

    Private Sub Ref()
        ' Under On Error Resume Next, a failing query, conversion or reader call is skipped and
        ' execution continues with the next statement. The grid can be left partly filled with no
        ' message.
        On Error Resume Next

        Dim I, J As Integer, TT As String
        Dim NowNum, ID As Integer
        Dim Add_It, Add_New As Boolean
        Dim Past_PayE, Past_CodeInv As String, NewCodeInv As Integer

        Dim LRange1, LRange2, LRange3 As Double
        Dim TPayE As String
        Dim SJ1 As String

        With DG

            ' Row 0 is removed once per row. Each removal shifts the remaining rows up, so the
            ' grid ends empty.
            For I = 0 To DG.RowCount - 1
                DG.Rows.RemoveAt(0)
            Next

            DG_Size()

            ' Is_SP stays False for the whole rebuild and is set back to True at 738 in either
            ' branch.
            Is_SP = False
            ' Single quotes in the invoice number are doubled so the text stays a valid SQL string
            ' literal.
            Read_To_DataSet("SELECT * FROM [ACC_S] Where [NumInv] = '" & Replace(NumInv.Text, "'", "''") & "'", "ACC_S", DS)

            ' When a summary is already saved for this invoice, it is shown as stored. Only when
            ' none exists is the grid built from the sales data.
            If DS.Tables("ACC_S").Rows.Count > 0 Then

                ' The summary's Number also keys the Stock_J query just below. It is placed there
                ' unquoted, so it must be numeric.
                T_NumRec = DS.Tables("ACC_S").Rows(0).Item("Number").ToString

                SDate.Value = DS.Tables("ACC_S").Rows(0).Item("Date").ToString

                'Get Data
                Read_To_DataSet("SELECT * FROM [Stock_J] Where [NumInv] = " & DS.Tables("ACC_S").Rows(0).Item("Number").ToString & " Order By [NumDoc]", "Stock_J", DS)

                ' Column values are written to row J. That is only correct because the grid was
                ' emptied first and exactly one row is added per Stock_J record, in NumDoc order.
                For J = 0 To DS.Tables("Stock_J").Rows.Count - 1

                    .RowCount = .RowCount + 1

                    ' Only CCode 08, 09 and 10 have labels. Any other code leaves column 0 empty.
                    If DS.Tables("Stock_J").Rows(J).Item("CCode").ToString = "08" Then
                        DG(0, J).Value = "Eat in"
                    ElseIf DS.Tables("Stock_J").Rows(J).Item("CCode").ToString = "09" Then
                        DG(0, J).Value = "Takeaway"
                    ElseIf DS.Tables("Stock_J").Rows(J).Item("CCode").ToString = "10" Then
                        DG(0, J).Value = "Delivery"
                    End If

                    DG(1, J).Value = DS.Tables("Stock_J").Rows(J).Item("Note").ToString
                    DG(2, J).Value = DS.Tables("Stock_J").Rows(J).Item("Payment").ToString
                    DG(3, J).Value = DS.Tables("Stock_J").Rows(J).Item("Code").ToString

                    ' NumCode 0, 1 and 2 map to Cash, Credit Card and Credit. Other values leave
                    ' column 4 empty but still copy the raw code to column 6.
                    If DS.Tables("Stock_J").Rows(J).Item("NumCode").ToString = 0 Then
                        DG(4, J).Value = "Cash"
                    ElseIf DS.Tables("Stock_J").Rows(J).Item("NumCode").ToString = 1 Then
                        DG(4, J).Value = "Credit Card"
                    ElseIf DS.Tables("Stock_J").Rows(J).Item("NumCode").ToString = 2 Then
                        DG(4, J).Value = "Credit"
                    End If

                    DG(5, J).Value = DS.Tables("Stock_J").Rows(J).Item("CCode").ToString
                    DG(6, J).Value = DS.Tables("Stock_J").Rows(J).Item("NumCode").ToString

                Next

                DS.Tables("Stock_J").Clear()
            Else

                NowNum = -1

                Past_PayE = ""
                Add_New = False

                LRange1 = 0
                LRange2 = 0
                LRange3 = 0

                ' Past_CodeInv and Past_PayE start empty, so the first result row always starts a
                ' new run.
                Past_CodeInv = ""
                NewCodeInv = 0

                ' Every query below appends " And ..." to SWhere, so SWhere must already hold a
                ' WHERE clause with at least one condition.
                Reading_Record(SWhere)

                ' DatabaseType 0 uses SqlClient, 1 OleDb and 2 MySqlClient, as the commands at 127
                ' to 146 show. Access has no CASE, so the same expressions are written with IIf.
                If DatabaseType = 0 Or DatabaseType = 2 Then
                    ' Users_Check(33) decides whether GG_Total is multiplied or divided by SolM.
                    ' For example, GG_Total 12.5 with SolM 2 gives 25 or 6.25. Rows with the NoInv
                    ' marker value or a non-zero QtyIn add 0. The sum is rounded to Users_Digits
                    ' places.
                    If Users_Check(33) = True Then
                        STable = "[SGroup], Round(Sum(CASE WHEN [NoInv] <> 'أول المدة' And [QtyIn] = 0 THEN GG_Total * [SolM] ELSE 0 END), " & Users_Digits & ") AS SumOut"
                    Else
                        STable = "[SGroup], Round(Sum(CASE WHEN [NoInv] <> 'أول المدة' And [QtyIn] = 0 THEN GG_Total / [SolM] ELSE 0 END), " & Users_Digits & ") AS SumOut"
                    End If
                ElseIf DatabaseType = 1 Then
                    If Users_Check(33) = True Then
                        STable = "[SGroup], Round(Sum(IIf([NoInv] <> 'أول المدة' And [QtyIn] = 0, GG_Total * [SolM], 0)), " & Users_Digits & ") AS SumOut"
                    Else
                        STable = "[SGroup], Round(Sum(IIf([NoInv] <> 'أول المدة' And [QtyIn] = 0, GG_Total / [SolM], 0)), " & Users_Digits & ") AS SumOut"
                    End If
                End If

                If DatabaseType = 0 Or DatabaseType = 2 Then
                    ' Any CodeInv other than 8 or 9 is labelled Delivery. Column 5 below is set
                    ' only for 8, 9 and 10, so other codes get the Delivery label with column 5
                    ' left empty.
                    STable = STable & ", CASE WHEN [CodeInv] = 8 THEN 'Eat in' WHEN [CodeInv] = 9 THEN 'Takeaway' ELSE 'Delivery' END AS SCodeInv"
                ElseIf DatabaseType = 1 Then
                    STable = STable & ", IIf([CodeInv] = 8, 'Eat in', IIf ([CodeInv] = 9, 'Takeaway', 'Delivery')) AS SCodeInv"
                End If

                ' VAT is both selected and grouped, so one group and payment method with two VAT
                ' rates produce two rows and two grid lines.
                STable = STable & ", [CodeInv], [PayE], [VAT]"

                If DatabaseType = 2 Then STable = Replace_MySql(STable)

                If DatabaseType = 0 Or DatabaseType = 2 Then
                    ' Rows whose NoInv equals the marker value get their own 'Balance' group key.
                    ' Because the CASE at 95 excludes them, their SumOut is 0. They still carry a
                    ' service label from CodeInv, so the lookup at 183 merges them into the
                    ' matching grid row, or creates a zero row if none exists yet.
                    SGroupBy = " Group By [SGroup], CASE WHEN [NoInv] = 'أول المدة' THEN 'Balance' WHEN [CodeInv] = 8 THEN 'Eat in' WHEN [CodeInv] = 9 THEN 'Takeaway' ELSE 'Delivery' END, [CodeInv], [PayE], [VAT]"
                ElseIf DatabaseType = 1 Then
                    SGroupBy = " Group By [SGroup], IIf([NoInv] = 'أول المدة', 'Balance', IIf([CodeInv] = 8, 'Eat in', IIf([CodeInv] = 9, 'Takeaway', 'Delivery'))), [CodeInv], [PayE], [VAT]"
                End If

                If DatabaseType = 2 Then SGroupBy = Replace_MySql(SGroupBy)

                If DatabaseType = 0 Then

                    ' The Order By on CodeInv then PayE keeps each service type and payment method
                    ' together. The run-end test at 222 depends on that: if a pair's rows were
                    ' split, its Discount, VAT, Extra and payment rows would be appended once per
                    ' fragment.
                    GSQLCmd = New SqlClient.SqlCommand("SELECT " & STable & " FROM Stock_F_G" & SWhere & " And TypeE = ''" & SGroupBy & " Order By [CodeInv], [PayE], [SGroup]", GSQLConnection)

                    GDR = GSQLCmd.ExecuteReader

                    ' DataTable.Load adds to whatever DT already holds. DT is emptied only at 732,
                    ' after the loop has used it.
                    DT.Load(GDR)

                    GDR.Close()
                ElseIf DatabaseType = 1 Then

                    AccessCmd = New OleDbCommand("SELECT " & STable & " FROM Stock_F_G" & SWhere & " And TypeE = ''" & SGroupBy & " Order By [CodeInv], [PayE], [SGroup]", AccessConnection)

                    AccessDR = AccessCmd.ExecuteReader

                    DT.Load(AccessDR)

                    AccessDR.Close()

                ElseIf DatabaseType = 2 Then

                    MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT " & STable & " FROM Stock_F_G" & SWhere & " And TypeE = ''" & SGroupBy & " Order By CodeInv, PayE, SGroup", MySQLConnection)

                    MyDR = MySQLCmd.ExecuteReader

                    DT.Load(MyDR)

                    MyDR.Close()
                End If

                For J = 0 To DT.Rows.Count - 1

                    If Past_CodeInv <> DT.Rows(J).Item("SCodeInv").ToString Then
                        Past_CodeInv = DT.Rows(J).Item("SCodeInv").ToString
                        NewCodeInv = DT.Rows(J).Item("CodeInv").ToString
                    End If

                    If Past_PayE <> DT.Rows(J).Item("PayE").ToString Then
                        Past_PayE = DT.Rows(J).Item("PayE").ToString
                    End If

                    ' NewCodeInv always takes the current row's CodeInv. When a run ends, it holds
                    ' the CodeInv of that run's last row, which SJ1 filters on.
                    NewCodeInv = DT.Rows(J).Item("CodeInv").ToString

                    TT = DT.Rows(J).Item("SGroup").ToString

                    Read_To_DataSet("SELECT * FROM Stock_W Where [Name] = '" & Replace(TT, "'", "''") & "'", "Stock_W", DS)
                    If DS.Tables("Stock_W").Rows.Count > 0 Then
                        ' A non-empty UserName replaces the group name for display and for
                        ' matching at 184. Groups that share a UserName therefore add into one
                        ' grid row.
                        If DS.Tables("Stock_W").Rows(0).Item("UserName").ToString <> "" Then TT = DS.Tables("Stock_W").Rows(0).Item("UserName").ToString
                    End If
                    ' The table is emptied here so that Rows(0) at 171 can only come from this
                    ' lookup.
                    DS.Tables("Stock_W").Clear()

                    Add_It = False
                    TPayE = ""

                    ' TPayE converts PayE to the grid's label for matching: Cash to Cash, Credit
                    ' to Credit Card, Debit to Credit. Any other PayE leaves it empty, so it
                    ' matches only rows whose column 4 is also empty.
                    If DT.Rows(J).Item("PayE").ToString = "Cash" Then TPayE = "Cash"
                    If DT.Rows(J).Item("PayE").ToString = "Credit" Then TPayE = "Credit Card"
                    If DT.Rows(J).Item("PayE").ToString = "Debit" Then TPayE = "Credit"

                    For ID = 0 To .RowCount - 1
                        ' VB reads each clause as (a = b) = True, and And binds looser than =. A
                        ' grid row is reused only when display name, payment label, service label
                        ' and VAT rate all match. The Discount, VAT, Extra and paid rows added
                        ' below have VAT 0, so they are also candidates for a group with the same
                        ' display name.
                        If TT = DG(1, ID).Value = True And _
                            TPayE = DG(4, ID).Value = True And _
                            DT.Rows(J).Item("SCodeInv").ToString = DG(0, ID).Value = True And CDbl(DT.Rows(J).Item("VAT").ToString) = Val(DG(3, ID).Value) = True Then
                            NowNum = ID
                            Add_It = True
                            Exit For
                        End If
                    Next

                    If Add_It = False Then
                        .RowCount = .RowCount + 1
                        ' A new grid row is appended, and NowNum points at it for the writes
                        ' below.
                        NowNum = DG.RowCount - 1
                    End If

                    DG(1, NowNum).Value = TT
                    DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                    ' Amounts accumulate into the matched row. For example, 10.5 already shown
                    ' plus a SumOut of 4.25 gives 14.75, rounded to Users_Digits places.
                    DG(2, NowNum).Value = Math.Round(Val(DG(2, NowNum).Value) + Val(DT.Rows(J).Item("SumOut").ToString), Users_Digits)
                    DG(3, NowNum).Value = DT.Rows(J).Item("VAT").ToString

                    ' Column 4 holds the payment label and column 6 its code: 0 Cash, 1 Credit
                    ' Card, 2 Credit. The saved-summary branch reads the same codes back from
                    ' NumCode at 63.
                    If DT.Rows(J).Item("PayE").ToString = "Cash" Then
                        DG(4, NowNum).Value = "Cash"
                        DG(6, NowNum).Value = 0
                    ElseIf DT.Rows(J).Item("PayE").ToString = "Credit" Then
                        DG(4, NowNum).Value = "Credit Card"
                        DG(6, NowNum).Value = 1
                    ElseIf DT.Rows(J).Item("PayE").ToString = "Debit" Then
                        DG(4, NowNum).Value = "Credit"
                        DG(6, NowNum).Value = 2
                    End If

                    ' VB converts the CodeInv text to a number for this comparison. Column 5
                    ' stores the two-digit form ("08", "09", "10") that the saved-summary branch
                    ' reads from CCode at 51.
                    If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                        DG(5, NowNum).Value = "08"
                    ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                        DG(5, NowNum).Value = "09"
                    ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                        DG(5, NowNum).Value = "10"
                    End If

                    ' A run ends at the last result row, or when the next row has a different
                    ' service label or PayE. Only then are the summary rows for that run appended,
                    ' so they always follow its product rows.
                    If J + 1 = DT.Rows.Count Then
                        Add_New = True
                    ElseIf Past_CodeInv <> DT.Rows(J + 1).Item("SCodeInv").ToString Then
                        Add_New = True
                    ElseIf Past_PayE <> DT.Rows(J + 1).Item("PayE").ToString Then
                        Add_New = True
                    Else
                        Add_New = False
                    End If

                    If Add_New = True Then

                        LRange1 = 0
                        LRange2 = 0
                        LRange3 = 0

                        ' This reads totals for the whole run from Stock_F, filtered by the run's
                        ' CodeInv and PayE, rather than from the grouped rows. The last three sums
                        ' split the net amount. For example, SolNet 100, SolPay 70 and SolD 50
                        ' give Cash Paid 50, Credit Card Paid 20 (70 - 50) and UnPaid 30 (100 -
                        ' 70).
                        SJ1 = "Select Sum(SolH) AS SSolH, Sum(MVAT) AS SMVAT, Sum(SolOther) AS SSolOther, Sum(SolD) AS SSolD, Sum(SolPay - SolD) AS Credit, Sum(SolNet - SolPay) AS Debit From Stock_F" & SWhere & " And CodeInv = " & NewCodeInv & " And PayE = '" & Replace(Past_PayE, "'", "''") & "'"

                        If DatabaseType = 0 Then

                            ' The command object is reused. The reader opened at 129 was closed at
                            ' 133, and this one is closed at 401. Only one open reader per
                            ' connection is allowed, so each must be closed before the next run
                            ' opens its own.
                            GSQLCmd.CommandText = SJ1

                            GDR = GSQLCmd.ExecuteReader

                            GDR.Read()

                            ' If no Stock_F rows match, the sums come back as DBNull and this
                            ' Math.Round raises. Under On Error Resume Next, execution then
                            ' resumes at the following statement.
                            If Math.Round(GDR.Item("SSolH"), Users_Digits) <> 0 Then

                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                ' The discount is stored negated so that column 2 adds up to the
                                ' amount after discount.
                                DG(2, NowNum).Value = -Math.Round(GDR.Item("SSolH"), Users_Digits)
                                ' Summary rows carry VAT 0 in column 3 because they are not tied
                                ' to one VAT rate.
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "Discount"

                                If DT.Rows(J).Item("PayE").ToString = "Cash" Then
                                    DG(4, NowNum).Value = "Cash"
                                    DG(6, NowNum).Value = 0
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Credit" Then
                                    DG(4, NowNum).Value = "Credit Card"
                                    DG(6, NowNum).Value = 1
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Debit" Then
                                    DG(4, NowNum).Value = "Credit"
                                    DG(6, NowNum).Value = 2
                                End If

                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            If Math.Round(GDR.Item("SMVAT"), Users_Digits) <> 0 Then

                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = Math.Round(GDR.Item("SMVAT"), Users_Digits)
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "VAT"

                                If DT.Rows(J).Item("PayE").ToString = "Cash" Then
                                    DG(4, NowNum).Value = "Cash"
                                    DG(6, NowNum).Value = 0
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Credit" Then
                                    DG(4, NowNum).Value = "Credit Card"
                                    DG(6, NowNum).Value = 1
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Debit" Then
                                    DG(4, NowNum).Value = "Credit"
                                    DG(6, NowNum).Value = 2
                                End If

                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            If Math.Round(GDR.Item("SSolOther"), Users_Digits) <> 0 Then

                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = Math.Round(GDR.Item("SSolOther"), Users_Digits)
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "Extra"

                                If DT.Rows(J).Item("PayE").ToString = "Cash" Then
                                    DG(4, NowNum).Value = "Cash"
                                    DG(6, NowNum).Value = 0
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Credit" Then
                                    DG(4, NowNum).Value = "Credit Card"
                                    DG(6, NowNum).Value = 1
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Debit" Then
                                    DG(4, NowNum).Value = "Credit"
                                    DG(6, NowNum).Value = 2
                                End If

                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            ' The three payment-split rows are added only for PayE "Debit", shown
                            ' as Credit. Cash and card runs get only the Discount, VAT and Extra
                            ' rows.
                            If Math.Round(GDR.Item("SSolD"), Users_Digits) <> 0 And DT.Rows(J).Item("PayE").ToString = "Debit" Then

                                LRange1 = Math.Round(GDR.Item("SSolD"), Users_Digits)
                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = LRange1
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "Cash Paid"
                                ' The Cash Paid row is labelled Cash with code 0, even though it
                                ' belongs to a Debit run. It is therefore counted with cash rows,
                                ' not with the run's own payment label.
                                DG(4, NowNum).Value = "Cash"
                                DG(6, NowNum).Value = 0
                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            If Math.Round(GDR.Item("Credit"), Users_Digits) <> 0 And DT.Rows(J).Item("PayE").ToString = "Debit" Then

                                LRange2 = Math.Round(GDR.Item("Credit"), Users_Digits)
                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = LRange2
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "Credit Card Paid"
                                ' The Credit Card Paid row likewise takes the card label and code
                                ' 1, not the run's own.
                                DG(4, NowNum).Value = "Credit Card"
                                DG(6, NowNum).Value = 1
                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            If Math.Round(GDR.Item("Debit"), Users_Digits) <> 0 And DT.Rows(J).Item("PayE").ToString = "Debit" Then

                                LRange3 = Math.Round(GDR.Item("Debit"), Users_Digits)
                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = LRange3
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "UnPaid"
                                DG(4, NowNum).Value = "Credit"
                                DG(6, NowNum).Value = 2
                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            GDR.Close()
                        ElseIf DatabaseType = 1 Then

                            ' These are the same steps as the SQL Server branch, using the Access
                            ' objects. Keep the three branches in step when changing any of them.
                            AccessCmd.CommandText = SJ1

                            AccessDR = AccessCmd.ExecuteReader

                            AccessDR.Read()

                            If Math.Round(AccessDR.Item("SSolH"), Users_Digits) <> 0 Then

                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = -Math.Round(AccessDR.Item("SSolH"), Users_Digits)
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "Discount"

                                If DT.Rows(J).Item("PayE").ToString = "Cash" Then
                                    DG(4, NowNum).Value = "Cash"
                                    DG(6, NowNum).Value = 0
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Credit" Then
                                    DG(4, NowNum).Value = "Credit Card"
                                    DG(6, NowNum).Value = 1
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Debit" Then
                                    DG(4, NowNum).Value = "Credit"
                                    DG(6, NowNum).Value = 2
                                End If

                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            If Math.Round(AccessDR.Item("SMVAT"), Users_Digits) <> 0 Then

                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = Math.Round(AccessDR.Item("SMVAT"), Users_Digits)
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "VAT"

                                If DT.Rows(J).Item("PayE").ToString = "Cash" Then
                                    DG(4, NowNum).Value = "Cash"
                                    DG(6, NowNum).Value = 0
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Credit" Then
                                    DG(4, NowNum).Value = "Credit Card"
                                    DG(6, NowNum).Value = 1
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Debit" Then
                                    DG(4, NowNum).Value = "Credit"
                                    DG(6, NowNum).Value = 2
                                End If

                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            If Math.Round(AccessDR.Item("SSolOther"), Users_Digits) <> 0 Then

                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = Math.Round(AccessDR.Item("SSolOther"), Users_Digits)
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "Extra"

                                If DT.Rows(J).Item("PayE").ToString = "Cash" Then
                                    DG(4, NowNum).Value = "Cash"
                                    DG(6, NowNum).Value = 0
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Credit" Then
                                    DG(4, NowNum).Value = "Credit Card"
                                    DG(6, NowNum).Value = 1
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Debit" Then
                                    DG(4, NowNum).Value = "Credit"
                                    DG(6, NowNum).Value = 2
                                End If

                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            If Math.Round(AccessDR.Item("SSolD"), Users_Digits) <> 0 And DT.Rows(J).Item("PayE").ToString = "Debit" Then

                                LRange1 = Math.Round(AccessDR.Item("SSolD"), Users_Digits)
                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = LRange1
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "Cash Paid"
                                DG(4, NowNum).Value = "Cash"
                                DG(6, NowNum).Value = 0
                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            If Math.Round(AccessDR.Item("Credit"), Users_Digits) <> 0 And DT.Rows(J).Item("PayE").ToString = "Debit" Then

                                LRange2 = Math.Round(AccessDR.Item("Credit"), Users_Digits)
                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = LRange2
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "Credit Card Paid"
                                DG(4, NowNum).Value = "Credit Card"
                                DG(6, NowNum).Value = 1
                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            If Math.Round(AccessDR.Item("Debit"), Users_Digits) <> 0 And DT.Rows(J).Item("PayE").ToString = "Debit" Then

                                LRange3 = Math.Round(AccessDR.Item("Debit"), Users_Digits)
                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = LRange3
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "UnPaid"
                                DG(4, NowNum).Value = "Credit"
                                DG(6, NowNum).Value = 2
                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            AccessDR.Close()
                        ElseIf DatabaseType = 2 Then

                            ' These are the same steps as the SQL Server branch, using the MySQL
                            ' objects.
                            MySQLCmd.CommandText = SJ1

                            MyDR = MySQLCmd.ExecuteReader

                            MyDR.Read()

                            If Math.Round(MyDR.Item("SSolH"), Users_Digits) <> 0 Then

                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = -Math.Round(MyDR.Item("SSolH"), Users_Digits)
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "Discount"

                                If DT.Rows(J).Item("PayE").ToString = "Cash" Then
                                    DG(4, NowNum).Value = "Cash"
                                    DG(6, NowNum).Value = 0
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Credit" Then
                                    DG(4, NowNum).Value = "Credit Card"
                                    DG(6, NowNum).Value = 1
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Debit" Then
                                    DG(4, NowNum).Value = "Credit"
                                    DG(6, NowNum).Value = 2
                                End If

                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            If Math.Round(MyDR.Item("SMVAT"), Users_Digits) <> 0 Then

                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = Math.Round(MyDR.Item("SMVAT"), Users_Digits)
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "VAT"

                                If DT.Rows(J).Item("PayE").ToString = "Cash" Then
                                    DG(4, NowNum).Value = "Cash"
                                    DG(6, NowNum).Value = 0
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Credit" Then
                                    DG(4, NowNum).Value = "Credit Card"
                                    DG(6, NowNum).Value = 1
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Debit" Then
                                    DG(4, NowNum).Value = "Credit"
                                    DG(6, NowNum).Value = 2
                                End If

                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            If Math.Round(MyDR.Item("SSolOther"), Users_Digits) <> 0 Then

                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = Math.Round(MyDR.Item("SSolOther"), Users_Digits)
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "Extra"

                                If DT.Rows(J).Item("PayE").ToString = "Cash" Then
                                    DG(4, NowNum).Value = "Cash"
                                    DG(6, NowNum).Value = 0
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Credit" Then
                                    DG(4, NowNum).Value = "Credit Card"
                                    DG(6, NowNum).Value = 1
                                ElseIf DT.Rows(J).Item("PayE").ToString = "Debit" Then
                                    DG(4, NowNum).Value = "Credit"
                                    DG(6, NowNum).Value = 2
                                End If

                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            If Math.Round(MyDR.Item("SSolD"), Users_Digits) <> 0 And DT.Rows(J).Item("PayE").ToString = "Debit" Then

                                LRange1 = Math.Round(MyDR.Item("SSolD"), Users_Digits)
                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = LRange1
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "Cash Paid"
                                DG(4, NowNum).Value = "Cash"
                                DG(6, NowNum).Value = 0
                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            If Math.Round(MyDR.Item("Credit"), Users_Digits) <> 0 And DT.Rows(J).Item("PayE").ToString = "Debit" Then

                                LRange2 = Math.Round(MyDR.Item("Credit"), Users_Digits)
                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = LRange2
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "Credit Card Paid"
                                DG(4, NowNum).Value = "Credit Card"
                                DG(6, NowNum).Value = 1
                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            If Math.Round(MyDR.Item("Debit"), Users_Digits) <> 0 And DT.Rows(J).Item("PayE").ToString = "Debit" Then

                                LRange3 = Math.Round(MyDR.Item("Debit"), Users_Digits)
                                .RowCount = .RowCount + 1
                                NowNum = DG.RowCount - 1
                                DG(0, NowNum).Value = DT.Rows(J).Item("SCodeInv").ToString
                                DG(2, NowNum).Value = LRange3
                                DG(3, NowNum).Value = 0
                                DG(1, NowNum).Value = "UnPaid"
                                DG(4, NowNum).Value = "Credit"
                                DG(6, NowNum).Value = 2
                                If DT.Rows(J).Item("CodeInv").ToString = 8 Then
                                    DG(5, NowNum).Value = "08"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 9 Then
                                    DG(5, NowNum).Value = "09"
                                ElseIf DT.Rows(J).Item("CodeInv").ToString = 10 Then
                                    DG(5, NowNum).Value = "10"
                                End If

                            End If

                            MyDR.Close()
                        End If

                    End If

                Next

                ' DT is emptied so that the next call does not load its results on top of these.
                DT.Clear()

            End If

            ' This empties every table in DS, including ACC_S read at 36.
            DS.Clear()

            Is_SP = True

        End With

        ' Both calls run after the grid is complete, whichever branch filled it.
        S_Enabled()
        SumNumbers()

    End Sub

End Class
