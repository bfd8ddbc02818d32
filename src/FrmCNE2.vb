Imports MySql.Data.MySqlClient
Public Class FrmCNE2
    ''' <summary>
    ''' Number key of the user shown on the form; 0 means a new user that has not been saved, which
    ''' S_Save treats as a request to create the rows first.
    ''' </summary>
    Dim NumRec As Long = 0
    ''' <summary>
    ''' Stored password value of the shown user, as read from the PassWord column or as returned by
    ''' Pass_Hash in S_Save; the typed old password is compared against it with Pass_Check.
    ''' </summary>
    Dim PassW As String = ""
    ''' <summary>
    ''' Never placed on the form, it only keeps each user's Number at the same index as that user's
    ''' name in Users_List, so a name's position gives its record key.
    ''' </summary>
    Dim List_Id As New ListBox
    ''' <summary>
    ''' Slot i holds column U&lt;i&gt; of the Users row; slot 0 is never read or written, so the
    ''' array runs U1..U169.
    ''' </summary>
    Dim CheckList(169) As Boolean
    ''' <summary>
    ''' Slot i holds column U&lt;i&gt; of the Emp_Users row (U1..U100, slot 0 unused); no check box
    ''' edits single slots, it is only filled in bulk by Check0, CmdNew and Read_Card.
    ''' </summary>
    Dim ChkEmpList(100) As Boolean

    ''' <summary>
    ''' Rebuilds both lists from the Users table with whichever command object matches DatabaseType;
    ''' both lists are cleared and filled in the same loop so their indexes stay paired.
    ''' </summary>
    Private Sub Read_Users()
        Users_List.Items.Clear()
        List_Id.Items.Clear()
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "SELECT * FROM Users"
            GDR = GSQLCmd.ExecuteReader
            Do While GDR.Read
                List_Id.Items.Add(GDR("Number"))
                Users_List.Items.Add(GDR("UserName"))
            Loop
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "SELECT * FROM Users"
            AccessDR = AccessCmd.ExecuteReader
            Do While AccessDR.Read
                List_Id.Items.Add(AccessDR("Number"))
                Users_List.Items.Add(AccessDR("UserName"))
            Loop
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "SELECT * FROM Users"
            MyDR = MySQLCmd.ExecuteReader
            Do While MyDR.Read
                List_Id.Items.Add(MyDR("Number"))
                Users_List.Items.Add(MyDR("UserName"))
            Loop
            MyDR.Close()
        End If
    End Sub
    ''' <summary>
    ''' Writes the form's state back by record number: on a new user it first creates the rows, then
    ''' writes name, password, Code and all U flags to Users and Emp_Users, and finally refreshes
    ''' the logged-in user's globals if that user was edited.
    ''' </summary>
    Private Sub S_Save()
        Dim SqlToSave As String = "" : Dim Ext As Boolean = False

        Call Open_Net()
        ' Each Add_Rec_Empty result overwrites NumRec, so only the number returned for Emp_Users
        ' is kept; every later update and any delete addresses all four tables by that one Number.
        If NumRec = 0 Then
            Ext = True
            NumRec = Add_Rec_Empty(2, "Users")
            NumRec = Add_Rec_Empty(4, "Constants")
            NumRec = Add_Rec_Empty(6, "Others")
            NumRec = Add_Rec_Empty(15, "Emp_Users")
        End If
        ' Only on creation does the new user's Constants row get Check0..Check39 copied from the
        ' current user's Users_Check and its UserName set to STitle.
        If Ext = True Then
            For I = 0 To 39
                If DatabaseType = 0 Then
                    ' Concatenating a Boolean yields the text True or False; DatabaseType 0 writes
                    ' it as a quoted string, e.g. [Check5] = 'True', while the other types get it
                    ' bare, e.g. [Check5] = True.
                    SqlToSave += "[Check" & Trim(Str(I)) & "] = '" & Users_Check(I) & "', "
                Else
                    SqlToSave += "[Check" & Trim(Str(I)) & "] = " & Users_Check(I) & ", "
                End If
            Next
            Call Data_UpDate("Constants", SqlToSave & "[UserName] = '" & Replace(STitle, "'", "''") & "'", " Where [Number] = " & NumRec)
        End If
        ' The password changes only when the typed old password matches the stored one; otherwise
        ' PassW is written back unchanged, so a wrong old password silently keeps the current
        ' password.
        If Pass_Check(OldPass.Text, PassW) Then PassW = Pass_Hash(NewPass.Text)
        ' With DatabaseType 0 every column goes in one UPDATE per table; the other types split the
        ' same columns over two UPDATEs per table.
        If DatabaseType = 0 Then
            SqlToSave = ""
            ' Builds "[U1] = 'True', [U2] = 'False', ..." up to U168, each item ending in a comma
            ' so U169 can be appended last without a trailing comma.
            For i = 1 To 168
                SqlToSave += "[U" & Trim(Str(i)) & "] = '" & CheckList(i) & "', "
            Next
            ' Apostrophes in the name and password are doubled by Replace so they stay inside the
            ' quoted SQL literals, e.g. O'Neil becomes O''Neil.
            Call Data_UpDate("Users", "[UserName] = '" & Replace(UserName.Text, "'", "''") & "', [PassWord] = '" & Replace(PassW, "'", "''") & "', " & "[Code] = '" & Check0.Checked & "', " & SqlToSave & "[U169] = '" & CheckList(169) & "'", " Where [Number] = " & NumRec)
            SqlToSave = ""
            ' Same pattern for Emp_Users: U1..U99 with trailing commas, then U100 closes the SET
            ' list.
            For i = 1 To 99
                SqlToSave += "[U" & Trim(Str(i)) & "] = '" & ChkEmpList(i) & "', "
            Next
            Call Data_UpDate("Emp_Users", SqlToSave & "[U100] = '" & ChkEmpList(100) & "'", " Where [Number] = " & NumRec)
        Else
            ' First half of the Users flags, U1..U84; the statement below also rewrites UserName,
            ' PassWord, Code and U169.
            SqlToSave = ""
            For i = 1 To 84
                SqlToSave += "[U" & Trim(Str(i)) & "] = " & CheckList(i) & ", "
            Next
            Call Data_UpDate("Users", "[UserName] = '" & Replace(UserName.Text, "'", "''") & "', [PassWord] = '" & Replace(PassW, "'", "''") & "', " & "[Code] = " & Check0.Checked & ", " & SqlToSave & "[U169] = " & CheckList(169), " Where [Number] = " & NumRec)

            SqlToSave = ""
            ' Second half, U85..U168; the following statement repeats the name, password, Code and
            ' U169 assignments, so both halves carry the same header values.
            For i = 85 To 168
                SqlToSave += "[U" & Trim(Str(i)) & "] = " & CheckList(i) & ", "
            Next
            Call Data_UpDate("Users", "[UserName] = '" & Replace(UserName.Text, "'", "''") & "', [PassWord] = '" & Replace(PassW, "'", "''") & "', " & "[Code] = " & Check0.Checked & ", " & SqlToSave & "[U169] = " & CheckList(169), " Where [Number] = " & NumRec)
            SqlToSave = ""
            ' First half of the Emp_Users flags, U1..U84, closed by U100 in the statement below.
            For i = 1 To 84
                SqlToSave += "[U" & Trim(Str(i)) & "] = " & ChkEmpList(i) & ", "
            Next
            Call Data_UpDate("Emp_Users", SqlToSave & "[U100] = " & ChkEmpList(100), " Where [Number] = " & NumRec)
            SqlToSave = ""
            ' Remaining Emp_Users flags U85..U99, again closed by U100.
            For i = 85 To 99
                SqlToSave += "[U" & Trim(Str(i)) & "] = " & ChkEmpList(i) & ", "
            Next

            Call Data_UpDate("Emp_Users", SqlToSave & "[U100] = " & ChkEmpList(100), " Where [Number] = " & NumRec)
        End If

        ' When the saved record is the logged-in user, the global copies are refreshed so the
        ' running session uses the new name and rights without logging in again.
        Call Close_Net()
        If NumRec = Users_Number Then
            Users_UserName = UserName.Text
            Users_CheckL(0) = Check0.Checked
            For i = 1 To 169
                Users_CheckL(i) = CheckList(i)
            Next
            For i = 1 To 100
                Users_EmpChk(i) = ChkEmpList(i)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Shows the permission boxes for the section picked in List1 and loads their ticks from
    ''' CheckList; section index to CheckList slots for Check1..: 0 to 1-10, 1 to 11-20, 2 to
    ''' 101-110, 3 to 135-138, 4 to 139-142, 5 to 143-146, 6 to 147-150, 7 to 161-162, 8 to 165-166,
    ''' 9 to 167, 10 to 169.
    ''' </summary>
    Private Sub Checks()
        Dim List1_Text As String = List1.Text
        ' List1.Text is compared with each item in turn; if nothing is selected or the text
        ' matches no item, no box is changed.
        If List1_Text = List1.Items(0) Then
            Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
            Check7.Visible = False : Check8.Visible = False : Check9.Visible = False : Check10.Visible = False
            Check1.Text = "View" : Check2.Text = "Edit" : Check3.Text = "Add" : Check4.Text = "Delete" : Check5.Text = "Print" : Check6.Text = "Reading Balances"
            Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""

            ' Setting Checked fires the box's CheckedChanged handler, which writes the same value
            ' back to the same slot because List1 has not changed, so loading leaves CheckList as
            ' it was.
            If CheckList(1) = True Then Check1.Checked = True Else Check1.Checked = False
            If CheckList(2) = True Then Check2.Checked = True Else Check2.Checked = False
            If CheckList(3) = True Then Check3.Checked = True Else Check3.Checked = False
            If CheckList(4) = True Then Check4.Checked = True Else Check4.Checked = False
            If CheckList(5) = True Then Check5.Checked = True Else Check5.Checked = False
            If CheckList(6) = True Then Check6.Checked = True Else Check6.Checked = False
            ' Check7..Check10 are hidden in this section but still carry slots 7..10, so their
            ' ticks are kept in step with CheckList.
            If CheckList(7) = True Then Check7.Checked = True Else Check7.Checked = False
            If CheckList(8) = True Then Check8.Checked = True Else Check8.Checked = False
            If CheckList(9) = True Then Check9.Checked = True Else Check9.Checked = False
            If CheckList(10) = True Then Check10.Checked = True Else Check10.Checked = False

        ElseIf List1_Text = List1.Items(1) Then
            Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
            Check7.Visible = True : Check8.Visible = True : Check9.Visible = False : Check10.Visible = False
            Check1.Text = "View" : Check2.Text = "Edit" : Check3.Text = "Add" : Check4.Text = "Delete" : Check5.Text = "Print" : Check6.Text = "Reading Balances"
            Check7.Text = "Reading Cost Price" : Check8.Text = "Reading Sale Price" : Check9.Text = "" : Check10.Text = ""

            If CheckList(11) = True Then Check1.Checked = True Else Check1.Checked = False
            If CheckList(12) = True Then Check2.Checked = True Else Check2.Checked = False
            If CheckList(13) = True Then Check3.Checked = True Else Check3.Checked = False
            If CheckList(14) = True Then Check4.Checked = True Else Check4.Checked = False
            If CheckList(15) = True Then Check5.Checked = True Else Check5.Checked = False
            If CheckList(16) = True Then Check6.Checked = True Else Check6.Checked = False
            If CheckList(17) = True Then Check7.Checked = True Else Check7.Checked = False
            If CheckList(18) = True Then Check8.Checked = True Else Check8.Checked = False
            If CheckList(19) = True Then Check9.Checked = True Else Check9.Checked = False
            If CheckList(20) = True Then Check10.Checked = True Else Check10.Checked = False

        ElseIf List1_Text = List1.Items(2) Then
            Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
            Check7.Visible = False : Check8.Visible = False : Check9.Visible = False : Check10.Visible = False
            Check1.Text = "View" : Check2.Text = "Edit" : Check3.Text = "Add" : Check4.Text = "Delete" : Check5.Text = "Print" : Check6.Text = "Add VAT"
            Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""

            If CheckList(101) = True Then Check1.Checked = True Else Check1.Checked = False
            If CheckList(102) = True Then Check2.Checked = True Else Check2.Checked = False
            If CheckList(103) = True Then Check3.Checked = True Else Check3.Checked = False
            If CheckList(104) = True Then Check4.Checked = True Else Check4.Checked = False
            If CheckList(105) = True Then Check5.Checked = True Else Check5.Checked = False
            If CheckList(106) = True Then Check6.Checked = True Else Check6.Checked = False
            If CheckList(107) = True Then Check7.Checked = True Else Check7.Checked = False
            If CheckList(108) = True Then Check8.Checked = True Else Check8.Checked = False
            If CheckList(109) = True Then Check9.Checked = True Else Check9.Checked = False
            If CheckList(110) = True Then Check10.Checked = True Else Check10.Checked = False

        ElseIf List1_Text = List1.Items(3) Then
            Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True : Check5.Visible = False : Check6.Visible = False
            Check7.Visible = False : Check8.Visible = False : Check9.Visible = False : Check10.Visible = False
            Check1.Text = "View" : Check2.Text = "Edit" : Check3.Text = "Add" : Check4.Text = "Delete" : Check5.Text = "" : Check6.Text = ""
            Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""

            If CheckList(135) = True Then Check1.Checked = True Else Check1.Checked = False
            If CheckList(136) = True Then Check2.Checked = True Else Check2.Checked = False
            If CheckList(137) = True Then Check3.Checked = True Else Check3.Checked = False
            If CheckList(138) = True Then Check4.Checked = True Else Check4.Checked = False

        ElseIf List1_Text = List1.Items(4) Then
            Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True : Check5.Visible = False : Check6.Visible = False
            Check7.Visible = False : Check8.Visible = False : Check9.Visible = False : Check10.Visible = False
            Check1.Text = "View" : Check2.Text = "Edit" : Check3.Text = "Add" : Check4.Text = "Delete" : Check5.Text = "" : Check6.Text = ""
            Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""

            If CheckList(139) = True Then Check1.Checked = True Else Check1.Checked = False
            If CheckList(140) = True Then Check2.Checked = True Else Check2.Checked = False
            If CheckList(141) = True Then Check3.Checked = True Else Check3.Checked = False
            If CheckList(142) = True Then Check4.Checked = True Else Check4.Checked = False
        ElseIf List1_Text = List1.Items(5) Then
            Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True : Check5.Visible = False : Check6.Visible = False
            Check7.Visible = False : Check8.Visible = False : Check9.Visible = False : Check10.Visible = False
            Check1.Text = "View" : Check2.Text = "Edit" : Check3.Text = "Add" : Check4.Text = "Delete" : Check5.Text = "" : Check6.Text = ""
            Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""

            If CheckList(143) = True Then Check1.Checked = True Else Check1.Checked = False
            If CheckList(144) = True Then Check2.Checked = True Else Check2.Checked = False
            If CheckList(145) = True Then Check3.Checked = True Else Check3.Checked = False
            If CheckList(146) = True Then Check4.Checked = True Else Check4.Checked = False
        ElseIf List1_Text = List1.Items(6) Then
            Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True : Check5.Visible = False : Check6.Visible = False
            Check7.Visible = False : Check8.Visible = False : Check9.Visible = False : Check10.Visible = False
            Check1.Text = "View" : Check2.Text = "Edit" : Check3.Text = "Add" : Check4.Text = "Delete" : Check5.Text = "" : Check6.Text = ""
            Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""

            If CheckList(147) = True Then Check1.Checked = True Else Check1.Checked = False
            If CheckList(148) = True Then Check2.Checked = True Else Check2.Checked = False
            If CheckList(149) = True Then Check3.Checked = True Else Check3.Checked = False
            If CheckList(150) = True Then Check4.Checked = True Else Check4.Checked = False
        ElseIf List1_Text = List1.Items(7) Then
            Check1.Visible = True : Check2.Visible = True : Check3.Visible = False : Check4.Visible = False : Check5.Visible = False : Check6.Visible = False
            Check7.Visible = False : Check8.Visible = False : Check9.Visible = False : Check10.Visible = False
            Check1.Text = "View" : Check2.Text = "Print" : Check3.Text = "" : Check4.Text = "" : Check5.Text = "" : Check6.Text = ""
            Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""

            If CheckList(161) = True Then Check1.Checked = True Else Check1.Checked = False
            If CheckList(162) = True Then Check2.Checked = True Else Check2.Checked = False
        ElseIf List1_Text = List1.Items(8) Then
            Check1.Visible = True : Check2.Visible = True : Check3.Visible = False : Check4.Visible = False : Check5.Visible = False : Check6.Visible = False
            Check7.Visible = False : Check8.Visible = False : Check9.Visible = False : Check10.Visible = False
            Check1.Text = "View" : Check2.Text = "Print" : Check3.Text = "" : Check4.Text = "" : Check5.Text = "" : Check6.Text = ""
            Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""

            If CheckList(165) = True Then Check1.Checked = True Else Check1.Checked = False
            If CheckList(166) = True Then Check2.Checked = True Else Check2.Checked = False
        ElseIf List1_Text = List1.Items(9) Then
            Check1.Visible = True : Check2.Visible = False : Check3.Visible = False : Check4.Visible = False : Check5.Visible = False : Check6.Visible = False
            Check7.Visible = False : Check8.Visible = False : Check9.Visible = False : Check10.Visible = False
            Check1.Text = "View" : Check2.Text = "" : Check3.Text = "" : Check4.Text = "" : Check5.Text = "" : Check6.Text = ""
            Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""

            If CheckList(167) = True Then Check1.Checked = True Else Check1.Checked = False
        ElseIf List1_Text = List1.Items(10) Then
            Check1.Visible = True : Check2.Visible = False : Check3.Visible = False : Check4.Visible = False : Check5.Visible = False : Check6.Visible = False
            Check7.Visible = False : Check8.Visible = False : Check9.Visible = False : Check10.Visible = False
            Check1.Text = "View" : Check2.Text = "" : Check3.Text = "" : Check4.Text = "" : Check5.Text = "" : Check6.Text = ""
            Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""

            If CheckList(169) = True Then Check1.Checked = True Else Check1.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Ticking the owner box grants every right by setting all Users and Emp_Users flags, then
    ''' redraws the boxes; unticking only relabels it and leaves all flags as they were.
    ''' </summary>
    Private Sub Check0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check0.CheckedChanged
        If Check0.Checked = True Then
            For i = 1 To 169
                CheckList(i) = True
            Next
            For i = 1 To 100
                ChkEmpList(i) = True
            Next
            Check0.Text = "Owner"
            Checks()
        Else
            Check0.Text = "User"
        End If
    End Sub
    ''' <summary>
    ''' Each box handler writes its state to the CheckList slot of the current List1 section, using
    ''' the same mapping as Checks; e.g. section 1 and Check1 write CheckList(11).
    ''' </summary>
    Private Sub Check1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check1.CheckedChanged
        Dim List1_Text As String = List1.Text
        If List1_Text = List1.Items(0) Then
            CheckList(1) = Check1.Checked
        ElseIf List1_Text = List1.Items(1) Then
            CheckList(11) = Check1.Checked
        ElseIf List1_Text = List1.Items(2) Then
            CheckList(101) = Check1.Checked
        ElseIf List1_Text = List1.Items(3) Then
            CheckList(135) = Check1.Checked
        ElseIf List1_Text = List1.Items(4) Then
            CheckList(139) = Check1.Checked
        ElseIf List1_Text = List1.Items(5) Then
            CheckList(143) = Check1.Checked
        ElseIf List1_Text = List1.Items(6) Then
            CheckList(147) = Check1.Checked
        ElseIf List1_Text = List1.Items(7) Then
            CheckList(161) = Check1.Checked
        ElseIf List1_Text = List1.Items(8) Then
            CheckList(165) = Check1.Checked
        ElseIf List1_Text = List1.Items(9) Then
            CheckList(167) = Check1.Checked
        ElseIf List1_Text = List1.Items(10) Then
            CheckList(169) = Check1.Checked
        End If
    End Sub
    ''' <summary>
    ''' Check2 maps in sections 0 to 8 only, since later sections show just View.
    ''' </summary>
    Private Sub Check2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check2.CheckedChanged
        Dim List1_Text As String = List1.Text
        If List1_Text = List1.Items(0) Then
            CheckList(2) = Check2.Checked
        ElseIf List1_Text = List1.Items(1) Then
            CheckList(12) = Check2.Checked
        ElseIf List1_Text = List1.Items(2) Then
            CheckList(102) = Check2.Checked
        ElseIf List1_Text = List1.Items(3) Then
            CheckList(136) = Check2.Checked
        ElseIf List1_Text = List1.Items(4) Then
            CheckList(140) = Check2.Checked
        ElseIf List1_Text = List1.Items(5) Then
            CheckList(144) = Check2.Checked
        ElseIf List1_Text = List1.Items(6) Then
            CheckList(148) = Check2.Checked
        ElseIf List1_Text = List1.Items(7) Then
            CheckList(162) = Check2.Checked
        ElseIf List1_Text = List1.Items(8) Then
            CheckList(166) = Check2.Checked
        End If
    End Sub
    ''' <summary>
    ''' Check3 and Check4 map in sections 0 to 6; later sections have at most two boxes.
    ''' </summary>
    Private Sub Check3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check3.CheckedChanged
        Dim List1_Text As String = List1.Text
        If List1_Text = List1.Items(0) Then
            CheckList(3) = Check3.Checked
        ElseIf List1_Text = List1.Items(1) Then
            CheckList(13) = Check3.Checked
        ElseIf List1_Text = List1.Items(2) Then
            CheckList(103) = Check3.Checked
        ElseIf List1_Text = List1.Items(3) Then
            CheckList(137) = Check3.Checked
        ElseIf List1_Text = List1.Items(4) Then
            CheckList(141) = Check3.Checked
        ElseIf List1_Text = List1.Items(5) Then
            CheckList(145) = Check3.Checked
        ElseIf List1_Text = List1.Items(6) Then
            CheckList(149) = Check3.Checked
        End If
    End Sub
    Private Sub Check4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check4.CheckedChanged
        Dim List1_Text As String = List1.Text
        If List1_Text = List1.Items(0) Then
            CheckList(4) = Check4.Checked
        ElseIf List1_Text = List1.Items(1) Then
            CheckList(14) = Check4.Checked
        ElseIf List1_Text = List1.Items(2) Then
            CheckList(104) = Check4.Checked
        ElseIf List1_Text = List1.Items(3) Then
            CheckList(138) = Check4.Checked
        ElseIf List1_Text = List1.Items(4) Then
            CheckList(142) = Check4.Checked
        ElseIf List1_Text = List1.Items(5) Then
            CheckList(146) = Check4.Checked
        ElseIf List1_Text = List1.Items(6) Then
            CheckList(150) = Check4.Checked
        End If
    End Sub
    ''' <summary>
    ''' Check5 through Check10 map only in sections 0, 1 and 2, the only sections with more than
    ''' four boxes.
    ''' </summary>
    Private Sub Check5_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check5.CheckedChanged
        Dim List1_Text As String = List1.Text
        If List1_Text = List1.Items(0) Then
            CheckList(5) = Check5.Checked
        ElseIf List1_Text = List1.Items(1) Then
            CheckList(15) = Check5.Checked
        ElseIf List1_Text = List1.Items(2) Then
            CheckList(105) = Check5.Checked
        End If
    End Sub
    Private Sub Check6_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check6.CheckedChanged
        Dim List1_Text As String = List1.Text
        If List1_Text = List1.Items(0) Then
            CheckList(6) = Check6.Checked
        ElseIf List1_Text = List1.Items(1) Then
            CheckList(16) = Check6.Checked
        ElseIf List1_Text = List1.Items(2) Then
            CheckList(106) = Check6.Checked
        End If
    End Sub
    Private Sub Check7_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check7.CheckedChanged
        Dim List1_Text As String = List1.Text
        If List1_Text = List1.Items(0) Then
            CheckList(7) = Check7.Checked
        ElseIf List1_Text = List1.Items(1) Then
            CheckList(17) = Check7.Checked
        ElseIf List1_Text = List1.Items(2) Then
            CheckList(107) = Check7.Checked
        End If
    End Sub
    Private Sub Check8_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check8.CheckedChanged
        Dim List1_Text As String = List1.Text
        If List1_Text = List1.Items(0) Then
            CheckList(8) = Check8.Checked
        ElseIf List1_Text = List1.Items(1) Then
            CheckList(18) = Check8.Checked
        ElseIf List1_Text = List1.Items(2) Then
            CheckList(108) = Check8.Checked
        End If
    End Sub
    Private Sub Check9_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check9.CheckedChanged
        Dim List1_Text As String = List1.Text
        If List1_Text = List1.Items(0) Then
            CheckList(9) = Check9.Checked
        ElseIf List1_Text = List1.Items(1) Then
            CheckList(19) = Check9.Checked
        ElseIf List1_Text = List1.Items(2) Then
            CheckList(109) = Check9.Checked
        End If
    End Sub
    Private Sub Check10_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check10.CheckedChanged
        Dim List1_Text As String = List1.Text
        If List1_Text = List1.Items(0) Then
            CheckList(10) = Check10.Checked
        ElseIf List1_Text = List1.Items(1) Then
            CheckList(20) = Check10.Checked
        ElseIf List1_Text = List1.Items(2) Then
            CheckList(110) = Check10.Checked
        End If
    End Sub
    ''' <summary>
    ''' Every change of section redraws the boxes from CheckList, which is why the per-box handlers
    ''' must have stored each tick before the switch.
    ''' </summary>
    Private Sub List1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.SelectedIndexChanged
        Call Checks()
    End Sub
    ''' <summary>
    ''' Loads the permission flags of record NumRec into CheckList and ChkEmpList; with Change true
    ''' it also loads name, stored password and Code and clears the password boxes, with Change
    ''' false only the flags are replaced.
    ''' </summary>
    Private Sub Read_Card(ByVal Change As Boolean)
        ' Any failing statement is skipped and the next one runs, e.g. when no row matches NumRec
        ' each field read fails and the flags stay as cleared just below.
        On Error Resume Next
        ' Clearing first means that any flag whose read fails is left False instead of keeping the
        ' previous user's value.
        Array.Clear(CheckList, 0, CheckList.Length)
        Array.Clear(ChkEmpList, 0, ChkEmpList.Length)
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "SELECT * FROM [Users] Where [Number] = " & NumRec
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            ' Code is assigned before the U columns are read, so if this ticks Check0 and its
            ' handler sets every flag True, the loop below still overwrites them with the stored
            ' values.
            If Change = True Then
                PassW = GDR("PassWord")
                UserName.Text = GDR("UserName")
                Check0.Checked = GDR("Code")
                OldPass.Clear()
                NewPass.Clear()
            End If
            ' Column names are built as "U" plus the number without the leading space Str adds,
            ' e.g. 17 gives U17.
            For i = 1 To 169
                CheckList(i) = GDR("U" & Trim(Str(i)))
            Next
            GDR.Close()

            GSQLCmd.CommandText = "SELECT * FROM [Emp_Users] Where [Number] = " & NumRec
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            For i = 1 To 100
                ChkEmpList(i) = GDR("U" & Trim(Str(i)))
            Next
            GDR.Close()

        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "SELECT * FROM [Users] Where [Number] = " & NumRec
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If Change = True Then
                PassW = AccessDR("PassWord")
                UserName.Text = AccessDR("UserName")
                Check0.Checked = AccessDR("Code")
                OldPass.Clear()
                NewPass.Clear()
            End If
            For i = 1 To 169
                CheckList(i) = AccessDR("U" & Trim(Str(i)))
            Next
            AccessDR.Close()

            AccessCmd.CommandText = "SELECT * FROM [Emp_Users] Where [Number] = " & NumRec
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            For i = 1 To 100
                ChkEmpList(i) = AccessDR("U" & Trim(Str(i)))
            Next
            AccessDR.Close()

        ElseIf DatabaseType = 2 Then
            ' The MySQL branch runs the same two reads with unbracketed names.
            MySQLCmd.CommandText = "SELECT * FROM Users Where Number = " & NumRec
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If Change = True Then
                PassW = MyDR("PassWord")
                UserName.Text = MyDR("UserName")
                Check0.Checked = MyDR("Code")
                OldPass.Clear()
                NewPass.Clear()
            End If
            For i = 1 To 169
                CheckList(i) = MyDR("U" & Trim(Str(i)))
            Next
            MyDR.Close()

            MySQLCmd.CommandText = "SELECT * FROM Emp_Users Where Number = " & NumRec
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            For i = 1 To 100
                ChkEmpList(i) = MyDR("U" & Trim(Str(i)))
            Next
            MyDR.Close()
        End If

        ' NewPass is enabled only when the old-password box matches PassW; after a Change read the
        ' box was just cleared, so it is compared as empty text.
        If Pass_Check(OldPass.Text, PassW) Then
            Label2.Enabled = True : NewPass.Enabled = True
        Else
            Label2.Enabled = False : NewPass.Enabled = False
        End If
        If Check0.Checked = True Then
            Check0.Text = "Owner"
        Else
            Check0.Text = "User"
        End If
        ' Assigning index 0 redraws through List1_SelectedIndexChanged only when the index
        ' actually changes; the explicit Checks call covers the case where section 0 was already
        ' selected.
        List1.SelectedIndex = 0
        Checks()
    End Sub
    ''' <summary>
    ''' Selecting a name loads that user's full card, taking the record number from the same index
    ''' in List_Id.
    ''' </summary>
    Private Sub Users_List_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Users_List.SelectedIndexChanged
        ' Index -1 occurs when the list is cleared by Read_Users, which fires this event with no
        ' selection.
        If Users_List.SelectedIndex < 0 Then Exit Sub
        List_Id.SelectedIndex = Users_List.SelectedIndex
        NumRec = CType(List_Id.Items(List_Id.SelectedIndex), Long)
        Call Read_Card(True)
    End Sub
    ''' <summary>
    ''' Prepares a blank new user: NumRec 0 makes the next save create rows, all rights start
    ''' granted, and the new-password box is open without an old password.
    ''' </summary>
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        NumRec = 0
        PassW = ""
        ' Setting Check0 to True also runs its handler, which sets every flag; the loops below set
        ' them again so all start True even if Check0 was already ticked.
        UserName.Clear() : Check0.Checked = True : OldPass.Clear() : NewPass.Clear()
        For i = 1 To 169
            CheckList(i) = True
        Next
        For i = 1 To 100
            ChkEmpList(i) = True
        Next
        Label2.Enabled = True : NewPass.Enabled = True
        List1.SelectedIndex = 0
        Call Checks()
        UserName.Focus()
    End Sub
    ''' <summary>
    ''' After saving, the list is reloaded and its first entry selected, which reads that user's
    ''' card into the form.
    ''' </summary>
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        Call S_Save()
        Call Read_Users()
        Users_List.SelectedIndex = 0

    End Sub
    ''' <summary>
    ''' The logged-in user cannot be deleted, and NumRec 0 (an unsaved new user) is ignored;
    ''' otherwise the user's rows in Users, Constants, Others and Emp_Users are removed by Number.
    ''' </summary>
    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        Dim R As Integer
        If NumRec = Users_Number Then
            MsgBox("You can't delete this user !", MsgBoxStyle.Exclamation, STitle)
        ElseIf NumRec <> 0 Then
            ' A confirmation is asked only when Users_Check(1) is set; otherwise R is set to 6,
            ' the value of MsgBoxResult.Yes, so the delete goes ahead without asking.
            If Users_Check(1) = True Then
                R = MsgBox(LMessage(6), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, STitle)
            Else
                R = 6
            End If
            If R = MsgBoxResult.Yes Then
                Call Data_Delete("Users", " Where [Number] = " & NumRec)
                Call Data_Delete("Constants", " Where [Number] = " & NumRec)
                Call Data_Delete("Others", " Where [Number] = " & NumRec)
                Call Data_Delete("Emp_Users", " Where [Number] = " & NumRec)
                Call Read_Users()
                Users_List.SelectedIndex = 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies another user's permissions onto the shown user: the chosen user's flags are read with
    ''' Change false, then NumRec is restored so name, password and record number stay those of the
    ''' shown user and a later save writes the copied flags to it.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Newfrm As New FrmUserE
        If Newfrm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            T_NumRec = CType(NumRec, Integer)
            ' The other form's hidden List_Id is moved to the same index as its visible List1, so
            ' its item gives the chosen user's Number.
            Newfrm.List_Id.SelectedIndex = Newfrm.List1.SelectedIndex
            NumRec = CType(Newfrm.List_Id.Items(Newfrm.List_Id.SelectedIndex), Long)
            Call Read_Card(False)
            NumRec = T_NumRec
        End If
    End Sub
    ''' <summary>
    ''' When Users_Check(3) is set the user is asked whether to save: Cancel keeps the form open,
    ''' Yes saves then closes, No closes without saving; otherwise the form closes at once.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim R As Integer
        If Users_Check(3) = True Then
            R = MsgBox(LMessage(17), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
            If R = MsgBoxResult.Cancel Then Exit Sub
            If R = MsgBoxResult.Yes Then S_Save()
            Me.Close()
        Else
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Escape and F10 act as shortcuts by focusing the button and sending an Enter keystroke to it;
    ''' F10 does nothing while CmdSave is disabled.
    ''' </summary>
    Private Sub FrmCNE2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub
    ''' <summary>
    ''' Fills the user list and selects the first name, which loads that user's card through
    ''' Users_List_SelectedIndexChanged.
    ''' </summary>
    Private Sub FrmCNE2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Read_Users()
        Users_List.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Rechecked on every keystroke, so the new-password box unlocks as soon as the typed text
    ''' matches the stored password and locks again when it stops matching.
    ''' </summary>
    Private Sub OldPass_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OldPass.TextChanged
        If Pass_Check(OldPass.Text, PassW) Then
            Label2.Enabled = True : NewPass.Enabled = True
        Else
            Label2.Enabled = False : NewPass.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Typing an apostrophe into the name or either password box is swallowed; S_Save still doubles
    ''' any apostrophe found in the name or password value.
    ''' </summary>
    Private Sub UserName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UserName.KeyPress, OldPass.KeyPress, NewPass.KeyPress
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
End Class
