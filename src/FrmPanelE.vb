' Loads every row of the Panel table into the unbound grid DG and saves the grid back. The table
' is read from SQL Server, Access through OleDb or MySQL, chosen by DatabaseType 0, 1 or 2. Ref
' fills the grid on load. Keys and clicks in DG go through pEditGrid or DG_KeyDown, which pick an
' editor by column and call Activation_Item to lay Text1, ACombo1 or TDate over the cell.
' Activation_Item records LastCol and LastRow and sets bDoNotEdit. Enter, Up or Down in an editor,
' or a grid click, calls PSetCellValue to write the value back to that recorded cell. S_Save calls
' Data_Delete on Panel, then inserts each filled grid row.
Imports MySql.Data.MySqlClient

Public Class FrmPanelE
    ''' <summary>
    ''' Set True before a save and set False by any failed insert; CmdExit_Click reads it after
    ''' S_Save to decide whether the form closes.
    ''' </summary>
    Dim Ok As Boolean
    ''' <summary>
    ''' Ref fills it under the name "Panel", reads it by row index and clears it again, so each
    ''' refill starts with no old rows.
    ''' </summary>
    Dim DS As New DataSet 'holds the records locally
    Dim Adapt As New SqlClient.SqlDataAdapter
    ''' <summary>
    ''' True while a floating editor is open; PSetCellValue or Escape resets it, and DG_MouseClick
    ''' uses it to commit a pending edit.
    ''' </summary>
    Dim bDoNotEdit As Boolean = False
    ''' <summary>
    ''' Keys.F2 and the character 'q' both have code 113, so this flag, set only around the F2 call
    ''' in DG_KeyDown, is what lets pEditGrid tell them apart.
    ''' </summary>
    Dim bF2 As Boolean = False

    Dim AAdapt As New OleDb.OleDbDataAdapter
    Dim MAdapt As New MySqlDataAdapter

    ''' <summary>
    ''' The cell that was current when the editor opened; commits go here even if the grid's current
    ''' cell has moved since.
    ''' </summary>
    Dim LastCol As Integer
    Dim LastRow As Integer
    ''' <summary>
    ''' Shared column counter for the Enter navigation in DG_KeyDown and the three editor KeyDown
    ''' handlers.
    ''' </summary>
    Dim i As Integer

    ''' <summary>
    ''' The only two values PSetCellValue accepts for the Alarm column; any other text there is
    ''' saved as an empty cell.
    ''' </summary>
    Sub Read_SAlert(ByRef ACombo1 As ComboBox)
        ACombo1.Items.Clear()
        ACombo1.Items.Add("Before")
        ACombo1.Items.Add("After")
    End Sub
    ''' <summary>
    ''' Column 5 has no header and is hidden, so the Enter navigation, which checks Visible, skips
    ''' it. Column 0 takes whatever width is left.
    ''' </summary>
    Private Sub DG_Size()
        On Error Resume Next
        With DG
            .Columns(5).Visible = False
            .Columns(1).Width = 150
            .Columns(2).Width = 100
            .Columns(3).Width = 80
            .Columns(3).Width = 80
            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End With
    End Sub
    ''' <summary>
    ''' Builds the five visible headers and turns off sorting. It then empties the grid, fills DS
    ''' from the active back end and copies each record into a grid row. Last it adds 30 blank rows
    ''' for new entries.
    ''' </summary>
    Private Sub Ref()
        On Error Resume Next
        Dim i, j As Integer
        With DG
            'DG1 HEADER STYLING
            .ColumnCount = 6
            .Columns(0).HeaderText = "Description"
            .Columns(1).HeaderText = "Type"
            .Columns(2).HeaderText = "Date"
            .Columns(3).HeaderText = "Alarm"
            .Columns(4).HeaderText = "Qty Days"
            'Stop Programmable Sort
            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(4).SortMode = DataGridViewColumnSortMode.NotSortable

            'Clear the DG1
            For i = 0 To .RowCount - 1
                ' Each pass removes the first remaining row, so index 0 stays valid while the
                ' collection shrinks.
                .Rows.RemoveAt(0)
            Next
            'Read The table and fill the dbygrdview
            '==========
            Err.Clear()
            ' Err was cleared just before, so only a Fill failure disables CmdSave. That stops the
            ' form from saving over the table after a failed read, and it also makes CmdExit close
            ' without asking.
            If DatabaseType = 0 Then
                'SQL Database
                Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Panel] Order By [Number]", GSQLConnection)
                Adapt.Fill(DS, "Panel")
                If Err.Number <> 0 Then CmdSave.Enabled = False
                DG_Size()
            ElseIf DatabaseType = 1 Then
                'Microsoft Access
                AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Panel] Order By [Number]", AccessConnection)
                AAdapt.Fill(DS, "Panel")
                If Err.Number <> 0 Then CmdSave.Enabled = False
                DG_Size()
            ElseIf DatabaseType = 2 Then
                'My Sql
                MAdapt = New MySqlDataAdapter("SELECT * FROM Panel Order By Number", MySQLConnection)
                MAdapt.Fill(DS, "Panel")
                If Err.Number <> 0 Then CmdSave.Enabled = False
                DG_Size()
            End If

            ' Grid columns map to the fields SDesc, Type, Date, SAlert and Alert in that order.
            ' Dates are shown as dd/MM/yyyy, the same pattern CellDate parses on save.
            For j = 0 To DS.Tables("Panel").Rows.Count - 1
                .RowCount = .RowCount + 1
                .Item(0, j).Value = DS.Tables("Panel").Rows(j).Item("SDesc").ToString()
                .Item(1, j).Value = DS.Tables("Panel").Rows(j).Item("Type").ToString()
                .Item(2, j).Value = Format(CDate(DS.Tables("Panel").Rows(j).Item("Date").ToString()), "dd/MM/yyyy")
                .Item(3, j).Value = DS.Tables("Panel").Rows(j).Item("SAlert").ToString()
                .Item(4, j).Value = DS.Tables("Panel").Rows(j).Item("Alert").ToString()
                ' Lets the window repaint while a large table is copied in.
                Application.DoEvents()
            Next
            'create 30 empty rows
            .RowCount = .RowCount + 30
            ' Without this the next Fill into the same DataSet would add to the rows already held.
            DS.Clear()
        End With
    End Sub
    ''' <summary>
    ''' Only the first visible editor is committed, checked in the order Text1, ACombo1, TDate. Text
    ''' in column 0 is stored as typed; in other columns it goes through Val, so "12abc" becomes 12
    ''' and "abc" becomes 0.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next

        With DG
            If Text1.Visible Then
                If Col = 0 Then
                    .Item(Col, Row).Value = Text1.Text
                Else
                    .Item(Col, Row).Value = Val(Text1.Text)
                End If
                'Hide The Text box
                Text1.Visible = False
            ElseIf ACombo1.Visible Then
                ' The Type column takes any text, but the Alarm column keeps only "Before" or
                ' "After".
                If Col = 1 Then
                    .Item(Col, Row).Value = ACombo1.Text
                ElseIf ACombo1.Text = "Before" Or ACombo1.Text = "After" Then
                    .Item(Col, Row).Value = ACombo1.Text
                Else
                    .Item(Col, Row).Value = ""
                End If

                'Hide The Text box
                ACombo1.Visible = False
            ElseIf TDate.Visible Then
                'set the new value to the DataGridView
                .Item(Col, Row).Value = Format(TDate.Value, "dd/MM/yyyy")
                'Hide The Text box
                TDate.Visible = False
            End If

            ' Cleared even when no editor was visible, so a stray mouse click cannot commit twice.
            bDoNotEdit = False
        End With
    End Sub
    ''' <summary>
    ''' A selects the editor: 1 is ACombo1, 2 is Text1, 3 is TDate. The chosen control is placed on
    ''' the cell's display rectangle offset by the grid's own position, then sized and coloured to
    ''' match. LastRow and LastCol are taken first so the later commit targets this cell.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next

        bDoNotEdit = True
        LastRow = DG.CurrentCell.RowIndex
        LastCol = DG.CurrentCell.ColumnIndex
        If A = 1 Then
            With DG.CurrentCell
                Dim R As Rectangle
                R = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                If LastCol = 1 Then
                    ' Type values may be up to 50 characters; the Alarm list entries need only 10.
                    ACombo1.MaxLength = 50
                Else
                    ACombo1.MaxLength = 10
                End If
                ACombo1.Size = DG.CurrentCell.Size
                ACombo1.Left = R.Left + DG.Left
                ACombo1.Top = R.Top + DG.Top
                ACombo1.BackColor = DG.CurrentCell.Style.BackColor
                ACombo1.ForeColor = DG.CurrentCell.Style.ForeColor
                ACombo1.Visible = True
                ACombo1.Focus()
            End With
        ElseIf A = 2 Then
            With DG.CurrentCell
                Dim R As Rectangle
                R = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                Text1.Size = DG.CurrentCell.Size
                Text1.Left = R.Left + DG.Left
                Text1.Top = R.Top + DG.Top
                Text1.BackColor = DG.CurrentCell.Style.BackColor
                Text1.ForeColor = DG.CurrentCell.Style.ForeColor
                Text1.Visible = True
                Text1.Focus()
            End With
        ElseIf A = 3 Then
            With DG.CurrentCell
                Dim R As Rectangle
                R = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                TDate.Size = DG.CurrentCell.Size
                TDate.Left = R.Left + DG.Left
                TDate.Top = R.Top + DG.Top
                TDate.BackColor = DG.CurrentCell.Style.BackColor
                TDate.ForeColor = DG.CurrentCell.Style.ForeColor
                TDate.Visible = True
                TDate.Focus()
            End With
        End If
    End Sub
    ''' <summary>
    ''' Called from DG_KeyPress with the typed character and from DG_KeyDown with Chr(113) for F2;
    ''' Enter (13) and Escape (27) open nothing. After F2 the editor holds the cell's current value
    ''' and End moves the caret past it. For a typed key the editor starts empty and the key is
    ''' replayed through SendKeys, so it becomes the first character.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next


        If Asc(KeyCode) <> 13 And Asc(KeyCode) <> 27 Then
            If Asc(KeyCode) = 113 And bF2 Then 'F2
                If Col = 1 Then
                    Read_Text(ACombo1, "Panel", "Type")
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 2 Then
                    Activation_Item(3)
                    ' An empty date cell opens the picker on today's date.
                    If DG.Item(Col, Row).Value = "" Then
                        TDate.Value = Now.Date
                    Else
                        TDate.Value = CellDate(DG.Item(Col, Row).Value)
                    End If
                ElseIf Col = 3 Then
                    Read_SAlert(ACombo1)
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                Else
                    Activation_Item(2)
                    Text1.Text = DG.Item(Col, Row).Value
                End If
                ' The date picker gets no End key, since it holds no text caret.
                If Col <> 2 Then
                    SendKeys.Send("{End}")
                End If
            ElseIf Col = 1 Then
                Read_Text(ACombo1, "Panel", "Type")
                Activation_Item(1)
                ACombo1.Text = ""
                ' The typed character is escaped by SendKeyText so characters like "+" arrive
                ' literally.
                SendKeys.Send(SendKeyText(KeyCode))

            ElseIf Col = 2 Then
                Activation_Item(3)
                If DG.Item(Col, Row).Value = "" Then
                    TDate.Value = Now.Date
                Else
                    TDate.Value = CellDate(DG.Item(Col, Row).Value)
                End If
            ElseIf Col = 3 Then
                Read_SAlert(ACombo1)
                Activation_Item(1)
                ACombo1.Text = ""
                SendKeys.Send(SendKeyText(KeyCode))
            Else
                Activation_Item(2)
                Text1.Text = ""
                SendKeys.Send(SendKeyText(KeyCode))
                SendKeys.Send("{End}")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs between Open_Net and Close_Net, with the inserts after Data_Delete. Rows with an empty
    ''' description, such as the blank padding rows, are skipped. A failed insert does not stop the
    ''' loop; only the last error text is shown, once, at the end.
    ''' </summary>
    Private Sub S_Save()
        On Error Resume Next
        With DG
            Me.Cursor = Cursors.WaitCursor

            Open_Net()

            'Clear Old database Data
            Data_Delete("Panel", "")
            Dim i As Integer
            Dim sErr As String = ""
            Ok = True
            For i = 0 To .RowCount - 1
                If .Item(0, i).Value <> "" Then
                    ' Writes a Date object into the cell; CellDate returns Date values directly,
                    ' so this needs no parsing.
                    If .Item(2, i).Value = "" Then .Item(2, i).Value = Now.Date
                    ' A row with no Alarm choice has its Qty Days saved as 0, e.g. a blank Alarm
                    ' with 7 days stores 0.
                    If .Item(3, i).Value = "" Then .Item(4, i).Value = "0"

                    ' Cleared per row so an earlier failure does not mark a later row as failed.
                    Err.Clear()
                    ' Values are in field order SDesc, Type, Alert (numeric via Val, unquoted),
                    ' SAlert, Date (text formatted by S_Date).
                    Data_Insert("Panel", "[SDesc], [Type], [Alert], [SAlert], [Date]", _
                                "'" & SqlText(.Item(0, i).Value) & "', '" & SqlText(.Item(1, i).Value) & "', " & _
                                Val(.Item(4, i).Value) & _
                                ", '" & SqlText(.Item(3, i).Value) & "', '" & _
                                Format(CellDate(.Item(2, i).Value), S_Date) & "'")
                    If Err.Number <> 0 Then
                        Ok = False
                        sErr = Err.Description
                        Err.Clear()
                    End If
                End If
            Next
            Close_Net()
            Me.Cursor = Cursors.Default
            If Not Ok Then MsgBox(sErr, MsgBoxStyle.Critical, STitle)
        End With
    End Sub
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        S_Save()
    End Sub
    ''' <summary>
    ''' Doubles single quotes so text ends inside its SQL literal, e.g. it's becomes it''s. For
    ''' MySQL, backslashes are also doubled because MySQL reads a backslash in a string literal as
    ''' an escape: a\b becomes a\\b.
    ''' </summary>
    Private Function SqlText(ByVal V As Object) As String
        Dim S As String = Replace(CStr(V), "'", "''")
        If DatabaseType = 2 Then S = Replace(S, "\", "\\")
        Return S
    End Function
    ''' <summary>
    ''' Date values pass through as they are. Text must match dd/MM/yyyy exactly, the format Ref and
    ''' PSetCellValue write, and any other text throws a FormatException.
    ''' </summary>
    Private Function CellDate(ByVal V As Object) As Date
        If TypeOf V Is Date Then Return CDate(V)
        Return Date.ParseExact(CStr(V), "dd/MM/yyyy", Globalization.CultureInfo.CurrentCulture)
    End Function
    ''' <summary>
    ''' Wraps characters that SendKeys treats as commands in braces, e.g. "+" becomes "{+}" instead
    ''' of Shift; other characters come back unchanged.
    ''' </summary>
    Private Function SendKeyText(ByVal C As Char) As String
        If "+^%~(){}[]".IndexOf(C) >= 0 Then Return "{" & C & "}"
        Return C
    End Function
    ''' <summary>
    ''' The save prompt appears only when saving is enabled and Users_Check(3) passes. Cancel keeps
    ''' the form open and No closes it. Yes closes only if S_Save left Ok True; Ok is set True first
    ''' so the No path closes.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        If CmdSave.Enabled And Users_Check(3) Then
            Dim Msg As Integer
            Msg = MsgBox(LMessage(17), MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, STitle)
            Ok = True
            If Msg = MsgBoxResult.Cancel Then
                Exit Sub
            ElseIf Msg = MsgBoxResult.Yes Then
                S_Save()
            End If
            If Ok Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub
    Private Sub FrmPanelE_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F10 and F12 act as shortcuts by focusing the button and sending Enter to press it.
        If e.KeyCode = Keys.F10 And CmdSave.Enabled Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub
    Private Sub FrmPanelE_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Ref()
    End Sub
    ''' <summary>
    ''' Enter commits and moves right; Escape drops the edit without writing; Up and Down commit and
    ''' then pass the arrow to the grid.
    ''' </summary>
    Private Sub Text1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                ' From column 3 the search finds visible column 4 and stops there. From column 4
                ' it reaches hidden column 5, which equals ColumnCount - 1, so the cursor goes to
                ' column 0 of the next row.
                If LastCol < 5 Then
                    i = DG.CurrentCell.ColumnIndex
                    While i < DG.ColumnCount - 1
                        i = i + 1
                        If DG.Columns(i).Visible = True Then
                            DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                            Exit While
                        End If
                    End While
                    If i = DG.ColumnCount - 1 Then
                        DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(0)
                    End If
                ElseIf DG.CurrentRow.Index + 1 <> DG.RowCount Then
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(0)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                Text1.Visible = False
                DG.Focus()
            Case Keys.Up
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                SendKeys.Send("{Up}")
            Case Keys.Down
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                SendKeys.Send("{Down}")
        End Select
    End Sub
    ''' <summary>
    ''' Same commit and move logic as Text1_KeyDown, but Up and Down are not intercepted here.
    ''' </summary>
    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                If LastCol < 5 Then
                    i = DG.CurrentCell.ColumnIndex
                    While i < DG.ColumnCount - 1
                        i = i + 1
                        If DG.Columns(i).Visible = True Then
                            DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                            Exit While
                        End If
                    End While
                    If i = DG.ColumnCount - 1 Then
                        DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(0)
                    End If
                ElseIf DG.CurrentRow.Index + 1 <> DG.RowCount Then
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(0)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                ACombo1.Visible = False
                DG.Focus()
        End Select
    End Sub
    Private Sub TDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDate.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                If LastCol < 5 Then
                    i = DG.CurrentCell.ColumnIndex
                    While i < DG.ColumnCount - 1
                        i = i + 1
                        If DG.Columns(i).Visible = True Then
                            DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                            Exit While
                        End If
                    End While
                    If i = DG.ColumnCount - 1 Then
                        DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(0)
                    End If
                ElseIf DG.CurrentRow.Index + 1 <> DG.RowCount Then
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(0)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                TDate.Visible = False
                DG.Focus()
        End Select
    End Sub
    ''' <summary>
    ''' F2 edits the current value, and F3 copies the cell above (not on the first row). F4 opens
    ''' the list or date editor for columns 1 to 3. F8 removes the row from the grid only; the table
    ''' changes on the next save. Enter moves to the next cell like the editors do.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If DG.RowCount > 0 Then
            If e.KeyCode = Keys.F2 Then
                bF2 = True
                pEditGrid(Chr(e.KeyCode), DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
                bF2 = False
            ElseIf e.KeyCode = Keys.F3 And DG.CurrentCell.RowIndex > 0 Then 'F3
                DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index).Value = DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index - 1).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 1 Then
                Read_Text(ACombo1, "Panel", "Type")
                Activation_Item(1)
                ACombo1.Text = DG.Item(1, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 2 Then
                Activation_Item(3)
                If DG.Item(2, DG.CurrentRow.Index).Value = "" Then
                    TDate.Value = Now.Date
                Else
                    TDate.Value = CellDate(DG.Item(2, DG.CurrentRow.Index).Value)
                End If
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 3 Then
                Read_SAlert(ACombo1)
                Activation_Item(1)
                ACombo1.Text = DG.Item(3, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F8 Then
                'RECORD DELETE
                DG.Rows.RemoveAt(DG.CurrentRow.Index)
            ElseIf e.KeyCode = Keys.Enter Then
                ' Stops the grid's own Enter handling so only the navigation below applies.
                e.SuppressKeyPress = True
                If DG.CurrentCell.ColumnIndex < 5 Then
                    i = DG.CurrentCell.ColumnIndex
                    While i < DG.ColumnCount - 1
                        i = i + 1
                        If DG.Columns(i).Visible = True Then
                            DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                            Exit While
                        End If
                    End While
                    If i = DG.ColumnCount - 1 Then
                        DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(0)
                    End If
                Else
                    If DG.CurrentRow.Index + 1 <> DG.RowCount Then
                        DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(0)
                    End If
                End If
                Application.DoEvents()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the same editors as F4; columns 0 and 4 have no double-click editor.
    ''' </summary>
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.CurrentCell.ColumnIndex = 1 Then
            Read_Text(ACombo1, "Panel", "Type")
            Activation_Item(1)
            ACombo1.Text = DG.Item(1, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 2 Then
            Activation_Item(3)
            If DG.Item(2, DG.CurrentRow.Index).Value = "" Then
                TDate.Value = Now.Date
            Else
                TDate.Value = CellDate(DG.Item(2, DG.CurrentRow.Index).Value)
            End If
        ElseIf DG.CurrentCell.ColumnIndex = 3 Then
            Read_SAlert(ACombo1)
            Activation_Item(1)
            ACombo1.Text = DG.Item(3, DG.CurrentRow.Index).Value
        End If
    End Sub
    Private Sub DG_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG.MouseClick
        ' Clicking the grid while an editor is open commits it to the recorded cell.
        If bDoNotEdit Then PSetCellValue(LastCol, LastRow)
    End Sub
    Private Sub DG_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles DG.KeyPress
        ' Every character typed on the grid opens the editor for the current column through
        ' pEditGrid.
        pEditGrid(e.KeyChar, DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
    End Sub
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Sets the grid-wide row colours, with plain and alternating rows in different colours.
        DG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub Text1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
        ' Blocks apostrophes in the text editor; SqlText also doubles any that reach the save.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
End Class
