' Merges invoices of one CodeInv within a date range: invoices in Stock_F that share Date, Money,
' SolM, Code, TPay, SalesMan, PayE, SP and Send are folded into the invoice being scanned.
' CmdOk_Click walks the invoices in date order and seeds the F_ totals from the current one.
' Collecting then finds its twins, moves or sums their Stock_G lines into it, repoints their
' Stock_D rows, adds their totals to the F_ fields and deletes them. After a successful merge the
' click handler writes the totals back, reloads the list and starts again from the first invoice.
' Every query is built for SQL Server, Access or MySQL according to DatabaseType.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public Class FrmCollA

    ''' <summary>
    ''' Holds the scanned invoice list and, in its Stock_G table, the results of searches among the
    ''' target invoice's lines; each Fill appends rows, so the tables are cleared between uses.
    ''' </summary>
    Private DS As New DataSet
    ''' <summary>
    ''' Holds the twins of the current invoice and the lines of the twin being merged.
    ''' </summary>
    Private DS1 As New DataSet
    ''' <summary>
    ''' Every query is limited to this invoice kind, and Load copies FoFo again, so the value in
    ''' force when the form opens is the one used.
    ''' </summary>
    Private CodeInv As Byte = FoFo
    ''' <summary>
    ''' There is one adapter per backend: SqlClient for DatabaseType 0, OleDb for Access (1) with
    ''' #-delimited dates, and MySqlClient for 2. Each query replaces the previous adapter.
    ''' </summary>
    Private Adapt As New SqlDataAdapter
    Private AAdapt As New OleDbDataAdapter
    Private MAdapt As New MySqlDataAdapter
    ''' <summary>
    ''' Running totals of the target invoice: CmdOk_Click seeds them from its row, Collecting adds
    ''' each merged twin's values rounded to Users_Digits, and CmdOk_Click writes the sums back to
    ''' the target's row.
    ''' </summary>
    Private F_Total As Double
    Private F_SolNet As Double
    Private F_SolH As Double
    Private F_SolOther As Double
    Private F_SolD As Double
    Private F_SolPay As Double
    Private F_SolRet As Double
    Private F_MVAT As Double
    ''' <summary>
    ''' Starts at the row's PayTime, or at 1 when FPay is reset, and grows by one for each merged
    ''' twin; e.g. a reset to 1 followed by two merged twins gives 3.
    ''' </summary>
    Private F_PayTime As Double
    Private F_Payment As Double

    '---Text Literal For The Current Database
    Private Function SqlText(ByVal Value As String) As String
        ' Single quotes are doubled inside a quoted literal, the form Replace_MySql also reads as
        ' one literal. MySQL takes a backslash as an escape too, so there it is doubled as well.
        If DatabaseType = 2 Then Value = Value.Replace("\", "\\")
        Return Value.Replace("'", "''")
    End Function

    '---True - False Collecting
    Private Function Collecting(ByVal i As Integer) As Boolean
        ' A failing query or update is skipped and execution goes on with the next statement, but
        ' an invoice whose lines did not all merge is neither counted nor deleted: the merge stops
        ' there and the result reflects only the invoices merged before it.
        On Error Resume Next

        ' This is True once any matching invoice has been merged and deleted, telling the caller
        ' to write totals and rescan.
        Dim RetValue As Boolean = False

        '---Collect From [Stock_F],[Stock_G]
        Dim StrF As String = " Where [CodeInv] = " & CodeInv & " And [Number] <> " & DS.Tables("Stock_F").Rows(i).Item("Number").ToString & _
            " And [Money] = '" & SqlText(DS.Tables("Stock_F").Rows(i).Item("Money").ToString) & "' And [SolM] = " & DS.Tables("Stock_F").Rows(i).Item("SolM").ToString & _
            " And [Code] = '" & SqlText(DS.Tables("Stock_F").Rows(i).Item("Code").ToString) & "' And [TPay] = '" & SqlText(DS.Tables("Stock_F").Rows(i).Item("TPay").ToString) & _
            "' And [SalesMan] = '" & SqlText(DS.Tables("Stock_F").Rows(i).Item("SalesMan").ToString) & "' And [PayE] ='" & SqlText(DS.Tables("Stock_F").Rows(i).Item("PayE").ToString) & "'"
        ' Date, SP and Send are written differently per backend: SQL Server gets a quoted date and
        ' the flags as quoted True/False text. Access gets a #-delimited date and bare flags.
        ' MySQL gets the fragment rewritten by Replace_MySql and bare flags.
        If DatabaseType = 0 Then
            Adapt = New SqlDataAdapter("SELECT * FROM [Stock_F]" & StrF & " And [Date] = '" & Format(CDate(DS.Tables("Stock_F").Rows(i).Item("Date").ToString), R_Date) & "' And [SP] = '" & CBool(DS.Tables("Stock_F").Rows(i).Item("SP").ToString) & "' And [Send] = '" & CBool(DS.Tables("Stock_F").Rows(i).Item("Send").ToString) & "' Order By [Date], [NumB]", GSQLConnection)
            Adapt.Fill(DS1, "Stock_F")
        ElseIf DatabaseType = 1 Then
            AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_F]" & StrF & " And [Date] = #" & Format(CDate(DS.Tables("Stock_F").Rows(i).Item("Date").ToString), R_Date) & "# And [SP] = " & CBool(DS.Tables("Stock_F").Rows(i).Item("SP").ToString) & " And [Send] = " & CBool(DS.Tables("Stock_F").Rows(i).Item("Send").ToString) & " Order By [Date], [NumB]", AccessConnection)
            AAdapt.Fill(DS1, "Stock_F")
        ElseIf DatabaseType = 2 Then
            MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_F" & Replace_MySql(StrF) & " And Date = '" & Format(CDate(DS.Tables("Stock_F").Rows(i).Item("Date").ToString), R_Date) & "' And SP = " & CBool(DS.Tables("Stock_F").Rows(i).Item("SP").ToString) & " And Send = " & CBool(DS.Tables("Stock_F").Rows(i).Item("Send").ToString) & " Order By Date, NumB", MySQLConnection)
            MAdapt.Fill(DS1, "Stock_F")
        End If
        Dim m As Integer
        ' Twins are merged one at a time in Date, NumB order, which decides how far the merge gets
        ' if an error stops the loop.
        For m = 0 To DS1.Tables("Stock_F").Rows.Count - 1
            '---True 
            RetValue = True
            ' Resetting Err here means the check after the line loop sees only errors raised while
            ' this twin's lines were loaded and merged.
            Err.Clear()

            If DatabaseType = 0 Then
                Adapt = New SqlDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & DS1.Tables("Stock_F").Rows(m).Item("Number").ToString & " Order By [Num]", GSQLConnection)
                Adapt.Fill(DS1, "Stock_G")
            ElseIf DatabaseType = 1 Then
                AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & DS1.Tables("Stock_F").Rows(m).Item("Number").ToString & " Order By [Num]", AccessConnection)
                AAdapt.Fill(DS1, "Stock_G")
            ElseIf DatabaseType = 2 Then
                MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_G Where Number = " & DS1.Tables("Stock_F").Rows(m).Item("Number").ToString & " Order By Num", MySQLConnection)
                MAdapt.Fill(DS1, "Stock_G")
            End If
            Dim t As Integer
            ' For each line of the twin, the target is searched for a line with the same Stock,
            ' Code, Type, TypeE, UPrice and Gather. The search fills DS.Stock_G, which must be
            ' empty beforehand because Rows(0) is taken as the match.
            For t = 0 To DS1.Tables("Stock_G").Rows.Count - 1
                '---Collect Same Products In [Stock_G]
                Dim StrG As String = " Where [Number] = " & DS.Tables("Stock_F").Rows(i).Item("Number").ToString & " And [Stock] = '" & SqlText(DS1.Tables("Stock_G").Rows(t).Item("Stock").ToString) & "' And [Code] = '" & SqlText(DS1.Tables("Stock_G").Rows(t).Item("Code").ToString) & "' And [Type] = '" & SqlText(DS1.Tables("Stock_G").Rows(t).Item("Type").ToString) & "' And [TypeE] = '" & SqlText(DS1.Tables("Stock_G").Rows(t).Item("TypeE").ToString) & "' And [UPrice] = " & DS1.Tables("Stock_G").Rows(t).Item("UPrice").ToString
                If DatabaseType = 0 Then
                    StrG = StrG & " And Gather = '" & CBool(DS1.Tables("Stock_G").Rows(t).Item("Gather").ToString) & "'"
                    Adapt = New SqlDataAdapter("SELECT * FROM [Stock_G]" & StrG, GSQLConnection)
                    Adapt.Fill(DS, "Stock_G")
                ElseIf DatabaseType = 1 Then
                    StrG = StrG & " And Gather = " & CBool(DS1.Tables("Stock_G").Rows(t).Item("Gather").ToString)
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_G]" & StrG, AccessConnection)
                    AAdapt.Fill(DS, "Stock_G")
                ElseIf DatabaseType = 2 Then
                    StrG = Replace_MySql(StrG) & " And Gather = " & CBool(DS1.Tables("Stock_G").Rows(t).Item("Gather").ToString)
                    MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_G" & StrG, MySQLConnection)
                    MAdapt.Fill(DS, "Stock_G")
                End If
                ' A matching line absorbs the twin's Qty, Total, TVAT and SolRet; e.g. Qty 3 on
                ' the target and 2 on the twin gives 5. The twin's own line and its Stock_D rows
                ' stay in place and are deleted with the twin below.
                If DS.Tables("Stock_G").Rows.Count > 0 Then
                    '---Update Card
                    CardG_Qty = Math.Round(Val(DS1.Tables("Stock_G").Rows(t).Item("Qty").ToString) + Val(DS.Tables("Stock_G").Rows(0).Item("Qty").ToString), Users_Digits)
                    CardG_Total = Math.Round(Val(DS1.Tables("Stock_G").Rows(t).Item("Total").ToString) + Val(DS.Tables("Stock_G").Rows(0).Item("Total").ToString), Users_Digits)
                    CardG_Maden = Math.Round(Val(DS1.Tables("Stock_G").Rows(t).Item("TVAT").ToString) + Val(DS.Tables("Stock_G").Rows(0).Item("TVAT").ToString), Users_Digits)
                    CardG_Daen = Math.Round(Val(DS1.Tables("Stock_G").Rows(t).Item("SolRet").ToString) + Val(DS.Tables("Stock_G").Rows(0).Item("SolRet").ToString), Users_Digits)
                    ' The condition is StrG, which already carries Gather and, for MySQL, the
                    ' Replace_MySql rewrite, narrowed to the matched row's Num.
                    Data_UpDate("Stock_G", "[Qty] = " & CardG_Qty & ", [Total] = " & CardG_Total & ", [TVAT] = " & CardG_Maden & ", [SolRet] = " & CardG_Daen, StrG & " And [Num] = " & DS.Tables("Stock_G").Rows(0).Item("Num").ToString)
                Else
                    '---Open Record
                    Data_UpDate("Stock_G", "[Number] = " & DS.Tables("Stock_F").Rows(i).Item("Number").ToString & ", [Num] = " & NumP, " Where [Number] = " & DS1.Tables("Stock_G").Rows(t).Item("Number").ToString & " And [Num] = " & DS1.Tables("Stock_G").Rows(t).Item("Num").ToString)
                    '---Update [Stock_D]
                    Data_UpDate("Stock_D", "[NumInv] = " & DS.Tables("Stock_F").Rows(i).Item("Number").ToString, " Where [NumInv] = " & DS1.Tables("Stock_G").Rows(t).Item("Number").ToString & " And CodeB = '" & SqlText(DS1.Tables("Stock_G").Rows(t).Item("Code").ToString) & "' And [Type] = '" & SqlText(DS1.Tables("Stock_G").Rows(t).Item("Type").ToString) & "'")
                    ' With no match, the twin's line was moved to the target by giving it the
                    ' target's Number and Num = NumP, and the twin's Stock_D rows with the same
                    ' CodeB and Type followed it. NumP advances so each moved line gets its own
                    ' Num.
                    NumP += 1
                End If
                ' Emptied so the next line's search starts with no rows.
                DS.Tables("Stock_G").Clear()
            Next
            ' In a single-line If both statements depend on the condition, so the loop exits only
            ' on error. An error on the first twin (m = 0) returns False; an error on the third (m
            ' = 2) returns True, since two twins were already merged.
            If Err.Number <> 0 Then RetValue = m > 0 : Exit For
            ' Must be empty before the next twin's lines are filled into the same table.
            DS1.Tables("Stock_G").Clear()
            F_PayTime += 1
            '---سود حق العمله
            F_SolH = Math.Round(F_SolH + Val(DS1.Tables("Stock_F").Rows(m).Item("SolH").ToString), Users_Digits)
            '---سود کلي
            F_SolD = Math.Round(F_SolD + Val(DS1.Tables("Stock_F").Rows(m).Item("SolD").ToString), Users_Digits)
            '---مبلغ ماليات بر ارزش افزوده
            F_MVAT = Math.Round(F_MVAT + Val(DS1.Tables("Stock_F").Rows(m).Item("MVAT").ToString), Users_Digits)
            '---جمع مبلغ فاکتور
            F_Total = Math.Round(F_Total + Val(DS1.Tables("Stock_F").Rows(m).Item("Total").ToString), Users_Digits)
            '---مانده فاکتور
            F_SolNet = Math.Round(F_SolNet + Val(DS1.Tables("Stock_F").Rows(m).Item("SolNet").ToString), Users_Digits)
            '---کل فروش قسطي
            F_SolPay = Math.Round(F_SolPay + Val(DS1.Tables("Stock_F").Rows(m).Item("SolPay").ToString), Users_Digits)
            '---کل برگشت از فروش
            F_SolRet = Math.Round(F_SolRet + Val(DS1.Tables("Stock_F").Rows(m).Item("SolRet").ToString), Users_Digits)
            '---جمع کل پرداختي هاي نقدي
            F_Payment = Math.Round(F_Payment + Val(DS1.Tables("Stock_F").Rows(m).Item("Payment").ToString), Users_Digits)
            '---مانده حساب ساير
            F_SolOther = Math.Round(F_SolOther + Val(DS1.Tables("Stock_F").Rows(m).Item("SolOther").ToString), Users_Digits)
            '---Delete
            Data_Delete("Stock_D", " Where [NumInv] = " & DS1.Tables("Stock_F").Rows(m).Item("Number").ToString)
            ' Deletes this twin's Stock_G lines after its Stock_D rows and before its Stock_F row.
            ' Lines moved above already carry the target's Number, so they are kept.
            Data_Delete("Stock_G", " Where [Number] = " & DS1.Tables("Stock_F").Rows(m).Item("Number").ToString)
            Data_Delete("Stock_F", " Where [Number] = " & DS1.Tables("Stock_F").Rows(m).Item("Number").ToString)
            '--Bar
            Bar1.Value += 1
            ' DoEvents keeps the window and progress bar updating during the long loop;
            ' CmdOk_Click disables its buttons so these events cannot start a second run.
            System.Windows.Forms.Application.DoEvents()
        Next
        ' Empties every DS1 table so the next call's fills do not append to this invoice's twins.
        DS1.Clear()

        Return RetValue
    End Function

    ''' <summary>
    ''' Runs the whole merge after the user confirms. On Error Resume Next skips failing statements,
    ''' so the cursor, buttons and PassGo are still reset and the form still closes.
    ''' </summary>
    Private Sub CmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        On Error Resume Next

        If MsgBox(LMessage(34), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = MsgBoxResult.Yes Then
            '--Busy
            Cursor = Cursors.WaitCursor
            Open_Net()

            ' Both buttons stay disabled while DoEvents lets clicks through during the merge.
            CmdOk.Enabled = False
            CmdCancel.Enabled = False

            '---Select From [Stock_F]
            If DatabaseType = 0 Then
                ' Same ordering as the twin query, so the earliest invoice of a group in Date,
                ' NumB order is scanned first and becomes the target of the others.
                Adapt = New SqlDataAdapter("SELECT * FROM [Stock_F] Where [Date] >= '" & Format(F_Date, R_Date) & "' And [Date] <= '" & Format(T_Date, R_Date) & "' And [CodeInv] = " & CodeInv & " Order By [Date], [NumB]", GSQLConnection)
                Adapt.Fill(DS, "Stock_F")
            ElseIf DatabaseType = 1 Then
                AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_F] Where [Date] >= #" & Format(F_Date, R_Date) & "# And [Date] <= #" & Format(T_Date, R_Date) & "# And [CodeInv] = " & CodeInv & " Order By [Date], [NumB]", AccessConnection)
                AAdapt.Fill(DS, "Stock_F")
            ElseIf DatabaseType = 2 Then
                MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_F Where Date >= '" & Format(F_Date, R_Date) & "' And Date <= '" & Format(T_Date, R_Date) & "' And CodeInv = " & CodeInv & " Order By Date, NumB", MySQLConnection)
                MAdapt.Fill(DS, "Stock_F")
            End If
            ' Ccol follows the length of the list and is reassigned after each reload.
            Dim Ccol As Integer = DS.Tables("Stock_F").Rows.Count
            Bar1.Maximum = Ccol

            Dim i As Integer = 0
            ' The loop restarts at 0 after every successful merge, so it ends only once a full
            ' pass finds nothing to merge.
            While i <= Ccol - 1
                '---Collect The Same Invoice
                If DatabaseType = 0 Then
                    Adapt = New SqlDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & DS.Tables("Stock_F").Rows(i).Item("Number").ToString, GSQLConnection)
                    Adapt.Fill(DS, "Stock_G")
                ElseIf DatabaseType = 1 Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & DS.Tables("Stock_F").Rows(i).Item("Number").ToString, AccessConnection)
                    AAdapt.Fill(DS, "Stock_G")
                ElseIf DatabaseType = 2 Then
                    MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_G Where Number = " & DS.Tables("Stock_F").Rows(i).Item("Number").ToString, MySQLConnection)
                    MAdapt.Fill(DS, "Stock_G")
                End If
                ' One past the target's current line count, so the first line moved in gets the
                ' next Num; e.g. 4 lines give NumP = 5.
                NumP = DS.Tables("Stock_G").Rows.Count + 1
                '---Get Information [Stock_F]
                F_SolH = Val(DS.Tables("Stock_F").Rows(i).Item("SolH").ToString)
                ' These seed values are what Collecting adds each twin's amounts to.
                F_SolD = Val(DS.Tables("Stock_F").Rows(i).Item("SolD").ToString)
                F_MVAT = Val(DS.Tables("Stock_F").Rows(i).Item("MVAT").ToString)
                F_Total = Val(DS.Tables("Stock_F").Rows(i).Item("Total").ToString)
                F_SolNet = Val(DS.Tables("Stock_F").Rows(i).Item("SolNet").ToString)
                F_SolPay = Val(DS.Tables("Stock_F").Rows(i).Item("SolPay").ToString)
                F_SolRet = Val(DS.Tables("Stock_F").Rows(i).Item("SolRet").ToString)
                F_Payment = Val(DS.Tables("Stock_F").Rows(i).Item("Payment").ToString)
                F_SolOther = Val(DS.Tables("Stock_F").Rows(i).Item("SolOther").ToString)
                ' Dates are compared as R_Date text. If the target's FPay already equals the
                ' chosen date, which is so after the restart that follows a merge, its stored
                ' PayTime is kept. Otherwise PayTime restarts at 1 and the new FPay is written at
                ' once.
                If Format(CDate(DS.Tables("Stock_F").Rows(i).Item("FPay").ToString), R_Date) = Format(FPay.Value, R_Date) Then
                    F_PayTime = Val(DS.Tables("Stock_F").Rows(i).Item("PayTime").ToString)
                Else
                    F_PayTime = 1
                    '---Update In Table [Stock_F]
                    Data_UpDate("Stock_F", "[PayTime] = " & F_PayTime & ", " & "[FPay] = '" & Format(FPay.Value, S_Date & "") & "'", " Where [Number] = " & DS.Tables("Stock_F").Rows(i).Item("Number").ToString)
                End If
                ' Emptied before Collecting, whose line search reads Rows(0) of this same table.
                DS.Tables("Stock_G").Clear()
                '---Collect 
                If Collecting(i) Then
                    '---Update Information [Stock_F]
                    Data_UpDate("Stock_F", "[Total] = " & F_Total & ", [SolNet] = " & F_SolNet & ", [SolH] = " & F_SolH & ", [SolOther] = " & F_SolOther & ", [SolD] = " & F_SolD & ", [SolPay] = " & F_SolPay & ", [SolRet] = " & F_SolRet & ", [MVAT] = " & F_MVAT & ", [Payment] = " & F_Payment & ", [PayTime] = " & F_PayTime & ", [FPay] = '" & Format(FPay.Value, S_Date & "") & "', Discount = 0", " Where [Number] = " & DS.Tables("Stock_F").Rows(i).Item("Number").ToString)
                    ' The totals above were written with Discount = 0. The list is then reloaded
                    ' into a cleared DS, because merged invoices were deleted and row indexes
                    ' shifted, and the scan resumes from the first invoice.
                    If DatabaseType = 0 Then
                        Adapt = New SqlDataAdapter("SELECT * FROM [Stock_F] Where [Date] >= '" & Format(F_Date, R_Date) & "' And [Date] <= '" & Format(T_Date, R_Date) & "' And [CodeInv] = " & CodeInv & " Order By [Date], [NumB]", GSQLConnection)
                        DS.Clear()
                        Adapt.Fill(DS, "Stock_F")
                    ElseIf DatabaseType = 1 Then
                        AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_F] Where [Date] >= #" & Format(F_Date, R_Date) & "# And [Date] <= #" & Format(T_Date, R_Date) & "# And [CodeInv] = " & CodeInv & " Order By [Date], [NumB]", AccessConnection)
                        DS.Clear()
                        AAdapt.Fill(DS, "Stock_F")
                    ElseIf DatabaseType = 2 Then
                        MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_F Where Date >= '" & Format(F_Date, R_Date) & "' And Date <= '" & Format(T_Date, R_Date) & "' And CodeInv = " & CodeInv & " Order By Date, NumB", MySQLConnection)
                        DS.Clear()
                        MAdapt.Fill(DS, "Stock_F")
                    End If
                    Ccol = DS.Tables("Stock_F").Rows.Count
                    Bar1.Maximum = Ccol
                    '--New Bar
                    Bar1.Value = 0
                    i = 0
                Else
                    ' This invoice has no twins left, so the scan moves to the next one.
                    Bar1.Value += 1
                    i += 1
                    System.Windows.Forms.Application.DoEvents()
                End If

            End While
            ' Clears all tables so a later run starts with an empty DataSet.
            DS.Clear()

            Close_Net()
            '--Not Busy
            Cursor = Cursors.Default
            ' PassGo is True only after a completed run; Load sets it back to False.
            PassGo = True
            CmdOk.Enabled = True
            CmdCancel.Enabled = True
            Close()
        End If
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' Each load resets the progress bar and PassGo and copies FoFo into CodeInv.
    ''' </summary>
    Private Sub FrmCollA_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Bar1.Value = 0
        PassGo = False
        CodeInv = FoFo
    End Sub
End Class
