Imports System.Data.SQLite

''' <summary>
''' Files > Copy Database To SQLite File: the sibling of BackUp_Database_Access (Module5.4.vb). The
''' company tables are copied into a new SQLite file that Import (FrmImpA2/FrmImpE2) reads as a
''' "SQLite" source, so the file keeps the table and column names and the shape that import
''' expects: flags are the text 'True'/'False' (it filters with [SP] = 'False') and dates the text
''' yyyy-MM-dd (it reads them with R_Date = "yyyy-MM-dd" and compares them as text).
''' </summary>
Module MdlSQLite

    Public Sub BackUp_Database_SQLite()
        ' As in BackUp_Database_Access, a table that fails to copy is skipped and the rest go on.
        On Error Resume Next
        FrmMain.SaveFileDialog1.Filter = "Database SQLite Files (*.DB) | *.DB"
        FrmMain.SaveFileDialog1.FileName = ""
        FrmMain.SaveFileDialog1.Title = FrmMain.MenuF8.Text
        FrmMain.SaveFileDialog1.InitialDirectory = ""
        FrmMain.SaveFileDialog1.ValidateNames = False
        FrmMain.SaveFileDialog1.ShowDialog()
        If FrmMain.SaveFileDialog1.FileName <> "" Then
            If UCase(Mid(FrmMain.SaveFileDialog1.FileName, Len(FrmMain.SaveFileDialog1.FileName) - 2, 3)) <> ".DB" Then
                FrmMain.SaveFileDialog1.FileName = FrmMain.SaveFileDialog1.FileName & ".DB"
            End If
            ' The copy starts from an empty file.
            If System.IO.File.Exists(FrmMain.SaveFileDialog1.FileName) = True Then
                System.IO.File.Delete(FrmMain.SaveFileDialog1.FileName)
            End If
            FrmMain.Cursor = Cursors.WaitCursor
            FrmMain.Bar1.Visible = True

            Dim SQLiteCon As New SQLiteConnection("Data Source=" & FrmMain.SaveFileDialog1.FileName & ";Version=3;")
            SQLiteCon.Open()

            ' The same tables, in the same order, as the Access copy.
            For Each STable As String In New String() {"ACC_A", "ACC_B", "ACC_D", "ACC_E", "ACC_K", "ACC_S", "ACC_T", _
                    "ACC_X", "ACC_Y", "ACC_Z", "Employee", "Emp_A", "Emp_B", "Emp_C", "Emp_S", "Phones", _
                    "Constants", "Others", "Users", "Emp_Users", "List", "Panel", "Stock_A", "Stock_B", _
                    "Stock_C", "Stock_D", "Stock_F", "Stock_G", "Stock_I", "Stock_J", "Stock_L", "Stock_M", _
                    "Stock_V", "Stock_W"}
                If xLang = 0 Then FrmMain.SP7.Text = "جاري نسخ جدول " & STable Else FrmMain.SP7.Text = "Copying " & STable & " Table ..."
                System.Windows.Forms.Application.DoEvents()
                Copy_To_SQLite(SQLiteCon, STable)
            Next

            SQLiteCon.Close()
            FrmMain.Cursor = Cursors.Default
            FrmMain.Bar1.Visible = False
            FrmMain.SP7.Text = NameData
            MessageBox.Show(LMessage(12), STitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Creates table STable in the SQLite file with the columns the company table returns and
    ''' copies its rows in one transaction, with the values as parameters.
    ''' </summary>
    Private Sub Copy_To_SQLite(ByVal SQLiteCon As SQLiteConnection, ByVal STable As String)
        ' A row that fails is skipped, so the transaction is still committed for the others.
        On Error Resume Next
        Dim DS As New DataSet
        Dim SCols As String = "", SNames As String = "", SPars As String = ""
        Dim SType As String
        Dim SQLiteCmd As SQLiteCommand
        Dim Tr As SQLiteTransaction
        Dim I As Integer, J As Integer

        Read_To_DataSet("SELECT * FROM [" & STable & "]", STable, DS)

        With DS.Tables(STable)
            For I = 0 To .Columns.Count - 1
                Select Case Type.GetTypeCode(.Columns(I).DataType)
                    Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, _
                         TypeCode.UInt16, TypeCode.UInt32, TypeCode.UInt64
                        SType = "INTEGER"
                    Case TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                        SType = "REAL"
                    Case Else
                        ' Text, and the flags and dates, which are written as text below.
                        SType = "TEXT"
                End Select
                If I > 0 Then SCols = SCols & ", " : SNames = SNames & ", " : SPars = SPars & ", "
                SCols = SCols & "[" & .Columns(I).ColumnName & "] " & SType
                SNames = SNames & "[" & .Columns(I).ColumnName & "]"
                SPars = SPars & "@P" & I
            Next

            SQLiteCmd = New SQLiteCommand("CREATE TABLE [" & STable & "] (" & SCols & ")", SQLiteCon)
            SQLiteCmd.ExecuteNonQuery()

            FrmMain.Bar1.Value = 0
            FrmMain.Bar1.Maximum = .Rows.Count
            Tr = SQLiteCon.BeginTransaction
            SQLiteCmd = New SQLiteCommand("INSERT INTO [" & STable & "] (" & SNames & ") VALUES (" & SPars & ")", SQLiteCon, Tr)
            For J = 0 To .Rows.Count - 1
                SQLiteCmd.Parameters.Clear()
                For I = 0 To .Columns.Count - 1
                    If IsDBNull(.Rows(J)(I)) Then
                        SQLiteCmd.Parameters.AddWithValue("@P" & I, DBNull.Value)
                    ElseIf TypeOf .Rows(J)(I) Is Boolean Then
                        SQLiteCmd.Parameters.AddWithValue("@P" & I, IIf(.Rows(J)(I), "True", "False"))
                    ElseIf TypeOf .Rows(J)(I) Is Date Then
                        SQLiteCmd.Parameters.AddWithValue("@P" & I, Format(.Rows(J)(I), "yyyy-MM-dd"))
                    Else
                        SQLiteCmd.Parameters.AddWithValue("@P" & I, .Rows(J)(I))
                    End If
                Next
                SQLiteCmd.ExecuteNonQuery()
                FrmMain.Bar1.Value = J + 1
            Next
            Tr.Commit()
        End With
        DS.Clear()
    End Sub

End Module
