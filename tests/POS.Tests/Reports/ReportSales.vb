Imports POS

''' <summary>
''' Products and POS invoices for the Daily Reports tests. An invoice is written the way the POS
''' screens' SS_Save writes it (FrmSNE2.vb SS_Save): the numbers from Read_Send_NumB_Stock_F /
''' Read_NumB_Stock_F and Read_PayTime_Stock_F, an empty header from Add_Rec_Empty, each line
''' booked by Add_Items_Balance and inserted into Stock_G with its profit, a Stock_D price row,
''' then the header with its totals.
''' </summary>
Public Class ReportSales
    Public Const Burger As String = "P1"
    Public Const Cola As String = "P2"

    ''' <summary>Two products: P1 Burger (Food, price 10, cost 4) and P2 Cola (Drinks, price 2, cost 0.5).</summary>
    Public Shared Sub AddProducts(ByVal C As Company)
        C.Query("INSERT INTO Stock_W (Code, Name) VALUES ('1', 'Food'), ('2', 'Drinks')")
        C.Query("INSERT INTO Stock_A (Code, NameA, NameE, NoPec, NoPecE, Gather, SGroup, Type1, NumType, DefType, Sale01, Pur01, Money, RMoney, SP) VALUES " &
                "('P1', 'Burger', 'Burger', 'مخزنية', 'Stock', 0, 'Food', 'Piece', 1, 0, 10, 4, 'Dollar', '$', 0), " &
                "('P2', 'Cola', 'Cola', 'مخزنية', 'Stock', 0, 'Drinks', 'Piece', 1, 0, 2, 0.5, 'Dollar', '$', 0)")
    End Sub

    ''' <summary>
    ''' Saves a POS invoice of service type CodeInv (8 eat-in, 9 takeaway, 10 delivery) dated Day.
    ''' PayE "Cash", "Credit" (card) or "Debit" (on account) saves it paid; "" holds it as a draft.
    ''' Lines are (code, qty, price); the code's quotes are doubled as SS_Save does. Returns the Stock_F Number.
    ''' </summary>
    Public Shared Function Sell(ByVal CodeInv As Integer, ByVal Day As Date, ByVal PayE As String, ParamArray Lines As Object()()) As Long
        Dim Send As Boolean = PayE <> ""
        Dim NumB As Long, NumInv As String = "", PayTime As String = ""
        Dim Total As Double = 0
        For Each L In Lines
            Total += CDbl(L(1)) * CDbl(L(2))
        Next
        If Send Then Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv) Else Read_NumB_Stock_F("نقاط البيع", NumB, "")
        Read_PayTime_Stock_F("نقاط البيع", Day, "Shift 1", PayTime)
        Dim NumRec As Long = Add_Rec_Empty(13, "Stock_F")
        Dim NumP As Integer = 1, SolGG As Double = 0
        For Each L In Lines
            Dim Code As String = L(0), Qty As Double = L(1), UPrice As Double = L(2)
            Dim LTotal As Double = Qty * UPrice
            Dim Item = Company_Row("SELECT Number, NameA, SGroup FROM Stock_A WHERE Code = '" & Replace(Code, "'", "''") & "'")
            Dim CountStock As Double
            Add_Items_Balance("نقاط البيع", "Dollar", 1, 0, Send, Code, "", "", "", "Piece", Qty, UPrice, LTotal, CountStock, NumRec, Day)
            SolGG += CountStock
            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]",
                        NumRec & ", " & NumP & ", '', '" & Item("SGroup") & "', " & Item("Number") & ", '" & Replace(Code, "'", "''") & "', '" & Item("NameA") & "', '', '', '', '', '', '" & Format(Day, S_Date) & "', '" & Format(Day, S_Date) & "', 'Piece', '', 0, 0, " & Qty & ", " & UPrice & ", " & LTotal & ", 0, " & CountStock & ", " & Change_To_String(False))
            Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", '', '" & Replace(Code, "'", "''") & "', '" & Format(Day, S_Date) & "', " & UPrice & ", 'Dollar', 1, 'Piece'")
            NumP += 1
        Next
        Dim SolD As Double = 0, SolPay As Double = 0
        If PayE = "Cash" Then SolD = Total : SolPay = Total
        If PayE = "Credit" Then SolPay = Total
        Dim SSend As String = If(Send, "مرحل", "غير مرحل")
        Dim TSaleE As String = {"Eat in Price", "Takeaway Price", "Delivery Price"}(CodeInv - 8)
        Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = " & CodeInv & ", [Date] = '" & Format(Day, S_Date) & "', [NumInv] = '" & NumInv & "', [NumOrder] = '12:0', [NoInv] = 'نقاط البيع', [NoInvE] = 'POS Cash', [Total] = " & Total & ", [SolNet] = " & Total & ", [SolH] = 0, [SolD] = " & SolD & ", [SolPay] = " & SolPay & ", [SolRet] = " & SolGG & ", [MVAT] = 0, [Discount] = 0, [Payment] = 0, [SolOther] = 0, [Money] = 'Dollar', [RMoney] = '$', [SolM] = 1, [NumCode] = 0, [Code] = '', [Name] = '', [NCustomer] = 0, [CCode] = '', [Customer] = '', [TSale] = '" & To_Arabic(TSaleE) & "', [TSaleE] = '" & TSaleE & "', [PayTime] = " & Val(PayTime) & ", [TPayE] = 'Shift 1', [Pay] = '0', [TPay] = 'وردية 1', [Note] = '', [SalesMan] = '', [Audit] = " & Change_To_String(False) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & SSend & "', [PayE] = '" & If(Send, PayE, "Cash") & "', [SSendE] = '" & To_English(SSend) & "', [SP] = " & Change_To_String(False) & ", [UserName] = '" & Users_UserName & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
        Return NumRec
    End Function

    ''' <summary>
    ''' The day's sales: for each service type (8, 9, 10) one cash invoice (2 Burgers and 1, 2 or
    ''' 3 Colas: 22, 24, 26), one card invoice (1 Burger: 10) and one held draft (3 Colas: 6).
    ''' Cash 72, card 30, held 18, total 120.
    ''' </summary>
    Public Shared Sub DaySales(ByVal C As Company, ByVal Day As Date)
        AddProducts(C)
        For CodeInv = 8 To 10
            Sell(CodeInv, Day, "Cash", {Burger, 2, 10}, {Cola, CodeInv - 7, 2})
            Sell(CodeInv, Day, "Credit", {Burger, 1, 10})
            Sell(CodeInv, Day, "", {Cola, 3, 2})
        Next
    End Sub

    ''' <summary>
    ''' Logs a line deleted from saved invoice NumRec the way the POS screens' CmdDel does
    ''' (FrmSNE2.vb CmdDel_Click): a Stock_M row with who deleted it and when.
    ''' </summary>
    Public Shared Sub Cancel_Line(ByVal NumRec As Long, ByVal Name As String, ByVal Qty As Double, ByVal UPrice As Double)
        Dim Who As String = " - " & Format(Today, "dd/MM/yyyy") & "-" & Now.Hour & ":" & Now.Minute
        Data_Insert("Stock_M", "[Number], [Num], [Name], [Qty], [UPrice], [Total], [Note]", NumRec & ", 0, '" & Name & "', " & Qty & ", " & UPrice & ", " & Qty * UPrice & ", '" & Who & "'")
    End Sub

    Private Shared Function Company_Row(ByVal SQL As String) As DataRow
        Dim DS As New DataSet
        Read_To_DataSet(SQL, "T", DS)
        Return DS.Tables("T").Rows(0)
    End Function
End Class
