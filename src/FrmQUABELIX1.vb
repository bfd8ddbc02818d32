' Runs a table-service point-of-sale order screen. It draws category and item buttons from the
' stock tables, and the cashier builds order lines in the grid DG1 by button, barcode or typed
' search while totals, tax and discount are kept in step. The order is saved as a draft or as a
' posted sale. Work flows through shared form fields: DS is the DataSet that nearly every query
' fills, NumRec is the key of the stored order header (0 while unsaved), and dano gates SumNumbers
' so totals are not recomputed while a card is being filled. Fill_Card loads or resets a card and
' Ref reloads the grid from saved lines. S_Save and SS_Save write the header and lines, and Save
' adds the payment dialogs and receipt printing behind the cash, credit and account buttons.
' Kitchen tickets print per section and per source, marking printed lines P or PP in grid column
' 5, which is saved as the line's Serial, so later prints skip those lines and later edits are
' restricted.
Imports System.IO.Ports
Imports System.Security.Cryptography
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Management
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports MySql.Data.MySqlClient
Imports System.Data.Common
Imports System.IO
Imports System.Math
#Region "Imports"
Imports System.Data.OleDb
Imports MySql.Data
Imports System.Data.SqlCeException
Imports System.Data.SqlServerCe
Imports Microsoft.SqlServer
#End Region
Imports System.Data.Odbc
Imports Analog.Analog

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmQUABELIX1
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents CmdCancel As System.Windows.Forms.Button

    ''' <summary>
    ''' Customer record number of the chosen table. It is set from FoFo after a picker dialog or
    ''' from the NCustomer field of a loaded header, and for a new card Fill_Card looks it up in
    ''' ACC_X to fill the table label and head count.
    ''' </summary>
    Dim tFoFo As Integer
    ''' <summary>
    ''' DataSet reused by almost every query in the form. Callers clear the table they used, or the
    ''' whole set, once they are done with it, and several methods read Rows(0) right after a query,
    ''' so these clears matter whenever one method calls another between a read and its use.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' VIP record number from ACC_B; 0 means no VIP. Read_Customer_VIP skips the lookup at 0,
    ''' PrintPageHandler2 prints the VIP line only when it is nonzero, and SS_Save stores it in the
    ''' header's Pay field.
    ''' </summary>
    Dim Pay As Integer = 0
    ''' <summary>
    ''' Count of receipt copies printed for this order. PrintPageHandler2 raises it by one per
    ''' saved-order printout and writes it back to Stock_F at once, and the kitchen tickets print it
    ''' next to PayTime.
    ''' </summary>
    Dim CPay As Integer = 0
    ''' <summary>
    ''' Last search text. CmdFind offers it as the default, and F11 in the form's KeyDown repeats
    ''' the search with it without a dialog.
    ''' </summary>
    Dim SFind As String = ""
    ''' <summary>
    ''' Code of the account the sale posts to. It is reset from Users_Code3, read from the header
    ''' when loading, passed to Get_UPrice for pricing, and S_Save refuses to save while it is
    ''' empty.
    ''' </summary>
    Dim SCode As String = ""
    ''' <summary>
    ''' Name of the section or source currently being printed. The print loops set Section and
    ''' Source before each Print call, and the page handlers read them to choose which lines to
    ''' draw.
    ''' </summary>
    Dim Section As String
    Dim Source As String
    ''' <summary>
    ''' Sections and Sources are ListBoxes used only as lists of names, filled by Fill_Sections,
    ''' Fill_Sources or Fill_Sections_For_Table; the ticket footers also list the other names they
    ''' hold.
    ''' </summary>
    Dim Sections As New ListBox
    Dim Sources As New ListBox
    ''' <summary>
    ''' Payment kind: "Cash", "Credit" or "Debit". It chooses the payment dialog in Save and the
    ''' label printed on slips and receipts, and the Debit dialog can change it to Cash or Credit
    ''' before the final save.
    ''' </summary>
    Dim PayE As String = "Cash"
    ''' <summary>
    ''' SolM is passed to Get_UPrice and stored with each price record. Discount is a percentage
    ''' that SumNumbers applies to lines whose column 19 is not -1. Payment is the rounding
    ''' adjustment from the round logic, added into SolNet.
    ''' </summary>
    Dim SolM, Discount, Payment As Double
    ''' <summary>
    ''' Ok carries the outcome of Is_Older and S_Save back to callers, Send is True once the order
    ''' is posted rather than drafted, and dano is the recompute guard read by SumNumbers and the
    ''' TextChanged handler.
    ''' </summary>
    Dim Ok, Send, dano As Boolean
    ''' <summary>
    ''' True while an overlay editor (Text1 or ACombo1) sits over a grid cell; DG1_CellClick uses it
    ''' to commit the pending value before the click moves the selection.
    ''' </summary>
    Dim bDoNotEdit As Boolean = False
    ''' <summary>
    ''' Currency names, seeded from user settings when the form is created and overwritten by
    ''' Fill_Card, either from the same settings or from the loaded header.
    ''' </summary>
    Dim SMoney As String = Users_Money1
    Dim RMoney As String = Users_RmzMoney1
    ''' <summary>
    ''' NumRec is the Stock_F key of the order (0 until the first save creates it). NumCode is the
    ''' account's record number. LastCol and LastRow remember the cell under the overlay editor so
    ''' the commit reaches the right cell even after focus moves.
    ''' </summary>
    Dim NumRec, NumCode, NCustomer, LastCol, LastRow As Integer
    ''' <summary>
    ''' Form-wide scratch integers used as loop counters, dialog results and row indexes by many
    ''' methods; a method that calls another between setting and reading i or j can find them
    ''' overwritten.
    ''' </summary>
    Dim i, j As Integer
    ''' <summary>
    ''' Sequential order number shown in the title; new numbers come from Read_NumB_Stock_F or
    ''' Read_Send_NumB_Stock_F.
    ''' </summary>
    Dim NumB As Integer
    ''' <summary>
    ''' SolD is the cash part and SolPay the cash plus card part of what was paid. Fill_Card derives
    ''' the printed split from them, and drafts keep both at zero.
    ''' </summary>
    Dim SolD As Double
    Dim SolPay As Double
    ''' <summary>
    ''' Payment split printed on receipts: cash, card and the amount left on account.
    ''' </summary>
    Dim PCash, PCredit, PDebit As Double
    ''' <summary>
    ''' Buttons created at run time for the group panel (Panel2) and the item panel (Panel1). The
    ''' lists let the builders dispose the previous buttons before laying out new ones.
    ''' </summary>
    Private GroupList As New List(Of Button)
    Private ItemsList As New List(Of Button)
    ''' <summary>
    ''' Serial port for the customer pole display. Open_Pole opens it, Sum_Qty writes prices to it,
    ''' and Close_Pole closes it around payment dialogs and when the form closes.
    ''' </summary>
    Dim Pole As New System.IO.Ports.SerialPort

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Dispose sits in Finally so it runs even if disposing the component
            ' container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

#Region " Windows Form Designer generated code "

