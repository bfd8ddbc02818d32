' Builds a movement report for one Stock_A code between FDate and TDate. MoveAC first sums the
' code's Stock_F_G rows dated before FDate into two opening balances, one for each of the code's
' two types. It then walks the rows in the range and, through Add_To_Ti, writes each one with
' running balances into a table of a local temporary Access database. Each query is written three
' times, for SQL Server, Access and MySQL, and DatabaseType picks one. Rased1, Rased2 and CN are
' shared by the two methods, and MoveAC resets them before any row is added. The text-change
' handlers look up the codes and enable OK only for a known BCode; OK runs MoveAC and then passes
' the filter to FrmINA24 through shared globals.
Imports ADODB
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public Class FrmIAA24
    ''' <summary>
    ''' S1 holds the extra WHERE fragment built by MoveAC. It always starts with " And", so it can
    ''' be appended after the date and G_Code conditions. SGroup is the group of the chosen Stock_A
    ''' record.
    ''' </summary>
    Dim S1, SGroup As String
    ''' <summary>
    ''' DS receives the Stock_A and ACC_A lookups. DT1 holds one aggregate result at a time, and DT2
    ''' holds the movement rows for the date range.
    ''' </summary>
    Dim DS As New DataSet
    Dim DT1 As New DataTable
    Dim DT2 As New DataTable
    ''' <summary>
    ''' NumCode is the Number of the Stock_A record found for BCode, or 0 when none is found. CN
    ''' numbers the rows written to the temp table within one MoveAC run.
    ''' </summary>
    Dim NumCode As Integer
    Dim CN As Integer
    ''' <summary>
    ''' R1 is the price ratio for the current row. Rased1 and Rased2 are running balances for
    ''' SType.Items(0) and the other type; they carry over from one Add_To_Ti call to the next.
    ''' </summary>
    Dim R1, Rased1, Rased2 As Double
    ''' <summary>
    ''' The recordset is opened on the temp table by MoveAC, filled by Add_To_Ti, and closed at the
    ''' end of MoveAC.
    ''' </summary>
    Dim TDataRc As Recordset = New RecordsetClass
    ''' <summary>
    ''' These hidden list boxes run in parallel with SMoney: index i gives the RMoney and SolM
    ''' values for SMoney's entry i.
    ''' </summary>
    Dim LRMoney As New ListBox
    Dim LSolM As New ListBox
    ''' <summary>
    ''' After Read_SType runs, SType holds the record's Type1 at index 0 and Type2 at index 1.
    ''' MoveAC reads both indexes.
    ''' </summary>
    Dim SType As New ListBox
    '===============================
    Private Function SqlStr(ByVal Value As String) As String
        Dim R As String = Value
        ' Backslashes are doubled only for MySQL (DatabaseType 2); single quotes are doubled for
        ' all three engines. For example, O'Neil becomes O''Neil, so the value stays inside its
        ' quoted literal.
        If DatabaseType = 2 Then
            R = Replace(R, "\", "\\")
        End If
        R = Replace(R, "'", "''")
        Return R
    End Function
    '===============================
    Private Sub Add_To_Ti(ByVal Sam As Byte, ByVal X As Integer)
        ' If a field assignment fails, the error is skipped; the remaining fields and Update still
        ' run.
        On Error Resume Next

        With TDataRc
            ' Sam 0 writes the single carried-forward row, with zero quantities and the opening
            ' balances. Any other value copies DT2 row X.
            If Sam = 0 Then
                .AddNew()
                '=====
                CN = CN + 1
                ' CN is increased before it is written, so the first row of a run is numbered 1.
                .Fields("Number").Value = CN

                .Fields("NumInv").Value = 0
                .Fields("RecInv").Value = ""
                .Fields("CodeInv").Value = 20
                .Fields("NoInv").Value = "رصيد مدور"
                ' The carried-forward row is dated FDate, so it sorts ahead of the range rows,
                ' which are dated FDate or later.
                .Fields("Date").Value = FDate.Value
                .Fields("Money").Value = SMoney.Text
                .Fields("RMoney").Value = RMoney.Text
                .Fields("SolM").Value = Val(SolM.Text)
                .Fields("CodeA").Value = ""
                .Fields("NameA").Value = ""
                .Fields("CCode").Value = ""
                .Fields("Customer").Value = ""
                .Fields("NoteA").Value = "رصيد مدور"
                .Fields("Stock").Value = ""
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
                ' Rased1 and Rased2 here are the opening balances that MoveAC computed just before
                ' this call.
                .Fields("Rased1").Value = Rased1
                .Fields("Rased2").Value = Rased2

                .Update()
                ' The caption shows the row count as progress while the loop runs.
                Me.Text = "حركة مادة محددة ..." & CN
            Else
                .AddNew()
                CN = CN + 1
                .Fields("Number").Value = CN

                .Fields("NumInv").Value = DT2.Rows(X).Item("Number").ToString
                .Fields("RecInv").Value = DT2.Rows(X).Item("NumInv").ToString
                .Fields("CodeInv").Value = DT2.Rows(X).Item("CodeInv").ToString
                .Fields("NoInv").Value = DT2.Rows(X).Item("TSale").ToString      'اسم البيان
                .Fields("Date").Value = DT2.Rows(X).Item("Date").ToString
                ' If the row's currency equals the one selected in SMoney, its money fields are
                ' copied unchanged.
                If DT2.Rows(X).Item("Money").ToString = SMoney.Text Then
                    .Fields("Money").Value = SMoney.Text
                    .Fields("RMoney").Value = RMoney.Text
                    .Fields("SolM").Value = Val(SolM.Text)
                    .Fields("UPrice").Value = DT2.Rows(X).Item("UPrice").ToString
                    .Fields("Total").Value = DT2.Rows(X).Item("GG_Total").ToString
                    .Fields("SolRet").Value = DT2.Rows(X).Item("G_SolRet").ToString
                Else
                    ' The ratio's direction depends on Users_Check(33). Example: with SolM.Text 4
                    ' and row SolM 2, R1 is 2/4 = 0.5 when the check is true and 4/2 = 2 when it
                    ' is false. Val of an empty or non-numeric SolM gives 0, which makes the
                    ' second division unbounded.
                    If Users_Check(33) Then
                        R1 = Val(DT2.Rows(X).Item("SolM").ToString) / Val(SolM.Text)
                    Else
                        R1 = Val(SolM.Text) / Val(DT2.Rows(X).Item("SolM").ToString)
                    End If
                    ' "مختلفة" is the extra SMoney entry added in Load. When it is selected, each
                    ' row keeps its own currency and values, and R1 is not applied.
                    If SMoney.Text = "مختلفة" Then
                        .Fields("Money").Value = DT2.Rows(X).Item("Money").ToString
                        .Fields("RMoney").Value = DT2.Rows(X).Item("RMoney").ToString
                        .Fields("SolM").Value = DT2.Rows(X).Item("SolM").ToString
                        .Fields("UPrice").Value = DT2.Rows(X).Item("UPrice").ToString
                        .Fields("Total").Value = DT2.Rows(X).Item("GG_Total").ToString
                        .Fields("SolRet").Value = DT2.Rows(X).Item("G_SolRet").ToString
                    Else
                        .Fields("Money").Value = SMoney.Text
                        .Fields("RMoney").Value = RMoney.Text
                        .Fields("SolM").Value = Val(SolM.Text)
                        ' The row's values are converted into the selected currency. Example:
                        ' UPrice 10 with R1 = 2 becomes 20, rounded to Users_Digits places.
                        .Fields("UPrice").Value = Math.Round(DT2.Rows(X).Item("UPrice").ToString * R1, Users_Digits)
                        .Fields("Total").Value = Math.Round(DT2.Rows(X).Item("GG_Total").ToString * R1, Users_Digits)
                        .Fields("SolRet").Value = Math.Round(DT2.Rows(X).Item("G_SolRet").ToString * R1, Users_Digits)
                    End If
                End If
                .Fields("CodeA").Value = DT2.Rows(X).Item("Code").ToString
                .Fields("NameA").Value = DT2.Rows(X).Item("Name").ToString
                .Fields("CCode").Value = DT2.Rows(X).Item("CCode").ToString
                .Fields("Customer").Value = DT2.Rows(X).Item("Customer").ToString
                .Fields("NoteA").Value = DT2.Rows(X).Item("Note").ToString
                .Fields("Stock").Value = DT2.Rows(X).Item("Stock").ToString
                .Fields("SGroup").Value = DT2.Rows(X).Item("SGroup").ToString
                .Fields("NumCodeI").Value = NumCode
                .Fields("CodeI").Value = BCode.Text
                .Fields("NameI").Value = BName.Text
                .Fields("Type").Value = DT2.Rows(X).Item("Type").ToString
                .Fields("Serial").Value = DT2.Rows(X).Item("Serial").ToString
                .Fields("Note").Value = DT2.Rows(X).Item("G_Note").ToString
                .Fields("Mensure").Value = DT2.Rows(X).Item("Mensure").ToString
                .Fields("Color").Value = DT2.Rows(X).Item("Color").ToString
                .Fields("Discount").Value = DT2.Rows(X).Item("G_Discount").ToString
                .Fields("VAT").Value = DT2.Rows(X).Item("G_VAT").ToString
                .Fields("QtyIn").Value = DT2.Rows(X).Item("QtyIn").ToString
                .Fields("QtyOut").Value = DT2.Rows(X).Item("QtyOut").ToString
                .Fields("SSend").Value = DT2.Rows(X).Item("SSend").ToString
                .Fields("Date1").Value = DT2.Rows(X).Item("Date1").ToString
                .Fields("Date2").Value = DT2.Rows(X).Item("Date2").ToString

                ' Correction rows move both balances by NNoInv, as in MoveAC. Other rows whose Type
                ' equals the item's first type feed Rased1, and every other type feeds Rased2. The
                ' balances are rounded at each step, so both depend on DT2 keeping the query's
                ' date order.
                If DT2.Rows(X).Item("NoInv").ToString = "تصحيح" Then
                    ' Example for NNoInv -1 with QtyOut 2 and QtyIn 2: Rased1 goes from 10 to 8
                    ' and Rased2 from 5 to 7. For NNoInv 1 the movement is the other way round.
                    If Val(DT2.Rows(X).Item("NNoInv").ToString) = -1 Then
                        Rased1 = Math.Round(Rased1 - DT2.Rows(X).Item("QtyOut").ToString, Users_Digits)
                        Rased2 = Math.Round(Rased2 + DT2.Rows(X).Item("QtyIn").ToString, Users_Digits)
                    ElseIf Val(DT2.Rows(X).Item("NNoInv").ToString) = 1 Then
                        Rased1 = Math.Round(Rased1 + DT2.Rows(X).Item("QtyIn").ToString, Users_Digits)
                        Rased2 = Math.Round(Rased2 - DT2.Rows(X).Item("QtyOut").ToString, Users_Digits)
                    End If
                ElseIf DT2.Rows(X).Item("Type").ToString = SType.Items(0) Then
                    Rased1 = Math.Round(Rased1 + DT2.Rows(X).Item("QtyIn").ToString - DT2.Rows(X).Item("QtyOut").ToString, Users_Digits)
                Else
                    Rased2 = Math.Round(Rased2 + DT2.Rows(X).Item("QtyIn").ToString - DT2.Rows(X).Item("QtyOut").ToString, Users_Digits)
                End If
                ' Both balances are stored on every row, so each row shows the position after that
                ' row's movement.
                .Fields("Rased1").Value = Rased1
                .Fields("Rased2").Value = Rased2

                .Update()
                Me.Text = "حركة مادة محددة ..." & CN
            End If
        End With
    End Sub
    '==================================================
    Private Sub MoveAC()
        ' Query or field errors are skipped and the run continues. Any statement that fails leaves
        ' the value it would have set unchanged.
        On Error Resume Next

        Me.Cursor = Cursors.WaitCursor

        ' The temp database is closed first if it is already open, because ADO raises an error
        ' when Open is called on an open connection.
        If dbTemp.State = ObjectStateEnum.adStateOpen Then
            dbTemp.Close()
        End If
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")

        ' TTi is the temp table for this run. It is created before the recordset is opened on it.
        TTi = Get_TableName()
        Create_Tables(TTi, 1)

        ' The balances and CN are reset here because Add_To_Ti only adds to them.
        Rased1 = 0
        Rased2 = 0

        S1 = ""
        CN = 0

        ' The Code condition is added only when SName holds a name, which SCode_TextChanged sets
        ' when the ACC_A lookup finds SCode.
        If SName.Text <> "" Then
            S1 = S1 & " And [Code] = '" & SqlStr(SCode.Text) & "'"
        End If
        ' Rows whose NoInv is "نموذج صنع" and rows with CodeInv 4 are always left out, both from
        ' the opening sums and from the range.
        S1 = S1 & " And [NoInv] <> 'نموذج صنع' And [CodeInv] <> 4"

        ' S1 is built with bracketed names, which the MySQL queries below do not use, so it first
        ' goes through Replace_MySql.
        If DatabaseType = 2 Then
            S1 = Replace_MySql(S1)
        End If
        '=========================================

        Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi & "]")
        '=========================================

        If DatabaseType = 0 Then
            ' Opening Rased1 starts as the net In minus Out of all non-correction rows before
            ' FDate that have type SType.Items(0). The next two queries then apply the correction
            ' rows to it, in the same way Add_To_Ti does.
            GSQLCmd = New SqlClient.SqlCommand("Select Sum([QtyIn] - [QtyOut]) AS Rased1 From Stock_F_G" &
                                               " WHERE [Date] < '" & Format(FDate.Value, R_Date) & "' And [G_Code] = '" & SqlStr(BCode.Text) & "'" & S1 &
                                               " And [NoInv] <> 'تصحيح' And [Type] = '" & SqlStr(SType.Items(0).ToString) & "'", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT1.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New System.Data.OleDb.OleDbCommand("Select Sum([QtyIn] - [QtyOut]) AS Rased1 From Stock_F_G" &
                                                           " WHERE [Date] < #" & Format(FDate.Value, R_Date) & "# And [G_Code] = '" & SqlStr(BCode.Text) & "'" & S1 &
                                                           " And [NoInv] <> 'تصحيح' And [Type] = '" & SqlStr(SType.Items(0).ToString) & "'", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT1.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySqlCommand("Select Sum(QtyIn - QtyOut) AS Rased1 From Stock_F_G" &
                                        " WHERE Date < '" & Format(FDate.Value, R_Date) & "' And G_Code = '" & SqlStr(BCode.Text) & "'" & S1 &
                                        " And NoInv <> 'تصحيح' And Type = '" & SqlStr(SType.Items(0).ToString) & "'", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT1.Load(MyDR)
            MyDR.Close()
        End If
        ' A Sum with no matching rows still returns one row, holding NULL. Its text is empty, the
        ' conversion fails, and the skipped line leaves Rased1 unchanged.
        If DT1.Rows.Count > 0 Then
            Rased1 = Math.Round(Rased1 + DT1.Rows(0).Item("Rased1").ToString, Users_Digits)
        End If

        ' DT1 is emptied before each Load, so Rows(0) is always the row of the query just run.
        DT1.Clear()
        If DatabaseType = 0 Then
            ' Corrections with NNoInv -1 take their QtyOut off Rased1, matching the first
            ' correction case in Add_To_Ti.
            GSQLCmd = New SqlClient.SqlCommand("Select Sum([QtyOut]) AS Rased1 From Stock_F_G" &
                                               " WHERE [Date] < '" & Format(FDate.Value, R_Date) & "' And [G_Code] = '" & SqlStr(BCode.Text) & "'" & S1 &
                                               " And [NoInv] = 'تصحيح' And [NNoInv] = -1", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT1.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New System.Data.OleDb.OleDbCommand("Select Sum([QtyOut]) AS Rased1 From Stock_F_G" &
                                                           " WHERE [Date] < #" & Format(FDate.Value, R_Date) & "# And [G_Code] = '" & SqlStr(BCode.Text) & "'" & S1 &
                                                           " And [NoInv] = 'تصحيح' And [NNoInv] = -1", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT1.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySqlCommand("Select Sum(QtyOut) AS Rased1 From Stock_F_G" &
                                        " WHERE Date < '" & Format(FDate.Value, R_Date) & "' And G_Code = '" & SqlStr(BCode.Text) & "'" & S1 &
                                        " And NoInv = 'تصحيح' And NNoInv = -1", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT1.Load(MyDR)
            MyDR.Close()
        End If
        If DT1.Rows.Count > 0 Then
            Rased1 = Math.Round(Rased1 - DT1.Rows(0).Item("Rased1").ToString, Users_Digits)
        End If

        '======================================
        DT1.Clear()
        If DatabaseType = 0 Then
            ' Corrections with NNoInv 1 add their QtyIn to Rased1.
            GSQLCmd = New SqlClient.SqlCommand("Select Sum([QtyIn]) AS Rased1 From Stock_F_G" &
                                               " WHERE [Date] < '" & Format(FDate.Value, R_Date) & "' And [G_Code] = '" & SqlStr(BCode.Text) & "'" & S1 &
                                               " And [NoInv] = 'تصحيح' And [NNoInv] = 1", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT1.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New System.Data.OleDb.OleDbCommand("Select Sum([QtyIn]) AS Rased1 From Stock_F_G" &
                                                           " WHERE [Date] < #" & Format(FDate.Value, R_Date) & "# And [G_Code] = '" & SqlStr(BCode.Text) & "'" & S1 &
                                                           " And [NoInv] = 'تصحيح' And [NNoInv] = 1", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT1.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySqlCommand("Select Sum(QtyIn) AS Rased1 From Stock_F_G" &
                                          " WHERE Date < '" & Format(FDate.Value, R_Date) & "' And G_Code = '" & SqlStr(BCode.Text) & "'" & S1 &
                                          " And NoInv = 'تصحيح' And NNoInv = 1", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT1.Load(MyDR)
            MyDR.Close()
        End If
        If DT1.Rows.Count > 0 Then
            Rased1 = Math.Round(Rased1 + DT1.Rows(0).Item("Rased1").ToString, Users_Digits)
        End If


        '======================
        DT1.Clear()
        If DatabaseType = 0 Then
            ' Opening Rased2 is built from SType.Items(1) in the same way, but the correction
            ' directions are reversed: NNoInv 1 subtracts QtyOut and NNoInv -1 adds QtyIn.
            GSQLCmd = New SqlClient.SqlCommand("Select Sum([QtyIn] - [QtyOut]) AS Rased2 From Stock_F_G" &
                                               " WHERE [Date] < '" & Format(FDate.Value, R_Date) & "' And [G_Code] = '" & SqlStr(BCode.Text) & "'" & S1 &
                                               " And [NoInv] <> 'تصحيح' And [Type] = '" & SqlStr(SType.Items(1).ToString) & "'", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT1.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New System.Data.OleDb.OleDbCommand("Select Sum([QtyIn] - [QtyOut]) AS Rased2 From Stock_F_G" &
                                                           " WHERE [Date] < #" & Format(FDate.Value, R_Date) & "# And [G_Code] = '" & SqlStr(BCode.Text) & "'" & S1 &
                                                           " And [NoInv] <> 'تصحيح' And [Type] = '" & SqlStr(SType.Items(1).ToString) & "'", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT1.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySqlCommand("Select Sum(QtyIn - QtyOut) AS Rased2 From Stock_F_G" &
                                        " WHERE Date < '" & Format(FDate.Value, R_Date) & "' And G_Code = '" & SqlStr(BCode.Text) & "'" & S1 &
                                        " And NoInv <> 'تصحيح' And Type = '" & SqlStr(SType.Items(1).ToString) & "'", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT1.Load(MyDR)
            MyDR.Close()
        End If
        If DT1.Rows.Count > 0 Then
            Rased2 = Math.Round(Rased2 + DT1.Rows(0).Item("Rased2").ToString, Users_Digits)
        End If

        DT1.Clear()
        If DatabaseType = 0 Then
            GSQLCmd = New SqlClient.SqlCommand("Select Sum([QtyOut]) AS Rased2 From Stock_F_G" &
                                               " WHERE [Date] < '" & Format(FDate.Value, R_Date) & "' And [G_Code] = '" & SqlStr(BCode.Text) & "'" & S1 &
                                               " And [NoInv] = 'تصحيح' And [NNoInv] = 1", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT1.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New System.Data.OleDb.OleDbCommand("Select Sum([QtyOut]) AS Rased2 From Stock_F_G" &
                                                           " WHERE [Date] < #" & Format(FDate.Value, R_Date) & "# And [G_Code] = '" & SqlStr(BCode.Text) & "'" & S1 &
                                                           " And [NoInv] = 'تصحيح' And [NNoInv] = 1", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT1.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySqlCommand("Select Sum(QtyOut) AS Rased2 From Stock_F_G" &
                                        " WHERE Date < '" & Format(FDate.Value, R_Date) & "' And G_Code = '" & SqlStr(BCode.Text) & "'" & S1 &
                                        " And NoInv = 'تصحيح' And NNoInv = 1", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT1.Load(MyDR)
            MyDR.Close()
        End If
        If DT1.Rows.Count > 0 Then
            Rased2 = Math.Round(Rased2 - DT1.Rows(0).Item("Rased2").ToString, Users_Digits)
        End If

        DT1.Clear()
        If DatabaseType = 0 Then
            GSQLCmd = New SqlClient.SqlCommand("Select Sum([QtyIn]) AS Rased2 From Stock_F_G" &
                                               " WHERE [Date] < '" & Format(FDate.Value, R_Date) & "' And [G_Code] = '" & SqlStr(BCode.Text) & "'" & S1 &
                                               " And [NoInv] = 'تصحيح' And [NNoInv] = -1", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT1.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New System.Data.OleDb.OleDbCommand("Select Sum([QtyIn]) AS Rased2 From Stock_F_G" &
                                                           " WHERE [Date] < #" & Format(FDate.Value, R_Date) & "# And [G_Code] = '" & SqlStr(BCode.Text) & "'" & S1 &
                                                           " And [NoInv] = 'تصحيح' And [NNoInv] = -1", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT1.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySqlCommand("Select Sum(QtyIn) AS Rased2 From Stock_F_G" &
                                          " WHERE Date < '" & Format(FDate.Value, R_Date) & "' And G_Code = '" & SqlStr(BCode.Text) & "'" & S1 &
                                          " And NoInv = 'تصحيح' And NNoInv = -1", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT1.Load(MyDR)
            MyDR.Close()
        End If
        If DT1.Rows.Count > 0 Then
            Rased2 = Math.Round(Rased2 + DT1.Rows(0).Item("Rased2").ToString, Users_Digits)
        End If
        DT1.Clear()
        '=====================================
        If Rased1 <> 0 Or Rased2 <> 0 Then
            Add_To_Ti(0, 0)
        End If
        '=====================================
        If DatabaseType = 0 Then
            ' Both ends of the range are inclusive. The sort on Date, NumB, Number, Num fixes the
            ' order in which the running balances accumulate.
            GSQLCmd = New SqlClient.SqlCommand("Select * From Stock_F_G" &
                                               " WHERE [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "'" &
                                               " And [G_Code] = '" & SqlStr(BCode.Text) & "'" & S1 &
                                               " Order By [Date], [NumB], [Number], [Num]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT2.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New System.Data.OleDb.OleDbCommand("Select * From Stock_F_G" &
                                                           " WHERE [Date] >= #" & Format(FDate.Value, R_Date) & "# And [Date] <= #" & Format(TDate.Value, R_Date) & "#" &
                                                           " And [G_Code] = '" & SqlStr(BCode.Text) & "'" & S1 &
                                                           " Order By [Date], [NumB], [Number], [Num]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT2.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySqlCommand("Select * From Stock_F_G" &
                                        " WHERE Date >= '" & Format(FDate.Value, R_Date) & "' And Date <= '" & Format(TDate.Value, R_Date) & "'" &
                                        " And G_Code = '" & SqlStr(BCode.Text) & "'" & S1 &
                                        " Order By Date, NumB, Number, Num", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT2.Load(MyDR)
            MyDR.Close()
        End If
        ' The form is disabled while DoEvents runs, so a second OK cannot re-enter MoveAC.
        Me.Enabled = False
        ' Each DT2 row is passed by index, and Add_To_Ti reads it from the DT2 field. DoEvents
        ' keeps the caption counter repainting.
        For I As Integer = 0 To DT2.Rows.Count - 1
            Add_To_Ti(1, I)
            Application.DoEvents()
        Next
        Me.Enabled = True
        ' DT2 is emptied so the next run's Load starts from an empty table.
        DT2.Clear()

        ' The recordset is closed before the connection it was opened on. This runs before CmdOk
        ' opens FrmINA24.
        TDataRc.Close()
        dbTemp.Close()
        Me.Cursor = Cursors.Default

    End Sub
    Private Sub FrmBAA44_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Get_Dates sets FDate and TDate from Stock_F.
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")

        ' Read_Money fills SMoney and the two hidden lists. The lines below then add one entry to
        ' each list, so the three indexes stay aligned.
        Read_Money(SMoney, LRMoney, LSolM)
        SGroup = tGroup
        SMoney.Items.Add("مختلفة")
        LRMoney.Items.Add("")
        ' The "مختلفة" entry gets SolM 1 and an empty RMoney. It is selected by default, so rows
        ' keep their own currency unless the user picks another.
        LSolM.Items.Add("1")
        SMoney.Text = "مختلفة"

        SName.Text = ""
        BName.Text = ""
        NumCode = 0
        ' Setting BCode from tCode fires BCode_TextChanged. That lookup fills BName, NumCode,
        ' SGroup and SType and sets whether OK is enabled.
        BCode.Text = tCode
    End Sub

    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        Dim FrmCh As New FrmINA24

        ' MoveAC must finish filling the temp table before FrmINA24 is created and shown, because
        ' the form is shown only after this call.
        MoveAC()
        Me.Text = "حركة مادة محددة ..."

        ' The filter values are handed to FrmINA24 through these shared globals. The SCode and
        ' SName pair is joined with " - " into tColor.
        tCode = BCode.Text
        tName = BName.Text
        tColor = SCode.Text & " - " & SName.Text
        tCodeR = SMoney.Text

        T_NumRec = NumCode

        F_Date = FDate.Value
        T_Date = TDate.Value

        tGroup = SGroup

        ' Users_Check(10) decides whether the report opens modeless or modal.
        If Users_Check(10) Then
            FrmCh.Show(Me)
        Else
            FrmCh.ShowDialog(Me)
        End If
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Callers must first load at least one Stock_A row into DS; BCode_TextChanged calls this only
    ''' after checking Rows.Count.
    ''' </summary>
    Private Sub Read_SType()
        SType.Items.Clear()
        SType.Items.Add(DS.Tables("Stock_A").Rows(0)("Type1").ToString)
        SType.Items.Add(DS.Tables("Stock_A").Rows(0)("Type2").ToString)
    End Sub
    Private Sub BCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BCode.TextChanged
        On Error Resume Next

        ' Whenever BCode is empty or unknown, SType is cleared and OK is disabled, so MoveAC never
        ' runs without the two type names it indexes.
        If BCode.Text <> "" Then
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlStr(BCode.Text) & "'", "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                BName.Text = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                NumCode = Val(DS.Tables("Stock_A").Rows(0)("Number").ToString)
                SGroup = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                ' tMoney is a shared global and is set on every successful lookup.
                tMoney = DS.Tables("Stock_A").Rows(0)("Money").ToString
                Read_SType()
                CmdOk.Enabled = True
            Else
                SType.Items.Clear()
                CmdOk.Enabled = False
                BName.Text = ""
                NumCode = 0
            End If
            ' The table is emptied after each lookup, so the Rows.Count check on the next lookup
            ' sees only that lookup's rows.
            DS.Tables("Stock_A").Clear()
        Else
            SType.Items.Clear()
            CmdOk.Enabled = False
            BName.Text = ""
            NumCode = 0
        End If
    End Sub

    Private Sub SCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SCode.TextChanged
        On Error Resume Next

        If SCode.Text <> "" Then
            ' SName is set only when ACC_A has SCode. MoveAC tests SName, not SCode, before
            ' filtering on Code.
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & SqlStr(SCode.Text) & "'", "ACC_A", DS)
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

    Private Sub BCode_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BCode.KeyDown
        On Error Resume Next
        ' F4 opens the picker only when Users_CheckL(11) allows it. The current values are passed
        ' through tCode, tName and tGroup.
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            Dim FrmGCh As New FrmBLA1
            Dim Check As Integer

            tCode = BCode.Text
            tName = BName.Text
            tGroup = SGroup

            Check = FrmGCh.ShowDialog(Me)
            ' Results 1 and 6 are DialogResult.OK and DialogResult.Yes. Column 1 of the picked
            ' grid row goes into BCode, which fires its lookup.
            If Check = 1 Or Check = 6 Then BCode.Text = FrmGCh.DG.Item(1, FrmGCh.DG.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub SCode_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(1) Then
            Dim FrmSACh As New FrmALA1
            Dim Check As Integer

            tCode = SCode.Text
            tName = SName.Text
            ' FoFo is a shared global and is reset before the picker is shown.
            FoFo = 0

            Check = FrmSACh.ShowDialog(Me)
            If Check = 1 Or Check = 6 Then SCode.Text = FrmSACh.DG.Item(1, FrmSACh.DG.CurrentRow.Index).Value

        End If
    End Sub

    Private Sub SMoney_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        ' Matching indexes keep SolM and RMoney paired with the selected currency. The "مختلفة"
        ' entry gives SolM 1 and an empty RMoney.
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text
        RMoney.Text = LRMoney.Text
    End Sub

    Private Sub SolM_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolM.TextChanged
        ' An empty, zero or non-numeric SolM is replaced with 1, which keeps the divisions in
        ' Add_To_Ti away from zero. The assignment fires this handler again, and Val("1") stops it
        ' there.
        If Val(SolM.Text) = 0 Then SolM.Text = 1
    End Sub
End Class
