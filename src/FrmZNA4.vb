' Edits one record of the Phones table. Fill_Card loads the row whose Number equals NumRec into
' the text boxes, and S_Save writes them back, creating an empty row first when NumRec is 0.
' Before writing, Is_Older looks for a row with the same first name, last name, father and code,
' and S_Save refuses the save if that row belongs to another record. The Ok field carries the
' outcome of a save to CmdNew_Click and CmdExit_Click, which clear the card or close the form only
' while it stays True. SQL text is built by concatenation for three database types, with SqlText
' escaping each value.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Public Class FrmZNA4
    ''' <summary>
    ''' Reused by every Fill_Card call; its rows are cleared once they have been copied to the
    ''' controls.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Number of the record on the card, where 0 means a new card with no row yet. The first save
    ''' replaces it with the number Add_Rec_Empty returns, so later saves update that same row.
    ''' </summary>
    Dim NumRec As Long = 0
    ''' <summary>
    ''' Result flag shared by Is_Older, S_Save and the New and Exit handlers. Callers set it True
    ''' before an optional save, and S_Save sets it False on an empty name, a duplicate or an error.
    ''' </summary>
    Dim Ok As Boolean = False
    ''' <summary>
    ''' Every control is cleared first, so a Number with no row, such as 0 for a new card, leaves a
    ''' blank card instead of the previous record's values.
    ''' </summary>
    Private Sub Fill_Card()
        ' A failing statement is skipped and the next one runs. For example, a LastDate that CDate
        ' cannot convert leaves the window title unchanged, but the fields are still filled.
        On Error Resume Next
        FirstName.Text = ""
        LastName.Text = ""
        Father.Text = ""
        Palce.Text = ""
        Birthday.Text = ""
        Nationality.Text = ""
        SCode.Text = ""
        DateBegin.Text = ""
        DateEnd.Text = ""
        Job.Text = ""
        Mark.Text = ""
        Mother.Text = ""
        ByName.Text = ""
        Phone1.Text = ""
        Phone2.Text = ""
        Phone3.Text = ""
        Fax.Text = ""
        EMail.Text = ""
        Web.Text = ""
        Addr1.Text = ""
        Addr2.Text = ""
        Addr3.Text = ""
        Addr4.Text = ""
        Addr5.Text = ""
        Addr6.Text = ""
        Note.Text = ""
        UserName.Checked = False
        Read_To_DataSet("SELECT * FROM Phones Where [Number] = " & NumRec, "Phones", DS)
        With DS.Tables("Phones")
            If .Rows.Count > 0 Then
                SCode.Text = .Rows(0)("Code").ToString
                FirstName.Text = .Rows(0)("FirstName").ToString
                LastName.Text = .Rows(0)("LastName").ToString
                Father.Text = .Rows(0)("Father").ToString
                Mother.Text = .Rows(0)("Mother").ToString
                Palce.Text = .Rows(0)("Palce").ToString
                Birthday.Text = .Rows(0)("Birthday").ToString
                DateBegin.Text = .Rows(0)("DateBegin").ToString
                DateEnd.Text = .Rows(0)("DateEnd").ToString
                Nationality.Text = .Rows(0)("Nationality").ToString
                Phone1.Text = .Rows(0)("Phone1").ToString
                Phone2.Text = .Rows(0)("Phone2").ToString
                Phone3.Text = .Rows(0)("Phone3").ToString
                Fax.Text = .Rows(0)("Fax").ToString
                EMail.Text = .Rows(0)("EMail").ToString
                Web.Text = .Rows(0)("Web").ToString
                Addr1.Text = .Rows(0)("Addr1").ToString
                Addr2.Text = .Rows(0)("Addr2").ToString
                Addr3.Text = .Rows(0)("Addr3").ToString
                Addr4.Text = .Rows(0)("Addr4").ToString
                Addr5.Text = .Rows(0)("Addr5").ToString
                Addr6.Text = .Rows(0)("Addr6").ToString
                Job.Text = .Rows(0)("Job").ToString
                Mark.Text = .Rows(0)("Mark").ToString
                ByName.Text = .Rows(0)("ByName").ToString
                Note.Text = .Rows(0)("Note").ToString
                ' Any non-empty stored UserName value shows as checked; S_Save writes the box back
                ' through Change_To_Char.
                If .Rows(0)("UserName").ToString = "" Then UserName.Checked = False Else UserName.Checked = True
                ' The title shows the date of the last save, which S_Save stores in S_Date format
                ' and which is shown here in R_Date format.
                Me.Text = "بطاقة دليل هاتف / " & Format(CDate(.Rows(0)("LastDate").ToString), R_Date)
            End If
        End With
        ' Emptying the shared DataSet after copying keeps this card's row from remaining in it
        ' when the next record is read.
        DS.Clear()
        Majed()
    End Sub
    Private Sub Majed()
        ' Save is enabled only while New_Edit(22) is True. CmdNew_Click sets it before clearing
        ' the card, and this runs again after each successful save.
        CmdSave.Enabled = New_Edit(22)
    End Sub

    ''' <summary>
    ''' Doubles single quotes, so O'Neil becomes O''Neil inside a quoted literal. For DatabaseType
    ''' 2, the MySQL branch, backslashes are doubled too, because MySQL treats them as escapes in
    ''' string literals.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        Dim S As String = Value.Replace("'", "''")
        If DatabaseType = 2 Then S = S.Replace("\", "\\")
        Return S
    End Function

    ''' <summary>
    ''' Sets Ok from a lookup on FirstName, LastName, Father and Code. No match, or a first match
    ''' whose Number equals NumRec, allows the save; only the first row read is compared. For a new
    ''' card (NumRec 0), any existing row with those four values blocks the save. A DatabaseType
    ''' other than 0, 1 or 2 leaves Ok unchanged.
    ''' </summary>
    Private Sub Is_Older()
        ' A failing query goes up to S_Save, which reports it and keeps the card unsaved.
        On Error GoTo 0
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "Select [Number] From [Phones] Where [FirstName] = '" & SqlText(FirstName.Text) & "' And [LastName] = '" & SqlText(LastName.Text) & "' And [Father] = '" & SqlText(Father.Text) & "' And [Code] = '" & SqlText(SCode.Text) & "'"
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If Not GDR.HasRows Then
                Ok = True
            Else
                If GDR("Number") = NumRec Then
                    Ok = True
                ElseIf GDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "Select [Number] From [Phones] Where [FirstName] = '" & SqlText(FirstName.Text) & "' And [LastName] = '" & SqlText(LastName.Text) & "' And [Father] = '" & SqlText(Father.Text) & "' And [Code] = '" & SqlText(SCode.Text) & "'"
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If Not AccessDR.HasRows Then
                Ok = True
            Else
                If AccessDR("Number") = NumRec Then
                    Ok = True
                ElseIf AccessDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            ' Column and table names are unbracketed in this branch only.
            MySQLCmd.CommandText = "Select Number From Phones Where FirstName = '" & SqlText(FirstName.Text) & "' And LastName = '" & SqlText(LastName.Text) & "' And Father = '" & SqlText(Father.Text) & "' And Code = '" & SqlText(SCode.Text) & "'"
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If Not MyDR.HasRows Then
                Ok = True
            Else
                If MyDR("Number") = NumRec Then
                    Ok = True
                ElseIf MyDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            MyDR.Close()
        End If
    End Sub
    ''' <summary>
    ''' Ok ends True only when the duplicate check passed and the update ran without error.
    ''' </summary>
    Private Sub S_Save()
        On Error GoTo SaveFailed
        ' A blank or whitespace-only first name stops the save before any connection is opened.
        If FirstName.Text.Trim = "" Then
            MsgBox("أدخل الإسم أولاً", MsgBoxStyle.Exclamation, STitle)
            FirstName.Focus()
            Ok = False
            Exit Sub
        End If
        ' Open_Net is called before the duplicate query runs on the shared command objects, and
        ' every later path calls Close_Net.
        Open_Net()
        Is_Older()
        If Ok Then
            ' A new card first gets an empty row. Its returned number becomes NumRec, so the
            ' update below and any later save target that row.
            If NumRec = 0 Then NumRec = Add_Rec_Empty(8, "Phones")
            ' Every column, including the dates and the UserName flag, is written as a quoted
            ' string, and LastDate becomes today's date in S_Date format.
            Data_UpDate("Phones", "[Code] = '" & SqlText(SCode.Text) & "'" & _
                                ", [FirstName] = '" & SqlText(FirstName.Text) & "'" & _
                                ", [LastName] = '" & SqlText(LastName.Text) & "'" & _
                                ", [Father] = '" & SqlText(Father.Text) & "'" & _
                                ", [Mother] = '" & SqlText(Mother.Text) & "'" & _
                                ", [Palce] = '" & SqlText(Palce.Text) & "'" & _
                                ", [Birthday] = '" & SqlText(Birthday.Text) & "'" & _
                                ", [DateBegin] = '" & SqlText(DateBegin.Text) & "'" & _
                                ", [DateEnd] = '" & SqlText(DateEnd.Text) & "'" & _
                                ", [Nationality] = '" & SqlText(Nationality.Text) & "'" & _
                                ", [Phone1] = '" & SqlText(Phone1.Text) & "'" & _
                                ", [Phone2] = '" & SqlText(Phone2.Text) & "'" & _
                                ", [Phone3] = '" & SqlText(Phone3.Text) & "'" & _
                                ", [Fax] = '" & SqlText(Fax.Text) & "'" & _
                                ", [EMail] = '" & SqlText(EMail.Text) & "'" & _
                                ", [Web] = '" & SqlText(Web.Text) & "'" & _
                                ", [Addr1] = '" & SqlText(Addr1.Text) & "'" & _
                                ", [Addr2] = '" & SqlText(Addr2.Text) & "'" & _
                                ", [Addr3] = '" & SqlText(Addr3.Text) & "'" & _
                                ", [Addr4] = '" & SqlText(Addr4.Text) & "'" & _
                                ", [Addr5] = '" & SqlText(Addr5.Text) & "'" & _
                                ", [Addr6] = '" & SqlText(Addr6.Text) & "'" & _
                                ", [Job] = '" & SqlText(Job.Text) & "'" & _
                                ", [Mark] = '" & SqlText(Mark.Text) & "'" & _
                                ", [ByName] = '" & SqlText(ByName.Text) & "'" & _
                                ", [Note] = '" & SqlText(Note.Text) & "'" & _
                                ", [UserName] = '" & Change_To_Char(UserName.Checked) & "'" & _
                                ", [LastDate] = '" & Format(Now.Date, S_Date) & "'", _
                                 " Where [Number] = " & NumRec)
            Is_Save(22) = True
            Close_Net()
            FirstName.Focus()
            Majed()
        Else
            Close_Net()
            MsgBox("الإسم المدخل موجود مسبقاً", MsgBoxStyle.Exclamation, STitle)
            FirstName.Focus()
            Ok = False
        End If
        Exit Sub