#End Region


    ''' <summary>
    ''' Shows the welcome text on the pole display when it is enabled and a COM port is set. With On
    ''' Error Resume Next, a port that fails to open leaves the display blank and the later writes
    ''' fail without any message.
    ''' </summary>
    Private Sub Open_Pole()
        On Error Resume Next
        If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
            Dim ss As String = ""
            With Pole
                .PortName = Users_ACC_T_ComPort
                .BaudRate = Val(Users_ACC_T_BaudRate)
                .Parity = Parity.None
                .DataBits = 8
                .StopBits = StopBits.One
                If Not .IsOpen Then .Open()

                '1 = LCD
                '0 = Text

                If Users_ACC_T_ScreenType = 0 Then
                    ' Centres the welcome text. With MaxChar 20 and "HELLO": Int((20-5)/2) = 7,
                    ' PadLeft(13) gives 8 spaces and the 5 letters, and the loop below adds 7
                    ' trailing spaces to fill 20 characters.
                    ss = Users_ACC_T_WelcomeText.PadLeft(Users_ACC_T_MaxChar - Int((Users_ACC_T_MaxChar - Users_ACC_T_WelcomeText.Length) / 2), " ")

                    For a As Integer = 1 To (Users_ACC_T_MaxChar - Len(ss))
                        ss = ss & " "
                    Next
                    .Write(ss)
                    ' A second line of MaxChar blanks clears whatever the display showed on its
                    ' other line.
                    .Write("".PadLeft(Users_ACC_T_MaxChar, " "))
                Else
                    ' For the LCD type the welcome text holds a number, and Val of it is sent as a
                    ' single character code rather than as readable text.
                    .Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
                End If
            End With
        End If
        ' The second screen is shown whenever the pole option is on and more than one monitor
        ' exists, whether or not a COM port is configured.
        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
            Second_Screen.Set_Size(1)
            Second_Screen.Set_Item(Users_ACC_T_WelcomeText, Users_Title1, DG1, SolNet.Text)
        End If
    End Sub
    ''' <summary>
    ''' Releases the pole port; errors, such as closing a port that never opened, are ignored.
    ''' </summary>
    Private Sub Close_Pole()
        On Error Resume Next
        Pole.Close()
        Pole.Dispose()
    End Sub
    ''' <summary>
    ''' Rebuilds Panel2 with one button per main group (distinct UserName in Stock_W) and resizes
    ''' the surrounding group boxes so the panel holds every row of buttons.
    ''' </summary>
    Private Sub Read_Main_Groups()
        On Error Resume Next
        Dim btnox As System.Windows.Forms.Button
        Dim c3, red, common As Integer
        Dim size As Integer
        Dim upper, lower As Integer
        Dim item As Integer
        Dim Hh As Integer

        ' Grouping by UserName gives one row per main group; Max(Note) picks a single note per
        ' group to serve as its picture file name or colour.
        Read_To_DataSet("Select [UserName], Max([Note]) AS [FNote] From [Stock_W] Where [UserName] <> '' Group By [UserName] Order By [UserName]", "Stock_W", DS)


        ' Disposing a control also removes it from its parent panel, so old group and item buttons
        ' vanish before the new layout is drawn.
        For item = 0 To GroupList.Count - 1
            GroupList(item).Dispose()
        Next item
        For item = 0 To ItemsList.Count - 1
            ItemsList(item).Dispose()
        Next item
        ItemsList.Clear()
        GroupList.Clear()
        upper = 2 ' التحديد الاعلى للزر
        red = 0

        ' حساب عدد الازرار في كل سطر

        size = (Panel2.Width - 27) \ Users_ACC_T_NumDoc17 ' عدد الازرار في كل سطر

        ' size is the number of buttons per row and common the width of each, which spreads the
        ' leftover pixels across the row. With a panel 757 wide and a setting of 100: size = 730 \
        ' 100 = 7 and common = 730 / 7 ≈ 104 after conversion to Integer.
        common = (Panel2.Width - 27) / size  ' عرض زر 

        ' حساب عدد الاسطر
        If DS.Tables("Stock_W").Rows.Count Mod size = 0 Then
            ' lower is the number of rows, rounded up: 10 groups at 7 per row gives 10 \ 7 + 1 = 2
            ' rows.
            lower = DS.Tables("Stock_W").Rows.Count \ size
        Else
            lower = DS.Tables("Stock_W").Rows.Count \ size + 1
        End If
        ' With more than one row of groups, Panel2 grows to lower rows of the configured height.
        ' GroupBox4 and Panel1 then lose whatever GroupBox1 gained, because Hh holds GroupBox1's
        ' old height: from 140 to 145, GroupBox4 shrinks by 5. GroupBox1 must be resized before
        ' the two lines that read it.
        If DS.Tables("Stock_W").Rows.Count > size Then
            Hh = GroupBox1.Height
            c3 = Users_ACC_T_Note17
            Panel2.Height = Users_ACC_T_Note17 * lower + 8
            GroupBox1.Height = Users_ACC_T_Note17 * lower + 25
            GroupBox4.Top = GroupBox1.Height + 6
            GroupBox4.Height = (GroupBox4.Height - GroupBox1.Height) + Hh
            Panel1.Height = (Panel1.Height - GroupBox1.Height) + Hh
        Else
            ' A single row falls back to fixed sizes: 115-pixel buttons in a 123-pixel panel
            ' inside a 140-pixel group box, with the space given back to GroupBox4 and Panel1.
            Hh = GroupBox1.Height
            c3 = 115
            Panel2.Height = 123
            GroupBox1.Height = 140
            GroupBox4.Height = (GroupBox4.Height) + Hh - 140
            Panel1.Height = (Panel1.Height) + Hh - 140
            GroupBox4.Top = GroupBox1.Height + 6
            Me.Refresh()
        End If
        ' When every row fits inside the panel height just set, size and common are recomputed
        ' with a 14-pixel margin instead of 27, which can add a button per row or widen each one.
        If lower * c3 + upper < Panel2.Height Then
            size = (Panel2.Width - 14) \ Users_ACC_T_NumDoc17  ' عدد الازرار في كل سطر
            common = (Panel2.Width - 14) / size  ' عرض زر 
        End If
        For item = 0 To DS.Tables("Stock_W").Rows.Count - 1
            btnox = New Button ' عمل زر جديد
            btnox.Width = common ' تحديد عرض الزر 
            btnox.Height = c3 ' تحديد ارتفاع الزر
            btnox.Name = "btn_Main_Group" ' اعطاء الزر اسم
            ' red is the column index and upper the y offset, so x = 7 + column × button width;
            ' with width 104 the third button starts at 7 + 2 × 104 = 215.
            btnox.Location = New Point(7 + (red * common), upper) ' اعطاء موقع الزر
            ' دليل المجموعات
            btnox.Text = DS.Tables("Stock_W").Rows(item)("UserName").ToString()
            Panel2.Controls.Add(btnox) ' اضافة الزر الى القائمة الرئيسية
            GroupList.Add(btnox)  ' اضافة الزر للقائمة
            AddHandler btnox.Click, AddressOf ButtonHandler

            GroupList(item).ForeColor = Color.Black

            '    إذا وجد صورة يتم وضعها في خلفية الزر
            If File.Exists(Users_Text04 & DS.Tables("Stock_W").Rows(item)("FNote").ToString) And DS.Tables("Stock_W").Rows(item)("FNote").ToString <> "" Then
                GroupList(item).BackColor = Color.White
                GroupList(item).TextAlign = ContentAlignment.BottomCenter
                GroupList(item).BackgroundImageLayout = ImageLayout.Zoom
                GroupList(item).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_W").Rows(item)("FNote").ToString)


            Else
                ' A 13-character note is read as a colour: characters 0-2, 5-7 and 10-12 hold red,
                ' green and blue, and positions 4 and 9 are not read, so "255; 128; 064" gives
                ' RGB(255,128,64). The bold font is applied even when the separators do not match
                ' and the colour is skipped.
                If DS.Tables("Stock_W").Rows(item)("FNote").ToString.Length = 13 Then
                    If (DS.Tables("Stock_W").Rows(item)("FNote").ToString.Substring(3, 1) = ";" _
                                And DS.Tables("Stock_W").Rows(item)("FNote").ToString.Substring(8, 1) = ";") Then _
                                GroupList(item).BackColor = Color.FromArgb(CInt(DS.Tables("Stock_W").Rows(item)("FNote").ToString.Substring(0, 3)), CInt(DS.Tables("Stock_W").Rows(item)("FNote").ToString.Substring(5, 3)), CInt(DS.Tables("Stock_W").Rows(item)("FNote").ToString.Substring(10, 3)))
                    GroupList(item).Font = New Font("Tahoma", Users_ACC_T_Num17, FontStyle.Bold)
                    GroupList(item).TextAlign = ContentAlignment.MiddleCenter
                Else
                    GroupList(item).BackColor = Color.White
                    GroupList(item).Font = New Font("Tahoma", Users_ACC_T_Num17, FontStyle.Bold)
                    GroupList(item).TextAlign = ContentAlignment.MiddleCenter
                End If
            End If

            ' After every size buttons the column resets to 0 and the y offset moves down one
            ' button height; with 7 per row, the 8th button (item 7) starts the second row.
            If ((item + 1) Mod size) = 0 Then
                red = 0

                upper = upper + c3
            Else
                red = red + 1
            End If
            GroupList(item).Cursor = Cursors.Hand
            GroupList(item).Tag = GroupList(item).BackColor
            ToolTip1.SetToolTip(GroupList(item), btnox.Text)
        Next
        ' Clears every table in DS, not only Stock_W.
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Shows the subgroups of one main group, with a back button in the first slot. If the main
    ''' group has exactly one subgroup, its items are shown straight away and the group buttons are
    ''' left as they are.
    ''' </summary>
    Private Sub Read_Groups(ByVal MainGroup As String)

        On Error Resume Next
        Dim btnox As System.Windows.Forms.Button
        Dim c3, red, common As Integer
        Dim size As Integer
        Dim upper, lower As Integer
        Dim item As Integer
        Dim Hh As Integer


        ' Each Stock_W row with this UserName is a subgroup; its Name is what Read_Items filters
        ' items by.
        Read_To_DataSet("Select * from [Stock_W] Where [UserName] = '" & Replace(MainGroup, "'", "''") & "' Order By [Code]", "Stock_W", DS)

        If DS.Tables("Stock_W").Rows.Count = 1 Then
            ' Read_Items ends with DS.Clear, which also empties the Stock_W rows read here, so
            ' this branch needs no clear of its own.
            Read_Items(DS.Tables("Stock_W").Rows(0)("Name").ToString)


        Else
            For item = 0 To GroupList.Count - 1
                GroupList(item).Dispose()
            Next item
            For item = 0 To ItemsList.Count - 1
                ItemsList(item).Dispose()
            Next item
            ItemsList.Clear()
            GroupList.Clear()
            upper = 2 ' التحديد الاعلى للزر
            red = 0

            ' حساب عدد الازرار في كل سطر

            size = (Panel2.Width - 27) \ Users_ACC_T_NumDoc17 ' عدد الازرار في كل سطر

            common = (Panel2.Width - 27) / size  ' عرض زر 

            ' حساب عدد الاسطر

            If (DS.Tables("Stock_W").Rows.Count + 1) Mod size = 0 Then
                ' The row count includes one extra slot for the back button: 6 subgroups at 7 per
                ' row make 7 buttons, which fits one row and takes the fixed-size branch below.
                lower = (DS.Tables("Stock_W").Rows.Count + 1) \ size
            Else
                lower = (DS.Tables("Stock_W").Rows.Count + 1) \ size + 1
            End If
            If (DS.Tables("Stock_W").Rows.Count + 1) > size Then
                Hh = GroupBox1.Height
                c3 = Users_ACC_T_Note17
                Panel2.Height = Users_ACC_T_Note17 * lower + 8
                GroupBox1.Height = Users_ACC_T_Note17 * lower + 25
                GroupBox4.Top = GroupBox1.Height + 6
                GroupBox4.Height = (GroupBox4.Height - GroupBox1.Height) + Hh
                Panel1.Height = (Panel1.Height - GroupBox1.Height) + Hh

            Else
                Hh = GroupBox1.Height
                c3 = 115
                Panel2.Height = 123
                GroupBox1.Height = 140
                GroupBox4.Height = (GroupBox4.Height) + Hh - 140
                Panel1.Height = (Panel1.Height) + Hh - 140
                GroupBox4.Top = GroupBox1.Height + 6
                Me.Refresh()
            End If

            If lower * c3 + upper < Panel2.Height Then
                size = (Panel2.Width - 14) \ Users_ACC_T_NumDoc17  ' عدد الازرار في كل سطر
                common = (Panel2.Width - 14) / size  ' عرض زر 
            End If
            ' The loop runs to Rows.Count inclusive: index 0 is the back button and index n shows
            ' data row n - 1, which keeps GroupList(item) lined up with the button just added.
            For item = 0 To DS.Tables("Stock_W").Rows.Count
                btnox = New Button ' عمل زر جديد
                If item = 0 Then
                    btnox.Width = common ' تحديد عرض الزر 
                    btnox.Height = c3 ' تحديد ارتفاع الزر
                    btnox.Name = "btn_Return" ' اعطاء الزر اسم
                    btnox.Location = New Point(7 + (red * common), upper) ' اعطاء موقع الزر
                    ' دليل المجموعات
                    btnox.Text = "عودة إلى الخلف"
                    Panel2.Controls.Add(btnox) ' اضافة الزر الى القائمة الرئيسية
                    GroupList.Add(btnox)  ' اضافة الزر للقائمة
                    AddHandler btnox.Click, AddressOf ButtonHandler

                    GroupList(item).ForeColor = Color.Black

                    GroupList(item).BackColor = Color.White
                    GroupList(item).TextAlign = ContentAlignment.BottomCenter

                    GroupList(item).BackgroundImageLayout = ImageLayout.Zoom
                    ' The back button borrows CmdReturn's image, and its Name "btn_Return" makes
                    ' ButtonHandler rebuild the main groups.
                    GroupList(item).BackgroundImage = CmdReturn.BackgroundImage

                    If ((item + 1) Mod size) = 0 Then
                        red = 0
                        upper = upper + c3
                    Else
                        red = red + 1
                    End If
                    GroupList(item).Cursor = Cursors.Hand
                    GroupList(item).Tag = GroupList(item).BackColor
                    ToolTip1.SetToolTip(GroupList(item), btnox.Text)
                Else

                    btnox.Width = common ' تحديد عرض الزر 
                    btnox.Height = c3 ' تحديد ارتفاع الزر
                    btnox.Name = "btn_Group" ' اعطاء الزر اسم
                    btnox.Location = New Point(7 + (red * common), upper) ' اعطاء موقع الزر
                    ' دليل المجموعات
                    btnox.Text = DS.Tables("Stock_W").Rows(item - 1)("Name").ToString
                    Panel2.Controls.Add(btnox) ' اضافة الزر الى القائمة الرئيسية
                    GroupList.Add(btnox)  ' اضافة الزر للقائمة
                    AddHandler btnox.Click, AddressOf ButtonHandler
                    GroupList(item).ForeColor = Color.Black
                    ' Subgroups use the same picture-or-colour rule as the main groups, read from
                    ' the row's own Note rather than from a grouped maximum.
                    If File.Exists(Users_Text04 & DS.Tables("Stock_W").Rows(item - 1)("Note").ToString) And DS.Tables("Stock_W").Rows(item - 1)("Note").ToString <> "" Then

                        GroupList(item).BackColor = Color.White
                        GroupList(item).TextAlign = ContentAlignment.BottomCenter
                        GroupList(item).BackgroundImageLayout = ImageLayout.Zoom

                        GroupList(item).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_W").Rows(item - 1)("Note").ToString)
                    Else

                        If DS.Tables("Stock_W").Rows(item - 1)("Note").ToString.Length = 13 Then
                            If (DS.Tables("Stock_W").Rows(item - 1)("Note").ToString.Substring(3, 1) = ";" _
                                        And DS.Tables("Stock_W").Rows(item - 1)("Note").ToString.Substring(8, 1) = ";") Then _
                                    GroupList(item).BackColor = Color.FromArgb(CInt(DS.Tables("Stock_W").Rows(item - 1)("Note").ToString.Substring(0, 3)), CInt(DS.Tables("Stock_W").Rows(item - 1)("Note").ToString.Substring(5, 3)), CInt(DS.Tables("Stock_W").Rows(item - 1)("Note").ToString.Substring(10, 3)))
                            GroupList(item).Font = New Font("Tahoma", Users_ACC_T_Num17, FontStyle.Bold)
                            GroupList(item).TextAlign = ContentAlignment.MiddleCenter
                        Else
                            GroupList(item).BackColor = Color.White
                            GroupList(item).Font = New Font("Tahoma", Users_ACC_T_Num17, FontStyle.Bold)
                            GroupList(item).TextAlign = ContentAlignment.MiddleCenter
                        End If
                    End If

                    If ((item + 1) Mod size) = 0 Then
                        red = 0

                        upper = upper + c3
                    Else
                        red = red + 1
                    End If
                    GroupList(item).Cursor = Cursors.Hand
                    GroupList(item).Tag = GroupList(item).BackColor
                    ToolTip1.SetToolTip(GroupList(item), btnox.Text)
                End If
            Next
            DS.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Fills Panel1 with one button per item of a subgroup, ordered by Maker and then Code; only
    ''' items whose Style is empty are listed.
    ''' </summary>
    Private Sub Read_Items(ByVal SGroup As String)
        On Error Resume Next

        Dim btnox As System.Windows.Forms.Button
        Dim c3, red, common As Integer
        Dim size As Integer
        Dim upper, lower As Integer
        Dim item As Integer

        For item = 0 To ItemsList.Count - 1
            ItemsList(item).Dispose()
        Next item
        ItemsList.Clear()
        upper = 2
        red = 0
        ' Button height comes from Users_ACC_T_Note18. This method never changes Panel1's height,
        ' so the panel height set by the group builders limits how many rows show.
        c3 = Users_ACC_T_Note18
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [SGroup] = '" & Replace(SGroup, "'", "''") & "' And Style = '' Order By [Maker], [Code]", "Stock_A", DS)

        size = (Panel1.Width - 27) \ Users_ACC_T_NumDoc18 ' عدد الازرار في كل سطر
        common = (Panel1.Width - 27) / size  ' عرض زر

        If DS.Tables("Stock_A").Rows.Count Mod size = 0 Then
            lower = DS.Tables("Stock_A").Rows.Count \ size
        Else
            lower = DS.Tables("Stock_A").Rows.Count \ size + 1
        End If
        ' The same narrower-margin recalculation as for groups, tested against Panel1's current
        ' height.
        If lower * c3 + upper < Panel1.Height Then
            size = (Panel1.Width - 14) \ Users_ACC_T_NumDoc18  ' عدد الازرار في كل سطر
            common = (Panel1.Width - 14) / size  ' عرض زر 
        End If
        For item = 0 To DS.Tables("Stock_A").Rows.Count - 1
            btnox = New Button ' عمل زر جديد
            btnox.Width = common ' تحديد عرض الزر 
            btnox.Height = c3 ' تحديد ارتفاع الزر
            btnox.Name = "btn_Item" ' اعطاء الزر اسم
            btnox.Location = New Point(7 + (red * common), upper) ' اعطاء موقع الزر
            btnox.Text = DS.Tables("Stock_A").Rows(item)("NameA").ToString
            ' TabIndex carries the item's Stock_A Number, and ButtonHandler queries by
            ' sender.TabIndex, so this field cannot be used for tab order without breaking item
            ' lookup.
            btnox.TabIndex = DS.Tables("Stock_A").Rows(item)("Number").ToString
            Panel1.Controls.Add(btnox) ' اضافة الزر الى القائمة الرئيسية
            ItemsList.Add(btnox)  ' اضافة الزر للقائمة
            AddHandler btnox.Click, AddressOf ButtonHandler
            ItemsList(item).ForeColor = Color.Black
            ItemsList(item).BackColor = Color.White
            ItemsList(item).Cursor = Cursors.Hand
            ' An item with a picture file gets it as a zoomed background with the caption at the
            ' bottom; otherwise its caption is centred in the configured bold font.
            If File.Exists(Users_Text04 & DS.Tables("Stock_A").Rows(item)("FileName").ToString) And DS.Tables("Stock_A").Rows(item)("FileName").ToString <> "" Then
                ItemsList(item).TextAlign = ContentAlignment.BottomCenter
                ItemsList(item).BackgroundImageLayout = ImageLayout.Zoom
                ItemsList(item).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_A").Rows(item)("FileName").ToString)
            Else
                ItemsList(item).TextAlign = ContentAlignment.MiddleCenter
                ItemsList(item).Font = New Font("Tahoma", Users_ACC_T_Num18, FontStyle.Bold)
            End If
            ' The Origin colour (same 13-character "RRR; GGG; BBB" layout) is applied after the
            ' picture test, so it can tint buttons that also have a picture.
            If DS.Tables("Stock_A").Rows(item)("Origin").ToString.Length = 13 Then
                If (DS.Tables("Stock_A").Rows(item)("Origin").ToString.Substring(3, 1) = ";" _
                            And DS.Tables("Stock_A").Rows(item)("Origin").ToString.Substring(8, 1) = ";") Then _
                            ItemsList(item).BackColor = Color.FromArgb(CInt(DS.Tables("Stock_A").Rows(item)("Origin").ToString.Substring(0, 3)), CInt(DS.Tables("Stock_A").Rows(item)("Origin").ToString.Substring(5, 3)), CInt(DS.Tables("Stock_A").Rows(item)("Origin").ToString.Substring(10, 3)))
            End If
            If ((item + 1) Mod size) = 0 Then
                red = 0

                upper = upper + c3
            Else
                red = red + 1
            End If
            ItemsList(item).Tag = ItemsList(item).BackColor
            ' The tooltip shows the Arabic name and the English name on two lines, split by
            ' Chr(13).
            ToolTip1.SetToolTip(ItemsList(item), DS.Tables("Stock_A").Rows(item)("NameA").ToString & Chr(13) & DS.Tables("Stock_A").Rows(item)("NameE").ToString)
        Next
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Stretches the form to the primary monitor and moves or stretches each control by the change
    ''' in size. Width and height are captured before resizing. With a 1024×700 design on a 1366×768
    ''' screen and no top-most flag: height 768 - 40 = 728, so t = 28 and w = 342.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Dim t As Integer
        Dim w, hh As Integer
        Me.Top = 0
        Me.Left = 0
        w = Me.Width
        hh = Me.Height
        TopMost = Users_EmpChk(96)
        Me.Size = SystemInformation.PrimaryMonitorSize
        ' A form that is not top-most is made 40 pixels shorter than the monitor.
        If Users_EmpChk(96) = False Then
            Me.Height = Me.Height - 40
        End If
        t = Me.Height - hh
        w = Me.Width - w
        ' Controls on the right edge move right by w, stretchable boxes grow by w, and controls on
        ' the bottom edge move down by t.
        SP.Left = SP.Left + w
        SolNet.Left = SolNet.Left + w
        Label14.Left = Label14.Left + w
        GroupBox1.Width = GroupBox1.Width + w
        GroupBox2.Left = GroupBox2.Left + w
        GroupBox3.Left = GroupBox3.Left + w
        GroupBox4.Width = GroupBox4.Width + w
        GroupBox4.Height = GroupBox4.Height + t
        GroupBox5.Width = GroupBox5.Width + w
        GroupBox5.Top = GroupBox5.Top + t
        GroupBox7.Left = GroupBox7.Left + w
        GroupBox8.Width = GroupBox8.Width + w
        GroupBox8.Top = GroupBox8.Top + t
        Panel1.Width = Panel1.Width + w
        Panel2.Width = Panel2.Width + w
        Panel1.Height = Panel1.Height + t
        DG1.Left = DG1.Left + w
        DG1.Height = DG1.Height + t
        CmdRef.Top = CmdRef.Top + t
        CmdFind.Top = CmdFind.Top + t
        CmdDel.Top = CmdDel.Top + t
        CmdRight.Top = CmdRight.Top + t
        CmdLeft.Top = CmdLeft.Top + t
        CmdUp.Top = CmdUp.Top + t
        CmdDown.Top = CmdDown.Top + t
        Total.Top = Total.Top + t
        SumNum.Top = SumNum.Top + t
        SumLines.Top = SumLines.Top + t
        CmdRef.Left = CmdRef.Left + w
        CmdFind.Left = CmdFind.Left + w
        CmdDel.Left = CmdDel.Left + w
        CmdRight.Left = CmdRight.Left + w
        CmdLeft.Left = CmdLeft.Left + w
        CmdUp.Left = CmdUp.Left + w
        CmdDown.Left = CmdDown.Left + w
        Total.Left = Total.Left + w
        SumNum.Left = SumNum.Left + w
        SumLines.Left = SumLines.Left + w
        Label20.Left = Label20.Left + w
        SolH.Left = SolH.Left + w
        Label1.Left = Label1.Left + w
        MVAT.Left = MVAT.Left + w
        Label2.Left = Label2.Left + w
        SolOther.Left = SolOther.Left + w
        Label18.Left = Label18.Left + w
        SalesMan.Left = SalesMan.Left + w
        Label17.Left = Label17.Left + w
        Note.Width = Note.Width + w
        CmdExit.Left = CmdExit.Left + w
        CmdRound.Left = CmdRound.Left + w
        CmdCombine.Left = CmdCombine.Left + w
        CmdCashDrawer.Left = CmdCashDrawer.Left + w
        Label7.Left = Label7.Left + w
        BBarCode.Left = BBarCode.Left + w
        ' The group buttons are rebuilt last because their layout depends on Panel2's new width.
        Read_Main_Groups()
    End Sub
    ''' <summary>
    ''' Grid columns by index, as filled by Ref and the item loaders: 0 stock, 1 group, 2 code, 3
    ''' name, 4 barcode or source, 5 print mark P/PP, 6 section, 7 print group, 8 quantity, 9 price
    ''' type, 10 discount %, 11 VAT %, 12 unit price, 13 line total, 14 line tax, 15 note, 16
    ''' print-time row order, 17 gathered flag, 18 English name, 19 group number.
    ''' </summary>
    Private Sub DG_Size()
        On Error Resume Next

        With DG1
            .Columns(5).Width = 20
            .Columns(8).Width = 60
            .Columns(12).Width = 80
            .Columns(13).Width = 80
            .Columns(15).Width = 160
            ' Column 3 (the name) takes whatever width the fixed columns leave.
            .Columns(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        End With
    End Sub


    ''' <summary>
    ''' Reloads the grid from the saved lines of order NumRec, then adds 50 blank rows for new
    ''' entries.
    ''' </summary>
    Private Sub Ref()
        On Error Resume Next
        Dim SRow As Integer = -1
        Dim j As Integer
        With DG1
            ' Removing row 0 RowCount times empties the grid; the loop bound is fixed when the
            ' loop starts, so the shrinking count does not matter.
            For j = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next j
            Call DG_Size()
            ' Lines that are identical apart from quantity and amounts are merged by the Group By,
            ' with summed Qty, Total and TVAT. TypeE = '' leaves out the component lines that
            ' SS_Save writes with TypeE 'X' for gathered items.
            Read_To_DataSet("SELECT Stock, SGroup, Code, Name, BarCode, Serial, Mensure, Color, Sum(Qty) AS SQty, Type, Discount, VAT, UPrice, Sum(Total) AS STotal, Sum(TVAT) AS STVAT, Note, Gather FROM Stock_G Where Number = " & NumRec & " And TypeE = '' Group By Stock, SGroup, Code, Name, BarCode, Serial, Mensure, Color, Type, Discount, VAT, UPrice, Note, Gather Order By SGroup, Name", "Stock_G", DS)
            For j = 1 To DS.Tables("Stock_G").Rows.Count
                .RowCount += 1
                SRow += 1
                ' Row headers show 1-based line numbers.
                .Rows.Item(SRow).HeaderCell.Value = (SRow + 1).ToString
                '[Stock, SGroup, Code, Name, BarCode, Serial, Mensure, Color, [SQty], Type, Discount, VAT, UPrice, [STotal], [STVAT], Note, Gather]
                .Item(0, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("Stock").ToString
                .Item(1, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("SGroup").ToString
                .Item(2, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("Code").ToString
                .Item(3, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("Name").ToString
                .Item(4, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("BarCode").ToString
                .Item(5, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("Serial").ToString
                .Item(6, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("Mensure").ToString
                .Item(7, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("Color").ToString
                .Item(8, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("SQty").ToString
                .Item(9, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("Type").ToString
                .Item(10, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("Discount").ToString
                .Item(11, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("VAT").ToString
                .Item(12, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("UPrice").ToString
                .Item(13, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("STotal").ToString
                .Item(14, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("STVAT").ToString
                .Item(15, SRow).Value = DS.Tables("Stock_G").Rows.Item(SRow)("Note").ToString
                .Item(17, SRow).Value = CBool(DS.Tables("Stock_G").Rows.Item(SRow)("Gather").ToString)
                ' Columns 18 and 19 are not stored in Stock_G; they are passed with the code to
                ' Read_NameE.
                Call Read_NameE(.Item(2, SRow).Value, .Item(18, SRow).Value, .Item(19, SRow).Value)
                ' A negative saved quantity turns on CheckBox1, the mode in which Add_To_DG1
                ' counts items down instead of up.
                If Val(.Item(8, SRow).Value) < 0 Then CheckBox1.Checked = True
            Next j
            ' Fifty blank rows give space to type new lines after the loaded ones.
            .RowCount += 50
            DS.Tables("Stock_G").Clear()
        End With
    End Sub
    ''' <summary>
    ''' Applies typed text to a cell. A name typed into column 3 of a row with no code is looked up;
    ''' exactly one match fills the whole row, and anything else opens the item search dialog with
    ''' the text. Every other case just stores the text.
    ''' </summary>
    Private Sub Check_Evdario(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        Dim DGtmp As DataGridView = DG1
        If Col = 3 And TextValue <> "" And DGtmp(2, Row).Value = "" Then
            Dim SafeValue As String = Replace(TextValue, "'", "''")
            ' The text is matched as a substring of either name or exactly against the code, among
            ' items whose Style is empty.
            Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & SafeValue & "%' Or [NameE] like '%" & SafeValue & "%' Or [Code] = '" & SafeValue & "') And Style = ''", "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count = 1 Then
                If DGtmp(0, Row).Value = "" Then DGtmp(0, Row).Value = Users_Stock
                DGtmp(1, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("SGroup").ToString
                DGtmp(2, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("Code").ToString
                DGtmp(3, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("NameA").ToString
                DGtmp(4, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("Source").ToString
                ' DefType chooses whether price type Type1 or Type2 goes into column 9; Get_UPrice
                ' below reads that column, so it must be set first.
                If CBool(DS.Tables("Stock_A").Rows.Item(0)("DefType").ToString) Then DGtmp(9, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("Type1").ToString Else DGtmp(9, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("Type2").ToString
                DGtmp(6, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("Mensure").ToString
                DGtmp(7, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("Color").ToString
                ' An empty or zero quantity becomes 1 so the line total is never zero for a newly
                ' found item.
                If Val(DGtmp(8, Row).Value) = 0 Then DGtmp(8, Row).Value = 1
                DGtmp(10, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("NH").ToString
                DGtmp(11, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("VAT").ToString
                DGtmp(12, Row).Value = Get_UPrice(DGtmp(2, Row).Value, SCode, DGtmp(9, Row).Value, TSale.Text, SolM, SMoney, True)
                DGtmp(17, Row).Value = CBool(DS.Tables("Stock_A").Rows.Item(0)("Gather").ToString)
                DGtmp(18, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("NameE").ToString
                DGtmp(19, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("GNum").ToString

                ' Sum_Qty computes the line total and refreshes the document totals and the pole
                ' display.
                Call Sum_Qty(Col, Row)
            Else
                ' DS is cleared before the search dialog opens so that Activation_FrmBL1's own
                ' queries start without these rows.
                DS.Clear()
                Call Activation_FrmBL1("", TextValue, DGtmp(1, Row).Value, Row)
            End If
            DS.Clear()
        Else
            DGtmp(Col, Row).Value = TextValue
        End If
        DGtmp = Nothing
    End Sub
    ''' <summary>
    ''' Commits the overlay editor into the grid. Quantity, price and total (columns 8, 12, 13) are
    ''' stored as Val of the text, so non-numeric input becomes 0, and the line is recomputed; other
    ''' columns go through Check_Evdario.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        Dim DGtmp As DataGridView = DG1
        If Text1.Visible Then
            If Col = 8 Or Col = 12 Or Col = 13 Then
                DGtmp(Col, Row).Value = Val(Text1.Text)
                Call Sum_Qty(Col, Row)
            Else
                Call Check_Evdario(Text1.Text, Col, Row)
            End If
            Text1.Visible = False
        Else
            If ACombo1.Visible Then
                Call Check_Evdario(ACombo1.Text, Col, Row)
                ACombo1.Visible = False
            End If
        End If
        ' Clearing the flag tells DG1_CellClick there is nothing left to commit.
        bDoNotEdit = False
        DGtmp = Nothing
    End Sub
    ''' <summary>
    ''' Places an editor over the current cell: A = 1 uses the combo ACombo1 (notes column), A = 2
    ''' the text box Text1. LastRow and LastCol record the cell so the commit targets it later.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        Dim sSize As Drawing.Rectangle
        bDoNotEdit = True
        LastRow = DG1.CurrentCell.RowIndex
        LastCol = DG1.CurrentCell.ColumnIndex
        If A = 1 Then
            sSize = DG1.GetCellDisplayRectangle(DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex, True)
            If LastCol = 15 Then ACombo1.MaxLength = 50
            ACombo1.Size = DG1.CurrentCell.Size
            ' Left mirrors the cell's x position across the grid width. With the grid at Left 10
            ' and 800 wide and a cell rectangle at Left 100 and 150 wide: 800 - 150 - 100 + 10 =
            ' 560.
            ACombo1.Left = DG1.Width - sSize.Width - sSize.Left + DG1.Left
            ACombo1.Top = sSize.Top + DG1.Top
            ACombo1.BackColor = DG1.CurrentCell.Style.BackColor
            ACombo1.ForeColor = DG1.CurrentCell.Style.ForeColor
            ACombo1.Visible = True
            ACombo1.Focus()
        ElseIf A = 2 Then
            sSize = DG1.GetCellDisplayRectangle(DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex, True)
            If LastCol = 2 Then
                ' Length limits per column: code 20, name and note 50, column 4 30, and 12 for
                ' every numeric column.
                Text1.MaxLength = 20
            ElseIf LastCol = 3 Or LastCol = 15 Then
                Text1.MaxLength = 50
            ElseIf LastCol = 4 Then
                Text1.MaxLength = 30
            Else
                Text1.MaxLength = 12
            End If
            Text1.Size = DG1.CurrentCell.Size
            Text1.Left = DG1.Width - sSize.Width - sSize.Left + DG1.Left
            Text1.Top = sSize.Top + DG1.Top
            Text1.BackColor = DG1.CurrentCell.Style.BackColor
            Text1.ForeColor = DG1.CurrentCell.Style.ForeColor
            Text1.Visible = True
            Text1.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Opens the item search dialog and writes the chosen items into the grid from the current row
    ''' downward, inserting a new row for each extra item. Result 6 (DialogResult.Yes) takes every
    ''' Stock_A row flagged SSelect = 'X'; result 1 (DialogResult.OK) takes the rows selected in the
    ''' dialog's grid.
    ''' </summary>
    Private Sub Activation_FrmBL1(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        On Error Resume Next
        ' Unless ELVIZA22 is set, rows marked "P" or "PP" in column 5 never open the search
        ' dialog.
        If Not ELVIZA22 Then
            If DG1(5, DG1.CurrentRow.Index).Value = "P" Then Exit Sub
            If DG1(5, DG1.CurrentRow.Index).Value = "PP" Then Exit Sub
        End If
        If Users_CheckL(11) Then
            Dim FrmBL1 As New FrmBLA1
            Dim j As Integer

            ' The search text and group reach the dialog through the shared fields tCode, tName
            ' and tGroup.
            tCode = ttCode : tName = ttName : tGroup = ttGroup
            i = FrmBL1.ShowDialog(Me)
            If i = 6 Then
                ' The row is taken from DG1's current row, so the Row argument of the caller is
                ' not used here.
                Row = DG1.CurrentRow.Index
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X' Order By [Code]", "Stock_A", DS)
                For j = 1 To DS.Tables("Stock_A").Rows.Count
                    If DG1(0, Row).Value = "" Then DG1(0, Row).Value = Users_Stock
                    DG1(1, Row).Value = DS.Tables("Stock_A").Rows.Item(j - 1)("SGroup").ToString
                    DG1(2, Row).Value = DS.Tables("Stock_A").Rows.Item(j - 1)("Code").ToString
                    DG1(3, Row).Value = DS.Tables("Stock_A").Rows.Item(j - 1)("NameA").ToString
                    DG1(4, Row).Value = DS.Tables("Stock_A").Rows.Item(j - 1)("Source").ToString
                    If CBool(DS.Tables("Stock_A").Rows.Item(j - 1)("DefType").ToString) Then DG1(9, Row).Value = DS.Tables("Stock_A").Rows.Item(j - 1)("Type1").ToString Else DG1(9, Row).Value = DS.Tables("Stock_A").Rows.Item(j - 1)("Type2").ToString
                    DG1(6, Row).Value = DS.Tables("Stock_A").Rows.Item(j - 1)("Mensure").ToString
                    DG1(7, Row).Value = DS.Tables("Stock_A").Rows.Item(j - 1)("Color").ToString
                    DG1(10, Row).Value = DS.Tables("Stock_A").Rows.Item(j - 1)("NH").ToString
                    DG1(11, Row).Value = DS.Tables("Stock_A").Rows.Item(j - 1)("VAT").ToString
                    DG1(12, Row).Value = Get_UPrice(DG1(2, Row).Value, SCode, DG1(9, Row).Value, TSale.Text, SolM, SMoney, True)
                    DG1(17, Row).Value = CBool(DS.Tables("Stock_A").Rows.Item(j - 1)("Gather").ToString)
                    DG1(18, Row).Value = DS.Tables("Stock_A").Rows.Item(j - 1)("NameE").ToString
                    DG1(19, Row).Value = DS.Tables("Stock_A").Rows.Item(j - 1)("GNum").ToString

                    Call Sum_Qty(DG1.CurrentCell.ColumnIndex, Row)
                    ' A new row is inserted only between items, so the last item does not leave an
                    ' extra blank row, and the current cell follows the inserted row.
                    If j < DS.Tables("Stock_A").Rows.Count Then
                        Row += 1
                        DG1.Rows.Insert(Row)
                        DG1.CurrentCell = DG1.Rows(Row).Cells(DG1.CurrentCell.ColumnIndex)
                    End If
                    ' DoEvents lets the grid repaint after each item while a long selection is
                    ' processed.
                    Application.DoEvents()
                Next j
                DS.Clear()
            ElseIf i = 1 Then
                ' i is reset and counts processed selections, so a row is inserted after every
                ' selection except the last.
                i = 0
                Row = DG1.CurrentRow.Index
                For Each DR As DataGridViewRow In FrmBL1.DG.SelectedRows
                    ' One query per selected dialog row, keyed by the Number in that row's first
                    ' column.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & FrmBL1.DG(0, DR.Index).Value, "Stock_A", DS)
                    i += 1
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If DG1(0, Row).Value = "" Then DG1(0, Row).Value = Users_Stock
                        DG1(1, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("SGroup").ToString
                        DG1(2, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("Code").ToString
                        DG1(3, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("NameA").ToString
                        DG1(4, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("Source").ToString
                        If CBool(DS.Tables("Stock_A").Rows.Item(0)("DefType").ToString) Then DG1(9, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("Type1").ToString Else DG1(9, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("Type2").ToString
                        DG1(6, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("Mensure").ToString
                        DG1(7, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("Color").ToString
                        DG1(10, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("NH").ToString
                        DG1(11, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("VAT").ToString
                        DG1(12, Row).Value = Get_UPrice(DG1(2, Row).Value, SCode, DG1(9, Row).Value, TSale.Text, SolM, SMoney, True)
                        DG1(17, Row).Value = CBool(DS.Tables("Stock_A").Rows.Item(0)("Gather").ToString)
                        DG1(18, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("NameE").ToString
                        DG1(19, Row).Value = DS.Tables("Stock_A").Rows.Item(0)("GNum").ToString

                        Call Sum_Qty(DG1.CurrentCell.ColumnIndex, Row)
                        If i < FrmBL1.DG.SelectedRows.Count Then
                            Row += 1
                            DG1.Rows.Insert(Row)
                            DG1.CurrentCell = DG1.Rows(Row).Cells(DG1.CurrentCell.ColumnIndex)
                        End If
                        Application.DoEvents()
                    End If
                    DS.Clear()
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Starts editing a cell from a keystroke. After the permission checks, F2 opens the editor
    ''' holding the cell's current value; any other key except Enter and Escape opens an empty
    ''' editor and re-sends the key so it becomes the first character typed.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        If Not ELVIZA22 Then
            ' Unless ELVIZA22 is set, rows marked "P" or "PP" lock the name and column 5. For
            ' them, the quantity can be edited only with permission 17.
            If Col = 3 And DG1(5, Row).Value = "P" Then Exit Sub
            If Col = 5 And DG1(5, Row).Value = "P" Then Exit Sub
            If Col = 3 And DG1(5, Row).Value = "PP" Then Exit Sub
            If Col = 5 And DG1(5, Row).Value = "PP" Then Exit Sub
            ' Unit price and line total can be typed only with employee permission 91, for every
            ' row.
            If (Col = 12 Or Col = 13) And Not Users_EmpChk(91) Then Exit Sub
            If Col = 8 And DG1(5, Row).Value = "P" And Not Users_Check(17) Then Exit Sub
            If Col = 8 And DG1(5, Row).Value = "PP" And Not Users_Check(17) Then Exit Sub
        End If
        If Asc(KeyCode) <> vbKeyReturn And Asc(KeyCode) <> vbKeyEscape Then
            If Asc(KeyCode) = vbKeyF2 Then
                If Col = 15 Then
                    If Users_Check(36) Then
                        ' With permission 36 the combo is filled with the shared note list (ACC_T
                        ' entries with NumK 8); SS_Save adds new notes to that list when it saves.
                        Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 8")
                    End If
                    Call Activation_Item(1)
                    ACombo1.Text = DG1(Col, Row).Value
                Else
                    Call Activation_Item(2)
                    Text1.Text = DG1(Col, Row).Value
                End If
            Else
                If Col = 15 Then
                    If Users_Check(36) Then
                        Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 8")
                    End If
                    Call Activation_Item(1)
                    ACombo1.Text = ""
                    ' SendKeys delivers the typed character to the editor that now has focus, and
                    ' {End} leaves the caret after it.
                    SendKeys.Send(KeyCode)
                Else
                    Call Activation_Item(2)
                    Text1.Text = ""
                    SendKeys.Send(KeyCode)
                    SendKeys.Send("{End}")
                End If
            End If
        End If
    End Sub

#Region "Controls"

#End Region

#Region "Variables"

#End Region

#Region "Functions"

  ''' <summary>
  ''' Resets every field for a new card, or loads the order header for NumRec, then rebuilds the
  ''' grid, totals, VIP label and payment split. dano stays False until just before Ref so that
  ''' TextChanged events raised while filling boxes do not trigger SumNumbers.
  ''' </summary>
  Private Sub Fill_Card()

    On Error Resume Next
    dano = False
    SDate.Value = Now.Date
    Audit.Checked = Not Users_EmpChk(95)
    TSale.Text = "مبيع طاولة"
    Payment = 0
    Send = False
    NumB = 0
    NumInv.Text = ""
    Note.Text = ""
    Discount = 0
    SolH.Text = CStr(0)
    SolOther.Text = CStr(0)
    MVAT.Text = CStr(0)
    CPay = 0
    SalesMan.Text = Users_UserName
    CheckBox1.Checked = False
    ' Before 06:00 the card takes the previous day's date, so a sale at 02:30 belongs to the
    ' business day that began the evening before.
    If Now.Hour <= 5 Then
      SDate.Value = DateAdd("D", -1, Now.Date)
    End If
    SolM = Users_SolM1
    PayE = "Cash"
    NumCode = CInt(Users_NumCode3)
    NCustomer = 0
    CCode.Text = ""
    Customer.Text = ""
    SMoney = Users_Money1
    RMoney = Users_RmzMoney1
    SCode = Users_Code3
    SName.Text = Users_Name3
    Pay = 0
    SolD = 0
    SolPay = 0
    PCash = 0
    PCredit = 0
    PDebit = 0

    Call Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & CStr(NumRec), "Stock_F", DS)
    If DS.Tables("Stock_F").Rows.Count > 0 Then
      ' Header fields are converted with CInt, CDbl and CBool; under On Error Resume Next a value
      ' that fails to convert leaves the reset value in place and loading continues.
      NumB = CInt(DS.Tables("Stock_F").Rows(0).Item("NumB").ToString)
      CPay = CInt(DS.Tables("Stock_F").Rows(0).Item("CPay").ToString)
      Pay = CInt(Val(DS.Tables("Stock_F").Rows(0).Item("Pay").ToString))
      tFoFo = CInt(DS.Tables("Stock_F").Rows(0).Item("NCustomer").ToString)
      NumInv.Text = DS.Tables("Stock_F").Rows(0).Item("NumInv").ToString
      PayTime.Text = DS.Tables("Stock_F").Rows(0).Item("PayTime").ToString
      SDate.Value = CDate(DS.Tables("Stock_F").Rows(0).Item("Date").ToString)
      NumCode = CInt(DS.Tables("Stock_F").Rows(0).Item("NumCode").ToString)
      SName.Text = DS.Tables("Stock_F").Rows(0).Item("Name").ToString
      SCode = DS.Tables("Stock_F").Rows(0).Item("Code").ToString
      NCustomer = CInt(DS.Tables("Stock_F").Rows(0).Item("NCustomer").ToString)
      Customer.Text = DS.Tables("Stock_F").Rows(0).Item("Customer").ToString
      CCode.Text = DS.Tables("Stock_F").Rows(0).Item("CCode").ToString
      SMoney = DS.Tables("Stock_F").Rows(0).Item("Money").ToString
      RMoney = DS.Tables("Stock_F").Rows(0).Item("RMoney").ToString
      SolM = CDbl(DS.Tables("Stock_F").Rows(0).Item("SolM").ToString)
      Discount = CDbl(DS.Tables("Stock_F").Rows(0).Item("Discount").ToString)
      SolOther.Text = DS.Tables("Stock_F").Rows(0).Item("SolOther").ToString
      MVAT.Text = DS.Tables("Stock_F").Rows(0).Item("MVAT").ToString
      SolH.Text = DS.Tables("Stock_F").Rows(0).Item("SolH").ToString
      Payment = CDbl(DS.Tables("Stock_F").Rows(0).Item("Payment").ToString)
      SalesMan.Text = DS.Tables("Stock_F").Rows(0).Item("SalesMan").ToString
      Note.Text = DS.Tables("Stock_F").Rows(0).Item("Note").ToString
      Send = CBool(DS.Tables("Stock_F").Rows(0).Item("Send").ToString)
      ' tTPay and tNoInv are form-independent fields that carry the payment type and document name
      ' from the header.
      tTPay = DS.Tables("Stock_F").Rows(0).Item("TPay").ToString
      tNoInv = DS.Tables("Stock_F").Rows(0).Item("NoInv").ToString
      PayE = DS.Tables("Stock_F").Rows(0).Item("PayE").ToString
      SolD = CDbl(DS.Tables("Stock_F").Rows(0).Item("SolD").ToString)
      SolPay = CDbl(DS.Tables("Stock_F").Rows(0).Item("SolPay").ToString)
      ' The title shows the user who saved, the order number, the last update date and NumOrder,
      ' the hour:minute stamp that SS_Save writes.
      Me.Text = "نقاط البيع (طاولات) / " & DS.Tables("Stock_F").Rows(0).Item("UserName").ToString & " - " & _
                DS.Tables("Stock_F").Rows(0).Item("NumB").ToString & " - آخر تحديث : " & _
                Format(CDate(DS.Tables("Stock_F").Rows(0).Item("LastDate").ToString), "dd/MM/yyyy") & " - " & _
                DS.Tables("Stock_F").Rows(0).Item("NumOrder").ToString
      TPay.Text = DS.Tables("Stock_F").Rows(0).Item("TPay").ToString
      SP.Checked = CBool(DS.Tables("Stock_F").Rows(0).Item("SP").ToString)
      Audit.Checked = CBool(DS.Tables("Stock_F").Rows(0).Item("Audit").ToString)
    Else


      ' For a new card the chosen table's ACC_X record gives the head count (Note into CCode), the
      ' customer number and the table label (UserName into Customer).
      Read_To_DataSet("SELECT * FROM [ACC_X] Where [Number] = " & CStr(tFoFo), "ACC_X", DS)
      If DS.Tables("ACC_X").Rows.Count > 0 Then
        CCode.Text = DS.Tables("ACC_X").Rows(0).Item("Note").ToString
        NCustomer = CInt(DS.Tables("ACC_X").Rows(0).Item("Number").ToString)
        Customer.Text = DS.Tables("ACC_X").Rows(0).Item("UserName").ToString
      End If
      DS.Tables("ACC_X").Clear()

      GroupBox3.Text = " VIP "
      TPay.Text = tTPay
      SP.Checked = False
      ' Reserves the next order number and PayTime for this new card from the point-of-sale
      ' series.
      Read_NumB_Stock_F("نقاط البيع", NumB, "")
      Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
      Me.Text = "نقاط البيع (طاولات) / " & Users_UserName & " - جديد - " & CStr(NumB)
    End If
    ' A card that has not been posted is always editable; for posted cards New_Edit(18) keeps
    ' whatever the caller set, such as ELVIZA22 from CmdInvList or permission 102 from the draft
    ' list.
    If Not New_Edit(18) And Not Send Then New_Edit(18) = True

    DS.Clear()
    Garsarex()
    dano = True
    Ref()
    SumNumbers()
    Read_Customer_VIP()
    ' Rebuilds the printed payment split from saved totals: with SolD 30, SolPay 70 and net 100,
    ' the result is cash 30, card 40 and 30 on account.
    PCash = SolD
    PCredit = Math.Round(SolPay - SolD, Users_Digits)
    PDebit = Math.Round(Val(SolNet.Text) - SolPay, Users_Digits)

    ' OldDG holds lines parked by CmdAddOrder; a freshly loaded card starts with none.
    For i As Integer = 0 To OldDG.RowCount - 1
      OldDG.Rows.RemoveAt(0)
    Next
    CmdAddOrder.BackColor = Color.White
    BBarCode.Focus()
    Call Open_Pole()
  End Sub

  ''' <summary>
  ''' Sets Ok True when NumInv is free in the point-of-sale series or belongs to this order, and
  ''' False when another order already uses it; only the first matching row is read. If DatabaseType
  ''' matches none of the three branches, Ok keeps its previous value.
  ''' </summary>
  Private Sub Is_Older()
    On Error Resume Next

    ' The same check is repeated once per DatabaseType, each using the shared command and reader
    ' objects of that branch with NumInv passed as a parameter.
    If DatabaseType = DatabaseTypes.SqlServerCe Then
      GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = '" & "نقاط البيع" & "' And [NumInv] = @NumInv"
      GSQLCmd.Parameters.Clear()
      GSQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
      GDR = GSQLCmd.ExecuteReader

      GDR.Read()
      If Not GDR.HasRows Then
        Ok = True
      ElseIf GDR.Item("Number") = NumRec Then
        Ok = True
      ElseIf GDR.Item("Number") <> NumRec Then
        Ok = False
      End If
      GDR.Close()
      GSQLCmd.Parameters.Clear()
    End If

    If DatabaseType = DatabaseTypes.Access Then
      AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = '" & "نقاط البيع" & "' And [NumInv] = @NumInv"
      AccessCmd.Parameters.Clear()
      AccessCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
      AccessDR = AccessCmd.ExecuteReader

      AccessDR.Read()
      If Not AccessDR.HasRows Then
        Ok = True
      ElseIf AccessDR.Item("Number") = NumRec Then
        Ok = True
      ElseIf AccessDR.Item("Number") <> NumRec Then
        Ok = False
      End If
      AccessDR.Close()
      AccessCmd.Parameters.Clear()
    End If

    If DatabaseType = DatabaseTypes.SqlServer Then
      MySQLCmd.CommandText = "Select Number from Stock_F Where NoInv = '" & "نقاط البيع" & "' And NumInv = @NumInv"
      MySQLCmd.Parameters.Clear()
      MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
      MyDR = MySQLCmd.ExecuteReader

      MyDR.Read()
      If Not MyDR.HasRows Then
        Ok = True
      ElseIf MyDR.Item("Number") = NumRec Then
        Ok = True
      ElseIf MyDR.Item("Number") <> NumRec Then
        Ok = False
      End If
      MyDR.Close()
      MySQLCmd.Parameters.Clear()
    End If

  End Sub
#End Region


    ''' <summary>
    ''' Writes the current card to the database. Unsent cards drop their payment amounts, and
    ''' existing orders first have their stock effect and lines removed. New orders get numbers and
    ''' an empty header. Parked OldDG lines are merged back, each coded grid row is written with its
    ''' stock and price records, and the header is updated last.
    ''' </summary>
    Private Sub SS_Save()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        Dim Date1, Date2 As String

        Dim SSend As String = ""
        Dim SSendE As String = ""
        Dim S, R, P As Integer
        Dim SumD As Double

        Date1 = ""
        Date2 = ""

        ' A draft carries no payment, so the paid amounts are zeroed before the header is written.
        If Not Send Then
            SolD = 0
            SolPay = 0
            PCash = 0
            PCredit = 0
            PDebit = 0
        End If
        If NumRec > 0 Then
            ' The lines saved before are taken back from the stock balances first, so that saving an
            ' order again books it once.
            Remove_Invoice_Items(NumRec)
            ' Old lines and their price-history records (Stock_D rows with a code whose NumInv is
            ' this order) are deleted so the loop below can write the current grid from scratch.
            Call Data_Delete("Stock_G", " Where [Number] = " & NumRec)
            Call Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " & NumRec)
        End If
        If NumRec = 0 Then
            ' Drafts draw their number from Read_NumB_Stock_F; posted orders use
            ' Read_Send_NumB_Stock_F with NumInv. Both then refresh PayTime for the sale date.
            If Not Send Then
                Call Read_NumB_Stock_F("نقاط البيع", NumB, "")
                Call Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)

            ElseIf Send Then
                Call Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                Call Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)

            End If
            ' Add_Rec_Empty creates the header row and its key becomes NumRec, which every insert
            ' below references.
            NumRec = Add_Rec_Empty(13, "Stock_F")
        End If


        Dim SumRet As Double = 0
        ' NumP is the line number within the order and rises once per written Stock_G row.
        NumP = 1
        With (OldDG)
            For S = 0 To .RowCount - 1
                ' Parked lines are inserted at the top of DG1 in their original order, so one save
                ' books both the earlier rounds and the current one; OldDG is then emptied and the
                ' button loses its yellow mark.
                DG1.Rows.Insert(S)
                DG1.Item(0, S).Value = .Item(0, S).Value
                DG1.Item(1, S).Value = .Item(1, S).Value
                DG1.Item(2, S).Value = .Item(2, S).Value
                DG1.Item(3, S).Value = .Item(3, S).Value
                DG1.Item(4, S).Value = .Item(4, S).Value
                DG1.Item(5, S).Value = .Item(5, S).Value
                DG1.Item(6, S).Value = .Item(6, S).Value
                DG1.Item(7, S).Value = .Item(7, S).Value
                DG1.Item(8, S).Value = .Item(8, S).Value
                DG1.Item(9, S).Value = .Item(9, S).Value
                DG1.Item(10, S).Value = .Item(10, S).Value
                DG1.Item(11, S).Value = .Item(11, S).Value
                DG1.Item(12, S).Value = .Item(12, S).Value
                DG1.Item(13, S).Value = .Item(13, S).Value
                DG1.Item(14, S).Value = .Item(14, S).Value
                DG1.Item(15, S).Value = .Item(15, S).Value
                DG1.Item(17, S).Value = .Item(17, S).Value
                DG1.Item(18, S).Value = .Item(18, S).Value
                DG1.Item(19, S).Value = .Item(19, S).Value
            Next
            For P = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next
            CmdAddOrder.BackColor = Color.White
        End With

        ' Totals are refreshed after the merge so the Total used for each line's share below
        ' includes the parked lines.
        Call SumNumbers()

        With (DG1)
            For R = 0 To .RowCount - 1
                If .Item(2, R).Value <> "" Then
                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlText(.Item(2, R).Value) & "'", "Stock_A", DS)
                    ' With permission 36, a line's note that is not yet in the ACC_T note list
                    ' (NumK 8) is added, so the note combo offers it next time.
                    If Users_Check(36) = True Then
                        Call Read_To_DataSet("SELECT * FROM [ACC_T] Where [Note] = '" & SqlText(.Item(15, R).Value) & "' And [Number] = 0 And [NumK] = 8", "ACC_T", DS)
                        If DS.Tables("ACC_T").Rows.Count = 0 Then
                            Call Data_Insert("ACC_T", "[Number], [Num], [NumK], [NumDoc], [Amount], [Note]", "0, 0, 8, '', 0, '" & SqlText(.Item(15, R).Value) & "'")
                        End If
                        DS.Tables("ACC_T").Clear()

                    End If
                    Date1 = Format(SDate.Value, S_Date)
                    Date2 = Format(SDate.Value, S_Date)



                    If Val(Total.Text) <> 0 Then
                        ' SumD is this line's share of the header adjustment SolOther minus SolH,
                        ' in proportion to its total: a line of 30 in a total of 120 with SolH 12
                        ' and SolOther 0 gets 30 × (0 - 12) / 120 = -3.
                        SumD = Round(Val(.Item(13, R).Value) * (Val(SolOther.Text) - Val(SolH.Text)) / Val(Total.Text), Users_Digits)
                    Else
                        SumD = 0

                    End If
                    ' The line name is refreshed from the item record before it is written.
                    .Item(3, R).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString

                    Dim AA As Double
                    If DS.Tables("Stock_A").Rows(0)("Gather").ToString Then
                        ' For a gathered item, the value left in AA after this call is divided by
                        ' the quantity into a per-unit figure (12 for 3 units gives 4).
                        Call Add_Items_Gather(NumRec, "نقاط البيع", SMoney, Val(SolM), Send, DS.Tables("Stock_A").Rows(0)("Number").ToString, .Item(0, R).Value, "", "", "", Val(.Item(8, R).Value), False, AA, True, SDate.Value, .Item(5, R).Value)

                        If Val(.Item(8, R).Value) <> 0 Then
                            AA = Round(AA / Val(.Item(8, R).Value), Users_Digits)
                        Else
                            AA = 0
                        End If

                        ' A line with TypeE 'X' is written for the gathered item, priced at AA per
                        ' unit; Ref leaves such lines out when it reloads the grid.
                        Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & SqlText(.Item(0, R).Value) & "', '" & SqlText(.Item(1, R).Value) & "', " & DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & SqlText(.Item(2, R).Value) & "', '" & SqlText(.Item(3, R).Value) & "', '" & SqlText(.Item(5, R).Value) & "', '" & SqlText(.Item(4, R).Value) & "', '" & SqlText(.Item(15, R).Value) & "', '" & SqlText(.Item(6, R).Value) & "', '" & SqlText(.Item(7, R).Value) & "', '" & Date1 & "', '" & Date2 & "', '" & SqlText(.Item(9, R).Value) & "', 'X', " & "0, 0, " & Val(.Item(8, R).Value) & ", " & AA & ", " & Round(Val(.Item(8, R).Value) * AA, Users_Digits) & ", 0, 0, " & Change_To_String(True))


                        ' The second Add_Items_Gather call passes True and the line's measure,
                        ' colour and type; NumP then advances so the visible line gets the next
                        ' number.
                        Call Add_Items_Gather(NumRec, "نقاط البيع", SMoney, Val(SolM), Send, DS.Tables("Stock_A").Rows(0)("Number").ToString, .Item(0, R).Value, .Item(6, R).Value, .Item(7, R).Value, .Item(9, R).Value, Val(.Item(8, R).Value), True, AA, True, SDate.Value, .Item(5, R).Value)
                        NumP = NumP + 1
                    End If
                    ' Add_Items_Balance records the line's effect on stock balances, with SumD as
                    ' its header adjustment and AA as its cost figure.
                    Call Add_Items_Balance("نقاط البيع", SMoney, SolM, SumD, Send, .Item(2, R).Value, .Item(0, R).Value, .Item(6, R).Value, .Item(7, R).Value, .Item(9, R).Value, Val(.Item(8, R).Value), Val(.Item(12, R).Value), Val(.Item(13, R).Value), AA, NumRec, SDate.Value)
                    ' SumRet totals the per-line AA figures and is stored as the header's SolRet.
                    SumRet = Round(SumRet + AA, Users_Digits)
                    ' The visible line: TypeE is empty so Ref shows it, and its discount, VAT,
                    ' quantity, price, total and tax come straight from the grid.
                    Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & SqlText(.Item(0, R).Value) & "', '" & SqlText(.Item(1, R).Value) & "', " & DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & SqlText(.Item(2, R).Value) & "', '" & SqlText(.Item(3, R).Value) & "', '" & SqlText(.Item(5, R).Value) & "', '" & SqlText(.Item(4, R).Value) & "', '" & SqlText(.Item(15, R).Value) & "', '" & SqlText(.Item(6, R).Value) & "', '" & SqlText(.Item(7, R).Value) & "', '" & Date1 & "', '" & Date2 & "', '" & SqlText(.Item(9, R).Value) & "', '', " & Val(.Item(10, R).Value) & ", " & Val(.Item(11, R).Value) & ", " & Val(.Item(8, R).Value) & ", " & Val(.Item(12, R).Value) & ", " & Val(.Item(13, R).Value) & ", " & Val(.Item(14, R).Value) & ", " & AA & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0)("Gather").ToString))
                    ' A price-history record is written only for lines with a nonzero unit price.
                    If Val(.Item(12, R).Value) <> 0 Then
                        Call Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", '" & SqlText(SCode) & "', '" & SqlText(.Item(2, R).Value) & "', '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, R).Value) & ", '" & SqlText(SMoney) & "', " & Val(SolM) & ", '" & SqlText(.Item(9, R).Value) & "'")
                    End If

                    DS.Tables("Stock_A").Clear()
                    NumP = NumP + 1

                    ' When PassGo is True at this point, a message names the code and name of the
                    ' line whose quantity is negative.
                    If PassGo Then
                        MsgBox("كمية المادة " & .Item(2, R).Value & " - " & .Item(3, R).Value & " سالبة", vbExclamation + vbOKOnly, STitle)
                    End If

                End If
            Next
        End With

        If Send Then
            SSend = "مرحل"
        Else
            SSend = "غير مرحل"
        End If

        ' Header update. NumOrder stores the save time without padding, so 9:05 is stored as
        ' "9:5". SP is always written False, and LastDate is today.
        Call Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = 8, [Date] = '" & Format(SDate.Value, S_Date) & "', [NumInv] = '" & SqlText(NumInv.Text) & "', [NumOrder] = '" & Now.Hour & ":" & Now.Minute & "', [NoInv] = 'نقاط البيع', [NoInvE] = 'POS Cash', " & "[Total] = " & Val(Total.Text) & ", [SolNet] = " & Val(SolNet.Text) & ", [SolH] = " & Val(SolH.Text) & ", [SolD] = " & SolD & ", [SolPay] = " & SolPay & ", [SolRet] = " & SumRet & ", [MVAT] = " & Val(MVAT.Text) & ", [Discount] = " & Discount & ", [Payment] = " & Payment & ", [SolOther] = " & Val(SolOther.Text) & ", [Money] = '" & SqlText(SMoney) & "', [RMoney] = '" & SqlText(RMoney) & "', [SolM] = " & SolM & ", [NumCode] = " & NumCode & ", [Code] = '" & SqlText(SCode) & "', [Name] = '" & SqlText(SName.Text) & "', [NCustomer] = " & NCustomer & ", [CCode] = '" & SqlText(CCode.Text) & "', " & "[Customer] = '" & SqlText(Customer.Text) & "', [TSale] = '" & SqlText(TSale.Text) & "', [TSaleE] = '" & SqlText(To_English(TSale.Text)) & "', [PayTime] = " & Val(PayTime.Text) & ", [TPay] = '" & SqlText(TPay.Text) & "', [Pay] = '" & Pay & "', [TPayE] = '" & SqlText(To_English(TPay.Text)) & "', [Note] = '" & SqlText(Note.Text) & "', [SalesMan] = '" & SqlText(SalesMan.Text) & "', [Audit] = " & Change_To_String(Audit.Checked) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & SSend & "', [PayE] = '" & SqlText(PayE) & "', [SSendE] = '" & SqlText(To_English(SSend)) & "', [SP] = " & Change_To_String(False) & ", " & "[UserName] = '" & SqlText(Users_UserName) & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)

        ' Buttons are re-enabled or locked to match the new Send state.
        Call Garsarex()
        Me.Cursor = Cursors.Default
        Me.Text = "نقاط البيع (طاولات) / " & Users_UserName & " - " & NumB
    End Sub

    ''' <summary>
    ''' Doubles single quotes for SQL text literals: "it's" becomes "it''s". Convert.ToString turns
    ''' Nothing into an empty string.
    ''' </summary>
    Private Function SqlText(ByVal V As Object) As String
        Return Convert.ToString(V).Replace("'", "''")
    End Function

#Region " Sum Numbers "
    ''' <summary>
    ''' Recomputes line tax, totals, discount, extra charges and the net amount from the grid. dano
    ''' is set False while it runs because writing MVAT.Text fires SolH_TextChanged, which would
    ''' otherwise call this method again.
    ''' </summary>
    Private Sub SumNumbers()
        On Error Resume Next

        If dano = False Then Exit Sub

        Dim Sumof As Double = 0
        dano = False
        Total.Text = 0
        SumNum.Text = 0
        SolNet.Text = 0
        MVAT.Text = 0
        SumLines.Text = 0
        If DG1.RowCount > 0 Then
            Dim n As Integer

            For n = 0 To DG1.RowCount - 1
                If Audit.Checked = True Then
                    ' With Audit checked, tax is added on top of the line total (110 at 10% gives
                    ' 11). Unchecked, tax is taken out of a price that includes it (110 - 110 /
                    ' 1.1 = 10).
                    DG1.Item(14, n).Value = Math.Round((Val(DG1.Item(13, n).Value) * Val(DG1.Item(11, n).Value) / 100), Users_Digits)
                End If
                If Audit.Checked = False Then
                    DG1.Item(14, n).Value = Math.Round((Val(DG1.Item(13, n).Value) - (Val(DG1.Item(13, n).Value) / (1 + (Val(DG1.Item(11, n).Value) / 100)))), Users_Digits)
                End If
                MVAT.Text = Val(MVAT.Text) + Val(DG1.Item(14, n).Value)
                Total.Text = Val(Total.Text) + Val(DG1.Item(13, n).Value)
                SumNum.Text = Val(SumNum.Text) + Val(DG1.Item(8, n).Value)

                ' The percentage discount skips lines whose column 19 is -1: with 10%, lines of 50
                ' and 30 where the second is -1 give 5.
                If (Discount <> 0) And (Val(DG1.Item(19, n).Value) <> -1) Then
                    Sumof = Sumof + (Val(DG1.Item(13, n).Value) * Discount / 100)
                End If
                ' SumLines counts only rows that have a code, so blank rows are not counted.
                If DG1.Item(2, n).Value <> "" Then SumLines.Text = Val(SumLines.Text) + 1
                DG1.Rows(n).HeaderCell.Value = (n + 1).ToString
            Next n

            Total.Text = Math.Round(Val(Total.Text), Users_Digits)
            SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)

            ' A percentage discount overwrites SolH; with Discount 0, a SolH typed by hand is
            ' kept.
            If Discount <> 0 Then SolH.Text = Math.Round(Sumof, Users_Digits)
            If Users_Check(26) Then
                ' With permission 26, tax is a flat rate Users_ACC_T_Amount1 on the discounted
                ' total: (200 - 20) × 5 / 100 = 9.
                MVAT.Text = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * (Val(Users_ACC_T_Amount1)) / 100), Users_Digits)
            Else
                If (Val(SolH.Text) <> 0) And (Val(Total.Text) <> 0) Then
                    ' Otherwise, summed line tax is scaled down by the discount ratio: line tax 20
                    ' on a total of 200 with SolH 20 gives 180 × 20 / 200 = 18.
                    MVAT.Text = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(MVAT.Text) / Val(Total.Text)), Users_Digits)
                Else
                    MVAT.Text = Math.Round((Val(MVAT.Text)), Users_Digits)
                End If
            End If

            ' When Users_ACC_T_Num1 is 0, up to three named charges are added to MVAT. A value
            ' containing "%" is a percentage of the discounted total ("10%" on 180 gives 18), and
            ' any other value is a fixed amount ("5" gives 5). Otherwise MVAT is set to 0.
            If Users_ACC_T_Num1 = 0 Then
                Dim Ad1 As Double = 0
                Dim Ad2 As Double = 0
                Dim Ad3 As Double = 0
                If (Users_ACC_T_Note2 <> "") And (Users_ACC_T_NumDoc2 <> "") Then
                    If Users_ACC_T_NumDoc2.IndexOf("%") = -1 Then
                        Ad1 = Val(Users_ACC_T_NumDoc2)
                    Else
                        Ad1 = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc2.Replace("%", ""))) / 100, Users_Digits)
                    End If
                End If
                If (Users_ACC_T_Note3 <> "") And (Users_ACC_T_NumDoc3 <> "") Then
                    If Users_ACC_T_NumDoc3.IndexOf("%") = -1 Then
                        Ad2 = Val(Users_ACC_T_NumDoc3)
                    Else
                        Ad2 = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc3.Replace("%", ""))) / 100, Users_Digits)
                    End If
                End If
                If (Users_ACC_T_Note4 <> "") And (Users_ACC_T_NumDoc4 <> "") Then
                    If Users_ACC_T_NumDoc4.IndexOf("%") = -1 Then
                        Ad3 = Val(Users_ACC_T_NumDoc4)
                    Else
                        Ad3 = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc4.Replace("%", ""))) / 100, Users_Digits)
                    End If
                End If
                MVAT.Text = Math.Round(Val(MVAT.Text) + Ad1 + Ad2 + Ad3, Users_Digits)
            Else
                MVAT.Text = 0
            End If
            If Audit.Checked = False Then
                ' Without Audit the tax is already inside Total, so net = total - discount +
                ' rounding + other services; with Audit, MVAT is added as well.
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If
        dano = True
    End Sub
