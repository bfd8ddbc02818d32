Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Public Class FrmDORLEZO2

    ''' <summary>
    ''' Key of the user record being edited, used in every WHERE clause below; 0 means a new user
    ''' that S_Save has not yet inserted.
    ''' </summary>
    Dim NumRec As Long = 0
    ''' <summary>
    ''' Stored password value of the loaded user as read from the PassWord column, or the result of
    ''' Pass_Hash after a change; S_Save writes it back unchanged unless the old password matches.
    ''' </summary>
    Dim PassW As String = ""
    ''' <summary>
    ''' Never shown; kept parallel to Users_List so that item i here holds the Number of the user
    ''' whose name is item i there.
    ''' </summary>
    Dim List_Id As New ListBox
    ''' <summary>
    ''' Permission flags for the Users columns U1..U169, indexed by column number, so index 0 is
    ''' unused; the owner flag lives in Check0 instead.
    ''' </summary>
    Dim CheckList(169) As Boolean
    ''' <summary>
    ''' Permission flags for the Emp_Users columns U1..U100, same indexing as CheckList with index 0
    ''' unused.
    ''' </summary>
    Dim ChkEmpList(100) As Boolean
    ''' <summary>
    ''' Refills both lists from every Users row in read order, branching only on which provider's
    ''' command and reader objects to use; the query is the same for all three database types.
    ''' </summary>
    Private Sub Read_Users()
        ' Clearing fires Users_List_SelectedIndexChanged with index -1, which that handler
        ' ignores.
        Users_List.Items.Clear()
        List_Id.Items.Clear()
        If DatabaseType = ServerType.DataSQL Then
            GSQLCmd.CommandText = "SELECT * FROM Users"
            GDR = GSQLCmd.ExecuteReader
            Do While GDR.Read
                List_Id.Items.Add(GDR("Number"))
                Users_List.Items.Add(GDR("UserName"))
            Loop
            ' The reader is closed before any later ExecuteReader runs, since these providers keep
            ' one open reader per connection by default.
            GDR.Close()
        ElseIf DatabaseType = ServerType.DataAccess Then
            AccessCmd.CommandText = "SELECT * FROM Users"
            AccessDR = AccessCmd.ExecuteReader
            Do While AccessDR.Read
                List_Id.Items.Add(AccessDR("Number"))
                Users_List.Items.Add(AccessDR("UserName"))
            Loop
            AccessDR.Close()
        ElseIf DatabaseType = ServerType.DataMySql Then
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
    ''' Writes the form's state to the Users and Emp_Users rows keyed by NumRec, inserting empty
    ''' rows first when NumRec is 0, then refreshes the global session copies if the edited user is
    ''' the one in Users_Number.
    ''' </summary>
    Private Sub S_Save()

        Dim Msg As String = ""
        Dim F_Adding As Boolean = False

        ' Open_Net and Close_Net bracket every Data_UpDate call in this method.
        Call Open_Net()

        ' A new user gets an empty row in each of four tables; NumRec keeps only the value
        ' returned by the last call, for Emp_Users, and that single number is used as the key for
        ' all the updates below.
        If NumRec = 0 Then
            F_Adding = True
            NumRec = Add_Rec_Empty(2, "Users")
            NumRec = Add_Rec_Empty(4, "Constants")
            NumRec = Add_Rec_Empty(6, "Others")
            NumRec = Add_Rec_Empty(15, "Emp_Users")
        End If

        ' Only a newly inserted user gets a Constants row filled in: Check0..Check39 are copied
        ' from the global Users_Check(0..39) and UserName is set to STitle.
        If F_Adding = True Then
            For z As Integer = 0 To 39
                If DatabaseType = ServerType.DataSQL Then
                    ' Concatenating a Boolean yields "True" or "False"; the SQL Server path wraps
                    ' that in quotes, the other paths emit it bare, and the same split repeats in
                    ' every update below.
                    Msg = Msg & "[Check" & Trim(Str(z)) & "] = '" & Users_Check(z) & "', "
                Else
                    Msg = Msg & "[Check" & Trim(Str(z)) & "] = " & Users_Check(z) & ", "
                End If
            Next
            Data_UpDate("Constants", Msg & "[UserName] = '" & STitle & "'", " Where [Number] = " & NumRec)
        End If

        ' The password changes only when the text typed in OldPass passes Pass_Check against the
        ' stored value; otherwise PassW is written back as it was.
        If Pass_Check(OldPass.Text, PassW) Then
            PassW = Pass_Hash(NewPass.Text)
        End If

        ' SQL Server path: one UPDATE sets UserName, PassWord, Code and all of U1..U169, and a
        ' second sets all of U1..U100 on Emp_Users.
        If DatabaseType = ServerType.DataSQL Then
            Msg = ""
            For z As Integer = 1 To 168
                Msg = Msg & "[U" & Trim(Str(z)) & "] = '" & CheckList(z) & "', "
            Next
            ' Single quotes are doubled so the name and password stay inside their SQL string
            ' literals; the KeyPress handler at the end also blocks typing them.
            Data_UpDate("Users", "[UserName] = '" & Replace(UserName.Text, "'", "''") & "', [PassWord] = '" & Replace(PassW, "'", "''") & "', [Code] = '" & Check0.Checked & "', " & Msg & "[U169] = '" & CheckList(169) & "'", " Where [Number] = " & NumRec)


            Msg = ""
            For z As Integer = 1 To 99
                Msg = Msg & "[U" & Trim(Str(z)) & "] = '" & ChkEmpList(z) & "', "
            Next
            Data_UpDate("Emp_Users", Msg & "[U100] = '" & ChkEmpList(100) & "'", " Where [Number] = " & NumRec)
        Else
            ' Access and MySQL path: the 168 Users flags go out in two UPDATEs, U1..U84 then
            ' U85..U168, each repeating UserName, PassWord, Code and U169, so either statement
            ' alone leaves those shared columns correct.
            Msg = ""
            For z As Integer = 1 To 84
                Msg = Msg & "[U" & Trim(Str(z)) & "] = " & CheckList(z) & ", "
            Next
            Data_UpDate("Users", "[UserName] = '" & Replace(UserName.Text, "'", "''") & "', [PassWord] = '" & Replace(PassW, "'", "''") & "', [Code] = " & Check0.Checked & ", " & Msg & "[U169] = " & CheckList(169), " Where [Number] = " & NumRec)


            Msg = ""
            For z As Integer = 85 To 168
                Msg = Msg & "[U" & Trim(Str(z)) & "] = " & CheckList(z) & ", "
            Next
            Data_UpDate("Users", "[UserName] = '" & Replace(UserName.Text, "'", "''") & "', [PassWord] = '" & Replace(PassW, "'", "''") & "', [Code] = " & Check0.Checked & ", " & Msg & "[U169] = " & CheckList(169), " Where [Number] = " & NumRec)

            ' Emp_Users is split the same way, U1..U84 then U85..U99, with U100 written in both
            ' statements.
            Msg = ""
            For z As Integer = 1 To 84
                Msg = Msg & "[U" & Trim(Str(z)) & "] = " & ChkEmpList(z) & ", "
            Next
            Data_UpDate("Emp_Users", Msg & "[U100] = " & ChkEmpList(100), " Where [Number] = " & NumRec)

            Msg = ""
            For z As Integer = 85 To 99
                Msg = Msg & "[U" & Trim(Str(z)) & "] = " & ChkEmpList(z) & ", "
            Next
            Data_UpDate("Emp_Users", Msg & "[U100] = " & ChkEmpList(100), " Where [Number] = " & NumRec)
        End If

        Call Close_Net()

        ' When the edited record is the one in Users_Number, the global name and flag arrays are
        ' overwritten so they match what was just written without reading the database again.
        If NumRec = Users_Number Then

            Users_UserName = UserName.Text
            ' Slot 0 of Users_CheckL carries the owner flag; slots 1..169 mirror CheckList one to
            ' one.
            Users_CheckL(0) = Check0.Checked

            For z As Integer = 1 To 169
                Users_CheckL(z) = CheckList(z)
            Next
            For z As Integer = 1 To 100
                Users_EmpChk(z) = ChkEmpList(z)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Shows up to ten checkboxes for the permission group selected in List1, sets their captions,
    ''' and loads their states from a fixed block of CheckList. List item 0 uses indices 1..10, 1
    ''' uses 11..20, 2 uses 101..110, 3 uses 135..138, 4 uses 139..142, 5 uses 143..146, 6 uses
    ''' 147..150, 7 uses 161..162, 8 uses 165..166, 9 uses 167 and 10 uses 169.
    ''' </summary>
    Private Sub Checks()

        ' Groups are matched by comparing List1's text with each item, so each block relies on
        ' List1's items keeping their order.
        Dim MENU As String = List1.Text

        ' جدول الزبائن والحسابات
        If MENU = List1.Items(0) Then
            Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True
            Check5.Visible = True : Check6.Visible = True : Check7.Visible = False : Check8.Visible = False
            Check9.Visible = False : Check10.Visible = False

            Check1.Text = "قراءة" : Check2.Text = "تعديل" : Check3.Text = "جديد" : Check4.Text = "حذف"
            Check5.Text = "طباعة" : Check6.Text = "قراءة الأرصدة" : Check7.Text = "" : Check8.Text = ""
            Check9.Text = "" : Check10.Text = ""

            ' Setting Checked fires the matching CheckN_CheckedChanged handler, which writes the
            ' same value back to the same index, so loading leaves CheckList unchanged.
            If CheckList(1) = True Then Check1.Checked = True Else Check1.Checked = False
            If CheckList(2) = True Then Check2.Checked = True Else Check2.Checked = False
            If CheckList(3) = True Then Check3.Checked = True Else Check3.Checked = False
            If CheckList(4) = True Then Check4.Checked = True Else Check4.Checked = False
            If CheckList(5) = True Then Check5.Checked = True Else Check5.Checked = False
            If CheckList(6) = True Then Check6.Checked = True Else Check6.Checked = False
            ' Check7..Check10 are hidden for this group but are still loaded from and written back
            ' to CheckList(7..10).
            If CheckList(7) = True Then Check7.Checked = True Else Check7.Checked = False
            If CheckList(8) = True Then Check8.Checked = True Else Check8.Checked = False
            If CheckList(9) = True Then Check9.Checked = True Else Check9.Checked = False
            If CheckList(10) = True Then Check10.Checked = True Else Check10.Checked = False

            ' جدول المواد والأصناف
        ElseIf MENU = List1.Items(1) Then

            Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True
            Check5.Visible = True : Check6.Visible = True : Check7.Visible = True : Check8.Visible = True
            Check9.Visible = False : Check10.Visible = False

            Check1.Text = "قراءة" : Check2.Text = "تعديل" : Check3.Text = "جديد" : Check4.Text = "حذف"
            Check5.Text = "طباعة" : Check6.Text = "قراءة الأرصدة" : Check7.Text = "قراءة أسعار الشراء"
            Check8.Text = "قراءة أسعار البيع"
            Check9.Text = "" : Check10.Text = ""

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

            ' جدول نقاط البيع
        ElseIf MENU = List1.Items(2) Then

            Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True
            Check5.Visible = True : Check6.Visible = True : Check7.Visible = False : Check8.Visible = False
            Check9.Visible = False : Check10.Visible = False

            Check1.Text = "قراءة" : Check2.Text = "تعديل" : Check3.Text = "جديد" : Check4.Text = "حذف"
            Check5.Text = "طباعة" : Check6.Text = "الضريبة" : Check7.Text = "" : Check8.Text = ""
            Check9.Text = "" : Check10.Text = ""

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

            ' جدول المجموعات
        ElseIf MENU = List1.Items(3) Then

            Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True
            Check5.Visible = False : Check6.Visible = False : Check7.Visible = False : Check8.Visible = False
            Check9.Visible = False : Check10.Visible = False

            Check1.Text = "قراءة" : Check2.Text = "تعديل" : Check3.Text = "جديد" : Check4.Text = "حذف"
            Check5.Text = "" : Check6.Text = "" : Check7.Text = "" : Check8.Text = ""
            Check9.Text = "" : Check10.Text = ""

            ' Only Check1..Check4 are loaded for this group; Check5..Check10 keep whatever state
            ' the previous group left, and are hidden, and their handlers have no mapping for this
            ' group, so that stale state never reaches CheckList.
            If CheckList(135) = True Then Check1.Checked = True Else Check1.Checked = False
            If CheckList(136) = True Then Check2.Checked = True Else Check2.Checked = False
            If CheckList(137) = True Then Check3.Checked = True Else Check3.Checked = False
            If CheckList(138) = True Then Check4.Checked = True Else Check4.Checked = False

            ' جدول العملات
        ElseIf MENU = List1.Items(4) Then

            Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True
            Check5.Visible = False : Check6.Visible = False : Check7.Visible = False : Check8.Visible = False
            Check9.Visible = False : Check10.Visible = False

            Check1.Text = "قراءة" : Check2.Text = "تعديل" : Check3.Text = "جديد" : Check4.Text = "حذف"
            Check5.Text = "" : Check6.Text = "" : Check7.Text = "" : Check8.Text = ""
            Check9.Text = "" : Check10.Text = ""

            If CheckList(139) = True Then Check1.Checked = True Else Check1.Checked = False
            If CheckList(140) = True Then Check2.Checked = True Else Check2.Checked = False
            If CheckList(141) = True Then Check3.Checked = True Else Check3.Checked = False
            If CheckList(142) = True Then Check4.Checked = True Else Check4.Checked = False

            ' جدول الاقسام
        ElseIf MENU = List1.Items(5) Then

            Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True
            Check5.Visible = False : Check6.Visible = False : Check7.Visible = False : Check8.Visible = False
            Check9.Visible = False : Check10.Visible = False

            Check1.Text = "قراءة" : Check2.Text = "تعديل" : Check3.Text = "جديد" : Check4.Text = "حذف"
            Check5.Text = "" : Check6.Text = "" : Check7.Text = "" : Check8.Text = ""
            Check9.Text = "" : Check10.Text = ""

            If CheckList(143) = True Then Check1.Checked = True Else Check1.Checked = False
            If CheckList(144) = True Then Check2.Checked = True Else Check2.Checked = False
            If CheckList(145) = True Then Check3.Checked = True Else Check3.Checked = False
            If CheckList(146) = True Then Check4.Checked = True Else Check4.Checked = False

            ' جدول الطاولات
        ElseIf MENU = List1.Items(6) Then

            Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True
            Check5.Visible = False : Check6.Visible = False : Check7.Visible = False : Check8.Visible = False
            Check9.Visible = False : Check10.Visible = False

            Check1.Text = "قراءة" : Check2.Text = "تعديل" : Check3.Text = "جديد" : Check4.Text = "حذف"
            Check5.Text = "" : Check6.Text = "" : Check7.Text = "" : Check8.Text = ""
            Check9.Text = "" : Check10.Text = ""

            If CheckList(147) = True Then Check1.Checked = True Else Check1.Checked = False
            If CheckList(148) = True Then Check2.Checked = True Else Check2.Checked = False
            If CheckList(149) = True Then Check3.Checked = True Else Check3.Checked = False
            If CheckList(150) = True Then Check4.Checked = True Else Check4.Checked = False

            ' تقارير حركة المواد
        ElseIf MENU = List1.Items(7) Then

            Check1.Visible = True : Check2.Visible = True : Check3.Visible = False : Check4.Visible = False
            Check5.Visible = False : Check6.Visible = False : Check7.Visible = False : Check8.Visible = False
            Check9.Visible = False : Check10.Visible = False

            Check1.Text = "إظهار" : Check2.Text = "طباعة" : Check3.Text = "" : Check4.Text = ""
            Check5.Text = "" : Check6.Text = "" : Check7.Text = "" : Check8.Text = ""
            Check9.Text = "" : Check10.Text = ""

            If CheckList(161) = True Then Check1.Checked = True Else Check1.Checked = False
            If CheckList(162) = True Then Check2.Checked = True Else Check2.Checked = False

            ' تقارير مختلفة للمواد
        ElseIf MENU = List1.Items(8) Then

            Check1.Visible = True : Check2.Visible = True : Check3.Visible = False : Check4.Visible = False
            Check5.Visible = False : Check6.Visible = False : Check7.Visible = False : Check8.Visible = False
            Check9.Visible = False : Check10.Visible = False

            Check1.Text = "إظهار" : Check2.Text = "طباعة" : Check3.Text = "" : Check4.Text = ""
            Check5.Text = "" : Check6.Text = "" : Check7.Text = "" : Check8.Text = ""
            Check9.Text = "" : Check10.Text = ""

            If CheckList(165) = True Then Check1.Checked = True Else Check1.Checked = False
            If CheckList(166) = True Then Check2.Checked = True Else Check2.Checked = False

        ElseIf MENU = List1.Items(9) Then

            Check1.Visible = True : Check2.Visible = False : Check3.Visible = False : Check4.Visible = False
            Check5.Visible = False : Check6.Visible = False : Check7.Visible = False : Check8.Visible = False
            Check9.Visible = False : Check10.Visible = False

            Check1.Text = "تمكين" : Check2.Text = "" : Check3.Text = "" : Check4.Text = ""
            Check5.Text = "" : Check6.Text = "" : Check7.Text = "" : Check8.Text = ""
            Check9.Text = "" : Check10.Text = ""

            ' Indices with no group here, such as 168, are only loaded, set by Check0 or CmdNew,
            ' and saved by S_Save.
            If CheckList(167) = True Then Check1.Checked = True Else Check1.Checked = False

        ElseIf MENU = List1.Items(10) Then

            Check1.Visible = True : Check2.Visible = False : Check3.Visible = False : Check4.Visible = False
            Check5.Visible = False : Check6.Visible = False : Check7.Visible = False : Check8.Visible = False
            Check9.Visible = False : Check10.Visible = False

            Check1.Text = "تمكين" : Check2.Text = "" : Check3.Text = "" : Check4.Text = ""
            Check5.Text = "" : Check6.Text = "" : Check7.Text = "" : Check8.Text = ""
            Check9.Text = "" : Check10.Text = ""

            If CheckList(169) = True Then Check1.Checked = True Else Check1.Checked = False

        End If

    End Sub
    ''' <summary>
    ''' Ticking the owner box grants every permission in both arrays and redraws the current group;
    ''' unticking only changes the caption and leaves all flags as they were.
    ''' </summary>
    Private Sub Check0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check0.CheckedChanged

        If Check0.Checked = True Then
            For z As Integer = 1 To 169
                CheckList(z) = True
            Next
            For z As Integer = 1 To 100
                ChkEmpList(z) = True
            Next
            ' Checks is called so the visible boxes show the newly set flags.
            Check0.Text = "مالك" : Call Checks()
        Else
            Check0.Text = "مستثمر"
        End If

    End Sub
    ''' <summary>
    ''' Each CheckN handler writes its box into the CheckList index that Checks loaded it from for
    ''' the current group, and both mappings must be changed together.
    ''' </summary>
    Private Sub Check1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check1.CheckedChanged
        Dim MENU As String = List1.Text
        If MENU = List1.Items(0) Then CheckList(1) = Check1.Checked
        If MENU = List1.Items(1) Then CheckList(11) = Check1.Checked
        If MENU = List1.Items(2) Then CheckList(101) = Check1.Checked
        If MENU = List1.Items(3) Then CheckList(135) = Check1.Checked
        If MENU = List1.Items(4) Then CheckList(139) = Check1.Checked
        If MENU = List1.Items(5) Then CheckList(143) = Check1.Checked
        If MENU = List1.Items(6) Then CheckList(147) = Check1.Checked
        If MENU = List1.Items(7) Then CheckList(161) = Check1.Checked
        If MENU = List1.Items(8) Then CheckList(165) = Check1.Checked
        If MENU = List1.Items(9) Then CheckList(167) = Check1.Checked
        If MENU = List1.Items(10) Then CheckList(169) = Check1.Checked
    End Sub
    Private Sub Check2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check2.CheckedChanged
        Dim MENU As String = List1.Text
        If MENU = List1.Items(0) Then CheckList(2) = Check2.Checked
        If MENU = List1.Items(1) Then CheckList(12) = Check2.Checked
        If MENU = List1.Items(2) Then CheckList(102) = Check2.Checked
        If MENU = List1.Items(3) Then CheckList(136) = Check2.Checked
        If MENU = List1.Items(4) Then CheckList(140) = Check2.Checked
        If MENU = List1.Items(5) Then CheckList(144) = Check2.Checked
        If MENU = List1.Items(6) Then CheckList(148) = Check2.Checked
        If MENU = List1.Items(7) Then CheckList(162) = Check2.Checked
        If MENU = List1.Items(8) Then CheckList(166) = Check2.Checked
    End Sub
    Private Sub Check3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check3.CheckedChanged
        Dim MENU As String = List1.Text
        If MENU = List1.Items(0) Then CheckList(3) = Check3.Checked
        If MENU = List1.Items(1) Then CheckList(13) = Check3.Checked
        If MENU = List1.Items(2) Then CheckList(103) = Check3.Checked
        If MENU = List1.Items(3) Then CheckList(137) = Check3.Checked
        If MENU = List1.Items(4) Then CheckList(141) = Check3.Checked
        If MENU = List1.Items(5) Then CheckList(145) = Check3.Checked
        If MENU = List1.Items(6) Then CheckList(149) = Check3.Checked
    End Sub
    Private Sub Check4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check4.CheckedChanged
        Dim MENU As String = List1.Text
        If MENU = List1.Items(0) Then CheckList(4) = Check4.Checked
        If MENU = List1.Items(1) Then CheckList(14) = Check4.Checked
        If MENU = List1.Items(2) Then CheckList(104) = Check4.Checked
        If MENU = List1.Items(3) Then CheckList(138) = Check4.Checked
        If MENU = List1.Items(4) Then CheckList(142) = Check4.Checked
        If MENU = List1.Items(5) Then CheckList(146) = Check4.Checked
        If MENU = List1.Items(6) Then CheckList(150) = Check4.Checked
    End Sub
    ''' <summary>
    ''' Check5..Check10 map only for groups 0..2, the only groups that show those boxes.
    ''' </summary>
    Private Sub Check5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check5.CheckedChanged
        Dim MENU As String = List1.Text
        If MENU = List1.Items(0) Then CheckList(5) = Check5.Checked
        If MENU = List1.Items(1) Then CheckList(15) = Check5.Checked
        If MENU = List1.Items(2) Then CheckList(105) = Check5.Checked
    End Sub
    Private Sub Check6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check6.CheckedChanged
        Dim MENU As String = List1.Text
        If MENU = List1.Items(0) Then CheckList(6) = Check6.Checked
        If MENU = List1.Items(1) Then CheckList(16) = Check6.Checked
        If MENU = List1.Items(2) Then CheckList(106) = Check6.Checked
    End Sub
    Private Sub Check7_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check7.CheckedChanged
        Dim MENU As String = List1.Text
        If MENU = List1.Items(0) Then CheckList(7) = Check7.Checked
        If MENU = List1.Items(1) Then CheckList(17) = Check7.Checked
        If MENU = List1.Items(2) Then CheckList(107) = Check7.Checked
    End Sub
    Private Sub Check8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check8.CheckedChanged
        Dim MENU As String = List1.Text
        If MENU = List1.Items(0) Then CheckList(8) = Check8.Checked
        If MENU = List1.Items(1) Then CheckList(18) = Check8.Checked
        If MENU = List1.Items(2) Then CheckList(108) = Check8.Checked
    End Sub
    Private Sub Check9_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check9.CheckedChanged
        Dim MENU As String = List1.Text
        If MENU = List1.Items(0) Then CheckList(9) = Check9.Checked
        If MENU = List1.Items(1) Then CheckList(19) = Check9.Checked
        If MENU = List1.Items(2) Then CheckList(109) = Check9.Checked
    End Sub
    Private Sub Check10_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check10.CheckedChanged
        Dim MENU As String = List1.Text
        If MENU = List1.Items(0) Then CheckList(10) = Check10.Checked
        If MENU = List1.Items(1) Then CheckList(20) = Check10.Checked
        If MENU = List1.Items(2) Then CheckList(110) = Check10.Checked
    End Sub
    ''' <summary>
    ''' Switching groups reloads the checkboxes from CheckList; unsaved edits are kept because every
    ''' tick has already been written to the array.
    ''' </summary>
    Private Sub List1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles List1.SelectedIndexChanged
        Call Checks()
    End Sub


    ''' <summary>
    ''' Loads the Users and Emp_Users rows for NumRec into the flag arrays. With Change True it also
    ''' loads the name, password and owner flag and empties both password boxes; with Change False
    ''' only the permissions are replaced, which is how Button1 copies them from another user.
    ''' </summary>
    Private Sub Read_Card(ByVal Change As Boolean)
        ' A missing row or column makes the reads fail silently: a flag that fails stays False
        ' from the clear below, and a field that fails keeps its previous value.
        On Error Resume Next
        ' Clearing first means no flag from the previously shown user survives a failed read.
        Array.Clear(CheckList, 0, CheckList.Length)
        Array.Clear(ChkEmpList, 0, ChkEmpList.Length)
        If DatabaseType = ServerType.DataSQL Then

            GSQLCmd.CommandText = "SELECT * FROM [Users] Where [Number] = " & NumRec
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If Change = True Then
                PassW = GDR("PassWord")
                UserName.Text = GDR("UserName")
                ' Assigning Code may fire Check0_CheckedChanged and set every flag True, but the
                ' column loops below run afterward and overwrite both arrays with the stored
                ' values.
                Check0.Checked = GDR("Code")
                OldPass.Clear()
                NewPass.Clear()
            End If
            For z As Integer = 1 To 169
                CheckList(z) = GDR("U" & Trim(Str(z)))
            Next
            GDR.Close()
            ' Emp_Users is read by the same Number key as Users, the link S_Save sets up for new
            ' users.
            GSQLCmd.CommandText = "SELECT * FROM [Emp_Users] Where [Number] = " & NumRec
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()

            For z As Integer = 1 To 100
                ChkEmpList(z) = GDR("U" & Trim(Str(z)))
            Next
            GDR.Close()
        ElseIf DatabaseType = ServerType.DataAccess Then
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
            For z As Integer = 1 To 169
                CheckList(z) = AccessDR("U" & Trim(Str(z)))
            Next
            AccessDR.Close()
            AccessCmd.CommandText = "SELECT * FROM [Emp_Users] Where [Number] = " & NumRec
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            For z As Integer = 1 To 100
                ChkEmpList(z) = AccessDR("U" & Trim(Str(z)))
            Next
            AccessDR.Close()
        ElseIf DatabaseType = ServerType.DataMySql Then


            ' The MySQL text omits the square brackets used by the other two providers.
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
            For z As Integer = 1 To 169
                CheckList(z) = MyDR("U" & Trim(Str(z)))
            Next
            MyDR.Close()
            MySQLCmd.CommandText = "SELECT * FROM Emp_Users Where Number = " & NumRec
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            For z As Integer = 1 To 100
                ChkEmpList(z) = MyDR("U" & Trim(Str(z)))
            Next
            MyDR.Close()
        End If

        ' When Change is True, OldPass was just cleared, so this decides with an empty entry
        ' whether NewPass starts enabled.
        If Pass_Check(OldPass.Text, PassW) Then
            Label2.Enabled = True
            NewPass.Enabled = True
        Else
            Label2.Enabled = False
            NewPass.Enabled = False
        End If

        If Check0.Checked = True Then
            Check0.Text = "مالك"
        Else
            Check0.Text = "مستثمر"
        End If
        ' Checks is called explicitly because setting SelectedIndex to a value it already has
        ' raises no SelectedIndexChanged.
        List1.SelectedIndex = 0
        Call Checks()
    End Sub

    ''' <summary>
    ''' Maps the chosen name to its record Number through the parallel List_Id and loads that user
    ''' fully.
    ''' </summary>
    Private Sub Users_List_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Users_List.SelectedIndexChanged
        ' Index -1 occurs while the list is being cleared or has no selection.
        If Users_List.SelectedIndex < 0 Then Exit Sub
        List_Id.SelectedIndex = Users_List.SelectedIndex
        NumRec = List_Id.Items(List_Id.SelectedIndex)
        Call Read_Card(True)
    End Sub

    ''' <summary>
    ''' Prepares a blank user with every permission granted and the owner box ticked; NumRec 0 makes
    ''' the next S_Save insert new rows.
    ''' </summary>
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        NumRec = 0 : PassW = ""
        UserName.Clear()
        ' If Check0 was unticked, this fires its handler, which also sets all flags True before
        ' the loops below do the same.
        Check0.Checked = True
        OldPass.Clear()
        NewPass.Clear()
        For z As Integer = 1 To 169
            CheckList(z) = True
        Next
        For z As Integer = 1 To 100
            ChkEmpList(z) = True
        Next
        ' The new-password box is opened directly because a new user has no old password to
        ' verify.
        Label2.Enabled = True
        NewPass.Enabled = True
        List1.SelectedIndex = 0
        Call Checks()
        UserName.Focus()
    End Sub

    ''' <summary>
    ''' After saving, the list is rebuilt and the first user is selected; since clearing left the
    ''' index at -1, setting 0 fires the selection handler and reloads that user, not the one just
    ''' saved.
    ''' </summary>
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click

        Call S_Save()
        Call Read_Users()
        Users_List.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Removes the current user's rows from all four tables that S_Save fills, keyed by the same
    ''' Number.
    ''' </summary>
    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        Dim Ms As Integer
        ' The record in Users_Number cannot be deleted from here.
        If NumRec = Users_Number Then
            MsgBox("! لا تستطيع حذف هذا المستثمر", MsgBoxStyle.Exclamation, STitle)
            Exit Sub
        End If
        If NumRec <> 0 Then
            ' The global Users_Check(1) decides whether a Yes/No confirmation is shown; without it
            ' the deletion proceeds as if Yes had been chosen.
            If Users_Check(1) = True Then
                Ms = MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle)
            Else
                ' 6 is the value of vbYes, so the test below passes.
                Ms = 6
            End If
            If Ms = vbYes Then
                Data_Delete("Users", " Where [Number] = " & NumRec)
                Data_Delete("Constants", " Where [Number] = " & NumRec)
                Data_Delete("Others", " Where [Number] = " & NumRec)
                Data_Delete("Emp_Users", " Where [Number] = " & NumRec)
                Call Read_Users()
                Users_List.SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the permissions of a user picked in FrmUserA into this form while keeping the edited
    ''' user's identity.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim frm As New FrmUserA

        If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

            ' NumRec is swapped only for the duration of Read_Card and restored through the global
            ' T_NumRec, so a later save still targets the user being edited.
            T_NumRec = NumRec
            frm.List_Id.SelectedIndex = frm.List1.SelectedIndex
            ' Same parallel-list lookup as Users_List_SelectedIndexChanged, applied to the
            ' dialog's own lists.
            NumRec = frm.List_Id.Items(frm.List_Id.SelectedIndex)

            ' False keeps the current name, password and owner box, replacing only the two flag
            ' arrays and the visible checkboxes.
            Call Read_Card(False)

            NumRec = T_NumRec

        End If
    End Sub

    ''' <summary>
    ''' When Users_Check(3) is set, the user is asked whether to save before closing; otherwise the
    ''' form closes at once.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim st As Integer
        If Users_Check(3) Then
            ' The style adds 2 + 1 + 32 = 35, whose button part 3 is YesNoCancel, so the answers
            ' are vbYes (6), vbNo (7) or vbCancel (2): Cancel stays, Yes saves then closes, and No
            ' closes without saving.
            st = MsgBox(LMessage(17), MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel + MsgBoxStyle.Question, STitle)
            If st = vbCancel Then Exit Sub
            If st = vbYes Then S_Save()
            Me.Close()
        Else
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Keyboard shortcuts act by focusing a button and sending Enter, so each one goes through that
    ''' button's Click handler and its checks.
    ''' </summary>
    Private Sub FrmDORLEZO2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
            Exit Sub
        End If

        ' F10 saves only while CmdSave is enabled.
        If e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        End If

    End Sub
    ''' <summary>
    ''' Filling the list and selecting the first entry loads that user through the selection
    ''' handler; this needs at least one Users row, because index 0 cannot be set on an empty list.
    ''' </summary>
    Private Sub FrmDORLEZO2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Read_Users()
        Users_List.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' NewPass and its label are usable only while the typed old password passes Pass_Check against
    ''' the stored value.
    ''' </summary>
    Private Sub OldPass_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OldPass.TextChanged
        If Pass_Check(OldPass.Text, PassW) Then
            Label2.Enabled = True
            NewPass.Enabled = True
        Else
            Label2.Enabled = False
            NewPass.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Blocks the apostrophe in the name and both password boxes; S_Save also doubles it when
    ''' building SQL.
    ''' </summary>
    Private Sub UserName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NewPass.KeyPress, UserName.KeyPress, OldPass.KeyPress
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
End Class
