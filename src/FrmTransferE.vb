' Splits a bill by moving single units of its item lines into another bill. On load, each line of
' source bill NumRec whose TypeE is empty fills List1 once per unit of Qty, and ListCode1 gets the
' matching codes at the same indexes. Btn1 and Btn2 move a unit between the two list pairs.
' OK_Button asks for the target through FrmSME3, then creates or reopens target bill T_NumRec. It
' writes one Qty-1 line per moved unit, shrinks or deletes each source line, rewrites the target
' header and opens FrmSNE1. The one DS dataset is reused by every query, so each table is cleared
' after use so that the next Fill leaves only fresh rows at Rows(0).
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Public Class FrmTransferE
    ''' <summary>
    ''' Shared by Load and OK_Button_Click; its "Stock_G" table is filled and emptied once per moved
    ''' unit.
    ''' </summary>
    Dim DS As New DataSet
    Dim Adapt As New SqlDataAdapter
    Dim AAdapt As New OleDbDataAdapter
    Dim MAdapt As New MySqlDataAdapter

    ''' <summary>
    ''' The caller sets NumRec and SalesMan before showing the form; OK_Button_Click fills the other
    ''' fields from the target bill or from the customer record.
    ''' </summary>
    Public NumRec As Integer, NumCode As Integer, NCustomer As Integer
    Public SCode As String, SName As String, CCode As String, Customer As String, TPay As String, PayE As String
    Public SalesMan As String

    Private Sub FrmTransferE_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With Resume Next, a failed query leaves the lists empty, and Btn1 is then disabled
        ' below.
        On Error Resume Next
        List1.Items.Clear()
        List2.Items.Clear()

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

        Dim x As Integer, Y As Double
        For x = 0 To DS.Tables("Stock_G").Rows.Count - 1
            ' Val truncates through the loop bounds: a line with Qty 3 adds three identical
            ' entries, and a Qty of "2.5" adds two (Y = 1, 2).
            For Y = 1 To Val(DS.Tables("Stock_G").Rows(x)("Qty").ToString)
                List1.Items.Add(DS.Tables("Stock_G").Rows(x)("SGroup").ToString & " - " & DS.Tables("Stock_G").Rows(x)("Name").ToString)
                ' ListCode1 must stay index-aligned with List1; the selection handlers and both
                ' buttons rely on that pairing.
                ListCode1.Items.Add(DS.Tables("Stock_G").Rows(x)("Code").ToString)
            Next
        Next

        If List1.Items.Count > 0 Then
            Btn1.Enabled = True
            List1.SelectedIndex = 0
        Else
            Btn1.Enabled = False

        End If
        Btn2.Enabled = False
        OK_Button.Enabled = False

        ' Removes the rows but keeps the Stock_G table, so later Fill calls into the same name
        ' start empty.
        DS.Clear()
    End Sub

    Private Sub List1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.SelectedIndexChanged
        If List1.Items.Count > 0 Then
            ' Keeps the hidden code list selected on the same unit as the visible list.
            ListCode1.SelectedIndex = List1.SelectedIndex
        End If
    End Sub

    Private Sub List2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles List2.SelectedIndexChanged
        If List2.Items.Count > 0 Then
            ListCode2.SelectedIndex = List2.SelectedIndex
        End If
    End Sub

    Private Sub Btn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn1.Click
        ' Reads the selected items before removing them, because RemoveAt changes the selection.
        ' The moved unit goes to the end of List2.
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
        ' Once a unit sits in List2 there is something to transfer or move back, so OK and Btn2
        ' are enabled.
        OK_Button.Enabled = True
        Btn2.Enabled = True
        List2.SelectedIndex = 0
    End Sub

    Private Sub Btn2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn2.Click
        ListCode1.Items.Add(ListCode2.SelectedItem)
        List1.Items.Add(List2.SelectedItem)
        ListCode2.Items.RemoveAt(ListCode2.SelectedIndex)
        List2.Items.RemoveAt(List2.SelectedIndex)

        If List2.Items.Count > 0 Then
            Btn2.Enabled = True
            List2.SelectedIndex = 0
        Else
            Btn2.Enabled = False
            ' With List2 empty there is nothing to transfer, so OK is disabled again.
            OK_Button.Enabled = False
        End If
        Btn1.Enabled = True
        List1.SelectedIndex = 0
    End Sub

    Private Function SqlText(ByVal Value As String) As String
        ' Doubles single quotes for every backend, and for MySQL also doubles backslashes. For
        ' example, O'B\x becomes O''B\\x on MySQL and O''B\x otherwise.
        If DatabaseType = 2 Then Value = Replace(Value, "\", "\\")
        Return Replace(Value, "'", "''")
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Errors don't stop the procedure; the only place Err is inspected is after each
        ' Data_Insert.
        On Error Resume Next
        Dim FrmSF As New FrmSME3
        FrmSF.xMain = True
        Dim FormSME As FrmSNE1
        Dim NumB As Integer, NumStart As Integer
        Dim SFResult As Windows.Forms.DialogResult = FrmSF.ShowDialog(Me)
        FrmSF.Dispose()
        If SFResult = Windows.Forms.DialogResult.OK Then
            ' Choosing the source bill itself as the target ends the procedure without changes,
            ' before any connection is opened.
            If T_NumRec = NumRec Then
                Exit Sub
            ElseIf MsgBox(LMessage(38), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
                Dim PayTime As String = ""
                Me.Cursor = Cursors.WaitCursor

                ' Paired with Close_Net below; every path after this point reaches Close_Net.
                Open_Net()
                ' A zero T_NumRec means a new target bill. Add_Rec_Empty creates its Stock_F row,
                ' and the customer comes from the ACC_X record numbered FoFo when one exists.
                If T_NumRec = 0 Then
                    Read_NumB_Stock_F("نقاط البيع", NumB, "")
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, "مبيع طاولة", PayTime)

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
                    If DS.Tables("ACC_X").Rows.Count > 0 Then
                        NCustomer = DS.Tables("ACC_X").Rows(0)("Number").ToString
                        Customer = DS.Tables("ACC_X").Rows(0)("UserName").ToString
                    End If
                    DS.Tables("ACC_X").Clear()

                    CCode = ""

                    ' Only a newly created target gets the SalesMan stamped; an existing target
                    ' keeps its own.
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

                    ' For an existing target, its header values are read back so that the final
                    ' Stock_F update rewrites them unchanged.
                    NumB = DS.Tables("Stock_F").Rows(0)("NumB").ToString
                    PayTime = DS.Tables("Stock_F").Rows(0)("PayTime").ToString

                    SDate.Value = DS.Tables("Stock_F").Rows(0)("Date").ToString
                    NumCode = DS.Tables("Stock_F").Rows(0)("NumCode").ToString


                    SName = DS.Tables("Stock_F").Rows(0)("Name").ToString
                    SCode = DS.Tables("Stock_F").Rows(0)("Code").ToString
                    NCustomer = DS.Tables("Stock_F").Rows(0)("NCustomer").ToString
                    Customer = DS.Tables("Stock_F").Rows(0)("Customer").ToString
                    CCode = DS.Tables("Stock_F").Rows(0)("CCode").ToString

                    TPay = DS.Tables("Stock_F").Rows(0)("TPay").ToString
                    PayE = DS.Tables("Stock_F").Rows(0)("PayE").ToString

                    ' NumStart is the highest Num already on the target, so new lines append after
                    ' it. With no lines, Val of the empty result gives 0. A new target leaves
                    ' NumStart at 0, so its lines become 1, 2, 3 and so on.
                    Read_To_DataSet("SELECT MAX([Num]) AS [MaxNum] FROM [Stock_G] Where [Number] = @P0", "MaxNum", DS, T_NumRec)
                    NumStart = Val(DS.Tables("MaxNum").Rows(0)("MaxNum").ToString)

                    DS.Clear()
                End If

                Dim totl As Double, totaltv As Double
                Dim y As Integer
                For y = 0 To ListCode2.Items.Count - 1
                    If DatabaseType = 0 Then
                        ' Each moved unit re-reads its source line by code. Only Rows(0) is used,
                        ' so when several unflagged lines share a code, the first one returned is
                        ' the one that is moved and shrunk.
                        Adapt = New SqlDataAdapter("SELECT * FROM [Stock_G] Where [Code] = '" & SqlText(ListCode2.Items(y).ToString) & "' And [Number] = " & NumRec & " And [TypeE] = ''", GSQLConnection)
                        Adapt.Fill(DS, "Stock_G")
                    ElseIf DatabaseType = 1 Then
                        AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_G] Where [Code] = '" & SqlText(ListCode2.Items(y).ToString) & "' And [Number]" & " = " & NumRec & " And [TypeE] = ''", AccessConnection)
                        AAdapt.Fill(DS, "Stock_G")
                    ElseIf DatabaseType = 2 Then
                        MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_G Where Code = '" & SqlText(ListCode2.Items(y).ToString) & "' And Number = " & NumRec & " And TypeE = ''", MySQLConnection)
                        MAdapt.Fill(DS, "Stock_G")
                    End If
                    ' A unit whose line cannot be read is skipped; the others still move and the
                    ' target bill still gets its header.
                    If DS.Tables("Stock_G").Rows.Count = 0 Then
                        MsgBox("The item " & ListCode2.Items(y).ToString & " could not be read.", MsgBoxStyle.Critical, STitle)
                        Continue For
                    End If

                    ' Prices one unit. With UPrice 10, Discount 20, VAT 5 and Users_Digits 2, the
                    ' discount (applied only when Users_Check(20) is true) gives totl 8, and
                    ' totaltv is 0.4.
                    totl = DS.Tables("Stock_G").Rows(0)("UPrice").ToString
                    If Users_Check(20) = True Then
                        totl = Math.Round(totl - (totl * Val(DS.Tables("Stock_G").Rows(0)("Discount").ToString) / 100), Users_Digits)
                    End If
                    totaltv = Math.Round(totl * Val(DS.Tables("Stock_G").Rows(0)("VAT").ToString) / 100, Users_Digits)

                    Dim SDateX As String = Format(SDate.Value, S_Date)
                    Dim DateS As String = Format(SDate.Value, S_Date)
                    ' Err is reset so that the check after the insert reflects only this unit's
                    ' statement.
                    Err.Clear()
                    ' Line number NumStart + y + 1 follows the unit's position in List2. For
                    ' example, with NumStart 4, the units at y = 0 and 1 become Num 5 and 6. The
                    ' copy always has Qty 1, SolRet 0 and an empty TypeE.
                    Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", T_NumRec & ", " _
                                 & NumStart + y + 1 & ", '" _
                                 & SqlText(DS.Tables("Stock_G").Rows(0)("Stock").ToString) & "', '" _
                                 & SqlText(DS.Tables("Stock_G").Rows(0)("SGroup").ToString) & "', " _
                                 & DS.Tables("Stock_G").Rows(0)("NumCode").ToString & ", '" _
                                 & SqlText(DS.Tables("Stock_G").Rows(0)("Code").ToString) & "', '" _
                                 & SqlText(DS.Tables("Stock_G").Rows(0)("Name").ToString) & "', '" _
                                 & SqlText(DS.Tables("Stock_G").Rows(0)("Serial").ToString) & "', '" _
                                 & SqlText(DS.Tables("Stock_G").Rows(0)("BarCode").ToString) & "', '" _
                                 & SqlText(DS.Tables("Stock_G").Rows(0)("Note").ToString) & "', '" _
                                 & SqlText(DS.Tables("Stock_G").Rows(0)("Mensure").ToString) & "', '" _
                                 & SqlText(DS.Tables("Stock_G").Rows(0)("Color").ToString) & "', '" _
                                 & SDateX & "', '" _
                                 & DateS & "', '" _
                                 & SqlText(DS.Tables("Stock_G").Rows(0)("Type").ToString) & "', '', " _
                                 & DS.Tables("Stock_G").Rows(0)("Discount").ToString & ", " _
                                 & DS.Tables("Stock_G").Rows(0)("VAT").ToString & ", 1, " _
                                 & DS.Tables("Stock_G").Rows(0)("UPrice").ToString & ", " _
                                 & totl & ", " _
                                 & totaltv & ", 0, " _
                                 & Change_To_String(DS.Tables("Stock_G").Rows(0)("Gather").ToString))
                    ' A unit whose line could not be written stays in the source.
                    If Err.Number <> 0 Then
                        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
                        ' Continue For skips the clear at the end of the loop, so it is done here
                        ' to keep the next unit's Fill from stacking rows.
                        DS.Tables("Stock_G").Clear()
                        Continue For
                    End If

                    ' Reprices what stays in the source line after one unit leaves. With Qty 3 and
                    ' UPrice 10, the total is 20, then 16 after a 20% discount, and the VAT at 5%
                    ' is 0.8.
                    totl = Math.Round(Val(DS.Tables("Stock_G").Rows(0)("Qty").ToString - 1) * Val(DS.Tables("Stock_G").Rows(0)("UPrice").ToString), Users_Digits)
                    If Users_Check(20) = True Then
                        totl = Math.Round(totl - (totl * Val(DS.Tables("Stock_G").Rows(0)("Discount").ToString) / 100), Users_Digits)
                    End If
                    totaltv = Math.Round(totl * Val(DS.Tables("Stock_G").Rows(0)("VAT").ToString) / 100, Users_Digits)

                    ' Lines with more than one unit lose one unit; a single-unit line is deleted,
                    ' because its only unit now lives in the target.
                    If DS.Tables("Stock_G").Rows(0)("Qty").ToString > 1 Then
                        Data_UpDate("Stock_G", "[Qty] = [Qty] - 1, [Total] = " & totl & ", [TVAT] = " & totaltv, " Where [Number] = " & NumRec & " And [Num] = " & DS.Tables("Stock_G").Rows(0)("Num").ToString)
                    Else
                        Data_Delete("Stock_G", " Where [Number] = " & NumRec & " And [Num] = " & DS.Tables("Stock_G").Rows(0)("Num").ToString)
                    End If
                    DS.Tables("Stock_G").Clear()
                Next
                ' Runs even if every unit was skipped, so the target header is always written. It
                ' uses the NumB, PayTime and customer values from either branch above and sets
                ' NumOrder to the current hour and minute, for example 14:30.
                Data_UpDate("Stock_F", "[NumInv] = '" & NumB & "', [NumB] = " & NumB & ", [CodeInv] = 8, [Date] = '" & Format(SDate.Value, S_Date) & "', [NumOrder] = '" & Now.Hour & ":" & Now.Minute & "', [NoInv] = 'نقاط البيع', [NoInvE] = 'POS Cash', [NumCode] = " & NumCode & ", [Code] = '" & SqlText(SCode) & "', [Name] = '" & SqlText(SName) & "', [NCustomer] = " & NCustomer & ", [CCode] = '" & SqlText(CCode) & "', [Customer] = '" & SqlText(Customer) & "', [TSale] = 'مبيع طاولة', [TSaleE] = 'Eat in Price', [PayTime] = " & PayTime & ", [TPay] = '" & SqlText(TPay) & "', [TPayE] = '" & SqlText(To_English(TPay)) & "', [PayE] = '" & SqlText(PayE) & "', [UserName] = '" & SqlText(Users_UserName) & "'", " Where [Number] = " & T_NumRec)

                Close_Net()
                Me.Cursor = Cursors.Default

                ' Opens FrmSNE1 after the connection is closed, with New_Edit(18) set just before
                ' it is shown.
                FormSME = New FrmSNE1
                New_Edit(18) = True
                FormSME.ShowDialog(Me)
                FormSME.Dispose()

                ' Returning OK tells the caller that a transfer was written and the source bill
                ' has changed.
                Me.DialogResult = Windows.Forms.DialogResult.OK

                Me.Close()
            End If
        Else
            Exit Sub
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