#End Region

#Region " Find Navigations "
    Private Sub CmdDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDown.Click
        ' Moves one row down, keeping the column; nothing happens on the last row.
        If DG1.CurrentRow.Index < DG1.Rows.Count - 1 Then
            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
        End If
    End Sub
    Private Sub CmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdUp.Click
        If DG1.CurrentRow.Index > 0 Then
            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index - 1).Cells(DG1.CurrentCell.ColumnIndex)
        End If
    End Sub
    Private Sub CmdLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdLeft.Click
        ' Moves to the next visible column with a higher index, skipping hidden ones; the shared
        ' field i is the cursor.
        If DG1.CurrentCell.ColumnIndex < DG1.ColumnCount - 1 Then
            i = DG1.CurrentCell.ColumnIndex
            While i < DG1.ColumnCount - 1
                i = i + 1
                If DG1.Columns(i).Visible = True Then
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                    Exit While
                End If
            End While
        End If
    End Sub
    Private Sub CmdRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRight.Click
        ' Moves to the nearest visible column with a lower index.
        If DG1.CurrentCell.ColumnIndex > 0 Then
            i = DG1.CurrentCell.ColumnIndex
            While i > 0
                i = i - 1
                If DG1.Columns(i).Visible = True Then
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                    Exit While
                End If
            End While
        End If
    End Sub
