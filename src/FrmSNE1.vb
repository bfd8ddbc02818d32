' Runs an eat-in point-of-sale order screen. Menu buttons built from Stock_W and Stock_A, or
' scanned barcodes, add lines to the DG1 grid, and SumNumbers turns the lines into total,
' discount, VAT, extra charges and net amount. Fill_Card loads an order header from Stock_F, or
' prepares a new one for the chosen table, and Ref loads its lines from Stock_G; S_Save and
' SS_Save write both back and update stock, while Save adds the payment dialog and receipt
' printing. Kitchen tickets are printed per section and per source by PrintPageHandler3 and
' PrintPageHandler5, which mark printed lines "P" or "PP" in column 5 so later tickets carry only
' new lines. Form fields such as NumRec, Send, PayE, dano and the shared DataSet DS carry state
' between these steps, and dano must stay False while values are loaded.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports MySql.Data.MySqlClient
Imports ADODB
Imports System.Management
Imports Microsoft.SqlServer.Management.Smo
Imports Analog
Imports System.Math
Imports MySqlBackup
Imports System.Data.SqlClient
Imports System.Data
Imports System.Data.OleDb
#Region "Imports"
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft
Imports System.IO.Ports
#End Region
Imports System.Drawing.Printing
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.IO
Imports System.Data.SQLite
Imports MySql.Data
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSNE1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are disposed only on an explicit Dispose call, not from the finalizer;
            ' the Finally block runs MyBase.Dispose even when that throws.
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
    ''' Declared WithEvents so that CmdCancel_Click can bind to it with Handles.
    ''' </summary>
    Friend WithEvents CmdCancel As System.Windows.Forms.Button

    ''' <summary>
    ''' Row number in ACC_X of the table the order belongs to. It is copied from the global FoFo
    ''' after the table picker and from the saved header's NCustomer when an order is loaded, and
    ''' Fill_Card uses it to read the table name and persons count for a new order.
    ''' </summary>
    Dim tFoFo As Integer
    ''' <summary>
    ''' One DataSet shared by every query in the form. Each Read_To_DataSet call targets a named
    ''' table in it, and the code clears that table, or the whole set, after use, so the next query
    ''' into the same table does not start with old rows.
    ''' </summary>
    Dim DS As DataSet = New DataSet
    ''' <summary>
    ''' Number of the chosen VIP row in ACC_B, or 0 when there is none; it is saved in Stock_F, read
    ''' by Read_Customer_VIP and printed on the receipt.
    ''' </summary>
    Dim Pay As Integer = 0
    ''' <summary>
    ''' Count of receipts printed for this order; PrintPageHandler2 raises and stores it, and every
    ''' ticket prints it as the copy number.
    ''' </summary>
    Dim CPay As Integer = 0
    ''' <summary>
    ''' Last search text from CmdFind; F11 reuses it to find the next match.
    ''' </summary>
    Dim SFind As String = ""
    ''' <summary>
    ''' Account code of the sale. S_Save refuses to save while it is empty and uses it to read
    ''' NumCode and SName from ACC_A; prices come from Get_UPrice with this code.
    ''' </summary>
    Dim SCode As String = ""
    ''' <summary>
    ''' Name of the section whose ticket is being printed; it is set before each Print call so
    ''' PrintPageHandler3, 4 and 6 pick the grid lines with that value in column 6.
    ''' </summary>
    Dim Section As String
    ''' <summary>
    ''' Name of the source whose ticket is being printed; PrintPageHandler5 picks the lines with
    ''' that value in column 4.
    ''' </summary>
    Dim Source As String
    ''' <summary>
    ''' Used as plain lists: Fill_Sections and Fill_Sources fill them with the names found on the
    ''' grid lines, and the print routines walk them item by item.
    ''' </summary>
    Dim Sections As New ListBox
    Dim Sources As New ListBox
    ''' <summary>
    ''' Payment kind: "Cash", "Credit" (card) or "Debit" (split with an account part). The three
    ''' payment buttons set it, Save picks the payment dialog by it, and the receipts print a label
    ''' for it.
    ''' </summary>
    Dim PayE As String = "Cash"
    ''' <summary>
    ''' Currency rate of the order, passed to pricing and stock helpers and saved with the header.
    ''' </summary>
    Dim SolM As Double
    ''' <summary>
    ''' Whole-order discount in percent, from the VIP row or the discount dialog; SumNumbers applies
    ''' it to line totals to produce the discount amount in SolH.
    ''' </summary>
    Dim Discount As Double
    ''' <summary>
    ''' Rounding adjustment added to the net amount by the round button and the payment buttons; it
    ''' can be negative.
    ''' </summary>
    Dim Payment As Double
    ''' <summary>
    ''' Outcome flag shared by S_Save, Is_Older, Save, the payment buttons and the search routines;
    ''' callers read it right after the call that set it.
    ''' </summary>
    Dim Ok As Boolean
    ''' <summary>
    ''' True once the order has been posted by a payment button, False for a draft. A posted order
    ''' has its payment and draft-save buttons turned off in Garsarex, and tickets print a different
    ''' copy caption.
    ''' </summary>
    Dim Send As Boolean
    ''' <summary>
    ''' Guard for SumNumbers: while False, totals are not recomputed. SumNumbers also clears it
    ''' during its own run, so that writing to SolH, MVAT or SolOther does not re-enter it through
    ''' their TextChanged handler.
    ''' </summary>
    Dim dano As Boolean
    ''' <summary>
    ''' True while the overlay editor Text1 or ACombo1 is open on a cell; a click on the grid then
    ''' first commits the pending value to the cell the editor was opened on.
    ''' </summary>
    Dim bDoNotEdit As Boolean = False
    ''' <summary>
    ''' Currency name and symbol of the order. They start from the user's defaults and are replaced
    ''' by the saved values when an order is loaded.
    ''' </summary>
    Dim SMoney As String = Users_Money1
    Dim RMoney As String = Users_RmzMoney1
    ''' <summary>
    ''' Stock_F number of the order being edited. A value of 0 means the order is not saved yet, and
    ''' SS_Save then creates the header record and stores its number here.
    ''' </summary>
    Dim NumRec As Integer
    ''' <summary>
    ''' ACC_A number matching SCode, saved with the header.
    ''' </summary>
    Dim NumCode As Integer
    ''' <summary>
    ''' ACC_X number of the table, saved with the header.
    ''' </summary>
    Dim NCustomer As Integer
    ''' <summary>
    ''' Cell the overlay editor was opened on. PSetCellValue writes there even if the grid's current
    ''' cell has moved since.
    ''' </summary>
    Dim LastCol As Integer
    Dim LastRow As Integer
    ''' <summary>
    ''' Class-level counters. Several methods use i as a working index or to hold a dialog result,
    ''' and Add_To_DG1 uses Me.i as its target row and j as the matched row, so their values change
    ''' across calls.
    ''' </summary>
    Dim i, j As Integer
    ''' <summary>
    ''' Sequence number of the order as read by Read_NumB_Stock_F or Read_Send_NumB_Stock_F; it is
    ''' shown in the caption and saved in the header.
    ''' </summary>
    Dim NumB As Integer
    ''' <summary>
    ''' Cash taken (SolD) and total paid by cash and card (SolPay) for the order; what is left of
    ''' the net amount after SolPay is the part put on account.
    ''' </summary>
    Dim SolD As Double
    Dim SolPay As Double
    ''' <summary>
    ''' Cash, card and on-account parts printed on an account receipt. Fill_Card rebuilds them from
    ''' SolD, SolPay and the net amount.
    ''' </summary>
    Dim PCash As Double
    Dim PCredit As Double
    Dim PDebit As Double
    ''' <summary>
    ''' Buttons currently shown on Panel2 (groups) and Panel1 (items). Before each rebuild they are
    ''' disposed and the lists cleared, so the lists always match what is on screen.
    ''' </summary>
    Dim GroupList As New List(Of Button)
    Dim ItemsList As New List(Of Button)
    ''' <summary>
    ''' Serial port of the customer display. Open_Pole sets it up and opens it, Sum_Qty writes each
    ''' changed line and the running net to it, and Close_Pole closes it around payment dialogs and
    ''' on closing.
    ''' </summary>
    Dim Pole As New IO.Ports.SerialPort

    Public Sub New()
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Shows the welcome text on the customer display and, with more than one monitor, on the
    ''' second screen. Display type 0 gets plain text centred in a line of MaxChar characters
    ''' followed by a blank line; any other type treats the welcome text as a number and sends the
    ''' single character with that code. On Error Resume Next lets a missing or busy port pass
    ''' silently.
    ''' </summary>
    Private Sub Open_Pole()
        On Error Resume Next
        ' The display is used only when it is switched on (Pole = 1) and a port name is set.
        If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
            Dim Msg As String = ""
            Pole.PortName = Users_ACC_T_ComPort
            ' Val turns the stored baud rate text into a number; empty text gives 0.
            Pole.BaudRate = Val(Users_ACC_T_BaudRate)
            Pole.Parity = System.IO.Ports.Parity.None
            Pole.DataBits = 8
            Pole.StopBits = System.IO.Ports.StopBits.One
            ' Opens the port only if it is not open yet, so repeated calls reuse it.
            If Pole.IsOpen = False Then Pole.Open()
            If Users_ACC_T_ScreenType = 0 Then
                ' Centring: with MaxChar 20 and a 5-character text, Int(15 / 2) = 7, so the text
                ' is padded on the left to 13 characters (8 spaces), and the loop below pads the
                ' right side up to 20.
                Msg = Users_ACC_T_WelcomeText.PadLeft(Users_ACC_T_MaxChar - Int((Users_ACC_T_MaxChar - Users_ACC_T_WelcomeText.Length) / 2), " ")
                For i As Integer = 1 To Users_ACC_T_MaxChar - Len(Msg)
                    Msg = Msg & " "
                Next
                Pole.Write(Msg)
                Pole.Write("".PadLeft(Users_ACC_T_MaxChar, " "))
            Else
                ' A numeric welcome text is sent as the one character with that code.
                Pole.Write(System.Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
            End If
        End If
        ' The second screen gets the welcome text, the title, the grid and the current net amount.
        If Users_ACC_T_Pole = 1 And My.Computer.Screen.AllScreens.Length > 1 Then
            Second_Screen.Set_Size(1)
            Second_Screen.Set_Item(Users_ACC_T_WelcomeText, Users_Title1, DG1, SolNet.Text)
        End If
    End Sub
    ''' <summary>
    ''' Closes and disposes the display port; errors, such as closing a port that never opened, are
    ''' ignored.
    ''' </summary>
    Private Sub Close_Pole()
        On Error Resume Next
        Pole.Close()
        Pole.Dispose()
    End Sub
    ''' <summary>
    ''' Rebuilds Panel2 with one button per distinct UserName in Stock_W (the main groups), using
    ''' the largest Note of each group as its picture file or colour. Both button lists are disposed
    ''' first, so the item buttons on Panel1 disappear as well. The group area is resized to the
    ''' number of button rows, and Panel1 and GroupBox4 give up or take back the same height.
    ''' </summary>
    Private Sub Read_Main_Groups()
        On Error Resume Next
        ' Rows with an empty UserName are left out, and Max picks one Note per group.
        Call Read_To_DataSet("Select [UserName], Max([Note]) AS [FNote] From [Stock_W] Where [UserName] <> '' Group By [UserName] Order By [UserName]", "Stock_W", DS)
        For i As Integer = 0 To GroupList.Count - 1
            GroupList(i).Dispose()
        Next
        For i As Integer = 0 To ItemsList.Count - 1
            ItemsList(i).Dispose()
        Next
        ItemsList.Clear()
        ' Disposing a control also takes it off its panel, so clearing the lists leaves no stale
        ' references.
        GroupList.Clear()

        Dim y As Integer = 2
        Dim x As Integer = 0
        Dim Number As Integer
        Dim H As Integer
        Dim y1 As Integer
        Dim x1 As Integer
        ' Column count is how many buttons of width NumDoc17 fit in the panel less a 27-pixel
        ' margin, and x1 spreads that width evenly. Example: width 800 and NumDoc17 120 give 773 \
        ' 120 = 6 columns of 773 / 6 = 128.8, stored as 129 because assigning to an Integer
        ' rounds.
        Number = (Panel2.Width - 27) \ Users_ACC_T_NumDoc17
        x1 = (Panel2.Width - 27) / Number
        ' Ceiling division for the row count: 14 groups in 6 columns give 2 full rows plus 1, so
        ' y1 = 3.
        If DS.Tables("Stock_W").Rows.Count Mod Number = 0 Then
            y1 = DS.Tables("Stock_W").Rows.Count \ Number
        Else
            y1 = (DS.Tables("Stock_W").Rows.Count \ Number) + 1
        End If
        Dim J As Integer
        ' More than one row: the group area grows to Note17 pixels per row, and GroupBox4 and
        ' Panel1 shrink by the growth, with J holding the old height. One row or fewer: fixed
        ' heights (panel 123, box 140, button 115) are used and the height difference is handed
        ' back to GroupBox4 and Panel1.
        If DS.Tables("Stock_W").Rows.Count > Number Then
            J = GroupBox1.Height
            H = Users_ACC_T_Note17
            Panel2.Height = (Users_ACC_T_Note17 * y1) + 8
            GroupBox1.Height = (Users_ACC_T_Note17 * y1) + 25
            GroupBox4.Top = GroupBox1.Height + 6
            GroupBox4.Height = GroupBox4.Height - GroupBox1.Height + J
            Panel1.Height = Panel1.Height - GroupBox1.Height + J
        Else
            H = 115
            Dim JJ As Integer = GroupBox1.Height
            Panel2.Height = 123
            GroupBox1.Height = 140
            GroupBox4.Height = GroupBox4.Height + JJ - 140
            Panel1.Height = Panel1.Height + JJ - 140
            GroupBox4.Top = GroupBox1.Height + 6
            ' Repaints so the changed heights show before the buttons are added.
            Refresh()
        End If
        ' When all rows fit inside the panel height, only a 14-pixel margin is kept, which can
        ' allow a wider button or one more column.
        If (y1 * H) + y < Panel2.Height Then
            Number = (Panel2.Width - 14) \ Users_ACC_T_NumDoc17
            x1 = (Panel2.Width - 14) / Number
        End If

        Dim Btn As Button
        For i As Integer = 0 To DS.Tables("Stock_W").Rows.Count - 1
            Btn = New Button()
            Btn.Width = x1
            Btn.Height = H
            Btn.Name = "btn_Main_Group"
            ' Buttons flow left to right from x = 7; x counts the column and y is the top of the
            ' current row.
            Btn.Location = New Point(7 + x * x1, y)
            Btn.Text = DS.Tables("Stock_W").Rows(i).Item("UserName").ToString
            Me.Panel2.Controls.Add(Btn)
            GroupList.Add(Btn)
            ' All generated buttons share ButtonHandler, which tells them apart by Name.
            AddHandler Btn.Click, AddressOf ButtonHandler
            GroupList(i).ForeColor = Color.Black
            ' The note is either a picture file under the Users_Text04 folder or a colour written
            ' as three 3-digit numbers at positions 0, 5 and 10 with ';' at 3 and 8, such as "255;
            ' 128; 064". A 13-character value without the semicolons keeps the default colour;
            ' anything else gives a white button.
            If System.IO.File.Exists(Users_Text04 & DS.Tables("Stock_W").Rows(i).Item("FNote").ToString) And DS.Tables("Stock_W").Rows(i).Item("FNote").ToString <> "" Then
                GroupList(i).BackColor = Color.White
                GroupList(i).TextAlign = ContentAlignment.BottomCenter
                GroupList(i).BackgroundImageLayout = ImageLayout.Zoom
                GroupList(i).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_W").Rows(i).Item("FNote").ToString)
            Else
                If DS.Tables("Stock_W").Rows(i).Item("FNote").ToString.Length = 13 Then
                    If DS.Tables("Stock_W").Rows(i).Item("FNote").ToString.Substring(3, 1) = ";"c And DS.Tables("Stock_W").Rows(i).Item("FNote").ToString.Substring(8, 1) = ";"c Then
                        ' The three substrings become the red, green and blue parts through VB's
                        ' implicit string-to-integer conversion.
                        GroupList(i).BackColor = Color.FromArgb(DS.Tables("Stock_W").Rows(i).Item("FNote").ToString.Substring(0, 3), DS.Tables("Stock_W").Rows(i).Item("FNote").ToString.Substring(5, 3), DS.Tables("Stock_W").Rows(i).Item("FNote").ToString.Substring(10, 3))
                    End If
                    GroupList(i).Font = New Font("Tahoma", Users_ACC_T_Num17, FontStyle.Bold)
                    GroupList(i).TextAlign = ContentAlignment.MiddleCenter
                Else
                    GroupList(i).BackColor = Color.White
                    GroupList(i).Font = New Font("Tahoma", Users_ACC_T_Num17, FontStyle.Bold)
                    GroupList(i).TextAlign = ContentAlignment.MiddleCenter
                End If
            End If
            ' After every Number buttons the next one starts a new row H pixels lower.
            If (i + 1) Mod Number = 0 Then
                x = 0
                y = y + H
            Else
                x = x + 1
            End If
            GroupList(i).Cursor = Cursors.Hand
            ' Tag keeps the button's own colour so ButtonHandler can undo the highlight later.
            GroupList(i).Tag = GroupList(i).BackColor
            ' The tooltip shows the full group name, which may be cut off on the button.
            ToolTip1.SetToolTip(GroupList(i), Btn.Text)
        Next
        ' Empties DS so the next query into Stock_W starts from an empty table.
        DS.Clear()

    End Sub

    ''' <summary>
    ''' Shows the sub-groups (Stock_W rows) of one main group, preceded by a "Return To Back"
    ''' button. A main group with exactly one row skips this level and opens that row's items at
    ''' once, leaving the group buttons as they are. The layout follows Read_Main_Groups with the
    ''' row count raised by one for the return button.
    ''' </summary>
    Private Sub Read_Groups(ByVal MainGroup As String)
        On Error Resume Next
        ' Quotes in the group name are doubled because it goes straight into the SQL text.
        Call Read_To_DataSet("Select * from [Stock_W] Where [UserName] = '" & Replace(MainGroup, "'", "''") & "' Order By [Code]", "Stock_W", DS)
        If DS.Tables("Stock_W").Rows.Count = 1 Then
            Call Read_Items(DS.Tables("Stock_W").Rows(0).Item("Name").ToString)
            Exit Sub
        End If
        ' The old group and item buttons are disposed only once it is known that a sub-group list
        ' will replace them.
        For i As Integer = 0 To GroupList.Count - 1
            GroupList(i).Dispose()
        Next
        For i As Integer = 0 To ItemsList.Count - 1
            ItemsList(i).Dispose()
        Next
        ItemsList.Clear()
        GroupList.Clear()

        Dim y As Integer = 2
        Dim x As Integer = 0
        Dim Number As Integer
        Dim H As Integer
        Dim y1 As Integer
        Dim x1 As Integer
        Number = (Panel2.Width - 27) \ Users_ACC_T_NumDoc17
        x1 = (Panel2.Width - 27) / Number
        ' The +1 counts the return button; 5 sub-groups in 6 columns fill exactly one row, so y1 =
        ' 1.
        If (DS.Tables("Stock_W").Rows.Count + 1) Mod Number = 0 Then
            y1 = (DS.Tables("Stock_W").Rows.Count + 1) \ Number
        Else
            y1 = ((DS.Tables("Stock_W").Rows.Count + 1) \ Number) + 1
        End If
        Dim J As Integer
        If (DS.Tables("Stock_W").Rows.Count + 1) > Number Then
            J = GroupBox1.Height
            H = Users_ACC_T_Note17
            Panel2.Height = (Users_ACC_T_Note17 * y1) + 8
            GroupBox1.Height = (Users_ACC_T_Note17 * y1) + 25
            GroupBox4.Top = GroupBox1.Height + 6
            GroupBox4.Height = GroupBox4.Height - GroupBox1.Height + J
            Panel1.Height = Panel1.Height - GroupBox1.Height + J
        Else
            H = 115
            Dim JJ As Integer = GroupBox1.Height
            Panel2.Height = 123
            GroupBox1.Height = 140
            GroupBox4.Height = GroupBox4.Height + JJ - 140
            Panel1.Height = Panel1.Height + JJ - 140
            GroupBox4.Top = GroupBox1.Height + 6
            Refresh()
        End If
        If (y1 * H) + y < Panel2.Height Then
            Number = (Panel2.Width - 14) \ Users_ACC_T_NumDoc17
            x1 = (Panel2.Width - 14) / Number
        End If

        Dim Btn As Button
        ' The loop runs one step past the last row: index 0 is the return button and index i shows
        ' row i - 1, so GroupList(i) always matches the button just added.
        For i As Integer = 0 To DS.Tables("Stock_W").Rows.Count
            Btn = New Button()
            If i = 0 Then
                Btn.Width = x1
                Btn.Height = H
                Btn.Name = "btn_Return"
                Btn.Location = New Point(7 + x * x1, y)
                Btn.Text = "Return To Back"
                Me.Panel2.Controls.Add(Btn)
                GroupList.Add(Btn)
                AddHandler Btn.Click, AddressOf ButtonHandler
                GroupList(i).ForeColor = Color.Black
                GroupList(i).BackColor = Color.White
                GroupList(i).TextAlign = ContentAlignment.BottomCenter
                GroupList(i).BackgroundImageLayout = ImageLayout.Zoom
                ' The return button borrows CmdReturn's picture.
                GroupList(i).BackgroundImage = CmdReturn.BackgroundImage
                If (i + 1) Mod Number = 0 Then
                    x = 0
                    y = y + H
                Else
                    x = x + 1
                End If
                GroupList(i).Cursor = Cursors.Hand
                GroupList(i).Tag = GroupList(i).BackColor
                ToolTip1.SetToolTip(GroupList(i), Btn.Text)
            Else
                Btn.Width = x1
                Btn.Height = H
                Btn.Name = "btn_Group"
                Btn.Location = New Point(7 + x * x1, y)
                Btn.Text = DS.Tables("Stock_W").Rows(i - 1).Item("Name").ToString
                Me.Panel2.Controls.Add(Btn)
                GroupList.Add(Btn)
                AddHandler Btn.Click, AddressOf ButtonHandler
                GroupList(i).ForeColor = Color.Black
                ' Sub-group buttons read the picture file or colour from Note, in the same format
                ' as the main groups.
                If System.IO.File.Exists(Users_Text04 & DS.Tables("Stock_W").Rows(i - 1).Item("Note").ToString) And DS.Tables("Stock_W").Rows(i - 1).Item("Note").ToString <> "" Then
                    GroupList(i).BackColor = Color.White
                    GroupList(i).TextAlign = ContentAlignment.BottomCenter
                    GroupList(i).BackgroundImageLayout = ImageLayout.Zoom
                    GroupList(i).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_W").Rows(i - 1).Item("Note").ToString)
                Else
                    If DS.Tables("Stock_W").Rows(i - 1).Item("Note").ToString.Length = 13 Then
                        If DS.Tables("Stock_W").Rows(i - 1).Item("Note").ToString.Substring(3, 1) = ";"c And DS.Tables("Stock_W").Rows(i - 1).Item("Note").ToString.Substring(8, 1) = ";"c Then
                            GroupList(i).BackColor = Color.FromArgb(DS.Tables("Stock_W").Rows(i - 1).Item("Note").ToString.Substring(0, 3), DS.Tables("Stock_W").Rows(i - 1).Item("Note").ToString.Substring(5, 3), DS.Tables("Stock_W").Rows(i - 1).Item("Note").ToString.Substring(10, 3))
                        End If
                        GroupList(i).Font = New Font("Tahoma", Users_ACC_T_Num17, FontStyle.Bold)
                        GroupList(i).TextAlign = ContentAlignment.MiddleCenter
                    Else
                        GroupList(i).BackColor = Color.White
                        GroupList(i).Font = New Font("Tahoma", Users_ACC_T_Num17, FontStyle.Bold)
                        GroupList(i).TextAlign = ContentAlignment.MiddleCenter
                    End If
                End If
                If (i + 1) Mod Number = 0 Then
                    x = 0
                    y = y + H
                Else
                    x = x + 1
                End If
                GroupList(i).Cursor = Cursors.Hand
                GroupList(i).Tag = GroupList(i).BackColor
                ToolTip1.SetToolTip(GroupList(i), Btn.Text)
            End If
        Next
        ' Empties DS so later queries do not see these Stock_W rows.
        DS.Clear()


    End Sub
    ''' <summary>
    ''' Fills Panel1 with one button per Stock_A item of the given sub-group whose Style is empty,
    ''' ordered by Maker and then Code. Only the item buttons are replaced; the group buttons on
    ''' Panel2 stay. Each button's TabIndex carries the item's Number, which ButtonHandler uses to
    ''' read the item back when it is clicked.
    ''' </summary>
    Private Sub Read_Items(ByVal SGroup As String)
        On Error Resume Next
        For i As Integer = 0 To ItemsList.Count - 1
            ItemsList(i).Dispose()
        Next
        ItemsList.Clear()

        Dim y As Integer = 2
        Dim x As Integer = 0
        Dim Number As Integer
        ' Item buttons use their own size settings (Note18 for height, NumDoc18 for width, Num18
        ' for font), and Panel1's height is not changed here.
        Dim H As Integer = Users_ACC_T_Note18
        Dim y1 As Integer
        Dim x1 As Integer
        ' Items that have a Style value are left out of the menu.
        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [SGroup] = '" & Replace(SGroup, "'", "''") & "' And Style = '' Order By [Maker], [Code]", "Stock_A", DS)
        ' Same column arithmetic as the group panel, on Panel1's width.
        Number = (Panel1.Width - 27) \ Users_ACC_T_NumDoc18
        x1 = (Panel1.Width - 27) / Number
        If DS.Tables("Stock_A").Rows.Count Mod Number = 0 Then
            y1 = DS.Tables("Stock_A").Rows.Count \ Number
        Else
            y1 = (DS.Tables("Stock_A").Rows.Count \ Number) + 1
        End If

        ' When all item rows fit in the panel height, the narrower 14-pixel margin is used.
        If (y1 * H) + y < Panel1.Height Then
            Number = (Panel1.Width - 14) \ Users_ACC_T_NumDoc18
            x1 = (Panel1.Width - 14) / Number
        End If

        For i As Integer = 0 To DS.Tables("Stock_A").Rows.Count - 1
            Dim Btn As Button = New Button()
            Btn.Width = x1
            Btn.Height = H
            Btn.Name = "btn_Item"
            Btn.Location = New Point(7 + x * x1, y)
            Btn.Text = DS.Tables("Stock_A").Rows(i).Item("NameA").ToString
            ' TabIndex is used as storage for the Stock_A Number; the string is converted to an
            ' integer on assignment.
            Btn.TabIndex = DS.Tables("Stock_A").Rows(i).Item("Number").ToString
            Me.Panel1.Controls.Add(Btn)
            ItemsList.Add(Btn)
            AddHandler Btn.Click, AddressOf ButtonHandler
            ItemsList(i).ForeColor = Color.Black
            ItemsList(i).BackColor = Color.White
            ItemsList(i).Cursor = Cursors.Hand

            ' A picture in FileName is drawn under the text; without one the name is centred in
            ' bold. A colour in Origin, in the same 13-character format as group notes, then
            ' replaces the white background in either case.
            If System.IO.File.Exists(Users_Text04 & DS.Tables("Stock_A").Rows(i).Item("FileName").ToString) And DS.Tables("Stock_A").Rows(i).Item("FileName").ToString <> "" Then
                ItemsList(i).TextAlign = ContentAlignment.BottomCenter
                ItemsList(i).BackgroundImageLayout = ImageLayout.Zoom
                ItemsList(i).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_A").Rows(i).Item("FileName").ToString)
            Else
                ItemsList(i).TextAlign = ContentAlignment.MiddleCenter
                ItemsList(i).Font = New Font("Tahoma", Users_ACC_T_Num18, FontStyle.Bold)
            End If
            If DS.Tables("Stock_A").Rows(i).Item("Origin").ToString.Length = 13 Then
                If DS.Tables("Stock_A").Rows(i).Item("Origin").ToString.Substring(3, 1) = ";"c And DS.Tables("Stock_A").Rows(i).Item("Origin").ToString.Substring(8, 1) = ";"c Then
                    ItemsList(i).BackColor = Color.FromArgb(DS.Tables("Stock_A").Rows(i).Item("Origin").ToString.Substring(0, 3), DS.Tables("Stock_A").Rows(i).Item("Origin").ToString.Substring(5, 3), DS.Tables("Stock_A").Rows(i).Item("Origin").ToString.Substring(10, 3))
                End If
            End If

            If (i + 1) Mod Number = 0 Then
                x = 0
                y = y + H
            Else
                x = x + 1
            End If
            ' Tag keeps the final colour for ButtonHandler to restore.
            ItemsList(i).Tag = ItemsList(i).BackColor
            ' The tooltip shows both item names on two lines.
            ToolTip1.SetToolTip(ItemsList(i), DS.Tables("Stock_A").Rows(i).Item("NameA").ToString & Chr(13) & DS.Tables("Stock_A").Rows(i).Item("NameE").ToString)
        Next
        ' Empties DS after the menu is built.
        DS.Clear()
    End Sub

    ''' <summary>
    ''' Moves the form to the top-left corner, sizes it to the primary monitor, and shifts or
    ''' stretches each control by the width and height gained (W and H), so the designer layout
    ''' fills the screen. Controls on the right move by W, controls at the bottom move by H, and the
    ''' main panels and the grid grow. Read_Main_Groups runs last because the button layout depends
    ''' on the new Panel2 width.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Me.Top = 0
        Me.Left = 0
        Dim H As Integer
        Dim W As Integer
        W = Me.Width
        H = Me.Height
        ' With Users_EmpChk(96) the form stays above other windows and takes the full screen
        ' height.
        Me.TopMost = Users_EmpChk(96)
        Me.Size = SystemInformation.PrimaryMonitorSize()
        ' Without that option the form is 40 pixels shorter than the screen.
        If Users_EmpChk(96) = False Then Me.Height = Me.Height - 40
        ' H and W turn from the old size into the growth. Example: a 1024 × 728 design on a 1366 ×
        ' 768 screen with the option off gives W = 342 and H = 768 − 40 − 728 = 0.
        H = Me.Height - H
        W = Me.Width - W

        SP.Left = SP.Left + W
        SolNet.Left = SolNet.Left + W
        Label14.Left = Label14.Left + W


        GroupBox1.Width = GroupBox1.Width + W
        GroupBox2.Left = GroupBox2.Left + W
        GroupBox3.Left = GroupBox3.Left + W
        GroupBox4.Width = GroupBox4.Width + W
        GroupBox4.Height = GroupBox4.Height + H
        GroupBox5.Width = GroupBox5.Width + W
        GroupBox5.Top = GroupBox5.Top + H
        GroupBox7.Left = GroupBox7.Left + W
        GroupBox8.Width = GroupBox8.Width + W
        GroupBox8.Top = GroupBox8.Top + H

        Panel1.Width = Panel1.Width + W
        Panel2.Width = Panel2.Width + W
        Panel1.Height = Panel1.Height + H

        DG1.Left = DG1.Left + W
        DG1.Height = DG1.Height + H
        CmdRef.Top = CmdRef.Top + H
        CmdFind.Top = CmdFind.Top + H
        CmdDel.Top = CmdDel.Top + H
        CmdRight.Top = CmdRight.Top + H
        CmdLeft.Top = CmdLeft.Top + H
        CmdUp.Top = CmdUp.Top + H
        CmdDown.Top = CmdDown.Top + H
        Total.Top = Total.Top + H
        SumNum.Top = SumNum.Top + H
        SumLines.Top = SumLines.Top + H
        CmdRef.Left = CmdRef.Left + W
        CmdFind.Left = CmdFind.Left + W
        CmdDel.Left = CmdDel.Left + W
        CmdRight.Left = CmdRight.Left + W
        CmdLeft.Left = CmdLeft.Left + W
        CmdUp.Left = CmdUp.Left + W
        CmdDown.Left = CmdDown.Left + W
        Total.Left = Total.Left + W
        SumNum.Left = SumNum.Left + W
        SumLines.Left = SumLines.Left + W

        Note.Width = Note.Width + W
        CmdAddOrder.Left = CmdAddOrder.Left + W
        CmdDraftList.Left = CmdDraftList.Left + W
        CmdInvList.Left = CmdInvList.Left + W
        CmdTransfer.Left = CmdTransfer.Left + W
        CmdCancel.Left = CmdCancel.Left + W
        CmdNew.Left = CmdNew.Left + W

        ' Group buttons are laid out only after Panel2 has its final width.
        Read_Main_Groups()
    End Sub

    ''' <summary>
    ''' Sets fixed widths for a few columns and lets the name column (3) take the rest of the grid
    ''' width.
    ''' </summary>
    Private Sub DG_Size()
        On Error Resume Next
        With DG1
            ' Column 5 holds the short print marks "P" and "PP", so it is kept narrow.
            .Columns(5).Width = 20
            .Columns(8).Width = 60
            .Columns(12).Width = 80
            .Columns(13).Width = 80
            .Columns(15).Width = 160
            .Columns(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        End With
    End Sub


    ''' <summary>
    ''' Reloads DG1 from the saved lines of order NumRec. The query merges lines that agree on item,
    ''' price, note and the other grouped fields, summing quantity, total and tax, and reads only
    ''' rows with an empty TypeE, so the extra 'X' rows that SS_Save writes for gathered items stay
    ''' hidden. Fifty blank rows are added after the lines for new entries.
    ''' </summary>
    Private Sub Ref()
        On Error Resume Next

        Dim N As Integer = -1


        With DG1
            ' Removes the first row once per row, which empties the grid.
            For i As Integer = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next i
            DG_Size()
            ' Example of the grouping: the same item entered twice at the same price with no note
            ' comes back as one line with the quantities added.
            Read_To_DataSet("SELECT Stock, SGroup, Code, Name, BarCode, Serial, Mensure, Color, Sum(Qty) AS SQty, Type, Discount, VAT, UPrice, Sum(Total) AS STotal, Sum(TVAT) AS STVAT, Note, Gather " & _
                            "FROM Stock_G Where Number = " & NumRec & " And TypeE = '' Group By Stock, SGroup, Code, Name, BarCode, Serial, Mensure, Color, Type, Discount, VAT, UPrice, Note, Gather Order By SGroup, Name", "Stock_G", DS)

            ' N runs from 0 alongside the loop, so grid row N shows DataTable row N; the row
            ' headers show 1-based numbers.
            For i As Integer = 1 To DS.Tables("Stock_G").Rows.Count
                .RowCount += 1
                N += 1
                .Rows(N).HeaderCell.Value = (N + 1).ToString
                ' Column 4 gets the saved BarCode value and column 5 the saved Serial value;
                ' SS_Save stores the source name and the print mark there, so marks survive a
                ' reload.
                .Item(0, N).Value = DS.Tables("Stock_G").Rows(N).Item("Stock").ToString
                .Item(1, N).Value = DS.Tables("Stock_G").Rows(N).Item("SGroup").ToString
                .Item(2, N).Value = DS.Tables("Stock_G").Rows(N).Item("Code").ToString
                .Item(3, N).Value = DS.Tables("Stock_G").Rows(N).Item("Name").ToString
                .Item(4, N).Value = DS.Tables("Stock_G").Rows(N).Item("BarCode").ToString
                .Item(5, N).Value = DS.Tables("Stock_G").Rows(N).Item("Serial").ToString
                .Item(6, N).Value = DS.Tables("Stock_G").Rows(N).Item("Mensure").ToString
                .Item(7, N).Value = DS.Tables("Stock_G").Rows(N).Item("Color").ToString
                .Item(8, N).Value = DS.Tables("Stock_G").Rows(N).Item("SQty").ToString
                .Item(9, N).Value = DS.Tables("Stock_G").Rows(N).Item("Type").ToString
                .Item(10, N).Value = DS.Tables("Stock_G").Rows(N).Item("Discount").ToString
                .Item(11, N).Value = DS.Tables("Stock_G").Rows(N).Item("VAT").ToString
                .Item(12, N).Value = DS.Tables("Stock_G").Rows(N).Item("UPrice").ToString
                .Item(13, N).Value = DS.Tables("Stock_G").Rows(N).Item("STotal").ToString
                .Item(14, N).Value = DS.Tables("Stock_G").Rows(N).Item("STVAT").ToString
                .Item(15, N).Value = DS.Tables("Stock_G").Rows(N).Item("Note").ToString
                ' Gather comes back as text and is converted to Boolean for column 17.
                .Item(17, N).Value = CBool(DS.Tables("Stock_G").Rows(N).Item("Gather").ToString)
                ' Columns 18 and 19 (English name and GNum) are filled by Read_NameE from the item
                ' code.
                Read_NameE(.Item(2, N).Value, .Item(18, N).Value, .Item(19, N).Value)
                ' Any negative quantity turns CheckBox1 on, which makes later scans subtract
                ' instead of add (see Add_To_DG1).
                If Val(.Item(8, N).Value) < 0 Then Me.CheckBox1.Checked = True
            Next i
            ' Blank rows are added after the loaded lines for typing new ones.
            .RowCount += 50
            ' Clearing the table keeps the next Stock_G read from starting with these rows.
            DS.Tables("Stock_G").Clear()
        End With
    End Sub

    ''' <summary>
    ''' Applies text typed into a grid cell. Typing into the name column (3) of a line that has no
    ''' code yet searches Stock_A for a name containing the text or an exact code: one match fills
    ''' the whole line with its price, and no match or several matches open the item picker with the
    ''' text as the search. Every other cell just receives the text.
    ''' </summary>
    Private Sub Check_Wafa(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next

        With DG1
            If (Col = 3 And TextValue <> "") And .Item(2, Row).Value = "" Then
                ' Quotes are doubled because the text is placed inside the SQL string.
                Dim SafeValue As String = Replace(TextValue, "'", "''")
                Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & SafeValue & "%' Or [NameE] like '%" & SafeValue & "%' Or [Code] = '" & SafeValue & "') And Style = ''", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    ' An empty store column gets the user's default store.
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                    ' DefType is a Boolean stored as text; it picks which of the item's two type
                    ' values goes into column 9.
                    If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                        .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                    Else
                        .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                    End If
                    .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                    .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                    ' A line with no quantity yet starts at 1.
                    If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                    .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                    .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                    ' The unit price comes from Get_UPrice for the item code, account, type, sale
                    ' kind (TSale), currency rate and currency.
                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, Me.TSale.Text, SolM, SMoney, True)
                    .Item(17, Row).Value = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)
                    .Item(18, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("GNum").ToString
                    ' Sum_Qty works out the line total, the order totals and the display.
                    Sum_Qty(Col, Row)

                Else
                    ' DS is cleared before the picker so its own Stock_A query starts empty.
                    DS.Clear()
                    Activation_FrmBL1("", TextValue, .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            Else
                ' Other columns, and a name typed on a line that already has a code, are stored as
                ' typed.
                .Item(Col, Row).Value = TextValue
            End If
        End With
    End Sub

    ''' <summary>
    ''' Commits whichever overlay editor is visible to the cell at (Col, Row). Quantity, unit price
    ''' and total (columns 8, 12 and 13) are stored as numbers and the line recalculated; other
    ''' columns go through Check_Wafa. The editor is hidden and bDoNotEdit cleared afterwards, even
    ''' when no editor was open.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG1
            If Text1.Visible Then
                If Col = 8 Or Col = 12 Or Col = 13 Then
                    ' Val turns empty or non-numeric text into 0.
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

    ''' <summary>
    ''' Opens an overlay editor over the current cell: A = 1 uses the combo ACombo1 (notes), A = 2
    ''' the text box Text1. The editor gets the cell's size, position and colours, and the cell's
    ''' position is kept in LastRow and LastCol for PSetCellValue. Any other value of A only sets
    ''' bDoNotEdit and the remembered cell.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        bDoNotEdit = True
        LastRow = DG1.CurrentCell.RowIndex
        LastCol = DG1.CurrentCell.ColumnIndex
        If A = 1 Then
            Dim C As DataGridViewCell = Me.DG1.CurrentCell
            ' The cell rectangle is relative to the grid, so the grid's Left and Top are added to
            ' place the editor over the cell.
            Dim R As Rectangle = DG1.GetCellDisplayRectangle(C.ColumnIndex, C.RowIndex, True)
            ' Notes are limited to 50 characters.
            If LastCol = 15 Then Me.ACombo1.MaxLength = 50
            Me.ACombo1.Size = Me.DG1.CurrentCell.Size
            Me.ACombo1.Left = R.Left + DG1.Left
            Me.ACombo1.Top = R.Top + DG1.Top
            Me.ACombo1.BackColor = Me.DG1.CurrentCell.Style.BackColor
            Me.ACombo1.ForeColor = Me.DG1.CurrentCell.Style.ForeColor
            Me.ACombo1.Visible = True
            Me.ACombo1.Focus()
        ElseIf A = 2 Then
            Dim C As DataGridViewCell = Me.DG1.CurrentCell
            Dim R As Rectangle = DG1.GetCellDisplayRectangle(C.ColumnIndex, C.RowIndex, True)
            ' Length limits by column: code 20, name and note 50, barcode 30, all others 12.
            If LastCol = 2 Then
                Me.Text1.MaxLength = 20
            ElseIf LastCol = 3 Or LastCol = 15 Then
                Me.Text1.MaxLength = 50
            ElseIf LastCol = 4 Then
                Me.Text1.MaxLength = 30
            Else
                Me.Text1.MaxLength = 12
            End If
            Me.Text1.Size = Me.DG1.CurrentCell.Size
            Me.Text1.Left = R.Left + DG1.Left
            Me.Text1.Top = R.Top + DG1.Top
            Me.Text1.BackColor = Me.DG1.CurrentCell.Style.BackColor
            Me.Text1.ForeColor = Me.DG1.CurrentCell.Style.ForeColor
            Me.Text1.Visible = True
            Me.Text1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Opens the item picker FrmBLE1, if Users_CheckL(11) allows, with the search values passed
    ''' through the globals tCode, tName and tGroup, and writes the chosen items into the grid from
    ''' the current row down. Lines already printed (column 5 "P" or "PP") cannot be replaced unless
    ''' SAMER22 is set. The Row argument is not used as passed; it is reset to the current row.
    ''' </summary>
    Private Sub Activation_FrmBL1(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        On Error Resume Next
        If Not SAMER22 Then
            If Me.DG1.Item(5, Me.DG1.CurrentRow.Index).Value = "P" Then Exit Sub
            If Me.DG1.Item(5, Me.DG1.CurrentRow.Index).Value = "PP" Then Exit Sub
        End If

        If Users_CheckL(11) Then
            Dim FrmBL As New FrmBLE1
            tCode = ttCode
            tName = ttName
            tGroup = ttGroup
            i = FrmBL.ShowDialog(Me)
            ' Result 6 (Yes): every Stock_A row flagged SSelect = 'X' is added, in Code order.
            ' Result 1 (OK): the rows selected in the picker's grid are added, each read by the
            ' Number in its column 0.
            If i = 6 Then
                Row = Me.DG1.CurrentRow.Index
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X' Order By [Code]", "Stock_A", DS)
                For K As Integer = 1 To DS.Tables("Stock_A").Rows.Count
                    ' An empty store column gets the user's default store.
                    If Me.DG1.Item(0, Row).Value = "" Then Me.DG1.Item(0, Row).Value = Users_Stock
                    Me.DG1.Item(1, Row).Value = DS.Tables("Stock_A").Rows(K - 1).Item("SGroup").ToString
                    Me.DG1.Item(2, Row).Value = DS.Tables("Stock_A").Rows(K - 1).Item("Code").ToString
                    Me.DG1.Item(3, Row).Value = DS.Tables("Stock_A").Rows(K - 1).Item("NameA").ToString
                    Me.DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(K - 1).Item("Source").ToString
                    If DS.Tables("Stock_A").Rows(K - 1).Item("DefType").ToString Then
                        Me.DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(K - 1).Item("Type1").ToString
                    Else
                        Me.DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(K - 1).Item("Type2").ToString
                    End If
                    Me.DG1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(K - 1).Item("Mensure").ToString
                    Me.DG1.Item(7, Row).Value = DS.Tables("Stock_A").Rows(K - 1).Item("Color").ToString
                    Me.DG1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(K - 1).Item("NH").ToString
                    Me.DG1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(K - 1).Item("VAT").ToString
                    ' Prices come from Get_UPrice, as for typed items.
                    Me.DG1.Item(12, Row).Value = Get_UPrice(Me.DG1.Item(2, Row).Value, SCode, Me.DG1.Item(9, Row).Value, Me.TSale.Text, SolM, SMoney, True)
                    Me.DG1.Item(17, Row).Value = CBool(DS.Tables("Stock_A").Rows(K - 1).Item("Gather").ToString)
                    Me.DG1.Item(18, Row).Value = DS.Tables("Stock_A").Rows(K - 1).Item("NameE").ToString
                    Me.DG1.Item(19, Row).Value = DS.Tables("Stock_A").Rows(K - 1).Item("GNum").ToString

                    ' Each line is recalculated as soon as it is filled.
                    Sum_Qty(Me.DG1.CurrentCell.ColumnIndex, Row)
                    ' Each further item gets a new row inserted below, which becomes current so
                    ' the next pass writes there; no row is added after the last item.
                    If K < DS.Tables("Stock_A").Rows.Count Then
                        Row += 1
                        Me.DG1.Rows.Insert(Row, New Object() {})
                        Me.DG1.CurrentCell = Me.DG1.Rows(Row).Cells(Me.DG1.CurrentCell.ColumnIndex)
                    End If
                    ' DoEvents lets the grid repaint between items.
                    Application.DoEvents()
                Next K
                ' Empties DS after the selected items are written.
                DS.Clear()
            ElseIf i = 1 Then
                ' i counts the items done so that no row is inserted after the last selected one.
                i = 0
                Row = Me.DG1.CurrentRow.Index
                For Each rw As DataGridViewRow In FrmBL.DG.SelectedRows
                    ' Column 0 of the picker's grid holds the Stock_A Number.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & FrmBL.DG.Item(0, rw.Index).Value, "Stock_A", DS)
                    i = i + 1
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If Me.DG1.Item(0, Row).Value = "" Then Me.DG1.Item(0, Row).Value = Users_Stock
                        Me.DG1.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                        Me.DG1.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                        Me.DG1.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                        Me.DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                        If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                            Me.DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                        Else
                            Me.DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                        End If
                        Me.DG1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        Me.DG1.Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        Me.DG1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        Me.DG1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        Me.DG1.Item(12, Row).Value = Get_UPrice(Me.DG1.Item(2, Row).Value, SCode, Me.DG1.Item(9, Row).Value, Me.TSale.Text, SolM, SMoney, True)
                        Me.DG1.Item(17, Row).Value = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)
                        Me.DG1.Item(18, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                        Me.DG1.Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("GNum").ToString

                        Sum_Qty(Me.DG1.CurrentCell.ColumnIndex, Row)
                        If i < FrmBL.DG.SelectedRows.Count Then
                            Row += 1
                            Me.DG1.Rows.Insert(Row, New Object() {})
                            Me.DG1.CurrentCell = Me.DG1.Rows(Row).Cells(Me.DG1.CurrentCell.ColumnIndex)
                        End If
                        Application.DoEvents()
                    End If
                    ' Each item is read alone, so the table is cleared after every pass.
                    DS.Clear()
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Decides how a key on the grid starts an edit. Unless SAMER22 is set, printed lines
    ''' ("P"/"PP") lock their name and column 5, price and total need Users_EmpChk(91), and quantity
    ''' on printed lines needs Users_Check(17). Enter and Escape never start an edit. Code 113 (the
    ''' value of Keys.F2, which DG1_KeyDown passes through Chr) opens the editor with the cell's
    ''' value; any other key opens an empty editor and is replayed into it with SendKeys.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next

        If Not SAMER22 Then
            If Col = 3 And Me.DG1.Item(5, Row).Value = "P" Then Exit Sub
            If Col = 5 And Me.DG1.Item(5, Row).Value = "P" Then Exit Sub
            If Col = 3 And Me.DG1.Item(5, Row).Value = "PP" Then Exit Sub
            If Col = 5 And Me.DG1.Item(5, Row).Value = "PP" Then Exit Sub
            ' Price and total columns need Users_EmpChk(91) on every line.
            If (Col = 12 Or Col = 13) And Not Users_EmpChk(91) Then Exit Sub

            If Col = 8 And Me.DG1.Item(5, Row).Value = "P" And Not Users_Check(17) Then Exit Sub
            If Col = 8 And Me.DG1.Item(5, Row).Value = "PP" And Not Users_Check(17) Then Exit Sub

        End If

        If Not Asc(KeyCode) = 13 And Not Asc(KeyCode) = 27 Then
            If Asc(KeyCode) = 113 Then
                If Col = 15 Then
                    If Users_Check(36) Then
                        ' The note column (15) uses the combo, filled with the saved notes in
                        ' ACC_T (Number 0, NumK 8) when Users_Check(36) is on; SS_Save adds new
                        ' notes to that same list.
                        Read_Text_Where(Me.ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 8")
                    End If
                    Activation_Item(1)
                    Me.ACombo1.Text = DG1.Item(Col, Row).Value
                Else
                    Activation_Item(2)
                    Me.Text1.Text = DG1.Item(Col, Row).Value
                End If
            Else
                If Col = 15 Then
                    If Users_Check(36) Then
                        Read_Text_Where(Me.ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 8")
                    End If
                    Activation_Item(1)
                    Me.ACombo1.Text = ""
                    ' The key that started the edit is sent again so it lands in the now-focused
                    ' editor.
                    SendKeys.Send(KeyCode)
                Else
                    Activation_Item(2)
                    Me.Text1.Text = ""
                    SendKeys.Send(KeyCode)
                    ' {End} moves the caret past the replayed character.
                    SendKeys.Send("{End}")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resets every order field to its default and then either loads the Stock_F header of NumRec
    ''' or prepares a new order for table tFoFo with fresh numbers. It then sets button states
    ''' (Garsarex), allows recalculation, reloads the lines (Ref), recomputes totals, shows the VIP
    ''' name and rebuilds the payment split. Parked lines in OldDG are dropped and the customer
    ''' display is opened again.
    ''' </summary>
    Private Sub Fill_Card()

        On Error Resume Next
        ' dano stays False through loading and becomes True only after Garsarex runs. Keep that
        ' order.
        dano = False
        SDate.Value = Now.Date

        ' A checked Audit box means prices exclude VAT, which SumNumbers then adds on top; it
        ' starts as the opposite of Users_EmpChk(95).
        Audit.Checked = Not Users_EmpChk(95)

        ' New orders are priced as eat-in; TSale is passed to Get_UPrice.
        TSale.Text = "Eat in Price"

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

        ' Before 6 a.m. (hours 0 to 5) the order is dated the previous day: at 05:59 the date is
        ' yesterday's, at 06:00 today's.
        If Now.Hour <= 5 Then
            SDate.Value = DateAdd("D", -1, Now.Date)
        End If

        SolM = Users_SolM1
        PayE = "Cash"

        ' Account defaults come from the user settings; a loaded order replaces them below.
        NumCode = Users_NumCode3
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


        'Edit Card Record
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)

        ' Existing order: the header replaces the defaults; numeric and Boolean fields are
        ' assigned from their text form through VB's implicit conversion.
        If DS.Tables("Stock_F").Rows.Count > 0 Then

            NumB = DS.Tables("Stock_F").Rows(0)("NumB").ToString
            CPay = DS.Tables("Stock_F").Rows(0)("CPay").ToString
            Pay = Val(DS.Tables("Stock_F").Rows(0)("Pay").ToString)
            ' tFoFo follows the saved table so later lookups of the table use it.
            tFoFo = DS.Tables("Stock_F").Rows(0)("NCustomer").ToString

            NumInv.Text = DS.Tables("Stock_F").Rows(0)("NumInv").ToString
            PayTime.Text = DS.Tables("Stock_F").Rows(0)("PayTime").ToString

            ' The saved date replaces the business-day default set above.
            SDate.Value = DS.Tables("Stock_F").Rows(0)("Date").ToString

            NumCode = DS.Tables("Stock_F").Rows(0)("NumCode").ToString
            SName.Text = DS.Tables("Stock_F").Rows(0)("Name").ToString
            SCode = DS.Tables("Stock_F").Rows(0)("Code").ToString
            NCustomer = DS.Tables("Stock_F").Rows(0)("NCustomer").ToString

            Customer.Text = DS.Tables("Stock_F").Rows(0)("Customer").ToString
            CCode.Text = DS.Tables("Stock_F").Rows(0)("CCode").ToString

            SMoney = DS.Tables("Stock_F").Rows(0)("Money").ToString
            RMoney = DS.Tables("Stock_F").Rows(0)("RMoney").ToString

            SolM = DS.Tables("Stock_F").Rows(0)("SolM").ToString

            Discount = DS.Tables("Stock_F").Rows(0)("Discount").ToString
            SolOther.Text = DS.Tables("Stock_F").Rows(0)("SolOther").ToString
            MVAT.Text = DS.Tables("Stock_F").Rows(0)("MVAT").ToString
            SolH.Text = DS.Tables("Stock_F").Rows(0)("SolH").ToString

            Payment = DS.Tables("Stock_F").Rows(0)("Payment").ToString

            SalesMan.Text = DS.Tables("Stock_F").Rows(0)("SalesMan").ToString

            Note.Text = DS.Tables("Stock_F").Rows(0)("Note").ToString
            ' Send is stored as text and converted to Boolean here; it decides whether payment
            ' buttons stay enabled.
            Send = DS.Tables("Stock_F").Rows(0)("Send").ToString
            tTPay = DS.Tables("Stock_F").Rows(0)("TPayE").ToString
            tNoInv = DS.Tables("Stock_F").Rows(0)("NoInvE").ToString

            PayE = DS.Tables("Stock_F").Rows(0)("PayE").ToString

            SolD = DS.Tables("Stock_F").Rows(0)("SolD").ToString
            SolPay = DS.Tables("Stock_F").Rows(0)("SolPay").ToString

            ' The caption shows the last user, the order number, the date of the last update and
            ' the saved NumOrder (hour and minute of the last save).
            Me.Text = "Point of Sale (Eat in) / " & DS.Tables("Stock_F").Rows(0)("UserName").ToString & " - " & DS.Tables("Stock_F").Rows(0)("NumB").ToString & " - Last Update : " & Format(CDate(DS.Tables("Stock_F").Rows(0)("LastDate").ToString), "dd/MM/yyyy") & " - " & DS.Tables("Stock_F").Rows(0)("NumOrder").ToString

            TPay.Text = DS.Tables("Stock_F").Rows(0)("TPayE").ToString
            SP.Checked = DS.Tables("Stock_F").Rows(0)("SP").ToString

            ' The saved VAT mode replaces the user default.
            Audit.Checked = DS.Tables("Stock_F").Rows(0)("Audit").ToString

        Else

            ' New order: the table row tFoFo supplies CCode (its Note, printed as the persons
            ' count), NCustomer and the table name.
            Read_To_DataSet("SELECT * FROM [ACC_X] Where [Number] = " & tFoFo, "ACC_X", DS)
            If DS.Tables("ACC_X").Rows.Count > 0 Then
                CCode.Text = DS.Tables("ACC_X").Rows(0)("Note").ToString
                NCustomer = DS.Tables("ACC_X").Rows(0)("Number").ToString
                Customer.Text = DS.Tables("ACC_X").Rows(0)("UserName").ToString
            End If

            DS.Tables("ACC_X").Clear()

            ' A new order starts without a VIP.
            GroupBox3.Text = " VIP "

            TPay.Text = tTPay
            ' SP is always False on a new order.
            SP.Checked = False

            'New Card Record
            Read_NumB_Stock_F("نقاط البيع", NumB, "")
            ' PayTime, printed as the order number on every ticket, is read for the order date and
            ' payment type; NumB was taken just above.
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)

            ' The caption marks the order as new until it is saved.
            Me.Text = "Point of Sale (Eat in) / " & Users_UserName & " - New - " & NumB
        End If

        ' A draft is always made editable (New_Edit(18)); a posted order keeps whatever editing
        ' right the caller set.
        If Not New_Edit(18) And Not Send Then
            New_Edit(18) = True
        End If

        ' DS.Clear empties every table, including ACC_X and Stock_F.
        DS.Clear()

        Garsarex()

        ' From here on, changes to SolH, MVAT and SolOther recompute the totals.
        dano = True

        Ref()
        SumNumbers()
        Read_Customer_VIP()

        ' The payment split is rebuilt from the saved amounts: cash is SolD, card is SolPay −
        ' SolD, on account is net − SolPay. Example: net 100, SolPay 80 and SolD 50 give cash 50,
        ' card 30 and 20 on account.
        PCash = SolD
        PCredit = Math.Round(SolPay - SolD, Users_Digits)
        PDebit = Math.Round(Val(SolNet.Text) - SolPay, Users_Digits)

        ' Lines parked with CmdAddOrder belong to the previous order and are dropped.
        For i = 0 To OldDG.RowCount - 1
            OldDG.Rows.RemoveAt(0)
        Next

        ' The button goes back to white because nothing is parked any more.
        CmdAddOrder.BackColor = Color.White

        ' Focus goes to the barcode box so scanning can start at once.
        BBarCode.Focus()
        Open_Pole()

    End Sub

    ''' <summary>
    ''' Sets Ok to whether NumInv.Text is free for this order: True when no point-of-sale record has
    ''' that number or the first one found is this order (NumRec), False when it belongs to another
    ''' record. The same parameterized query runs on SQL Server, Access or MySQL as DatabaseType 0,
    ''' 1 or 2 selects, using the shared global commands and readers.
    ''' </summary>
    Private Sub Is_Older()

        On Error Resume Next

        If DatabaseType = 0 Then
            GSQLCmd.Parameters.Clear()
            GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = 'نقاط البيع' And [NumInv] = @NumInv"
            GSQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            GDR = GSQLCmd.ExecuteReader
            ' Only the first matching row is checked.
            GDR.Read()
            If Not GDR.HasRows Then
                Ok = True
            Else
                ' The stored Number is compared with NumRec through VB's loose conversion.
                If GDR("Number") = NumRec Then
                    Ok = True
                ElseIf GDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            GDR.Close()
            GSQLCmd.Parameters.Clear()
        ElseIf DatabaseType = 1 Then
            AccessCmd.Parameters.Clear()
            ' OLE DB binds ? placeholders by position, so the parameter name given here plays no
            ' part in matching.
            AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = 'نقاط البيع' And [NumInv] = ?"
            AccessCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If Not AccessDR.HasRows Then
                Ok = True
            Else
                If AccessDR("Number") = NumRec Then
                    Ok = True
                ElseIf AccessDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            AccessDR.Close()
            AccessCmd.Parameters.Clear()
        ElseIf DatabaseType = 2 Then
            MySQLCmd.Parameters.Clear()
            MySQLCmd.CommandText = "Select Number from Stock_F Where NoInv = 'نقاط البيع' And NumInv = @NumInv"
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If Not MyDR.HasRows Then
                Ok = True
            Else
                If MyDR("Number") = NumRec Then
                    Ok = True
                ElseIf MyDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            MyDR.Close()
            MySQLCmd.Parameters.Clear()
        End If

    End Sub


    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a quoted SQL literal; Convert.ToString turns
    ''' Nothing into an empty string.
    ''' </summary>
    Private Function SqlStr(ByVal V As Object) As String
        Return Replace(Convert.ToString(V), "'", "''")
    End Function

    ''' <summary>
    ''' Writes the whole order. An existing record first has its old lines backed out
    ''' (Remove_Invoice_Items), then its Stock_G lines and price rows deleted; a new one takes
    ''' numbers and gets an empty Stock_F row. Parked lines from OldDG are moved back to the top of
    ''' DG1 and totals recomputed, then every grid line with a code is written to Stock_G with stock
    ''' updated through Add_Items_Balance. Last, the Stock_F header receives every total, payment
    ''' and status field.
    ''' </summary>
    Private Sub SS_Save()
        On Error Resume Next
        Cursor = Cursors.WaitCursor
        Dim SMT, DT As String
        SMT = "" : DT = ""
        Dim I, J As Integer
        Dim N, CS1 As Double
        ' A draft keeps no payment amounts.
        If Send = False Then
            SolD = 0 : SolPay = 0 : PCash = 0 : PCredit = 0 : PDebit = 0
        End If
        If NumRec > 0 Then
            ' The lines saved before are taken back from the stock balances first, so that saving an
            ' order again books it once.
            Remove_Invoice_Items(NumRec)
            ' The lines are deleted only after Remove_Invoice_Items has been given the chance to
            ' read them.
            Data_Delete("Stock_G", " Where [Number] = " & NumRec)
            ' Only item price rows (CodeB set) tied to this order are removed; SS_Save writes them
            ' again below.
            Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " & NumRec)
        End If
        ' Numbering for a new record: a draft takes the next NumB; a posted order takes it from
        ' Read_Send_NumB_Stock_F together with the invoice number.
        If NumRec = 0 Then
            If Send = False Then
                Read_NumB_Stock_F("نقاط البيع", NumB, "")
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            ElseIf Send = True Then
                Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            End If
            ' The header row is created first so that its number can key the lines written below.
            NumRec = Add_Rec_Empty(13, "Stock_F")
        End If
        ' NumP numbers the lines within the order from 1; NSolRet adds up CS1 over the lines and
        ' is stored as the header's SolRet.
        Dim NSolRet As Double : NSolRet = 0 : NumP = 1
        With OldDG
            For I = 0 To .RowCount - 1
                ' Each parked line is inserted at row I, so the parked lines keep their order
                ' ahead of the lines already in DG1.
                DG1.Rows.Insert(I, New Object() {})
                DG1.Item(0, I).Value = .Item(0, I).Value
                DG1.Item(1, I).Value = .Item(1, I).Value
                DG1.Item(2, I).Value = .Item(2, I).Value
                DG1.Item(3, I).Value = .Item(3, I).Value
                DG1.Item(4, I).Value = .Item(4, I).Value
                DG1.Item(5, I).Value = .Item(5, I).Value
                DG1.Item(6, I).Value = .Item(6, I).Value
                DG1.Item(7, I).Value = .Item(7, I).Value
                DG1.Item(8, I).Value = .Item(8, I).Value
                DG1.Item(9, I).Value = .Item(9, I).Value
                DG1.Item(10, I).Value = .Item(10, I).Value
                DG1.Item(11, I).Value = .Item(11, I).Value
                DG1.Item(12, I).Value = .Item(12, I).Value
                DG1.Item(13, I).Value = .Item(13, I).Value
                DG1.Item(14, I).Value = .Item(14, I).Value
                DG1.Item(15, I).Value = .Item(15, I).Value
                DG1.Item(17, I).Value = .Item(17, I).Value
                DG1.Item(18, I).Value = .Item(18, I).Value
                DG1.Item(19, I).Value = .Item(19, I).Value
            Next
            ' OldDG is emptied once its lines are copied.
            For J = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next
            ' The button goes back to white because nothing is parked any more.
            CmdAddOrder.BackColor = Color.White
        End With
        ' Totals are recomputed with the returned lines included before anything is written.
        SumNumbers()
        With DG1
            For J = 0 To .RowCount - 1 'تسجيل الأصناف
                ' Rows without a code (blank entry rows) are skipped.
                If .Item(2, J).Value <> "" Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlStr(.Item(2, J).Value) & "'", "Stock_A", DS)
                    ' A note not yet in the saved-note list (ACC_T rows with Number 0 and NumK 8)
                    ' is added to it.
                    If Users_Check(36) Then
                        Read_To_DataSet("SELECT * FROM [ACC_T] Where [Note] = '" & SqlStr(.Item(15, J).Value) & "' And [Number] = 0 And [NumK] = 8", "ACC_T", DS)
                        If DS.Tables("ACC_T").Rows.Count = 0 Then
                            Data_Insert("ACC_T", "[Number], [Num], [NumK], [NumDoc], [Amount], [Note]", "0, 0, 8, '', 0, '" & SqlStr(.Item(15, J).Value) & "'")
                        End If
                        DS.Tables("ACC_T").Clear()
                    End If
                    ' Both dates of the line are the order date in the S_Date format.
                    DT = Format(SDate.Value, S_Date)
                    SMT = Format(SDate.Value, S_Date)
                    ' N is the line's share of the order-level extras minus discount, in
                    ' proportion to its total. Example: a line of 30 in a total of 100, with
                    ' SolOther 10 and SolH 5, gives 30 × 5 / 100 = 1.5. A zero total gives 0
                    ' instead of a division by zero.
                    If Val(Total.Text) <> 0 Then
                        N = Math.Round(Val(.Item(13, J).Value) * (Val(SolOther.Text) - Val(SolH.Text)) / Val(Total.Text), Users_Digits)
                    Else
                        N = 0
                    End If
                    ' The saved name is refreshed from the item master.
                    .Item(3, J).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    ' Gathered items get an extra Stock_G row with TypeE 'X', written between two
                    ' Add_Items_Gather calls; Ref skips such rows. CS1 is then divided by the
                    ' quantity to give a per-unit figure, or set to 0 for a zero quantity.
                    If DS.Tables("Stock_A").Rows(0).Item("Gather").ToString Then
                        Add_Items_Gather(NumRec, "نقاط البيع", SMoney, Val(SolM), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, .Item(0, J).Value, "", "", "", Val(.Item(8, J).Value), False, CS1, True, SDate.Value, .Item(5, J).Value)
                        If Val(.Item(8, J).Value) <> 0 Then
                            CS1 = Math.Round(CS1 / Val(.Item(8, J).Value), Users_Digits)
                        Else
                            CS1 = 0
                        End If
                        ' The 'X' row has zero discount and VAT, CS1 as its price, quantity × CS1
                        ' as its total, and Gather True.
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & SqlStr(.Item(0, J).Value) & "', '" & SqlStr(.Item(1, J).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & SqlStr(.Item(2, J).Value) & "', '" & SqlStr(.Item(3, J).Value) & "', '" & SqlStr(.Item(5, J).Value) & "', '" & SqlStr(.Item(4, J).Value) & "', '" & SqlStr(.Item(15, J).Value) & "', '" & SqlStr(.Item(6, J).Value) & "', '" & SqlStr(.Item(7, J).Value) & "', '" & DT & "', '" & SMT & "', '" & SqlStr(.Item(9, J).Value) & "', 'X', 0, 0, " & Val(.Item(8, J).Value) & ", " & CS1 & ", " & Math.Round(Val(.Item(8, J).Value) * CS1, Users_Digits) & ", 0, 0, " & Change_To_String(True))
                        Add_Items_Gather(NumRec, "نقاط البيع", SMoney, Val(SolM), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, .Item(0, J).Value, .Item(6, J).Value, .Item(7, J).Value, .Item(9, J).Value, Val(.Item(8, J).Value), True, CS1, True, SDate.Value, .Item(5, J).Value)
                        ' The 'X' row takes its own line number, so the visible line follows it.
                        NumP = NumP + 1
                    End If
                    ' Stock balances are updated for the line with its store, type, quantity,
                    ' price, total, share N and CS1.
                    Add_Items_Balance("نقاط البيع", SMoney, SolM, N, Send, .Item(2, J).Value, .Item(0, J).Value, .Item(6, J).Value, .Item(7, J).Value, .Item(9, J).Value, Val(.Item(8, J).Value), Val(.Item(12, J).Value), Val(.Item(13, J).Value), CS1, NumRec, SDate.Value)
                    NSolRet = Math.Round(NSolRet + CS1, Users_Digits)
                    ' The visible line keeps the grid's discount, VAT, price, total and tax, with
                    ' CS1 as SolRet. Column 5 goes into Serial and column 4 into BarCode, and Ref
                    ' reads them back into the same columns, so the print marks survive a reload.
                    Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & SqlStr(.Item(0, J).Value) & "', '" & SqlStr(.Item(1, J).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & SqlStr(.Item(2, J).Value) & "', '" & SqlStr(.Item(3, J).Value) & "', '" & SqlStr(.Item(5, J).Value) & "', '" & SqlStr(.Item(4, J).Value) & "', '" & SqlStr(.Item(15, J).Value) & "', '" & SqlStr(.Item(6, J).Value) & "', '" & SqlStr(.Item(7, J).Value) & "', '" & DT & "', '" & SMT & "', '" & SqlStr(.Item(9, J).Value) & "', '', " & Val(.Item(10, J).Value) & ", " & Val(.Item(11, J).Value) & ", " & Val(.Item(8, J).Value) & ", " & Val(.Item(12, J).Value) & ", " & Val(.Item(13, J).Value) & ", " & Val(.Item(14, J).Value) & ", " & CS1 & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString))
                    ' Lines with a price leave a row in Stock_D with account, item, date, price,
                    ' currency and type; saving again deletes these first, so they are not
                    ' doubled.
                    If Val(.Item(12, J).Value) <> 0 Then
                        Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", '" & SCode & "', '" & SqlStr(.Item(2, J).Value) & "', '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, J).Value) & ", '" & SMoney & "', " & Val(SolM) & ", '" & SqlStr(.Item(9, J).Value) & "'")
                    End If
                    ' NumP moves on for the next line.
                    DS.Tables("Stock_A").Clear() : NumP = NumP + 1
                    If PassGo Then MsgBox("The product qty " & .Item(2, J).Value & " - " & .Item(3, J).Value & " is negative", MsgBoxStyle.Exclamation, STitle)
                End If
            Next
        End With
        ' SMT, which held the date, is reused for the status text saved in SSend, with its English
        ' form from To_English in SSendE.
        If Send = True Then
            SMT = "مرحل"
        Else
            SMT = "غير مرحل"
        End If
        ' One statement stores totals, payment amounts, currency, account, table, sale kind,
        ' payment kind and status on the header keyed by NumRec. SP is always written as False and
        ' NumOrder as the current hour and minute.
        Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = 8, [Date] = '" & Format(SDate.Value, S_Date) & "', [NumInv] = '" & Replace(NumInv.Text, "'", "''") & "', [NumOrder] = '" & Now.Hour & ":" & Now.Minute & "', [NoInv] = 'نقاط البيع', [NoInvE] = 'POS Cash', [Total] = " & Val(Total.Text) & ", [SolNet] = " & Val(SolNet.Text) & ", [SolH] = " & Val(SolH.Text) & ", [SolD] = " & SolD & ", [SolPay] = " & SolPay & ", [SolRet] = " & NSolRet & ", [MVAT] = " & Val(MVAT.Text) & ", [Discount] = " & Discount & ", [Payment] = " & Payment & ", [SolOther] = " & Val(SolOther.Text) & ", [Money] = '" & SMoney & "', [RMoney] = '" & RMoney & "', [SolM] = " & SolM & ", [NumCode] = " & NumCode & ", [Code] = '" & SCode & "', [Name] = '" & Replace(SName.Text, "'", "''") & "', [NCustomer] = " & NCustomer & ", [CCode] = '" & Replace(CCode.Text, "'", "''") & "', [Customer] = '" & Replace(Customer.Text, "'", "''") & "', [TSale] = '" & To_Arabic(TSale.Text) & "', [TSaleE] = '" & TSale.Text & "', [PayTime] = " & Val(PayTime.Text) & ", [TPayE] = '" & TPay.Text & "', [Pay] = '" & Pay & "', [TPay] = '" & To_Arabic(TPay.Text) & "', [Note] = '" & Replace(Note.Text, "'", "''") & "', [SalesMan] = '" & Replace(SalesMan.Text, "'", "''") & "', [Audit] = " & Change_To_String(Audit.Checked) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & SMT & "', [PayE] = '" & PayE & "', [SSendE] = '" & To_English(SMT) & "', [SP] = " & Change_To_String(False) & ", [UserName] = '" & Users_UserName & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
        ' Button states are refreshed because Send may have changed.
        Garsarex() : Cursor = Cursors.Default
        ' The caption drops the "New" marker once the order has a record.
        Me.Text = "Point of Sale (Eat in) / " & Users_UserName & " - " & NumB

    End Sub

#Region "SaleNEW"
    ''' <summary>
    ''' Validates and saves the order. The account named by SCode is looked up first (NumCode 0 when
    ''' unknown); saving is refused, with Ok = False, when SCode is empty or the total is 0. With
    ''' Net set, the connection is opened here and the invoice number checked with Is_Older, and
    ''' fresh numbers are taken when it clashes. Close_Net runs at the end whatever happened.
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
        ' DS is cleared so the account row does not linger.
        DS.Clear()
        If Net Then
            Open_Net()
        End If
        If SCode = "" Then
            MsgBox("You cannot save, without the account entry", 48, STitle)
            Ok = False
            BBarCode.Focus()
        Else
            If Val(Total.Text) = 0 Then
                MsgBox("You cannot save, without invoice value", 48, STitle)
                Ok = False
                BBarCode.Focus()
            Else
                If Net Then
                    ' A posted order with no invoice number gets one before the clash check.
                    If Trim(NumInv.Text) = "" And Send Then
                        Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                    End If
                    ' An empty invoice number never clashes.
                    If Trim(NumInv.Text) = "" Then Ok = True Else Call Is_Older()
                    ' A clash gives the order new numbers: a draft a new NumB, a posted order a
                    ' new NumB and invoice number, and both a new PayTime.
                    If Not Ok And Not Send Then
                        Read_NumB_Stock_F("نقاط البيع", NumB, "")
                        Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                    ElseIf Not Ok And Send Then
                        Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                        Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                    End If
                End If
                ' After any renumbering the save goes ahead, so Ok is set True for the callers.
                Ok = True
                Call SS_Save()
                Call Garsarex()
                Is_Save(18) = True
                BBarCode.Focus()
                ' With IsRef the grid is reloaded from what was just saved, which also merges
                ' identical lines.
                If IsRef Then Ref()
            End If
        End If
        ' The connection is closed on every path, including the refused saves.
        Close_Net()
        BBarCode.Focus()
    End Sub
    ''' <summary>
    ''' Saves the order, and for a posted order shows the payment dialog for PayE: FrmSEE2 for cash,
    ''' FrmSEE1 for card, FrmSEE3 for a split that may include an account part. OK prints the
    ''' receipt (copies from the dialog's CPrint, a short slip first with Users_Check(35)) and the
    ''' section tickets with Users_Check(25); Yes accepts without printing; Cancel turns the order
    ''' back into a draft and sets Ok False, which keeps the form open. The display port is closed
    ''' while the dialog is up and reopened after it.
    ''' </summary>
    Private Sub Save(ByVal IsRef As Boolean)
        On Error Resume Next
        S_Save(IsRef, True)
        If Ok = True And Send = True And PayE = "Cash" Then
            Dim frm As New FrmSEE2
            ' tColor carries the amount due into the dialog and later the amount received to the
            ' receipt; tMensure carries the change.
            tColor = SolNet.Text
            Call Close_Pole()
            i = frm.ShowDialog(Me)
            If i = MsgBoxResult.Ok Then
                ' Printing happens only when at least one printer is installed.
                If Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
                    Dim Doc As New Printing.PrintDocument
                    tColor = frm.SolD.Text
                    tMensure = frm.Balance.Text
                    If Users_Check(35) = True Then
                        Doc.PrinterSettings.PrinterName = Users_Text01
                        ' k is a Double because CPrint is read with Val: CPrint "2" prints twice,
                        ' and an empty CPrint prints nothing.
                        For k As Double = 1 To Val(frm.CPrint.Text)
                            ' The handler is attached for each print and removed after it, so each
                            ' page is drawn by one handler only.
                            AddHandler Doc.PrintPage, AddressOf PrintPageHandler1
                            Doc.Print()
                            RemoveHandler Doc.PrintPage, AddressOf PrintPageHandler1
                        Next
                    End If
                    ' The full receipt goes to the same receipt printer as the slip.
                    Doc.PrinterSettings.PrinterName = Users_Text01
                    For k As Double = 1 To Val(frm.CPrint.Text)
                        AddHandler Doc.PrintPage, AddressOf PrintPageHandler2
                        Doc.Print()
                        RemoveHandler Doc.PrintPage, AddressOf PrintPageHandler2
                    Next
                    ' Section tickets go to each section's own printer.
                    If Users_Check(25) = True Then Call Print_Sections()
                End If
                ' With Users_Check(14), a non-zero change is also shown in a message box.
                If Val(frm.Balance.Text) <> 0 And Users_Check(14) Then
                    MsgBox("Required Value : " & Val(frm.SolNet.Text) & Chr(13) & "Received Value : " & Val(frm.SolD.Text) & Chr(13) & "Change Value : " & Val(frm.Balance.Text), 48, STitle)
                End If
            ElseIf i = MsgBoxResult.Yes Then
                If Val(frm.Balance.Text) <> 0 And Users_Check(14) Then
                    MsgBox("Required Value : " & Val(frm.SolNet.Text) & Chr(13) & "Received Value : " & Val(frm.SolD.Text) & Chr(13) & "Change Value : " & Val(frm.Balance.Text), 48, STitle)
                End If
            ElseIf i = MsgBoxResult.Cancel Then
                Send = False
                Ok = False
                ' Only the status fields are reset to draft; the lines and amounts written by the
                ' save stay.
                Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If
            Call Open_Pole()
        ElseIf Ok = True And Send = True And PayE = "Credit" Then
            Dim frm As New FrmSEE1
            tColor = SolNet.Text
            Call Close_Pole()
            ' Card payments print no change.
            tMensure = 0
            i = frm.ShowDialog(Me)
            If i = MsgBoxResult.Ok Then
                If Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
                    Dim Doc As New Printing.PrintDocument
                    If Users_Check(35) = True Then
                        Doc.PrinterSettings.PrinterName = Users_Text01
                        For k As Double = 1 To Val(frm.CPrint.Text)
                            AddHandler Doc.PrintPage, AddressOf PrintPageHandler1
                            Doc.Print()
                            RemoveHandler Doc.PrintPage, AddressOf PrintPageHandler1
                        Next
                    End If
                    Doc.PrinterSettings.PrinterName = Users_Text01
                    For k As Double = 1 To Val(frm.CPrint.Text)
                        AddHandler Doc.PrintPage, AddressOf PrintPageHandler2
                        Doc.Print()
                        RemoveHandler Doc.PrintPage, AddressOf PrintPageHandler2
                    Next
                    If Users_Check(25) = True Then Call Print_Sections()
                End If
            ElseIf i = MsgBoxResult.Cancel Then
                Send = False
                Ok = False
                Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If
            Call Open_Pole()
        ElseIf Ok = True And Send = True And PayE = "Debit" Then
            Dim frm As New FrmSEE3
            tColor = SolNet.Text
            Call Close_Pole()
            ' The split dialog starts from the account, the net amount and the current cash and
            ' card parts.
            frm.SCode = SCode
            frm.SolNet.Text = tColor
            frm.Cash.Text = PCash
            frm.Credit.Text = PCredit
            frm.SName.Text = SName.Text
            frm.Customer = Customer.Text
            tMensure = 0
            i = frm.ShowDialog(Me)
            ' OK and Yes both save the split; only OK prints.
            If i = MsgBoxResult.Ok Or i = MsgBoxResult.Yes Then
                ' Cash only: the order is saved again as a plain cash sale. Card only: saved again
                ' as a card sale. Anything else is a split, where the account may be changed in
                ' the dialog and the change comes off the cash part.
                If Val(frm.Cash.Text) <> 0 And Val(frm.Credit.Text) = 0 And Val(frm.Debit.Text) = 0 Then
                    tColor = Val(frm.Cash.Text)
                    tMensure = Val(frm.VChange.Text)
                    SolD = SolNet.Text
                    SolPay = SolNet.Text
                    PCash = SolD
                    PCredit = 0
                    PDebit = 0
                    PayE = "Cash"
                    ' Net = False, so S_Save neither opens the connection nor checks the invoice
                    ' number again.
                    Call S_Save(False, False)
                ElseIf Val(frm.Cash.Text) = 0 And Val(frm.Credit.Text) <> 0 And Val(frm.Debit.Text) = 0 Then
                    tColor = Val(frm.Credit.Text)
                    tMensure = Val(frm.VChange.Text)
                    SolD = 0
                    SolPay = SolNet.Text
                    PCash = 0
                    PCredit = SolPay
                    PDebit = 0
                    PayE = "Credit"
                    Call S_Save(False, False)
                Else
                    SCode = frm.SCode
                    SName.Text = frm.SName.Text
                    PCash = Val(frm.Cash.Text)
                    PCredit = Val(frm.Credit.Text)
                    PDebit = Val(frm.Debit.Text)
                    tMensure = Val(frm.VChange.Text)
                    ' Example of a split: cash 60, card 30, change 10 give received 90, SolD 50
                    ' and SolPay 80, and the cash saved is 50.
                    tColor = Math.Round(PCash + PCredit, Users_Digits)
                    SolD = Math.Round(PCash - Val(tMensure), Users_Digits)
                    SolPay = Math.Round(PCash + PCredit - Val(tMensure), Users_Digits)
                    PCash = Math.Round(PCash - Val(tMensure), Users_Digits)
                    Call S_Save(False, False)
                    ' PCash goes back to the amount tendered, so the receipt shows the cash given
                    ' while the saved SolD has the change taken off.
                    PCash = Val(frm.Cash.Text)
                End If
                If i = MsgBoxResult.Ok Then
                    If Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
                        Dim Doc As New Printing.PrintDocument
                        If Users_Check(35) = True Then
                            Doc.PrinterSettings.PrinterName = Users_Text01
                            For k As Double = 1 To Val(frm.CPrint.Text)
                                AddHandler Doc.PrintPage, AddressOf PrintPageHandler1
                                Doc.Print()
                                RemoveHandler Doc.PrintPage, AddressOf PrintPageHandler1
                            Next
                        End If
                        Doc.PrinterSettings.PrinterName = Users_Text01
                        For k As Double = 1 To Val(frm.CPrint.Text)
                            AddHandler Doc.PrintPage, AddressOf PrintPageHandler2
                            Doc.Print()
                            RemoveHandler Doc.PrintPage, AddressOf PrintPageHandler2
                        Next
                        If Users_Check(25) = True Then Call Print_Sections()
                    End If
                End If
            ElseIf i = MsgBoxResult.Cancel Then
                Send = False
                Ok = False
                ' Cancel turns the order back into a draft, as in the other payment kinds.
                Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If
            Call Open_Pole()
        End If
        BBarCode.Focus()
    End Sub
    ''' <summary>
    ''' Prints one kitchen ticket per section, then one per source, for the names found on the grid
    ''' lines, each on the printer named by the ACC_Z row whose Ras equals that name; a name without
    ''' such a row prints nothing. Section and Source are set before each Print so the page handlers
    ''' know which lines to take.
    ''' </summary>
    Private Sub Print_Sections()
        Dim Doc As New Printing.PrintDocument
        ' The empty last argument asks for the full list rather than the list for one printer.
        Fill_Sections(Section, Sections, DG1, "")
        For k As Integer = 0 To Sections.Items.Count - 1
            Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(Sections.Items(k), "'", "''") & "'", "ACC_Z", DS)
            If DS.Tables("ACC_Z").Rows.Count > 0 Then
                Section = Sections.Items(k)
                ' The ACC_Z row's UserName holds the printer name.
                Doc.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                AddHandler Doc.PrintPage, AddressOf PrintPageHandler3
                Doc.Print()
                RemoveHandler Doc.PrintPage, AddressOf PrintPageHandler3
            End If
            ' The ACC_Z table is cleared after each name so the next lookup starts empty.
            DS.Tables("ACC_Z").Clear()
        Next
        Fill_Sources(Source, Sources, DG1, "")
        For k As Integer = 0 To Sources.Items.Count - 1
            Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(Sources.Items(k), "'", "''") & "'", "ACC_Z", DS)
            If DS.Tables("ACC_Z").Rows.Count > 0 Then
                Source = Sources.Items(k)
                Doc.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                AddHandler Doc.PrintPage, AddressOf PrintPageHandler5
                Doc.Print()
                RemoveHandler Doc.PrintPage, AddressOf PrintPageHandler5
            End If
            DS.Tables("ACC_Z").Clear()
        Next
    End Sub
    ''' <summary>
    ''' Shows the VIP's name (ACC_B row Pay) as GroupBox3's caption; nothing happens when no VIP is
    ''' set.
    ''' </summary>
    Private Sub Read_Customer_VIP()
        On Error Resume Next
        If Pay = 0 Then Exit Sub
        Read_To_DataSet("SELECT * FROM [ACC_B] Where [Number] = " & Pay, "ACC_B", DS)
        If DS.Tables("ACC_B").Rows.Count > 0 Then
            GroupBox3.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
        End If
        DS.Tables("ACC_B").Clear()
    End Sub
    ''' <summary>
    ''' Sets which buttons are enabled or visible from the user's permissions and the order state. A
    ''' posted order disables the three payment buttons unless Users_CheckL(0) is set; otherwise
    ''' they follow Users_Check(24). Draft save is off for posted orders and when New_Edit(18) is
    ''' off, which also disables both kitchen print buttons. The discount, VAT and extras boxes are
    ''' read-only without Users_EmpChk(90).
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
        CmdTransfer.Enabled = Users_EmpChk(87)
        CmdCombine.Enabled = Users_Check(30)
        CmdCashDrawer.Enabled = Users_Check(9)
        ' A posted order cannot be saved as a draft again.
        If CmdDraftSave.Enabled = True Then CmdDraftSave.Enabled = Not (Send)
        If New_Edit(18) = False Then
            CmdPrint2.Enabled = False
            CmdPrint3.Enabled = False
        End If
        SolH.ReadOnly = Not (Users_EmpChk(90))
        MVAT.ReadOnly = Not (Users_EmpChk(90))
        SolOther.ReadOnly = Not (Users_EmpChk(90))
        ' These two checks only ever turn a button off, so an earlier disable stays in force.
        If CmdAddOrder.Enabled = True Then CmdAddOrder.Enabled = Users_EmpChk(81)
        CmdInvList.Enabled = Users_EmpChk(82)
        CmdDraftList.Enabled = Users_EmpChk(83)
        If CmdAccount.Enabled = True Then CmdAccount.Enabled = Users_EmpChk(84)
        ' The round button shows only with Users_Check(23), the same switch that makes the payment
        ' buttons round the net.
        CmdRound.Visible = Users_Check(23)
        Audit.Enabled = Users_CheckL(106)
        ' SP is visible only when ELVIZA22 is set.
        SP.Visible = ELVIZA22
    End Sub
    ''' <summary>
    ''' Recalculates one line after an edit and sends it to the customer display. When the total
    ''' (13) was edited and there is a quantity, the unit price becomes total ÷ quantity; otherwise
    ''' the total becomes quantity × price less the line discount percent in column 10. Example: 3 ×
    ''' 2.50 = 7.50, less 10 % gives 6.75. Lines without a code are left alone.
    ''' </summary>
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        Dim ns As String
        With DG1
            If .Rows(Row).Cells(2).Value <> "" Then
                ' Example of the reverse path: a total of 9 on a quantity of 4 sets the unit price
                ' to 2.25.
                If Col = 13 And Val(.Rows(Row).Cells(8).Value) <> 0 Then
                    .Rows(Row).Cells(12).Value = Math.Round(Val(.Rows(Row).Cells(13).Value) / Val(.Rows(Row).Cells(8).Value), Users_Digits)
                Else
                    .Rows(Row).Cells(13).Value = Math.Round(Val(.Rows(Row).Cells(8).Value) * Val(.Rows(Row).Cells(12).Value), Users_Digits)
                    .Rows(Row).Cells(13).Value = Math.Round(Val(.Rows(Row).Cells(13).Value) - (Val(.Rows(Row).Cells(13).Value) * Val(.Rows(Row).Cells(10).Value) / 100), Users_Digits)
                End If
                ' With Users_Check(19), a positive quantity edit in column 8 also calls
                ' Add_Free_Item for the order, grid and account.
                If Users_Check(19) = True And Val(.Rows(Row).Cells(8).Value) > 0 And Col = 8 Then Call Add_Free_Item(NumRec, DG1, SCode)
                ' Order totals follow every line change.
                Call SumNumbers()
                If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
                    ns = ""
                    If Users_ACC_T_Currency = "" Then
                        ' Display type 0 first gets the unit price right-aligned after MaxChar −
                        ' 10 spaces and the currency, or two spaces without one. Example: MaxChar
                        ' 20, no currency, price 6.75 gives 10 spaces, 2 spaces and "    6.75", 20
                        ' characters in all.
                        ns = ns.PadRight(Users_ACC_T_MaxChar - 10, " ") & "  "
                    Else
                        ns = ns.PadRight(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                    End If
                    ns = ns & Format(Val(.Rows(Row).Cells(12).Value), "0.00").PadLeft(8)
                    If Users_ACC_T_ScreenType = 0 Then
                        Pole.Write(ns)
                        ' Second line: the total caption cut to MaxChar − 10 characters and
                        ' right-aligned, then the currency and the net amount.
                        ns = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
                        If Users_ACC_T_Currency = "" Then
                            ns = ns.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                        Else
                            ns = ns.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                        End If
                        ns = ns & Format(Val(SolNet.Text), "0.00").PadLeft(8)
                        Pole.Write(ns)
                    Else
                        Dim s As String = ""
                        ' Other display types get raw codes: the welcome value and MaxChar as
                        ' single characters, then TotalText read as a comma-separated list of
                        ' character codes.
                        Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
                        Pole.Write(Convert.ToString(ChrW(Users_ACC_T_MaxChar)))
                        Dim y() As String = Split(Users_ACC_T_TotalText, ","), i As Integer
                        For i = 0 To y.Length - 1
                            If y(i) <> "" Then s = s & Convert.ToString(ChrW(Val(y(i))))
                        Next
                        Pole.Write(Convert.ToString(s))
                        Pole.Write(Format(Val(ns), "0.00"))
                    End If
                End If
                ' With more than one monitor the second screen gets the item code, its price with
                ' the currency, the grid and the net.
                If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
                    Second_Screen.Set_Item(.Rows(Row).Cells(2).Value, Users_ACC_T_Currency & " " & Format(Val(.Rows(Row).Cells(12).Value), "0.00"), DG1, SolNet.Text)
                End If
            End If
        End With
    End Sub
#End Region

    ''' <summary>
    ''' Recomputes every order total from the grid: tax per line into column 14, the total, the
    ''' quantity sum, the line count, the percent discount into SolH, the VAT, up to three extra
    ''' charges and finally SolNet. Each figure is written to its text box and read back with Val,
    ''' so the boxes hold the running sums.
    ''' </summary>
    Private Sub SumNumbers()
        On Error Resume Next
        ' Nothing happens while dano is False, during loading or while a run is already in
        ' progress.
        If dano = False Then Exit Sub
        Dim SN As Double = 0
        ' dano is cleared for the run because writing to MVAT and SolH below fires
        ' SolH_TextChanged, which would call this method again.
        dano = False
        ' All running sums start from 0.
        Total.Text = 0 : SumNum.Text = 0 : SolNet.Text = 0 : MVAT.Text = 0 : SumLines.Text = 0
        If DG1.RowCount > 0 Then

            For i As Integer = 0 To DG1.RowCount - 1
                'الضريبة
                If Audit.Checked = True Then
                    ' Prices without VAT (Audit on): tax = total × rate / 100, so 100 at 15 %
                    ' gives 15. Prices with VAT: tax = total − total / (1 + rate / 100), so 115 at
                    ' 15 % gives 15.
                    DG1.Item(14, i).Value = Math.Round(Val(DG1.Item(13, i).Value) * Val(DG1.Item(11, i).Value) / 100, Users_Digits) 'مجموع الضريبة للبند
                Else
                    DG1.Item(14, i).Value = Math.Round(Val(DG1.Item(13, i).Value) - Val(DG1.Item(13, i).Value) / (1 + (Val(DG1.Item(11, i).Value) / 100)), Users_Digits) 'مجموع الضريبة للبند
                End If
                MVAT.Text = Val(MVAT.Text) + Val(DG1.Item(14, i).Value)
                Total.Text = Val(Total.Text) + Val(DG1.Item(13, i).Value)
                'الكميات
                SumNum.Text = Val(SumNum.Text) + Val(DG1.Item(8, i).Value)
                'خصم
                If Discount <> 0 And Val(DG1.Item(19, i).Value) <> -1 Then SN += Val(DG1.Item(13, i).Value) * Discount / 100

                ' Only rows with a code count as lines, but every row gets its row number in the
                ' header.
                If DG1.Item(2, i).Value <> "" Then SumLines.Text = Val(SumLines.Text) + 1
                DG1.Rows(i).HeaderCell.Value = (i + 1).ToString
            Next

            Total.Text = Math.Round(Val(Total.Text), Users_Digits)
            SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)

            ' SolH is replaced by the percent discount only when a percent is set, so a typed
            ' discount amount survives otherwise. Rows whose column 19 is −1 get no discount: at
            ' 10 % with lines of 50 and 30, where the 30 line has −1, SolH = 5.
            If Discount <> 0 Then SolH.Text = Math.Round(SN, Users_Digits)

            ' With Users_Check(26), VAT is one flat rate (Amount1) on the discounted total.
            ' Otherwise the summed line VAT is scaled to the part left after discount: line VAT 15
            ' on a total of 100 with SolH 10 gives 15 × 90 / 100 = 13.5.
            If Users_Check(26) = True Then
                MVAT.Text = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_Amount1) / 100, Users_Digits)
            Else
                ' Without a discount or without a total, the summed line VAT is kept as it is.
                If Val(SolH.Text) = 0 Or Val(Total.Text) = 0 Then
                    MVAT.Text = Math.Round(Val(MVAT.Text), Users_Digits)
                Else
                    MVAT.Text = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(MVAT.Text) / Val(Total.Text), Users_Digits)
                End If
            End If
            ' Extra charges are added only when Num1 is 0; any other value sets the VAT to zero.
            ' Each charge needs a caption (Note2 to Note4) and an amount (NumDoc2 to NumDoc4): a
            ' plain number is a fixed amount, a value with '%' a percent of the discounted total,
            ' so "5%" on 200 − 20 gives 9.
            If Users_ACC_T_Num1 = 0 Then
                Dim Tax1, Tax2, Tax3 As Double : Tax1 = 0 : Tax2 = 0 : Tax3 = 0
                If Users_ACC_T_Note2 <> "" And Users_ACC_T_NumDoc2 <> "" Then
                    If Users_ACC_T_NumDoc2.IndexOf("%") = -1 Then
                        Tax1 = Val(Users_ACC_T_NumDoc2)
                    Else
                        Tax1 = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc2.Replace("%", "")) / 100, Users_Digits)
                    End If
                End If
                If Users_ACC_T_Note3 <> "" And Users_ACC_T_NumDoc3 <> "" Then
                    If Users_ACC_T_NumDoc3.IndexOf("%") = -1 Then
                        Tax2 = Val(Users_ACC_T_NumDoc3)
                    Else
                        Tax2 = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc3.Replace("%", "")) / 100, Users_Digits)
                    End If
                End If
                If Users_ACC_T_Note4 <> "" And Users_ACC_T_NumDoc4 <> "" Then
                    If Users_ACC_T_NumDoc4.IndexOf("%") = -1 Then
                        Tax3 = Val(Users_ACC_T_NumDoc4)
                    Else
                        Tax3 = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc4.Replace("%", "")) / 100, Users_Digits)
                    End If
                End If
                ' The extra charges are folded into MVAT, which PrintPageHandler2 later splits
                ' apart again.
                MVAT.Text = Math.Round(Val(MVAT.Text) + Tax1 + Tax2 + Tax3, Users_Digits)
            Else
                MVAT.Text = 0
            End If

            ' Without Audit, prices already hold VAT and MVAT is not added. With Audit, net =
            ' total + VAT + rounding + extras − discount: 200 + 27 + 0 + 0 − 20 = 207.
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If
        ' Recalculation is allowed again.
        dano = True
    End Sub


    Private Sub CmdDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDown.Click
        If DG1.CurrentRow.Index < DG1.Rows.Count - 1 Then DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
    End Sub

    Private Sub CmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdUp.Click
        If DG1.CurrentRow.Index > 0 Then DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index - 1).Cells(DG1.CurrentCell.ColumnIndex)
    End Sub

    ''' <summary>
    ''' Moves to the next visible column with a higher index in the current row; nothing happens at
    ''' the last one.
    ''' </summary>
    Private Sub CmdLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdLeft.Click
        If DG1.CurrentCell.ColumnIndex < DG1.ColumnCount - 1 Then
            i = DG1.CurrentCell.ColumnIndex
            Do While i < DG1.ColumnCount - 1
                i += 1
                If DG1.Columns(i).Visible = True Then
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                    Exit Sub
                End If
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Moves to the nearest visible column with a lower index in the current row; nothing happens
    ''' at the first one.
    ''' </summary>
    Private Sub CmdRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRight.Click
        If DG1.CurrentCell.ColumnIndex > 0 Then
            i = DG1.CurrentCell.ColumnIndex
            Do While i > 0
                i -= 1
                If DG1.Columns(i).Visible = True Then
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                    Exit Sub
                End If
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Deletes the current grid line. On a saved order, deleting a line already printed ("P" or
    ''' "PP") needs a password through FrmPassE unless Users_Check(20) is set, and PassGo carries
    ''' the answer. Each deletion from a saved order is logged in Stock_M with the line's name,
    ''' quantity, price and total and a note built from Del_UserName and the date and time.
    ''' </summary>
    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        On Error Resume Next
        If DG1.RowCount = 0 Then Exit Sub
        If Users_Check(20) = False And NumRec <> 0 And (DG1.Item(5, DG1.CurrentRow.Index).Value = "P" Or DG1.Item(5, DG1.CurrentRow.Index).Value = "PP") Then

            ' PassGo is reset before the dialog, so only a True left by FrmPassE lets the deletion
            ' go on.
            PassGo = False : LPass_Users_F = "Check20" : LPass = True : FrmPassE.ShowDialog(Me)
        Else
            PassGo = True
        End If

        If PassGo = True Then
            If NumRec <> 0 Then
                ' Del_UserName keeps growing, since each deletion appends its date and time to the
                ' text already there.
                Del_UserName = Del_UserName & " - " & Format(SDate.Value, "dd/MM/yyyy") & "-" & Now.Hour & ":" & Now.Minute
                Data_Insert("Stock_M", "[Number], [Num], " & _
                        "[Name], [Qty], [UPrice], [Total], [Note]", NumRec & ", 0, '" & _
                    Replace(CStr(DG1.Item(3, DG1.CurrentRow.Index).Value), "'", "''") & "', " & _
                    Val(DG1.Item(8, DG1.CurrentRow.Index).Value) & ", " & _
                    Val(DG1.Item(12, DG1.CurrentRow.Index).Value) & ", " & _
                    Val(DG1.Item(13, DG1.CurrentRow.Index).Value) & ", '" & _
                    Replace(Del_UserName, "'", "''") & "'")
            End If
            ' The row goes from the grid only; the saved lines change at the next save.
            DG1.Rows.RemoveAt((DG1.CurrentRow.Index))
            SumNumbers() : DG1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Asks for a search text, starting with the last one, and selects the first visible cell after
    ''' the current one whose shown text contains it, going right along the row and then row by row
    ''' downwards. The search does not wrap to the top.
    ''' </summary>
    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        Dim X, Y As Integer

        If DG1.RowCount = 0 Then Exit Sub
        Dim Fm As New FrmKey

        Fm.Text1.Text = SFind
        If Fm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SFind = Fm.Text1.Text
            If SFind = "" Then Exit Sub

            ' Y starts one column past the current cell and is reset to 0 for every later row.
            Y = DG1.CurrentCell.ColumnIndex + 1
            For X = DG1.CurrentRow.Index To DG1.RowCount - 1
                For Y = Y To DG1.ColumnCount - 1
                    If DG1.Columns(Y).Visible = False Then
                    Else
                        ' FormattedValue is the text as shown, so numbers match as they are
                        ' displayed.
                        Ok = (InStr(CStr(DG1.Rows(X).Cells(Y).FormattedValue), SFind) <> 0)
                        If Ok = True Then DG1.Rows(X).Cells(Y).Selected = True : DG1.Focus() : Exit Sub
                    End If
                Next Y
                Y = 0
                Application.DoEvents()
            Next X
        End If
    End Sub

    ''' <summary>
    ''' Sorts the lines by name, drops the rows without a name, and adds fifty blank rows again.
    ''' </summary>
    Private Sub CmdRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRef.Click
        On Error Resume Next
        DG1.Sort(DG1.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        For i As Integer = DG1.RowCount - 1 To 0 Step -1
            ' Rows with no name are removed wherever the sort put them: .NET sorts them to the
            ' top, Mono to the bottom.
            If DG1.Item(3, i).Value = "" Or DG1.Item(3, i).Value Is Nothing Then
                DG1.Rows.RemoveAt(i)
            End If
        Next
        ' New blank rows go at the end, after the sorted lines.
        DG1.RowCount += 50 : SumNumbers()
    End Sub

    ''' <summary>
    ''' Prints the full receipt (PrintPageHandler2) on the receipt printer Users_Text01 with no
    ''' amount received and no change.
    ''' </summary>
    Private Sub CmdPrint1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint1.Click
        On Error Resume Next
        Dim PD As New System.Drawing.Printing.PrintDocument
        ' Zero received and zero change are printed on this copy.
        tColor = 0 : tMensure = 0

        PD.PrinterSettings.PrinterName = Users_Text01
        AddHandler PD.PrintPage, AddressOf PrintPageHandler2
        PD.Print()
        RemoveHandler PD.PrintPage, AddressOf PrintPageHandler2
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Prints the kitchen tickets for all sections and sources on the single printer Users_Text02
    ''' instead of each section's own printer. The invoice number is checked first so a clash gets
    ''' new numbers, and if any ticket was printed the order is saved, so the "P"/"PP" marks set by
    ''' the handlers are stored with the lines; otherwise the connection is just closed.
    ''' </summary>
    Private Sub CmdPrint2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint2.Click
        On Error Resume Next
        Dim PD As New System.Drawing.Printing.PrintDocument
        Open_Net()
        ' Is_Older runs only when there is an invoice number.
        If Trim(NumInv.Text) = "" Then Ok = True : Else Is_Older()
        ' A clash takes fresh numbers before the tickets print them.
        If Ok = False Then Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text) : Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)

        tColor = 0 : tMensure = 0
        Fill_Sections(Section, Sections, DG1, Users_Text02)

        For i As Integer = 0 To Sections.Items.Count - 1
            Section = Sections.Items(i)
            PD.PrinterSettings.PrinterName = Users_Text02
            AddHandler PD.PrintPage, AddressOf PrintPageHandler3
            PD.Print()
            RemoveHandler PD.PrintPage, AddressOf PrintPageHandler3
        Next
        Fill_Sources(Source, Sources, DG1, Users_Text02)
        For i As Integer = 0 To Sources.Items.Count - 1
            Source = Sources.Items(i)
            PD.PrinterSettings.PrinterName = Users_Text02
            AddHandler PD.PrintPage, AddressOf PrintPageHandler5
            PD.Print()
            RemoveHandler PD.PrintPage, AddressOf PrintPageHandler5
        Next
        ' S_Save(True, False) uses the connection opened above and closes it at its end.
        If Sections.Items.Count + Sources.Items.Count > 0 Then S_Save(True, False) : Else Close_Net()

        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Same as CmdPrint2, but every ticket goes to printer Users_Text03.
    ''' </summary>
    Private Sub CmdPrint3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint3.Click
        On Error Resume Next
        Dim PD As New System.Drawing.Printing.PrintDocument
        Open_Net()
        If Trim(NumInv.Text) = "" Then Ok = True : Else Is_Older()
        If Ok = False Then Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text) : Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)

        tColor = 0 : tMensure = 0
        Fill_Sections(Section, Sections, DG1, Users_Text03)

        For i As Integer = 0 To Sections.Items.Count - 1
            Section = Sections.Items(i)
            PD.PrinterSettings.PrinterName = Users_Text03
            AddHandler PD.PrintPage, AddressOf PrintPageHandler3
            PD.Print()
            RemoveHandler PD.PrintPage, AddressOf PrintPageHandler3
        Next
        Fill_Sources(Source, Sources, DG1, Users_Text03)
        For i As Integer = 0 To Sources.Items.Count - 1
            Source = Sources.Items(i)
            PD.PrinterSettings.PrinterName = Users_Text03
            AddHandler PD.PrintPage, AddressOf PrintPageHandler5
            PD.Print()
            RemoveHandler PD.PrintPage, AddressOf PrintPageHandler5
        Next
        If Sections.Items.Count + Sources.Items.Count > 0 Then S_Save(True, False) : Else Close_Net()

        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Edits the current line's note (column 15) in FrmKey, limited to 50 characters.
    ''' </summary>
    Private Sub CmdAddNote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddNote.Click
        On Error Resume Next
        If DG1.RowCount = 0 Then Exit Sub
        Dim Fm As New FrmKey
        DG1.Focus()
        Fm.Text1.MaxLength = 50
        Fm.Text1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value
        If Fm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then DG1.Item(15, DG1.CurrentRow.Index).Value = Fm.Text1.Text
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Lets the user pick another table for the order. On a saved order whose table name changed, a
    ''' table-change ticket (PrintPageHandler4) goes to the printer of each section on the grid,
    ''' with the old table name passed in gStr1.
    ''' </summary>
    Private Sub CmdCustomer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCustomer.Click
        On Error Resume Next
        Dim AccX As String
        Dim fm2 As New FrmSME3
        AccX = Customer.Text

        fm2.xMain = False
        If fm2.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' FoFo holds the picked table's ACC_X number.
            tFoFo = FoFo
            Read_To_DataSet("SELECT * FROM [ACC_X] Where [Number] = " & tFoFo, "ACC_X", DS)

            If DS.Tables("ACC_X").Rows.Count > 0 Then
                NCustomer = CInt(DS.Tables("ACC_X").Rows(0)("Number").ToString)
                Customer.Text = DS.Tables("ACC_X").Rows(0)("UserName").ToString
            End If
            DS.Tables("ACC_X").Clear()
            ' New orders and unchanged tables print nothing.
            If NumRec <> 0 And AccX <> Customer.Text Then
                Dim PD As New System.Drawing.Printing.PrintDocument
                Dim n As Integer
                Fill_Sections_For_Table(Section, Sections, DG1)
                For n = 0 To Sections.Items.Count - 1
                    Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(CStr(Sections.Items(n)), "'", "''") & "'", "ACC_Z", DS)
                    If DS.Tables("ACC_Z").Rows.Count > 0 Then
                        Section = Sections.Items(n)
                        ' gStr1 carries the previous table name into PrintPageHandler4.
                        gStr1 = AccX
                        PD.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0)("UserName").ToString
                        AddHandler PD.PrintPage, AddressOf PrintPageHandler4
                        PD.Print()
                        RemoveHandler PD.PrintPage, AddressOf PrintPageHandler4
                    End If
                    DS.Tables("ACC_Z").Clear()
                Next
            End If
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Saves the order as a draft. With Users_Check(25), the section tickets are printed first,
    ''' after opening the connection and checking the invoice number, and the save then runs with
    ''' Net = False; otherwise S_Save opens the connection itself.
    ''' </summary>
    Private Sub CmdDraftSaves()
        On Error Resume Next
        tColor = 0 : tMensure = 0
        If Users_Check(25) = True Then
            Open_Net()
            If Trim(NumInv.Text) = "" Then Ok = True : Else Is_Older()
            If Ok = False Then Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text) : Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            Print_Sections() : Send = False : S_Save(True, False)
        Else
            Send = False : S_Save(True, True)
        End If
    End Sub

    Private Sub CmdDraftSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDraftSave.Click
        CmdDraftSaves()
    End Sub


    ''' <summary>
    ''' Posts the order as a cash sale. With Users_EmpChk(97) the date is forced to the current
    ''' business day (the day before when it is before 6 a.m.) and PayTime is read again if the date
    ''' changed. With Users_Check(23) the net is rounded to a multiple of Users_ACC_T_Num7 and the
    ''' difference kept in Payment. The whole net is taken as paid in cash, and the form closes when
    ''' the save went through.
    ''' </summary>
    Private Sub CmdCashs()
        Dim MyDate As DateTime

        Dim MinDate As DateTime
        Dim MaxDate As DateTime


        If Users_EmpChk(97) Then
            MyDate = Now.Date
            If Now.Hour <= 5 Then
                MyDate = DateAdd("D", -1, Now.Date)
            End If
            If SDate.Value <> MyDate Then : SDate.Value = MyDate : Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text) : End If
        End If

        If Users_Check(23) Then
            If Audit.Checked = False Then
                ' The net is first worked out without any earlier rounding, so repeated use does
                ' not stack adjustments.
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
            ' Example: net 12.30 with Num7 0.25 gives 12.30 / 0.25 = 49.2, rounded to 49, and 49 ×
            ' 0.25 = 12.25, so Payment = −0.05 and the net becomes 12.25.
            Payment = Math.Round(Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text), Users_Digits)
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If
        ' A cash sale takes the whole net as cash paid.
        SolD = SolNet.Text : SolPay = SolNet.Text
        PCash = SolD : PCredit = 0 : PDebit = 0

        PayE = "Cash"
        Send = True
        Save(True)
        ' Ok stays False when the save was refused or the payment dialog cancelled, and the form
        ' then stays open.
        If Ok Then Me.Close()
    End Sub
    Private Sub CmdCash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCash.Click
        CmdCashs()
        BBarCode.Focus()
    End Sub
    ''' <summary>
    ''' Posts the order as a card sale, with the same business-day and rounding steps as a cash
    ''' sale; nothing is cash and the whole net is paid by card.
    ''' </summary>
    Private Sub CmdCredit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCredit.Click
        Dim MyDate As DateTime
        Dim MinDate As DateTime
        Dim MaxDate As DateTime


        If Users_EmpChk(97) Then
            MyDate = Now.Date
            If Now.Hour <= 5 Then
                MyDate = DateAdd("D", -1, Now.Date)
            End If
            If SDate.Value <> MyDate Then : SDate.Value = MyDate : Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text) : End If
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

        ' Card sale: nothing taken in cash, the whole net paid by card.
        SolD = 0 : SolPay = SolNet.Text : PCash = 0 : PCredit = SolPay : PDebit = 0

        PayE = "Credit"
        Send = True
        Save(True)
        BBarCode.Focus()
        If Ok Then Me.Close()
    End Sub

    ''' <summary>
    ''' Posts the order with PayE "Debit", which makes Save show the split dialog where the cash,
    ''' card and account parts are entered; the amounts come from that dialog, not from here.
    ''' </summary>
    Private Sub CmdAccount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAccount.Click
        Dim MyDate As DateTime
        Dim MinDate As DateTime
        Dim MaxDate As DateTime


        If Users_EmpChk(97) Then
            MyDate = Now.Date
            If Now.Hour <= 5 Then
                MyDate = DateAdd("D", -1, Now.Date)
            End If
            If SDate.Value <> MyDate Then : SDate.Value = MyDate : Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text) : End If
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
        Save(True)
        BBarCode.Focus()
        If Ok Then Me.Close()
    End Sub

    ''' <summary>
    ''' Puts a calculator result into the current cell by the same path as typing: it fills Text1,
    ''' marks it visible and commits it with PSetCellValue.
    ''' </summary>
    Private Sub CmdCalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCalc.Click
        Dim Calc As New Calculator
        If Calc.ShowDialog(Me) = DialogResult.OK Then
            ' Only columns 8 and above take a calculator result. When ELVIZA22 is set, the
            ' permission checks below are skipped.
            If DG1.Rows.Count > 0 And DG1.CurrentCell.ColumnIndex >= 8 Then
                If Not ELVIZA22 Then
                    If (DG1.CurrentCell.ColumnIndex = 12 Or DG1.CurrentCell.ColumnIndex = 13) And Not Users_EmpChk(91) Then
                        Exit Sub
                    ElseIf DG1.Item(5, DG1.CurrentRow.Index).Value = "P" And DG1.CurrentCell.ColumnIndex = 8 And Not Users_Check(17) Then
                        Exit Sub
                    ElseIf DG1.Item(5, DG1.CurrentRow.Index).Value = "PP" And DG1.CurrentCell.ColumnIndex = 8 And Not Users_Check(17) Then
                        Exit Sub
                    End If
                End If
                ' The calculator's display text is taken as the value.
                Text1.Text = Calc.LBlDisplay.Text
                Text1.Visible = True
                PSetCellValue(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index)
            End If
        End If
        BBarCode.Focus()
    End Sub
    ''' <summary>
    ''' Starts a new order. If the payment buttons are enabled and Users_Check(0) is set, the user
    ''' is asked whether to save the current one: Cancel stops, Yes saves it. A table must then be
    ''' picked; cancelling the table picker closes the form.
    ''' </summary>
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        Ok = True
        If CmdCash.Enabled And Users_Check(0) = True Then
            ' T_NumRec is used here to hold the message box answer.
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, STitle)
            If T_NumRec = MsgBoxResult.Cancel Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = MsgBoxResult.Yes Then S_Save(False, True)
        End If
        ' A refused save leaves Ok False and the new order is not started.
        If Ok Then
            Dim NewInv As New FrmSME3
            NewInv.xMain = True
            If NewInv.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                tFoFo = FoFo
            Else
                Me.Cursor = Cursors.Default
                Me.Close() : Exit Sub
            End If
            New_Edit(18) = True
            ' NumRec 0 makes Fill_Card prepare a new record.
            NumRec = 0
            Fill_Card()
            GroupBox1.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Draws a short payment slip: order number, payment kind, table (with the account name for
    ''' account sales), the amounts due, received (tColor) and change (tMensure), the waiter, and
    ''' the date, time and user.
    ''' </summary>
    Private Sub PrintPageHandler1(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim MyFont As New Font("Tahoma", 8)
        Dim Myfont1 As New Font("Tahoma", 8, FontStyle.Bold)
        Dim Str As StringFormat = New StringFormat()
        Str.Alignment = StringAlignment.Center
        Str.LineAlignment = StringAlignment.Center
        Str.Trimming = StringTrimming.EllipsisCharacter
        ' The centring set above is replaced by Near, so text drawn at a point starts there.
        Str.Alignment = StringAlignment.Near
        e.Graphics.DrawString("No : " & PayTime.Text, MyFont, Brushes.Black, 30, 10, Str)
        If PayE = "Cash" Then
            e.Graphics.DrawString("(CASH)", MyFont, Brushes.Black, 220, 10, Str)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(CREDIT CARD)", MyFont, Brushes.Black, 180, 10, Str)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(CREDIT)", MyFont, Brushes.Black, 200, 10, Str)
        End If
        If PayE = "Debit" Then
            e.Graphics.DrawString("Table : " & Customer.Text & " - " & SName.Text, Myfont1, Brushes.Black, New RectangleF(5, 30, 260, 20), Str)
        Else
            e.Graphics.DrawString("Table : " & Customer.Text, Myfont1, Brushes.Black, New RectangleF(5, 30, 260, 20), Str)
        End If
        ' gStr is a shared global reused for each box's text.
        gStr = "Req : " & SolNet.Text
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 50, 100, 20))
        e.Graphics.DrawString(gStr, Myfont1, Brushes.Black, New RectangleF(5, 50, 100, 20), Str)
        gStr = "Rec : " & tColor
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(105, 50, 100, 20))
        e.Graphics.DrawString(gStr, Myfont1, Brushes.Black, New RectangleF(105, 50, 100, 20), Str)
        gStr = "Ref : " & tMensure
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(205, 50, 65, 20))
        e.Graphics.DrawString(gStr, Myfont1, Brushes.Black, New RectangleF(205, 50, 65, 20), Str)
        Str.Alignment = StringAlignment.Center
        If SalesMan.Text <> "" Then
            e.Graphics.DrawString("Waiter : " & SalesMan.Text, Myfont1, Brushes.Black, New RectangleF(5, 70, 265, 30), Str)
        End If
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, Myfont1, Brushes.Black, New RectangleF(5, 90, 265, 30), Str)
        ' The slip is always one page.
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws the full receipt on one page: logo or first header line, the other header lines, table
    ''' and payment kind, persons, VIP and account, column headings, one row per line, sub-total,
    ''' discount, VAT, extra charges, net, payment details and footers. The class-level i is used as
    ''' the running y position in points. Every call also raises the copy count CPay and stores it
    ''' on a saved order.
    ''' </summary>
    Private Sub PrintPageHandler2(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim RowHeight As Integer = 0
        Dim FntCompName As New Font("Tahoma", 8)
        Dim FntHead As New Font("Tahoma", 8, FontStyle.Bold)
        Dim FntHead1 As New Font("Tahoma", 14, FontStyle.Bold)
        Dim FntHead2 As New Font("Tahoma", 12, FontStyle.Bold)
        Dim FormatRight As New StringFormat
        Dim S1 As Double
        Dim S2 As Double
        Dim S3 As Double
        Dim S4 As Double
        Dim S5 As Double
        FormatRight.Alignment = StringAlignment.Center
        FormatRight.LineAlignment = StringAlignment.Center
        FormatRight.Trimming = StringTrimming.EllipsisCharacter

        ' With a logo the text starts at 110; the first header line is drawn only without a logo,
        ' while i is still 10.
        If File.Exists(Application.StartupPath & "\Logo.Png") = True Then
            e.Graphics.DrawImage(Image.FromFile(Application.StartupPath & "\Logo.Png"), 70, 5, 135, 100)
            i = 110
        Else
            i = 10
        End If


        FormatRight.Alignment = StringAlignment.Center
        If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), FntHead1, Brushes.Black, New RectangleF(5, i, 265, 20), FormatRight)
            i = i + 20
        End If
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), FntCompName, Brushes.Black, New RectangleF(5, i, 265, 15), FormatRight)
            i = i + 15
        End If

        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), FntCompName, Brushes.Black, New RectangleF(5, i, 265, 15), FormatRight)
            i = i + 15
        End If

        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), FntCompName, Brushes.Black, New RectangleF(5, i, 265, 15), FormatRight)
            i = i + 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), FntCompName, Brushes.Black, New RectangleF(5, i, 265, 15), FormatRight)
            i = i + 15
        End If

        FormatRight.Alignment = StringAlignment.Near
        i = i + 10
        ' The table name is printed large after "No :".
        e.Graphics.DrawString("No : " & Customer.Text, FntHead1, Brushes.Black, 20, i, FormatRight)
        If PayE = "Cash" Then
            e.Graphics.DrawString("(CASH)", FntCompName, Brushes.Black, 220, i, FormatRight)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(CREDIT CARD)", FntCompName, Brushes.Black, 180, i, FormatRight)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(CREDIT)", FntCompName, Brushes.Black, 200, i, FormatRight)
        End If

        ' A persons count (CCode) takes its own row.
        If CCode.Text <> "" Then
            i = i + 20
            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Persons Qty : " & CCode.Text, FntCompName, Brushes.Black, New RectangleF(5, i, 260, 20), FormatRight)

        End If

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 1))

        ' A VIP name, when set, takes its own row.
        If Pay <> 0 Then
            i = i + 20
            FormatRight.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Customer VIP : " & GroupBox3.Text, FntHead, Brushes.Black, New RectangleF(5, i, 260, 20), FormatRight)

        End If
        If PayE = "Debit" Then
            i = i + 20
            FormatRight.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Account : " & SName.Text, FntHead, Brushes.Black, New RectangleF(5, i, 260, 20), FormatRight)

        End If
        FormatRight.Alignment = StringAlignment.Far
        ' Date on the right and waiter on the left share one row.
        e.Graphics.DrawString(Now.ToShortDateString, FntHead, Brushes.Black, New RectangleF(5, i + 20, 260, 30), FormatRight)


        FormatRight.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Waiter : " & SalesMan.Text, FntCompName, Brushes.Black, New RectangleF(5, i + 20, 260, 30), FormatRight)


        ' Users_EmpChk(93) chooses boxed cells; without it only horizontal rules are drawn.
        If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 50, 265, 1))

        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 50, 140, 20))
        FormatRight.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", FntHead, Brushes.Black, New RectangleF(5, i + 50, 140, 20), FormatRight)

        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i + 50, 30, 20))
        FormatRight.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", FntHead, Brushes.Black, New RectangleF(145, i + 50, 30, 20), FormatRight)


        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, i + 50, 45, 20))
        FormatRight.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Price", FntHead, Brushes.Black, New RectangleF(175, i + 50, 45, 20), FormatRight)


        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i + 50, 50, 20))
        FormatRight.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Amount", FntHead, Brushes.Black, New RectangleF(220, i + 50, 50, 20), FormatRight)

        ' The lines start 70 points below the last header row.
        i = i + 70
        If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        With DG1
            For Y = 0 To .RowCount - 1
                If .Item(2, Y).Value <> "" Then
                    ' With Users_Check(20) the printed unit price has the line discount taken off;
                    ' the amount column shows the saved line total either way.
                    If Users_Check(20) = True Then
                        S1 = Math.Round(Val(.Item(12, Y).Value) - Val(.Item(12, Y).Value) * Val(.Item(10, Y).Value) / 100, Users_Digits)
                    Else
                        S1 = Math.Round(Val(.Item(12, Y).Value), Users_Digits)
                    End If

                    S2 = Math.Round(Val(.Item(13, Y).Value), Users_Digits)

                    ' Lines with −1 in column 10 and a price of 0 are not printed.
                    If Val(.Item(10, Y).Value) = -1 And Val(.Item(12, Y).Value) = 0 Then

                    Else


                        ' Users_Check(27) gives 40-point rows with the English name (column 18)
                        ' under the name.
                        If Users_Check(27) = True Then
                            RowHeight = 40
                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 140, RowHeight))
                            FormatRight.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, Y).Value, FntCompName, Brushes.Black, New RectangleF(5, i, 140, 20), FormatRight)


                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i, 30, RowHeight))
                            FormatRight.Alignment = StringAlignment.Center

                            e.Graphics.DrawString(.Item(8, Y).Value, FntHead, Brushes.Black, New RectangleF(145, i, 30, RowHeight), FormatRight)

                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, i, 45, RowHeight))
                            FormatRight.Alignment = StringAlignment.Far

                            e.Graphics.DrawString(Format(S1, "0.00"), FntCompName, Brushes.Black, New RectangleF(175, i, 45, RowHeight), FormatRight)


                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, RowHeight))
                            FormatRight.Alignment = StringAlignment.Far

                            e.Graphics.DrawString(Format(S2, "0.00"), FntCompName, Brushes.Black, New RectangleF(220, i, 50, RowHeight), FormatRight)
                            If .Item(18, Y).Value <> "" Then

                                FormatRight.Alignment = StringAlignment.Far

                                e.Graphics.DrawString(.Item(18, Y).Value, FntCompName, Brushes.Black, New RectangleF(5, i + 20, 140, 20), FormatRight)
                            End If

                            ' Tall rows move down 20 points here and 20 more below, 40 in all.
                            i = i + 20
                        Else
                            RowHeight = 20
                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 140, RowHeight))
                            FormatRight.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, Y).Value, FntCompName, Brushes.Black, New RectangleF(5, i, 140, 20), FormatRight)


                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i, 30, RowHeight))
                            FormatRight.Alignment = StringAlignment.Center

                            e.Graphics.DrawString(.Item(8, Y).Value, FntHead, Brushes.Black, New RectangleF(145, i, 30, RowHeight), FormatRight)

                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, i, 45, RowHeight))
                            FormatRight.Alignment = StringAlignment.Far

                            e.Graphics.DrawString(Format(S1, "0.00"), FntCompName, Brushes.Black, New RectangleF(175, i, 45, RowHeight), FormatRight)


                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, RowHeight))
                            FormatRight.Alignment = StringAlignment.Far

                            e.Graphics.DrawString(Format(S2, "0.00"), FntCompName, Brushes.Black, New RectangleF(220, i, 50, RowHeight), FormatRight)


                        End If
                        i = i + 20
                    End If

                End If
                ' The rule is drawn after every grid row, printed or not.
                If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
            Next
        End With
        ' The three extra charges are worked out as in SumNumbers, so the VAT alone can be printed
        ' as MVAT minus their sum: MVAT 35 with charges of 9 and 5 prints a VAT of 21.
        S3 = 0
        S4 = 0
        S5 = 0
        If Users_ACC_T_Note2 <> "" And Users_ACC_T_NumDoc2 <> "" Then

            If Users_ACC_T_NumDoc2.IndexOf("%") = -1 Then
                S3 = Val(Users_ACC_T_NumDoc2)
            Else

                S3 = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc2.Replace("%", "")) / 100, Users_Digits)

            End If


        End If
        If Users_ACC_T_Note3 <> "" And Users_ACC_T_NumDoc3 <> "" Then

            If Users_ACC_T_NumDoc3.IndexOf("%") = -1 Then
                S4 = Val(Users_ACC_T_NumDoc3)
            Else

                S4 = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc3.Replace("%", "")) / 100, Users_Digits)

            End If


        End If

        If Users_ACC_T_Note4 <> "" And Users_ACC_T_NumDoc4 <> "" Then

            If Users_ACC_T_NumDoc4.IndexOf("%") = -1 Then
                S5 = Val(Users_ACC_T_NumDoc4)
            Else

                S5 = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc4.Replace("%", "")) / 100, Users_Digits)

            End If


        End If

        FormatRight.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Sub Total", FntHead, Brushes.Black, New RectangleF(5, i, 140, 20), FormatRight)

        FormatRight.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Val(Total.Text), "0.00"), FntHead, Brushes.Black, New RectangleF(145, i, 125, 20), FormatRight)
        ' The printed discount includes the rounding adjustment: SolH 10 with Payment −0.05 prints
        ' "9.95-".
        S1 = Math.Round(Val(SolH.Text) + Payment, Users_Digits)

        ' Discount and extras are printed only with Users_Check(32).
        If S1 <> 0 And Users_Check(32) = True Then
            i = i + 20

            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Discount", FntHead, Brushes.Black, New RectangleF(5, i, 140, 20), FormatRight)

            FormatRight.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(S1, "0.00") & "-", FntHead, Brushes.Black, New RectangleF(145, i, 125, 20), FormatRight)

        End If


        If Val(MVAT.Text) - (S3 + S4 + S5) <> 0 Then
            i = i + 20
            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString("VAT", FntHead, Brushes.Black, New RectangleF(5, i, 140, 20), FormatRight)

            gStr = Format(Val(MVAT.Text) - (S3 + S4 + S5), "0.00")
            FormatRight.Alignment = StringAlignment.Far
            e.Graphics.DrawString(gStr, FntHead, Brushes.Black, New RectangleF(145, i, 125, 20), FormatRight)
        End If

        If S3 <> 0 Then
            i = i + 20
            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString(Users_ACC_T_Note2, FntHead, Brushes.Black, New RectangleF(5, i, 140, 20), FormatRight)

            FormatRight.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(S3, "0.00"), FntHead, Brushes.Black, New RectangleF(145, i, 125, 20), FormatRight)


        End If
        If S4 <> 0 Then
            i = i + 20
            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString(Users_ACC_T_Note3, FntHead, Brushes.Black, New RectangleF(5, i, 140, 20), FormatRight)

            FormatRight.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(S4, "0.00"), FntHead, Brushes.Black, New RectangleF(145, i, 125, 20), FormatRight)


        End If

        If S5 <> 0 Then
            i = i + 20
            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString(Users_ACC_T_Note4, FntHead, Brushes.Black, New RectangleF(5, i, 140, 20), FormatRight)

            FormatRight.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(S5, "0.00"), FntHead, Brushes.Black, New RectangleF(145, i, 125, 20), FormatRight)


        End If
        If Val(SolOther.Text) <> 0 And Users_Check(32) = True Then
            i = i + 20
            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Extra", FntHead, Brushes.Black, New RectangleF(5, i, 140, 20), FormatRight)

            FormatRight.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(SolOther.Text), "0.00"), FntHead, Brushes.Black, New RectangleF(145, i, 125, 20), FormatRight)


        End If

        FormatRight.Alignment = StringAlignment.Near
        ' The net amount is printed large as "Balance".
        e.Graphics.DrawString("Balance", FntHead2, Brushes.Black, New RectangleF(5, i + 20, 140, 20), FormatRight)

        FormatRight.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Val(SolNet.Text), "0.00"), FntHead2, Brushes.Black, New RectangleF(145, i + 20, 125, 20), FormatRight)
        ' Account sales list the cash, card and account parts and the change; other sales show the
        ' amount received (tColor) and the change (tMensure).
        If PayE = "Debit" Then

            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Cash Payment", FntHead, Brushes.Black, New RectangleF(5, i + 40, 140, 20), FormatRight)

            FormatRight.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(PCash, "0.00"), FntHead, Brushes.Black, New RectangleF(145, i + 40, 125, 20), FormatRight)
            i = i + 20

            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Credit Card Payment", FntHead, Brushes.Black, New RectangleF(5, i + 40, 140, 20), FormatRight)

            FormatRight.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(PCredit, "0.00"), FntHead, Brushes.Black, New RectangleF(145, i + 40, 125, 20), FormatRight)

            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString("On Account", FntHead, Brushes.Black, New RectangleF(5, i + 60, 140, 20), FormatRight)

            FormatRight.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(PDebit, "0.00"), FntHead, Brushes.Black, New RectangleF(145, i + 60, 125, 20), FormatRight)

            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Change", FntHead, Brushes.Black, New RectangleF(5, i + 80, 140, 20), FormatRight)

            FormatRight.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(tMensure), "0.00"), FntHead, Brushes.Black, New RectangleF(145, i + 80, 125, 20), FormatRight)


            i = i + 20
        Else

            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Payment", FntHead, Brushes.Black, New RectangleF(5, i + 40, 140, 20), FormatRight)


            FormatRight.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(tColor), "0.00"), FntHead, Brushes.Black, New RectangleF(145, i + 40, 125, 20), FormatRight)

            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Change", FntHead, Brushes.Black, New RectangleF(5, i + 60, 140, 20), FormatRight)

            FormatRight.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(tMensure), "0.00"), FntHead, Brushes.Black, New RectangleF(145, i + 60, 125, 20), FormatRight)
        End If

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 80, 265, 1))
        ' Every copy rendered raises CPay, and on a saved order the new count is written at once.
        If NumRec <> 0 Then
            CPay = CPay + 1
            Data_UpDate("Stock_F", "[CPay] = " & CPay, " Where [Number] = " & NumRec)
        End If

        ' Drafts print "Order n Copy", posted orders just "n Copy".
        If Send = False Then
            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Order " & CPay & " Copy / No. " & PayTime.Text, FntHead, Brushes.Black, New RectangleF(5, i + 80, 265, 20), FormatRight)
        Else
            FormatRight.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " Copy / No. " & PayTime.Text, FntHead, Brushes.Black, New RectangleF(5, i + 80, 265, 20), FormatRight)
        End If

        FormatRight.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, FntHead, Brushes.Black, New RectangleF(5, i + 100, 265, 20), FormatRight)
        ' The invoice number is framed by stars.
        gStr = "* " & NumInv.Text & " *"

        e.Graphics.DrawString(gStr, FntHead, Brushes.Black, New RectangleF(5, i + 120, 265, 20), FormatRight)
        i = i + 160
        FormatRight.Alignment = StringAlignment.Center
        ' Up to five non-empty footer lines follow, 15 points apart.
        For t = 0 To 4
            If Users_ACC_T_Users_Footer(t) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(t), FntCompName, Brushes.Black, New RectangleF(5, i, 265, 15), FormatRight)
                i = i + 15
            End If
        Next
        e.HasMorePages = False

    End Sub

    ''' <summary>
    ''' Draws the kitchen ticket for one section (Section, matched against column 6). Gathered items
    ''' are expanded first: each component (Stock_C row) in this section is appended as a temporary
    ''' grid row whose column 0 is "ZZZZZZZZZZZZZZZZZZZZ", and the parent's column 4 counts such
    ''' components. The section's unprinted lines are then listed, grouped by column 7, and marked
    ''' "P", after which the temporary rows are removed and the original row order restored.
    ''' </summary>
    Private Sub PrintPageHandler3(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim Qty As Double = 0
        Dim RH As Integer = 0
        Dim txt1 As String = "First"
        Dim printFont As New Font("Tahoma", 8)
        Dim printFontB As New Font("Tahoma", 8, FontStyle.Bold)
        Dim printFontB4 As New Font("Tahoma", 14, FontStyle.Bold)
        Dim printFontB2 As New Font("Tahoma", 10, FontStyle.Bold)
        Dim FMT As New StringFormat
        FMT.Alignment = StringAlignment.Center
        FMT.LineAlignment = StringAlignment.Center
        FMT.Trimming = StringTrimming.EllipsisCharacter

        FMT.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), printFontB4, System.Drawing.Brushes.Black, New RectangleF(5, 60, 265, 20), FMT)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), printFont, System.Drawing.Brushes.Black, New RectangleF(5, 80, 265, 15), FMT)

        gStr1 = ""
        ' A section that already has printed lines gets " - Completion" in its heading.
        For v = 0 To DG1.RowCount - 1
            If DG1.Item(6, v).Value = Section And (DG1.Item(5, v).Value = "P" Or DG1.Item(5, v).Value = "PP") Then
                gStr1 = " - Completion"
                Exit For
            End If
        Next
        FMT.Alignment = StringAlignment.Near
        e.Graphics.DrawString("No : " & Customer.Text & gStr1 & "", printFontB4, System.Drawing.Brushes.Black, 20, 100, FMT)
        If CCode.Text <> "" Then
            FMT.Alignment = StringAlignment.Far
            e.Graphics.DrawString("Persons Qty : " & CCode.Text, printFont, System.Drawing.Brushes.Black, New RectangleF(5, 110, 260, 20), FMT)
        End If
        FMT.Alignment = StringAlignment.Far
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 130, 265, 1))
        e.Graphics.DrawString("*" & Section & "*", printFontB, System.Drawing.Brushes.Black, New RectangleF(5, 130, 260, 30), FMT)
        FMT.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Waiter : " & SalesMan.Text, printFontB, System.Drawing.Brushes.Black, New RectangleF(5, 130, 260, 30), FMT)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 215, 20))
        FMT.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", printFontB, System.Drawing.Brushes.Black, New RectangleF(5, 160, 215, 20), FMT)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, 160, 50, 20))
        FMT.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", printFontB, System.Drawing.Brushes.Black, New RectangleF(220, 160, 50, 20), FMT)

        ' The class-level i is the running y position of the lines.
        i = 180
        With DG1
            For v = 0 To .RowCount - 1
                ' Column 16 receives each row's position so the grid can be sorted back at the
                ' end.
                .Item(16, v).Value = v
            Next
            For v = 0 To .RowCount - 1
                ' Only gathered lines with a code that are not printed yet are expanded.
                If .Item(2, v).Value <> "" And CBool(.Item(17, v).Value) And .Item(5, v).Value <> "P" And .Item(5, v).Value <> "PP" Then

                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DG1.Item(2, v).Value & "", "'", "''") & "'", "Stock_A", DS)
                    Call Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString, "Stock_C", DS)

                    For z = 0 To DS.Tables("Stock_C").Rows.Count - 1
                        If DS.Tables("Stock_C").Rows(z).Item("Mensure").ToString = Section Then
                            .RowCount += 1
                            ' Column 4 of the parent counts how many of its components fall in
                            ' this section.
                            DG1.Item(4, v).Value = Val(DG1.Item(4, v).Value) + 1
                            DG1.Item(0, DG1.RowCount - 1).Value = "ZZZZZZZZZZZZZZZZZZZZ"
                            DG1.Item(2, DG1.RowCount - 1).Value = DS.Tables("Stock_C").Rows(z).Item("Code").ToString
                            DG1.Item(3, DG1.RowCount - 1).Value = "* " & DS.Tables("Stock_C").Rows(z).Item("Name").ToString & " *"
                            DG1.Item(6, DG1.RowCount - 1).Value = DS.Tables("Stock_C").Rows(z).Item("Mensure").ToString
                            DG1.Item(7, DG1.RowCount - 1).Value = DS.Tables("Stock_C").Rows(z).Item("Color").ToString
                            ' Component quantities are per parent unit: 2 per unit on a parent
                            ' quantity of 3 gives 6.
                            DG1.Item(8, DG1.RowCount - 1).Value = Val(DS.Tables("Stock_C").Rows(z).Item("Qty").ToString) * Val(DG1.Item(8, v).Value)
                            ' Components carry the parent's note.
                            DG1.Item(15, DG1.RowCount - 1).Value = DG1.Item(15, v).Value
                        End If
                    Next
                    ' When every component falls in this section the parent line is marked "P" and
                    ' column 4 gets back the item's Source, so the parent itself is not listed.
                    If Val(DG1.Item(4, v).Value) = DS.Tables("Stock_C").Rows.Count Then
                        DG1.Item(5, v).Value = "P"
                        DG1.Item(4, v).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                    End If
                    DS.Tables("Stock_C").Clear()
                    DS.Tables("Stock_A").Clear()
                End If
            Next
            ' Sorting by column 7 groups the ticket, and a 10-point gap is left wherever the group
            ' changes.
            .Sort(.Columns(7), System.ComponentModel.ListSortDirection.Ascending)
            For v = 0 To .RowCount - 1
                If .Item(2, v).Value <> "" And .Item(6, v).Value = Section And .Item(5, v).Value <> "P" And .Item(5, v).Value <> "PP" Then
                    If .Item(7, v).Value <> txt1 Then
                        If txt1 <> "First" Then
                            i = i + 10
                        End If
                        txt1 = .Item(7, v).Value
                    End If
                    ' The "P" mark keeps the line off later tickets of this section and locks it
                    ' in pEditGrid.
                    DG1.Item(5, v).Value = "P"
                    Qty += Val(DG1.Item(8, v).Value)
                    ' Users_Check(27) leaves room for the English name; a note adds another 30
                    ' points.
                    If Users_Check(27) = True Then
                        If DG1.Item(15, v).Value <> "" Then
                            RH = 90
                        Else
                            RH = 60
                        End If
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, RH))
                        FMT.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(2, v).Value, printFontB, System.Drawing.Brushes.Black, New RectangleF(5, i, 40, 30), FMT)
                        FMT.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, v).Value, printFontB2, System.Drawing.Brushes.Black, New RectangleF(45, i, 175, 30), FMT)
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, RH))
                        FMT.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, v).Value, printFontB2, System.Drawing.Brushes.Black, New RectangleF(220, i, 50, RH), FMT)
                        If .Item(18, v).Value <> "" Then
                            FMT.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(.Item(18, v).Value, printFontB2, System.Drawing.Brushes.Black, New RectangleF(5, i + 30, 215, 30), FMT)
                        End If
                        i += 30
                        If DG1.Item(15, v).Value <> "" Then
                            FMT.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, v).Value, printFontB2, System.Drawing.Brushes.Black, New RectangleF(5, i + 30, 215, 30), FMT)
                            i += 30

                        End If
                    Else
                        If DG1.Item(15, v).Value <> "" Then
                            RH = 60
                        Else
                            RH = 30
                        End If
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, RH))
                        FMT.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(2, v).Value, printFontB, System.Drawing.Brushes.Black, New RectangleF(5, i, 40, 30), FMT)
                        FMT.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, v).Value, printFontB2, System.Drawing.Brushes.Black, New RectangleF(45, i, 175, 30), FMT)
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, RH))
                        FMT.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, v).Value, printFontB2, System.Drawing.Brushes.Black, New RectangleF(220, i, 50, RH), FMT)
                        If DG1.Item(15, v).Value <> "" Then
                            FMT.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, v).Value, printFontB2, System.Drawing.Brushes.Black, New RectangleF(5, i + 30, 215, 30), FMT)
                            i += 30
                        End If
                    End If
                    ' Every listed line moves the position down at least 30 points.
                    i += 30
                End If
            Next
            ' A descending sort brings the "ZZZZ…" rows to the top, where the loop removes them
            ' one by one; the final sort by column 16 restores the original order.
            .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Descending)
            For v = 0 To .RowCount - 1
                If DG1.Item(0, 0).Value = "ZZZZZZZZZZZZZZZZZZZZ" Then
                    .Rows.RemoveAt(0)
                End If
            Next
            .Sort(.Columns(16), System.ComponentModel.ListSortDirection.Ascending)
        End With
        FMT.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, 20))
        ' The total quantity goes into the last box, beside the copy line.
        e.Graphics.DrawString(Qty, printFontB, System.Drawing.Brushes.Black, New RectangleF(220, i, 50, 20), FMT)
        If Send = False Then
            FMT.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Order " & CPay & " Copy / No. " & PayTime.Text, printFontB, System.Drawing.Brushes.Black, New RectangleF(5, i, 265, 20), FMT)
        Else
            FMT.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " Copy / No. " & PayTime.Text, printFontB, System.Drawing.Brushes.Black, New RectangleF(5, i, 265, 20), FMT)
        End If
        FMT.Alignment = StringAlignment.Center
        gStr = "" & Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName & ""
        e.Graphics.DrawString(gStr, printFontB, System.Drawing.Brushes.Black, New RectangleF(5, i + 20, 265, 20), FMT)
        gStr = ""
        ' The other sections on the order are listed after "* Also".
        For v = 0 To Sections.Items.Count - 1
            If Sections.Items(v) <> Section Then
                If gStr = "" Then
                    gStr = "* Also " & Sections.Items(v)
                Else
                    gStr = gStr & " - " & Sections.Items(v)
                End If
            End If
        Next
        If gStr <> "" Then
            gStr = gStr & " *"
            e.Graphics.DrawString(gStr, printFontB, System.Drawing.Brushes.Black, New RectangleF(5, i + 40, 265, 20), FMT)
        End If
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Draws the table-change ticket for one section: the new table after "No :", the old one
    ''' (gStr1) after "Change Table No :", and the date, time and waiter.
    ''' </summary>
    Private Sub PrintPageHandler4(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim printFont As New Font("Tahoma", 8)
        Dim printFontB As New Font("Tahoma", 8, FontStyle.Bold)
        Dim printFontB4 As New Font("Tahoma", 14, FontStyle.Bold)
        Dim FMT As New StringFormat
        FMT.Alignment = StringAlignment.Center
        FMT.LineAlignment = StringAlignment.Center
        FMT.Trimming = StringTrimming.EllipsisCharacter

        FMT.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), printFontB4, System.Drawing.Brushes.Black, New RectangleF(5, 60, 265, 20), FMT)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), printFont, System.Drawing.Brushes.Black, New RectangleF(5, 80, 265, 15), FMT)

        FMT.Alignment = StringAlignment.Near
        e.Graphics.DrawString("No : " & Customer.Text, printFontB4, System.Drawing.Brushes.Black, 20, 100, FMT)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 130, 265, 1))
        FMT.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Section & "*", printFontB, System.Drawing.Brushes.Black, New RectangleF(5, 130, 260, 30), FMT)
        FMT.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Change Table No : " & gStr1, printFontB, System.Drawing.Brushes.Black, New RectangleF(5, 130, 260, 30), FMT)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
        FMT.Alignment = StringAlignment.Center
        If SalesMan.Text <> "" Then
            gStr = "" & Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & SalesMan.Text & ""
        Else
            gStr = "" & Now.ToShortDateString & " " & Now.ToShortTimeString & ""
        End If
        e.Graphics.DrawString(gStr, printFontB, System.Drawing.Brushes.Black, New RectangleF(5, 160, 265, 20), FMT)
        e.HasMorePages = False
    End Sub


#Region "Events"

    ''' <summary>
    ''' Draws the ticket for one source (Source, matched against column 4) the same way
    ''' PrintPageHandler3 does for sections, but with the "PP" mark. A component belongs to this
    ''' source when its own Stock_A row has that Source, so each component is looked up by code.
    ''' </summary>
    Private Sub PrintPageHandler5(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim ft As Font
        Dim font_H, font_C As Font
        Dim font_ST As Font
        Dim y As String
        Dim NN As Integer

        Dim Total_Qty As Double = 0

        NN = 0
        y = "First"

        ft = New Font("Tahoma", 8)
        font_H = New Font("Tahoma", 8, FontStyle.Bold)
        font_C = New Font("Tahoma", 14, FontStyle.Bold)
        font_ST = New Font("Tahoma", 10, FontStyle.Bold)

        Dim sf As New StringFormat()
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf.Trimming = StringTrimming.EllipsisCharacter

        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), font_C, Brushes.Black, New RectangleF(5, 60, 265, 20), sf)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), ft, Brushes.Black, New RectangleF(5, 80, 265, 15), sf)


        gStr1 = ""
        For i As Integer = 0 To DG1.RowCount - 1
            ' A source that already has printed lines gets " - Completion" in its heading.
            If DG1.Item(4, i).Value = Source And DG1.Item(5, i).Value = "PP" Then
                gStr1 = " - Completion"
                Exit For
            End If
        Next

        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("No : " & Customer.Text & gStr1, font_C, Brushes.Black, 20, 100, sf)

        If Not CCode.Text = "" Then
            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString("Persons Qty : " & CCode.Text, ft, Brushes.Black, New RectangleF(5, 110, 260, 20), sf)
        End If

        sf.Alignment = StringAlignment.Far
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 130, 265, 1))
        e.Graphics.DrawString("*" & Source & "*", font_H, Brushes.Black, New RectangleF(5, 130, 260, 30), sf)

        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Waiter : " & SalesMan.Text, font_H, Brushes.Black, New RectangleF(5, 130, 260, 30), sf)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 215, 20))
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", font_H, Brushes.Black, New RectangleF(5, 160, 215, 20), sf)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, 160, 50, 20))
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", font_H, Brushes.Black, New RectangleF(220, 160, 50, 20), sf)

        i = 180
        With DG1
            For i4 As Integer = 0 To .RowCount - 1
                .Item(16, i4).Value = i4
            Next
            For i0 As Integer = 0 To .RowCount - 1

                ' Only gathered lines with a code that are not marked "PP" yet are expanded.
                If .Item(2, i0).Value <> "" And CBool(.Item(17, i0).Value) And .Item(5, i0).Value <> "PP" Then

                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, i0).Value), "'", "''") & "'", "Stock_A", DS)
                    Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & DS.Tables("Stock_A").Rows(0)("Number").ToString, "Stock_C", DS)

                    For i1 As Integer = 0 To DS.Tables("Stock_C").Rows.Count - 1
                        ' Stock_A is reused for each component lookup, which is why the parent row
                        ' is read again below before its Source is restored.
                        DS.Tables("Stock_A").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(i1)("Code").ToString, "'", "''") & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows(0)("Source").ToString = Source Then
                            .RowCount += 1
                            ' Column 4 of the parent counts how many of its components belong to
                            ' this source.
                            .Item(4, i0).Value = Val(.Item(4, i0).Value) + 1
                            .Item(0, .RowCount - 1).Value = "ZZZZZZZZZZZZZZZZZZZZ"
                            .Item(2, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(i1)("Code").ToString
                            .Item(3, .RowCount - 1).Value = "* " & DS.Tables("Stock_C").Rows(i1)("Name").ToString & " *"
                            .Item(4, .RowCount - 1).Value = DS.Tables("Stock_A").Rows(0)("Source").ToString
                            .Item(6, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(i1)("Mensure").ToString
                            .Item(7, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(i1)("Color").ToString
                            .Item(8, .RowCount - 1).Value = Val(DS.Tables("Stock_C").Rows(i1)("Qty").ToString) * Val(.Item(8, i0).Value)
                            .Item(15, .RowCount - 1).Value = .Item(15, i0).Value
                        End If
                    Next
                    ' When every component belongs to this source the parent is marked "PP" and
                    ' gets back its own Source, so it is not listed itself.
                    If Val(.Item(4, i0).Value) = DS.Tables("Stock_C").Rows.Count Then
                        .Item(5, i0).Value = "PP"

                        DS.Tables("Stock_A").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, i0).Value), "'", "''") & "'", "Stock_A", DS)

                        .Item(4, i0).Value = DS.Tables("Stock_A").Rows(0)("Source").ToString
                    End If
                    DS.Tables("Stock_C").Clear()
                    DS.Tables("Stock_A").Clear()
                End If
            Next

            ' Sorting by column 7 groups the ticket; a 10-point gap is left wherever the group
            ' changes.
            .Sort(.Columns(7), System.ComponentModel.ListSortDirection.Ascending)

            For i0 As Integer = 0 To .RowCount - 1
                If .Item(2, i0).Value <> "" And .Item(4, i0).Value = Source And .Item(5, i0).Value <> "PP" Then

                    If .Item(7, i0).Value <> y Then
                        If Not y = "First" Then
                            i += 10
                        End If
                        y = .Item(7, i0).Value
                    End If

                    ' The "PP" mark keeps the line off later tickets of this source.
                    .Item(5, i0).Value = "PP"
                    Total_Qty += Val(.Item(8, i0).Value)

                    If Users_Check(27) Then
                        If Not .Item(15, i0).Value = "" Then
                            NN = 90
                        Else
                            NN = 60
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, NN))
                        sf.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(2, i0).Value, font_H, Brushes.Black, New RectangleF(5, i, 40, 30), sf)
                        sf.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, i0).Value, font_ST, Brushes.Black, New RectangleF(45, i, 175, 30), sf)
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, NN))
                        sf.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, i0).Value, font_ST, Brushes.Black, New RectangleF(220, i, 50, NN), sf)

                        If Not .Item(18, i0).Value = "" Then
                            sf.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(.Item(18, i0).Value, font_ST, Brushes.Black, New RectangleF(5, i + 30, 215, 30), sf)
                        End If

                        i += 30
                        If Not .Item(15, i0).Value = "" Then
                            sf.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, i0).Value, font_ST, Brushes.Black, New RectangleF(5, i + 30, 215, 30), sf)
                            i += 30
                        End If
                    Else
                        If Not .Item(15, i0).Value = "" Then
                            NN = 60
                        Else
                            NN = 30
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, NN))
                        sf.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(2, i0).Value, font_H, Brushes.Black, New RectangleF(5, i, 40, 30), sf)
                        sf.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, i0).Value, font_ST, Brushes.Black, New RectangleF(45, i, 175, 30), sf)
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, NN))
                        sf.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, i0).Value, font_ST, Brushes.Black, New RectangleF(220, i, 50, NN), sf)

                        If Not .Item(15, i0).Value = "" Then
                            sf.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, i0).Value, font_ST, Brushes.Black, New RectangleF(5, i + 30, 215, 30), sf)
                            i += 30
                        End If
                    End If

                    i += 30
                End If
            Next

            ' Temporary component rows are removed and the original order restored, as in
            ' PrintPageHandler3.
            .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Descending)
            For i0 As Integer = 0 To .RowCount - 1
                If .Item(0, 0).Value = "ZZZZZZZZZZZZZZZZZZZZ" Then
                    .Rows.RemoveAt(0)
                End If
            Next
            .Sort(.Columns(16), System.ComponentModel.ListSortDirection.Ascending)
        End With

        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, 20))
        ' The total quantity goes into the last box.
        e.Graphics.DrawString(Total_Qty, font_H, Brushes.Black, New RectangleF(220, i, 50, 20), sf)

        If Not Send Then
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Order " & CPay & " Copy / No. " & PayTime.Text, font_H, Brushes.Black, New RectangleF(5, i, 265, 20), sf)
        Else
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " Copy / No. " & PayTime.Text, font_H, Brushes.Black, New RectangleF(5, i, 265, 20), sf)
        End If

        sf.Alignment = StringAlignment.Center
        If Not SalesMan.Text = "" Then
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & SalesMan.Text
        Else
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString
        End If
        e.Graphics.DrawString(gStr, font_H, Brushes.Black, New RectangleF(5, i + 20, 265, 20), sf)

        gStr = ""
        ' The other sources on the order are listed after "* Also".
        For i2 As Integer = 0 To Sources.Items.Count - 1
            If Not Sources.Items(i2) = Source Then
                If gStr = "" Then
                    gStr = "* Also " & Sources.Items(i2)
                Else
                    gStr &= " - " & Sources.Items(i2)
                End If
            End If
        Next

        If Not gStr = "" Then
            gStr &= " *"
            e.Graphics.DrawString(gStr, font_H, Brushes.Black, New RectangleF(5, i + 40, 265, 20), sf)
        End If

        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws the order-cancel ticket for one section with the invoice number (or PayTime when there
    ''' is none), the table, and the date, time and waiter.
    ''' </summary>
    Private Sub PrintPageHandler6(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim font_N, font_H, font_C As Font

        font_N = New Font("Tahoma", 8)
        font_H = New Font("Tahoma", 8, FontStyle.Bold)
        font_C = New Font("Tahoma", 14, FontStyle.Bold)

        Dim sf As New StringFormat()
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf.Trimming = StringTrimming.EllipsisCharacter

        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), font_C, Brushes.Black, New RectangleF(5, 60, 265, 20), sf)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), font_N, Brushes.Black, New RectangleF(5, 80, 265, 15), sf)

        sf.Alignment = StringAlignment.Near
        If NumInv.Text = "" Then
            e.Graphics.DrawString("Invoice No : " & PayTime.Text, font_C, Brushes.Black, 20, 100, sf)
        Else
            e.Graphics.DrawString("Invoice No : " & NumInv.Text, font_C, Brushes.Black, 20, 100, sf)
        End If
        e.Graphics.DrawString("No : " & Customer.Text, font_C, Brushes.Black, 20, 130, sf)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
        sf.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Section & "*", font_H, Brushes.Black, New RectangleF(5, 160, 260, 30), sf)
        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Cancel Order", font_H, Brushes.Black, New RectangleF(5, 160, 260, 30), sf)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 265, 1))

        sf.Alignment = StringAlignment.Center
        If Not SalesMan.Text = "" Then
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & SalesMan.Text
        Else
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString
        End If
        e.Graphics.DrawString(gStr, font_H, Brushes.Black, New RectangleF(5, 190, 265, 20), sf)

        e.HasMorePages = False
    End Sub
