Imports System.Data.SqlClient
Imports System.Data
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Partial Public Class FrmSNE1
    Inherits System.Windows.Forms.Form

    Private Sub Fill_Card()

        ' A failing assignment is skipped, so that field keeps the default set below.
        On Error Resume Next
        ' dano stays False through loading and becomes True only after Majed runs. Keep that
        ' order.
        dano = False
        SDate.Value = Now.Date

        Audit.Checked = Not Users_EmpChk(95)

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

        ' Hours 0–5 count as the previous trading day, so a sale at 02:30 gets the day before's
        ' date.
        If Now.Hour <= 5 Then
            SDate.Value = DateAdd("D", -1, Now.Date)
        End If

        SolM = Users_SolM1
        PayE = "Cash"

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

        ' A row for NumRec means an existing sale is reloaded. No row means a new sale is started.
        If DS.Tables("Stock_F").Rows.Count > 0 Then

            NumB = DS.Tables("Stock_F").Rows(0)("NumB").ToString
            CPay = DS.Tables("Stock_F").Rows(0)("CPay").ToString
            Pay = Val(DS.Tables("Stock_F").Rows(0)("Pay").ToString)
            tFoFo = DS.Tables("Stock_F").Rows(0)("NCustomer").ToString

            NumInv.Text = DS.Tables("Stock_F").Rows(0)("NumInv").ToString
            PayTime.Text = DS.Tables("Stock_F").Rows(0)("PayTime").ToString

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
            Send = DS.Tables("Stock_F").Rows(0)("Send").ToString
            tTPay = DS.Tables("Stock_F").Rows(0)("TPayE").ToString
            tNoInv = DS.Tables("Stock_F").Rows(0)("NoInvE").ToString

            PayE = DS.Tables("Stock_F").Rows(0)("PayE").ToString

            SolD = DS.Tables("Stock_F").Rows(0)("SolD").ToString
            SolPay = DS.Tables("Stock_F").Rows(0)("SolPay").ToString

            Me.Text = "Point of Sale (Eat in) / " & DS.Tables("Stock_F").Rows(0)("UserName").ToString & " - " & DS.Tables("Stock_F").Rows(0)("NumB").ToString & " - Last Update : " & Format(CDate(DS.Tables("Stock_F").Rows(0)("LastDate").ToString), "dd/MM/yyyy") & " - " & DS.Tables("Stock_F").Rows(0)("NumOrder").ToString

            TPay.Text = DS.Tables("Stock_F").Rows(0)("TPayE").ToString
            SP.Checked = DS.Tables("Stock_F").Rows(0)("SP").ToString

            Audit.Checked = DS.Tables("Stock_F").Rows(0)("Audit").ToString

        Else

            ' On a new sale, tFoFo and tTPay keep the values they held before this call. If no
            ' ACC_X row matches, the customer fields stay blank.
            Read_To_DataSet("SELECT * FROM [ACC_X] Where [Number] = " & tFoFo, "ACC_X", DS)
            If DS.Tables("ACC_X").Rows.Count > 0 Then
                CCode.Text = DS.Tables("ACC_X").Rows(0)("Note").ToString
                NCustomer = DS.Tables("ACC_X").Rows(0)("Number").ToString
                Customer.Text = DS.Tables("ACC_X").Rows(0)("UserName").ToString
            End If

            DS.Tables("ACC_X").Clear()

            GroupBox3.Text = " VIP "

            TPay.Text = tTPay
            SP.Checked = False

            'New Card Record
            Read_NumB_Stock_F("نقاط البيع", NumB, "")
            ' The pay time is worked out from SDate and TPay.Text, so TPay must be set first.
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)

            Me.Text = "Point of Sale (Eat in) / " & Users_UserName & " - New - " & NumB
        End If

        ' New_Edit(18) is switched on only when the sale has not been sent.
        If Not New_Edit(18) And Not Send Then
            New_Edit(18) = True
        End If

        DS.Clear()

        Majed()

        dano = True

        Ref()
        SumNumbers()
        Read_Customer_VIP()

        ' These run after Ref and SumNumbers, so SolNet.Text is read after those calls. For
        ' example, SolD 20, SolPay 50 and net 80 give cash 20, credit 30 and debit 30.
        PCash = SolD
        PCredit = Math.Round(SolPay - SolD, Users_Digits)
        PDebit = Math.Round(Val(SolNet.Text) - SolPay, Users_Digits)

        ' The count is taken once, and index 0 is removed each pass as the rows shift up, which
        ' empties the grid.
        For i = 0 To OldDG.RowCount - 1
            OldDG.Rows.RemoveAt(0)
        Next

        CmdAddOrder.BackColor = Color.White

        BBarCode.Focus()
        Open_Pole()

    End Sub

    ''' <summary>
    ''' Sets Ok to True when no eat-in sale has this invoice number, or when the first match read is
    ''' this sale itself (NumRec). Otherwise Ok is False. Only the first matching row is checked.
    ''' </summary>
    Private Sub Is_Older()

        ' If the query fails, the lines below are skipped and Ok keeps whatever value it held
        ' before the call.
        On Error Resume Next

        ' DatabaseType 0, 1 and 2 run the same lookup on SQL Server, Access and MySQL.
        If DatabaseType = 0 Then
            GSQLCmd.Parameters.Clear()
            GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = 'نقاط البيع' And [NumInv] = @NumInv"
            GSQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If Not GDR.HasRows Then
                Ok = True
            Else
                If GDR("Number") = NumRec Then
                    Ok = True
                ElseIf GDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            GDR.Close()
            ' The command is shared, so its parameters are cleared so @NumInv is not carried into
            ' its next use.
            GSQLCmd.Parameters.Clear()
        ElseIf DatabaseType = 1 Then
            AccessCmd.Parameters.Clear()
            ' OleDb binds ? placeholders by position, so the name given below is not used for
            ' matching.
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

End Class