' A runtime error after the name check lands here. Ok is cleared so callers keep the card, and
' Resume jumps to cleanup, which also clears the error so that On Error Resume Next applies while
' Close_Net runs.
SaveFailed:
        Ok = False
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle)
        Resume CloseAfterFail
CloseAfterFail:
        On Error Resume Next
        Close_Net()
    End Sub

    ''' <summary>
    ''' When Save is enabled and Users_Check(0) is True, the user chooses Yes to save, No to discard
    ''' or Cancel to stay. A failed save leaves Ok False, so the current card is kept.
    ''' </summary>
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        Ok = True
        If CmdSave.Enabled And Users_Check(0) Then
            ' T_NumRec, which also carries the record number into FrmZNA4_Load, is reused here to
            ' hold the message box answer.
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
            ' Cancel returns before the wait cursor is set, so there is nothing to restore on that
            ' path.
            If T_NumRec = MsgBoxResult.Cancel Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = MsgBoxResult.Yes Then S_Save()
        End If
        If Ok Then
            ' Set before Fill_Card, so the Majed call at its end enables Save for the new card.
            New_Edit(22) = True
            ' Zero makes Fill_Card show a blank card and makes the next S_Save create a new row.
            NumRec = 0
            Fill_Card()
            FirstName.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        Me.Cursor = Cursors.WaitCursor
        S_Save()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        ' The form closes at once when Save is disabled or Users_Check(3) is False. Otherwise
        ' Cancel keeps it open, No closes without saving, and Yes closes only if S_Save leaves Ok
        ' True.
        If CmdSave.Enabled And Users_Check(3) Then
            T_NumRec = MsgBox(LMessage(17), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
            If T_NumRec = MsgBoxResult.Cancel Then Exit Sub
            Ok = True
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = MsgBoxResult.Yes Then S_Save()
            Me.Cursor = Cursors.Default
            If Ok Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub

    Private Sub FrmZNA4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Each shortcut focuses a button and sends Enter, so the button's own Click handler runs:
        ' Escape for Exit, F9 for New and F10 for Save. F9 and F10 act only while their button is
        ' enabled.
        If e.KeyCode = Keys.Escape Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F10 And CmdSave.Enabled Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub

    Private Sub FrmZNA4_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Read_Text(Job, "Phones", "Job")
        Read_Text(Mark, "Phones", "Mark")
        Read_Text(Addr1, "Phones", "Addr1")
        Read_Text(Addr2, "Phones", "Addr2")
        Read_Text(Addr3, "Phones", "Addr3")
        Read_Text(Addr4, "Phones", "Addr4")
        Read_Text(Nationality, "Phones", "Nationality")
        ' The caller supplies the record number through T_NumRec before the form loads; 0 opens a
        ' blank card for a new record.
        NumRec = T_NumRec
        Fill_Card()
    End Sub

    ''' <summary>
    ''' Enter moves to the next control by sending Tab. Note is not among the handled controls, so
    ''' Enter keeps its usual behaviour there.
    ''' </summary>
    Private Sub FirstName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Nationality.KeyDown, SCode.KeyDown, DateEnd.KeyDown, DateBegin.KeyDown, Fax.KeyDown, LastName.KeyDown, Father.KeyDown, Mother.KeyDown, Phone1.KeyDown, Phone2.KeyDown, Phone3.KeyDown, EMail.KeyDown, Web.KeyDown, Addr1.KeyDown, Addr2.KeyDown, Addr3.KeyDown, Addr4.KeyDown, Addr5.KeyDown, Addr6.KeyDown, Palce.KeyDown, Birthday.KeyDown, ByName.KeyDown, Job.KeyDown, Mark.KeyDown, FirstName.KeyDown
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub

    Private Sub SCode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress
        ' And binds tighter than Or, so the test is backspace (8), hyphen (45) or a digit. For
        ' example, '7' and '-' pass while 'a' or a space is swallowed.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) >= Asc("0") And Asc(e.KeyChar) <= Asc("9") Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub FirstName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Nationality.KeyPress, ByName.KeyPress, FirstName.KeyPress, Job.KeyPress, Mark.KeyPress, LastName.KeyPress, Father.KeyPress, Mother.KeyPress, Phone1.KeyPress, Phone2.KeyPress, Phone3.KeyPress, Fax.KeyPress, EMail.KeyPress, Web.KeyPress, Addr1.KeyPress, Addr2.KeyPress, Addr3.KeyPress, Addr4.KeyPress, Addr5.KeyPress, Addr6.KeyPress, Palce.KeyPress, Birthday.KeyPress, DateBegin.KeyPress, DateEnd.KeyPress
        ' Blocks typing an apostrophe in the listed boxes. SqlText still doubles quotes, which
        ' matters for Note, which is not listed here.
        If e.KeyChar = Chr(39) Then e.Handled = True
    End Sub
End Class
