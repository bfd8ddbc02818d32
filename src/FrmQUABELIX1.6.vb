Imports System.Drawing.Printing

Partial Public Class FrmQUABELIX1
    Inherits System.Windows.Forms.Form

#Region " Sum Numbers "
    Private Sub SumNumbers()
        On Error Resume Next

        ' dano guards against re-entry. It is False while the totals are rebuilt, so cell writes
        ' that fire grid events cannot start a second pass. It is set back to True at the end,
        ' even when the grid is empty.
        If dano = False Then Exit Sub

        Dim Sumof As Double = 0
        dano = False
        Total.Text = 0
        SumNum.Text = 0
        SolNet.Text = 0
        MVAT.Text = 0
        SumLines.Text = 0
        If DG1.RowCount > 0 Then
            Dim n As Integer

            For n = 0 To DG1.RowCount - 1
                If Audit.Checked = True Then
                    ' With Audit checked the price excludes tax, so the tax is added on top: 100
                    ' at 15% gives 15.
                    DG1.Item(14, n).Value = Math.Round((Val(DG1.Item(13, n).Value) * Val(DG1.Item(11, n).Value) / 100), Users_Digits)
                End If
                If Audit.Checked = False Then
                    ' With Audit unchecked the price already includes tax, so the tax is taken out
                    ' of it: 115 at 15% gives 115 - 100 = 15.
                    DG1.Item(14, n).Value = Math.Round((Val(DG1.Item(13, n).Value) - (Val(DG1.Item(13, n).Value) / (1 + (Val(DG1.Item(11, n).Value) / 100)))), Users_Digits)
                End If
                MVAT.Text = Val(MVAT.Text) + Val(DG1.Item(14, n).Value)
                Total.Text = Val(Total.Text) + Val(DG1.Item(13, n).Value)
                SumNum.Text = Val(SumNum.Text) + Val(DG1.Item(8, n).Value)

                ' Rows whose column 19 holds -1 are left out of the discount.
                If (Discount <> 0) And (Val(DG1.Item(19, n).Value) <> -1) Then
                    Sumof = Sumof + (Val(DG1.Item(13, n).Value) * Discount / 100)
                End If
                ' Only rows with a value in column 2 are counted as lines.
                If DG1.Item(2, n).Value <> "" Then SumLines.Text = Val(SumLines.Text) + 1
                DG1.Rows(n).HeaderCell.Value = (n + 1).ToString
            Next n

            Total.Text = Math.Round(Val(Total.Text), Users_Digits)
            SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)

            ' SolH is overwritten only when a percentage discount is set. Otherwise the typed
            ' amount stays and still reduces the totals below.
            If Discount <> 0 Then SolH.Text = Math.Round(Sumof, Users_Digits)
            If Users_Check(26) Then
                ' Fixed-rate mode: tax is recalculated on the discounted total. Total 200, SolH 20
                ' and rate 15 give 27.
                MVAT.Text = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * (Val(Users_ACC_T_Amount1)) / 100), Users_Digits)
            Else
                If (Val(SolH.Text) <> 0) And (Val(Total.Text) <> 0) Then
                    ' Otherwise the summed line tax is scaled by (Total - SolH) / Total. MVAT 30,
                    ' Total 200 and SolH 20 give 27. The zero check keeps this from dividing by
                    ' zero.
                    MVAT.Text = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(MVAT.Text) / Val(Total.Text)), Users_Digits)
                Else
                    MVAT.Text = Math.Round((Val(MVAT.Text)), Users_Digits)
                End If
            End If

            ' Surcharges apply only when Users_ACC_T_Num1 is 0. Otherwise MVAT is zeroed. Each
            ' surcharge needs both a note and an amount. A "%" in the amount makes it a percentage
            ' of Total - SolH: "10%" with 200 and 20 gives 18. Without "%" it is a fixed amount.
            If Users_ACC_T_Num1 = 0 Then
                Dim Ad1 As Double = 0
                Dim Ad2 As Double = 0
                Dim Ad3 As Double = 0
                If (Users_ACC_T_Note2 <> "") And (Users_ACC_T_NumDoc2 <> "") Then
                    If Users_ACC_T_NumDoc2.IndexOf("%") = -1 Then
                        Ad1 = Val(Users_ACC_T_NumDoc2)
                    Else
                        Ad1 = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc2.Replace("%", ""))) / 100, Users_Digits)
                    End If
                End If
                If (Users_ACC_T_Note3 <> "") And (Users_ACC_T_NumDoc3 <> "") Then
                    If Users_ACC_T_NumDoc3.IndexOf("%") = -1 Then
                        Ad2 = Val(Users_ACC_T_NumDoc3)
                    Else
                        Ad2 = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc3.Replace("%", ""))) / 100, Users_Digits)
                    End If
                End If
                If (Users_ACC_T_Note4 <> "") And (Users_ACC_T_NumDoc4 <> "") Then
                    If Users_ACC_T_NumDoc4.IndexOf("%") = -1 Then
                        Ad3 = Val(Users_ACC_T_NumDoc4)
                    Else
                        Ad3 = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc4.Replace("%", ""))) / 100, Users_Digits)
                    End If
                End If
                MVAT.Text = Math.Round(Val(MVAT.Text) + Ad1 + Ad2 + Ad3, Users_Digits)
            Else
                MVAT.Text = 0
            End If
            ' Without Audit, MVAT (including surcharges) is not added, because tax is already
            ' inside Total.
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If
        dano = True
    End Sub
