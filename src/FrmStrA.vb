' Runs up to three maintenance passes, picked by check boxes, in a fixed order. The first copies
' numbers from the ACC_A and ACC_B rows into Constants and Stock_F. The second copies numbers and
' names from Stock_A into Stock_A, Stock_C and Stock_G. The third clears Stock_A counters and
' Stock_B, then replays invoice lines read from Stock_F_G. All passes run inside one
' Open_Net/Close_Net pair and share the class fields that hold the running invoice sums, while
' Bar1, Label1 and DoEvents keep the dialog showing progress.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

Public Class FrmStrA
    Dim DS As New DataSet
    Dim DT1 As New DataTable
    Dim DT2 As New DataTable
    Dim DT3 As New DataTable
    ''' <summary>
    ''' Invoice number of the current run of lines in the replay pass. It starts at zero, so the
    ''' first line with a nonzero Number counts as a new invoice and resets SumRate.
    ''' </summary>
    Private Number As Integer = 0
    Private Rased1 As Double
    Private Rased2 As Double
    Private R As Double
    ''' <summary>
    ''' Running total of SolRet over the lines of one invoice. It is rounded to Users_Digits at each
    ''' step and written to that invoice's Stock_F rows.
    ''' </summary>
    Private SumRate As Double
    Private SolRet As Double
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        ' A failing statement jumps to ErrHandler, which re-enables the dialog, reports the error
        ' and leaves the dialog open.
        On Error GoTo ErrHandler
        Me.Cursor = Cursors.WaitCursor
        ' The buttons and check boxes stay disabled while the loops call DoEvents, so a click
        ' handled during a pass cannot start a second run or change the selection.
        Me.CmdOk.Enabled = False
        Me.CmdCancel.Enabled = False
        Me.Check1.Enabled = False
        Me.Check2.Enabled = False
        Me.Check4.Enabled = False
        Open_Net()
        Dim i As Integer, x As Integer, y As Integer
        '================================================
        If Check1.Checked = True Then
            Label1.Text = "ترتيب أرقام الحسابات والزبائن ..."
            Read_To_DataSet("SELECT * FROM [ACC_A]", "ACC_A", DS)
            Read_To_DataSet("SELECT * FROM [ACC_B]", "ACC_B", DS)
            '---------------------
            Bar1.Maximum = DS.Tables("ACC_A").Rows.Count
            For i = 0 To DS.Tables("ACC_A").Rows.Count - 1
                tCode = DS.Tables("ACC_A").Rows(i).Item("Code").ToString
                T_NumRec = DS.Tables("ACC_A").Rows(i).Item("Number").ToString
                '=================================
                Data_UpDate("Constants", "[NumCode1] = " & T_NumRec, " Where [Code1] = '" & Replace(tCode, "'", "''") & "'")
                Data_UpDate("Stock_F", "[NumCode] = " & T_NumRec, " Where [Code] = '" & Replace(tCode, "'", "''") & "'")
                Bar1.Value = i + 1
                Application.DoEvents()
            Next i
            '-------------------------------
            Bar1.Maximum = DS.Tables("ACC_B").Rows.Count
            For i = 0 To DS.Tables("ACC_B").Rows.Count - 1
                tCode = DS.Tables("ACC_B").Rows(i).Item("Code").ToString
                T_NumRec = DS.Tables("ACC_B").Rows(i).Item("Number").ToString
                '=================================
                Data_UpDate("Stock_F", "[NCustomer] = " & T_NumRec, " Where [CCode] = '" & Replace(tCode, "'", "''") & "'")
                Bar1.Value = i + 1
                Application.DoEvents()
            Next i
            DS.Clear()
        End If
        '================================================
        If Check2.Checked = True Then
            Label1.Text = "ترتيب أرقام المواد والمجموعات ..."
            Read_To_DataSet("SELECT * FROM [Stock_A]", "Stock_A", DS)
            '---------------------
            Bar1.Maximum = DS.Tables("Stock_A").Rows.Count
            For i = 0 To DS.Tables("Stock_A").Rows.Count - 1
                tCode = DS.Tables("Stock_A").Rows(i).Item("Code").ToString
                T_NumRec = DS.Tables("Stock_A").Rows(i).Item("Number").ToString
                '=================================
                Data_UpDate("Stock_A", "[NumG] = " & T_NumRec, " Where [CodeG] = '" & Replace(tCode, "'", "''") & "'")
                '=====================================================================================
                Data_UpDate("Stock_C", "[NumCode] = " & T_NumRec & ", [Name] = '" & Replace(DS.Tables("Stock_A").Rows(i).Item("NameA").ToString, "'", "''") & "'", " Where [Code] = '" & Replace(tCode, "'", "''") & "' And [NumCode] <> 0")
                '=====================================================================================
                Data_UpDate("Stock_G", "[NumCode] = " & T_NumRec & ", [SGroup] = '" & Replace(DS.Tables("Stock_A").Rows(i).Item("SGroup").ToString, "'", "''") & "', [Name] = '" & Replace(DS.Tables("Stock_A").Rows(i).Item("NameA").ToString, "'", "''") & "'", " Where [Code] = '" & Replace(tCode, "'", "''") & "' And [SGroup] <> '*'")
                '=====================================================================================
                Bar1.Value = i + 1
                Application.DoEvents()
            Next i
            DS.Clear()
        End If
        '================================================
        If Check4.Checked = True Then
            Label1.Text = "ترتيب أرصدة المواد والفواتير ..."
            ' Purchase and sale fields are cleared only in rows with a nonzero Rased1 or Rased2.
            ' The next statement then zeroes the counters and balances, Rased1 and Rased2
            ' included, in every row.
            Data_UpDate("Stock_A", "[Pur01] = 0, [Pur02] = 0, [Pur03] = 0, [Pur04] = 0, [Pur05] = 0, [Pur11] = 0, [Pur12] = 0, [Pur13] = 0, [Pur14] = 0, [Pur15] = 0, [LSale1] = 0, [OSale1] = 0, [WSale1] = 0, [ASale1] = 0, [LSale2] = 0, [OSale2] = 0, [WSale2] = 0, [ASale2] = 0", " Where Rased1 <> 0 Or Rased2 <> 0")
            Data_UpDate("Stock_A", "FNum1 = 0, FNum2 = 0, NumIn1 = 0, NumIn2 = 0, NumOut1 = 0, NumOut2 = 0, NumNow1 = 0, NumNow2 = 0, UFNum1 = 0, UFNum2 = 0, UNumIn1 = 0, UNumIn2 = 0, UNumOut1 = 0, UNumOut2 = 0, UNumNow1 = 0, UNumNow2 = 0, Rased1 = 0, Rased2 = 0, SolRet = 0", "")
            ' No WHERE condition is passed, so the whole of Stock_B is targeted before the replay
            ' adds entries again.
            Data_Delete("Stock_B", "")
            '========================================================================================================================================
            Data_UpDate("Stock_F", "SolRet = 0", "")
            Data_UpDate("Stock_G", "SolRet = 0", "")
            '========================================================================================================================================
            If DatabaseType = 0 Then ' SQL Server
                '------------------------------------------------------Inv In Stock_F
                GSQLCmd = New SqlCommand("SELECT * From Stock_F_G WHERE [CodeInv] <> 4 And [NoInv] <> 'نموذج صنع' Order By [Date], [Number], [Num]", GSQLConnection)
                GDR = GSQLCmd.ExecuteReader
                DT2.Load(GDR)
                GDR.Close()
                '---------------------------------------------------------------------------
            ElseIf DatabaseType = 1 Then ' MS Access
                '------------------------------------------------------Inv In Stock_F
                AccessCmd = New OleDbCommand("SELECT * From Stock_F_G WHERE [CodeInv] <> 4 And [NoInv] <> 'نموذج صنع' Order By [Date], [Number], [Num]", AccessConnection)
                AccessDR = AccessCmd.ExecuteReader
                DT2.Load(AccessDR)
                AccessDR.Close()
                '---------------------------------------------------------------------------
            ElseIf DatabaseType = 2 Then ' MySQL Server
                '------------------------------------------------------Inv In Stock_F
                MySQLCmd = New MySqlCommand("SELECT * From Stock_F_G WHERE CodeInv <> 4 And NoInv <> 'نموذج صنع' Order By Date, Number, Num", MySQLConnection)
                MyDR = MySQLCmd.ExecuteReader
                DT2.Load(MyDR)
                MyDR.Close()
                '---------------------------------------------------------------------------
            End If
            Bar1.Maximum = DT2.Rows.Count
            ' Number is reset so a second run in the same dialog starts a fresh invoice sequence.
            Number = 0
            For y = 0 To DT2.Rows.Count - 1
                Select Case Val(DT2.Rows(y).Item("CodeInv").ToString)
                    ' Only CodeInv values 8, 9 and 10 are replayed. Other lines just advance the
                    ' progress bar.
                    Case 8, 9, 10
                        If Number <> Val(DT2.Rows(y).Item("Number").ToString) Then
                            Number = Val(DT2.Rows(y).Item("Number").ToString)
                            SumRate = 0
                        End If
                        If DT2.Rows(y).Item("TypeE").ToString = "" Then
                            If Val(DT2.Rows(y).Item("Total").ToString) <> 0 Then
                                ' Worked example: G_Total 100, SolOther 15, SolH 5, Total 200
                                ' gives R = 100 × (15 − 5) / 200 = 5, rounded to Users_Digits. A
                                ' zero Total yields 0 instead of dividing by zero.
                                R = Math.Round((Val(DT2.Rows(y).Item("G_Total").ToString) * (Val(DT2.Rows(y).Item("SolOther").ToString) - Val(DT2.Rows(y).Item("SolH").ToString))) / Val(DT2.Rows(y).Item("Total").ToString), Users_Digits)
                            Else
                                R = 0
                            End If
                            Add_Items_Balance(DT2.Rows(y).Item("NoInv").ToString, DT2.Rows(y).Item("Money").ToString, Val(DT2.Rows(y).Item("SolM").ToString), R, DT2.Rows(y).Item("Send").ToString, DT2.Rows(y).Item("G_Code").ToString, DT2.Rows(y).Item("Stock").ToString, DT2.Rows(y).Item("Mensure").ToString, DT2.Rows(y).Item("Color").ToString, DT2.Rows(y).Item("Type").ToString, Val(DT2.Rows(y).Item("Qty").ToString), Val(DT2.Rows(y).Item("UPrice").ToString), Val(DT2.Rows(y).Item("G_Total").ToString), SolRet, Number, DT2.Rows(y).Item("Date").ToString)
                            ' The line's own SolRet is stored on its Stock_G row, matched by an
                            ' empty TypeE, the invoice Number and the line Num.
                            Data_UpDate("Stock_G", "SolRet = " & Math.Round(SolRet, Users_Digits), " Where [TypeE] = '' And [Number] = " & Number & " And [Num] = " & Val(DT2.Rows(y).Item("Num").ToString))
                            SumRate = Math.Round(SumRate + SolRet, Users_Digits)
                        Else ' TypeE <> ''
                            ' Lines with a TypeE go through Add_Items_Gather instead. They pass
                            ' G_NumCode, Gather, Serial and False, and they do not change SumRate.
                            Add_Items_Gather(Number, DT2.Rows(y).Item("NoInv").ToString, DT2.Rows(y).Item("Money").ToString, Val(DT2.Rows(y).Item("SolM").ToString), DT2.Rows(y).Item("Send").ToString, Val(DT2.Rows(y).Item("G_NumCode").ToString), DT2.Rows(y).Item("Stock").ToString, DT2.Rows(y).Item("Mensure").ToString, DT2.Rows(y).Item("Color").ToString, DT2.Rows(y).Item("Type").ToString, Val(DT2.Rows(y).Item("Qty").ToString), DT2.Rows(y).Item("Gather").ToString, Val(DT2.Rows(y).Item("UPrice").ToString), False, DT2.Rows(y).Item("Date").ToString, DT2.Rows(y).Item("Serial").ToString)
                        End If
                        ' This runs after every replayed line, so Stock_F holds the partial sum
                        ' until the invoice's last line writes the full total. For example, lines
                        ' with SolRet 2 and 3 leave 5.
                        Data_UpDate("Stock_F", "SolRet = " & Math.Round(SumRate, Users_Digits), " Where [Number] = " & Number)
                End Select
                Bar1.Value = y + 1
                Application.DoEvents()
            Next y
            DT2.Clear()
        End If
        '================================================
        Me.Cursor = Cursors.Default
        Close_Net()
        Check1.Enabled = True
        Check2.Enabled = True
        Check4.Enabled = True
        Me.CmdOk.Enabled = True
        Me.CmdCancel.Enabled = True
        Me.Close()
        Exit Sub
ErrHandler:
        ' The description is saved before Resume, because Resume clears the Err object.
        Dim sErr As String = Err.Description
        Resume Failed
Failed:
        ' A load that failed halfway leaves the Stock_F_G reader open on the shared connection.
        On Error Resume Next
        ' Under Resume Next, closing a reader that was never opened, or is already closed, fails
        ' quietly and the rest of the cleanup still runs.
        If DatabaseType = 0 Then GDR.Close()
        If DatabaseType = 1 Then AccessDR.Close()
        If DatabaseType = 2 Then MyDR.Close()
        Me.Cursor = Cursors.Default
        DS.Clear()
        DT2.Clear()
        Close_Net()
        Check1.Enabled = True
        Check2.Enabled = True
        Check4.Enabled = True
        Me.CmdOk.Enabled = True
        Me.CmdCancel.Enabled = True
        MsgBox(sErr, MsgBoxStyle.Critical, STitle)
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

    Private Sub FrmStrA_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The progress bar starts empty each time the dialog opens.
        Bar1.Value = 0
    End Sub
End Class
