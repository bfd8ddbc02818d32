#Region "Imports"

Imports System.Data.OleDb
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports System.Data.SqlCeException
Imports System.Data.SqlServerCe
Imports Microsoft.SqlServer

#End Region


Partial Public Class FrmQUABELIX1
    Inherits System.Windows.Forms.Form

#Region "Controls"

#End Region

#Region "Variables"

#End Region

#Region "Functions"

  Private Sub Fill_Card()

    ' Any failing line, such as a CInt or CDate on an empty or malformed column, is skipped and
    ' the field keeps the default set above it.
    On Error Resume Next
    dano = False
    SDate.Value = Now.Date
    Audit.Checked = Not Users_EmpChk(95)
    TSale.Text = "مبيع طاولة"
    Payment = 0
    Send = False
    NumB = 0
    NumInv.Text = ""
    Note.Text = ""
    Discount = 0
    SolH.Text = CStr(0)
    SolOther.Text = CStr(0)
    MVAT.Text = CStr(0)
    CPay = 0
    SalesMan.Text = Users_UserName
    CheckBox1.Checked = False
    ' Sales made up to 05:59 are dated to the previous day, so late-night orders count toward the
    ' business day they started in.
    If Now.Hour <= 5 Then
      SDate.Value = DateAdd("D", -1, Now.Date)
    End If
    SolM = Users_SolM1
    PayE = "Cash"
    NumCode = CInt(Users_NumCode3)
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

    ' A matching Stock_F row means an existing order is being opened; otherwise the Else branch
    ' starts a new order.
    Call Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & CStr(NumRec), "Stock_F", DS)
    If DS.Tables("Stock_F").Rows.Count > 0 Then
      NumB = CInt(DS.Tables("Stock_F").Rows(0).Item("NumB").ToString)
      CPay = CInt(DS.Tables("Stock_F").Rows(0).Item("CPay").ToString)
      Pay = CInt(Val(DS.Tables("Stock_F").Rows(0).Item("Pay").ToString))
      tFoFo = CInt(DS.Tables("Stock_F").Rows(0).Item("NCustomer").ToString)
      NumInv.Text = DS.Tables("Stock_F").Rows(0).Item("NumInv").ToString
      PayTime.Text = DS.Tables("Stock_F").Rows(0).Item("PayTime").ToString
      SDate.Value = CDate(DS.Tables("Stock_F").Rows(0).Item("Date").ToString)
      NumCode = CInt(DS.Tables("Stock_F").Rows(0).Item("NumCode").ToString)
      SName.Text = DS.Tables("Stock_F").Rows(0).Item("Name").ToString
      SCode = DS.Tables("Stock_F").Rows(0).Item("Code").ToString
      NCustomer = CInt(DS.Tables("Stock_F").Rows(0).Item("NCustomer").ToString)
      Customer.Text = DS.Tables("Stock_F").Rows(0).Item("Customer").ToString
      CCode.Text = DS.Tables("Stock_F").Rows(0).Item("CCode").ToString
      SMoney = DS.Tables("Stock_F").Rows(0).Item("Money").ToString
      RMoney = DS.Tables("Stock_F").Rows(0).Item("RMoney").ToString
      SolM = CDbl(DS.Tables("Stock_F").Rows(0).Item("SolM").ToString)
      Discount = CDbl(DS.Tables("Stock_F").Rows(0).Item("Discount").ToString)
      SolOther.Text = DS.Tables("Stock_F").Rows(0).Item("SolOther").ToString
      MVAT.Text = DS.Tables("Stock_F").Rows(0).Item("MVAT").ToString
      SolH.Text = DS.Tables("Stock_F").Rows(0).Item("SolH").ToString
      Payment = CDbl(DS.Tables("Stock_F").Rows(0).Item("Payment").ToString)
      SalesMan.Text = DS.Tables("Stock_F").Rows(0).Item("SalesMan").ToString
      Note.Text = DS.Tables("Stock_F").Rows(0).Item("Note").ToString
      Send = CBool(DS.Tables("Stock_F").Rows(0).Item("Send").ToString)
      tTPay = DS.Tables("Stock_F").Rows(0).Item("TPay").ToString
      tNoInv = DS.Tables("Stock_F").Rows(0).Item("NoInv").ToString
      PayE = DS.Tables("Stock_F").Rows(0).Item("PayE").ToString
      SolD = CDbl(DS.Tables("Stock_F").Rows(0).Item("SolD").ToString)
      SolPay = CDbl(DS.Tables("Stock_F").Rows(0).Item("SolPay").ToString)
      Me.Text = "نقاط البيع (طاولات) / " & DS.Tables("Stock_F").Rows(0).Item("UserName").ToString & " - " & _
                DS.Tables("Stock_F").Rows(0).Item("NumB").ToString & " - آخر تحديث : " & _
                Format(CDate(DS.Tables("Stock_F").Rows(0).Item("LastDate").ToString), "dd/MM/yyyy") & " - " & _
                DS.Tables("Stock_F").Rows(0).Item("NumOrder").ToString
      TPay.Text = DS.Tables("Stock_F").Rows(0).Item("TPay").ToString
      SP.Checked = CBool(DS.Tables("Stock_F").Rows(0).Item("SP").ToString)
      Audit.Checked = CBool(DS.Tables("Stock_F").Rows(0).Item("Audit").ToString)
    Else


      ' In this branch tFoFo is not read from a row, so it keeps the customer number from the last
      ' order this form loaded.
      Read_To_DataSet("SELECT * FROM [ACC_X] Where [Number] = " & CStr(tFoFo), "ACC_X", DS)
      If DS.Tables("ACC_X").Rows.Count > 0 Then
        CCode.Text = DS.Tables("ACC_X").Rows(0).Item("Note").ToString
        NCustomer = CInt(DS.Tables("ACC_X").Rows(0).Item("Number").ToString)
        Customer.Text = DS.Tables("ACC_X").Rows(0).Item("UserName").ToString
      End If
      DS.Tables("ACC_X").Clear()

      ' New orders carry the VIP label, the last loaded TPay, and a fresh NumB and PayTime from
      ' the point-of-sale series.
      GroupBox3.Text = " VIP "
      TPay.Text = tTPay
      SP.Checked = False
      Read_NumB_Stock_F("نقاط البيع", NumB, "")
      Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
      Me.Text = "نقاط البيع (طاولات) / " & Users_UserName & " - جديد - " & CStr(NumB)
    End If
    ' An order already marked as sent is never switched into edit mode here.
    If Not New_Edit(18) And Not Send Then New_Edit(18) = True

    DS.Clear()
    Majed()
    ' dano stays False while the fields are filled and turns True only before the refresh and
    ' totals run.
    dano = True
    Ref()
    SumNumbers()
    Read_Customer_VIP()
    ' Splits the net total into cash, credit and debit parts. For example, with net 100, SolPay 70
    ' and SolD 50, this gives PCash 50, PCredit 20 and PDebit 30, with each part rounded to
    ' Users_Digits.
    PCash = SolD
    PCredit = Math.Round(SolPay - SolD, Users_Digits)
    PDebit = Math.Round(Val(SolNet.Text) - SolPay, Users_Digits)

    ' The row count is taken once before the loop. Index 0 is removed on each pass because the
    ' remaining rows shift up.
    For i As Integer = 0 To OldDG.RowCount - 1
      OldDG.Rows.RemoveAt(0)
    Next
    CmdAddOrder.BackColor = Color.White
    BBarCode.Focus()
    Call Open_Pole()
  End Sub

  ''' <summary>
  ''' Sets Ok to True when no point-of-sale record has this invoice number, or when the match is
  ''' this record itself. It sets Ok to False when the number belongs to a different record.
  ''' </summary>
  Private Sub Is_Older()
    On Error Resume Next

    If DatabaseType = DatabaseTypes.SqlServerCe Then
      ' The invoice number is passed as a parameter, and only the fixed sale-type label is written
      ' into the SQL text.
      GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = '" & "نقاط البيع" & "' And [NumInv] = @NumInv"
      GSQLCmd.Parameters.Clear()
      GSQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
      GDR = GSQLCmd.ExecuteReader

      ' Only the first matching row is read and compared with NumRec.
      GDR.Read()
      If Not GDR.HasRows Then
        Ok = True
      ElseIf GDR.Item("Number") = NumRec Then
        Ok = True
      ElseIf GDR.Item("Number") <> NumRec Then
        Ok = False
      End If
      GDR.Close()
      GSQLCmd.Parameters.Clear()
    End If

    If DatabaseType = DatabaseTypes.Access Then
      AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = '" & "نقاط البيع" & "' And [NumInv] = @NumInv"
      AccessCmd.Parameters.Clear()
      AccessCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
      AccessDR = AccessCmd.ExecuteReader

      AccessDR.Read()
      If Not AccessDR.HasRows Then
        Ok = True
      ElseIf AccessDR.Item("Number") = NumRec Then
        Ok = True
      ElseIf AccessDR.Item("Number") <> NumRec Then
        Ok = False
      End If
      AccessDR.Close()
      AccessCmd.Parameters.Clear()
    End If

    If DatabaseType = DatabaseTypes.SqlServer Then
      ' This branch uses the MySQL command, so table and column names are written without square
      ' brackets.
      MySQLCmd.CommandText = "Select Number from Stock_F Where NoInv = '" & "نقاط البيع" & "' And NumInv = @NumInv"
      MySQLCmd.Parameters.Clear()
      MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
      MyDR = MySQLCmd.ExecuteReader

      MyDR.Read()
      If Not MyDR.HasRows Then
        Ok = True
      ElseIf MyDR.Item("Number") = NumRec Then
        Ok = True
      ElseIf MyDR.Item("Number") <> NumRec Then
        Ok = False
      End If
      MyDR.Close()
      MySQLCmd.Parameters.Clear()
    End If

  End Sub
#End Region

End Class
