Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form
#Region " Menu Left "
#Region " File "
    '' Compact Databases F4
    Private Sub MenuF4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuF4.Click, AnalogClock1.Click
        Dim xName
        Dim MyResult1 As DialogResult
        With Me

            ' Without an open database there is nothing to compact, so the handler does nothing,
            ' even when started by a click on the clock.
            If DataName = "" Then Exit Sub
            ' Runs before the confirmation, so it happens even if the user then answers No.
            Close_Net()

            MyResult1 = MsgBox(LMessage(2), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle)
            If MyResult1 <> MsgBoxResult.Yes Then Exit Sub


            ' Cursor refers to the form through the With block. It is reset after the Try so it
            ' returns to normal whether the compaction succeeds or fails.
            Cursor = Cursors.WaitCursor
            Try
                ''*********************************** Report ********************************
                If dbTemp.State = 1 Then dbTemp.Close()
                dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & _
                             "\Report\Report.mdb")
                ' All rows of these report tables are deleted before the compaction, so the
                ' compaction also shrinks the file.
                dbTemp.Execute("Delete * From [ACC_A]")
                dbTemp.Execute("Delete * From [ACC_B]")
                dbTemp.Execute("Delete * From [ACC_D]")
                dbTemp.Execute("Delete * From [ACC_E]")
                dbTemp.Execute("Delete * From [ACC_K]")
                dbTemp.Execute("Delete * From [ACC_S]")
                dbTemp.Execute("Delete * From [ACC_T]")
                dbTemp.Execute("Delete * From [CardB1]")
                dbTemp.Execute("Delete * From [CardB2]")
                dbTemp.Execute("Delete * From [Constants]")
                dbTemp.Execute("Delete * From [Emp_A]")
                dbTemp.Execute("Delete * From [Emp_B]")
                dbTemp.Execute("Delete * From [Emp_C]")
                dbTemp.Execute("Delete * From [Employee]")
                dbTemp.Execute("Delete * From [FrmAN2]")
                dbTemp.Execute("Delete * From [FrmIN24]")
                dbTemp.Execute("Delete * From [Phones]")
                dbTemp.Execute("Delete * From [Save]")
                dbTemp.Execute("Delete * From [Stock_A]")
                dbTemp.Execute("Delete * From [Stock_C]")
                dbTemp.Execute("Delete * From [Stock_F]")
                dbTemp.Execute("Delete * From [Stock_G]")
                dbTemp.Execute("Delete * From [Stock_J]")
                dbTemp.Execute("Delete * From [Stock_L]")
                dbTemp.Execute("Delete * From [Stock_M]")
                dbTemp.Execute("Delete * From [Temp]")

                ''*********************************** Temp ********************************
                If dbTemp.State = 1 Then dbTemp.Close()
                dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & _
                             "\Temp\Temp.mdb")
                ' Runs while dbTemp is connected to Temp.mdb, not to Report.mdb.
                Delete_Temp_Tables()

                dbTemp.Execute("Delete * From [Save]")
                dbTemp.Execute("Delete * From [Temp]")
                ' Temp.mdb must be closed here because it is compacted below and an open file
                ' cannot be compacted.
                dbTemp.Close()

                '*********************************** compact  DB ********************************

                xName = CreateObject("JRO.JetEngine")

                If DatabaseType = 1 Then
                    ' The main database must have no open connection while JRO compacts it.
                    AccessConnection.Close()

                    ' JRO cannot compact into an existing file, so a leftover copy from an earlier
                    ' run is removed first.
                    If System.IO.File.Exists(Application.StartupPath & "\Compact_db1.mdb") Then
                        System.IO.File.Delete(Application.StartupPath & "\Compact_db1.mdb")
                    End If

                    ' The compaction goes to a scratch copy and then back to the original name, so
                    ' DataName keeps its path and the rest of the program still finds it.
                    xName.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DataName, _
                                        "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & _
                                         "\Compact_db1.mdb")

                    ' From this delete until the next compaction ends, the data exists only in
                    ' Compact_db1.mdb, so no step may be placed between them.
                    System.IO.File.Delete(DataName)

                    xName.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & _
                                            "\Compact_db1.mdb", "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DataName)


                    ' The scratch copy is removed only after the database has been rebuilt at
                    ' DataName.
                    System.IO.File.Delete(Application.StartupPath & "\Compact_db1.mdb")

                    ' Reopens the main connection that was closed for the compaction.
                    GeneralConnection(DataName, False)
                End If

                ' Report.mdb and Temp.mdb are compacted for every DatabaseType, not only for
                ' Access.
                If System.IO.File.Exists(Application.StartupPath & "\Report\Compact_db1.mdb") Then
                    System.IO.File.Delete(Application.StartupPath & "\Report\Compact_db1.mdb")
                End If

                xName.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & _
                                        "\Report\Report.mdb", "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
                                         Application.StartupPath & "\Report\Compact_db1.mdb")

                System.IO.File.Delete(Application.StartupPath & "\Report\Report.mdb")
                ' RenameFile takes a bare file name, so the compacted copy stays in the Report
                ' folder under the old name.
                My.Computer.FileSystem.RenameFile(Application.StartupPath & "\Report\Compact_db1.mdb", "Report.mdb")

                If System.IO.File.Exists(Application.StartupPath & "\Temp\Compact_db1.mdb") Then
                    System.IO.File.Delete(Application.StartupPath & "\Temp\Compact_db1.mdb")
                End If

                xName.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & _
                                        "\Temp\Temp.mdb", "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
                                         Application.StartupPath & "\Temp\Compact_db1.mdb")

                System.IO.File.Delete(Application.StartupPath & "\Temp\Temp.mdb")
                ' Same replace-and-rename sequence as for Report.mdb, in the Temp folder.
                My.Computer.FileSystem.RenameFile(Application.StartupPath & "\Temp\Compact_db1.mdb", "Temp.mdb")

            Catch Ex As Exception
                ' Any failure stops the remaining steps, and the error is only shown to the user.
                MessageBox.Show(Ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Cursor = Cursors.Default
        End With
    End Sub
    '' Import F5
    Private Sub MenuF5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuF5.Click
        FrmImp1.ShowDialog(Me)
    End Sub
    '' BackUp Access F6
    Private Sub MenuF6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuF6.Click
        BackUp_Database_Access()
    End Sub
    ''  Import Excel Accounts F7
    Private Sub MenuF7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuF7.Click
        If xLang = 0 Then
            FrmImpA2.ShowDialog(Me)
        Else
            FrmImpE2.ShowDialog(Me)
        End If
    End Sub
    '' Backup DataBase SQLite F8
    Private Sub MenuF8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuF8.Click
        BackUp_Database_SQLite()
    End Sub
    '' Export Excel Accounts F9
    Private Sub MenuF9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuF9.Click
        If xLang = 0 Then
            FrmExpA1.ShowDialog(Me)
        Else
            FrmExpE1.ShowDialog(Me)
        End If
    End Sub
    '' Exit
    Private Sub MenuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuExit.Click, ToolExit.Click
        ' The delayed backup runs only when the user confirms and a database is open. The form
        ' closes after it.
        If MsgBox(LMessage(3), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = MsgBoxResult.Yes Then
            If DataName <> "" Then
                Backup_Dealy()
            End If
            Close()
        End If
    End Sub
#End Region
#Region " Data " '*** A ***
    '' Accounts
    Private Sub MenuA1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuA1.Click
        ' xLang 0 opens the Arabic forms and any other value opens the English ones.
        ' Users_CheckL(8) chooses between the FrmAA and FrmAN screens, and Users_Check(10) chooses
        ' a modeless window over a modal dialog.
        If xLang = 0 Then
            If Users_CheckL(8) Then
                Dim FrmX As New FrmAAA1
                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            Else
                Dim FrmX As New FrmANA1
                ' These shared values are set after the form object is created but before it is
                ' shown, so the form reads them when it loads.
                T_NumRec = 0

                tCodeR = ""
                ' New_Edit slot 0 belongs to accounts. The employee, stock and quick-sale menus
                ' use slots 1, 3 and 18.
                New_Edit(0) = Users_CheckL(2)
                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            End If
        Else
            If Users_CheckL(8) Then
                Dim FrmX As New FrmAAE1
                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            Else
                Dim FrmX As New FrmANE1
                T_NumRec = 0

                tCodeR = ""
                New_Edit(0) = Users_CheckL(2)
                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            End If
        End If
    End Sub
    '' Employees
    Private Sub MenuA5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuA5.Click
        If xLang = 0 Then
            If Users_CheckL(8) Then
                Dim FrmX As New FrmAAA5
                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            Else
                Dim FrmX As New FrmANA5
                T_NumRec = 0

                tCodeR = ""
                New_Edit(1) = Users_CheckL(2)
                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            End If
        Else
            If Users_CheckL(8) Then
                Dim FrmX As New FrmAAE5
                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            Else
                Dim FrmX As New FrmANE5
                T_NumRec = 0

                tCodeR = ""
                New_Edit(1) = Users_CheckL(2)
                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            End If
        End If
    End Sub
#End Region
#Region " Data " '*** B ***
    '' Stocks
    Private Sub MenuB1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuB1.Click
        If xLang = 0 Then
            ' Stocks use rights 20 and 12, where accounts and employees use 8 and 2.
            If Users_CheckL(20) Then
                Dim FrmX As New FrmBAA1
                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            Else
                Dim FrmX As New FrmBNA1
                T_NumRec = 0

                tGroup = ""
                New_Edit(3) = Users_CheckL(12)
                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            End If
        Else
            If Users_CheckL(20) Then
                Dim FrmX As New FrmBAE1
                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            Else
                Dim FrmX As New FrmBNE1
                T_NumRec = 0

                tGroup = ""
                New_Edit(3) = Users_CheckL(12)
                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            End If
        End If
    End Sub
#End Region
#Region " Data " '*** C *** Sales
    ''Categorize
    Private Sub MenuC1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuC1.Click
        If xLang = 0 Then
            FrmDORLEZO1.ShowDialog(Me)
        Else
            FrmCNE1.ShowDialog(Me)
        End If
    End Sub
    ''Reason Item
    Private Sub MenuC2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuC2.Click
        If xLang = 0 Then
            FrmDORLEZO2.ShowDialog(Me)
        Else
            FrmCNE2.ShowDialog(Me)
        End If
        ' These run only after the modal dialog has been closed.
        Call Majeda()
        Call UnMajeda()
    End Sub
    ''Reason Sanf
    Private Sub MenuC3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuC3.Click
        If xLang = 0 Then
            FrmCAA3.ShowDialog(Me)
        Else
            FrmCAE3.ShowDialog(Me)
        End If
    End Sub
    ''Reason Slaq
    Private Sub MenuC4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuC4.Click
        If xLang = 0 Then
            FrmCAA4.ShowDialog(Me)
        Else
            FrmCAE4.ShowDialog(Me)
        End If
    End Sub
    ''Accounts T
    Private Sub MenuC5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuC5.Click
        If xLang = 0 Then
            FrmCAA5.ShowDialog(Me)
        Else
            FrmCAE5.ShowDialog(Me)
        End If
    End Sub
    ''Converted Add
    Private Sub MenuC7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuC7.Click
        If xLang = 0 Then
            FrmCAA7.ShowDialog(Me)
        Else
            FrmCAE7.ShowDialog(Me)
        End If
    End Sub
#End Region
#Region " Data " '*** I ***
    ''  Quick Sales
    Private Sub MenuI1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolI1.Click, MenuI1.Click
        If xLang = 0 Then
            Dim FrmX As New FrmQUABELIX1

            T_NumRec = 0
            ' The Arabic screen gets an Arabic invoice label and the user kind as it is. The
            ' English screen gets "POS Cash" and the user kind passed through To_English.
            tNoInv = "نقاط البيع"
            tTPay = Users_Kind
            New_Edit(18) = True

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        Else
            Dim FrmX As New FrmSNE1
            New_Edit(18) = True
            tTPay = To_English(Users_Kind)
            T_NumRec = 0
            tNoInv = "POS Cash"

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        End If
    End Sub
    ''  Quick sales Dashones
    Private Sub MenuI2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuI2.Click, ToolI2.Click

        If xLang = 0 Then
            Dim FrmX As New FrmQUABELIX2

            T_NumRec = 0
            tNoInv = "نقاط البيع"
            tTPay = Users_Kind
            New_Edit(18) = True

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        Else
            Dim FrmX As New FrmSNE2
            New_Edit(18) = True
            tTPay = To_English(Users_Kind)
            T_NumRec = 0
            tNoInv = "POS Cash"

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        End If
    End Sub
    ''  Quick sales Election
    Private Sub MenuI3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuI3.Click, ToolI3.Click
        If xLang = 0 Then
            Dim FrmX As New FrmQUABELIX3

            T_NumRec = 0
            tNoInv = "نقاط البيع"
            tTPay = Users_Kind
            New_Edit(18) = True

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        Else
            Dim FrmX As New FrmSNE3
            New_Edit(18) = True
            tTPay = To_English(Users_Kind)
            T_NumRec = 0
            tNoInv = "POS Cash"

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        End If
    End Sub
#End Region
#Region " Data " '*** S ***
    ''  Buy
    Private Sub MenuS11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuS11.Click
        ' FoFo tells the shared FrmIAA1/FrmIAE1 screen which mode to open in: 1 Buy, 2 Sold, 3
        ' Enter Repers, 0 Work Permit. It is set before the form is created.
        FoFo = 1
        If xLang = 0 Then
            Dim FrmX As New FrmIAA1

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        Else
            Dim FrmX As New FrmIAE1

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        End If
    End Sub
    ''  Sold
    Private Sub MenuS12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuS12.Click
        FoFo = 2
        If xLang = 0 Then
            Dim FrmX As New FrmIAA1

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        Else
            Dim FrmX As New FrmIAE1

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        End If
    End Sub
    ''  Enter Repers
    Private Sub MenuS13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuS13.Click
        FoFo = 3
        If xLang = 0 Then
            Dim FrmX As New FrmIAA1

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        Else
            Dim FrmX As New FrmIAE1

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        End If
    End Sub
    ''  Work Permit
    Private Sub MenuS14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuS14.Click, ToolS1.Click
        ' Only users who pass check 15 get FrmIAA1 in mode 0. All others get FrmIAA23 or FrmIAE23,
        ' and FoFo is left unchanged.
        If Users_Check(15) = True Then
            FoFo = 0
            If xLang = 0 Then
                Dim FrmX As New FrmIAA1

                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            Else
                Dim FrmX As New FrmIAE1

                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            End If
        Else
            If xLang = 0 Then
                Dim FrmX As New FrmIAA23

                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            Else
                Dim FrmX As New FrmIAE23

                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            End If
        End If
    End Sub
    ''  Declaredds Sales
    Private Sub MenuS21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuS21.Click
        If xLang = 0 Then
            Dim FrmX As New FrmIAA21

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        Else
            Dim FrmX As New FrmIAE21

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        End If
    End Sub
    ''  Declaredds Pay
    Private Sub MenuS22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuS22.Click
        If xLang = 0 Then
            Dim FrmX As New FrmIAA22

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        Else
            Dim FrmX As New FrmIAE22

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        End If
    End Sub
#End Region
#End Region
End Class