#End Region

#Region " Find Navigations "
    Private Sub CmdDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDown.Click
        If DG1.CurrentRow.Index < DG1.Rows.Count - 1 Then
            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
        End If
    End Sub
    Private Sub CmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdUp.Click
        If DG1.CurrentRow.Index > 0 Then
            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index - 1).Cells(DG1.CurrentCell.ColumnIndex)
        End If
    End Sub
    Private Sub CmdLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdLeft.Click
        ' Moves to the nearest visible column with a higher index. If there is none, the current
        ' cell stays.
        If DG1.CurrentCell.ColumnIndex < DG1.ColumnCount - 1 Then
            i = DG1.CurrentCell.ColumnIndex
            While i < DG1.ColumnCount - 1
                i = i + 1
                If DG1.Columns(i).Visible = True Then
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                    Exit While
                End If
            End While
        End If
    End Sub
    Private Sub CmdRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRight.Click
        ' Moves to the nearest visible column with a lower index. If there is none, the current
        ' cell stays.
        If DG1.CurrentCell.ColumnIndex > 0 Then
            i = DG1.CurrentCell.ColumnIndex
            While i > 0
                i = i - 1
                If DG1.Columns(i).Visible = True Then
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                    Exit While
                End If
            End While
        End If
    End Sub
#End Region

#Region " Delete bottom "
    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        On Error Resume Next
        If DG1.RowCount = 0 Then Exit Sub

        ' Authorization is asked only when the user lacks right 20, the invoice is already saved
        ' (NumRec not 0) and the line's column 5 is "P" or "PP". FrmPassA sets PassGo.
        If (Not Users_Check(20)) And (Not (NumRec = 0)) And ((DG1.Item(5, DG1.CurrentRow.Index).Value = "P") Or (DG1.Item(5, DG1.CurrentRow.Index).Value = "PP")) Then
            PassGo = False
            LPass_Users_F = "Check20"
            LPass = True
            FrmPassA.ShowDialog(Me)
        Else
            PassGo = True
        End If
        If PassGo = True Then
            If Not (NumRec = 0) Then
                Del_UserName = Del_UserName & " - " & Format(SDate.Value, "dd/MM/yyyy") & "-" & Now.Hour & ":" & Now.Minute
                ' The log row is written before RemoveAt, while the current row still holds the
                ' deleted line. Quotes are doubled so the names stay valid SQL literals.
                Data_Insert("Stock_M", "[Number], [Num], [Name], [Qty], [UPrice], [Total], [Note]", NumRec & ", 0, " & "'" & Convert.ToString(DG1.Item(3, DG1.CurrentRow.Index).Value).Replace("'", "''") & "', " & Val(DG1.Item(8, DG1.CurrentRow.Index).Value) & ", " & Val(DG1.Item(12, DG1.CurrentRow.Index).Value) & ", " & Val(DG1.Item(13, DG1.CurrentRow.Index).Value) & ", '" & Del_UserName.Replace("'", "''") & "'")
            End If
            DG1.Rows.RemoveAt(DG1.CurrentRow.Index)
            SumNumbers()
            DG1.Focus()
        End If

    End Sub
#End Region

