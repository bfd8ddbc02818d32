' Moves individual units of goods from one sale's lines to another sale. On load, each line of
' sale NumRec whose TypeE is empty becomes one list entry per unit, and a hidden list holds the
' item code at the same index. The two buttons move entries between the source lists and the
' chosen lists, keeping each display list and its code list in step. On OK, a second dialog must
' return OK, and then the sale in T_NumRec is the target (0 creates a new one). Each chosen unit
' is written there as a one-unit line and taken off the source line, and then the target header is
' rewritten.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Public Class FrmTransferA
    ''' <summary>
    ''' Shared by every query in the form. Tables are cleared after use, so the next Fill starts
    ''' empty and Rows(0) is the fresh row.
    ''' </summary>
    Dim DS As New DataSet
    Dim Adapt As New SqlDataAdapter
    Dim AAdapt As New OleDbDataAdapter
    Dim MAdapt As New MySqlDataAdapter
    ''' <summary>
    ''' Number of the source sale. It must be set before the form loads, since Load reads its lines.
    ''' </summary>
    Public NumRec As Integer
    ''' <summary>
    ''' Header values for the target. For an existing target, OK overwrites them from its Stock_F
    ''' row. For a new sale, NCustomer and Customer may be replaced from ACC_X and CCode is cleared,
    ''' while the rest keep what the caller set.
    ''' </summary>
    Public NumCode As Integer
    Public NCustomer As Integer
    Public SCode As String
    Public SName As String
    Public CCode As String
    Public Customer As String
    Public TPay As String
    Public PayE As String
    Public SalesMan As String
    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a quoted SQL literal; for example it's
    ''' becomes it''s.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        Return Replace(Value, "'", "''")
    End Function
    Private Sub FrmTransferA_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Errors are skipped statement by statement rather than stopping the load.
        On Error Resume Next

        List1.Items.Clear()
        List2.Items.Clear()

        ' DatabaseType picks the adapter: 0 uses SqlClient, 1 OleDb and 2 MySQL. The three queries
        ' match apart from identifier quoting.
        If DatabaseType = 0 Then
            Adapt = New SqlDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [SGroup], [Name]", GSQLConnection)
            Adapt.Fill(DS, "Stock_G")
        ElseIf DatabaseType = 1 Then
            AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [SGroup], [Name]", AccessConnection)
            AAdapt.Fill(DS, "Stock_G")
        ElseIf DatabaseType = 2 Then
            MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_G Where Number = " & NumRec & " And TypeE = '' Order By SGroup, Name", MySQLConnection)
            MAdapt.Fill(DS, "Stock_G")
        End If
        Dim Nn As Integer
        Dim I As Double
        For Nn = 0 To DS.Tables("Stock_G").Rows.Count - 1
            For I = 1 To Val(DS.Tables("Stock_G").Rows(Nn)("Qty").ToString)
                List1.Items.Add(DS.Tables("Stock_G").Rows(Nn)("SGroup").ToString & " - " & DS.Tables("Stock_G").Rows(Nn)("Name").ToString)
                ListCode1.Items.Add(DS.Tables("Stock_G").Rows(Nn)("Code").ToString)
            Next
        Next
        ' Moving needs a source selection, so Btn1 is enabled only when there is a unit. Nothing
        ' is chosen yet, so Btn2 and OK start disabled.
        If List1.Items.Count > 0 Then
            Btn1.Enabled = True
            List1.SelectedIndex = 0
        Else
            Btn1.Enabled = False
        End If
        Btn2.Enabled = False
        OK_Button.Enabled = False
        ' Empties the tables so the queries in OK start from empty tables.
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Keeps the hidden code list's selection on the same index as the visible list, which Btn1
    ''' relies on when it reads and removes the code.
    ''' </summary>
    Private Sub List1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles List1.SelectedIndexChanged
        If List1.Items.Count > 0 Then
            ListCode1.SelectedIndex = List1.SelectedIndex
        End If
    End Sub
    Private Sub List2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles List2.SelectedIndexChanged
        If List2.Items.Count > 0 Then
            ListCode2.SelectedIndex = List2.SelectedIndex
        End If
    End Sub
    ''' <summary>
    ''' Codes are removed before names, while ListCode1's selection still mirrors List1's.
    ''' Afterwards the first remaining source unit and the first chosen unit are selected, and OK
    ''' becomes available since at least one unit is chosen.
    ''' </summary>
    Private Sub Btn1_Click(sender As Object, e As EventArgs) Handles Btn1.Click
        ListCode2.Items.Add(ListCode1.SelectedItem)
        List2.Items.Add(List1.SelectedItem)
        ListCode1.Items.RemoveAt(ListCode1.SelectedIndex)
        List1.Items.RemoveAt(List1.SelectedIndex)
        If List1.Items.Count > 0 Then
            Btn1.Enabled = True
            List1.SelectedIndex = 0
        Else
            Btn1.Enabled = False
        End If
        OK_Button.Enabled = True
        Btn2.Enabled = True
        List2.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' The unit returns to the end of the source lists. When no chosen unit is left, OK is disabled
    ''' again because there is nothing to transfer.
    ''' </summary>
    Private Sub Btn2_Click(sender As Object, e As EventArgs) Handles Btn2.Click
        ListCode1.Items.Add(ListCode2.SelectedItem)
        List1.Items.Add(List2.SelectedItem)
        ListCode2.Items.RemoveAt(ListCode2.SelectedIndex)
        List2.Items.RemoveAt(List2.SelectedIndex)
        If List2.Items.Count > 0 Then
            Btn2.Enabled = True
            List2.SelectedIndex = 0
        Else
            Btn2.Enabled = False
            OK_Button.Enabled = False
        End If
        Btn1.Enabled = True
        List1.SelectedIndex = 0
    End Sub
    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        ' Errors do not stop the transfer; the insert below checks Err itself to decide whether a
        ' unit moved.
        On Error Resume Next
        Dim FrmSMA1 As New FrmSMA3
        FrmSMA1.xMain = True
        Dim SMResult As Windows.Forms.DialogResult = FrmSMA1.ShowDialog(Me)
        FrmSMA1.Dispose()
        If SMResult = Windows.Forms.DialogResult.OK Then
            ' Choosing the source sale itself as the target ends without any change and leaves
            ' this form open.
            If T_NumRec = NumRec Then
                Exit Sub
            End If
            If MsgBox(LMessage(38), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = MsgBoxResult.Yes Then
                Dim TimeSale As String = ""
                Dim NumB As Integer
                Dim UPrice As Double
                Dim TVAT As Double
                Dim Dat1, Dat2 As String
                Dim lCount As Integer, NumStart As Integer
                Cursor = Cursors.WaitCursor
                Open_Net()
                ' A T_NumRec of 0 means a new sale: a header record is created and its number
                ' becomes the target. The NumB and TimeSale passed to the readers are the values
                ' written to the header at the end.
                If T_NumRec = 0 Then
                    Read_NumB_Stock_F("نقاط البيع", NumB, "")
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, "مبيع طاولة", TimeSale)
                    'add record to table
                    T_NumRec = Add_Rec_Empty(13, "Stock_F")
                    If DatabaseType = 0 Then
                        Adapt = New SqlDataAdapter("SELECT * FROM [ACC_X] Where [Number] = " & FoFo, GSQLConnection)
                        Adapt.Fill(DS, "ACC_X")
                    ElseIf DatabaseType = 1 Then
                        AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_X] Where [Number] = " & FoFo, AccessConnection)
                        AAdapt.Fill(DS, "ACC_X")
                    ElseIf DatabaseType = 2 Then
                        MAdapt = New MySqlDataAdapter("SELECT * FROM ACC_X Where Number = " & FoFo, MySQLConnection)
                        MAdapt.Fill(DS, "ACC_X")
                    End If
                    ' The customer comes from the ACC_X row whose Number is FoFo. With no such
                    ' row, NCustomer and Customer keep the values the caller set.
                    If DS.Tables("ACC_X").Rows.Count > 0 Then
                        NCustomer = DS.Tables("ACC_X").Rows(0)("Number").ToString
                        Customer = DS.Tables("ACC_X").Rows(0)("UserName").ToString
                    End If
                    DS.Tables("ACC_X").Clear()
                    CCode = ""
                    ' Only a new sale gets SalesMan written; an existing target keeps its own.
                    Data_UpDate("Stock_F", "[SalesMan] = '" & SqlText(SalesMan) & "'", " Where [Number] = " & T_NumRec)
                Else
                    If DatabaseType = 0 Then
                        Adapt = New SqlDataAdapter("SELECT * FROM [Stock_F] Where [Number] = " & T_NumRec, GSQLConnection)
                        Adapt.Fill(DS, "Stock_F")
                    ElseIf DatabaseType = 1 Then
                        AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_F] Where [Number] = " & T_NumRec, AccessConnection)
                        AAdapt.Fill(DS, "Stock_F")
                    ElseIf DatabaseType = 2 Then
                        MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_F Where Number = " & T_NumRec, MySQLConnection)
                        MAdapt.Fill(DS, "Stock_F")
                    End If
                    ' The existing header is read back into the form's fields, so the final update
                    ' rewrites them with the same values while the fixed fields are set anew.
                    ' Rows(0) assumes the record exists.
                    NumB = DS.Tables("Stock_F").Rows(0)("NumB").ToString
                    TimeSale = DS.Tables("Stock_F").Rows(0)("PayTime").ToString
                    SDate.Value = DS.Tables("Stock_F").Rows(0)("Date").ToString
                    NumCode = DS.Tables("Stock_F").Rows(0)("NumCode").ToString
                    SName = DS.Tables("Stock_F").Rows(0)("Name").ToString
                    SCode = DS.Tables("Stock_F").Rows(0)("Code").ToString
                    NCustomer = DS.Tables("Stock_F").Rows(0)("NCustomer").ToString
                    Customer = DS.Tables("Stock_F").Rows(0)("Customer").ToString
                    CCode = DS.Tables("Stock_F").Rows(0)("CCode").ToString
                    TPay = DS.Tables("Stock_F").Rows(0)("TPay").ToString
                    PayE = DS.Tables("Stock_F").Rows(0)("PayE").ToString
                    ' New lines are numbered after the target's last line.
                    Read_To_DataSet("SELECT MAX([Num]) AS [MaxNum] FROM [Stock_G] Where [Number] = @P0", "MaxNum", DS, T_NumRec)
                    NumStart = Val(DS.Tables("MaxNum").Rows(0)("MaxNum").ToString)
                    ' Clears Stock_F and MaxNum together. On a new sale NumStart stays 0, so its
                    ' lines start at Num 1.
                    DS.Clear()
                End If

                ' Each chosen unit is handled on its own and re-reads its source line by code, so
                ' a second unit of the same line sees the quantity already reduced by the first.
                ' Only the first matching row is used.
                For lCount = 0 To ListCode2.Items.Count - 1
                    If DatabaseType = 0 Then
                        Adapt = New SqlDataAdapter("SELECT * FROM [Stock_G] Where [Code] = '" & SqlText(CStr(ListCode2.Items(lCount))) & "' And [Number] = " & NumRec & " And [TypeE] = ''", GSQLConnection)
                        Adapt.Fill(DS, "Stock_G")
                    ElseIf DatabaseType = 1 Then
                        AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_G] Where [Code] = '" & SqlText(CStr(ListCode2.Items(lCount))) & "' And [Number]" & " = " & NumRec & " And [TypeE] = ''", AccessConnection)
                        AAdapt.Fill(DS, "Stock_G")
                    ElseIf DatabaseType = 2 Then
                        MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_G Where Code = '" & SqlText(CStr(ListCode2.Items(lCount))) & "' And Number = " & NumRec & " And TypeE = ''", MySQLConnection)
                        MAdapt.Fill(DS, "Stock_G")
                    End If
                    ' A unit whose line cannot be read is skipped; the others still move and the
                    ' target sale still gets its header.
                    If DS.Tables("Stock_G").Rows.Count = 0 Then
                        MsgBox("تعذرت قراءة المادة " & CStr(ListCode2.Items(lCount)), MsgBoxStyle.Critical, STitle)
                        Continue For
                    End If

                    UPrice = DS.Tables("Stock_G").Rows(0)("UPrice").ToString
                    ' Example: UPrice 10, Discount 20 and VAT 5 give a discounted price of 8 and a
                    ' TVAT of 0.4, both rounded to Users_Digits places.
                    UPrice = Math.Round(UPrice - (UPrice * Val(DS.Tables("Stock_G").Rows(0)("Discount").ToString) / 100), Users_Digits)
                    TVAT = Math.Round(UPrice * Val(DS.Tables("Stock_G").Rows(0)("VAT").ToString) / 100, Users_Digits)
                    Dat1 = Format(SDate.Value, S_Date)
                    Dat2 = Format(SDate.Value, S_Date)
                    ' Each moved unit becomes its own line with Qty 1. UPrice keeps the list price
                    ' and Total holds the discounted price. Num continues after the target's last
                    ' line (1 on a new sale).
                    Err.Clear()
                    ' Err was cleared just before, so the check below reflects only this insert.
                    ' Num is NumStart + lCount + 1, so a skipped unit leaves its number unused;
                    ' with MaxNum 4, three units take 5, 6 and 7.
                    Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", T_NumRec & ", " & (NumStart + lCount + 1) & ", '" & SqlText(DS.Tables("Stock_G").Rows(0)("Stock").ToString) & "', '" & SqlText(DS.Tables("Stock_G").Rows(0)("SGroup").ToString) & "', " & DS.Tables("Stock_G").Rows(0)("NumCode").ToString & ", '" & SqlText(DS.Tables("Stock_G").Rows(0)("Code").ToString) & "', '" & SqlText(DS.Tables("Stock_G").Rows(0)("Name").ToString) & "', '" & SqlText(DS.Tables("Stock_G").Rows(0)("Serial").ToString) & "', '" & SqlText(DS.Tables("Stock_G").Rows(0)("BarCode").ToString) & "', '" & SqlText(DS.Tables("Stock_G").Rows(0)("Note").ToString) & "', '" & SqlText(DS.Tables("Stock_G").Rows(0)("Mensure").ToString) & "', '" & SqlText(DS.Tables("Stock_G").Rows(0)("Color").ToString) & "', '" & Dat1 & "', '" & Dat2 & "', '" & SqlText(DS.Tables("Stock_G").Rows(0)("Type").ToString) & "', '', " & DS.Tables("Stock_G").Rows(0)("Discount").ToString & ", " & DS.Tables("Stock_G").Rows(0)("VAT").ToString & ", 1, " & DS.Tables("Stock_G").Rows(0)("UPrice").ToString & ", " & UPrice & ", " & TVAT & ", 0, " & Change_To_String(DS.Tables("Stock_G").Rows(0)("Gather").ToString))
                    ' A unit whose line could not be written stays in the source.
                    If Err.Number <> 0 Then
                        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
                        DS.Tables("Stock_G").Clear()
                        Continue For
                    End If
                    ' The source line keeps Qty − 1 units priced the same way. With Qty 3 at 10,
                    ' Discount 20 and VAT 5, its Total becomes 16 and its TVAT 0.8.
                    UPrice = Math.Round(Val(DS.Tables("Stock_G").Rows(0)("Qty").ToString - 1) * Val(DS.Tables("Stock_G").Rows(0)("UPrice").ToString), Users_Digits)
                    UPrice = Math.Round(UPrice - (UPrice * Val(DS.Tables("Stock_G").Rows(0)("Discount").ToString) / 100), Users_Digits)
                    TVAT = Math.Round(UPrice * Val(DS.Tables("Stock_G").Rows(0)("VAT").ToString) / 100, Users_Digits)
                    ' A source line down to its last unit is deleted rather than left at Qty 0.
                    ' Both statements find the line by sale Number and line Num.
                    If DS.Tables("Stock_G").Rows(0)("Qty").ToString > 1 Then
                        Data_UpDate("Stock_G", "[Qty] = [Qty] - 1, [Total] = " & UPrice & ", [TVAT] = " & TVAT, " Where [Number] = " & NumRec & " And [Num] = " & DS.Tables("Stock_G").Rows(0)("Num").ToString)
                    Else
                        Data_Delete("Stock_G", " Where [Number] = " & NumRec & " And [Num] = " & DS.Tables("Stock_G").Rows(0)("Num").ToString)
                    End If
                    DS.Tables("Stock_G").Clear()
                Next
                ' Rewrites the target header once, after all units are moved. NumInv and NumB take
                ' NumB and CodeInv is 8. NumOrder is the hour and minute without padding, so 9:05
                ' is written 9:5. TPayE is derived from TPay.
                Data_UpDate("Stock_F", "[NumInv] = '" & NumB & "', [NumB] = " & NumB & ", [CodeInv] = 8, [Date] = '" & Format(SDate.Value, S_Date) & "', [NumOrder] = '" & Now.Hour & ":" & Now.Minute & "', [NoInv] = 'نقاط البيع', [NoInvE] = 'POS Cash', [NumCode] = " & NumCode & ", [Code] = '" & SqlText(SCode) & "', [Name] = '" & SqlText(SName) & "', [NCustomer] = " & NCustomer & ", [CCode] = '" & SqlText(CCode) & "', [Customer] = '" & SqlText(Customer) & "', [TSale] = 'مبيع طاولة', [TSaleE] = 'Eat in Price', [PayTime] = " & Val(TimeSale) & ", [TPay] = '" & SqlText(TPay) & "', [TPayE] = '" & SqlText(To_English(TPay)) & "', [PayE] = '" & SqlText(PayE) & "', [UserName] = '" & SqlText(Users_UserName) & "'", " Where [Number] = " & T_NumRec)
                Close_Net()
                Cursor = Cursors.Default
                ' New_Edit(18) is set before FrmQUABELIX1 opens, and this form closes with OK only
                ' after that dialog is dismissed.
                Dim FrmQUABELIX1 As New FrmQUABELIX1
                New_Edit(18) = True
                FrmQUABELIX1.ShowDialog(Me)
                FrmQUABELIX1.Dispose()
                DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Until OK runs, only the lists have changed, so closing with Cancel writes nothing.
    ''' </summary>
    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
