' Rebuilds stored numbers and running balances across several tables, with three checkboxes each
' selecting one pass. The accounts pass copies each ACC_A and ACC_B row's Number onto the
' Constants and Stock_F rows that share its code. The products pass copies Stock_A numbers and
' names onto Stock_A, Stock_C and Stock_G. The balance pass zeroes the stock counters, deletes
' Stock_B, then replays Stock_F_G rows in date order through Add_Items_Balance and
' Add_Items_Gather. All passes share one connection, opened by Open_Net and closed by Close_Net,
' plus form-level tables that each pass empties when it finishes.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Public Class FrmStrE
    ''' <summary>
    ''' DS holds the lookup tables for the first two passes, and DT2 holds the Stock_F_G rows
    ''' replayed by the balance pass.
    ''' </summary>
    Dim DS As New DataSet, DT1 As New DataTable, DT2 As New DataTable, DT3 As New DataTable
    ''' <summary>
    ''' Holds the invoice number currently being replayed, so SumRate restarts whenever the number
    ''' changes.
    ''' </summary>
    Dim Number As Integer = 0
    ''' <summary>
    ''' SumRate accumulates the rounded SolRet of each balance line in the current invoice.
    ''' </summary>
    Dim Rased1, Rased2, R, SumRate, SolRet As Double
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        ' A failing statement jumps to ErrHandler, which re-enables the dialog, reports the error
        ' and leaves the dialog open.
        On Error GoTo ErrHandler
        ' Disabling the controls stops a second run from starting while Application.DoEvents keeps
        ' the window responsive.
        Me.Cursor = Cursors.WaitCursor : CmdOk.Enabled = False : CmdCancel.Enabled = False
        Check1.Enabled = False : Check2.Enabled = False : Check4.Enabled = False
        Open_Net()
        If Check1.Checked = True Then
            Label1.Text = "Arrangement Accounts && Customers Numbers ..." : Read_To_DataSet("SELECT * FROM [ACC_A]", "ACC_A", DS) : Read_To_DataSet("SELECT * FROM [ACC_B]", "ACC_B", DS) : Bar1.Maximum = DS.Tables("ACC_A").Rows.Count
            For I = 0 To DS.Tables("ACC_A").Rows.Count - 1
                ' CInt throws on empty or non-numeric Number text, which sends control to
                ' ErrHandler.
                tCode = DS.Tables("ACC_A").Rows(I)("Code").ToString : T_NumRec = CInt(DS.Tables("ACC_A").Rows(I)("Number").ToString)
                ' Quotes are doubled so a code like O'Neil becomes 'O''Neil' and stays inside the
                ' SQL literal.
                Data_UpDate("Constants", "[NumCode1] = " & T_NumRec, " Where [Code1] = '" & tCode.Replace("'", "''") & "'") : Data_UpDate("Stock_F", "[NumCode] = " & T_NumRec, " Where [Code] = '" & tCode.Replace("'", "''") & "'")
                ' Bar1.Value ends equal to Bar1.Maximum on the last row, and DoEvents repaints the
                ' bar on each step.
                Bar1.Value = I + 1 : Application.DoEvents()
            Next I
            Bar1.Maximum = DS.Tables("ACC_B").Rows.Count
            For I = 0 To DS.Tables("ACC_B").Rows.Count - 1
                tCode = DS.Tables("ACC_B").Rows(I)("Code").ToString : T_NumRec = CInt(DS.Tables("ACC_B").Rows(I)("Number").ToString) : Data_UpDate("Stock_F", "[NCustomer] = " & T_NumRec, " Where [CCode] = '" & tCode.Replace("'", "''") & "'")
                Bar1.Value = I + 1 : Application.DoEvents()
            Next I
            ' Empties the rows so the next pass starts without leftover account data.
            DS.Clear()
        End If
        If Check2.Checked = True Then
            Label1.Text = "Arrangement Products && Categories Numbers ..." : Read_To_DataSet("SELECT * FROM [Stock_A]", "Stock_A", DS) : Bar1.Maximum = DS.Tables("Stock_A").Rows.Count
            For I = 0 To DS.Tables("Stock_A").Rows.Count - 1
                tCode = DS.Tables("Stock_A").Rows(I)("Code").ToString : T_NumRec = CInt(DS.Tables("Stock_A").Rows(I)("Number").ToString)
                ' Stock_C rows with NumCode 0 and Stock_G rows with SGroup '*' are excluded, so
                ' they keep their current number and name.
                Data_UpDate("Stock_A", "[NumG] = " & T_NumRec, " Where [CodeG] = '" & tCode.Replace("'", "''") & "'") : Data_UpDate("Stock_C", "[NumCode] = " & T_NumRec & ", [Name] = '" & DS.Tables("Stock_A").Rows(I)("NameA").ToString.Replace("'", "''") & "'", " Where [Code] = '" & tCode.Replace("'", "''") & "' And [NumCode] <> 0") : Data_UpDate("Stock_G", "[NumCode] = " & T_NumRec & ", [SGroup] = '" & DS.Tables("Stock_A").Rows(I)("SGroup").ToString.Replace("'", "''") & "', [Name] = '" & DS.Tables("Stock_A").Rows(I)("NameA").ToString.Replace("'", "''") & "'", " Where [Code] = '" & tCode.Replace("'", "''") & "' And [SGroup] <> '*'")
                Bar1.Value = I + 1 : Application.DoEvents()
            Next I
            DS.Clear()
        End If
        If Check4.Checked = True Then
            Label1.Text = "Arrangement Products && Invoices Balance ..."
            ' This first reset touches only rows with a nonzero Rased value, while the next
            ' statement resets every row.
            Data_UpDate("Stock_A", "[Pur01] = 0, [Pur02] = 0, [Pur03] = 0, [Pur04] = 0, [Pur05] = 0, [Pur11] = 0, [Pur12] = 0, [Pur13] = 0, [Pur14] = 0, [Pur15] = 0, [LSale1] = 0, [OSale1] = 0, [WSale1] = 0, [ASale1] = 0, [LSale2] = 0, [OSale2] = 0, [WSale2] = 0, [ASale2] = 0", " Where Rased1 <> 0 Or Rased2 <> 0")
            ' The counters must be zeroed, and Stock_B emptied, before the replay, because the
            ' replay rebuilds them by adding to them.
            Data_UpDate("Stock_A", "FNum1 = 0, FNum2 = 0, NumIn1 = 0, NumIn2 = 0, NumOut1 = 0, NumOut2 = 0, NumNow1 = 0, NumNow2 = 0, UFNum1 = 0, UFNum2 = 0, UNumIn1 = 0, UNumIn2 = 0, UNumOut1 = 0, UNumOut2 = 0, UNumNow1 = 0, UNumNow2 = 0, Rased1 = 0, Rased2 = 0, SolRet = 0", "") : Data_Delete("Stock_B", "") : Data_UpDate("Stock_F", "SolRet = 0", "") : Data_UpDate("Stock_G", "SolRet = 0", "")
            ' Each provider runs the same query, and the MySQL version omits the square brackets.
            ' Sorting by Date, Number and Num replays rows chronologically and keeps each
            ' invoice's lines together.
            If DatabaseType = 0 Then
                GSQLCmd = New SqlClient.SqlCommand("SELECT * From Stock_F_G WHERE [CodeInv] <> 4 And [NoInv] <> 'نموذج صنع' Order By [Date], [Number], [Num]", GSQLConnection)
                GDR = GSQLCmd.ExecuteReader() : DT2.Load(GDR) : GDR.Close()
            ElseIf DatabaseType = 1 Then
                AccessCmd = New OleDbCommand("SELECT * From Stock_F_G WHERE [CodeInv] <> 4 And [NoInv] <> 'نموذج صنع' Order By [Date], [Number], [Num]", AccessConnection)
                AccessDR = AccessCmd.ExecuteReader() : DT2.Load(AccessDR) : AccessDR.Close()
            ElseIf DatabaseType = 2 Then
                MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT * From Stock_F_G WHERE CodeInv <> 4 And NoInv <> 'نموذج صنع' Order By Date, Number, Num", MySQLConnection)
                MyDR = MySQLCmd.ExecuteReader() : DT2.Load(MyDR) : MyDR.Close()
            End If
            ' Number starts at 0 so the first invoice row begins a fresh SumRate.
            Bar1.Maximum = DT2.Rows.Count : Number = 0
            For I = 0 To DT2.Rows.Count - 1
                ' Only rows with CodeInv 8, 9 or 10 are replayed, and all other rows just advance
                ' the bar.
                Select Case Val(DT2.Rows(I)("CodeInv").ToString)
                    Case 8, 9, 10
                        If Number <> Val(DT2.Rows(I)("Number").ToString) Then : Number = Val(DT2.Rows(I)("Number").ToString) : SumRate = 0 : End If
                        If DT2.Rows(I)("TypeE").ToString = "" Then
                            ' For example, G_Total 200, SolOther 30, SolH 10 and Total 400 give
                            ' 200 * 20 / 400 = 10. A Total of 0 yields R = 0 instead of dividing
                            ' by zero.
                            If Val(DT2.Rows(I)("Total").ToString) <> 0 Then : R = Math.Round(Val(DT2.Rows(I)("G_Total").ToString) * (Val(DT2.Rows(I)("SolOther").ToString) - Val(DT2.Rows(I)("SolH").ToString)) / Val(DT2.Rows(I)("Total").ToString), Users_Digits) : Else : R = 0 : End If
                            Add_Items_Balance(DT2.Rows(I)("NoInv").ToString, DT2.Rows(I)("Money").ToString, Val(DT2.Rows(I)("SolM").ToString), R, CBool(DT2.Rows(I)("Send").ToString), DT2.Rows(I)("G_Code").ToString, DT2.Rows(I)("Stock").ToString, DT2.Rows(I)("Mensure").ToString, DT2.Rows(I)("Color").ToString, DT2.Rows(I)("Type").ToString, Val(DT2.Rows(I)("Qty").ToString), Val(DT2.Rows(I)("UPrice").ToString), Val(DT2.Rows(I)("G_Total").ToString), SolRet, Number, CDate(DT2.Rows(I)("Date").ToString))
                            Data_UpDate("Stock_G", "SolRet = " & Math.Round(SolRet, Users_Digits), " Where [TypeE] = '' And [Number] = " & Number & " And [Num] = " & Val(DT2.Rows(I)("Num").ToString)) : SumRate = Math.Round(SumRate + SolRet, Users_Digits)
                        Else
                            ' Rows with a TypeE value go through Add_Items_Gather and leave
                            ' SumRate unchanged.
                            Add_Items_Gather(Number, DT2.Rows(I)("NoInv").ToString, DT2.Rows(I)("Money").ToString, Val(DT2.Rows(I)("SolM").ToString), CBool(DT2.Rows(I)("Send").ToString), CInt(Val(DT2.Rows(I)("G_NumCode").ToString)), DT2.Rows(I)("Stock").ToString, DT2.Rows(I)("Mensure").ToString, DT2.Rows(I)("Color").ToString, DT2.Rows(I)("Type").ToString, Val(DT2.Rows(I)("Qty").ToString), CBool(DT2.Rows(I)("Gather").ToString), Val(DT2.Rows(I)("UPrice").ToString), False, CDate(DT2.Rows(I)("Date").ToString), DT2.Rows(I)("Serial").ToString)
                        End If
                        ' Runs after every line of the invoice, so Stock_F ends up holding the sum
                        ' over all of its lines.
                        Data_UpDate("Stock_F", "SolRet = " & Math.Round(SumRate, Users_Digits), " Where [Number] = " & Number)
                End Select
                Bar1.Value = I + 1 : Application.DoEvents()
            Next I : DT2.Clear()
        End If
        ' On success, the connection is closed and the form closes itself.
        Me.Cursor = Cursors.Default : Close_Net() : Check1.Enabled = True : Check2.Enabled = True : Check4.Enabled = True : CmdOk.Enabled = True : CmdCancel.Enabled = True : Close()
        Exit Sub
ErrHandler:
        Dim sErr As String = Err.Description
        ' Resume clears the pending error so the cleanup below can run under its own handler.
        Resume Failed
Failed:
        ' A load that failed halfway leaves the Stock_F_G reader open on the shared connection.
        On Error Resume Next
        ' Resume Next lets closing a reader that was never opened or is already closed pass
        ' without raising a second error.
        If DatabaseType = 0 Then GDR.Close()
        If DatabaseType = 1 Then AccessDR.Close()
        If DatabaseType = 2 Then MyDR.Close()
        ' Clearing DS and DT2 means a retry from the still-open dialog starts with empty tables.
        Me.Cursor = Cursors.Default : DS.Clear() : DT2.Clear() : Close_Net()
        Check1.Enabled = True : Check2.Enabled = True : Check4.Enabled = True : CmdOk.Enabled = True : CmdCancel.Enabled = True
        MsgBox(sErr, MsgBoxStyle.Critical, STitle)
    End Sub
    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Close()
    End Sub
    Private Sub FrmStrE_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The bar starts empty each time the dialog opens.
        Bar1.Value = 0
    End Sub
End Class
