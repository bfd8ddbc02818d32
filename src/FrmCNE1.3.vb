Partial Public Class FrmCNE1
    Inherits System.Windows.Forms.Form

    Private Shared Function SqlText(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        Return Value.Replace("'", "''")
    End Function

    Private Sub S_Save()
        Open_Net()
        Data_UpDate("Constants", "[Check0] = " & Change_To_String(Check0.Checked) & _
        ", [Check1] = " & Change_To_String(Check1.Checked) & ", [Check2] = " & Change_To_String(Check2.Checked) & _
        ", [Check3] = " & Change_To_String(Check3.Checked) & ", [Check4] = " & Change_To_String(Check4.Checked) & _
        ", [Check5] = " & Change_To_String(Check5.Checked) & ", [Check6] = " & Change_To_String(Check6.Checked) & _
        ", [Check7] = " & Change_To_String(Check7.Checked) & ", [Check8] = " & Change_To_String(Check8.Checked) & _
        ", [Check9] = " & Change_To_String(List1.GetItemChecked(32)) & ", [Check10] = " & Change_To_String(Check10.Checked) & _
        ", [Check12] = " & Change_To_String(List1.GetItemChecked(18)) & ", [Check13] = " & Change_To_String(List1.GetItemChecked(17)) & _
        ", [Check14] = " & Change_To_String(List1.GetItemChecked(16)) & ", [Check15] = " & Change_To_String(Check15.Checked) & _
        ", [Check16] = " & Change_To_String(List1.GetItemChecked(27)) & ", [Check17] = " & Change_To_String(List1.GetItemChecked(4)) & _
        ", [Check19] = " & Change_To_String(List1.GetItemChecked(2)) & ", [Check20] = " & Change_To_String(List1.GetItemChecked(5)) & _
        ", [Check21] = " & Change_To_String(Check21.Checked) & ", [Check22] = " & Change_To_String(Check22.Checked) & _
        ", [Check23] = " & Change_To_String(List1.GetItemChecked(20)) & ", [Check24] = " & Change_To_String(List1.GetItemChecked(10)) & _
        ", [Check25] = " & Change_To_String(List1.GetItemChecked(28)) & ", [Check26] = " & Change_To_String(Check26.Checked) & _
        ", [Check27] = " & Change_To_String(List1.GetItemChecked(25)) & ", [Check28] = " & Change_To_String(Check28.Checked) & _
        ", [Check29] = " & Change_To_String(Check29.Checked) & ", [Check30] = " & Change_To_String(List1.GetItemChecked(13)) & _
        ", [Check32] = " & Change_To_String(List1.GetItemChecked(24)) & ", [Check33] = " & Change_To_String(Check33.Checked) & _
        ", [Check34] = " & Change_To_String(List1.GetItemChecked(14)) & ", [Check35] = " & Change_To_String(List1.GetItemChecked(31)) & _
        ", [Check36] = " & Change_To_String(List1.GetItemChecked(19)) & _
        ", [Kind] = '" & SqlText(To_Arabic(Kind.Text)) & "', [SGroup] = '" & SqlText(SGroup.Text) & "', [Stock] = '" & SqlText(Stock.Text) & _
        "', [Money] = '" & SqlText(Money.Text) & "', [Digits] = " & Val(Digits.Text) & _
        ", [SalePrice] = '" & SqlText(To_Arabic(SalePriceE.Text)) & "', [SalePriceE] = '" & SqlText(Money1.Text) & "', [PurPrice] = '" & SqlText(To_Arabic(PurPriceE.Text)) & _
        "', [Code1] = '" & SqlText(Code1.Text) & "', [Name1] = '" & SqlText(Name1.Text) & _
        "', [Code13] = '" & SqlText(Code13.Text) & "', [Name13] = '" & SqlText(Name13.Text) & _
        "', [Code3] = '" & SqlText(Code3.Text) & "', [Name3] = '" & SqlText(Name3.Text) & _
        "', [NumCode1] = " & ListNum(1) & ", [NumCode2] = " & ListNum(2) & ", [NumCode3] = " & ListNum(3) & _
        ", [NumCode13] = " & ListNum(13) & _
        ", [Title1] = '" & SqlText(Title1.Text) & "', [Title2] = '" & SqlText(Title2.Text) & "', [Title3] = '" & SqlText(Title3.Text) & "'", _
        " Where [Number] = " & NumRec)
        Data_UpDate("Others", "[Text01] = '" & SqlText(Text01.Text) & _
        "', [Text02] = '" & SqlText(Text02.Text) & "', [Text03] = '" & SqlText(Text03.Text) & _
        "', [Text04] = '" & SqlText(Text04.Text) & _
        "', [Text05] = '" & SqlText(Text05.Text) & _
        "', [Text06] = '" & SqlText(Text06.Text) & "'", _
        " Where [Number] = " & NumRec)
        Data_UpDate("Emp_Users", "[U81] = " & Change_To_String(List1.GetItemChecked(6)) & _
        ", [U82] = " & Change_To_String(List1.GetItemChecked(7)) & ", [U83] = " & Change_To_String(List1.GetItemChecked(8)) & _
        ", [U84] = " & Change_To_String(List1.GetItemChecked(11)) & ", [U85] = " & Change_To_String(List1.GetItemChecked(9)) & _
        ", [U86] = " & Change_To_String(List1.GetItemChecked(21)) & ", [U87] = " & Change_To_String(List1.GetItemChecked(12)) & _
        ", [U90] = " & Change_To_String(List1.GetItemChecked(15)) & _
        ", [U91] = " & Change_To_String(List1.GetItemChecked(3)) & ", [U92] = " & Change_To_String(List1.GetItemChecked(22)) & _
        ", [U93] = " & Change_To_String(List1.GetItemChecked(30)) & _
        ", [U95] = " & Change_To_String(List1.GetItemChecked(1)) & ", [U96] = " & Change_To_String(List1.GetItemChecked(0)) & _
        ", [U97] = " & Change_To_String(List1.GetItemChecked(23)) & _
        ", [U99] = " & Change_To_String(Check99.Checked), _
        " Where [Number] = " & NumRec)
        Dim A1, A2, A3 As String, N1, N2, N5, N6 As Integer
        A1 = "" : A2 = "" : A3 = ""
        If ACC_T_Num1.Checked = True Then N1 = 1 Else N1 = 0
        If List1.GetItemChecked(26) = True Then N2 = 1 Else N2 = 0
        If ACC_T_Num5.Checked = True Then N5 = 1 Else N5 = 0
        If ACC_T_Num6.Checked = True Then N6 = 1 Else N6 = 0
        If List1.GetItemChecked(29) = True Then A1 = "X"
        If ACC_T_Note5.Checked = True Then A2 = "X"
        If ACC_T_Note6.Checked = True Then A3 = "X"
        Data_UpDate("ACC_T", "[Num] = " & N1 & ", [Note] = '" & A1 & _
        "', [NumDoc] = '" & SqlText(ACC_T_NumDoc1.Text) & "', [Amount] = " & Val(ACC_T_Amount1.Text), " Where [Number] = 1")
        Data_UpDate("ACC_T", "[Num] = " & N2 & ", [Note] = '" & SqlText(ACC_T_Note2.Text) & _
        "', [NumDoc] = '" & SqlText(ACC_T_NumDoc2.Text) & "', [Amount] = " & Val(ACC_T_Amount2.Text), " Where [Number] = 2")
        If txtUsers_ACC_T_Scale_Type1.Checked = True Then
            Data_UpDate("ACC_T", "[Amount] = 0, [Num] = " & Users_ACC_T_Num3 & _
            ", [Note] = '" & SqlText(ACC_T_Note3.Text) & "', [NumDoc] = '" & SqlText(ACC_T_NumDoc3.Text) & "'", " Where [Number] = 3")
        Else
            Data_UpDate("ACC_T", "[Amount] = 1, [Num] = " & Users_ACC_T_Num3 & _
            ", [Note] = '" & SqlText(ACC_T_Note3.Text) & "', [NumDoc] = '" & SqlText(ACC_T_NumDoc3.Text) & "'", " Where [Number] = 3")
        End If
        Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode1.Text) & _
        ", [Note] = '" & SqlText(ACC_T_Note4.Text) & "', [NumDoc] = '" & SqlText(ACC_T_NumDoc4.Text) & "'", " Where [Number] = 4")
        Data_UpDate("ACC_T", "[Num] = " & N5 & ", [Note] = '" & A2 & _
        "', [Amount] = " & Val(ACC_T_Amount5.Text), " Where [Number] = 5")
        Data_UpDate("ACC_T", "[Num] = " & N6 & _
        ", [Note] = '" & A3 & "', [Amount] = " & Val(ACC_T_Amount6.Text) & ", [NumDoc] = '" & SqlText(ACC_T_NumDoc6.Text) & "'", " Where [Number] = 6")
        Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode2.Text) & _
        ", [Num] = " & Val(ACC_T_Num7.Text) & ", [Note] = '" & SqlText(ACC_T_Users_Header0.Text) & "'", " Where [Number] = 7")
        Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode3.Text) & _
        ", [Note] = '" & SqlText(ACC_T_Users_Header1.Text) & "'", " Where [Number] = 8")
        Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode4.Text) & _
        ", [Num] = " & Val(txtUsers_ACC_T_Year.Text) & ", [Note] = '" & SqlText(ACC_T_Users_Header2.Text) & "'", " Where [Number] = 9")
        Data_UpDate("ACC_T", "[NumDoc] = '" & SqlText(txtUsers_ACC_T_Part.Text) & "', [Num] = " & Val(txtUsers_ACC_T_InvDigit.Text) & _
        ", [Note] = '" & SqlText(ACC_T_Users_Header3.Text) & "'", " Where [Number] = 10")
        Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode5.Text) & _
        ", [Note] = '" & SqlText(ACC_T_Users_Header4.Text) & "'", " Where [Number] = 11")
        Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode6.Text) & _
        ", [Note] = '" & SqlText(ACC_T_Users_Footer0.Text) & "'", " Where [Number] = 12")
        Data_UpDate("ACC_T", "[Num] = " & Val(txtUsers_ACC_T_ACC_A.Text) & _
        ", [Note] = '" & SqlText(ACC_T_Users_Footer1.Text) & "'", " Where [Number] = 13")
        Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode7.Text) & _
        ", [Note] = '" & SqlText(ACC_T_Users_Footer2.Text) & "'", " Where [Number] = 14")
        Data_UpDate("ACC_T", "[Note] = '" & SqlText(ACC_T_Users_Footer3.Text) & "'", " Where [Number] = 15")
        Data_UpDate("ACC_T", "[Note] = '" & SqlText(ACC_T_Users_Footer4.Text) & "'", " Where [Number] = 16")
        Data_UpDate("ACC_T", "[Note] = '" & SqlText(txtUsers_ACC_T_FromPassword.Text) & _
        "', [NumDoc] = '" & SqlText(txtUsers_ACC_T_FromEmail.Text) & "'", " Where [Number] = 20")
        If Option1.Checked = True Then
            Data_UpDate("ACC_T", "[Note] = '" & SqlText(txtUsers_ACC_T_ToEmail.Text) & _
            "', [NumDoc] = 'Outlook'", " Where [Number] = 21")
        Else
            Data_UpDate("ACC_T", "[Note] = '" & SqlText(txtUsers_ACC_T_ToEmail.Text) & _
            "', [NumDoc] = 'GMail'", " Where [Number] = 21")
        End If
        If txtUsers_ACC_T_Pole.Checked = True Then
            Data_UpDate("ACC_T", "[Note] = '" & SqlText(txtUsers_ACC_T_WelcomeText.Text) & _
        "', [NumDoc] = '" & SqlText(txtUsers_ACC_T_ComPort.Text) & "', [Num] = 1", " Where [Number] = 22")
        Else
            Data_UpDate("ACC_T", "[Note] = '" & SqlText(txtUsers_ACC_T_WelcomeText.Text) & _
        "', [NumDoc] = '" & SqlText(txtUsers_ACC_T_ComPort.Text) & "', [Num] = 0", " Where [Number] = 22")
        End If
        Data_UpDate("ACC_T", "[Note] = '" & SqlText(txtUsers_ACC_T_AmountDueText.Text) & _
        "', [NumDoc] = '" & SqlText(txtUsers_ACC_T_Currency.Text) & _
        "', [Num] = " & Val(txtUsers_ACC_T_MaxChar.Text), " Where [Number] = 23")
        If ScreenType1.Checked = True Then
            Data_UpDate("ACC_T", "[Amount] = 0, [Note] = '" & SqlText(txtUsers_ACC_T_TotalText.Text) & "'", " Where [Number] = 24")
        Else
            Data_UpDate("ACC_T", "[Amount] = 1, [Note] = '" & SqlText(txtUsers_ACC_T_TotalText.Text) & "'", " Where [Number] = 24")
        End If
        Data_UpDate("ACC_T", "[NumDoc] = '" & SqlText(txtUsers_ACC_T_BaudRate.Text) & _
        "', [Note] = '" & SqlText(txtUsers_ACC_T_ChangeText.Text) & "'", " Where [Number] = 25")

        Close_Net()
        Read_Constants()

        Users_EmpChk(81) = List1.GetItemChecked(6)
        Users_EmpChk(82) = List1.GetItemChecked(7)
        Users_EmpChk(83) = List1.GetItemChecked(8)
        Users_EmpChk(84) = List1.GetItemChecked(11)
        Users_EmpChk(85) = List1.GetItemChecked(9)
        Users_EmpChk(86) = List1.GetItemChecked(21)
        Users_EmpChk(87) = List1.GetItemChecked(12)
        Users_EmpChk(90) = List1.GetItemChecked(15)
        Users_EmpChk(91) = List1.GetItemChecked(3)
        Users_EmpChk(92) = List1.GetItemChecked(22)
        Users_EmpChk(93) = List1.GetItemChecked(30)
        Users_EmpChk(95) = List1.GetItemChecked(1)
        Users_EmpChk(96) = List1.GetItemChecked(0)
        Users_EmpChk(97) = List1.GetItemChecked(23)
        Users_EmpChk(99) = Check99.Checked
    End Sub
End Class
