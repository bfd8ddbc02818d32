Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.SQLite
Imports System.Net.Mail

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Public Class FrmDORLEZO1
    Inherits System.Windows.Forms.Form

    Private Sub Read_Card()
        ' Every failing statement below is skipped and the next one runs. A missing row, a missing
        ' column or a NULL value leaves that control or variable with whatever it held before, and
        ' no error is reported.
        On Error Resume Next

        ' Code1 is cleared first, so it reads empty whenever its own assignment further down
        ' fails.
        Code1.Text = ""

        Dim XX As Integer

        ' The three branches read the same tables and columns into the same targets. A column
        ' added or renamed in one branch must be changed in all three. Any other DatabaseType
        ' reads no tables, but the Read_ACC_T calls below still run.
        If DatabaseType = 0 Then
            'SQL
            GSQLCmd.CommandText = "SELECT * FROM [Constants] Where [Number] = " & NumRec
            GDR = GSQLCmd.ExecuteReader
            ' The result of Read() is not checked. If no row matches, every field access below
            ' throws, is skipped, and the controls keep their earlier values.
            GDR.Read()

            ' Str puts a leading space before a non-negative number: Str(5) gives " 5". Trim
            ' removes it, so the column name becomes "Check5".
            For XX = 0 To 39
                Users_Check(XX) = GDR("Check" & Trim(Str(XX)))
            Next XX

            ' A NULL column cannot be converted to String, so that assignment is skipped and the
            ' box keeps its old text.
            Kind.Text = GDR("Kind")
            SGroup.Text = GDR("SGroup")
            Stock.Text = GDR("Stock")
            Digits.Text = GDR("Digits")
            Money.Text = GDR("Money")
            Money1.Text = GDR("SalePriceE")
            SalePrice.Text = GDR("SalePrice")
            PurPrice.Text = GDR("PurPrice")
            ListNum(1) = GDR("NumCode1")
            ListNum(2) = GDR("NumCode2")
            ListNum(3) = GDR("NumCode3")
            ListNum(13) = GDR("NumCode13")
            Code1.Text = GDR("Code1")
            Name1.Text = GDR("Name1")
            Code3.Text = GDR("Code3")
            Name3.Text = GDR("Name3")
            Code13.Text = GDR("Code13")
            Name13.Text = GDR("Name13")
            Title1.Text = GDR("Title1")
            Title2.Text = GDR("Title2")
            Title3.Text = GDR("Title3")
            GDR.Close()

            GSQLCmd.CommandText = "SELECT * FROM [Others] Where [Number] = " & NumRec
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            Text01.Text = GDR("Text01")
            Text02.Text = GDR("Text02")
            Text03.Text = GDR("Text03")
            Text04.Text = GDR("Text04")
            Text05.Text = GDR("Text05")
            Text06.Text = GDR("Text06")
            GDR.Close()

            GSQLCmd.CommandText = "SELECT * FROM [Emp_Users] Where [Number] = " & NumRec
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            For XX = 1 To 100
                ' Convert.ToString adds no leading space, so 7 gives "U7". The table must have
                ' columns U1 to U100.
                Users_EmpChk(XX) = GDR("U" & Convert.ToString(XX))
            Next XX
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            'ACCESS
            AccessCmd.CommandText = "SELECT * FROM [Constants] Where [Number] = " & NumRec
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()

            For XX = 0 To 39
                Users_Check(XX) = AccessDR("Check" & Trim(Str(XX)))
            Next XX

            Kind.Text = AccessDR("Kind")
            SGroup.Text = AccessDR("SGroup")
            Stock.Text = AccessDR("Stock")
            Digits.Text = AccessDR("Digits")
            Money.Text = AccessDR("Money")
            Money1.Text = AccessDR("SalePriceE")
            SalePrice.Text = AccessDR("SalePrice")
            PurPrice.Text = AccessDR("PurPrice")
            ListNum(1) = AccessDR("NumCode1")
            ListNum(2) = AccessDR("NumCode2")
            ListNum(3) = AccessDR("NumCode3")
            ListNum(13) = AccessDR("NumCode13")
            Code1.Text = AccessDR("Code1")
            Name1.Text = AccessDR("Name1")
            Code3.Text = AccessDR("Code3")
            Name3.Text = AccessDR("Name3")
            Code13.Text = AccessDR("Code13")
            Name13.Text = AccessDR("Name13")
            Title1.Text = AccessDR("Title1")
            Title2.Text = AccessDR("Title2")
            Title3.Text = AccessDR("Title3")
            AccessDR.Close()

            AccessCmd.CommandText = "SELECT * FROM [Others] Where [Number] = " & NumRec
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            Text01.Text = AccessDR("Text01")
            Text02.Text = AccessDR("Text02")
            Text03.Text = AccessDR("Text03")
            Text04.Text = AccessDR("Text04")
            Text05.Text = AccessDR("Text05")
            Text06.Text = AccessDR("Text06")
            AccessDR.Close()

            AccessCmd.CommandText = "SELECT * FROM [Emp_Users] Where [Number] = " & NumRec
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            For XX = 1 To 100
                Users_EmpChk(XX) = AccessDR("U" & Convert.ToString(XX))
            Next XX
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            'MySQL
            MySQLCmd.CommandText = "SELECT * FROM Constants Where Number = " & NumRec
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()

            For XX = 0 To 39
                Users_Check(XX) = MyDR("Check" & Trim(Str(XX)))
            Next XX

            Kind.Text = MyDR("Kind")
            SGroup.Text = MyDR("SGroup")
            Stock.Text = MyDR("Stock")
            Digits.Text = MyDR("Digits")
            Money.Text = MyDR("Money")
            Money1.Text = MyDR("SalePriceE")
            SalePrice.Text = MyDR("SalePrice")
            PurPrice.Text = MyDR("PurPrice")
            ListNum(1) = MyDR("NumCode1")
            ListNum(2) = MyDR("NumCode2")
            ListNum(3) = MyDR("NumCode3")
            ListNum(13) = MyDR("NumCode13")
            Code1.Text = MyDR("Code1")
            Name1.Text = MyDR("Name1")
            Code3.Text = MyDR("Code3")
            Name3.Text = MyDR("Name3")
            Code13.Text = MyDR("Code13")
            Name13.Text = MyDR("Name13")
            Title1.Text = MyDR("Title1")
            Title2.Text = MyDR("Title2")
            Title3.Text = MyDR("Title3")
            MyDR.Close()

            MySQLCmd.CommandText = "SELECT * FROM Others Where Number = " & NumRec
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            Text01.Text = MyDR("Text01")
            Text02.Text = MyDR("Text02")
            Text03.Text = MyDR("Text03")
            Text04.Text = MyDR("Text04")
            Text05.Text = MyDR("Text05")
            Text06.Text = MyDR("Text06")
            MyDR.Close()

            MySQLCmd.CommandText = "SELECT * FROM Emp_Users Where Number = " & NumRec
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            For XX = 1 To 100
                Users_EmpChk(XX) = MyDR("U" & Convert.ToString(XX))
            Next XX
            MyDR.Close()
        End If

        ' Arguments written as a literal 0 or "" carry no value back to this form.
        Call Read_ACC_T(1, Users_ACC_T_Num1, Users_ACC_T_Note1, ACC_T_NumDoc1.Text, ACC_T_Amount1.Text)
        Call Read_ACC_T(2, Users_ACC_T_Num2, ACC_T_Note2.Text, ACC_T_NumDoc2.Text, Users_ACC_T_Amount2)
        Call Read_ACC_T(3, Users_ACC_T_Num3, ACC_T_Note3.Text, ACC_T_NumDoc3.Text, Users_ACC_T_Scale_Type)

        Call Read_ACC_T(4, 0, ACC_T_Note4.Text, ACC_T_NumDoc4.Text, Users_ACC_T_BarCode1)

        Call Read_ACC_T(5, Users_ACC_T_Num5, Users_ACC_T_Note5, "", ACC_T_Amount5.Text)
        Call Read_ACC_T(6, Users_ACC_T_Num6, Users_ACC_T_Note6, ACC_T_NumDoc6.Text, ACC_T_Amount6.Text)
        Call Read_ACC_T(7, Users_ACC_T_Num7, ACC_T_Users_Header0.Text, "", Users_ACC_T_BarCode2)
        Call Read_ACC_T(8, 0, ACC_T_Users_Header1.Text, "", Users_ACC_T_BarCode3)
        Call Read_ACC_T(9, Users_ACC_T_Year, ACC_T_Users_Header2.Text, "", Users_ACC_T_BarCode4)

        Call Read_ACC_T(10, Users_ACC_T_InvDigit, ACC_T_Users_Header3.Text, txtUsers_ACC_T_Part.Text, 0)
        Call Read_ACC_T(11, 0, ACC_T_Users_Header4.Text, "", Users_ACC_T_BarCode5)

        Call Read_ACC_T(12, 0, ACC_T_Users_Footer0.Text, "", Users_ACC_T_BarCode6)
        Call Read_ACC_T(13, Users_ACC_T_ACC_A, ACC_T_Users_Footer1.Text, "", 0)
        Call Read_ACC_T(14, 0, ACC_T_Users_Footer2.Text, "", Users_ACC_T_BarCode7)
        Call Read_ACC_T(15, 0, ACC_T_Users_Footer3.Text, "", 0)
        Call Read_ACC_T(16, 0, ACC_T_Users_Footer4.Text, "", 0)

        Call Read_ACC_T(20, 0, txtUsers_ACC_T_FromPassword.Text, txtUsers_ACC_T_FromEmail.Text, 0)
        Call Read_ACC_T(21, 0, txtUsers_ACC_T_ToEmail.Text, Users_ACC_T_EmailType, 0)

        ' These copies come after the Read_ACC_T calls that take the same variables, so they show
        ' whatever those calls leave in them.
        ACC_T_Num7.Text = Users_ACC_T_Num7
        ACC_T_Amount2.Text = Users_ACC_T_Amount2
        txtUsers_ACC_T_ACC_A.Text = Users_ACC_T_ACC_A
        txtUsers_ACC_T_Year.Text = Users_ACC_T_Year
        txtUsers_ACC_T_InvDigit.Text = Users_ACC_T_InvDigit

        ' The comparison is exact and case-sensitive. Any other text, including an empty string,
        ' selects Option2.
        If Users_ACC_T_EmailType = "Outlook" Then
            Option1.Checked = True
        Else
            Option2.Checked = True
        End If

        txtUsers_ACC_T_BarCode1.Text = Users_ACC_T_BarCode1
        txtUsers_ACC_T_BarCode2.Text = Users_ACC_T_BarCode2
        txtUsers_ACC_T_BarCode3.Text = Users_ACC_T_BarCode3
        txtUsers_ACC_T_BarCode4.Text = Users_ACC_T_BarCode4
        txtUsers_ACC_T_BarCode5.Text = Users_ACC_T_BarCode5
        txtUsers_ACC_T_BarCode6.Text = Users_ACC_T_BarCode6
        txtUsers_ACC_T_BarCode7.Text = Users_ACC_T_BarCode7

        ' A value other than 0 or 1 checks neither radio button, and both keep their previous
        ' state.
        If Users_ACC_T_ScreenType = 0 Then ScreenType1.Checked = True
        If Users_ACC_T_ScreenType = 1 Then ScreenType2.Checked = True

        If Users_ACC_T_Scale_Type = 0 Then txtUsers_ACC_T_Scale_Type1.Checked = True
        If Users_ACC_T_Scale_Type = 1 Then txtUsers_ACC_T_Scale_Type2.Checked = True

        Call Read_ACC_T(22, Users_ACC_T_Pole, txtUsers_ACC_T_WelcomeText.Text, txtUsers_ACC_T_ComPort.Text, 0)
        Call Read_ACC_T(23, Users_ACC_T_MaxChar, txtUsers_ACC_T_AmountDueText.Text, txtUsers_ACC_T_Currency.Text, 0)
        Call Read_ACC_T(24, 0, txtUsers_ACC_T_TotalText.Text, "", Users_ACC_T_ScreenType)
        Call Read_ACC_T(25, 0, txtUsers_ACC_T_ChangeText.Text, txtUsers_ACC_T_BaudRate.Text, 0)

        ' Any nonzero value checks the box, not only 1.
        If Users_ACC_T_Num1 = 0 Then ACC_T_Num1.Checked = False Else ACC_T_Num1.Checked = True

        If Users_ACC_T_Num5 = 0 Then ACC_T_Num5.Checked = False Else ACC_T_Num5.Checked = True

        If Users_ACC_T_Num6 = 0 Then ACC_T_Num6.Checked = False Else ACC_T_Num6.Checked = True

        ' In VB, Nothing = "" is True, so a Nothing string also leaves the box unchecked.
        If Users_ACC_T_Note5 = "" Then ACC_T_Note5.Checked = False Else ACC_T_Note5.Checked = True

        If Users_ACC_T_Note6 = "" Then ACC_T_Note6.Checked = False Else ACC_T_Note6.Checked = True

        txtUsers_ACC_T_MaxChar.Text = Users_ACC_T_MaxChar

        If Users_ACC_T_Pole = 0 Then txtUsers_ACC_T_Pole.Checked = False Else txtUsers_ACC_T_Pole.Checked = True

        ' Only some Users_Check slots are bound to checkboxes here. Check99 takes its value from
        ' the employee flags, not from Users_Check.
        Check0.Checked = Users_Check(0)
        Check1.Checked = Users_Check(1)
        Check2.Checked = Users_Check(2)
        Check3.Checked = Users_Check(3)
        Check4.Checked = Users_Check(4)
        Check5.Checked = Users_Check(5)
        Check6.Checked = Users_Check(6)
        Check7.Checked = Users_Check(7)
        Check8.Checked = Users_Check(8)
        Check10.Checked = Users_Check(10)
        Check15.Checked = Users_Check(15)
        Check21.Checked = Users_Check(21)
        Check22.Checked = Users_Check(22)
        Check26.Checked = Users_Check(26)
        Check28.Checked = Users_Check(28)
        Check29.Checked = Users_Check(29)
        Check33.Checked = Users_Check(33)
        Check99.Checked = Users_EmpChk(99)

        ' Each List1 position is tied to one flag by its index. Reordering or inserting items in
        ' List1 moves flags onto the wrong items. List1 needs at least 33 items, because an index
        ' out of range throws and is silently skipped.
        List1.SetItemChecked(0, Users_EmpChk(96))
        List1.SetItemChecked(1, Users_EmpChk(95))
        List1.SetItemChecked(2, Users_Check(19))
        List1.SetItemChecked(3, Users_EmpChk(91))
        List1.SetItemChecked(4, Users_Check(17))
        List1.SetItemChecked(5, Users_Check(20))
        List1.SetItemChecked(6, Users_EmpChk(81))
        List1.SetItemChecked(7, Users_EmpChk(82))
        List1.SetItemChecked(8, Users_EmpChk(83))
        List1.SetItemChecked(9, Users_EmpChk(85))
        List1.SetItemChecked(10, Users_Check(24))
        List1.SetItemChecked(11, Users_EmpChk(84))
        List1.SetItemChecked(12, Users_EmpChk(87))
        List1.SetItemChecked(13, Users_Check(30))
        List1.SetItemChecked(14, Users_Check(34))
        List1.SetItemChecked(15, Users_EmpChk(90))
        List1.SetItemChecked(16, Users_Check(14))
        List1.SetItemChecked(17, Users_Check(13))
        List1.SetItemChecked(18, Users_Check(12))
        List1.SetItemChecked(19, Users_Check(36))
        List1.SetItemChecked(20, Users_Check(23))
        List1.SetItemChecked(21, Users_EmpChk(86))
        List1.SetItemChecked(22, Users_EmpChk(92))
        List1.SetItemChecked(23, Users_EmpChk(97))

        List1.SetItemChecked(24, Users_Check(32))
        List1.SetItemChecked(25, Users_Check(27))
        ' Item 26 is checked for any nonzero Users_ACC_T_Num2, not for a flag in the arrays.
        If Users_ACC_T_Num2 = 0 Then List1.SetItemChecked(26, False) Else List1.SetItemChecked(26, True)

        List1.SetItemChecked(27, Users_Check(16))
        List1.SetItemChecked(28, Users_Check(25))
        ' Item 29 is checked when Users_ACC_T_Note1 holds any text.
        If Users_ACC_T_Note1 = "" Then List1.SetItemChecked(29, False) Else List1.SetItemChecked(29, True)

        List1.SetItemChecked(30, Users_EmpChk(93))
        List1.SetItemChecked(31, Users_Check(35))
        List1.SetItemChecked(32, Users_Check(9))

    End Sub


End Class
