Partial Module Module5


    ''' <summary>
    ''' Backs up the business data into an Access file the user chooses. A blank template,
    ''' Backup.dat in the startup folder, is compacted into that file, and each table is then copied
    ''' into it one at a time. Nothing happens if the user cancels the dialog.
    ''' </summary>
    Public Sub BackUp_Database_Access()
        ' Any runtime error skips to the next statement. A failed compact, open or table copy
        ' therefore does not stop the routine, and the confirmation at the end is still shown.
        On Error Resume Next
        FrmMain.SaveFileDialog1.Filter = "Microsoft Office Access Files (*.MDB) | *.MDB"
        ' Cleared before the dialog opens, so a cancelled dialog leaves it empty and the check
        ' below ends the routine.
        FrmMain.SaveFileDialog1.FileName = ""
        ' The dialog title reuses the menu item's caption, so it follows the current language.
        FrmMain.SaveFileDialog1.Title = FrmMain.MenuF6.Text
        FrmMain.SaveFileDialog1.InitialDirectory = ""
        FrmMain.SaveFileDialog1.ValidateNames = False
        FrmMain.SaveFileDialog1.ShowDialog()
        If FrmMain.SaveFileDialog1.FileName <> "" Then
            Dim xCompact As Object
            Dim I As Boolean = True
            ' The last four characters of the path are compared with ".MDB", and the extension is
            ' appended when they differ. For example, "C:\Data\Shop" becomes "C:\Data\Shop.MDB".
            If Mid(FrmMain.SaveFileDialog1.FileName, Len(FrmMain.SaveFileDialog1.FileName) - 3, 4) <> ".MDB" Then
                FrmMain.SaveFileDialog1.FileName = FrmMain.SaveFileDialog1.FileName & ".MDB"
            End If
            ' JRO's CompactDatabase will not write over an existing destination file, so any file
            ' already at the chosen path is deleted first.
            If System.IO.File.Exists(FrmMain.SaveFileDialog1.FileName) = True Then
                System.IO.File.Delete(FrmMain.SaveFileDialog1.FileName)
            End If
            FrmMain.Cursor = Cursors.WaitCursor
            ' JRO is created late-bound by its ProgID, so it must be registered on the machine.
            ' The calls on xCompact are resolved only at run time.
            xCompact = CreateObject("JRO.JetEngine")
            ' The template is compacted into the chosen file, which gives the backup the table
            ' structure that the copy steps below fill in. The template itself stays unchanged.
            xCompact.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Backup.dat", "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FrmMain.SaveFileDialog1.FileName)

            ' A State of 1 means the connection is open. ADO raises an error when Open is called
            ' on an open connection, so any earlier connection is closed first.
            If dbTemp.State = 1 Then dbTemp.Close()
            dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FrmMain.SaveFileDialog1.FileName)

            ' Every table uses the same pattern. Open_Rec opens TDataRc on the backup file.
            ' Read_To_DataSet loads the table into DS under the table's name. Each row index is
            ' passed to Add_To_Temp together with that name.
            FrmMain.Bar1.Visible = True
            ' Status text is set only for the first table of each group. Tables without their own
            ' line, such as ACC_E, ACC_T, Emp_C, Others, Users, Emp_Users, List, Panel and the
            ' later Stock tables, keep the text of the group before them.
            If xLang = 0 Then FrmMain.SP7.Text = "جاري نسخ جدول الحسابات" Else FrmMain.SP7.Text = "Copying Accounts Table ..."
            Open_Rec(dbTemp, TDataRc, "Select * From ACC_A")
            Read_To_DataSet("SELECT * FROM [ACC_A]", "ACC_A", DS)
            ' Maximum is reset to each table's row count. Value is set to I1 + 1, so it reaches
            ' exactly Maximum on the last row. For example, with 250 rows the last pass sets 250.
            ' An empty table runs no passes and leaves Value untouched.
            FrmMain.Bar1.Maximum = DS.Tables("ACC_A").Rows.Count
            For I1 As Integer = 0 To DS.Tables("ACC_A").Rows.Count - 1
                Add_To_Temp(I1, "ACC_A")
                FrmMain.Bar1.Value = I1 + 1
                ' DoEvents lets the status text and progress bar repaint between rows. It also
                ' lets other queued UI events run while the backup is still in progress.
                System.Windows.Forms.Application.DoEvents()
            Next I1
            ' TDataRc is reused for every table, so it is closed before the next Open_Rec.
            TDataRc.Close()
            ' Clear empties the rows of every table in DS. This keeps the rows read for one table
            ' from building up in memory before the next table is loaded.
            DS.Clear()

            If xLang = 0 Then FrmMain.SP7.Text = "جاري نسخ جدول الزبائن" Else FrmMain.SP7.Text = "Copying Customers Table ..."
            Open_Rec(dbTemp, TDataRc, "Select * From ACC_B")
            Read_To_DataSet("SELECT * FROM [ACC_B]", "ACC_B", DS)
            FrmMain.Bar1.Maximum = DS.Tables("ACC_B").Rows.Count
            For I1 As Integer = 0 To DS.Tables("ACC_B").Rows.Count - 1
                Add_To_Temp(I1, "ACC_B")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()

            If xLang = 0 Then FrmMain.SP7.Text = "جاري نسخ جداول سندات القيد" Else FrmMain.SP7.Text = "Copying Vouchers Tables ..."
            Open_Rec(dbTemp, TDataRc, "Select * From ACC_D")
            Read_To_DataSet("SELECT * FROM [ACC_D]", "ACC_D", DS)
            FrmMain.Bar1.Maximum = DS.Tables("ACC_D").Rows.Count
            For I1 As Integer = 0 To DS.Tables("ACC_D").Rows.Count - 1
                Add_To_Temp(I1, "ACC_D")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()
            ' ACC_E is copied under the vouchers status text set above.
            Open_Rec(dbTemp, TDataRc, "Select * From ACC_E")
            Read_To_DataSet("SELECT * FROM [ACC_E]", "ACC_E", DS)
            FrmMain.Bar1.Maximum = DS.Tables("ACC_E").Rows.Count
            For I1 As Integer = 0 To DS.Tables("ACC_E").Rows.Count - 1
                Add_To_Temp(I1, "ACC_E")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()

            If xLang = 0 Then FrmMain.SP7.Text = "جاري نسخ جدول الأوراق المالية" Else FrmMain.SP7.Text = "Copying Cheques Tables ..."
            Open_Rec(dbTemp, TDataRc, "Select * From ACC_K")
            Read_To_DataSet("SELECT * FROM [ACC_K]", "ACC_K", DS)
            FrmMain.Bar1.Maximum = DS.Tables("ACC_K").Rows.Count
            For I1 As Integer = 0 To DS.Tables("ACC_K").Rows.Count - 1
                Add_To_Temp(I1, "ACC_K")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()

            If xLang = 0 Then FrmMain.SP7.Text = "جاري نسخ جداول التقارير اليومية" Else FrmMain.SP7.Text = "Copying Z. Reports Tables ..."
            Open_Rec(dbTemp, TDataRc, "Select * From ACC_S")
            Read_To_DataSet("SELECT * FROM [ACC_S]", "ACC_S", DS)
            FrmMain.Bar1.Maximum = DS.Tables("ACC_S").Rows.Count
            For I1 As Integer = 0 To DS.Tables("ACC_S").Rows.Count - 1
                Add_To_Temp(I1, "ACC_S")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()
            ' ACC_T is copied under the daily reports status text set above.
            Open_Rec(dbTemp, TDataRc, "Select * From ACC_T")
            Read_To_DataSet("SELECT * FROM [ACC_T]", "ACC_T", DS)
            FrmMain.Bar1.Maximum = DS.Tables("ACC_T").Rows.Count
            For I1 As Integer = 0 To DS.Tables("ACC_T").Rows.Count - 1
                Add_To_Temp(I1, "ACC_T")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()

            If xLang = 0 Then FrmMain.SP7.Text = "جاري نسخ جدول الطاولات" Else FrmMain.SP7.Text = "Copying Tables List ..."
            Open_Rec(dbTemp, TDataRc, "Select * From ACC_X")
            Read_To_DataSet("SELECT * FROM [ACC_X]", "ACC_X", DS)
            FrmMain.Bar1.Maximum = DS.Tables("ACC_X").Rows.Count
            For I1 As Integer = 0 To DS.Tables("ACC_X").Rows.Count - 1
                Add_To_Temp(I1, "ACC_X")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()

            If xLang = 0 Then FrmMain.SP7.Text = "جاري نسخ جدول العملات" Else FrmMain.SP7.Text = "Copying Currencies Table ..."
            Open_Rec(dbTemp, TDataRc, "Select * From ACC_Y")
            Read_To_DataSet("SELECT * FROM [ACC_Y]", "ACC_Y", DS)
            FrmMain.Bar1.Maximum = DS.Tables("ACC_Y").Rows.Count
            For I1 As Integer = 0 To DS.Tables("ACC_Y").Rows.Count - 1
                Add_To_Temp(I1, "ACC_Y")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()

            If xLang = 0 Then FrmMain.SP7.Text = "جاري نسخ جدول الأقسام" Else FrmMain.SP7.Text = "Copying Sections Table ..."
            Open_Rec(dbTemp, TDataRc, "Select * From ACC_Z")
            Read_To_DataSet("SELECT * FROM [ACC_Z]", "ACC_Z", DS)
            FrmMain.Bar1.Maximum = DS.Tables("ACC_Z").Rows.Count
            For I1 As Integer = 0 To DS.Tables("ACC_Z").Rows.Count - 1
                Add_To_Temp(I1, "ACC_Z")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()

            If xLang = 0 Then FrmMain.SP7.Text = "جاري نسخ جدول الموظفين" Else FrmMain.SP7.Text = "Copying Employees Table ..."
            Open_Rec(dbTemp, TDataRc, "Select * From Employee")
            Read_To_DataSet("SELECT * FROM [Employee]", "Employee", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Employee").Rows.Count
            For I1 As Integer = 0 To DS.Tables("Employee").Rows.Count - 1
                Add_To_Temp(I1, "Employee")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()

            If xLang = 0 Then FrmMain.SP7.Text = "جاري نسخ جدول الدوام اليومي" Else FrmMain.SP7.Text = "Copying Daily Working Hours Table ..."
            Open_Rec(dbTemp, TDataRc, "Select * From Emp_A")
            Read_To_DataSet("SELECT * FROM [Emp_A]", "Emp_A", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Emp_A").Rows.Count
            For I1 As Integer = 0 To DS.Tables("Emp_A").Rows.Count - 1
                Add_To_Temp(I1, "Emp_A")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()


            If xLang = 0 Then FrmMain.SP7.Text = "جاري نسخ جداول أجور الموظفين" Else FrmMain.SP7.Text = "Copying Employees Wages Tables ..."
            Open_Rec(dbTemp, TDataRc, "Select * From Emp_B")
            Read_To_DataSet("SELECT * FROM [Emp_B]", "Emp_B", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Emp_B").Rows.Count
            For I1 As Integer = 0 To DS.Tables("Emp_B").Rows.Count - 1
                Add_To_Temp(I1, "Emp_B")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()

            ' Emp_C is copied under the wages status text set above.
            Open_Rec(dbTemp, TDataRc, "Select * From Emp_C")
            Read_To_DataSet("SELECT * FROM [Emp_C]", "Emp_C", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Emp_C").Rows.Count
            For I1 As Integer = 0 To DS.Tables("Emp_C").Rows.Count - 1
                Add_To_Temp(I1, "Emp_C")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()


            If xLang = 0 Then FrmMain.SP7.Text = "جاري نسخ جدول الورديات" Else FrmMain.SP7.Text = "Copying Shifts Table ..."
            Open_Rec(dbTemp, TDataRc, "Select * From Emp_S")
            Read_To_DataSet("SELECT * FROM [Emp_S]", "Emp_S", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Emp_S").Rows.Count
            For I1 As Integer = 0 To DS.Tables("Emp_S").Rows.Count - 1
                Add_To_Temp(I1, "Emp_S")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()

            If xLang = 0 Then FrmMain.SP7.Text = "جاري نسخ جدول دليل الهاتف" Else FrmMain.SP7.Text = "Copying Telephone Book Table ..."
            Open_Rec(dbTemp, TDataRc, "Select * From Phones")
            Read_To_DataSet("SELECT * FROM [Phones]", "Phones", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Phones").Rows.Count
            For I1 As Integer = 0 To DS.Tables("Phones").Rows.Count - 1
                Add_To_Temp(I1, "Phones")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()

            If xLang = 0 Then FrmMain.SP7.Text = "جاري نسخ جداول أذونات المستثمرين" Else FrmMain.SP7.Text = "Copying Private Operations Tables ..."
            Open_Rec(dbTemp, TDataRc, "Select * From Constants")
            Read_To_DataSet("SELECT * FROM [Constants]", "Constants", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Constants").Rows.Count
            For I1 As Integer = 0 To DS.Tables("Constants").Rows.Count - 1
                Add_To_Temp(I1, "Constants")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()
            ' Others, Users, Emp_Users, List and Panel have no status line of their own. They all
            ' show the text set for Constants.
            Open_Rec(dbTemp, TDataRc, "Select * From Others")
            Read_To_DataSet("SELECT * FROM [Others]", "Others", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Others").Rows.Count
            For I1 As Integer = 0 To DS.Tables("Others").Rows.Count - 1
                Add_To_Temp(I1, "Others")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()

            Open_Rec(dbTemp, TDataRc, "Select * From Users")
            Read_To_DataSet("SELECT * FROM [Users]", "Users", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Users").Rows.Count
            For I1 As Integer = 0 To DS.Tables("Users").Rows.Count - 1
                Add_To_Temp(I1, "Users")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()

            Open_Rec(dbTemp, TDataRc, "Select * From Emp_Users")
            Read_To_DataSet("SELECT * FROM [Emp_Users]", "Emp_Users", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Emp_Users").Rows.Count
            For I1 As Integer = 0 To DS.Tables("Emp_Users").Rows.Count - 1
                Add_To_Temp(I1, "Emp_Users")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()


            Open_Rec(dbTemp, TDataRc, "Select * From List")
            Read_To_DataSet("SELECT * FROM [List]", "List", DS)
            FrmMain.Bar1.Maximum = DS.Tables("List").Rows.Count
            For I1 As Integer = 0 To DS.Tables("List").Rows.Count - 1
                Add_To_Temp(I1, "List")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()

            Open_Rec(dbTemp, TDataRc, "Select * From Panel")
            Read_To_DataSet("SELECT * FROM [Panel]", "Panel", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Panel").Rows.Count
            For I1 As Integer = 0 To DS.Tables("Panel").Rows.Count - 1
                Add_To_Temp(I1, "Panel")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()

            If xLang = 0 Then FrmMain.SP7.Text = "جاري نسخ جداول المواد" Else FrmMain.SP7.Text = "Copying Products Tables ..."
            ' Stock_A, Stock_B and Stock_C are copied under one status text.
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_A")
            Read_To_DataSet("SELECT * FROM [Stock_A]", "Stock_A", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Stock_A").Rows.Count
            For I1 As Integer = 0 To DS.Tables("Stock_A").Rows.Count - 1
                Add_To_Temp(I1, "Stock_A")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_B")
            Read_To_DataSet("SELECT * FROM [Stock_B]", "Stock_B", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Stock_B").Rows.Count
            For I1 As Integer = 0 To DS.Tables("Stock_B").Rows.Count - 1
                Add_To_Temp(I1, "Stock_B")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_C")
            Read_To_DataSet("SELECT * FROM [Stock_C]", "Stock_C", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Stock_C").Rows.Count
            For I1 As Integer = 0 To DS.Tables("Stock_C").Rows.Count - 1
                Add_To_Temp(I1, "Stock_C")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()

            If xLang = 0 Then FrmMain.SP7.Text = "جاري نسخ جداول فواتير المواد" Else FrmMain.SP7.Text = "Copying Product Invoices Tables ..."
            ' Stock_D, Stock_F, Stock_G, Stock_I and Stock_J are copied under the product invoices
            ' status text.
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_D")
            Read_To_DataSet("SELECT * FROM [Stock_D]", "Stock_D", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Stock_D").Rows.Count
            For I1 As Integer = 0 To DS.Tables("Stock_D").Rows.Count - 1
                Add_To_Temp(I1, "Stock_D")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_F")
            Read_To_DataSet("SELECT * FROM [Stock_F]", "Stock_F", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Stock_F").Rows.Count
            For I1 As Integer = 0 To DS.Tables("Stock_F").Rows.Count - 1
                Add_To_Temp(I1, "Stock_F")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_G")
            Read_To_DataSet("SELECT * FROM [Stock_G]", "Stock_G", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Stock_G").Rows.Count
            For I1 As Integer = 0 To DS.Tables("Stock_G").Rows.Count - 1
                Add_To_Temp(I1, "Stock_G")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_I")
            Read_To_DataSet("SELECT * FROM [Stock_I]", "Stock_I", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Stock_I").Rows.Count
            For I1 As Integer = 0 To DS.Tables("Stock_I").Rows.Count - 1
                Add_To_Temp(I1, "Stock_I")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_J")
            Read_To_DataSet("SELECT * FROM [Stock_J]", "Stock_J", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Stock_J").Rows.Count
            For I1 As Integer = 0 To DS.Tables("Stock_J").Rows.Count - 1
                Add_To_Temp(I1, "Stock_J")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()

            If xLang = 0 Then FrmMain.SP7.Text = "جاري نسخ جداول الفواتير الموجزة" Else FrmMain.SP7.Text = "Copying Summary Invoices Tables ..."
            ' Stock_L and Stock_M are copied under the summary invoices status text.
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_L")
            Read_To_DataSet("SELECT * FROM [Stock_L]", "Stock_L", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Stock_L").Rows.Count
            For I1 As Integer = 0 To DS.Tables("Stock_L").Rows.Count - 1
                Add_To_Temp(I1, "Stock_L")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_M")
            Read_To_DataSet("SELECT * FROM [Stock_M]", "Stock_M", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Stock_M").Rows.Count
            For I1 As Integer = 0 To DS.Tables("Stock_M").Rows.Count - 1
                Add_To_Temp(I1, "Stock_M")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()

            If xLang = 0 Then FrmMain.SP7.Text = "جاري نسخ جدول المستودعات" Else FrmMain.SP7.Text = "Copying Warehouses Tables ..."
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_V")
            Read_To_DataSet("SELECT * FROM [Stock_V]", "Stock_V", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Stock_V").Rows.Count
            For I1 As Integer = 0 To DS.Tables("Stock_V").Rows.Count - 1
                Add_To_Temp(I1, "Stock_V")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()

            If xLang = 0 Then FrmMain.SP7.Text = "جاري نسخ جدول المجموعات" Else FrmMain.SP7.Text = "Copying Categoris Tables ..."
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_W")
            Read_To_DataSet("SELECT * FROM [Stock_W]", "Stock_W", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Stock_W").Rows.Count
            For I1 As Integer = 0 To DS.Tables("Stock_W").Rows.Count - 1
                Add_To_Temp(I1, "Stock_W")
                FrmMain.Bar1.Value = I1 + 1
                System.Windows.Forms.Application.DoEvents()
            Next I1
            TDataRc.Close()
            DS.Clear()

            ' The connection to the backup file is closed before the user is told the backup is
            ' done. This ends the routine's hold on the file.
            dbTemp.Close()
            FrmMain.Cursor = Cursors.Default
            FrmMain.Bar1.Visible = False
            ' The status text is restored to NameData once the copy status messages are finished.
            FrmMain.SP7.Text = NameData
            ' This confirmation is shown whenever a file name was given. It appears even if some
            ' steps failed and were skipped because of On Error Resume Next.
            MessageBox.Show(LMessage(12), STitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

End Module
