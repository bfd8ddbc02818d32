' Edits the settings of one user at a time. A list of users is loaded, and picking one reads that
' user's rows from Constants, Others and Emp_Users, plus fixed rows of ACC_T, into checkboxes,
' text boxes, radio buttons and the checked list List1. Save writes the same values back. NumRec
' holds the selected user's Number and is used in every per-user WHERE clause, while ACC_T rows
' are addressed by fixed numbers 1 to 25 that never depend on NumRec. Queries run through one of
' three command/reader pairs chosen by the global DatabaseType (0, 1 or 2), and writes go through
' Data_UpDate between Open_Net and Close_Net. Many List1 item indexes stand for specific Check or
' U columns, and that index map is repeated by hand in S_Save and Read_Card, so both must change
' together.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports Crystal_Report_CS
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmCNE1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The base Dispose sits in Finally so it still runs if disposing the component container
        ' throws.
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

    Friend WithEvents txtUsers_ACC_T_ToEmail As System.Windows.Forms.TextBox
    Friend WithEvents Label61 As System.Windows.Forms.Label
    Friend WithEvents txtUsers_ACC_T_FromPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label62 As System.Windows.Forms.Label
    Friend WithEvents txtUsers_ACC_T_FromEmail As System.Windows.Forms.TextBox
    Friend WithEvents Label63 As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents List1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents Check15 As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents txtUsers_ACC_T_ACC_A As System.Windows.Forms.TextBox
    Friend WithEvents txtUsers_ACC_T_Part As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Text06 As System.Windows.Forms.TextBox
    Friend WithEvents Name1 As System.Windows.Forms.TextBox
    Friend WithEvents Name13 As System.Windows.Forms.TextBox
    Friend WithEvents Code13 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ACC_T_Num7 As System.Windows.Forms.ComboBox
    Friend WithEvents Check99 As System.Windows.Forms.CheckBox
    Friend WithEvents Name3 As System.Windows.Forms.TextBox
    Friend WithEvents Code3 As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ACC_T_Amount2 As System.Windows.Forms.TextBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtUsers_ACC_T_BarCode7 As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txtUsers_ACC_T_BarCode6 As System.Windows.Forms.TextBox
    Friend WithEvents txtUsers_ACC_T_BarCode5 As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents txtUsers_ACC_T_BarCode4 As System.Windows.Forms.TextBox
    Friend WithEvents txtUsers_ACC_T_BarCode3 As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents txtUsers_ACC_T_BarCode2 As System.Windows.Forms.TextBox
    Friend WithEvents txtUsers_ACC_T_BarCode1 As System.Windows.Forms.TextBox
    Friend WithEvents Label65 As System.Windows.Forms.Label
    Friend WithEvents txtUsers_ACC_T_Scale_Type2 As System.Windows.Forms.RadioButton
    Friend WithEvents txtUsers_ACC_T_Scale_Type1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label66 As System.Windows.Forms.Label
    Friend WithEvents txtUsers_ACC_T_BaudRate As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents ScreenType2 As System.Windows.Forms.RadioButton
    Friend WithEvents ScreenType1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label68 As System.Windows.Forms.Label

    Dim tDS As New DataSet
    ''' <summary>
    ''' Number of the user whose settings are on screen. It is 0 until a user is selected, and
    ''' Button1_Click changes it only briefly before restoring it.
    ''' </summary>
    Dim NumRec As Long = 0
    ''' <summary>
    ''' Only slots 1, 2, 3 and 13 are used. They carry the NumCode columns from Read_Card to S_Save,
    ''' and nothing else in this form alters them in between.
    ''' </summary>
    Dim ListNum(14) As Long
    ''' <summary>
    ''' Hidden list kept parallel to Users_List: item i holds the Number of the user whose name is
    ''' item i, so a selected index in Users_List maps to a record id here.
    ''' </summary>
    Dim List_Id As New ListBox


    ''' <summary>
    ''' Fills Users_List with names and List_Id with the matching Number values, row by row in the
    ''' same order. Both lists are cleared first so repeated calls do not duplicate entries. If
    ''' DatabaseType is not 0, 1 or 2, both lists stay empty.
    ''' </summary>
    Private Sub Read_Users()
        Users_List.Items.Clear()
        List_Id.Items.Clear()

        If DatabaseType = 0 Then

            GSQLCmd.CommandText = "SELECT * FROM Users"

            ' The reader is closed right after the loop because Read_Card later runs its queries
            ' through this same command object.
            GDR = GSQLCmd.ExecuteReader

            While GDR.Read()
                List_Id.Items.Add(GDR("Number"))
                Users_List.Items.Add(GDR("UserName"))
            End While
            GDR.Close()
        ElseIf DatabaseType = 1 Then

            AccessCmd.CommandText = "SELECT * FROM Users"

            AccessDR = AccessCmd.ExecuteReader

            While AccessDR.Read()
                List_Id.Items.Add(AccessDR("Number"))
                Users_List.Items.Add(AccessDR("UserName"))
            End While
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then

            MySQLCmd.CommandText = "SELECT * FROM Users"

            MyDR = MySQLCmd.ExecuteReader

            While MyDR.Read()
                List_Id.Items.Add(MyDR("Number"))
                Users_List.Items.Add(MyDR("UserName"))
            End While
            MyDR.Close()
        End If
    End Sub


    ''' <summary>
    ''' Doubles each single quote so text can sit between quotes in the SQL strings built below; for
    ''' example it's becomes it''s. A Nothing value becomes an empty string.
    ''' </summary>
    Private Shared Function SqlText(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        Return Value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Writes the form back in one pass. First come the Constants, Others and Emp_Users rows of
    ''' user NumRec, then ACC_T rows 1 to 25 by fixed number, then Read_Constants, and finally the
    ''' in-memory Users_EmpChk flags. Because List1 items are written by index, item k must mean the
    ''' same column here and in Read_Card.
    ''' </summary>
    Private Sub S_Save()
        Open_Net()
        ' Each Data_UpDate call gets a table name, a SET list built by concatenation and a WHERE
        ' string. Numeric columns go through Val, which keeps the leading number and gives 0 for
        ' empty or non-numeric text; for example, Digits "3x" is stored as 3. Kind, SalePrice and
        ' PurPrice pass through To_Arabic here, and Read_Card applies To_English when loading
        ' them.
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
        ' The Others row holds six free-text settings. Text04 is the folder path that
        ' CmdEdit1_Click always leaves ending in a backslash.
        Data_UpDate("Others", "[Text01] = '" & SqlText(Text01.Text) & _
        "', [Text02] = '" & SqlText(Text02.Text) & "', [Text03] = '" & SqlText(Text03.Text) & _
        "', [Text04] = '" & SqlText(Text04.Text) & _
        "', [Text05] = '" & SqlText(Text05.Text) & _
        "', [Text06] = '" & SqlText(Text06.Text) & "'", _
        " Where [Number] = " & NumRec)
        ' Only U81 to U87, U90 to U93, U95 to U97 and U99 are written, 15 flags in all. The other
        ' U columns that Read_Card loads into Users_EmpChk keep their stored values.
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
        ' ACC_T stores checkboxes in two ways: as Num 1 or 0, or as Note "X" or empty. Read_Card
        ' reverses both, treating any non-zero Num or non-empty Note as ticked.
        Dim A1, A2, A3 As String, N1, N2, N5, N6 As Integer
        A1 = "" : A2 = "" : A3 = ""
        If ACC_T_Num1.Checked = True Then N1 = 1 Else N1 = 0
        If List1.GetItemChecked(26) = True Then N2 = 1 Else N2 = 0
        If ACC_T_Num5.Checked = True Then N5 = 1 Else N5 = 0
        If ACC_T_Num6.Checked = True Then N6 = 1 Else N6 = 0
        If List1.GetItemChecked(29) = True Then A1 = "X"
        If ACC_T_Note5.Checked = True Then A2 = "X"
        If ACC_T_Note6.Checked = True Then A3 = "X"
        ' Row 1 keeps ACC_T_Num1 as Num and List1 item 29 as its Note flag, so ticking item 29
        ' stores "X".
        Data_UpDate("ACC_T", "[Num] = " & N1 & ", [Note] = '" & A1 & _
        "', [NumDoc] = '" & SqlText(ACC_T_NumDoc1.Text) & "', [Amount] = " & Val(ACC_T_Amount1.Text), " Where [Number] = 1")
        ' Row 2 stores List1 item 26 in Num. Read_Card ticks item 26 again for any non-zero value.
        Data_UpDate("ACC_T", "[Num] = " & N2 & ", [Note] = '" & SqlText(ACC_T_Note2.Text) & _
        "', [NumDoc] = '" & SqlText(ACC_T_NumDoc2.Text) & "', [Amount] = " & Val(ACC_T_Amount2.Text), " Where [Number] = 2")
        ' Row 3 stores the scale type as Amount 0 for the first radio button and 1 otherwise. Its
        ' Num comes from the global Users_ACC_T_Num3, not from a control, so it is written back
        ' exactly as last loaded.
        If txtUsers_ACC_T_Scale_Type1.Checked = True Then
            Data_UpDate("ACC_T", "[Amount] = 0, [Num] = " & Users_ACC_T_Num3 & _
            ", [Note] = '" & SqlText(ACC_T_Note3.Text) & "', [NumDoc] = '" & SqlText(ACC_T_NumDoc3.Text) & "'", " Where [Number] = 3")
        Else
            Data_UpDate("ACC_T", "[Amount] = 1, [Num] = " & Users_ACC_T_Num3 & _
            ", [Note] = '" & SqlText(ACC_T_Note3.Text) & "', [NumDoc] = '" & SqlText(ACC_T_NumDoc3.Text) & "'", " Where [Number] = 3")
        End If
        ' Bar code settings live in Amount: BarCode1 to BarCode7 go to rows 4, 7, 8, 9, 11, 12 and
        ' 14 in that order. Header texts 0 to 4 fill Note of rows 7 to 11, and footer texts 0 to 4
        ' fill rows 12 to 16.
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
        ' Row 10 keeps the InvDigit value in Num and the Part text in NumDoc, with no Amount
        ' written.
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
        ' Row 20 keeps the FromEmail text in NumDoc and the FromPassword text in Note, both stored
        ' as typed apart from quote doubling.
        Data_UpDate("ACC_T", "[Note] = '" & SqlText(txtUsers_ACC_T_FromPassword.Text) & _
        "', [NumDoc] = '" & SqlText(txtUsers_ACC_T_FromEmail.Text) & "'", " Where [Number] = 20")
        ' Row 21 records the mail type as the literal Outlook or GMail. Read_Card only tests for
        ' Outlook, so any other stored value selects Option2.
        If Option1.Checked = True Then
            Data_UpDate("ACC_T", "[Note] = '" & SqlText(txtUsers_ACC_T_ToEmail.Text) & _
            "', [NumDoc] = 'Outlook'", " Where [Number] = 21")
        Else
            Data_UpDate("ACC_T", "[Note] = '" & SqlText(txtUsers_ACC_T_ToEmail.Text) & _
            "', [NumDoc] = 'GMail'", " Where [Number] = 21")
        End If
        ' Row 22 turns the Pole checkbox into Num 1 or 0, stored next to the welcome text and the
        ' COM port text.
        If txtUsers_ACC_T_Pole.Checked = True Then
            Data_UpDate("ACC_T", "[Note] = '" & SqlText(txtUsers_ACC_T_WelcomeText.Text) & _
        "', [NumDoc] = '" & SqlText(txtUsers_ACC_T_ComPort.Text) & "', [Num] = 1", " Where [Number] = 22")
        Else
            Data_UpDate("ACC_T", "[Note] = '" & SqlText(txtUsers_ACC_T_WelcomeText.Text) & _
        "', [NumDoc] = '" & SqlText(txtUsers_ACC_T_ComPort.Text) & "', [Num] = 0", " Where [Number] = 22")
        End If
        ' Row 23 keeps MaxChar as a number in Num, with the amount-due text and the currency text
        ' in Note and NumDoc.
        Data_UpDate("ACC_T", "[Note] = '" & SqlText(txtUsers_ACC_T_AmountDueText.Text) & _
        "', [NumDoc] = '" & SqlText(txtUsers_ACC_T_Currency.Text) & _
        "', [Num] = " & Val(txtUsers_ACC_T_MaxChar.Text), " Where [Number] = 23")
        ' Row 24 stores the screen type as Amount 0 when ScreenType1 is checked and 1 otherwise;
        ' Read_Card maps only these two values back to the radio buttons.
        If ScreenType1.Checked = True Then
            Data_UpDate("ACC_T", "[Amount] = 0, [Note] = '" & SqlText(txtUsers_ACC_T_TotalText.Text) & "'", " Where [Number] = 24")
        Else
            Data_UpDate("ACC_T", "[Amount] = 1, [Note] = '" & SqlText(txtUsers_ACC_T_TotalText.Text) & "'", " Where [Number] = 24")
        End If
        ' Row 25 keeps the baud rate as text in NumDoc rather than as a number, next to the change
        ' text in Note.
        Data_UpDate("ACC_T", "[NumDoc] = '" & SqlText(txtUsers_ACC_T_BaudRate.Text) & _
        "', [Note] = '" & SqlText(txtUsers_ACC_T_ChangeText.Text) & "'", " Where [Number] = 25")

        ' Read_Constants is called only after every update above has been issued and Close_Net has
        ' run.
        Close_Net()
        Read_Constants()

        ' Copies the same 15 flags written to Emp_Users straight from the form into Users_EmpChk,
        ' so the array matches what was just saved without reading it back.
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
    ''' Loads user NumRec into the controls. Under On Error Resume Next, any failing statement is
    ''' skipped and the next line runs; examples are a null column assigned to Text or a field read
    ''' when the query returned no row. A bad field therefore leaves its control showing what it
    ''' held before, instead of stopping the load.
    ''' </summary>
    Private Sub Read_Card()
        '------------------------------
        On Error Resume Next

        ' Code1 is cleared first so it cannot keep the previous user's code if its read fails.
        Code1.Text = ""
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim m As Integer
        Dim n As Integer
        If DatabaseType = 0 Then
            ' Reads the user's Constants row. Columns Check0 to Check39 fill Users_Check(0..39),
            ' with Str and Trim building each name: Str(5) is " 5", trimmed to "5", giving Check5.
            GSQLCmd.CommandText = "SELECT * FROM [Constants] Where [Number] = " & NumRec
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()

            'Users_Check:
            For i = 0 To 39
                Users_Check(i) = GDR("Check" & Trim(Str(i)))
            Next i
            ' To_English here is the reverse of the To_Arabic applied in S_Save to Kind, SalePrice
            ' and PurPrice.
            Kind.Text = To_English(GDR("Kind"))
            SGroup.Text = GDR("SGroup")
            Stock.Text = GDR("Stock")
            Digits.Text = GDR("Digits")
            Money.Text = GDR("Money")

            Money1.Text = GDR("SalePriceE")
            SalePriceE.Text = To_English(GDR("SalePrice"))
            PurPriceE.Text = To_English(GDR("PurPrice"))

            ' Kept in ListNum only so that S_Save can write the same NumCode values back.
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

            ' Second query: the user's Others row fills Text01 to Text06.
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
            ' Columns U1 to U100 fill Users_EmpChk(1..100) by name; for example, k = 81 reads U81.
            For k = 1 To 100
                Users_EmpChk(k) = GDR("U" & Convert.ToString(k))
            Next
            GDR.Close()

        ElseIf DatabaseType = 1 Then
            ' Same three reads as the first branch, through AccessCmd and AccessDR.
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
            ' Same reads again through MySQLCmd and MyDR, with table and column names written
            ' without square brackets.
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

        ' ACC_T rows are read by fixed number (1 to 16, then 20 to 25) and do not depend on
        ' NumRec. A literal 0 or "" fills each position that has no field on this form for that
        ' row.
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


        ' Copies the globals passed for rows 7, 2, 13, 9 and 10 into their text boxes, which
        ' S_Save later reads with Val.
        ACC_T_Num7.Text = Users_ACC_T_Num7
        ACC_T_Amount2.Text = Users_ACC_T_Amount2
        txtUsers_ACC_T_ACC_A.Text = Users_ACC_T_ACC_A
        txtUsers_ACC_T_Year.Text = Users_ACC_T_Year
        txtUsers_ACC_T_InvDigit.Text = Users_ACC_T_InvDigit

        '---
        If Users_ACC_T_EmailType = "Outlook" Then Option1.Checked = True Else Option2.Checked = True
        ' Bar code globals go back into their boxes in the same order S_Save uses to write them to
        ' rows 4, 7, 8, 9, 11, 12 and 14.
        txtUsers_ACC_T_BarCode1.Text = Users_ACC_T_BarCode1
        txtUsers_ACC_T_BarCode2.Text = Users_ACC_T_BarCode2
        txtUsers_ACC_T_BarCode3.Text = Users_ACC_T_BarCode3
        txtUsers_ACC_T_BarCode4.Text = Users_ACC_T_BarCode4
        txtUsers_ACC_T_BarCode5.Text = Users_ACC_T_BarCode5
        txtUsers_ACC_T_BarCode6.Text = Users_ACC_T_BarCode6
        txtUsers_ACC_T_BarCode7.Text = Users_ACC_T_BarCode7

        ' Only the values 0 and 1 select a radio button. Any other stored screen or scale type
        ' leaves both buttons of the pair as they were.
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
        ' Row 23 returns MaxChar with the amount-due and currency texts. Rows 24 and 25 return the
        ' total text with the screen type, and the change text with the baud rate, mirroring
        ' S_Save.
        Read_ACC_T(23, Users_ACC_T_MaxChar, txtUsers_ACC_T_AmountDueText.Text, txtUsers_ACC_T_Currency.Text, 0)
        Read_ACC_T(24, 0, txtUsers_ACC_T_TotalText.Text, "", Users_ACC_T_ScreenType)
        Read_ACC_T(25, 0, txtUsers_ACC_T_ChangeText.Text, txtUsers_ACC_T_BaudRate.Text, 0)

        '--------------------
        If Users_ACC_T_Num1 = 0 Then ACC_T_Num1.Checked = False Else ACC_T_Num1.Checked = True
        ' A checkbox is ticked for any non-zero Num, the inverse of the 1 or 0 S_Save writes; for
        ' example, a stored 2 would also show as ticked.
        If Users_ACC_T_Num5 = 0 Then ACC_T_Num5.Checked = False Else ACC_T_Num5.Checked = True
        If Users_ACC_T_Num6 = 0 Then ACC_T_Num6.Checked = False Else ACC_T_Num6.Checked = True
        '----
        If Users_ACC_T_Note5 = "" Then ACC_T_Note5.Checked = False Else ACC_T_Note5.Checked = True
        ' Note-based flags count as ticked when non-empty, matching the "X" or empty string that
        ' S_Save writes.
        If Users_ACC_T_Note6 = "" Then ACC_T_Note6.Checked = False Else ACC_T_Note6.Checked = True
        txtUsers_ACC_T_MaxChar.Text = Users_ACC_T_MaxChar

        ' The Pole checkbox is ticked for any non-zero Num from row 22.
        If Users_ACC_T_Pole = 0 Then txtUsers_ACC_T_Pole.Checked = False Else txtUsers_ACC_T_Pole.Checked = True

        '----------------------
        Check0.Checked = Users_Check(0)
        ' Each of these checkboxes maps one-to-one to the Users_Check index of the same number.
        ' The remaining Check columns are shown through List1 instead.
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
        ' List1 index map, shared with S_Save: each item shows either a Check column through
        ' Users_Check or a U column through Users_EmpChk. For example, item 2 is Check19, item 6
        ' is U81 and item 32 is Check9, while items 26 and 29 come from ACC_T rows 2 and 1.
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
        ' Item 26 follows row 2's Num, ticked for any non-zero value.
        If Users_ACC_T_Num2 = 0 Then
            List1.SetItemChecked(26, False)
        Else
            List1.SetItemChecked(26, True)
        End If
        List1.SetItemChecked(27, Users_Check(16))
        List1.SetItemChecked(28, Users_Check(25))

        ' Item 29 follows row 1's Note: a non-empty Note ticks it, and S_Save writes "X" back when
        ' it is ticked.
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


    ''' <summary>
    ''' Moves List_Id to the same index so the Number at that position becomes NumRec, then reloads
    ''' every control for that user. Setting SelectedIndex in Load raises this event for the first
    ''' user.
    ''' </summary>
    Private Sub Users_List_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Users_List.SelectedIndexChanged
        List_Id.SelectedIndex = Users_List.SelectedIndex
        NumRec = List_Id.Items(List_Id.SelectedIndex)
        Read_Card()
    End Sub
    ''' <summary>
    ''' Lets the user choose a folder for Text04. An empty SelectedPath changes nothing.
    ''' </summary>
    Private Sub CmdEdit1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdEdit1.Click
        On Error Resume Next
        FrmMain.FolderBrowserDialog1.ShowDialog()
        If Not FrmMain.FolderBrowserDialog1.SelectedPath = "" Then
            ' Mid at position Len gives the last character, so a trailing backslash is added only
            ' when missing: C:\Data becomes C:\Data\, while a root such as D:\ is kept as is.
            If Mid(FrmMain.FolderBrowserDialog1.SelectedPath, Len(FrmMain.FolderBrowserDialog1.SelectedPath), 1) = "\" Then
                Text04.Text = FrmMain.FolderBrowserDialog1.SelectedPath
            Else
                Text04.Text = FrmMain.FolderBrowserDialog1.SelectedPath & "\"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies another user's settings into this form. NumRec is set to the Number of the user
    ''' chosen in FrmUserE, Read_Card loads that user, and then NumRec is restored. A following save
    ''' therefore writes those values to the user still selected here.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim X As New FrmUserE
        If X.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            T_NumRec = NumRec
            ' FrmUserE's own List_Id is moved to its List1 selection, the same pairing used
            ' between Users_List and List_Id in this form.
            X.List_Id.SelectedIndex = X.List1.SelectedIndex
            NumRec = X.List_Id.Items(X.List_Id.SelectedIndex)

            Read_Card()
            NumRec = T_NumRec
        End If
    End Sub
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        S_Save()
    End Sub
    
    ''' <summary>
    ''' When Users_Check(3) is set, the form asks before closing: Cancel keeps it open, Yes saves
    ''' first, and any other answer closes without saving. Otherwise it closes at once.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim Q As Integer
        If Users_Check(3) = True Then
            Q = MsgBox(LMessage(17), MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore, STitle)
            If Q = MsgBoxResult.Cancel Then Exit Sub
            If Q = MsgBoxResult.Yes Then S_Save()
            Me.Close()
        Else
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Escape and F10 focus the exit or save button and send Enter, so the same click handlers and
    ''' prompts run as for a mouse click. F10 does nothing while CmdSave is disabled.
    ''' </summary>
    Private Sub FrmCNE1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub
    ''' <summary>
    ''' Calls Read_Group, Read_Stock, Read_SMoney and Read_Printer on the selection controls before
    ''' Read_Users. Setting index 0 then raises Users_List_SelectedIndexChanged, which loads the
    ''' first user. Check15 and Check99 are visible only when ELVIZA22 is True.
    ''' </summary>
    Private Sub FrmCNE1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Read_Group(SGroup)
        Read_Stock(Stock)
        Read_SMoney(Money)
        Read_SMoney(Money1)
        Read_Printer(Text01)
        Read_Printer(Text02)
        Read_Printer(Text03)
        Read_Users()
        Check15.Visible = ELVIZA22
        Check99.Visible = ELVIZA22
        Users_List.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Discards a typed apostrophe in these text fields. Their contents end up inside quoted SQL
    ''' literals in S_Save, where SqlText doubles any quote that still gets in.
    ''' </summary>
    Private Sub Title1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Title1.KeyPress, Title2.KeyPress, Title3.KeyPress, ACC_T_NumDoc1.KeyPress, ACC_T_NumDoc2.KeyPress, ACC_T_NumDoc3.KeyPress, ACC_T_Note2.KeyPress, ACC_T_NumDoc4.KeyPress, ACC_T_Note3.KeyPress, ACC_T_Note4.KeyPress, ACC_T_Users_Footer0.KeyPress, ACC_T_Users_Footer1.KeyPress, ACC_T_Users_Footer2.KeyPress, ACC_T_Users_Footer3.KeyPress, ACC_T_Users_Footer4.KeyPress, ACC_T_Users_Header0.KeyPress, ACC_T_Users_Header1.KeyPress, ACC_T_Users_Header2.KeyPress, ACC_T_Users_Header3.KeyPress, ACC_T_Users_Header4.KeyPress, txtUsers_ACC_T_FromEmail.KeyPress, txtUsers_ACC_T_FromPassword.KeyPress, txtUsers_ACC_T_ToEmail.KeyPress, txtUsers_ACC_T_ComPort.KeyPress, txtUsers_ACC_T_WelcomeText.KeyPress, txtUsers_ACC_T_AmountDueText.KeyPress, txtUsers_ACC_T_TotalText.KeyPress, txtUsers_ACC_T_ChangeText.KeyPress, txtUsers_ACC_T_Currency.KeyPress, Name13.KeyPress, Name1.KeyPress, Name3.KeyPress, Text06.KeyPress, Text04.KeyPress
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Accepts only backspace (8), the minus sign (45) and the digits 0 to 9 (48 to 57); every
    ''' other key is discarded.
    ''' </summary>
    Private Sub Code1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Code1.KeyPress, Code3.KeyPress, Text05.KeyPress, txtUsers_ACC_T_InvDigit.KeyPress, txtUsers_ACC_T_MaxChar.KeyPress, txtUsers_ACC_T_Year.KeyPress
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then e.Handled = False Else e.Handled = True
    End Sub
    ''' <summary>
    ''' Same filter as Code1_KeyPress plus the period (46), so decimal amounts can be typed.
    ''' </summary>
    Private Sub NH_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ACC_T_NumDoc6.KeyPress, ACC_T_Amount6.KeyPress, ACC_T_Amount5.KeyPress, ACC_T_Amount1.KeyPress
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then e.Handled = False Else e.Handled = True
    End Sub
End Class
