''' <summary>
''' Merges duplicate invoices into one for the chosen date range: the OK handler walks each Stock_F
''' header with the current CodeInv, and Collecting folds every other header with the same key
''' fields into it. Folding moves or sums the Stock_G lines, re-points Stock_D rows, adds the header
''' money fields into the F_ running totals, and deletes the absorbed invoice. The handler writes
''' those totals back and reloads the list, because deletions shift the row indexes that Collecting
''' reads through DS. DS holds the outer list plus a scratch Stock_G table, and DS1 holds the
''' matched headers and their lines.
''' </summary>
Public Class FrmCollE
    Dim DS As New DataSet, DS1 As New DataSet
    Dim CodeInv As Byte = FoFo
    Dim Adapt As New SqlClient.SqlDataAdapter
    Dim AAdapt As New OleDb.OleDbDataAdapter
    Dim MAdapt As New MySql.Data.MySqlClient.MySqlDataAdapter
    ''' <summary>
    ''' Running totals for the invoice being kept. CmdOk_Click seeds them from that row, Collecting
    ''' adds each absorbed invoice to them, and CmdOk_Click writes them back.
    ''' </summary>
    Dim F_Total, F_SolNet, F_SolH, F_SolOther, F_SolD, F_SolPay, F_SolRet, F_MVAT, F_PayTime, F_Payment As Double

    ''' <summary>
    ''' Returns True when at least one other header was folded into row i of DS Stock_F. It uses
    ''' NumP and the F_ fields as set by the caller. Errors are skipped by Resume Next and checked
    ''' per matched invoice.
    ''' </summary>
    Private Function Collecting(ByVal i As Integer) As Boolean
        On Error Resume Next

        Collecting = False
        Dim Record_Info, Rec_CodeB, Rec_Num As String, J, l As Integer

        ' A match must share CodeInv, Money, SolM, Code, TPay, SalesMan and PayE but have a
        ' different Number. Date, SP and Send are added per engine below because their literal
        ' syntax differs.
        Record_Info = " Where [CodeInv] = " & CodeInv & " And [Number] <> " & DS.Tables("Stock_F").Rows(i)("Number").ToString & " And [Money] = '" & Replace(DS.Tables("Stock_F").Rows(i)("Money").ToString, "'", "''") & "' And [SolM] = " & DS.Tables("Stock_F").Rows(i)("SolM").ToString & " And [Code] = '" & Replace(DS.Tables("Stock_F").Rows(i)("Code").ToString, "'", "''") & "' And [TPay] = '" & DS.Tables("Stock_F").Rows(i)("TPay").ToString & "' And [SalesMan] = '" & Replace(DS.Tables("Stock_F").Rows(i)("SalesMan").ToString, "'", "''") & "' And [PayE] ='" & DS.Tables("Stock_F").Rows(i)("PayE").ToString & "'"
        If DatabaseType = SQLServer Then
            ' SQL Server gets dates and booleans as quoted text ('True'/'False'). Access uses
            ' #date# and bare booleans. MySQL drops brackets in its own text and passes the shared
            ' clause through Replace_MySql.
            Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_F]" & Record_Info & " And [Date] = '" & Format(CType(DS.Tables("Stock_F").Rows(i)("Date").ToString, Date), R_Date) & "' And [SP] = '" & CBool(DS.Tables("Stock_F").Rows(i)("SP").ToString) & "' And [Send] = '" & CBool(DS.Tables("Stock_F").Rows(i)("Send").ToString) & "' Order By [Date], [NumB]", GSQLConnection)
            Adapt.Fill(DS1, "Stock_F")
        ElseIf DatabaseType = MS_Access Then
            AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_F]" & Record_Info & " And [Date] = #" & Format(CType(DS.Tables("Stock_F").Rows(i)("Date").ToString, Date), R_Date) & "# And [SP] = " & CBool(DS.Tables("Stock_F").Rows(i)("SP").ToString) & " And [Send] = " & CBool(DS.Tables("Stock_F").Rows(i)("Send").ToString) & " Order By [Date], [NumB]", AccessConnection)
            AAdapt.Fill(DS1, "Stock_F")
        ElseIf DatabaseType = Data_MySQL Then
            MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Stock_F" & Replace_MySql(Record_Info) & " And Date = '" & Format(CType(DS.Tables("Stock_F").Rows(i)("Date").ToString, Date), R_Date) & "' And SP = " & CBool(DS.Tables("Stock_F").Rows(i)("SP").ToString) & " And Send = " & CBool(DS.Tables("Stock_F").Rows(i)("Send").ToString) & " Order By Date, NumB", MySQLConnection)
            MAdapt.Fill(DS1, "Stock_F")
        End If

        ' Each J is one invoice to absorb. Clearing Err here means the check after the line loop
        ' sees only errors from this invoice.
        For J = 0 To DS1.Tables("Stock_F").Rows.Count - 1
            Collecting = True
            Err.Clear()

            If DatabaseType = SQLServer Then
                Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & DS1.Tables("Stock_F").Rows(J)("Number").ToString & " Order By [Num]", GSQLConnection)
                Adapt.Fill(DS1, "Stock_G")
            ElseIf DatabaseType = MS_Access Then
                AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & DS1.Tables("Stock_F").Rows(J)("Number").ToString & " Order By [Num]", AccessConnection)
                AAdapt.Fill(DS1, "Stock_G")
            ElseIf DatabaseType = Data_MySQL Then
                MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Stock_G Where Number = " & DS1.Tables("Stock_F").Rows(J)("Number").ToString & " Order By Num", MySQLConnection)
                MAdapt.Fill(DS1, "Stock_G")
            End If

            For L = 0 To DS1.Tables("Stock_G").Rows.Count - 1
                ' Looks in the kept invoice (row i's Number, not J's) for a line with the same
                ' Stock, Code, Type, TypeE, UPrice and Gather. Rec_CodeB is reused as the update
                ' filter, so both match the same rows.
                Rec_CodeB = " Where [Number] = " & DS.Tables("Stock_F").Rows(i)("Number").ToString & " And [Stock] = '" & Replace(DS1.Tables("Stock_G").Rows(L)("Stock").ToString, "'", "''") & "' And [Code] = '" & Replace(DS1.Tables("Stock_G").Rows(L)("Code").ToString, "'", "''") & "' And [Type] = '" & Replace(DS1.Tables("Stock_G").Rows(L)("Type").ToString, "'", "''") & "' And [TypeE] = '" & Replace(DS1.Tables("Stock_G").Rows(L)("TypeE").ToString, "'", "''") & "' And [UPrice] = " & DS1.Tables("Stock_G").Rows(L)("UPrice").ToString
                If DatabaseType = SQLServer Then
                    Rec_CodeB = Rec_CodeB & " And Gather = '" & CBool(DS1.Tables("Stock_G").Rows(L)("Gather").ToString) & "'"
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_G]" & Rec_CodeB, GSQLConnection)
                    Adapt.Fill(DS, "Stock_G")
                ElseIf DatabaseType = MS_Access Then
                    Rec_CodeB = Rec_CodeB & " And Gather = " & CBool(DS1.Tables("Stock_G").Rows(L)("Gather").ToString)
                    AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_G]" & Rec_CodeB, AccessConnection)
                    AAdapt.Fill(DS, "Stock_G")
                ElseIf DatabaseType = Data_MySQL Then
                    Rec_CodeB = Replace_MySql(Rec_CodeB) & " And Gather = " & CBool(DS1.Tables("Stock_G").Rows(L)("Gather").ToString)
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Stock_G" & Rec_CodeB, MySQLConnection)
                    MAdapt.Fill(DS, "Stock_G")
                End If

                ' A twin line exists, so Qty, Total, TVAT and SolRet are added into the first
                ' twin, picked by its Num. Example: 2 + 3 gives Qty 5 on the kept line. The
                ' absorbed line is then removed with its invoice further down.
                If DS.Tables("Stock_G").Rows.Count > 0 Then
                    CardG_Qty = Val(DS1.Tables("Stock_G").Rows(L)("Qty").ToString) + Val(DS.Tables("Stock_G").Rows(0)("Qty").ToString)
                    CardG_Total = Val(DS1.Tables("Stock_G").Rows(L)("Total").ToString) + Val(DS.Tables("Stock_G").Rows(0)("Total").ToString)
                    CardG_Maden = Val(DS1.Tables("Stock_G").Rows(L)("TVAT").ToString) + Val(DS.Tables("Stock_G").Rows(0)("TVAT").ToString)
                    CardG_Daen = Val(DS1.Tables("Stock_G").Rows(L)("SolRet").ToString) + Val(DS.Tables("Stock_G").Rows(0)("SolRet").ToString)
                    Data_UpDate("Stock_G", "[Qty] = " & CardG_Qty & ", [Total] = " & CardG_Total & ", [TVAT] = " & CardG_Maden & ", [SolRet] = " & CardG_Daen, Rec_CodeB & " And [Num] = " & DS.Tables("Stock_G").Rows(0)("Num").ToString)
                Else
                    Data_UpDate("Stock_G", "[Number] = " & DS.Tables("Stock_F").Rows(i)("Number").ToString & ", [Num] = " & NumP, " Where [Number] = " & DS1.Tables("Stock_G").Rows(L)("Number").ToString & " And [Num] = " & DS1.Tables("Stock_G").Rows(L)("Num").ToString)
                    Data_UpDate("Stock_D", "[NumInv] = " & DS.Tables("Stock_F").Rows(i)("Number").ToString, " Where [NumInv] = " & DS1.Tables("Stock_G").Rows(L)("Number").ToString & " And CodeB = '" & Replace(DS1.Tables("Stock_G").Rows(L)("Code").ToString, "'", "''") & "' And [Type] = '" & Replace(DS1.Tables("Stock_G").Rows(L)("Type").ToString, "'", "''") & "'")
                    NumP = NumP + 1
                End If
                ' Fill appends, so the lookup table is emptied each time. Otherwise Rows(0) could
                ' be a twin found for an earlier line.
                DS.Tables("Stock_G").Clear()
            Next L
            ' On error this invoice is left undeleted and uncounted. The result is True only if
            ' earlier invoices were already absorbed, so their totals still get written. A failure
            ' on the first one returns False and the caller moves on.
            If Err.Number <> 0 Then Collecting = J > 0 : Exit For
            DS1.Tables("Stock_G").Clear()

            ' PayTime counts one more for each absorbed invoice, and the other header amounts are
            ' summed as plain numbers via Val.
            F_PayTime = F_PayTime + 1
            F_SolH = F_SolH + Val(DS1.Tables("Stock_F").Rows(J)("SolH").ToString)
            F_SolD = F_SolD + Val(DS1.Tables("Stock_F").Rows(J)("SolD").ToString)
            F_MVAT = F_MVAT + Val(DS1.Tables("Stock_F").Rows(J)("MVAT").ToString)
            F_Total = F_Total + Val(DS1.Tables("Stock_F").Rows(J)("Total").ToString)
            F_SolNet = F_SolNet + Val(DS1.Tables("Stock_F").Rows(J)("SolNet").ToString)
            F_SolPay = F_SolPay + Val(DS1.Tables("Stock_F").Rows(J)("SolPay").ToString)
            F_SolRet = F_SolRet + Val(DS1.Tables("Stock_F").Rows(J)("SolRet").ToString)
            F_Payment = F_Payment + Val(DS1.Tables("Stock_F").Rows(J)("Payment").ToString)
            F_SolOther = F_SolOther + Val(DS1.Tables("Stock_F").Rows(J)("SolOther").ToString)

            ' Child rows go first, then the header. Lines and Stock_D rows that were moved already
            ' carry the kept Number, so only the lines that were summed are deleted here.
            Data_Delete("Stock_D", " Where [NumInv] = " & DS1.Tables("Stock_F").Rows(J)("Number").ToString)
            Data_Delete("Stock_G", " Where [Number] = " & DS1.Tables("Stock_F").Rows(J)("Number").ToString)
            Data_Delete("Stock_F", " Where [Number] = " & DS1.Tables("Stock_F").Rows(J)("Number").ToString)
            Bar1.Value = Bar1.Value + 1
            Application.DoEvents()
        Next J
        ' Clears every DS1 table, so the next call's Fill starts from empty results.
        DS1.Clear()
    End Function

    ''' <summary>
    ''' After a Yes, loads the period's invoices and tries to merge into each one in turn,
    ''' restarting from the top after every successful merge. It sets PassGo and closes when
    ''' finished.
    ''' </summary>
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        On Error Resume Next

        If MsgBox(LMessage(34), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            Cursor = Cursors.WaitCursor

            Open_Net()
            CmdOk.Enabled = False
            CmdCancel.Enabled = False

            If DatabaseType = SQLServer Then
                ' Headers in the From/To range for this CodeInv, ordered by Date then NumB.
                ' Restarts therefore revisit them in the same order.
                Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_F] Where [Date] >= '" & Format(F_Date, R_Date) & "' And [Date] <= '" & Format(T_Date, R_Date) & "' And [CodeInv] = " & CodeInv & " Order By [Date], [NumB]", GSQLConnection)
                Adapt.Fill(DS, "Stock_F")
            ElseIf DatabaseType = MS_Access Then
                AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_F] Where [Date] >= #" & Format(F_Date, R_Date) & "# And [Date] <= #" & Format(T_Date, R_Date) & "# And [CodeInv] = " & CodeInv & " Order By [Date], [NumB]", AccessConnection)
                AAdapt.Fill(DS, "Stock_F")
            ElseIf DatabaseType = Data_MySQL Then
                MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Stock_F Where Date >= '" & Format(F_Date, R_Date) & "' And Date <= '" & Format(T_Date, R_Date) & "' And CodeInv = " & CodeInv & " Order By Date, NumB", MySQLConnection)
                MAdapt.Fill(DS, "Stock_F")
            End If

            Dim I, J As Integer
            J = DS.Tables("Stock_F").Rows.Count
            Bar1.Maximum = J
            I = 0
            ' J is the current row count and is refreshed after each merge, because absorbed
            ' headers disappear from the reloaded list.
            While I <= J - 1
                If DatabaseType = SQLServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & DS.Tables("Stock_F").Rows(I)("Number").ToString, GSQLConnection)
                    Adapt.Fill(DS, "Stock_G")
                ElseIf DatabaseType = MS_Access Then
                    AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & DS.Tables("Stock_F").Rows(I)("Number").ToString, AccessConnection)
                    AAdapt.Fill(DS, "Stock_G")
                ElseIf DatabaseType = Data_MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Stock_G Where Number = " & DS.Tables("Stock_F").Rows(I)("Number").ToString, MySQLConnection)
                    MAdapt.Fill(DS, "Stock_G")
                End If

                ' Loaded only to count the kept invoice's existing lines, so moved lines are
                ' numbered after them.
                NumP = DS.Tables("Stock_G").Rows.Count + 1
                F_SolH = Val(DS.Tables("Stock_F").Rows(I)("SolH").ToString)
                F_SolD = Val(DS.Tables("Stock_F").Rows(I)("SolD").ToString)
                F_MVAT = Val(DS.Tables("Stock_F").Rows(I)("MVAT").ToString)
                F_Total = Val(DS.Tables("Stock_F").Rows(I)("Total").ToString)
                F_SolNet = Val(DS.Tables("Stock_F").Rows(I)("SolNet").ToString)
                F_SolPay = Val(DS.Tables("Stock_F").Rows(I)("SolPay").ToString)
                F_SolRet = Val(DS.Tables("Stock_F").Rows(I)("SolRet").ToString)
                F_Payment = Val(DS.Tables("Stock_F").Rows(I)("Payment").ToString)
                F_SolOther = Val(DS.Tables("Stock_F").Rows(I)("SolOther").ToString)

                ' Both dates are compared as R_Date-formatted text. If the stored FPay already
                ' equals the picked date, the stored PayTime is kept, as on a restart after a
                ' merge. Otherwise the count restarts at 1 and FPay is stamped on the row now.
                If Format(CType(DS.Tables("Stock_F").Rows(I)("FPay").ToString, Date), R_Date) = Format(FPay.Value, R_Date) Then
                    F_PayTime = Val(DS.Tables("Stock_F").Rows(I)("PayTime").ToString)
                Else
                    F_PayTime = 1
                    Data_UpDate("Stock_F", "[PayTime] = " & F_PayTime & ", [FPay] = '" & Format(FPay.Value, S_Date) & "'", " Where [Number] = " & DS.Tables("Stock_F").Rows(I)("Number").ToString)
                End If
                ' Collecting reuses DS Stock_G for its twin lookups, so the counting rows must be
                ' gone before it runs.
                DS.Tables("Stock_G").Clear()

                If Collecting(I) Then
                    Data_UpDate("Stock_F", "[Total] = " & F_Total & ", [SolNet] = " & F_SolNet & ", [SolH] = " & F_SolH & ", [SolOther] = " & F_SolOther & ", [SolD] = " & F_SolD & ", [SolPay] = " & F_SolPay & ", [SolRet] = " & F_SolRet & ", [MVAT] = " & F_MVAT & ", [Payment] = " & F_Payment & ", [PayTime] = " & F_PayTime & ", [FPay] = '" & Format(FPay.Value, S_Date) & "', Discount = 0", " Where [Number] = " & DS.Tables("Stock_F").Rows(I)("Number").ToString)

                    If DatabaseType = SQLServer Then
                        Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_F] Where [Date] >= '" & Format(F_Date, R_Date) & "' And [Date] <= '" & Format(T_Date, R_Date) & "' And [CodeInv] = " & CodeInv & " Order By [Date], [NumB]", GSQLConnection)
                        DS.Clear()
                        Adapt.Fill(DS, "Stock_F")
                    ElseIf DatabaseType = MS_Access Then
                        AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_F] Where [Date] >= #" & Format(F_Date, R_Date) & "# And [Date] <= #" & Format(T_Date, R_Date) & "# And [CodeInv] = " & CodeInv & " Order By [Date], [NumB]", AccessConnection)
                        DS.Clear()
                        AAdapt.Fill(DS, "Stock_F")
                    ElseIf DatabaseType = Data_MySQL Then
                        MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Stock_F Where Date >= '" & Format(F_Date, R_Date) & "' And Date <= '" & Format(T_Date, R_Date) & "' And CodeInv = " & CodeInv & " Order By Date, NumB", MySQLConnection)
                        DS.Clear()
                        MAdapt.Fill(DS, "Stock_F")
                    End If

                    J = DS.Tables("Stock_F").Rows.Count
                    Bar1.Maximum = J
                    Bar1.Value = 0
                    I = 0
                Else
                    Bar1.Value = Bar1.Value + 1
                    I = I + 1
                    Application.DoEvents()
                End If
            End While

            ' Releases the loaded rows and the connection opened by Open_Net. PassGo is set True
            ' only on this completed path, and Cancel or declining the prompt leaves it False.
            DS.Clear()
            Close_Net()
            Cursor = Cursors.Default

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
    ''' Resets progress and PassGo each time the form opens, and reloads CodeInv from FoFo.
    ''' </summary>
    Private Sub FrmCollE_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Bar1.Value = 0
        PassGo = False
        CodeInv = FoFo
    End Sub

End Class