#Region " Find Row "
    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        If DG1.RowCount = 0 Then Exit Sub
        Dim FrmKey As New FrmKey

        FrmKey.Text1.Text = SFind
        If FrmKey.ShowDialog(Me) = DialogResult.OK Then
            SFind = FrmKey.Text1.Text
            If SFind <> "" Then
                ' The search starts at the column after the current cell. On later rows it
                ' restarts at column 0. It stops at the last row and never wraps back to the top.
                Dim cc As Integer = DG1.CurrentCell.ColumnIndex + 1, rc As Integer
                For rc = DG1.CurrentRow.Index To DG1.RowCount - 1
                    For cc = cc To DG1.ColumnCount - 1
                        If DG1.Columns(cc).Visible = False Then Continue For
                        Ok = False
                        If InStr(DG1.Rows(rc).Cells(cc).FormattedValue, SFind) Then Ok = True
                        If Ok Then
                            DG1.Rows(rc).Cells(cc).Selected = True
                            DG1.Focus()
                            Exit Sub
                        End If
                    Next cc
                    cc = 0
                    ' Keeps the window responsive while long grids are scanned.
                    Application.DoEvents()
                Next rc
            End If
        End If
    End Sub
#End Region

#Region " Fresh "
    Private Sub CmdRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRef.Click
        On Error Resume Next

        ' Sorting by column 3 brings rows with no name to the top. The loop then drops them until
        ' it reaches the first named row.
        DG1.Sort(DG1.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        Dim n As Integer

        For n = 0 To DG1.RowCount - 1
            If DG1.Item(3, 0).Value = "" Or DG1.Item(3, 0).Value Is Nothing Then
                DG1.Rows.RemoveAt(0)
            Else
                Exit For
            End If
        Next n
        ' 50 empty rows are added back for new entries.
        DG1.RowCount = DG1.RowCount + 50
        SumNumbers()
    End Sub
#End Region

#Region " Print Invoce Draft "
    Private Sub CmdPrint1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint1.Click
        On Error Resume Next

        Dim pd As New PrintDocument
        tColor = 0
        tMensure = 0
        pd.PrinterSettings.PrinterName = Users_Text01
        ' The handler is added and removed around each Print. This keeps a reused PrintDocument
        ' from running several handlers for one page.
        AddHandler pd.PrintPage, AddressOf PrintPageHandler2
        pd.Print()
        RemoveHandler pd.PrintPage, AddressOf PrintPageHandler2
        BBarCode.Focus()
    End Sub
#End Region

#Region " Print Invoce "
    Private Sub CmdPrint2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint2.Click
        On Error Resume Next

        Dim pd As New PrintDocument
        Open_Net()

        ' A new invoice skips the lookup. When Ok is False, the stored invoice number and payment
        ' time are read back before printing.
        If Trim(NumInv.Text) = "" Then
            Ok = True
        Else
            Is_Older()
        End If

        If Ok = False Then
            Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If
        tColor = 0
        tMensure = 0

        Fill_Sections(Section, Sections, DG1, Users_Text02)
        ' Section is set before each Print because the page handler prints one section per job.
        For n As Integer = 0 To Sections.Items.Count - 1
            Section = Sections.Items(n)
            pd.PrinterSettings.PrinterName = Users_Text02
            AddHandler pd.PrintPage, AddressOf PrintPageHandler3
            pd.Print()
            RemoveHandler pd.PrintPage, AddressOf PrintPageHandler3
        Next

        Fill_Sources(Source, Sources, DG1, Users_Text02)
        For m As Integer = 0 To Sources.Items.Count - 1
            Source = Sources.Items(m)
            pd.PrinterSettings.PrinterName = Users_Text02
            AddHandler pd.PrintPage, AddressOf PrintPageHandler5
            pd.Print()
            RemoveHandler pd.PrintPage, AddressOf PrintPageHandler5
        Next

        ' S_Save runs only when at least one ticket printed. Otherwise the connection opened above
        ' is closed here.
        If Sections.Items.Count + Sources.Items.Count > 0 Then
            S_Save(True, False)
        Else
            Close_Net()
        End If
        BBarCode.Focus()
    End Sub
#End Region

#Region " Print Invoce 2 "
    Private Sub CmdPrint3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint3.Click
        On Error Resume Next

        Dim pd As New PrintDocument
        Open_Net()

        If Trim(NumInv.Text) = "" Then
            Ok = True
        Else
            Is_Older()
        End If

        If Ok = False Then
            Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If
        tColor = 0
        tMensure = 0

        Fill_Sections(Section, Sections, DG1, Users_Text03)
        For n As Integer = 0 To Sections.Items.Count - 1
            Section = Sections.Items(n)
            pd.PrinterSettings.PrinterName = Users_Text03
            AddHandler pd.PrintPage, AddressOf PrintPageHandler3
            pd.Print()
            RemoveHandler pd.PrintPage, AddressOf PrintPageHandler3
        Next

        Fill_Sources(Source, Sources, DG1, Users_Text03)
        For m As Integer = 0 To Sources.Items.Count - 1
            Source = Sources.Items(m)
            pd.PrinterSettings.PrinterName = Users_Text03
            AddHandler pd.PrintPage, AddressOf PrintPageHandler5
            pd.Print()
            RemoveHandler pd.PrintPage, AddressOf PrintPageHandler5
        Next

        If Sections.Items.Count + Sources.Items.Count > 0 Then
            S_Save(True, False)
        Else
            Close_Net()
        End If
        BBarCode.Focus()
    End Sub
#End Region

#Region " Add Note "
    Private Sub CmdAddNote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddNote.Click
        On Error Resume Next

        If DG1.RowCount = 0 Then Exit Sub
        Dim FrmKey As New FrmKey

        DG1.Focus()
        ' Limits the line note to 50 characters.
        FrmKey.Text1.MaxLength = 50
        FrmKey.Text1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value
        If FrmKey.ShowDialog(Me) = DialogResult.OK Then
            DG1.Item(15, DG1.CurrentRow.Index).Value = FrmKey.Text1.Text
        End If
        BBarCode.Focus()
    End Sub
#End Region

#Region " Find Customer "
    Private Sub CmdCustomer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCustomer.Click
        On Error Resume Next

        Dim FrmSMA5 As New FrmSMA3
        Dim ToReplace As String = Customer.Text
        FrmSMA5.xMain = False
        If FrmSMA5.ShowDialog(Me) = DialogResult.OK Then
            ' FoFo holds the number chosen in the customer dialog.
            tFoFo = FoFo
            Read_To_DataSet("SELECT * FROM [ACC_X] Where [Number] = " & tFoFo, "ACC_X", DS)
            If DS.Tables("ACC_X").Rows.Count > 0 Then
                NCustomer = DS.Tables("ACC_X").Rows(0).Item("Number").ToString
                Customer.Text = DS.Tables("ACC_X").Rows(0).Item("UserName").ToString
            End If
            ' The table is cleared after each read so the next query does not add to old rows.
            DS.Tables("ACC_X").Clear()
            ' Only a saved invoice whose customer actually changed sends change tickets. They go
            ' to each section that has a printer row in ACC_Z.
            If NumRec <> 0 And ToReplace <> Customer.Text Then
                Dim pd As New PrintDocument
                Fill_Sections_For_Table(Section, Sections, DG1)
                Dim j1 As Integer
                For j1 = 0 To Sections.Items.Count - 1
                    Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Convert.ToString(Sections.Items(j1)).Replace("'", "''") & "'", "ACC_Z", DS)
                    If DS.Tables("ACC_Z").Rows.Count > 0 Then
                        Section = Sections.Items(j1)
                        ' gStr1 carries the previous customer name to the page handler.
                        gStr1 = ToReplace
                        pd.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                        AddHandler pd.PrintPage, AddressOf PrintPageHandler4
                        pd.Print()
                        RemoveHandler pd.PrintPage, AddressOf PrintPageHandler4

                    End If
                    DS.Tables("ACC_Z").Clear()
                Next j1
            End If
        End If
        BBarCode.Focus()
    End Sub
#End Region

#Region " Save or Draft Save "
    Private Sub CmdDraftSaves()
        On Error Resume Next

        tColor = 0
        tMensure = 0
        ' With right 25 the section tickets are printed before the draft is saved. Otherwise the
        ' draft is saved with S_Save's second argument set to True.
        If Users_Check(25) Then
            Open_Net()
            If Trim(NumInv.Text) = "" Then
                Ok = True
            Else
                Is_Older()
            End If
            If Ok = False Then
                Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            End If
            Print_Sections()
            Send = False
            S_Save(True, False)
        Else
            Send = False
            S_Save(True, True)
        End If
    End Sub
    Private Sub CmdDraftSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDraftSave.Click
        CmdDraftSaves()
    End Sub
#End Region


End Class
