Partial Public Class FrmDORLEZO1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes every setting on this form back to the database, then reloads the constants and
    ''' refreshes the current user's in-memory permissions so the new values apply without
    ''' restarting.
    ''' </summary>
    Private Sub S_Save()
        Open_Net()
        ' Many List1 items map to Check and U columns in no sequential order (item 32 goes to
        ' Check9, item 18 to Check12). Inserting, removing or reordering List1 items changes which
        ' column each box writes. Text values have single quotes doubled so they stay inside the
        ' SQL string literal. Val reads only the leading number and always uses '.' as the decimal
        ' point: "3x" gives 3, "abc" gives 0, and "12,5" gives 12.
        Data_UpDate("Constants", "[Check0] = " & Change_To_String(Check0.Checked) & ", [Check1] = " & Change_To_String(Check1.Checked) & ", [Check2] = " & Change_To_String(Check2.Checked) & ", [Check3] = " & Change_To_String(Check3.Checked) & ", [Check4] = " & Change_To_String(Check4.Checked) & ", [Check5] = " & Change_To_String(Check5.Checked) & ", [Check6] = " & Change_To_String(Check6.Checked) & ", [Check7] = " & Change_To_String(Check7.Checked) & ", [Check8] = " & Change_To_String(Check8.Checked) & ", [Check9] = " & Change_To_String(List1.GetItemChecked(32)) & ", [Check10] = " & Change_To_String(Check10.Checked) & ", [Check12] = " & Change_To_String(List1.GetItemChecked(18)) & ", [Check13] = " & Change_To_String(List1.GetItemChecked(17)) & ", [Check14] = " & Change_To_String(List1.GetItemChecked(16)) & ", [Check15] = " & Change_To_String(Check15.Checked) & ", [Check16] = " & Change_To_String(List1.GetItemChecked(27)) & ", [Check17] = " & Change_To_String(List1.GetItemChecked(4)) & ", [Check19] = " & Change_To_String(List1.GetItemChecked(2)) & ", [Check20] = " & Change_To_String(List1.GetItemChecked(5)) & ", [Check21] = " & Change_To_String(Check21.Checked) & ", [Check22] = " & Change_To_String(Check22.Checked) & ", [Check23] = " & Change_To_String(List1.GetItemChecked(20)) & ", [Check24] = " & Change_To_String(List1.GetItemChecked(10)) & ", [Check25] = " & Change_To_String(List1.GetItemChecked(28)) & ", [Check26] = " & Change_To_String(Check26.Checked) & ", [Check27] = " & Change_To_String(List1.GetItemChecked(25)) & ", [Check28] = " & Change_To_String(Check28.Checked) & ", [Check29] = " & Change_To_String(Check29.Checked) & ", [Check30] = " & Change_To_String(List1.GetItemChecked(13)) & ", [Check32] = " & Change_To_String(List1.GetItemChecked(24)) & ", [Check33] = " & Change_To_String(Check33.Checked) & ", [Check34] = " & Change_To_String(List1.GetItemChecked(14)) & ", [Check35] = " & Change_To_String(List1.GetItemChecked(31)) & ", [Check36] = " & Change_To_String(List1.GetItemChecked(19)) & ", [Kind] = '" & Replace(Kind.Text, "'", "''") & "', [SGroup] = '" & Replace(SGroup.Text, "'", "''") & "', [Stock] = '" & Replace(Stock.Text, "'", "''") & "', [Money] = '" & Replace(Money.Text, "'", "''") & "', [Digits] = " & Val(Digits.Text) & ", [SalePrice] = '" & Replace(SalePrice.Text, "'", "''") & "', [SalePriceE] = '" & Replace(Money1.Text, "'", "''") & "', [PurPrice] = '" & Replace(PurPrice.Text, "'", "''") & "', [Code1] = '" & Replace(Code1.Text, "'", "''") & "', [Name1] = '" & Replace(Name1.Text, "'", "''") & "', [Code13] = '" & Replace(Code13.Text, "'", "''") & "', [Name13] = '" & Replace(Name13.Text, "'", "''") & "', [Code3] = '" & Replace(Code3.Text, "'", "''") & "', [Name3] = '" & Replace(Name3.Text, "'", "''") & "', [NumCode1] = " & ListNum(1) & ", [NumCode2] = " & ListNum(2) & ", [NumCode3] = " & ListNum(3) & ", [NumCode13] = " & ListNum(13) & ", [Title1] = '" & Replace(Title1.Text, "'", "''") & "', [Title2] = '" & Replace(Title2.Text, "'", "''") & "', [Title3] = '" & Replace(Title3.Text, "'", "''") & "'", " Where [Number] = " & NumRec)
        Data_UpDate("Others", "[Text01] = '" & Replace(Text01.Text, "'", "''") & "', [Text02] = '" & Replace(Text02.Text, "'", "''") & "', [Text03] = '" & Replace(Text03.Text, "'", "''") & "', [Text04] = '" & Replace(Text04.Text, "'", "''") & "', [Text05] = '" & Replace(Text05.Text, "'", "''") & "', [Text06] = '" & Replace(Text06.Text, "'", "''") & "'", " Where [Number] = " & NumRec)

        ' These List1 indices must match the Users_EmpChk assignments after the reload, or the
        ' saved and in-memory permissions will disagree.
        Data_UpDate("Emp_Users", "[U81] = " & Change_To_String(List1.GetItemChecked(6)) & ", [U82] = " & Change_To_String(List1.GetItemChecked(7)) & ", [U83] = " & Change_To_String(List1.GetItemChecked(8)) & ", [U84] = " & Change_To_String(List1.GetItemChecked(11)) & ", [U85] = " & Change_To_String(List1.GetItemChecked(9)) & ", [U86] = " & Change_To_String(List1.GetItemChecked(21)) & ", [U87] = " & Change_To_String(List1.GetItemChecked(12)) & ", [U90] = " & Change_To_String(List1.GetItemChecked(15)) & ", [U91] = " & Change_To_String(List1.GetItemChecked(3)) & ", [U92] = " & Change_To_String(List1.GetItemChecked(22)) & ", [U93] = " & Change_To_String(List1.GetItemChecked(30)) & ", [U95] = " & Change_To_String(List1.GetItemChecked(1)) & ", [U96] = " & Change_To_String(List1.GetItemChecked(0)) & ", [U97] = " & Change_To_String(List1.GetItemChecked(23)) & ", [U99] = " & Change_To_String(Check99.Checked), " Where [Number] = " & NumRec)
        ' ACC_T stores its flags as 1/0 in Num and as "X" or empty in Note, so the checkboxes are
        ' converted here first.
        Dim AccNote As String = "", AccNote5 As String = "", AccNote6 As String = "", U1 As Integer, U9 As Integer, U11 As Integer, U12 As Integer
        If ACC_T_Num1.Checked = True Then U1 = 1 Else U1 = 0
        ' List1 items 26 and 29 feed ACC_T rows 2 and 1, not Constants or Emp_Users.
        If List1.GetItemChecked(26) = True Then U9 = 1 Else U9 = 0
        If ACC_T_Num5.Checked = True Then U11 = 1 Else U11 = 0
        If ACC_T_Num6.Checked = True Then U12 = 1 Else U12 = 0
        If List1.GetItemChecked(29) = True Then AccNote = "X"
        If ACC_T_Note5.Checked = True Then AccNote5 = "X"
        If ACC_T_Note6.Checked = True Then AccNote6 = "X"
        ' Each ACC_T row is addressed by a fixed Number and packs unrelated settings into Num,
        ' Note, NumDoc and Amount. Each statement updates only the columns it lists and leaves the
        ' others unchanged.
        Data_UpDate("ACC_T", "[Num] = " & U1 & ", [Note] = '" & AccNote & "', [NumDoc] = '" & Replace(ACC_T_NumDoc1.Text, "'", "''") & "', [Amount] = " & Val(ACC_T_Amount1.Text), " Where [Number] = 1")
        Data_UpDate("ACC_T", "[Num] = " & U9 & ", [Note] = '" & Replace(ACC_T_Note2.Text, "'", "''") & "', [NumDoc] = '" & Replace(ACC_T_NumDoc2.Text, "'", "''") & "', [Amount] = " & Val(ACC_T_Amount2.Text), " Where [Number] = 2")
        ' Row 3 stores the scale type in Amount: 0 when Scale_Type1 is checked, 1 otherwise. Num
        ' is written from Users_ACC_T_Num3, not from a control on this form.
        If txtUsers_ACC_T_Scale_Type1.Checked = True Then
            Data_UpDate("ACC_T", "[Amount] = 0, [Num] = " & Users_ACC_T_Num3 & ", [Note] = '" & Replace(ACC_T_Note3.Text, "'", "''") & "', [NumDoc] = '" & Replace(ACC_T_NumDoc3.Text, "'", "''") & "'", " Where [Number] = 3")
        Else
            Data_UpDate("ACC_T", "[Amount] = 1, [Num] = " & Users_ACC_T_Num3 & ", [Note] = '" & Replace(ACC_T_Note3.Text, "'", "''") & "', [NumDoc] = '" & Replace(ACC_T_NumDoc3.Text, "'", "''") & "'", " Where [Number] = 3")
        End If
        ' The barcode setup fields go into Amount of rows 4, 7, 8, 9, 11, 12 and 14 through Val,
        ' so an empty or non-numeric entry is stored as 0.
        Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode1.Text) & ", [Note] = '" & Replace(ACC_T_Note4.Text, "'", "''") & "', [NumDoc] = '" & Replace(ACC_T_NumDoc4.Text, "'", "''") & "'", " Where [Number] = 4")
        Data_UpDate("ACC_T", "[Num] = " & U11 & ", [Note] = '" & AccNote5 & "', [Amount] = " & Val(ACC_T_Amount5.Text), " Where [Number] = 5")
        Data_UpDate("ACC_T", "[Num] = " & U12 & ", [Note] = '" & AccNote6 & "', [Amount] = " & Val(ACC_T_Amount6.Text) & ", [NumDoc] = '" & Replace(ACC_T_NumDoc6.Text, "'", "''") & "'", " Where [Number] = 6")
        Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode2.Text) & ", [Num] = " & Val(ACC_T_Num7.Text) & ", [Note] = '" & Replace(ACC_T_Users_Header0.Text, "'", "''") & "'", " Where [Number] = 7")
        Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode3.Text) & ", [Note] = '" & Replace(ACC_T_Users_Header1.Text, "'", "''") & "'", " Where [Number] = 8")
        ' Row 9 Num takes the year field through Val, so "2k" becomes 2.
        Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode4.Text) & ", [Num] = " & Val(txtUsers_ACC_T_Year.Text) & ", [Note] = '" & Replace(ACC_T_Users_Header2.Text, "'", "''") & "'", " Where [Number] = 9")
        ' Part is kept as text in NumDoc, while the invoice digit count goes through Val into Num.
        Data_UpDate("ACC_T", "[NumDoc] = '" & Replace(txtUsers_ACC_T_Part.Text, "'", "''") & "', [Num] = " & Val(txtUsers_ACC_T_InvDigit.Text) & ", [Note] = '" & Replace(ACC_T_Users_Header3.Text, "'", "''") & "'", " Where [Number] = 10")
        Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode5.Text) & ", [Note] = '" & Replace(ACC_T_Users_Header4.Text, "'", "''") & "'", " Where [Number] = 11")
        Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode6.Text) & ", [Note] = '" & Replace(ACC_T_Users_Footer0.Text, "'", "''") & "'", " Where [Number] = 12")
        Data_UpDate("ACC_T", "[Num] = " & Val(txtUsers_ACC_T_ACC_A.Text) & ", [Note] = '" & Replace(ACC_T_Users_Footer1.Text, "'", "''") & "'", " Where [Number] = 13")
        ' BarCode7 is a ComboBox, and only the number at the start of its text is stored.
        Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode7.Text) & ", [Note] = '" & Replace(ACC_T_Users_Footer2.Text, "'", "''") & "'", " Where [Number] = 14")
        Data_UpDate("ACC_T", "[Note] = '" & Replace(ACC_T_Users_Footer3.Text, "'", "''") & "'", " Where [Number] = 15")
        Data_UpDate("ACC_T", "[Note] = '" & Replace(ACC_T_Users_Footer4.Text, "'", "''") & "'", " Where [Number] = 16")
        ' Row 20 holds the sending account: the password in Note and the address in NumDoc.
        Data_UpDate("ACC_T", "[Note] = '" & Replace(txtUsers_ACC_T_FromPassword.Text, "'", "''") & "', [NumDoc] = '" & Replace(txtUsers_ACC_T_FromEmail.Text, "'", "''") & "'", " Where [Number] = 20")
        ' Row 21 NumDoc gets the literal 'Outlook' when Option1 is checked and 'GMail' in every
        ' other case. The recipient address in Note is saved either way.
        If Option1.Checked = True Then
            Data_UpDate("ACC_T", "[Note] = '" & Replace(txtUsers_ACC_T_ToEmail.Text, "'", "''") & "', [NumDoc] = 'Outlook'", " Where [Number] = 21")
        Else
            Data_UpDate("ACC_T", "[Note] = '" & Replace(txtUsers_ACC_T_ToEmail.Text, "'", "''") & "', [NumDoc] = 'GMail'", " Where [Number] = 21")
        End If
        ' Row 22 Num is 1 when the pole display is enabled, 0 otherwise. The welcome text and COM
        ' port are saved in both cases.
        If txtUsers_ACC_T_Pole.Checked = True Then
            Data_UpDate("ACC_T", "[Note] = '" & Replace(txtUsers_ACC_T_WelcomeText.Text, "'", "''") & "', [NumDoc] = '" & Replace(txtUsers_ACC_T_ComPort.Text, "'", "''") & "', [Num] = 1", " Where [Number] = 22")
        Else
            Data_UpDate("ACC_T", "[Note] = '" & Replace(txtUsers_ACC_T_WelcomeText.Text, "'", "''") & "', [NumDoc] = '" & Replace(txtUsers_ACC_T_ComPort.Text, "'", "''") & "', [Num] = 0", " Where [Number] = 22")
        End If
        ' Row 23 Num holds the maximum number of characters. An empty box is stored as 0.
        Data_UpDate("ACC_T", "[Note] = '" & Replace(txtUsers_ACC_T_AmountDueText.Text, "'", "''") & "', [NumDoc] = '" & Replace(txtUsers_ACC_T_Currency.Text, "'", "''") & "', [Num] = " & Val(txtUsers_ACC_T_MaxChar.Text), " Where [Number] = 23")
        ' Row 24 stores the screen type in Amount: 0 when ScreenType1 is checked, 1 otherwise.
        If ScreenType1.Checked = True Then
            Data_UpDate("ACC_T", "[Amount] = 0, [Note] = '" & Replace(txtUsers_ACC_T_TotalText.Text, "'", "''") & "'", " Where [Number] = 24")
        Else
            Data_UpDate("ACC_T", "[Amount] = 1, [Note] = '" & Replace(txtUsers_ACC_T_TotalText.Text, "'", "''") & "'", " Where [Number] = 24")
        End If
        ' The baud rate is stored as text in NumDoc without going through Val, so whatever is
        ' typed is kept as is.
        Data_UpDate("ACC_T", "[NumDoc] = '" & Replace(txtUsers_ACC_T_BaudRate.Text, "'", "''") & "', [Note] = '" & Replace(txtUsers_ACC_T_ChangeText.Text, "'", "''") & "'", " Where [Number] = 25")
        Close_Net()
        ' Constants are reloaded only after every update above has been issued, so the reload sees
        ' the values just saved.
        Read_Constants()
        ' These mirror the Emp_Users update with the same List1 indices, so the current session
        ' uses the new permissions without reading them back.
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
