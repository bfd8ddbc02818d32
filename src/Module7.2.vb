Partial Module Module7
    ''' <summary>
    ''' Prints each queued Temp entry, marks it Printed and then deletes the printed entries. Row
    ''' data is handed on through module-level variables and DS tables.
    ''' </summary>
    Public Sub Check_Temp_For_Printing()
        ' Any failing statement is skipped and execution goes on with the next one. A Fill that
        ' fails leaves its table empty or holding older rows, and a failed CDate leaves the target
        ' variable at its previous value.
        On Error Resume Next
        If DatabaseType = DatabaseName.SQL Then
            ' Only entries not yet Printed are loaded, in Number order, so jobs print in queue
            ' order. A NULL Text10 makes the comparison unknown, so such rows are never loaded.
            Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Temp] Where [Text10] <> 'Printed' Order By [Number]", GSQLConnection)
            Adapt.Fill(DS, "Temp")
            Adapt.Dispose()
        ElseIf DatabaseType = DatabaseName.Access Then
            AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Temp] Where [Text10] <> 'Printed' Order By [Number]", AccessConnection)
            AAdapt.Fill(DS, "Temp")
            AAdapt.Dispose()
        ElseIf DatabaseType = DatabaseName.MySql Then
            MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Temp Where Text10 <> 'Printed' Order By Number", MySQLConnection)
            MAdapt.Fill(DS, "Temp")
            MAdapt.Dispose()
        End If
        Dim J As Integer
        For J = 0 To DS.Tables("Temp").Rows.Count - 1
            ' NumRec is the key used for every Stock table lookup, every delete and the Printed
            ' update for this entry.
            NumRec = DS.Tables("Temp").Rows(J).Item("Number").ToString
            ' Text06 or Text07 marks a stock document read from Stock_L and Stock_M. Any other
            ' entry is an invoice read from Stock_F and Stock_G.
            If DS.Tables("Temp").Rows(J).Item("Text06").ToString = "X" Or DS.Tables("Temp").Rows(J).Item("Text07").ToString = "X" Then
                ' These fields are copied as raw strings here. The invoice branch below passes
                ' them through Val, which yields 0 for non-numeric text.
                t_Color = DS.Tables("Temp").Rows(J).Item("Money2").ToString
                t_Mensure = DS.Tables("Temp").Rows(J).Item("Money1").ToString
                tCodeR = DS.Tables("Temp").Rows(J).Item("Total1").ToString
                tMoney = DS.Tables("Temp").Rows(J).Item("Total2").ToString
                If DatabaseType = DatabaseName.SQL Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_L] Where [Number] = " & NumRec, GSQLConnection)
                    Adapt.Fill(DS, "Stock_L")
                    Adapt.Dispose()
                ElseIf DatabaseType = DatabaseName.Access Then
                    AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_L] Where [Number] = " & NumRec, AccessConnection)
                    AAdapt.Fill(DS, "Stock_L")
                    AAdapt.Dispose()
                ElseIf DatabaseType = DatabaseName.MySql Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Stock_L Where Number = " & NumRec, MySQLConnection)
                    MAdapt.Fill(DS, "Stock_L")
                    MAdapt.Dispose()
                End If
                If DS.Tables("Stock_L").Rows.Count > 0 Then
                    CCode = DS.Tables("Stock_L").Rows(0).Item("CCode").ToString
                    Customer = DS.Tables("Stock_L").Rows(0).Item("Customer").ToString
                    SolH = DS.Tables("Stock_L").Rows(0).Item("SolH").ToString
                    Total = DS.Tables("Stock_L").Rows(0).Item("Total").ToString
                    SolNet = DS.Tables("Stock_L").Rows(0).Item("SolNet").ToString
                    SolOther = DS.Tables("Stock_L").Rows(0).Item("SolD").ToString
                    ' For example, SolNet 115.456 and SolD 15 with Users_Digits 2 give MVAT
                    ' 100.46.
                    MVAT = Math.Round(Val(DS.Tables("Stock_L").Rows(0).Item("SolNet").ToString) - SolOther, Users_Digits)
                    SalesMan = DS.Tables("Stock_L").Rows(0).Item("SalesMan").ToString
                    PayTime = DS.Tables("Stock_L").Rows(0).Item("NumInv").ToString
                    Note = DS.Tables("Stock_L").Rows(0).Item("Note").ToString
                    ' In this branch SCode and SName hold the Date and LastDate values, not a code
                    ' and a name. CDate raises on an empty or unparseable value.
                    SCode = CDate(DS.Tables("Stock_L").Rows(0).Item("Date").ToString)
                    SName = CDate(DS.Tables("Stock_L").Rows(0).Item("LastDate").ToString)
                    PayE = DS.Tables("Stock_L").Rows(0).Item("UserName").ToString
                    If DatabaseType = DatabaseName.SQL Then
                        Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_M] Where [Number] = " & NumRec & " Order By [Num]", GSQLConnection)
                        Adapt.Fill(DS, "Stock_M")
                    ElseIf DatabaseType = DatabaseName.Access Then
                        AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_M] Where [Number] = " & NumRec & " Order By [Num]", AccessConnection)
                        AAdapt.Fill(DS, "Stock_M")
                    ElseIf DatabaseType = DatabaseName.MySql Then
                        MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Stock_M Where Number = " & NumRec & " Order By Num", MySQLConnection)
                        MAdapt.Fill(DS, "Stock_M")
                    End If
                    Dim x As New System.Drawing.Printing.PrintDocument
                    x.PrinterSettings.PrinterName = Users_Text01
                    ' When both flags are X, Text06 wins and only the A4/E4 layout prints.
                    If DS.Tables("Temp").Rows(J).Item("Text06").ToString = "X" Then
                        ' xLang 0 selects the A handlers; any other value selects the E handlers.
                        If xLang = 0 Then
                            AddHandler x.PrintPage, AddressOf PrintPageHandler_A4
                            x.Print()
                            ' The handler is removed right after Print because the same
                            ' PrintDocument is reused in the section and source loops. A handler
                            ' left attached would fire again on the next Print and add its pages
                            ' to the next job.
                            RemoveHandler x.PrintPage, AddressOf PrintPageHandler_A4
                        Else
                            AddHandler x.PrintPage, AddressOf PrintPageHandler_E4
                            x.Print()
                            RemoveHandler x.PrintPage, AddressOf PrintPageHandler_E4
                        End If
                    ElseIf DS.Tables("Temp").Rows(J).Item("Text07").ToString = "X" Then
                        If xLang = 0 Then
                            AddHandler x.PrintPage, AddressOf PrintPageHandler_A5
                            x.Print()
                            RemoveHandler x.PrintPage, AddressOf PrintPageHandler_A5
                        Else
                            AddHandler x.PrintPage, AddressOf PrintPageHandler_E5
                            x.Print()
                            RemoveHandler x.PrintPage, AddressOf PrintPageHandler_E5
                        End If
                    End If
                    ' Stock_M is cleared for the same append reason, so the next entry's lines
                    ' don't pile onto these.
                    DS.Tables("Stock_M").Clear()
                End If
                ' The Stock_L and Stock_M rows for this number are deleted after printing, even
                ' when no Stock_L row was found. A stock document can therefore print from this
                ' queue only once.
                DS.Tables("Stock_L").Clear()
                Data_Delete("Stock_L", " Where [Number] = " & NumRec)
                Data_Delete("Stock_M", " Where [Number] = " & NumRec)
            Else
                t_Color = Val(DS.Tables("Temp").Rows(J).Item("Money2").ToString)
                t_Mensure = Val(DS.Tables("Temp").Rows(J).Item("Money1").ToString)
                If DatabaseType = DatabaseName.SQL Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, GSQLConnection)
                    Adapt.Fill(DS, "Stock_F")
                    Adapt.Dispose()
                ElseIf DatabaseType = DatabaseName.Access Then
                    AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, AccessConnection)
                    AAdapt.Fill(DS, "Stock_F")
                    AAdapt.Dispose()
                ElseIf DatabaseType = DatabaseName.MySql Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Stock_F Where Number = " & NumRec, MySQLConnection)
                    MAdapt.Fill(DS, "Stock_F")
                    MAdapt.Dispose()
                End If
                If DS.Tables("Stock_F").Rows.Count > 0 Then
                    Pay = Val(DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                    CPay = DS.Tables("Stock_F").Rows(0).Item("CPay").ToString
                    PayE = DS.Tables("Stock_F").Rows(0).Item("PayE").ToString
                    SolH = DS.Tables("Stock_F").Rows(0).Item("SolH").ToString
                    MVAT = DS.Tables("Stock_F").Rows(0).Item("MVAT").ToString
                    Note = DS.Tables("Stock_F").Rows(0).Item("Note").ToString
                    SolM = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString
                    SCode = DS.Tables("Stock_F").Rows(0).Item("Code").ToString
                    SName = DS.Tables("Stock_F").Rows(0).Item("Name").ToString
                    CCode = DS.Tables("Stock_F").Rows(0).Item("CCode").ToString
                    Total = DS.Tables("Stock_F").Rows(0).Item("Total").ToString
                    SMoney = DS.Tables("Stock_F").Rows(0).Item("Money").ToString
                    SolNet = DS.Tables("Stock_F").Rows(0).Item("SolNet").ToString
                    NumInv = DS.Tables("Stock_F").Rows(0).Item("NumInv").ToString
                    Payment = DS.Tables("Stock_F").Rows(0).Item("Payment").ToString
                    CodeInv = DS.Tables("Stock_F").Rows(0).Item("CodeInv").ToString
                    PayTime = DS.Tables("Stock_F").Rows(0).Item("PayTime").ToString
                    Send = DS.Tables("Stock_F").Rows(0).Item("Send").ToString
                    Customer = DS.Tables("Stock_F").Rows(0).Item("Customer").ToString
                    SalesMan = DS.Tables("Stock_F").Rows(0).Item("SalesMan").ToString
                    UserName = DS.Tables("Stock_F").Rows(0).Item("UserName").ToString
                    SolOther = DS.Tables("Stock_F").Rows(0).Item("SolOther").ToString
                    SDate = CDate(DS.Tables("Stock_F").Rows(0).Item("Date").ToString)
                    Audit = DS.Tables("Stock_F").Rows(0).Item("Audit").ToString
                    NCustomer = DS.Tables("Stock_F").Rows(0).Item("NCustomer").ToString
                    If DatabaseType = DatabaseName.SQL Then
                        ' Only lines with an empty TypeE are loaded. A NULL TypeE fails the = ''
                        ' test and is left out.
                        Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [Num]", GSQLConnection)
                        Adapt.Fill(DS, "Stock_G")
                    ElseIf DatabaseType = DatabaseName.Access Then
                        AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [Num]", AccessConnection)
                        AAdapt.Fill(DS, "Stock_G")
                    ElseIf DatabaseType = DatabaseName.MySql Then
                        MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Stock_G Where Number = " & NumRec & " And TypeE = '' Order By Num", MySQLConnection)
                        MAdapt.Fill(DS, "Stock_G")
                    End If
                    ' Text01 to Text05 and Text08 are checked in that order, and only the first
                    ' flag that is X is printed.
                    If DS.Tables("Temp").Rows(J).Item("Text01").ToString = "X" Then
                        Dim x As New System.Drawing.Printing.PrintDocument
                        x.PrinterSettings.PrinterName = Users_Text01
                        If xLang = 0 Then
                            AddHandler x.PrintPage, AddressOf PrintPageHandler_A2
                            x.Print()
                            RemoveHandler x.PrintPage, AddressOf PrintPageHandler_A2
                        Else
                            AddHandler x.PrintPage, AddressOf PrintPageHandler_E2
                            x.Print()
                            RemoveHandler x.PrintPage, AddressOf PrintPageHandler_E2
                        End If
                    ElseIf DS.Tables("Temp").Rows(J).Item("Text02").ToString = "X" Then
                        Dim x As New System.Drawing.Printing.PrintDocument
                        Dim i As Integer
                        ' One section ticket is sent per entry in Sections, all to the
                        ' Users_Text02 printer. An empty list prints nothing.
                        Fill_Sections(Users_Text02)
                        For i = 0 To Sections.Items.Count - 1
                            Section = Sections.Items(i)
                            x.PrinterSettings.PrinterName = Users_Text02
                            If xLang = 0 Then
                                AddHandler x.PrintPage, AddressOf PrintPageHandler_A3
                                x.Print()
                                RemoveHandler x.PrintPage, AddressOf PrintPageHandler_A3
                            Else
                                AddHandler x.PrintPage, AddressOf PrintPageHandler_E3
                                x.Print()
                                RemoveHandler x.PrintPage, AddressOf PrintPageHandler_E3
                            End If
                        Next
                        ' The same PrintDocument then prints one source ticket per entry in
                        ' Sources, to the same printer.
                        Fill_Sources(Users_Text02)
                        For i = 0 To Sources.Items.Count - 1
                            Source = Sources.Items(i)
                            x.PrinterSettings.PrinterName = Users_Text02
                            If xLang = 0 Then
                                AddHandler x.PrintPage, AddressOf PrintPageHandler_A7
                                x.Print()
                                RemoveHandler x.PrintPage, AddressOf PrintPageHandler_A7
                            Else
                                AddHandler x.PrintPage, AddressOf PrintPageHandler_E7
                                x.Print()
                                RemoveHandler x.PrintPage, AddressOf PrintPageHandler_E7
                            End If
                        Next
                    ElseIf DS.Tables("Temp").Rows(J).Item("Text03").ToString = "X" Then
                        Dim x As New System.Drawing.Printing.PrintDocument
                        Dim i As Integer
                        Fill_Sections(Users_Text03)
                        For i = 0 To Sections.Items.Count - 1
                            Section = Sections.Items(i)
                            x.PrinterSettings.PrinterName = Users_Text03
                            If xLang = 0 Then
                                AddHandler x.PrintPage, AddressOf PrintPageHandler_A3
                                x.Print()
                                RemoveHandler x.PrintPage, AddressOf PrintPageHandler_A3
                            Else
                                AddHandler x.PrintPage, AddressOf PrintPageHandler_E3
                                x.Print()
                                RemoveHandler x.PrintPage, AddressOf PrintPageHandler_E3
                            End If
                        Next
                        Fill_Sources(Users_Text03)
                        For i = 0 To Sources.Items.Count - 1
                            Source = Sources.Items(i)
                            x.PrinterSettings.PrinterName = Users_Text03
                            If xLang = 0 Then
                                AddHandler x.PrintPage, AddressOf PrintPageHandler_A7
                                x.Print()
                                RemoveHandler x.PrintPage, AddressOf PrintPageHandler_A7
                            Else
                                AddHandler x.PrintPage, AddressOf PrintPageHandler_E7
                                x.Print()
                                RemoveHandler x.PrintPage, AddressOf PrintPageHandler_E7
                            End If
                        Next
                    ElseIf DS.Tables("Temp").Rows(J).Item("Text04").ToString = "X" Then
                        ' With no printer installed, nothing prints for this entry, yet it is
                        ' still marked Printed below.
                        If Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
                            Dim x As New System.Drawing.Printing.PrintDocument
                            ' Users_Check(35) adds an A1/E1 print ahead of the A2/E2 print. Both
                            ' go to Users_Text01.
                            If Users_Check(35) Then
                                x.PrinterSettings.PrinterName = Users_Text01
                                If xLang = 0 Then
                                    AddHandler x.PrintPage, AddressOf PrintPageHandler_A1
                                    x.Print()
                                    RemoveHandler x.PrintPage, AddressOf PrintPageHandler_A1
                                Else
                                    AddHandler x.PrintPage, AddressOf PrintPageHandler_E1
                                    x.Print()
                                    RemoveHandler x.PrintPage, AddressOf PrintPageHandler_E1
                                End If
                            End If
                            x.PrinterSettings.PrinterName = Users_Text01
                            If xLang = 0 Then
                                AddHandler x.PrintPage, AddressOf PrintPageHandler_A2
                                x.Print()
                                RemoveHandler x.PrintPage, AddressOf PrintPageHandler_A2
                            Else
                                AddHandler x.PrintPage, AddressOf PrintPageHandler_E2
                                x.Print()
                                RemoveHandler x.PrintPage, AddressOf PrintPageHandler_E2
                            End If
                            ' Users_Check(25) sends one ticket per section to the printer named in
                            ' ACC_Z.UserName for that Ras. Sections with no ACC_Z row are skipped.
                            If Users_Check(25) Then
                                Fill_Sections("")
                                Dim i As Integer
                                For i = 0 To Sections.Items.Count - 1
                                    If DatabaseType = DatabaseName.SQL Then
                                        Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [ACC_Z] Where [Ras] = @Ras", GSQLConnection)
                                        ' OleDb binds parameters by position to the ? marker, so
                                        ' the name passed on the Access branch has no effect.
                                        Adapt.SelectCommand.Parameters.AddWithValue("@Ras", Sections.Items(i).ToString)
                                        Adapt.Fill(DS, "ACC_Z")
                                    ElseIf DatabaseType = DatabaseName.Access Then
                                        AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [ACC_Z] Where [Ras] = ?", AccessConnection)
                                        AAdapt.SelectCommand.Parameters.AddWithValue("@Ras", Sections.Items(i).ToString)
                                        AAdapt.Fill(DS, "ACC_Z")
                                    ElseIf DatabaseType = DatabaseName.MySql Then
                                        MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM ACC_Z Where Ras = @Ras", MySQLConnection)
                                        MAdapt.SelectCommand.Parameters.AddWithValue("@Ras", Sections.Items(i).ToString)
                                        MAdapt.Fill(DS, "ACC_Z")
                                    End If
                                    If DS.Tables("ACC_Z").Rows.Count > 0 Then
                                        Section = Sections.Items(i)
                                        x.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                                        If xLang = 0 Then
                                            AddHandler x.PrintPage, AddressOf PrintPageHandler_A3
                                            x.Print()
                                            RemoveHandler x.PrintPage, AddressOf PrintPageHandler_A3
                                        Else
                                            AddHandler x.PrintPage, AddressOf PrintPageHandler_E3
                                            x.Print()
                                            RemoveHandler x.PrintPage, AddressOf PrintPageHandler_E3
                                        End If
                                    End If
                                    ' Fill appends, so ACC_Z must be emptied after each section.
                                    ' Otherwise Rows(0) would keep the first matched section's
                                    ' printer for every later section.
                                    DS.Tables("ACC_Z").Clear()
                                Next
                                Fill_Sources("")
                                For i = 0 To Sources.Items.Count - 1
                                    If DatabaseType = DatabaseName.SQL Then
                                        Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [ACC_Z] Where [Ras] = @Ras", GSQLConnection)
                                        Adapt.SelectCommand.Parameters.AddWithValue("@Ras", Sources.Items(i).ToString)
                                        Adapt.Fill(DS, "ACC_Z")
                                    ElseIf DatabaseType = DatabaseName.Access Then
                                        AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [ACC_Z] Where [Ras] = ?", AccessConnection)
                                        AAdapt.SelectCommand.Parameters.AddWithValue("@Ras", Sources.Items(i).ToString)
                                        AAdapt.Fill(DS, "ACC_Z")
                                    ElseIf DatabaseType = DatabaseName.MySql Then
                                        MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM ACC_Z Where Ras = @Ras", MySQLConnection)
                                        MAdapt.SelectCommand.Parameters.AddWithValue("@Ras", Sources.Items(i).ToString)
                                        MAdapt.Fill(DS, "ACC_Z")
                                    End If
                                    If DS.Tables("ACC_Z").Rows.Count > 0 Then
                                        Source = Sources.Items(i)
                                        x.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                                        If xLang = 0 Then
                                            AddHandler x.PrintPage, AddressOf PrintPageHandler_A7
                                            x.Print()
                                            RemoveHandler x.PrintPage, AddressOf PrintPageHandler_A7
                                        Else
                                            AddHandler x.PrintPage, AddressOf PrintPageHandler_E7
                                            x.Print()
                                            RemoveHandler x.PrintPage, AddressOf PrintPageHandler_E7
                                        End If
                                    End If
                                    DS.Tables("ACC_Z").Clear()
                                Next
                            End If
                        End If
                    ElseIf DS.Tables("Temp").Rows(J).Item("Text05").ToString = "X" Then
                        ' This is the same per-section and per-source routing as the
                        ' Users_Check(25) path, without the A2/E2 print and without the
                        ' installed-printer check.
                        Dim x As New System.Drawing.Printing.PrintDocument
                        Fill_Sections("")
                        Dim i As Integer
                        For i = 0 To Sections.Items.Count - 1
                            If DatabaseType = DatabaseName.SQL Then
                                Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [ACC_Z] Where [Ras] = @Ras", GSQLConnection)
                                Adapt.SelectCommand.Parameters.AddWithValue("@Ras", Sections.Items(i).ToString)
                                Adapt.Fill(DS, "ACC_Z")
                            ElseIf DatabaseType = DatabaseName.Access Then
                                AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [ACC_Z] Where [Ras] = ?", AccessConnection)
                                AAdapt.SelectCommand.Parameters.AddWithValue("@Ras", Sections.Items(i).ToString)
                                AAdapt.Fill(DS, "ACC_Z")
                            ElseIf DatabaseType = DatabaseName.MySql Then
                                MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM ACC_Z Where Ras = @Ras", MySQLConnection)
                                MAdapt.SelectCommand.Parameters.AddWithValue("@Ras", Sections.Items(i).ToString)
                                MAdapt.Fill(DS, "ACC_Z")
                            End If
                            If DS.Tables("ACC_Z").Rows.Count > 0 Then
                                Section = Sections.Items(i)
                                x.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                                If xLang = 0 Then
                                    AddHandler x.PrintPage, AddressOf PrintPageHandler_A3
                                    x.Print()
                                    RemoveHandler x.PrintPage, AddressOf PrintPageHandler_A3
                                Else
                                    AddHandler x.PrintPage, AddressOf PrintPageHandler_E3
                                    x.Print()
                                    RemoveHandler x.PrintPage, AddressOf PrintPageHandler_E3
                                End If
                            End If
                            DS.Tables("ACC_Z").Clear()
                        Next
                        Fill_Sources("")
                        For i = 0 To Sources.Items.Count - 1
                            If DatabaseType = DatabaseName.SQL Then
                                Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [ACC_Z] Where [Ras] = @Ras", GSQLConnection)
                                Adapt.SelectCommand.Parameters.AddWithValue("@Ras", Sources.Items(i).ToString)
                                Adapt.Fill(DS, "ACC_Z")
                            ElseIf DatabaseType = DatabaseName.Access Then
                                AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [ACC_Z] Where [Ras] = ?", AccessConnection)
                                AAdapt.SelectCommand.Parameters.AddWithValue("@Ras", Sources.Items(i).ToString)
                                AAdapt.Fill(DS, "ACC_Z")
                            ElseIf DatabaseType = DatabaseName.MySql Then
                                MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM ACC_Z Where Ras = @Ras", MySQLConnection)
                                MAdapt.SelectCommand.Parameters.AddWithValue("@Ras", Sources.Items(i).ToString)
                                MAdapt.Fill(DS, "ACC_Z")
                            End If
                            If DS.Tables("ACC_Z").Rows.Count > 0 Then
                                Source = Sources.Items(i)
                                x.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                                If xLang = 0 Then
                                    AddHandler x.PrintPage, AddressOf PrintPageHandler_A7
                                    x.Print()
                                    RemoveHandler x.PrintPage, AddressOf PrintPageHandler_A7
                                Else
                                    AddHandler x.PrintPage, AddressOf PrintPageHandler_E7
                                    x.Print()
                                    RemoveHandler x.PrintPage, AddressOf PrintPageHandler_E7
                                End If
                            End If
                            DS.Tables("ACC_Z").Clear()
                        Next
                    ElseIf DS.Tables("Temp").Rows(J).Item("Text08").ToString = "X" Then
                        Dim x As New System.Drawing.Printing.PrintDocument
                        ' Sections is rebuilt here from the ACC_Z printer rows instead of
                        ' Fill_Sections. Only sections with at least one matching line on this
                        ' invoice are kept.
                        Sections.Items.Clear()
                        If DatabaseType = DatabaseName.SQL Then
                            Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [ACC_Z] Where [UserName] <> ''", GSQLConnection)
                            Adapt.Fill(DS, "ACC_Z")
                        ElseIf DatabaseType = DatabaseName.Access Then
                            AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [ACC_Z] Where [UserName] <> ''", AccessConnection)
                            AAdapt.Fill(DS, "ACC_Z")
                        ElseIf DatabaseType = DatabaseName.MySql Then
                            MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM ACC_Z Where UserName <> ''", MySQLConnection)
                            MAdapt.Fill(DS, "ACC_Z")
                        End If
                        Dim j2, j3 As Integer
                        ' Each ACC_Z row with a printer name is tested against this invoice's
                        ' lines. If two rows share a Ras, that section is added and printed twice.
                        For j2 = 0 To DS.Tables("ACC_Z").Rows.Count - 1
                            Section = DS.Tables("ACC_Z").Rows(j2).Item("Ras").ToString
                            For j3 = 0 To DS.Tables("Stock_G").Rows.Count - 1
                                ' VB And does not short-circuit, so every part of this test is
                                ' evaluated for each item. Gather is converted from its string to
                                ' Boolean. Only items with Serial P or PP count, and the component
                                ' lookup runs only when Users_ACC_T_Num2 is non-zero.
                                If DS.Tables("Stock_G").Rows(j3).Item("Code").ToString <> "" And DS.Tables("Stock_G").Rows(j3).Item("Gather").ToString And (DS.Tables("Stock_G").Rows(j3).Item("Serial").ToString = "P" Or DS.Tables("Stock_G").Rows(j3).Item("Serial").ToString = "PP") And Users_ACC_T_Num2 <> 0 Then
                                    If DatabaseType = DatabaseName.SQL Then
                                        Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_C] Where [Number] = " & DS.Tables("Stock_G").Rows(j3).Item("NumCode").ToString, GSQLConnection)
                                        Adapt.Fill(DS, "Stock_C")
                                    ElseIf DatabaseType = DatabaseName.Access Then
                                        AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_C] Where [Number] = " & DS.Tables("Stock_G").Rows(j3).Item("NumCode").ToString, AccessConnection)
                                        AAdapt.Fill(DS, "Stock_C")
                                    ElseIf DatabaseType = DatabaseName.MySql Then
                                        MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Stock_C Where Number = " & DS.Tables("Stock_G").Rows(j3).Item("NumCode").ToString, MySQLConnection)
                                        MAdapt.Fill(DS, "Stock_C")
                                    End If
                                    Dim j4 As Integer
                                    For j4 = 0 To DS.Tables("Stock_C").Rows.Count - 1
                                        ' A grouped item belongs to this section when any of its
                                        ' Stock_C component rows has this Mensure.
                                        If DS.Tables("Stock_C").Rows(j4).Item("Mensure").ToString = Section Then
                                            Sections.Items.Add(Section)
                                            ' Setting j3 to the row count ends the outer Stock_G
                                            ' loop once Exit For leaves this one. Each ACC_Z row
                                            ' then adds its section at most once, however many
                                            ' items match it.
                                            j3 = DS.Tables("Stock_G").Rows.Count
                                            Exit For
                                        End If
                                    Next
                                    DS.Tables("Stock_C").Clear()
                                ElseIf DS.Tables("Stock_G").Rows(j3).Item("Code").ToString <> "" And (DS.Tables("Stock_G").Rows(j3).Item("Serial").ToString = "P" Or DS.Tables("Stock_G").Rows(j3).Item("Serial").ToString = "PP") Then
                                    ' A plain item belongs to this section when its own Mensure
                                    ' matches. Exit For stops scanning once the section is added.
                                    If DS.Tables("Stock_G").Rows(j3).Item("Mensure").ToString = Section Then
                                        Sections.Items.Add(Section)
                                        Exit For
                                    End If
                                End If
                            Next
                        Next
                        ' ACC_Z is emptied before the per-section lookups, so Rows(0) below can
                        ' only come from that section's query.
                        DS.Tables("ACC_Z").Clear()
                        Dim i As Integer
                        For i = 0 To Sections.Items.Count - 1
                            If DatabaseType = DatabaseName.SQL Then
                                Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [ACC_Z] Where [Ras] = @Ras", GSQLConnection)
                                Adapt.SelectCommand.Parameters.AddWithValue("@Ras", Sections.Items(i).ToString)
                                Adapt.Fill(DS, "ACC_Z")
                            ElseIf DatabaseType = DatabaseName.Access Then
                                AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [ACC_Z] Where [Ras] = ?", AccessConnection)
                                AAdapt.SelectCommand.Parameters.AddWithValue("@Ras", Sections.Items(i).ToString)
                                AAdapt.Fill(DS, "ACC_Z")
                            ElseIf DatabaseType = DatabaseName.MySql Then
                                MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM ACC_Z Where Ras = @Ras", MySQLConnection)
                                MAdapt.SelectCommand.Parameters.AddWithValue("@Ras", Sections.Items(i).ToString)
                                MAdapt.Fill(DS, "ACC_Z")
                            End If
                            If DS.Tables("ACC_Z").Rows.Count > 0 Then
                                Section = Sections.Items(i)
                                ' gStr1 is set before each A6/E6 print. It carries t_Mensure, the
                                ' Val of Money1.
                                gStr1 = t_Mensure
                                x.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                                If xLang = 0 Then
                                    AddHandler x.PrintPage, AddressOf PrintPageHandler_A6
                                    x.Print()
                                    RemoveHandler x.PrintPage, AddressOf PrintPageHandler_A6
                                Else
                                    AddHandler x.PrintPage, AddressOf PrintPageHandler_E6
                                    x.Print()
                                    RemoveHandler x.PrintPage, AddressOf PrintPageHandler_E6
                                End If
                            End If
                            DS.Tables("ACC_Z").Clear()
                        Next
                    End If
                    ' Stock_G and Stock_F are cleared per entry so the next invoice's Fill starts
                    ' from empty tables.
                    DS.Tables("Stock_G").Clear()
                End If
                DS.Tables("Stock_F").Clear()
            End If
            ' The entry is marked Printed whether or not its rows were found or its printing
            ' worked. On Error Resume Next keeps the loop going past a failed query or print.
            Data_UpDate("Temp", "[Text10] = 'Printed'", " Where [Text10] <> 'Printed' And [Number] = " & NumRec)
        Next
        ' This deletes every Printed row in Temp, including rows marked by earlier runs. It runs
        ' only when this call loaded at least one entry.
        If DS.Tables("Temp").Rows.Count > 0 Then Data_Delete("Temp", " Where [Text10] = 'Printed'")
        ' Clearing the whole DataSet is needed because every Fill in this method appends. Without
        ' it, the next call would see this call's Temp rows again and print them twice.
        DS.Clear()
    End Sub
End Module