#End Region




    ''' <summary>
    ''' Parks all filled lines of DG1 in OldDG, empties DG1, adds fifty blank rows and colours the
    ''' button yellow while lines are parked. SS_Save puts the parked lines back at the top of DG1
    ''' before saving, and Fill_Card drops them.
    ''' </summary>
    Private Sub CmdAddOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddOrder.Click
        On Error Resume Next
        Dim i, ii As Integer

        With OldDG
            For i = 0 To DG1.RowCount - 1
                If DG1(2, i).Value <> "" Then
                    .RowCount += 1
                    CmdAddOrder.BackColor = Color.Yellow

                    .Item(0, .RowCount - 1).Value = DG1(0, i).Value
                    .Item(1, .RowCount - 1).Value = DG1(1, i).Value
                    .Item(2, .RowCount - 1).Value = DG1(2, i).Value
                    .Item(3, .RowCount - 1).Value = DG1(3, i).Value
                    .Item(4, .RowCount - 1).Value = DG1(4, i).Value
                    .Item(5, .RowCount - 1).Value = DG1(5, i).Value
                    .Item(6, .RowCount - 1).Value = DG1(6, i).Value
                    .Item(7, .RowCount - 1).Value = DG1(7, i).Value
                    .Item(8, .RowCount - 1).Value = DG1(8, i).Value
                    .Item(9, .RowCount - 1).Value = DG1(9, i).Value

                    .Item(10, .RowCount - 1).Value = DG1(10, i).Value

                    .Item(11, .RowCount - 1).Value = DG1(11, i).Value


                    .Item(12, .RowCount - 1).Value = DG1(12, i).Value

                    .Item(13, .RowCount - 1).Value = DG1(13, i).Value

                    .Item(14, .RowCount - 1).Value = DG1(14, i).Value

                    .Item(15, .RowCount - 1).Value = DG1(15, i).Value

                    .Item(17, .RowCount - 1).Value = DG1(17, i).Value
                    .Item(18, .RowCount - 1).Value = DG1(18, i).Value
                    .Item(19, .RowCount - 1).Value = DG1(19, i).Value

                End If
            Next i

            ' Removing row 0 once per row empties the grid.
            For ii = 0 To DG1.RowCount - 1
                DG1.Rows.RemoveAt(0)
            Next ii

            DG1.RowCount += 50

            ' Totals now cover only the lines left in DG1.
            Call SumNumbers()

        End With

    End Sub

    ''' <summary>
    ''' Opens the draft list for this document kind (CodeInv 8) and loads the chosen order, whose
    ''' number is read from T_NumRec; editing is allowed when Users_CheckL(102) is set.
    ''' </summary>
    Private Sub CmdDraftList_Click(sender As System.Object, e As System.EventArgs) Handles CmdDraftList.Click
        Dim AAA As New FrmSME1
        AAA.CodeInv = 8
        AAA.tFoFo = 0
        If AAA.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

            New_Edit(18) = Users_CheckL(102)
            ' dano = 0 is False, so totals are not recomputed until Fill_Card has loaded the
            ' order.
            dano = 0

            NumRec = T_NumRec
            Fill_Card()

        Else
        End If
    End Sub

    ''' <summary>
    ''' Opens the list of posted orders; a chosen order is editable only when ELVIZA22 is set.
    ''' </summary>
    Private Sub CmdInvList_Click(sender As System.Object, e As System.EventArgs) Handles CmdInvList.Click
        Dim AAA As New FrmSME2
        AAA.CodeInv = 8
        If AAA.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

            New_Edit(18) = ELVIZA22
            dano = 0

            NumRec = T_NumRec
            Fill_Card()

        Else
        End If
    End Sub

    ''' <summary>
    ''' For a saved order, opens FrmTransferE with its account, table, date, waiter and payment
    ''' data; after OK the order is reloaded from the database and saved again with a grid reload.
    ''' </summary>
    Private Sub CmdTransfer_Click(sender As System.Object, e As System.EventArgs) Handles CmdTransfer.Click
        If NumRec <> 0 Then
            Dim TransferE As New FrmTransferE
            TransferE.PayE = PayE
            TransferE.SCode = SCode
            TransferE.CCode = CCode.Text
            TransferE.NumRec = NumRec
            TransferE.TPay = TPay.Text
            TransferE.NumCode = NumCode
            TransferE.SName = SName.Text
            TransferE.NCustomer = NCustomer
            TransferE.Customer = Customer.Text
            TransferE.SDate.Value = SDate.Value
            TransferE.SalesMan = SalesMan.Text

            If TransferE.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Call Fill_Card()
                Call S_Save(True, True)
            Else
            End If

        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' After confirmation, prints a cancel ticket on each section's printer, deletes the order's
    ''' price rows, header and lines, and closes the form. An order that is not saved (NumRec 0)
    ''' cannot be cancelled here.
    ''' </summary>
    Private Sub CmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles CmdCancel.Click

        Dim PrDoc As New Printing.PrintDocument
        Dim i As Integer

        On Error Resume Next
        If NumRec = 0 Then Exit Sub
        If MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle) = MsgBoxResult.Yes Then

            Call Fill_Sections_For_Table(Section, Sections, DG1)

            For i = 0 To Sections.Items.Count - 1
                Call Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(Sections.Items.Item(i).ToString(), "'", "''") & "'", "ACC_Z", DS)
                If DS.Tables("ACC_Z").Rows.Count > 0 Then
                    ' Section is set so PrintPageHandler6 prints the right name.
                    Section = Sections.Items.Item(i)
                    PrDoc.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString()
                    AddHandler PrDoc.PrintPage, AddressOf PrintPageHandler6
                    PrDoc.Print()
                    RemoveHandler PrDoc.PrintPage, AddressOf PrintPageHandler6
                End If
                DS.Tables("ACC_Z").Clear()
            Next i

            Call Data_Delete("Stock_D", " Where [NumInv] <> 0 And [NumInv] = " & NumRec)

            Call Data_Delete("Stock_F", " Where [Number] = " & NumRec)
            Call Data_Delete("Stock_G", " Where [Number] = " & NumRec)

            Me.Close()

        Else

        End If
    End Sub

    ''' <summary>
    ''' Rounds the net to a multiple of Users_ACC_T_Num7 as the payment buttons do. The net is first
    ''' worked out without any adjustment, so pressing the button again gives the same result
    ''' instead of stacking.
    ''' </summary>
    Private Sub CmdRound_Click(sender As System.Object, e As System.EventArgs) Handles CmdRound.Click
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

    ''' <summary>
    ''' Merges another draft into this saved order: the other order's lines are moved to this record
    ''' with their line numbers raised by 500, then its header, lines and price rows are deleted and
    ''' this order is reloaded.
    ''' </summary>
    Private Sub CmdCombine_Click(sender As System.Object, e As System.EventArgs) Handles CmdCombine.Click
        If NumRec <> 0 Then
            Dim A As New FrmSME1
            A.CodeInv = 8
            A.tFoFo = 0
            If A.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' Picking the same order is ignored.
                If NumRec <> T_NumRec Then
                    If MsgBox(LMessage(40), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = MsgBoxResult.Yes Then
                        Call Data_UpDate("Stock_G", "[Num] = [Num] + 500, [Number] = " & NumRec, " Where [Number] = " & T_NumRec)

                        Call Data_Delete("Stock_F", " Where [Number] = " & T_NumRec)
                        Call Data_Delete("Stock_G", " Where [Number] = " & T_NumRec)

                        Call Data_Delete("Stock_D", " Where [NumInv] <> 0 And [NumInv] = " & T_NumRec)

                        ' Editing follows Users_CheckL(102), as for drafts opened from the list.
                        New_Edit(18) = Users_CheckL(102)
                        dano = 0
                        Fill_Card()
                    End If
                End If
            End If
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Opens the cash drawer: through OpenCashdrawer when the setting is "Printer", otherwise by
    ''' writing "o" to the serial port it names. Port errors are ignored, and an empty setting does
    ''' nothing.
    ''' </summary>
    Private Sub CmdCashDrawer_Click(sender As System.Object, e As System.EventArgs) Handles CmdCashDrawer.Click
        If Users_ACC_T_NumDoc1 = "Printer" Then
            Call OpenCashdrawer()
        Else
            If Users_ACC_T_NumDoc1 <> "" Then
                Try
                    Dim MyCasher As New SerialPort
                    MyCasher.PortName = Users_ACC_T_NumDoc1
                    MyCasher.Open()
                    MyCasher.Write("o")
                    MyCasher.Close()
                    MyCasher.Dispose()
                Catch ex As Exception

                End Try
            End If
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Closes the form, saving first where configured. With payment buttons enabled and
    ''' Users_Check(12), a saved order is saved again; with Users_Check(12) an unsaved one closes
    ''' without saving. Otherwise, with Users_Check(3) and payment buttons enabled, the user is
    ''' asked: style 1 + 2 = 3 is Yes/No/Cancel, so 2 (Cancel) stays, 6 (Yes) saves and 7 (No)
    ''' closes. A refused save keeps the form open.
    ''' </summary>
    Private Sub CmdExit_Click(sender As System.Object, e As System.EventArgs) Handles CmdExit.Click
        If CmdCash.Enabled And Users_Check(12) And (NumRec <> 0) Then
            Ok = True
            Call S_Save(False, True)
            If Ok = True Then Me.Close()
        Else
            If Users_Check(12) And (NumRec = 0) Then
                Me.Close()
            Else
                If CmdCash.Enabled And Users_Check(3) Then
                    Dim I As Integer = MsgBox(LMessage(17), MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Question, STitle)
                    If I = 2 Then
                        Exit Sub
                    End If
                    Ok = True
                    Cursor = Cursors.WaitCursor
                    If I = 6 Then
                        Call S_Save(False, True)
                    End If
                    Cursor = Cursors.Default
                    If Ok = True Then Me.Close()
                Else
                    Me.Close()
                End If
            End If
        End If
    End Sub


    ' sender is an Object so AddressOf ButtonHandler fits EventHandler as it is; converting to a Button
    ' parameter needs a lambda, which VB refuses in the On Error Resume Next subs that add it.
    Sub ButtonHandler(sender As Object, e As System.EventArgs)
        ' Dispatches clicks of the generated buttons by Name: a main group opens its sub-groups,
        ' the return button goes back to the main groups, a sub-group opens its items, and an item
        ' adds one unit to the order when editing is allowed (New_Edit(18)). Every button on the
        ' panel first gets back the colour kept in its Tag, and then the clicked one is
        ' highlighted.
        Dim xBTN As Button
        Dim yBTN As Button
        Dim xcolor As Color

        Dim zBTN As Button
        Dim sBTN As Button

        ' sender is an Object, so Name, Text and TabIndex are resolved late, at run time.
        If sender.Name = "btn_Main_Group" Then
            For Each xBTN In Panel2.Controls
                xBTN.BackColor = CType(xBTN.Tag, Color)
            Next
            sender.BackColor = Color.Cyan
            Call Read_Groups(sender.Text)
            GroupBox4.Text = " " & sender.Text & " "
        ElseIf sender.Name = "btn_Return" Then

            For Each yBTN In Panel2.Controls
                yBTN.BackColor = CType(yBTN.Tag, Color)
            Next
            sender.BackColor = Color.Cyan
            Call Read_Main_Groups()
            GroupBox4.Text = " Products "

        ElseIf sender.Name = "btn_Group" Then

            For Each zBTN In Panel2.Controls
                zBTN.BackColor = CType(zBTN.Tag, Color)
            Next
            sender.BackColor = Color.Cyan
            Call Read_Items(sender.Text)
            GroupBox4.Text = " " & sender.Text & " "

        ElseIf sender.Name = "btn_Item" And New_Edit(18) = True Then

            For Each sBTN In Panel1.Controls
                sBTN.BackColor = CType(sBTN.Tag, Color)
            Next
            sender.BackColor = Color.Yellow
            ' TabIndex holds the item's Stock_A Number, set in Read_Items.
            Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & sender.TabIndex, "Stock_A", DS)
            ' A menu button is never a weighed item, so Add_To_DG1 looks for an existing line to
            ' add to.
            Is_Scale = False
            Call Add_To_DG1()
            DS.Clear()

        End If

    End Sub

    ''' <summary>
    ''' Keyboard shortcuts: F10 cash sale, Alt+Z draft save, F9 new order, Alt+C receipt, Alt+S
    ''' rounding, Alt+X cash drawer, Alt+D exit, F11 next match of the last search, F12 exit. The
    ''' first five act only when the matching button is enabled.
    ''' </summary>
    Private Sub FrmSNE1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim i, ii, j As Integer

        If e.KeyCode = Keys.F10 And CmdCash.Enabled = True Then
            Call CmdCashs()
            Exit Sub
        End If
        If e.Alt And e.KeyCode = Keys.Z And CmdDraftSave.Enabled = True Then
            Call CmdDraftSaves()
            Exit Sub
        End If

        ' F9 and F12 go through the button itself by focusing it and sending Enter.
        If e.KeyCode = Keys.F9 And CmdNew.Enabled = True Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
            Exit Sub
        End If

        ' Alt+C prints the receipt with zero received and zero change, as CmdPrint1 does.
        If e.Alt And e.KeyCode = Keys.C And CmdPrint1.Enabled Then

            Dim PrDoc As New Printing.PrintDocument
            tColor = 0
            tMensure = 0

            PrDoc.PrinterSettings.PrinterName = Users_Text01
            AddHandler PrDoc.PrintPage, AddressOf PrintPageHandler2
            PrDoc.Print()
            RemoveHandler PrDoc.PrintPage, AddressOf PrintPageHandler2

            BBarCode.Focus()
            Exit Sub

        End If

        ' Alt+S repeats the rounding of CmdRound when that button is shown and enabled.
        If e.Alt And e.KeyCode = Keys.S And CmdRound.Enabled And CmdRound.Visible = True Then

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

            Exit Sub
        End If

        If e.Alt And e.KeyCode = Keys.X Then

            If Users_ACC_T_NumDoc1 = "Printer" Then
                Call OpenCashdrawer()
            Else
                If Users_ACC_T_NumDoc1 <> "" Then
                    Try
                        Dim MyCasher As New SerialPort
                        MyCasher.PortName = Users_ACC_T_NumDoc1
                        MyCasher.Open()
                        MyCasher.Write("o")
                        MyCasher.Close()
                        MyCasher.Dispose()
                    Catch ex As Exception

                    End Try
                End If
            End If
            BBarCode.Focus()
            Exit Sub
        End If

        ' Alt+D repeats the logic of CmdExit_Click.
        If e.Alt And e.KeyCode = Keys.D Then
            If CmdCash.Enabled And Users_Check(12) And (NumRec <> 0) Then
                Ok = True
                Call S_Save(False, True)
                If Ok = True Then Me.Close()
            Else
                If Users_Check(12) And (NumRec = 0) Then
                    Me.Close()
                Else
                    If CmdCash.Enabled And Users_Check(3) Then
                        i = MsgBox(LMessage(17), MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Question, STitle)
                        If i = 2 Then
                            Exit Sub
                        End If
                        Ok = True
                        Cursor = Cursors.WaitCursor
                        If i = 6 Then
                            Call S_Save(False, True)
                        End If
                        Cursor = Cursors.Default
                        If Ok = True Then Me.Close()
                    Else
                        Me.Close()
                    End If
                End If
            End If
            BBarCode.Focus()
            Exit Sub
        End If

        ' F11 carries on the search of CmdFind from the cell after the current one, using the
        ' saved text.
        If e.KeyCode = Keys.F11 And SFind <> "" Then
            ii = DG1.CurrentCell.ColumnIndex + 1
            For j = DG1.CurrentRow.Index To DG1.RowCount - 1
                For ii = ii To DG1.ColumnCount - 1
                    If DG1.Columns(ii).Visible = False Then
                    Else
                        Ok = InStr(DG1.Rows(j).Cells(ii).FormattedValue, SFind) <> 0
                        If Ok = True Then
                            DG1.Rows(j).Cells(ii).Selected = True
                            DG1.Focus()
                            Exit Sub
                        End If
                    End If
                Next ii
                ii = 0
            Next j
            Exit Sub
        End If

        If e.KeyCode = Keys.F12 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If

    End Sub


    ''' <summary>
    ''' When no order was passed in (T_NumRec 0), the table must be picked first, and cancelling
    ''' closes the form. If T_NumRec is non-zero after that pick and the table has more than one
    ''' draft, the user chooses one in FrmSME1. The order number is then taken from T_NumRec, the
    ''' waiter list filled, the layout fitted to the screen and the order loaded.
    ''' </summary>
    Private Sub FrmSNE1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If T_NumRec = 0 Then
            Dim frmHelp As New FrmSME3
            frmHelp.xMain = True
            If frmHelp.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
                Me.Close()
                Exit Sub
            End If
            tFoFo = FoFo
            If T_NumRec <> 0 Then
                Dim dt_CF As New DataTable
                If DatabaseType = 0 Then
                    ' FoFo is a number and is placed directly into the query text.
                    GSQLCmd = New SqlClient.SqlCommand("SELECT * FROM Stock_F WHERE NCustomer = " & FoFo & " And SSendE = 'Draft' And CodeInv = 8", GSQLConnection)
                    GDR = GSQLCmd.ExecuteReader
                    dt_CF.Load(GDR)
                    GDR.Close()
                ElseIf DatabaseType = 1 Then
                    AccessCmd = New OleDb.OleDbCommand("SELECT * FROM Stock_F WHERE NCustomer = " & FoFo & " And SSendE = 'Draft' And CodeInv = 8", AccessConnection)
                    AccessDR = AccessCmd.ExecuteReader
                    dt_CF.Load(AccessDR)
                    AccessDR.Close()
                ElseIf DatabaseType = 2 Then
                    MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT * FROM Stock_F WHERE NCustomer = " & FoFo & " And SSendE = 'Draft' And CodeInv = 8", MySQLConnection)
                    MyDR = MySQLCmd.ExecuteReader
                    dt_CF.Load(MyDR)
                    MyDR.Close()
                End If
                ' With one draft or none, no choice is offered.
                If dt_CF.Rows.Count > 1 Then
                    Dim frmHelp1 As New FrmSME1
                    dt_CF.Clear()
                    frmHelp1.CodeInv = 8
                    frmHelp1.tFoFo = FoFo
                    If frmHelp1.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                        Me.Close()
                        Exit Sub
                    End If
                Else
                    dt_CF.Clear()
                End If
            End If
        End If
        ' Totals stay frozen until Fill_Card has loaded everything.
        dano = False
        NumRec = T_NumRec
        tFoFo = FoFo
        Read_Text(SalesMan, "Stock_F", "SalesMan")
        SFind = ""
        ' Auto_Size builds the group buttons, so it runs before the order is loaded.
        Auto_Size()
        Fill_Card()
    End Sub

    ''' <summary>
    ''' Releases the display port and shrinks the second-screen view.
    ''' </summary>
    Private Sub FrmSNE1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Close_Pole()
        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
            Second_Screen.Set_Size(0)
        End If
    End Sub

    ''' <summary>
    ''' Switching between VAT-inclusive and VAT-exclusive prices recomputes every line's tax and the
    ''' net.
    ''' </summary>
    Private Sub Audit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.CheckedChanged
        SumNumbers()
    End Sub

    Private Sub SolH_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolH.TextChanged, MVAT.TextChanged, SolOther.TextChanged
        ' Typed discount, VAT and extras change the net at once; while loading and inside
        ' SumNumbers dano is False, which stops the loop.
        If dano Then SumNumbers()
    End Sub

    ''' <summary>
    ''' Adds the item in the first row of DS's Stock_A table to the order. Unless it came from a
    ''' scale barcode, an unprinted line of the same item without a note is found and its quantity
    ''' raised by 1, or lowered when CheckBox1 is on; otherwise a new line is written after the last
    ''' filled line with quantity 1 or −1. Me.i (the class field) holds the target row and j the
    ''' matched row, while the local i is only the loop index.
    ''' </summary>
    Private Sub Add_To_DG1()
        On Error Resume Next
        Dim i As Integer
        With DG1
            ' An empty grid gets one row to write into.
            If .RowCount = 0 Then .Rows.Insert(0)
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                .Focus()
                Me.i = .CurrentRow.Index
                Ok = False
                If Not Is_Scale Then
                    For i = 0 To .RowCount - 1
                        ' Me.i ends up on the last row that has a code, after which a new line
                        ' goes.
                        If .Item(2, i).Value <> "" Then Me.i = i
                        ' Printed lines and lines with a note are never merged, so a repeat order
                        ' after printing, or one with a special note, gets its own line.
                        If .Item(5, i).Value <> "P" And .Item(5, i).Value <> "PP" And .Item(2, i).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString And .Item(15, i).Value = "" Then
                            j = i
                            Ok = True
                            Exit For
                        End If
                    Next
                End If
                If Ok Then
                    If CheckBox1.Checked Then
                        .Item(8, j).Value = Val(.Item(8, j).Value) - 1
                    Else
                        .Item(8, j).Value = Val(.Item(8, j).Value) + 1
                    End If
                    .CurrentCell = .Rows(j).Cells(8)
                    ' The matched line is recalculated and sent to the display.
                    Sum_Qty(.CurrentCell.ColumnIndex, .CurrentRow.Index)
                    ' After recalculation the cursor goes back to the last filled row.
                    .CurrentCell = .Rows(Me.i).Cells(8)
                    Me.i = j
                Else
                    ' A new line goes in the row after the last filled one, unless that row is
                    ' still empty.
                    If .Item(2, Me.i).Value <> "" Then
                        Me.i += 1
                        .Rows.Insert(Me.i)
                    End If
                    .CurrentCell = .Rows(Me.i).Cells(8)
                    ' An empty store column gets the user's default store.
                    If .Item(0, Me.i).Value = "" Then .Item(0, Me.i).Value = Users_Stock
                    .Item(1, Me.i).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(2, Me.i).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(3, Me.i).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    .Item(4, Me.i).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                    If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                        .Item(9, Me.i).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                    Else
                        .Item(9, Me.i).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                    End If
                    .Item(6, Me.i).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                    .Item(7, Me.i).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                    .Item(10, Me.i).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                    .Item(11, Me.i).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                    ' The unit price comes from Get_UPrice, as for typed items.
                    .Item(12, Me.i).Value = Get_UPrice(.Item(2, Me.i).Value, SCode, .Item(9, Me.i).Value, TSale.Text, SolM, SMoney, True)
                    .Item(17, Me.i).Value = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)
                    .Item(18, Me.i).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    .Item(19, Me.i).Value = DS.Tables("Stock_A").Rows(0).Item("GNum").ToString
                    ' Return mode (CheckBox1) starts the line at −1.
                    If CheckBox1.Checked Then
                        .Item(8, Me.i).Value = -1
                    Else
                        .Item(8, Me.i).Value = 1
                    End If

                    ' Scale barcodes: with no price in the code, the quantity is the weight; with
                    ' a price and an item price of 0, the line takes the code's price; otherwise
                    ' the quantity is code price ÷ unit price to three decimals, so 10.00 at 4.00
                    ' per unit gives 2.5.
                    If Is_Scale Then
                        If Val(BarCode_Price) = 0 Then
                            .Item(8, Me.i).Value = Val(.Item(8, Me.i).Value) * Val(BarCode_Kg)
                        ElseIf Val(.Item(12, Me.i).Value) = 0 Then
                            .Item(12, Me.i).Value = Val(BarCode_Price)
                            .Item(13, Me.i).Value = Val(BarCode_Price)
                        Else
                            .Item(8, Me.i).Value = Val(.Item(8, Me.i).Value) * Math.Round(Val(BarCode_Price) / Val(.Item(12, Me.i).Value), 3)
                        End If
                    End If

                    Sum_Qty(.CurrentCell.ColumnIndex, .CurrentRow.Index)
                End If
            End If
            BBarCode.Focus()
        End With
    End Sub

    ''' <summary>
    ''' Enter in the barcode box converts a scale code with Check_Scale_BarCode, looks the item up,
    ''' and adds it, or plays Beep.Wav when nothing matches; the box is then emptied for the next
    ''' scan.
    ''' </summary>
    Private Sub BBarCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BBarCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And BBarCode.Text <> "" Then
            BBarCode.Text = Check_Scale_BarCode(BBarCode.Text)
            Read_Stock_A(BBarCode.Text)
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                Add_To_DG1()
            Else
                My.Computer.Audio.Play(Application.StartupPath & "\Beep.Wav", AudioPlayMode.Background)
            End If
            ' DS is emptied after each scan.
            DS.Clear()
            BBarCode.Text = ""
            BBarCode.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Loads every Stock_A row whose Serial1, Serial2, Code, NameA or NameE equals the text,
    ''' through a parameterized query for the active database. DS's Stock_A table is created when
    ''' missing and cleared first, so only this scan's rows are in it.
    ''' </summary>
    Private Sub Read_Stock_A(ByVal sBarCode As String)
        If DS Is Nothing Then DS = New DataSet
        If Not DS.Tables.Contains("Stock_A") Then DS.Tables.Add("Stock_A")
        DS.Tables("Stock_A").Clear()
        If DatabaseType = 0 Then
            GSQLCmd = New SqlClient.SqlCommand("SELECT * FROM [Stock_A] Where [Serial1] = @BarCode Or [Serial2] = @BarCode Or [Code] = @BarCode Or [NameA] = @BarCode Or [NameE] = @BarCode", GSQLConnection)
            GSQLCmd.Parameters.AddWithValue("@BarCode", sBarCode)
            GDR = GSQLCmd.ExecuteReader
            DS.Tables("Stock_A").Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDb.OleDbCommand("SELECT * FROM [Stock_A] Where [Serial1] = ? Or [Serial2] = ? Or [Code] = ? Or [NameA] = ? Or [NameE] = ?", AccessConnection)
            ' OLE DB binds ? placeholders by position, so the value is added once for each of the
            ' five.
            For n As Integer = 1 To 5
                AccessCmd.Parameters.AddWithValue("?", sBarCode)
            Next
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
    End Sub

    ''' <summary>
    ''' Enter in these header fields moves focus to the next control.
    ''' </summary>
    Private Sub NumInv_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SDate.KeyDown, NumInv.KeyDown, Customer.KeyDown, SName.KeyDown, SalesMan.KeyDown, SolH.KeyDown, MVAT.KeyDown, SolOther.KeyDown, CCode.KeyDown
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub

    ''' <summary>
    ''' Enter commits the cell and moves to the next visible column; past the last column it goes to
    ''' the name column (3) of the next row and copies the store (column 0) down when that row has
    ''' none. Escape drops the edit. Up and Down commit and then move the grid selection.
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
                        i += 1
                        If DG1.Columns(i).Visible Then
                            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                            Exit Do
                        End If
                    Loop
                    ' i reaches the last column index only when no visible column followed the
                    ' current one.
                    If i = DG1.ColumnCount - 1 Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                Else
                    ' On the last column, Enter moves down only when a next row exists.
                    If DG1.CurrentRow.Index + 1 <> DG1.RowCount Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                End If
            Case Keys.Escape
                ' Escape closes the editor without writing anything.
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
    ''' Handles the same Enter and Escape keys as Text1, for the note combo.
    ''' </summary>
    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                If LastCol < DG1.ColumnCount - 1 Then
                    i = DG1.CurrentCell.ColumnIndex
                    Do While i < DG1.ColumnCount - 1
                        i += 1
                        If DG1.Columns(i).Visible Then
                            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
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
                DG1.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' F2 opens the editor with the cell value, Insert adds a blank row below, F4 opens the item
    ''' picker on the name column or the note list on column 15, and Enter moves like Text1's Enter
    ''' without starting an edit.
    ''' </summary>
    Private Sub DG1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG1.KeyDown
        On Error Resume Next
        If DG1.RowCount > 0 Then
            If e.KeyCode = Keys.F2 Then
                pEditGrid(Chr(e.KeyCode), DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.Insert Then
                DG1.Rows.Insert(DG1.CurrentRow.Index + 1)
                DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
                ' Totals are recomputed so the row numbers in the headers follow the inserted row.
                SumNumbers()
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 3 Then
                Activation_FrmBL1("", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 15 Then
                If Users_Check(36) Then Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 8")
                Activation_Item(1)
                ACombo1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.Enter Then
                ' SuppressKeyPress stops the grid's own Enter handling and keeps DG1_KeyPress from
                ' running.
                e.SuppressKeyPress = True
                If DG1.CurrentCell.ColumnIndex < DG1.ColumnCount - 1 Then
                    i = DG1.CurrentCell.ColumnIndex
                    Do While i < DG1.ColumnCount - 1
                        i += 1
                        If DG1.Columns(i).Visible Then
                            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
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
        End If
    End Sub

    ''' <summary>
    ''' Double-click does what F4 does: item picker on the name column, note list on the note
    ''' column.
    ''' </summary>
    Private Sub DG1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellDoubleClick
        If DG1.CurrentCell.ColumnIndex = 3 Then
            Activation_FrmBL1("", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
        ElseIf DG1.CurrentCell.ColumnIndex = 15 Then
            If Users_Check(36) Then Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 8")
            Activation_Item(1)
            ACombo1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value
        End If
    End Sub

    ''' <summary>
    ''' A click on the grid while an editor is open commits it to the cell it was opened on.
    ''' </summary>
    Private Sub DG1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellClick
        If bDoNotEdit Then PSetCellValue(LastCol, LastRow)
    End Sub

    ''' <summary>
    ''' Every character typed on the grid goes to pEditGrid, which opens an editor and replays the
    ''' character into it.
    ''' </summary>
    Private Sub DG1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG1.KeyPress
        pEditGrid(e.KeyChar, DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
    End Sub

    Private Sub DG1_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG1.CellFormatting
        ' Sets the grid's alternating row colours, light green and white, on every formatting
        ' event.
        DG1.DefaultCellStyle.BackColor = Color.LightGreen
        DG1.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

#Region "Cell Value Must Not Empty & Not '"
    ''' <summary>
    ''' Blocks typed apostrophes in these boxes.
    ''' </summary>
    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress, NumInv.KeyPress, Customer.KeyPress, SName.KeyPress, SalesMan.KeyPress, Note.KeyPress, CCode.KeyPress
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Allows only backspace (8), minus (45), point (46) and the digits (48 to 57).
    ''' </summary>
    Private Sub SolH_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SolH.KeyPress, MVAT.KeyPress, SolOther.KeyPress
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Edits the waiter name in FrmKey, up to 50 characters.
    ''' </summary>
    Private Sub Label18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label18.Click
        On Error Resume Next
        Dim frmHelp As New FrmKey
        frmHelp.Text1.MaxLength = 50
        frmHelp.Text1.Text = SalesMan.Text
        If frmHelp.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then SalesMan.Text = frmHelp.Text1.Text
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Edits the order note in FrmKey, up to 255 characters.
    ''' </summary>
    Private Sub Label17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label17.Click
        On Error Resume Next
        Dim frmHelp As New FrmKey
        frmHelp.Text1.MaxLength = 255
        frmHelp.Text1.Text = Note.Text
        If frmHelp.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Note.Text = frmHelp.Text1.Text
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Edits the persons count in FrmCalc and stores it as a number.
    ''' </summary>
    Private Sub Label4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label4.Click
        On Error Resume Next
        Dim frmHelp As New FrmCalc
        frmHelp.Label1.Text = ""
        frmHelp.Text1.Text = Val(CCode.Text)
        If frmHelp.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then CCode.Text = Val(frmHelp.Text1.Text)
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Edits the discount in FrmCalc when Users_EmpChk(90) allows. A "-" in Label2 means a negative
    ''' value; a non-empty Label1 means a percent, which is kept in Discount and turned into SolH
    ''' (10 % of 200 gives 20); otherwise the amount goes straight into SolH with Discount 0. Any
    ''' rounding adjustment is dropped.
    ''' </summary>
    Private Sub Label20_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label20.Click
        On Error Resume Next
        If Users_EmpChk(90) Then
            Dim frmHelp As New FrmCalc
            If Val(SolH.Text) < 0 Then
                frmHelp.Label2.Text = "-"
            Else
                frmHelp.Label2.Text = ""
            End If
            frmHelp.Label1.Text = ""
            frmHelp.Text1.Text = SolH.Text
            If frmHelp.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Discount = 0 : Payment = 0
                If frmHelp.Label1.Text = "" Then
                    If frmHelp.Label2.Text = "" Then
                        SolH.Text = Val(frmHelp.Text1.Text)
                    Else
                        SolH.Text = -Val(frmHelp.Text1.Text)
                    End If
                Else
                    If frmHelp.Label2.Text = "" Then
                        Discount = Val(frmHelp.Text1.Text)
                    Else
                        Discount = -Val(frmHelp.Text1.Text)
                    End If
                    If Discount <> 0 Then SolH.Text = Math.Round(Val(Total.Text) * Discount / 100, Users_Digits)
                End If
            End If
            BBarCode.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Edits the VAT amount in FrmCalc the same way, when Users_EmpChk(90) allows; a percent is
    ''' taken of the discounted total, so 5 % of 200 − 20 gives 9. Any rounding adjustment is
    ''' dropped.
    ''' </summary>
    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        On Error Resume Next
        If Users_EmpChk(90) Then
            Dim frmHelp As New FrmCalc
            If Val(MVAT.Text) < 0 Then
                frmHelp.Label2.Text = "-"
            Else
                frmHelp.Label2.Text = ""
            End If
            frmHelp.Label1.Text = ""
            frmHelp.Text1.Text = MVAT.Text
            If frmHelp.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Payment = 0
                If frmHelp.Label1.Text = "" Then
                    If frmHelp.Label2.Text = "" Then
                        MVAT.Text = Val(frmHelp.Text1.Text)
                    Else
                        MVAT.Text = -Val(frmHelp.Text1.Text)
                    End If
                Else
                    If frmHelp.Label2.Text = "" Then
                        MVAT.Text = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(frmHelp.Text1.Text) / 100, Users_Digits)
                    Else
                        MVAT.Text = -Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(frmHelp.Text1.Text) / 100, Users_Digits)
                    End If
                End If
            End If
            BBarCode.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Edits the extra charges amount in FrmCalc when Users_EmpChk(90) allows; only a plain amount,
    ''' positive or negative, is taken.
    ''' </summary>
    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click
        On Error Resume Next
        If Users_EmpChk(90) Then
            Dim frmHelp As New FrmCalc
            If Val(SolOther.Text) < 0 Then
                frmHelp.Label2.Text = "-"
            Else
                frmHelp.Label2.Text = ""
            End If
            frmHelp.Label1.Text = ""
            frmHelp.Text1.Text = SolOther.Text
            If frmHelp.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                If frmHelp.Label2.Text = "" Then
                    SolOther.Text = Val(frmHelp.Text1.Text)
                Else
                    SolOther.Text = -Val(frmHelp.Text1.Text)
                End If
            End If
            BBarCode.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Picks a VIP in FrmALE5. Results 1 (OK) and 6 (Yes) take the number, discount percent and
    ''' name from the picker's columns 0, 9 and 2; any other result clears the VIP and its discount.
    ''' Totals are recomputed either way.
    ''' </summary>
    Private Sub Label8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label8.Click
        Dim frmHelp As New FrmALE5
        tCode = "" : tName = ""
        i = frmHelp.ShowDialog(Me)
        If i = 1 Or i = 6 Then
            Pay = frmHelp.DG.Item(0, frmHelp.DG.CurrentRow.Index).Value
            Discount = frmHelp.DG.Item(9, frmHelp.DG.CurrentRow.Index).Value
            GroupBox3.Text = frmHelp.DG.Item(2, frmHelp.DG.CurrentRow.Index).Value
        Else
            Pay = 0
            Discount = 0
            SolH.Text = 0
            GroupBox3.Text = " VIP "
        End If
        SumNumbers()
        BBarCode.Focus()
    End Sub


    ''' <summary>
    ''' Finds a VIP by the code or identity typed in FrmKey, with KindR giving the discount percent.
    ''' No match clears the VIP and its discount, and totals are recomputed.
    ''' </summary>
    Private Sub GroupBox3_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles GroupBox3.MouseDoubleClick
        On Error Resume Next
        Dim Ak As New FrmKey
        Ak.Text1.MaxLength = 25
        If Ak.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If Ak.Text1.Text = "" Then Exit Sub
            Dim KeyText As String = Replace(Ak.Text1.Text, "'", "''")
            Call Read_To_DataSet("SELECT * FROM [ACC_B] Where [Code] = '" & KeyText & "' Or [Identity] = '" & KeyText & "'", "ACC_B", DS)
            If DS.Tables("ACC_B").Rows.Count > 0 Then
                Pay = DS.Tables("ACC_B").Rows(0).Item("Number").ToString
                Discount = Val(DS.Tables("ACC_B").Rows(0).Item("KindR").ToString)
                GroupBox3.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
            Else
                Pay = 0
                Discount = 0
                SolH.Text = 0
                GroupBox3.Text = " VIP "
            End If
            DS.Tables("ACC_B").Clear()
            Call SumNumbers()
        End If
    End Sub

    ''' <summary>
    ''' After FrmZNE1 closes, the group buttons are rebuilt from the current Stock_W rows.
    ''' </summary>
    Private Sub GroupBox1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles GroupBox1.MouseDoubleClick
        Dim t As New FrmZNE1
        t.ShowDialog(Me)
        For I = 0 To GroupList.Count - 1
            GroupList.Item(I).Dispose()
        Next
        GroupList.Clear()
        Call Read_Main_Groups()
    End Sub
End Class
