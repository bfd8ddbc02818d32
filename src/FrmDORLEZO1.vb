' Edits one user's settings in the POS database and stores a second group of values in fixed ACC_T
' rows. Read_Users fills a visible user list and a hidden list of record numbers in the same
' order. Picking a user sets NumRec, and Read_Card loads that user's Constants, Others and
' Emp_Users rows into the controls and into the shared Users_Check and Users_EmpChk arrays. It
' then loads the ACC_T rows through Read_ACC_T. S_Save writes everything back with Data_UpDate,
' reloads the constants and refreshes Users_EmpChk. Every load and save branches on DatabaseType,
' with 0, 1 and 2 handled.
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.SQLite
Imports System.Net.Mail
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports POS.Module2
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmDORLEZO1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Child components are released only on an explicit dispose; the base dispose runs in
        ' Finally so it happens even if releasing them throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Private WithEvents ACC_T_NumDoc6 As System.Windows.Forms.TextBox
    Private WithEvents Check5 As System.Windows.Forms.CheckBox
    Private WithEvents ACC_T_Amount6 As System.Windows.Forms.TextBox
    Private WithEvents Label47 As System.Windows.Forms.Label
    Private WithEvents Label48 As System.Windows.Forms.Label
    Private WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Private WithEvents Check7 As System.Windows.Forms.CheckBox
    Private WithEvents ACC_T_Amount5 As System.Windows.Forms.TextBox
    Private WithEvents Label46 As System.Windows.Forms.Label
    Private WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents Label41 As System.Windows.Forms.Label
    Private WithEvents ACC_T_Note2 As System.Windows.Forms.TextBox
    Private WithEvents Check26 As System.Windows.Forms.CheckBox
    Private WithEvents Label42 As System.Windows.Forms.Label
    Private WithEvents Label43 As System.Windows.Forms.Label
    Private WithEvents ACC_T_NumDoc2 As System.Windows.Forms.TextBox
    Private WithEvents ACC_T_Note3 As System.Windows.Forms.TextBox
    Private WithEvents ACC_T_NumDoc3 As System.Windows.Forms.TextBox
    Private WithEvents Label44 As System.Windows.Forms.Label
    Private WithEvents ACC_T_Note4 As System.Windows.Forms.TextBox
    Private WithEvents ACC_T_NumDoc4 As System.Windows.Forms.TextBox
    Private WithEvents ACC_T_Amount1 As System.Windows.Forms.TextBox
    Private WithEvents Label45 As System.Windows.Forms.Label
    Private WithEvents ACC_T_Num6 As System.Windows.Forms.CheckBox
    Private WithEvents ACC_T_Num5 As System.Windows.Forms.CheckBox
    Private WithEvents ACC_T_Num1 As System.Windows.Forms.CheckBox
    Private WithEvents ACC_T_Users_Footer4 As System.Windows.Forms.TextBox
    Private WithEvents ACC_T_Users_Footer3 As System.Windows.Forms.TextBox
    Private WithEvents ACC_T_Users_Footer2 As System.Windows.Forms.TextBox
    Private WithEvents ACC_T_Users_Footer1 As System.Windows.Forms.TextBox
    Private WithEvents ACC_T_Users_Footer0 As System.Windows.Forms.TextBox
    Private WithEvents Label50 As System.Windows.Forms.Label
    Private WithEvents ACC_T_Users_Header4 As System.Windows.Forms.TextBox
    Private WithEvents ACC_T_Users_Header3 As System.Windows.Forms.TextBox
    Private WithEvents ACC_T_Users_Header2 As System.Windows.Forms.TextBox
    Private WithEvents ACC_T_Users_Header1 As System.Windows.Forms.TextBox
    Private WithEvents ACC_T_Users_Header0 As System.Windows.Forms.TextBox
    Private WithEvents Label49 As System.Windows.Forms.Label
    Private WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents ACC_T_NumDoc1 As System.Windows.Forms.TextBox
    Private WithEvents Check8 As System.Windows.Forms.CheckBox
    Private WithEvents ACC_T_Note6 As System.Windows.Forms.CheckBox
    Private WithEvents ACC_T_Note5 As System.Windows.Forms.CheckBox
    Private WithEvents txtUsers_ACC_T_InvDigit As System.Windows.Forms.TextBox
    Private WithEvents txtUsers_ACC_T_Year As System.Windows.Forms.TextBox
    Private WithEvents Label64 As System.Windows.Forms.Label
    Private WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Private WithEvents List1 As System.Windows.Forms.CheckedListBox
    Private WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Private WithEvents Label59 As System.Windows.Forms.Label
    Private WithEvents Option2 As System.Windows.Forms.RadioButton
    Private WithEvents Option1 As System.Windows.Forms.RadioButton
    Private WithEvents Label60 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_ToEmail As System.Windows.Forms.TextBox
    Private WithEvents Label61 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_FromPassword As System.Windows.Forms.TextBox
    Private WithEvents Label62 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_FromEmail As System.Windows.Forms.TextBox
    Private WithEvents Label63 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_Currency As System.Windows.Forms.TextBox
    Private WithEvents Label58 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_ChangeText As System.Windows.Forms.TextBox
    Private WithEvents Label57 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_TotalText As System.Windows.Forms.TextBox
    Private WithEvents Label56 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_AmountDueText As System.Windows.Forms.TextBox
    Private WithEvents Label55 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_WelcomeText As System.Windows.Forms.TextBox
    Private WithEvents Label54 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_ComPort As System.Windows.Forms.TextBox
    Private WithEvents Label52 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_MaxChar As System.Windows.Forms.TextBox
    Private WithEvents Label53 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_Pole As System.Windows.Forms.CheckBox
    Private WithEvents Check15 As System.Windows.Forms.CheckBox
    Private WithEvents Button1 As System.Windows.Forms.Button
    Private WithEvents txtUsers_ACC_T_ACC_A As System.Windows.Forms.TextBox
    Private WithEvents txtUsers_ACC_T_Part As System.Windows.Forms.TextBox
    Private WithEvents Label6 As System.Windows.Forms.Label
    Private WithEvents Text06 As System.Windows.Forms.TextBox
    Private WithEvents Name1 As System.Windows.Forms.TextBox
    Private WithEvents Name13 As System.Windows.Forms.TextBox
    Private WithEvents Code13 As System.Windows.Forms.TextBox
    Private WithEvents Label11 As System.Windows.Forms.Label
    Private WithEvents ACC_T_Num7 As System.Windows.Forms.ComboBox
    Private WithEvents Check99 As System.Windows.Forms.CheckBox
    Private WithEvents Name3 As System.Windows.Forms.TextBox
    Private WithEvents Code3 As System.Windows.Forms.TextBox
    Private WithEvents Label28 As System.Windows.Forms.Label
    Private WithEvents Label7 As System.Windows.Forms.Label
    Private WithEvents ACC_T_Amount2 As System.Windows.Forms.TextBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Private WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Private WithEvents Label10 As System.Windows.Forms.Label
    Private WithEvents Label14 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_BarCode7 As System.Windows.Forms.ComboBox
    Private WithEvents Label16 As System.Windows.Forms.Label
    Private WithEvents Label17 As System.Windows.Forms.Label
    Private WithEvents Label19 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_BarCode6 As System.Windows.Forms.TextBox
    Private WithEvents txtUsers_ACC_T_BarCode5 As System.Windows.Forms.TextBox
    Private WithEvents Label21 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_BarCode4 As System.Windows.Forms.TextBox
    Private WithEvents txtUsers_ACC_T_BarCode3 As System.Windows.Forms.TextBox
    Private WithEvents Label23 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_BarCode2 As System.Windows.Forms.TextBox
    Private WithEvents txtUsers_ACC_T_BarCode1 As System.Windows.Forms.TextBox
    Private WithEvents Label65 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_Scale_Type2 As System.Windows.Forms.RadioButton
    Private WithEvents txtUsers_ACC_T_Scale_Type1 As System.Windows.Forms.RadioButton
    Private WithEvents Label66 As System.Windows.Forms.Label
    Private WithEvents txtUsers_ACC_T_BaudRate As System.Windows.Forms.TextBox
    Private WithEvents Label25 As System.Windows.Forms.Label
    Private WithEvents ScreenType2 As System.Windows.Forms.RadioButton
    Private WithEvents ScreenType1 As System.Windows.Forms.RadioButton
    Private WithEvents Label68 As System.Windows.Forms.Label

    ''' <summary>
    ''' Shared form state: NumRec is the Number of the user whose Constants, Others and Emp_Users
    ''' rows are shown and saved, and it stays 0 until a user is picked. ListNum keeps the NumCode1,
    ''' NumCode2, NumCode3 and NumCode13 values between load and save. List_Id is never displayed
    ''' and holds each user's Number at the same index as the name in Users_List.
    ''' </summary>
    Dim tDS As New DataSet
    Dim NumRec As Long = 0
    Dim ListNum(14) As Long
    Dim List_Id As New ListBox

    Public Sub New()
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Both lists are cleared and refilled row by row from the same reader, so index i in
    ''' Users_List and List_Id always refers to the same user. Users_List_SelectedIndexChanged
    ''' depends on that pairing.
    ''' </summary>
    Private Sub Read_Users()
        Users_List.Items.Clear()
        List_Id.Items.Clear()

        ' The three branches differ only in the command and reader objects used. A DatabaseType
        ' other than 0, 1 or 2 leaves both lists empty.
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "SELECT * FROM Users"
            GDR = GSQLCmd.ExecuteReader
            While GDR.Read
                List_Id.Items.Add(GDR("Number"))
                Users_List.Items.Add(GDR("UserName"))
            End While
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "SELECT * FROM Users"
            AccessDR = AccessCmd.ExecuteReader
            While AccessDR.Read
                List_Id.Items.Add(AccessDR("Number"))
                Users_List.Items.Add(AccessDR("UserName"))
            End While
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "SELECT * FROM Users"
            MyDR = MySQLCmd.ExecuteReader
            While MyDR.Read
                List_Id.Items.Add(MyDR("Number"))
                Users_List.Items.Add(MyDR("UserName"))
            End While
            MyDR.Close()
        End If
    End Sub


    ''' <summary>
    ''' The Open_Net and Close_Net calls wrap all the Data_UpDate calls. Each call passes a table
    ''' name, a SET list built from control values and a WHERE clause. Text values go through
    ''' Replace so that each apostrophe is doubled and the value stays inside its quoted literal,
    ''' for example it's becomes it''s. Numeric values go through Val, which turns empty or
    ''' non-numeric text into 0 and keeps a leading number, so "12abc" becomes 12.
    ''' </summary>
    Private Sub S_Save()
        Open_Net()
        ' Writes the Constants row for NumRec. Some CheckN columns come from standalone check
        ' boxes and others from fixed List1 item indexes, for example Check9 from item 32 and
        ' Check17 from item 4. This mapping must stay the exact inverse of the
        ' List1.SetItemChecked block in Read_Card. Columns not named here, such as Check11,
        ' Check18 and Check31, keep their stored values. The NumCode columns are written back from
        ' ListNum unchanged, because no control edits them.
        Data_UpDate("Constants", "[Check0] = " & Change_To_String(Check0.Checked) & ", [Check1] = " & Change_To_String(Check1.Checked) & ", [Check2] = " & Change_To_String(Check2.Checked) & ", [Check3] = " & Change_To_String(Check3.Checked) & ", [Check4] = " & Change_To_String(Check4.Checked) & ", [Check5] = " & Change_To_String(Check5.Checked) & ", [Check6] = " & Change_To_String(Check6.Checked) & ", [Check7] = " & Change_To_String(Check7.Checked) & ", [Check8] = " & Change_To_String(Check8.Checked) & ", [Check9] = " & Change_To_String(List1.GetItemChecked(32)) & ", [Check10] = " & Change_To_String(Check10.Checked) & ", [Check12] = " & Change_To_String(List1.GetItemChecked(18)) & ", [Check13] = " & Change_To_String(List1.GetItemChecked(17)) & ", [Check14] = " & Change_To_String(List1.GetItemChecked(16)) & ", [Check15] = " & Change_To_String(Check15.Checked) & ", [Check16] = " & Change_To_String(List1.GetItemChecked(27)) & ", [Check17] = " & Change_To_String(List1.GetItemChecked(4)) & ", [Check19] = " & Change_To_String(List1.GetItemChecked(2)) & ", [Check20] = " & Change_To_String(List1.GetItemChecked(5)) & ", [Check21] = " & Change_To_String(Check21.Checked) & ", [Check22] = " & Change_To_String(Check22.Checked) & ", [Check23] = " & Change_To_String(List1.GetItemChecked(20)) & ", [Check24] = " & Change_To_String(List1.GetItemChecked(10)) & ", [Check25] = " & Change_To_String(List1.GetItemChecked(28)) & ", [Check26] = " & Change_To_String(Check26.Checked) & ", [Check27] = " & Change_To_String(List1.GetItemChecked(25)) & ", [Check28] = " & Change_To_String(Check28.Checked) & ", [Check29] = " & Change_To_String(Check29.Checked) & ", [Check30] = " & Change_To_String(List1.GetItemChecked(13)) & ", [Check32] = " & Change_To_String(List1.GetItemChecked(24)) & ", [Check33] = " & Change_To_String(Check33.Checked) & ", [Check34] = " & Change_To_String(List1.GetItemChecked(14)) & ", [Check35] = " & Change_To_String(List1.GetItemChecked(31)) & ", [Check36] = " & Change_To_String(List1.GetItemChecked(19)) & ", [Kind] = '" & Replace(Kind.Text, "'", "''") & "', [SGroup] = '" & Replace(SGroup.Text, "'", "''") & "', [Stock] = '" & Replace(Stock.Text, "'", "''") & "', [Money] = '" & Replace(Money.Text, "'", "''") & "', [Digits] = " & Val(Digits.Text) & ", [SalePrice] = '" & Replace(SalePrice.Text, "'", "''") & "', [SalePriceE] = '" & Replace(Money1.Text, "'", "''") & "', [PurPrice] = '" & Replace(PurPrice.Text, "'", "''") & "', [Code1] = '" & Replace(Code1.Text, "'", "''") & "', [Name1] = '" & Replace(Name1.Text, "'", "''") & "', [Code13] = '" & Replace(Code13.Text, "'", "''") & "', [Name13] = '" & Replace(Name13.Text, "'", "''") & "', [Code3] = '" & Replace(Code3.Text, "'", "''") & "', [Name3] = '" & Replace(Name3.Text, "'", "''") & "', [NumCode1] = " & ListNum(1) & ", [NumCode2] = " & ListNum(2) & ", [NumCode3] = " & ListNum(3) & ", [NumCode13] = " & ListNum(13) & ", [Title1] = '" & Replace(Title1.Text, "'", "''") & "', [Title2] = '" & Replace(Title2.Text, "'", "''") & "', [Title3] = '" & Replace(Title3.Text, "'", "''") & "'", " Where [Number] = " & NumRec)
        ' Writes the six Others text fields for the same user. Text04 is the folder path set by
        ' CmdEdit1_Click.
        Data_UpDate("Others", "[Text01] = '" & Replace(Text01.Text, "'", "''") & "', [Text02] = '" & Replace(Text02.Text, "'", "''") & "', [Text03] = '" & Replace(Text03.Text, "'", "''") & "', [Text04] = '" & Replace(Text04.Text, "'", "''") & "', [Text05] = '" & Replace(Text05.Text, "'", "''") & "', [Text06] = '" & Replace(Text06.Text, "'", "''") & "'", " Where [Number] = " & NumRec)

        ' Writes the Emp_Users permission flags for the user. Each U column is tied to one List1
        ' index, for example U96 to item 0 and U95 to item 1; only U99 comes from its own check
        ' box. The same pairs are used again below to refresh Users_EmpChk.
        Data_UpDate("Emp_Users", "[U81] = " & Change_To_String(List1.GetItemChecked(6)) & ", [U82] = " & Change_To_String(List1.GetItemChecked(7)) & ", [U83] = " & Change_To_String(List1.GetItemChecked(8)) & ", [U84] = " & Change_To_String(List1.GetItemChecked(11)) & ", [U85] = " & Change_To_String(List1.GetItemChecked(9)) & ", [U86] = " & Change_To_String(List1.GetItemChecked(21)) & ", [U87] = " & Change_To_String(List1.GetItemChecked(12)) & ", [U90] = " & Change_To_String(List1.GetItemChecked(15)) & ", [U91] = " & Change_To_String(List1.GetItemChecked(3)) & ", [U92] = " & Change_To_String(List1.GetItemChecked(22)) & ", [U93] = " & Change_To_String(List1.GetItemChecked(30)) & ", [U95] = " & Change_To_String(List1.GetItemChecked(1)) & ", [U96] = " & Change_To_String(List1.GetItemChecked(0)) & ", [U97] = " & Change_To_String(List1.GetItemChecked(23)) & ", [U99] = " & Change_To_String(Check99.Checked), " Where [Number] = " & NumRec)
        ' ACC_T flags are stored in two ways. Num columns hold 1 or 0, and Note columns hold "X"
        ' or an empty string. Read_Card treats a Num of 0 as unchecked and any non-empty Note as
        ' checked.
        Dim AccNote As String = "", AccNote5 As String = "", AccNote6 As String = "", U1 As Integer, U9 As Integer, U11 As Integer, U12 As Integer
        If ACC_T_Num1.Checked = True Then U1 = 1 Else U1 = 0
        If List1.GetItemChecked(26) = True Then U9 = 1 Else U9 = 0
        If ACC_T_Num5.Checked = True Then U11 = 1 Else U11 = 0
        If ACC_T_Num6.Checked = True Then U12 = 1 Else U12 = 0
        If List1.GetItemChecked(29) = True Then AccNote = "X"
        If ACC_T_Note5.Checked = True Then AccNote5 = "X"
        If ACC_T_Note6.Checked = True Then AccNote6 = "X"
        ' From here on, the ACC_T rows are addressed by fixed Numbers 1 to 25 rather than by
        ' NumRec. Every save therefore writes the same rows no matter which user is selected.
        Data_UpDate("ACC_T", "[Num] = " & U1 & ", [Note] = '" & AccNote & "', [NumDoc] = '" & Replace(ACC_T_NumDoc1.Text, "'", "''") & "', [Amount] = " & Val(ACC_T_Amount1.Text), " Where [Number] = 1")
        Data_UpDate("ACC_T", "[Num] = " & U9 & ", [Note] = '" & Replace(ACC_T_Note2.Text, "'", "''") & "', [NumDoc] = '" & Replace(ACC_T_NumDoc2.Text, "'", "''") & "', [Amount] = " & Val(ACC_T_Amount2.Text), " Where [Number] = 2")
        ' Row 3 stores the scale type in Amount, 0 for the first radio button and 1 otherwise. Its
        ' Num is written from the Users_ACC_T_Num3 value held in memory, not from a control on
        ' this form.
        If txtUsers_ACC_T_Scale_Type1.Checked = True Then
            Data_UpDate("ACC_T", "[Amount] = 0, [Num] = " & Users_ACC_T_Num3 & ", [Note] = '" & Replace(ACC_T_Note3.Text, "'", "''") & "', [NumDoc] = '" & Replace(ACC_T_NumDoc3.Text, "'", "''") & "'", " Where [Number] = 3")
        Else
            Data_UpDate("ACC_T", "[Amount] = 1, [Num] = " & Users_ACC_T_Num3 & ", [Note] = '" & Replace(ACC_T_Note3.Text, "'", "''") & "', [NumDoc] = '" & Replace(ACC_T_NumDoc3.Text, "'", "''") & "'", " Where [Number] = 3")
        End If
        ' Row 4 keeps BarCode1 in Amount and leaves Num as stored.
        Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode1.Text) & ", [Note] = '" & Replace(ACC_T_Note4.Text, "'", "''") & "', [NumDoc] = '" & Replace(ACC_T_NumDoc4.Text, "'", "''") & "'", " Where [Number] = 4")
        ' Row 5 has no NumDoc on this form, so only Num, Note and Amount are written.
        Data_UpDate("ACC_T", "[Num] = " & U11 & ", [Note] = '" & AccNote5 & "', [Amount] = " & Val(ACC_T_Amount5.Text), " Where [Number] = 5")
        Data_UpDate("ACC_T", "[Num] = " & U12 & ", [Note] = '" & AccNote6 & "', [Amount] = " & Val(ACC_T_Amount6.Text) & ", [NumDoc] = '" & Replace(ACC_T_NumDoc6.Text, "'", "''") & "'", " Where [Number] = 6")
        ' Rows 7 to 14 pair a receipt header or footer line (Note) with a barcode setting
        ' (Amount). Some of them also carry another number in Num: row 7 the ACC_T_Num7 combo
        ' value, row 9 the year, row 10 the invoice digits and row 13 the ACC_A value.
        Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode2.Text) & ", [Num] = " & Val(ACC_T_Num7.Text) & ", [Note] = '" & Replace(ACC_T_Users_Header0.Text, "'", "''") & "'", " Where [Number] = 7")
        Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode3.Text) & ", [Note] = '" & Replace(ACC_T_Users_Header1.Text, "'", "''") & "'", " Where [Number] = 8")
        Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode4.Text) & ", [Num] = " & Val(txtUsers_ACC_T_Year.Text) & ", [Note] = '" & Replace(ACC_T_Users_Header2.Text, "'", "''") & "'", " Where [Number] = 9")
        ' Row 10 has no Amount here; txtUsers_ACC_T_Part is stored as text in NumDoc.
        Data_UpDate("ACC_T", "[NumDoc] = '" & Replace(txtUsers_ACC_T_Part.Text, "'", "''") & "', [Num] = " & Val(txtUsers_ACC_T_InvDigit.Text) & ", [Note] = '" & Replace(ACC_T_Users_Header3.Text, "'", "''") & "'", " Where [Number] = 10")
        Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode5.Text) & ", [Note] = '" & Replace(ACC_T_Users_Header4.Text, "'", "''") & "'", " Where [Number] = 11")
        Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode6.Text) & ", [Note] = '" & Replace(ACC_T_Users_Footer0.Text, "'", "''") & "'", " Where [Number] = 12")
        Data_UpDate("ACC_T", "[Num] = " & Val(txtUsers_ACC_T_ACC_A.Text) & ", [Note] = '" & Replace(ACC_T_Users_Footer1.Text, "'", "''") & "'", " Where [Number] = 13")
        Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode7.Text) & ", [Note] = '" & Replace(ACC_T_Users_Footer2.Text, "'", "''") & "'", " Where [Number] = 14")
        ' Rows 15 and 16 hold only the last two footer lines.
        Data_UpDate("ACC_T", "[Note] = '" & Replace(ACC_T_Users_Footer3.Text, "'", "''") & "'", " Where [Number] = 15")
        Data_UpDate("ACC_T", "[Note] = '" & Replace(ACC_T_Users_Footer4.Text, "'", "''") & "'", " Where [Number] = 16")
        ' Row 20 holds the sender's email settings, with the password in Note and the address in
        ' NumDoc.
        Data_UpDate("ACC_T", "[Note] = '" & Replace(txtUsers_ACC_T_FromPassword.Text, "'", "''") & "', [NumDoc] = '" & Replace(txtUsers_ACC_T_FromEmail.Text, "'", "''") & "'", " Where [Number] = 20")
        ' Row 21 keeps the recipient address in Note and the mail type as the literal 'Outlook' or
        ' 'GMail' in NumDoc. Read_Card checks only for "Outlook" and selects Option2 for any other
        ' value.
        If Option1.Checked = True Then
            Data_UpDate("ACC_T", "[Note] = '" & Replace(txtUsers_ACC_T_ToEmail.Text, "'", "''") & "', [NumDoc] = 'Outlook'", " Where [Number] = 21")
        Else
            Data_UpDate("ACC_T", "[Note] = '" & Replace(txtUsers_ACC_T_ToEmail.Text, "'", "''") & "', [NumDoc] = 'GMail'", " Where [Number] = 21")
        End If
        ' Row 22 stores the pole display settings: welcome text, port and an on/off flag in Num (1
        ' when the check box is ticked, otherwise 0).
        If txtUsers_ACC_T_Pole.Checked = True Then
            Data_UpDate("ACC_T", "[Note] = '" & Replace(txtUsers_ACC_T_WelcomeText.Text, "'", "''") & "', [NumDoc] = '" & Replace(txtUsers_ACC_T_ComPort.Text, "'", "''") & "', [Num] = 1", " Where [Number] = 22")
        Else
            Data_UpDate("ACC_T", "[Note] = '" & Replace(txtUsers_ACC_T_WelcomeText.Text, "'", "''") & "', [NumDoc] = '" & Replace(txtUsers_ACC_T_ComPort.Text, "'", "''") & "', [Num] = 0", " Where [Number] = 22")
        End If
        ' Row 23 keeps the MaxChar value in Num; Val turns an empty box into 0.
        Data_UpDate("ACC_T", "[Note] = '" & Replace(txtUsers_ACC_T_AmountDueText.Text, "'", "''") & "', [NumDoc] = '" & Replace(txtUsers_ACC_T_Currency.Text, "'", "''") & "', [Num] = " & Val(txtUsers_ACC_T_MaxChar.Text), " Where [Number] = 23")
        ' Row 24 stores the screen type in Amount, 0 for ScreenType1 and 1 for ScreenType2, next
        ' to the total text.
        If ScreenType1.Checked = True Then
            Data_UpDate("ACC_T", "[Amount] = 0, [Note] = '" & Replace(txtUsers_ACC_T_TotalText.Text, "'", "''") & "'", " Where [Number] = 24")
        Else
            Data_UpDate("ACC_T", "[Amount] = 1, [Note] = '" & Replace(txtUsers_ACC_T_TotalText.Text, "'", "''") & "'", " Where [Number] = 24")
        End If
        ' Row 25 keeps the baud rate as text in NumDoc, so no Val conversion is applied.
        Data_UpDate("ACC_T", "[NumDoc] = '" & Replace(txtUsers_ACC_T_BaudRate.Text, "'", "''") & "', [Note] = '" & Replace(txtUsers_ACC_T_ChangeText.Text, "'", "''") & "'", " Where [Number] = 25")
        ' The connection is closed before Read_Constants runs.
        Close_Net()
        Read_Constants()
        ' The in-memory permission array is updated straight from the list, using the same
        ' index-to-column pairs as the Emp_Users update above. Code that reads Users_EmpChk then
        ' matches what was just saved without a new query.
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

    ''' <summary>
    ''' With On Error Resume Next, a failing statement (no matching row, a missing column, a value
    ''' that cannot be converted) is skipped and the next one runs. Controls whose read fails keep
    ''' whatever they showed before, often the previous user's values.
    ''' </summary>
    Private Sub Read_Card()
        On Error Resume Next

        ' Code1 is cleared first, so a failed read of the Code1 column leaves it blank instead of
        ' showing the previous user's code.
        Code1.Text = ""

        Dim XX As Integer

        ' Each branch reads three single rows for NumRec, one query at a time, and closes its
        ' reader before the next query runs on the same command.
        If DatabaseType = 0 Then
            'SQL
            GSQLCmd.CommandText = "SELECT * FROM [Constants] Where [Number] = " & NumRec
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()

            ' Copies columns Check0 to Check39 into the shared Users_Check array. Str puts a
            ' leading space before a positive number and Trim removes it, so for XX = 5 the name
            ' becomes "Check5".
            For XX = 0 To 39
                Users_Check(XX) = GDR("Check" & Trim(Str(XX)))
            Next XX

            Kind.Text = GDR("Kind")
            SGroup.Text = GDR("SGroup")
            Stock.Text = GDR("Stock")
            Digits.Text = GDR("Digits")
            Money.Text = GDR("Money")
            Money1.Text = GDR("SalePriceE")
            SalePrice.Text = GDR("SalePrice")
            PurPrice.Text = GDR("PurPrice")
            ' Only indexes 1, 2, 3 and 13 of ListNum are filled here; S_Save writes the same four
            ' back.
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

            ' Others row for the same user; Text01 to Text03 are printer choices filled by
            ' Read_Printer in Load.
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
            ' Copies columns U1 to U100 into Users_EmpChk; Convert.ToString(7) gives "U7". Loading
            ' a user therefore replaces the shared permission array, not just the form controls.
            For XX = 1 To 100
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

        ' Each call names a fixed ACC_T row, followed by the targets for its Num, Note, NumDoc and
        ' Amount. This is the same column order S_Save writes. A literal 0 or "" is passed in the
        ' place of a column the form does not use for that row.
        Call Read_ACC_T(1, Users_ACC_T_Num1, Users_ACC_T_Note1, ACC_T_NumDoc1.Text, ACC_T_Amount1.Text)
        Call Read_ACC_T(2, Users_ACC_T_Num2, ACC_T_Note2.Text, ACC_T_NumDoc2.Text, Users_ACC_T_Amount2)
        Call Read_ACC_T(3, Users_ACC_T_Num3, ACC_T_Note3.Text, ACC_T_NumDoc3.Text, Users_ACC_T_Scale_Type)

        ' Row 4's Amount is read into the BarCode1 variable; its Num is not used.
        Call Read_ACC_T(4, 0, ACC_T_Note4.Text, ACC_T_NumDoc4.Text, Users_ACC_T_BarCode1)

        Call Read_ACC_T(5, Users_ACC_T_Num5, Users_ACC_T_Note5, "", ACC_T_Amount5.Text)
        Call Read_ACC_T(6, Users_ACC_T_Num6, Users_ACC_T_Note6, ACC_T_NumDoc6.Text, ACC_T_Amount6.Text)
        Call Read_ACC_T(7, Users_ACC_T_Num7, ACC_T_Users_Header0.Text, "", Users_ACC_T_BarCode2)
        Call Read_ACC_T(8, 0, ACC_T_Users_Header1.Text, "", Users_ACC_T_BarCode3)
        Call Read_ACC_T(9, Users_ACC_T_Year, ACC_T_Users_Header2.Text, "", Users_ACC_T_BarCode4)

        ' Row 10: InvDigit from Num, a header line from Note and Part from NumDoc.
        Call Read_ACC_T(10, Users_ACC_T_InvDigit, ACC_T_Users_Header3.Text, txtUsers_ACC_T_Part.Text, 0)
        Call Read_ACC_T(11, 0, ACC_T_Users_Header4.Text, "", Users_ACC_T_BarCode5)

        Call Read_ACC_T(12, 0, ACC_T_Users_Footer0.Text, "", Users_ACC_T_BarCode6)
        Call Read_ACC_T(13, Users_ACC_T_ACC_A, ACC_T_Users_Footer1.Text, "", 0)
        Call Read_ACC_T(14, 0, ACC_T_Users_Footer2.Text, "", Users_ACC_T_BarCode7)
        Call Read_ACC_T(15, 0, ACC_T_Users_Footer3.Text, "", 0)
        Call Read_ACC_T(16, 0, ACC_T_Users_Footer4.Text, "", 0)

        ' Rows 20 and 21 fill the email fields; the mail type goes into Users_ACC_T_EmailType and
        ' is turned into a radio choice below.
        Call Read_ACC_T(20, 0, txtUsers_ACC_T_FromPassword.Text, txtUsers_ACC_T_FromEmail.Text, 0)
        Call Read_ACC_T(21, 0, txtUsers_ACC_T_ToEmail.Text, Users_ACC_T_EmailType, 0)

        ' These text boxes are filled from the module-level Users_ACC_T values named in the calls
        ' above, so they must run after those calls.
        ACC_T_Num7.Text = Users_ACC_T_Num7
        ACC_T_Amount2.Text = Users_ACC_T_Amount2
        txtUsers_ACC_T_ACC_A.Text = Users_ACC_T_ACC_A
        txtUsers_ACC_T_Year.Text = Users_ACC_T_Year
        txtUsers_ACC_T_InvDigit.Text = Users_ACC_T_InvDigit

        ' Only the exact string "Outlook" selects Option1. Any other stored type, including an
        ' empty one, selects Option2.
        If Users_ACC_T_EmailType = "Outlook" Then
            Option1.Checked = True
        Else
            Option2.Checked = True
        End If

        ' The barcode settings read from rows 4 and 7 to 14 are copied into their text boxes.
        txtUsers_ACC_T_BarCode1.Text = Users_ACC_T_BarCode1
        txtUsers_ACC_T_BarCode2.Text = Users_ACC_T_BarCode2
        txtUsers_ACC_T_BarCode3.Text = Users_ACC_T_BarCode3
        txtUsers_ACC_T_BarCode4.Text = Users_ACC_T_BarCode4
        txtUsers_ACC_T_BarCode5.Text = Users_ACC_T_BarCode5
        txtUsers_ACC_T_BarCode6.Text = Users_ACC_T_BarCode6
        txtUsers_ACC_T_BarCode7.Text = Users_ACC_T_BarCode7

        ' Only values 0 and 1 change the radio buttons. Any other value leaves both groups as they
        ' were before this load.
        If Users_ACC_T_ScreenType = 0 Then ScreenType1.Checked = True
        If Users_ACC_T_ScreenType = 1 Then ScreenType2.Checked = True

        If Users_ACC_T_Scale_Type = 0 Then txtUsers_ACC_T_Scale_Type1.Checked = True
        If Users_ACC_T_Scale_Type = 1 Then txtUsers_ACC_T_Scale_Type2.Checked = True

        ' Rows 22 to 25 are read after the other rows. The Pole and MaxChar values they fill are
        ' used by the lines below.
        Call Read_ACC_T(22, Users_ACC_T_Pole, txtUsers_ACC_T_WelcomeText.Text, txtUsers_ACC_T_ComPort.Text, 0)
        Call Read_ACC_T(23, Users_ACC_T_MaxChar, txtUsers_ACC_T_AmountDueText.Text, txtUsers_ACC_T_Currency.Text, 0)
        Call Read_ACC_T(24, 0, txtUsers_ACC_T_TotalText.Text, "", Users_ACC_T_ScreenType)
        Call Read_ACC_T(25, 0, txtUsers_ACC_T_ChangeText.Text, txtUsers_ACC_T_BaudRate.Text, 0)

        ' Num flags count as ticked for any value other than 0, so 2 shows as checked. S_Save then
        ' writes it back as 1.
        If Users_ACC_T_Num1 = 0 Then ACC_T_Num1.Checked = False Else ACC_T_Num1.Checked = True

        If Users_ACC_T_Num5 = 0 Then ACC_T_Num5.Checked = False Else ACC_T_Num5.Checked = True

        If Users_ACC_T_Num6 = 0 Then ACC_T_Num6.Checked = False Else ACC_T_Num6.Checked = True

        ' Note flags count as ticked when the text is non-empty, matching the "X" S_Save writes.
        If Users_ACC_T_Note5 = "" Then ACC_T_Note5.Checked = False Else ACC_T_Note5.Checked = True

        If Users_ACC_T_Note6 = "" Then ACC_T_Note6.Checked = False Else ACC_T_Note6.Checked = True

        txtUsers_ACC_T_MaxChar.Text = Users_ACC_T_MaxChar

        If Users_ACC_T_Pole = 0 Then txtUsers_ACC_T_Pole.Checked = False Else txtUsers_ACC_T_Pole.Checked = True

        ' Only the settings with their own check box are set here; the others appear as items in
        ' List1 below.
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

        ' Fills List1 by fixed item index from three sources: Users_EmpChk (U columns),
        ' Users_Check (Check columns) and two ACC_T flags at items 26 and 29. Each index must
        ' match its pair in S_Save, for example item 0 with U96 and item 32 with Check9.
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
        ' Item 26 is the row 2 Num flag, which S_Save writes back as U9.
        If Users_ACC_T_Num2 = 0 Then List1.SetItemChecked(26, False) Else List1.SetItemChecked(26, True)

        List1.SetItemChecked(27, Users_Check(16))
        List1.SetItemChecked(28, Users_Check(25))
        ' Item 29 is the row 1 Note flag, which S_Save writes back as "X" or empty.
        If Users_ACC_T_Note1 = "" Then List1.SetItemChecked(29, False) Else List1.SetItemChecked(29, True)

        List1.SetItemChecked(30, Users_EmpChk(93))
        List1.SetItemChecked(31, Users_Check(35))
        List1.SetItemChecked(32, Users_Check(9))

    End Sub



    ''' <summary>
    ''' Moves the hidden list to the same index as the visible one and takes the Number stored
    ''' there. This needs a selected row and the matching order set up by Read_Users. For example,
    ''' selecting the third name loads the user whose Number is the third List_Id item.
    ''' </summary>
    Private Sub Users_List_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Users_List.SelectedIndexChanged
        List_Id.SelectedIndex = Users_List.SelectedIndex
        NumRec = List_Id.Items(List_Id.SelectedIndex)
        Read_Card()
    End Sub

    ''' <summary>
    ''' Lets the user pick a folder with the dialog on FrmMain and stores it in Text04 with exactly
    ''' one trailing backslash. For example, a path of C:\Out becomes C:\Out\, and a drive root such
    ''' as C:\ is kept as it is. An empty path leaves Text04 unchanged.
    ''' </summary>
    Private Sub CmdEdit1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdEdit1.Click
        On Error Resume Next
        FrmMain.FolderBrowserDialog1.ShowDialog()
        If FrmMain.FolderBrowserDialog1.SelectedPath <> "" Then
            If Mid$(FrmMain.FolderBrowserDialog1.SelectedPath, Len(FrmMain.FolderBrowserDialog1.SelectedPath), 1) <> "\" Then
                Text04.Text = FrmMain.FolderBrowserDialog1.SelectedPath & "\"
            Else
                Text04.Text = FrmMain.FolderBrowserDialog1.SelectedPath
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads another user's settings onto this screen. NumRec is saved in MdlConnection.T_NumRec,
    ''' switched to the user chosen in FrmUserA for Read_Card, and then put back. A later save
    ''' writes the copied values to the user who was already selected here. Read_Card also
    ''' overwrites the shared Users_Check and Users_EmpChk arrays with the chosen user's values.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Form As New FrmUserA
        If Form.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            MdlConnection.T_NumRec = NumRec
            Form.List_Id.SelectedIndex = Form.List1.SelectedIndex
            NumRec = Form.List_Id.Items(Form.List_Id.SelectedIndex)
            Read_Card()
            NumRec = MdlConnection.T_NumRec
        End If
    End Sub

    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        S_Save()
    End Sub

    ''' <summary>
    ''' Users_Check(3) decides whether to ask before closing. Since Read_Card fills that array, the
    ''' decision follows the Check3 value last loaded or refreshed. Yes saves and then closes, No
    ''' closes without saving, and Cancel keeps the form open.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim I As Integer
        'حالة الاستثناء
        If Users_Check(3) = True Then
            I = MsgBox(LMessage(17), vbQuestion + vbYesNoCancel, STitle)
            If I = vbCancel Then Exit Sub
            If I = vbYes Then S_Save()
            Me.Close()
            'حالة عدم الاستثناء
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Focuses a button and sends Enter, which presses it. Escape acts like clicking Exit, and F10
    ''' acts like clicking Save only while CmdSave is enabled. The form sees keys typed in child
    ''' controls only if its KeyPreview is on.
    ''' </summary>
    Private Sub FrmDORLEZO1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then   'إذا كانت القيمة المدخلة تساوي مفتاح زر ESC
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then    'F10 حفظ
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub

    ''' <summary>
    ''' The lookup controls are filled before the users are read. The first Read_Card, started by
    ''' the selection at the end, then writes into controls that already have their lists.
    ''' </summary>
    Private Sub FrmDORLEZO1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Read_Group(SGroup)
        Call Read_Stock(Stock)
        Call Read_SMoney(Money)
        Call Read_SMoney(Money1)
        Call Read_Printer(Text01)
        Call Read_Printer(Text02)
        Call Read_Printer(Text03)

        'إضافة عناصر الشاشة للائحة المستخدم
        Read_Users()

        ' ELVIZA22 only hides these two check boxes. S_Save still writes their Checked state
        ' either way.
        Check15.Visible = ELVIZA22
        Check99.Visible = ELVIZA22

        ' Setting the index raises SelectedIndexChanged, which loads the first user. The Users
        ' table must have at least one row, because index 0 cannot be set on an empty list.
        Users_List.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Blocks typing an apostrophe in the free-text fields. Pasted text does not pass through
    ''' KeyPress, and S_Save's Replace still doubles any apostrophe that gets in.
    ''' </summary>
    Private Sub Title1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Title3.KeyPress, Title2.KeyPress, Title1.KeyPress, Text04.KeyPress, ACC_T_Note2.KeyPress, ACC_T_NumDoc2.KeyPress, ACC_T_Note3.KeyPress, ACC_T_NumDoc3.KeyPress, ACC_T_Note4.KeyPress, ACC_T_NumDoc4.KeyPress, ACC_T_Users_Footer4.KeyPress, ACC_T_Users_Footer3.KeyPress, ACC_T_Users_Footer2.KeyPress, ACC_T_Users_Footer1.KeyPress, ACC_T_Users_Footer0.KeyPress, ACC_T_Users_Header4.KeyPress, ACC_T_Users_Header3.KeyPress, ACC_T_Users_Header2.KeyPress, ACC_T_Users_Header1.KeyPress, ACC_T_Users_Header0.KeyPress, ACC_T_NumDoc1.KeyPress, txtUsers_ACC_T_ToEmail.KeyPress, txtUsers_ACC_T_FromPassword.KeyPress, txtUsers_ACC_T_FromEmail.KeyPress, txtUsers_ACC_T_Currency.KeyPress, txtUsers_ACC_T_ChangeText.KeyPress, txtUsers_ACC_T_TotalText.KeyPress, txtUsers_ACC_T_AmountDueText.KeyPress, txtUsers_ACC_T_WelcomeText.KeyPress, txtUsers_ACC_T_ComPort.KeyPress, Text06.KeyPress, Name1.KeyPress, Name13.KeyPress, Name3.KeyPress
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Whole-number fields accept backspace (8), minus (45) and digits 48 to 57. And binds tighter
    ''' than Or, so the test is 8, or 45, or 48 to 57. Typing 7 (55) passes, while a dot (46) or the
    ''' letter a (97) is blocked. A minus can appear anywhere, and Val stops at the second one, so
    ''' "12-3" saves as 12.
    ''' </summary>
    Private Sub Code1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUsers_ACC_T_MaxChar.KeyPress, txtUsers_ACC_T_InvDigit.KeyPress, txtUsers_ACC_T_Year.KeyPress, Code1.KeyPress, Code3.KeyPress, Text05.KeyPress
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57 Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The same filter as Code1_KeyPress, plus the dot (46), allows decimal amounts. "1.5" saves as
    ''' 1.5, and "1.2.3" is cut by Val to 1.2.
    ''' </summary>
    Private Sub NH_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ACC_T_Amount5.KeyPress, ACC_T_Amount6.KeyPress, ACC_T_NumDoc6.KeyPress, ACC_T_Amount1.KeyPress
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57 Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

End Class