#End Region

#Region " Delete bottom "
    ''' <summary>
    ''' Deletes the current line. For a saved order, a line already printed to the kitchen (P or PP)
    ''' needs permission 20 or the password dialog, which sets PassGo. Deleted lines of saved orders
    ''' are logged in Stock_M with the user and time.
    ''' </summary>
    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        On Error Resume Next
        If DG1.RowCount = 0 Then Exit Sub

        If (Not Users_Check(20)) And (Not (NumRec = 0)) And ((DG1.Item(5, DG1.CurrentRow.Index).Value = "P") Or (DG1.Item(5, DG1.CurrentRow.Index).Value = "PP")) Then
            PassGo = False
            LPass_Users_F = "Check20"
            LPass = True
            FrmPassA.ShowDialog(Me)
        Else
            PassGo = True
        End If
        If PassGo = True Then
            If Not (NumRec = 0) Then
                ' The log note appends the sale date and the current hour:minute to Del_UserName.
                Del_UserName = Del_UserName & " - " & Format(SDate.Value, "dd/MM/yyyy") & "-" & Now.Hour & ":" & Now.Minute
                Data_Insert("Stock_M", "[Number], [Num], [Name], [Qty], [UPrice], [Total], [Note]", NumRec & ", 0, " & "'" & Convert.ToString(DG1.Item(3, DG1.CurrentRow.Index).Value).Replace("'", "''") & "', " & Val(DG1.Item(8, DG1.CurrentRow.Index).Value) & ", " & Val(DG1.Item(12, DG1.CurrentRow.Index).Value) & ", " & Val(DG1.Item(13, DG1.CurrentRow.Index).Value) & ", '" & Del_UserName.Replace("'", "''") & "'")
            End If
            ' Only the grid row is removed here; the stored lines change on the next save, when
            ' SS_Save rewrites all lines.
            DG1.Rows.RemoveAt(DG1.CurrentRow.Index)
            SumNumbers()
            DG1.Focus()
        End If

    End Sub
#End Region

#Region " Find Row "
    ''' <summary>
    ''' Searches visible cells' displayed text for SFind, starting right after the current cell and
    ''' moving row by row to the end; it does not wrap back to the top.
    ''' </summary>
    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        If DG1.RowCount = 0 Then Exit Sub
        Dim FrmKey As New FrmKey

        FrmKey.Text1.Text = SFind
        If FrmKey.ShowDialog(Me) = DialogResult.OK Then
            SFind = FrmKey.Text1.Text
            If SFind <> "" Then
                Dim cc As Integer = DG1.CurrentCell.ColumnIndex + 1, rc As Integer
                For rc = DG1.CurrentRow.Index To DG1.RowCount - 1
                    For cc = cc To DG1.ColumnCount - 1
                        If DG1.Columns(cc).Visible = False Then Continue For
                        Ok = False
                        If InStr(DG1.Rows(rc).Cells(cc).FormattedValue, SFind) Then Ok = True
                        If Ok Then
                            DG1.Rows(rc).Cells(cc).Selected = True
                            DG1.Focus()
                            Exit Sub
                        End If
                    Next cc
                    ' After the first row the scan starts each new row at column 0.
                    cc = 0
                    Application.DoEvents()
                Next rc
            End If
        End If
    End Sub
#End Region

#Region " Fresh "
    Private Sub CmdRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRef.Click
        On Error Resume Next

        ' Sorting by column 3 brings rows with no name together: .NET sorts them to the top, Mono
        ' to the bottom. The loop drops them wherever they are.
        DG1.Sort(DG1.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        Dim n As Integer

        ' Rows are removed from the bottom up so a removal never shifts a row the loop has not yet
        ' visited.
        For n = DG1.RowCount - 1 To 0 Step -1
            If DG1.Item(3, n).Value = "" Or DG1.Item(3, n).Value Is Nothing Then
                DG1.Rows.RemoveAt(n)
            End If
        Next n
        ' Fifty blank rows are added back for typing.
        DG1.RowCount = DG1.RowCount + 50
        SumNumbers()
    End Sub
#End Region

#Region " Print Invoce Draft "
    ''' <summary>
    ''' Prints a customer receipt on the receipt printer without saving; tColor and tMensure are
    ''' zeroed so the paid and change figures print as 0.
    ''' </summary>
    Private Sub CmdPrint1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint1.Click
        On Error Resume Next

        Dim pd As New PrintDocument
        tColor = 0
        tMensure = 0
        pd.PrinterSettings.PrinterName = Users_Text01
        AddHandler pd.PrintPage, AddressOf PrintPageHandler2
        pd.Print()
        RemoveHandler pd.PrintPage, AddressOf PrintPageHandler2
        BBarCode.Focus()
    End Sub
#End Region

#Region " Print Invoce "
    ''' <summary>
    ''' Prints kitchen tickets on the printer named in Users_Text02, one page per section and one
    ''' per source, then saves. The save matters because the page handlers mark printed lines P or
    ''' PP in column 5, and only saving stores those marks.
    ''' </summary>
    Private Sub CmdPrint2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint2.Click
        On Error Resume Next

        Dim pd As New PrintDocument
        Open_Net()

        ' An empty NumInv needs no check. A NumInv already used by another order triggers fresh
        ' numbers before printing, so the ticket shows the new PayTime.
        If Trim(NumInv.Text) = "" Then
            Ok = True
        Else
            Is_Older()
        End If

        If Ok = False Then
            Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If
        tColor = 0
        tMensure = 0

        Fill_Sections(Section, Sections, DG1, Users_Text02)
        For n As Integer = 0 To Sections.Items.Count - 1
            Section = Sections.Items(n)
            pd.PrinterSettings.PrinterName = Users_Text02
            AddHandler pd.PrintPage, AddressOf PrintPageHandler3
            pd.Print()
            RemoveHandler pd.PrintPage, AddressOf PrintPageHandler3
        Next

        Fill_Sources(Source, Sources, DG1, Users_Text02)
        For m As Integer = 0 To Sources.Items.Count - 1
            Source = Sources.Items(m)
            pd.PrinterSettings.PrinterName = Users_Text02
            AddHandler pd.PrintPage, AddressOf PrintPageHandler5
            pd.Print()
            RemoveHandler pd.PrintPage, AddressOf PrintPageHandler5
        Next

        If Sections.Items.Count + Sources.Items.Count > 0 Then
            ' The connection is already open, so S_Save is told not to open it again; S_Save
            ' closes it at its end. With nothing printed, the connection is closed directly.
            S_Save(True, False)
        Else
            Close_Net()
        End If
        BBarCode.Focus()
    End Sub
#End Region

#Region " Print Invoce 2 "
    ''' <summary>
    ''' Same as the other ticket button, but prints on the printer named in Users_Text03.
    ''' </summary>
    Private Sub CmdPrint3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint3.Click
        On Error Resume Next

        Dim pd As New PrintDocument
        Open_Net()

        If Trim(NumInv.Text) = "" Then
            Ok = True
        Else
            Is_Older()
        End If

        If Ok = False Then
            Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If
        tColor = 0
        tMensure = 0

        Fill_Sections(Section, Sections, DG1, Users_Text03)
        For n As Integer = 0 To Sections.Items.Count - 1
            Section = Sections.Items(n)
            pd.PrinterSettings.PrinterName = Users_Text03
            AddHandler pd.PrintPage, AddressOf PrintPageHandler3
            pd.Print()
            RemoveHandler pd.PrintPage, AddressOf PrintPageHandler3
        Next

        Fill_Sources(Source, Sources, DG1, Users_Text03)
        For m As Integer = 0 To Sources.Items.Count - 1
            Source = Sources.Items(m)
            pd.PrinterSettings.PrinterName = Users_Text03
            AddHandler pd.PrintPage, AddressOf PrintPageHandler5
            pd.Print()
            RemoveHandler pd.PrintPage, AddressOf PrintPageHandler5
        Next

        If Sections.Items.Count + Sources.Items.Count > 0 Then
            S_Save(True, False)
        Else
            Close_Net()
        End If
        BBarCode.Focus()
    End Sub
#End Region

#Region " Add Note "
    ''' <summary>
    ''' Edits the current line's note through the key dialog, limited to 50 characters like the note
    ''' column.
    ''' </summary>
    Private Sub CmdAddNote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddNote.Click
        On Error Resume Next

        If DG1.RowCount = 0 Then Exit Sub
        Dim FrmKey As New FrmKey

        DG1.Focus()
        FrmKey.Text1.MaxLength = 50
        FrmKey.Text1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value
        If FrmKey.ShowDialog(Me) = DialogResult.OK Then
            DG1.Item(15, DG1.CurrentRow.Index).Value = FrmKey.Text1.Text
        End If
        BBarCode.Focus()
    End Sub
#End Region

#Region " Find Customer "
    ''' <summary>
    ''' Changes the table of the order. For a saved order whose table label changed, a table-change
    ''' notice (PrintPageHandler4, with the old label in gStr1) is printed on each section's
    ''' printer; sections with no printer entry in ACC_Z are skipped.
    ''' </summary>
    Private Sub CmdCustomer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCustomer.Click
        On Error Resume Next

        Dim FrmSMA5 As New FrmSMA3
        Dim ToReplace As String = Customer.Text
        FrmSMA5.xMain = False
        If FrmSMA5.ShowDialog(Me) = DialogResult.OK Then
            tFoFo = FoFo
            Read_To_DataSet("SELECT * FROM [ACC_X] Where [Number] = " & tFoFo, "ACC_X", DS)
            If DS.Tables("ACC_X").Rows.Count > 0 Then
                NCustomer = DS.Tables("ACC_X").Rows(0).Item("Number").ToString
                Customer.Text = DS.Tables("ACC_X").Rows(0).Item("UserName").ToString
            End If
            DS.Tables("ACC_X").Clear()
            If NumRec <> 0 And ToReplace <> Customer.Text Then
                Dim pd As New PrintDocument
                Fill_Sections_For_Table(Section, Sections, DG1)
                Dim j1 As Integer
                For j1 = 0 To Sections.Items.Count - 1
                    ' ACC_Z maps a section name (Ras) to the printer name stored in its UserName
                    ' field.
                    Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Convert.ToString(Sections.Items(j1)).Replace("'", "''") & "'", "ACC_Z", DS)
                    If DS.Tables("ACC_Z").Rows.Count > 0 Then
                        Section = Sections.Items(j1)
                        gStr1 = ToReplace
                        pd.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                        AddHandler pd.PrintPage, AddressOf PrintPageHandler4
                        pd.Print()
                        RemoveHandler pd.PrintPage, AddressOf PrintPageHandler4

                    End If
                    DS.Tables("ACC_Z").Clear()
                Next j1
            End If
        End If
        BBarCode.Focus()
    End Sub
#End Region

