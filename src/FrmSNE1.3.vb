Partial Public Class FrmSNE1
    Inherits System.Windows.Forms.Form

    Private Sub Ref()
        On Error Resume Next

        Dim N As Integer = -1


        With DG1
            ' Index 0 is always removed, so the loop count stays valid as the remaining rows shift
            ' up.
            For i As Integer = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next i
            DG_Size()
            ' Lines with the same stock, item, price, type, discount, VAT and note are merged into
            ' one grid row, with quantity, total and VAT summed. Only rows with an empty TypeE are
            ' read, ordered by group and then name.
            Read_To_DataSet("SELECT Stock, SGroup, Code, Name, BarCode, Serial, Mensure, Color, Sum(Qty) AS SQty, Type, Discount, VAT, UPrice, Sum(Total) AS STotal, Sum(TVAT) AS STVAT, Note, Gather " & _
                            "FROM Stock_G Where Number = " & NumRec & " And TypeE = '' Group By Stock, SGroup, Code, Name, BarCode, Serial, Mensure, Color, Type, Discount, VAT, UPrice, Note, Gather Order By SGroup, Name", "Stock_G", DS)

            For i As Integer = 1 To DS.Tables("Stock_G").Rows.Count
                .RowCount += 1
                N += 1
                ' The row header shows a 1-based line number, so row 0 displays "1".
                .Rows(N).HeaderCell.Value = (N + 1).ToString
                .Item(0, N).Value = DS.Tables("Stock_G").Rows(N).Item("Stock").ToString
                .Item(1, N).Value = DS.Tables("Stock_G").Rows(N).Item("SGroup").ToString
                .Item(2, N).Value = DS.Tables("Stock_G").Rows(N).Item("Code").ToString
                .Item(3, N).Value = DS.Tables("Stock_G").Rows(N).Item("Name").ToString
                .Item(4, N).Value = DS.Tables("Stock_G").Rows(N).Item("BarCode").ToString
                .Item(5, N).Value = DS.Tables("Stock_G").Rows(N).Item("Serial").ToString
                .Item(6, N).Value = DS.Tables("Stock_G").Rows(N).Item("Mensure").ToString
                .Item(7, N).Value = DS.Tables("Stock_G").Rows(N).Item("Color").ToString
                .Item(8, N).Value = DS.Tables("Stock_G").Rows(N).Item("SQty").ToString
                .Item(9, N).Value = DS.Tables("Stock_G").Rows(N).Item("Type").ToString
                .Item(10, N).Value = DS.Tables("Stock_G").Rows(N).Item("Discount").ToString
                .Item(11, N).Value = DS.Tables("Stock_G").Rows(N).Item("VAT").ToString
                .Item(12, N).Value = DS.Tables("Stock_G").Rows(N).Item("UPrice").ToString
                .Item(13, N).Value = DS.Tables("Stock_G").Rows(N).Item("STotal").ToString
                .Item(14, N).Value = DS.Tables("Stock_G").Rows(N).Item("STVAT").ToString
                .Item(15, N).Value = DS.Tables("Stock_G").Rows(N).Item("Note").ToString
                .Item(17, N).Value = CBool(DS.Tables("Stock_G").Rows(N).Item("Gather").ToString)
                Read_NameE(.Item(2, N).Value, .Item(18, N).Value, .Item(19, N).Value)
                ' Any negative quantity ticks CheckBox1. Nothing here clears it again.
                If Val(.Item(8, N).Value) < 0 Then Me.CheckBox1.Checked = True
            Next i
            ' 50 blank rows follow the loaded lines so new items can be typed in.
            .RowCount += 50
            DS.Tables("Stock_G").Clear()
        End With
    End Sub

    Private Sub Check_Wafa(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next

        With DG1
            ' Only column 3 (name) on a row that has no code yet triggers a lookup. Any other
            ' column, or a row that already has a code, just stores the text.
            If (Col = 3 And TextValue <> "") And .Item(2, Row).Value = "" Then
                Dim SafeValue As String = Replace(TextValue, "'", "''")
                Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & SafeValue & "%' Or [NameE] like '%" & SafeValue & "%' Or [Code] = '" & SafeValue & "') And Style = ''", "Stock_A", DS)
                ' Only an exact single match fills the row. No match or several matches open the
                ' browse list, with the typed text as the name filter.
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    ' A stock already chosen for the row is kept. Otherwise the user's default is
                    ' used.
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                    ' The DefType text is converted to Boolean; True picks Type1, False picks
                    ' Type2.
                    If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                        .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                    Else
                        .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                    End If
                    .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                    .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                    ' A quantity typed before the name is kept. It is set to 1 only when empty or
                    ' zero.
                    If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                    .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                    .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                    ' The price depends on the type written to column 9 just above, so that column
                    ' must be filled before this call.
                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, Me.TSale.Text, SolM, SMoney, True)
                    .Item(17, Row).Value = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)
                    .Item(18, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("GNum").ToString
                    Sum_Qty(Col, Row)

                Else
                    ' Activation_FrmBL1 reads Stock_A into this same DS, so it is emptied before
                    ' the list opens.
                    DS.Clear()
                    Activation_FrmBL1("", TextValue, .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            Else
                .Item(Col, Row).Value = TextValue
            End If
        End With
    End Sub

    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG1
            If Text1.Visible Then
                ' Quantity, price and total are stored as Val of the text, so "12abc" gives 12 and
                ' "" gives 0. Totals are then recalculated.
                If Col = 8 Or Col = 12 Or Col = 13 Then
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Sum_Qty(Col, Row)
                Else
                    ' Other columns go through Check_Wafa, which looks an item up only for column
                    ' 3.
                    Check_Wafa(Text1.Text, Col, Row)
                End If
                Text1.Visible = False
            Else
                If ACombo1.Visible Then
                    Check_Wafa(ACombo1.Text, Col, Row)
                    ACombo1.Visible = False
                End If
            End If
            ' Clears the flag Activation_Item set, so the next cell can be edited.
            bDoNotEdit = False
        End With
    End Sub

    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        bDoNotEdit = True
        LastRow = DG1.CurrentCell.RowIndex
        LastCol = DG1.CurrentCell.ColumnIndex
        If A = 1 Then
            Dim C As DataGridViewCell = Me.DG1.CurrentCell
            Dim R As Rectangle = DG1.GetCellDisplayRectangle(C.ColumnIndex, C.RowIndex, True)
            ' The combo's MaxLength changes only for column 15; otherwise it keeps its last value.
            If LastCol = 15 Then Me.ACombo1.MaxLength = 50
            Me.ACombo1.Size = Me.DG1.CurrentCell.Size
            ' The cell rectangle is relative to the grid, so the grid's offset is added to place
            ' the editor over the cell.
            Me.ACombo1.Left = R.Left + DG1.Left
            Me.ACombo1.Top = R.Top + DG1.Top
            Me.ACombo1.BackColor = Me.DG1.CurrentCell.Style.BackColor
            Me.ACombo1.ForeColor = Me.DG1.CurrentCell.Style.ForeColor
            Me.ACombo1.Visible = True
            Me.ACombo1.Focus()
        ElseIf A = 2 Then
            Dim C As DataGridViewCell = Me.DG1.CurrentCell
            Dim R As Rectangle = DG1.GetCellDisplayRectangle(C.ColumnIndex, C.RowIndex, True)
            ' Text length limits: code 20, name and note 50, column 4 is 30, everything else 12.
            If LastCol = 2 Then
                Me.Text1.MaxLength = 20
            ElseIf LastCol = 3 Or LastCol = 15 Then
                Me.Text1.MaxLength = 50
            ElseIf LastCol = 4 Then
                Me.Text1.MaxLength = 30
            Else
                Me.Text1.MaxLength = 12
            End If
            Me.Text1.Size = Me.DG1.CurrentCell.Size
            Me.Text1.Left = R.Left + DG1.Left
            Me.Text1.Top = R.Top + DG1.Top
            Me.Text1.BackColor = Me.DG1.CurrentCell.Style.BackColor
            Me.Text1.ForeColor = Me.DG1.CurrentCell.Style.ForeColor
            Me.Text1.Visible = True
            Me.Text1.Focus()
        End If
    End Sub

    Private Sub Activation_FrmBL1(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        On Error Resume Next
        ' Unless SAMER22 is set, rows whose column 5 is "P" or "PP" cannot be filled from the
        ' list.
        If Not SAMER22 Then
            If Me.DG1.Item(5, Me.DG1.CurrentRow.Index).Value = "P" Then Exit Sub
            If Me.DG1.Item(5, Me.DG1.CurrentRow.Index).Value = "PP" Then Exit Sub
        End If

        If Users_CheckL(11) Then
            Dim FrmBL As New FrmBLE1
            ' The dialog's filters are handed over through tCode, tName and tGroup before it is
            ' shown.
            tCode = ttCode
            tName = ttName
            tGroup = ttGroup
            ' 6 is DialogResult.Yes: every item flagged SSelect = 'X' is taken, ordered by code. 1
            ' is DialogResult.OK: the rows selected in the dialog grid are taken, looked up by the
            ' number in its first column.
            i = FrmBL.ShowDialog(Me)
            If i = 6 Then
                ' The Row argument is replaced by the grid's current row.
                Row = Me.DG1.CurrentRow.Index
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X' Order By [Code]", "Stock_A", DS)
                For K As Integer = 1 To DS.Tables("Stock_A").Rows.Count
                    If Me.DG1.Item(0, Row).Value = "" Then Me.DG1.Item(0, Row).Value = Users_Stock
                    Me.DG1.Item(1, Row).Value = DS.Tables("Stock_A").Rows(K - 1).Item("SGroup").ToString
                    Me.DG1.Item(2, Row).Value = DS.Tables("Stock_A").Rows(K - 1).Item("Code").ToString
                    Me.DG1.Item(3, Row).Value = DS.Tables("Stock_A").Rows(K - 1).Item("NameA").ToString
                    Me.DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(K - 1).Item("Source").ToString
                    If DS.Tables("Stock_A").Rows(K - 1).Item("DefType").ToString Then
                        Me.DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(K - 1).Item("Type1").ToString
                    Else
                        Me.DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(K - 1).Item("Type2").ToString
                    End If
                    Me.DG1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(K - 1).Item("Mensure").ToString
                    Me.DG1.Item(7, Row).Value = DS.Tables("Stock_A").Rows(K - 1).Item("Color").ToString
                    Me.DG1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(K - 1).Item("NH").ToString
                    Me.DG1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(K - 1).Item("VAT").ToString
                    Me.DG1.Item(12, Row).Value = Get_UPrice(Me.DG1.Item(2, Row).Value, SCode, Me.DG1.Item(9, Row).Value, Me.TSale.Text, SolM, SMoney, True)
                    Me.DG1.Item(17, Row).Value = CBool(DS.Tables("Stock_A").Rows(K - 1).Item("Gather").ToString)
                    Me.DG1.Item(18, Row).Value = DS.Tables("Stock_A").Rows(K - 1).Item("NameE").ToString
                    Me.DG1.Item(19, Row).Value = DS.Tables("Stock_A").Rows(K - 1).Item("GNum").ToString

                    ' Unlike Check_Wafa, this path leaves the quantity as it is.
                    Sum_Qty(Me.DG1.CurrentCell.ColumnIndex, Row)
                    ' Each item except the last inserts a blank row below and moves the current
                    ' cell there. Three items picked at row 4 fill rows 4, 5 and 6, and the old
                    ' row 5 moves down to 7.
                    If K < DS.Tables("Stock_A").Rows.Count Then
                        Row += 1
                        Me.DG1.Rows.Insert(Row, New Object() {})
                        Me.DG1.CurrentCell = Me.DG1.Rows(Row).Cells(Me.DG1.CurrentCell.ColumnIndex)
                    End If
                    ' Lets the grid repaint between items.
                    Application.DoEvents()
                Next K
                DS.Clear()
            ElseIf i = 1 Then
                ' i now counts the selected rows processed, so no row is inserted after the last
                ' one.
                i = 0
                Row = Me.DG1.CurrentRow.Index
                For Each rw As DataGridViewRow In FrmBL.DG.SelectedRows
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & FrmBL.DG.Item(0, rw.Index).Value, "Stock_A", DS)
                    i = i + 1
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If Me.DG1.Item(0, Row).Value = "" Then Me.DG1.Item(0, Row).Value = Users_Stock
                        Me.DG1.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                        Me.DG1.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                        Me.DG1.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                        Me.DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                        If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                            Me.DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                        Else
                            Me.DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                        End If
                        Me.DG1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        Me.DG1.Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        Me.DG1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        Me.DG1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        Me.DG1.Item(12, Row).Value = Get_UPrice(Me.DG1.Item(2, Row).Value, SCode, Me.DG1.Item(9, Row).Value, Me.TSale.Text, SolM, SMoney, True)
                        Me.DG1.Item(17, Row).Value = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)
                        Me.DG1.Item(18, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                        Me.DG1.Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("GNum").ToString

                        Sum_Qty(Me.DG1.CurrentCell.ColumnIndex, Row)
                        If i < FrmBL.DG.SelectedRows.Count Then
                            Row += 1
                            Me.DG1.Rows.Insert(Row, New Object() {})
                            Me.DG1.CurrentCell = Me.DG1.Rows(Row).Cells(Me.DG1.CurrentCell.ColumnIndex)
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

        ' Unless SAMER22 is set, "P"/"PP" rows lock the name and column 5. Price and total need
        ' Users_EmpChk(91). Quantity on "P"/"PP" rows needs Users_Check(17).
        If Not SAMER22 Then
            If Col = 3 And Me.DG1.Item(5, Row).Value = "P" Then Exit Sub
            If Col = 5 And Me.DG1.Item(5, Row).Value = "P" Then Exit Sub
            If Col = 3 And Me.DG1.Item(5, Row).Value = "PP" Then Exit Sub
            If Col = 5 And Me.DG1.Item(5, Row).Value = "PP" Then Exit Sub
            If (Col = 12 Or Col = 13) And Not Users_EmpChk(91) Then Exit Sub

            If Col = 8 And Me.DG1.Item(5, Row).Value = "P" And Not Users_Check(17) Then Exit Sub
            If Col = 8 And Me.DG1.Item(5, Row).Value = "PP" And Not Users_Check(17) Then Exit Sub

        End If

        ' Enter (13) and Escape (27) never open an editor.
        If Not Asc(KeyCode) = 13 And Not Asc(KeyCode) = 27 Then
            ' Code 113 opens the editor with the cell's current value. Any other key opens it
            ' empty and replays that key.
            If Asc(KeyCode) = 113 Then
                If Col = 15 Then
                    If Users_Check(36) Then
                        ' Note suggestions are loaded only when Users_Check(36) allows it.
                        Read_Text_Where(Me.ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 8")
                    End If
                    Activation_Item(1)
                    Me.ACombo1.Text = DG1.Item(Col, Row).Value
                Else
                    Activation_Item(2)
                    Me.Text1.Text = DG1.Item(Col, Row).Value
                End If
            Else
                If Col = 15 Then
                    If Users_Check(36) Then
                        Read_Text_Where(Me.ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 8")
                    End If
                    Activation_Item(1)
                    Me.ACombo1.Text = ""
                    ' The key is re-sent so the first keystroke reaches the editor that now has
                    ' focus.
                    SendKeys.Send(KeyCode)
                Else
                    Activation_Item(2)
                    Me.Text1.Text = ""
                    SendKeys.Send(KeyCode)
                    ' Moves the caret after the replayed character.
                    SendKeys.Send("{End}")
                End If
            End If
        End If
    End Sub
End Class
