Partial Public Class FrmQUABELIX1
    Inherits System.Windows.Forms.Form

    Private Sub Ref()
        On Error Resume Next
        Dim SRow As Integer = -1
        Dim j As Integer
        With DG1
            ' RowCount is read once when the loop starts, so removing index 0 that many times
            ' empties the grid.
            For j = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next j
            Call DG_Size()
            ' The query sums Qty, Total and TVAT over lines that share every other listed column,
            ' so repeated identical items load as one grid row.
            Read_To_DataSet("SELECT Stock, SGroup, Code, Name, BarCode, Serial, Mensure, Color, Sum(Qty) AS SQty, Type, Discount, VAT, UPrice, Sum(Total) AS STotal, Sum(TVAT) AS STVAT, Note, Gather FROM Stock_G Where Number = " & NumRec & " And TypeE = '' Group By Stock, SGroup, Code, Name, BarCode, Serial, Mensure, Color, Type, Discount, VAT, UPrice, Note, Gather Order By SGroup, Name", "Stock_G", DS)
            For j = 1 To DS.Tables("Stock_G").Rows.Count
                .RowCount += 1
                SRow += 1
                ' SRow is zero-based, so the header shows 1-based numbers: row 0 is labelled "1".
                .Rows.Item(SRow).HeaderCell.Value = (SRow + 1).ToString
                '[Stock, SGroup, Code, Name, BarCode, Serial, Mensure, Color, [SQty], Type, Discount, VAT, UPrice, [STotal], [STVAT], Note, Gather]
                .Item(0, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("Stock").ToString
                .Item(1, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("SGroup").ToString
                .Item(2, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("Code").ToString
                .Item(3, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("Name").ToString
                .Item(4, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("BarCode").ToString
                .Item(5, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("Serial").ToString
                .Item(6, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("Mensure").ToString
                .Item(7, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("Color").ToString
                .Item(8, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("SQty").ToString
                .Item(9, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("Type").ToString
                .Item(10, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("Discount").ToString
                .Item(11, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("VAT").ToString
                .Item(12, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("UPrice").ToString
                .Item(13, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("STotal").ToString
                .Item(14, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("STVAT").ToString
                .Item(15, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("Note").ToString
                .Item(17, SRow).Value = CBool(DS.Tables("Stock_G").Rows.Item(SRow)("Gather").ToString)
                Call Read_NameE(.Item(2, SRow).Value, .Item(18, SRow).Value, .Item(19, SRow).Value)
                ' A single negative summed quantity is enough to tick CheckBox1, and nothing here
                ' unticks it.
                If Val(.Item(8, SRow).Value) < 0 Then CheckBox1.Checked = True
            Next j
            ' Fifty blank rows are appended after the loaded lines for new entries.
            .RowCount += 50
            ' The table is cleared so the next Read_To_DataSet into DS starts empty.
            DS.Tables("Stock_G").Clear()
        End With
    End Sub
    Private Sub Check_Evdario(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        Dim DGtmp As DataGridView = DG1
        ' A lookup runs only for text typed into the name column of a row that has no code yet.
        ' Every other edit is stored as typed.
        If Col = 3 And TextValue <> "" And DGtmp(2, Row).Value = "" Then
            ' Doubling single quotes keeps the typed text inside the SQL string literal.
            Dim SafeValue As String = Replace(TextValue, "'", "''")
            Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & SafeValue & "%' Or [NameE] like '%" & SafeValue & "%' Or [Code] = '" & SafeValue & "') And Style = ''", "Stock_A", DS)
            ' Only an unambiguous single match fills the row. Zero or several matches open the
            ' search dialog, with the typed text passed as the name.
            If DS.Tables("Stock_A").Rows.Count = 1 Then
                If DGtmp(0, Row).Value = "" Then DGtmp(0, Row).Value = Users_Stock
                DGtmp(1, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("SGroup").ToString
                DGtmp(2, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("Code").ToString
                DGtmp(3, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("NameA").ToString
                DGtmp(4, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("Source").ToString
                ' DefType chooses whether column 9 takes Type1 or Type2.
                If CBool(DS.Tables("Stock_A").Rows.Item(0)("DefType").ToString) Then DGtmp(9, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("Type1").ToString Else DGtmp(9, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("Type2").ToString
                DGtmp(6, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("Mensure").ToString
                DGtmp(7, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("Color").ToString
                ' The quantity becomes 1 only when it is empty or zero, so a quantity already
                ' entered is kept.
                If Val(DGtmp(8, Row).Value) = 0 Then DGtmp(8, Row).Value = 1
                DGtmp(10, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("NH").ToString
                DGtmp(11, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("VAT").ToString
                ' The price is looked up after column 9 is set, because Get_UPrice takes that
                ' value as an argument.
                DGtmp(12, Row).Value = Get_UPrice(DGtmp(2, Row).Value, SCode, DGtmp(9, Row).Value, TSale.Text, SolM, SMoney, True)
                DGtmp(17, Row).Value = CBool(DS.Tables("Stock_A").Rows.Item(0)("Gather").ToString)
                DGtmp(18, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("NameE").ToString
                DGtmp(19, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("GNum").ToString

                Call Sum_Qty(Col, Row)
            Else
                DS.Clear()
                Call Activation_FrmBL1("", TextValue, DGtmp(1, Row).Value, Row)
            End If
            DS.Clear()
        Else
            DGtmp(Col, Row).Value = TextValue
        End If
        DGtmp = Nothing
    End Sub
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        Dim DGtmp As DataGridView = DG1
        If Text1.Visible Then
            ' Quantity, unit price and total go through Val, so "12abc" stores 12 and non-numeric
            ' text stores 0.
            If Col = 8 Or Col = 12 Or Col = 13 Then
                DGtmp(Col, Row).Value = Val(Text1.Text)
                Call Sum_Qty(Col, Row)
            Else
                Call Check_Evdario(Text1.Text, Col, Row)
            End If
            Text1.Visible = False
        Else
            If ACombo1.Visible Then
                Call Check_Evdario(ACombo1.Text, Col, Row)
                ACombo1.Visible = False
            End If
        End If
        ' Clearing the flag here ends the edit that Activation_Item started.
        bDoNotEdit = False
        DGtmp = Nothing
    End Sub
    ''' <summary>
    ''' A = 1 opens the combo editor and A = 2 the text editor. Any other value only records the
    ''' current cell.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        Dim sSize As Drawing.Rectangle
        bDoNotEdit = True
        LastRow = DG1.CurrentCell.RowIndex
        LastCol = DG1.CurrentCell.ColumnIndex
        If A = 1 Then
            sSize = DG1.GetCellDisplayRectangle(DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex, True)
            If LastCol = 15 Then ACombo1.MaxLength = 50
            ACombo1.Size = DG1.CurrentCell.Size
            ' The left edge is mirrored across the grid. With grid width 800, cell left 100, cell
            ' width 120 and grid left 10, the editor goes to 800 - 120 - 100 + 10 = 590.
            ACombo1.Left = DG1.Width - sSize.Width - sSize.Left + DG1.Left
            ACombo1.Top = sSize.Top + DG1.Top
            ACombo1.BackColor = DG1.CurrentCell.Style.BackColor
            ACombo1.ForeColor = DG1.CurrentCell.Style.ForeColor
            ACombo1.Visible = True
            ACombo1.Focus()
        ElseIf A = 2 Then
            sSize = DG1.GetCellDisplayRectangle(DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex, True)
            ' The text limit depends on the column: 20 for column 2, 50 for columns 3 and 15, 30
            ' for column 4, and 12 for all others.
            If LastCol = 2 Then
                Text1.MaxLength = 20
            ElseIf LastCol = 3 Or LastCol = 15 Then
                Text1.MaxLength = 50
            ElseIf LastCol = 4 Then
                Text1.MaxLength = 30
            Else
                Text1.MaxLength = 12
            End If
            Text1.Size = DG1.CurrentCell.Size
            Text1.Left = DG1.Width - sSize.Width - sSize.Left + DG1.Left
            Text1.Top = sSize.Top + DG1.Top
            Text1.BackColor = DG1.CurrentCell.Style.BackColor
            Text1.ForeColor = DG1.CurrentCell.Style.ForeColor
            Text1.Visible = True
            Text1.Focus()
        End If
    End Sub
    Private Sub Activation_FrmBL1(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        On Error Resume Next
        ' Unless ELVIZA22 is set, rows marked "P" or "PP" in column 5 never open the search
        ' dialog.
        If Not ELVIZA22 Then
            If DG1(5, DG1.CurrentRow.Index).Value = "P" Then Exit Sub
            If DG1(5, DG1.CurrentRow.Index).Value = "PP" Then Exit Sub
        End If
        If Users_CheckL(11) Then
            Dim FrmBL1 As New FrmBLA1
            Dim j As Integer

            tCode = ttCode : tName = ttName : tGroup = ttGroup
            ' ShowDialog returns a DialogResult. 6 is Yes and 1 is OK, and each is handled by a
            ' different branch.
            i = FrmBL1.ShowDialog(Me)
            If i = 6 Then
                ' The Row argument is replaced by the current grid row, so the first chosen item
                ' overwrites that row.
                Row = DG1.CurrentRow.Index
                ' In the Yes branch, the chosen items are whatever rows carry the 'X' flag, loaded
                ' in code order.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X' Order By [Code]", "Stock_A", DS)
                For j = 1 To DS.Tables("Stock_A").Rows.Count
                    If DG1(0, Row).Value = "" Then DG1(0, Row).Value = Users_Stock
                    DG1(1, Row).Value = DS.Tables("Stock_A").Rows.Item(j - 1)("SGroup").ToString
                    DG1(2, Row).Value = DS.Tables("Stock_A").Rows.Item(j - 1)("Code").ToString
                    DG1(3, Row).Value = DS.Tables("Stock_A").Rows.Item(j - 1)("NameA").ToString
                    DG1(4, Row).Value = DS.Tables("Stock_A").Rows.Item(j - 1)("Source").ToString
                    If CBool(DS.Tables("Stock_A").Rows.Item(j - 1)("DefType").ToString) Then DG1(9, Row).Value = DS.Tables("Stock_A").Rows.Item(j - 1)("Type1").ToString Else DG1(9, Row).Value = DS.Tables("Stock_A").Rows.Item(j - 1)("Type2").ToString
                    DG1(6, Row).Value = DS.Tables("Stock_A").Rows.Item(j - 1)("Mensure").ToString
                    DG1(7, Row).Value = DS.Tables("Stock_A").Rows.Item(j - 1)("Color").ToString
                    DG1(10, Row).Value = DS.Tables("Stock_A").Rows.Item(j - 1)("NH").ToString
                    DG1(11, Row).Value = DS.Tables("Stock_A").Rows.Item(j - 1)("VAT").ToString
                    DG1(12, Row).Value = Get_UPrice(DG1(2, Row).Value, SCode, DG1(9, Row).Value, TSale.Text, SolM, SMoney, True)
                    DG1(17, Row).Value = CBool(DS.Tables("Stock_A").Rows.Item(j - 1)("Gather").ToString)
                    DG1(18, Row).Value = DS.Tables("Stock_A").Rows.Item(j - 1)("NameE").ToString
                    DG1(19, Row).Value = DS.Tables("Stock_A").Rows.Item(j - 1)("GNum").ToString

                    Call Sum_Qty(DG1.CurrentCell.ColumnIndex, Row)
                    ' A row is inserted below only while more items remain, and the current cell
                    ' moves to it so that each item lands on its own line.
                    If j < DS.Tables("Stock_A").Rows.Count Then
                        Row += 1
                        DG1.Rows.Insert(Row)
                        DG1.CurrentCell = DG1.Rows(Row).Cells(DG1.CurrentCell.ColumnIndex)
                    End If
                    Application.DoEvents()
                Next j
                DS.Clear()
            ElseIf i = 1 Then
                ' The field i is reused here as a count of processed selections.
                i = 0
                Row = DG1.CurrentRow.Index
                For Each DR As DataGridViewRow In FrmBL1.DG.SelectedRows
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & FrmBL1.DG(0, DR.Index).Value, "Stock_A", DS)
                    i += 1
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If DG1(0, Row).Value = "" Then DG1(0, Row).Value = Users_Stock
                        DG1(1, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("SGroup").ToString
                        DG1(2, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("Code").ToString
                        DG1(3, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("NameA").ToString
                        DG1(4, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("Source").ToString
                        If CBool(DS.Tables("Stock_A").Rows.Item(0)("DefType").ToString) Then DG1(9, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("Type1").ToString Else DG1(9, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("Type2").ToString
                        DG1(6, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("Mensure").ToString
                        DG1(7, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("Color").ToString
                        DG1(10, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("NH").ToString
                        DG1(11, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("VAT").ToString
                        DG1(12, Row).Value = Get_UPrice(DG1(2, Row).Value, SCode, DG1(9, Row).Value, TSale.Text, SolM, SMoney, True)
                        DG1(17, Row).Value = CBool(DS.Tables("Stock_A").Rows.Item(0)("Gather").ToString)
                        DG1(18, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("NameE").ToString
                        DG1(19, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("GNum").ToString

                        Call Sum_Qty(DG1.CurrentCell.ColumnIndex, Row)
                        ' Selections with no matching record still increase i but get no row of
                        ' their own.
                        If i < FrmBL1.DG.SelectedRows.Count Then
                            Row += 1
                            DG1.Rows.Insert(Row)
                            DG1.CurrentCell = DG1.Rows(Row).Cells(DG1.CurrentCell.ColumnIndex)
                        End If
                        Application.DoEvents()
                    End If
                    DS.Clear()
                Next
            End If
        End If
    End Sub
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        If Not ELVIZA22 Then
            ' Unless ELVIZA22 is set, rows marked "P" or "PP" lock the name and column 5. For
            ' them, the quantity can be edited only with permission 17.
            If Col = 3 And DG1(5, Row).Value = "P" Then Exit Sub
            If Col = 5 And DG1(5, Row).Value = "P" Then Exit Sub
            If Col = 3 And DG1(5, Row).Value = "PP" Then Exit Sub
            If Col = 5 And DG1(5, Row).Value = "PP" Then Exit Sub
            ' Editing unit price or total requires employee permission 91.
            If (Col = 12 Or Col = 13) And Not Users_EmpChk(91) Then Exit Sub
            If Col = 8 And DG1(5, Row).Value = "P" And Not Users_Check(17) Then Exit Sub
            If Col = 8 And DG1(5, Row).Value = "PP" And Not Users_Check(17) Then Exit Sub
        End If
        ' Enter and Escape never open an editor.
        If Asc(KeyCode) <> vbKeyReturn And Asc(KeyCode) <> vbKeyEscape Then
            If Asc(KeyCode) = vbKeyF2 Then
                If Col = 15 Then
                    If Users_Check(36) Then
                        ' The note combo is filled from ACC_T only for users who hold permission
                        ' 36. Otherwise it keeps its current list.
                        Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 8")
                    End If
                    Call Activation_Item(1)
                    ACombo1.Text = DG1(Col, Row).Value
                Else
                    Call Activation_Item(2)
                    Text1.Text = DG1(Col, Row).Value
                End If
            Else
                If Col = 15 Then
                    If Users_Check(36) Then
                        Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 8")
                    End If
                    Call Activation_Item(1)
                    ' For any other key, the editor opens empty and the key is replayed into it,
                    ' so typing starts a fresh value.
                    ACombo1.Text = ""
                    SendKeys.Send(KeyCode)
                Else
                    Call Activation_Item(2)
                    Text1.Text = ""
                    SendKeys.Send(KeyCode)
                    ' {End} moves the caret after the replayed character, so further typing
                    ' continues after it.
                    SendKeys.Send("{End}")
                End If
            End If
        End If
    End Sub
End Class