#Region " Save or Draft Save "
    ''' <summary>
    ''' Saves the order as a draft. With permission 25, kitchen tickets are printed first, after the
    ''' same number check as the print buttons, so that the P/PP marks they set are saved with the
    ''' draft.
    ''' </summary>
    Private Sub CmdDraftSaves()
        On Error Resume Next

        tColor = 0
        tMensure = 0
        If Users_Check(25) Then
            Open_Net()
            If Trim(NumInv.Text) = "" Then
                Ok = True
            Else
                Is_Older()
            End If
            If Ok = False Then
                Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            End If
            Print_Sections()
            Send = False
            S_Save(True, False)
        Else
            Send = False
            ' Without ticket printing, S_Save opens the connection itself.
            S_Save(True, True)
        End If
    End Sub
    Private Sub CmdDraftSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDraftSave.Click
        CmdDraftSaves()
    End Sub
#End Region



    ''' <summary>
    ''' Posts the order as a cash sale. With employee permission 97, the sale date is forced to the
    ''' current business day (the previous day before 06:00) and PayTime is refreshed. The form
    ''' closes when the save succeeded.
    ''' </summary>
    Private Sub CmdCashs()
        Dim Dates As Date
        If Users_EmpChk(97) Then
            Dates = Now.Date
            If Now.Hour <= 5 Then Dates = DateAdd("D", -1, Now.Date)
            If SDate.Value <> Dates Then
                SDate.Value = Dates
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)

            End If
        End If
        If Users_Check(23) Then
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
            ' Rounds the net to a multiple of Users_ACC_T_Num7. With a step of 0.25 and net 10.10:
            ' Round(40.4) = 40, so Payment = 10.00 - 10.10 = -0.10. Math.Round sends halves to the
            ' even number, so 40.5 also becomes 40.
            Payment = Math.Round(Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text), Users_Digits)
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If
        ' The whole net is recorded as cash; the text is converted implicitly to Double.
        SolD = SolNet.Text
        SolPay = SolNet.Text
        PCash = SolD
        PCredit = 0
        PDebit = 0
        PayE = "Cash"
        Send = True
        ' Save shows the payment dialog for PayE, prints and may turn the order back into a draft,
        ' and it sets Ok accordingly.
        Call Save(True)
        If Ok Then Me.Close()
    End Sub
    Private Sub CmdCash_Click(sender As System.Object, e As System.EventArgs) Handles CmdCash.Click
        Call CmdCashs()
        BBarCode.Focus()
    End Sub
    ''' <summary>
    ''' Posts the order as a card sale: the same date and rounding steps as cash, with the whole net
    ''' recorded as card and nothing as cash.
    ''' </summary>
    Private Sub CmdCredit_Click(sender As System.Object, e As System.EventArgs) Handles CmdCredit.Click
        Dim Dates As Date

        If Users_EmpChk(97) Then
            Dates = Now.Date
            If Now.Hour <= 5 Then Dates = DateAdd("D", -1, Now.Date)
            If SDate.Value <> Dates Then
                SDate.Value = Dates
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)

            End If
        End If
        If Users_Check(23) Then
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
            Payment = Math.Round(Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text), Users_Digits)
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If
        SolD = 0
        SolPay = SolNet.Text
        PCash = 0
        PCredit = SolPay
        PDebit = 0
        PayE = "Credit"
        Send = True
        Call Save(True)
        BBarCode.Focus()
        If Ok Then Me.Close()
    End Sub
    ''' <summary>
    ''' Posts the order as an account sale. The cash, card and account split is chosen later in
    ''' Save's Debit dialog, which may also turn it into a plain cash or card sale.
    ''' </summary>
    Private Sub CmdAccount_Click(sender As System.Object, e As System.EventArgs) Handles CmdAccount.Click
        Dim Dates As Date

        If Users_EmpChk(97) Then
            Dates = Now.Date
            If Now.Hour <= 5 Then Dates = DateAdd("D", -1, Now.Date)
            If SDate.Value <> Dates Then
                SDate.Value = Dates
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)

            End If
        End If
        If Users_Check(23) Then
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
            Payment = Math.Round(Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text), Users_Digits)
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If
        PayE = "Debit"
        Send = True
        Call Save(True)
        BBarCode.Focus()
        If Ok Then Me.Close()
    End Sub
    ''' <summary>
    ''' Puts the calculator's result into the current cell when it is quantity or a later column.
    ''' The same permission checks as typing apply. The value goes through the Text1 path, so
    ''' columns 8, 12 and 13 are stored numerically and recomputed.
    ''' </summary>
    Private Sub CmdCalc_Click(sender As System.Object, e As System.EventArgs) Handles CmdCalc.Click
        Dim Ks As New Calculator

        If Ks.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If DG1.Rows.Count > 0 AndAlso DG1.CurrentCell.ColumnIndex >= 8 Then
                If Not ELVIZA22 Then
                    If (DG1.CurrentCell.ColumnIndex = 12 Or DG1.CurrentCell.ColumnIndex = 13) And Not Users_EmpChk(91) Then Exit Sub
                    If DG1.Item(5, DG1.CurrentRow.Index).Value = "P" And DG1.CurrentCell.ColumnIndex = 8 And Not Users_Check(17) Then Exit Sub
                    If DG1.Item(5, DG1.CurrentRow.Index).Value = "PP" And DG1.CurrentCell.ColumnIndex = 8 And Not Users_Check(17) Then Exit Sub
                End If
                Text1.Text = Ks.LBlDisplay.Text
                Text1.Visible = True
                PSetCellValue(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index)
            End If
        End If

        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Starts a new order. With permission 0 and an unposted card, the user chooses to save,
    ''' discard or cancel. A failed save leaves Ok False, which keeps the current card. Cancelling
    ''' the table picker closes the form.
    ''' </summary>
    Private Sub CmdNew_Click(sender As System.Object, e As System.EventArgs) Handles CmdNew.Click
        Dim Ks As FrmSMA3
        Ok = True
        If CmdCash.Enabled And Users_Check(0) Then
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.Question + vbYesNoCancel, STitle)
            If T_NumRec = MsgBoxResult.Cancel Then Exit Sub
            Cursor = Cursors.WaitCursor
            If T_NumRec = MsgBoxResult.Yes Then S_Save(False, True) 'النقل إلى المستند إذا لم يتم الحفظ و الإختيار بنعم
        End If
        If Ok Then
            Ks = New FrmSMA3
            Ks.xMain = True
            ' Everything after Else on this line runs only when the picker is cancelled: the
            ' cursor is reset, the form closes and the method exits.
            If Ks.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then tFoFo = FoFo Else Cursor = Cursors.Default : Me.Close() : Exit Sub
            New_Edit(18) = True
            NumRec = 0
            Fill_Card()
            GroupBox1.Focus()
        End If
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Draws a short payment slip: number, payment kind, table, change (tMensure), amount received
    ''' (tColor), total, host and print time.
    ''' </summary>
    Private Sub PrintPageHandler1(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim myFont As New System.Drawing.Font("Tahoma", 8)
        Dim myFont1 As New System.Drawing.Font("Tahoma", 8, FontStyle.Bold)
        Dim StringFormat As New StringFormat
        StringFormat.Alignment = StringAlignment.Center
        StringFormat.LineAlignment = StringAlignment.Center
        StringFormat.Trimming = StringTrimming.EllipsisCharacter
        StringFormat.FormatFlags = StringFormatFlags.DirectionRightToLeft
        StringFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString("الرقم : " & PayTime.Text, myFont, Brushes.Black, 30, 10, StringFormat)
        If PayE = "Cash" Then
            e.Graphics.DrawString("(نقداً)", myFont, Brushes.Black, 220, 10, StringFormat)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(بطاقة إئتمان)", myFont, Brushes.Black, 180, 10, StringFormat)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(على الحساب)", myFont, Brushes.Black, 175, 10, StringFormat)
        End If
        StringFormat.Alignment = StringAlignment.Near
        If PayE = "Debit" Then
            ' For account sales the table line also shows the account name.
            e.Graphics.DrawString("الطاولة : " & Customer.Text & " - " & SName.Text, myFont1, Brushes.Black, New RectangleF(5, 30, 260, 20), StringFormat)
        Else
            e.Graphics.DrawString("الطاولة : " & Customer.Text, myFont1, Brushes.Black, New RectangleF(5, 30, 260, 20), StringFormat)
        End If
        gStr = "باقي : " & tMensure
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 50, 65, 20))
        e.Graphics.DrawString(gStr, myFont1, Brushes.Black, New RectangleF(5, 50, 65, 20), StringFormat)
        gStr = "مقبوض : " & tColor
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(70, 50, 100, 20))
        e.Graphics.DrawString(gStr, myFont1, Brushes.Black, New RectangleF(70, 50, 100, 20), StringFormat)
        gStr = "مجموع : " & SolNet.Text
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(170, 50, 100, 20))
        e.Graphics.DrawString(gStr, myFont1, Brushes.Black, New RectangleF(170, 50, 100, 20), StringFormat)
        StringFormat.Alignment = StringAlignment.Center
        If SalesMan.Text <> "" Then e.Graphics.DrawString("المضيف : " & SalesMan.Text, myFont1, Brushes.Black, New RectangleF(5, 70, 265, 30), StringFormat)
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, myFont1, Brushes.Black, New RectangleF(5, 90, 265, 30), StringFormat)

        e.HasMorePages = False
    End Sub


    ''' <summary>
    ''' Draws the full customer receipt. The shared field i is the running y position, and each
    ''' block below moves it down. The page handler is called once per Print call and always ends
    ''' with HasMorePages False.
    ''' </summary>
    Private Sub PrintPageHandler2(ByVal sender As Object, _
                        ByVal e As PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next

        Dim aSE, aSH2, aSH3, aSH4, Sa As Double
        Dim n, a As Integer
        Dim aFont As New Font("Tahoma", 8)
        Dim aFontB As New Font("Tahoma", 8, FontStyle.Bold)
        Dim aFontH As New Font("Tahoma", 14, FontStyle.Bold)
        Dim aFontT As New Font("Tahoma", 10, FontStyle.Bold)
        n = 0

        Dim pFormat As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.DirectionRightToLeft}

        If File.Exists(Application.StartupPath & "\Logo.Png") Then
            e.Graphics.DrawImage(Image.FromFile(Application.StartupPath & "\Logo.Png"), 70, 5, 135, 100)
            ' A logo 100 units tall drawn at y 5 pushes the text start to 110; without a logo,
            ' text starts at 10.
            i = 110
        Else
            i = 10
        End If

        pFormat.Alignment = StringAlignment.Center
        ' The first header line, printed large, appears only when there is no logo.
        If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), aFontH, Brushes.Black, New RectangleF(5, i, 265, 20), pFormat)
            i += 20
        End If
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), aFont, Brushes.Black, New RectangleF(5, i, 265, 15), pFormat)
            i += 15
        End If
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), aFont, Brushes.Black, New RectangleF(5, i, 265, 15), pFormat)
            i += 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), aFont, Brushes.Black, New RectangleF(5, i, 265, 15), pFormat)
            i += 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), aFont, Brushes.Black, New RectangleF(5, i, 265, 15), pFormat)
            i += 15
        End If

        pFormat.Alignment = StringAlignment.Far
        i += 10
        e.Graphics.DrawString("طاولة رقم : " & Customer.Text, aFontH, Brushes.Black, 40, i, pFormat)
        If PayE = "Cash" Then
            e.Graphics.DrawString("(نقداً)", aFont, Brushes.Black, 220, i, pFormat)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(بطاقة إئتمان)", aFont, Brushes.Black, 180, i, pFormat)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(على الحساب)", aFont, Brushes.Black, 175, i, pFormat)
        End If

        If CCode.Text <> "" Then
            i += 20
            pFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("عدد الأشخاص : " & CCode.Text, aFont, Brushes.Black, New RectangleF(5, i, 260, 20), pFormat)
        End If
        ' A one-unit-high rectangle serves as a horizontal rule.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 1))


        If Pay <> 0 Then
            i += 20
            pFormat.Alignment = StringAlignment.Center
            e.Graphics.DrawString("زبون VIP : " & GroupBox3.Text, aFontB, Brushes.Black, New RectangleF(5, i, 260, 20), pFormat)
        End If
        If PayE = "Debit" Then
            i += 20
            pFormat.Alignment = StringAlignment.Center
            e.Graphics.DrawString("الحساب : " & SName.Text, aFontB, Brushes.Black, New RectangleF(5, i, 260, 20), pFormat)
        End If
        pFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Now.ToShortDateString, aFontB, Brushes.Black, New RectangleF(5, i + 20, 260, 30), pFormat)
        pFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("المضيف : " & SalesMan.Text, aFont, Brushes.Black, New RectangleF(5, i + 20, 260, 30), pFormat)
        ' With employee permission 93 every column is boxed; otherwise only horizontal rules
        ' separate the rows.
        If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 50, 265, 1))

        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 50, 50, 20))
        pFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("إجمالي", aFontB, Brushes.Black, New RectangleF(5, i + 50, 50, 20), pFormat)

        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i + 50, 45, 20))
        pFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("إفرادي", aFontB, Brushes.Black, New RectangleF(55, i + 50, 45, 20), pFormat)

        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, i + 50, 30, 20))
        pFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("كمية", aFontB, Brushes.Black, New RectangleF(100, i + 50, 30, 20), pFormat)

        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, i + 50, 140, 20))
        pFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", aFontB, Brushes.Black, New RectangleF(130, i + 50, 140, 20), pFormat)
        i += 70
        If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        With DG1
            For n = 0 To .RowCount - 1
                If .Item(2, n).Value <> "" Then

                    If Users_Check(20) = True Then
                        ' With permission 20 the printed unit price has the line discount taken
                        ' off: 20 less 10% prints 18.
                        Sa = Math.Round((Val(.Item(12, n).Value) - Val(.Item(12, n).Value) * Val(.Item(10, n).Value) / 100), Users_Digits)
                    Else
                        Sa = Math.Round((Val(.Item(12, n).Value)), Users_Digits)
                    End If
                    aSE = Math.Round(Val(.Item(13, n).Value), Users_Digits)
                    ' A line with discount -1 and price 0 is not printed; the jump skips the y
                    ' advance, but the separator rule is still drawn.
                    If Val(.Item(10, n).Value) = -1 And Val(.Item(12, n).Value) = 0 Then GoTo NotPay
                    ' With permission 27 each line box is 40 high so the English name (column 18)
                    ' fits under the Arabic one, and y advances 40 in total.
                    If Users_Check(27) = True Then
                        a = 40

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, a))
                        pFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(aSE, aFont, Brushes.Black, New RectangleF(5, i, 50, a), pFormat)

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 45, a))
                        pFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(Sa, aFont, Brushes.Black, New RectangleF(55, i, 45, a), pFormat)


                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, i, 30, a))
                        pFormat.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, n).Value, aFontB, Brushes.Black, New RectangleF(100, i, 30, a), pFormat)

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, i, 140, a))
                        pFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, n).Value, aFont, Brushes.Black, New RectangleF(130, i, 140, 20), pFormat)
                        If .Item(18, n).Value <> "" Then
                            pFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(.Item(18, n).Value, aFont, Brushes.Black, New RectangleF(130, i + 20, 140, 20), pFormat)
                        End If
                        i += 20
                    Else
                        a = 20

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, a))
                        pFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(aSE, aFont, Brushes.Black, New RectangleF(5, i, 50, a), pFormat)

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 45, a))
                        pFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(Sa, aFont, Brushes.Black, New RectangleF(55, i, 45, a), pFormat)


                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, i, 30, a))
                        pFormat.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, n).Value, aFontB, Brushes.Black, New RectangleF(100, i, 30, a), pFormat)

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, i, 140, a))
                        pFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, n).Value, aFont, Brushes.Black, New RectangleF(130, i, 140, 20), pFormat)
                    End If
                    i += 20
                End If
NotPay:
                If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
            Next
        End With
        ' The extra charges are recomputed exactly as SumNumbers does, so the tax line can show
        ' MVAT without them: MVAT 27 with charges of 18 prints tax 9.
        aSH2 = 0
        aSH3 = 0
        aSH4 = 0
        If Users_ACC_T_Note2 <> "" And Users_ACC_T_NumDoc2 <> "" Then
            If Users_ACC_T_NumDoc2.IndexOf("%") = -1 Then
                aSH2 = Val(Users_ACC_T_NumDoc2)
            Else
                aSH2 = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc2.Replace("%", "")) / 100, Users_Digits)
            End If
        End If
        If Users_ACC_T_Note3 <> "" And Users_ACC_T_NumDoc3 <> "" Then
            If Users_ACC_T_NumDoc3.IndexOf("%") = -1 Then
                aSH3 = Val(Users_ACC_T_NumDoc3)
            Else
                aSH3 = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc3.Replace("%", "")) / 100, Users_Digits)
            End If
        End If
        If Users_ACC_T_Note4 <> "" And Users_ACC_T_NumDoc4 <> "" Then
            If Users_ACC_T_NumDoc4.IndexOf("%") = -1 Then
                aSH4 = Val(Users_ACC_T_NumDoc4)
            Else
                aSH4 = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc4.Replace("%", "")) / 100, Users_Digits)
            End If
        End If
        pFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("المجموع", aFont, Brushes.Black, New RectangleF(65, i, 205, 20), pFormat)
        e.Graphics.DrawString(Total.Text, aFont, Brushes.Black, New RectangleF(5, i, 60, 20), pFormat)
        ' The printed discount includes the rounding adjustment Payment and appears only with
        ' permission 32.
        Sa = Math.Round(Val(SolH.Text) + Payment, Users_Digits)
        If Sa <> 0 And Users_Check(32) = True Then
            i += 20
            e.Graphics.DrawString("الحسم", aFont, Brushes.Black, New RectangleF(65, i, 205, 20), pFormat)
            e.Graphics.DrawString(Sa & "-", aFont, Brushes.Black, New RectangleF(5, i, 60, 20), pFormat)
        End If
        If Val(MVAT.Text) - (aSH2 + aSH3 + aSH4) <> 0 Then
            i += 20
            e.Graphics.DrawString("رسم إنفاق إستهلاكي " & Users_ACC_T_Amount1 & "%", aFont, Brushes.Black, New RectangleF(65, i, 205, 20), pFormat)
            gStr = Val(MVAT.Text) - (aSH2 + aSH3 + aSH4)
            e.Graphics.DrawString(gStr, aFont, Brushes.Black, New RectangleF(5, i, 60, 20), pFormat)
        End If
        If aSH2 <> 0 Then
            i += 20
            e.Graphics.DrawString(Users_ACC_T_Note2, aFont, Brushes.Black, New RectangleF(65, i, 205, 20), pFormat)
            e.Graphics.DrawString(aSH2, aFont, Brushes.Black, New RectangleF(5, i, 60, 20), pFormat)
        End If
        If aSH3 <> 0 Then
            i += 20
            e.Graphics.DrawString(Users_ACC_T_Note3, aFont, Brushes.Black, New RectangleF(65, i, 205, 20), pFormat)
            e.Graphics.DrawString(aSH3, aFont, Brushes.Black, New RectangleF(5, i, 60, 20), pFormat)
        End If
        If aSH4 <> 0 Then
            i += 20
            e.Graphics.DrawString(Users_ACC_T_Note4, aFont, Brushes.Black, New RectangleF(65, i, 205, 20), pFormat)
            e.Graphics.DrawString(aSH4, aFont, Brushes.Black, New RectangleF(5, i, 60, 20), pFormat)
        End If

        If Val(SolOther.Text) <> 0 And Users_Check(32) = True Then
            i += 20
            e.Graphics.DrawString("خدمات إضافية", aFont, Brushes.Black, New RectangleF(65, i, 205, 20), pFormat)
            e.Graphics.DrawString(SolOther.Text, aFont, Brushes.Black, New RectangleF(5, i, 60, 20), pFormat)
        End If
        e.Graphics.DrawString("المجموع النهائي", aFontT, Brushes.Black, New RectangleF(65, i + 20, 205, 20), pFormat)
        pFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString(SolNet.Text, aFontT, Brushes.Black, New RectangleF(5, i + 20, 100, 20), pFormat)
        pFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 100, 20))

        ' An account sale prints the cash, card and on-account amounts from the stored split, plus
        ' the change.
        If PayE = "Debit" Then
            e.Graphics.DrawString("المقبوض (نقداً)", aFontB, Brushes.Black, New RectangleF(65, i + 40, 205, 20), pFormat)
            e.Graphics.DrawString(PCash, aFontB, Brushes.Black, New RectangleF(5, i + 40, 60, 20), pFormat)
            i += 20
            e.Graphics.DrawString("المقبوض (بطاقة إئتمان)", aFontB, Brushes.Black, New RectangleF(65, i + 40, 205, 20), pFormat)
            e.Graphics.DrawString(PCredit, aFontB, Brushes.Black, New RectangleF(5, i + 40, 60, 20), pFormat)
            e.Graphics.DrawString("على الحساب", aFontB, Brushes.Black, New RectangleF(65, i + 60, 205, 20), pFormat)
            e.Graphics.DrawString(PDebit, aFontB, Brushes.Black, New RectangleF(5, i + 60, 60, 20), pFormat)

            e.Graphics.DrawString("الباقي", aFontB, Brushes.Black, New RectangleF(65, i + 80, 205, 20), pFormat)
            e.Graphics.DrawString(tMensure, aFontB, Brushes.Black, New RectangleF(5, i + 80, 60, 20), pFormat)
            i += 20
        Else
            e.Graphics.DrawString("المقبوض", aFontB, Brushes.Black, New RectangleF(65, i + 40, 205, 20), pFormat)
            e.Graphics.DrawString(tColor, aFontB, Brushes.Black, New RectangleF(5, i + 40, 60, 20), pFormat)
            e.Graphics.DrawString("الباقي", aFontB, Brushes.Black, New RectangleF(65, i + 60, 205, 20), pFormat)
            e.Graphics.DrawString(tMensure, aFontB, Brushes.Black, New RectangleF(5, i + 60, 60, 20), pFormat)
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 80, 265, 1))
        ' Every receipt of a saved order raises CPay and stores it at once, so the copy count
        ' survives even if the order is not saved again.
        If NumRec <> 0 Then
            CPay += 1
            Call Data_UpDate("Stock_F", "[CPay] = " & CPay, " Where [Number] = " & NumRec)
        End If
        ' An unposted order prints an order-copy line; a posted one prints only the copy count and
        ' number.
        If Send = False Then
            pFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("طلب " & CPay & " نسخة" & " / " & "الرقم : " & PayTime.Text, aFontB, Brushes.Black, New RectangleF(5, i + 80, 265, 20), pFormat)
        Else
            pFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " نسخة" & " / " & "الرقم : " & PayTime.Text, aFontB, Brushes.Black, New RectangleF(5, i + 80, 265, 20), pFormat)
        End If
        pFormat.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, aFontB, Brushes.Black, New RectangleF(5, i + 100, 265, 20), pFormat)
        ' NumInv is framed in asterisks under the print time.
        gStr = "* " & NumInv.Text & " *"
        e.Graphics.DrawString(gStr, aFontB, Brushes.Black, New RectangleF(5, i + 120, 265, 20), pFormat)
        i += 160
        pFormat.Alignment = StringAlignment.Center
        For a = 0 To 4
            If Users_ACC_T_Users_Footer(a) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(a), aFont, Brushes.Black, New RectangleF(5, i, 265, 15), pFormat)
                i += 15
            End If
        Next
        e.HasMorePages = False
    End Sub


    ''' <summary>
    ''' Prints the kitchen ticket for one section (grid column 6). Gathered items are first expanded
    ''' into temporary component rows. Unprinted lines of the section are printed grouped by column
    ''' 7 and marked P, the temporary rows are removed, and the grid's original order is restored.
    ''' </summary>
    Private Sub PrintPageHandler3(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next

        Dim Total As Double = 0
        Dim t1 As Integer = 0
        Dim LastItem As String = "First"

        Dim font1 As New Font("Tahoma", 8)
        Dim font2 As New Font("Tahoma", 8, FontStyle.Bold)
        Dim font3 As New Font("Tahoma", 14, FontStyle.Bold)
        Dim font4 As New Font("Tahoma", 10, FontStyle.Bold)

        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf.Trimming = StringTrimming.EllipsisCharacter
        sf.FormatFlags = StringFormatFlags.DirectionRightToLeft
        sf.Alignment = StringAlignment.Center

        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), font3, Brushes.Black, New Rectangle(5, 60, 265, 20), sf)

        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), font1, Brushes.Black, New Rectangle(5, 80, 265, 15), sf)

        gStr1 = ""

        For r As Integer = 0 To DG1.RowCount - 1
            ' If any line of this section was already printed, the header says the ticket
            ' continues an earlier one.
            If DG1.Item(6, r).Value = Section And (DG1.Item(5, r).Value = "P" Or DG1.Item(5, r).Value = "PP") Then
                gStr1 = " - تتمة"
                Exit For
            End If
        Next

        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("طاولة رقم : " & Customer.Text & gStr1, font3, Brushes.Black, 265, 100, sf)

        If CCode.Text <> "" Then
            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString("عدد الأشخاص : " & CCode.Text, font1, Brushes.Black, New Rectangle(5, 110, 260, 20), sf)
        End If

        sf.Alignment = StringAlignment.Far
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 130, 265, 1))

        e.Graphics.DrawString("*" & Section & "*", font2, Brushes.Black, New Rectangle(5, 130, 260, 30), sf)

        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("إسم المضيف : " & Me.SalesMan.Text, font2, Brushes.Black, New Rectangle(5, 130, 260, 30), sf)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 50, 20))
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الكمية", font2, Brushes.Black, New Rectangle(5, 160, 50, 20), sf)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, 160, 215, 20))
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", font2, Brushes.Black, New Rectangle(55, 160, 215, 20), sf)

        i = 180

        With DG1
            For r As Integer = 0 To .RowCount - 1
                ' Column 16 records each row's current index so the final sort can restore the
                ' original order.
                .Item(16, r).Value = r
            Next

            For r As Integer = 0 To .RowCount - 1
                ' Only gathered lines (column 17) that are not yet printed are expanded.
                If .Item(2, r).Value <> "" And CBool(.Item(17, r).Value) And .Item(5, r).Value <> "P" And .Item(5, r).Value <> "PP" Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, r).Value & "", "'", "''") & "'", "Stock_A", DS)
                    ' Stock_C lists the components of the item, keyed by its Stock_A Number.
                    Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString, "Stock_C", DS)
                    For ii As Integer = 0 To DS.Tables("Stock_C").Rows.Count - 1
                        If DS.Tables("Stock_C").Rows(ii).Item("Mensure").ToString = Section Then
                            .RowCount = .RowCount + 1
                            ' Column 4 of the parent counts the components expanded so far. With 3
                            ' components, 2 in the kitchen and 1 at the bar, the kitchen print
                            ' brings it to 2 and the bar print to 3. At 3 the parent is marked P
                            ' and column 4 goes back to the item's source.
                            .Item(4, r).Value = Val(.Item(4, r).Value) + 1
                            ' The marker value in column 0 sorts above ordinary text, so the
                            ' descending sort later brings every temporary row to the top for
                            ' removal.
                            .Item(0, .RowCount - 1).Value = "ZZZZZZZZZZZZZZZZZZZZ"
                            .Item(2, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(ii).Item("Code").ToString
                            .Item(3, .RowCount - 1).Value = "* " & DS.Tables("Stock_C").Rows(ii).Item("Name").ToString & " *"
                            .Item(6, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(ii).Item("Mensure").ToString
                            .Item(7, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(ii).Item("Color").ToString
                            ' Component quantity is per portion times the line quantity: 2 per
                            ' portion for 3 portions gives 6.
                            .Item(8, .RowCount - 1).Value = Val(DS.Tables("Stock_C").Rows(ii).Item("Qty").ToString) * Val(.Item(8, r).Value)
                            .Item(15, .RowCount - 1).Value = .Item(15, r).Value
                        End If
                    Next
                    If Val(.Item(4, r).Value) = DS.Tables("Stock_C").Rows.Count Then
                        .Item(5, r).Value = "P"
                        .Item(4, r).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                    End If
                    DS.Tables("Stock_C").Clear()
                    DS.Tables("Stock_A").Clear()
                End If
            Next

            ' Sorting by column 7 groups the lines, and a 10-unit gap separates groups on the
            ' ticket.
            .Sort(.Columns(7), System.ComponentModel.ListSortDirection.Ascending)

            For r As Integer = 0 To .RowCount - 1
                If .Item(2, r).Value <> "" And .Item(6, r).Value = Section And .Item(5, r).Value <> "P" And .Item(5, r).Value <> "PP" Then
                    If .Item(7, r).Value <> LastItem Then
                        If LastItem <> "First" Then
                            i += 10
                        End If
                        LastItem = .Item(7, r).Value
                    End If
                    ' The mark is set before drawing, so a second print of this section skips the
                    ' line even if drawing fails.
                    .Item(5, r).Value = "P"
                    Total += Val(.Item(8, r).Value)
                    ' With permission 27 the quantity box is 60 high (90 with a note) to fit the
                    ' English name; otherwise it is 30 (60 with a note).
                    If Users_Check(27) = True Then

                        If .Item(15, r).Value <> "" Then
                            t1 = 90
                        Else
                            t1 = 60
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, t1))
                        sf.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, r).Value, font4, Brushes.Black, New Rectangle(5, i, 50, t1), sf)

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, t1))
                        sf.Alignment = StringAlignment.Near

                        e.Graphics.DrawString(.Item(3, r).Value, font4, Brushes.Black, New Rectangle(55, i, 215, 30), sf)
                        If .Item(18, r).Value <> "" Then
                            sf.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(.Item(18, r).Value, font4, Brushes.Black, New Rectangle(55, i + 30, 215, 30), sf)
                        End If

                        i += 30

                        If .Item(15, r).Value <> "" Then
                            sf.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, r).Value, font4, Brushes.Black, New Rectangle(55, i + 30, 215, 30), sf)
                            i += 30
                        End If
                    Else
                        If .Item(15, r).Value <> "" Then
                            t1 = 60
                        Else
                            t1 = 30
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, t1))
                        sf.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, r).Value, font4, Brushes.Black, New Rectangle(5, i, 50, t1), sf)

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, t1))
                        sf.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, r).Value, font4, Brushes.Black, New Rectangle(55, i, 215, 30), sf)

                        If .Item(15, r).Value <> "" Then
                            sf.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, r).Value, font4, Brushes.Black, New Rectangle(55, i + 30, 215, 30), sf)
                            i += 30
                        End If
                    End If
                    i += 30
                End If
            Next
            .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Descending)
            For r As Integer = 0 To .RowCount - 1
                ' The loop runs once per row and each pass removes row 0 only while it still holds
                ' the marker, so all temporary rows go and real rows stay.
                If .Item(0, 0).Value = "ZZZZZZZZZZZZZZZZZZZZ" Then
                    .Rows.RemoveAt(0)
                End If
            Next
            .Sort(.Columns(16), System.ComponentModel.ListSortDirection.Ascending)
        End With

        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, 20))
        e.Graphics.DrawString(Total, font2, Brushes.Black, New Rectangle(5, i, 50, 20), sf)
        If Send = False Then
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("طلب " & CPay & " نسخة / الرقم : " & PayTime.Text, font2, Brushes.Black, New Rectangle(5, i, 265, 20), sf)
        Else
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " نسخة / الرقم : " & PayTime.Text, font2, Brushes.Black, New Rectangle(5, i, 265, 20), sf)
        End If

        sf.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, font2, Brushes.Black, New Rectangle(5, i + 20, 265, 20), sf)

        gStr = ""

        ' The footer lists the other sections of this order so the kitchen knows other stations
        ' have items too.
        For r As Integer = 0 To Sections.Items.Count - 1
            If Sections.Items(r) <> Section Then
                If gStr = "" Then
                    gStr = "* يوجد " & Sections.Items(r)
                Else
                    gStr = gStr & " - " & Sections.Items(r)
                End If
            End If
        Next

        If gStr <> "" Then
            gStr &= " *"
            e.Graphics.DrawString(gStr, font2, Brushes.Black, New Rectangle(5, i + 40, 265, 20), sf)
        End If

        e.HasMorePages = False

    End Sub

    ''' <summary>
    ''' Prints a table-change notice for one section: the new table in the header and the old table
    ''' label from gStr1.
    ''' </summary>
    Private Sub PrintPageHandler4(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next

        Dim font1 As New Font("Tahoma", 8)
        Dim font2 As New Font("Tahoma", 8, FontStyle.Bold)
        Dim font3 As New Font("Tahoma", 14, FontStyle.Bold)

        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf.Trimming = StringTrimming.EllipsisCharacter
        sf.FormatFlags = StringFormatFlags.DirectionRightToLeft
        sf.Alignment = StringAlignment.Center

        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), font3, Brushes.Black, New Rectangle(5, 60, 265, 20), sf)

        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), font1, Brushes.Black, New Rectangle(5, 80, 265, 15), sf)

        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("طاولة رقم : " & Me.Customer.Text, font3, Brushes.Black, 265, 100, sf)

        sf.Alignment = StringAlignment.Far
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 130, 265, 1))

        sf.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Section & "*", font2, Brushes.Black, New Rectangle(5, 130, 260, 30), sf)

        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("تبديل الطاولة : " & gStr1, font2, Brushes.Black, New Rectangle(5, 130, 260, 30), sf)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
        sf.Alignment = StringAlignment.Center

        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, font2, Brushes.Black, New Rectangle(5, 160, 265, 20), sf)

        e.HasMorePages = False

    End Sub

    ''' <summary>
    ''' Prints the ticket for one source (grid column 4), marking printed lines PP. A component's
    ''' source is read from its own Stock_A record, so components can go to different sources than
    ''' their parent.
    ''' </summary>
    Private Sub PrintPageHandler5(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim ft, fh, fh1, fh2, fh3 As Font, Cut, Cut2 As String, PriKind As Integer, Tot, RRR As Double, PP As Graphics
        Dim StrLeft, StrRight As StringFormat, Rec As RectangleF
        Tot = 0
        PriKind = 0
        Cut = "First"

        ft = New Font("Tahoma", 8)
        fh = New Font("Tahoma", 8, FontStyle.Bold)
        fh1 = New Font("Tahoma", 14, FontStyle.Bold)
        fh2 = New Font("Tahoma", 10, FontStyle.Bold)
        StrLeft = New StringFormat
        StrLeft.Alignment = StringAlignment.Center
        StrLeft.LineAlignment = StringAlignment.Center
        StrLeft.Trimming = StringTrimming.EllipsisCharacter
        StrLeft.FormatFlags = StringFormatFlags.DirectionRightToLeft
        StrLeft.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), fh1, Brushes.Black, New RectangleF(5, 60, 265, 20), StrLeft)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), ft, Brushes.Black, New RectangleF(5, 80, 265, 15), StrLeft)
        gStr1 = ""
        For n As Integer = 0 To DG1.RowCount - 1
            ' Only PP marks count as already printed for sources; lines marked P by a section
            ' ticket are still printed here.
            If DG1.Item(4, n).Value = Source And DG1.Item(5, n).Value = "PP" Then
                gStr1 = " - تتمة"
                Exit For
            End If
        Next
        StrLeft.Alignment = StringAlignment.Near
        e.Graphics.DrawString("طاولة رقم : " & Customer.Text & gStr1, fh1, Brushes.Black, 265, 100, StrLeft)
        If CCode.Text <> "" Then
            StrLeft.Alignment = StringAlignment.Far
            e.Graphics.DrawString("عدد الأشخاص : " & CCode.Text, ft, Brushes.Black, New RectangleF(5, 110, 260, 20), StrLeft)
        End If
        StrLeft.Alignment = StringAlignment.Far
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 130, 265, 1))
        e.Graphics.DrawString("*" & Source & "*", fh, Brushes.Black, New RectangleF(5, 130, 260, 30), StrLeft)
        StrLeft.Alignment = StringAlignment.Near
        e.Graphics.DrawString("إسم المضيف : " & SalesMan.Text, fh, Brushes.Black, New RectangleF(5, 130, 260, 30), StrLeft)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 50, 20))
        StrLeft.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الكمية", fh, Brushes.Black, New RectangleF(5, 160, 50, 20), StrLeft)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, 160, 215, 20))
        StrLeft.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", fh, Brushes.Black, New RectangleF(55, 160, 215, 20), StrLeft)

        i = 180
        With DG1
            For r As Integer = 0 To .RowCount - 1
                .Item(16, r).Value = r
            Next
            For x As Integer = 0 To .RowCount - 1
                If .Item(2, x).Value <> "" And CBool(.Item(17, x).Value) And .Item(5, x).Value <> "PP" Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, x).Value), "'", "''") & "'", "Stock_A", DS)
                    Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString, "Stock_C", DS)
                    For y As Integer = 0 To DS.Tables("Stock_C").Rows.Count - 1
                        ' Stock_A is reloaded for each component, so after the loop it holds the
                        ' last component; the parent is read again below before its source is
                        ' restored.
                        DS.Tables("Stock_A").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(y).Item("Code").ToString, "'", "''") & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows(0).Item("Source").ToString = Source Then
                            .RowCount = .RowCount + 1
                            .Item(4, x).Value = Val(.Item(4, x).Value) + 1
                            .Item(0, .RowCount - 1).Value = "ZZZZZZZZZZZZZZZZZZZZ"
                            .Item(2, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(y).Item("Code").ToString
                            .Item(3, .RowCount - 1).Value = "* " & DS.Tables("Stock_C").Rows(y).Item("Name").ToString & " *"
                            .Item(4, .RowCount - 1).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                            .Item(6, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(y).Item("Mensure").ToString
                            .Item(7, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(y).Item("Color").ToString
                            .Item(8, .RowCount - 1).Value = Val(DS.Tables("Stock_C").Rows(y).Item("Qty").ToString) * Val(.Item(8, x).Value)
                            .Item(15, .RowCount - 1).Value = .Item(15, x).Value
                        End If
                    Next
                    ' When every component has been expanded, the parent is marked PP and its
                    ' source is restored into column 4.
                    If Val(.Item(4, x).Value) = DS.Tables("Stock_C").Rows.Count Then
                        .Item(5, x).Value = "PP"
                        DS.Tables("Stock_A").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, x).Value), "'", "''") & "'", "Stock_A", DS)
                        .Item(4, x).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                    End If
                    DS.Tables("Stock_C").Clear()
                    DS.Tables("Stock_A").Clear()
                End If
            Next
            .Sort(.Columns(7), System.ComponentModel.ListSortDirection.Ascending)
            For x As Integer = 0 To .RowCount - 1
                If .Item(2, x).Value <> "" And .Item(4, x).Value = Source And .Item(5, x).Value <> "PP" Then
                    If .Item(7, x).Value <> Cut Then
                        If Cut <> "First" Then
                            i = i + 10
                        End If
                        Cut = .Item(7, x).Value
                    End If
                    .Item(5, x).Value = "PP"
                    Tot = Tot + Val(.Item(8, x).Value)
                    If Users_Check(27) = True Then
                        If .Item(15, x).Value <> "" Then
                            PriKind = 90
                        Else
                            PriKind = 60
                        End If
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, PriKind))
                        StrLeft.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, x).Value, fh2, Brushes.Black, New RectangleF(5, i, 50, PriKind), StrLeft)
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, PriKind))
                        StrLeft.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, x).Value, fh2, Brushes.Black, New RectangleF(55, i, 215, 30), StrLeft)
                        If .Item(18, x).Value <> "" Then
                            StrLeft.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(.Item(18, x).Value, fh2, Brushes.Black, New RectangleF(55, i + 30, 215, 30), StrLeft)
                        End If
                        i = i + 30
                        If .Item(15, x).Value <> "" Then
                            StrLeft.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, x).Value, fh2, Brushes.Black, New RectangleF(55, i + 30, 215, 30), StrLeft)
                            i = i + 30
                        End If
                    Else
                        If .Item(15, x).Value <> "" Then
                            PriKind = 60
                        Else
                            PriKind = 30
                        End If
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, PriKind))
                        StrLeft.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, x).Value, fh2, Brushes.Black, New RectangleF(5, i, 50, PriKind), StrLeft)
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, PriKind))
                        StrLeft.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, x).Value, fh2, Brushes.Black, New RectangleF(55, i, 215, 30), StrLeft)
                        If .Item(15, x).Value <> "" Then
                            StrLeft.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, x).Value, fh2, Brushes.Black, New RectangleF(55, i + 30, 215, 30), StrLeft)
                            i = i + 30
                        End If
                    End If
                    i = i + 30
                End If
            Next
            .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Descending)
            For x As Integer = 0 To .RowCount - 1
                If .Item(0, 0).Value = "ZZZZZZZZZZZZZZZZZZZZ" Then .Rows.RemoveAt(0)
            Next
            .Sort(.Columns(16), System.ComponentModel.ListSortDirection.Ascending)
        End With

        StrLeft.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, 20))
        e.Graphics.DrawString(Tot, fh, Brushes.Black, New RectangleF(5, i, 50, 20), StrLeft)

        If Send = False Then
            StrLeft.Alignment = StringAlignment.Near
            e.Graphics.DrawString("طلب " & CPay & " نسخة / الرقم : " & PayTime.Text, fh, Brushes.Black, New RectangleF(5, i, 265, 20), StrLeft)
        Else
            StrLeft.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " نسخة / الرقم : " & PayTime.Text, fh, Brushes.Black, New RectangleF(5, i, 265, 20), StrLeft)
        End If
        StrLeft.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, fh, Brushes.Black, New RectangleF(5, i + 20, 265, 20), StrLeft)

        gStr = ""
        For x As Integer = 0 To Sources.Items.Count - 1
            If Sources.Items(x) <> Source Then
                If gStr = "" Then
                    gStr = "* يوجد " & Sources.Items(x)
                Else
                    gStr = gStr & " - " & Sources.Items(x)
                End If
            End If
        Next

        If gStr <> "" Then
            gStr = gStr & " *"
            e.Graphics.DrawString(gStr, fh, Brushes.Black, New RectangleF(5, i + 40, 265, 20), StrLeft)
        End If

        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Prints a cancellation notice for one section, headed by NumInv or, when that is empty, by
    ''' PayTime.
    ''' </summary>
    Private Sub PrintPageHandler6(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim ft, fh, fh1, fh2, fh3 As Font
        Dim StrLeft, StrRight As StringFormat, Rec As RectangleF

        ft = New Font("Tahoma", 8)
        fh = New Font("Tahoma", 8, FontStyle.Bold)
        fh1 = New Font("Tahoma", 14, FontStyle.Bold)
        StrLeft = New StringFormat
        StrLeft.Alignment = StringAlignment.Center
        StrLeft.LineAlignment = StringAlignment.Center
        StrLeft.Trimming = StringTrimming.EllipsisCharacter
        StrLeft.FormatFlags = StringFormatFlags.DirectionRightToLeft
        StrLeft.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), fh1, Brushes.Black, New RectangleF(5, 60, 265, 20), StrLeft)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), ft, Brushes.Black, New RectangleF(5, 80, 265, 15), StrLeft)
        StrLeft.Alignment = StringAlignment.Near
        If NumInv.Text = "" Then
            e.Graphics.DrawString("فاتورة رقم : " & PayTime.Text, fh1, Brushes.Black, 265, 100, StrLeft)
        Else
            e.Graphics.DrawString("فاتورة رقم : " & NumInv.Text, fh1, Brushes.Black, 265, 100, StrLeft)
        End If
        e.Graphics.DrawString("طاولة رقم : " & Customer.Text, fh1, Brushes.Black, 265, 130, StrLeft)
        StrLeft.Alignment = StringAlignment.Far
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
        StrLeft.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Section & "*", fh, Brushes.Black, New RectangleF(5, 160, 260, 30), StrLeft)
        StrLeft.Alignment = StringAlignment.Near
        e.Graphics.DrawString("إلغاء الطلب", fh, Brushes.Black, New RectangleF(5, 160, 260, 30), StrLeft)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 265, 1))
        StrLeft.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, fh, Brushes.Black, New RectangleF(5, 190, 265, 20), StrLeft)
        e.HasMorePages = False
    End Sub


    ''' <summary>
    ''' Moves every coded line into OldDG, marks the button yellow and empties DG1 for a new round.
    ''' Tickets printed before the next save therefore cover only the new lines, and SS_Save merges
    ''' the parked lines back when saving.
    ''' </summary>
    Private Sub CmdAddOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddOrder.Click
        On Error Resume Next
        Dim I, N As Integer
        With OldDG
            For I = 0 To DG1.RowCount - 1
                If DG1.Item(2, I).Value <> "" Then
                    .RowCount += 1
                    CmdAddOrder.BackColor = Color.Yellow
                    .Item(0, .RowCount - 1).Value = DG1.Item(0, I).Value
                    .Item(1, .RowCount - 1).Value = DG1.Item(1, I).Value
                    .Item(2, .RowCount - 1).Value = DG1.Item(2, I).Value
                    .Item(3, .RowCount - 1).Value = DG1.Item(3, I).Value
                    .Item(4, .RowCount - 1).Value = DG1.Item(4, I).Value
                    .Item(5, .RowCount - 1).Value = DG1.Item(5, I).Value
                    .Item(6, .RowCount - 1).Value = DG1.Item(6, I).Value
                    .Item(7, .RowCount - 1).Value = DG1.Item(7, I).Value
                    .Item(8, .RowCount - 1).Value = DG1.Item(8, I).Value
                    .Item(9, .RowCount - 1).Value = DG1.Item(9, I).Value
                    .Item(10, .RowCount - 1).Value = DG1.Item(10, I).Value
                    .Item(11, .RowCount - 1).Value = DG1.Item(11, I).Value
                    .Item(12, .RowCount - 1).Value = DG1.Item(12, I).Value
                    .Item(13, .RowCount - 1).Value = DG1.Item(13, I).Value
                    .Item(14, .RowCount - 1).Value = DG1.Item(14, I).Value
                    .Item(15, .RowCount - 1).Value = DG1.Item(15, I).Value
                    .Item(17, .RowCount - 1).Value = DG1.Item(17, I).Value
                    .Item(18, .RowCount - 1).Value = DG1.Item(18, I).Value
                    .Item(19, .RowCount - 1).Value = DG1.Item(19, I).Value
                End If
            Next
        End With
        For N = 0 To DG1.RowCount - 1
            Me.DG1.Rows.RemoveAt(0)
        Next
        DG1.RowCount += 50
        SumNumbers()
    End Sub

    ''' <summary>
    ''' Opens a draft chosen from the list; whether it can be edited depends on permission 102.
    ''' </summary>
    Private Sub CmdDraftList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDraftList.Click
        Dim Fm As New FrmSMA1
        Fm.CodeInv = 8
        Fm.tFoFo = 0
        If Fm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            New_Edit(18) = Users_CheckL(102)
            dano = False
            NumRec = T_NumRec
            Fill_Card()
        End If
    End Sub

    ''' <summary>
    ''' Opens a posted invoice chosen from the list; it can be edited only when ELVIZA22 is set.
    ''' </summary>
    Private Sub CmdInvList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInvList.Click
        Dim Fm As New FrmSMA2
        Fm.CodeInv = 8
        If Fm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            New_Edit(18) = ELVIZA22
            dano = False
            NumRec = T_NumRec
            Fill_Card()
        End If
    End Sub

    ''' <summary>
    ''' Hands the header details to the transfer dialog; after OK the card is reloaded from the
    ''' database and saved again.
    ''' </summary>
    Private Sub CmdTransfer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdTransfer.Click
        If NumRec <> 0 Then
            Dim FT As New FrmTransferA
            FT.PayE = PayE
            FT.SCode = SCode
            FT.CCode = CCode.Text
            FT.NumRec = NumRec
            FT.TPay = TPay.Text
            FT.NumCode = NumCode
            FT.SName = SName.Text
            FT.NCustomer = NCustomer
            FT.Customer = Customer.Text
            FT.SDate.Value = SDate.Value
            FT.SalesMan = SalesMan.Text
            If FT.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Fill_Card()
                S_Save(True, True)
            End If
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Deletes a saved order after confirmation. A cancellation notice is printed on each section's
    ''' printer first, then the price history, header and lines are deleted and the form closes.
    ''' </summary>
    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        On Error Resume Next
        If NumRec = 0 Then Exit Sub
        If MsgBox(LMessage(6), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            Dim I As Integer
            Dim PrintTK As New PrintDocument
            Call Fill_Sections_For_Table(Section, Sections, DG1)
            For I = 0 To Sections.Items.Count - 1
                Call Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Sections.Items.Item(I) & "'", "ACC_Z", DS)
                If DS.Tables("ACC_Z").Rows.Count > 0 Then
                    Section = Sections.Items.Item(I)
                    PrintTK.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                    AddHandler PrintTK.PrintPage, AddressOf PrintPageHandler6
                    PrintTK.Print()
                    RemoveHandler PrintTK.PrintPage, AddressOf PrintPageHandler6
                End If
                DS.Tables("ACC_Z").Clear()
            Next
            Call Data_Delete("Stock_D", " Where [NumInv] <> 0 And [NumInv] = " & NumRec)
            Call Data_Delete("Stock_F", " Where [Number] = " & NumRec)
            Call Data_Delete("Stock_G", " Where [Number] = " & NumRec)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Applies the same rounding to a multiple of Users_ACC_T_Num7 as the payment buttons, without
    ''' saving.
    ''' </summary>
    Private Sub CmdRound_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRound.Click
        If Audit.Checked = False Then
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
        End If
        Payment = Math.Round(Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text), Users_Digits)
        If Audit.Checked = False Then
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
        End If
        BBarCode.Focus()

    End Sub

    Private Sub CmdCombine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCombine.Click
        If NumRec <> 0 Then
            Dim Fm As New FrmSMA1
            Fm.CodeInv = 8
            Fm.tFoFo = 0
            If Fm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                If NumRec <> T_NumRec Then
                    If MsgBox(LMessage(40), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
                        Call Data_UpDate("Stock_G", "[Num] = [Num] + 500, [Number] = " & NumRec, " Where [Number] = " & T_NumRec)
                        Call Data_Delete("Stock_F", " Where [Number] = " & T_NumRec)
                        Call Data_Delete("Stock_G", " Where [Number] = " & T_NumRec)
                        Call Data_Delete("Stock_D", " Where [NumInv] <> 0 And [NumInv] = " & T_NumRec)
                        New_Edit(18) = Users_CheckL(102)
                        dano = False
                        Fill_Card()
                    End If
                End If
            End If
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Opens the cash drawer. "Printer" uses OpenCashdrawer; any other non-empty value is a COM
    ''' port name to which "o" is written. Port errors are swallowed.
    ''' </summary>
    Private Sub CmdCashDrawer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCashDrawer.Click
        If Users_ACC_T_NumDoc1 = "Printer" Then
            Call OpenCashdrawer()
        ElseIf Users_ACC_T_NumDoc1 <> "" Then
            Try
                Dim Port_Open As New SerialPort
                Port_Open.PortName = Users_ACC_T_NumDoc1
                Port_Open.Open()
                Port_Open.Write("o")
                Port_Open.Close()
                Port_Open.Dispose()
            Catch ex As Exception

            End Try
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' With permission 12, a saved order is saved again before closing, and an unsaved card just
    ''' closes. With permission 3, the user chooses to save, discard or cancel. A failed save leaves
    ''' Ok False and the form stays open.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        If CmdCash.Enabled = True And Users_Check(12) = True And NumRec <> 0 Then
            Ok = True
            S_Save(False, True)
            If Ok = True Then
                Me.Close()
            End If
        ElseIf Users_Check(12) = True And NumRec = 0 Then
            Me.Close()
        ElseIf CmdCash.Enabled = True And Users_Check(3) = True Then
            Dim I As Integer
            I = MsgBox(LMessage(17), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNoCancel, STitle)
            Select Case I
                Case MsgBoxResult.Cancel
                    Exit Sub
                Case Else
                    Ok = True
                    Me.Cursor = Cursors.WaitCursor
                    If I = MsgBoxResult.Yes Then S_Save(False, True)
                    Me.Cursor = Cursors.Default
                    If Ok = True Then
                        Me.Close()
                    End If
            End Select
        Else
            Me.Close()
        End If
    End Sub

    ' sender is an Object so AddressOf ButtonHandler fits EventHandler as it is; converting to a Button
    ' parameter needs a lambda, which VB refuses in the On Error Resume Next subs that add it.
    Public Sub ButtonHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Group-panel clicks first reset every Panel2 button to the default colour (MyColor is
        ' never assigned, so it is Color.Empty) and then highlight the clicked one. The dispatch
        ' uses the Name set by the button builders.
        If sender.Name = "btn_Main_Group" Then
            Dim Vars As Button
            Dim MyColor As Color
            For Each Ctrl In Panel2.Controls
                Vars = TryCast(Ctrl, Button)
                If Vars IsNot Nothing Then
                    Vars.BackColor = MyColor
                End If
            Next
            sender.BackColor = Color.Cyan
            Read_Groups(sender.Text)
            GroupBox4.Text = " " & sender.Text & " "

        ElseIf sender.Name = "btn_Return" Then
            Dim Vars As Button
            Dim MyColor As Color
            For Each Ctrl In Panel2.Controls
                Vars = TryCast(Ctrl, Button)
                If Vars IsNot Nothing Then
                    Vars.BackColor = MyColor
                End If
            Next
            sender.BackColor = Color.Cyan
            Read_Main_Groups()
            GroupBox4.Text = " الأصناف "
        ElseIf sender.Name = "btn_Group" Then
            Dim Vars As Button
            Dim MyColor As Color
            For Each Ctrl In Panel2.Controls
                Vars = TryCast(Ctrl, Button)
                If Vars IsNot Nothing Then
                    Vars.BackColor = MyColor
                End If
            Next
            sender.BackColor = Color.Cyan
            Read_Items(sender.Text)
            GroupBox4.Text = " " & sender.Text & " "
        ElseIf sender.Name = "btn_Item" And New_Edit(18) = True Then
            Dim Vars As Button
            Dim MyColor As Color
            For Each Ctrl In Panel1.Controls
                Vars = TryCast(Ctrl, Button)
                If Vars IsNot Nothing Then
                    Vars.BackColor = MyColor
                End If
            Next
            sender.BackColor = Color.Yellow
            ' The item's record Number comes from the button's TabIndex, where Read_Items stored
            ' it.
            Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & sender.TabIndex, "Stock_A", DS)
            ' With Is_Scale False, Add_To_DG1 may add to an existing matching line instead of
            ' inserting a new one.
            Is_Scale = False
            Call Add_To_DG1()
            DS.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Keyboard shortcuts: F10 cash sale, Alt+Z draft save, F9 new order, Alt+C receipt, Alt+S
    ''' rounding, Alt+X cash drawer, Alt+D exit, F11 find next and F12 exit. Each acts only when the
    ''' matching button is enabled.
    ''' </summary>
    Private Sub FrmQUABELIX1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F10 And (CmdCash.Enabled = True) Then
            Call CmdCashs()
        ElseIf e.Alt = True And e.KeyCode = Keys.Z And CmdDraftSave.Enabled = True Then
            Call CmdDraftSaves()
        ElseIf e.KeyCode = Keys.F9 And (CmdNew.Enabled = True) Then
            CmdNew.Focus()
            ' F9 and F12 click their button by focusing it and sending Enter, so the button's own
            ' checks run.
            SendKeys.Send("{Enter}")

        ElseIf e.Alt = True And e.KeyCode = Keys.C And (CmdPrint1.Enabled = True) Then
            Dim PrintTK As New PrintDocument
            tColor = 0
            tMensure = 0
            PrintTK.PrinterSettings.PrinterName = Users_Text01
            AddHandler PrintTK.PrintPage, AddressOf PrintPageHandler2
            PrintTK.Print()
            RemoveHandler PrintTK.PrintPage, AddressOf PrintPageHandler2
            BBarCode.Focus()

        ElseIf e.Alt = True And e.KeyCode = Keys.S And CmdRound.Enabled = True And CmdRound.Visible = True Then
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
            Payment = Math.Round(Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text), Users_Digits)
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
            BBarCode.Focus()

        ElseIf e.Alt = True And e.KeyCode = Keys.X Then

            If Users_ACC_T_NumDoc1 = "Printer" Then
                Call OpenCashdrawer()
            ElseIf Users_ACC_T_NumDoc1 <> "" Then
                Try
                    Dim Port_Open As New SerialPort
                    Port_Open.PortName = Users_ACC_T_NumDoc1
                    Port_Open.Open()
                    Port_Open.Write("o")
                    Port_Open.Close()
                    Port_Open.Dispose()
                Catch ex As Exception

                End Try
            End If
            BBarCode.Focus()
        ElseIf e.Alt = True And e.KeyCode = Keys.D Then
            Dim I As Integer
            If CmdCash.Enabled = True And Users_Check(12) = True And NumRec <> 0 Then
                Ok = True
                S_Save(False, True)
                If Ok = True Then
                    Me.Close()
                End If
            ElseIf Users_Check(12) = True And NumRec = 0 Then
                Me.Close()
            ElseIf CmdCash.Enabled = True And Users_Check(3) = True Then
                I = MsgBox(LMessage(17), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNoCancel, STitle)
                Select Case I
                    Case MsgBoxResult.Cancel
                        Exit Sub
                    Case Else
                        Ok = True
                        Me.Cursor = Cursors.WaitCursor
                        If I = MsgBoxResult.Yes Then S_Save(False, True)
                        Me.Cursor = Cursors.Default
                        If Ok = True Then
                            Me.Close()
                        End If
                End Select
            Else
                Me.Close()
            End If
            BBarCode.Focus()

        ElseIf e.KeyCode = Keys.F11 And SFind <> "" Then
            Dim I, K As Integer
            Dim myColumn = DG1.CurrentCell.ColumnIndex + 1
            For I = DG1.CurrentRow.Index To DG1.RowCount - 1
                For K = myColumn To DG1.ColumnCount - 1
                    If DG1.Columns(K).Visible = False Then Continue For
                    ' Find next uses the same scan as CmdFind, but with the stored SFind and no
                    ' dialog.
                    Ok = InStr(DG1.Rows(I).Cells(K).FormattedValue, SFind) <> 0
                    If Ok = True Then
                        DG1.Rows(I).Cells(K).Selected = True
                        DG1.Focus()
                        Exit Sub
                    End If
                Next K
                myColumn = 0
            Next I
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub


    ''' <summary>
    ''' For a new card, the table picker runs first. When the picker sets T_NumRec and the chosen
    ''' table has more than one draft, the draft list opens; cancelling either dialog closes the
    ''' form. The card is then sized and filled.
    ''' </summary>
    Private Sub FrmQUABELIX1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If T_NumRec = 0 Then
            Dim A As New FrmSMA3
            A.xMain = True
            If A.ShowDialog(Me) = DialogResult.OK Then
                tFoFo = FoFo

                If T_NumRec <> 0 Then
                    Dim tmpDT As New DataTable
                    If DatabaseType = 0 Then
                        ' DatabaseType 0, 1 and 2 each load the drafts of the table with that
                        ' engine's command object into tmpDT.
                        GSQLCmd = New SqlCommand("SELECT * FROM Stock_F WHERE NCustomer = " & FoFo & " And SSendE = 'Draft' And CodeInv = 8", GSQLConnection)
                        GDR = GSQLCmd.ExecuteReader
                        tmpDT.Load(GDR)
                        GDR.Close()
                    ElseIf DatabaseType = 1 Then
                        AccessCmd = New OleDb.OleDbCommand("SELECT * FROM Stock_F WHERE NCustomer = " & FoFo & " And SSendE = 'Draft' And CodeInv = 8", AccessConnection)
                        AccessDR = AccessCmd.ExecuteReader
                        tmpDT.Load(AccessDR)
                        AccessDR.Close()
                    ElseIf DatabaseType = 2 Then
                        MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT * FROM Stock_F WHERE NCustomer = " & FoFo & " And SSendE = 'Draft' And CodeInv = 8", MySQLConnection)
                        MyDR = MySQLCmd.ExecuteReader
                        tmpDT.Load(MyDR)
                        MyDR.Close()
                    End If

                    If tmpDT.Rows.Count > 1 Then
                        Dim SMA1 As New FrmSMA1
                        tmpDT.Clear()
                        SMA1.CodeInv = 8
                        SMA1.tFoFo = FoFo
                        If SMA1.ShowDialog(Me) = DialogResult.Cancel Then
                            Me.Close()
                            Exit Sub
                        End If
                    Else
                        tmpDT.Clear()
                    End If
                End If
            Else
                Me.Close()
                Exit Sub
            End If
        End If

        dano = False
        ' NumRec comes from T_NumRec, which the dialogs above may have set to an existing draft.
        NumRec = T_NumRec
        tFoFo = FoFo
        Read_Text(SalesMan, "Stock_F", "SalesMan")

        SFind = ""

        Auto_Size()
        Fill_Card()
    End Sub

    ''' <summary>
    ''' Releases the pole port and returns the second screen to its idle size.
    ''' </summary>
    Private Sub FrmQUABELIX1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Close_Pole()
        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
            Second_Screen.Set_Size(0)
        End If
    End Sub

    Private Sub Audit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Audit.CheckedChanged
        SumNumbers()
    End Sub

    Private Sub SolH_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolH.TextChanged, SolOther.TextChanged, MVAT.TextChanged
        ' Edits to discount, tax or other charges recompute totals, except while dano holds them
        ' off during loading or inside SumNumbers itself.
        If dano Then
            SumNumbers()
        End If
    End Sub

    ''' <summary>
    ''' Adds the item in DS's Stock_A table to the grid. A non-scale item with an unprinted,
    ''' note-free line of the same code raises or lowers that line's quantity by one. Otherwise a
    ''' new line is written after the last coded row, and blank rows are reused.
    ''' </summary>
    Private Sub Add_To_DG1()
        On Error Resume Next
        Dim k As Integer

        With DG1
            If .RowCount = 0 Then
                .Rows.Insert(0)
            End If

            If DS.Tables("Stock_A").Rows.Count > 0 Then
                .Focus()
                i = DG1.CurrentRow.Index
                Ok = False

                If Not Is_Scale Then

                    For k = 0 To .RowCount - 1
                        ' While scanning, i ends up at the last row that has a code, which is
                        ' where a new line is inserted after.
                        If DG1.Item(2, k).Value <> "" Then i = k
                        If DG1.Item(5, k).Value <> "P" And DG1.Item(5, k).Value <> "PP" And DG1.Item(2, k).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString And DG1.Item(15, k).Value = "" Then
                            j = k
                            Ok = True
                            Exit For
                        End If
                    Next

                End If

                If Ok Then
                    If CheckBox1.Checked Then
                        DG1.Item(8, j).Value = Val(DG1.Item(8, j).Value) - 1
                    Else
                        DG1.Item(8, j).Value = Val(DG1.Item(8, j).Value) + 1
                    End If

                    ' Sum_Qty works on the current row, so the current cell moves briefly to the
                    ' matched row and then back to row i.
                    DG1.CurrentCell = DG1.Rows(j).Cells(8)
                    Sum_Qty(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index)
                    DG1.CurrentCell = DG1.Rows(i).Cells(8)

                    i = j
                Else
                    ' A new row is inserted only when row i already holds an item; an empty row i
                    ' is filled in place.
                    If DG1.Item(2, i).Value <> "" Then
                        i += 1
                        DG1.Rows.Insert(i)
                    End If

                    DG1.CurrentCell = DG1.Rows(i).Cells(8)
                    If DG1.Item(0, i).Value = "" Then DG1.Item(0, i).Value = Users_Stock
                    DG1.Item(1, i).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    DG1.Item(2, i).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    DG1.Item(3, i).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    DG1.Item(4, i).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString

                    If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                        DG1.Item(9, i).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                    Else
                        DG1.Item(9, i).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                    End If

                    DG1.Item(6, i).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                    DG1.Item(7, i).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                    DG1.Item(10, i).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                    DG1.Item(11, i).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString

                    DG1.Item(12, i).Value = Get_UPrice(DG1.Item(2, i).Value, SCode, DG1.Item(9, i).Value, TSale.Text, SolM, SMoney, True)

                    DG1.Item(17, i).Value = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)
                    DG1.Item(18, i).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    DG1.Item(19, i).Value = DS.Tables("Stock_A").Rows(0).Item("GNum").ToString

                    If CheckBox1.Checked Then
                        ' With CheckBox1 on, new lines start at quantity -1.
                        DG1.Item(8, i).Value = -1
                    Else
                        DG1.Item(8, i).Value = 1
                    End If

                    ' Scale barcodes set BarCode_Price or BarCode_Kg. With no price, quantity is
                    ' the weight. An item with no unit price takes the barcode price as its price
                    ' and total. Otherwise quantity = barcode price / unit price, to 3 decimals:
                    ' 7.50 / 5.00 gives 1.5.
                    If Is_Scale Then
                        If Val(BarCode_Price) = 0 Then
                            DG1.Item(8, i).Value = Val(DG1.Item(8, i).Value) * Val(BarCode_Kg)
                        Else
                            If Val(DG1.Item(12, i).Value) = 0 Then
                                DG1.Item(12, i).Value = Val(BarCode_Price)
                                DG1.Item(13, i).Value = Val(BarCode_Price)
                            Else
                                DG1.Item(8, i).Value = Val(DG1.Item(8, i).Value) * Math.Round(Val(BarCode_Price) / Val(DG1.Item(12, i).Value), 3)
                            End If
                        End If
                    End If

                    Sum_Qty(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index)
                End If

            End If

            BBarCode.Focus()

        End With
    End Sub

    ''' <summary>
    ''' On Enter, looks the scanned or typed text up as either serial, the code or either name; the
    ''' first match is added through Add_To_DG1, and no match plays Beep.Wav.
    ''' </summary>
    Private Sub BBarCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BBarCode.KeyDown
        On Error Resume Next

        If e.KeyCode = Keys.Enter And BBarCode.Text <> "" Then
            BBarCode.Text = Check_Scale_BarCode(BBarCode.Text)

            Dim sBarCode As String = BBarCode.Text
            ' This method loads the reader straight into DS, so the Stock_A table is created first
            ' if no earlier query made it.
            If DS Is Nothing Then DS = New DataSet
            If Not DS.Tables.Contains("Stock_A") Then DS.Tables.Add("Stock_A")
            If DatabaseType = 0 Then
                GSQLCmd = New SqlCommand("SELECT * FROM [Stock_A] Where [Serial1] = @BarCode Or [Serial2] = @BarCode Or [Code] = @BarCode Or [NameA] = @BarCode Or [NameE] = @BarCode", GSQLConnection)
                GSQLCmd.Parameters.AddWithValue("@BarCode", sBarCode)
                GDR = GSQLCmd.ExecuteReader
                DS.Tables("Stock_A").Load(GDR)
                GDR.Close()
            ElseIf DatabaseType = 1 Then
                ' Access parameters are positional, so the same value is added five times in the
                ' order of the placeholders.
                AccessCmd = New OleDb.OleDbCommand("SELECT * FROM [Stock_A] Where [Serial1] = ? Or [Serial2] = ? Or [Code] = ? Or [NameA] = ? Or [NameE] = ?", AccessConnection)
                AccessCmd.Parameters.AddWithValue("@Serial1", sBarCode)
                AccessCmd.Parameters.AddWithValue("@Serial2", sBarCode)
                AccessCmd.Parameters.AddWithValue("@Code", sBarCode)
                AccessCmd.Parameters.AddWithValue("@NameA", sBarCode)
                AccessCmd.Parameters.AddWithValue("@NameE", sBarCode)
                AccessDR = AccessCmd.ExecuteReader
                DS.Tables("Stock_A").Load(AccessDR)
                AccessDR.Close()
            ElseIf DatabaseType = 2 Then
                MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT * FROM `Stock_A` Where `Serial1` = @BarCode Or `Serial2` = @BarCode Or `Code` = @BarCode Or `NameA` = @BarCode Or `NameE` = @BarCode", MySQLConnection)
                MySQLCmd.Parameters.AddWithValue("@BarCode", sBarCode)
                MyDR = MySQLCmd.ExecuteReader
                DS.Tables("Stock_A").Load(MyDR)
                MyDR.Close()
            End If
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                Add_To_DG1()
            Else
                My.Computer.Audio.Play(Application.StartupPath & "\Beep.Wav", AudioPlayMode.Background)
            End If
            DS.Clear()

            BBarCode.Text = ""
            BBarCode.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter in the header fields moves focus to the next control.
    ''' </summary>
    Private Sub NumInv_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SDate.KeyDown, NumInv.KeyDown, Customer.KeyDown, SName.KeyDown, SalesMan.KeyDown, SolH.KeyDown, SolOther.KeyDown, MVAT.KeyDown, CCode.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    ''' <summary>
    ''' Keys in the cell text editor. Enter commits and moves to the next visible column, or to
    ''' column 3 of the next row after the last column, copying the stock into the new row when it
    ''' is empty. Escape discards the edit, and Up or Down commit and move a row.
    ''' </summary>
    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next

        Select Case e.KeyCode
            Case 13 ' Enter Key 
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()

                If LastCol < DG1.ColumnCount - 1 Then
                    i = DG1.CurrentCell.ColumnIndex
                    While i < DG1.ColumnCount - 1
                        i += 1
                        If DG1.Columns(i).Visible Then
                            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                            Exit While
                        End If
                    End While
                    ' Reaching the last column means no visible column followed, so the cursor
                    ' wraps to the name column of the next row.
                    If i = DG1.ColumnCount - 1 Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                Else
                    If DG1.CurrentRow.Index + 1 <> DG1.RowCount Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                End If
            Case 27
                bDoNotEdit = False
                Text1.Visible = False
                DG1.Focus()
            Case Keys.Up
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                SendKeys.Send("{Up}")
            Case Keys.Down
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                SendKeys.Send("{Down}")
        End Select
    End Sub

    ''' <summary>
    ''' Same Enter and Escape handling for the note combo; arrow keys are left to the combo for
    ''' moving through its list.
    ''' </summary>
    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next

        Select Case e.KeyCode
            Case 13 ' Enter Key 
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()

                If LastCol < DG1.ColumnCount - 1 Then
                    i = DG1.CurrentCell.ColumnIndex
                    While i < DG1.ColumnCount - 1
                        i += 1
                        If DG1.Columns(i).Visible Then
                            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                            Exit While
                        End If
                    End While
                    If i = DG1.ColumnCount - 1 Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                Else
                    If DG1.CurrentRow.Index + 1 <> DG1.RowCount Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                End If
            Case 27
                bDoNotEdit = False
                ACombo1.Visible = False
                DG1.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Double-clicking a name opens the item search; double-clicking a note opens the note editor
    ''' with the shared note list.
    ''' </summary>
    Private Sub DG1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellDoubleClick
        If DG1.CurrentCell.ColumnIndex = 3 Then
            Activation_FrmBL1("", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
        ElseIf DG1.CurrentCell.ColumnIndex = 15 Then
            If Users_Check(36) Then
                Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 8")
            End If
            Activation_Item(1)
            ACombo1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value
        End If
    End Sub

    ''' <summary>
    ''' A click elsewhere in the grid commits any open editor to the cell it was opened on.
    ''' </summary>
    Private Sub DG1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellClick
        If bDoNotEdit Then
            PSetCellValue(LastCol, LastRow)
        End If
    End Sub

    ''' <summary>
    ''' Grid keys: F2 edits, Insert adds a blank row below, and F4 opens the search or note list.
    ''' Enter is suppressed and moves right across visible columns, wrapping to the next row's name
    ''' column, like the editors.
    ''' </summary>
    Private Sub DG1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG1.KeyDown
        On Error Resume Next

        If DG1.RowCount > 0 Then
            If e.KeyCode = Keys.F2 Then
                pEditGrid(Chr(e.KeyCode), DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.Insert Then ' New Row
                DG1.Rows.Insert(DG1.CurrentRow.Index + 1)
                DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
                SumNumbers()
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 3 Then
                Activation_FrmBL1("", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 15 Then
                If Users_Check(36) Then
                    Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 8")
                End If
                Activation_Item(1)
                ACombo1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.Enter Then
                e.SuppressKeyPress = True

                If DG1.CurrentCell.ColumnIndex < DG1.ColumnCount - 1 Then
                    i = DG1.CurrentCell.ColumnIndex
                    While i < DG1.ColumnCount - 1
                        i += 1
                        If DG1.Columns(i).Visible Then
                            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                            Exit While
                        End If
                    End While
                    If i = DG1.ColumnCount - 1 Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                Else
                    If DG1.CurrentRow.Index + 1 <> DG1.RowCount Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                End If
                Application.DoEvents()
            End If
        End If
    End Sub

    Private Sub DG1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG1.KeyPress
        ' Every typed character starts an edit of the current cell through pEditGrid.
        pEditGrid(e.KeyChar, DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex) 'send keyvalue and current column and row to pEditGrid Sub 
    End Sub

    Private Sub DG1_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG1.CellFormatting
        ' Rows alternate light green and white; the styles are set on every formatting event.
        DG1.DefaultCellStyle.BackColor = Color.LightGreen
        DG1.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress, NumInv.KeyPress, Customer.KeyPress, SName.KeyPress, SalesMan.KeyPress, Note.KeyPress, CCode.KeyPress
        ' Apostrophes cannot be typed into these boxes.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

    Private Sub SolH_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SolH.KeyPress, SolOther.KeyPress, MVAT.KeyPress
        ' Allows only Backspace (8), minus (45), dot (46) and digits.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub Label18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label18.Click
        On Error Resume Next

        Dim A As New FrmKey
        A.Text1.MaxLength = 50
        A.Text1.Text = Me.SalesMan.Text
        If A.ShowDialog(Me) = DialogResult.OK Then
            SalesMan.Text = A.Text1.Text
        End If
        BBarCode.Focus()
    End Sub

    Private Sub Label17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label17.Click
        On Error Resume Next

        Dim A As New FrmKey
        A.Text1.MaxLength = 255
        A.Text1.Text = Me.Note.Text
        If A.ShowDialog(Me) = DialogResult.OK Then
            Note.Text = A.Text1.Text
        End If
        BBarCode.Focus()
    End Sub

    Private Sub Label4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label4.Click
        On Error Resume Next
        Dim A As New FrmCalc

        A.Label1.Text = ""
        A.Text1.Text = Val(CCode.Text)
        If A.ShowDialog(Me) = DialogResult.OK Then
            CCode.Text = Val(A.Text1.Text)
        End If
    End Sub

    ''' <summary>
    ''' Sets the document discount with permission 90. In the calculator, a non-empty Label1 means a
    ''' percentage of Total and Label2 "-" means negative, so 10% of 250 gives SolH 25. A fixed
    ''' amount clears Discount, and either path clears the rounding Payment.
    ''' </summary>
    Private Sub Label20_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label20.Click
        On Error Resume Next

        If Not Users_EmpChk(90) Then Exit Sub
        Dim A As New FrmCalc

        If Val(SolH.Text) < 0 Then
            A.Label2.Text = "-"
        Else
            A.Label2.Text = ""
        End If
        A.Label1.Text = ""
        A.Text1.Text = SolH.Text
        If A.ShowDialog(Me) = DialogResult.OK Then
            Discount = 0
            Payment = 0

            If A.Label1.Text = "" Then
                If A.Label2.Text = "" Then
                    SolH.Text = Val(A.Text1.Text)
                Else
                    SolH.Text = -Val(A.Text1.Text)
                End If
            Else
                If A.Label2.Text = "" Then
                    Discount = Val(A.Text1.Text)
                Else
                    Discount = -Val(A.Text1.Text)
                End If

                If Discount <> 0 Then
                    SolH.Text = Math.Round(Val(Total.Text) * Discount / 100, Users_Digits)
                End If
            End If
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Sets the tax by hand with permission 90, either as an amount or as a percentage of Total;
    ''' rounding Payment is cleared.
    ''' </summary>
    Private Sub Label1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label1.Click
        On Error Resume Next

        If Not Users_EmpChk(90) Then Exit Sub
        Dim A As New FrmCalc

        If Val(MVAT.Text) < 0 Then
            A.Label2.Text = "-"
        Else
            A.Label2.Text = ""
        End If
        A.Label1.Text = ""
        A.Text1.Text = MVAT.Text
        If A.ShowDialog(Me) = DialogResult.OK Then
            Payment = 0

            If A.Label1.Text = "" Then
                If A.Label2.Text = "" Then
                    MVAT.Text = Val(A.Text1.Text)
                Else
                    MVAT.Text = -Val(A.Text1.Text)
                End If
            Else
                If A.Label2.Text = "" Then
                    MVAT.Text = Math.Round(Val(Total.Text) * Val(A.Text1.Text) / 100, Users_Digits)
                Else
                    MVAT.Text = -Math.Round(Val(Total.Text) * Val(A.Text1.Text) / 100, Users_Digits)
                End If
            End If
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Sets the other-services amount with permission 90; the calculator's minus sign makes it
    ''' negative.
    ''' </summary>
    Private Sub Label2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label2.Click
        On Error Resume Next

        If Not Users_EmpChk(90) Then Exit Sub
        Dim A As New FrmCalc

        If Val(SolOther.Text) < 0 Then
            A.Label2.Text = "-"
        Else
            A.Label2.Text = ""
        End If
        A.Label1.Text = ""
        A.Text1.Text = SolOther.Text
        If A.ShowDialog(Me) = DialogResult.OK Then
            If A.Label2.Text = "" Then
                SolOther.Text = Val(A.Text1.Text)
            Else
                SolOther.Text = -Val(A.Text1.Text)
            End If
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Picks a VIP from the dialog's selected row: column 0 becomes Pay, column 9 the discount
    ''' percentage and column 2 the label. Any other result clears the VIP and its discount.
    ''' </summary>
    Private Sub Label8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label8.Click
        Dim A As New FrmALA5
        tCode = ""
        tName = ""
        i = A.ShowDialog(Me)
        If i = 1 Or i = 6 Then
            Pay = A.DG.Item(0, A.DG.CurrentRow.Index).Value
            Discount = A.DG.Item(9, A.DG.CurrentRow.Index).Value

            GroupBox3.Text = A.DG.Item(2, A.DG.CurrentRow.Index).Value
        Else
            Pay = 0
            Discount = 0
            SolH.Text = 0
            GroupBox3.Text = " VIP "
        End If
        SumNumbers()
        BBarCode.Focus()
    End Sub


#Region "Bank_Shunt"

    ''' <summary>
    ''' Finds a VIP by code or identity typed into the key dialog; KindR is the discount percentage.
    ''' No match clears VIP, discount and SolH.
    ''' </summary>
    Private Sub GroupBox3_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles GroupBox3.MouseDoubleClick
        On Error Resume Next
        With New FrmKey

            .Text1.MaxLength = 25
            If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

                If .Text1.Text = "" Then Exit Sub
                Read_To_DataSet("SELECT * FROM [ACC_B] Where [Code] = '" & .Text1.Text.Replace("'", "''") & "' Or [Identity] = '" & .Text1.Text.Replace("'", "''") & "'", "ACC_B", DS)
                If DS.Tables("ACC_B").Rows.Count > 0 Then
                    Pay = DS.Tables("ACC_B").Rows(0)("Number").ToString
                    Discount = Val(DS.Tables("ACC_B").Rows(0)("KindR").ToString)
                    GroupBox3.Text = DS.Tables("ACC_B").Rows(0)("Name").ToString
                Else
                    Pay = 0
                    Discount = 0
                    SolH.Text = 0
                    GroupBox3.Text = " VIP "
                End If
                DS.Tables("ACC_B").Clear()
                SumNumbers()
            End If

        End With

    End Sub
#End Region
#Region "x"
    ''' <summary>
    ''' After the group settings dialog closes, the group buttons are rebuilt so any changes show.
    ''' </summary>
    Private Sub GroupBox1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles GroupBox1.MouseDoubleClick
        With New FrmZNA1

            .ShowDialog(Me)

            For j As Integer = 0 To GroupList.Count - 1
                GroupList(j).Dispose()
            Next
            GroupList.Clear()
            Read_Main_Groups()

        End With
    End Sub
#End Region

    ''' <summary>
    ''' Validates and saves the card. The account's number and name are refreshed, and saving is
    ''' refused without an account or a nonzero total. With Net the connection is opened and the
    ''' numbers are checked against other orders. Ok tells the caller whether the save ran.
    ''' </summary>
    Private Sub S_Save(ByVal IsRef As Boolean, ByVal Net As Boolean)
        On Error Resume Next
        Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "'", "ACC_A", DS)
        ' NumCode falls back to 0 when the account code has no ACC_A record.
        If DS.Tables("ACC_A").Rows.Count > 0 Then NumCode = DS.Tables("ACC_A").Rows(0).Item("Number").ToString : SName.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString Else NumCode = 0
        DS.Clear()
        If Net Then Open_Net()
        If SCode = "" Then
            MsgBox("لا تستطيع التخزين والترحيل دون إدخال الحساب", MsgBoxStyle.Exclamation, STitle) : Ok = False : BBarCode.Focus()
        ElseIf Val(Total.Text) = 0 Then
            MsgBox("لا تستطيع التخزين والترحيل دون قيمة للفاتورة", MsgBoxStyle.Exclamation, STitle) : Ok = False : BBarCode.Focus()
        Else
            If Net Then
                ' A posted order without NumInv gets one from the posted series before the
                ' duplicate check.
                If Trim(NumInv.Text) = "" And Send Then Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                If Trim(NumInv.Text) = "" Then Ok = True Else Is_Older()
                ' When NumInv belongs to another order, fresh numbers are drawn from the draft or
                ' posted series, matching Send.
                If Not Ok And Not Send Then
                    Read_NumB_Stock_F("نقاط البيع", NumB, "")
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                ElseIf Not Ok And Send Then
                    Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                End If
            End If

            Ok = True
            SS_Save()
            Garsarex()

            Is_Save(18) = True
            BBarCode.Focus()
            If IsRef Then Ref()
        End If
        ' The connection is closed in every case, so callers that opened it themselves rely on
        ' this close.
        Close_Net()
        BBarCode.Focus()
    End Sub
    ''' <summary>
    ''' Saves, then runs the payment dialog for PayE. Result 1 prints the receipt copies (and the
    ''' slip with permission 35). Result 6 only shows the change message. Result 2 turns the header
    ''' back into an unposted draft and sets Ok False.
    ''' </summary>
    Private Sub Save(ByVal IsRef As Boolean)
        On Error Resume Next
        S_Save(IsRef, True)
        If Ok And Send And PayE = "Cash" Then
            Dim FrmSEA2 As New FrmSEA2
            tColor = SolNet.Text
            ' The pole port is released during the payment dialog and reopened afterwards.
            Close_Pole()
            i = FrmSEA2.ShowDialog(Me)
            If i = 1 Then
                ' Nothing is printed when no printer is installed; CPrint is the number of copies
                ' typed in the dialog.
                If PrinterSettings.InstalledPrinters.Count > 0 Then
                    Dim Print As New PrintDocument
                    tColor = FrmSEA2.SolD.Text
                    tMensure = FrmSEA2.Balance.Text
                    If Users_Check(35) Then
                        Print.PrinterSettings.PrinterName = Users_Text01
                        For J As Double = 1 To Val(FrmSEA2.CPrint.Text)
                            AddHandler Print.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler1)
                            Print.Print()
                            RemoveHandler Print.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler1)
                        Next
                    End If
                    Print.PrinterSettings.PrinterName = Users_Text01
                    For J As Double = 1 To Val(FrmSEA2.CPrint.Text)
                        AddHandler Print.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler2)
                        Print.Print()
                        RemoveHandler Print.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler2)
                    Next
                    ' With permission 25, kitchen tickets follow the receipt.
                    If Users_Check(25) Then Print_Sections()
                End If
                If Val(FrmSEA2.Balance.Text) <> 0 And Users_Check(14) Then MsgBox("المبلغ المطلوب : " & Val(FrmSEA2.SolNet.Text) & vbCr & "المبلغ المقبوض : " & Val(FrmSEA2.SolD.Text) & vbCr & "المبلغ المرتجع : " & Val(FrmSEA2.Balance.Text), MsgBoxStyle.Exclamation, STitle)
            ElseIf i = 6 Then
                If Val(FrmSEA2.Balance.Text) <> 0 And Users_Check(14) Then MsgBox("المبلغ المطلوب : " & Val(FrmSEA2.SolNet.Text) & vbCr & "المبلغ المقبوض : " & Val(FrmSEA2.SolD.Text) & vbCr & "المبلغ المرتجع : " & Val(FrmSEA2.Balance.Text), MsgBoxStyle.Exclamation, STitle)
            ElseIf i = 2 Then
                ' A cancelled payment stores the order as a draft; Ok False keeps the form open.
                Send = False : Ok = False : Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If
            Open_Pole()
        ElseIf Ok And Send And PayE = "Credit" Then
            Dim FrmSEA1 As New FrmSEA1
            tColor = SolNet.Text
            Close_Pole()
            tMensure = 0
            i = FrmSEA1.ShowDialog(Me)
            If i = 1 Then
                If PrinterSettings.InstalledPrinters.Count > 0 Then
                    Dim Print As New PrintDocument
                    If Users_Check(35) Then
                        Print.PrinterSettings.PrinterName = Users_Text01
                        For J As Double = 1 To Val(FrmSEA1.CPrint.Text)
                            AddHandler Print.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler1)
                            Print.Print()
                            RemoveHandler Print.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler1)
                        Next
                    End If
                    Print.PrinterSettings.PrinterName = Users_Text01
                    For J As Double = 1 To Val(FrmSEA1.CPrint.Text)
                        AddHandler Print.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler2)
                        Print.Print()
                        RemoveHandler Print.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler2)
                    Next
                    If Users_Check(25) Then Print_Sections()
                End If
            ElseIf i = 2 Then
                Send = False : Ok = False : Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If
            Open_Pole()

        ElseIf Ok And Send And PayE = "Debit" Then
            Dim FrmSEA3 As New FrmSEA3
            tColor = SolNet.Text
            Close_Pole()
            FrmSEA3.SCode = SCode
            FrmSEA3.SolNet.Text = tColor
            FrmSEA3.Cash.Text = PCash
            FrmSEA3.Credit.Text = PCredit
            FrmSEA3.SName.Text = SName.Text
            FrmSEA3.Customer = Customer.Text
            tMensure = 0
            i = FrmSEA3.ShowDialog(Me)
            If i = 1 Or i = 6 Then
                ' Only cash entered: the sale is resaved as cash. Only card entered: it is resaved
                ' as card. A mix becomes an account sale against the account chosen in the dialog:
                ' cash 50, card 30 and change 5 give tColor 80, SolD 45, SolPay 75 and PCash 45
                ' for the save, and PCash goes back to 50 for printing.
                If Val(FrmSEA3.Cash.Text) <> 0 And Val(FrmSEA3.Credit.Text) = 0 And Val(FrmSEA3.Debit.Text) = 0 Then
                    tColor = Val(FrmSEA3.Cash.Text) : tMensure = Val(FrmSEA3.VChange.Text)
                    SolD = SolNet.Text : SolPay = SolNet.Text : PCash = SolD : PCredit = 0 : PDebit = 0
                    PayE = "Cash"
                    ' These saves run without reopening the connection, and S_Save closes it at
                    ' its end.
                    S_Save(False, False)
                ElseIf Val(FrmSEA3.Cash.Text) = 0 And Val(FrmSEA3.Credit.Text) <> 0 And Val(FrmSEA3.Debit.Text) = 0 Then
                    tColor = Val(FrmSEA3.Credit.Text) : tMensure = Val(FrmSEA3.VChange.Text)
                    SolD = 0 : SolPay = SolNet.Text : PCash = 0 : PCredit = SolPay : PDebit = 0
                    PayE = "Credit"
                    S_Save(False, False)
                Else
                    SCode = FrmSEA3.SCode
                    SName.Text = FrmSEA3.SName.Text
                    PCash = Val(FrmSEA3.Cash.Text) : PCredit = Val(FrmSEA3.Credit.Text) : PDebit = Val(FrmSEA3.Debit.Text)
                    tMensure = Val(FrmSEA3.VChange.Text)
                    tColor = Math.Round(PCash + PCredit, Users_Digits)
                    SolD = Math.Round(PCash - Val(tMensure), Users_Digits) : SolPay = Math.Round(PCash + PCredit - Val(tMensure), Users_Digits) : PCash = Math.Round(PCash - Val(tMensure), Users_Digits)
                    S_Save(False, False)
                    PCash = Val(FrmSEA3.Cash.Text)
                End If
                If i = 1 Then
                    If PrinterSettings.InstalledPrinters.Count > 0 Then
                        Dim Print3 As New PrintDocument
                        If Users_Check(35) Then
                            Print3.PrinterSettings.PrinterName = Users_Text01
                            For J As Double = 1 To Val(FrmSEA3.CPrint.Text)
                                AddHandler Print3.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler1)
                                Print3.Print()
                                RemoveHandler Print3.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler1)
                            Next
                        End If
                        Print3.PrinterSettings.PrinterName = Users_Text01
                        For J As Double = 1 To Val(FrmSEA3.CPrint.Text)
                            AddHandler Print3.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler2)
                            Print3.Print()
                            RemoveHandler Print3.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler2)
                        Next
                        If Users_Check(25) Then Print_Sections()
                    End If
                End If
            ElseIf i = 2 Then
                Send = False : Ok = False : Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If
            Open_Pole()
        End If
        BBarCode.Focus()
    End Sub
    ''' <summary>
    ''' Prints every section ticket and then every source ticket on the printer that ACC_Z maps to
    ''' that name; names with no ACC_Z entry are not printed and their lines keep no mark.
    ''' </summary>
    Private Sub Print_Sections()
        Dim Print As New Drawing.Printing.PrintDocument
        Fill_Sections(Section, Sections, DG1, "")
        For X As Integer = 0 To Sections.Items.Count - 1
            Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(CStr(Sections.Items(X)), "'", "''") & "'", "ACC_Z", DS)
            If DS.Tables("ACC_Z").Rows.Count > 0 Then Section = Sections.Items(X) : Print.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString : AddHandler Print.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler3) : Print.Print() : RemoveHandler Print.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler3)
            DS.Tables("ACC_Z").Clear()
        Next
        Fill_Sources(Source, Sources, DG1, "")
        For X As Integer = 0 To Sources.Items.Count - 1
            Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(CStr(Sources.Items(X)), "'", "''") & "'", "ACC_Z", DS)
            If DS.Tables("ACC_Z").Rows.Count > 0 Then Source = Sources.Items(X) : Print.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString : AddHandler Print.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler5) : Print.Print() : RemoveHandler Print.PrintPage, New Printing.PrintPageEventHandler(AddressOf PrintPageHandler5)
            DS.Tables("ACC_Z").Clear()
        Next
    End Sub
    ''' <summary>
    ''' Shows the VIP name for a loaded order; Pay 0 means none.
    ''' </summary>
    Private Sub Read_Customer_VIP()
        On Error Resume Next
        If Pay = 0 Then Exit Sub
        Read_To_DataSet("SELECT * FROM [ACC_B] Where [Number] = " & Pay, "ACC_B", DS)
        If DS.Tables("ACC_B").Rows.Count > 0 Then GroupBox3.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
        DS.Tables("ACC_B").Clear()
    End Sub

    ''' <summary>
    ''' Enables and shows buttons from permissions and the current state. A posted order locks the
    ''' payment buttons unless CheckL(0) is granted, the draft save turns off once posted, and
    ''' ticket printing turns off when the card is not editable.
    ''' </summary>
    Private Sub Garsarex()
        On Error Resume Next
        If Send And Not Users_CheckL(0) Then CmdCash.Enabled = False : CmdCredit.Enabled = False : CmdAccount.Enabled = False Else CmdCash.Enabled = Users_Check(24) : CmdCredit.Enabled = Users_Check(24) : CmdAccount.Enabled = Users_Check(24)
        CmdNew.Enabled = Users_CheckL(103)
        CmdCancel.Visible = Users_Check(20)
        CmdDraftSave.Enabled = New_Edit(18)
        CmdPrint1.Enabled = Users_Check(34)
        CmdPrint2.Enabled = Users_CheckL(105)
        CmdPrint3.Enabled = Users_CheckL(105)
        CmdTransfer.Enabled = Users_EmpChk(87)
        CmdCombine.Enabled = Users_Check(30)
        CmdCashDrawer.Enabled = Users_Check(9)
        If CmdDraftSave.Enabled Then CmdDraftSave.Enabled = Not Send
        If New_Edit(18) = False Then CmdPrint2.Enabled = False : CmdPrint3.Enabled = False
        SolH.ReadOnly = Not Users_EmpChk(90)
        MVAT.ReadOnly = Not Users_EmpChk(90)
        SolOther.ReadOnly = Not Users_EmpChk(90)
        If CmdAddOrder.Enabled Then CmdAddOrder.Enabled = Users_EmpChk(81)
        CmdInvList.Enabled = Users_EmpChk(82)
        CmdDraftList.Enabled = Users_EmpChk(83)
        If CmdAccount.Enabled Then CmdAccount.Enabled = Users_EmpChk(84)
        CmdRound.Visible = Users_Check(23)
        Audit.Enabled = Users_CheckL(106)
        SP.Visible = ELVIZA22
    End Sub
    ''' <summary>
    ''' Recomputes one line and then the document. When the total (column 13) was edited, unit price
    ''' = total / quantity (45 / 3 = 15). Otherwise total = quantity × price less the line discount
    ''' (3 × 15 = 45, less 10% = 40.5). With permission 19, a positive quantity edit may add free
    ''' items.
    ''' </summary>
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG1
            If .Item(2, Row).Value <> "" Then
                If Col = 13 And Val(.Item(8, Row).Value) <> 0 Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                Else
                    .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    .Item(13, Row).Value = Math.Round(Val(.Item(13, Row).Value) - (Val(.Item(13, Row).Value) * Val(.Item(10, Row).Value) / 100), Users_Digits)
                End If
                If Users_Check(19) = True And Val(.Item(8, Row).Value) > 0 And Col = 8 Then Add_Free_Item(NumRec, DG1, SCode)
                SumNumbers()
                If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
                    Dim POut1 As String = ""
                    ' Pole line one: POut1 starts empty, so PadRight gives MaxChar - 10 spaces,
                    ' then two spaces or a space and the currency, then the price right-aligned in
                    ' 8 characters. With MaxChar 20 and no currency: 10 + 2 + 8 = 20 characters.
                    If Users_ACC_T_Currency = "" Then POut1 &= POut1.PadRight((Users_ACC_T_MaxChar - 10), " ") & "  " Else POut1 &= POut1.PadRight((Users_ACC_T_MaxChar - 10), " ") & " " & Users_ACC_T_Currency
                    POut1 &= Format(Val(.Item(12, Row).Value), "0.00").PadLeft(8)
                    If Users_ACC_T_ScreenType = 0 Then
                        Pole.Write(POut1)
                        ' Pole line two: the first MaxChar - 10 characters of the total label,
                        ' right-aligned, followed by the net amount in the same 8-character field.
                        POut1 = Mid(Users_ACC_T_TotalText, 1, (Users_ACC_T_MaxChar - 10))
                        If Users_ACC_T_Currency = "" Then POut1 = POut1.PadLeft((Users_ACC_T_MaxChar - 10), " ") & "  " Else POut1 = POut1.PadLeft((Users_ACC_T_MaxChar - 10), " ") & " " & Users_ACC_T_Currency
                        POut1 &= Format(Val(SolNet.Text), "0.00").PadLeft(8)
                        Pole.Write(POut1)
                    Else
                        Dim POut3 As String = ""
                        ' For the LCD type, control characters built from the settings are sent,
                        ' followed by the codes in the comma-separated Users_ACC_T_TotalText, each
                        ' as one character.
                        Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
                        Pole.Write(Convert.ToString(ChrW(Users_ACC_T_MaxChar)))
                        Dim Text() As String = Split(Users_ACC_T_TotalText, ",")
                        For J As Integer = 0 To Text.Length - 1
                            If Text(J) <> "" Then POut3 &= ChrW(Val(Text(J)))
                        Next
                        Pole.Write(Convert.ToString(POut3))
                        Pole.Write(Format(Val(POut1), "0.00"))
                    End If
                End If
                If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
                    ' On a second monitor the code, price with currency, grid and net total are
                    ' passed to Second_Screen.Set_Item.
                    Call My.Forms.Second_Screen.Set_Item(.Item(2, Row).Value, Users_ACC_T_Currency & " " & Format(Val(.Item(12, Row).Value), "0.00"), DG1, SolNet.Text)
                End If
            End If
        End With
    End Sub
End Class
