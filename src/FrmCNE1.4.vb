Imports Crystal_Report_CS
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common


Partial Public Class FrmCNE1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the settings form from record NumRec of Constants, Others and Emp_Users, then from the
    ''' numbered ACC_T entries. Under On Error Resume Next a failing statement is skipped and the
    ''' next one runs. A missing row or column therefore leaves that control or array slot with its
    ''' earlier value.
    ''' </summary>
    Private Sub Read_Card()
        '------------------------------
        On Error Resume Next

        ' Cleared first, so that if reading Code1 fails the box shows nothing rather than the
        ' previous record's code.
        Code1.Text = ""
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim m As Integer
        Dim n As Integer
        ' 0, 1 and 2 select the SQL Server, Access and MySQL commands. The three branches read the
        ' same columns in the same order and must be changed together. The MySQL queries drop the
        ' square brackets around names.
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "SELECT * FROM [Constants] Where [Number] = " & NumRec
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()

            'Users_Check:
            For i = 0 To 39
                ' Columns are Check0 to Check39. Str puts a leading space before a non-negative
                ' number, so Trim is needed: Str(7) is " 7", which gives "Check7".
                Users_Check(i) = GDR("Check" & Trim(Str(i)))
            Next i
            Kind.Text = To_English(GDR("Kind"))
            SGroup.Text = GDR("SGroup")
            Stock.Text = GDR("Stock")
            Digits.Text = GDR("Digits")
            Money.Text = GDR("Money")

            Money1.Text = GDR("SalePriceE")
            SalePriceE.Text = To_English(GDR("SalePrice"))
            PurPriceE.Text = To_English(GDR("PurPrice"))

            ' Only slots 1, 2, 3 and 13 of ListNum are set here.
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
            ' Closed before the command runs its next query, so no reader from the previous query
            ' is still open.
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
            '----------------------
            'Use Emp:
            GSQLCmd.CommandText = "SELECT * FROM [Emp_Users] Where [Number] = " & NumRec
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            For k = 1 To 100
                ' Columns U1 to U100 fill Users_EmpChk(1) to Users_EmpChk(100); slot 0 is not set
                ' here.
                Users_EmpChk(k) = GDR("U" & Convert.ToString(k))
            Next
            GDR.Close()

        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "SELECT * FROM [Constants] Where [Number] = " & NumRec
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()

            'Users_Check:
            For j = 0 To 39
                Users_Check(j) = AccessDR("Check" & Trim(Str(j)))
            Next j
            Kind.Text = To_English(AccessDR("Kind"))
            SGroup.Text = AccessDR("SGroup")
            Stock.Text = AccessDR("Stock")
            Digits.Text = AccessDR("Digits")
            Money.Text = AccessDR("Money")

            Money1.Text = AccessDR("SalePriceE")
            SalePriceE.Text = To_English(AccessDR("SalePrice"))
            PurPriceE.Text = To_English(AccessDR("PurPrice"))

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
            '----------------------
            'Use Emp:
            AccessCmd.CommandText = "SELECT * FROM [Emp_Users] Where [Number] = " & NumRec
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            For l = 1 To 100
                Users_EmpChk(l) = AccessDR("U" & Convert.ToString(l))
            Next
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "SELECT * FROM Constants Where Number = " & NumRec
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()

            'Users_Check:
            For m = 0 To 39
                Users_Check(m) = MyDR("Check" & Trim(Str(m)))
            Next m
            Kind.Text = To_English(MyDR("Kind"))
            SGroup.Text = MyDR("SGroup")
            Stock.Text = MyDR("Stock")
            Digits.Text = MyDR("Digits")
            Money.Text = MyDR("Money")

            Money1.Text = MyDR("SalePriceE")
            SalePriceE.Text = To_English(MyDR("SalePrice"))
            PurPriceE.Text = To_English(MyDR("PurPrice"))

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
            '----------------------
            'Use Emp:
            MySQLCmd.CommandText = "SELECT * FROM Emp_Users Where Number = " & NumRec
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            For n = 1 To 100
                Users_EmpChk(n) = MyDR("U" & Convert.ToString(n))
            Next
            MyDR.Close()
        End If

        ' Each first argument selects one ACC_T entry. The Users_ACC_T_ values copied into
        ' controls further down come from these calls, so those assignments must stay after them.
        Read_ACC_T(1, Users_ACC_T_Num1, Users_ACC_T_Note1, ACC_T_NumDoc1.Text, ACC_T_Amount1.Text)
        Read_ACC_T(2, Users_ACC_T_Num2, ACC_T_Note2.Text, ACC_T_NumDoc2.Text, Users_ACC_T_Amount2)
        Read_ACC_T(3, Users_ACC_T_Num3, ACC_T_Note3.Text, ACC_T_NumDoc3.Text, Users_ACC_T_Scale_Type)

        Read_ACC_T(4, 0, ACC_T_Note4.Text, ACC_T_NumDoc4.Text, Users_ACC_T_BarCode1)

        Read_ACC_T(5, Users_ACC_T_Num5, Users_ACC_T_Note5, "", ACC_T_Amount5.Text)
        Read_ACC_T(6, Users_ACC_T_Num6, Users_ACC_T_Note6, ACC_T_NumDoc6.Text, ACC_T_Amount6.Text)

        Read_ACC_T(7, Users_ACC_T_Num7, ACC_T_Users_Header0.Text, "", Users_ACC_T_BarCode2)
        Read_ACC_T(8, 0, ACC_T_Users_Header1.Text, "", Users_ACC_T_BarCode3)

        Read_ACC_T(9, Users_ACC_T_Year, ACC_T_Users_Header2.Text, "", Users_ACC_T_BarCode4)
        Read_ACC_T(10, Users_ACC_T_InvDigit, ACC_T_Users_Header3.Text, txtUsers_ACC_T_Part.Text, 0)
        Read_ACC_T(11, 0, ACC_T_Users_Header4.Text, "", Users_ACC_T_BarCode5)
        Read_ACC_T(12, 0, ACC_T_Users_Footer0.Text, "", Users_ACC_T_BarCode6)

        Read_ACC_T(13, Users_ACC_T_ACC_A, ACC_T_Users_Footer1.Text, "", 0)
        Read_ACC_T(14, 0, ACC_T_Users_Footer2.Text, "", Users_ACC_T_BarCode7)
        Read_ACC_T(15, 0, ACC_T_Users_Footer3.Text, "", 0)
        Read_ACC_T(16, 0, ACC_T_Users_Footer4.Text, "", 0)

        Read_ACC_T(20, 0, txtUsers_ACC_T_FromPassword.Text, txtUsers_ACC_T_FromEmail.Text, 0)
        Read_ACC_T(21, 0, txtUsers_ACC_T_ToEmail.Text, Users_ACC_T_EmailType, 0)


        ACC_T_Num7.Text = Users_ACC_T_Num7
        ACC_T_Amount2.Text = Users_ACC_T_Amount2
        txtUsers_ACC_T_ACC_A.Text = Users_ACC_T_ACC_A
        txtUsers_ACC_T_Year.Text = Users_ACC_T_Year
        txtUsers_ACC_T_InvDigit.Text = Users_ACC_T_InvDigit

        '---
        If Users_ACC_T_EmailType = "Outlook" Then Option1.Checked = True Else Option2.Checked = True
        txtUsers_ACC_T_BarCode1.Text = Users_ACC_T_BarCode1
        txtUsers_ACC_T_BarCode2.Text = Users_ACC_T_BarCode2
        txtUsers_ACC_T_BarCode3.Text = Users_ACC_T_BarCode3
        txtUsers_ACC_T_BarCode4.Text = Users_ACC_T_BarCode4
        txtUsers_ACC_T_BarCode5.Text = Users_ACC_T_BarCode5
        txtUsers_ACC_T_BarCode6.Text = Users_ACC_T_BarCode6
        txtUsers_ACC_T_BarCode7.Text = Users_ACC_T_BarCode7

        ' Only 0 and 1 are handled. Any other value leaves both radio buttons as they were. The
        ' same holds for the scale type below.
        If Users_ACC_T_ScreenType = 0 Then
            ScreenType1.Checked = True
        End If
        If Users_ACC_T_ScreenType = 1 Then
            ScreenType2.Checked = True
        End If
        If Users_ACC_T_Scale_Type = 0 Then
            txtUsers_ACC_T_Scale_Type1.Checked = True
        End If
        If Users_ACC_T_Scale_Type = 1 Then
            txtUsers_ACC_T_Scale_Type2.Checked = True
        End If
        '------------------------
        Read_ACC_T(22, Users_ACC_T_Pole, txtUsers_ACC_T_WelcomeText.Text, txtUsers_ACC_T_ComPort.Text, 0)
        ' Users_ACC_T_Pole and Users_ACC_T_MaxChar, read in this block, are shown further down, so
        ' these calls must run before those lines.
        Read_ACC_T(23, Users_ACC_T_MaxChar, txtUsers_ACC_T_AmountDueText.Text, txtUsers_ACC_T_Currency.Text, 0)
        Read_ACC_T(24, 0, txtUsers_ACC_T_TotalText.Text, "", Users_ACC_T_ScreenType)
        Read_ACC_T(25, 0, txtUsers_ACC_T_ChangeText.Text, txtUsers_ACC_T_BaudRate.Text, 0)

        '--------------------
        If Users_ACC_T_Num1 = 0 Then ACC_T_Num1.Checked = False Else ACC_T_Num1.Checked = True
        ' A nonzero number turns the matching box on and 0 turns it off. For the notes, any text
        ' turns the box on and "" turns it off.
        If Users_ACC_T_Num5 = 0 Then ACC_T_Num5.Checked = False Else ACC_T_Num5.Checked = True
        If Users_ACC_T_Num6 = 0 Then ACC_T_Num6.Checked = False Else ACC_T_Num6.Checked = True
        '----
        If Users_ACC_T_Note5 = "" Then ACC_T_Note5.Checked = False Else ACC_T_Note5.Checked = True
        If Users_ACC_T_Note6 = "" Then ACC_T_Note6.Checked = False Else ACC_T_Note6.Checked = True
        txtUsers_ACC_T_MaxChar.Text = Users_ACC_T_MaxChar

        If Users_ACC_T_Pole = 0 Then txtUsers_ACC_T_Pole.Checked = False Else txtUsers_ACC_T_Pole.Checked = True

        '----------------------
        Check0.Checked = Users_Check(0)
        ' Only flags that have their own check box are set here. The other Users_Check flags are
        ' shown as items of List1 below.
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
        '-----
        Check99.Checked = Users_EmpChk(99)

        '---
        List1.SetItemChecked(0, Users_EmpChk(96))
        ' List1 item positions map to a mix of Users_Check and Users_EmpChk flags in no numeric
        ' order. Reordering the list's items changes which flag each item shows. The list needs at
        ' least 33 items for indexes 0 to 32.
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
        ' Item 26 follows the number of ACC_T entry 2, not a flag. Item 29 likewise follows the
        ' note of entry 1, checked when it holds any text.
        If Users_ACC_T_Num2 = 0 Then
            List1.SetItemChecked(26, False)
        Else
            List1.SetItemChecked(26, True)
        End If
        List1.SetItemChecked(27, Users_Check(16))
        List1.SetItemChecked(28, Users_Check(25))

        If Users_ACC_T_Note1 = "" Then
            List1.SetItemChecked(29, False)
        Else
            List1.SetItemChecked(29, True)
        End If

        List1.SetItemChecked(30, Users_EmpChk(93))
        List1.SetItemChecked(31, Users_Check(35))
        List1.SetItemChecked(32, Users_Check(9))
        '------------------------------
    End Sub

End Class
