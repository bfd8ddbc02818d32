' Runs a takeaway point-of-sale screen: group and item buttons, barcodes and typed codes add lines
' to the grid DG1, Sum_Qty prices a line and SumNumbers rebuilds totals, VAT and net. S_Save
' validates and numbers the order, then SS_Save rewrites its Stock_F header and Stock_G and
' Stock_D rows for NumRec, which is 0 until saved. The payment buttons call Save, which opens a
' payment dialog and prints receipts and kitchen tickets; ticket printing marks lines P or PP, and
' saving stores those marks. Most queries share the DataSet DS, and the flag dano keeps SumNumbers
' from running while an order loads.
Imports System.Data.Odbc
Imports System.Data.DataTable
Imports System.Data.DataRow
Imports System.Data.DataView
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Math
Imports System.Drawing.Printing
Imports System.Net.Security
Imports System.Net.Mail
Imports System.Security.Cryptography.X509Certificates
Imports System.Management
Imports System.Data.SqlClient
Imports System.Windows.Forms.VisualStyles
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Windows.Forms.DataGridView
Imports System.Globalization.CultureInfo
Imports System.Data.Common
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports vb = Microsoft.VisualBasic
Imports System.IO
Imports System.IO.Ports
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports CnnMySql = MySql.Data.MySqlClient.MySqlConnection
Imports CmdMySql = MySql.Data.MySqlClient.MySqlCommand
Imports DMySql = MySql.Data.MySqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSNE2
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Form release its resources even when disposing the
        ' designer's component container throws.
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

    ''' <summary>
    ''' Scratch DataSet shared by nearly every query in the form: Read_To_DataSet loads results into
    ''' the table named by its second argument, and the caller clears that table or the whole set
    ''' once done, so a method must not clear DS while a caller still reads rows from it.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Number of the VIP record in ACC_B chosen for this order; 0 means none, which makes
    ''' Read_Customer_VIP return at once. It is saved to the Stock_F [Pay] column and reloaded by
    ''' Fill_Card.
    ''' </summary>
    Dim Pay As Integer = 0
    ''' <summary>
    ''' Printed-copy counter of the order, loaded from Stock_F. PrintPageHandler2 and
    ''' PrintPageHandler5 add one per printed page of a saved order and write it back, and the copy
    ''' line of handlers 2 to 5 prints it.
    ''' </summary>
    Dim CPay As Integer = 0
    ''' <summary>
    ''' Last text searched by CmdFind; F11 in FrmSNE2_KeyDown searches for it again from the cell
    ''' after the current one.
    ''' </summary>
    Dim SFind As String = ""
    ''' <summary>
    ''' Account code the sale is booked to; S_Save refuses to save while it is empty and looks up
    ''' NumCode and SName from ACC_A with it.
    ''' </summary>
    Dim SCode As String
    ''' <summary>
    ''' Customer code from the customer picker; it is cleared when a customer name is typed by hand,
    ''' so a typed name stays unlinked.
    ''' </summary>
    Dim CCode As String
    ''' <summary>
    ''' Name of the section whose ticket is being printed; PrintPageHandler3 and PrintPageHandler6
    ''' read it, so it must be set before each Print call.
    ''' </summary>
    Dim Section As String
    ''' <summary>
    ''' Name of the source whose ticket is being printed; PrintPageHandler4 selects the rows whose
    ''' column 4 equals it.
    ''' </summary>
    Dim Source As String
    ''' <summary>
    ''' Used as a string list: Fill_Sections and Fill_Sections_For_Table fill it with section names
    ''' from DG1, the print loops walk it, and the ticket footer lists the other entries after
    ''' "Also".
    ''' </summary>
    Dim Sections As New ListBox
    ''' <summary>
    ''' String list filled by Fill_Sources with source names from DG1 and walked the same way for
    ''' source tickets.
    ''' </summary>
    Dim Sources As New ListBox
    ''' <summary>
    ''' Payment mode, one of "Cash", "Credit" or "Debit"; Save picks the payment dialog from it and
    ''' the receipts print the matching label.
    ''' </summary>
    Dim PayE As String = "Cash"
    ''' <summary>
    ''' Starts from Users_SolM1 or the saved record; passed to Get_UPrice and Add_Items_Balance and
    ''' saved in Stock_F and in each Stock_D row.
    ''' </summary>
    Dim SolM As Double
    ''' <summary>
    ''' Percentage discount of the order, from the customer or VIP record or the discount dialog;
    ''' when nonzero, SumNumbers turns it into the SolH amount.
    ''' </summary>
    Dim Discount As Double
    ''' <summary>
    ''' Rounding adjustment set by the round commands and added into SolNet by SumNumbers; the
    ''' discount and VAT dialogs reset it to 0.
    ''' </summary>
    Dim Payment As Double
    ''' <summary>
    ''' Shared result flag: Is_Older sets it to whether the invoice number is free for this record,
    ''' S_Save clears it when validation fails and sets it before writing, Save clears it when the
    ''' payment dialog returns the order to draft, and the find loops reuse it for a match. Callers
    ''' test it right after those calls.
    ''' </summary>
    Dim Ok As Boolean
    ''' <summary>
    ''' True when the order is posted rather than a draft; it decides the numbering routine, which
    ''' buttons Garsarex enables, and whether tickets say "Order n Copy" or "n Copy".
    ''' </summary>
    Dim Send As Boolean
    ''' <summary>
    ''' Recalculation gate: SumNumbers returns at once while it is False and sets it False during
    ''' its own run, so the TextChanged events it raises on SolH, MVAT and SolOther do not re-enter
    ''' it. Fill_Card keeps it False while loading fields.
    ''' </summary>
    Dim dano As Boolean
    ''' <summary>
    ''' True while the overlay editor Text1 or ACombo1 is open over a cell; a click on the grid then
    ''' commits the pending value through PSetCellValue.
    ''' </summary>
    Dim bDoNotEdit As Boolean = False
    ''' <summary>
    ''' Currency fields of the order (the Money and RMoney columns), defaulting to Users_Money1 and
    ''' Users_RmzMoney1 and replaced by the saved record's values.
    ''' </summary>
    Dim SMoney As String = Users_Money1
    Dim RMoney As String = Users_RmzMoney1
    ''' <summary>
    ''' Stock_F [Number] of the open order; 0 means the order has not been saved, and SS_Save then
    ''' creates the header record and stores its number here.
    ''' </summary>
    Dim NumRec As Integer
    ''' <summary>
    ''' ACC_A record number of the account in SCode; S_Save sets it to 0 when the code is not found.
    ''' </summary>
    Dim NumCode As Integer
    Dim NCustomer As Integer
    ''' <summary>
    ''' Cell under the overlay editor, captured by Activation_Item so the value is committed to that
    ''' cell even after the grid's current cell has moved.
    ''' </summary>
    Dim LastCol As Integer
    Dim LastRow As Integer
    ''' <summary>
    ''' Form-wide counters: besides loops, i holds dialog results and the print handlers use it as
    ''' the running Y position, and j holds the matched row in Add_To_DG1, so a method that prints
    ''' or calls a dialog changes the value the others see.
    ''' </summary>
    Dim i As Integer
    Dim j As Integer
    ''' <summary>
    ''' Order sequence number from Read_NumB_Stock_F or the saved record; shown in the title bar and
    ''' written to Stock_F.
    ''' </summary>
    Dim NumB As Integer
    ''' <summary>
    ''' Payment split kept between the buttons, Save and the receipt: SolD is the cash part and
    ''' SolPay the cash plus card part; Fill_Card derives PCash = SolD, PCredit = SolPay - SolD and
    ''' PDebit = SolNet - SolPay. Example: net 100, SolD 60, SolPay 80 gives 60 cash, 20 card and 20
    ''' on account.
    ''' </summary>
    Dim SolD As Double
    Dim SolPay As Double
    Dim PCash As Double
    Dim PCredit As Double
    Dim PDebit As Double
    ''' <summary>
    ''' Runtime buttons for groups in Panel2 and items in Panel1; each rebuild disposes and clears
    ''' them first, so the lists hold only the buttons on screen.
    ''' </summary>
    Dim GroupList As New List(Of Button)
    Dim ItemsList As New List(Of Button)
    ''' <summary>
    ''' Serial port of the pole display; Open_Pole configures and opens it, and Close_Pole shuts it
    ''' before each modal payment dialog and when the form closes.
    ''' </summary>
    Dim Pole As New IO.Ports.SerialPort

    ''' <summary>
    ''' Opens the pole display and shows the welcome text, and shows the welcome text with the
    ''' current grid on the second screen when more than one monitor is attached. Errors such as a
    ''' missing port are skipped by On Error Resume Next, so the sale goes on without a display.
    ''' </summary>
    Private Sub Open_Pole()
        On Error Resume Next
        ' Needs the pole option set to 1 and a port name; the baud rate is read from text with Val
        ' and the frame is fixed at 8 data bits, no parity and one stop bit.
        If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
            Dim Word As String = ""
            Pole.PortName = Users_ACC_T_ComPort
            Pole.BaudRate = Val(Users_ACC_T_BaudRate)
            Pole.Parity = IO.Ports.Parity.None
            Pole.DataBits = 8
            Pole.StopBits = IO.Ports.StopBits.One
            ' Save calls this again after each payment dialog, so the port is opened only when it
            ' is not already open.
            If Pole.IsOpen = False Then Pole.Open()
            ' Screen type 0 takes plain text: the welcome text is centred on the first line and
            ' the second line is blanked. Example: 20 characters wide and "WELCOME" (7) gives
            ' Int(13 / 2) = 6, PadLeft(14) adds 7 spaces, and the loop appends 6 more to fill 20.
            If Users_ACC_T_ScreenType = 0 Then
                Word = Users_ACC_T_WelcomeText.PadLeft(Users_ACC_T_MaxChar - Int((Users_ACC_T_MaxChar - Users_ACC_T_WelcomeText.Length) / 2), " ")
                For II As Integer = 1 To Users_ACC_T_MaxChar - Len(Word)
                    Word &= " "
                Next
                Pole.Write(Word)
                Pole.Write("".PadLeft(Users_ACC_T_MaxChar, " "))
            Else
                ' Other screen types take the welcome setting as a character code and receive only
                ' that one character.
                Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
            End If
        End If
        ' The second screen depends only on the pole option and a second monitor, not on the port.
        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
            Second_Screen.Set_Size(1)
            Second_Screen.Set_Item(Users_ACC_T_WelcomeText, Users_Title1, DG1, SolNet.Text)
        End If
    End Sub

    ''' <summary>
    ''' Closes and disposes the pole port; errors are ignored, so it can be called when the port was
    ''' never opened.
    ''' </summary>
    Private Sub Close_Pole()
        On Error Resume Next
        Pole.Close() : Pole.Dispose()
    End Sub

    ''' <summary>
    ''' Rebuilds Panel2 with one button per main group, resizes the upper group box to fit the rows
    ''' and gives the height it gains or loses to the product area below.
    ''' </summary>
    Private Sub Read_Main_Groups()
        On Error Resume Next
        ' Groups are the distinct non-empty UserName values of Stock_W; Max([Note]) picks one note
        ' per group, which below names either a picture file or a colour.
        Call Read_To_DataSet("Select [UserName], Max([Note]) AS [FNote] From [Stock_W] Where [UserName] <> '' Group By [UserName] Order By [UserName]", "Stock_W", DS)

        ' Both group and item buttons are disposed, so returning to the main groups also empties
        ' the product panel.
        For N As Integer = 0 To GroupList.Count - 1
            GroupList(N).Dispose()
        Next

        For N As Integer = 0 To ItemsList.Count - 1
            ItemsList(N).Dispose()
        Next

        ItemsList.Clear()
        GroupList.Clear()

        ' X is the top of the current row and Y the column index; each button sits at (7 + Y * II,
        ' X).
        Dim HH, X, Y, II, MM, FF As Integer, BtnList As Windows.Forms.Button

        X = 2

        Y = 0


        ' FF is the number of columns, the usable width integer-divided by Users_ACC_T_NumDoc17,
        ' and II the button width that fills it. Example: width 827 and setting 100 give 800 \ 100
        ' = 8 columns of 100 pixels.
        FF = CInt((Panel2.Width - 27) \ CLng(Users_ACC_T_NumDoc17))

        II = CInt((Panel2.Width - 27) / FF) 'تنسق الاعمدة عدد الاعمدة المطلوبة

        ' MM is the number of rows, rounded up: 10 groups in 8 columns need 2 rows.
        If DS.Tables("Stock_W").Rows.Count Mod FF = 0 Then
            MM = DS.Tables("Stock_W").Rows.Count \ FF
        Else
            MM = DS.Tables("Stock_W").Rows.Count \ FF + 1
        End If

        ' More groups than one row holds: the panel grows to MM rows of Users_ACC_T_Note17 pixels,
        ' and GroupBox4 and Panel1 shrink by the amount GroupBox1 grew, so the stack keeps its
        ' total height.
        If DS.Tables("Stock_W").Rows.Count > FF Then
            Dim Heights As Integer = GroupBox1.Height
            HH = Users_ACC_T_Note17
            Panel2.Height = Users_ACC_T_Note17 * MM + 8
            GroupBox1.Height = Users_ACC_T_Note17 * MM + 25
            GroupBox4.Top = GroupBox1.Height + 6
            GroupBox4.Height = GroupBox4.Height - GroupBox1.Height + Heights
            Panel1.Height = Panel1.Height - GroupBox1.Height + Heights
        Else

            ' One row or fewer: a fixed 115-pixel row in a 140-pixel box, and the area below gets
            ' back the difference from the previous box height.
            Dim Heights As Integer = GroupBox1.Height
            HH = 115
            Panel2.Height = 115 + 8
            GroupBox1.Height = 115 + 25
            GroupBox4.Height = GroupBox4.Height + Heights - 140
            Panel1.Height = Panel1.Height + Heights - 140
            GroupBox4.Top = GroupBox1.Height + 6
            Me.Refresh()
        End If


        ' Compares the grid's total height plus the top offset with the panel height just set;
        ' when the rows fit, the columns are recomputed from a 14-pixel margin instead of 27, so
        ' 827 pixels give 8 columns of 102.
        If MM * HH + X < Panel2.Height Then
            FF = (Panel2.Width - 14) \ CLng(Users_ACC_T_NumDoc17)

            II = CInt((Panel2.Width - 14) / FF) 'تنسق الاعمدة عدد الاعمدة المطلوبة

        End If

        For N As Integer = 0 To DS.Tables("Stock_W").Rows.Count - 1

            BtnList = New Windows.Forms.Button

            BtnList.Width = II
            BtnList.Height = HH
            ' ButtonHandler dispatches on this Name, so btn_Main_Group, btn_Return, btn_Group and
            ' btn_Item must stay as written.
            BtnList.Name = "btn_Main_Group"
            BtnList.Location = New Point(7 + Y * II, X)
            BtnList.Text = DS.Tables("Stock_W").Rows(N).Item("UserName").ToString
            Panel2.Controls.Add(BtnList)
            GroupList.Add(BtnList)

            AddHandler BtnList.Click, AddressOf ButtonHandler

            GroupList(N).ForeColor = Color.Black

            ' A note naming an existing file in the Users_Text04 folder becomes a zoomed
            ' background picture with the caption at the bottom.
            If IO.File.Exists(Users_Text04 & DS.Tables("Stock_W").Rows(N).Item("FNote").ToString) And DS.Tables("Stock_W").Rows(N).Item("FNote").ToString <> "" Then
                GroupList(N).BackColor = Color.White
                GroupList(N).TextAlign = Drawing.ContentAlignment.BottomCenter
                GroupList(N).BackgroundImageLayout = ImageLayout.Zoom
                GroupList(N).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_W").Rows(N).Item("FNote").ToString)
            Else
                ' Otherwise a 13-character note with ';' at positions 3 and 8 is read as a colour:
                ' characters 0-2, 5-7 and 10-12 are red, green and blue, so "255; 128; 000" gives
                ' RGB 255, 128, 0. Notes of other lengths leave the button white.
                If DS.Tables("Stock_W").Rows(N).Item("FNote").ToString.Length = 13 Then
                    If DS.Tables("Stock_W").Rows(N).Item("FNote").ToString.Substring(3, 1) = ";" And DS.Tables("Stock_W").Rows(N).Item("FNote").ToString.Substring(8, 1) = ";" Then
                        GroupList(N).BackColor = Color.FromArgb(DS.Tables("Stock_W").Rows(N).Item("FNote").ToString.Substring(0, 3), DS.Tables("Stock_W").Rows(N).Item("FNote").ToString.Substring(5, 3), DS.Tables("Stock_W").Rows(N).Item("FNote").ToString.Substring(10, 3))
                    End If
                    GroupList(N).Font = New Font("Tahoma", CInt(Users_ACC_T_Num17), FontStyle.Bold)
                    GroupList(N).TextAlign = Drawing.ContentAlignment.MiddleCenter
                Else
                    GroupList(N).BackColor = Color.White
                    GroupList(N).Font = New Font("Tahoma", CInt(Users_ACC_T_Num17), FontStyle.Bold)
                    GroupList(N).TextAlign = Drawing.ContentAlignment.MiddleCenter
                End If
            End If



            ' After every FF buttons the column resets and X moves down one row: with FF = 8 the
            ' ninth button (N = 8) starts row two.
            If (N + 1) Mod FF = 0 Then
                Y = 0
                X += HH
            Else
                Y += 1
            End If
            GroupList(N).Cursor = Cursors.Hand
            ' The Tag keeps the button's own colour so ButtonHandler can restore it after
            ' highlighting another button.
            GroupList(N).Tag = GroupList(N).BackColor
            ToolTip1.SetToolTip(GroupList(N), BtnList.Text)
        Next

        DS.Clear()
    End Sub


    ''' <summary>
    ''' Shows the subgroups of one main group, or skips that level when the group has a single
    ''' subgroup and lists its items directly. The subgroup view puts a "Return To Back" button in
    ''' slot 0, so every count below is the row count plus one.
    ''' </summary>
    Private Sub Read_Groups(ByVal MainGroup As String)
        On Error Resume Next
        Call Read_To_DataSet("Select * from [Stock_W] Where [UserName] = '" & Replace(MainGroup, "'", "''") & "' Order By [Code]", "Stock_W", DS)
        ' With exactly one Stock_W row the group buttons stay as they are and only Panel1 is
        ' refilled.
        If DS.Tables("Stock_W").Rows.Count = 1 Then
            Call Read_Items(DS.Tables("Stock_W").Rows.Item(0).Item("Name").ToString)
        Else

            For N As Integer = 0 To GroupList.Count - 1
                GroupList(N).Dispose()
            Next

            For N As Integer = 0 To ItemsList.Count - 1
                ItemsList(N).Dispose()
            Next

            ItemsList.Clear()
            GroupList.Clear()

            Dim HH, X, Y, II, MM, FF As Integer, BtnList As Windows.Forms.Button

            X = 2

            Y = 0

            FF = CInt((Panel2.Width - 27) \ CLng(Users_ACC_T_NumDoc17))

            II = CInt((Panel2.Width - 27) / FF) 'تنسق الاعمدة عدد الاعمدة المطلوبة

            ' Rows are counted with the Return button included: 7 subgroups plus Return fill
            ' exactly one row of 8.
            If (DS.Tables("Stock_W").Rows.Count + 1) Mod FF = 0 Then
                MM = (DS.Tables("Stock_W").Rows.Count + 1) \ FF
            Else
                MM = (DS.Tables("Stock_W").Rows.Count + 1) \ FF + 1
            End If


            If DS.Tables("Stock_W").Rows.Count + 1 > FF Then
                Dim Heights As Integer = GroupBox1.Height
                HH = Users_ACC_T_Note17
                Panel2.Height = Users_ACC_T_Note17 * MM + 8
                GroupBox1.Height = Users_ACC_T_Note17 * MM + 25
                GroupBox4.Top = GroupBox1.Height + 6
                GroupBox4.Height = GroupBox4.Height - GroupBox1.Height + Heights
                Panel1.Height = Panel1.Height - GroupBox1.Height + Heights
            Else

                Dim Heights As Integer = GroupBox1.Height
                HH = 115
                Panel2.Height = 115 + 8
                GroupBox1.Height = 115 + 25
                GroupBox4.Height = GroupBox4.Height + Heights - 140
                Panel1.Height = Panel1.Height + Heights - 140
                GroupBox4.Top = GroupBox1.Height + 6
                Me.Refresh()
            End If




            If MM * HH + X < Panel2.Height Then
                FF = CInt((Panel2.Width - 14) \ CLng(Users_ACC_T_NumDoc17))

                II = CInt((Panel2.Width - 14) / FF) 'تنسق الاعمدة عدد الاعمدة المطلوبة

            End If

            ' N runs to Rows.Count inclusive: N = 0 is the Return button and N >= 1 shows Stock_W
            ' row N - 1.
            For N As Integer = 0 To DS.Tables("Stock_W").Rows.Count

                BtnList = New Windows.Forms.Button
                If N = 0 Then
                    BtnList.Width = II
                    BtnList.Height = HH
                    BtnList.Name = "btn_Return"
                    BtnList.Location = New Point(7 + Y * II, X)
                    BtnList.Text = "Return To Back"
                    Panel2.Controls.Add(BtnList)
                    GroupList.Add(BtnList)

                    AddHandler BtnList.Click, AddressOf ButtonHandler

                    GroupList(N).ForeColor = Color.Black
                    GroupList(N).BackColor = Color.White
                    GroupList(N).TextAlign = Drawing.ContentAlignment.BottomCenter
                    GroupList(N).BackgroundImageLayout = ImageLayout.Zoom
                    ' The Return button borrows the picture of the CmdReturn control.
                    GroupList(N).BackgroundImage = CmdReturn.BackgroundImage
                    If (N + 1) Mod FF = 0 Then
                        Y = 0
                        X += HH
                    Else
                        Y += 1
                    End If
                    GroupList(N).Cursor = Cursors.Hand
                    GroupList(N).Tag = GroupList(N).BackColor
                    ToolTip1.SetToolTip(GroupList(N), BtnList.Text)
                Else
                    BtnList.Width = II
                    BtnList.Height = HH
                    BtnList.Name = "btn_Group"
                    BtnList.Location = New Point(7 + Y * II, X)
                    BtnList.Text = DS.Tables("Stock_W").Rows(N - 1).Item("Name").ToString
                    Panel2.Controls.Add(BtnList)
                    GroupList.Add(BtnList)

                    AddHandler BtnList.Click, AddressOf ButtonHandler

                    GroupList(N).ForeColor = Color.Black
                    ' Subgroups use their own Note column for a picture file or colour, in the
                    ' same formats as the main groups.
                    If IO.File.Exists(Users_Text04 & DS.Tables("Stock_W").Rows(N - 1).Item("Note").ToString) And DS.Tables("Stock_W").Rows(N - 1).Item("Note").ToString <> "" Then
                        GroupList(N).BackColor = Color.White
                        GroupList(N).TextAlign = Drawing.ContentAlignment.BottomCenter
                        GroupList(N).BackgroundImageLayout = ImageLayout.Zoom
                        GroupList(N).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_W").Rows(N - 1).Item("Note").ToString)
                    Else
                        If DS.Tables("Stock_W").Rows(N - 1).Item("Note").ToString.Length = 13 Then
                            If DS.Tables("Stock_W").Rows(N - 1).Item("Note").ToString.Substring(3, 1) = ";" And DS.Tables("Stock_W").Rows(N - 1).Item("Note").ToString.Substring(8, 1) = ";" Then
                                GroupList(N).BackColor = Color.FromArgb(DS.Tables("Stock_W").Rows(N - 1).Item("Note").ToString.Substring(0, 3), DS.Tables("Stock_W").Rows(N - 1).Item("Note").ToString.Substring(5, 3), DS.Tables("Stock_W").Rows(N - 1).Item("Note").ToString.Substring(10, 3))
                            End If
                            GroupList(N).Font = New Font("Tahoma", CInt(Users_ACC_T_Num17), FontStyle.Bold)
                            GroupList(N).TextAlign = Drawing.ContentAlignment.MiddleCenter
                        Else
                            GroupList(N).BackColor = Color.White
                            GroupList(N).Font = New Font("Tahoma", CInt(Users_ACC_T_Num17), FontStyle.Bold)
                            GroupList(N).TextAlign = Drawing.ContentAlignment.MiddleCenter
                        End If
                    End If


                    If (N + 1) Mod FF = 0 Then
                        Y = 0
                        X += HH
                    Else
                        Y += 1
                    End If
                    GroupList(N).Cursor = Cursors.Hand
                    GroupList(N).Tag = GroupList(N).BackColor
                    ToolTip1.SetToolTip(GroupList(N), BtnList.Text)
                End If

            Next

            DS.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Fills Panel1 with one button per item of subgroup SGroup, only items whose Style is empty,
    ''' ordered by Maker then Code. Only item buttons are disposed, so the group buttons stay
    ''' visible. Layout uses Users_ACC_T_Note18 for height and Users_ACC_T_NumDoc18 for the column
    ''' width, as the group panels do.
    ''' </summary>
    Private Sub Read_Items(ByVal SGroup As String)
        On Error Resume Next

        Dim HH, X, Y, II, MM, FF As Integer, BtnList As Windows.Forms.Button

        For N As Integer = 0 To ItemsList.Count - 1
            ItemsList(N).Dispose()
        Next

        ItemsList.Clear()

        X = 2
        Y = 0

        HH = Users_ACC_T_Note18

        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [SGroup] = '" & Replace(SGroup, "'", "''") & "' And Style = '' Order By [Maker], [Code]", "Stock_A", DS)

        FF = CInt((Panel1.Width - 27) \ CLng(Users_ACC_T_NumDoc18))

        II = CInt((Panel1.Width - 27) / FF) 'تنسق الاعمدة عدد الاعمدة المطلوبة

        If DS.Tables("Stock_A").Rows.Count Mod FF = 0 Then
            MM = DS.Tables("Stock_A").Rows.Count \ FF
        Else
            MM = DS.Tables("Stock_A").Rows.Count \ FF + 1
        End If

        If MM * HH + X < Panel1.Height Then
            FF = CInt((Panel1.Width - 14) \ CLng(Users_ACC_T_NumDoc18))

            II = CInt((Panel1.Width - 14) / FF) 'تنسق الاعمدة عدد الاعمدة المطلوبة
        End If

        For N As Integer = 0 To DS.Tables("Stock_A").Rows.Count - 1

            BtnList = New Windows.Forms.Button

            BtnList.Width = II
            BtnList.Height = HH
            BtnList.Name = "btn_Item"
            BtnList.Location = New Point(7 + Y * II, X)
            BtnList.Text = DS.Tables("Stock_A").Rows(N).Item("NameA").ToString
            ' The Stock_A Number is carried in TabIndex; ButtonHandler re-reads the item by it
            ' when the button is clicked.
            BtnList.TabIndex = DS.Tables("Stock_A").Rows(N).Item("Number").ToString
            Panel1.Controls.Add(BtnList)
            ItemsList.Add(BtnList)

            AddHandler BtnList.Click, AddressOf ButtonHandler

            ItemsList(N).ForeColor = Color.Black
            ItemsList(N).BackColor = Color.White


            ItemsList(N).Cursor = Cursors.Hand
            If IO.File.Exists(Users_Text04 & DS.Tables("Stock_A").Rows(N).Item("FileName").ToString) And DS.Tables("Stock_A").Rows(N).Item("FileName").ToString <> "" Then

                ItemsList(N).TextAlign = Drawing.ContentAlignment.BottomCenter
                ItemsList(N).BackgroundImageLayout = ImageLayout.Zoom
                ItemsList(N).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_A").Rows(N).Item("FileName").ToString)
            Else
                ItemsList(N).TextAlign = Drawing.ContentAlignment.MiddleCenter
                ItemsList(N).Font = New Font("Tahoma", CInt(Users_ACC_T_Num18), FontStyle.Bold)
            End If
            ' A colour in Origin, in the same 13-character form as the group notes, is applied
            ' after the picture choice, so it tints pictured buttons too.
            If DS.Tables("Stock_A").Rows(N).Item("Origin").ToString.Length = 13 Then
                If DS.Tables("Stock_A").Rows(N).Item("Origin").ToString.Substring(3, 1) = ";" And DS.Tables("Stock_A").Rows(N).Item("Origin").ToString.Substring(8, 1) = ";" Then ItemsList(N).BackColor = Color.FromArgb(DS.Tables("Stock_A").Rows(N).Item("Origin").ToString.Substring(0, 3), DS.Tables("Stock_A").Rows(N).Item("Origin").ToString.Substring(5, 3), DS.Tables("Stock_A").Rows(N).Item("Origin").ToString.Substring(10, 3))
            End If

            If (N + 1) Mod FF = 0 Then
                Y = 0
                X += HH
            Else
                Y += 1
            End If
            ' Tag keeps the final colour so ButtonHandler can clear the yellow highlight later.
            ItemsList(N).Tag = ItemsList(N).BackColor
            ' The tooltip shows NameA and NameE on two lines, separated by a carriage return.
            ToolTip1.SetToolTip(ItemsList(N), DS.Tables("Stock_A").Rows(N).Item("NameA").ToString & Chr(13) & DS.Tables("Stock_A").Rows(N).Item("NameE").ToString)
        Next

        DS.Clear()

    End Sub

    ''' <summary>
    ''' Moves the form to the top-left corner, sizes it to the primary monitor, shifts or stretches
    ''' each control by the width and height gained over the designed size, then builds the group
    ''' buttons. Example: designed 1024 x 768 on a 1366 x 768 monitor with Users_EmpChk(96) off
    ''' leaves height 728, so Wid = 342 and HH = -40: right-hand controls move 342 pixels right and
    ''' bottom controls 40 up.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Me.Top = 0
        Me.Left = 0
        Dim Wid, HH As Integer
        Wid = Me.Width
        HH = Me.Height


        TopMost = Users_EmpChk(96)  '' عم يعمل مشكلة لما يكون في شاشة للكتالوج

        Me.Size = SystemInformation.PrimaryMonitorSize
        ' When the form is not kept on top, 40 pixels of screen height are left free.
        If Users_EmpChk(96) = False Then Me.Height = Me.Height - 40

        ' From here HH and Wid hold the change in size, not the size.
        HH = Me.Height - HH
        Wid = Me.Width - Wid

        SP.Left += Wid
        SolNet.Left += Wid

        Label14.Left += Wid
        GroupBox1.Width += Wid
        GroupBox2.Left += Wid
        GroupBox3.Left += Wid

        GroupBox4.Width += Wid
        GroupBox4.Height += HH

        GroupBox5.Width += Wid
        GroupBox5.Top += HH


        GroupBox7.Left += Wid
        GroupBox8.Width += Wid
        GroupBox8.Top += HH

        Panel1.Width += Wid
        Panel2.Width += Wid
        Panel1.Height += HH
        DG1.Left += Wid
        DG1.Height += HH

        CmdRef.Top += HH
        CmdFind.Top += HH
        CmdDel.Top += HH
        CmdRight.Top += HH
        CmdLeft.Top += HH
        CmdUp.Top += HH
        CmdDown.Top += HH
        Total.Top += HH
        SumNum.Top += HH
        SumLines.Top += HH

        SumNum.Left += Wid
        SumLines.Left += Wid

        CmdRef.Left += Wid
        CmdFind.Left += Wid
        CmdDel.Left += Wid
        CmdRight.Left += Wid
        CmdLeft.Left += Wid
        CmdUp.Left += Wid
        CmdDown.Left += Wid
        Total.Left += Wid


        Note.Width += Wid


        CmdPrint4.Left += Wid
        CmdAddOrder.Left += Wid
        CmdDraftList.Left += Wid
        CmdInvList.Left += Wid
        CmdNew.Left += Wid
        CmdCancel.Left += Wid

        ' Runs after the resizing because the column count and button width come from the new
        ' Panel2 width.
        Call Read_Main_Groups()
    End Sub

    ''' <summary>
    ''' Fixes the widths of several columns and lets the name column 3 take the remaining width.
    ''' </summary>
    Private Sub DG_Size()
        On Error Resume Next
        With DG1
            .Columns(5).Width = 20
            .Columns(8).Width = 60
            .Columns(12).Width = 80
            .Columns(13).Width = 80
            .Columns(15).Width = 160
            .Columns(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End With
    End Sub

    ''' <summary>
    ''' Reloads DG1 from the saved Stock_G lines of NumRec. Grid columns: 0 Stock, 1 SGroup, 2 Code,
    ''' 3 Name, 4 BarCode or Source, 5 Serial (holds the P and PP print marks), 6 Mensure (matched
    ''' with Section), 7 Color (ticket grouping), 8 Qty, 9 Type, 10 discount percent, 11 VAT
    ''' percent, 12 unit price, 13 total, 14 line VAT, 15 Note, 16 print-order scratch, 17 Gather,
    ''' 18 NameE, 19 GNum.
    ''' </summary>
    Private Sub Ref()
        On Error Resume Next
        Dim N As Integer, II As Integer, SN As Integer = -1
        With DG1
            ' Removes row 0 once per existing row, emptying the grid.
            For N = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next
            Call DG_Size()
            ' Only rows with an empty TypeE are loaded; the 'X' component rows that SS_Save writes
            ' for gathered items stay in the table but never reach the grid.
            Call Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [Num]", "Stock_G", DS)
            For II = 1 To DS.Tables("Stock_G").Rows.Count
                .RowCount += 1
                SN += 1
                .Rows(SN).HeaderCell.Value = (SN + 1).ToString
                .Item(0, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("Stock").ToString
                .Item(1, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("SGroup").ToString
                .Item(2, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("Code").ToString
                .Item(3, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("Name").ToString
                .Item(4, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("BarCode").ToString
                .Item(5, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("Serial").ToString
                .Item(6, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("Mensure").ToString
                .Item(7, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("Color").ToString
                .Item(8, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("Qty").ToString
                .Item(9, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("Type").ToString
                .Item(10, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("Discount").ToString
                .Item(11, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("VAT").ToString
                .Item(12, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("UPrice").ToString
                .Item(13, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("Total").ToString
                .Item(14, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("TVAT").ToString
                .Item(15, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("Note").ToString
                .Item(17, SN).Value = CBool(DS.Tables("Stock_G").Rows(SN).Item("Gather").ToString)
                Call Read_NameE(.Item(2, SN).Value, .Item(18, SN).Value, .Item(19, SN).Value)
                ' Any negative quantity checks CheckBox1, which makes Add_To_DG1 add new lines at
                ' -1 and decrement matching lines.
                If Val(.Item(8, SN).Value) < 0 Then CheckBox1.Checked = True
            Next
            ' Fifty blank rows are appended for entry; saving skips rows without a code.
            .RowCount += 50
            DS.Tables("Stock_G").Clear()
        End With
    End Sub

    '************************************************************************************************************
    Private Sub Check_Wafa(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        ' Commits a typed value to cell (Col, Row). In column 3 of a row with no code yet the text
        ' is a search: exactly one Stock_A match (name contains it or code equals it) fills the
        ' whole line as an item click would, while none or several open the picker with the text.
        ' Other cells just take the text.
        On Error Resume Next
        With DG1
            ' The search runs only while the row has no code, so retyping the name of an existing
            ' line stores the text as is.
            If Col = 3 And TextValue <> "" And .Item(2, Row).Value = "" Then
                Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & Replace(TextValue, "'", "''") & "%' Or [NameE] like '%" & Replace(TextValue, "'", "''") & "%' Or [Code] = '" & Replace(TextValue, "'", "''") & "') And Style = ''", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                    ' DefType is converted from text to Boolean and picks Type1 or Type2 as the
                    ' line's type.
                    If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                        .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                    Else
                        .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                    End If
                    .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                    .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                    ' A quantity already typed is kept; otherwise the line starts at 1.
                    If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                    .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                    .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                    ' The price comes from Get_UPrice for the code, account, type, sale type, SolM
                    ' and currency.
                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, TSale.Text, SolM, SMoney, True)
                    .Item(17, Row).Value = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)
                    .Item(18, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("GNum").ToString
                    Sum_Qty(Col, Row)
                Else
                    ' DS is cleared before the picker opens, so the picker's reads start from
                    ' empty tables.
                    DS.Clear()
                    Activation_FrmBL1("", TextValue, .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            Else
                .Item(Col, Row).Value = TextValue
            End If
        End With
    End Sub
    '************************************************************************************************************
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        ' Commits the open overlay editor to (Col, Row): quantity, price and total columns 8, 12
        ' and 13 take the numeric value and are repriced by Sum_Qty; other Text1 values and every
        ' ACombo1 value go through Check_Wafa. Either way the editor hides and bDoNotEdit clears.
        On Error Resume Next
        With DG1
            If Text1.Visible Then
                If Col = 8 Or Col = 12 Or Col = 13 Then
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Sum_Qty(Col, Row)
                Else
                    Check_Wafa(Text1.Text, Col, Row)
                End If
                Text1.Visible = False
            Else
                If ACombo1.Visible Then
                    Check_Wafa(ACombo1.Text, Col, Row)
                    ACombo1.Visible = False
                End If
            End If
            bDoNotEdit = False
        End With
    End Sub
    '************************************************************************************************************
    Private Sub Activation_Item(ByVal A As Byte)
        ' Lays an editor over the current cell: A = 1 uses ACombo1 for the note, A = 2 uses Text1
        ' limited to 20 characters for the code, 50 for name and note, 30 for column 4 and 12
        ' otherwise. Adding the grid's own Left and Top to the cell rectangle converts it into the
        ' editor's coordinates.
        On Error Resume Next
        ' Set first so a grid click while the editor is open commits it.
        bDoNotEdit = True
        LastRow = DG1.CurrentCell.RowIndex
        LastCol = DG1.CurrentCell.ColumnIndex
        If A = 1 Then
            With DG1.CurrentCell
                Dim RSource As Rectangle = DG1.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                If LastCol = 15 Then
                    ACombo1.MaxLength = 50
                End If
                ACombo1.Size = DG1.CurrentCell.Size
                ACombo1.Left = RSource.Left + DG1.Left
                ACombo1.Top = RSource.Top + DG1.Top
                ACombo1.BackColor = DG1.CurrentCell.Style.BackColor
                ACombo1.ForeColor = DG1.CurrentCell.Style.ForeColor
                ACombo1.Visible = True
                ACombo1.Focus()
            End With
        ElseIf A = 2 Then

            With DG1.CurrentCell
                Dim RSource As Rectangle = DG1.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)

                If LastCol = 2 Then
                    Text1.MaxLength = 20
                ElseIf LastCol = 3 Or LastCol = 15 Then
                    Text1.MaxLength = 50
                ElseIf LastCol = 4 Then
                    Text1.MaxLength = 30
                Else
                    Text1.MaxLength = 12
                End If
                Text1.Size = DG1.CurrentCell.Size
                Text1.Left = RSource.Left + DG1.Left
                Text1.Top = RSource.Top + DG1.Top
                Text1.BackColor = DG1.CurrentCell.Style.BackColor
                Text1.ForeColor = DG1.CurrentCell.Style.ForeColor
                Text1.Visible = True
                Text1.Focus()
            End With
        End If
    End Sub
    '************************************************************************************************************
    Private Sub Activation_FrmBL1(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        ' Opens the item picker FrmBLE1 when Users_CheckL(11) allows, passing the search through
        ' the globals tCode, tName and tGroup, and writes the chosen items into DG1 from the
        ' current row down. The Row argument is replaced by the current row.
        On Error Resume Next
        ' Rows marked P or PP in column 5 never open the picker unless ELVIZA22 is set.
        If ELVIZA22 = False Then
            If DG1.Item(5, DG1.CurrentRow.Index).Value = "P" Then Exit Sub
            If DG1.Item(5, DG1.CurrentRow.Index).Value = "PP" Then Exit Sub
        End If
        If Users_CheckL(11) = True Then
            Dim FrmBL1 As New FrmBLE1
            tCode = ttCode
            tName = ttName
            tGroup = ttGroup
            i = FrmBL1.ShowDialog(Me)
            With DG1
                ' Result 6 takes every Stock_A row whose SSelect is 'X', in code order.
                If i = 6 Then
                    Row = .CurrentRow.Index
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X' Order By [Code]", "Stock_A", DS)
                    For n As Integer = 1 To DS.Tables("Stock_A").Rows.Count
                        If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                        .Item(1, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("SGroup").ToString
                        .Item(2, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Code").ToString
                        .Item(3, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NameA").ToString
                        .Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Source").ToString
                        If DS.Tables("Stock_A").Rows(n - 1).Item("DefType").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Type1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Type2").ToString
                        End If
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Mensure").ToString
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Color").ToString
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NH").ToString
                        .Item(11, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("VAT").ToString
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, TSale.Text, SolM, SMoney, True)
                        .Item(17, Row).Value = CBool(DS.Tables("Stock_A").Rows(n - 1).Item("Gather").ToString)
                        .Item(18, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NameE").ToString
                        .Item(19, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("GNum").ToString
                        Sum_Qty(.CurrentCell.ColumnIndex, Row)
                        ' A row is inserted below only between items, so three picks fill the
                        ' current row and two new rows under it, leaving no blank row after them.
                        If n < DS.Tables("Stock_A").Rows.Count Then
                            Row = Row + 1
                            DG1.Rows.Insert(Row)
                            DG1.CurrentCell = DG1.Rows(Row).Cells(.CurrentCell.ColumnIndex)
                        End If
                        ' DoEvents lets the grid repaint between items.
                        Application.DoEvents()
                    Next
                    DS.Clear()
                ElseIf i = 1 Then
                    ' Result 1 takes the rows selected in the picker's grid, each re-read by the
                    ' Number in its column 0; i counts them so the last one inserts no row.
                    i = 0
                    Row = .CurrentRow.Index
                    For Each TheRow As DataGridViewRow In FrmBL1.DG.SelectedRows
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & FrmBL1.DG.Item(0, TheRow.Index).Value, "Stock_A", DS)
                        i = i + 1
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                            .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                            .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                            If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                            Else
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                            End If
                            .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                            .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                            .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                            .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, TSale.Text, SolM, SMoney, True)
                            .Item(17, Row).Value = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)
                            .Item(18, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                            .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("GNum").ToString
                            Sum_Qty(.CurrentCell.ColumnIndex, Row)
                            If i < FrmBL1.DG.SelectedRows.Count Then
                                Row = Row + 1
                                DG1.Rows.Insert(Row)
                                DG1.CurrentCell = DG1.Rows(Row).Cells(.CurrentCell.ColumnIndex)
                            End If
                            Application.DoEvents()
                        End If
                        DS.Clear()
                    Next
                End If
            End With
        End If
    End Sub
    '************************************************************************************************************
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        ' Opens an overlay editor for the pressed key; Enter (13) and Escape (27) do nothing here.
        ' Code 113 is what DG1_KeyDown passes for F2 (Keys.F2 = 113) and opens the editor with the
        ' cell's value; any other character opens it empty and re-sends the character with
        ' SendKeys so the first keystroke is not lost.
        On Error Resume Next
        If ELVIZA22 = False Then
            ' Unless ELVIZA22 is set, P and PP rows lock columns 3 and 5, columns 12 and 13 need
            ' Users_EmpChk(91), and quantity on P and PP rows needs Users_Check(17).
            If Col = 3 And DG1.Item(5, Row).Value = "P" Then Exit Sub
            If Col = 5 And DG1.Item(5, Row).Value = "P" Then Exit Sub
            If Col = 3 And DG1.Item(5, Row).Value = "PP" Then Exit Sub
            If Col = 5 And DG1.Item(5, Row).Value = "PP" Then Exit Sub
            If (Col = 12 Or Col = 13) And Users_EmpChk(91) = False Then Exit Sub
            If Col = 8 And DG1.Item(5, Row).Value = "P" And Users_Check(17) = False Then Exit Sub
            If Col = 8 And DG1.Item(5, Row).Value = "PP" And Users_Check(17) = False Then Exit Sub
        End If
        If Asc(KeyCode) <> 13 And Asc(KeyCode) <> 27 Then
            If Asc(KeyCode) = 113 Then
                If Col = 15 Then
                    ' With Users_Check(36) the note combo lists the notes stored in ACC_T with
                    ' Number 0 and NumK 9, a list SS_Save extends as new notes are saved.
                    If Users_Check(36) Then Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 9")
                    Activation_Item(1)
                    ACombo1.Text = DG1.Item(Col, Row).Value
                Else
                    Activation_Item(2)
                    Text1.Text = DG1.Item(Col, Row).Value
                End If
            Else
                If Col = 15 Then
                    If Users_Check(36) Then Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 9")
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(KeyCode)
                Else
                    Activation_Item(2)
                    Text1.Text = ""
                    SendKeys.Send(KeyCode)
                    ' {End} moves the caret to the end after the re-sent character.
                    SendKeys.Send("{End}")
                End If
            End If
        End If
    End Sub
    '************************************************************************************************************
    Private Sub Fill_Card()
        ' Resets every order field to its default and then, when NumRec names a Stock_F record,
        ' loads its header; otherwise it draws a new order number. It then reloads the lines,
        ' recomputes totals, shows the VIP customer, derives the payment split, empties the
        ' held-order grid OldDG and reopens the pole display.
        On Error Resume Next
        CheckL16.Checked = Users_Check(16)
        dano = False
        SDate.Value = Now.Date
        Audit.Checked = Not Users_EmpChk(95)
        TSale.Text = "Takeaway Price"
        Payment = 0
        Send = False
        NumB = 0
        NumInv.Text = ""
        Note.Text = ""
        Discount = 0
        SolH.Text = 0
        SolOther.Text = 0
        MVAT.Text = 0
        CPay = 0
        SalesMan.Text = Users_UserName
        CheckBox1.Checked = False
        ' Before 06:00 (hour 5 or less) the sale date is the previous day, so sales up to 05:59 go
        ' to the previous date.
        If Now.Hour <= 5 Then SDate.Value = DateAdd("D", -1, Now.Date)
        SolM = Users_SolM1
        PayE = "Cash"
        NumCode = Users_NumCode3
        NCustomer = 0
        CCode = ""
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
        ' An existing record overrides all the defaults above.
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        If DS.Tables("Stock_F").Rows.Count > 0 Then
            NumB = DS.Tables("Stock_F").Rows(0).Item("NumB").ToString
            CPay = DS.Tables("Stock_F").Rows(0).Item("CPay").ToString
            Pay = Val(DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
            NumInv.Text = DS.Tables("Stock_F").Rows(0).Item("NumInv").ToString
            PayTime.Text = DS.Tables("Stock_F").Rows(0).Item("PayTime").ToString
            SDate.Value = DS.Tables("Stock_F").Rows(0).Item("Date").ToString
            NumCode = DS.Tables("Stock_F").Rows(0).Item("NumCode").ToString
            SName.Text = DS.Tables("Stock_F").Rows(0).Item("Name").ToString
            SCode = DS.Tables("Stock_F").Rows(0).Item("Code").ToString
            NCustomer = DS.Tables("Stock_F").Rows(0).Item("NCustomer").ToString
            Customer.Text = DS.Tables("Stock_F").Rows(0).Item("Customer").ToString
            CCode = DS.Tables("Stock_F").Rows(0).Item("CCode").ToString
            SMoney = DS.Tables("Stock_F").Rows(0).Item("Money").ToString
            RMoney = DS.Tables("Stock_F").Rows(0).Item("RMoney").ToString
            SolM = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString
            Discount = DS.Tables("Stock_F").Rows(0).Item("Discount").ToString
            SolOther.Text = DS.Tables("Stock_F").Rows(0).Item("SolOther").ToString
            MVAT.Text = DS.Tables("Stock_F").Rows(0).Item("MVAT").ToString
            SolH.Text = DS.Tables("Stock_F").Rows(0).Item("SolH").ToString
            Payment = DS.Tables("Stock_F").Rows(0).Item("Payment").ToString
            SalesMan.Text = DS.Tables("Stock_F").Rows(0).Item("SalesMan").ToString
            Note.Text = DS.Tables("Stock_F").Rows(0).Item("Note").ToString
            ' Send comes from the record, so a posted invoice reopens as posted.
            Send = CBool(DS.Tables("Stock_F").Rows(0).Item("Send").ToString)
            tTPay = DS.Tables("Stock_F").Rows(0).Item("TPayE").ToString
            tNoInv = DS.Tables("Stock_F").Rows(0).Item("NoInvE").ToString
            PayE = DS.Tables("Stock_F").Rows(0).Item("PayE").ToString
            SolD = DS.Tables("Stock_F").Rows(0).Item("SolD").ToString
            SolPay = DS.Tables("Stock_F").Rows(0).Item("SolPay").ToString
            Me.Text = "Point of Sale (Takeaway) / " & DS.Tables("Stock_F").Rows(0).Item("UserName").ToString & " - " & DS.Tables("Stock_F").Rows(0).Item("NumB").ToString & " - Last Update : " & Format$(CDate(DS.Tables("Stock_F").Rows(0).Item("LastDate").ToString), "dd/MM/yyyy") & " - " & DS.Tables("Stock_F").Rows(0).Item("NumOrder").ToString
            TPay.Text = DS.Tables("Stock_F").Rows(0).Item("TPayE").ToString
            SP.Checked = CBool(DS.Tables("Stock_F").Rows(0).Item("SP").ToString)
            Audit.Checked = CBool(DS.Tables("Stock_F").Rows(0).Item("Audit").ToString)
        Else
            ' New order: no VIP, the payment type from the global tTPay, and fresh order and
            ' PayTime numbers.
            GroupBox3.Text = " VIP "
            TPay.Text = tTPay
            SP.Checked = False
            ' The first argument is the fixed POS document kind that SS_Save also writes to
            ' [NoInv].
            Read_NumB_Stock_F("نقاط البيع", NumB, "")
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            Me.Text = "Point of Sale (Takeaway) / " & Users_UserName & " - New - " & NumB
        End If
        ' Unposted orders are always editable; posted ones keep the right set by the caller.
        If New_Edit(18) = False And Send = False Then New_Edit(18) = True
        DS.Clear()
        ' Garsarex needs Send and New_Edit(18) as loaded, so it runs after them.
        Garsarex()
        ' dano turns on only now, so the field writes above did not trigger SumNumbers.
        dano = True
        Ref()
        SumNumbers()
        Read_Customer_VIP()
        ' Split used by the Debit dialog: cash = SolD, card = SolPay - SolD, account = SolNet -
        ' SolPay.
        PCash = SolD
        PCredit = Math.Round(SolPay - SolD, Users_Digits)
        PDebit = Math.Round(Val(SolNet.Text) - SolPay, Users_Digits)
        ' Held lines from CmdAddOrder belong to the previous order and are dropped.
        For n As Integer = 0 To OldDG.RowCount - 1
            OldDG.Rows.RemoveAt(0)
        Next
        CmdAddOrder.BackColor = Color.White
        BBarCode.Focus()
        Open_Pole()
    End Sub
    '************************************************************************************************************
    Private Sub Is_Older()
        ' Sets Ok to whether NumInv is free for this order: True when no POS record has that
        ' invoice number or the record found is NumRec itself, False when another record holds it.
        ' Each database type uses its own shared command and reader, and only the first row is
        ' examined.
        On Error Resume Next
        If DatabaseType = DatabaseType1.SqlServer Then
            GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = 'نقاط البيع' And [NumInv] = '" & Replace(NumInv.Text, "'", "''") & "'"
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If GDR.HasRows = False Then
                Ok = True
            ElseIf GDR("Number") = NumRec Then
                Ok = True
            ElseIf GDR("Number") <> NumRec Then
                Ok = False
            End If
            GDR.Close()
        ElseIf DatabaseType = DatabaseType1.Access Then
            AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = 'نقاط البيع' And [NumInv] = '" & Replace(NumInv.Text, "'", "''") & "'"
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If AccessDR.HasRows = False Then
                Ok = True
            ElseIf AccessDR("Number") = NumRec Then
                Ok = True
            ElseIf AccessDR("Number") <> NumRec Then
                Ok = False
            End If
            AccessDR.Close()
        ElseIf DatabaseType = DatabaseType1.MySQL Then
            ' The MySQL branch passes NumInv as a parameter; the other two branches embed it with
            ' its quotes doubled.
            MySQLCmd.CommandText = "Select Number from Stock_F Where NoInv = 'نقاط البيع' And NumInv = @NumInv"
            MySQLCmd.Parameters.Clear()
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            MyDR = MySQLCmd.ExecuteReader
            ' Parameters are cleared straight after ExecuteReader, so the shared MySQLCmd is left
            ' without them for its next user.
            MySQLCmd.Parameters.Clear()
            MyDR.Read()
            If MyDR.HasRows = False Then
                Ok = True
            ElseIf MyDR("Number") = NumRec Then
                Ok = True
            ElseIf MyDR("Number") <> NumRec Then
                Ok = False
            End If
            MyDR.Close()
        End If
    End Sub
    '************************************************************************************************************

    Private Sub SS_Save()
        ' Writes the whole order: removes what the record held before, numbers a new order, merges
        ' held lines, writes one Stock_G row per grid line plus a component row for gathered
        ' items, books stock balances and price history, and finally updates the Stock_F header.
        ' S_Save calls it after checking the account and total.
        On Error Resume Next

        Me.Cursor = Cursors.WaitCursor

        Dim SSend As String = "", PaySS As String = ""
        Dim DDD As String, DDD2 As String

        Dim SolReen As Double, CountStock As Double, SolGG As Double
        Dim RowDG1 As Integer, RowDG2 As Integer, RowDG3 As Integer

        DDD = ""
        DDD2 = ""

        ' A draft records no payment, so all payment amounts are reset before the header is
        ' written.
        If Send = False Then
            SolD = 0 : SolPay = 0 : PCash = 0 : PCredit = 0 : PDebit = 0
        End If

        If NumRec > 0 Then
            ' The lines saved before are taken back from the stock balances first, so that saving an
            ' order again books it once.
            Remove_Invoice_Items(NumRec)
            ' The old lines and price rows are deleted and rewritten below from the grid, so after
            ' saving Stock_G holds exactly the grid's lines.
            Data_Delete("Stock_G", " Where [Number] = " & NumRec)
            Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " & NumRec)
        End If

        ' A new order draws its number now: drafts through Read_NumB_Stock_F, posted orders
        ' through Read_Send_NumB_Stock_F.
        If NumRec = 0 Then
            If Send = False Then
                Read_NumB_Stock_F("نقاط البيع", NumB, "")
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            ElseIf Send = True Then
                Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            End If
            ' Add_Rec_Empty creates a blank Stock_F record and returns its Number, which every row
            ' written below refers to.
            NumRec = Add_Rec_Empty(13, "Stock_F")
        End If

        SolGG = 0
        NumP = 1

        ' Lines held by CmdAddOrder are inserted at the top of DG1 so they are saved with this
        ' order, and OldDG is emptied.
        With OldDG
            For RowDG1 = 0 To .RowCount - 1
                DG1.Rows.Insert(RowDG1)
                DG1.Item(0, RowDG1).Value = .Item(0, RowDG1).Value
                DG1.Item(1, RowDG1).Value = .Item(1, RowDG1).Value
                DG1.Item(2, RowDG1).Value = .Item(2, RowDG1).Value
                DG1.Item(3, RowDG1).Value = .Item(3, RowDG1).Value
                DG1.Item(4, RowDG1).Value = .Item(4, RowDG1).Value
                DG1.Item(5, RowDG1).Value = .Item(5, RowDG1).Value
                DG1.Item(6, RowDG1).Value = .Item(6, RowDG1).Value
                DG1.Item(7, RowDG1).Value = .Item(7, RowDG1).Value
                DG1.Item(8, RowDG1).Value = .Item(8, RowDG1).Value
                DG1.Item(9, RowDG1).Value = .Item(9, RowDG1).Value
                DG1.Item(10, RowDG1).Value = .Item(10, RowDG1).Value
                DG1.Item(11, RowDG1).Value = .Item(11, RowDG1).Value
                DG1.Item(12, RowDG1).Value = .Item(12, RowDG1).Value
                DG1.Item(13, RowDG1).Value = .Item(13, RowDG1).Value
                DG1.Item(14, RowDG1).Value = .Item(14, RowDG1).Value
                DG1.Item(15, RowDG1).Value = .Item(15, RowDG1).Value
                DG1.Item(17, RowDG1).Value = .Item(17, RowDG1).Value
                DG1.Item(18, RowDG1).Value = .Item(18, RowDG1).Value
                DG1.Item(19, RowDG1).Value = .Item(19, RowDG1).Value
            Next

            For RowDG2 = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next
            Me.CmdAddOrder.BackColor = Color.White

        End With

        ' Totals are recomputed after the merge because SolReen below divides by Total.
        SumNumbers()
        With DG1
            For RowDG3 = 0 To .RowCount - 1
                ' Only rows with a code are saved; blank entry rows are skipped.
                If .Item(2, RowDG3).Value <> "" Then
                    ' The item's Stock_A row supplies its name, record number and Gather flag for
                    ' the rows written below.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, RowDG3).Value & "", "'", "''") & "'", "Stock_A", DS)
                    ' A note text not yet in the ACC_T note list (Number 0, NumK 9) is added, so
                    ' the note combo offers it next time.
                    If Users_Check(36) = True Then
                        Read_To_DataSet("SELECT * FROM [ACC_T] Where [Note] = '" & Replace(.Item(15, RowDG3).Value & "", "'", "''") & "' And [Number] = 0 And [NumK] = 9", "ACC_T", DS)
                        If DS.Tables("ACC_T").Rows.Count = 0 Then
                            Data_Insert("ACC_T", "[Number], [Num], [NumK], [NumDoc], [Amount], [Note]", "0, 0, 9, '', 0, '" & Replace(.Item(15, RowDG3).Value & "", "'", "''") & "'")
                        End If
                        DS.Tables("ACC_T").Clear()
                    End If

                    ' Both line dates are the sale date in the S_Date format.
                    DDD = Format(SDate.Value, S_Date) : DDD2 = Format(SDate.Value, S_Date)
                    If Val(Total.Text) <> 0 Then
                        SolReen = Math.Round(Val(.Item(13, RowDG3).Value) * (Val(SolOther.Text) - Val(SolH.Text)) / Val(Total.Text), Users_Digits)
                    Else
                        SolReen = 0
                    End If
                    ' The line name is refreshed from Stock_A before saving.
                    .Item(3, RowDG3).Value = DS.Tables("Stock_A").Rows.Item(0)("NameA").ToString()
                    ' Gathered items get a component row: the first Add_Items_Gather call, with
                    ' False, leaves a value in CountStock, which is then turned into a per-unit
                    ' value; 30 over quantity 3 gives 10.
                    If DS.Tables("Stock_A").Rows.Item(0)("Gather").ToString Then
                        Add_Items_Gather(NumRec, "نقاط البيع", SMoney, Val(SolM), Send, DS.Tables("Stock_A").Rows.Item(0)("Number").ToString, .Item(0, RowDG3).Value, "", "", "", Val(.Item(8, RowDG3).Value), False, CountStock, True, SDate.Value, .Item(5, RowDG3).Value)
                        If Val(.Item(8, RowDG3).Value) <> 0 Then
                            CountStock = Math.Round(CountStock / Val(.Item(8, RowDG3).Value), Users_Digits)
                        Else
                            CountStock = 0
                        End If
                        ' Component row: TypeE 'X' keeps it out of Ref, its price is the per-unit
                        ' CountStock and its total is quantity times that.
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & Replace(.Item(0, RowDG3).Value & "", "'", "''") & "', '" & Replace(.Item(1, RowDG3).Value & "", "'", "''") & "', " & DS.Tables("Stock_A").Rows.Item(0)("Number").ToString & ", '" & Replace(.Item(2, RowDG3).Value & "", "'", "''") & "', '" & Replace(.Item(3, RowDG3).Value & "", "'", "''") & "', '" & Replace(.Item(5, RowDG3).Value & "", "'", "''") & "', '" & Replace(.Item(4, RowDG3).Value & "", "'", "''") & "', '" & Replace(.Item(15, RowDG3).Value & "", "'", "''") & "', '" & Replace(.Item(6, RowDG3).Value & "", "'", "''") & "', '" & Replace(.Item(7, RowDG3).Value & "", "'", "''") & "', '" & DDD & "', '" & DDD2 & "', '" & Replace(.Item(9, RowDG3).Value & "", "'", "''") & "', 'X', " & "0, 0, " & Val(.Item(8, RowDG3).Value) & ", " & CountStock & ", " & Math.Round(Val(.Item(8, RowDG3).Value) * CountStock, Users_Digits) & ", 0, 0, " & Change_To_String(True))
                        ' The second call, with True, also passes the line's measure, colour and
                        ' type.
                        Add_Items_Gather(NumRec, "نقاط البيع", SMoney, Val(SolM), Send, DS.Tables("Stock_A").Rows.Item(0)("Number").ToString, .Item(0, RowDG3).Value, .Item(6, RowDG3).Value, .Item(7, RowDG3).Value, .Item(9, RowDG3).Value, Val(.Item(8, RowDG3).Value), True, CountStock, True, SDate.Value, .Item(5, RowDG3).Value)
                        ' Num advances so the component row and the sale row get different line
                        ' numbers.
                        NumP = NumP + 1
                    End If
                    ' Books the line into the stock balances with its share SolReen, the currency,
                    ' SolM and the order number.
                    Add_Items_Balance("نقاط البيع", SMoney, SolM, SolReen, Send, .Item(2, RowDG3).Value, .Item(0, RowDG3).Value, .Item(6, RowDG3).Value, .Item(7, RowDG3).Value, .Item(9, RowDG3).Value, Val(.Item(8, RowDG3).Value), Val(.Item(12, RowDG3).Value), Val(.Item(13, RowDG3).Value), CountStock, NumRec, SDate.Value)
                    ' SolGG totals CountStock over all lines and is saved as the header's
                    ' [SolRet].
                    SolGG = Math.Round(SolGG + CountStock, Users_Digits)
                    ' The visible sale row: TypeE is empty, so Ref reloads it, and column 5 goes
                    ' to [Serial], which keeps the P and PP print marks across saves.
                    Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & Replace(.Item(0, RowDG3).Value & "", "'", "''") & "', '" & Replace(.Item(1, RowDG3).Value & "", "'", "''") & "', " & DS.Tables("Stock_A").Rows.Item(0)("Number").ToString & ", '" & Replace(.Item(2, RowDG3).Value & "", "'", "''") & "', '" & Replace(.Item(3, RowDG3).Value & "", "'", "''") & "', '" & Replace(.Item(5, RowDG3).Value & "", "'", "''") & "', '" & Replace(.Item(4, RowDG3).Value & "", "'", "''") & "', '" & Replace(.Item(15, RowDG3).Value & "", "'", "''") & "', '" & Replace(.Item(6, RowDG3).Value & "", "'", "''") & "', '" & Replace(.Item(7, RowDG3).Value & "", "'", "''") & "', '" & DDD & "', '" & DDD2 & "', '" & Replace(.Item(9, RowDG3).Value & "", "'", "''") & "', '', " & Val(.Item(10, RowDG3).Value) & ", " & Val(.Item(11, RowDG3).Value) & ", " & Val(.Item(8, RowDG3).Value) & ", " & Val(.Item(12, RowDG3).Value) & ", " & Val(.Item(13, RowDG3).Value) & ", " & Val(.Item(14, RowDG3).Value) & ", " & CountStock & ", " & Change_To_String(DS.Tables("Stock_A").Rows.Item(0)("Gather").ToString))
                    ' Lines with a nonzero unit price also go into Stock_D with the account code,
                    ' date, currency, SolM and type.
                    If Val(.Item(12, RowDG3).Value) <> 0 Then
                        Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", '" & Replace(SCode & "", "'", "''") & "', '" & Replace(.Item(2, RowDG3).Value & "", "'", "''") & "', '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, RowDG3).Value) & ", '" & Replace(SMoney & "", "'", "''") & "', " & Val(SolM) & ", '" & Replace(.Item(9, RowDG3).Value & "", "'", "''") & "'")
                    End If

                    DS.Tables("Stock_A").Clear()
                    NumP = NumP + 1
                    ' PassGo is tested after the booking calls; when it is True a warning names
                    ' the item as negative.
                    If PassGo = True Then
                        MsgBox("The product qty " & .Item(2, RowDG3).Value & " - " & .Item(3, RowDG3).Value & " is negative", MsgBoxStyle.Exclamation, STitle)
                    End If
                End If
            Next
        End With

        ' SSend holds the Arabic status text for posted or draft, and To_English gives the
        ' matching English value for [SSendE].
        If Send = True Then
            SSend = "مرحل"
        Else
            SSend = "غير مرحل"
        End If

        ' One update writes the header: the fixed POS document kind with CodeInv 9, the current
        ' hour:minute as NumOrder, Arabic and English forms of the sale and payment types, SP
        ' always False, and today as LastDate.
        Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = 9, [Date] = '" & Format(SDate.Value, S_Date) & "', [NumInv] = '" & Replace(NumInv.Text, "'", "''") & "', [NumOrder] = '" & Now.Hour & ":" & Now.Minute & "', [NoInv] = 'نقاط البيع', [NoInvE] = 'POS Cash', [Total] = " & Val(Total.Text) & ", [SolNet] = " & Val(SolNet.Text) & ", [SolH] = " & Val(SolH.Text) & ", [SolD] = " & SolD & ", [SolPay] = " & SolPay & ", [SolRet] = " & SolGG & ", [MVAT] = " & Val(MVAT.Text) & ", [Discount] = " & Discount & ", [Payment] = " & Payment & ", [SolOther] = " & Val(SolOther.Text) & ", [Money] = '" & Replace(SMoney & "", "'", "''") & "', [RMoney] = '" & Replace(RMoney & "", "'", "''") & "', [SolM] = " & SolM & ", [NumCode] = " & NumCode & ", [Code] = '" & Replace(SCode & "", "'", "''") & "', [Name] = '" & Replace(SName.Text, "'", "''") & "', [NCustomer] = " & NCustomer & ", [CCode] = '" & Replace(CCode & "", "'", "''") & "', [Customer] = '" & Replace(Customer.Text, "'", "''") & "', [TSale] = '" & Replace(To_Arabic(TSale.Text) & "", "'", "''") & "', [TSaleE] = '" & Replace(TSale.Text, "'", "''") & "', [PayTime] = " & Val(PayTime.Text) & ", [TPayE] = '" & Replace(TPay.Text, "'", "''") & "', [Pay] = '" & Pay & "', [TPay] = '" & Replace(To_Arabic(TPay.Text) & "", "'", "''") & "', [Note] = '" & Replace(Note.Text, "'", "''") & "', [SalesMan] = '" & Replace(SalesMan.Text, "'", "''") & "', [Audit] = " & Change_To_String(Audit.Checked) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & SSend & "', [PayE] = '" & Replace(PayE & "", "'", "''") & "', [SSendE] = '" & To_English(SSend) & "', [SP] = " & Change_To_String(False) & ", [UserName] = '" & Replace(Users_UserName & "", "'", "''") & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)

        ' Buttons are re-evaluated because Send may have changed.
        Garsarex()

        Me.Cursor = Cursors.Default
        Me.Text = "Point of Sale (Takeaway) / " & Users_UserName & " - " & NumB
    End Sub


#Region "Save"
    ''' <summary>
    ''' Validates and saves. It refreshes NumCode and SName from ACC_A, opens the connection when
    ''' Net is True, and refuses to save without an account or with a zero total, leaving Ok False.
    ''' Otherwise, with Net True, it makes sure a posted order has an invoice number no other record
    ''' uses, then calls SS_Save. With Net False the connection is not opened here and the number
    ''' check is skipped. IsRef reloads the grid afterwards.
    ''' </summary>
    Private Sub S_Save(ByVal IsRef As Boolean, ByVal Net As Boolean)
        On Error Resume Next
        Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "'", "ACC_A", DS)
        If DS.Tables("ACC_A").Rows.Count > 0 Then
            NumCode = DS.Tables("ACC_A").Rows(0).Item("Number").ToString
            SName.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
        Else
            NumCode = 0
        End If
        DS.Clear()
        If Net Then Open_Net()
        If SCode = "" Then
            MsgBox("You cannot save, without the account entry", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, STitle)
            Ok = False
            BBarCode.Focus()
        ElseIf Val(Total.Text) = 0 Then
            ' A zero total, including one where positive and negative lines cancel out, cannot be
            ' saved.
            MsgBox("You cannot save, without invoice value", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, STitle)
            Ok = False
            BBarCode.Focus()
        Else
            If Net Then
                ' A posted order without an invoice number gets one first.
                If Trim(NumInv.Text) = "" And Send Then Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                If Trim(NumInv.Text) = "" Then
                    Ok = True
                Else
                    Is_Older()
                End If
                ' A number held by another record is replaced: drafts draw a new order number,
                ' posted orders a new invoice number.
                If Not Ok And Not Send Then
                    Read_NumB_Stock_F("نقاط البيع", NumB, "")
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                ElseIf Not Ok And Send Then
                    Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                End If
            End If
            ' Ok is set True before writing, so a renumbering above does not count as failure.
            Ok = True
            SS_Save()
            Garsarex()
            ' Sets the shared Is_Save(18) flag after every save that passed validation.
            Is_Save(18) = True
            BBarCode.Focus()
            ' Reloading from Stock_G drops blank rows and re-reads the English names.
            If IsRef Then Ref()
        End If
        ' The connection is closed on both paths, including when this call did not open it.
        Close_Net()
        BBarCode.Focus()
    End Sub
#End Region

#Region "Save"
    ''' <summary>
    ''' Saves and, for a posted order, takes payment: Cash opens FrmSEE2, Credit FrmSEE1 and Debit
    ''' FrmSEE3, each modal with the pole display closed around it. Dialog result OK (1) prints, Yes
    ''' (6) skips printing, and Cancel (2) writes the order back as a draft and clears Ok so the
    ''' caller keeps it open. The globals tColor and tMensure carry the received amount and the
    ''' change to the receipt handlers.
    ''' </summary>
    Private Sub Save(ByVal IsRef As Boolean)
        On Error Resume Next
        Dim PrtDocP As PrintDocument

        S_Save(IsRef, True)

        If Ok And Send = True And PayE = "Cash" Then

            Dim Cash As New FrmSEE2

            ' tColor holds the net amount while the dialog is open; afterwards it is set to the
            ' amount received.
            tColor = SolNet.Text
            Close_Pole()
            i = Cash.ShowDialog(Me)
            If i = 1 Then
                ' Printing is skipped when no printer is installed; the order is already saved.
                If PrinterSettings.InstalledPrinters.Count > 0 Then
                    PrtDocP = New PrintDocument
                    tColor = Cash.SolD.Text
                    tMensure = Cash.Balance.Text

                    ' Users_Check(35) adds a short payment slip per copy before the receipts.
                    If Users_Check(35) Then
                        'Print 2
                        PrtDocP.PrinterSettings.PrinterName = Users_Text01
                        ' Copies come from the dialog's CPrint box; the handler is attached and
                        ' detached around each Print so it never fires twice for one page.
                        For i As Double = 1 To Val(Cash.CPrint.Text)
                            AddHandler PrtDocP.PrintPage, AddressOf PrintPageHandler1
                            PrtDocP.Print()
                            RemoveHandler PrtDocP.PrintPage, AddressOf PrintPageHandler1
                        Next
                    End If

                    PrtDocP.PrinterSettings.PrinterName = Users_Text01

                    For i As Double = 1 To Val(Cash.CPrint.Text)
                        AddHandler PrtDocP.PrintPage, AddressOf PrintPageHandler2
                        PrtDocP.Print()
                        RemoveHandler PrtDocP.PrintPage, AddressOf PrintPageHandler2
                    Next

                    ' Users_Check(25) also sends kitchen tickets to the printers set per section
                    ' and source.
                    If Users_Check(25) Then
                        Print_Sections()
                    End If

                End If
                ' Users_Check(14) shows the required, received and change amounts when change is
                ' due.
                If Val(Cash.Balance.Text) <> 0 And Users_Check(14) Then MsgBox("Required Value : " & Val(Cash.SolNet.Text) & vbCr & _
                "Received Value : " & Val(Cash.SolD.Text) & vbCr & _
                "Change Value : " & Val(Cash.Balance.Text), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, STitle)

            ElseIf i = 6 Then
                If Val(Cash.Balance.Text) <> 0 And Users_Check(14) Then MsgBox("Required Value : " & Val(Cash.SolNet.Text) & vbCr & _
                "Received Value : " & Val(Cash.SolD.Text) & vbCr & _
                "Change Value : " & Val(Cash.Balance.Text), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, STitle)

            ElseIf i = 2 Then
                ' Cancel keeps the lines but writes the record back as a draft.
                Send = False : Ok = False
                Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If

            ' Reopens the pole display closed before the dialog.
            Open_Pole()

        ElseIf Ok And Send = True And PayE = "Credit" Then

            Dim Credit As New FrmSEE1

            tColor = SolNet.Text
            Close_Pole()
            ' tMensure is zeroed and not updated afterwards, so card receipts print a change of 0.
            tMensure = 0
            i = Credit.ShowDialog(Me)
            If i = 1 Then
                If PrinterSettings.InstalledPrinters.Count > 0 Then
                    PrtDocP = New PrintDocument

                    If Users_Check(35) Then
                        'Print 2
                        PrtDocP.PrinterSettings.PrinterName = Users_Text01
                        For i As Double = 1 To Val(Credit.CPrint.Text)
                            AddHandler PrtDocP.PrintPage, AddressOf PrintPageHandler1
                            PrtDocP.Print()
                            RemoveHandler PrtDocP.PrintPage, AddressOf PrintPageHandler1
                        Next
                    End If

                    PrtDocP.PrinterSettings.PrinterName = Users_Text01

                    For i As Double = 1 To Val(Credit.CPrint.Text)
                        AddHandler PrtDocP.PrintPage, AddressOf PrintPageHandler2
                        PrtDocP.Print()
                        RemoveHandler PrtDocP.PrintPage, AddressOf PrintPageHandler2
                    Next

                    If Users_Check(25) Then
                        Print_Sections()
                    End If

                End If

            ElseIf i = 2 Then
                Send = False : Ok = False
                Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If
            Open_Pole()

        ElseIf Ok And Send = True And PayE = "Debit" Then

            Dim Credit_Cash_Debit As New FrmSEE3

            tColor = SolNet.Text
            Close_Pole()
            ' The split dialog starts from the current account and customer and the cash and card
            ' parts worked out by Fill_Card or a previous payment.
            Credit_Cash_Debit.SCode = SCode
            Credit_Cash_Debit.SolNet.Text = tColor
            Credit_Cash_Debit.Cash.Text = PCash
            Credit_Cash_Debit.Credit.Text = PCredit
            Credit_Cash_Debit.SName.Text = SName.Text
            Credit_Cash_Debit.Customer = Customer.Text
            tMensure = 0
            i = Credit_Cash_Debit.ShowDialog(Me)
            If i = 1 Or i = 6 Then

                ' Only cash entered: treated as a plain cash sale and saved again with Net False
                ' so the header records it.
                If Val(Credit_Cash_Debit.Cash.Text) <> 0 And Val(Credit_Cash_Debit.Credit.Text) = 0 And Val(Credit_Cash_Debit.Debit.Text) = 0 Then
                    tColor = Val(Credit_Cash_Debit.Cash.Text)
                    tMensure = Val(Credit_Cash_Debit.VChange.Text)
                    SolD = SolNet.Text
                    SolPay = SolNet.Text
                    PCash = SolD
                    PCredit = 0
                    PDebit = 0
                    PayE = "Cash"
                    S_Save(False, False)
                ElseIf Val(Credit_Cash_Debit.Cash.Text) = 0 And Val(Credit_Cash_Debit.Credit.Text) <> 0 And Val(Credit_Cash_Debit.Debit.Text) = 0 Then
                    tColor = Val(Credit_Cash_Debit.Credit.Text)
                    tMensure = Val(Credit_Cash_Debit.VChange.Text)
                    SolD = 0
                    SolPay = SolNet.Text
                    PCash = 0
                    PCredit = SolPay
                    PDebit = 0
                    PayE = "Credit"
                    S_Save(False, False)
                Else
                    ' Mixed payment: account, customer and split come from the dialog and the
                    ' change is taken off the cash. Example: cash 60, card 20, account 20, change
                    ' 5 gives tColor 80, SolD 55, SolPay 75 and PCash 55 for the save.
                    SCode = Credit_Cash_Debit.SCode
                    SName.Text = Credit_Cash_Debit.SName.Text
                    Customer.Text = Credit_Cash_Debit.Customer
                    PCash = Val(Credit_Cash_Debit.Cash.Text)
                    PCredit = Val(Credit_Cash_Debit.Credit.Text)
                    PDebit = Val(Credit_Cash_Debit.Debit.Text)
                    tMensure = Val(Credit_Cash_Debit.VChange.Text)
                    tColor = Math.Round(PCash + PCredit, Users_Digits)
                    SolD = Math.Round(PCash - Val(tMensure), Users_Digits)
                    SolPay = Math.Round(PCash + PCredit - Val(tMensure), Users_Digits)
                    PCash = Math.Round(PCash - Val(tMensure), Users_Digits)
                    S_Save(False, False)
                    ' PCash goes back to the cash handed over, so in the example the receipt shows
                    ' 60 cash and 5 change.
                    PCash = Val(Credit_Cash_Debit.Cash.Text)
                End If

                ' Result Yes (6) saves the split but prints nothing.
                If i = 1 Then

                    If PrinterSettings.InstalledPrinters.Count > 0 Then
                        PrtDocP = New PrintDocument

                        If Users_Check(35) Then
                            'Print 2
                            PrtDocP.PrinterSettings.PrinterName = Users_Text01
                            For i As Double = 1 To Val(Credit_Cash_Debit.CPrint.Text)
                                AddHandler PrtDocP.PrintPage, AddressOf PrintPageHandler1
                                PrtDocP.Print()
                                RemoveHandler PrtDocP.PrintPage, AddressOf PrintPageHandler1
                            Next
                        End If

                        PrtDocP.PrinterSettings.PrinterName = Users_Text01

                        For i As Double = 1 To Val(Credit_Cash_Debit.CPrint.Text)
                            AddHandler PrtDocP.PrintPage, AddressOf PrintPageHandler2
                            PrtDocP.Print()
                            RemoveHandler PrtDocP.PrintPage, AddressOf PrintPageHandler2
                        Next

                        If Users_Check(25) Then
                            Print_Sections()
                        End If

                    End If

                End If

            ElseIf i = 2 Then
                Send = False : Ok = False
                Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If
            Open_Pole()

        End If

        BBarCode.Focus()

    End Sub
#End Region

#Region "Print_Sections"
    ''' <summary>
    ''' Prints one kitchen ticket per section and then per source found in the grid, each to the
    ''' printer named in the UserName field of the ACC_Z row whose Ras matches the name; names with
    ''' no ACC_Z row get no ticket. Sections come first: PrintPageHandler3 marks printed lines P,
    ''' and PrintPageHandler4 still prints P lines to their source before marking them PP.
    ''' </summary>
    Private Sub Print_Sections()

        Dim PrtDoc As New Printing.PrintDocument

        Fill_Sections(Section, Sections, DG1, "")
        For i As Integer = 0 To Sections.Items.Count - 1
            Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(CStr(Sections.Items(i)), "'", "''") & "'", "ACC_Z", DS)
            If DS.Tables("ACC_Z").Rows.Count > 0 Then
                ' Section is set before Print because the page handler reads it to pick rows.
                Section = Sections.Items(i)
                PrtDoc.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                AddHandler PrtDoc.PrintPage, AddressOf PrintPageHandler3
                PrtDoc.Print()
                RemoveHandler PrtDoc.PrintPage, AddressOf PrintPageHandler3
            End If
            DS.Tables("ACC_Z").Clear()
        Next

        Fill_Sources(Source, Sources, DG1, "")
        For i As Integer = 0 To Sources.Items.Count - 1
            Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(CStr(Sources.Items(i)), "'", "''") & "'", "ACC_Z", DS)
            If DS.Tables("ACC_Z").Rows.Count > 0 Then
                Source = Sources.Items(i)
                PrtDoc.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                AddHandler PrtDoc.PrintPage, AddressOf PrintPageHandler4
                PrtDoc.Print()
                RemoveHandler PrtDoc.PrintPage, AddressOf PrintPageHandler4
            End If
            DS.Tables("ACC_Z").Clear()
        Next

    End Sub
#End Region

#Region "Read_Customer_VIP"
    ''' <summary>
    ''' Shows the VIP customer's name from ACC_B when Pay holds a record number.
    ''' </summary>
    Private Sub Read_Customer_VIP()
        On Error Resume Next
        If Pay = 0 Then Exit Sub
        Read_To_DataSet("SELECT * FROM [ACC_B] Where [Number] = " & Pay, "ACC_B", DS)
        If DS.Tables("ACC_B").Rows.Count > 0 Then
            GroupBox3.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
            Customer.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
        End If
        DS.Tables("ACC_B").Clear()
    End Sub
#End Region

#Region "Garsarex"
    ''' <summary>
    ''' Applies the user's permission flags to the buttons and total boxes. A posted order locks the
    ''' three payment buttons unless Users_CheckL(0) is set.
    ''' </summary>
    Private Sub Garsarex()
        On Error Resume Next

        If Send = True And Users_CheckL(0) = False Then
            CmdCash.Enabled = False
            CmdCredit.Enabled = False
            CmdAccount.Enabled = False
        Else
            CmdCash.Enabled = Users_Check(24)
            CmdCredit.Enabled = Users_Check(24)
            CmdAccount.Enabled = Users_Check(24)
        End If
        CmdNew.Enabled = Users_CheckL(103)
        CmdCancel.Visible = Users_Check(20)
        CmdDraftSave.Enabled = New_Edit(18)
        CmdPrint1.Enabled = Users_Check(34)
        CmdPrint2.Enabled = Users_CheckL(105)
        CmdPrint3.Enabled = Users_CheckL(105)
        CmdPrint4.Enabled = Users_CheckL(105)
        CmdCashDrawer.Enabled = Users_Check(9)
        ' A posted order cannot be saved as a draft again.
        If CmdDraftSave.Enabled = True Then CmdDraftSave.Enabled = Not Send
        ' Without edit rights the two kitchen-ticket prints are disabled too.
        If New_Edit(18) = False Then
            CmdPrint2.Enabled = False
            CmdPrint3.Enabled = False
        End If

        ' The discount, VAT and extra boxes are editable only with Users_EmpChk(90).
        SolH.ReadOnly = Not Users_EmpChk(90)
        MVAT.ReadOnly = Not Users_EmpChk(90)
        SolOther.ReadOnly = Not Users_EmpChk(90)

        ' CmdAddOrder is only ever disabled here and nothing in this form turns it back on;
        ' CmdAccount, just set from Users_Check(24), is further limited by Users_EmpChk(84).
        If CmdAddOrder.Enabled = True Then CmdAddOrder.Enabled = Users_EmpChk(81)
        CmdInvList.Enabled = Users_EmpChk(82)
        CmdDraftList.Enabled = Users_EmpChk(83)
        If CmdAccount.Enabled = True Then CmdAccount.Enabled = Users_EmpChk(84)
        CmdRound.Visible = Users_Check(23)
        Audit.Enabled = Users_CheckL(106)

        SP.Visible = ELVIZA22

    End Sub
#End Region

#Region "Sum_Qty"
    ''' <summary>
    ''' Reprices one line after column Col changed and pushes the price to the displays. Editing the
    ''' total (13) with a nonzero quantity back-computes the unit price; any other change recomputes
    ''' the total from quantity, price and the line discount in column 10. Rows without a code are
    ''' ignored.
    ''' </summary>
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next

        Dim Sql1 As String
        Dim Sql2 As String
        Dim Myarr() As String
        Dim Lp As Integer

        With DG1
            If .Item(2, Row).Value <> "" Then

                'حساب التطابق بين الكميات والأسعار كنتيجة النهائية

                If Col = 13 And Val(.Item(8, Row).Value) <> 0 Then    ' a / b = c
                    ' Example: total 25 and quantity 2 give unit price 12.5; the line discount is
                    ' not applied on this path.
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                Else
                    ' Example: 3 x 10 = 30, then 10 percent off in column 10 leaves 27.
                    .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    .Item(13, Row).Value = Math.Round(Val(.Item(13, Row).Value) - (Val(.Item(13, Row).Value) * Val(.Item(10, Row).Value) / 100), Users_Digits)
                End If

                ' With Users_Check(19), a positive quantity entered in column 8 calls
                ' Add_Free_Item for the order, grid and account.
                If Users_Check(19) = True And Val(.Item(8, Row).Value) > 0 And Col = 8 Then Add_Free_Item(NumRec, DG1, SCode)

                ' Totals are rebuilt before the display shows the net amount.
                SumNumbers()

                If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then

                    Sql1 = ""

                    If Users_ACC_T_Currency = "" Then
                        ' Type-0 display, first line: blanks to MaxChar - 10, the currency or two
                        ' spaces, then the unit price right-aligned in 8. Example: 20 wide with
                        ' currency "$" gives 10 spaces + " $" + "   12.50", 20 characters.
                        Sql1 = Sql1.PadRight(Users_ACC_T_MaxChar - 10, " ") & "  "
                    Else
                        Sql1 = Sql1.PadRight(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                    End If

                    Sql1 &= Format(Val(.Item(12, Row).Value), "0.00").PadLeft(8)

                    If Users_ACC_T_ScreenType = 0 Then

                        Pole.Write((Sql1))
                        ' Second line: the total caption cut to MaxChar - 10 and right-aligned,
                        ' the currency, and the net amount in 8.
                        Sql1 = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)

                        If Users_ACC_T_Currency = "" Then
                            Sql1 = Sql1.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                        Else
                            Sql1 = Sql1.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                        End If

                        Sql1 &= Format(Val(SolNet.Text), "0.00").PadLeft(8)
                        Pole.Write((Sql1))

                    Else

                        ' Other display types take command codes: the welcome setting and the
                        ' width are sent as single characters, then each comma-separated number in
                        ' the total setting becomes one character.
                        Sql2 = ""
                        Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
                        Pole.Write(Convert.ToString(ChrW(Users_ACC_T_MaxChar)))
                        Myarr = Split(Users_ACC_T_TotalText, ",")
                        For Lp = 0 To Myarr.Length - 1
                            If Myarr(Lp) <> "" Then Sql2 &= ChrW(Val(Myarr(Lp)))
                        Next
                        Pole.Write(Convert.ToString(Sql2))
                        ' Val skips the padding, so with no currency text in the line the value
                        ' written is the unit price.
                        Pole.Write(Format(Val(Sql1), "0.00"))

                    End If

                End If

                ' The second screen gets the code, the currency-prefixed price, the grid and the
                ' net amount.
                If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then Second_Screen.Set_Item(.Item(2, Row).Value, Users_ACC_T_Currency & " " & Format(Val(.Item(12, Row).Value), "0.00"), DG1, SolNet.Text)
            End If
        End With

    End Sub
#End Region


    ''' <summary>
    ''' Rebuilds every total from the grid: line VAT, total, quantity, line count and row numbers,
    ''' the order discount, the order VAT with optional extra charges, and finally the net amount
    ''' SolNet.
    ''' </summary>
    Private Sub SumNumbers()
        On Error Resume Next
        If dano = False Then Return

        Dim VAT As Double = 0

        ' Cleared for the run so that writing SolH, MVAT and SolOther below, which fires
        ' SolH_TextChanged, does not call back in; set True again at the end.
        dano = False
        Total.Text = CStr(0)
        SumNum.Text = CStr(0)
        SolNet.Text = CStr(0)
        MVAT.Text = CStr(0)
        SumLines.Text = CStr(0)

        ' With an empty grid every box stays at 0.
        If DG1.RowCount > 0 Then

            ' Per row: line VAT into column 14, running sums of VAT, total and quantity, the
            ' discount base from rows whose column 19 is not -1, and a count of rows with a code;
            ' every row, blank or not, gets its header number.
            For i As Integer = 0 To DG1.RowCount - 1

                'قيمة الضريبة
                If Audit.Checked Then
                    ' VAT-exclusive prices (Audit checked): 100 at 15 percent gives 15.
                    DG1(14, i).Value = Math.Round(Val(DG1(13, i).Value) * Val(DG1(11, i).Value) / 100, Users_Digits)
                Else
                    ' VAT-inclusive prices: 115 at 15 percent gives 115 - 115 / 1.15 = 15.
                    DG1(14, i).Value = Math.Round(Val(DG1(13, i).Value) - Val(DG1(13, i).Value) / (1 + Val(DG1(11, i).Value) / 100), Users_Digits)
                End If

                'الضريبة
                MVAT.Text = Val(MVAT.Text) + Val(DG1(14, i).Value)

                'الاجمالي
                Total.Text = Val(Total.Text) + Val(DG1(13, i).Value)

                'عدد
                SumNum.Text = Val(SumNum.Text) + Val(DG1(8, i).Value)

                'خصومات على الاصناف
                If Not Discount = 0 And Not Val(DG1(19, i).Value) = -1 Then VAT += Val(DG1(13, i).Value) * Discount / 100

                'عدد البنود
                If DG1(2, i).Value <> "" Then
                    SumLines.Text = Val(SumLines.Text) + 1
                End If

                'ترقيم البنود
                DG1.Rows(i).HeaderCell.Value = (i + 1).ToString
            Next

            'Total
            Total.Text = Math.Round(Val(Total.Text), Users_Digits)
            'Number
            SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)
            ' A percentage discount replaces SolH: 10 percent of a 200 base gives 20. With
            ' Discount 0, SolH keeps whatever amount was entered.
            If Not Discount = 0 Then SolH.Text = Math.Round(VAT, Users_Digits)

            ' Without Users_ACC_T_Note5 the order VAT is either a flat rate (Users_Check(7) with
            ' Users_ACC_T_Amount5) on the discounted total, or the summed line VAT scaled down by
            ' the discount.
            If Users_ACC_T_Note5 = "" Then
                'Audit
                If Users_Check(7) = True Then
                    MVAT.Text = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_Amount5) / 100, Users_Digits)
                Else
                    If Not Val(SolH.Text) = 0 And Not Val(Total.Text) = 0 Then
                        ' Example: line VAT 30, Total 200, SolH 20 gives 30 * 180 / 200 = 27.
                        MVAT.Text = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(MVAT.Text) / Val(Total.Text), Users_Digits)
                    Else
                        MVAT.Text = Math.Round(Val(MVAT.Text), Users_Digits)
                    End If
                End If
            Else
                'Proceeds
                If Users_Check(26) = True Then
                    ' With Users_ACC_T_Note5 set, the same choice uses Users_Check(26) and
                    ' Users_ACC_T_Amount1.
                    MVAT.Text = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_Amount1) / 100, Users_Digits)
                Else
                    If Not Val(SolH.Text) = 0 And Not Val(Total.Text) = 0 Then
                        MVAT.Text = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(MVAT.Text) / Val(Total.Text), Users_Digits)
                    Else
                        MVAT.Text = Math.Round(Val(MVAT.Text), Users_Digits)
                    End If
                End If
                'Untie
                If Users_ACC_T_Num1 = 0 Then
                    ' When Users_ACC_T_Num1 is 0, up to three named extra charges are added into
                    ' MVAT; each setting is a fixed amount or, with '%', a percent of Total -
                    ' SolH. Example: "5%" on 180 adds 9 and "3" adds 3.
                    Dim IsA As Double = 0
                    Dim IsB As Double = 0
                    Dim IsC As Double = 0

                    If Not Users_ACC_T_Note2 = "" And Not Users_ACC_T_NumDoc2 = "" Then
                        If Users_ACC_T_NumDoc2.IndexOf("%") = -1 Then
                            IsA = Val(Users_ACC_T_NumDoc2)
                        Else
                            IsA = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc2.Replace("%", _
                                                "")) / 100, Users_Digits)
                        End If
                    End If

                    If Not Users_ACC_T_Note3 = "" And Not Users_ACC_T_NumDoc3 = "" Then
                        If Users_ACC_T_NumDoc3.IndexOf("%") = -1 Then
                            IsB = Val(Users_ACC_T_NumDoc3)
                        Else
                            IsB = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc3.Replace("%", _
                                                "")) / 100, Users_Digits)
                        End If
                    End If

                    If Not Users_ACC_T_Note4 = "" And Not Users_ACC_T_NumDoc4 = "" Then
                        If Users_ACC_T_NumDoc4.IndexOf("%") = -1 Then
                            IsC = Val(Users_ACC_T_NumDoc4)
                        Else
                            IsC = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc4.Replace("%", _
                                                "")) / 100, Users_Digits)
                        End If
                    End If
                    MVAT.Text = Math.Round(Val(MVAT.Text) + IsA + IsB + IsC, Users_Digits)
                Else
                    ' Any other Users_ACC_T_Num1 drops the VAT entirely in this mode.
                    MVAT.Text = CStr(0)
                End If
            End If
            ' Users_ACC_T_Num5 = 1 sets VAT to 0 whatever was computed.
            If Users_ACC_T_Num5 = 1 Then MVAT.Text = CStr(0)

            ' Inclusive prices already contain VAT, so SolNet adds MVAT only when Audit is
            ' checked. Example: Total 200, SolH 20, MVAT 27, SolOther 5, Payment 0 gives 212
            ' checked and 185 unchecked.
            If Audit.Checked = False Then
                'صافي المطلوب
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                'صافي المطلوب
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If

        End If
        dano = True

    End Sub

    ''' <summary>
    ''' Moves the current cell one row down in the same column, stopping at the last row.
    ''' </summary>
    Private Sub CmdDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDown.Click
        If DG1.CurrentRow.Index < DG1.Rows.Count - 1 Then _
            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
    End Sub

    ''' <summary>
    ''' Moves the current cell one row up in the same column, stopping at row 0.
    ''' </summary>
    Private Sub CmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdUp.Click
        If DG1.CurrentRow.Index > 0 Then _
            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index - 1).Cells(DG1.CurrentCell.ColumnIndex)
    End Sub

    ''' <summary>
    ''' Moves to the next visible column with a higher index, skipping hidden ones; stays put when
    ''' none is left.
    ''' </summary>
    Private Sub CmdLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdLeft.Click
        If DG1.CurrentCell.ColumnIndex < DG1.ColumnCount - 1 Then
            i = DG1.CurrentCell.ColumnIndex
            While i < DG1.ColumnCount - 1
                i = i + 1
                If DG1.Columns(i).Visible = True Then DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i) : _
                    Exit Sub
            End While
        End If
    End Sub

    ''' <summary>
    ''' Moves to the previous visible column with a lower index, skipping hidden ones.
    ''' </summary>
    Private Sub CmdRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRight.Click
        If DG1.CurrentCell.ColumnIndex > 0 Then
            i = DG1.CurrentCell.ColumnIndex
            While i > 0
                i = i - 1
                If DG1.Columns(i).Visible = True Then DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i) : _
                    Exit Sub
            End While
        End If
    End Sub

    ''' <summary>
    ''' Deletes the current grid line. In a saved order, deleting a line already printed (P or PP)
    ''' needs a password through FrmPassE, which reports in the global PassGo, unless
    ''' Users_Check(20) allows it. The order's lines in the database change only on the next save,
    ''' which rewrites them all.
    ''' </summary>
    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        On Error Resume Next
        If DG1.RowCount = 0 Then Exit Sub
        If Users_Check(20) = False And Not NumRec = 0 And (DG1.Item(5, DG1.CurrentRow.Index).Value = "P" Or _
                DG1.Item(5, DG1.CurrentRow.Index).Value = "PP") Then
            PassGo = False
            LPass_Users_F = "Check20"
            LPass = True
            FrmPassE.ShowDialog(Me)
        Else
            PassGo = True
        End If

        If PassGo = True Then
            If Not NumRec = 0 Then
                ' Each deletion appends the date and time to the global Del_UserName, which
                ' becomes the note of the Stock_M log row.
                Del_UserName = Del_UserName & " - " & Format(SDate.Value, "dd/MM/yyyy") & "-" & Now.Hour & _
                    ":" & Now.Minute
                ' Saved orders log the deleted line's name, quantity, price and total to Stock_M
                ' under the order number.
                Data_Insert("Stock_M", "[Number], [Num], [Name], [Qty], [UPrice], [Total], [Note]", NumRec & _
                        ", 0, '" & Replace(CStr(DG1.Item(3, DG1.CurrentRow.Index).Value), "'", "''") & "', " & Val(DG1.Item(8, DG1.CurrentRow. _
                            Index).Value) & ", " & Val(DG1.Item(12, DG1.CurrentRow.Index).Value) & ", " & _
                        Val(DG1.Item(13, DG1.CurrentRow.Index).Value) & ", '" & Replace(Del_UserName, "'", "''") & "'")
            End If
            DG1.Rows.RemoveAt(DG1.CurrentRow.Index)

            SumNumbers()
            DG1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Finds SFind in the formatted text of visible cells, starting after the current cell and
    ''' going left to right, row by row to the end; the first hit is selected, not made current, and
    ''' the search does not wrap.
    ''' </summary>
    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        If DG1.RowCount = 0 Then Exit Sub
        Dim RowIndexS As Integer
        Dim ColIndexS As Integer
        Dim Origin As Integer
        Dim F As New FrmKey
        F.Text1.Text = SFind
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SFind = F.Text1.Text
            If Not SFind = "" Then
                Origin = DG1.CurrentCell.ColumnIndex + 1
                For RowIndexS = DG1.CurrentRow.Index To DG1.RowCount - 1
                    For ColIndexS = Origin To DG1.ColumnCount - 1
                        If DG1.Columns(ColIndexS).Visible = False Then Continue For
                        Ok = (InStr(DG1.Rows(RowIndexS).Cells(ColIndexS).FormattedValue, SFind) <> 0)
                        If Ok = True Then
                            DG1.Rows(RowIndexS).Cells(ColIndexS).Selected = True
                            DG1.Focus() : Exit Sub
                        End If
                    Next

                    ' Rows after the first are searched from column 0.
                    Origin = 0
                    Application.DoEvents()
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sorts the lines by name, removes rows without a name, appends 50 blank rows and recomputes
    ''' the totals.
    ''' </summary>
    Private Sub CmdRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRef.Click
        On Error Resume Next
        DG1.Sort(DG1.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        For i As Integer = DG1.RowCount - 1 To 0 Step -1
            ' Rows with no name are removed wherever the sort put them: .NET sorts them to the
            ' top, Mono to the bottom.
            If DG1.Item(3, i).Value = "" Or DG1.Item(3, i).Value Is Nothing Then DG1.Rows.RemoveAt(i)
        Next

        DG1.RowCount += 50

        SumNumbers()

    End Sub

    ''' <summary>
    ''' Reprints the customer receipt with the received and change amounts set to 0.
    ''' </summary>
    Private Sub CmdPrint1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint1.Click
        On Error Resume Next

        Dim PDoc As New Printing.PrintDocument
        tColor = CStr(0) 'جهة ايسر
        tMensure = CStr(0) 'سنتيمتر

        PDoc.PrinterSettings.PrinterName = Users_Text01

        AddHandler PDoc.PrintPage, AddressOf PrintPageHandler2
        PDoc.Print()
        RemoveHandler PDoc.PrintPage, AddressOf PrintPageHandler2

        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Prints kitchen tickets, all to the Users_Text02 printer, for the sections and sources that
    ''' Fill_Sections and Fill_Sources return for it, after making sure the invoice number is free.
    ''' When anything printed, the order is saved with the P and PP marks the handlers set;
    ''' otherwise the connection is only closed.
    ''' </summary>
    Private Sub CmdPrint2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint2.Click
        On Error Resume Next
        Dim PDoc As New Printing.PrintDocument

        ' The connection opened here serves Is_Older and the later S_Save, which is called with
        ' Net False.
        Open_Net()
        'ترقيم الفاتوره
        If Trim(NumInv.Text) = "" Then Ok = True Else Is_Older()
        If Ok = False Then
            Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If

        tColor = CStr(0) 'جهة ايسر
        tMensure = CStr(0) 'سنتيمتر
        ' Section is set before each Print because PrintPageHandler3 filters by it.
        Fill_Sections(Section, Sections, DG1, Users_Text02)
        For i As Integer = 0 To Sections.Items.Count - 1
            Section = Sections.Items(i)
            PDoc.PrinterSettings.PrinterName = Users_Text02
            AddHandler PDoc.PrintPage, AddressOf PrintPageHandler3
            PDoc.Print()
            RemoveHandler PDoc.PrintPage, AddressOf PrintPageHandler3
        Next

        Fill_Sources(Source, Sources, DG1, Users_Text02)
        For i As Integer = 0 To Sources.Items.Count - 1
            Source = Sources.Items(i)
            PDoc.PrinterSettings.PrinterName = Users_Text02
            AddHandler PDoc.PrintPage, AddressOf PrintPageHandler4
            PDoc.Print()
            RemoveHandler PDoc.PrintPage, AddressOf PrintPageHandler4

        Next

        If Sections.Items.Count + Sources.Items.Count > 0 Then S_Save(True, False) Else Close_Net()

        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Same as CmdPrint2 but for the Users_Text03 printer.
    ''' </summary>
    Private Sub CmdPrint3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint3.Click
        On Error Resume Next
        Dim PDoc As New Printing.PrintDocument

        Open_Net()
        'ترقيم الفاتوره
        If Trim(NumInv.Text) = "" Then Ok = True Else Is_Older()
        If Ok = False Then
            Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If

        tColor = CStr(0) 'جهة ايسر
        tMensure = CStr(0) 'سنتيمتر
        Fill_Sections(Section, Sections, DG1, Users_Text03)
        For i As Integer = 0 To Sections.Items.Count - 1
            Section = Sections.Items(i)
            PDoc.PrinterSettings.PrinterName = Users_Text03
            AddHandler PDoc.PrintPage, AddressOf PrintPageHandler3
            PDoc.Print()
            RemoveHandler PDoc.PrintPage, AddressOf PrintPageHandler3
        Next

        Fill_Sources(Source, Sources, DG1, Users_Text03)
        For i As Integer = 0 To Sources.Items.Count - 1
            Source = Sources.Items(i)
            PDoc.PrinterSettings.PrinterName = Users_Text03
            AddHandler PDoc.PrintPage, AddressOf PrintPageHandler4
            PDoc.Print()
            RemoveHandler PDoc.PrintPage, AddressOf PrintPageHandler4

        Next

        If Sections.Items.Count + Sources.Items.Count > 0 Then S_Save(True, False) Else Close_Net()

        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Prints the order slip without prices (PrintPageHandler5) on the Users_Text01 printer.
    ''' </summary>
    Private Sub CmdPrint4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint4.Click
        On Error Resume Next

        Dim PDoc As New Printing.PrintDocument
        tColor = CStr(0) 'جهة ايسر
        tMensure = CStr(0) 'سنتيمتر

        PDoc.PrinterSettings.PrinterName = Users_Text01

        AddHandler PDoc.PrintPage, AddressOf PrintPageHandler5
        PDoc.Print()
        RemoveHandler PDoc.PrintPage, AddressOf PrintPageHandler5

        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Cancels a saved order after confirmation: prints a cancel ticket to each section printer
    ''' found in ACC_Z, deletes the order's Stock_D, Stock_F and Stock_G rows and opens a new order.
    ''' Unsaved orders (NumRec 0) are ignored.
    ''' </summary>
    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        On Error Resume Next

        If NumRec = 0 Then Exit Sub
        If MsgBox(LMessage(6), vbYesNo + vbCritical, STitle) = vbYes Then
            Dim PDoc As New Printing.PrintDocument

            Fill_Sections_For_Table(Section, Sections, DG1)
            For i As Integer = 0 To Sections.Items.Count - 1
                Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(CStr(Sections.Items(i)), "'", "''") & "'", "ACC_Z", DS)
                If DS.Tables("ACC_Z").Rows.Count > 0 Then
                    Section = Sections.Items(i)
                    PDoc.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                    AddHandler PDoc.PrintPage, AddressOf PrintPageHandler6
                    PDoc.Print()
                    RemoveHandler PDoc.PrintPage, AddressOf PrintPageHandler6
                End If
                DS.Tables("ACC_Z").Clear()
            Next

            Data_Delete("Stock_D", " Where [NumInv] <> 0 And [NumInv] = " & NumRec)
            Data_Delete("Stock_F", " Where [Number] = " & NumRec)
            Data_Delete("Stock_G", " Where [Number] = " & NumRec)
            New_Edit(18) = True
            ' NumRec 0 makes Fill_Card start a fresh order.
            NumRec = 0
            Fill_Card()
            GroupBox1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Edits the note (column 15) of the current line in FrmKey, limited to 50 characters.
    ''' </summary>
    Private Sub CmdAddNote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddNote.Click
        On Error Resume Next
        If DG1.RowCount = 0 Then Exit Sub

        Dim F As New FrmKey
        DG1.Focus()
        F.Text1.MaxLength = 50
        F.Text1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value

        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            DG1.Item(15, DG1.CurrentRow.Index).Value = F.Text1.Text
        End If
        BBarCode.Focus()

    End Sub



    ''' <summary>
    ''' Picks a customer in FrmALE5; results 1 and 6 take number, code, name and discount from its
    ''' current row, and SumNumbers applies the discount.
    ''' </summary>
    Private Sub CmdCustomer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCustomer.Click
        Dim Cust As New FrmALE5

        tCode = ""
        tName = ""
        i = Cust.ShowDialog(Me)
        If i = 1 Or i = 6 Then
            CCode = Cust.DG(1, Cust.DG.CurrentRow.Index).Value
            Discount = Cust.DG(9, Cust.DG.CurrentRow.Index).Value
            NCustomer = Cust.DG(0, Cust.DG.CurrentRow.Index).Value
            Customer.Text = Cust.DG(2, Cust.DG.CurrentRow.Index).Value
        End If
        SumNumbers()
        BBarCode.Focus()

    End Sub
    ''' <summary>
    ''' Saves the order as a draft. With Users_Check(25) it first opens the connection, checks the
    ''' number and prints kitchen tickets, so the save stores the P and PP marks; otherwise S_Save
    ''' opens the connection itself.
    ''' </summary>
    Private Sub CmdDraftSaves()
        On Error Resume Next
        tColor = "0"
        tMensure = "0"
        If Users_Check(25) = True Then

            Open_Net()
            If Trim(NumInv.Text) = "" Then Ok = True Else Is_Older()
            If Ok = False Then
                Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            End If
            Print_Sections()
            Send = False
            S_Save(True, False)

        Else
            Send = False
            S_Save(True, True)
        End If
    End Sub
    Private Sub CmdDraftSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDraftSave.Click
        CmdDraftSaves()
    End Sub

    ''' <summary>
    ''' Cash sale: with Users_EmpChk(97) the sale date becomes today, or yesterday before 06:00,
    ''' renumbering PayTime when it changes; with Users_Check(23) the net is rounded; the whole net
    ''' is booked as cash, the order is posted and Save runs. A new order follows only when Save
    ''' left Ok True.
    ''' </summary>
    Private Sub CmdCashs()
        Dim Dt, Dts As Date
        If Users_EmpChk(97) = True Then
            Dt = Now.Date
            If Now.Hour <= 5 Then Dt = DateAdd("D", -1, Now.Date)
            If SDate.Value <> Dt Then SDate.Value = Dt : Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If
        If Users_Check(23) = True Then
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
            ' Rounds the net to the nearest multiple of Users_ACC_T_Num7 and keeps the difference
            ' in Payment. Example: net 12.30, step 0.5: 24.6 rounds to 25, so Payment = 12.5 -
            ' 12.3 = 0.2. Math.Round rounds halves to even, so 12.25 gives 24 and Payment -0.25.
            Payment = Math.Round(Math.Round((Val(SolNet.Text) / Users_ACC_T_Num7)) * Users_ACC_T_Num7 - (Val(SolNet.Text)), Users_Digits)
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If
        ' Cash part and cash-plus-card part both equal the net.
        SolD = SolNet.Text
        SolPay = SolNet.Text
        PCash = SolD
        PCredit = 0
        PDebit = 0
        PayE = "Cash"
        Send = True
        Save(True)
        If Ok = True Then
            New_Edit(18) = True
            NumRec = 0
            Fill_Card()
            GroupBox1.Focus()
        End If
    End Sub
    Private Sub CmdCash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCash.Click
        CmdCashs()
        BBarCode.Focus()
    End Sub


    ''' <summary>
    ''' Card sale: the same date and rounding steps as cash, then the whole net is booked as card
    ''' payment.
    ''' </summary>
    Private Sub CmdCredit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCredit.Click
        Dim Dt, Dts As Date
        If Users_EmpChk(97) = True Then
            Dt = Now.Date
            If Now.Hour <= 5 Then Dt = DateAdd("D", -1, Now.Date)
            If SDate.Value <> Dt Then SDate.Value = Dt : Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If
        If Users_Check(23) = True Then
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
            Payment = Math.Round(Math.Round((Val(SolNet.Text) / Users_ACC_T_Num7)) * Users_ACC_T_Num7 - (Val(SolNet.Text)), Users_Digits)
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If
        ' No cash; the card part is the whole net.
        SolD = 0
        SolPay = SolNet.Text
        PCash = 0
        PCredit = SolPay
        PDebit = 0
        PayE = "Credit"
        Send = True
        Save(True)
        If Ok = True Then
            New_Edit(18) = True
            NumRec = 0
            Fill_Card()
        End If

        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Mixed or on-account sale: the same date and rounding steps; the split is chosen in FrmSEE3
    ''' inside Save, starting from the current PCash and PCredit.
    ''' </summary>
    Private Sub CmdAccount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAccount.Click
        Dim Dt, Dts As Date
        If Users_EmpChk(97) = True Then
            Dt = Now.Date
            If Now.Hour <= 5 Then Dt = DateAdd("D", -1, Now.Date)
            If SDate.Value <> Dt Then SDate.Value = Dt : Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If

        If Users_Check(23) = True Then
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
            Payment = Math.Round(Math.Round((Val(SolNet.Text) / Users_ACC_T_Num7)) * Users_ACC_T_Num7 - (Val(SolNet.Text)), Users_Digits)
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If
        PayE = "Debit"
        Send = True
        Save(True)
        If Ok = True Then
            New_Edit(18) = True
            NumRec = 0
            Fill_Card()
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Puts a calculator result into the current cell when it is column 8 or higher, with the same
    ''' permission checks as typing. Showing Text1 makes PSetCellValue take the text-box path.
    ''' </summary>
    Private Sub CmdCalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCalc.Click
        Dim Calculator As New Calculator
        If Calculator.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If DG1.Rows.Count > 0 And DG1.CurrentCell.ColumnIndex >= 8 Then
                ' With ELVIZA22 True the permission checks below are skipped.
                If ELVIZA22 = False Then
                    If ((DG1.CurrentCell.ColumnIndex = 12) Or (DG1.CurrentCell.ColumnIndex = 13)) And Users_EmpChk(91) = False Then Exit Sub
                    If DG1(5, DG1.CurrentRow.Index).Value = "P" And DG1.CurrentCell.ColumnIndex = 8 And Users_Check(17) = False Then Exit Sub
                    If DG1(5, DG1.CurrentRow.Index).Value = "PP" And DG1.CurrentCell.ColumnIndex = 8 And Users_Check(17) = False Then Exit Sub
                End If
                Text1.Text = Calculator.LBlDisplay.Text
                Text1.Visible = True
                Call PSetCellValue(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index)
            End If
        End If
        BBarCode.Focus()
    End Sub

    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        Ok = True
        If CmdCash.Enabled = True And Users_Check(0) = True Then
            ' T_NumRec is reused for the Yes/No/Cancel answer: 2 is Cancel, 6 (Yes) saves, 7 (No)
            ' discards the changes.
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, STitle)
            If T_NumRec = 2 Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = 6 Then S_Save(False, True)
        End If
        ' Ok stays False when the save was refused, so the current order remains open.
        If Ok = True Then
            New_Edit(18) = True
            NumRec = 0
            Fill_Card()
            GroupBox1.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Short payment slip: order number, payment label, customer, boxes for the net (Req), tColor
    ''' and tMensure, then the waiter and the print time, laid out in points between 5 and 270.
    ''' </summary>
    Private Sub PrintPageHandler1(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim infoFont As Font = New Font("Tahoma", 8)
        Dim TitleFont As Font = New Font("Tahoma", 8, FontStyle.Bold)
        Dim sf As New StringFormat()
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf.Trimming = StringTrimming.EllipsisCharacter
        sf.Alignment = StringAlignment.Near 'Jauster en fonction du client a gauche , droite ou au centre
        e.Graphics.DrawString("No : " & PayTime.Text, infoFont, Brushes.Black, 30, 10, sf)
        If PayE = "Cash" Then
            e.Graphics.DrawString("(CASH)", infoFont, Brushes.Black, 220, 10, sf)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(CREDIT CARD)", infoFont, Brushes.Black, 180, 10, sf)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(CREDIT)", infoFont, Brushes.Black, 200, 10, sf)
        End If

        e.Graphics.DrawString("Customer : " & Customer.Text, TitleFont, Brushes.Black, New RectangleF(5, 30, 260, 20), sf)
        gStr = "Req : " & SolNet.Text
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 50, 100, 20))
        e.Graphics.DrawString(gStr, TitleFont, Brushes.Black, New RectangleF(5, 50, 100, 20), sf)
        gStr = "Rec : " & tColor
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(105, 50, 100, 20))
        e.Graphics.DrawString(gStr, TitleFont, Brushes.Black, New RectangleF(105, 50, 100, 20), sf)
        gStr = "Ref : " & tMensure
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(205, 50, 65, 20))
        e.Graphics.DrawString(gStr, TitleFont, Brushes.Black, New RectangleF(205, 50, 65, 20), sf)

        sf.Alignment = StringAlignment.Center
        If SalesMan.Text <> "" Then e.Graphics.DrawString("Waiter : " & SalesMan.Text, TitleFont, Brushes.Black, New RectangleF(5, 70, 265, 30), sf)

        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, TitleFont, Brushes.Black, New RectangleF(5, 90, 265, 30), sf)
        e.HasMorePages = False
    End Sub


    ''' <summary>
    ''' Customer receipt: logo or shop name, header lines, order number and payment label, one row
    ''' per priced line, totals with discount, VAT and extra charges, payment and change, copy
    ''' count, print time, invoice number, note and footer lines. i is the running Y position in
    ''' points, so every block moves down by the rows printed before it.
    ''' </summary>
    Private Sub PrintPageHandler2(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim SubH, Ser2, Ser3 As Double
        Dim TG As Integer = 0
        Dim FntN As New Font("Tahoma", 8)
        Dim FntB As New Font("Tahoma", 8, FontStyle.Bold)
        Dim FntH As New Font("Tahoma", 14, FontStyle.Bold)
        Dim FntH2 As New Font("Tahoma", 12, FontStyle.Bold)
        Dim StrFmt As New StringFormat
        StrFmt.Alignment = StringAlignment.Center
        StrFmt.LineAlignment = StringAlignment.Center
        StrFmt.Trimming = StringTrimming.EllipsisCharacter
        ' A Logo.Png next to the program takes the first 110 points.
        If System.IO.File.Exists(Application.StartupPath & "\Logo.Png") Then
            e.Graphics.DrawImage(Bitmap.FromFile(Application.StartupPath & "\Logo.Png"), 70, 5, 135, 100)
            i = 110
        Else
            i = 10
        End If

        StrFmt.Alignment = StringAlignment.Center

        ' The shop name prints only without a logo.
        If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), FntH, Brushes.Black, New RectangleF(5, i, 265, 20), StrFmt)
            i += 20
        End If
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), FntN, Brushes.Black, New RectangleF(5, i, 265, 15), StrFmt)
            i += 15
        End If

        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), FntN, Brushes.Black, New RectangleF(5, i, 265, 15), StrFmt)
            i += 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), FntN, Brushes.Black, New RectangleF(5, i, 265, 15), StrFmt)
            i += 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), FntN, Brushes.Black, New RectangleF(5, i, 265, 15), StrFmt)
            i += 15
        End If
        ' CheckL16, set from Users_Check(16) by Fill_Card, adds the TAKE AWAY banner.
        If CheckL16.Checked = True Then
            e.Graphics.DrawString("*** TAKE AWAY ***", FntH, Brushes.Black, New RectangleF(5, i, 265, 30), StrFmt)
            i += 30
        End If
        StrFmt.Alignment = StringAlignment.Near
        i += 10
        e.Graphics.DrawString("No : " & PayTime.Text, FntH, Brushes.Black, 20, i, StrFmt)
        If PayE = "Cash" Then
            e.Graphics.DrawString("(CASH)", FntN, Brushes.Black, 220, i, StrFmt)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(CREDIT CARD)", FntN, Brushes.Black, 180, i, StrFmt)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(CREDIT)", FntN, Brushes.Black, 200, i, StrFmt)
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 1))
        e.Graphics.DrawString("Customer : " & Customer.Text, FntB, Brushes.Black, New RectangleF(5, i + 20, 260, 30), StrFmt)
        ' Users_EmpChk(93) draws boxed table cells; otherwise lines are separated by horizontal
        ' rules.
        If Users_EmpChk(93) = False Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 50, 265, 1))
        End If
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 50, 140, 20))
        StrFmt.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", FntB, Brushes.Black, New RectangleF(5, i + 50, 140, 20), StrFmt)
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i + 50, 30, 20))
        StrFmt.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", FntB, Brushes.Black, New RectangleF(145, i + 50, 30, 20), StrFmt)
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, i + 50, 45, 20))
        StrFmt.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Price", FntB, Brushes.Black, New RectangleF(175, i + 50, 45, 20), StrFmt)
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i + 50, 50, 20))
        StrFmt.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Amount", FntB, Brushes.Black, New RectangleF(220, i + 50, 50, 20), StrFmt)
        ' Columns: description 5-145, quantity 145-175, price 175-220, amount 220-270.
        i += 70
        If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        With DG1
            For A = 0 To .RowCount - 1
                If .Item(2, A).Value <> "" Then
                    ' With Users_Check(20) the price shown is net of the line discount: 10 at 10
                    ' percent shows 9.
                    If Users_Check(20) = True Then
                        Ser2 = Math.Round(Val(.Item(12, A).Value) - Val(.Item(12, A).Value) * Val(.Item(10, A).Value) / 100, Users_Digits)
                    Else
                        Ser2 = Math.Round(Val(.Item(12, A).Value), Users_Digits)
                    End If

                    Ser3 = Math.Round(Val(.Item(13, A).Value), Users_Digits)
                    ' Lines with discount -1 and price 0 are left off the receipt.
                    If Val(.Item(10, A).Value) = -1 And Val(.Item(12, A).Value) = 0 Then
                    Else
                        ' Users_Check(27) gives two-line rows with the English name under the
                        ' description; its extra 20 points come on top of the 20 added after the
                        ' row.
                        If Users_Check(27) Then
                            TG = 40
                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 140, TG))
                            StrFmt.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, A).Value, FntN, Brushes.Black, New RectangleF(5, i, 140, 20), StrFmt)

                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i, 30, TG))
                            StrFmt.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(8, A).Value, FntB, Brushes.Black, New RectangleF(145, i, 30, TG), StrFmt)

                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, i, 45, TG))
                            StrFmt.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(Ser2, "0.00"), FntN, Brushes.Black, New RectangleF(175, i, 45, TG), StrFmt)

                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, TG))
                            StrFmt.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(Ser3, "0.00"), FntN, Brushes.Black, New RectangleF(220, i, 50, TG), StrFmt)

                            If .Item(18, A).Value <> "" Then
                                StrFmt.Alignment = StringAlignment.Far
                                e.Graphics.DrawString(.Item(18, A).Value, FntN, Brushes.Black, New RectangleF(5, i + 20, 140, 20), StrFmt)
                            End If
                            i = i + 20
                        Else
                            TG = 20
                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 140, TG))
                            StrFmt.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, A).Value, FntN, Brushes.Black, New RectangleF(5, i, 140, 20), StrFmt)

                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i, 30, TG))
                            StrFmt.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(8, A).Value, FntB, Brushes.Black, New RectangleF(145, i, 30, TG), StrFmt)

                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, i, 45, TG))
                            StrFmt.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(Ser2, "0.00"), FntN, Brushes.Black, New RectangleF(175, i, 45, TG), StrFmt)

                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, TG))
                            StrFmt.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(Ser3, "0.00"), FntN, Brushes.Black, New RectangleF(220, i, 50, TG), StrFmt)
                        End If
                        i = i + 20
                    End If
                End If
                If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
            Next
        End With
        ' The three extra charges use the same fixed-or-percent rule as SumNumbers, so they can be
        ' printed apart from VAT.
        Dim FDis = 0.0R
        Dim SDis = 0.0R
        Dim TDis = 0.0R
        If Users_ACC_T_Note5 <> "" Then
            If Users_ACC_T_Note2 <> "" And Users_ACC_T_NumDoc2 <> "" Then
                If Users_ACC_T_NumDoc2.IndexOf("%") = -1 Then
                    FDis = Val(Users_ACC_T_NumDoc2)
                Else
                    FDis = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc2.Replace("%", "")) / 100, Users_Digits)
                End If

            End If
            If Users_ACC_T_Note3 <> "" And Users_ACC_T_NumDoc3 <> "" Then
                If Users_ACC_T_NumDoc3.IndexOf("%") = -1 Then
                    SDis = Val(Users_ACC_T_NumDoc3)
                Else
                    SDis = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc3.Replace("%", "")) / 100, Users_Digits)
                End If
            End If
            If Users_ACC_T_Note4 <> "" And Users_ACC_T_NumDoc4 <> "" Then
                If Users_ACC_T_NumDoc4.IndexOf("%") = -1 Then
                    TDis = Val(Users_ACC_T_NumDoc4)
                Else
                    TDis = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc4.Replace("%", "")) / 100, Users_Digits)
                End If
            End If
        End If

        '...............Print Total........--------------..........................

        StrFmt.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Sub Total", FntB, Brushes.Black, New RectangleF(5, i, 140, 20), StrFmt)
        StrFmt.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Val(Total.Text), "0.00"), FntB, Brushes.Black, New RectangleF(145, i, 125, 20), StrFmt)
        ' The discount line shows SolH plus the rounding Payment with a trailing minus, only with
        ' Users_Check(32).
        SubH = Math.Round(Val(SolH.Text) + Payment, Users_Digits)
        If SubH <> 0 And (Users_Check(32) = True) Then
            i = i + 20
            StrFmt.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Discount", FntB, Brushes.Black, New RectangleF(5, i, 140, 20), StrFmt)
            StrFmt.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(SubH, "0.00") & "-", FntB, Brushes.Black, New RectangleF(145, i, 125, 20), StrFmt)
        End If

        '++++++++++++++++++++++ New VAT ++++++++++++++++++++++++++++++++++++++++++++++++++
        If Users_ACC_T_Note5 <> "" Then


            ' MVAT includes the extra charges, so they are subtracted to print the VAT alone and
            ' each charge gets its own line. Example: MVAT 36 with a 9 charge prints VAT 27 and
            ' the charge 9.
            If Val(MVAT.Text) - (FDis + SDis + TDis) <> 0 Then
                i = i + 20
                StrFmt.Alignment = StringAlignment.Near
                e.Graphics.DrawString("VAT", FntB, Brushes.Black, New RectangleF(5, i, 140, 20), StrFmt)
                gStr = Format(Val(MVAT.Text) - (FDis + SDis + TDis), "0.00")
                StrFmt.Alignment = StringAlignment.Far
                e.Graphics.DrawString(gStr, FntB, Brushes.Black, New RectangleF(145, i, 125, 20), StrFmt)
            End If


            If FDis <> 0 Then
                i = i + 20
                StrFmt.Alignment = StringAlignment.Near
                e.Graphics.DrawString(Users_ACC_T_Note2, FntB, Brushes.Black, New RectangleF(5, i, 140, 20), StrFmt)
                StrFmt.Alignment = StringAlignment.Far
                e.Graphics.DrawString(Format(FDis, "0.00"), FntB, Brushes.Black, New RectangleF(145, i, 125, 20), StrFmt)
            End If

            If SDis <> 0 Then
                i = i + 20
                StrFmt.Alignment = StringAlignment.Near
                e.Graphics.DrawString(Users_ACC_T_Note3, FntB, Brushes.Black, New RectangleF(5, i, 140, 20), StrFmt)
                StrFmt.Alignment = StringAlignment.Far
                e.Graphics.DrawString(Format(SDis, "0.00"), FntB, Brushes.Black, New RectangleF(145, i, 125, 20), StrFmt)
            End If



            If TDis <> 0 Then
                i = i + 20
                StrFmt.Alignment = StringAlignment.Near
                e.Graphics.DrawString(Users_ACC_T_Note4, FntB, Brushes.Black, New RectangleF(5, i, 140, 20), StrFmt)
                StrFmt.Alignment = StringAlignment.Far
                e.Graphics.DrawString(Format(TDis, "0.00"), FntB, Brushes.Black, New RectangleF(145, i, 125, 20), StrFmt)
            End If

        Else

            If Val(MVAT.Text) <> 0 Then
                i = i + 20
                StrFmt.Alignment = StringAlignment.Near
                e.Graphics.DrawString("VAT", FntB, Brushes.Black, New RectangleF(5, i, 140, 20), StrFmt)
                gStr = Format(Val(MVAT.Text), "0.00")
                StrFmt.Alignment = StringAlignment.Far
                e.Graphics.DrawString(gStr, FntB, Brushes.Black, New RectangleF(145, i, 125, 20), StrFmt)
            End If
        End If
        ' The extra amount SolOther is printed only with Users_Check(32).
        If Val(SolOther.Text) <> 0 And Users_Check(32) = True Then
            i = i + 20
            StrFmt.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Extra", FntB, Brushes.Black, New RectangleF(5, i, 140, 20), StrFmt)
            StrFmt.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(SolOther.Text), "0.00"), FntB, Brushes.Black, New RectangleF(145, i, 125, 20), StrFmt)
        End If

        StrFmt.Alignment = StringAlignment.Near
        ' Balance is the net amount SolNet, printed larger.
        e.Graphics.DrawString("Balance", FntH2, Brushes.Black, New RectangleF(5, i + 20, 140, 20), StrFmt)
        StrFmt.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Val(SolNet.Text), "0.00"), FntH2, Brushes.Black, New RectangleF(145, i + 20, 125, 20), StrFmt)

        ' Debit shows the split: cash handed over (restored in Save), card, on account and change,
        ' two rows more than the plain payment block, hence the two extra 20-point steps.
        If PayE = "Debit" Then

            StrFmt.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Cash Payment", FntB, Brushes.Black, New RectangleF(5, i + 40, 140, 20), StrFmt)
            StrFmt.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(PCash, "0.00"), FntB, Brushes.Black, New RectangleF(145, i + 40, 125, 20), StrFmt)
            ''''''''''
            i += 20
            StrFmt.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Credit Card Payment", FntB, Brushes.Black, New RectangleF(5, i + 40, 140, 20), StrFmt)
            StrFmt.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(PCredit, "0.00"), FntB, Brushes.Black, New RectangleF(145, i + 40, 125, 20), StrFmt)
            ''''''''''
            StrFmt.Alignment = StringAlignment.Near
            e.Graphics.DrawString("On Account", FntB, Brushes.Black, New RectangleF(5, i + 60, 140, 20), StrFmt)
            StrFmt.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(PDebit, "0.00"), FntB, Brushes.Black, New RectangleF(145, i + 60, 125, 20), StrFmt)
            ''''''''''
            StrFmt.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Change", FntB, Brushes.Black, New RectangleF(5, i + 80, 140, 20), StrFmt)
            StrFmt.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(tMensure), "0.00"), FntB, Brushes.Black, New RectangleF(145, i + 80, 125, 20), StrFmt)
            i += 20
        Else
            StrFmt.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Payment", FntB, Brushes.Black, New RectangleF(5, i + 40, 140, 20), StrFmt)
            StrFmt.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(tColor), "0.00"), FntB, Brushes.Black, New RectangleF(145, i + 40, 125, 20), StrFmt)
            StrFmt.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Change", FntB, Brushes.Black, New RectangleF(5, i + 60, 140, 20), StrFmt)
            StrFmt.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(tMensure), "0.00"), FntB, Brushes.Black, New RectangleF(145, i + 60, 125, 20), StrFmt)
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 80, 265, 1))
        ' Every page printed for a saved order increments CPay and writes it to Stock_F at once,
        ' so a reprint shows the next copy number.
        If NumRec <> 0 Then
            CPay += 1
            Data_UpDate("Stock_F", "[CPay] = " & CPay, " Where [Number] = " & NumRec)
        End If
        ' Drafts print "Order n Copy", posted orders "n Copy".
        If Send = False Then
            StrFmt.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Order " & CPay & " Copy", FntB, Brushes.Black, New RectangleF(5, i + 80, 265, 20), StrFmt)

        Else
            StrFmt.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " Copy", FntB, Brushes.Black, New RectangleF(5, i + 80, 265, 20), StrFmt)
        End If
        StrFmt.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, FntB, Brushes.Black, New RectangleF(5, i + 100, 265, 20), StrFmt)
        ' The invoice number closes the receipt between asterisks.
        gStr = "* " & NumInv.Text & " *"
        e.Graphics.DrawString(gStr, FntB, Brushes.Black, New RectangleF(5, i + 120, 265, 20), StrFmt)

        i = i + 160
        If Note.Text.Trim <> "" Then
            StrFmt.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note.Text, FntN, Brushes.Black, New RectangleF(5, i, 265, 40), StrFmt)
            i = i + 40
        End If

        StrFmt.Alignment = StringAlignment.Center
        ' Up to five footer lines are printed; empty ones are skipped.
        For I1 = 0 To 4
            If Users_ACC_T_Users_Footer(I1) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(I1), FntN, Brushes.Black, New RectangleF(5, i, 265, 15), StrFmt)
                i = i + 15
            End If

        Next
        e.HasMorePages = False
    End Sub


#Region " Print "
    ''' <summary>
    ''' Kitchen ticket for one Section (column 6): lists the lines of that section not yet printed,
    ''' marks them P and prints their total quantity. Gathered items are first expanded into
    ''' temporary component rows for this section; afterwards those rows are removed and the grid
    ''' sorted back to its original order.
    ''' </summary>
    Private Sub PrintPageHandler3(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point

        On Error Resume Next

        Dim B12_8 As Font
        Dim B12_8_B As Font, B16_BD As Font
        Dim B10_BD As Font
        Dim CopyT As String
        Dim R As Integer
        Dim y As Integer
        Dim j As Integer
        Dim G As Double = 0
        Dim u As Integer = 0

        CopyT = "First"

        B12_8 = New Font("Tahoma", 8)
        B12_8_B = New Font("Tahoma", 8, FontStyle.Bold)
        B16_BD = New Font("Tahoma", 14, FontStyle.Bold)
        B10_BD = New Font("Tahoma", 10, FontStyle.Bold)
        Dim StrF As New StringFormat

        StrF.Alignment = StringAlignment.Center
        StrF.LineAlignment = StringAlignment.Center
        StrF.Trimming = StringTrimming.EllipsisCharacter
        StrF.Alignment = StringAlignment.Center

        '-----------
        '---Head---
        '-----------

        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), B16_BD, Brushes.Black, New RectangleF(5, 60, 265, 20), StrF)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), B12_8, Brushes.Black, New RectangleF(5, 80, 265, 15), StrF)

        If CheckL16.Checked Then
            e.Graphics.DrawString("*** TAKE AWAY ***", B16_BD, Brushes.Black, New RectangleF(5, 95, 265, 30), StrF)
        End If

        ' " - Completion" is added to the number when some line of this section was already
        ' printed.
        gStr1 = ""

        For R = 0 To DG1.RowCount - 1
            If DG1.Item(6, R).Value = Section And (DG1.Item(5, R).Value = "P" Or DG1.Item(5, R).Value = "PP") Then
                gStr1 = " - Completion"
                Exit For
            End If
        Next

        StrF.Alignment = StringAlignment.Near
        ' Header positions are fixed, from 60 to 210 points.
        e.Graphics.DrawString("No : " & (PayTime.Text) & gStr1, B16_BD, Brushes.Black, 20, 130, StrF)

        StrF.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Section & "*", B10_BD, Brushes.Black, New RectangleF(5, 140, 260, 20), StrF)

        '----- Customer
        StrF.Alignment = StringAlignment.Near
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
        e.Graphics.DrawString(("Customer : " & Customer.Text), B10_BD, Brushes.Black, New RectangleF(5, 160, 260, 30), StrF)

        '----- Head
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 215, 20))
        StrF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", B10_BD, Brushes.Black, New RectangleF(5, 190, 215, 20), StrF)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, 190, 50, 20))
        StrF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", B10_BD, Brushes.Black, New RectangleF(220, 190, 50, 20), StrF)

        ' Rows start at 210 points, under the Description and Qty headings.
        i = 210
        With DG1
            ' Column 16 records each row's position so the final sort can restore the order the
            ' sorts below change.
            For y = 0 To .RowCount - 1
                .Item(16, y).Value = y
            Next

            For y = 0 To .RowCount - 1
                ' Only unprinted gathered lines are expanded from their Stock_C components.
                If .Item(2, y).Value <> "" And .Item(17, y).Value = True And .Item(5, y).Value <> "P" And .Item(5, y).Value <> "PP" Then
                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, y).Value.ToString, "'", "''") & "'", "Stock_A", DS)
                    Call Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString, "Stock_C", DS)

                    For j = 0 To DS.Tables("Stock_C").Rows.Count - 1
                        If DS.Tables("Stock_C").Rows(j).Item("Mensure").ToString = Section Then
                            ' Components in this section become temporary rows: the marker stock
                            ' value in column 0, code, starred name, section, colour, component
                            ' quantity times line quantity, and the line's note. Example: 2 per
                            ' unit on a line of 3 gives 6.
                            .RowCount = .RowCount + 1

                            ' Column 4 of the parent line counts the components put on this
                            ' ticket.
                            .Item(4, y).Value = Val(.Item(4, y).Value) + 1
                            .Item(0, .RowCount - 1).Value = "ZZZZZZZZZZZZZZZZZZZZ"
                            .Item(2, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(j).Item("Code").ToString
                            .Item(3, .RowCount - 1).Value = "* " & DS.Tables("Stock_C").Rows(j).Item("Name").ToString & " *"
                            .Item(6, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(j).Item("Mensure").ToString
                            .Item(7, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(j).Item("Color").ToString
                            .Item(8, .RowCount - 1).Value = Val(DS.Tables("Stock_C").Rows(j).Item("Qty").ToString) * Val(.Item(8, y).Value)
                            .Item(15, .RowCount - 1).Value = .Item(15, y).Value
                        End If
                    Next

                    ' When every component went to this section the parent is marked P and column
                    ' 4 gets its Source back, so it is not printed again.
                    If Val(.Item(4, y).Value) = DS.Tables("Stock_C").Rows.Count Then
                        .Item(5, y).Value = "P"
                        .Item(4, y).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                    End If

                    DS.Tables("Stock_C").Clear()
                    DS.Tables("Stock_A").Clear()
                End If
            Next

            ' Sorting by column 7 groups the rows by Color.
            .Sort(.Columns(7), System.ComponentModel.ListSortDirection.Ascending)

            For y = 0 To .RowCount - 1
                If .Item(2, y).Value <> "" And .Item(6, y).Value = Section And .Item(5, y).Value <> "P" And .Item(5, y).Value <> "PP" Then
                    ' A change of Color after the first group adds a 10-point gap.
                    If .Item(7, y).Value <> CopyT Then
                        If CopyT <> "First" Then
                            i = i + 10
                        End If
                        CopyT = .Item(7, y).Value
                    End If
                    ' The mark is set in the grid; saving writes it to Stock_G so it survives a
                    ' reload.
                    .Item(5, y).Value = "P"

                    ' G is the total quantity on this ticket, printed at the bottom.
                    G = G + Val(.Item(8, y).Value)

                    ' With Users_Check(27) each row is 60 points tall, 90 with a note, and shows
                    ' the English name; otherwise 30, or 60 with a note.
                    If Users_Check(27) Then

                        If .Item(15, y).Value <> "" Then
                            u = 90
                        Else
                            u = 60
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, u))
                        StrF.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(2, y).Value, B10_BD, Brushes.Black, New RectangleF(5, i, 40, 30), StrF)

                        StrF.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, y).Value, B10_BD, Brushes.Black, New RectangleF(45, i, 175, 30), StrF)
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, u))
                        StrF.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, y).Value, B10_BD, Brushes.Black, New RectangleF(220, i, 50, u), StrF)

                        If .Item(18, y).Value <> "" Then
                            StrF.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(.Item(18, y).Value, B10_BD, Brushes.Black, New RectangleF(5, i + 30, 215, 30), StrF)
                        End If

                        i = i + 30

                        If .Item(15, y).Value <> "" Then
                            StrF.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, y).Value, B10_BD, Brushes.Black, New RectangleF(5, i + 30, 215, 30), StrF)
                            i = i + 30
                        End If

                    Else

                        If .Item(15, y).Value <> "" Then
                            u = 60
                        Else
                            u = 30
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, u))
                        StrF.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(2, y).Value, B12_8_B, Brushes.Black, New RectangleF(5, i, 40, 30), StrF)

                        StrF.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, y).Value, B10_BD, Brushes.Black, New RectangleF(45, i, 175, 30), StrF)
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, u))
                        StrF.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, y).Value, B10_BD, Brushes.Black, New RectangleF(220, i, 50, u), StrF)

                        If .Item(15, y).Value <> "" Then
                            StrF.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, y).Value, B10_BD, Brushes.Black, New RectangleF(5, i + 30, 215, 30), StrF)
                            i = i + 30
                        End If

                    End If

                    i = i + 30

                End If
            Next

            ' The marker value sorts above real stock values in descending order, so the temporary
            ' rows gather at the top and are removed from there; sorting by column 16 then
            ' restores the original line order.
            .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Descending)
            For y = 0 To .RowCount - 1
                If .Item(0, 0).Value = "ZZZZZZZZZZZZZZZZZZZZ" Then
                    .Rows.RemoveAt(0)
                End If
            Next
            .Sort(.Columns(16), System.ComponentModel.ListSortDirection.Ascending)

        End With

        StrF.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, 20))
        ' G is drawn in the Qty column under the last row, beside the copy line.
        e.Graphics.DrawString(G, B12_8_B, Brushes.Black, New RectangleF(220, i, 50, 20), StrF)

        If Send = False Then
            StrF.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Order " & CPay & " Copy", B12_8_B, Brushes.Black, New RectangleF(5, i, 265, 20), StrF)
        Else
            StrF.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " Copy", B12_8_B, Brushes.Black, New RectangleF(5, i, 265, 20), StrF)
        End If

        StrF.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, B12_8_B, Brushes.Black, New RectangleF(5, i + 20, 265, 20), StrF)

        If Note.Text.Trim <> "" Then
            StrF.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note.Text, B12_8, Brushes.Black, New RectangleF(5, i + 40, 265, 40), StrF)
            i = i + 40
        End If

        gStr = ""

        ' The footer lists the order's other sections as "* Also ... *".
        For j = 0 To Sections.Items.Count - 1
            If Sections.Items(j) <> Section Then
                If gStr = "" Then
                    gStr = "* Also " & Sections.Items(j)
                Else
                    gStr = gStr & " - " & Sections.Items(j)
                End If
            End If
        Next

        If gStr <> "" Then
            gStr = gStr & " *"
            e.Graphics.DrawString(gStr, B12_8_B, Brushes.Black, New RectangleF(5, i + 40, 265, 20), StrF)
        End If

        e.HasMorePages = False

    End Sub

#End Region


    ''' <summary>
    ''' Kitchen ticket for one Source (column 4): like PrintPageHandler3 but it matches lines by
    ''' source, marks them PP and shows the salesman instead of the user. Lines already marked P by
    ''' the section pass are still printed here.
    ''' </summary>
    Private Sub PrintPageHandler4(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim drawFont, drawFont2, drawFont3, drawFont4 As Font
        Dim Balance As Double = 0
        Dim HKind As Integer = 0
        Dim HVendor As String = "First"
        drawFont = New Font("Tahoma", 8)
        drawFont2 = New Font("Tahoma", 8, FontStyle.Bold)
        drawFont3 = New Font("Tahoma", 14, FontStyle.Bold)
        drawFont4 = New Font("Tahoma", 10, FontStyle.Bold)
        Dim stringFormat As New StringFormat
        stringFormat.Alignment = StringAlignment.Center
        stringFormat.LineAlignment = StringAlignment.Center
        stringFormat.Trimming = StringTrimming.EllipsisCharacter
        stringFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), drawFont3, Brushes.Black, New RectangleF(5, 60, 265, 20), stringFormat)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), drawFont, Brushes.Black, New RectangleF(5, 80, 265, 15), stringFormat)
        If CheckL16.Checked = True Then e.Graphics.DrawString("*** TAKE AWAY ***", drawFont3, Brushes.Black, New RectangleF(5, 95, 265, 30), stringFormat)
        gStr1 = ""
        For r As Integer = 0 To DG1.RowCount - 1
            If DG1.Item(4, r).Value = Source And DG1.Item(5, r).Value = "PP" Then
                gStr1 = " - Completion"
                Exit For
            End If
        Next
        stringFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("No : " & PayTime.Text & gStr1, drawFont3, Brushes.Black, 20, 130, stringFormat)
        stringFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Source & "*", drawFont2, Brushes.Black, New RectangleF(5, 140, 260, 20), stringFormat)
        stringFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
        e.Graphics.DrawString("Customer : " & Customer.Text, drawFont2, Brushes.Black, New RectangleF(5, 160, 260, 30), stringFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 215, 20))
        stringFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", drawFont2, Brushes.Black, New RectangleF(5, 190, 215, 20), stringFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, 190, 50, 20))
        stringFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", drawFont2, Brushes.Black, New RectangleF(220, 190, 50, 20), stringFormat)
        i = 210
        With DG1
            For r As Integer = 0 To .RowCount - 1
                .Item(16, r).Value = r
            Next
        End With

        With DG1
            For r As Integer = 0 To .RowCount - 1
                ' Gathered lines not yet PP are expanded; each component's Source is read from its
                ' own Stock_A row.
                If .Item(2, r).Value <> "" And CBool(.Item(17, r).Value) And .Item(5, r).Value <> "PP" Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, r).Value & "", "'", "''") & "'", "Stock_A", DS)
                    Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString, "Stock_C", DS)
                    For RRR As Integer = 0 To DS.Tables("Stock_C").Rows.Count - 1
                        DS.Tables("Stock_A").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(RRR).Item("Code").ToString, "'", "''") & "'", "Stock_A", DS)
                        ' Components from this source become temporary rows that also carry the
                        ' source in column 4.
                        If DS.Tables("Stock_A").Rows(0).Item("Source").ToString = Source Then
                            .RowCount = .RowCount + 1
                            .Item(4, r).Value = Val(.Item(4, r).Value) + 1
                            .Item(0, .RowCount - 1).Value = "ZZZZZZZZZZZZZZZZZZZZ"
                            .Item(2, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(RRR).Item("Code").ToString
                            .Item(3, .RowCount - 1).Value = "* " & DS.Tables("Stock_C").Rows(RRR).Item("Name").ToString & " *"
                            .Item(4, .RowCount - 1).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                            .Item(6, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(RRR).Item("Mensure").ToString
                            .Item(7, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(RRR).Item("Color").ToString
                            .Item(8, .RowCount - 1).Value = Val(DS.Tables("Stock_C").Rows(RRR).Item("Qty").ToString) * Val(.Item(8, r).Value)
                            .Item(15, .RowCount - 1).Value = .Item(15, r).Value
                        End If
                    Next

                    ' When all components were sent here the parent is marked PP and its Source is
                    ' read again for column 4.
                    If Val(.Item(4, r).Value) = DS.Tables("Stock_C").Rows.Count Then
                        .Item(5, r).Value = "PP"
                        DS.Tables("Stock_A").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, r).Value & "", "'", "''") & "'", "Stock_A", DS)
                        .Item(4, r).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                    End If

                    DS.Tables("Stock_C").Clear()
                    DS.Tables("Stock_A").Clear()
                End If
            Next
            .Sort(.Columns(7), System.ComponentModel.ListSortDirection.Ascending)
            For r As Integer = 0 To .RowCount - 1
                ' P lines are included, so a line goes to both its section printer and its source
                ' printer, and only PP stops it.
                If .Item(2, r).Value <> "" And .Item(4, r).Value = Source And .Item(5, r).Value <> "PP" Then

                    If .Item(7, r).Value <> HVendor Then
                        If HVendor <> "First" Then i = i + 10
                        HVendor = .Item(7, r).Value
                    End If

                    .Item(5, r).Value = "PP"
                    Balance += Val(.Item(8, r).Value)

                    If Users_Check(27) Then
                        If .Item(15, r).Value <> "" Then
                            HKind = 90
                        Else
                            HKind = 60
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, HKind))
                        stringFormat.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(2, r).Value, drawFont2, Brushes.Black, New RectangleF(5, i, 40, 30), stringFormat)
                        stringFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, r).Value, drawFont4, Brushes.Black, New RectangleF(45, i, 175, 30), stringFormat)

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, HKind))
                        stringFormat.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, r).Value, drawFont4, Brushes.Black, New RectangleF(220, i, 50, HKind), stringFormat)

                        If .Item(18, r).Value <> "" Then
                            stringFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(.Item(18, r).Value, drawFont4, Brushes.Black, New RectangleF(5, i + 30, 215, 30), stringFormat)
                        End If
                        i = i + 30

                        If .Item(15, r).Value <> "" Then
                            stringFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, r).Value, drawFont4, Brushes.Black, New RectangleF(5, i + 30, 215, 30), stringFormat)
                            i = i + 30
                        End If

                    Else

                        If .Item(15, r).Value <> "" Then
                            HKind = 60
                        Else
                            HKind = 30
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, HKind))
                        stringFormat.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(2, r).Value, drawFont2, Brushes.Black, New RectangleF(5, i, 40, 30), stringFormat)
                        stringFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, r).Value, drawFont4, Brushes.Black, New RectangleF(45, i, 175, 30), stringFormat)

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, HKind))
                        stringFormat.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, r).Value, drawFont4, Brushes.Black, New RectangleF(220, i, 50, HKind), stringFormat)
                        If .Item(15, r).Value <> "" Then
                            stringFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, r).Value, drawFont4, Brushes.Black, New RectangleF(5, i + 30, 215, 30), stringFormat)
                            i = i + 30
                        End If

                    End If

                    i = i + 30
                End If
            Next

            ' Same cleanup as in PrintPageHandler3: marker rows come off the top, then the
            ' original order is restored.
            .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Descending)
            For r As Integer = 0 To .RowCount - 1
                If .Item(0, 0).Value = "ZZZZZZZZZZZZZZZZZZZZ" Then
                    .Rows.RemoveAt(0)
                End If
            Next
            .Sort(.Columns(16), System.ComponentModel.ListSortDirection.Ascending)
        End With

        stringFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, 20))
        e.Graphics.DrawString(Balance, drawFont2, Brushes.Black, New RectangleF(220, i, 50, 20), stringFormat)
        If Send = False Then
            stringFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Order " & CPay & " Copy", drawFont2, Brushes.Black, New RectangleF(5, i, 265, 20), stringFormat)
        Else
            stringFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " Copy", drawFont2, Brushes.Black, New RectangleF(5, i, 265, 20), stringFormat)
        End If

        stringFormat.Alignment = StringAlignment.Center
        ' The time line names the salesman, or shows only the time when none is set.
        If SalesMan.Text <> "" Then
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & SalesMan.Text
        Else
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString
        End If
        e.Graphics.DrawString(gStr, drawFont2, Brushes.Black, New RectangleF(5, i + 20, 265, 20), stringFormat)

        If Note.Text.Trim <> "" Then
            stringFormat.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note.Text, drawFont, Brushes.Black, New RectangleF(5, i + 40, 265, 40), stringFormat)
            i = i + 40
        End If

        gStr = ""
        For u As Integer = 0 To Sources.Items.Count - 1
            If Sources.Items(u) <> Source Then
                If gStr = "" Then
                    gStr = "* Also " & Sources.Items(u)
                Else
                    gStr = gStr & " - " & Sources.Items(u)
                End If
            End If
        Next
        If gStr <> "" Then
            gStr = gStr & " *"
            e.Graphics.DrawString(gStr, drawFont2, Brushes.Black, New RectangleF(5, i + 40, 265, 20), stringFormat)
        End If

        e.HasMorePages = False

    End Sub


    ''' <summary>
    ''' Order slip without prices: header as on the receipt, then description, quantity and code per
    ''' line. It increments CPay for saved orders like PrintPageHandler2 and always prints "Order n
    ''' Copy".
    ''' </summary>
    Private Sub PrintPageHandler5(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point

        On Error Resume Next
        Dim Y As Integer, R As Integer
        Dim a8, a7, a9 As Font
        Y = 0
        a8 = New Font("Tahoma", 8)
        a7 = New Font("Tahoma", 8, FontStyle.Bold)
        a9 = New Font("Tahoma", 14, FontStyle.Bold)
        Dim fmt As New StringFormat
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        fmt.Trimming = StringTrimming.EllipsisCharacter
        ' Same logo and header rules as the receipt.
        If File.Exists(Application.StartupPath & "\Logo.Png") Then
            e.Graphics.DrawImage(Image.FromFile(Application.StartupPath & "\Logo.Png"), 70, 5, 135, 100)
            i = 110
        Else
            i = 10
        End If
        fmt.Alignment = StringAlignment.Center
        If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), a9, Brushes.Black, New RectangleF(5, i, 265, 20), fmt)
            i += 20
        End If
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), a8, Brushes.Black, New RectangleF(5, i, 265, 15), fmt)
            i += 15
        End If
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), a8, Brushes.Black, New RectangleF(5, i, 265, 15), fmt)
            i += 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), a8, Brushes.Black, New RectangleF(5, i, 265, 15), fmt)
            i += 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), a8, Brushes.Black, New RectangleF(5, i, 265, 15), fmt)
            i += 15
        End If
        If CheckL16.Checked = True Then
            e.Graphics.DrawString("*** TAKE AWAY ***", a9, Brushes.Black, New RectangleF(5, i, 265, 30), fmt)
            i += 30
        End If

        fmt.Alignment = StringAlignment.Near
        i += 10
        e.Graphics.DrawString("No : " & PayTime.Text, a9, Brushes.Black, 20, i, fmt)
        If PayE = "Cash" Then
            e.Graphics.DrawString("(CASH)", a8, Brushes.Black, 220, i, fmt)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(CREDIT CARD)", a8, Brushes.Black, 180, i, fmt)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(CREDIT)", a8, Brushes.Black, 200, i, fmt)
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 1))
        e.Graphics.DrawString("Customer : " & Customer.Text, a7, Brushes.Black, New RectangleF(5, i + 20, 260, 30), fmt)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 50, 180, 20))
        fmt.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", a7, Brushes.Black, New RectangleF(5, i + 50, 180, 20), fmt)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(185, i + 50, 30, 20))
        fmt.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", a7, Brushes.Black, New RectangleF(185, i + 50, 30, 20), fmt)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(215, i + 50, 55, 20))
        fmt.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Code", a7, Brushes.Black, New RectangleF(215, i + 50, 55, 20), fmt)
        i += 70
        With DG1
            For R = 0 To .RowCount - 1
                If .Item(2, R).Value <> "" Then
                    ' Lines with discount -1 and price 0 are skipped, as on the receipt.
                    If Val(.Item(10, R).Value) = -1 And Val(.Item(12, R).Value) = 0 Then
                    Else
                        If Users_Check(27) = True Then
                            If .Item(15, R).Value <> "" Then
                                Y = 60
                            Else
                                Y = 40
                            End If
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 180, Y))
                            fmt.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, R).Value, a8, Brushes.Black, New RectangleF(5, i, 180, 20), fmt)
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(185, i, 30, Y))
                            fmt.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(8, R).Value, a7, Brushes.Black, New RectangleF(185, i, 30, Y), fmt)
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(215, i, 55, Y))
                            fmt.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(2, R).Value, a7, Brushes.Black, New RectangleF(215, i, 55, Y), fmt)
                            ' With Users_Check(27) the English name is read from Stock_A for each
                            ' row, and DS is cleared after it.
                            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, R).Value), "'", "''") & "'", "Stock_A", DS)
                            If DS.Tables("Stock_A").Rows.Count > 0 Then
                                fmt.Alignment = StringAlignment.Far
                                e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0).Item("NameE").ToString, a8, Brushes.Black, New RectangleF(5, i + 20, 180, 20), fmt)
                            End If
                            DS.Clear()
                            i += 20
                            If .Item(15, R).Value <> "" Then
                                fmt.Alignment = StringAlignment.Near
                                e.Graphics.DrawString(.Item(15, R).Value, a8, Brushes.Black, New RectangleF(5, i + 20, 180, 20), fmt)
                                i += 20
                            End If
                        Else
                            If .Item(15, R).Value <> "" Then
                                Y = 40
                            Else
                                Y = 20
                            End If
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 180, Y))
                            fmt.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, R).Value, a8, Brushes.Black, New RectangleF(5, i, 180, 20), fmt)
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(185, i, 30, Y))
                            fmt.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(8, R).Value, a7, Brushes.Black, New RectangleF(185, i, 30, Y), fmt)
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(215, i, 55, Y))
                            fmt.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(2, R).Value, a7, Brushes.Black, New RectangleF(215, i, 55, Y), fmt)
                            If .Item(15, R).Value <> "" Then
                                fmt.Alignment = StringAlignment.Near
                                e.Graphics.DrawString(.Item(15, R).Value, a8, Brushes.Black, New RectangleF(5, i + 20, 180, 20), fmt)
                                i += 20
                            End If
                        End If
                        i += 20
                    End If
                End If
            Next
        End With
        If NumRec <> 0 Then
            CPay += 1
            Data_UpDate("Stock_F", "[CPay] = " & CPay, " Where [Number] = " & NumRec)
        End If
        fmt.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Order " & CPay & " Copy", a7, Brushes.Black, New RectangleF(5, i, 265, 20), fmt)
        fmt.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, a7, Brushes.Black, New RectangleF(5, i + 20, 265, 20), fmt)
        i += 40
        If Note.Text.Trim <> "" Then
            fmt.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note.Text, a8, Brushes.Black, New RectangleF(5, i, 265, 40), fmt)
            i += 40
        End If
        fmt.Alignment = StringAlignment.Center
        For Y = 0 To 4
            If Users_ACC_T_Users_Footer(Y) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(Y), a8, Brushes.Black, New RectangleF(5, i, 265, 15), fmt)
                i += 15
            End If
        Next
        e.HasMorePages = False

    End Sub
    ''' <summary>
    ''' Cancel ticket for one Section: shop name, invoice number, customer, section, "Cancel Order"
    ''' and the time with the salesman.
    ''' </summary>
    Private Sub PrintPageHandler6(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point

        On Error Resume Next
        Dim a8, a7, a9 As Font
        a8 = New Font("Tahoma", 8)
        a7 = New Font("Tahoma", 8, FontStyle.Bold)
        a9 = New Font("Tahoma", 14, FontStyle.Bold)
        Dim fmt As New StringFormat
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        fmt.Trimming = StringTrimming.EllipsisCharacter
        fmt.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), a9, Brushes.Black, New RectangleF(5, 60, 265, 20), fmt)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), a8, Brushes.Black, New RectangleF(5, 80, 265, 15), fmt)
        fmt.Alignment = StringAlignment.Near
        ' Without an invoice number, PayTime is printed instead.
        If NumInv.Text = "" Then
            e.Graphics.DrawString("Invoice No : " & PayTime.Text, a9, Brushes.Black, 20, 100, fmt)
        Else
            e.Graphics.DrawString("Invoice No : " & NumInv.Text, a9, Brushes.Black, 20, 100, fmt)
        End If
        e.Graphics.DrawString("Customer : " & Customer.Text, a9, Brushes.Black, 20, 130, fmt)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
        fmt.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Section & "*", a7, Brushes.Black, New RectangleF(5, 160, 260, 30), fmt)
        fmt.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Cancel Order", a7, Brushes.Black, New RectangleF(5, 160, 260, 30), fmt)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 265, 1))
        fmt.Alignment = StringAlignment.Center
        If SalesMan.Text <> "" Then
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & SalesMan.Text
        Else
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString
        End If
        e.Graphics.DrawString(gStr, a7, Brushes.Black, New RectangleF(5, 190, 265, 20), fmt)
        e.HasMorePages = False

    End Sub
    ''' <summary>
    ''' Holds the current lines: copies every line with a code into OldDG, clears DG1, appends 50
    ''' blank rows and turns the button yellow. The next SS_Save inserts the held lines back at the
    ''' top of DG1; Fill_Card drops them.
    ''' </summary>
    Private Sub CmdAddOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddOrder.Click

        On Error Resume Next
        Dim R As Integer, J As Integer
        With OldDG
            For R = 0 To DG1.RowCount - 1
                If DG1.Item(2, R).Value <> "" Then
                    .RowCount += 1
                    CmdAddOrder.BackColor = Color.Yellow
                    .Item(0, .RowCount - 1).Value = DG1.Item(0, R).Value
                    .Item(1, .RowCount - 1).Value = DG1.Item(1, R).Value
                    .Item(2, .RowCount - 1).Value = DG1.Item(2, R).Value
                    .Item(3, .RowCount - 1).Value = DG1.Item(3, R).Value
                    .Item(4, .RowCount - 1).Value = DG1.Item(4, R).Value
                    .Item(5, .RowCount - 1).Value = DG1.Item(5, R).Value
                    .Item(6, .RowCount - 1).Value = DG1.Item(6, R).Value
                    .Item(7, .RowCount - 1).Value = DG1.Item(7, R).Value
                    .Item(8, .RowCount - 1).Value = DG1.Item(8, R).Value
                    .Item(9, .RowCount - 1).Value = DG1.Item(9, R).Value
                    .Item(10, .RowCount - 1).Value = DG1.Item(10, R).Value
                    .Item(11, .RowCount - 1).Value = DG1.Item(11, R).Value
                    .Item(12, .RowCount - 1).Value = DG1.Item(12, R).Value
                    .Item(13, .RowCount - 1).Value = DG1.Item(13, R).Value
                    .Item(14, .RowCount - 1).Value = DG1.Item(14, R).Value
                    .Item(15, .RowCount - 1).Value = DG1.Item(15, R).Value
                    .Item(17, .RowCount - 1).Value = DG1.Item(17, R).Value
                    .Item(18, .RowCount - 1).Value = DG1.Item(18, R).Value
                    .Item(19, .RowCount - 1).Value = DG1.Item(19, R).Value
                End If
            Next
            For J = 0 To DG1.RowCount - 1
                DG1.Rows.RemoveAt(0)
            Next
            DG1.RowCount += 50
            SumNumbers()
        End With

    End Sub

    ''' <summary>
    ''' Opens the draft list FrmSME1 for document code 9; the chosen record comes back in the global
    ''' T_NumRec.
    ''' </summary>
    Private Sub CmdDraftList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDraftList.Click

        Dim F18 As New FrmSME1
        F18.CodeInv = 9
        F18.tFoFo = 0
        If F18.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            ' Draft editing follows Users_CheckL(102), though Fill_Card sets it True for any
            ' record that is not posted.
            New_Edit(18) = Users_CheckL(102)
            ' dano is cleared so nothing is recomputed while Fill_Card loads.
            dano = False
            NumRec = T_NumRec
            Fill_Card()
        End If

    End Sub

    ''' <summary>
    ''' Opens the posted-invoice list FrmSME2 for document code 9.
    ''' </summary>
    Private Sub CmdInvList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInvList.Click

        Dim F18 As New FrmSME2
        F18.CodeInv = 9
        If F18.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            ' Reopened posted invoices are editable only when ELVIZA22 is set.
            New_Edit(18) = ELVIZA22
            dano = False
            NumRec = T_NumRec
            Fill_Card()
        End If

    End Sub

    ''' <summary>
    ''' Same rounding as the cash button, without saving; the adjustment stays in Payment for
    ''' SumNumbers.
    ''' </summary>
    Private Sub CmdRound_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRound.Click
        If Audit.Checked = False Then
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
        End If

        Payment = Math.Round((Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text)), Users_Digits)

        If Audit.Checked = False Then
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Opens the cash drawer through OpenCashdrawer when the setting is "Printer"; otherwise it
    ''' writes "o" to the serial port the setting names, and port errors are swallowed.
    ''' </summary>
    Private Sub CmdCashDrawer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCashDrawer.Click
        If Users_ACC_T_NumDoc1 = "Printer" Then
            OpenCashdrawer()
        ElseIf Users_ACC_T_NumDoc1 <> "" Then
            Try
                Dim sp As New System.IO.Ports.SerialPort
                sp.PortName = Users_ACC_T_NumDoc1
                sp.Open()
                sp.Write("o")
                sp.Close()
                sp.Dispose()
            Catch ex As Exception
            End Try
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Closes the form. With Users_Check(12) a saved order is saved automatically and a new one
    ''' closes directly; with Users_Check(3) the user chooses Yes (save), No (discard) or Cancel. A
    ''' refused save leaves Ok False and the form open.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim Mg As Integer
        If CmdCash.Enabled = True And Users_Check(12) = True And NumRec <> 0 Then
            Ok = True
            S_Save(False, True)
            If Ok = True Then
                Me.Close()
            End If
        ElseIf Users_Check(12) = True And NumRec = 0 Then
            Me.Close()
        ElseIf CmdCash.Enabled = True And Users_Check(3) = True Then
            Mg = MsgBox(LMessage(17), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle)
            If Mg = MsgBoxResult.Cancel Then
                Exit Sub
            Else
                Ok = True
                Me.Cursor = Cursors.WaitCursor
                If Mg = MsgBoxResult.Yes Then S_Save(False, True)
                Me.Cursor = Cursors.Default
                If Ok = True Then
                    Me.Close()
                End If
            End If
        Else
            Me.Close()
        End If
    End Sub

    ' sender is an Object so AddressOf ButtonHandler fits EventHandler as it is; converting to a Button
    ' parameter needs a lambda, which VB refuses in the On Error Resume Next subs that add it.
    Sub ButtonHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Dispatches on the Name set when the button was built: a main group opens its subgroups,
        ' Return goes back to the main groups, a subgroup shows its items, and an item adds one
        ' unit when New_Edit(18) allows. Every button in that panel first gets its Tag colour
        ' back, then the clicked one is highlighted.
        Dim xButton As Button, cDefaultColor As Color
        If sender.Name = "btn_Main_Group" Then
            For Each xButton In Panel2.Controls
                xButton.BackColor = xButton.Tag
            Next
            sender.BackColor = Color.Cyan
            Read_Groups(sender.Text)
            GroupBox4.Text = " " & sender.Text & " "
        ElseIf sender.Name = "btn_Return" Then
            For Each xButton In Panel2.Controls
                xButton.BackColor = xButton.Tag
            Next
            sender.BackColor = Color.Cyan
            Read_Main_Groups()
            GroupBox4.Text = " Products "
        ElseIf sender.Name = "btn_Group" Then
            For Each xButton In Panel2.Controls
                xButton.BackColor = xButton.Tag
            Next
            sender.BackColor = Color.Cyan
            Read_Items(sender.Text)
            GroupBox4.Text = " " & sender.Text & " "
        ElseIf sender.Name = "btn_Item" And New_Edit(18) = True Then
            For Each xButton In Panel1.Controls
                xButton.BackColor = xButton.Tag
            Next
            sender.BackColor = Color.Yellow

            ' The item is read by the Stock_A Number kept in TabIndex, and Add_To_DG1 takes it
            ' from DS.
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & sender.TabIndex, "Stock_A", DS)
            ' Not a scale item, so Add_To_DG1 may merge it into an existing line.
            Is_Scale = False
            Add_To_DG1()
            DS.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Form shortcuts: F10 cash, Alt+Z draft, F9 new order, Alt+C receipt reprint, Alt+S rounding,
    ''' Alt+X cash drawer, Alt+D exit with save rules, F11 find next, F12 exit.
    ''' </summary>
    Private Sub FrmSNE2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim sp As System.IO.Ports.SerialPort
        Dim Mg As Integer
        Dim iCol, iRow, Col, Row As Integer

        ' Each shortcut checks its button's Enabled state, so the permissions applied by Garsarex
        ' hold for the keys too.
        If e.KeyCode = Keys.F10 And CmdCash.Enabled = True Then
            CmdCashs()
        ElseIf e.Alt And e.KeyCode = Keys.Z And CmdDraftSave.Enabled = True Then
            CmdDraftSaves()
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled = True Then
            ' Focus plus a sent Enter runs the button's own click handler.
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.Alt And e.KeyCode = Keys.C And CmdPrint1.Enabled = True Then
            Dim SaveDoc As New Printing.PrintDocument
            tColor = "0"
            tMensure = "0"
            SaveDoc.PrinterSettings.PrinterName = Users_Text01
            AddHandler SaveDoc.PrintPage, AddressOf PrintPageHandler2
            SaveDoc.Print()
            RemoveHandler SaveDoc.PrintPage, AddressOf PrintPageHandler2
            BBarCode.Focus()
        ElseIf e.Alt And e.KeyCode = Keys.S And CmdRound.Enabled = True And CmdRound.Visible = True Then
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If

            Payment = Math.Round((Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text)), Users_Digits)

            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
            BBarCode.Focus()
        ElseIf e.Alt And e.KeyCode = Keys.X Then
            ' Same drawer logic as CmdCashDrawer.
            If Users_ACC_T_NumDoc1 = "Printer" Then
                OpenCashdrawer()
            ElseIf Users_ACC_T_NumDoc1 <> "" Then
                Try
                    sp = New System.IO.Ports.SerialPort
                    sp.PortName = Users_ACC_T_NumDoc1
                    sp.Open()
                    sp.Write("o")
                    sp.Close()
                    sp.Dispose()
                Catch ex As Exception
                End Try
            End If
            BBarCode.Focus()

        ElseIf e.Alt And e.KeyCode = Keys.D Then
            ' Same exit rules as CmdExit.
            If CmdCash.Enabled = True And Users_Check(12) = True And NumRec <> 0 Then
                Ok = True
                S_Save(False, True)
                If Ok = True Then
                    Me.Close()
                End If
            ElseIf Users_Check(12) = True And NumRec = 0 Then
                Me.Close()
            ElseIf CmdCash.Enabled = True And Users_Check(3) = True Then
                Mg = MsgBox(LMessage(17), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle)
                If Mg = MsgBoxResult.Cancel Then
                    Exit Sub
                Else
                    Ok = True
                    Me.Cursor = Cursors.WaitCursor
                    If Mg = MsgBoxResult.Yes Then S_Save(False, True)
                    Me.Cursor = Cursors.Default
                    If Ok = True Then
                        Me.Close()
                    End If
                End If
            Else
                Me.Close()
            End If
            BBarCode.Focus()

        ElseIf e.KeyCode = Keys.F11 And SFind <> "" Then
            ' Same search as CmdFind, starting after the current cell.
            iCol = DG1.CurrentCell.ColumnIndex + 1
            iRow = DG1.CurrentRow.Index
            For Row = iRow To DG1.RowCount - 1
                For Col = iCol To DG1.ColumnCount - 1
                    If Not DG1.Columns(Col).Visible Then Continue For
                    Ok = (InStr(DG1.Rows(Row).Cells(Col).FormattedValue, SFind) <> 0)
                    If Ok = True Then
                        DG1.Rows(Row).Cells(Col).Selected = True
                        DG1.Focus()
                        Exit Sub
                    End If
                Next
                iCol = 0
            Next
        ElseIf e.KeyCode = Keys.F12 Then
            ' F12 presses the exit button the same way F9 presses New.
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub

    ''' <summary>
    ''' Loads the order named by the global T_NumRec (0 for a new one), lays out the screen, then
    ''' fills the order.
    ''' </summary>
    Private Sub FrmSNE2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' dano stays False until Fill_Card has loaded the fields.
        dano = False

        NumRec = T_NumRec
        Read_Text(SalesMan, "Stock_F", "SalesMan")
        SFind = ""
        Auto_Size()

        Fill_Card()
    End Sub

    ''' <summary>
    ''' Shuts the pole display and returns the second screen to its idle size.
    ''' </summary>
    Private Sub FrmSNE2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Close_Pole()

        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
            Second_Screen.Set_Size(0)
        End If
    End Sub

    ''' <summary>
    ''' Switching between VAT-inclusive and VAT-exclusive prices recomputes all totals.
    ''' </summary>
    Private Sub Audit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.CheckedChanged
        SumNumbers()
    End Sub

    ''' <summary>
    ''' Manual edits of discount, VAT or extra amount recompute the net; dano is False while
    ''' SumNumbers writes these boxes itself, which stops the loop.
    ''' </summary>
    Private Sub SolH_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolH.TextChanged, MVAT.TextChanged, SolOther.TextChanged
        If dano = True Then SumNumbers()
    End Sub

    ''' <summary>
    ''' Adds the item in row 0 of DS table Stock_A to the grid. A normal item adds one unit, or
    ''' minus one when CheckBox1 is checked, to an unprinted line with the same code and no note;
    ''' otherwise it goes on a new row after the last line with a code. Scale items always get a new
    ''' row, with weight or price from the barcode.
    ''' </summary>
    Private Sub Add_To_DG1()
        On Error Resume Next
        Dim k As Integer, xDataGrid As DataGridView

        xDataGrid = DG1
        ' An empty grid gets one row so CurrentRow exists.
        If xDataGrid.RowCount = 0 Then xDataGrid.Rows.Insert(0)

        If DS.Tables("Stock_A").Rows.Count > 0 Then
            xDataGrid.Focus()
            i = xDataGrid.CurrentRow.Index
            Ok = False
            If Is_Scale = False Then
                For k = 0 To xDataGrid.RowCount - 1
                    ' i follows the last scanned row with a code, so a new line goes right after
                    ' the filled lines rather than at the cursor.
                    If xDataGrid.Item(2, k).Value <> "" Then i = k
                    ' Lines marked P or PP were already printed and get no more units; a line with
                    ' a note is kept separate too.
                    If xDataGrid.Item(5, k).Value <> "P" And xDataGrid.Item(5, k).Value <> "PP" And xDataGrid.Item(2, k).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString And xDataGrid.Item(15, k).Value = "" Then
                        j = k
                        Ok = True
                        Exit For
                    End If
                Next k
            End If
            If Ok = True Then
                If CheckBox1.Checked = True Then
                    xDataGrid.Item(8, j).Value = Val(xDataGrid.Item(8, j).Value) - 1
                Else
                    xDataGrid.Item(8, j).Value = Val(xDataGrid.Item(8, j).Value) + 1
                End If
                ' The merged line is made current so Sum_Qty reprices it, then the cursor goes
                ' back to row i.
                xDataGrid.CurrentCell = xDataGrid.Rows(j).Cells(8)
                Sum_Qty(xDataGrid.CurrentCell.ColumnIndex, xDataGrid.CurrentRow.Index)
                xDataGrid.CurrentCell = xDataGrid.Rows(i).Cells(8)
                i = j
            Else
                ' If row i already holds an item, a row is inserted below it.
                If xDataGrid.Item(2, i).Value <> "" Then
                    i = i + 1
                    xDataGrid.Rows.Insert(i)
                End If
                xDataGrid.CurrentCell = xDataGrid.Rows(i).Cells(8)
                If xDataGrid.Item(0, i).Value = "" Then xDataGrid.Item(0, i).Value = Users_Stock
                xDataGrid.Item(1, i).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                xDataGrid.Item(2, i).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                xDataGrid.Item(3, i).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                xDataGrid.Item(4, i).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                    xDataGrid.Item(9, i).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                Else
                    xDataGrid.Item(9, i).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                End If
                xDataGrid.Item(6, i).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                xDataGrid.Item(7, i).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                xDataGrid.Item(10, i).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                xDataGrid.Item(11, i).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                xDataGrid.Item(12, i).Value = Get_UPrice(xDataGrid.Item(2, i).Value, SCode, xDataGrid.Item(9, i).Value, TSale.Text, SolM, SMoney, True)
                xDataGrid.Item(17, i).Value = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)
                xDataGrid.Item(18, i).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                xDataGrid.Item(19, i).Value = DS.Tables("Stock_A").Rows(0).Item("GNum").ToString
                If CheckBox1.Checked = True Then
                    xDataGrid.Item(8, i).Value = -1
                Else
                    xDataGrid.Item(8, i).Value = 1
                End If
                If Is_Scale = True Then
                    ' Weight barcode without a price: the quantity becomes the weight BarCode_Kg.
                    If Val(BarCode_Price) = 0 Then
                        xDataGrid.Item(8, i).Value = Val(xDataGrid.Item(8, i).Value) * Val(BarCode_Kg)
                    Else
                        ' Price barcode for an item without a price: the barcode price becomes the
                        ' unit price and the total.
                        If Val(xDataGrid.Item(12, i).Value) = 0 Then
                            xDataGrid.Item(12, i).Value = Val(BarCode_Price)
                            xDataGrid.Item(13, i).Value = Val(BarCode_Price)
                        Else
                            ' Price barcode for a priced item: the quantity is barcode price over
                            ' unit price, to three decimals, so 7.50 over 5.00 gives 1.5.
                            xDataGrid.Item(8, i).Value = Val(xDataGrid.Item(8, i).Value) * Math.Round(Val(BarCode_Price) / Val(xDataGrid.Item(12, i).Value), 3)
                        End If
                    End If
                End If
                ' Column 8 is current, so Sum_Qty recomputes the total from quantity and price.
                Sum_Qty(xDataGrid.CurrentCell.ColumnIndex, xDataGrid.CurrentRow.Index)
            End If
        End If
        BBarCode.Focus()
        xDataGrid = Nothing
    End Sub

    ''' <summary>
    ''' Enter in the barcode box: Check_Scale_BarCode may rewrite the text, then the item is found
    ''' by exact Serial1, Serial2, Code, NameA or NameE; the first match is added, and no match
    ''' plays Beep.Wav.
    ''' </summary>
    Private Sub BBarCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BBarCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And BBarCode.Text <> "" Then
            BBarCode.Text = Check_Scale_BarCode(BBarCode.Text)
            Dim sBarCode As String = Replace(BBarCode.Text, "'", "''")

            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Serial1] = '" & sBarCode & "' Or [Serial2] = '" & sBarCode & "' Or [Code] = '" & sBarCode & "' Or [NameA] = '" & sBarCode & "' Or [NameE] = '" & sBarCode & "'", "Stock_A", DS)

            If DS.Tables("Stock_A").Rows.Count > 0 Then
                Add_To_DG1()
            Else
                My.Computer.Audio.Play(Application.StartupPath & "\Beep.Wav", AudioPlayMode.Background)
            End If
            DS.Clear()
            ' The box is emptied for the next scan.
            BBarCode.Text = ""
            BBarCode.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter moves to the next field in tab order.
    ''' </summary>
    Private Sub NumInv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SDate.KeyDown, NumInv.KeyDown, Customer.KeyDown, SName.KeyDown, SalesMan.KeyDown, SolH.KeyDown, MVAT.KeyDown, SolOther.KeyDown
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub

    ''' <summary>
    ''' Keys in the overlay text editor: Enter commits and moves to the next visible column,
    ''' wrapping from the last column to the name column of the next row; Up and Down commit and
    ''' move a row; Escape discards.
    ''' </summary>
    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                If LastCol < DG1.ColumnCount - 1 Then
                    i = DG1.CurrentCell.ColumnIndex
                    Do While i < DG1.ColumnCount - 1
                        i = i + 1
                        If DG1.Columns(i).Visible = True Then
                            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                            Exit Do
                        End If
                    Loop

                    If i = DG1.ColumnCount - 1 Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        ' The next row takes the stock value (column 0) of the row just finished
                        ' when it has none.
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                Else
                    If DG1.CurrentRow.Index + 1 <> DG1.RowCount Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                End If
            ' Escape hides the editor without writing its value.
            Case Keys.Escape
                bDoNotEdit = False
                Text1.Visible = False
                DG1.Focus()
            ' Up and Down commit first, then forward the arrow to the grid.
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
    ''' Same Enter and Escape handling for the note combo, without Up and Down.
    ''' </summary>
    Private Sub ACombo1_KeyDown(ByVal sender As Object, _
         ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                Call PSetCellValue(LastCol, LastRow)
                Me.DG1.Focus()
                If LastCol < DG1.ColumnCount - 1 Then
                    i = Me.DG1.CurrentCell.ColumnIndex
                    Do Until i >= DG1.ColumnCount - 1
                        i = i + 1
                        If Me.DG1.Columns(i).Visible Then
                            Me.DG1.CurrentCell = Me.DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                            Exit Do
                        End If
                    Loop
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
            Case Keys.Escape
                bDoNotEdit = False
                ACombo1.Visible = False
                Me.DG1.Focus()
        End Select
    End Sub
    ''' <summary>
    ''' Grid keys: F2 edits the cell, Insert adds a blank row below, F4 opens the item picker on the
    ''' name column or the note list on the note column, and Enter moves like the editors' Enter.
    ''' </summary>
    Private Sub DG1_KeyDown(ByVal sender As Object, _
         ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG1.KeyDown
        On Error Resume Next
        If DG1.RowCount <= 0 Then Exit Sub
        If e.KeyCode = Keys.F2 Then
            ' Chr(Keys.F2) is character 113, which pEditGrid treats as the edit-with-value key.
            pEditGrid(Chr(e.KeyCode), DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
        ElseIf e.KeyCode = Keys.Insert Then
            DG1.Rows.Insert(DG1.CurrentRow.Index + 1)
            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
            SumNumbers()
        ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 3 Then
            Call Activation_FrmBL1("", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
        ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 15 Then
            If Users_Check(36) Then
                Call Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 9")
            End If
            Call Activation_Item(1)
            ACombo1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.Enter Then
            ' The key is suppressed so the grid's own Enter does not also move a row down.
            e.SuppressKeyPress = True
            If DG1.CurrentCell.ColumnIndex < DG1.ColumnCount - 1 Then
                i = Me.DG1.CurrentCell.ColumnIndex
                Do Until i >= DG1.ColumnCount - 1
                    i = i + 1
                    If Me.DG1.Columns(i).Visible Then
                        Me.DG1.CurrentCell = Me.DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                        Exit Do
                    End If
                Loop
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
    End Sub
    ''' <summary>
    ''' Double-click on the name column opens the item picker; on the note column, the note list.
    ''' </summary>
    Private Sub DG1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellDoubleClick
        If DG1.CurrentCell.ColumnIndex = 3 Then
            Call Activation_FrmBL1("", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
        ElseIf DG1.CurrentCell.ColumnIndex = 15 Then
            If Users_Check(36) Then
                Call Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 9")
            End If
            Call Activation_Item(1)
            ACombo1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value
        End If
    End Sub
    ''' <summary>
    ''' A click in the grid commits an open editor first.
    ''' </summary>
    Private Sub DG1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellClick
        If bDoNotEdit Then
            Call PSetCellValue(LastCol, LastRow)
        End If
    End Sub
    ''' <summary>
    ''' Each typed character goes to pEditGrid, which opens the editor and replays the character
    ''' into it.
    ''' </summary>
    Private Sub DG1_KeyPress(ByVal sender As Object, _
         ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG1.KeyPress
        pEditGrid(e.KeyChar, DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
    End Sub
    Private Sub DG1_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG1.CellFormatting
        DG1.DefaultCellStyle.BackColor = Color.PowderBlue
        DG1.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' Apostrophes typed into these text fields are discarded.
    ''' </summary>
    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress, NumInv.KeyPress, Customer.KeyPress, SName.KeyPress, SalesMan.KeyPress, Note.KeyPress
        If e.KeyChar = "'" Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' The amount boxes accept only backspace, minus, the decimal point and digits; And binds
    ''' tighter than Or, so the digit range is one test.
    ''' </summary>
    Private Sub SolH_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MVAT.KeyPress, SolH.KeyPress, SolOther.KeyPress
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57 Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    Private Sub Label18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label18.Click
        On Error Resume Next
        Dim F As New FrmKey
        F.Text1.MaxLength = 50
        F.Text1.Text = SalesMan.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SalesMan.Text = F.Text1.Text
        End If
        BBarCode.Focus()
    End Sub
    Private Sub Label17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label17.Click
        On Error Resume Next
        Dim F As New FrmKey
        F.Text1.MaxLength = 255
        F.Text1.Text = Note.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Note.Text = F.Text1.Text
        End If
        BBarCode.Focus()
    End Sub
    ''' <summary>
    ''' Discount dialog: without the percent mark (Label1 empty) the value is an amount put into
    ''' SolH; with it, a percentage kept in Discount; a '-' in Label2 makes it negative. Discount is
    ''' zeroed before SolH is written because that write triggers SumNumbers, which would otherwise
    ''' replace the amount from the old percentage. Rounding is dropped.
    ''' </summary>
    Private Sub Label20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label20.Click
        On Error Resume Next
        If Users_EmpChk(90) = False Then Exit Sub
        Dim F As New FrmCalc
        If Val(SolH.Text) < 0 Then
            F.Label2.Text = "-"
        Else
            F.Label2.Text = ""
        End If
        F.Label1.Text = ""
        F.Text1.Text = SolH.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Discount = 0
            Payment = 0
            If F.Label1.Text = "" Then
                If F.Label2.Text = "" Then
                    SolH.Text = Val(F.Text1.Text)
                Else
                    SolH.Text = -Val(F.Text1.Text)
                End If
            Else
                If F.Label2.Text = "" Then
                    Discount = Val(F.Text1.Text)
                Else
                    Discount = -Val(F.Text1.Text)
                End If
                ' Example: 10 percent of a 200 total gives 20; SumNumbers later recomputes it from
                ' the rows that take discount.
                If Discount <> 0 Then SolH.Text = Math.Round(Val(Total.Text) * Discount / 100, Users_Digits)
            End If
        End If
        BBarCode.Focus()
    End Sub
    ''' <summary>
    ''' VAT dialog: an amount, or a percent of Total, with the sign from Label2; rounding is dropped
    ''' and the write triggers SumNumbers.
    ''' </summary>
    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        On Error Resume Next
        If Users_EmpChk(90) = False Then Exit Sub
        Dim F As New FrmCalc
        If Val(MVAT.Text) < 0 Then
            F.Label2.Text = "-"
        Else
            F.Label2.Text = ""
        End If
        F.Label1.Text = ""
        F.Text1.Text = MVAT.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Payment = 0
            If F.Label1.Text = "" Then
                If F.Label2.Text = "" Then
                    MVAT.Text = Val(F.Text1.Text)
                Else
                    MVAT.Text = -Val(F.Text1.Text)
                End If
            Else
                If F.Label2.Text = "" Then
                    MVAT.Text = Math.Round(Val(Total.Text) * Val(F.Text1.Text) / 100, Users_Digits)
                Else
                    MVAT.Text = -Math.Round(Val(Total.Text) * Val(F.Text1.Text) / 100, Users_Digits)
                End If
            End If
        End If
        BBarCode.Focus()
    End Sub
    ''' <summary>
    ''' Extra amount dialog: sets SolOther with its sign; the write triggers SumNumbers.
    ''' </summary>
    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click
        On Error Resume Next
        If Users_EmpChk(90) = False Then Exit Sub
        Dim F As New FrmCalc
        If Val(SolOther.Text) < 0 Then
            F.Label2.Text = "-"
        Else
            F.Label2.Text = ""
        End If
        F.Label1.Text = ""
        F.Text1.Text = SolOther.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If F.Label2.Text = "" Then
                SolOther.Text = Val(F.Text1.Text)
            Else
                SolOther.Text = -Val(F.Text1.Text)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Typing a customer name by hand unlinks the customer record by clearing NCustomer and CCode.
    ''' </summary>
    Private Sub Label8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label8.Click
        On Error Resume Next
        Dim F As New FrmKey
        F.Text1.MaxLength = 255
        F.Text1.Text = Customer.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            NCustomer = 0
            CCode = ""
            Customer.Text = F.Text1.Text
        End If
        BBarCode.Focus()
    End Sub
    ''' <summary>
    ''' VIP lookup by Code or Identity in ACC_B: a match sets Pay, the discount percent from KindR
    ''' and the customer name; no match clears the VIP, its discount and SolH. Empty input does
    ''' nothing.
    ''' </summary>
    Private Sub GroupBox3_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GroupBox3.MouseDoubleClick
        On Error Resume Next
        Dim F As New FrmKey
        F.Text1.MaxLength = 25
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If F.Text1.Text = "" Then Exit Sub
            Call Read_To_DataSet("SELECT * FROM [ACC_B] Where [Code] = '" & Replace(F.Text1.Text, "'", "''") & "' Or [Identity] = '" & Replace(F.Text1.Text, "'", "''") & "'", "ACC_B", DS)
            If DS.Tables("ACC_B").Rows.Count > 0 Then
                Pay = DS.Tables("ACC_B").Rows(0).Item("Number").ToString
                Discount = Val(DS.Tables("ACC_B").Rows(0).Item("KindR").ToString)
                GroupBox3.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
                Customer.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
            Else
                Pay = 0
                Discount = 0
                SolH.Text = 0
                GroupBox3.Text = " VIP "
                Customer.Text = ""
            End If
            DS.Tables("ACC_B").Clear()
            Call SumNumbers()
        End If
    End Sub
    ''' <summary>
    ''' After FrmZNE1 closes, the group buttons are rebuilt from Stock_W as it is now.
    ''' </summary>
    Private Sub GroupBox1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GroupBox1.MouseDoubleClick
        Dim F As New FrmZNE1
        F.ShowDialog(Me)
        For j As Integer = 0 To GroupList.Count - 1
            GroupList(j).Dispose()
        Next
        GroupList.Clear()
        Call Read_Main_Groups()
    End Sub
End Class
