' Builds a stock statement for the product in BCode, optionally limited to the account in SCode.
' It computes two opening balances, one per product type, from movements dated before the From
' date. It then copies every movement between the two dates into a temporary Jet table, with
' running balances on each row. The BCode and SCode lookups fill the name fields, the product's
' two type names and whether OK is enabled, and the currency picker sets SolM and RMoney, which
' Add_To_Ti uses to convert prices. CmdOk_Click runs MoveAC, which calls Add_To_Ti for the opening
' row and for each movement, then passes the selection through shared globals and opens FrmINE24.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

Public Class FrmIAE24
    ''' <summary>
    ''' Extra WHERE conditions, built once per run in MoveAC and appended to all seven queries, so
    ''' the opening balances and the listed movements cover the same account, type and exclusions.
    ''' </summary>
    Dim S1 As String
    Private SGroup As String
    ''' <summary>
    ''' Holds single-row lookups from Stock_A and ACC_A; each text-changed handler empties its table
    ''' once it has copied the values it needs.
    ''' </summary>
    Private DS As New DataSet
    ''' <summary>
    ''' DT1 receives one aggregate result at a time and is cleared after each one; DT2 holds the
    ''' movement rows that Add_To_Ti reads by index.
    ''' </summary>
    Private DT1 As New DataTable
    Private DT2 As New DataTable
    ''' <summary>
    ''' Number of the product row found in Stock_A, or 0 when no product matches; it is written to
    ''' NumCodeI on every statement row.
    ''' </summary>
    Private NumCode As Integer
    ''' <summary>
    ''' Row counter for the temp table, starting at 1 on each run; it also shows progress in the
    ''' caption.
    ''' </summary>
    Private CN As Integer
    Private R1 As Double
    ''' <summary>
    ''' Running balances for the first and second product type: they hold the opening values after
    ''' the aggregate queries, then each movement updates them.
    ''' </summary>
    Private Rased1 As Double, Rased2 As Double
    Private TDataRc As New ADODB.Recordset
    ''' <summary>
    ''' These lists are never shown. LRMoney and LSolM run in parallel to the SMoney items by index,
    ''' giving each currency's RMoney and SolM text. SType holds Type1 then Type2 of the product, so
    ''' Items(0) and Items(1) name the two balances.
    ''' </summary>
    Private LRMoney As New ListBox, LSolM As New ListBox, SType As New ListBox
    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a quoted SQL literal; for MySQL, backslashes
    ''' are doubled first, so O'Ne\il becomes O''Ne\\il.
    ''' </summary>
    Private Function Sql_Str(ByVal S As String) As String
        If DatabaseType = 2 Then S = Replace(S, "\", "\\")
        Return Replace(S, "'", "''")
    End Function
    ''' <summary>
    ''' Appends one row to TDataRc: with Sam = 0 it writes the opening-balance row and ignores X;
    ''' otherwise it copies movement X of DT2, converts its money to the selected currency and
    ''' advances Rased1 or Rased2.
    ''' </summary>
    Private Sub Add_To_Ti(ByVal Sam As Byte, ByVal X As Integer)
        ' A failing statement, such as a bad conversion or a missing column, is skipped alone, so
        ' the row is still added and updated with the other values.
        On Error Resume Next

        With TDataRc
            If Sam = 0 Then
                .AddNew()

                ' CN is incremented before use, so the first row written in a run is numbered 1.
                CN = CN + 1
                .Fields("Number").Value = CN
                .Fields("NumInv").Value = 0
                .Fields("RecInv").Value = ""
                ' The opening row is marked by CodeInv 20 and its NoInv text; it has no quantities
                ' or prices and carries only the opening balances, dated at the From date.
                .Fields("CodeInv").Value = 20
                .Fields("NoInv").Value = "Open Balance"
                .Fields("Date").Value = FDate.Value
                .Fields("Money").Value = SMoney.Text
                .Fields("RMoney").Value = RMoney.Text
                .Fields("SolM").Value = Val(SolM.Text)
                .Fields("CodeA").Value = ""
                .Fields("NameA").Value = ""
                .Fields("CCode").Value = ""
                .Fields("Customer").Value = ""
                .Fields("NoteA").Value = "Open Balance"
                .Fields("Stock").Value = ""

                ' The opening row takes the product's group from the form, while movement rows
                ' copy their own SGroup.
                .Fields("SGroup").Value = SGroup
                .Fields("NumCodeI").Value = NumCode
                .Fields("CodeI").Value = BCode.Text
                .Fields("NameI").Value = BName.Text
                .Fields("Type").Value = SType.Text
                .Fields("Serial").Value = ""
                .Fields("Note").Value = ""
                .Fields("Mensure").Value = ""
                .Fields("Color").Value = ""
                .Fields("Discount").Value = 0
                .Fields("VAT").Value = 0
                .Fields("QtyIn").Value = 0
                .Fields("QtyOut").Value = 0
                .Fields("UPrice").Value = 0
                .Fields("Total").Value = 0
                .Fields("SolRet").Value = 0
                .Fields("SSend").Value = ""
                .Fields("Date1").Value = FDate.Value
                .Fields("Date2").Value = FDate.Value
                .Fields("Rased1").Value = Rased1
                .Fields("Rased2").Value = Rased2

                .Update()
                Me.Text = "Product Statement ..." & CN
            Else
                .AddNew()

                CN = CN + 1
                .Fields("Number").Value = CN
                ' Source columns are renamed on the way in: Number goes to NumInv, NumInv to
                ' RecInv, TSaleE to NoInv, SSendE to SSend, and the G_ and GG_ columns to plain
                ' names.
                .Fields("NumInv").Value = DT2.Rows(X)("Number").ToString
                .Fields("RecInv").Value = DT2.Rows(X)("NumInv").ToString
                .Fields("CodeInv").Value = DT2.Rows(X)("CodeInv").ToString
                .Fields("NoInv").Value = DT2.Rows(X)("TSaleE").ToString
                .Fields("Date").Value = DT2.Rows(X)("Date").ToString
                ' The movement is already in the selected currency, so its prices are copied
                ' unchanged.
                If DT2.Rows(X)("Money").ToString = SMoney.Text Then
                    .Fields("Money").Value = SMoney.Text
                    .Fields("RMoney").Value = RMoney.Text
                    .Fields("SolM").Value = Val(SolM.Text)
                    .Fields("UPrice").Value = DT2.Rows(X)("UPrice").ToString
                    .Fields("Total").Value = DT2.Rows(X)("GG_Total").ToString
                    .Fields("SolRet").Value = DT2.Rows(X)("G_SolRet").ToString
                Else

                    ' Users_Check(33) picks the direction of the rate. With a row SolM of 3.75 and
                    ' a selected SolM of 1, R1 is 3.75 when the check is true and about 0.2667
                    ' when it is false. SolM_TextChanged keeps the selected SolM from being 0.
                    If Users_Check(33) Then
                        R1 = Val(DT2.Rows(X)("SolM").ToString) / Val(SolM.Text)
                    Else
                        R1 = Val(SolM.Text) / Val(DT2.Rows(X)("SolM").ToString)
                    End If

                    ' With "Different" chosen, each row keeps its own currency and values, and R1
                    ' goes unused.
                    If SMoney.Text = "Different" Then
                        .Fields("Money").Value = DT2.Rows(X)("Money").ToString
                        .Fields("RMoney").Value = DT2.Rows(X)("RMoney").ToString
                        .Fields("SolM").Value = DT2.Rows(X)("SolM").ToString
                        .Fields("UPrice").Value = DT2.Rows(X)("UPrice").ToString
                        .Fields("Total").Value = DT2.Rows(X)("GG_Total").ToString
                        .Fields("SolRet").Value = DT2.Rows(X)("G_SolRet").ToString

                    Else
                        ' Prices are converted and rounded to Users_Digits: with R1 = 3.75, a
                        ' UPrice of 10 becomes 37.5; with R1 ≈ 0.2667 and 2 digits, it becomes
                        ' 2.67.
                        .Fields("Money").Value = SMoney.Text
                        .Fields("RMoney").Value = RMoney.Text
                        .Fields("SolM").Value = Val(SolM.Text)
                        .Fields("UPrice").Value = Math.Round(CDbl(DT2.Rows(X)("UPrice").ToString) * R1, Users_Digits)
                        .Fields("Total").Value = Math.Round(CDbl(DT2.Rows(X)("GG_Total").ToString) * R1, Users_Digits)
                        .Fields("SolRet").Value = Math.Round(CDbl(DT2.Rows(X)("G_SolRet").ToString) * R1, Users_Digits)
                    End If
                End If
                .Fields("CodeA").Value = DT2.Rows(X)("Code").ToString
                .Fields("NameA").Value = DT2.Rows(X)("Name").ToString
                .Fields("CCode").Value = DT2.Rows(X)("CCode").ToString
                .Fields("Customer").Value = DT2.Rows(X)("Customer").ToString
                .Fields("NoteA").Value = DT2.Rows(X)("Note").ToString
                .Fields("Stock").Value = DT2.Rows(X)("Stock").ToString

                .Fields("SGroup").Value = DT2.Rows(X)("SGroup").ToString
                .Fields("NumCodeI").Value = NumCode
                .Fields("CodeI").Value = BCode.Text
                .Fields("NameI").Value = BName.Text
                .Fields("Type").Value = DT2.Rows(X)("Type").ToString
                .Fields("Serial").Value = DT2.Rows(X)("Serial").ToString
                .Fields("Note").Value = DT2.Rows(X)("G_Note").ToString
                .Fields("Mensure").Value = DT2.Rows(X)("Mensure").ToString
                .Fields("Color").Value = DT2.Rows(X)("Color").ToString
                .Fields("Discount").Value = DT2.Rows(X)("G_Discount").ToString
                .Fields("VAT").Value = DT2.Rows(X)("G_VAT").ToString
                .Fields("QtyIn").Value = DT2.Rows(X)("QtyIn").ToString
                .Fields("QtyOut").Value = DT2.Rows(X)("QtyOut").ToString
                .Fields("SSend").Value = DT2.Rows(X)("SSendE").ToString
                .Fields("Date1").Value = DT2.Rows(X)("Date1").ToString
                .Fields("Date2").Value = DT2.Rows(X)("Date2").ToString

                ' Correction rows move both balances by NNoInv, as the opening queries in MoveAC
                ' do. Other rows whose Type equals the product's first type feed Rased1; every
                ' other Type, including an empty one, feeds Rased2. Each stored row therefore
                ' carries both running balances after its own movement, which only works because
                ' the rows arrive sorted by Date, NumB, Number, Num.
                If DT2.Rows(X)("NoInv").ToString = "تصحيح" Then
                    ' A correction whose NNoInv is neither 1 nor -1 leaves both balances
                    ' unchanged, though the row is still written.
                    If Val(DT2.Rows(X)("NNoInv").ToString) = -1 Then
                        Rased1 = Math.Round(Rased1 - CDbl(DT2.Rows(X)("QtyOut").ToString), Users_Digits)
                        Rased2 = Math.Round(Rased2 + CDbl(DT2.Rows(X)("QtyIn").ToString), Users_Digits)
                    ElseIf Val(DT2.Rows(X)("NNoInv").ToString) = 1 Then
                        Rased1 = Math.Round(Rased1 + CDbl(DT2.Rows(X)("QtyIn").ToString), Users_Digits)
                        Rased2 = Math.Round(Rased2 - CDbl(DT2.Rows(X)("QtyOut").ToString), Users_Digits)
                    End If
                ElseIf DT2.Rows(X)("Type").ToString = SType.Items(0) Then
                    Rased1 = Math.Round(Rased1 + CDbl(DT2.Rows(X)("QtyIn").ToString) - CDbl(DT2.Rows(X)("QtyOut").ToString), Users_Digits)
                Else
                    Rased2 = Math.Round(Rased2 + CDbl(DT2.Rows(X)("QtyIn").ToString) - CDbl(DT2.Rows(X)("QtyOut").ToString), Users_Digits)
                End If
                .Fields("Rased1").Value = Rased1
                .Fields("Rased2").Value = Rased2

                .Update()
                Me.Text = "Product Statement ..." & CN
            End If
        End With
    End Sub
    ''' <summary>
    ''' Fills the temp table for one statement run. It resets the shared state, builds S1, derives
    ''' Rased1 and Rased2 from six aggregate queries over movements before the From date, adds an
    ''' opening row when either balance is non-zero, then appends every movement in the date range
    ''' in order.
    ''' </summary>
    Private Sub MoveAC()
        On Error Resume Next
        Cursor = Cursors.WaitCursor

        ' The connection is closed first so that reopening it does not fail when a previous run
        ' left it open.
        If dbTemp.State = ADODB.ObjectStateEnum.adStateOpen Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")

        ' The rows go into the table named by Get_TableName, which Create_Tables prepares for this
        ' run.
        TTi = Get_TableName()
        Create_Tables(TTi, 1)

        ' The balances and counter persist between runs, so they must start from zero here.
        Rased1 = 0
        Rased2 = 0

        S1 = ""
        CN = 0

        ' The account filter depends on SName, which SCode_TextChanged fills only for a code found
        ' in ACC_A, so an unknown account code lists all accounts.
        If SName.Text <> "" Then S1 = S1 & " And [Code] = '" & Sql_Str(SCode.Text) & "'"
        If SType.Text <> "" Then S1 = S1 & " And [Type] = '" & Sql_Str(SType.Text) & "'"
        ' These two exclusions apply on every run and to every query, including the opening
        ' balances.
        S1 = S1 & " And [NoInv] <> 'نموذج صنع' And [CodeInv] <> 4"
        If DatabaseType = 2 Then S1 = Replace_MySql(S1)

        ' The recordset is opened over the whole temp table so that Add_To_Ti can append to it
        ' with AddNew.
        Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi & "]")

        ' Each block below sends the same query in three dialects, chosen by DatabaseType (0, 1 or
        ' 2); only Access wraps dates in # signs. This first query sums non-correction movements
        ' of the first type.
        If DatabaseType = 0 Then
            GSQLCmd = New SqlCommand("Select Sum([QtyIn] - [QtyOut]) AS Rased1 From Stock_F_G WHERE [Date] < '" & _
            Format(FDate.Value, R_Date) & "' And [G_Code] = '" & Sql_Str(BCode.Text) & "'" & S1 & " And [NoInv] <> 'تصحيح' An" & _
            "d [Type] = '" & Sql_Str(SType.Items(0)) & "'", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT1.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDbCommand("Select Sum([QtyIn] - [QtyOut]) AS Rased1 From Stock_F_G WHERE [Date] < #" & _
            Format(FDate.Value, R_Date) & "# And [G_Code] = '" & Sql_Str(BCode.Text) & "'" & S1 & " And [NoInv] <> 'تصحيح' An" & _
            "d [Type] = '" & Sql_Str(SType.Items(0)) & "'", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT1.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySqlCommand("Select Sum(QtyIn - QtyOut) AS Rased1 From Stock_F_G WHERE Date < '" & _
            Format(FDate.Value, R_Date) & "' And G_Code = '" & Sql_Str(BCode.Text) & "'" & S1 & " And NoInv <> 'تصحيح' And T" & _
            "ype = '" & Sql_Str(SType.Items(0)) & "'", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT1.Load(MyDR)
            MyDR.Close()
        End If
        ' SUM over no rows returns NULL, which becomes an empty string; CDbl then throws, On Error
        ' Resume Next skips the line, and the balance stays as it was.
        If DT1.Rows.Count > 0 Then Rased1 = Math.Round(Rased1 + CDbl(DT1.Rows(0)("Rased1").ToString), Users_Digits)
        ' The rows are cleared so that the next Load starts with an empty table.
        DT1.Clear()

        If DatabaseType = 0 Then
            ' Corrections with NNoInv = -1 take their QtyOut away from the first type.
            GSQLCmd = New SqlCommand("Select Sum([QtyOut]) AS Rased1 From Stock_F_G WHERE [Date] < '" & Format(FDate.Value, R_Date) & "' And [G_Code] = '" & Sql_Str(BCode.Text) & "'" & S1 & " And [NoInv] = 'تصحيح' And [NNoInv] = -1", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT1.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDbCommand("Select Sum([QtyOut]) AS Rased1 From Stock_F_G WHERE [Date] < #" & Format(FDate.Value, R_Date) & "# And [G_Code] = '" & Sql_Str(BCode.Text) & "'" & S1 & " And [NoInv] = 'تصحيح' And [NNoInv] = -1", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT1.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySqlCommand("Select Sum(QtyOut) AS Rased1 From Stock_F_G WHERE Date < '" & Format(FDate.Value, R_Date) & "' And G_Code = '" & Sql_Str(BCode.Text) & "'" & S1 & " And NoInv = 'تصحيح' And NNoInv = -1", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT1.Load(MyDR)
            MyDR.Close()
        End If
        If DT1.Rows.Count > 0 Then Rased1 = Math.Round(Rased1 - CDbl(DT1.Rows(0)("Rased1").ToString), Users_Digits)
        DT1.Clear()

        If DatabaseType = 0 Then
            ' Corrections with NNoInv = 1 add their QtyIn to the first type. With first-type
            ' movements in 50 and out 20, a -1 correction out 5 and a 1 correction in 3, Rased1 =
            ' 30 - 5 + 3 = 28.
            GSQLCmd = New SqlCommand("Select Sum([QtyIn]) AS Rased1 From Stock_F_G WHERE [Date] < '" & Format(FDate.Value, R_Date) & "' And [G_Code] = '" & Sql_Str(BCode.Text) & "'" & S1 & " And [NoInv] = 'تصحيح' And [NNoInv] = 1", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT1.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDbCommand("Select Sum([QtyIn]) AS Rased1 From Stock_F_G WHERE [Date] < #" & Format(FDate.Value, R_Date) & "# And [G_Code] = '" & Sql_Str(BCode.Text) & "'" & S1 & " And [NoInv] = 'تصحيح' And [NNoInv] = 1", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT1.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySqlCommand("Select Sum(QtyIn) AS Rased1 From Stock_F_G WHERE Date < '" & Format(FDate.Value, R_Date) & "' And G_Code = '" & Sql_Str(BCode.Text) & "'" & S1 & " And NoInv = 'تصحيح' And NNoInv = 1", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT1.Load(MyDR)
            MyDR.Close()
        End If
        If DT1.Rows.Count > 0 Then Rased1 = Math.Round(Rased1 + CDbl(DT1.Rows(0)("Rased1").ToString), Users_Digits)
        DT1.Clear()

        If DatabaseType = 0 Then
            ' Unlike the per-row rule in Add_To_Ti, the opening value for the second balance
            ' counts only rows whose Type equals Items(1).
            GSQLCmd = New SqlCommand("Select Sum([QtyIn] - [QtyOut]) AS Rased2 From Stock_F_G WHERE [Date] < '" & _
            Format(FDate.Value, R_Date) & "' And [G_Code] = '" & Sql_Str(BCode.Text) & "'" & S1 & " And [NoInv] <> 'تصحيح' An" & _
            "d [Type] = '" & Sql_Str(SType.Items(1)) & "'", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT1.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDbCommand("Select Sum([QtyIn] - [QtyOut]) AS Rased2 From Stock_F_G WHERE [Date] < #" & _
            Format(FDate.Value, R_Date) & "# And [G_Code] = '" & Sql_Str(BCode.Text) & "'" & S1 & " And [NoInv] <> 'تصحيح' An" & _
            "d [Type] = '" & Sql_Str(SType.Items(1)) & "'", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT1.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySqlCommand("Select Sum(QtyIn - QtyOut) AS Rased2 From Stock_F_G WHERE Date < '" & _
            Format(FDate.Value, R_Date) & "' And G_Code = '" & Sql_Str(BCode.Text) & "'" & S1 & " And NoInv <> 'تصحيح' And T" & _
            "ype = '" & Sql_Str(SType.Items(1)) & "'", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT1.Load(MyDR)
            MyDR.Close()
        End If
        If DT1.Rows.Count > 0 Then Rased2 = Math.Round(Rased2 + CDbl(DT1.Rows(0)("Rased2").ToString), Users_Digits)
        DT1.Clear()

        If DatabaseType = 0 Then
            ' Mirror of the first-type corrections: NNoInv = 1 corrections take QtyOut away here,
            ' and NNoInv = -1 corrections add QtyIn.
            GSQLCmd = New SqlCommand("Select Sum([QtyOut]) AS Rased2 From Stock_F_G WHERE [Date] < '" & Format(FDate.Value, R_Date) & "' And [G_Code] = '" & Sql_Str(BCode.Text) & "'" & S1 & " And [NoInv] = 'تصحيح' And [NNoInv] = 1", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT1.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDbCommand("Select Sum([QtyOut]) AS Rased2 From Stock_F_G WHERE [Date] < #" & Format(FDate.Value, R_Date) & "# And [G_Code] = '" & Sql_Str(BCode.Text) & "'" & S1 & " And [NoInv] = 'تصحيح' And [NNoInv] = 1", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT1.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySqlCommand("Select Sum(QtyOut) AS Rased2 From Stock_F_G WHERE Date < '" & Format(FDate.Value, R_Date) & "' And G_Code = '" & Sql_Str(BCode.Text) & "'" & S1 & " And NoInv = 'تصحيح' And NNoInv = 1", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT1.Load(MyDR)
            MyDR.Close()
        End If
        If DT1.Rows.Count > 0 Then Rased2 = Math.Round(Rased2 - CDbl(DT1.Rows(0)("Rased2").ToString), Users_Digits)
        DT1.Clear()

        If DatabaseType = 0 Then
            GSQLCmd = New SqlCommand("Select Sum([QtyIn]) AS Rased2 From Stock_F_G WHERE [Date] < '" & Format(FDate.Value, R_Date) & "' And [G_Code] = '" & Sql_Str(BCode.Text) & "'" & S1 & " And [NoInv] = 'تصحيح' And [NNoInv] = -1", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT1.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDbCommand("Select Sum([QtyIn]) AS Rased2 From Stock_F_G WHERE [Date] < #" & Format(FDate.Value, R_Date) & "# And [G_Code] = '" & Sql_Str(BCode.Text) & "'" & S1 & " And [NoInv] = 'تصحيح' And [NNoInv] = -1", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT1.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySqlCommand("Select Sum(QtyIn) AS Rased2 From Stock_F_G WHERE Date < '" & Format(FDate.Value, R_Date) & "' And G_Code = '" & Sql_Str(BCode.Text) & "'" & S1 & " And NoInv = 'تصحيح' And NNoInv = -1", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT1.Load(MyDR)
            MyDR.Close()
        End If
        If DT1.Rows.Count > 0 Then Rased2 = Math.Round(Rased2 + CDbl(DT1.Rows(0)("Rased2").ToString), Users_Digits)
        DT1.Clear()

        ' When both opening balances are 0, no opening row is written and numbering starts at the
        ' first movement.
        If Not (Rased1 = 0) Or Not (Rased2 = 0) Then
            Add_To_Ti(0, 0)
        End If

        If DatabaseType = 0 Then
            ' Both date bounds are inclusive here, while the opening queries use strictly earlier
            ' dates, so each movement is counted in exactly one of the two.
            GSQLCmd = New SqlCommand("Select * From Stock_F_G WHERE [Date] >= '" & Format(FDate.Value, R_Date) & _
            "' And [Date] <= '" & Format(TDate.Value, R_Date) & "' And [G_Code] = '" & Sql_Str(BCode.Text) & "'" & S1 & " Orde" & _
            "r By [Date], [NumB], [Number], [Num]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader

            DT2.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDbCommand("Select * From Stock_F_G WHERE [Date] >= #" & Format(FDate.Value, R_Date) & _
            "# And [Date] <= #" & Format(TDate.Value, R_Date) & "# And [G_Code] = '" & Sql_Str(BCode.Text) & "'" & S1 & " Orde" & _
            "r By [Date], [NumB], [Number], [Num]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader

            DT2.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySqlCommand("Select * From Stock_F_G WHERE Date >= '" & _
            Format(FDate.Value, R_Date) & "' And Date <= '" & Format(TDate.Value, R_Date) & "' And G_Code = '" & _
            Sql_Str(BCode.Text) & "'" & S1 & " Order By Date, NumB, Number, Num", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader

            DT2.Load(MyDR)
            MyDR.Close()
        End If
        ' The form is disabled so a click cannot start a second run while the loop goes on;
        ' DoEvents lets the progress caption repaint.
        Me.Enabled = False
        For T As Integer = 0 To DT2.Rows.Count - 1
            Add_To_Ti(1, T)

            Application.DoEvents()
        Next
        Me.Enabled = True
        ' The temp table is complete, so the recordset and connection are closed before
        ' CmdOk_Click opens FrmINE24.
        DT2.Clear()

        TDataRc.Close()
        dbTemp.Close()

        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Read_Money fills the currency lists before "Different" is appended. Setting BCode last runs
    ''' its lookup with the product passed in through tCode.
    ''' </summary>
    Private Sub FrmIAE24_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")

        Read_Money(SMoney, LRMoney, LSolM)
        SGroup = tGroup

        ' "Different" is appended to all three lists together, with an empty RMoney and a SolM of
        ' 1, so it sits at the same index in each.
        SMoney.Items.Add("Different")
        LRMoney.Items.Add("")
        LSolM.Items.Add("1")
        SMoney.Text = "Different"

        SName.Text = ""
        BName.Text = ""
        NumCode = 0
        BCode.Text = tCode
    End Sub
    ''' <summary>
    ''' Builds the statement, then hands the chosen product, account, currency, group and dates to
    ''' FrmINE24 through globals before showing it.
    ''' </summary>
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        Dim Frm As New FrmINE24

        MoveAC()

        ' Removes the row count that Add_To_Ti left in the caption.
        Text = "Product Statement ..."

        tCode = BCode.Text
        tName = BName.Text
        ' tColor carries the account code and name joined by " - ", and tCodeR carries the
        ' currency name.
        tColor = SCode.Text & " - " & SName.Text
        tCodeR = SMoney.Text
        T_NumRec = NumCode
        F_Date = FDate.Value
        T_Date = TDate.Value
        tGroup = SGroup


        ' Users_Check(10) decides whether the statement opens alongside this form or blocks it
        ' until it is closed.
        If Users_Check(10) = True Then
            Frm.Show(Me)
        Else
            Frm.ShowDialog(Me)
        End If
    End Sub
    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Requires the Stock_A table to hold the matched product row; BCode_TextChanged calls it only
    ''' when a row exists and before it clears the table.
    ''' </summary>
    Private Sub Read_SType()
        SType.Items.Clear()
        SType.Items.Add(DS.Tables("Stock_A").Rows(0)("Type1").ToString)
        SType.Items.Add(DS.Tables("Stock_A").Rows(0)("Type2").ToString)
    End Sub
    ''' <summary>
    ''' Looks the product up on every change of BCode. A match fills the name, number, group,
    ''' currency global and type list and enables OK; no match or an empty code clears them and
    ''' disables OK, so MoveAC never runs without type names.
    ''' </summary>
    Private Sub BCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BCode.TextChanged
        On Error Resume Next
        If BCode.Text <> "" Then
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Sql_Str(BCode.Text) & "'", "Stock_A", DS)

            If DS.Tables("Stock_A").Rows.Count > 0 Then
                BName.Text = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                NumCode = Val(DS.Tables("Stock_A").Rows(0)("Number").ToString)
                SGroup = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                tMoney = DS.Tables("Stock_A").Rows(0)("Money").ToString

                Read_SType()

                CmdOk.Enabled = True
            Else
                SType.Items.Clear()
                CmdOk.Enabled = False
                BName.Text = ""
                NumCode = 0
            End If
            ' The table is emptied after its values are copied, so a later lookup starts from no
            ' rows.
            DS.Tables("Stock_A").Clear()
        Else
            SType.Items.Clear()
            CmdOk.Enabled = False
            BName.Text = ""
            NumCode = 0
        End If
    End Sub
    ''' <summary>
    ''' Shows the account name for SCode, or blank when no account matches. MoveAC filters on the
    ''' account only while this name is filled.
    ''' </summary>
    Private Sub SCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SCode.TextChanged
        On Error Resume Next
        If SCode.Text <> "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Sql_Str(SCode.Text) & "'", "ACC_A", DS)

            If DS.Tables("ACC_A").Rows.Count > 0 Then
                SName.Text = DS.Tables("ACC_A").Rows(0)("Name").ToString
            Else
                SName.Text = ""

            End If
            DS.Tables("ACC_A").Clear()
        Else
            SName.Text = ""
        End If

    End Sub
    ''' <summary>
    ''' F4 opens the product picker when Users_CheckL(11) allows it. The current values go out
    ''' through globals, and the code in column 1 of the chosen grid row is put into BCode, which
    ''' runs the lookup again.
    ''' </summary>
    Private Sub BCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) = True Then
            Dim Frm As New FrmBLE1
            Dim RDR As Integer

            tCode = BCode.Text
            tName = BName.Text
            tGroup = SGroup
            RDR = Frm.ShowDialog(Me)

            If RDR = DialogResult.OK Or RDR = DialogResult.Yes Then
                BCode.Text = Frm.DG.Item(1, Frm.DG.CurrentRow.Index).Value
            End If
        End If
    End Sub
    ''' <summary>
    ''' Account picker for SCode, gated by Users_CheckL(1). FoFo is set to 0 before it opens, and
    ''' the chosen code goes into SCode, which fills SName.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(1) = True Then
            Dim Frm As New FrmALE1
            Dim R As Integer

            tCode = SCode.Text
            tName = SName.Text
            FoFo = 0
            R = Frm.ShowDialog(Me)
            If R = DialogResult.OK Or R = DialogResult.Yes Then
                SCode.Text = Frm.DG.Item(1, Frm.DG.CurrentRow.Index).Value
            End If
        End If
    End Sub

    ''' <summary>
    ''' Matches the hidden lists' selection to the chosen currency by index, then copies that
    ''' currency's rate and text into SolM and RMoney.
    ''' </summary>
    Private Sub SMoney_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex

        SolM.Text = LSolM.Text
        RMoney.Text = LRMoney.Text
    End Sub

    ''' <summary>
    ''' Keeps SolM from being 0, since Add_To_Ti divides by it. Setting the text to 1 raises this
    ''' event again, which then makes no change.
    ''' </summary>
    Private Sub SolM_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolM.TextChanged
        If Val(SolM.Text) = 0 Then SolM.Text = 1
    End Sub
End Class
