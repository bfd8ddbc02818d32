' Prints queued point-of-sale jobs: receipts, short payment slips, section and source tickets,
' order and invoice slips, and table-change notes. Check_Temp_For_Printing walks the unprinted
' Temp rows. For each one it loads the record's header into the module fields and its lines into
' the shared DataSet DS, then prints through a PrintDocument with one PrintPage handler attached
' at a time; those handlers read only these fields and tables, so everything must be filled before
' Print. Fill_Sections and Fill_Sources choose the ACC_Z Ras values that still have lines to
' print. xLang picks the Arabic right-to-left A handlers or the English E ones.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports Microsoft.Win32
Imports System.Math
Imports System.Management
Imports System.IO
Imports System.IO.Ports
Imports adodb
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports MySql.Data
Imports Microsoft.Office.Interop
Imports System.Data.SQLite
Imports System.Data.Sql
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Windows
Module Module7
    ''' <summary>
    ''' Shared by Check_Temp_For_Printing, Fill_Sections, Fill_Sources and every page handler, which
    ''' exchange data through the tables named Temp, Stock_L, Stock_M, Stock_F, Stock_G, ACC_Z,
    ''' Stock_C, Stock_A, ACC_A and ACC_B. DataAdapter.Fill appends rows to an existing table of the
    ''' same name, so each table is cleared after use; a table left filled would make Rows(0) point
    ''' at an earlier record's row.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' One adapter per provider, replaced before each query. The branches on DatabaseType show the
    ''' mapping: 0 or DatabaseName.SQL takes the SqlClient adapter, 1 or Access takes OleDb, and 2
    ''' or MySql takes the MySQL adapter with unbracketed names.
    ''' </summary>
    Dim Adapt As New SqlDataAdapter
    Dim AAdapt As New OleDbDataAdapter
    Dim MAdapt As New MySqlDataAdapter
    ''' <summary>
    ''' Holds today's date until a Stock_F record overwrites it with the record's own Date;
    ''' Fill_Sections passes it to Add_Items_Gather, so a Stock_L job leaves whatever date the
    ''' previous Stock_F job set.
    ''' </summary>
    Dim SDate As Date = Now.Date
    ''' <summary>
    ''' Passed only to Add_Items_Gather; loaded from the Stock_F Money column.
    ''' </summary>
    Dim SMoney As String
    ''' <summary>
    ''' Printed between asterisks under the timestamp on A2 and E2 receipts.
    ''' </summary>
    Dim NumInv As String
    ''' <summary>
    ''' The number shown on receipts, tickets and slips; on the Stock_L path it is filled from the
    ''' NumInv column instead of PayTime.
    ''' </summary>
    Dim PayTime As String
    ''' <summary>
    ''' On Stock_F records A1, E1, A2 and E2 compare it with "Cash", "Credit" and "Debit" to pick
    ''' the payment label, and any other value prints none; "Debit" also adds the account name SName
    ''' and selects the ACC_A address lookup for deliveries. On the Stock_L path it holds the
    ''' UserName column, printed after the due date.
    ''' </summary>
    Dim PayE As String
    ''' <summary>
    ''' Printed as the table number when CodeInv is 8 and as the customer name when CodeInv is 9 or
    ''' 10.
    ''' </summary>
    Dim Customer As String
    ''' <summary>
    ''' Stock_F Code, used as the ACC_A key when a debit delivery has no Note; on the Stock_L path
    ''' it is the order Date text printed by A4, E4, A5 and E5.
    ''' </summary>
    Dim SCode As String
    ''' <summary>
    ''' Stock_F Name, printed as the account of debit table orders; on the Stock_L path it is the
    ''' LastDate text printed as the due date.
    ''' </summary>
    Dim SName As String
    ''' <summary>
    ''' Number of the Temp row being processed. Every Stock_L, Stock_M, Stock_F and Stock_G query
    ''' and update below is keyed on it, and A2 and E2 only raise the copy counter when it is
    ''' nonzero.
    ''' </summary>
    Dim NumRec As Integer
    ''' <summary>
    ''' 8, 9 and 10 pick the table, take-away and delivery layouts in every handler that branches on
    ''' it; any other value draws none of those header blocks.
    ''' </summary>
    Dim CodeInv As Integer
    ''' <summary>
    ''' Copy counter from Stock_F. A2 and E2 add one and write it back; the tickets print it in
    ''' their copy line without changing it.
    ''' </summary>
    Dim CPay As Integer
    ''' <summary>
    ''' A nonzero value is looked up as an ACC_B Number so table receipts can print a VIP customer
    ''' name.
    ''' </summary>
    Dim Pay As Integer
    ''' <summary>
    ''' Nonzero makes a delivery receipt fall back to the ACC_B address keyed by CCode when the
    ''' order has no Note and is not a debit order.
    ''' </summary>
    Dim NCustomer As Integer
    ''' <summary>
    ''' Final amount printed as the grand total or Balance; on the Stock_L path it is also the base
    ''' of MVAT.
    ''' </summary>
    Dim SolNet As Double
    ''' <summary>
    ''' Sub total; percentage extra charges are taken from Total minus SolH.
    ''' </summary>
    Dim Total As Double
    ''' <summary>
    ''' Discount; A2 and E2 add Payment to it before printing.
    ''' </summary>
    Dim SolH As Double
    ''' <summary>
    ''' Tax amount on Stock_F records, printed after subtracting the configured extra charges; on
    ''' the Stock_L path it is SolNet minus SolD, printed as the balance still due.
    ''' </summary>
    Dim MVAT As Double
    ''' <summary>
    ''' Extra-service or delivery charge on Stock_F records; on the Stock_L path it holds SolD and
    ''' is printed as the amount paid.
    ''' </summary>
    Dim SolOther As Double
    ''' <summary>
    ''' Passed only to Add_Items_Gather.
    ''' </summary>
    Dim SolM As Double
    ''' <summary>
    ''' Added to SolH to form the discount line of A2 and E2.
    ''' </summary>
    Dim Payment As Double
    ''' <summary>
    ''' Never placed on a form; used as plain lists that Fill_Sections and Fill_Sources fill and
    ''' that A3, E3, A7 and E7 read back to print the names of the other sections or sources that
    ''' also received tickets.
    ''' </summary>
    Dim Sections As New ListBox
    Dim Sources As New ListBox
    ''' <summary>
    ''' Ras value of the section or source being printed. A3, E3, A6 and E6 print it in the title,
    ''' and A3 and E3 select lines with Mensure equal to Section while A7 and E7 select lines with
    ''' BarCode equal to Source.
    ''' </summary>
    Dim Section As String
    Dim Source As String
    ''' <summary>
    ''' gStr and gStr1 are Public: Module3 and the forms use them as shared scratch strings.
    ''' </summary>
    Public gStr As String
    ''' <summary>
    ''' Inside this module it carries the continuation suffix added to ticket titles, or, for a
    ''' table-change note, the Temp Money1 value.
    ''' </summary>
    Public gStr1 As String
    ''' <summary>
    ''' Temp Money1 and Money2. Receipts print Money2 as the amount received and Money1 as the
    ''' change, the table-change notes print Money1, and the invoices join both into the line under
    ''' the customer.
    ''' </summary>
    Dim t_Mensure As String
    Dim t_Color As String
    ''' <summary>
    ''' Persons count on table orders and the ACC_B key for delivery addresses; on the Stock_L path
    ''' it is only loaded.
    ''' </summary>
    Dim CCode As String
    ''' <summary>
    ''' Printed as the waiter on table receipts and tickets.
    ''' </summary>
    Dim SalesMan As String
    Dim Note As String
    ''' <summary>
    ''' Printed after the timestamp on receipts and tickets; only the Stock_F path sets it, so a
    ''' Stock_L job keeps the previous value.
    ''' </summary>
    Dim UserName As String
    ''' <summary>
    ''' False adds a leading "Order" word (or its Arabic form) before the copy count on receipts and
    ''' tickets.
    ''' </summary>
    Dim Send As Boolean
    Dim Audit As Boolean
    ''' <summary>
    ''' Vertical position shared by A3, E3, A4, E4, A5, E5, A7 and E7; E2 uses it as its line
    ''' counter. The loops in Check_Temp_For_Printing declare their own local i, so no handler can
    ''' move those counters.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Processes each Temp row whose Text10 is not 'Printed', in Number order. Text06 or Text07
    ''' selects an order or invoice slip built from Stock_L and Stock_M; any other row is read from
    ''' Stock_F and Stock_G, and the first of Text01, Text02, Text03, Text04, Text05 and Text08
    ''' holding "X" picks the output. Every processed row is marked 'Printed', and marked rows are
    ''' deleted at the end of the call.
    ''' </summary>
    Public Sub Check_Temp_For_Printing()
        ' Errors never reach the caller: a failed query, conversion or print moves on to the
        ' following statement, so a job continues with whatever data was already loaded.
        On Error Resume Next
        If DatabaseType = DatabaseName.SQL Then
            ' Under SQL comparison rules a NULL Text10 does not satisfy <> 'Printed', so only rows
            ' holding some text other than 'Printed', including an empty string, are picked up.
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
        ' J walks the Temp rows in memory; the Data_UpDate at the end of each pass changes only
        ' the database, so these rows keep their loaded values.
        Dim J As Integer
        For J = 0 To DS.Tables("Temp").Rows.Count - 1
            ' Every later query, update and delete for this job is keyed on this number.
            NumRec = DS.Tables("Temp").Rows(J).Item("Number").ToString
            ' Text06 and Text07 send the job down the Stock_L path; every other job goes to
            ' Stock_F.
            If DS.Tables("Temp").Rows(J).Item("Text06").ToString = "X" Or DS.Tables("Temp").Rows(J).Item("Text07").ToString = "X" Then
                ' On this path Money2, Money1, Total1 and Total2 are kept as text, untouched by
                ' Val, because A5 and E5 join them into the line printed under the customer name.
                t_Color = DS.Tables("Temp").Rows(J).Item("Money2").ToString
                t_Mensure = DS.Tables("Temp").Rows(J).Item("Money1").ToString
                tCodeR = DS.Tables("Temp").Rows(J).Item("Total1").ToString
                tMoney = DS.Tables("Temp").Rows(J).Item("Total2").ToString
                If DatabaseType = DatabaseName.SQL Then
                    ' NumRec is an Integer, so it is concatenated into the SQL without quotes.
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
                ' With no Stock_L row nothing is printed, but the Stock_L and Stock_M deletes
                ' below still run and the Temp row is still marked.
                If DS.Tables("Stock_L").Rows.Count > 0 Then
                    CCode = DS.Tables("Stock_L").Rows(0).Item("CCode").ToString
                    Customer = DS.Tables("Stock_L").Rows(0).Item("Customer").ToString
                    ' Each column text is converted implicitly to the field's numeric type.
                    SolH = DS.Tables("Stock_L").Rows(0).Item("SolH").ToString
                    Total = DS.Tables("Stock_L").Rows(0).Item("Total").ToString
                    SolNet = DS.Tables("Stock_L").Rows(0).Item("SolNet").ToString
                    SolOther = DS.Tables("Stock_L").Rows(0).Item("SolD").ToString
                    ' Balance still due for A5 and E5: the SolNet text minus SolD, rounded to
                    ' Users_Digits; SolNet 100 and SolD 40 give 60.
                    MVAT = Math.Round(Val(DS.Tables("Stock_L").Rows(0).Item("SolNet").ToString) - SolOther, Users_Digits)
                    SalesMan = DS.Tables("Stock_L").Rows(0).Item("SalesMan").ToString
                    ' The number printed on the slip comes from NumInv on this path.
                    PayTime = DS.Tables("Stock_L").Rows(0).Item("NumInv").ToString
                    Note = DS.Tables("Stock_L").Rows(0).Item("Note").ToString
                    ' CDate parses the stored text and, because SCode is a String, the Date goes
                    ' back to text in the current culture's short form; A4 and E4 print it as the
                    ' order date.
                    SCode = CDate(DS.Tables("Stock_L").Rows(0).Item("Date").ToString)
                    ' Same conversion for LastDate, which A4, E4, A5 and E5 print as the due date.
                    SName = CDate(DS.Tables("Stock_L").Rows(0).Item("LastDate").ToString)
                    ' The Stock_L UserName is printed after the due date on A4, E4, A5 and E5.
                    PayE = DS.Tables("Stock_L").Rows(0).Item("UserName").ToString
                    If DatabaseType = DatabaseName.SQL Then
                        ' Lines are ordered by Num so the slip lists them in entry order.
                        Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_M] Where [Number] = " & NumRec & " Order By [Num]", GSQLConnection)
                        Adapt.Fill(DS, "Stock_M")
                    ElseIf DatabaseType = DatabaseName.Access Then
                        AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_M] Where [Number] = " & NumRec & " Order By [Num]", AccessConnection)
                        AAdapt.Fill(DS, "Stock_M")
                    ElseIf DatabaseType = DatabaseName.MySql Then
                        MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Stock_M Where Number = " & NumRec & " Order By Num", MySQLConnection)
                        MAdapt.Fill(DS, "Stock_M")
                    End If
                    ' A fresh PrintDocument per job; the printer name is set before Print, so the
                    ' slip goes to Users_Text01.
                    Dim x As New System.Drawing.Printing.PrintDocument
                    x.PrinterSettings.PrinterName = Users_Text01
                    ' Text06 wins when both Text06 and Text07 are set.
                    If DS.Tables("Temp").Rows(J).Item("Text06").ToString = "X" Then
                        ' Print raises PrintPage synchronously, and the handler reads the module
                        ' fields and the Stock_M table loaded above. Removing the handler after
                        ' each Print keeps a reused PrintDocument from calling an earlier handler
                        ' again.
                        If xLang = 0 Then
                            AddHandler x.PrintPage, AddressOf PrintPageHandler_A4
                            x.Print()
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
                    ' Cleared so the next job's Fill does not append to these lines.
                    DS.Tables("Stock_M").Clear()
                End If
                ' Cleared even when it was empty, so Rows(0) on the next job is that job's header.
                DS.Tables("Stock_L").Clear()
                ' Stock_L headers and Stock_M lines are removed once their slip has been printed,
                ' while Stock_F records are kept.
                Data_Delete("Stock_L", " Where [Number] = " & NumRec)
                Data_Delete("Stock_M", " Where [Number] = " & NumRec)
            Else
                ' Val turns the text into a number and the assignment turns it back into text, so
                ' '5.50' becomes '5.5' and empty or non-numeric text becomes '0'.
                t_Color = Val(DS.Tables("Temp").Rows(J).Item("Money2").ToString)
                t_Mensure = Val(DS.Tables("Temp").Rows(J).Item("Money1").ToString)
                If DatabaseType = DatabaseName.SQL Then
                    ' The Stock_F header of this record supplies every field that the receipts,
                    ' tickets and notes print.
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
                ' With no Stock_F row the job prints nothing but is still marked 'Printed' below.
                If DS.Tables("Stock_F").Rows.Count > 0 Then
                    ' Val returns 0 for empty or non-numeric text, so an empty Pay means no VIP
                    ' lookup on the receipt.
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
                    ' The 'True' or 'False' text converts implicitly to the Boolean field.
                    Send = DS.Tables("Stock_F").Rows(0).Item("Send").ToString
                    Customer = DS.Tables("Stock_F").Rows(0).Item("Customer").ToString
                    SalesMan = DS.Tables("Stock_F").Rows(0).Item("SalesMan").ToString
                    UserName = DS.Tables("Stock_F").Rows(0).Item("UserName").ToString
                    SolOther = DS.Tables("Stock_F").Rows(0).Item("SolOther").ToString
                    ' The record's own date replaces the default of today; Fill_Sections passes it
                    ' to Add_Items_Gather.
                    SDate = CDate(DS.Tables("Stock_F").Rows(0).Item("Date").ToString)
                    Audit = DS.Tables("Stock_F").Rows(0).Item("Audit").ToString
                    NCustomer = DS.Tables("Stock_F").Rows(0).Item("NCustomer").ToString
                    If DatabaseType = DatabaseName.SQL Then
                        ' Only lines with an empty TypeE are loaded, ordered by Num, so the last
                        ' row holds the highest Num; Fill_Sections uses that row to compute NumP,
                        ' and A2 and E2 print these rows.
                        Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [Num]", GSQLConnection)
                        Adapt.Fill(DS, "Stock_G")
                    ElseIf DatabaseType = DatabaseName.Access Then
                        AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [Num]", AccessConnection)
                        AAdapt.Fill(DS, "Stock_G")
                    ElseIf DatabaseType = DatabaseName.MySql Then
                        MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Stock_G Where Number = " & NumRec & " And TypeE = '' Order By Num", MySQLConnection)
                        MAdapt.Fill(DS, "Stock_G")
                    End If
                    ' The first flag holding "X" in the order Text01, Text02, Text03, Text04,
                    ' Text05, Text08 decides the output; a job with none of them set prints
                    ' nothing but is still marked.
                    If DS.Tables("Temp").Rows(J).Item("Text01").ToString = "X" Then
                        ' Receipt only, on the printer named in Users_Text01.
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
                        ' Section and source tickets for the printer named in Users_Text02:
                        ' passing that name makes Fill_Sections and Fill_Sources keep only ACC_Z
                        ' rows whose UserName equals it.
                        Dim x As New System.Drawing.Printing.PrintDocument
                        ' This local i hides the module-level i that the page handlers use as
                        ' their vertical position, so printing cannot move this counter.
                        Dim i As Integer
                        ' Fills Sections with the Ras values that still have unprinted lines. With
                        ' DG Nothing this call also runs the gathered-line step of Fill_Sections
                        ' when Users_ACC_T_Num2 is nonzero; Section ends at the last Ras scanned
                        ' and is reset below for each ticket.
                        Fill_Sections(Section, Sections, Nothing, Users_Text02)
                        ' One ticket per section; the same PrintDocument is reused, which is why
                        ' every Print is wrapped in AddHandler and RemoveHandler.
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
                        ' Sources are computed after the section tickets, so Fill_Sources scans
                        ' the Stock_G rows as A3 or E3 last reloaded them.
                        Fill_Sources(Source, Sources, Nothing, Users_Text02)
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
                        ' Same as the Text02 branch, but for the printer named in Users_Text03.
                        Dim x As New System.Drawing.Printing.PrintDocument
                        Dim i As Integer
                        Fill_Sections(Section, Sections, Nothing, Users_Text03)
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
                        Fill_Sources(Source, Sources, Nothing, Users_Text03)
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
                        ' Nothing is printed when no printer is installed; the job is still
                        ' marked.
                        If Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
                            Dim x As New System.Drawing.Printing.PrintDocument
                            ' Users_Check(35) adds the short payment slip from A1 or E1 before the
                            ' full receipt; both go to Users_Text01.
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
                            ' The full receipt always follows, on the same PrintDocument.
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
                            ' Users_Check(25) also sends section and source tickets, each to the
                            ' printer named in that Ras value's ACC_Z row.
                            If Users_Check(25) Then
                                ' An empty PrintName keeps every ACC_Z row that names a printer.
                                Fill_Sections(Section, Sections, Nothing, "")
                                Dim i As Integer
                                For i = 0 To Sections.Items.Count - 1
                                    If DatabaseType = DatabaseName.SQL Then
                                        ' The Ras value is passed as a parameter. OleDb binds
                                        ' parameters by position, so the '?' placeholder takes the
                                        ' single value whatever name it is given.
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
                                    ' A Ras value with no ACC_Z row gets no ticket; the UserName
                                    ' of its first row names the printer.
                                    If DS.Tables("ACC_Z").Rows.Count > 0 Then
                                        Section = Sections.Items(i)
                                        ' An unknown printer name makes Print raise an error,
                                        ' which On Error Resume Next skips, so the loop goes on to
                                        ' the next section.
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
                                    ' Cleared each pass so Rows(0) belongs to the current section.
                                    DS.Tables("ACC_Z").Clear()
                                Next
                                ' Sources are handled the same way, each ticket going to the
                                ' printer of its own ACC_Z row.
                                Fill_Sources(Source, Sources, Nothing, "")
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
                        ' Section and source tickets only, each to its ACC_Z printer, without a
                        ' receipt.
                        Dim x As New System.Drawing.Printing.PrintDocument
                        ' With DG Nothing this call also runs the gathered-line step of
                        ' Fill_Sections when Users_ACC_T_Num2 is nonzero.
                        Fill_Sections(Section, Sections, Nothing, "")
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
                        Fill_Sources(Source, Sources, Nothing, "")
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
                        ' Table-change notes, one for every section that already received lines of
                        ' this record.
                        Dim x As New System.Drawing.Printing.PrintDocument
                        ' Sections is rebuilt right here rather than by Fill_Sections, because
                        ' this job needs the lines already printed instead of those still waiting.
                        Sections.Items.Clear()
                        If DatabaseType = DatabaseName.SQL Then
                            ' All ACC_Z rows that name a printer; each row's Ras is tested against
                            ' the loaded order lines.
                            Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [ACC_Z] Where [UserName] <> ''", GSQLConnection)
                            Adapt.Fill(DS, "ACC_Z")
                        ElseIf DatabaseType = DatabaseName.Access Then
                            AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [ACC_Z] Where [UserName] <> ''", AccessConnection)
                            AAdapt.Fill(DS, "ACC_Z")
                        ElseIf DatabaseType = DatabaseName.MySql Then
                            MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM ACC_Z Where UserName <> ''", MySQLConnection)
                            MAdapt.Fill(DS, "ACC_Z")
                        End If
                        ' j2 walks ACC_Z, j3 the Stock_G lines and j4 the Stock_C components of
                        ' one gathered line.
                        Dim j2, j3 As Integer
                        For j2 = 0 To DS.Tables("ACC_Z").Rows.Count - 1
                            Section = DS.Tables("ACC_Z").Rows(j2).Item("Ras").ToString
                            For j3 = 0 To DS.Tables("Stock_G").Rows.Count - 1
                                ' Only lines already sent to a section or source, with Serial 'P'
                                ' or 'PP', count here. A gathered line is matched through its
                                ' Stock_C components when Users_ACC_T_Num2 is nonzero; the And
                                ' operator evaluates every part, and the Gather text is converted
                                ' implicitly to Boolean.
                                If DS.Tables("Stock_G").Rows(j3).Item("Code").ToString <> "" And DS.Tables("Stock_G").Rows(j3).Item("Gather").ToString And (DS.Tables("Stock_G").Rows(j3).Item("Serial").ToString = "P" Or DS.Tables("Stock_G").Rows(j3).Item("Serial").ToString = "PP") And Users_ACC_T_Num2 <> 0 Then
                                    If DatabaseType = DatabaseName.SQL Then
                                        ' NumCode is the Stock_C Number that links a gathered line
                                        ' to its components.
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
                                        ' A component whose Mensure equals the section adds that
                                        ' section to the list.
                                        If DS.Tables("Stock_C").Rows(j4).Item("Mensure").ToString = Section Then
                                            Sections.Items.Add(Section)
                                            ' Setting j3 to the row count lets the enclosing Next
                                            ' push it past the end, so the line scan for this
                                            ' section stops after the first match; the Exit For
                                            ' below leaves only the j4 loop.
                                            j3 = DS.Tables("Stock_G").Rows.Count
                                            Exit For
                                        End If
                                    Next
                                    ' Cleared so the next gathered line's components are not mixed
                                    ' with these.
                                    DS.Tables("Stock_C").Clear()
                                ElseIf DS.Tables("Stock_G").Rows(j3).Item("Code").ToString <> "" And (DS.Tables("Stock_G").Rows(j3).Item("Serial").ToString = "P" Or DS.Tables("Stock_G").Rows(j3).Item("Serial").ToString = "PP") Then
                                    If DS.Tables("Stock_G").Rows(j3).Item("Mensure").ToString = Section Then
                                        Sections.Items.Add(Section)
                                        Exit For
                                    End If
                                End If
                            Next
                        Next
                        ' Drops the rows of the scan so each section is looked up again by Ras
                        ' below.
                        DS.Tables("ACC_Z").Clear()
                        Dim i As Integer
                        ' The local i hides the module-level i used by the page handlers.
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
                            ' A section with no ACC_Z row is skipped; Rows(0) supplies the
                            ' printer.
                            If DS.Tables("ACC_Z").Rows.Count > 0 Then
                                Section = Sections.Items(i)
                                ' The note text is the Temp Money1 value. It passed through Val
                                ' above, so a numeric Money1 such as '12' prints 12, while text
                                ' such as 'T4' prints 0.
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
                    ' Stock_G is cleared after every Stock_F job, including the rows A3, E3, A7
                    ' and E7 reloaded while printing.
                    DS.Tables("Stock_G").Clear()
                End If
                ' Cleared so Rows(0) on the next job is that job's header.
                DS.Tables("Stock_F").Clear()
            End If
            ' Marks this job so the next call does not print it again; the Text10 condition leaves
            ' an already marked row untouched.
            Data_UpDate("Temp", "[Text10] = 'Printed'", " Where [Text10] <> 'Printed' And [Number] = " & NumRec)
        Next
        ' Deletes every marked row, including those marked by earlier calls, but only when this
        ' call loaded at least one Temp row.
        If DS.Tables("Temp").Rows.Count > 0 Then Data_Delete("Temp", " Where [Text10] = 'Printed'")
        ' Removes the rows of every table in DS but keeps the tables, so the next call's Fills
        ' start from empty tables.
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Lists in Sections each ACC_Z Ras value that at least one order item belongs to. A non-empty
    ''' PrintName narrows ACC_Z to that user; an empty one takes every row with a non-empty
    ''' UserName. The order items are the Stock_G rows loaded in DS when DG is Nothing (the
    ''' queued print), else the lines of a POS form's grid DG. Section is the running Ras value.
    ''' </summary>
    Public Sub Fill_Sections(ByRef Section As String, ByVal Sections As ListBox, ByVal DG As DataGridView, ByVal PrintName As String)
        ' Errors are skipped, so a failed grid read or query leaves Sections with whatever was
        ' added before it.
        On Error Resume Next
        ' i walks the loaded lines, n the ACC_Z rows, j the lines for one Ras value and k the
        ' Stock_C components.
        Dim i, j, k, n As Integer
        Dim FF As Boolean
        ' The local DS starts as the module DataSet. For a grid it is rebound to the DataSet built
        ' by Grid_To_Stock_G, so ACC_Z and Stock_C are then filled into that copy and the module
        ' tables are left alone.
        Dim DS As DataSet = Module7.DS
        If DG IsNot Nothing Then DS = Grid_To_Stock_G(DG)
        ' A grid's order is saved by its form, so only the queued print rewrites gathered lines.
        If Users_ACC_T_Num2 <> 0 And DG Is Nothing Then
            ' Before Add_Items_Gather is called, this record's TypeE 'X' lines are deleted in the
            ' database; the in-memory Stock_G never holds such lines because
            ' Check_Temp_For_Printing loaded it with TypeE = ''.
            Data_Delete("Stock_G", " Where [Number] = " & NumRec & " And [TypeE] = 'X'")
            If DS.Tables("Stock_G").Rows.Count > 0 Then
                ' NumP becomes the Num after the last loaded line; rows are ordered by Num, so
                ' with Num 1 to 7 loaded it is 8. It keeps its previous value when no lines were
                ' loaded.
                NumP = Val(DS.Tables("Stock_G").Rows(DS.Tables("Stock_G").Rows.Count - 1).Item("Num").ToString) + 1
            End If
            ' Runs over the Stock_G rows loaded by Check_Temp_For_Printing, so the module fields
            ' it passes must already belong to the same record.
            For i = 0 To DS.Tables("Stock_G").Rows.Count - 1
                ' Gathered lines with a code that are on no section or source ticket yet (Serial
                ' neither 'P' nor 'PP') are handed to Add_Items_Gather.
                If DS.Tables("Stock_G").Rows(i).Item("Code").ToString <> "" And DS.Tables("Stock_G").Rows(i).Item("Gather").ToString And DS.Tables("Stock_G").Rows(i).Item("Serial").ToString <> "P" And DS.Tables("Stock_G").Rows(i).Item("Serial").ToString <> "PP" Then
                    ' Passes NumRec, a fixed Arabic text, the record's SMoney, SolM and Send, then
                    ' the line's NumCode, Stock, Qty and Serial, and SDate; the other arguments
                    ' are constants.
                    Add_Items_Gather(NumRec, "نقاط البيع", SMoney, SolM, Send, DS.Tables("Stock_G").Rows(i).Item("NumCode").ToString, DS.Tables("Stock_G").Rows(i).Item("Stock").ToString, "", "", "", Val(DS.Tables("Stock_G").Rows(i).Item("Qty").ToString), False, 0, True, SDate, DS.Tables("Stock_G").Rows(i).Item("Serial").ToString)
                End If
            Next
        End If
        ' Emptied before the scan, so the list holds only this call's results.
        Sections.Items.Clear()
        ' An empty PrintName keeps every ACC_Z row that names a printer; otherwise only rows whose
        ' UserName equals PrintName.
        If PrintName = "" Then
            If DatabaseType = 0 Then
                Adapt = New SqlDataAdapter("SELECT * FROM [ACC_Z] Where [UserName] <> ''", GSQLConnection)
                Adapt.Fill(DS, "ACC_Z")
            ElseIf DatabaseType = 1 Then
                AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_Z] Where [UserName] <> ''", AccessConnection)
                AAdapt.Fill(DS, "ACC_Z")
            ElseIf DatabaseType = 2 Then
                MAdapt = New MySqlDataAdapter("SELECT * FROM ACC_Z Where UserName <> ''", MySQLConnection)
                MAdapt.Fill(DS, "ACC_Z")
            End If
        Else
            If DatabaseType = 0 Then
                Adapt = New SqlDataAdapter("SELECT * FROM [ACC_Z] Where [UserName] = @UserName", GSQLConnection)
                Adapt.SelectCommand.Parameters.AddWithValue("@UserName", PrintName)
                Adapt.Fill(DS, "ACC_Z")
            ElseIf DatabaseType = 1 Then
                AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_Z] Where [UserName] = ?", AccessConnection)
                AAdapt.SelectCommand.Parameters.AddWithValue("@UserName", PrintName)
                AAdapt.Fill(DS, "ACC_Z")
            ElseIf DatabaseType = 2 Then
                MAdapt = New MySqlDataAdapter("SELECT * FROM ACC_Z Where UserName = @UserName", MySQLConnection)
                MAdapt.SelectCommand.Parameters.AddWithValue("@UserName", PrintName)
                MAdapt.Fill(DS, "ACC_Z")
            End If
        End If
        ' Each Ras value is tested against every line; a match adds it to Sections, so a section
        ' appears only when at least one of its lines is still unprinted.
        For n = 0 To DS.Tables("ACC_Z").Rows.Count - 1
            Section = DS.Tables("ACC_Z").Rows(n).Item("Ras").ToString
            For j = 0 To DS.Tables("Stock_G").Rows.Count - 1
                ' Lines already printed, with Serial 'P' or 'PP', are skipped. A gathered line is
                ' matched through its Stock_C components when Users_ACC_T_Num2 is nonzero; And
                ' evaluates every part, and the Gather text converts implicitly to Boolean.
                If DS.Tables("Stock_G").Rows(j).Item("Code").ToString <> "" And DS.Tables("Stock_G").Rows(j).Item("Gather").ToString And DS.Tables("Stock_G").Rows(j).Item("Serial").ToString <> "P" And DS.Tables("Stock_G").Rows(j).Item("Serial").ToString <> "PP" And Users_ACC_T_Num2 <> 0 Then
                    If DatabaseType = 0 Then
                        Adapt = New SqlDataAdapter("SELECT * FROM [Stock_C] Where [Number] = @Number", GSQLConnection)
                        ' NumCode is passed as the raw cell object; a grid row whose code has no
                        ' Stock_A row sends an empty string.
                        Adapt.SelectCommand.Parameters.AddWithValue("@Number", DS.Tables("Stock_G").Rows(j).Item("NumCode"))
                        Adapt.Fill(DS, "Stock_C")
                    ElseIf DatabaseType = 1 Then
                        AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_C] Where [Number] = ?", AccessConnection)
                        AAdapt.SelectCommand.Parameters.AddWithValue("@Number", DS.Tables("Stock_G").Rows(j).Item("NumCode"))
                        AAdapt.Fill(DS, "Stock_C")
                    ElseIf DatabaseType = 2 Then
                        MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_C Where Number = @Number", MySQLConnection)
                        MAdapt.SelectCommand.Parameters.AddWithValue("@Number", DS.Tables("Stock_G").Rows(j).Item("NumCode"))
                        MAdapt.Fill(DS, "Stock_C")
                    End If
                    ' FF records whether a component matched, so the line's own Mensure is tried
                    ' only when none did.
                    FF = False
                    For k = 0 To DS.Tables("Stock_C").Rows.Count - 1
                        If DS.Tables("Stock_C").Rows(k).Item("Mensure").ToString = Section Then
                            Sections.Items.Add(Section)
                            FF = True
                            ' Leaves only the k loop; the j loop goes on to the next line after
                            ' Stock_C is cleared below.
                            Exit For
                        End If
                    Next k
                    ' Fallback: a gathered line with no matching component still counts when its
                    ' own Mensure is the section; this Exit For ends the j loop.
                    If FF = False And DS.Tables("Stock_G").Rows(j).Item("Mensure").ToString = Section Then
                        Sections.Items.Add(Section)
                        Exit For
                    End If
                    ' Cleared before the next gathered line is looked up, so its components are
                    ' not mixed with these.
                    DS.Tables("Stock_C").Clear()
                ElseIf DS.Tables("Stock_G").Rows(j).Item("Code").ToString <> "" And DS.Tables("Stock_G").Rows(j).Item("Serial").ToString <> "P" And DS.Tables("Stock_G").Rows(j).Item("Serial").ToString <> "PP" Then
                    If DS.Tables("Stock_G").Rows(j).Item("Mensure").ToString = Section Then
                        Sections.Items.Add(Section)
                        Exit For
                    End If
                End If
            Next j
        Next n
        ' ACC_Z is cleared so the next Fill starts empty; Stock_G is left as it was.
        DS.Tables("ACC_Z").Clear()
    End Sub
    ''' <summary>
    ''' Builds the list of ACC_Z Ras values that have at least one line still to print for a source.
    ''' It works like Fill_Sections but compares the line's BarCode, or for gathered lines the
    ''' Source of each component's Stock_A row, and it skips only lines with Serial 'PP', so lines
    ''' already marked 'P' by a section ticket still count. It never calls Add_Items_Gather, and
    ''' Source ends at the last Ras scanned.
    ''' </summary>
    Public Sub Fill_Sources(ByRef Source As String, ByVal Sources As ListBox, ByVal DG As DataGridView, ByVal PrintName As String)
        ' Errors are skipped, so a failed query leaves Sources with whatever was added before it.
        On Error Resume Next
        Dim i, j, k As Integer
        Dim FF As Boolean
        ' Rebound to the grid copy when DG is given, exactly as in Fill_Sections, so grid lookups
        ' leave the module tables alone.
        Dim DS As DataSet = Module7.DS
        If DG IsNot Nothing Then DS = Grid_To_Stock_G(DG)
        ' Emptied before the scan, so the list holds only this call's results.
        Sources.Items.Clear()
        ' An empty PrintName keeps every ACC_Z row that names a printer; otherwise only rows whose
        ' UserName equals PrintName.
        If PrintName = "" Then
            If DatabaseType = 0 Then
                Adapt = New SqlDataAdapter("SELECT * FROM [ACC_Z] Where [UserName] <> ''", GSQLConnection)
                Adapt.Fill(DS, "ACC_Z")
            ElseIf DatabaseType = 1 Then
                AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_Z] Where [UserName] <> ''", AccessConnection)
                AAdapt.Fill(DS, "ACC_Z")
            ElseIf DatabaseType = 2 Then
                MAdapt = New MySqlDataAdapter("SELECT * FROM ACC_Z Where UserName <> ''", MySQLConnection)
                MAdapt.Fill(DS, "ACC_Z")
            End If
        Else
            If DatabaseType = 0 Then
                Adapt = New SqlDataAdapter("SELECT * FROM [ACC_Z] Where [UserName] = @UserName", GSQLConnection)
                Adapt.SelectCommand.Parameters.AddWithValue("@UserName", PrintName)
                Adapt.Fill(DS, "ACC_Z")
            ElseIf DatabaseType = 1 Then
                AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_Z] Where [UserName] = ?", AccessConnection)
                AAdapt.SelectCommand.Parameters.AddWithValue("@UserName", PrintName)
                AAdapt.Fill(DS, "ACC_Z")
            ElseIf DatabaseType = 2 Then
                MAdapt = New MySqlDataAdapter("SELECT * FROM ACC_Z Where UserName = @UserName", MySQLConnection)
                MAdapt.SelectCommand.Parameters.AddWithValue("@UserName", PrintName)
                MAdapt.Fill(DS, "ACC_Z")
            End If
        End If
        For i = 0 To DS.Tables("ACC_Z").Rows.Count - 1
            ' Source is the Ras value being tested against the lines.
            Source = DS.Tables("ACC_Z").Rows(i).Item("Ras").ToString
            For j = 0 To DS.Tables("Stock_G").Rows.Count - 1
                ' Gathered, coded lines not yet on a source ticket are matched through their
                ' Stock_C components when Users_ACC_T_Num2 is nonzero.
                If DS.Tables("Stock_G").Rows(j).Item("Code").ToString <> "" And DS.Tables("Stock_G").Rows(j).Item("Gather").ToString And DS.Tables("Stock_G").Rows(j).Item("Serial").ToString <> "PP" And Users_ACC_T_Num2 <> 0 Then
                    If DatabaseType = 0 Then
                        Adapt = New SqlDataAdapter("SELECT * FROM [Stock_C] Where [Number] = @Number", GSQLConnection)
                        Adapt.SelectCommand.Parameters.AddWithValue("@Number", DS.Tables("Stock_G").Rows(j).Item("NumCode"))
                        Adapt.Fill(DS, "Stock_C")
                    ElseIf DatabaseType = 1 Then
                        AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_C] Where [Number] = ?", AccessConnection)
                        AAdapt.SelectCommand.Parameters.AddWithValue("@Number", DS.Tables("Stock_G").Rows(j).Item("NumCode"))
                        AAdapt.Fill(DS, "Stock_C")
                    ElseIf DatabaseType = 2 Then
                        MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_C Where Number = @Number", MySQLConnection)
                        MAdapt.SelectCommand.Parameters.AddWithValue("@Number", DS.Tables("Stock_G").Rows(j).Item("NumCode"))
                        MAdapt.Fill(DS, "Stock_C")
                    End If
                    ' FF records whether any component's Stock_A Source matched, so the line's own
                    ' BarCode is tried only when none did.
                    FF = False
                    ' Each component Code is looked up in Stock_A, which costs one query per
                    ' component, per gathered line, per ACC_Z row.
                    For k = 0 To DS.Tables("Stock_C").Rows.Count - 1
                        If DatabaseType = 0 Then
                            Adapt = New SqlDataAdapter("SELECT * FROM [Stock_A] Where [Code] = @Code", GSQLConnection)
                            Adapt.SelectCommand.Parameters.AddWithValue("@Code", DS.Tables("Stock_C").Rows(k).Item("Code").ToString)
                            Adapt.Fill(DS, "Stock_A")
                        ElseIf DatabaseType = 1 Then
                            AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_A] Where [Code] = ?", AccessConnection)
                            AAdapt.SelectCommand.Parameters.AddWithValue("@Code", DS.Tables("Stock_C").Rows(k).Item("Code").ToString)
                            AAdapt.Fill(DS, "Stock_A")
                        ElseIf DatabaseType = 2 Then
                            MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_A Where Code = @Code", MySQLConnection)
                            MAdapt.SelectCommand.Parameters.AddWithValue("@Code", DS.Tables("Stock_C").Rows(k).Item("Code").ToString)
                            MAdapt.Fill(DS, "Stock_A")
                        End If
                        ' AndAlso keeps Rows(0) from being read when no Stock_A row came back.
                        If DS.Tables("Stock_A").Rows.Count > 0 AndAlso DS.Tables("Stock_A").Rows(0).Item("Source").ToString = Source Then
                            Sources.Items.Add(Source)
                            FF = True
                            ' Cleared before Exit For so the next lookup starts empty.
                            DS.Tables("Stock_A").Clear()
                            Exit For
                        End If
                        DS.Tables("Stock_A").Clear()
                    Next k
                    ' Fallback to the line's own BarCode when no component matched; this Exit For
                    ' ends the j loop.
                    If FF = False And DS.Tables("Stock_G").Rows(j).Item("BarCode").ToString = Source Then
                        Sources.Items.Add(Source)
                        Exit For
                    End If
                    ' Cleared before the next gathered line is looked up.
                    DS.Tables("Stock_C").Clear()
                ElseIf DS.Tables("Stock_G").Rows(j).Item("Code").ToString <> "" And DS.Tables("Stock_G").Rows(j).Item("Serial").ToString <> "PP" Then
                    If DS.Tables("Stock_G").Rows(j).Item("BarCode").ToString = Source Then
                        Sources.Items.Add(Source)
                        Exit For
                    End If
                End If
            Next j
        Next i
        ' ACC_Z is cleared so the next Fill starts empty.
        DS.Tables("ACC_Z").Clear()
    End Sub
    ''' <summary>
    ''' Copies the lines of a POS form's order grid into the Stock_G table of a new DataSet, with
    ''' the columns Fill_Sections and Fill_Sources read: Code (grid column 2), BarCode (4, the
    ''' source), Serial (5), Mensure (6), Gather (17) and NumCode, the Stock_A Number of a
    ''' gathered item's Code.
    ''' </summary>
    Private Function Grid_To_Stock_G(ByVal DG As DataGridView) As DataSet
        ' Errors are skipped, so a row that fails part way keeps whatever cells were already
        ' added.
        On Error Resume Next
        Dim G As New DataSet
        Dim r As Integer
        ' G is a fresh DataSet, so grid lookups never touch the module DS.
        G.Tables.Add("Stock_G")
        ' Columns are untyped strings; Gather therefore holds 'True' or 'False' text, which the
        ' callers convert back implicitly.
        For Each Col As String In New String() {"Code", "BarCode", "Serial", "Mensure", "Gather", "NumCode"}
            G.Tables("Stock_G").Columns.Add(Col)
        Next
        ' One Stock_G row per grid row, in grid order.
        For r = 0 To DG.RowCount - 1
            ' Concatenating with "" turns an empty cell (Nothing) into an empty string, and
            ' CBool(Nothing) is False, so an empty checkbox cell counts as not gathered. Serial
            ' comes from the grid, so a grid line can carry 'P' or 'PP' like a stored line.
            G.Tables("Stock_G").Rows.Add(DG.Item(2, r).Value & "", DG.Item(4, r).Value & "", DG.Item(5, r).Value & "", DG.Item(6, r).Value & "", CBool(DG.Item(17, r).Value).ToString, "")
            ' Only gathered rows need NumCode; it is the Number of the first Stock_A row with the
            ' same Code and stays empty when there is none.
            If CBool(DG.Item(17, r).Value) Then
                If DatabaseType = 0 Then
                    Adapt = New SqlDataAdapter("SELECT [Number] FROM [Stock_A] Where [Code] = @Code", GSQLConnection)
                    Adapt.SelectCommand.Parameters.AddWithValue("@Code", DG.Item(2, r).Value & "")
                    Adapt.Fill(G, "Stock_A")
                ElseIf DatabaseType = 1 Then
                    AAdapt = New OleDbDataAdapter("SELECT [Number] FROM [Stock_A] Where [Code] = ?", AccessConnection)
                    AAdapt.SelectCommand.Parameters.AddWithValue("@Code", DG.Item(2, r).Value & "")
                    AAdapt.Fill(G, "Stock_A")
                ElseIf DatabaseType = 2 Then
                    MAdapt = New MySqlDataAdapter("SELECT Number FROM Stock_A Where Code = @Code", MySQLConnection)
                    MAdapt.SelectCommand.Parameters.AddWithValue("@Code", DG.Item(2, r).Value & "")
                    MAdapt.Fill(G, "Stock_A")
                End If
                ' Rows(r) is the row just added, because every pass adds exactly one row before
                ' this point.
                If G.Tables("Stock_A").Rows.Count > 0 Then G.Tables("Stock_G").Rows(r).Item("NumCode") = G.Tables("Stock_A").Rows(0).Item("Number").ToString
                ' Cleared so Rows(0) on the next gathered row is that row's item.
                G.Tables("Stock_A").Clear()
            End If
        Next
        ' The caller reads its Stock_G table and fills ACC_Z, Stock_C and Stock_A into this same
        ' DataSet.
        Return G
    End Function
    ''' <summary>
    ''' Short payment slip printed before the full receipt when Users_Check(35) is set. It shows the
    ''' number, payment label, table or customer, three boxed amounts, the waiter and the current
    ''' date and user. Reading right to left, the boxes hold change at x 5, received at 70 and total
    ''' at 170, the mirror of E1.
    ''' </summary>
    Private Sub PrintPageHandler_A1(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        ' Sizes are in points because of the page unit, and so are all coordinates below.
        Dim SF5 As New Font("Tahoma", 8)
        Dim Font2 As New Font("Tahoma", 8, FontStyle.Bold)
        Dim stringFormat3 As New StringFormat
        stringFormat3.Alignment = StringAlignment.Center
        stringFormat3.LineAlignment = StringAlignment.Center
        stringFormat3.Trimming = StringTrimming.EllipsisCharacter
        ' Right-to-left text makes Near the right edge and Far the left edge of each layout box,
        ' which is why the Arabic handlers swap Near and Far compared with the E handlers.
        stringFormat3.FormatFlags = StringFormatFlags.DirectionRightToLeft
        '**************Print By Arabic**************
        stringFormat3.Alignment = StringAlignment.Far
        e.Graphics.DrawString("الرقم : " & PayTime, SF5, Brushes.Black, 30, 10, stringFormat3)
        ' Only the three known PayE values get a label, each drawn at its own x position.
        If PayE = "Cash" Then
            e.Graphics.DrawString("(نقداً)", SF5, Brushes.Black, 220, 10, stringFormat3)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(بطاقة إئتمان)", SF5, Brushes.Black, 180, 10, stringFormat3)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(على الحساب)", SF5, Brushes.Black, 175, 10, stringFormat3)
        End If
        stringFormat3.Alignment = StringAlignment.Near
        ' The second line shows the table for CodeInv 8, with the account SName appended for debit
        ' orders, or the customer for 9 and 10.
        If CodeInv = 8 Then
            If PayE = "Debit" Then
                e.Graphics.DrawString("الطاولة : " & Customer & " - " & SName, Font2, Brushes.Black, New RectangleF(5, 30, 260, 20), stringFormat3)
            Else
                e.Graphics.DrawString("الطاولة : " & Customer, Font2, Brushes.Black, New RectangleF(5, 30, 260, 20), stringFormat3)
            End If
        ElseIf CodeInv = 9 Then
            e.Graphics.DrawString("الزبون : " & Customer, Font2, Brushes.Black, New RectangleF(5, 30, 260, 20), stringFormat3)
        ElseIf CodeInv = 10 Then
            e.Graphics.DrawString("الزبون : " & Customer, Font2, Brushes.Black, New RectangleF(5, 30, 260, 20), stringFormat3)
        End If
        ' gStr is the module's public scratch string; every handler overwrites it.
        gStr = "باقي : " & t_Mensure
        ' Change is the Temp Money1 value as stored by Check_Temp_For_Printing after Val.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 50, 65, 20))
        e.Graphics.DrawString(gStr, Font2, Brushes.Black, New RectangleF(5, 50, 65, 20), stringFormat3)

        ' Received is the Temp Money2 value.
        gStr = "مقبوض : " & t_Color
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(70, 50, 100, 20))
        e.Graphics.DrawString(gStr, Font2, Brushes.Black, New RectangleF(70, 50, 100, 20), stringFormat3)

        gStr = "مجموع : " & SolNet
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(170, 50, 100, 20))
        e.Graphics.DrawString(gStr, Font2, Brushes.Black, New RectangleF(170, 50, 100, 20), stringFormat3)

        ' Center alignment for the waiter and timestamp lines.
        stringFormat3.Alignment = StringAlignment.Center
        If SalesMan <> "" Then
            e.Graphics.DrawString("المضيف : " & SalesMan, Font2, Brushes.Black, New RectangleF(5, 70, 265, 30), stringFormat3)
        End If
        ' The time printed is when the page is drawn, not the record's date.
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & UserName
        e.Graphics.DrawString(gStr, Font2, Brushes.Black, New RectangleF(5, 90, 265, 30), stringFormat3)
        ' One page per job; False ends the document after this page.
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' English short payment slip with the same data as A1. Its boxes run left to right in the
    ''' opposite order: total at x 5, received at 105 and change at 205.
    ''' </summary>
    Private Sub PrintPageHandler_E1(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim SF5 As New Font("Tahoma", 8)
        Dim Font2 As New Font("Tahoma", 8, FontStyle.Bold)
        Dim stringFormat3 As New StringFormat
        stringFormat3.Alignment = StringAlignment.Center
        stringFormat3.LineAlignment = StringAlignment.Center
        stringFormat3.Trimming = StringTrimming.EllipsisCharacter
        ' Without the right-to-left flag Near is the left edge.
        stringFormat3.Alignment = StringAlignment.Near
        e.Graphics.DrawString("No : " & PayTime, SF5, Brushes.Black, 30, 10, stringFormat3)
        If PayE = "Cash" Then
            e.Graphics.DrawString("(CASH)", SF5, Brushes.Black, 220, 10, stringFormat3)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(CREDIT CARD)", SF5, Brushes.Black, 180, 10, stringFormat3)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(CREDIT)", SF5, Brushes.Black, 200, 10, stringFormat3)
        End If
        ' Table for CodeInv 8 (with SName for debit orders), customer for 9 and 10.
        If CodeInv = 8 Then
            If PayE = "Debit" Then
                e.Graphics.DrawString("Table : " & Customer & " - " & SName, Font2, Brushes.Black, New RectangleF(5, 30, 260, 20), stringFormat3)
            Else
                e.Graphics.DrawString("Table : " & Customer, Font2, Brushes.Black, New RectangleF(5, 30, 260, 20), stringFormat3)
            End If
        ElseIf CodeInv = 9 Then
            e.Graphics.DrawString("Customer : " & Customer, Font2, Brushes.Black, New RectangleF(5, 30, 260, 20), stringFormat3)
        ElseIf CodeInv = 10 Then
            e.Graphics.DrawString("Customer : " & Customer, Font2, Brushes.Black, New RectangleF(5, 30, 260, 20), stringFormat3)
        End If
        gStr = "Req : " & SolNet
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 50, 100, 20))
        e.Graphics.DrawString(gStr, Font2, Brushes.Black, New RectangleF(5, 50, 100, 20), stringFormat3)
        gStr = "Rec : " & t_Color
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(105, 50, 100, 20))
        e.Graphics.DrawString(gStr, Font2, Brushes.Black, New RectangleF(105, 50, 100, 20), stringFormat3)
        gStr = "Ref : " & t_Mensure
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(205, 50, 65, 20))
        e.Graphics.DrawString(gStr, Font2, Brushes.Black, New RectangleF(205, 50, 65, 20), stringFormat3)
        ' Centered waiter and timestamp lines, as in A1.
        stringFormat3.Alignment = StringAlignment.Center
        If SalesMan <> "" Then
            e.Graphics.DrawString("Waiter : " & SalesMan, Font2, Brushes.Black, New RectangleF(5, 70, 265, 30), stringFormat3)
        End If
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & UserName
        e.Graphics.DrawString(gStr, Font2, Brushes.Black, New RectangleF(5, 90, 265, 30), stringFormat3)
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Full Arabic receipt: logo or shop header, a block chosen by CodeInv, the item lines from
    ''' Stock_G, then totals with discount, tax, extra charges and delivery fee, the amounts
    ''' received and given back, a copy counter it also writes back to Stock_F, and the Note and
    ''' footer lines. C is the running vertical position in points and grows with each optional
    ''' block.
    ''' </summary>
    Private Sub PrintPageHandler_A2(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point

        On Error Resume Next

        ' T_Total2 and T_Total3 first hold each line's price and amount and are reset after the
        ' lines for reuse as extra charges.
        Dim gAmount, T_Total1, T_Total2, T_Total3 As Double

        ' C1 is the cell height of the current item line: 20, or 40 with the NameE row.
        Dim C1 As Integer

        Dim C As Integer

        Dim Font8, FontB8, FontB14, FontB10 As Drawing.Font

        Dim sF As Drawing.StringFormat

        C1 = 0

        Font8 = New Drawing.Font("Tahoma", 8)

        FontB8 = New Drawing.Font("Tahoma", 8, FontStyle.Bold)

        FontB14 = New Drawing.Font("Tahoma", 14, FontStyle.Bold)

        FontB10 = New Drawing.Font("Tahoma", 10, FontStyle.Bold)

        sF = New Drawing.StringFormat

        sF.Alignment = StringAlignment.Center

        sF.LineAlignment = StringAlignment.Center

        sF.Trimming = StringTrimming.EllipsisCharacter

        sF.FormatFlags = StringFormatFlags.DirectionRightToLeft

        sF.Alignment = StringAlignment.Center

        ' Logo.Png beside the executable is drawn 135 by 100 points at the top, and C starts below
        ' it at 110.
        If System.IO.File.Exists(Application.StartupPath & "\Logo.Png") Then

            e.Graphics.DrawImage(System.Drawing.Image.FromFile(Application.StartupPath & "\Logo.Png"), 70, 5, 135, 100)

            C = 110

        Else

            C = 10

        End If

        If Users_ACC_T_Users_Header(0) <> "" And C = 10 Then

            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), FontB14, System.Drawing.Brushes.Black, New RectangleF(5, C, 265, 20), sF) : C += 20

        End If

        If Users_ACC_T_Users_Header(1) <> "" Then

            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 265, 15), sF) : C += 15

        End If

        If Users_ACC_T_Users_Header(2) <> "" Then

            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 265, 15), sF) : C += 15

        End If

        If Users_ACC_T_Users_Header(3) <> "" Then

            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 265, 15), sF) : C += 15

        End If

        If Users_ACC_T_Users_Header(4) <> "" Then

            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 265, 15), sF) : C += 15

        End If

        ' Table layout: table number, payment label, persons, VIP name, account, date and waiter,
        ' then the column headings.
        If CodeInv = 8 Then
            ' 10-point gap before the title line.
            sF.Alignment = StringAlignment.Far : C += 10
            e.Graphics.DrawString("طاولة رقم : " & Customer, FontB14, System.Drawing.Brushes.Black, 40, C, sF)
            If PayE = "Cash" Then
                e.Graphics.DrawString("(نقداً)", Font8, System.Drawing.Brushes.Black, 220, C, sF)
            ElseIf PayE = "Credit" Then
                e.Graphics.DrawString("(بطاقة إئتمان)", Font8, System.Drawing.Brushes.Black, 180, C, sF)
            ElseIf PayE = "Debit" Then
                e.Graphics.DrawString("(على الحساب)", Font8, System.Drawing.Brushes.Black, 175, C, sF)
            End If
            ' CCode is printed as the persons count when present.
            If CCode <> "" Then
                C += 20
                sF.Alignment = StringAlignment.Near
                e.Graphics.DrawString("عدد الأشخاص : " & CCode, Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 260, 20), sF)
            End If
            e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C + 20, 265, 1))
            ' Pay is used as an ACC_B Number; a found row's Name is printed as the VIP customer.
            If Pay <> 0 Then
                Read_To_DataSet("SELECT * FROM [ACC_B] Where [Number] = " & Pay, "ACC_B", DS)
                If DS.Tables("ACC_B").Rows.Count > 0 Then
                    C += 20 : sF.Alignment = StringAlignment.Center
                    e.Graphics.DrawString("زبون VIP : " & DS.Tables("ACC_B").Rows(0)("Name").ToString, FontB8, System.Drawing.Brushes.Black, New RectangleF(5, C, 260, 20), sF)
                End If
                ' Cleared whether or not a row was found, so the next lookup starts empty.
                DS.Tables("ACC_B").Clear()
            End If
            ' Debit table orders print the account name SName.
            If PayE = "Debit" Then
                C += 20 : sF.Alignment = StringAlignment.Center
                e.Graphics.DrawString("الحساب : " & SName, FontB8, System.Drawing.Brushes.Black, New RectangleF(5, C, 260, 20), sF)
            End If
            ' Date on the Far side and waiter on the Near side share one 30-point row.
            sF.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Now.ToShortDateString, FontB8, System.Drawing.Brushes.Black, New RectangleF(5, C + 20, 260, 30), sF)
            sF.Alignment = StringAlignment.Near
            e.Graphics.DrawString("المضيف : " & SalesMan, Font8, System.Drawing.Brushes.Black, New RectangleF(5, C + 20, 260, 30), sF)
            ' Users_EmpChk(93) draws boxed cells for the headings and lines; when it is off,
            ' single horizontal rules are drawn instead.
            If Users_EmpChk(93) = False Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C + 50, 265, 1))
            End If
            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C + 50, 50, 20))
            End If
            sF.Alignment = StringAlignment.Center
            ' Headings follow the data columns below: line amount at x 5, unit price at 55,
            ' quantity at 100 and item name at 130, the mirror of E2.
            e.Graphics.DrawString("إجمالي", FontB8, System.Drawing.Brushes.Black, New RectangleF(5, C + 50, 50, 20), sF)
            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(55, C + 50, 45, 20))
            End If
            sF.Alignment = StringAlignment.Center
            e.Graphics.DrawString("إفرادي", FontB8, System.Drawing.Brushes.Black, New RectangleF(55, C + 50, 45, 20), sF)
            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(100, C + 50, 30, 20))
            End If
            sF.Alignment = StringAlignment.Center
            e.Graphics.DrawString("كمية", FontB8, System.Drawing.Brushes.Black, New RectangleF(100, C + 50, 30, 20), sF)
            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(130, C + 50, 140, 20))
            End If
            sF.Alignment = StringAlignment.Center
            e.Graphics.DrawString("الصنف", FontB8, System.Drawing.Brushes.Black, New RectangleF(130, C + 50, 140, 20), sF)
            ' Item lines start 70 points below the title line.
            C += 70
        ElseIf CodeInv = 9 Then
            ' Users_Check(16) prints a take-away banner above the number.
            If Users_Check(16) Then
                e.Graphics.DrawString("*** سفري ***", FontB14, System.Drawing.Brushes.Black, New RectangleF(5, C, 265, 30), sF)
                C += 30
            End If
            ' Take-away uses PayTime as its number.
            sF.Alignment = StringAlignment.Far : C += 10
            e.Graphics.DrawString("رقم : " & PayTime, FontB14, System.Drawing.Brushes.Black, 40, C, sF)
            If PayE = "Cash" Then
                e.Graphics.DrawString("(نقداً)", Font8, System.Drawing.Brushes.Black, 220, C, sF)
            ElseIf PayE = "Credit" Then
                e.Graphics.DrawString("(بطاقة إئتمان)", Font8, System.Drawing.Brushes.Black, 180, C, sF)
            ElseIf PayE = "Debit" Then
                e.Graphics.DrawString("(على الحساب)", Font8, System.Drawing.Brushes.Black, 175, C, sF)
            End If
            ' A rule under the number, then the customer name.
            e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C + 20, 265, 1))
            sF.Alignment = StringAlignment.Near
            e.Graphics.DrawString("الزبون : " & Customer, FontB8, System.Drawing.Brushes.Black, New RectangleF(5, C + 20, 260, 30), sF)
            If Users_EmpChk(93) = False Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C + 50, 265, 1))
            End If
            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C + 50, 50, 20))
            End If
            sF.Alignment = StringAlignment.Center
            e.Graphics.DrawString("إجمالي", FontB8, System.Drawing.Brushes.Black, New RectangleF(5, C + 50, 50, 20), sF)
            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(55, C + 50, 45, 20))
            End If
            sF.Alignment = StringAlignment.Center
            e.Graphics.DrawString("إفرادي", FontB8, System.Drawing.Brushes.Black, New RectangleF(55, C + 50, 45, 20), sF)
            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(100, C + 50, 30, 20))
            End If
            sF.Alignment = StringAlignment.Center
            e.Graphics.DrawString("كمية", FontB8, System.Drawing.Brushes.Black, New RectangleF(100, C + 50, 30, 20), sF)
            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(130, C + 50, 140, 20))
            End If
            sF.Alignment = StringAlignment.Center
            e.Graphics.DrawString("الصنف", FontB8, System.Drawing.Brushes.Black, New RectangleF(130, C + 50, 140, 20), sF)
            ' Item lines start 70 points below the title line, as for tables.
            C += 70
        ElseIf CodeInv = 10 Then
            ' Delivery: banner when Users_Check(16) is set, then number, payment label and
            ' customer.
            If Users_Check(16) Then
                e.Graphics.DrawString("*** توصيل ***", FontB14, System.Drawing.Brushes.Black, New RectangleF(5, C, 265, 30), sF)
                C += 30
            End If
            sF.Alignment = StringAlignment.Far : C += 10
            e.Graphics.DrawString("رقم : " & PayTime, FontB14, System.Drawing.Brushes.Black, 40, C, sF)
            If PayE = "Cash" Then
                e.Graphics.DrawString("(نقداً)", Font8, System.Drawing.Brushes.Black, 220, C, sF)
            ElseIf PayE = "Credit" Then
                e.Graphics.DrawString("(بطاقة إئتمان)", Font8, System.Drawing.Brushes.Black, 180, C, sF)
            ElseIf PayE = "Debit" Then
                e.Graphics.DrawString("(على الحساب)", Font8, System.Drawing.Brushes.Black, 175, C, sF)
            End If
            e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C + 20, 265, 1))
            sF.Alignment = StringAlignment.Near
            e.Graphics.DrawString("الزبون : " & Customer, FontB8, System.Drawing.Brushes.Black, New RectangleF(5, C + 20, 260, 30), sF)
            ' The address block starts 50 points below the title line.
            C += 50
            ' The record's Note serves as the address when set; otherwise a debit order takes the
            ' ACC_A account's address and a non-debit order with NCustomer set takes the ACC_B
            ' one.
            gStr = Note
            If PayE = "Debit" And gStr = "" Then
                ' SCode is quoted with its apostrophes doubled, so a code such as A'1 stays one
                ' literal.
                Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "'", "ACC_A", DS)
                If DS.Tables("ACC_A").Rows.Count > 0 Then
                    ' Parts are joined with ' / ' and empty ones are skipped: Addr3 empty, Addr4
                    ' 'North St', Addr6 'Block 2' and Phone3 empty give 'North St / Block 2'.
                    gStr = DS.Tables("ACC_A").Rows(0)("Addr3").ToString
                    If gStr <> "" And DS.Tables("ACC_A").Rows(0)("Addr4").ToString <> "" Then
                        gStr &= " / " & DS.Tables("ACC_A").Rows(0)("Addr4").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0)("Addr4").ToString <> "" Then
                        gStr = DS.Tables("ACC_A").Rows(0)("Addr4").ToString
                    End If
                    If gStr <> "" And DS.Tables("ACC_A").Rows(0)("Addr6").ToString <> "" Then
                        gStr &= " / " & DS.Tables("ACC_A").Rows(0)("Addr6").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0)("Addr6").ToString <> "" Then
                        gStr = DS.Tables("ACC_A").Rows(0)("Addr6").ToString
                    End If
                    If gStr <> "" And DS.Tables("ACC_A").Rows(0)("Phone3").ToString <> "" Then
                        gStr &= " / " & DS.Tables("ACC_A").Rows(0)("Phone3").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0)("Phone3").ToString <> "" Then
                        gStr = DS.Tables("ACC_A").Rows(0)("Phone3").ToString
                    End If
                End If
                ' Cleared whether or not the account was found.
                DS.Tables("ACC_A").Clear()
            ElseIf NCustomer <> 0 And gStr = "" Then
                ' ACC_B is keyed by CCode and its address also includes Addr5.
                Read_To_DataSet("SELECT * FROM [ACC_B] Where [Code] = '" & Replace(CCode, "'", "''") & "'", "ACC_B", DS)
                If DS.Tables("ACC_B").Rows.Count > 0 Then
                    gStr = DS.Tables("ACC_B").Rows(0)("Addr3").ToString
                    If gStr <> "" And DS.Tables("ACC_B").Rows(0)("Addr4").ToString <> "" Then
                        gStr &= " / " & DS.Tables("ACC_B").Rows(0)("Addr4").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0)("Addr4").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0)("Addr4").ToString
                    End If
                    If gStr <> "" And DS.Tables("ACC_B").Rows(0)("Addr5").ToString <> "" Then
                        gStr &= " / " & DS.Tables("ACC_B").Rows(0)("Addr5").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0)("Addr5").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0)("Addr5").ToString
                    End If
                    If gStr <> "" And DS.Tables("ACC_B").Rows(0)("Addr6").ToString <> "" Then
                        gStr &= " / " & DS.Tables("ACC_B").Rows(0)("Addr6").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0)("Addr6").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0)("Addr6").ToString
                    End If
                    If gStr <> "" And DS.Tables("ACC_B").Rows(0)("Phone3").ToString <> "" Then
                        gStr &= " / " & DS.Tables("ACC_B").Rows(0)("Phone3").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0)("Phone3").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0)("Phone3").ToString
                    End If
                End If
                DS.Tables("ACC_B").Clear()
            End If
            ' A 40-point, two-line box for the address; C moves only when one is printed.
            If gStr <> "" Then
                sF.Alignment = StringAlignment.Center
                e.Graphics.DrawString(gStr, Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 265, 40), sF)
                C += 40
            End If
            If Users_EmpChk(93) = False Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C, 265, 1))
            End If
            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C, 50, 20))
            End If
            sF.Alignment = StringAlignment.Center
            e.Graphics.DrawString("إجمالي", FontB8, System.Drawing.Brushes.Black, New RectangleF(5, C, 50, 20), sF)
            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(55, C, 45, 20))
            End If
            sF.Alignment = StringAlignment.Center
            e.Graphics.DrawString("إفرادي", FontB8, System.Drawing.Brushes.Black, New RectangleF(55, C, 45, 20), sF)
            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(100, C, 30, 20))
            End If
            sF.Alignment = StringAlignment.Center
            e.Graphics.DrawString("كمية", FontB8, System.Drawing.Brushes.Black, New RectangleF(100, C, 30, 20), sF)
            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(130, C, 140, 20))
            End If
            sF.Alignment = StringAlignment.Center
            e.Graphics.DrawString("الصنف", FontB8, System.Drawing.Brushes.Black, New RectangleF(130, C, 140, 20), sF)
            ' Delivery headings sit at C, and lines start 20 points below.
            C += 20
        End If
        ' Rule under the headings when cells are not boxed.
        If Users_EmpChk(93) = False Then
            e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C, 265, 1))
        End If


        ' Prints the Stock_G lines loaded by Check_Temp_For_Printing (TypeE = '' lines ordered by
        ' Num); lines without a code are skipped.
        With DS.Tables("Stock_G")

            For X As Integer = 0 To DS.Tables("Stock_G").Rows.Count - 1

                If .Rows(X)("Code").ToString = "" Then Continue For

                ' Users_Check(20) prints the discounted unit price: UPrice 12 with Discount 25
                ' gives 12 - 3 = 9, rounded to Users_Digits.
                If Users_Check(20) Then
                    T_Total2 = Round(Val(.Rows(X)("UPrice").ToString) - Val(.Rows(X)("UPrice").ToString) * Val(.Rows(X)("Discount").ToString) / 100, Users_Digits)
                Else
                    T_Total2 = Round(Val(.Rows(X)("UPrice").ToString), Users_Digits)
                End If
                ' Line amount as stored in Total, rounded the same way.
                T_Total3 = Round(Val(.Rows(X)("Total").ToString), Users_Digits)

                ' Lines with Discount -1 and UPrice 0 are not printed.
                If Val(.Rows(X)("Discount").ToString) = -1 And Val(.Rows(X)("UPrice").ToString) = 0 Then
                    Continue For
                End If

                ' Users_Check(27) gives each line two rows, the item Name and below it the Stock_A
                ' NameE for the same Code, with 40-point cells instead of 20.
                If Users_Check(27) Then

                    C1 = 40
                    If Users_EmpChk(93) Then
                        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C, 50, C1))
                    End If
                    sF.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(CStr(T_Total3), Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 50, C1), sF)
                    If Users_EmpChk(93) Then
                        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(55, C, 45, C1))
                    End If
                    sF.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(CStr(T_Total2), Font8, System.Drawing.Brushes.Black, New RectangleF(55, C, 45, C1), sF)
                    If Users_EmpChk(93) Then
                        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(100, C, 30, C1))
                    End If
                    sF.Alignment = StringAlignment.Center
                    e.Graphics.DrawString(.Rows(X)("Qty").ToString, FontB8, System.Drawing.Brushes.Black, New RectangleF(100, C, 30, C1), sF)
                    If Users_EmpChk(93) Then
                        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(130, C, 140, C1))
                    End If
                    sF.Alignment = StringAlignment.Near
                    ' The Name gets only the top 20 points of the cell; NameE is drawn in the
                    ' lower 20.
                    e.Graphics.DrawString(.Rows(X)("Name").ToString, Font8, System.Drawing.Brushes.Black, New RectangleF(130, C, 140, 20), sF)

                    If DatabaseType = 0 Then
                        Adapt = New SqlDataAdapter("SELECT * FROM [Stock_A] Where [Code] = @Code", GSQLConnection)
                        Adapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(X)("Code").ToString)
                        Adapt.Fill(DS, "Stock_A")
                    ElseIf DatabaseType = 1 Then
                        AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_A] Where [Code] = ?", AccessConnection)
                        AAdapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(X)("Code").ToString)
                        AAdapt.Fill(DS, "Stock_A")
                    ElseIf DatabaseType = 2 Then
                        MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_A Where Code = @Code", MySQLConnection)
                        MAdapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(X)("Code").ToString)
                        MAdapt.Fill(DS, "Stock_A")
                    End If

                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        sF.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0)("NameE").ToString, Font8, System.Drawing.Brushes.Black, New RectangleF(130, C + 20, 140, 20), sF)

                    End If
                    ' Cleared so Rows(0) on the next line is that line's item.
                    DS.Tables("Stock_A").Clear()
                    ' Extra 20 points for the NameE row; the 20 below is added for every printed
                    ' line.
                    C += 20
                Else

                    C1 = 20
                    If Users_EmpChk(93) Then
                        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C, 50, C1))
                    End If
                    sF.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(CStr(T_Total3), Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 50, C1), sF)
                    If Users_EmpChk(93) Then
                        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(55, C, 45, C1))
                    End If
                    sF.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(CStr(T_Total2), Font8, System.Drawing.Brushes.Black, New RectangleF(55, C, 45, C1), sF)
                    If Users_EmpChk(93) Then
                        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(100, C, 30, C1))
                    End If
                    sF.Alignment = StringAlignment.Center
                    e.Graphics.DrawString(.Rows(X)("Qty").ToString, FontB8, System.Drawing.Brushes.Black, New RectangleF(100, C, 30, C1), sF)
                    If Users_EmpChk(93) Then
                        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(130, C, 140, C1))
                    End If
                    sF.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(.Rows(X)("Name").ToString, Font8, System.Drawing.Brushes.Black, New RectangleF(130, C, 140, 20), sF)

                End If

                C += 20

                ' Rule under each line when cells are not boxed.
                If Users_EmpChk(93) = False Then
                    e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C, 265, 1))
                End If

            Next

        End With

        ' The three totals are reset here for reuse as the three extra charges.
        T_Total1 = 0 : T_Total2 = 0 : T_Total3 = 0

        ' Extra charges apply to table orders always, and to take-away or delivery only when
        ' Users_ACC_T_Note5 or Note6 is set.
        If CodeInv = 8 Or (CodeInv = 9 And Users_ACC_T_Note5 <> "") Or (CodeInv = 10 And Users_ACC_T_Note6 <> "") Then  ' أجور إضافية

            ' A charge needs both a label (Note2 to Note4) and a value (NumDoc2 to NumDoc4). A
            ' value with '%' is a percentage of Total minus SolH, so '10%' with Total 50 and SolH
            ' 5 gives 4.5; a value without it is a fixed amount read by Val.
            If Users_ACC_T_Note2 <> "" And Users_ACC_T_NumDoc2 <> "" Then
                If Users_ACC_T_NumDoc2.IndexOf("%") = -1 Then
                    T_Total1 = Val(Users_ACC_T_NumDoc2)
                Else
                    T_Total1 = Round((Total - SolH) * (Val(Users_ACC_T_NumDoc2.Replace("%", ""))) / 100, Users_Digits)
                End If
            End If

            If Users_ACC_T_Note3 <> "" And Users_ACC_T_NumDoc3 <> "" Then
                If Users_ACC_T_NumDoc3.IndexOf("%") = -1 Then
                    T_Total2 = Val(Users_ACC_T_NumDoc3)
                Else
                    T_Total2 = Round((Total - SolH) * (Val(Users_ACC_T_NumDoc3.Replace("%", ""))) / 100, Users_Digits)
                End If
            End If

            If Users_ACC_T_Note4 <> "" And Users_ACC_T_NumDoc4 <> "" Then
                If Users_ACC_T_NumDoc4.IndexOf("%") = -1 Then
                    T_Total3 = Val(Users_ACC_T_NumDoc4)
                Else
                    T_Total3 = Round((Total - SolH) * (Val(Users_ACC_T_NumDoc4.Replace("%", ""))) / 100, Users_Digits)
                End If
            End If

        End If

        ' Totals block: Near alignment puts the labels on the right of their 205-point boxes and
        ' the values on the right of the 60-point boxes at x 5.
        sF.Alignment = StringAlignment.Near
        e.Graphics.DrawString("المجموع", Font8, System.Drawing.Brushes.Black, New RectangleF(65, C, 205, 20), sF)
        e.Graphics.DrawString(CStr(Total), Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 60, 20), sF)
        ' The discount shown is SolH plus Payment; the line is omitted when the sum is zero.
        gAmount = Round(SolH + Payment, Users_Digits)

        If gAmount <> 0 Then

            C += 20

            e.Graphics.DrawString("الحسم", Font8, System.Drawing.Brushes.Black, New RectangleF(65, C, 205, 20), sF)
            e.Graphics.DrawString(gAmount & "-", Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 60, 20), sF)

        End If

        ' Tax line: MVAT minus the three extra charges, labelled with the Users_ACC_T_Amount1
        ' percentage, or Amount5 and Amount6 for take-away and delivery without their own charges.
        ' MVAT 7.5 with charges of 4.5 prints 3.
        If CodeInv = 8 Then
            If MVAT - (T_Total1 + T_Total2 + T_Total3) <> 0 Then

                C += 20

                e.Graphics.DrawString("رسم إنفاق إستهلاكي " & CStr(Users_ACC_T_Amount1) & "%", Font8, System.Drawing.Brushes.Black, New RectangleF(65, C, 205, 20), sF)
                gStr = CStr(MVAT - (T_Total1 + T_Total2 + T_Total3))
                e.Graphics.DrawString(gStr, Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 60, 20), sF)

            End If
        ElseIf CodeInv = 9 And Users_ACC_T_Note5 = "" Then
            ' With Note5 empty no charges were computed, so the printed value equals MVAT.
            If MVAT <> 0 Then

                C += 20

                e.Graphics.DrawString("رسم إنفاق إستهلاكي " & CStr(Users_ACC_T_Amount5) & "%", Font8, System.Drawing.Brushes.Black, New RectangleF(65, C, 205, 20), sF)
                gStr = CStr(MVAT - (T_Total1 + T_Total2 + T_Total3))
                e.Graphics.DrawString(gStr, Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 60, 20), sF)

            End If
        ElseIf CodeInv = 9 And Users_ACC_T_Note5 <> "" Then
            If MVAT - (T_Total1 + T_Total2 + T_Total3) <> 0 Then

                C += 20

                e.Graphics.DrawString("رسم إنفاق إستهلاكي " & CStr(Users_ACC_T_Amount1) & "%", Font8, System.Drawing.Brushes.Black, New RectangleF(65, C, 205, 20), sF)
                gStr = CStr(MVAT - (T_Total1 + T_Total2 + T_Total3))
                e.Graphics.DrawString(gStr, Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 60, 20), sF)

            End If
        ElseIf CodeInv = 10 And Users_ACC_T_Note6 = "" Then
            If MVAT <> 0 Then

                C += 20

                e.Graphics.DrawString("رسم إنفاق إستهلاكي " & CStr(Users_ACC_T_Amount6) & "%", Font8, System.Drawing.Brushes.Black, New RectangleF(65, C, 205, 20), sF)
                gStr = CStr(MVAT - (T_Total1 + T_Total2 + T_Total3))
                e.Graphics.DrawString(gStr, Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 60, 20), sF)

            End If
        ElseIf CodeInv = 10 And Users_ACC_T_Note6 <> "" Then
            If MVAT - (T_Total1 + T_Total2 + T_Total3) <> 0 Then

                C += 20

                e.Graphics.DrawString("رسم إنفاق إستهلاكي " & CStr(Users_ACC_T_Amount1) & "%", Font8, System.Drawing.Brushes.Black, New RectangleF(65, C, 205, 20), sF)
                gStr = CStr(MVAT - (T_Total1 + T_Total2 + T_Total3))
                e.Graphics.DrawString(gStr, Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 60, 20), sF)

            End If
        End If

        ' Each extra charge is printed with its own label when it is nonzero.
        If T_Total1 <> 0 Then

            C += 20

            e.Graphics.DrawString(Users_ACC_T_Note2, Font8, System.Drawing.Brushes.Black, New RectangleF(65, C, 205, 20), sF)
            e.Graphics.DrawString(CStr(T_Total1), Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 60, 20), sF)

        End If

        If T_Total2 <> 0 Then

            C += 20

            e.Graphics.DrawString(Users_ACC_T_Note3, Font8, System.Drawing.Brushes.Black, New RectangleF(65, C, 205, 20), sF)
            e.Graphics.DrawString(T_Total2, Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 60, 20), sF)

        End If

        If T_Total3 <> 0 Then

            C += 20

            e.Graphics.DrawString(Users_ACC_T_Note4, Font8, System.Drawing.Brushes.Black, New RectangleF(65, C, 205, 20), sF)
            e.Graphics.DrawString(CStr(T_Total3), Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 60, 20), sF)

        End If

        ' A nonzero SolOther converts to True; it is printed with one label for tables and
        ' take-away and another for delivery, like 'Extra' and 'Delivery' in E2.
        If SolOther Then

            C += 20

            If CodeInv = 8 Or CodeInv = 9 Then
                e.Graphics.DrawString("خدمات إضافية", Font8, System.Drawing.Brushes.Black, New RectangleF(65, C, 205, 20), sF)
            Else
                e.Graphics.DrawString("أجور توصيل", Font8, System.Drawing.Brushes.Black, New RectangleF(65, C, 205, 20), sF)
            End If
            e.Graphics.DrawString(CStr(SolOther), Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 60, 20), sF)

        End If

        ' Grand total SolNet in a box, 20 points below the last charge line.
        e.Graphics.DrawString("المجموع النهائي", FontB10, System.Drawing.Brushes.Black, New RectangleF(65, C + 20, 205, 20), sF)
        sF.Alignment = StringAlignment.Center
        e.Graphics.DrawString(CStr(SolNet), FontB10, System.Drawing.Brushes.Black, New RectangleF(5, C + 20, 100, 20), sF)
        sF.Alignment = StringAlignment.Near
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C + 20, 100, 20))

        ' Received and change are the Temp Money2 and Money1 values printed as text.
        e.Graphics.DrawString("المقبوض", FontB8, System.Drawing.Brushes.Black, New RectangleF(65, C + 40, 205, 20), sF)
        e.Graphics.DrawString(t_Color, FontB8, System.Drawing.Brushes.Black, New RectangleF(5, C + 40, 60, 20), sF)
        e.Graphics.DrawString("الباقي", FontB8, System.Drawing.Brushes.Black, New RectangleF(65, C + 60, 205, 20), sF)
        e.Graphics.DrawString(t_Mensure, FontB8, System.Drawing.Brushes.Black, New RectangleF(5, C + 60, 60, 20), sF)
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(5, C + 80, 265, 1))

        ' Every printed receipt counts as a copy: CPay rises by one and is written back to
        ' Stock_F, so a second receipt for the record shows 2. Section and source tickets printed
        ' later in the same job show this new value.
        If NumRec <> 0 Then
            CPay += 1
            Data_UpDate("Stock_F", "[CPay] = " & CPay, " Where [Number] = " & NumRec)
        End If

        ' Send False puts a leading word before the copy count, as 'Order' does in E2.
        If Send = False Then
            sF.Alignment = StringAlignment.Near
            e.Graphics.DrawString("طلب " & CStr(CPay) & " نسخة / الرقم : " & PayTime, FontB8, System.Drawing.Brushes.Black, New RectangleF(5, C + 80, 265, 20), sF)
        Else
            sF.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CStr(CPay) & " نسخة / الرقم : " & PayTime, FontB8, System.Drawing.Brushes.Black, New RectangleF(5, C + 80, 265, 20), sF)
        End If
        sF.Alignment = StringAlignment.Center
        ' Current date, time and the record's UserName.
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & UserName
        e.Graphics.DrawString(gStr, FontB8, System.Drawing.Brushes.Black, New RectangleF(5, C + 100, 265, 20), sF)
        gStr = "* " & NumInv & " *"
        e.Graphics.DrawString(gStr, FontB8, System.Drawing.Brushes.Black, New RectangleF(5, C + 120, 265, 20), sF)

        ' Leaves room for the counter, timestamp and NumInv lines before the Note.
        C = C + 160

        If Note <> "" Then
            sF.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note, Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 265, 40), sF)
            C = C + 40
        End If

        sF.Alignment = StringAlignment.Center

        For X As Integer = 0 To 4
            If Users_ACC_T_Users_Footer(X) <> "" Then
                e.Graphics.DrawString("" & Users_ACC_T_Users_Footer(X), Font8, System.Drawing.Brushes.Black, New RectangleF(5, C, 265, 15), sF)
                C = C + 15
            End If
        Next

        e.HasMorePages = False

    End Sub

    ''' <summary>
    ''' English receipt with the data and rules of A2, laid out left to right with Description, Qty,
    ''' Price and Amount columns and amounts formatted to two decimals. Unlike A2 it prints the VAT
    ''' line for every CodeInv whenever MVAT minus the extra charges is nonzero, and it uses the
    ''' module-level i as its line counter.
    ''' </summary>
    Private Sub PrintPageHandler_E2(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        ' The three extra charges, the counterparts of T_Total1 to T_Total3 in A2.
        Dim SoltOth As Double, SoltOth2 As Double, SoltOth3 As Double
        Dim Font As Font, FontB As Font, Fontb2 As Font, FontE As Font
        ' Cell height of the current item line: 20, or 40 with the NameE row.
        Dim Height As Integer = 0
        ' Running vertical position in points.
        Dim txtMargin As Integer

        Font = New Font("Tahoma", 8)
        FontB = New Font("Tahoma", 8, FontStyle.Bold)
        Fontb2 = New Font("Tahoma", 14, FontStyle.Bold)
        FontE = New Font("Tahoma", 12, FontStyle.Bold)

        Dim sf As New StringFormat()
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center

        sf.Trimming = StringTrimming.EllipsisCharacter

        ' Logo.Png beside the executable is drawn at the top and pushes the text to 110.
        If System.IO.File.Exists(Application.StartupPath & "\Logo.Png") Then
            e.Graphics.DrawImage(System.Drawing.Image.FromFile(Application.StartupPath & "\Logo.Png"), 70, 5, 135, 100)
            txtMargin = 110
        Else
            txtMargin = 10
        End If

        sf.Alignment = StringAlignment.Center
        If Users_ACC_T_Users_Header(0) <> "" And txtMargin = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), Fontb2, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 265, 20), sf)
            txtMargin += 20
        End If

        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), Font, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 265, 15), sf)
            txtMargin += 15
        End If

        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), Font, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 265, 15), sf)
            txtMargin += 15
        End If

        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), Font, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 265, 15), sf)
            txtMargin += 15
        End If

        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), Font, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 265, 15), sf)
            txtMargin += 15
        End If

        ' Table layout as in A2, with English labels.
        If CodeInv = 8 Then
            sf.Alignment = StringAlignment.Near
            txtMargin += 10
            ' For tables the title shows Customer, the table number, not PayTime.
            e.Graphics.DrawString("No : " & Customer, Fontb2, System.Drawing.Brushes.Black, 20, txtMargin, sf)
            If PayE = "Cash" Then
                e.Graphics.DrawString("(CASH)", Font, System.Drawing.Brushes.Black, 220, txtMargin, sf)
            ElseIf PayE = "Credit" Then
                e.Graphics.DrawString("(CREDIT CARD)", Font, System.Drawing.Brushes.Black, 180, txtMargin, sf)
            ElseIf PayE = "Debit" Then
                e.Graphics.DrawString("(CREDIT)", Font, System.Drawing.Brushes.Black, 200, txtMargin, sf)
            End If


            If CCode <> "" Then
                txtMargin += 20
                sf.Alignment = StringAlignment.Near
                e.Graphics.DrawString("Persons Qty : " & CCode, Font, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 260, 20), sf)
            End If
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, txtMargin + 20, 265, 1))
            ' Pay is used as an ACC_B Number to print the VIP name.
            If Pay <> 0 Then
                Read_To_DataSet("SELECT * FROM [ACC_B] Where [Number] = " & Pay, "ACC_B", DS)
                If DS.Tables("ACC_B").Rows.Count > 0 Then
                    txtMargin += 20
                    sf.Alignment = StringAlignment.Center
                    e.Graphics.DrawString("Customer VIP : " & DS.Tables("ACC_B").Rows(0).Item("Name").ToString, FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 260, 20), sf)
                End If
                DS.Tables("ACC_B").Clear()
            End If

            ' Debit table orders print the account name SName.
            If PayE = "Debit" Then
                txtMargin += 20
                sf.Alignment = StringAlignment.Center
                e.Graphics.DrawString("Account : " & SName, FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 260, 20), sf)
            End If
            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Now.ToShortDateString, FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin + 20, 260, 30), sf)
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Waiter : " & SalesMan, Font, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin + 20, 260, 30), sf)

            ' Users_EmpChk(93) off draws a rule instead of boxed heading cells.
            If Not Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, txtMargin + 50, 265, 1))
            End If

            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, txtMargin + 50, 140, 20))
            End If
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Description", FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin + 50, 140, 20), sf)

            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, txtMargin + 50, 30, 20))
            End If
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Qty", FontB, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin + 50, 30, 20), sf)

            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, txtMargin + 50, 45, 20))
            End If
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Price", FontB, System.Drawing.Brushes.Black, New RectangleF(175, txtMargin + 50, 45, 20), sf)

            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, txtMargin + 50, 50, 20))
            End If
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Amount", FontB, System.Drawing.Brushes.Black, New RectangleF(220, txtMargin + 50, 50, 20), sf)

            ' Item lines start 70 points below the title line.
            txtMargin += 70
        ElseIf CodeInv = 9 Then 'TAKE
            If Users_Check(16) Then
                e.Graphics.DrawString("*** TAKE AWAY ***", Fontb2, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 265, 30), sf)
                txtMargin += 30
            End If
            sf.Alignment = StringAlignment.Near
            txtMargin += 10
            ' Take-away uses PayTime as its number.
            e.Graphics.DrawString("No : " & PayTime, Fontb2, System.Drawing.Brushes.Black, 20, txtMargin, sf)
            If PayE = "Cash" Then
                e.Graphics.DrawString("(CASH)", Font, System.Drawing.Brushes.Black, 220, txtMargin, sf)
            ElseIf PayE = "Credit" Then
                e.Graphics.DrawString("(CREDIT CARD)", Font, System.Drawing.Brushes.Black, 180, txtMargin, sf)
            ElseIf PayE = "Debit" Then
                e.Graphics.DrawString("(CREDIT)", Font, System.Drawing.Brushes.Black, 200, txtMargin, sf)
            End If

            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, txtMargin + 20, 265, 1))
            ' The customer line uses the Near alignment set above.
            e.Graphics.DrawString("Customer : " & Customer, FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin + 20, 260, 30), sf)

            If Not Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, txtMargin + 50, 265, 1))
            End If

            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, txtMargin + 50, 140, 20))
            End If
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Description", FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin + 50, 140, 20), sf)

            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, txtMargin + 50, 30, 20))
            End If
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Qty", FontB, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin + 50, 30, 20), sf)

            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, txtMargin + 50, 45, 20))
            End If
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Price", FontB, System.Drawing.Brushes.Black, New RectangleF(175, txtMargin + 50, 45, 20), sf)

            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, txtMargin + 50, 50, 20))
            End If
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Amount", FontB, System.Drawing.Brushes.Black, New RectangleF(220, txtMargin + 50, 50, 20), sf)
            txtMargin += 70

        ElseIf CodeInv = 10 Then 'DELIVERY
            If Users_Check(16) Then
                e.Graphics.DrawString("*** DELIVERY ***", Fontb2, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 265, 30), sf)
                txtMargin += 30
            End If
            sf.Alignment = StringAlignment.Near
            txtMargin += 10
            e.Graphics.DrawString("No : " & PayTime, Fontb2, System.Drawing.Brushes.Black, 20, txtMargin, sf)
            If PayE = "Cash" Then
                e.Graphics.DrawString("(CASH)", Font, System.Drawing.Brushes.Black, 220, txtMargin, sf)
            ElseIf PayE = "Credit" Then
                e.Graphics.DrawString("(CREDIT CARD)", Font, System.Drawing.Brushes.Black, 180, txtMargin, sf)
            ElseIf PayE = "Debit" Then
                e.Graphics.DrawString("(CREDIT)", Font, System.Drawing.Brushes.Black, 200, txtMargin, sf)
            End If

            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, txtMargin + 20, 265, 1))
            e.Graphics.DrawString("Customer : " & Customer, FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin + 20, 260, 30), sf)
            txtMargin += 50
            ' The Note serves as the address when set; otherwise ACC_A for debit orders or ACC_B
            ' when NCustomer is set, joined with ' / ' as in A2.
            gStr = Note
            If PayE = "Debit" And gStr = "" Then
                Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "'", "ACC_A", DS)
                If DS.Tables("ACC_A").Rows.Count > 0 Then
                    gStr = DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString
                    If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString <> "" Then
                        gStr = DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString
                    End If
                    If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Addr6").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr6").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Addr6").ToString <> "" Then
                        gStr = DS.Tables("ACC_A").Rows(0).Item("Addr6").ToString
                    End If
                    If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString <> "" Then
                        gStr = DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString
                    End If
                End If
                DS.Tables("ACC_A").Clear()
            ElseIf NCustomer <> 0 And gStr = "" Then
                Read_To_DataSet("SELECT * FROM [ACC_B] Where [Code] = '" & Replace(CCode, "'", "''") & "'", "ACC_B", DS)
                If DS.Tables("ACC_B").Rows.Count > 0 Then
                    gStr = DS.Tables("ACC_B").Rows(0).Item("Addr3").ToString
                    If gStr <> "" And DS.Tables("ACC_B").Rows(0).Item("Addr4").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0).Item("Addr4").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0).Item("Addr4").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0).Item("Addr4").ToString
                    End If
                    If gStr <> "" And DS.Tables("ACC_B").Rows(0).Item("Addr5").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0).Item("Addr5").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0).Item("Addr5").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0).Item("Addr5").ToString
                    End If
                    If gStr <> "" And DS.Tables("ACC_B").Rows(0).Item("Addr6").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0).Item("Addr6").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0).Item("Addr6").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0).Item("Addr6").ToString
                    End If
                    If gStr <> "" And DS.Tables("ACC_B").Rows(0).Item("Phone3").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0).Item("Phone3").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0).Item("Phone3").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0).Item("Phone3").ToString
                    End If
                End If
                DS.Tables("ACC_B").Clear()
            End If
            ' A 40-point box for the address, printed only when one was found.
            If gStr <> "" Then
                sf.Alignment = StringAlignment.Center
                e.Graphics.DrawString(gStr, Font, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 265, 40), sf)
                txtMargin = txtMargin + 40
            End If


            If Not Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, txtMargin, 265, 1))
            End If

            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, txtMargin, 140, 20))
            End If
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Description", FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 140, 20), sf)

            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, txtMargin, 30, 20))
            End If
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Qty", FontB, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin, 30, 20), sf)

            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, txtMargin, 45, 20))
            End If
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Price", FontB, System.Drawing.Brushes.Black, New RectangleF(175, txtMargin, 45, 20), sf)

            If Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, txtMargin, 50, 20))
            End If
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Amount", FontB, System.Drawing.Brushes.Black, New RectangleF(220, txtMargin, 50, 20), sf)
            txtMargin += 20
        End If

        ' Rule under the headings when cells are not boxed.
        If Not Users_EmpChk(93) Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, txtMargin, 265, 1))
        End If

        ' GPrice and GAmount hold one line's unit price and amount; GAmount is reused below for
        ' the discount.
        Dim GPrice As Double, GAmount As Double, QList As DataTable

        QList = DS.Tables("Stock_G")
        ' The loop counter is the module-level i; the footer loop below reuses it too.
        For i = 0 To DS.Tables("Stock_G").Rows.Count - 1
            ' Lines without a code are skipped.
            If QList.Rows(i).Item("Code").ToString <> "" Then
                ' Users_Check(20) prints the discounted unit price, as in A2.
                If Users_Check(20) Then
                    GPrice = Math.Round(Val(QList.Rows(i).Item("UPrice").ToString) - (Val(QList.Rows(i).Item("UPrice").ToString) * Val(QList.Rows(i).Item("Discount").ToString) / 100), Users_Digits)
                Else
                    GPrice = Math.Round(Val(QList.Rows(i).Item("UPrice").ToString), Users_Digits)
                End If
                GAmount = Math.Round(Val(QList.Rows(i).Item("Total").ToString), Users_Digits)
                ' The empty Then branch skips lines with Discount -1 and UPrice 0.
                If Val(QList.Rows(i).Item("Discount").ToString) = -1 And Val(QList.Rows(i).Item("UPrice").ToString) = 0 Then
                Else
                    ' Users_Check(27) adds the Stock_A NameE row under the name, with 40-point
                    ' cells.
                    If Users_Check(27) Then
                        Height = 40

                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, txtMargin, 140, Height))
                        End If
                        sf.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(QList.Rows(i).Item("Name").ToString, Font, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 140, 20), sf)

                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, txtMargin, 30, Height))
                        End If
                        sf.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(QList.Rows(i).Item("Qty").ToString, FontB, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin, 30, Height), sf)

                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, txtMargin, 45, Height))
                        End If
                        sf.Alignment = StringAlignment.Far
                        ' Amounts are formatted to two decimals, so 9 prints 9.00.
                        e.Graphics.DrawString(Format(GPrice, "0.00"), Font, System.Drawing.Brushes.Black, New RectangleF(175, txtMargin, 45, Height), sf)

                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, txtMargin, 50, Height))
                        End If
                        sf.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(Format(GAmount, "0.00"), Font, System.Drawing.Brushes.Black, New RectangleF(220, txtMargin, 50, Height), sf)

                        If DatabaseType = 0 Then
                            Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_A] Where [Code] = @Code", GSQLConnection)
                            Adapt.SelectCommand.Parameters.AddWithValue("@Code", QList.Rows(i).Item("Code").ToString)
                            Adapt.Fill(DS, "Stock_A")
                        ElseIf DatabaseType = 1 Then
                            AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_A] Where [Code] = ?", AccessConnection)
                            ' OleDb binds by position, so the '?' name is only a label.
                            AAdapt.SelectCommand.Parameters.AddWithValue("?", QList.Rows(i).Item("Code").ToString)
                            AAdapt.Fill(DS, "Stock_A")
                        ElseIf DatabaseType = 2 Then
                            MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Stock_A Where Code = @Code", MySQLConnection)
                            MAdapt.SelectCommand.Parameters.AddWithValue("@Code", QList.Rows(i).Item("Code").ToString)
                            MAdapt.Fill(DS, "Stock_A")
                        End If

                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            sf.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0).Item("NameE").ToString, Font, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin + 20, 140, 20), sf)
                        End If
                        DS.Tables("Stock_A").Clear()
                        ' The NameE row adds 20 points; the next 20 are added for every printed
                        ' line.
                        txtMargin += 20
                    Else
                        Height = 20

                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, txtMargin, 140, Height))
                        End If
                        sf.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(QList.Rows(i).Item("Name").ToString, Font, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 140, 20), sf)

                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, txtMargin, 30, Height))
                        End If
                        sf.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(QList.Rows(i).Item("Qty").ToString, FontB, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin, 30, Height), sf)

                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, txtMargin, 45, Height))
                        End If
                        sf.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(Format(GPrice, "0.00"), Font, System.Drawing.Brushes.Black, New RectangleF(175, txtMargin, 45, Height), sf)

                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, txtMargin, 50, Height))
                        End If
                        sf.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(Format(GAmount, "0.00"), Font, System.Drawing.Brushes.Black, New RectangleF(220, txtMargin, 50, Height), sf)

                    End If
                    txtMargin += 20
                End If
            End If
            ' Drawn for every row, printed or skipped; a skipped row does not move txtMargin, so
            ' its rule falls on the previous one.
            If Not Users_EmpChk(93) Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, txtMargin, 265, 1))
            End If
        Next

        ' Only the local reference is released; the table stays in DS.
        QList = Nothing

        SoltOth = 0
        SoltOth2 = 0
        SoltOth3 = 0

        ' Extra charges, computed as in A2: a '%' value is a share of Total minus SolH, anything
        ' else a fixed amount.
        If CodeInv = 8 Or (CodeInv = 9 And Users_ACC_T_Note5 <> "") Or (CodeInv = 10 And Users_ACC_T_Note6 <> "") Then
            If Users_ACC_T_Note2 <> "" And Users_ACC_T_NumDoc2 <> "" Then
                If Users_ACC_T_NumDoc2.IndexOf("%") = -1 Then
                    SoltOth = Val(Users_ACC_T_NumDoc2)
                Else
                    SoltOth = Math.Round(((Total - SolH) * Val(Users_ACC_T_NumDoc2.Replace("%", "")) / 100), Users_Digits)
                End If
            End If
            If Users_ACC_T_Note3 <> "" And Users_ACC_T_NumDoc3 <> "" Then
                If Users_ACC_T_NumDoc3.IndexOf("%") = -1 Then
                    SoltOth2 = Val(Users_ACC_T_NumDoc3)
                Else
                    SoltOth2 = Math.Round(((Total - SolH) * Val(Users_ACC_T_NumDoc3.Replace("%", "")) / 100), Users_Digits)
                End If
            End If
            If Users_ACC_T_Note4 <> "" And Users_ACC_T_NumDoc4 <> "" Then
                If Users_ACC_T_NumDoc4.IndexOf("%") = -1 Then
                    SoltOth3 = Val(Users_ACC_T_NumDoc4)
                Else
                    SoltOth3 = Math.Round(((Total - SolH) * Val(Users_ACC_T_NumDoc4.Replace("%", "")) / 100), Users_Digits)
                End If
            End If
        End If

        ' Totals block: labels on the left in 140-point boxes, values right-aligned in 125-point
        ' boxes from x 145.
        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Sub Total", FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 140, 20), sf)

        sf.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Total, "0.00"), FontB, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin, 125, 20), sf)

        ' The discount shown is SolH plus Payment, omitted when zero.
        GAmount = Math.Round(SolH + Payment, Users_Digits)
        If GAmount <> 0 Then
            txtMargin += 20
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Discount", FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 140, 20), sf)

            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(GAmount, "0.00") & "-", FontB, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin, 125, 20), sf)
        End If
        ' VAT is MVAT minus the extra charges, printed for every CodeInv when nonzero.
        If Not (MVAT - (SoltOth + SoltOth2 + SoltOth3)) = 0 Then
            txtMargin += 20
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("VAT", FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 140, 20), sf)

            gStr = Format(MVAT - (SoltOth + SoltOth2 + SoltOth3), "0.00")
            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString(gStr, FontB, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin, 125, 20), sf)
        End If
        If SoltOth <> 0 Then
            txtMargin += 20
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString(Users_ACC_T_Note2, FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 140, 20), sf)

            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(SoltOth, "0.00"), FontB, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin, 125, 20), sf)
        End If
        If SoltOth2 <> 0 Then
            txtMargin += 20
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString(Users_ACC_T_Note3, FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 140, 20), sf)

            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(SoltOth2, "0.00"), FontB, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin, 125, 20), sf)
        End If

        If SoltOth3 <> 0 Then
            txtMargin += 20
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString(Users_ACC_T_Note4, FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 140, 20), sf)

            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(SoltOth3, "0.00"), FontB, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin, 125, 20), sf)
        End If
        ' The extra-service or delivery charge, labelled by CodeInv.
        If SolOther <> 0 Then
            txtMargin += 20
            sf.Alignment = StringAlignment.Near
            If CodeInv = 8 Or CodeInv = 9 Then
                e.Graphics.DrawString("Extra", FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 140, 20), sf)
            Else
                e.Graphics.DrawString("Delivery", FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 140, 20), sf)
            End If

            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(SolOther, "0.00"), FontB, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin, 125, 20), sf)
        End If
        ' Balance is the grand total SolNet.
        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Balance", FontE, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin + 20, 140, 20), sf)

        sf.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(SolNet, "0.00"), FontE, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin + 20, 125, 20), sf)

        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Payment", FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin + 40, 140, 20), sf)

        sf.Alignment = StringAlignment.Far
        ' Val turns the stored text back into a number so it can be formatted; '5.5' prints as
        ' 5.50.
        e.Graphics.DrawString(Format(Val(t_Color), "0.00"), FontB, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin + 40, 125, 20), sf)

        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Change", FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin + 60, 140, 20), sf)

        sf.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Val(t_Mensure), "0.00"), FontB, System.Drawing.Brushes.Black, New RectangleF(145, txtMargin + 60, 125, 20), sf)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, txtMargin + 80, 265, 1))

        ' Each receipt raises the copy counter by one and writes it back to Stock_F.
        If NumRec <> 0 Then
            CPay += 1
            Data_UpDate("Stock_F", "[CPay] = " & CPay, " Where [Number] = " & NumRec)
        End If

        ' Send False adds 'Order' before the copy count.
        If Not Send Then
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Order " & CPay & " Copy / No. " & PayTime, FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin + 80, 265, 20), sf)
        Else
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " Copy / No. " & PayTime, FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin + 80, 265, 20), sf)
        End If


        sf.Alignment = StringAlignment.Center

        ' Current date, time and the record's UserName, then NumInv between asterisks.
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & UserName

        e.Graphics.DrawString(gStr, FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin + 100, 265, 20), sf)

        gStr = "* " & NumInv & " *"
        e.Graphics.DrawString(gStr, FontB, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin + 120, 265, 20), sf)

        ' Leaves room for the counter, timestamp and NumInv lines before the Note.
        txtMargin += 160

        sf.Alignment = StringAlignment.Center
        If Note <> "" Then
            e.Graphics.DrawString(Note, Font, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 265, 40), sf)
            txtMargin += 40
        End If

        sf.Alignment = StringAlignment.Center
        For i = 0 To 4
            If Users_ACC_T_Users_Footer(i) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(i), Font, System.Drawing.Brushes.Black, New RectangleF(5, txtMargin, 265, 15), sf)
                txtMargin += 15
            End If
        Next

        e.HasMorePages = False

    End Sub


    ''' <summary>
    ''' Arabic section ticket for Section. It reloads the record's Stock_G lines, prints those of
    ''' this section not yet printed, marks them 'P' in the database, and ends with the other
    ''' sections listed in Sections. Check_Temp_For_Printing prints it once per section, so the
    ''' marks keep a line from appearing on a later ticket for the same record.
    ''' </summary>
    Private Sub PrintPageHandler_A3(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
            ' Name, bold, title and line fonts; the 10-point bold one is used for the line rows.
            Dim Namefont, Codefont, CodefontT, CodefontTT As Font
            Dim Variantf As String
            Dim IndexF As Integer
            ' TQ sums the printed quantities; w walks the lines and z the Stock_C rows of a TypeE
            ' 'X' line.
            Dim w, x, z As Integer : Dim TQ As Double
            ' Variantf holds the previous line's Color, starting at the sentinel 'First'.
            TQ = 0 : IndexF = 0 : Variantf = "First"
            Namefont = New Font("Tahoma", 8) : Codefont = New Font("Tahoma", 8, FontStyle.Bold) : CodefontT = New Font("Tahoma", 14, FontStyle.Bold) : CodefontTT = New Font("Tahoma", 10, FontStyle.Bold)
            Dim sf As New StringFormat
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            sf.Trimming = StringTrimming.EllipsisCharacter
            sf.FormatFlags = StringFormatFlags.DirectionRightToLeft
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), CodefontT, Brushes.Black, New RectangleF(5, 60, 265, 20), sf)
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), Namefont, Brushes.Black, New RectangleF(5, 80, 265, 15), sf)
            ' Continuation marker: when any line of this section in the currently loaded Stock_G
            ' already has Serial 'P' or 'PP', part of the section was printed before and the title
            ' gets an Arabic suffix, the one E3 prints as ' - Completion'. This test runs before
            ' the reload below.
            gStr1 = ""
            For x = 0 To DS.Tables("Stock_G").Rows.Count - 1
                If DS.Tables("Stock_G").Rows(x)("Mensure").ToString() = Section And (DS.Tables("Stock_G").Rows(x)("Serial").ToString() = "P" Or DS.Tables("Stock_G").Rows(x)("Serial").ToString() = "PP") Then : gStr1 = " - تتمة" : Exit For : End If
            Next
            ' Tables show the table number, persons, section and waiter; take-away and delivery
            ' show the banner, number, section and customer.
            If CodeInv = 8 Then
            sf.Alignment = StringAlignment.Near : e.Graphics.DrawString("طاولة رقم : " & Customer & gStr1, CodefontT, Brushes.Black, 265, 100, sf)
            If CCode <> "" Then : sf.Alignment = StringAlignment.Far : e.Graphics.DrawString("عدد الأشخاص : " & CCode, Namefont, Brushes.Black, New RectangleF(5, 110, 260, 20), sf) : End If
            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 130, 265, 1))
            e.Graphics.DrawString("*" & Section & "*", Codefont, Brushes.Black, New RectangleF(5, 130, 260, 30), sf)
            sf.Alignment = StringAlignment.Near : e.Graphics.DrawString("إسم المضيف : " & SalesMan, Codefont, Brushes.Black, New RectangleF(5, 130, 260, 30), sf)
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 50, 20)) : sf.Alignment = StringAlignment.Center : e.Graphics.DrawString("الكمية", Codefont, Brushes.Black, New RectangleF(5, 160, 50, 20), sf)
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, 160, 215, 20)) : sf.Alignment = StringAlignment.Center : e.Graphics.DrawString("الصنف", Codefont, Brushes.Black, New RectangleF(55, 160, 215, 20), sf)
            ' Line rows start at 180 for tables and at 210 for take-away and delivery, which carry
            ' a banner row and a customer line.
            i = 180
        ElseIf CodeInv = 9 Then
                If Users_Check(16) = True Then : e.Graphics.DrawString("*** سفري ***", CodefontT, Brushes.Black, New RectangleF(5, 95, 265, 30), sf) : End If
                sf.Alignment = StringAlignment.Near : e.Graphics.DrawString("طلب رقم : " & PayTime & gStr1, CodefontT, Brushes.Black, 265, 130, sf) : sf.Alignment = StringAlignment.Far : e.Graphics.DrawString("* " & Section & " *", Codefont, Brushes.Black, New RectangleF(5, 140, 260, 20), sf)
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1)) : sf.Alignment = StringAlignment.Near : e.Graphics.DrawString("إسم الزبون : " & Customer, Codefont, Brushes.Black, New RectangleF(5, 160, 260, 30), sf)
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 50, 20)) : sf.Alignment = StringAlignment.Center : e.Graphics.DrawString("الكمية", Codefont, Brushes.Black, New RectangleF(5, 190, 50, 20), sf)
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, 190, 215, 20)) : sf.Alignment = StringAlignment.Center : e.Graphics.DrawString("الصنف", Codefont, Brushes.Black, New RectangleF(55, 190, 215, 20), sf) : i = 210
            ElseIf CodeInv = 10 Then
                If Users_Check(16) = True Then : e.Graphics.DrawString("*** توصيل ***", CodefontT, Brushes.Black, New RectangleF(5, 95, 265, 30), sf) : End If
                sf.Alignment = StringAlignment.Near : e.Graphics.DrawString("طلب رقم : " & PayTime & gStr1, CodefontT, Brushes.Black, 265, 130, sf) : sf.Alignment = StringAlignment.Far : e.Graphics.DrawString("* " & Section & " *", Codefont, Brushes.Black, New RectangleF(5, 140, 260, 20), sf)
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1)) : sf.Alignment = StringAlignment.Near : e.Graphics.DrawString("إسم الزبون : " & Customer, Codefont, Brushes.Black, New RectangleF(5, 160, 260, 30), sf)
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 50, 20)) : sf.Alignment = StringAlignment.Center : e.Graphics.DrawString("الكمية", Codefont, Brushes.Black, New RectangleF(5, 190, 50, 20), sf)
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, 190, 215, 20)) : sf.Alignment = StringAlignment.Center : e.Graphics.DrawString("الصنف", Codefont, Brushes.Black, New RectangleF(55, 190, 215, 20), sf) : i = 210
        End If
            ' Reloaded without the TypeE filter and ordered by Color, so lines of one Color print
            ' together; the old rows are cleared first because Fill appends.
            DS.Tables("Stock_G").Clear()
            If DatabaseType = 0 Then
                Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " Order By [Color]", GSQLConnection)
                Adapt.Fill(DS, "Stock_G")
            ElseIf DatabaseType = 1 Then
                AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " Order By [Color]", AccessConnection)
                AAdapt.Fill(DS, "Stock_G")
            ElseIf DatabaseType = 2 Then
                MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_G Where Number = " & NumRec & " Order By Color", MySQLConnection)
                MAdapt.Fill(DS, "Stock_G")
            End If
            With DS.Tables("Stock_G")
            For w = 0 To .Rows.Count - 1
                ' Gathered lines with TypeE 'X' are not printed; they are marked through the TypeE
                ' 'X' line whose Stock_C rows name their NumCode.
                If .Rows(w)("TypeE").ToString = "X" And .Rows(w)("Gather").ToString Then : Continue For : End If
                ' A line prints when it has a code, its Mensure is this section, and its Serial is
                ' neither 'P' nor 'PP'.
                If .Rows(w)("Code").ToString <> "" And .Rows(w)("Mensure").ToString = Section And .Rows(w)("Serial").ToString <> "P" And .Rows(w)("Serial").ToString <> "PP" Then
                ' A change of Color adds a 10-point gap between groups; the 'First' sentinel keeps
                ' the gap off the first group.
                If .Rows(w)("Color").ToString <> Variantf Then
                    If Variantf <> "First" Then : i += 10 : End If : Variantf = .Rows(w)("Color").ToString
                End If
                ' Marks the line 'P' in the database by record Number and line Num, so the next
                ' Fill_Sections and tickets skip it; the in-memory row keeps its old Serial.
                Data_UpDate("Stock_G", "[Serial] = 'P'", " Where [Number] = " & NumRec & " And [Num] = " & .Rows(w)("Num").ToString)
                ' For a TypeE 'X' line, the Stock_C rows with its Code supply Numbers, and every
                ' gathered line of the record whose NumCode equals one of them is marked 'P' as
                ' well.
                If .Rows(w)("TypeE").ToString = "X" Then
                    If DatabaseType = 0 Then
                        Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_C] Where [Code] = @Code", GSQLConnection)
                        Adapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(w)("Code").ToString)
                        Adapt.Fill(DS, "Stock_C")
                    ElseIf DatabaseType = 1 Then
                        AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_C] Where [Code] = ?", AccessConnection)
                        AAdapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(w)("Code").ToString)
                        AAdapt.Fill(DS, "Stock_C")
                    ElseIf DatabaseType = 2 Then
                        MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_C Where Code = @Code", MySQLConnection)
                        MAdapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(w)("Code").ToString)
                        MAdapt.Fill(DS, "Stock_C")
                    End If
                    For z = 0 To DS.Tables("Stock_C").Rows.Count - 1 'Stock_C
                        If DatabaseType = 0 Then
                            ' The SQL Server path compares Gather with the text 'True'; the OleDb
                            ' and MySQL paths use the literal True.
                            Data_UpDate("Stock_G", "[Serial] = 'P'", " Where [Number] = " & NumRec & " And [Gather] = 'True' And [NumCode] = " & DS.Tables("Stock_C").Rows(z)("Number").ToString)
                        Else
                            Data_UpDate("Stock_G", "[Serial] = 'P'", " Where [Number] = " & NumRec & " And [Gather] = True And [NumCode] = " & DS.Tables("Stock_C").Rows(z)("Number").ToString)
                        End If
                    Next z
                    ' Cleared so the next TypeE 'X' line gets only its own Stock_C rows.
                    DS.Tables("Stock_C").Clear()
                    End If
                ' Quantity total for the last row; Val of empty text adds 0.
                TQ += Val(.Rows(w)("Qty").ToString)
                If Users_Check(27) = True Then
                    ' With Users_Check(27) a row is 60 points, or 90 with a Note, to fit the NameE
                    ' row; otherwise 30, or 60 with a Note.
                    If .Rows(w)("Note").ToString <> "" Then : IndexF = 90 : Else : IndexF = 60 : End If
                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, IndexF)) : sf.Alignment = StringAlignment.Center : e.Graphics.DrawString(.Rows(w)("Qty").ToString, CodefontTT, Brushes.Black, New RectangleF(5, i, 50, IndexF), sf)
                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, IndexF)) : sf.Alignment = StringAlignment.Near
                    ' TypeE 'X' lines are shown between asterisks.
                    If .Rows(w)("TypeE").ToString = "X" Then : e.Graphics.DrawString("* " & .Rows(w)("Name").ToString & " *", CodefontTT, Brushes.Black, New RectangleF(55, i, 215, 30), sf) : Else : e.Graphics.DrawString(.Rows(w)("Name").ToString, CodefontTT, Brushes.Black, New RectangleF(55, i, 215, 30), sf) : End If
                    If DatabaseType = 0 Then
                        Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_A] Where [Code] = @Code", GSQLConnection)
                        Adapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(w)("Code").ToString)
                        Adapt.Fill(DS, "Stock_A")
                    ElseIf DatabaseType = 1 Then
                        AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_A] Where [Code] = ?", AccessConnection)
                        AAdapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(w)("Code").ToString)
                        AAdapt.Fill(DS, "Stock_A")
                    ElseIf DatabaseType = 2 Then
                        MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_A Where Code = @Code", MySQLConnection)
                        MAdapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(w)("Code").ToString)
                        MAdapt.Fill(DS, "Stock_A")
                    End If
                    ' NameE of the item goes in the second 30-point band of the cell.
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        sf.Alignment = StringAlignment.Far : e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0)("NameE").ToString, CodefontTT, Brushes.Black, New RectangleF(55, i + 30, 215, 30), sf)
                    End If
                    ' i moves 30 for the NameE band, 30 more when a Note is drawn, and 30 for
                    ' every line at the end.
                    DS.Tables("Stock_A").Clear() : i += 30
                    If .Rows(w)("Note").ToString <> "" Then
                        sf.Alignment = StringAlignment.Near : e.Graphics.DrawString(.Rows(w)("Note").ToString, CodefontTT, Brushes.Black, New RectangleF(55, i + 30, 215, 30), sf) : i += 30
                    End If
                Else
                    ' Without Users_Check(27): 30-point rows, 60 with a Note.
                    If .Rows(w)("Note").ToString <> "" Then : IndexF = 60 : Else : IndexF = 30 : End If
                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, IndexF)) : sf.Alignment = StringAlignment.Center : e.Graphics.DrawString(.Rows(w)("Qty").ToString, CodefontTT, Brushes.Black, New RectangleF(5, i, 50, IndexF), sf)
                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, IndexF)) : sf.Alignment = StringAlignment.Near
                    If .Rows(w)("TypeE").ToString = "X" Then : e.Graphics.DrawString("* " & .Rows(w)("Name").ToString & " *", CodefontTT, Brushes.Black, New RectangleF(55, i, 215, 30), sf) : Else : e.Graphics.DrawString(.Rows(w)("Name").ToString, CodefontTT, Brushes.Black, New RectangleF(55, i, 215, 30), sf) : End If
                    If .Rows(w)("Note").ToString <> "" Then
                        sf.Alignment = StringAlignment.Near : e.Graphics.DrawString(.Rows(w)("Note").ToString, CodefontTT, Brushes.Black, New RectangleF(55, i + 30, 215, 30), sf) : i += 30
                    End If
                End If
                i += 30
                End If
            Next w
            End With
        ' Total quantity under the quantity column, on the same row as the copy line.
        sf.Alignment = StringAlignment.Center : e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, 20)) : e.Graphics.DrawString(TQ, Codefont, Brushes.Black, New RectangleF(5, i, 50, 20), sf)
        ' CPay is the value loaded or raised by the receipt in this job; tickets do not change it.
        If Send = False Then
            sf.Alignment = StringAlignment.Near : e.Graphics.DrawString("طلب " & CPay & " نسخة / الرقم : " & PayTime, Codefont, Brushes.Black, New RectangleF(5, i, 265, 20), sf)
        Else
            sf.Alignment = StringAlignment.Near : e.Graphics.DrawString(CPay & " نسخة / الرقم : " & PayTime, Codefont, Brushes.Black, New RectangleF(5, i, 265, 20), sf)
        End If
        sf.Alignment = StringAlignment.Center
        ' Current date, time and the record's UserName.
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & UserName : e.Graphics.DrawString(gStr, Codefont, Brushes.Black, New RectangleF(5, i + 20, 265, 20), sf)
        ' The Note takes a 40-point box and pushes the next line down by 40.
        If Note <> "" Then : sf.Alignment = StringAlignment.Center : e.Graphics.DrawString(Note, Namefont, Brushes.Black, New RectangleF(5, i + 40, 265, 40), sf) : i += 40 : End If
        ' Lists the other sections of this job: with Sections holding Grill, Bar and Dessert and
        ' Section Bar, it lists Grill and Dessert between asterisks, as E3 prints '* Also Grill -
        ' Dessert *'. An empty result prints nothing.
        gStr = ""
        For w = 0 To Sections.Items.Count - 1
            If Sections.Items(w) <> Section Then
                If gStr = "" Then : gStr = "* يوجد " & Sections.Items(w) : Else : gStr = gStr & " - " & Sections.Items(w) : End If
            End If
        Next
        If gStr <> "" Then : gStr = gStr & " *" : e.Graphics.DrawString(gStr, Codefont, Brushes.Black, New RectangleF(5, i + 40, 265, 20), sf) : End If
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' English section ticket with A3's selection and marking rules. Each row shows the item Code
    ''' and Name in a 215-point Description cell and the quantity on the right, and the list of
    ''' other sections starts with 'Also'.
    ''' </summary>
    Private Sub PrintPageHandler_E3(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim hFont As Font
        Dim hFont_1 As Font
        Dim hFont_2 As Font
        Dim hFont_3 As Font

        ' N_Pay sums the printed quantities.
        Dim N_Pay As Double = 0
        Dim H As Integer = 0
        ' Previous line's Color, starting at the sentinel 'First'.
        Dim OldType As String = "First"
        hFont = New Font("Tahoma", 8)
        hFont_1 = New Font("Tahoma", 8, FontStyle.Bold)
        hFont_2 = New Font("Tahoma", 14, FontStyle.Bold)
        hFont_3 = New Font("Tahoma", 10, FontStyle.Bold)

        'Printing Param
        Dim format As StringFormat = New StringFormat()
        format.Alignment = StringAlignment.Center
        format.LineAlignment = StringAlignment.Center
        format.Trimming = StringTrimming.EllipsisCharacter
        Dim k As Integer

        ' Continuation suffix when a line of this section in the loaded Stock_G already has Serial
        ' 'P' or 'PP'; tested before the reload.
        gStr1 = ""
        For k = 0 To DS.Tables("Stock_G").Rows.Count - 1
            If DS.Tables("Stock_G").Rows(k).Item("Mensure").ToString = Section And (DS.Tables("Stock_G").Rows(k).Item("Serial").ToString = "P" Or DS.Tables("Stock_G").Rows(k).Item("Serial").ToString = "PP") Then
                gStr1 = " - Completion"
                Exit For
            End If
        Next

        format.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), hFont_2, Brushes.Black, New RectangleF(5, 60, 265, 20), format)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), hFont, Brushes.Black, New RectangleF(5, 80, 265, 15), format)

        If CodeInv = 8 Then
            format.Alignment = StringAlignment.Near
            ' For tables the title shows Customer, the table number.
            e.Graphics.DrawString("No : " + Customer + gStr1, hFont_2, Brushes.Black, 20, 100, format)
            If CCode <> "" Then
                format.Alignment = StringAlignment.Far
                e.Graphics.DrawString("Persons Qty : " + CCode, hFont, Brushes.Black, New RectangleF(5, 110, 260, 20), format)
            End If
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 130, 265, 1))
            format.Alignment = StringAlignment.Far
            e.Graphics.DrawString("*" + Section + "*", hFont_1, Brushes.Black, New RectangleF(5, 130, 260, 30), format)
            format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Waiter : " + SalesMan, hFont_1, Brushes.Black, New RectangleF(5, 130, 260, 30), format)

            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 215, 20))
            format.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Description", hFont_1, Brushes.Black, New RectangleF(5, 160, 215, 20), format)
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, 160, 50, 20))
            format.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Qty", hFont_1, Brushes.Black, New RectangleF(220, 160, 50, 20), format)
            ' Rows start at 180 for tables and 210 for take-away and delivery.
            i = 180
        ElseIf CodeInv = 9 Then
            If Users_Check(16) Then
                e.Graphics.DrawString("*** TAKE AWAY ***", hFont_2, Brushes.Black, New RectangleF(5, 95, 265, 30), format)
            End If
            format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("No : " + PayTime + gStr1, hFont_2, Brushes.Black, 20, 130, format)
            format.Alignment = StringAlignment.Far
            e.Graphics.DrawString("*" + Section + "*", hFont_1, Brushes.Black, New RectangleF(5, 140, 260, 20), format)

            format.Alignment = StringAlignment.Near
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
            e.Graphics.DrawString("Customer : " + Customer, hFont_1, Brushes.Black, New RectangleF(5, 160, 260, 30), format)

            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 215, 20))
            format.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Description", hFont_1, Brushes.Black, New RectangleF(5, 190, 215, 20), format)
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, 190, 50, 20))
            format.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Qty", hFont_1, Brushes.Black, New RectangleF(220, 190, 50, 20), format)
            i = 210
        ElseIf CodeInv = 10 Then
            If Users_Check(16) Then
                e.Graphics.DrawString("*** DELIVERY ***", hFont_2, Brushes.Black, New RectangleF(5, 95, 265, 30), format)
            End If
            format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("No : " + PayTime + gStr1, hFont_2, Brushes.Black, 20, 130, format)
            format.Alignment = StringAlignment.Far
            e.Graphics.DrawString("*" + Section + "*", hFont_1, Brushes.Black, New RectangleF(5, 140, 260, 20), format)

            format.Alignment = StringAlignment.Near
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
            e.Graphics.DrawString("Customer : " + Customer, hFont_1, Brushes.Black, New RectangleF(5, 160, 260, 30), format)

            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 215, 20))
            format.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Description", hFont_1, Brushes.Black, New RectangleF(5, 190, 215, 20), format)
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, 190, 50, 20))
            format.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Qty", hFont_1, Brushes.Black, New RectangleF(220, 190, 50, 20), format)
            i = 210
        End If
        ' Reloaded with every TypeE and ordered by Color, after clearing, because Fill appends.
        DS.Tables("Stock_G").Clear()
        If DatabaseType = 0 Then
            Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " Order By [Color]", GSQLConnection)
            Adapt.Fill(DS, "Stock_G")
        ElseIf DatabaseType = 1 Then
            AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " Order By [Color]", AccessConnection)
            AAdapt.Fill(DS, "Stock_G")
        ElseIf DatabaseType = 2 Then
            MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_G Where Number = " & NumRec & " Order By Color", MySQLConnection)
            MAdapt.Fill(DS, "Stock_G")
        End If
        With DS.Tables("Stock_G")
            For N As Integer = 0 To .Rows.Count - 1
                ' Gathered TypeE 'X' lines are skipped; they are marked through their TypeE 'X'
                ' line below.
                If .Rows(N).Item("TypeE").ToString = "X" And .Rows(N).Item("Gather").ToString Then Continue For
                ' Coded lines of this section not yet marked 'P' or 'PP' are printed.
                If .Rows(N).Item("Code").ToString <> "" And .Rows(N).Item("Mensure").ToString = Section And .Rows(N).Item("Serial").ToString <> "P" And .Rows(N).Item("Serial").ToString <> "PP" Then
                    ' A Color change adds a 10-point gap, except before the first group.
                    If .Rows(N).Item("Color").ToString <> OldType Then
                        If OldType <> "First" Then
                            i = i + 10
                        End If
                        OldType = .Rows(N).Item("Color").ToString
                    End If
                    ' Marks the line 'P' in the database; the loaded row keeps its old Serial.
                    Data_UpDate("Stock_G", "[Serial] = 'P'", " Where [Number] = " & NumRec & " And [Num] = " & .Rows(N).Item("Num").ToString)
                    ' A TypeE 'X' line also marks the gathered lines whose NumCode matches its
                    ' Stock_C Numbers.
                    If .Rows(N).Item("TypeE").ToString = "X" Then
                        If DatabaseType = 0 Then
                            Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_C] Where [Code] = @Code", GSQLConnection)
                            Adapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(N).Item("Code").ToString)
                            Adapt.Fill(DS, "Stock_C")
                        ElseIf DatabaseType = 1 Then
                            AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_C] Where [Code] = ?", AccessConnection)
                            AAdapt.SelectCommand.Parameters.AddWithValue("?", .Rows(N).Item("Code").ToString)
                            AAdapt.Fill(DS, "Stock_C")
                        ElseIf DatabaseType = 2 Then
                            MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_C Where Code = @Code", MySQLConnection)
                            MAdapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(N).Item("Code").ToString)
                            MAdapt.Fill(DS, "Stock_C")
                        End If
                        For NN As Integer = 0 To DS.Tables("Stock_C").Rows.Count - 1
                            If DatabaseType = 0 Then
                                ' SQL Server compares Gather with 'True' text, the other providers
                                ' with True.
                                Data_UpDate("Stock_G", "[Serial] = 'P'", " Where [Number] = " & NumRec & " And [Gather] = 'True' And [NumCode] = " & DS.Tables("Stock_C").Rows(NN).Item("Number").ToString)
                            Else
                                Data_UpDate("Stock_G", "[Serial] = 'P'", " Where [Number] = " & NumRec & " And [Gather] = True And [NumCode] = " & DS.Tables("Stock_C").Rows(NN).Item("Number").ToString)
                            End If
                        Next
                        DS.Tables("Stock_C").Clear()
                    End If

                    N_Pay = N_Pay + Val(.Rows(N).Item("Qty").ToString)
                    ' Row height 60, or 90 with a Note, when the NameE row is shown; 30 or 60
                    ' otherwise.
                    If Users_Check(27) = True Then
                        If .Rows(N).Item("Note").ToString <> "" Then
                            H = 90
                        Else
                            H = 60
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, H))
                        format.Alignment = StringAlignment.Center
                        ' The Code fills the first 40 points of the Description cell and the Name
                        ' starts at x 55.
                        e.Graphics.DrawString(.Rows(N).Item("Code").ToString, hFont_1, Brushes.Black, New RectangleF(5, i, 40, 30), format)
                        format.Alignment = StringAlignment.Near
                        If .Rows(N).Item("TypeE").ToString = "X" Then
                            e.Graphics.DrawString("* " + .Rows(N).Item("Name").ToString + " *", hFont_3, Brushes.Black, New RectangleF(55, i, 175, 30), format)
                        Else
                            e.Graphics.DrawString(.Rows(N).Item("Name").ToString, hFont_3, Brushes.Black, New RectangleF(55, i, 175, 30), format)
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, H))
                        format.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Rows(N).Item("Qty").ToString, hFont_3, Brushes.Black, New RectangleF(220, i, 50, H), format)

                        If DatabaseType = 0 Then
                            Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_A] Where [Code] = @Code", GSQLConnection)
                            Adapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(N).Item("Code").ToString)
                            Adapt.Fill(DS, "Stock_A")
                        ElseIf DatabaseType = 1 Then
                            AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_A] Where [Code] = ?", AccessConnection)
                            AAdapt.SelectCommand.Parameters.AddWithValue("?", .Rows(N).Item("Code").ToString)
                            AAdapt.Fill(DS, "Stock_A")
                        ElseIf DatabaseType = 2 Then
                            MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_A Where Code = @Code", MySQLConnection)
                            MAdapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(N).Item("Code").ToString)
                            MAdapt.Fill(DS, "Stock_A")
                        End If
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            format.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0).Item("NameE").ToString, hFont_3, Brushes.Black, New RectangleF(5, i + 30, 215, 30), format)
                        End If
                        DS.Tables("Stock_A").Clear()

                        ' 30 for the NameE band, 30 more for a Note, then 30 per line below.
                        i = i + 30
                        If .Rows(N).Item("Note").ToString <> "" Then
                            format.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Rows(N).Item("Note").ToString, hFont_3, Brushes.Black, New RectangleF(5, i + 30, 215, 30), format)
                            i = i + 30
                        End If
                    Else
                        If .Rows(N).Item("Note").ToString <> "" Then
                            H = 60
                        Else
                            H = 30
                        End If
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, H))
                        format.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Rows(N).Item("Code").ToString, hFont_1, Brushes.Black, New RectangleF(5, i, 40, 30), format)
                        format.Alignment = StringAlignment.Near
                        If .Rows(N).Item("TypeE").ToString = "X" Then
                            e.Graphics.DrawString("* " + .Rows(N).Item("Name").ToString + " *", hFont_3, Brushes.Black, New RectangleF(55, i, 175, 30), format)
                        Else
                            e.Graphics.DrawString(.Rows(N).Item("Name").ToString, hFont_3, Brushes.Black, New RectangleF(55, i, 175, 30), format)
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, H))
                        format.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Rows(N).Item("Qty").ToString, hFont_3, Brushes.Black, New RectangleF(220, i, 50, H), format)
                        If .Rows(N).Item("Note").ToString <> "" Then
                            format.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Rows(N).Item("Note").ToString, hFont_3, Brushes.Black, New RectangleF(5, i + 30, 215, 30), format)
                            i = i + 30
                        End If
                    End If
                    i = i + 30
                End If
            Next
        End With
        ' Total quantity in the Qty column on the copy line's row.
        format.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, 20))
        e.Graphics.DrawString(N_Pay, hFont_1, Brushes.Black, New RectangleF(220, i, 50, 20), format)
        If Send = False Then
            format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Order " & CPay & " Copy / No. " & PayTime, hFont_1, Brushes.Black, New RectangleF(5, i, 265, 20), format)
        Else
            format.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " Copy / No. " & PayTime, hFont_1, Brushes.Black, New RectangleF(5, i, 265, 20), format)
        End If

        'Print Time / User / Print Some Note.
        format.Alignment = StringAlignment.Center

        ' Current date, time and the record's UserName.
        gStr = Now().ToShortDateString & " " & Now().ToShortTimeString & " - " & UserName
        e.Graphics.DrawString(gStr, hFont_1, Brushes.Black, New RectangleF(5, i + 20, 265, 20), format)
        If Note <> "" Then
            format.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note, hFont, Brushes.Black, New RectangleF(5, i + 40, 265, 40), format)
            i = i + 40
        End If
        ' Other sections of this job, as '* Also A - B *'.
        gStr = ""
        For D As Integer = 0 To Sections.Items.Count - 1
            If Sections.Items(D) <> Section Then
                If gStr = "" Then
                    gStr = "* Also " & Sections.Items(D)
                Else
                    gStr = gStr & " - " & Sections.Items(D)
                End If
            End If
        Next
        If gStr <> "" Then
            gStr = gStr & " *"
            e.Graphics.DrawString(gStr, hFont_1, Brushes.Black, New RectangleF(5, i + 40, 265, 20), format)
        End If
        e.HasMorePages = False
    End Sub


    ''' <summary>
    ''' Arabic order slip for Stock_L jobs flagged Text06, drawn from Stock_M. It shows the number
    ''' (the Stock_L NumInv), order date (the Stock_L Date), customer, each named line with its
    ''' quantity and Note, the quantity total, then the due date (LastDate) with the Stock_L
    ''' UserName, and the Note.
    ''' </summary>
    Private Sub PrintPageHandler_A4(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim SFont, SFont1, SFontB, SFontB1 As Font
        ' Sum of the printed quantities.
        Dim My_Qty As Double = 0
        ' Row height: 30, or 60 with a Note.
        Dim RH As Integer = 0
        Dim j As Integer

        SFont = New Font("Tahoma", 8)
        SFont1 = New Font("Tahoma", 8, FontStyle.Bold)
        SFontB = New Font("Tahoma", 14, FontStyle.Bold)
        SFontB1 = New Font("Tahoma", 10, FontStyle.Bold)

        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf.Trimming = StringTrimming.EllipsisCharacter
        ' Right-to-left text, so Near is the right edge of each box.
        sf.FormatFlags = StringFormatFlags.DirectionRightToLeft

        sf.Alignment = StringAlignment.Center

        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), SFontB, Brushes.Black, New RectangleF(5, 60, 265, 20), sf)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), SFont, Brushes.Black, New RectangleF(5, 80, 265, 15), sf)
        e.Graphics.DrawString("*** طلبية ***", SFontB, Brushes.Black, New RectangleF(5, 95, 265, 30), sf)

        sf.Alignment = StringAlignment.Far
        ' PayTime holds the Stock_L NumInv on this path.
        e.Graphics.DrawString("رقم : " & PayTime, SFontB, Brushes.Black, 40, 130, sf)

        sf.Alignment = StringAlignment.Near
        ' SCode holds the order date text on this path.
        e.Graphics.DrawString("تاريخ الطلب " & SCode, SFont1, Brushes.Black, New RectangleF(5, 130, 265, 40), sf)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))

        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("الزبون : " & Customer, SFont1, Brushes.Black, New RectangleF(5, 160, 260, 30), sf)
        ' Rows start at 190; i is the module-level vertical position.
        i = 190

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, 20))
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الكمية", SFont1, Brushes.Black, New RectangleF(5, i, 50, 20), sf)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, 20))
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", SFont1, Brushes.Black, New RectangleF(55, i, 215, 20), sf)
        i = i + 20

        ' Local alias of the Stock_M lines loaded by Check_Temp_For_Printing.
        Dim Tab_Lines As DataTable
        Tab_Lines = DS.Tables("Stock_M")


        For j = 0 To DS.Tables("Stock_M").Rows.Count - 1

            ' Lines without a Name are skipped and add nothing to the total.
            If Tab_Lines.Rows(j).Item("Name").ToString <> "" Then
                My_Qty += Val(Tab_Lines.Rows(j).Item("Qty").ToString)

                ' A row with a Note is 60 points tall, the Note drawn in its lower half.
                If Tab_Lines.Rows(j).Item("Note").ToString <> "" Then
                    RH = 60
                Else
                    RH = 30
                End If

                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, RH))
                sf.Alignment = StringAlignment.Center
                e.Graphics.DrawString(Tab_Lines.Rows(j).Item("Qty").ToString, SFontB1, Brushes.Black, New RectangleF(5, i, 50, RH), sf)

                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, RH))
                sf.Alignment = StringAlignment.Near
                e.Graphics.DrawString(Tab_Lines.Rows(j).Item("Name").ToString, SFontB1, Brushes.Black, New RectangleF(55, i, 215, 30), sf)

                If Tab_Lines.Rows(j).Item("Note").ToString <> "" Then
                    sf.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(Tab_Lines.Rows(j).Item("Note").ToString, SFontB1, Brushes.Black, New RectangleF(55, i + 30, 215, 30), sf)
                    i = i + 30
                End If
                ' Every printed line moves i by 30, plus 30 for a Note.
                i = i + 30
            End If
        Next
        Tab_Lines = Nothing
        sf.Alignment = StringAlignment.Center

        ' Quantity total under the quantity column.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, 20))
        e.Graphics.DrawString(My_Qty, SFont1, Brushes.Black, New RectangleF(5, i, 50, 20), sf)


        sf.Alignment = StringAlignment.Center
        ' SName and PayE hold LastDate and the Stock_L UserName on this path.
        e.Graphics.DrawString("تاريخ التسليم " & SName & " - " & PayE, SFontB1, Brushes.Black, New RectangleF(5, i + 20, 265, 20), sf)


        ' The Note gets a 100-point box, and nothing follows it.
        If Note <> "" Then
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note, SFontB1, Brushes.Black, New RectangleF(5, i + 40, 265, 100), sf)
        End If

        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' English order slip with A4's data, Description on the left and Qty on the right.
    ''' </summary>
    Private Sub PrintPageHandler_E4(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim SFont, SFont1, SFontB, SFontB1 As Font
        Dim My_Qty As Double = 0
        Dim RH As Integer = 0
        Dim j As Integer

        SFont = New Font("Tahoma", 8)
        SFont1 = New Font("Tahoma", 8, FontStyle.Bold)
        SFontB = New Font("Tahoma", 14, FontStyle.Bold)
        SFontB1 = New Font("Tahoma", 10, FontStyle.Bold)

        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf.Trimming = StringTrimming.EllipsisCharacter

        sf.Alignment = StringAlignment.Center

        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), SFontB, Brushes.Black, New RectangleF(5, 60, 265, 20), sf)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), SFont, Brushes.Black, New RectangleF(5, 80, 265, 15), sf)
        e.Graphics.DrawString("*** ORDER ***", SFontB, Brushes.Black, New RectangleF(5, 95, 265, 30), sf)

        sf.Alignment = StringAlignment.Near
        ' PayTime holds the Stock_L NumInv on this path.
        e.Graphics.DrawString("No : " & PayTime, SFontB, Brushes.Black, 20, 130, sf)

        sf.Alignment = StringAlignment.Far
        ' SCode holds the order date text.
        e.Graphics.DrawString("Order Date " & SCode, SFont1, Brushes.Black, New RectangleF(5, 130, 265, 40), sf)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))

        sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Customer : " & Customer, SFont1, Brushes.Black, New RectangleF(5, 160, 260, 30), sf)
        ' Rows start at 190 on the module-level i.
        i = 190

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, 20))
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", SFont1, Brushes.Black, New RectangleF(5, i, 215, 20), sf)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, 20))
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", SFont1, Brushes.Black, New RectangleF(220, i, 50, 20), sf)
        i = i + 20

        Dim Tab_Lines As DataTable
        Tab_Lines = DS.Tables("Stock_M")


        For j = 0 To DS.Tables("Stock_M").Rows.Count - 1

            ' Lines without a Name are skipped.
            If Tab_Lines.Rows(j).Item("Name").ToString <> "" Then
                My_Qty += Val(Tab_Lines.Rows(j).Item("Qty").ToString)

                If Tab_Lines.Rows(j).Item("Note").ToString <> "" Then
                    RH = 60
                Else
                    RH = 30
                End If

                ' Rows are 30 points tall, 60 with a Note.
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, RH))
                sf.Alignment = StringAlignment.Near
                e.Graphics.DrawString(Tab_Lines.Rows(j).Item("Name").ToString, SFontB1, Brushes.Black, New RectangleF(5, i, 215, 30), sf)

                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, RH))
                sf.Alignment = StringAlignment.Center
                e.Graphics.DrawString(Tab_Lines.Rows(j).Item("Qty").ToString, SFontB1, Brushes.Black, New RectangleF(220, i, 50, RH), sf)

                If Tab_Lines.Rows(j).Item("Note").ToString <> "" Then
                    sf.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(Tab_Lines.Rows(j).Item("Note").ToString, SFontB1, Brushes.Black, New RectangleF(5, i + 30, 215, 30), sf)
                    i = i + 30
                End If
                i = i + 30
            End If
        Next
        Tab_Lines = Nothing
        sf.Alignment = StringAlignment.Center

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, 20))
        ' Quantity total in the Qty column.
        e.Graphics.DrawString(My_Qty, SFont1, Brushes.Black, New RectangleF(220, i, 50, 20), sf)


        sf.Alignment = StringAlignment.Center
        ' Due date (LastDate) and the Stock_L UserName.
        e.Graphics.DrawString("Due Date " & SName & " - " & PayE, SFontB1, Brushes.Black, New RectangleF(5, i + 20, 265, 20), sf)


        If Note <> "" Then
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note, SFontB1, Brushes.Black, New RectangleF(5, i + 40, 265, 100), sf)
        End If

        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Arabic invoice for Stock_L jobs flagged Text07, drawn from Stock_M. After the logo or header
    ''' come the number and date, customer, a line from the Temp row, item lines with amount, unit
    ''' price and quantity, then sub total, discount, net, the amount paid (SolOther, from SolD) and
    ''' the balance due (MVAT, SolNet minus SolD). The due date and footer close it.
    ''' </summary>
    Private Sub PrintPageHandler_A5(ByVal sender As System.Object, ByVal e As PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        ' Every line row is 30 points tall.
        Dim TCount As Integer = 0
        Dim printFont As Font = New Font("Tahoma", 8)
        Dim printFontB As Font = New Font("Tahoma", 8, FontStyle.Bold)
        Dim printFontTitle As Font = New Font("Tahoma", 14, FontStyle.Bold)
        Dim tajF As New StringFormat
        tajF.Alignment = StringAlignment.Center
        tajF.LineAlignment = StringAlignment.Center
        tajF.Trimming = StringTrimming.EllipsisCharacter
        tajF.FormatFlags = StringFormatFlags.DirectionRightToLeft
        tajF.Alignment = StringAlignment.Center
        ' Logo.Png beside the executable is drawn at the top, and the text starts at 110.
        If File.Exists(Application.StartupPath & "\Logo.Png") = True Then
            e.Graphics.DrawImage(System.Drawing.Image.FromFile(Application.StartupPath & "\Logo.Png"), 70, 5, 135, 100)
            i = 110
        Else
            i = 10
        End If
        If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), printFontTitle, Brushes.Black, New RectangleF(5, i, 265, 20), tajF)
            i = i + 20
        End If
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), printFont, Brushes.Black, New RectangleF(5, i, 265, 15), tajF)
            i = i + 15
        End If
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), printFont, Brushes.Black, New RectangleF(5, i, 265, 15), tajF)
            i = i + 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), printFont, Brushes.Black, New RectangleF(5, i, 265, 15), tajF)
            i = i + 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), printFont, Brushes.Black, New RectangleF(5, i, 265, 15), tajF)
            i = i + 15
        End If
        e.Graphics.DrawString("*** فاتورة ***", printFontTitle, Brushes.Black, New RectangleF(5, i, 265, 30), tajF)
        i = i + 30

        tajF.Alignment = StringAlignment.Far
        i = i + 10
        ' PayTime holds the Stock_L NumInv on this path.
        e.Graphics.DrawString("رقم : " & PayTime, printFontTitle, Brushes.Black, 40, i, tajF)


        tajF.Alignment = StringAlignment.Near
        ' SCode holds the order date text.
        e.Graphics.DrawString("تاريخ الفاتورة " & SCode, printFontB, Brushes.Black, New RectangleF(5, i, 265, 20), tajF)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 1))
        '**************************
        tajF.Alignment = StringAlignment.Near
        e.Graphics.DrawString("الزبون : " & Customer, printFontB, Brushes.Black, New RectangleF(5, i + 20, 260, 30), tajF)
        ' The info line starts 50 points below the number line.
        i = i + 50
        '***********************************************
        gStr = tCodeR
        ' Joins tCodeR, tMoney, t_Mensure and t_Color (Temp Total1, Total2, Money1 and Money2)
        ' with ' / ', skipping empty parts: '', '12', '' and 'Blue' give '12 / Blue'.
        If gStr <> "" And tMoney <> "" Then
            gStr = gStr & " / " & tMoney
        ElseIf gStr = "" And tMoney <> "" Then
            gStr = tMoney
        End If

        If gStr <> "" And t_Mensure <> "" Then
            gStr = gStr & " / " & t_Mensure
        ElseIf gStr = "" And t_Mensure <> "" Then
            gStr = t_Mensure
        End If

        If gStr <> "" And t_Color <> "" Then
            gStr = gStr & " / " & t_Color
        ElseIf gStr = "" And t_Color <> "" Then
            gStr = t_Color
        End If
        ' A 40-point box, printed only when some part was set.
        If gStr <> "" Then
            tajF.Alignment = StringAlignment.Center
            e.Graphics.DrawString(gStr, printFont, Brushes.Black, New RectangleF(5, i, 265, 40), tajF)
            i = i + 40
        End If

        ' Headings follow the data: line amount at x 5, unit price at 55, quantity at 100 and item
        ' name at 130.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, 20))
        tajF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("إجمالي", printFontB, Brushes.Black, New RectangleF(5, i, 50, 20), tajF)
        '*************************
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 45, 20))
        tajF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("إفرادي", printFontB, Brushes.Black, New RectangleF(55, i, 45, 20), tajF)
        '*************************
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, i, 30, 20))
        tajF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("كمية", printFontB, Brushes.Black, New RectangleF(100, i, 30, 20), tajF)

        '*************************
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, i, 140, 20))
        tajF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", printFontB, Brushes.Black, New RectangleF(130, i, 140, 20), tajF)

        i = i + 20
        ' Local alias of the Stock_M lines.
        Dim Stock_M As DataTable = DS.Tables("Stock_M")
        For i_sno As Integer = 0 To DS.Tables("Stock_M").Rows.Count - 1
            ' Lines without a Name are skipped; a line's Note is not printed on the invoice.
            If Stock_M.Rows(i_sno).Item("Name").ToString <> "" Then


                TCount = 30
                '************************************** Mony
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, TCount))
                tajF.Alignment = StringAlignment.Near
                ' Values are printed as stored, without number formatting.
                e.Graphics.DrawString(Stock_M.Rows(i_sno).Item("Total").ToString, printFont, Brushes.Black, New RectangleF(5, i, 50, TCount), tajF)
                '******************************************* UPrice
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 45, TCount))
                tajF.Alignment = StringAlignment.Near
                e.Graphics.DrawString(Stock_M.Rows(i_sno).Item("UPrice").ToString, printFont, Brushes.Black, New RectangleF(55, i, 45, TCount), tajF)
                '*************************
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, i, 30, TCount))
                tajF.Alignment = StringAlignment.Center
                e.Graphics.DrawString(Stock_M.Rows(i_sno).Item("Qty").ToString, printFontB, Brushes.Black, New RectangleF(100, i, 30, TCount), tajF)

                '*************************
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, i, 140, TCount))
                tajF.Alignment = StringAlignment.Near
                e.Graphics.DrawString(Stock_M.Rows(i_sno).Item("Name").ToString, printFont, Brushes.Black, New RectangleF(130, i, 140, TCount), tajF)
                i = i + 30
                '*************************        
            End If
        Next
        Stock_M = Nothing
        tajF.Alignment = StringAlignment.Near
        ' Sub total, then the discount only when SolH is nonzero.
        e.Graphics.DrawString("المجموع", printFontB, Brushes.Black, New RectangleF(130, i, 140, 20), tajF)
        e.Graphics.DrawString(Total, printFontB, Brushes.Black, New RectangleF(5, i, 125, 20), tajF)
        If SolH <> 0 Then
            i = i + 20
            e.Graphics.DrawString("الحسم", printFontB, Brushes.Black, New RectangleF(130, i, 140, 20), tajF)
            e.Graphics.DrawString(SolH & "-", printFontB, Brushes.Black, New RectangleF(5, i, 125, 20), tajF)

        End If
        ' Net amount SolNet.
        e.Graphics.DrawString("الصافي", printFontB, Brushes.Black, New RectangleF(130, i + 20, 140, 20), tajF)
        e.Graphics.DrawString(SolNet, printFontB, Brushes.Black, New RectangleF(5, i + 20, 125, 20), tajF)

        ' Amount paid: SolOther holds the Stock_L SolD on this path.
        e.Graphics.DrawString("المقبوض", printFontB, Brushes.Black, New RectangleF(130, i + 40, 140, 20), tajF)
        e.Graphics.DrawString(SolOther, printFontB, Brushes.Black, New RectangleF(5, i + 40, 125, 20), tajF)

        ' Balance due: MVAT holds SolNet minus SolD, so 100 minus 40 prints 60.
        e.Graphics.DrawString("رصيد متبقي", printFontB, Brushes.Black, New RectangleF(130, i + 60, 140, 20), tajF)
        e.Graphics.DrawString(MVAT, printFontB, Brushes.Black, New RectangleF(5, i + 60, 125, 20), tajF)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 80, 265, 1))
        '*************************
        '*************************
        tajF.Alignment = StringAlignment.Center
        ' Due date (LastDate) and the Stock_L UserName.
        e.Graphics.DrawString("تاريخ التسليم " & SName & " - " & PayE, printFontB, Brushes.Black, New RectangleF(5, i + 100, 265, 20), tajF)

        ' The footer starts 140 points below the last totals row.
        i = i + 140
        tajF.Alignment = StringAlignment.Center
        For k As Integer = 0 To 4
            If Users_ACC_T_Users_Footer(k) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(k), printFont, Brushes.Black, New RectangleF(5, i, 265, 15), tajF)
                i = i + 15
            End If
        Next
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' English invoice with A5's data and rules, laid out left to right with Description, Qty,
    ''' Price and Amount columns and amounts formatted to two decimals.
    ''' </summary>
    Private Sub PrintPageHandler_E5(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim ionlhiln As System.Drawing.Font, iontlhi As System.Drawing.Font, iontlhib As System.Drawing.Font
        Dim tHeight As Int32 = 0
        ionlhiln = New System.Drawing.Font("Tahoma", 8)
        iontlhi = New System.Drawing.Font("Tahoma", 8, FontStyle.Bold)
        iontlhib = New System.Drawing.Font("Tahoma", 14, FontStyle.Bold)
        Dim strFormat As New StringFormat
        strFormat.Alignment = StringAlignment.Center
        strFormat.LineAlignment = StringAlignment.Center
        strFormat.Trimming = StringTrimming.EllipsisCharacter

        ' Logo.Png beside the executable pushes the text to 110.
        If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\Logo.Png") Then
            e.Graphics.DrawImage(Image.FromFile(System.Windows.Forms.Application.StartupPath & "\Logo.Png"), 70, 5, 135, 100)
            i = 110
        Else
            i = 10
        End If

        strFormat.Alignment = StringAlignment.Center
        If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), iontlhib, Brushes.Black, New RectangleF(5, i, 265, 20), strFormat)
            i = i + 20
        End If
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), ionlhiln, Brushes.Black, New RectangleF(5, i, 265, 15), strFormat)
            i = i + 15
        End If
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), ionlhiln, Brushes.Black, New RectangleF(5, i, 265, 15), strFormat)
            i = i + 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), ionlhiln, Brushes.Black, New RectangleF(5, i, 265, 15), strFormat)
            i = i + 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), ionlhiln, Brushes.Black, New RectangleF(5, i, 265, 15), strFormat)
            i = i + 15
        End If
        ' Banner, then the number and the invoice date on one row.
        e.Graphics.DrawString("*** INVOICE ***", iontlhib, Brushes.Black, New RectangleF(5, i, 265, 30), strFormat)
        i = i + 30

        strFormat.Alignment = StringAlignment.Near
        i = i + 10
        ' PayTime holds the Stock_L NumInv; SCode holds the order date text.
        e.Graphics.DrawString("No : " & PayTime, iontlhib, Brushes.Black, 20, i, strFormat)

        strFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString("Invoice Date " & SCode, iontlhi, Brushes.Black, New RectangleF(5, i, 265, 20), strFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 1))

        strFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Customer : " & Customer, iontlhi, Brushes.Black, New RectangleF(5, i + 20, 260, 30), strFormat)
        i = i + 50
        ' Same ' / ' join of Temp Total1, Total2, Money1 and Money2 as in A5.
        gStr = tCodeR
        If gStr <> "" And tMoney <> "" Then
            gStr = gStr & " / " & tMoney
        Else
            If gStr = "" And tMoney <> "" Then
                gStr = tMoney
            End If
        End If
        If gStr <> "" And t_Mensure <> "" Then
            gStr = gStr & " / " & t_Mensure
        Else
            If gStr = "" And t_Mensure <> "" Then
                gStr = t_Mensure
            End If
        End If
        If gStr <> "" And t_Color <> "" Then
            gStr = gStr & " / " & t_Color
        Else
            If gStr = "" And t_Color <> "" Then
                gStr = t_Color
            End If
        End If
        If gStr <> "" Then
            strFormat.Alignment = StringAlignment.Center
            e.Graphics.DrawString(gStr, ionlhiln, Brushes.Black, New RectangleF(5, i, 265, 40), strFormat)
            i = i + 40
        End If

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 140, 20))
        strFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", iontlhi, Brushes.Black, New RectangleF(5, i, 140, 20), strFormat)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i, 30, 20))

        strFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", iontlhi, Brushes.Black, New RectangleF(145, i, 30, 20), strFormat)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, i, 45, 20))

        strFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Price", iontlhi, Brushes.Black, New RectangleF(175, i, 45, 20), strFormat)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, 20))

        strFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Amount", iontlhi, Brushes.Black, New RectangleF(220, i, 50, 20), strFormat)
        i = i + 20
        ' Named Stock_M lines only, 30 points each.
        With DS.Tables("Stock_M")
            For xr As Int32 = 0 To DS.Tables("Stock_M").Rows.Count - 1
                If .Rows(xr)("Name").ToString <> "" Then
                    tHeight = 30
                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 140, tHeight))
                    strFormat.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(.Rows(xr)("Name").ToString, ionlhiln, Brushes.Black, New RectangleF(5, i, 140, tHeight), strFormat)

                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i, 30, tHeight))
                    strFormat.Alignment = StringAlignment.Center
                    ' The Qty text box is 30 wide because tHeight, 30, also serves as its width.
                    e.Graphics.DrawString(.Rows(xr)("Qty").ToString, iontlhi, Brushes.Black, New RectangleF(145, i, tHeight, tHeight), strFormat)

                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, i, 45, tHeight))
                    strFormat.Alignment = StringAlignment.Far
                    ' Val turns the stored text into a number for formatting; empty text prints
                    ' 0.00.
                    e.Graphics.DrawString(Format(Val(.Rows(xr)("UPrice").ToString), "0.00"), ionlhiln, Brushes.Black, New RectangleF(175, i, 45, tHeight), strFormat)

                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, tHeight))
                    strFormat.Alignment = StringAlignment.Far
                    e.Graphics.DrawString(Format(Val(.Rows(xr)("Total").ToString), "0.00"), ionlhiln, Brushes.Black, New RectangleF(220, i, 50, tHeight), strFormat)
                    i = i + 30
                End If
            Next
        End With

        strFormat.Alignment = StringAlignment.Near

        e.Graphics.DrawString("Sub Total", iontlhi, Brushes.Black, New RectangleF(5, i, 140, 20), strFormat)
        strFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Total, "0.00"), iontlhi, Brushes.Black, New RectangleF(145, i, 125, 20), strFormat)

        ' Discount only when SolH is nonzero.
        If SolH <> 0 Then
            i = i + 20
            strFormat.Alignment = StringAlignment.Near

            e.Graphics.DrawString("Discount", iontlhi, Brushes.Black, New RectangleF(5, i, 140, 20), strFormat)
            strFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(SolH, "0.00") & "-", iontlhi, Brushes.Black, New RectangleF(145, i, 125, 20), strFormat)
        End If
        strFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Balance", iontlhi, Brushes.Black, New RectangleF(5, i + 20, 140, 20), strFormat)
        strFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(SolNet, "0.00"), iontlhi, Brushes.Black, New RectangleF(145, i + 20, 125, 20), strFormat)

        strFormat.Alignment = StringAlignment.Near

        ' Payment is SolOther, which holds SolD on this path.
        e.Graphics.DrawString("Payment", iontlhi, Brushes.Black, New RectangleF(5, i + 40, 140, 20), strFormat)
        strFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(SolOther, "0.00"), iontlhi, Brushes.Black, New RectangleF(145, i + 40, 125, 20), strFormat)

        strFormat.Alignment = StringAlignment.Near

        ' Balance Due is MVAT, SolNet minus SolD.
        e.Graphics.DrawString("Balance Due", iontlhi, Brushes.Black, New RectangleF(5, i + 60, 140, 20), strFormat)
        strFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(MVAT, "0.00"), iontlhi, Brushes.Black, New RectangleF(145, i + 60, 125, 20), strFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 80, 265, 1))

        strFormat.Alignment = StringAlignment.Center
        ' Due date (LastDate) and the Stock_L UserName.
        e.Graphics.DrawString("Due Date " & SName & " - " & PayE, iontlhi, Brushes.Black, New RectangleF(5, i + 100, 265, 20), strFormat)

        ' The footer starts 140 points below the last totals row.
        i = i + 140
        strFormat.Alignment = StringAlignment.Center
        For g As Int32 = 0 To 4
            If Users_ACC_T_Users_Footer(g) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(g), ionlhiln, Brushes.Black, New RectangleF(5, i, 265, 15), strFormat)
                i = i + 15
            End If
        Next

        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Arabic table-change note, printed once per section that already has printed lines of the
    ''' record. It shows the table (Customer), the section, the text in gStr1 (the Temp Money1 value
    ''' set just before Print) and the timestamp, and reads no DS table.
    ''' </summary>
    Private Sub PrintPageHandler_A6(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next

        Dim ionlhiln As System.Drawing.Font = New System.Drawing.Font("Tahoma", 8)
        Dim iontlhi As System.Drawing.Font = New System.Drawing.Font("Tahoma", 8, FontStyle.Bold)
        Dim iontlhib As System.Drawing.Font = New System.Drawing.Font("Tahoma", 14, FontStyle.Bold)
        Dim strFormat As New StringFormat
        strFormat.Alignment = StringAlignment.Center
        strFormat.LineAlignment = StringAlignment.Center
        strFormat.Trimming = StringTrimming.EllipsisCharacter
        strFormat.FormatFlags = StringFormatFlags.DirectionRightToLeft
        strFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), iontlhib, Brushes.Black, New RectangleF(5, 60, 265, 20), strFormat)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), ionlhiln, Brushes.Black, New RectangleF(5, 80, 265, 15), strFormat)
        strFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("طاولة رقم : " & Customer, iontlhib, Brushes.Black, 265, 100, strFormat)
        strFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 130, 265, 1))
        strFormat.Alignment = StringAlignment.Far
        ' Section name on the Far side and the change text on the Near side share one row.
        e.Graphics.DrawString("*" & Section & "*", iontlhi, Brushes.Black, New RectangleF(5, 130, 260, 30), strFormat)
        strFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("تبديل الطاولة : " & gStr1, iontlhi, Brushes.Black, New RectangleF(5, 130, 260, 30), strFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))

        strFormat.Alignment = StringAlignment.Center
        ' Current date, time and the record's UserName.
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & UserName
        e.Graphics.DrawString(gStr, iontlhi, Brushes.Black, New RectangleF(5, 160, 265, 20), strFormat)
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' English table-change note with A6's data; it does not print the section name.
    ''' </summary>
    Private Sub PrintPageHandler_E6(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next

        Dim ionlhiln As System.Drawing.Font = New System.Drawing.Font("Tahoma", 8)
        Dim iontlhi As System.Drawing.Font = New System.Drawing.Font("Tahoma", 8, FontStyle.Bold)
        Dim iontlhib As System.Drawing.Font = New System.Drawing.Font("Tahoma", 14, FontStyle.Bold)
        Dim strFormat As New StringFormat
        strFormat.Alignment = StringAlignment.Center
        strFormat.LineAlignment = StringAlignment.Center
        strFormat.Trimming = StringTrimming.EllipsisCharacter

        strFormat.Alignment = StringAlignment.Center

        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), iontlhib, Brushes.Black, New RectangleF(5, 60, 265, 20), strFormat)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), ionlhiln, Brushes.Black, New RectangleF(5, 80, 265, 15), strFormat)

        strFormat.Alignment = StringAlignment.Near

        ' Customer holds the table number on table orders.
        e.Graphics.DrawString("No : " & Customer, iontlhib, Brushes.Black, 20, 100, strFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 130, 265, 1))
        ' gStr1 holds the Temp Money1 value.
        e.Graphics.DrawString("Change Table No : " & gStr1, iontlhi, Brushes.Black, New RectangleF(5, 130, 260, 30), strFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))

        strFormat.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & UserName
        e.Graphics.DrawString(gStr, iontlhi, Brushes.Black, New RectangleF(5, 160, 265, 20), strFormat)
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Arabic source ticket. It works like A3 but selects lines whose BarCode equals Source, skips
    ''' lines already marked 'PP', and marks printed lines (and the gathered lines of TypeE 'X'
    ''' sets) 'PP'. Lines marked 'P' by a section ticket can still appear here, and the closing list
    ''' names the other entries of Sources.
    ''' </summary>
    Private Sub PrintPageHandler_A7(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim FontN, FontR, FontT, FontG As Font
        Dim FlagB As String
        ' SumH sums the printed quantities.
        Dim SumH As Double = 0
        Dim H As Integer = 0

        ' Previous line's Color, starting at the sentinel 'First'.
        FlagB = "First"
        FontN = New Font("Tahoma", 8)
        FontR = New Font("Tahoma", 8, FontStyle.Bold)
        FontT = New Font("Tahoma", 14, FontStyle.Bold)
        FontG = New Font("Tahoma", 10, FontStyle.Bold)

        ' Create string formatting options
        Dim StringAlign As New StringFormat()
        StringAlign.Alignment = StringAlignment.Center
        StringAlign.LineAlignment = StringAlignment.Center
        StringAlign.Trimming = StringTrimming.EllipsisCharacter
        StringAlign.FormatFlags = StringFormatFlags.DirectionRightToLeft

        StringAlign.Alignment = StringAlignment.Center

        'رأس الصفحة
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), FontT, Drawing.Brushes.Black, New RectangleF(5, 60, 265, 20), StringAlign)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), FontN, Drawing.Brushes.Black, New RectangleF(5, 80, 265, 15), StringAlign)

        ' Continuation suffix when a line of this source in the loaded Stock_G already has Serial
        ' 'PP'; tested before the reload.
        gStr1 = ""
        For j = 0 To DS.Tables("Stock_G").Rows.Count - 1
            If DS.Tables("Stock_G").Rows(j).Item("BarCode").ToString = Source And DS.Tables("Stock_G").Rows(j).Item("Serial").ToString = "PP" Then
                gStr1 = " - تابع"
                Exit For
            End If
        Next
        ' Tables show the table number, persons, source and waiter; take-away and delivery show
        ' the banner, number, source and customer.
        If CodeInv = 8 Then

            StringAlign.Alignment = StringAlignment.Near
            e.Graphics.DrawString("طاولة رقم : " & Customer & gStr1, FontT, Drawing.Brushes.Black, 265, 100, StringAlign)

            If CCode <> "" Then
                StringAlign.Alignment = StringAlignment.Far
                e.Graphics.DrawString("عدد الأشخاص : " & CCode, FontN, Drawing.Brushes.Black, New RectangleF(5, 110, 260, 20), StringAlign)
            End If

            StringAlign.Alignment = StringAlignment.Far
            e.Graphics.DrawRectangle(Drawing.Pens.Black, New Rectangle(5, 130, 265, 1))
            e.Graphics.DrawString("*" & Source & "*", FontR, Drawing.Brushes.Black, New RectangleF(5, 130, 260, 30), StringAlign)

            StringAlign.Alignment = StringAlignment.Near
            e.Graphics.DrawString("إسم المضيف : " & SalesMan, FontR, Drawing.Brushes.Black, New RectangleF(5, 130, 260, 30), StringAlign)

            e.Graphics.DrawRectangle(Drawing.Pens.Black, New Rectangle(5, 160, 50, 20))
            StringAlign.Alignment = StringAlignment.Center
            e.Graphics.DrawString("الكمية", FontR, Drawing.Brushes.Black, New RectangleF(5, 160, 50, 20), StringAlign)
            e.Graphics.DrawRectangle(Drawing.Pens.Black, New Rectangle(55, 160, 215, 20))
            StringAlign.Alignment = StringAlignment.Center
            e.Graphics.DrawString("الصنف", FontR, Drawing.Brushes.Black, New RectangleF(55, 160, 215, 20), StringAlign)
            ' Rows start at 180 for tables and 210 for take-away and delivery.
            i = 180
        ElseIf CodeInv = 9 Then
            If Users_Check(16) = True Then
                e.Graphics.DrawString("*** سفري ***", FontT, Drawing.Brushes.Black, New RectangleF(5, 95, 265, 30), StringAlign)
            End If
            e.Graphics.DrawString("طلب رقم : " & PayTime & gStr1, FontT, Drawing.Brushes.Black, 265, 130, StringAlign)

            StringAlign.Alignment = StringAlignment.Far
            e.Graphics.DrawString("* " & Source & " *", FontR, Drawing.Brushes.Black, New RectangleF(5, 140, 260, 20), StringAlign)
            e.Graphics.DrawRectangle(Drawing.Pens.Black, New Rectangle(5, 160, 265, 1))

            StringAlign.Alignment = StringAlignment.Near
            e.Graphics.DrawString("إسم الزبون : " & Customer, FontR, Drawing.Brushes.Black, New RectangleF(5, 160, 260, 30), StringAlign)

            e.Graphics.DrawRectangle(Drawing.Pens.Black, New Rectangle(5, 190, 50, 20))
            StringAlign.Alignment = StringAlignment.Center
            e.Graphics.DrawString("الكمية", FontR, Drawing.Brushes.Black, New RectangleF(5, 190, 50, 20), StringAlign)
            e.Graphics.DrawRectangle(Drawing.Pens.Black, New Rectangle(55, 190, 215, 20))
            StringAlign.Alignment = StringAlignment.Center
            e.Graphics.DrawString("الصنف", FontR, Drawing.Brushes.Black, New RectangleF(55, 190, 215, 20), StringAlign)
            i = 210
        ElseIf CodeInv = 10 Then
            If Users_Check(16) = True Then
                e.Graphics.DrawString("*** توصيل ***", FontT, Drawing.Brushes.Black, New RectangleF(5, 95, 265, 30), StringAlign)
            End If
            StringAlign.Alignment = StringAlignment.Near
            e.Graphics.DrawString("طلب رقم : " & PayTime & gStr1, FontT, Drawing.Brushes.Black, 265, 130, StringAlign)

            StringAlign.Alignment = StringAlignment.Far
            e.Graphics.DrawString("* " & Source & " *", FontR, Drawing.Brushes.Black, New RectangleF(5, 140, 260, 20), StringAlign)
            e.Graphics.DrawRectangle(Drawing.Pens.Black, New Rectangle(5, 160, 265, 1))

            StringAlign.Alignment = StringAlignment.Near
            e.Graphics.DrawString("إسم الزبون : " & Customer, FontR, Drawing.Brushes.Black, New RectangleF(5, 160, 260, 30), StringAlign)

            e.Graphics.DrawRectangle(Drawing.Pens.Black, New Rectangle(5, 190, 50, 20))
            StringAlign.Alignment = StringAlignment.Center
            e.Graphics.DrawString("الكمية", FontR, Drawing.Brushes.Black, New RectangleF(5, 190, 50, 20), StringAlign)
            e.Graphics.DrawRectangle(Drawing.Pens.Black, New Rectangle(55, 190, 215, 20))
            StringAlign.Alignment = StringAlignment.Center
            e.Graphics.DrawString("الصنف", FontR, Drawing.Brushes.Black, New RectangleF(55, 190, 215, 20), StringAlign)
            i = 210
        End If

        ' Reloaded with every TypeE and ordered by Color, after clearing, because Fill appends.
        DS.Tables("Stock_G").Clear()

        If DatabaseType = 0 Then
            Adapt = New SqlDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " Order By [Color]", GSQLConnection)
            Adapt.Fill(DS, "Stock_G")
        ElseIf DatabaseType = 1 Then
            AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " Order By [Color]", AccessConnection)
            AAdapt.Fill(DS, "Stock_G")
        ElseIf DatabaseType = 2 Then
            MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_G Where Number = " & NumRec & " Order By Color", MySQLConnection)
            MAdapt.Fill(DS, "Stock_G")
        End If

        With DS.Tables("Stock_G")
            For n = 0 To .Rows.Count - 1
                ' The empty Then branch skips gathered TypeE 'X' lines; they are marked through
                ' their TypeE 'X' line.
                If .Rows(n).Item("TypeE").ToString = "X" And CBool(.Rows(n).Item("Gather").ToString) = True Then
                ' Coded lines of this source not yet marked 'PP' are printed; a 'P' from a section
                ' ticket does not exclude them.
                ElseIf .Rows(n).Item("Code").ToString <> "" And .Rows(n).Item("BarCode").ToString = Source And .Rows(n).Item("Serial").ToString <> "PP" Then
                    'عناوين البنود
                    If .Rows(n).Item("Color").ToString <> FlagB Then
                        If FlagB <> "First" Then
                            i = i + 10
                        End If
                        FlagB = .Rows(n).Item("Color").ToString
                    End If

                    ' Marks the line 'PP' in the database; the loaded row keeps its old Serial.
                    Data_UpDate("Stock_G", "[Serial] = 'PP'", " Where " & "[Number] = " & NumRec & " And [Num] = " & .Rows(n).Item("Num").ToString)
                    ' A TypeE 'X' line also marks 'PP' every gathered line whose NumCode matches
                    ' one of its Stock_C Numbers; SQL Server compares Gather with 'True' text.
                    If .Rows(n).Item("TypeE").ToString = "X" Then
                        If DatabaseType = 0 Then
                            Adapt = New SqlDataAdapter("SELECT * FROM [Stock_C] Where [Code] = @Code", GSQLConnection)
                            Adapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(n).Item("Code").ToString)
                            Adapt.Fill(DS, "Stock_C")
                        ElseIf DatabaseType = 1 Then
                            AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_C] Where [Code] = ?", AccessConnection)
                            AAdapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(n).Item("Code").ToString)
                            AAdapt.Fill(DS, "Stock_C")
                        ElseIf DatabaseType = 2 Then
                            MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_C Where Code = @Code", MySQLConnection)
                            MAdapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(n).Item("Code").ToString)
                            MAdapt.Fill(DS, "Stock_C")
                        End If

                        For k = 0 To DS.Tables("Stock_C").Rows.Count - 1
                            If DatabaseType = 0 Then
                                Data_UpDate("Stock_G", "[Serial] = 'PP'", " Where " & "[Number] = " & NumRec & " And [Gather] = 'True' And [NumCode] = " & DS.Tables("Stock_C").Rows(k).Item("Number").ToString)
                            Else
                                Data_UpDate("Stock_G", "[Serial] = 'PP'", " Where " & "[Number] = " & NumRec & " And [Gather] = True And [NumCode] = " & DS.Tables("Stock_C").Rows(k).Item("Number").ToString)
                            End If
                        Next
                        DS.Tables("Stock_C").Clear()
                    End If

                    ' Val of empty text adds 0 to the total.
                    SumH = SumH + Val(.Rows(n).Item("Qty").ToString)
                    ' Row height 60, or 90 with a Note, when the NameE row is shown; 30 or 60
                    ' otherwise.
                    If Users_Check(27) = True Then
                        'Note
                        If .Rows(n).Item("Note").ToString <> "" Then
                            H = 90
                        Else
                            H = 60
                        End If
                        e.Graphics.DrawRectangle(Drawing.Pens.Black, New Rectangle(5, i, 50, H))
                        StringAlign.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Rows(n).Item("Qty").ToString, FontG, Drawing.Brushes.Black, New RectangleF(5, i, 50, H), StringAlign)
                        e.Graphics.DrawRectangle(Drawing.Pens.Black, New Rectangle(55, i, 215, H))
                        StringAlign.Alignment = StringAlignment.Near
                        If .Rows(n).Item("TypeE").ToString = "X" Then
                            e.Graphics.DrawString("* " & .Rows(n).Item("Name").ToString & " *", FontG, Drawing.Brushes.Black, New RectangleF(55, i, 215, 30), StringAlign)
                        Else
                            e.Graphics.DrawString(.Rows(n).Item("Name").ToString, FontG, Drawing.Brushes.Black, New RectangleF(55, i, 215, 30), StringAlign)
                        End If

                        If DatabaseType = 0 Then
                            Adapt = New SqlDataAdapter("SELECT * FROM [Stock_A] Where [Code] = @Code", GSQLConnection)
                            Adapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(n).Item("Code").ToString)
                            Adapt.Fill(DS, "Stock_A")
                        ElseIf DatabaseType = 1 Then
                            AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_A] Where [Code] = ?", AccessConnection)
                            AAdapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(n).Item("Code").ToString)
                            AAdapt.Fill(DS, "Stock_A")
                        ElseIf DatabaseType = 2 Then
                            MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_A Where Code = @Code", MySQLConnection)
                            MAdapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(n).Item("Code").ToString)
                            MAdapt.Fill(DS, "Stock_A")
                        End If
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            StringAlign.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0).Item("NameE").ToString, FontG, Drawing.Brushes.Black, New RectangleF(55, i + 30, 215, 30), StringAlign)
                        End If

                        DS.Tables("Stock_A").Clear()

                        ' 30 for the NameE band, 30 more for a Note, then 30 per line below.
                        i = i + 30
                        'Note
                        If .Rows(n).Item("Note").ToString <> "" Then
                            StringAlign.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Rows(n).Item("Note").ToString, FontG, Drawing.Brushes.Black, New RectangleF(55, i + 30, 215, 30), StringAlign)
                            i = i + 30
                        End If

                    Else

                        If .Rows(n).Item("Note").ToString <> "" Then
                            H = 60
                        Else
                            H = 30
                        End If

                        e.Graphics.DrawRectangle(Drawing.Pens.Black, New Rectangle(5, i, 50, H))
                        StringAlign.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Rows(n).Item("Qty").ToString, FontG, Drawing.Brushes.Black, New RectangleF(5, i, 50, H), StringAlign)

                        e.Graphics.DrawRectangle(Drawing.Pens.Black, New Rectangle(55, i, 215, H))
                        StringAlign.Alignment = StringAlignment.Near
                        If .Rows(n).Item("TypeE").ToString = "X" Then
                            e.Graphics.DrawString("* " & .Rows(n).Item("Name").ToString & " *", FontG, Drawing.Brushes.Black, New RectangleF(55, i, 215, 30), StringAlign)
                        Else
                            e.Graphics.DrawString(.Rows(n).Item("Name").ToString, FontG, Drawing.Brushes.Black, New RectangleF(55, i, 215, 30), StringAlign)
                        End If

                        'Note
                        If .Rows(n).Item("Note").ToString <> "" Then
                            StringAlign.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Rows(n).Item("Note").ToString, FontG, Drawing.Brushes.Black, New RectangleF(55, i + 30, 215, 30), StringAlign)
                            i = i + 30
                        End If
                    End If
                    i = i + 30
                End If
            Next
        End With

        ' Total quantity under the quantity column, on the copy line's row.
        StringAlign.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Drawing.Pens.Black, New Rectangle(5, i, 50, 20))
        e.Graphics.DrawString(SumH, FontR, Drawing.Brushes.Black, New RectangleF(5, i, 50, 20), StringAlign)

        ' Send False puts a leading word before the copy count, like 'Order' in E7.
        If Send = False Then
            StringAlign.Alignment = StringAlignment.Near
            e.Graphics.DrawString("طلب " & CPay & " نسخة / الرقم : " & PayTime, FontR, Drawing.Brushes.Black, New RectangleF(5, i, 265, 20), StringAlign)
        Else
            StringAlign.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " نسخة / الرقم : " & PayTime, FontR, Drawing.Brushes.Black, New RectangleF(5, i, 265, 20), StringAlign)
        End If

        StringAlign.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & UserName
        e.Graphics.DrawString(gStr, FontR, Drawing.Brushes.Black, New RectangleF(5, i + 20, 265, 20), StringAlign)
        If Note <> "" Then
            StringAlign.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note, FontN, Drawing.Brushes.Black, New RectangleF(5, i + 40, 265, 40), StringAlign)
            i = i + 40
        End If

        ' Other sources of this job, listed between asterisks as E7's '* Also A - B *'.
        gStr = ""
        For m = 0 To Sources.Items.Count - 1
            If Sources.Items.Item(m) <> Source Then
                If gStr = "" Then
                    gStr = "* يوجد " & Sources.Items.Item(m)
                Else
                    gStr = gStr & " - " & Sources.Items.Item(m)
                End If
            End If
        Next

        If gStr <> "" Then
            gStr = gStr & " *"
            e.Graphics.DrawString(gStr, FontR, Drawing.Brushes.Black, New RectangleF(5, i + 40, 265, 20), StringAlign)
        End If

        e.HasMorePages = False

    End Sub


    ''' <summary>
    ''' English source ticket with A7's selection and marking rules; each row shows the Code and
    ''' Name in a 215-point Description cell and the quantity on the right.
    ''' </summary>
    Private Sub PrintPageHandler_E7(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        ' Sum of the printed quantities.
        Dim TotalQty As Double = 0
        Dim RowHeight As Integer = 0
        ' Previous line's Color, starting at the sentinel 'First'.
        Dim LastColor As String = "First"
        Dim fYellow As New Font("Tahoma", 8)
        Dim fBold As New Font("Tahoma", 8, FontStyle.Bold)
        Dim fBold16 As New Font("Tahoma", 14, FontStyle.Bold)
        Dim fBold8 As New Font("Tahoma", 10, FontStyle.Bold)
        Dim X As Integer
        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf.Trimming = StringTrimming.EllipsisCharacter
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), fBold16, Brushes.Black, New RectangleF(5, 60, 265, 20), sf)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), fYellow, Brushes.Black, New RectangleF(5, 80, 265, 15), sf)
        ' Continuation suffix when a line of this source in the loaded Stock_G already has Serial
        ' 'PP'; tested before the reload.
        gStr1 = ""
        For X = 0 To DS.Tables("Stock_G").Rows.Count - 1
            If DS.Tables("Stock_G").Rows(X).Item("BarCode").ToString = Source And DS.Tables("Stock_G").Rows(X).Item("Serial").ToString = "PP" Then
                gStr1 = " - Completion"
                Exit For
            End If
        Next
        ' For tables the title shows Customer, the table number.
        If CodeInv = 8 Then
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("No : " & Customer & gStr1, fBold16, Brushes.Black, 20, 100, sf)
            If CCode <> "" Then
                sf.Alignment = StringAlignment.Far
                e.Graphics.DrawString("Persons Qty : " & CCode, fYellow, Brushes.Black, New RectangleF(5, 110, 260, 20), sf)
            End If
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 130, 265, 1))
            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString("*" & Source & "*", fBold, Brushes.Black, New RectangleF(5, 130, 260, 30), sf)
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Waiter : " & SalesMan, fBold, Brushes.Black, New RectangleF(5, 130, 260, 30), sf)
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 215, 20))
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Description", fBold, Brushes.Black, New RectangleF(5, 160, 215, 20), sf)
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, 160, 50, 20))
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Qty", fBold, Brushes.Black, New RectangleF(220, 160, 50, 20), sf)
            ' Rows start at 180 for tables and 210 for take-away and delivery.
            i = 180
        ElseIf CodeInv = 9 Then
            If Users_Check(16) Then
                e.Graphics.DrawString("*** TAKE AWAY ***", fBold16, Brushes.Black, New RectangleF(5, 95, 265, 30), sf)
            End If
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("No : " & PayTime & gStr1, fBold16, Brushes.Black, 20, 130, sf)
            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString("*" & Source & "*", fBold, Brushes.Black, New RectangleF(5, 140, 260, 20), sf)
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
            e.Graphics.DrawString("Customer : " & Customer, fBold, Brushes.Black, New RectangleF(5, 160, 260, 30), sf)
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 215, 20))
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Description", fBold, Brushes.Black, New RectangleF(5, 190, 215, 20), sf)
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, 190, 50, 20))
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Qty", fBold, Brushes.Black, New RectangleF(220, 190, 50, 20), sf)
            i = 210
        ElseIf CodeInv = 10 Then ' Delivery Orders
            If Users_Check(16) Then
                e.Graphics.DrawString("*** DELIVERY ***", fBold16, Brushes.Black, New RectangleF(5, 95, 265, 30), sf)
            End If
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("No : " & PayTime & gStr1, fBold16, Brushes.Black, 20, 130, sf)
            sf.Alignment = StringAlignment.Far

            e.Graphics.DrawString("*" & Source & "*", fBold, Brushes.Black, New RectangleF(5, 140, 260, 20), sf)
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
            e.Graphics.DrawString("Customer : " & Customer, fBold, Brushes.Black, New RectangleF(5, 160, 260, 30), sf)
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 215, 20))
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Description", fBold, Brushes.Black, New RectangleF(5, 190, 215, 20), sf)
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, 190, 50, 20))
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Qty", fBold, Brushes.Black, New RectangleF(220, 190, 50, 20), sf)
            i = 210
        End If
        ' Reloaded with every TypeE and ordered by Color, after clearing, because Fill appends.
        DS.Tables("Stock_G").Clear()
        If DatabaseType = 0 Then
            Adapt = New SqlDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " Order By [Color]", GSQLConnection)
            Adapt.Fill(DS, "Stock_G")
        ElseIf DatabaseType = 1 Then
            AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " Order By [Color]", AccessConnection)
            AAdapt.Fill(DS, "Stock_G")
        ElseIf DatabaseType = 2 Then
            MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_G Where Number = " & NumRec & " Order By Color", MySQLConnection)
            MAdapt.Fill(DS, "Stock_G")
        End If
        With DS.Tables("Stock_G")
            For X = 0 To .Rows.Count - 1
                ' Gathered TypeE 'X' lines are skipped; they are marked through their TypeE 'X'
                ' line below.
                If .Rows(X).Item("TypeE").ToString = "X" And CBool(.Rows(X).Item("Gather").ToString) = True Then
                    Continue For
                End If
                ' Coded lines of this source not yet marked 'PP' are printed.
                If .Rows(X).Item("Code").ToString <> "" And .Rows(X).Item("BarCode").ToString = Source And .Rows(X).Item("Serial").ToString <> "PP" Then
                    If .Rows(X).Item("Color").ToString <> LastColor Then
                        If LastColor <> "First" Then
                            i = i + 10
                        End If
                        LastColor = .Rows(X).Item("Color").ToString
                    End If
                    ' Marks the line 'PP' in the database by record Number and line Num.
                    Call Data_UpDate("Stock_G", "[Serial] = 'PP'", " Where [Number] = " & NumRec & " And [Num] = " & .Rows(X).Item("Num").ToString)
                    ' A TypeE 'X' line also marks the gathered lines whose NumCode matches its
                    ' Stock_C Numbers.
                    If .Rows(X).Item("TypeE").ToString = "X" Then 'Complete Kit
                        If DatabaseType = 0 Then
                            Adapt = New SqlDataAdapter("SELECT * FROM [Stock_C] Where [Code] = @Code", GSQLConnection)
                            Adapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(X).Item("Code").ToString)
                            Adapt.Fill(DS, "Stock_C")
                        ElseIf DatabaseType = 1 Then
                            AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_C] Where [Code] = ?", AccessConnection)
                            AAdapt.SelectCommand.Parameters.AddWithValue("?", .Rows(X).Item("Code").ToString)
                            AAdapt.Fill(DS, "Stock_C")
                        ElseIf DatabaseType = 2 Then
                            MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_C Where Code = @Code", MySQLConnection)
                            MAdapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(X).Item("Code").ToString)
                            MAdapt.Fill(DS, "Stock_C")
                        End If
                        ' SQL Server compares Gather with 'True' text, the other providers with
                        ' True.
                        For X1 As Integer = 0 To DS.Tables("Stock_C").Rows.Count - 1
                            If DatabaseType = 0 Then
                                Call Data_UpDate("Stock_G", "[Serial] = 'PP'", " Where [Number] = " & NumRec & " And [Gather] = 'True' And [NumCode] = " & DS.Tables("Stock_C").Rows(X1).Item("Number").ToString)
                            Else
                                Call Data_UpDate("Stock_G", "[Serial] = 'PP'", " Where [Number] = " & NumRec & " And [Gather] = True And [NumCode] = " & DS.Tables("Stock_C").Rows(X1).Item("Number").ToString)
                            End If
                        Next
                        DS.Tables("Stock_C").Clear()
                    End If
                    TotalQty += Val(.Rows(X).Item("Qty").ToString)
                    ' Row height 60, or 90 with a Note, when the NameE row is shown; 30 or 60
                    ' otherwise.
                    If Users_Check(27) Then
                        If .Rows(X).Item("Note").ToString <> "" Then
                            RowHeight = 90
                        Else
                            RowHeight = 60
                        End If
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, RowHeight))
                        sf.Alignment = StringAlignment.Center
                        ' The Code fills the first 40 points of the Description cell and the Name
                        ' starts at x 55.
                        e.Graphics.DrawString(.Rows(X).Item("Code").ToString, fBold, Brushes.Black, New RectangleF(5, i, 40, 30), sf)
                        sf.Alignment = StringAlignment.Near
                        If .Rows(X).Item("TypeE").ToString = "X" Then
                            e.Graphics.DrawString("* " & .Rows(X).Item("Name").ToString & " *", fBold8, Brushes.Black, New RectangleF(55, i, 175, 30), sf)
                        Else
                            e.Graphics.DrawString(.Rows(X).Item("Name").ToString, fBold8, Brushes.Black, New RectangleF(55, i, 175, 30), sf)
                        End If
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, RowHeight))
                        sf.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Rows(X).Item("Qty").ToString, fBold8, Brushes.Black, New RectangleF(220, i, 50, RowHeight), sf)
                        If DatabaseType = 0 Then
                            Adapt = New SqlDataAdapter("SELECT * FROM [Stock_A] Where [Code] = @Code", GSQLConnection)
                            Adapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(X).Item("Code").ToString)
                            Adapt.Fill(DS, "Stock_A")
                        ElseIf DatabaseType = 1 Then
                            AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_A] Where [Code] = ?", AccessConnection)
                            AAdapt.SelectCommand.Parameters.AddWithValue("?", .Rows(X).Item("Code").ToString)
                            AAdapt.Fill(DS, "Stock_A")
                        ElseIf DatabaseType = 2 Then
                            MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_A Where Code = @Code", MySQLConnection)
                            MAdapt.SelectCommand.Parameters.AddWithValue("@Code", .Rows(X).Item("Code").ToString)
                            MAdapt.Fill(DS, "Stock_A")
                        End If
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            sf.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0).Item("NameE").ToString, fBold8, Brushes.Black, New RectangleF(5, i + 30, 215, 30), sf)
                        End If
                        DS.Tables("Stock_A").Clear()
                        ' 30 for the NameE band, 30 more for a Note, then 30 per line below.
                        i = i + 30
                        If .Rows(X).Item("Note").ToString <> "" Then
                            sf.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Rows(X).Item("Note").ToString, fBold8, Brushes.Black, New RectangleF(5, i + 30, 215, 30), sf)
                            i = i + 30
                        End If
                    Else
                        If .Rows(X).Item("Note").ToString <> "" Then
                            RowHeight = 60
                        Else
                            RowHeight = 30
                        End If
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, RowHeight))
                        sf.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Rows(X).Item("Code").ToString, fBold, Brushes.Black, New RectangleF(5, i, 40, 30), sf)
                        sf.Alignment = StringAlignment.Near
                        If .Rows(X).Item("TypeE").ToString = "X" Then
                            e.Graphics.DrawString("* " & .Rows(X).Item("Name").ToString & " *", fBold8, Brushes.Black, New RectangleF(55, i, 175, 30), sf)
                        Else
                            e.Graphics.DrawString(.Rows(X).Item("Name").ToString, fBold8, Brushes.Black, New RectangleF(55, i, 175, 30), sf)
                        End If
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, RowHeight))
                        sf.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Rows(X).Item("Qty").ToString, fBold8, Brushes.Black, New RectangleF(220, i, 50, RowHeight), sf)
                        If .Rows(X).Item("Note").ToString <> "" Then
                            sf.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Rows(X).Item("Note").ToString, fBold8, Brushes.Black, New RectangleF(5, i + 30, 215, 30), sf)
                            i = i + 30
                        End If
                    End If
                    i = i + 30
                End If
            Next
        End With
        ' Total quantity in the Qty column on the copy line's row.
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, 20))
        e.Graphics.DrawString(TotalQty, fBold, Brushes.Black, New RectangleF(220, i, 50, 20), sf)
        ' Send False adds 'Order' before the copy count.
        If Not Send Then
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Order " & CPay & " Copy" & " / No. " & PayTime, fBold, Brushes.Black, New RectangleF(5, i, 265, 20), sf)
        Else
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " Copy" & " / No. " & PayTime, fBold, Brushes.Black, New RectangleF(5, i, 265, 20), sf)
        End If
        sf.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & UserName
        e.Graphics.DrawString(gStr, fBold, Brushes.Black, New RectangleF(5, i + 20, 265, 20), sf)
        If Note <> "" Then
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note, fYellow, Brushes.Black, New RectangleF(5, i + 40, 265, 40), sf)
            i = i + 40
        End If
        ' Other sources of this job, as '* Also A - B *'; nothing prints when this is the only
        ' one.
        gStr = ""
        For ii As Integer = 0 To Sources.Items.Count - 1
            If Sources.Items(ii) <> Source Then
                If gStr = "" Then
                    gStr = "* Also " & Sources.Items(ii)
                Else
                    gStr = gStr & " - " & Sources.Items(ii)
                End If
            End If
        Next
        If gStr <> "" Then
            gStr = gStr & " *"
            e.Graphics.DrawString(gStr, fBold, Brushes.Black, New RectangleF(5, i + 40, 265, 20), sf)
        End If
        ' One page per ticket; the next source gets its own Print call.
        e.HasMorePages = False
    End Sub
End Module
