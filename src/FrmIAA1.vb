''' <summary>
''' Lists records from the Stock_F table in a grid, filtered by date range, text boxes, invoice
''' code, sent flag, payment date and payment type, and shows count, cash, credit, debit and grand
''' totals beneath. Reading_Record turns the filter controls into WHERE text kept in SWhere.
''' Flex_Ref joins that text with the column text STable and any custom filter TSFilter, loads the
''' rows into DT for the grid, then runs a second Sum query with the same filter for the totals. The
''' global Is_SP stays False while Load sets up controls, so their change events do not query; Load
''' then sets it True and refreshes once. Toolbar and key handlers open, delete, print, export, pay
''' and renumber records, and most of them call Flex_Ref afterwards to reload.
''' </summary>
Public Class FrmIAA1
  ' Fields
  Dim Xi As Integer
  ''' <summary>
  ''' Reused for single-record and print queries, and cleared after each use so the next
  ''' Read_To_DataSet starts empty.
  ''' </summary>
  Dim DS As New DataSet
  ''' <summary>
  ''' Backs the grid. Flex_Ref clears and reloads it, and closing the form empties it.
  ''' </summary>
  Dim DT As New DataTable
  ''' <summary>
  ''' Field_List, Caption2_List and Width_List are parallel lists matched by index, later used by
  ''' Flex_Size_Caption. Caption1_List is only filled by Read_Records.
  ''' </summary>
  Dim Width_List As New ListBox
  Dim Field_List As New ListBox
  Dim Caption1_List As New ListBox
  Dim Caption2_List As New ListBox
  ''' <summary>
  ''' Extra filter text from the custom report dialog, appended after SWhere in every query. It
  ''' stays set for later refreshes until the dialog is accepted again.
  ''' </summary>
  Dim TSFilter As String
  ''' <summary>
  ''' Filled by Reading_Record on each Flex_Ref and reused by the totals in P03 and the print in
  ''' P05, so those follow the filters of the last refresh.
  ''' </summary>
  Dim SWhere As String
  Dim STable As String


  ''' <summary>
  ''' Doubles single quotes so the text can sit inside a quoted SQL literal, for example a'b becomes
  ''' a''b. For MySQL (DatabaseType 2) backslashes are also doubled first, because MySQL treats the
  ''' backslash as an escape inside strings.
  ''' </summary>
  Private Function Esc_Text(ByVal S As String) As String
    If DatabaseType = 2 Then S = S.Replace("\", "\\")
    Return S.Replace("'", "''")
  End Function

  ''' <summary>
  ''' Builds the WHERE clause into S1 by reference. Date literals are quoted for SQL Server (0) and
  ''' MySQL (2) but use #...# for Access (1). Each text box adds a Like '%text%' test, so an empty
  ''' box gives '%%' and puts no limit on that column's text.
  ''' </summary>
  Private Sub Reading_Record(ByRef S1 As String)
    On Error Resume Next

    If DatabaseType = 0 Then
      S1 = " Where [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "'"
    ElseIf DatabaseType = 1 Then
      S1 = " Where [Date] >= #" & Format(FDate.Value, R_Date) & "# And [Date] <= #" & Format(TDate.Value, R_Date) & "#"
    ElseIf DatabaseType = 2 Then
      S1 = " Where [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "'"
    End If
    S1 = S1 & " And [Name] Like '%" & Esc_Text(SName.Text) & "%' And [Note] Like '%" & Esc_Text(Note.Text) & "%' And [Customer] Like '%" & Esc_Text(Customer.Text) & "%' And [NumInv] Like '%" & Esc_Text(NumInv.Text) & "%' And [TPay] Like '%" & Esc_Text(TPay.Text) & "%'"
    ' Combo index 1, 2 and 3 map to codes 8, 9 and 10. Index 0 adds no code condition.
    If CodeInv.SelectedIndex = 1 Then S1 = S1 & " And [CodeInv] = 8"
    If CodeInv.SelectedIndex = 2 Then S1 = S1 & " And [CodeInv] = 9"
    If CodeInv.SelectedIndex = 3 Then S1 = S1 & " And [CodeInv] = 10"
    ' Val returns 0 for empty or non-numeric text, so such input adds no PayTime condition.
    If Val(PayTime.Text) <> 0 Then S1 = S1 & " And [PayTime] = " & Val(PayTime.Text)

    ' SQL Server compares Send against the text 'True' or 'False', while the other databases use
    ' boolean literals. If both boxes are checked, both conditions are added.
    If CheckBox1.Checked And DatabaseType = 0 Then S1 = S1 & " And [Send] = 'True'"
    If CheckBox1.Checked And DatabaseType <> 0 Then S1 = S1 & " And [Send] = True"
    If CheckBox2.Checked And DatabaseType = 0 Then S1 = S1 & " And [Send] = 'False'"
    If CheckBox2.Checked And DatabaseType <> 0 Then S1 = S1 & " And [Send] = False"

    ' The FPay date uses # delimiters only for Access and quotes for the others.
    If CheckBox3.Checked And DatabaseType = 1 Then S1 = S1 & " And [FPay] = #" & Format(FPay.Value, R_Date) & "#"
    If CheckBox3.Checked And DatabaseType <> 1 Then S1 = S1 & " And [FPay] = '" & Format(FPay.Value, R_Date) & "'"
    If CheckBox4.Checked And DatabaseType = 1 Then S1 = S1 & " And [FPay] <> #" & Format(FPay.Value, R_Date) & "#"
    If CheckBox4.Checked And DatabaseType <> 1 Then S1 = S1 & " And [FPay] <> '" & Format(FPay.Value, R_Date) & "'"

    ' CheckBox6 stands for cash (SolD), CheckBox7 for credit (SolPay - SolD) and CheckBox8 for
    ' debit (SolNet - SolPay). Each mixed combination keeps rows where at least one checked part
    ' is non-zero. When all three or none are checked, no condition is added.
    If Not CheckBox6.Checked And CheckBox7.Checked And CheckBox8.Checked Then
      S1 = S1 & " And ([SolPay] - [SolD] <> 0 Or [SolNet] - [SolPay] <> 0)"
    ElseIf CheckBox6.Checked And Not CheckBox7.Checked And CheckBox8.Checked Then
      S1 = S1 & " And ([SolD] <> 0 Or [SolNet] - [SolPay] <> 0)"
    ElseIf CheckBox6.Checked And CheckBox7.Checked And Not CheckBox8.Checked Then
      S1 = S1 & " And ([SolD] <> 0 Or [SolPay] - [SolD] <> 0)"
    ElseIf Not CheckBox6.Checked And Not CheckBox7.Checked And CheckBox8.Checked Then
      S1 = S1 & " And [SolNet] - [SolPay] <> 0"
    ElseIf Not CheckBox6.Checked And CheckBox7.Checked And Not CheckBox8.Checked Then
      S1 = S1 & " And [SolPay] - [SolD] <> 0"
    ElseIf CheckBox6.Checked And Not CheckBox7.Checked And Not CheckBox8.Checked Then
      S1 = S1 & " And [SolD] <> 0"
    End If

    ' While Is_SP is False, only rows whose Number is 0 match.
    If Not Is_SP Then S1 = S1 & " And [Number] = 0"

    ' Runs last so Replace_MySql sees the whole finished clause, including every condition added
    ' above.
    If DatabaseType = 2 Then S1 = Replace_MySql(S1)
  End Sub
  ''' <summary>
  ''' Resets the parallel lists and puts the Number column first with width "0" and empty captions.
  ''' This matches the SELECT [Number], ... column order in Flex_Ref. Read_Records then appends the
  ''' fields configured for report 24.
  ''' </summary>
  Private Sub Get_Fields()
    On Error Resume Next
    Field_List.Items.Clear()
    Width_List.Items.Clear()
    Caption1_List.Items.Clear()
    Caption2_List.Items.Clear()

    Field_List.Items.Add("Number")
    Width_List.Items.Add("0")
    Caption1_List.Items.Add("")
    Caption2_List.Items.Add("")
    Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 24)
  End Sub
  ''' <summary>
  ''' Loads the field lists, then places the form 20 pixels in from the main window, 40 pixels
  ''' narrower than its toolbar and 40 pixels shorter than the main window.
  ''' </summary>
  Private Sub Auto_Size()
    On Error Resume Next
    Get_Fields()

    Top = 20
    Left = 20
    Width = FrmMain.ToolStrip1.Width - 40
    Height = FrmMain.Height - 40
  End Sub
  ''' <summary>
  ''' Xi becomes the growth of GroupBox1 after it is set to the form width minus 40. For example,
  ''' 800 to 960 gives Xi = 160. Right-side controls then move 160 to the right and the stretchable
  ''' ones widen by 160. The grid height takes what is left after the toolbar, group box and totals
  ''' bar, less a 62-pixel margin.
  ''' </summary>
  Private Sub FrmIAA1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
    On Error Resume Next
    Xi = GroupBox1.Width
    GroupBox1.Width = Me.Width - 40
    Xi = GroupBox1.Width - Xi
    DG.Width = DG.Width + Xi

    Label8.Left = Label8.Left + Xi
    FDate.Left = FDate.Left + Xi
    Label7.Left = Label7.Left + Xi
    TDate.Left = TDate.Left + Xi
    Label2.Left = Label2.Left + Xi
    NumInv.Left = NumInv.Left + Xi
    PayTime.Left = PayTime.Left + Xi
    Label4.Left = Label4.Left + Xi
    SName.Width = SName.Width + Xi
    Label5.Left = Label5.Left + Xi
    Customer.Width = Customer.Width + Xi
    Label3.Left = Label3.Left + Xi
    Note.Width = Note.Width + Xi

    SubTotal.Width = SubTotal.Width + Xi

    DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62

    ' Each of the five total labels gets a fifth of SubTotal's width, for example 1000 gives 200
    ' each. The Double result is rounded when stored into the Integer width.
    TQty.Width = SubTotal.Width / 5
    TCash.Width = SubTotal.Width / 5
    TCredit.Width = SubTotal.Width / 5
    TDebit.Width = SubTotal.Width / 5
    STotal.Width = SubTotal.Width / 5
  End Sub

  ''' <summary>
  ''' With rows in the grid, each button's Enabled follows Users_CheckL for its permission number.
  ''' Without rows, the row-dependent buttons are all disabled.
  ''' </summary>
  Private Sub S_Enabled()
    On Error Resume Next

    If DG.RowCount > 0 Then
      P03.Enabled = Users_CheckL(104) ' حذف ش. نقاط البيع
      P04.Enabled = Users_CheckL(102) ' فاتورة
      P06.Enabled = Users_CheckL(105) ' طباعة ش. نقاط البيع
      P09.Enabled = Users_CheckL(105) ' تصدير 
      P05.Enabled = Users_CheckL(105) ' طباعة فاتورة
      P10.Enabled = Users_CheckL(0) ' عكس الدفعة 
      P11.Enabled = Users_CheckL(0) ' ترقيم الفواتير نقاط البيع 
    Else
      P03.Enabled = False
      P04.Enabled = False
      P06.Enabled = False
      P08.Enabled = False
      P09.Enabled = False
      P10.Enabled = False
      P11.Enabled = False
      P05.Enabled = False

    End If
    ' Set after the If, so P08 follows its permission even when the grid is empty, overriding the
    ' False above.
    P08.Enabled = Users_CheckL(0) ' إعدادات
    ToolStripSeparator2.Visible = ELVIZA22
    ToolStripSeparator3.Visible = ELVIZA22
    ToolStripSeparator9.Visible = ELVIZA22
    ToolStripSeparator13.Visible = ELVIZA22
    P04.Visible = ELVIZA22
    P03.Visible = ELVIZA22
    P10.Visible = ELVIZA22
    P11.Visible = ELVIZA22

    ' Comes last so an empty CodeInv text disables P10 whatever the permission check gave.
    If CodeInv.Text = "" Then P10.Enabled = False

  End Sub
  Private Sub Flex_Ref()
    On Error Resume Next
    ' Returns at once while Load is still setting controls, so their change events do not each run
    ' a query.
    If Not Is_SP Then Exit Sub
    Cursor = Cursors.WaitCursor

    ' SWhere is rebuilt from the current controls on every refresh.
    Reading_Record(SWhere)
    ' The grid is detached from DT before DT is cleared and reloaded.
    DG.DataBindings.Clear()
    DG.DataMember = ""
    DG.ClearSelection()
    DG.DataSource = Nothing
    DT.Clear()

    ' All three branches run the same SELECT and differ only in provider and identifier quoting;
    ' MySQL drops the square brackets. S_Enabled runs after the load so the buttons follow the new
    ' row count.
    If DatabaseType = 0 Then
      GSQLCmd = New SqlClient.SqlCommand("SELECT [Number], " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]", GSQLConnection)
      GDR = GSQLCmd.ExecuteReader()
      DT.Load(GDR)
      DG.DataSource = DT
      GDR.Close()
      S_Enabled()
    Else
      If DatabaseType = 1 Then
        AccessCmd = New OleDb.OleDbCommand("SELECT [Number], " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]", AccessConnection)
        AccessDR = AccessCmd.ExecuteReader()
        DT.Load(AccessDR)
        DG.DataSource = DT
        AccessDR.Close()
        S_Enabled()
      Else
        If DatabaseType = 2 Then
          MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT Number, " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By Date, NumB", MySQLConnection)
          MyDR = MySQLCmd.ExecuteReader()
          DT.Load(MyDR)
          DG.DataSource = DT
          MyDR.Close()
          S_Enabled()
        End If
      End If
    End If

    Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)

    ' Labels are reset to zero first, so an empty result shows zeros.
    TQty.Text = "عدد الفواتير : 0"
    STotal.Text = "إجمالي الفواتير : 0"
    TCash.Text = "نقداً : 0"
    TCredit.Text = "بطاقة إئتمان : 0"
    TDebit.Text = "على الحساب : 0"

    ' Totals come from a separate Sum query with the same filter, reusing the command object by
    ' changing its CommandText. Each sum is rounded to Users_Digits. SCash sums SolD, SCredit sums
    ' SolPay - SolD, SDebit sums SolNet - SolPay and STotal sums SolNet.
    If DG.RowCount > 0 Then
      Dim S1 As String
      Dim Total1, Total2, Total3, Total4 As Double
      TQty.Text = "عدد الفواتير : " & DG.Rows.Count
      S1 = "Select Sum(SolNet) AS STotal, Sum(SolD) AS SCash, Sum(SolPay - SolD) As SCredit, Sum(SolNet - SolPay) As SDebit From Stock_F" & SWhere & TSFilter
      Total1 = 0 : Total2 = 0 : Total3 = 0 : Total4 = 0
      If DatabaseType = 0 Then
        GSQLCmd.CommandText = S1
        GDR = GSQLCmd.ExecuteReader
        GDR.Read()
        Total1 = Math.Round(GDR("SCash"), Users_Digits)
        Total2 = Math.Round(GDR("SCredit"), Users_Digits)
        Total3 = Math.Round(GDR("SDebit"), Users_Digits)
        Total4 = Math.Round(GDR("STotal"), Users_Digits)
        GDR.Close()
      Else
        If DatabaseType = 1 Then
          AccessCmd.CommandText = S1
          AccessDR = AccessCmd.ExecuteReader
          AccessDR.Read()
          Total1 = Math.Round(AccessDR("SCash"), Users_Digits)
          Total2 = Math.Round(AccessDR("SCredit"), Users_Digits)
          Total3 = Math.Round(AccessDR("SDebit"), Users_Digits)
          Total4 = Math.Round(AccessDR("STotal"), Users_Digits)
          AccessDR.Close()
        Else
          If DatabaseType = 2 Then
            MySQLCmd.CommandText = S1
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            Total1 = Math.Round(MyDR("SCash"), Users_Digits)
            Total2 = Math.Round(MyDR("SCredit"), Users_Digits)
            Total3 = Math.Round(MyDR("SDebit"), Users_Digits)
            Total4 = Math.Round(MyDR("STotal"), Users_Digits)
            MyDR.Close()
          End If
        End If
      End If

      ' Parts whose boxes are unchecked are taken out of the grand total and shown as 0. For
      ' example, with only CheckBox8 checked and total 100, cash 30 and credit 20, the total shown
      ' is 50 and cash and credit show 0.
      If Not CheckBox6.Checked And CheckBox7.Checked And CheckBox8.Checked Then
        Total4 = Math.Round(Total4 - Total1, Users_Digits) : Total1 = 0
      ElseIf CheckBox6.Checked And Not CheckBox7.Checked And CheckBox8.Checked Then
        Total4 = Math.Round(Total4 - Total2, Users_Digits) : Total2 = 0
      ElseIf CheckBox6.Checked And CheckBox7.Checked And Not CheckBox8.Checked Then
        Total4 = Math.Round(Total4 - Total3, Users_Digits) : Total3 = 0
      ElseIf Not CheckBox6.Checked And Not CheckBox7.Checked And CheckBox8.Checked Then
        Total4 = Math.Round(Total4 - Total1 - Total2, Users_Digits) : Total1 = 0 : Total2 = 0
      ElseIf Not CheckBox6.Checked And CheckBox7.Checked And Not CheckBox8.Checked Then
        Total4 = Math.Round(Total4 - Total1 - Total3, Users_Digits) : Total1 = 0 : Total3 = 0
      ElseIf CheckBox6.Checked And Not CheckBox7.Checked And Not CheckBox8.Checked Then
        Total4 = Math.Round(Total4 - Total2 - Total3, Users_Digits) : Total2 = 0 : Total3 = 0
      End If

      TDebit.Text = "على الحساب : " & Total3
      TCash.Text = "نقداً : " & Total1
      TCredit.Text = "بطاقة إئتمان : " & Total2
      STotal.Text = "إجمالي الفواتير : " & Total4

    End If
    Cursor = Cursors.Default
  End Sub
  ''' <summary>
  ''' Runs on every cell format and sets the two row colours again, giving alternating bands.
  ''' </summary>
  Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
    DG.DefaultCellStyle.BackColor = Drawing.Color.PowderBlue
    DG.AlternatingRowsDefaultCellStyle.BackColor = Drawing.Color.White
  End Sub
  ''' <summary>
  ''' Escape closes the form and F5 reloads the grid.
  ''' </summary>
  Private Sub FrmIAA1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    If e.KeyCode = Keys.Escape Then
      Me.Close()
    ElseIf e.KeyCode = Keys.F5 Then
      Call Flex_Ref()
    End If

  End Sub
  ''' <summary>
  ''' Is_SP is held False while the dates, check boxes and CodeInv index are set, so the events
  ''' those raise return early. A single Flex_Ref runs once Is_SP is True. The starting CodeInv
  ''' index comes from the global FoFo.
  ''' </summary>
  Private Sub FrmIAA1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    Is_SP = False
    TSFilter = ""
    Auto_Size()
    Get_Dates(FDate.Value, TDate.Value, "Stock_F")
    CheckBox6.Checked = True
    CheckBox7.Checked = True
    CheckBox8.Checked = True

    CodeInv.SelectedIndex = FoFo
    Is_SP = True
    Call Flex_Ref()

  End Sub
  ''' <summary>
  ''' Empties the grid's table as the form closes.
  ''' </summary>
  Private Sub FrmIAA1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    DT.Clear()
  End Sub

  Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click ' خروج
    Me.Close()
  End Sub
  ''' <summary>
  ''' T_NumRec = 24 tells FrmFilterA which report to filter, and PassGo reports whether the dialog
  ''' was accepted. The accepted SFilter is then kept in TSFilter.
  ''' </summary>
  Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click ' تقرير مخصص
    T_NumRec = 24
    FrmFilterA.ShowDialog(Me)
    If PassGo Then
      TSFilter = SFilter
      Call Flex_Ref()
    End If
  End Sub
  ''' <summary>
  ''' If Users_Check(1) is true, the user is asked to confirm; otherwise the answer is taken as 6,
  ''' the Yes result. T_NumRec first holds that answer and then each record's Number.
  ''' </summary>
  Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click ' حذف
    On Error Resume Next
    If Users_Check(1) Then
      T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle)
    Else
      T_NumRec = 6
    End If
    If T_NumRec <> 6 Then Exit Sub
    Cursor = Cursors.WaitCursor
    For Each Drow As DataGridViewRow In DG.SelectedRows
      ' Column 0 is Number. For each selected row, the matching Stock_D rows (NumInv non-zero),
      ' the Stock_F record and the Stock_G rows are deleted.
      T_NumRec = DG(0, Drow.Index).Value
      Call Data_Delete("Stock_D", " Where [NumInv] <> 0 And [NumInv] = " & T_NumRec)
      Call Data_Delete("Stock_F", " Where [Number] = " & T_NumRec)
      Call Data_Delete("Stock_G", " Where [Number] = " & T_NumRec)

      ' Lets the window repaint and handle input between deletions.
      System.Windows.Forms.Application.DoEvents()
      ' The row goes through its bound DataRowView: Mono's Rows.RemoveAt leaves the DataTable as it was.
      CType(Drow.DataBoundItem, DataRowView).Delete()
    Next
    Cursor = Cursors.Default

    ' The rows are already gone from the grid, so only the buttons and totals are refreshed. The
    ' totals use the same Sum query and checkbox rule as Flex_Ref, reusing the command objects
    ' from the last refresh.
    S_Enabled()
    TQty.Text = "عدد الفواتير : 0"
    STotal.Text = "إجمالي الفواتير : 0"
    TCash.Text = "نقداً : 0"
    TCredit.Text = "بطاقة إئتمان : 0"
    TDebit.Text = "على الحساب : 0"

    If DG.RowCount > 0 Then
      Dim S1 As String
      Dim Total1, Total2, Total3, Total4 As Double
      TQty.Text = "عدد الفواتير : " & DG.Rows.Count
      S1 = "Select Sum(SolNet) AS STotal, Sum(SolD) AS SCash, Sum(SolPay - SolD) As SCredit, Sum(SolNet - SolPay) As SDebit From Stock_F" & SWhere & TSFilter
      Total1 = 0 : Total2 = 0 : Total3 = 0 : Total4 = 0
      If DatabaseType = 0 Then
        GSQLCmd.CommandText = S1
        GDR = GSQLCmd.ExecuteReader
        GDR.Read()
        Total1 = Math.Round(GDR("SCash"), Users_Digits)
        Total2 = Math.Round(GDR("SCredit"), Users_Digits)
        Total3 = Math.Round(GDR("SDebit"), Users_Digits)
        Total4 = Math.Round(GDR("STotal"), Users_Digits)
        GDR.Close()
      Else
        If DatabaseType = 1 Then
          AccessCmd.CommandText = S1
          AccessDR = AccessCmd.ExecuteReader
          AccessDR.Read()
          Total1 = Math.Round(AccessDR("SCash"), Users_Digits)
          Total2 = Math.Round(AccessDR("SCredit"), Users_Digits)
          Total3 = Math.Round(AccessDR("SDebit"), Users_Digits)
          Total4 = Math.Round(AccessDR("STotal"), Users_Digits)
          AccessDR.Close()
        Else
          If DatabaseType = 2 Then
            MySQLCmd.CommandText = S1
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            Total1 = Math.Round(MyDR("SCash"), Users_Digits)
            Total2 = Math.Round(MyDR("SCredit"), Users_Digits)
            Total3 = Math.Round(MyDR("SDebit"), Users_Digits)
            Total4 = Math.Round(MyDR("STotal"), Users_Digits)
            MyDR.Close()
          End If
        End If
      End If

      If Not CheckBox6.Checked And CheckBox7.Checked And CheckBox8.Checked Then
        Total4 = Math.Round(Total4 - Total1, Users_Digits) : Total1 = 0
      ElseIf CheckBox6.Checked And Not CheckBox7.Checked And CheckBox8.Checked Then
        Total4 = Math.Round(Total4 - Total2, Users_Digits) : Total2 = 0
      ElseIf CheckBox6.Checked And CheckBox7.Checked And Not CheckBox8.Checked Then
        Total4 = Math.Round(Total4 - Total3, Users_Digits) : Total3 = 0
      ElseIf Not CheckBox6.Checked And Not CheckBox7.Checked And CheckBox8.Checked Then
        Total4 = Math.Round(Total4 - Total1 - Total2, Users_Digits) : Total1 = 0 : Total2 = 0
      ElseIf Not CheckBox6.Checked And CheckBox7.Checked And Not CheckBox8.Checked Then
        Total4 = Math.Round(Total4 - Total1 - Total3, Users_Digits) : Total1 = 0 : Total3 = 0
      ElseIf CheckBox6.Checked And Not CheckBox7.Checked And Not CheckBox8.Checked Then
        Total4 = Math.Round(Total4 - Total2 - Total3, Users_Digits) : Total2 = 0 : Total3 = 0
      End If

      TDebit.Text = "على الحساب : " & Total3
      TCash.Text = "نقداً : " & Total1
      TCredit.Text = "بطاقة إئتمان : " & Total2
      STotal.Text = "إجمالي الفواتير : " & Total4

    End If
  End Sub
  ''' <summary>
  ''' Loads the current row's Stock_F record into DS and opens one of three forms according to its
  ''' CodeInv (8, 9 or 10). Context passes through globals: Is_Save(18), New_Edit(18), tNoInv, tTPay
  ''' and T_NumRec. Users_Check(10) picks a modeless or modal form.
  ''' </summary>
  Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click ' فاتورة
    On Error Resume Next
    If DG.RowCount = 0 Then Exit Sub
    Is_Save(18) = False
    tNoInv = "نقاط البيع"
    DG.Focus()
    ' Editing in the opened form is allowed only when this user has P04's permission.
    New_Edit(18) = P04.Enabled
    tTPay = TPay.Text
    T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
    Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & T_NumRec, "Stock_F", DS)
    If CType(DS.Tables("Stock_F").Rows(0).Item("CodeInv").ToString, Double) = 8 Then ' نقاط البيع
      Dim SDI As New FrmQUABELIX1
      If Users_Check(10) Then SDI.Show(Me) Else SDI.ShowDialog(Me)

    ElseIf CType(DS.Tables("Stock_F").Rows(0).Item("CodeInv").ToString, Double) = 9 Then ' نقاط البيع المؤجلة
      Dim SDI As New FrmQUABELIX2
      If Users_Check(10) Then SDI.Show(Me) Else SDI.ShowDialog(Me)
    ElseIf CType(DS.Tables("Stock_F").Rows(0).Item("CodeInv").ToString, Double) = 10 Then ' ق. بيع بالأجل
      Dim SDI As New FrmQUABELIX3
      If Users_Check(10) Then SDI.Show(Me) Else SDI.ShowDialog(Me)
    End If

    DS.Clear()
    ' Reloads only if the opened form set Is_Save(18) to True.
    If Is_Save(18) Then Call Flex_Ref()
  End Sub
  ''' <summary>
  ''' Prints every Stock_F row matching the last refresh's filter through report 53, not only the
  ''' selected rows.
  ''' </summary>
  Private Sub P05_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P05.Click ' طباعة فاتورة
    Read_To_DataSet("SELECT * FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]", "Stock_F", DS)
    ClassReportA.Print_Crystal(DS, 53, True)
    DS.Clear()
  End Sub
  ''' <summary>
  ''' Header and Footer are globals read by the printer class. The footer joins the five total
  ''' labels.
  ''' </summary>
  Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click ' طباعة
    Header = "* جدول نقاط البيع *"
    Footer = TQty.Text & "    " & TCash.Text & "    " & TCredit.Text & "    " & TDebit.Text & "    " & STotal.Text
    ClassPrinterA.Print_DataGridView(DG)
  End Sub
  ''' <summary>
  ''' Get_Dates resets the date range before reloading.
  ''' </summary>
  Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click ' تحديث
    Get_Dates(FDate.Value, TDate.Value, "Stock_F")
    Call Flex_Ref()
  End Sub
  ''' <summary>
  ''' Settings for report 24. When accepted, the field lists are reloaded before the refresh so the
  ''' grid columns match the new layout.
  ''' </summary>
  Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click ' إعدادات
    T_NumRec = 24
    FrmFixedA.ShowDialog(Me)
    If PassGo Then
      Call Get_Fields()
      Call Flex_Ref()
    End If

  End Sub
  Private Sub P09_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P09.Click ' تصدير
    ExpExcelA.DG = DG
    ExpExcelA.ShowDialog(Me)

  End Sub
  ''' <summary>
  ''' Passes the date range to the payments form. FoFo = index + 7, so combo indexes 1 to 3 give 8
  ''' to 10, the same codes Reading_Record filters on.
  ''' </summary>
  Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
    Dim frm As New FrmCollA      ' الدفعات
    F_Date = FDate.Value
    T_Date = TDate.Value
    FoFo = CodeInv.SelectedIndex + 7
    frm.ShowDialog(Me)
    If PassGo Then Call Flex_Ref()
  End Sub
  ''' <summary>
  ''' After confirmation, renumbers every Stock_F record whose NoInv is the point-of-sale label, in
  ''' Date then NumB order, whatever the grid filters are. NumB becomes 1, 2, 3 and so on, in that
  ''' order.
  ''' </summary>
  Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
    On Error Resume Next

    Dim STNumInv As String = ""
    If MsgBox(LMessage(19), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = MsgBoxResult.Yes Then
      Cursor = Cursors.WaitCursor

      Call Open_Net()

      Dim T_Qty As Integer = 1

      Read_To_DataSet("SELECT * FROM [Stock_F] Where [NoInv] = 'نقاط البيع' Order By [Date], [NumB]", "Stock_F", DS)
      For I As Integer = 0 To DS.Tables("Stock_F").Rows.Count - 1
        ' When Users_Check(4) is true, NumInv is built from the year, Users_ACC_T_Part and the
        ' counter, with the counter formatted by tUsers_ACC_T_InvDigit when it is set. For
        ' example, year 5, part P and format 000 give 5P003 for the third record. Otherwise the
        ' stored NumInv is kept.
        If Users_Check(4) Then ' التسلسل السنوي
          If Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit <> "" Then
            STNumInv = CStr(Users_ACC_T_Year) & Users_ACC_T_Part & T_Qty.ToString(tUsers_ACC_T_InvDigit)
          ElseIf Users_ACC_T_Year = 0 And tUsers_ACC_T_InvDigit <> "" Then
            STNumInv = Users_ACC_T_Part & T_Qty.ToString(tUsers_ACC_T_InvDigit)
          ElseIf Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit = "" Then
            STNumInv = CStr(Users_ACC_T_Year) & Users_ACC_T_Part & CStr(T_Qty)
          Else
            STNumInv = Users_ACC_T_Part & CStr(T_Qty)
          End If
        Else
          STNumInv = DS.Tables("Stock_F").Rows(I).Item("NumInv").ToString
        End If
        ' NumRec is read and written back with its own value. Single quotes in STNumInv are
        ' doubled for the SQL literal.
        tNumInv = CType(DS.Tables("Stock_F").Rows(I).Item("NumRec").ToString, Integer)
        T_NumRec = CType(DS.Tables("Stock_F").Rows(I).Item("Number").ToString, Integer)
        Call Data_UpDate("Stock_F", "[NumB] = " & T_Qty & ", [NumInv] = '" & Replace(STNumInv, "'", "''") & "', [NumRec] = " & tNumInv, " Where [Number] = " & T_NumRec)

        System.Windows.Forms.Application.DoEvents()
        T_Qty += 1
      Next
      DS.Clear()
      Call Flex_Ref()
      Call Close_Net()
      Cursor = Cursors.Default
    End If


  End Sub
  ''' <summary>
  ''' Enter in any filter box reloads the grid with the new filter.
  ''' </summary>
  Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Note.KeyDown, TDate.KeyDown, FDate.KeyDown, Customer.KeyDown, NumInv.KeyDown, SName.KeyDown, PayTime.KeyDown, TPay.KeyDown
    If e.KeyCode = Keys.Enter Then
      Call Flex_Ref()
    End If
  End Sub
  ''' <summary>
  ''' Any filter check box change reloads the grid. During Load, Is_SP stops these calls.
  ''' </summary>
  Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged, CheckBox2.CheckedChanged, CheckBox3.CheckedChanged, CheckBox4.CheckedChanged, CheckBox6.CheckedChanged, CheckBox7.CheckedChanged, CheckBox8.CheckedChanged
    Call Flex_Ref()
  End Sub
  ''' <summary>
  ''' Changing the payment type or invoice code reloads the grid.
  ''' </summary>
  Private Sub TPay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TPay.SelectedIndexChanged, CodeInv.SelectedIndexChanged
    Call Flex_Ref()
  End Sub

  ''' <summary>
  ''' Looks up the Stock_I row with the current record's Number and shows its Note in an InputBox,
  ''' where the text can be selected and copied. This is available only when P04 is visible.
  ''' </summary>
  Private Sub DG_MouseDoubleClick_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG.MouseDoubleClick
    On Error Resume Next
    If DG.RowCount = 0 Or Not P04.Visible Then Exit Sub
    T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
    Read_To_DataSet("SELECT * FROM [Stock_I] Where [Number] = " & T_NumRec, "Stock_I", DS)
    If DS.Tables("Stock_I").Rows.Count > 0 Then
      InputBox("GUID ...", STitle, DS.Tables("Stock_I").Rows(0).Item("Note").ToString)
    End If
    DS.Clear()
  End Sub
  ''' <summary>
  ''' Opens the current record the same way as P04. SuppressKeyPress keeps the grid from moving to
  ''' the next row on Enter, so the row the user was on is the one opened.
  ''' </summary>
  Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
    On Error Resume Next
    If e.KeyCode = Keys.Enter And DG.RowCount > 0 And P04.Visible Then
      e.SuppressKeyPress = True
      Is_Save(18) = False
      tNoInv = "نقاط البيع"
      New_Edit(18) = P04.Enabled
      tTPay = TPay.Text
      T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
      Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & T_NumRec, "Stock_F", DS)

      If CType(DS.Tables("Stock_F").Rows(0).Item("CodeInv").ToString, Double) = 8 Then ' نقاط البيع
        Dim SDI1 As New FrmQUABELIX1
        If Users_Check(10) Then SDI1.Show(Me) Else SDI1.ShowDialog(Me)

      ElseIf CType(DS.Tables("Stock_F").Rows(0).Item("CodeInv").ToString, Double) = 9 Then ' نقاط البيع المؤجلة
        Dim SDI2 As New FrmQUABELIX2
        If Users_Check(10) Then SDI2.Show(Me) Else SDI2.ShowDialog(Me)

      ElseIf CType(DS.Tables("Stock_F").Rows(0).Item("CodeInv").ToString, Double) = 10 Then ' ق. بيع بالأجل
        Dim SDI3 As New FrmQUABELIX3
        If Users_Check(10) Then SDI3.Show(Me) Else SDI3.ShowDialog(Me)

      End If
      DS.Clear()
      If Is_Save(18) Then Call Flex_Ref()
    End If
  End Sub

End Class
