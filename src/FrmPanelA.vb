' Edits a list of panel entries in a grid whose rows hold a description, a type, a date, an alert
' direction and a day count. Ref reads the Panel table through the adapter that matches
' DatabaseType into the shared DataSet, copies it into DG and pads it with blank rows; S_Save
' calls Data_Delete on Panel and then passes each row with a description to Data_Insert. Editing
' overlays one of Text1, ACombo1 or TDate on the current cell: pEditGrid, the F4 keys or a
' double-click pick the control by column, Activation_Item places it and records LastRow/LastCol,
' and PSetCellValue writes its value back and hides it. bDoNotEdit stays True while an overlay is
' open, so a grid click can commit the pending value.
Option Explicit On
Imports MySql.Data.MySqlClient

Public Class FrmPanelA
    ''' <summary>
    ''' Set to False by S_Save when any insert raises an error; CmdExit_Click reads it to decide
    ''' whether the form may close.
    ''' </summary>
    Dim Ok As Boolean
    ''' <summary>
    ''' Shared by every Ref call; the Panel table is filled here and cleared again once copied into
    ''' the grid.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' One adapter per back end: this one for DatabaseType 0, AAdapt for 1 and MAdapt for 2.
    ''' </summary>
    Dim Adapt As New SqlClient.SqlDataAdapter
    ''' <summary>
    ''' True from Activation_Item until PSetCellValue or Escape closes the overlay; DG_MouseClick
    ''' commits only while it is True.
    ''' </summary>
    Dim bDoNotEdit As Boolean = False
    ''' <summary>
    ''' True only during the pEditGrid call made from DG_KeyDown on F2, because Keys.F2 is 113, the
    ''' same code as a typed "q", and the flag is what tells the two apart.
    ''' </summary>
    Dim bF2Key As Boolean = False
    Dim AAdapt As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter
    Dim MAdapt As New MySqlDataAdapter
    ''' <summary>
    ''' Cell position captured when an overlay opens, so the value is written back there even if the
    ''' grid's current cell moves before commit.
    ''' </summary>
    Dim LastCol As Integer
    Dim LastRow As Integer
    ''' <summary>
    ''' Form-level index shared by the Enter handlers that look for the next visible column.
    ''' </summary>
    Dim i As Integer

    ''' <summary>
    ''' Only these two entries are accepted in column 3; PSetCellValue blanks anything else typed
    ''' there.
    ''' </summary>
    Sub Read_SAlert(ByRef ACombo1 As ComboBox)
        ACombo1.Items.Clear()
        ACombo1.Items.Add("قبل")
        ACombo1.Items.Add("بعد")
    End Sub

    ''' <summary>
    ''' Hides column 5, fixes widths of columns 1 to 3 and lets column 0 take the remaining width.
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
    ''' Rebuilds the grid from the database: sets headers, empties rows, fills the DataSet for the
    ''' current back end, copies each record into a row, adds blank rows and clears the DataSet.
    ''' </summary>
    Private Sub Ref()
        On Error Resume Next
        Dim i As Integer
        Dim j As Integer
        'REFRESH
        With DG
            .ColumnCount = 6
            .Columns(0).HeaderText = "الشرح"
            .Columns(1).HeaderText = "النوع"
            .Columns(2).HeaderText = "التاريخ"
            .Columns(3).HeaderText = "التنبيه"
            .Columns(4).HeaderText = "عدد الأيام"
            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(4).SortMode = DataGridViewColumnSortMode.NotSortable
            ' Removes row 0 RowCount times; the bound is taken once at loop start, so every
            ' existing row goes even though indexes shift.
            For i = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next i
            ' Cleared so the check after Fill sees only a Fill error; when loading fails the save
            ' button is disabled and the grid cannot be written back.
            Err.Clear()
            If DatabaseType = 0 Then
                Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Panel] Order By [Number]", GSQLConnection)
                Call Adapt.Fill(DS, "Panel")
                If Err.Number <> 0 Then CmdSave.Enabled = False
                Call DG_Size()
            ElseIf DatabaseType = 1 Then
                AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Panel] Order By [Number]", AccessConnection)
                AAdapt.Fill(DS, "Panel")
                If Err.Number <> 0 Then CmdSave.Enabled = False
                Call DG_Size()
            ElseIf DatabaseType = 2 Then
                MAdapt = New MySqlDataAdapter("SELECT * FROM Panel Order By Number", MySQLConnection)
                MAdapt.Fill(DS, "Panel")
                If Err.Number <> 0 Then CmdSave.Enabled = False
                Call DG_Size()
            End If

            'Filling Panel
            For j = 0 To DS.Tables("Panel").Rows.Count - 1
                .RowCount = .RowCount + 1
                .Item(0, j).Value = DS.Tables("Panel").Rows(j).Item("SDesc").ToString
                .Item(1, j).Value = DS.Tables("Panel").Rows(j).Item("Type").ToString
                ' The stored date is shown as yyyy/MM/dd, the same pattern PSetCellValue writes
                ' for dates picked in TDate.
                .Item(2, j).Value = Format(CDate(DS.Tables("Panel").Rows(j).Item("Date").ToString), "yyyy/MM/dd")
                .Item(3, j).Value = DS.Tables("Panel").Rows(j).Item("SAlert").ToString
                .Item(4, j).Value = DS.Tables("Panel").Rows(j).Item("Alert").ToString
                Application.DoEvents()
            Next j

            ' Thirty empty rows give room for new entries; S_Save skips them because their
            ' description is empty.
            .RowCount = .RowCount + 30

            ' Empties the table so the next Ref does not append the same records again.
            DS.Clear()

        End With
    End Sub

    ''' <summary>
    ''' Commits whichever overlay is visible into cell (Col, Row), hides it and ends edit mode; only
    ''' the first visible control in the order Text1, ACombo1, TDate is handled.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        'This Procedure Bind The Selected Value To The DataGridView
        'AS A Value Of The Cell
        With DG

            'Text1
            If Text1.Visible = True Then
                If Col = 0 Then
                    .Item(Col, Row).Value = Text1.Text
                Else
                    ' Non-description columns keep only the numeric value, so "12abc" stores 12
                    ' and "abc" stores 0.
                    .Item(Col, Row).Value = Val(Text1.Text)
                End If
                Text1.Visible = False

            'ACombo1
            ElseIf ACombo1.Visible = True Then
                If Col = 1 Then
                    .Item(Col, Row).Value = ACombo1.Text
                Else
                    ' For column 3 only the two Read_SAlert entries survive; any other text
                    ' becomes an empty string.
                    If (ACombo1.Text = "قبل") Or (ACombo1.Text = "بعد") Then
                        .Item(Col, Row).Value = ACombo1.Text
                    Else
                        .Item(Col, Row).Value = ""
                    End If
                End If
                ACombo1.Visible = False

            'TDate
            ElseIf TDate.Visible = True Then
                .Item(Col, Row).Value = Format(TDate.Value, "yyyy/MM/dd")
                TDate.Visible = False
            End If
            bDoNotEdit = False
        End With
    End Sub

    ''' <summary>
    ''' Positions and shows one overlay over the current cell, after recording LastRow/LastCol and
    ''' entering edit mode.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        'A=1 Activate Acombo1
        'A=2 Activate Text1
        'A=3 Activate TDate
        On Error Resume Next
        bDoNotEdit = True
        LastRow = DG.CurrentCell.RowIndex
        LastCol = DG.CurrentCell.ColumnIndex
        If A = 1 Then
            Dim Area As DataGridViewCell = DG.CurrentCell
            Dim r As Rectangle = DG.GetCellDisplayRectangle(Area.ColumnIndex, Area.RowIndex, True)
            ' The type column allows 50 characters in the combo, the alert column 10.
            If LastCol = 1 Then
                ACombo1.MaxLength = 50
            Else
                ACombo1.MaxLength = 10
            End If
            ACombo1.Size = DG.CurrentCell.Size
            ' The left edge mirrors the cell across the grid width: with DG.Width 600, r.Left 100
            ' and r.Width 150 the control sits 350 pixels right of DG.Left.
            ACombo1.Left = DG.Width - r.Width - r.Left + DG.Left
            ACombo1.Top = r.Top + DG.Top
            ACombo1.BackColor = DG.CurrentCell.Style.BackColor
            ACombo1.ForeColor = DG.CurrentCell.Style.ForeColor
            ACombo1.Visible = True
            ACombo1.Focus()
        ElseIf A = 2 Then
            Dim Area As DataGridViewCell = DG.CurrentCell
            Dim r As Rectangle = DG.GetCellDisplayRectangle(Area.ColumnIndex, Area.RowIndex, True)
            Text1.Size = DG.CurrentCell.Size
            Text1.Left = DG.Width - r.Width - r.Left + DG.Left
            Text1.Top = r.Top + DG.Top
            Text1.BackColor = DG.CurrentCell.Style.BackColor
            Text1.ForeColor = DG.CurrentCell.Style.ForeColor
            Text1.Visible = True
            Text1.Focus()
        ElseIf A = 3 Then
            Dim Area As DataGridViewCell = DG.CurrentCell
            Dim r As Rectangle = DG.GetCellDisplayRectangle(Area.ColumnIndex, Area.RowIndex, True)
            TDate.Size = DG.CurrentCell.Size
            TDate.Left = DG.Width - r.Width - r.Left + DG.Left
            TDate.Top = r.Top + DG.Top
            TDate.BackColor = DG.CurrentCell.Style.BackColor
            TDate.ForeColor = DG.CurrentCell.Style.ForeColor
            TDate.Visible = True
            TDate.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Opens the overlay for the current column on F2 or a typed character: column 1 loads types
    ''' with Read_Text, column 2 uses the date picker, column 3 the alert list, and every other
    ''' column Text1.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        'checks if the pressed key is a plain text
        On Error Resume Next
        ' Enter (13) and Escape (27) never open an editor here; those keys are handled by the
        ' key-down handlers.
        If Asc(KeyCode) <> Keys.Enter And Asc(KeyCode) <> Keys.Escape Then
            If Asc(KeyCode) = Keys.F2 And bF2Key Then
                If Col = 1 Then
                    Call Read_Text(ACombo1, "Panel", "Type")
                    Call Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 2 Then
                    Call Activation_Item(3)
                    If DG.Item(Col, Row).Value = "" Then
                        TDate.Value = Now.Date
                    Else
                        TDate.Value = CDate(DG.Item(Col, Row).Value)
                    End If
                ElseIf Col = 3 Then
                    Call Read_SAlert(ACombo1)
                    Call Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                Else
                    Call Activation_Item(2)
                    Text1.Text = DG.Item(Col, Row).Value
                End If

                ' On F2 the existing text is kept and {End} moves the caret after it; the date
                ' picker needs no caret move.
                If Col <> 2 Then
                    SendKeys.Send("{End}")
                End If
            Else
                'check if the column is one with options 
                If Col = 1 Then
                    Call Read_Text(ACombo1, "Panel", "Type")
                    Call Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeysText(KeyCode))
                ElseIf Col = 2 Then
                    Call Activation_Item(3)
                    If DG.Item(Col, Row).Value = "" Then
                        TDate.Value = Now.Date
                    Else
                        TDate.Value = CDate(DG.Item(Col, Row).Value)
                    End If
                ElseIf Col = 3 Then
                    Call Read_SAlert(ACombo1)
                    Call Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeysText(KeyCode))
                Else
                    Call Activation_Item(2)
                    Text1.Text = ""
                    SendKeys.Send(SendKeysText(KeyCode))
                    SendKeys.Send("{End}")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Braces characters that SendKeys treats as commands, so "+" becomes "{+}" and is typed
    ''' instead of acting as Shift.
    ''' </summary>
    Private Function SendKeysText(ByVal C As Char) As String
        If "+^%~(){}[]".IndexOf(C) >= 0 Then Return "{" & C & "}"
        Return C
    End Function

    ''' <summary>
    ''' Rewrites the table from the grid: Data_Delete is called on Panel first, then every row with
    ''' a description is inserted, and only the last error text is reported after the loop.
    ''' </summary>
    Private Sub S_Save()
        'Save
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        Call Open_Net()
        Call Data_Delete("Panel", "")
        Dim I As Integer
        Dim sErr As String = ""
        Ok = True
        With DG
            For I = 0 To .RowCount - 1
                ' Rows with an empty description, including the blank padding rows, are not
                ' written.
                If .Item(0, I).Value <> "" Then
                    ' A missing date defaults to today, and a missing alert direction forces the
                    ' day count to "0".
                    If .Item(2, I).Value = "" Then .Item(2, I).Value = Now.Date
                    If .Item(3, I).Value = "" Then .Item(4, I).Value = "0"
                    ' Cleared before each insert so an error is charged to this row; later
                    ' failures overwrite sErr, and Ok stays False once any row fails.
                    Err.Clear()
                    ' Values are joined into literal SQL text: strings pass through SqlText, the
                    ' day count through Val (non-numeric gives 0) and the date through Format with
                    ' S_Date.
                    Call Data_Insert("Panel", "[SDesc], [Type], [Alert], [SAlert], [Date]", _
               "'" & SqlText(.Item(0, I).Value) & "', '" & SqlText(.Item(1, I).Value) & "', " & Val(.Item(4, I).Value) & _
                ", '" & SqlText(.Item(3, I).Value) & "', '" & Format(CDate(.Item(2, I).Value), S_Date) & "'")
                    If Err.Number <> 0 Then
                        Ok = False
                        sErr = Err.Description
                        Err.Clear()
                    End If
                End If
            Next I
        End With
        Call Close_Net()
        Me.Cursor = Cursors.Default
        If Not Ok Then MsgBox(sErr, MsgBoxStyle.Critical, STitle)
    End Sub

    ''' <summary>
    ''' Doubles single quotes for all back ends, so "it's" becomes "it''s"; for MySQL backslashes
    ''' are doubled too, since MySQL reads them as escapes inside string literals.
    ''' </summary>
    Private Function SqlText(ByVal V As Object) As String
        Dim S As String = Replace(CStr(V), "'", "''")
        If DatabaseType = 2 Then S = Replace(S, "\", "\\")
        Return S
    End Function

    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        Call S_Save()
    End Sub

    ''' <summary>
    ''' Asks whether to save only when saving is possible and Users_Check(3) is True; Cancel keeps
    ''' the form, No closes it, Yes saves and closes only if no insert failed.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim X As Integer
        'Close The Window
        If CmdSave.Enabled = True And Users_Check(3) = True Then
            X = MsgBox(LMessage(17), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)

            ' Reset before the optional save so that answering No still closes the form.
            Ok = True
            If X = vbCancel Then
                Exit Sub
            ElseIf X = vbYes Then
                Call S_Save()
            End If
            If Ok = True Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' F10 and F12 focus the button and send Enter, so the button's Click handler does the work;
    ''' F10 is ignored while saving is disabled.
    ''' </summary>
    Private Sub FrmPanelA_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        'Handle Keyboard Shortcut
        'F10......................To Save
        'F12......................To Exit
        If e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub

    Private Sub FrmPanelA_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Ref()
    End Sub

    ''' <summary>
    ''' Enter commits and moves to the next visible column; from column 4 the scan meets hidden
    ''' column 5, ends with i equal to 5, the last index, and jumps to column 0 of the next row.
    ''' </summary>
    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
           Case Keys.Enter
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                If LastCol < 5 Then
                    'If Col is Less Than 5 Get the Next Not Disabled Column
                    i = DG.CurrentCell.ColumnIndex
                    ' From column 0, i becomes 1, which is visible, so the current cell moves to
                    ' column 1 of the same row.
                    Do While i < DG.ColumnCount - 1
                        i = i + 1
                        If DG.Columns(i).Visible = True Then
                            DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                            Exit Do
                        End If
                    Loop
                    If i = DG.ColumnCount - 1 Then
                        DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(0)
                    End If
                Else
                    If DG.CurrentRow.Index + 1 = DG.RowCount Then Exit Sub
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(0)
                End If
            ' Escape hides the box without writing its text, leaving the cell unchanged.
            Case Keys.Escape
                bDoNotEdit = False
                Text1.Visible = False
                DG.Focus()
            ' Up and Down commit first and then replay the arrow on the grid, so the cell above or
            ' below becomes current.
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
    ''' Same Enter and Escape handling as Text1; arrow keys are left to the combo itself.
    ''' </summary>
    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                If LastCol < 5 Then
                    'If Col is Less Than 5 Get the Next Not Disabled Column
                    i = DG.CurrentCell.ColumnIndex
                    Do While i < DG.ColumnCount - 1
                        i = i + 1
                        If DG.Columns(i).Visible = True Then
                            DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                            Exit Do
                        End If
                    Loop
                    If i = DG.ColumnCount - 1 Then
                        DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(0)
                    End If
                Else
                    If DG.CurrentRow.Index + 1 = DG.RowCount Then Exit Sub
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(0)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                ACombo1.Visible = False
                DG.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Same Enter and Escape handling as Text1; arrow keys stay with the date picker.
    ''' </summary>
    Private Sub TDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDate.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                If LastCol < 5 Then
                    'If Col is Less Than 5 Get the Next Not Disabled Column
                    i = DG.CurrentCell.ColumnIndex
                    Do While i < DG.ColumnCount - 1
                        i = i + 1
                        If DG.Columns(i).Visible = True Then
                            DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                            Exit Do
                        End If
                    Loop
                    If i = DG.ColumnCount - 1 Then
                        DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(0)
                    End If
                Else
                    If DG.CurrentRow.Index + 1 = DG.RowCount Then Exit Sub
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(0)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                TDate.Visible = False
                DG.Focus()
        End Select
    End Sub

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        'Handle Grid Shortcut Keys
        'F2.....................Activate The Input Box
        'F3.....................Duplicate Last Value Of The Cell
        'F4.....................Activate The Row Options
        'F8.....................Delete Row
        On Error Resume Next
        ' Every shortcut needs at least one row, since each one reads the current cell.
        If DG.RowCount > 0 Then
            If e.KeyCode = Keys.F2 Then
                bF2Key = True
                ' Chr(e.KeyCode) turns F2 into character 113, which pEditGrid accepts as F2 only
                ' while bF2Key is set.
                Call pEditGrid(Chr(e.KeyCode), DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
                bF2Key = False
            ElseIf e.KeyCode = Keys.F3 And DG.CurrentCell.RowIndex > 0 Then
                DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index).Value = DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index - 1).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 1 Then
                Call Read_Text(ACombo1, "Panel", "Type")
                Call Activation_Item(1)
                ACombo1.Text = DG.Item(1, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 2 Then
                Call Activation_Item(3)
                If DG.Item(2, DG.CurrentRow.Index).Value = "" Then
                    TDate.Value = Now.Date
                Else
                    TDate.Value = CDate(DG.Item(2, DG.CurrentRow.Index).Value)
                End If
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 3 Then
                Call Read_SAlert(ACombo1)
                Call Activation_Item(1)
                ACombo1.Text = DG.Item(3, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F8 Then
                ' The removed row is simply absent from the next S_Save, which rewrites the table
                ' from the grid.
                DG.Rows.RemoveAt(DG.CurrentRow.Index)
            ElseIf e.KeyCode = Keys.Enter Then
                ' Suppressing the key stops the grid's own move down and its KeyPress, so only the
                ' column-wise move below applies.
                e.SuppressKeyPress = True
                If DG.CurrentCell.ColumnIndex < 5 Then
                    'If Col is Less Than 5 Get the Next Not Disabled Column
                    i = DG.CurrentCell.ColumnIndex
                    Do While i < DG.ColumnCount - 1
                        i = i + 1
                        If DG.Columns(i).Visible = True Then
                            DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                            Exit Do
                        End If
                    Loop
                    If i = DG.ColumnCount - 1 Then
                        DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(0)
                    End If
                Else
                    ' On the last row Enter at the last column leaves the current cell where it
                    ' is.
                    If DG.CurrentRow.Index + 1 <> DG.RowCount Then
                        DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(0)
                    End If
                End If
                Application.DoEvents()
            End If
        End If
    End Sub

    ''' <summary>
    ''' A double-click opens the picker for columns 1 to 3 only; columns 0 and 4 are edited by
    ''' typing or F2.
    ''' </summary>
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.CurrentCell.ColumnIndex = 1 Then
            Call Read_Text(ACombo1, "Panel", "Type")
            Call Activation_Item(1)
            ACombo1.Text = DG.Item(1, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 2 Then
            Call Activation_Item(3)
            If DG.Item(2, DG.CurrentRow.Index).Value = "" Then
                TDate.Value = Now.Date
            Else
                TDate.Value = CDate(DG.Item(2, DG.CurrentRow.Index).Value)
            End If
        ElseIf DG.CurrentCell.ColumnIndex = 3 Then
            Call Read_SAlert(ACombo1)
            Call Activation_Item(1)
            ACombo1.Text = DG.Item(3, DG.CurrentRow.Index).Value
        End If
    End Sub

    ''' <summary>
    ''' Clicking the grid while an overlay is open commits its value to the cell recorded at
    ''' LastCol/LastRow.
    ''' </summary>
    Private Sub DG_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG.MouseClick
        If bDoNotEdit = True Then
            Call PSetCellValue(LastCol, LastRow)
        End If
    End Sub

    ''' <summary>
    ''' Each typed character starts an edit of the current cell through pEditGrid.
    ''' </summary>
    Private Sub DG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG.KeyPress
        Call pEditGrid(e.KeyChar, DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
    End Sub

    ''' <summary>
    ''' Rows alternate cyan and white; the styles are set again whenever any cell is formatted.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Apostrophes cannot be typed into the text box.
    ''' </summary>
    Private Sub Text1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

End Class
