Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports MySql.Data.MySqlClient
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports Microsoft.VisualBasic.Compatibility.VB6

''' <summary>
''' Dim makes these fields private to this module, created once per run.
''' </summary>
Module Module5
    ''' <summary>
    ''' DS is the single DataSet that every routine here reads through. Read_To_DataSet adds a table
    ''' to it under the name it is given, and the two copy subs look that table up again by the same
    ''' name. The callers clear it after each table, so while a copy loop runs DS holds only the
    ''' rows of that table. In the sales export it also holds the Stock_G lines of the current
    ''' header.
    ''' </summary>
    Dim DS As DataSet = New DataSet
    ''' <summary>
    ''' TDataRc is the write side of almost every copy. A caller opens it with Open_Rec on dbTemp
    ''' for one target table, calls Add_To_Temp once per source row, and closes it before opening it
    ''' on the next table. Because it is one shared object, only one target table can be filled
    ''' through it at a time.
    ''' </summary>
    Dim TDataRc As New ADODB.Recordset
    ''' <summary>
    ''' TDataRc1 gives a second target that can stay open beside TDataRc. Only Add_To_Temp1 writes
    ''' to it. The sales export keeps it open on Stock_G while TDataRc is open on Stock_F, so each
    ''' header and its lines are written in the same pass.
    ''' </summary>
    Dim TDataRc1 As New ADODB.Recordset
    ''' <summary>
    ''' Adds one new record to TDataRc and fills it from row X of the DS table named S. X is a
    ''' zero-based row index. Columns are matched by the same name on both sides. TDataRc must
    ''' already be open and updatable, on a structure that has the columns listed for S. This sub
    ''' does not open, move or close it.
    ''' </summary>
    Private Sub Add_To_Temp(ByVal X As Integer, ByVal S As String)
        ' Every failing statement is skipped, not reported. This covers a column missing on either
        ' side, a row index out of range, an empty table, a table name not present in DS, and a
        ' value the target field refuses. Each of these leaves that field at the new record's
        ' default, and the copy carries on. No error reaches the caller, so a wrong S or X shows
        ' up only as blank fields in the copied record.
        On Error Resume Next
        ' AddNew comes first so that every assignment below lands on a fresh record instead of
        ' overwriting the recordset's current one. Because it sits outside the Select Case, a
        ' table name with no branch still adds a record. Update then saves that record with no
        ' fields filled.
        TDataRc.AddNew()
        ' Each branch copies only the columns it names. A column added to a table in DS, or to the
        ' matching temporary structure, is not copied until a line for it is added to that table's
        ' branch here. Columns left out keep the target's defaults. Within a branch the order of
        ' the lines does not matter, because each assignment addresses its field by name.
        Select Case S
            ' The Select Case has 34 branches, and BackUp_Database_Access calls this sub with each
            ' of their names exactly once, table by table. The sales export reaches only ACC_A,
            ' ACC_B, ACC_X, ACC_Z, Stock_A, Stock_C, Stock_W, Stock_V and Stock_F through this
            ' sub. A name spelled differently from every Case text reaches no branch at all.
            Case "ACC_A"
                ' Every value goes through ToString before assignment, so it reaches the recordset
                ' as text. A DBNull becomes an empty string. Dates and decimals are written in the
                ' current culture's format; for example, 12.5 becomes "12,5" under a culture that
                ' uses a comma as the decimal separator, and the target must read it back the same
                ' way. Any conversion back to a date or number happens on the recordset side. If
                ' that conversion fails, the assignment is skipped under Resume Next and the field
                ' keeps its default.
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("Name").Value = DS.Tables(S).Rows(X).Item("Name").ToString
                TDataRc.Fields("CodeR").Value = DS.Tables(S).Rows(X).Item("CodeR").ToString
                TDataRc.Fields("NameR").Value = DS.Tables(S).Rows(X).Item("NameR").ToString
                TDataRc.Fields("Mos").Value = DS.Tables(S).Rows(X).Item("Mos").ToString
                TDataRc.Fields("NoName").Value = DS.Tables(S).Rows(X).Item("NoName").ToString
                TDataRc.Fields("SNoName").Value = DS.Tables(S).Rows(X).Item("SNoName").ToString
                TDataRc.Fields("SNoNameE").Value = DS.Tables(S).Rows(X).Item("SNoNameE").ToString
                TDataRc.Fields("NameKh").Value = DS.Tables(S).Rows(X).Item("NameKh").ToString
                TDataRc.Fields("NameKhE").Value = DS.Tables(S).Rows(X).Item("NameKhE").ToString
                TDataRc.Fields("Maden").Value = DS.Tables(S).Rows(X).Item("Maden").ToString
                TDataRc.Fields("Daen").Value = DS.Tables(S).Rows(X).Item("Daen").ToString
                TDataRc.Fields("Sol").Value = DS.Tables(S).Rows(X).Item("Sol").ToString
                TDataRc.Fields("Bak").Value = DS.Tables(S).Rows(X).Item("Bak").ToString
                TDataRc.Fields("Rased").Value = DS.Tables(S).Rows(X).Item("Rased").ToString
                TDataRc.Fields("SRased").Value = DS.Tables(S).Rows(X).Item("SRased").ToString
                TDataRc.Fields("SRasedE").Value = DS.Tables(S).Rows(X).Item("SRasedE").ToString
                TDataRc.Fields("Money").Value = DS.Tables(S).Rows(X).Item("Money").ToString
                TDataRc.Fields("RMoney").Value = DS.Tables(S).Rows(X).Item("RMoney").ToString
                TDataRc.Fields("Kind").Value = DS.Tables(S).Rows(X).Item("Kind").ToString
                TDataRc.Fields("KindE").Value = DS.Tables(S).Rows(X).Item("KindE").ToString
                TDataRc.Fields("KindR").Value = DS.Tables(S).Rows(X).Item("KindR").ToString
                ' If the source column holds a DateTime, ToString gives its full text including a
                ' time part, even when the stored value has none. The target field therefore has
                ' to accept a date followed by a midnight time in the current culture's layout.
                TDataRc.Fields("Date").Value = DS.Tables(S).Rows(X).Item("Date").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("Nationality").Value = DS.Tables(S).Rows(X).Item("Nationality").ToString
                TDataRc.Fields("Phone1").Value = DS.Tables(S).Rows(X).Item("Phone1").ToString
                TDataRc.Fields("Phone2").Value = DS.Tables(S).Rows(X).Item("Phone2").ToString
                TDataRc.Fields("Phone3").Value = DS.Tables(S).Rows(X).Item("Phone3").ToString
                TDataRc.Fields("Fax").Value = DS.Tables(S).Rows(X).Item("Fax").ToString
                TDataRc.Fields("Identity").Value = DS.Tables(S).Rows(X).Item("Identity").ToString
                TDataRc.Fields("EMail").Value = DS.Tables(S).Rows(X).Item("EMail").ToString
                TDataRc.Fields("Web").Value = DS.Tables(S).Rows(X).Item("Web").ToString
                TDataRc.Fields("Addr1").Value = DS.Tables(S).Rows(X).Item("Addr1").ToString
                TDataRc.Fields("Addr2").Value = DS.Tables(S).Rows(X).Item("Addr2").ToString
                TDataRc.Fields("Addr3").Value = DS.Tables(S).Rows(X).Item("Addr3").ToString
                TDataRc.Fields("Addr4").Value = DS.Tables(S).Rows(X).Item("Addr4").ToString
                TDataRc.Fields("Addr5").Value = DS.Tables(S).Rows(X).Item("Addr5").ToString
                TDataRc.Fields("Addr6").Value = DS.Tables(S).Rows(X).Item("Addr6").ToString
                TDataRc.Fields("TSale").Value = DS.Tables(S).Rows(X).Item("TSale").ToString
                TDataRc.Fields("TSaleE").Value = DS.Tables(S).Rows(X).Item("TSaleE").ToString
                TDataRc.Fields("Discount").Value = DS.Tables(S).Rows(X).Item("Discount").ToString
                TDataRc.Fields("Gift").Value = DS.Tables(S).Rows(X).Item("Gift").ToString
                TDataRc.Fields("TPay").Value = DS.Tables(S).Rows(X).Item("TPay").ToString
                TDataRc.Fields("TPayE").Value = DS.Tables(S).Rows(X).Item("TPayE").ToString
                TDataRc.Fields("Day").Value = DS.Tables(S).Rows(X).Item("Day").ToString
                TDataRc.Fields("PayPer").Value = DS.Tables(S).Rows(X).Item("PayPer").ToString
                TDataRc.Fields("SP").Value = DS.Tables(S).Rows(X).Item("SP").ToString
                ' Tools is the column that the sales export filters ACC_A on and afterwards sets
                ' to True. A Boolean cell turns into "True" or "False" here, so the copy carries
                ' the flag as it stood when the rows were read, before that marking.
                TDataRc.Fields("Tools").Value = DS.Tables(S).Rows(X).Item("Tools").ToString
                TDataRc.Fields("SSelect").Value = DS.Tables(S).Rows(X).Item("SSelect").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                ' LastDate is copied as text like every other column. The copy stamps no new date,
                ' so the target record keeps the source's value.
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString

            ' ACC_B shares many column names with ACC_A but lacks several of ACC_A's columns, such
            ' as Date, Kind, EMail and Web. It also adds FRased and Allow. So the two branches
            ' cannot be merged or pasted over each other when either table changes.
            Case "ACC_B"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("Name").Value = DS.Tables(S).Rows(X).Item("Name").ToString
                TDataRc.Fields("CodeR").Value = DS.Tables(S).Rows(X).Item("CodeR").ToString
                TDataRc.Fields("NameR").Value = DS.Tables(S).Rows(X).Item("NameR").ToString
                TDataRc.Fields("Mos").Value = DS.Tables(S).Rows(X).Item("Mos").ToString
                TDataRc.Fields("NoName").Value = DS.Tables(S).Rows(X).Item("NoName").ToString
                TDataRc.Fields("SNoName").Value = DS.Tables(S).Rows(X).Item("SNoName").ToString
                TDataRc.Fields("SNoNameE").Value = DS.Tables(S).Rows(X).Item("SNoNameE").ToString
                TDataRc.Fields("Maden").Value = DS.Tables(S).Rows(X).Item("Maden").ToString
                TDataRc.Fields("Daen").Value = DS.Tables(S).Rows(X).Item("Daen").ToString
                TDataRc.Fields("Rased").Value = DS.Tables(S).Rows(X).Item("Rased").ToString
                TDataRc.Fields("SRased").Value = DS.Tables(S).Rows(X).Item("SRased").ToString
                TDataRc.Fields("SRasedE").Value = DS.Tables(S).Rows(X).Item("SRasedE").ToString
                TDataRc.Fields("FRased").Value = DS.Tables(S).Rows(X).Item("FRased").ToString
                TDataRc.Fields("Money").Value = DS.Tables(S).Rows(X).Item("Money").ToString
                TDataRc.Fields("RMoney").Value = DS.Tables(S).Rows(X).Item("RMoney").ToString
                TDataRc.Fields("KindR").Value = DS.Tables(S).Rows(X).Item("KindR").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("Nationality").Value = DS.Tables(S).Rows(X).Item("Nationality").ToString
                TDataRc.Fields("Phone1").Value = DS.Tables(S).Rows(X).Item("Phone1").ToString
                TDataRc.Fields("Phone2").Value = DS.Tables(S).Rows(X).Item("Phone2").ToString
                TDataRc.Fields("Phone3").Value = DS.Tables(S).Rows(X).Item("Phone3").ToString
                TDataRc.Fields("Fax").Value = DS.Tables(S).Rows(X).Item("Fax").ToString
                TDataRc.Fields("Identity").Value = DS.Tables(S).Rows(X).Item("Identity").ToString
                TDataRc.Fields("Addr1").Value = DS.Tables(S).Rows(X).Item("Addr1").ToString
                TDataRc.Fields("Addr2").Value = DS.Tables(S).Rows(X).Item("Addr2").ToString
                TDataRc.Fields("Addr3").Value = DS.Tables(S).Rows(X).Item("Addr3").ToString
                TDataRc.Fields("Addr4").Value = DS.Tables(S).Rows(X).Item("Addr4").ToString
                TDataRc.Fields("Addr5").Value = DS.Tables(S).Rows(X).Item("Addr5").ToString
                TDataRc.Fields("Addr6").Value = DS.Tables(S).Rows(X).Item("Addr6").ToString
                TDataRc.Fields("Allow").Value = DS.Tables(S).Rows(X).Item("Allow").ToString
                ' For ACC_B the sales export filters on SP, not on Tools, and this list has no
                ' Tools column. So this SP value is the one that decides whether a customer row
                ' goes out in a later export.
                TDataRc.Fields("SP").Value = DS.Tables(S).Rows(X).Item("SP").ToString
                TDataRc.Fields("SSelect").Value = DS.Tables(S).Rows(X).Item("SSelect").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString

            ' ACC_D and ACC_E are copied back to back in the backup. They share the column names
            ' Number, Date, Code, Maden, Daen, Money, RMoney, SolM, Note, Abeer and NumInv.
            ' ACC_D's code group carries a D suffix (NumCodeD, CodeD, NameD), while ACC_E uses
            ' NumCode and Name, so a line moved between the two branches must have its name
            ' changed.
            Case "ACC_D"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Date").Value = DS.Tables(S).Rows(X).Item("Date").ToString
                TDataRc.Fields("NumB").Value = DS.Tables(S).Rows(X).Item("NumB").ToString
                TDataRc.Fields("NumRec").Value = DS.Tables(S).Rows(X).Item("NumRec").ToString
                TDataRc.Fields("NumInv").Value = DS.Tables(S).Rows(X).Item("NumInv").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("NoInv").Value = DS.Tables(S).Rows(X).Item("NoInv").ToString
                TDataRc.Fields("NoInvE").Value = DS.Tables(S).Rows(X).Item("NoInvE").ToString
                TDataRc.Fields("Maden").Value = DS.Tables(S).Rows(X).Item("Maden").ToString
                TDataRc.Fields("Daen").Value = DS.Tables(S).Rows(X).Item("Daen").ToString
                TDataRc.Fields("Betwen").Value = DS.Tables(S).Rows(X).Item("Betwen").ToString
                TDataRc.Fields("Money").Value = DS.Tables(S).Rows(X).Item("Money").ToString
                TDataRc.Fields("RMoney").Value = DS.Tables(S).Rows(X).Item("RMoney").ToString
                TDataRc.Fields("SolM").Value = DS.Tables(S).Rows(X).Item("SolM").ToString
                TDataRc.Fields("NumCodeD").Value = DS.Tables(S).Rows(X).Item("NumCodeD").ToString
                TDataRc.Fields("CodeD").Value = DS.Tables(S).Rows(X).Item("CodeD").ToString
                TDataRc.Fields("NameD").Value = DS.Tables(S).Rows(X).Item("NameD").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("Abeer").Value = DS.Tables(S).Rows(X).Item("Abeer").ToString
                TDataRc.Fields("SP").Value = DS.Tables(S).Rows(X).Item("SP").ToString
                TDataRc.Fields("Audit").Value = DS.Tables(S).Rows(X).Item("Audit").ToString
                TDataRc.Fields("Send").Value = DS.Tables(S).Rows(X).Item("Send").ToString
                TDataRc.Fields("SSend").Value = DS.Tables(S).Rows(X).Item("SSend").ToString
                TDataRc.Fields("SSendE").Value = DS.Tables(S).Rows(X).Item("SSendE").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString

            ' ACC_E lists no UserName or LastDate, unlike ACC_D. If the target table has those
            ' fields, they keep their defaults in the copied record.
            Case "ACC_E"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Num").Value = DS.Tables(S).Rows(X).Item("Num").ToString
                TDataRc.Fields("Money").Value = DS.Tables(S).Rows(X).Item("Money").ToString
                TDataRc.Fields("RMoney").Value = DS.Tables(S).Rows(X).Item("RMoney").ToString
                TDataRc.Fields("SolM").Value = DS.Tables(S).Rows(X).Item("SolM").ToString
                TDataRc.Fields("NumCode").Value = DS.Tables(S).Rows(X).Item("NumCode").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("Name").Value = DS.Tables(S).Rows(X).Item("Name").ToString
                TDataRc.Fields("Maden").Value = DS.Tables(S).Rows(X).Item("Maden").ToString
                TDataRc.Fields("Daen").Value = DS.Tables(S).Rows(X).Item("Daen").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("Abeer").Value = DS.Tables(S).Rows(X).Item("Abeer").ToString
                TDataRc.Fields("SNumInv").Value = DS.Tables(S).Rows(X).Item("SNumInv").ToString
                TDataRc.Fields("NumInv").Value = DS.Tables(S).Rows(X).Item("NumInv").ToString
                TDataRc.Fields("SNumDoc").Value = DS.Tables(S).Rows(X).Item("SNumDoc").ToString
                TDataRc.Fields("NumDoc").Value = DS.Tables(S).Rows(X).Item("NumDoc").ToString
                TDataRc.Fields("Type").Value = DS.Tables(S).Rows(X).Item("Type").ToString
                TDataRc.Fields("NCustomer").Value = DS.Tables(S).Rows(X).Item("NCustomer").ToString
                TDataRc.Fields("CCode").Value = DS.Tables(S).Rows(X).Item("CCode").ToString
                TDataRc.Fields("Customer").Value = DS.Tables(S).Rows(X).Item("Customer").ToString
                TDataRc.Fields("Date").Value = DS.Tables(S).Rows(X).Item("Date").ToString

            ' ACC_K keeps six date columns (FDate through EmDate), five receipt numbers (NumRec1
            ' to NumRec5) and three code groups of NumCode, Code and Name numbered 1 to 3. Each of
            ' these has its own line, so a further numbered column needs a further line here.
            Case "ACC_K"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("NumB").Value = DS.Tables(S).Rows(X).Item("NumB").ToString
                TDataRc.Fields("NumDoc").Value = DS.Tables(S).Rows(X).Item("NumDoc").ToString
                TDataRc.Fields("Type").Value = DS.Tables(S).Rows(X).Item("Type").ToString
                TDataRc.Fields("NoInv").Value = DS.Tables(S).Rows(X).Item("NoInv").ToString
                TDataRc.Fields("NoInvE").Value = DS.Tables(S).Rows(X).Item("NoInvE").ToString
                TDataRc.Fields("FDate").Value = DS.Tables(S).Rows(X).Item("FDate").ToString
                TDataRc.Fields("TDate").Value = DS.Tables(S).Rows(X).Item("TDate").ToString
                TDataRc.Fields("PDate").Value = DS.Tables(S).Rows(X).Item("PDate").ToString
                TDataRc.Fields("RDate").Value = DS.Tables(S).Rows(X).Item("RDate").ToString
                TDataRc.Fields("EnDate").Value = DS.Tables(S).Rows(X).Item("EnDate").ToString
                TDataRc.Fields("EmDate").Value = DS.Tables(S).Rows(X).Item("EmDate").ToString
                TDataRc.Fields("NumRec1").Value = DS.Tables(S).Rows(X).Item("NumRec1").ToString
                TDataRc.Fields("NumRec2").Value = DS.Tables(S).Rows(X).Item("NumRec2").ToString
                TDataRc.Fields("NumRec3").Value = DS.Tables(S).Rows(X).Item("NumRec3").ToString
                TDataRc.Fields("NumRec4").Value = DS.Tables(S).Rows(X).Item("NumRec4").ToString
                TDataRc.Fields("NumRec5").Value = DS.Tables(S).Rows(X).Item("NumRec5").ToString
                TDataRc.Fields("Part1").Value = DS.Tables(S).Rows(X).Item("Part1").ToString
                TDataRc.Fields("Amount").Value = DS.Tables(S).Rows(X).Item("Amount").ToString
                TDataRc.Fields("SolPay").Value = DS.Tables(S).Rows(X).Item("SolPay").ToString
                TDataRc.Fields("Money").Value = DS.Tables(S).Rows(X).Item("Money").ToString
                TDataRc.Fields("RMoney").Value = DS.Tables(S).Rows(X).Item("RMoney").ToString
                TDataRc.Fields("SolM").Value = DS.Tables(S).Rows(X).Item("SolM").ToString
                TDataRc.Fields("NumCode1").Value = DS.Tables(S).Rows(X).Item("NumCode1").ToString
                TDataRc.Fields("Code1").Value = DS.Tables(S).Rows(X).Item("Code1").ToString
                TDataRc.Fields("Name1").Value = DS.Tables(S).Rows(X).Item("Name1").ToString
                TDataRc.Fields("NumCode2").Value = DS.Tables(S).Rows(X).Item("NumCode2").ToString
                TDataRc.Fields("Code2").Value = DS.Tables(S).Rows(X).Item("Code2").ToString
                TDataRc.Fields("Name2").Value = DS.Tables(S).Rows(X).Item("Name2").ToString
                TDataRc.Fields("NumCode3").Value = DS.Tables(S).Rows(X).Item("NumCode3").ToString
                TDataRc.Fields("Code3").Value = DS.Tables(S).Rows(X).Item("Code3").ToString
                TDataRc.Fields("Name3").Value = DS.Tables(S).Rows(X).Item("Name3").ToString
                TDataRc.Fields("NCustomer").Value = DS.Tables(S).Rows(X).Item("NCustomer").ToString
                TDataRc.Fields("CCode").Value = DS.Tables(S).Rows(X).Item("CCode").ToString
                TDataRc.Fields("Customer").Value = DS.Tables(S).Rows(X).Item("Customer").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("TypeInv").Value = DS.Tables(S).Rows(X).Item("TypeInv").ToString
                TDataRc.Fields("NumInv").Value = DS.Tables(S).Rows(X).Item("NumInv").ToString
                TDataRc.Fields("SNumInv").Value = DS.Tables(S).Rows(X).Item("SNumInv").ToString
                TDataRc.Fields("Audit").Value = DS.Tables(S).Rows(X).Item("Audit").ToString
                TDataRc.Fields("SP").Value = DS.Tables(S).Rows(X).Item("SP").ToString
                TDataRc.Fields("Send").Value = DS.Tables(S).Rows(X).Item("Send").ToString
                TDataRc.Fields("SSend").Value = DS.Tables(S).Rows(X).Item("SSend").ToString
                TDataRc.Fields("SSendE").Value = DS.Tables(S).Rows(X).Item("SSendE").ToString
                TDataRc.Fields("SPay").Value = DS.Tables(S).Rows(X).Item("SPay").ToString
                TDataRc.Fields("SPayE").Value = DS.Tables(S).Rows(X).Item("SPayE").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString
                ' SAmount sits after LastDate. Its position has no effect, since fields are set by
                ' name.
                TDataRc.Fields("SAmount").Value = DS.Tables(S).Rows(X).Item("SAmount").ToString

            ' ACC_S carries only the first two of ACC_K's three code groups, NumCode1 through
            ' Name2, under the same names. A third group is not copied for this table even if the
            ' target has one.
            Case "ACC_S"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Date").Value = DS.Tables(S).Rows(X).Item("Date").ToString
                TDataRc.Fields("NumB").Value = DS.Tables(S).Rows(X).Item("NumB").ToString
                TDataRc.Fields("NumInv").Value = DS.Tables(S).Rows(X).Item("NumInv").ToString
                TDataRc.Fields("NumRec").Value = DS.Tables(S).Rows(X).Item("NumRec").ToString
                TDataRc.Fields("CodeInv").Value = DS.Tables(S).Rows(X).Item("CodeInv").ToString
                TDataRc.Fields("NoInv").Value = DS.Tables(S).Rows(X).Item("NoInv").ToString
                TDataRc.Fields("NoInvE").Value = DS.Tables(S).Rows(X).Item("NoInvE").ToString
                TDataRc.Fields("Total").Value = DS.Tables(S).Rows(X).Item("Total").ToString
                TDataRc.Fields("NDoc").Value = DS.Tables(S).Rows(X).Item("NDoc").ToString
                TDataRc.Fields("Money").Value = DS.Tables(S).Rows(X).Item("Money").ToString
                TDataRc.Fields("RMoney").Value = DS.Tables(S).Rows(X).Item("RMoney").ToString
                TDataRc.Fields("SolM").Value = DS.Tables(S).Rows(X).Item("SolM").ToString
                TDataRc.Fields("NumCode1").Value = DS.Tables(S).Rows(X).Item("NumCode1").ToString
                TDataRc.Fields("Code1").Value = DS.Tables(S).Rows(X).Item("Code1").ToString
                TDataRc.Fields("Name1").Value = DS.Tables(S).Rows(X).Item("Name1").ToString
                TDataRc.Fields("NumCode2").Value = DS.Tables(S).Rows(X).Item("NumCode2").ToString
                TDataRc.Fields("Code2").Value = DS.Tables(S).Rows(X).Item("Code2").ToString
                TDataRc.Fields("Name2").Value = DS.Tables(S).Rows(X).Item("Name2").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("Audit").Value = DS.Tables(S).Rows(X).Item("Audit").ToString
                TDataRc.Fields("SP").Value = DS.Tables(S).Rows(X).Item("SP").ToString
                TDataRc.Fields("Send").Value = DS.Tables(S).Rows(X).Item("Send").ToString
                TDataRc.Fields("SSend").Value = DS.Tables(S).Rows(X).Item("SSend").ToString
                TDataRc.Fields("SSendE").Value = DS.Tables(S).Rows(X).Item("SSendE").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString

            ' ACC_T copies six columns and has no UserName or LastDate line. Num and NumK travel
            ' as text like the rest.
            Case "ACC_T"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Num").Value = DS.Tables(S).Rows(X).Item("Num").ToString
                TDataRc.Fields("NumK").Value = DS.Tables(S).Rows(X).Item("NumK").ToString
                TDataRc.Fields("NumDoc").Value = DS.Tables(S).Rows(X).Item("NumDoc").ToString
                TDataRc.Fields("Amount").Value = DS.Tables(S).Rows(X).Item("Amount").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString

            ' ACC_X, ACC_Z, Stock_V and Stock_W are the short lists: each copies four to six
            ' columns and ends with UserName and LastDate. ACC_X itself carries only Note between
            ' Number and those two.
            Case "ACC_X"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString

            ' ACC_Y copies three money columns (Money, RMoney, PMoney) and three Sol columns
            ' (SolM, SolN, SolO). Being numeric in the source, they reach the target as
            ' culture-formatted text.
            Case "ACC_Y"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Money").Value = DS.Tables(S).Rows(X).Item("Money").ToString
                TDataRc.Fields("RMoney").Value = DS.Tables(S).Rows(X).Item("RMoney").ToString
                TDataRc.Fields("PMoney").Value = DS.Tables(S).Rows(X).Item("PMoney").ToString
                TDataRc.Fields("SolM").Value = DS.Tables(S).Rows(X).Item("SolM").ToString
                TDataRc.Fields("SolN").Value = DS.Tables(S).Rows(X).Item("SolN").ToString
                TDataRc.Fields("SolO").Value = DS.Tables(S).Rows(X).Item("SolO").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString

            ' ACC_Z has a single data column, Ras, between Number and the closing pair UserName
            ' and LastDate.
            Case "ACC_Z"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Ras").Value = DS.Tables(S).Rows(X).Item("Ras").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString

            ' Constants copies Number, then 40 Check fields by loop, then Code1 to Code14, Name1
            ' to Name14 and NumCode1 to NumCode14 written out by hand. The written-out groups
            ' start at 1 with no padding, while the Check loop starts at 0.
            Case "Constants"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                ' Copies Check0 through Check39, which is 40 fields. The names come from plain
                ' concatenation, so I = 0 gives "Check0" with no zero padding. Both structures
                ' need exactly these names; a missing one is skipped without notice.
                For I As Integer = 0 To 39
                    ' On each pass the same name is built twice, once for each side. For I = 25
                    ' both sides use "Check25", so the two structures must agree on the whole
                    ' range 0 to 39.
                    TDataRc.Fields("Check" & I).Value = DS.Tables(S).Rows(X).Item("Check" & I).ToString
                Next
                TDataRc.Fields("Stock").Value = DS.Tables(S).Rows(X).Item("Stock").ToString
                TDataRc.Fields("SGroup").Value = DS.Tables(S).Rows(X).Item("SGroup").ToString
                TDataRc.Fields("Kind").Value = DS.Tables(S).Rows(X).Item("Kind").ToString
                TDataRc.Fields("Money").Value = DS.Tables(S).Rows(X).Item("Money").ToString
                TDataRc.Fields("SalePrice").Value = DS.Tables(S).Rows(X).Item("SalePrice").ToString
                TDataRc.Fields("SalePriceE").Value = DS.Tables(S).Rows(X).Item("SalePriceE").ToString
                TDataRc.Fields("PurPrice").Value = DS.Tables(S).Rows(X).Item("PurPrice").ToString
                TDataRc.Fields("PurPriceE").Value = DS.Tables(S).Rows(X).Item("PurPriceE").ToString
                TDataRc.Fields("Code1").Value = DS.Tables(S).Rows(X).Item("Code1").ToString
                TDataRc.Fields("Name1").Value = DS.Tables(S).Rows(X).Item("Name1").ToString
                TDataRc.Fields("Code2").Value = DS.Tables(S).Rows(X).Item("Code2").ToString
                TDataRc.Fields("Name2").Value = DS.Tables(S).Rows(X).Item("Name2").ToString
                TDataRc.Fields("Code3").Value = DS.Tables(S).Rows(X).Item("Code3").ToString
                TDataRc.Fields("Name3").Value = DS.Tables(S).Rows(X).Item("Name3").ToString
                TDataRc.Fields("Code4").Value = DS.Tables(S).Rows(X).Item("Code4").ToString
                TDataRc.Fields("Name4").Value = DS.Tables(S).Rows(X).Item("Name4").ToString
                TDataRc.Fields("Code5").Value = DS.Tables(S).Rows(X).Item("Code5").ToString
                TDataRc.Fields("Name5").Value = DS.Tables(S).Rows(X).Item("Name5").ToString
                TDataRc.Fields("Code6").Value = DS.Tables(S).Rows(X).Item("Code6").ToString
                TDataRc.Fields("Name6").Value = DS.Tables(S).Rows(X).Item("Name6").ToString
                TDataRc.Fields("Code7").Value = DS.Tables(S).Rows(X).Item("Code7").ToString
                TDataRc.Fields("Name7").Value = DS.Tables(S).Rows(X).Item("Name7").ToString
                TDataRc.Fields("Code8").Value = DS.Tables(S).Rows(X).Item("Code8").ToString
                TDataRc.Fields("Name8").Value = DS.Tables(S).Rows(X).Item("Name8").ToString
                TDataRc.Fields("Code9").Value = DS.Tables(S).Rows(X).Item("Code9").ToString
                TDataRc.Fields("Name9").Value = DS.Tables(S).Rows(X).Item("Name9").ToString
                TDataRc.Fields("Code10").Value = DS.Tables(S).Rows(X).Item("Code10").ToString
                TDataRc.Fields("Name10").Value = DS.Tables(S).Rows(X).Item("Name10").ToString
                TDataRc.Fields("Code11").Value = DS.Tables(S).Rows(X).Item("Code11").ToString
                TDataRc.Fields("Name11").Value = DS.Tables(S).Rows(X).Item("Name11").ToString
                TDataRc.Fields("Code12").Value = DS.Tables(S).Rows(X).Item("Code12").ToString
                TDataRc.Fields("Name12").Value = DS.Tables(S).Rows(X).Item("Name12").ToString
                TDataRc.Fields("Code13").Value = DS.Tables(S).Rows(X).Item("Code13").ToString
                TDataRc.Fields("Name13").Value = DS.Tables(S).Rows(X).Item("Name13").ToString
                TDataRc.Fields("Code14").Value = DS.Tables(S).Rows(X).Item("Code14").ToString
                TDataRc.Fields("Name14").Value = DS.Tables(S).Rows(X).Item("Name14").ToString
                TDataRc.Fields("NumCode1").Value = DS.Tables(S).Rows(X).Item("NumCode1").ToString
                TDataRc.Fields("NumCode2").Value = DS.Tables(S).Rows(X).Item("NumCode2").ToString
                TDataRc.Fields("NumCode3").Value = DS.Tables(S).Rows(X).Item("NumCode3").ToString
                TDataRc.Fields("NumCode4").Value = DS.Tables(S).Rows(X).Item("NumCode4").ToString
                TDataRc.Fields("NumCode5").Value = DS.Tables(S).Rows(X).Item("NumCode5").ToString
                TDataRc.Fields("NumCode6").Value = DS.Tables(S).Rows(X).Item("NumCode6").ToString
                TDataRc.Fields("NumCode7").Value = DS.Tables(S).Rows(X).Item("NumCode7").ToString
                TDataRc.Fields("NumCode8").Value = DS.Tables(S).Rows(X).Item("NumCode8").ToString
                TDataRc.Fields("NumCode9").Value = DS.Tables(S).Rows(X).Item("NumCode9").ToString
                TDataRc.Fields("NumCode10").Value = DS.Tables(S).Rows(X).Item("NumCode10").ToString
                TDataRc.Fields("NumCode11").Value = DS.Tables(S).Rows(X).Item("NumCode11").ToString
                TDataRc.Fields("NumCode12").Value = DS.Tables(S).Rows(X).Item("NumCode12").ToString
                TDataRc.Fields("NumCode13").Value = DS.Tables(S).Rows(X).Item("NumCode13").ToString
                TDataRc.Fields("NumCode14").Value = DS.Tables(S).Rows(X).Item("NumCode14").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("Title1").Value = DS.Tables(S).Rows(X).Item("Title1").ToString
                TDataRc.Fields("Title2").Value = DS.Tables(S).Rows(X).Item("Title2").ToString
                TDataRc.Fields("Title3").Value = DS.Tables(S).Rows(X).Item("Title3").ToString
                TDataRc.Fields("Digits").Value = DS.Tables(S).Rows(X).Item("Digits").ToString
                TDataRc.Fields("SDataBase").Value = DS.Tables(S).Rows(X).Item("SDataBase").ToString
            ' Emp_A and Emp_S share the columns Shift, Hour1, Hour2, Times and Hours under the
            ' same names. Emp_A adds Times1, Hours1, Times2 and Hours2, plus NCustomer, CCode and
            ' Customer.
            Case "Emp_A"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Date").Value = DS.Tables(S).Rows(X).Item("Date").ToString
                TDataRc.Fields("Hour1").Value = DS.Tables(S).Rows(X).Item("Hour1").ToString
                TDataRc.Fields("Hour2").Value = DS.Tables(S).Rows(X).Item("Hour2").ToString
                TDataRc.Fields("Times").Value = DS.Tables(S).Rows(X).Item("Times").ToString
                TDataRc.Fields("Hours").Value = DS.Tables(S).Rows(X).Item("Hours").ToString
                TDataRc.Fields("Times1").Value = DS.Tables(S).Rows(X).Item("Times1").ToString
                TDataRc.Fields("Hours1").Value = DS.Tables(S).Rows(X).Item("Hours1").ToString
                TDataRc.Fields("Times2").Value = DS.Tables(S).Rows(X).Item("Times2").ToString
                TDataRc.Fields("Hours2").Value = DS.Tables(S).Rows(X).Item("Hours2").ToString
                TDataRc.Fields("Shift").Value = DS.Tables(S).Rows(X).Item("Shift").ToString
                TDataRc.Fields("NCustomer").Value = DS.Tables(S).Rows(X).Item("NCustomer").ToString
                TDataRc.Fields("CCode").Value = DS.Tables(S).Rows(X).Item("CCode").ToString
                TDataRc.Fields("Customer").Value = DS.Tables(S).Rows(X).Item("Customer").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("Audit").Value = DS.Tables(S).Rows(X).Item("Audit").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString

            ' Emp_B copies three code groups numbered 1 to 3, as ACC_K does, plus the columns
            ' SQty, SMonth, SWeek, SYear, SSum and SPaid.
            Case "Emp_B"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Date").Value = DS.Tables(S).Rows(X).Item("Date").ToString
                TDataRc.Fields("NumRec1").Value = DS.Tables(S).Rows(X).Item("NumRec1").ToString
                TDataRc.Fields("NumRec2").Value = DS.Tables(S).Rows(X).Item("NumRec2").ToString
                TDataRc.Fields("NoInv").Value = DS.Tables(S).Rows(X).Item("NoInv").ToString
                TDataRc.Fields("SQty").Value = DS.Tables(S).Rows(X).Item("SQty").ToString
                TDataRc.Fields("SMonth").Value = DS.Tables(S).Rows(X).Item("SMonth").ToString
                TDataRc.Fields("SWeek").Value = DS.Tables(S).Rows(X).Item("SWeek").ToString
                TDataRc.Fields("SYear").Value = DS.Tables(S).Rows(X).Item("SYear").ToString
                TDataRc.Fields("SSum").Value = DS.Tables(S).Rows(X).Item("SSum").ToString
                TDataRc.Fields("SPaid").Value = DS.Tables(S).Rows(X).Item("SPaid").ToString
                TDataRc.Fields("NumCode1").Value = DS.Tables(S).Rows(X).Item("NumCode1").ToString
                TDataRc.Fields("Code1").Value = DS.Tables(S).Rows(X).Item("Code1").ToString
                TDataRc.Fields("Name1").Value = DS.Tables(S).Rows(X).Item("Name1").ToString
                TDataRc.Fields("NumCode2").Value = DS.Tables(S).Rows(X).Item("NumCode2").ToString
                TDataRc.Fields("Code2").Value = DS.Tables(S).Rows(X).Item("Code2").ToString
                TDataRc.Fields("Name2").Value = DS.Tables(S).Rows(X).Item("Name2").ToString
                TDataRc.Fields("NumCode3").Value = DS.Tables(S).Rows(X).Item("NumCode3").ToString
                TDataRc.Fields("Code3").Value = DS.Tables(S).Rows(X).Item("Code3").ToString
                TDataRc.Fields("Name3").Value = DS.Tables(S).Rows(X).Item("Name3").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString

            ' Emp_C copies no UserName or LastDate. Emp_A, Emp_B and Emp_S all end with those two.
            Case "Emp_C"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("NumP").Value = DS.Tables(S).Rows(X).Item("NumP").ToString
                TDataRc.Fields("Money").Value = DS.Tables(S).Rows(X).Item("Money").ToString
                TDataRc.Fields("RMoney").Value = DS.Tables(S).Rows(X).Item("RMoney").ToString
                TDataRc.Fields("SolM").Value = DS.Tables(S).Rows(X).Item("SolM").ToString
                TDataRc.Fields("NCustomer").Value = DS.Tables(S).Rows(X).Item("NCustomer").ToString
                TDataRc.Fields("CCode").Value = DS.Tables(S).Rows(X).Item("CCode").ToString
                TDataRc.Fields("Customer").Value = DS.Tables(S).Rows(X).Item("Customer").ToString
                TDataRc.Fields("SRate").Value = DS.Tables(S).Rows(X).Item("SRate").ToString
                TDataRc.Fields("SHour").Value = DS.Tables(S).Rows(X).Item("SHour").ToString
                TDataRc.Fields("SPaid").Value = DS.Tables(S).Rows(X).Item("SPaid").ToString
                TDataRc.Fields("Wages").Value = DS.Tables(S).Rows(X).Item("Wages").ToString
                TDataRc.Fields("Extra").Value = DS.Tables(S).Rows(X).Item("Extra").ToString
                TDataRc.Fields("Rased1").Value = DS.Tables(S).Rows(X).Item("Rased1").ToString
                TDataRc.Fields("Rased2").Value = DS.Tables(S).Rows(X).Item("Rased2").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString

            ' Emp_S uses Rate1 and Rate2, where Emp_C uses SRate. Names are kept per table, so a
            ' change shared by both tables has to be made in each branch.
            Case "Emp_S"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Shift").Value = DS.Tables(S).Rows(X).Item("Shift").ToString
                TDataRc.Fields("Hour1").Value = DS.Tables(S).Rows(X).Item("Hour1").ToString
                TDataRc.Fields("Hour2").Value = DS.Tables(S).Rows(X).Item("Hour2").ToString
                TDataRc.Fields("Times").Value = DS.Tables(S).Rows(X).Item("Times").ToString
                TDataRc.Fields("Hours").Value = DS.Tables(S).Rows(X).Item("Hours").ToString
                TDataRc.Fields("Rate1").Value = DS.Tables(S).Rows(X).Item("Rate1").ToString
                TDataRc.Fields("Rate2").Value = DS.Tables(S).Rows(X).Item("Rate2").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString

            ' Emp_Users copies Number and then only the U fields. It has no UserName or LastDate
            ' line.
            Case "Emp_Users"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                ' Str gives a positive number a leading space where the sign would go, so Trim is
                ' needed. For example, Str(7) is " 7", which trims to "7" and gives the field name
                ' "U7". Without Trim the name would be "U 7", and every assignment in this loop
                ' would fail and be skipped. The loop covers U1 to U100.
                For I As Integer = 1 To 100
                    ' At I = 100 the trimmed text is "100", so the highest field is "U100". The
                    ' loop bound alone sets how many U fields are copied.
                    TDataRc.Fields("U" & Trim(Str(I))).Value = DS.Tables(S).Rows(X).Item("U" & Trim(Str(I))).ToString
                Next

            ' This branch uses Notes, plural, where most other branches use Note. The name has to
            ' match the Employee table exactly, or the field is silently dropped.
            Case "Employee"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Mos").Value = DS.Tables(S).Rows(X).Item("Mos").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("NameA").Value = DS.Tables(S).Rows(X).Item("NameA").ToString
                TDataRc.Fields("NameE").Value = DS.Tables(S).Rows(X).Item("NameE").ToString
                TDataRc.Fields("Salary").Value = DS.Tables(S).Rows(X).Item("Salary").ToString
                TDataRc.Fields("JobType").Value = DS.Tables(S).Rows(X).Item("JobType").ToString
                TDataRc.Fields("Nationality").Value = DS.Tables(S).Rows(X).Item("Nationality").ToString
                TDataRc.Fields("PassportNo").Value = DS.Tables(S).Rows(X).Item("PassportNo").ToString
                TDataRc.Fields("IDNumber").Value = DS.Tables(S).Rows(X).Item("IDNumber").ToString
                TDataRc.Fields("ResidentFileNo").Value = DS.Tables(S).Rows(X).Item("ResidentFileNo").ToString
                TDataRc.Fields("JoiningDate").Value = DS.Tables(S).Rows(X).Item("JoiningDate").ToString
                TDataRc.Fields("LeavingDate").Value = DS.Tables(S).Rows(X).Item("LeavingDate").ToString
                TDataRc.Fields("PassportIssueDate").Value = DS.Tables(S).Rows(X).Item("PassportIssueDate").ToString
                TDataRc.Fields("PassportExpiryDate").Value = DS.Tables(S).Rows(X).Item("PassportExpiryDate").ToString
                TDataRc.Fields("ResidentIssueDate").Value = DS.Tables(S).Rows(X).Item("ResidentIssueDate").ToString
                TDataRc.Fields("ResidentExpiryDate").Value = DS.Tables(S).Rows(X).Item("ResidentExpiryDate").ToString
                TDataRc.Fields("IDIssueDate").Value = DS.Tables(S).Rows(X).Item("IDIssueDate").ToString
                TDataRc.Fields("IDExpiryDate").Value = DS.Tables(S).Rows(X).Item("IDExpiryDate").ToString
                TDataRc.Fields("Notes").Value = DS.Tables(S).Rows(X).Item("Notes").ToString
                TDataRc.Fields("Text01").Value = DS.Tables(S).Rows(X).Item("Text01").ToString
                TDataRc.Fields("Text02").Value = DS.Tables(S).Rows(X).Item("Text02").ToString
                TDataRc.Fields("Text03").Value = DS.Tables(S).Rows(X).Item("Text03").ToString
                TDataRc.Fields("Text04").Value = DS.Tables(S).Rows(X).Item("Text04").ToString
                TDataRc.Fields("Text05").Value = DS.Tables(S).Rows(X).Item("Text05").ToString
                TDataRc.Fields("Text06").Value = DS.Tables(S).Rows(X).Item("Text06").ToString
                TDataRc.Fields("Text07").Value = DS.Tables(S).Rows(X).Item("Text07").ToString
                TDataRc.Fields("Text08").Value = DS.Tables(S).Rows(X).Item("Text08").ToString
                TDataRc.Fields("Text09").Value = DS.Tables(S).Rows(X).Item("Text09").ToString
                TDataRc.Fields("Text10").Value = DS.Tables(S).Rows(X).Item("Text10").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString

            ' List is one of the two branches with no Number column. It copies Table_Number and
            ' Serial_Number instead, so a change that adds Number to every branch must not add it
            ' here unless the List table has that column.
            Case "List"
                TDataRc.Fields("Table_Number").Value = DS.Tables(S).Rows(X).Item("Table_Number").ToString
                TDataRc.Fields("Serial_Number").Value = DS.Tables(S).Rows(X).Item("Serial_Number").ToString
                TDataRc.Fields("Field_Name").Value = DS.Tables(S).Rows(X).Item("Field_Name").ToString
                TDataRc.Fields("Field_Caption1").Value = DS.Tables(S).Rows(X).Item("Field_Caption1").ToString
                TDataRc.Fields("Field_Caption2").Value = DS.Tables(S).Rows(X).Item("Field_Caption2").ToString
                TDataRc.Fields("Field_Width").Value = DS.Tables(S).Rows(X).Item("Field_Width").ToString
                TDataRc.Fields("Def_Field_Caption2").Value = DS.Tables(S).Rows(X).Item("Def_Field_Caption2").ToString
                TDataRc.Fields("Def_Field_Width").Value = DS.Tables(S).Rows(X).Item("Def_Field_Width").ToString
                TDataRc.Fields("Field_Type").Value = DS.Tables(S).Rows(X).Item("Field_Type").ToString

            ' Text01 to Text20 use two-digit names. For this reason they are written out by hand,
            ' unlike the loop-built Check and U names. A loop here would need the number padded to
            ' two digits, not just trimmed.
            Case "Others"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Text01").Value = DS.Tables(S).Rows(X).Item("Text01").ToString
                TDataRc.Fields("Text02").Value = DS.Tables(S).Rows(X).Item("Text02").ToString
                TDataRc.Fields("Text03").Value = DS.Tables(S).Rows(X).Item("Text03").ToString
                TDataRc.Fields("Text04").Value = DS.Tables(S).Rows(X).Item("Text04").ToString
                TDataRc.Fields("Text05").Value = DS.Tables(S).Rows(X).Item("Text05").ToString
                TDataRc.Fields("Text06").Value = DS.Tables(S).Rows(X).Item("Text06").ToString
                TDataRc.Fields("Text07").Value = DS.Tables(S).Rows(X).Item("Text07").ToString
                TDataRc.Fields("Text08").Value = DS.Tables(S).Rows(X).Item("Text08").ToString
                TDataRc.Fields("Text09").Value = DS.Tables(S).Rows(X).Item("Text09").ToString
                TDataRc.Fields("Text10").Value = DS.Tables(S).Rows(X).Item("Text10").ToString
                TDataRc.Fields("Text11").Value = DS.Tables(S).Rows(X).Item("Text11").ToString
                TDataRc.Fields("Text12").Value = DS.Tables(S).Rows(X).Item("Text12").ToString
                TDataRc.Fields("Text13").Value = DS.Tables(S).Rows(X).Item("Text13").ToString
                TDataRc.Fields("Text14").Value = DS.Tables(S).Rows(X).Item("Text14").ToString
                TDataRc.Fields("Text15").Value = DS.Tables(S).Rows(X).Item("Text15").ToString
                TDataRc.Fields("Text16").Value = DS.Tables(S).Rows(X).Item("Text16").ToString
                TDataRc.Fields("Text17").Value = DS.Tables(S).Rows(X).Item("Text17").ToString
                TDataRc.Fields("Text18").Value = DS.Tables(S).Rows(X).Item("Text18").ToString
                TDataRc.Fields("Text19").Value = DS.Tables(S).Rows(X).Item("Text19").ToString
                TDataRc.Fields("Text20").Value = DS.Tables(S).Rows(X).Item("Text20").ToString

            ' Panel copies six columns. SDesc appears here and in Stock_I, and both reach the
            ' target as text after ToString.
            Case "Panel"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("SDesc").Value = DS.Tables(S).Rows(X).Item("SDesc").ToString
                TDataRc.Fields("Type").Value = DS.Tables(S).Rows(X).Item("Type").ToString
                TDataRc.Fields("Alert").Value = DS.Tables(S).Rows(X).Item("Alert").ToString
                TDataRc.Fields("SAlert").Value = DS.Tables(S).Rows(X).Item("SAlert").ToString
                TDataRc.Fields("Date").Value = DS.Tables(S).Rows(X).Item("Date").ToString

            ' Phones uses the same phone and address names as ACC_A (Phone1 to Phone3, Addr1 to
            ' Addr6), but the two branches are separate lists. Adding, say, Phone4 means adding it
            ' in each branch that needs it.
            Case "Phones"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("FirstName").Value = DS.Tables(S).Rows(X).Item("FirstName").ToString
                TDataRc.Fields("LastName").Value = DS.Tables(S).Rows(X).Item("LastName").ToString
                TDataRc.Fields("Father").Value = DS.Tables(S).Rows(X).Item("Father").ToString
                TDataRc.Fields("Mother").Value = DS.Tables(S).Rows(X).Item("Mother").ToString
                ' Palce is spelled the same on both sides. Renaming it in only one of the two
                ' structures would make this field silently drop out of the copy.
                TDataRc.Fields("Palce").Value = DS.Tables(S).Rows(X).Item("Palce").ToString
                TDataRc.Fields("Birthday").Value = DS.Tables(S).Rows(X).Item("Birthday").ToString
                TDataRc.Fields("DateBegin").Value = DS.Tables(S).Rows(X).Item("DateBegin").ToString
                TDataRc.Fields("DateEnd").Value = DS.Tables(S).Rows(X).Item("DateEnd").ToString
                TDataRc.Fields("Nationality").Value = DS.Tables(S).Rows(X).Item("Nationality").ToString
                TDataRc.Fields("Phone1").Value = DS.Tables(S).Rows(X).Item("Phone1").ToString
                TDataRc.Fields("Phone2").Value = DS.Tables(S).Rows(X).Item("Phone2").ToString
                TDataRc.Fields("Phone3").Value = DS.Tables(S).Rows(X).Item("Phone3").ToString
                TDataRc.Fields("Fax").Value = DS.Tables(S).Rows(X).Item("Fax").ToString
                TDataRc.Fields("EMail").Value = DS.Tables(S).Rows(X).Item("EMail").ToString
                TDataRc.Fields("Web").Value = DS.Tables(S).Rows(X).Item("Web").ToString
                TDataRc.Fields("Addr1").Value = DS.Tables(S).Rows(X).Item("Addr1").ToString
                TDataRc.Fields("Addr2").Value = DS.Tables(S).Rows(X).Item("Addr2").ToString
                TDataRc.Fields("Addr3").Value = DS.Tables(S).Rows(X).Item("Addr3").ToString
                TDataRc.Fields("Addr4").Value = DS.Tables(S).Rows(X).Item("Addr4").ToString
                TDataRc.Fields("Addr5").Value = DS.Tables(S).Rows(X).Item("Addr5").ToString
                TDataRc.Fields("Addr6").Value = DS.Tables(S).Rows(X).Item("Addr6").ToString
                TDataRc.Fields("Job").Value = DS.Tables(S).Rows(X).Item("Job").ToString
                TDataRc.Fields("Mark").Value = DS.Tables(S).Rows(X).Item("Mark").ToString
                TDataRc.Fields("ByName").Value = DS.Tables(S).Rows(X).Item("ByName").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString

            ' Stock_A is the longest list here. Its price columns are Pur01 to Pur06 and Pur11 to
            ' Pur16, and Sale follows the same pattern, so the numbering skips 07 to 10. A loop
            ' from 1 to 16 would therefore look up names that are not listed. The quantity columns
            ' come in pairs ending 1 and 2, and each member of a pair is copied by its own line.
            Case "Stock_A"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("NameA").Value = DS.Tables(S).Rows(X).Item("NameA").ToString
                TDataRc.Fields("NameE").Value = DS.Tables(S).Rows(X).Item("NameE").ToString
                TDataRc.Fields("NoPec").Value = DS.Tables(S).Rows(X).Item("NoPec").ToString
                TDataRc.Fields("NoPecE").Value = DS.Tables(S).Rows(X).Item("NoPecE").ToString
                TDataRc.Fields("Gather").Value = DS.Tables(S).Rows(X).Item("Gather").ToString
                TDataRc.Fields("FileName").Value = DS.Tables(S).Rows(X).Item("FileName").ToString
                TDataRc.Fields("GNum").Value = DS.Tables(S).Rows(X).Item("GNum").ToString
                TDataRc.Fields("GCode").Value = DS.Tables(S).Rows(X).Item("GCode").ToString
                TDataRc.Fields("SGroup").Value = DS.Tables(S).Rows(X).Item("SGroup").ToString
                TDataRc.Fields("Quality").Value = DS.Tables(S).Rows(X).Item("Quality").ToString
                TDataRc.Fields("Mensure").Value = DS.Tables(S).Rows(X).Item("Mensure").ToString
                TDataRc.Fields("Source").Value = DS.Tables(S).Rows(X).Item("Source").ToString
                TDataRc.Fields("Place").Value = DS.Tables(S).Rows(X).Item("Place").ToString
                TDataRc.Fields("Maker").Value = DS.Tables(S).Rows(X).Item("Maker").ToString
                TDataRc.Fields("Color").Value = DS.Tables(S).Rows(X).Item("Color").ToString
                TDataRc.Fields("Origin").Value = DS.Tables(S).Rows(X).Item("Origin").ToString
                TDataRc.Fields("Style").Value = DS.Tables(S).Rows(X).Item("Style").ToString
                TDataRc.Fields("Type1").Value = DS.Tables(S).Rows(X).Item("Type1").ToString
                TDataRc.Fields("Type2").Value = DS.Tables(S).Rows(X).Item("Type2").ToString
                TDataRc.Fields("Serial1").Value = DS.Tables(S).Rows(X).Item("Serial1").ToString
                TDataRc.Fields("Serial2").Value = DS.Tables(S).Rows(X).Item("Serial2").ToString
                TDataRc.Fields("NumType").Value = DS.Tables(S).Rows(X).Item("NumType").ToString
                TDataRc.Fields("DefType").Value = DS.Tables(S).Rows(X).Item("DefType").ToString
                TDataRc.Fields("NumLow").Value = DS.Tables(S).Rows(X).Item("NumLow").ToString
                TDataRc.Fields("NumHigh").Value = DS.Tables(S).Rows(X).Item("NumHigh").ToString
                TDataRc.Fields("FNum1").Value = DS.Tables(S).Rows(X).Item("FNum1").ToString
                TDataRc.Fields("FNum2").Value = DS.Tables(S).Rows(X).Item("FNum2").ToString
                TDataRc.Fields("NumIn1").Value = DS.Tables(S).Rows(X).Item("NumIn1").ToString
                TDataRc.Fields("NumIn2").Value = DS.Tables(S).Rows(X).Item("NumIn2").ToString
                TDataRc.Fields("NumOut1").Value = DS.Tables(S).Rows(X).Item("NumOut1").ToString
                TDataRc.Fields("NumOut2").Value = DS.Tables(S).Rows(X).Item("NumOut2").ToString
                TDataRc.Fields("NumNow1").Value = DS.Tables(S).Rows(X).Item("NumNow1").ToString
                TDataRc.Fields("NumNow2").Value = DS.Tables(S).Rows(X).Item("NumNow2").ToString
                TDataRc.Fields("UFNum1").Value = DS.Tables(S).Rows(X).Item("UFNum1").ToString
                TDataRc.Fields("UFNum2").Value = DS.Tables(S).Rows(X).Item("UFNum2").ToString
                TDataRc.Fields("UNumIn1").Value = DS.Tables(S).Rows(X).Item("UNumIn1").ToString
                TDataRc.Fields("UNumIn2").Value = DS.Tables(S).Rows(X).Item("UNumIn2").ToString
                TDataRc.Fields("UNumOut1").Value = DS.Tables(S).Rows(X).Item("UNumOut1").ToString
                TDataRc.Fields("UNumOut2").Value = DS.Tables(S).Rows(X).Item("UNumOut2").ToString
                TDataRc.Fields("UNumNow1").Value = DS.Tables(S).Rows(X).Item("UNumNow1").ToString
                TDataRc.Fields("UNumNow2").Value = DS.Tables(S).Rows(X).Item("UNumNow2").ToString
                TDataRc.Fields("NH").Value = DS.Tables(S).Rows(X).Item("NH").ToString
                ' VAT is copied here and again in Stock_G. Stock_F has MVAT instead, a different
                ' name that is copied only in that branch.
                TDataRc.Fields("VAT").Value = DS.Tables(S).Rows(X).Item("VAT").ToString
                TDataRc.Fields("Gift").Value = DS.Tables(S).Rows(X).Item("Gift").ToString
                TDataRc.Fields("NumG").Value = DS.Tables(S).Rows(X).Item("NumG").ToString
                TDataRc.Fields("CodeG").Value = DS.Tables(S).Rows(X).Item("CodeG").ToString
                TDataRc.Fields("TypeG1").Value = DS.Tables(S).Rows(X).Item("TypeG1").ToString
                TDataRc.Fields("NumT").Value = DS.Tables(S).Rows(X).Item("NumT").ToString
                TDataRc.Fields("TypeG2").Value = DS.Tables(S).Rows(X).Item("TypeG2").ToString
                TDataRc.Fields("Money").Value = DS.Tables(S).Rows(X).Item("Money").ToString
                TDataRc.Fields("RMoney").Value = DS.Tables(S).Rows(X).Item("RMoney").ToString
                TDataRc.Fields("NoTK").Value = DS.Tables(S).Rows(X).Item("NoTK").ToString
                TDataRc.Fields("NoTKE").Value = DS.Tables(S).Rows(X).Item("NoTKE").ToString
                TDataRc.Fields("Pur01").Value = DS.Tables(S).Rows(X).Item("Pur01").ToString
                TDataRc.Fields("Pur02").Value = DS.Tables(S).Rows(X).Item("Pur02").ToString
                TDataRc.Fields("Pur03").Value = DS.Tables(S).Rows(X).Item("Pur03").ToString
                TDataRc.Fields("Pur04").Value = DS.Tables(S).Rows(X).Item("Pur04").ToString
                TDataRc.Fields("Pur05").Value = DS.Tables(S).Rows(X).Item("Pur05").ToString
                TDataRc.Fields("Pur06").Value = DS.Tables(S).Rows(X).Item("Pur06").ToString
                TDataRc.Fields("Pur11").Value = DS.Tables(S).Rows(X).Item("Pur11").ToString
                TDataRc.Fields("Pur12").Value = DS.Tables(S).Rows(X).Item("Pur12").ToString
                TDataRc.Fields("Pur13").Value = DS.Tables(S).Rows(X).Item("Pur13").ToString
                TDataRc.Fields("Pur14").Value = DS.Tables(S).Rows(X).Item("Pur14").ToString
                TDataRc.Fields("Pur15").Value = DS.Tables(S).Rows(X).Item("Pur15").ToString
                TDataRc.Fields("Pur16").Value = DS.Tables(S).Rows(X).Item("Pur16").ToString
                TDataRc.Fields("PurF11").Value = DS.Tables(S).Rows(X).Item("PurF11").ToString
                TDataRc.Fields("PurF12").Value = DS.Tables(S).Rows(X).Item("PurF12").ToString
                TDataRc.Fields("PurF21").Value = DS.Tables(S).Rows(X).Item("PurF21").ToString
                TDataRc.Fields("PurF22").Value = DS.Tables(S).Rows(X).Item("PurF22").ToString
                TDataRc.Fields("Sale01").Value = DS.Tables(S).Rows(X).Item("Sale01").ToString
                TDataRc.Fields("Sale02").Value = DS.Tables(S).Rows(X).Item("Sale02").ToString
                TDataRc.Fields("Sale03").Value = DS.Tables(S).Rows(X).Item("Sale03").ToString
                TDataRc.Fields("Sale04").Value = DS.Tables(S).Rows(X).Item("Sale04").ToString
                TDataRc.Fields("Sale05").Value = DS.Tables(S).Rows(X).Item("Sale05").ToString
                TDataRc.Fields("Sale06").Value = DS.Tables(S).Rows(X).Item("Sale06").ToString
                TDataRc.Fields("Sale11").Value = DS.Tables(S).Rows(X).Item("Sale11").ToString
                TDataRc.Fields("Sale12").Value = DS.Tables(S).Rows(X).Item("Sale12").ToString
                TDataRc.Fields("Sale13").Value = DS.Tables(S).Rows(X).Item("Sale13").ToString
                TDataRc.Fields("Sale14").Value = DS.Tables(S).Rows(X).Item("Sale14").ToString
                TDataRc.Fields("Sale15").Value = DS.Tables(S).Rows(X).Item("Sale15").ToString
                TDataRc.Fields("Sale16").Value = DS.Tables(S).Rows(X).Item("Sale16").ToString
                TDataRc.Fields("LSale1").Value = DS.Tables(S).Rows(X).Item("LSale1").ToString
                TDataRc.Fields("OSale1").Value = DS.Tables(S).Rows(X).Item("OSale1").ToString
                TDataRc.Fields("WSale1").Value = DS.Tables(S).Rows(X).Item("WSale1").ToString
                TDataRc.Fields("ASale1").Value = DS.Tables(S).Rows(X).Item("ASale1").ToString
                TDataRc.Fields("LSale2").Value = DS.Tables(S).Rows(X).Item("LSale2").ToString
                TDataRc.Fields("OSale2").Value = DS.Tables(S).Rows(X).Item("OSale2").ToString
                TDataRc.Fields("WSale2").Value = DS.Tables(S).Rows(X).Item("WSale2").ToString
                TDataRc.Fields("ASale2").Value = DS.Tables(S).Rows(X).Item("ASale2").ToString
                TDataRc.Fields("Rased1").Value = DS.Tables(S).Rows(X).Item("Rased1").ToString
                TDataRc.Fields("Rased2").Value = DS.Tables(S).Rows(X).Item("Rased2").ToString
                TDataRc.Fields("SolRet").Value = DS.Tables(S).Rows(X).Item("SolRet").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                ' SP is the column that the sales export filters Stock_A on and then sets to True
                ' once Stock_C is copied. The value copied here is the one read before that
                ' update.
                TDataRc.Fields("SP").Value = DS.Tables(S).Rows(X).Item("SP").ToString
                TDataRc.Fields("SSelect").Value = DS.Tables(S).Rows(X).Item("SSelect").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString

            ' Stock_B repeats Stock_A's run of columns from FNum1 through SolRet under the same
            ' names, and adds Stock. A change to that run has to be made in both branches to keep
            ' them copying the same set.
            Case "Stock_B"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("Stock").Value = DS.Tables(S).Rows(X).Item("Stock").ToString
                TDataRc.Fields("Mensure").Value = DS.Tables(S).Rows(X).Item("Mensure").ToString
                TDataRc.Fields("Color").Value = DS.Tables(S).Rows(X).Item("Color").ToString
                TDataRc.Fields("FNum1").Value = DS.Tables(S).Rows(X).Item("FNum1").ToString
                TDataRc.Fields("FNum2").Value = DS.Tables(S).Rows(X).Item("FNum2").ToString
                TDataRc.Fields("NumIn1").Value = DS.Tables(S).Rows(X).Item("NumIn1").ToString
                TDataRc.Fields("NumIn2").Value = DS.Tables(S).Rows(X).Item("NumIn2").ToString
                TDataRc.Fields("NumOut1").Value = DS.Tables(S).Rows(X).Item("NumOut1").ToString
                TDataRc.Fields("NumOut2").Value = DS.Tables(S).Rows(X).Item("NumOut2").ToString
                TDataRc.Fields("NumNow1").Value = DS.Tables(S).Rows(X).Item("NumNow1").ToString
                TDataRc.Fields("NumNow2").Value = DS.Tables(S).Rows(X).Item("NumNow2").ToString
                TDataRc.Fields("UFNum1").Value = DS.Tables(S).Rows(X).Item("UFNum1").ToString
                TDataRc.Fields("UFNum2").Value = DS.Tables(S).Rows(X).Item("UFNum2").ToString
                TDataRc.Fields("UNumIn1").Value = DS.Tables(S).Rows(X).Item("UNumIn1").ToString
                TDataRc.Fields("UNumIn2").Value = DS.Tables(S).Rows(X).Item("UNumIn2").ToString
                TDataRc.Fields("UNumOut1").Value = DS.Tables(S).Rows(X).Item("UNumOut1").ToString
                TDataRc.Fields("UNumOut2").Value = DS.Tables(S).Rows(X).Item("UNumOut2").ToString
                TDataRc.Fields("UNumNow1").Value = DS.Tables(S).Rows(X).Item("UNumNow1").ToString
                TDataRc.Fields("UNumNow2").Value = DS.Tables(S).Rows(X).Item("UNumNow2").ToString
                TDataRc.Fields("Pur01").Value = DS.Tables(S).Rows(X).Item("Pur01").ToString
                TDataRc.Fields("Pur02").Value = DS.Tables(S).Rows(X).Item("Pur02").ToString
                TDataRc.Fields("Pur03").Value = DS.Tables(S).Rows(X).Item("Pur03").ToString
                TDataRc.Fields("Pur04").Value = DS.Tables(S).Rows(X).Item("Pur04").ToString
                TDataRc.Fields("Pur05").Value = DS.Tables(S).Rows(X).Item("Pur05").ToString
                TDataRc.Fields("Pur06").Value = DS.Tables(S).Rows(X).Item("Pur06").ToString
                TDataRc.Fields("Pur11").Value = DS.Tables(S).Rows(X).Item("Pur11").ToString
                TDataRc.Fields("Pur12").Value = DS.Tables(S).Rows(X).Item("Pur12").ToString
                TDataRc.Fields("Pur13").Value = DS.Tables(S).Rows(X).Item("Pur13").ToString
                TDataRc.Fields("Pur14").Value = DS.Tables(S).Rows(X).Item("Pur14").ToString
                TDataRc.Fields("Pur15").Value = DS.Tables(S).Rows(X).Item("Pur15").ToString
                TDataRc.Fields("Pur16").Value = DS.Tables(S).Rows(X).Item("Pur16").ToString
                TDataRc.Fields("PurF11").Value = DS.Tables(S).Rows(X).Item("PurF11").ToString
                TDataRc.Fields("PurF12").Value = DS.Tables(S).Rows(X).Item("PurF12").ToString
                TDataRc.Fields("PurF21").Value = DS.Tables(S).Rows(X).Item("PurF21").ToString
                TDataRc.Fields("PurF22").Value = DS.Tables(S).Rows(X).Item("PurF22").ToString
                TDataRc.Fields("Sale01").Value = DS.Tables(S).Rows(X).Item("Sale01").ToString
                TDataRc.Fields("Sale02").Value = DS.Tables(S).Rows(X).Item("Sale02").ToString
                TDataRc.Fields("Sale03").Value = DS.Tables(S).Rows(X).Item("Sale03").ToString
                TDataRc.Fields("Sale04").Value = DS.Tables(S).Rows(X).Item("Sale04").ToString
                TDataRc.Fields("Sale05").Value = DS.Tables(S).Rows(X).Item("Sale05").ToString
                TDataRc.Fields("Sale06").Value = DS.Tables(S).Rows(X).Item("Sale06").ToString
                TDataRc.Fields("Sale11").Value = DS.Tables(S).Rows(X).Item("Sale11").ToString
                TDataRc.Fields("Sale12").Value = DS.Tables(S).Rows(X).Item("Sale12").ToString
                TDataRc.Fields("Sale13").Value = DS.Tables(S).Rows(X).Item("Sale13").ToString
                TDataRc.Fields("Sale14").Value = DS.Tables(S).Rows(X).Item("Sale14").ToString
                TDataRc.Fields("Sale15").Value = DS.Tables(S).Rows(X).Item("Sale15").ToString
                TDataRc.Fields("Sale16").Value = DS.Tables(S).Rows(X).Item("Sale16").ToString
                TDataRc.Fields("LSale1").Value = DS.Tables(S).Rows(X).Item("LSale1").ToString
                TDataRc.Fields("OSale1").Value = DS.Tables(S).Rows(X).Item("OSale1").ToString
                TDataRc.Fields("WSale1").Value = DS.Tables(S).Rows(X).Item("WSale1").ToString
                TDataRc.Fields("ASale1").Value = DS.Tables(S).Rows(X).Item("ASale1").ToString
                TDataRc.Fields("LSale2").Value = DS.Tables(S).Rows(X).Item("LSale2").ToString
                TDataRc.Fields("OSale2").Value = DS.Tables(S).Rows(X).Item("OSale2").ToString
                TDataRc.Fields("WSale2").Value = DS.Tables(S).Rows(X).Item("WSale2").ToString
                TDataRc.Fields("ASale2").Value = DS.Tables(S).Rows(X).Item("ASale2").ToString
                TDataRc.Fields("Rased1").Value = DS.Tables(S).Rows(X).Item("Rased1").ToString
                TDataRc.Fields("Rased2").Value = DS.Tables(S).Rows(X).Item("Rased2").ToString
                TDataRc.Fields("SolRet").Value = DS.Tables(S).Rows(X).Item("SolRet").ToString

            ' Stock_C rows are copied whole. The sales export reads all of Stock_C with no filter,
            ' so every export repeats all of its rows.
            Case "Stock_C"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("NumCode").Value = DS.Tables(S).Rows(X).Item("NumCode").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("Name").Value = DS.Tables(S).Rows(X).Item("Name").ToString
                TDataRc.Fields("Mensure").Value = DS.Tables(S).Rows(X).Item("Mensure").ToString
                TDataRc.Fields("Color").Value = DS.Tables(S).Rows(X).Item("Color").ToString
                TDataRc.Fields("Type").Value = DS.Tables(S).Rows(X).Item("Type").ToString
                TDataRc.Fields("Qty").Value = DS.Tables(S).Rows(X).Item("Qty").ToString
                TDataRc.Fields("TPrice").Value = DS.Tables(S).Rows(X).Item("TPrice").ToString
                TDataRc.Fields("UPrice").Value = DS.Tables(S).Rows(X).Item("UPrice").ToString
                TDataRc.Fields("Total").Value = DS.Tables(S).Rows(X).Item("Total").ToString

            ' Stock_D pairs two codes, CodeA and CodeB, with Date, UPrice, Money, SolM and Type.
            ' Those last names are shared with other branches but are copied here independently.
            Case "Stock_D"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("CodeA").Value = DS.Tables(S).Rows(X).Item("CodeA").ToString
                TDataRc.Fields("CodeB").Value = DS.Tables(S).Rows(X).Item("CodeB").ToString
                TDataRc.Fields("Date").Value = DS.Tables(S).Rows(X).Item("Date").ToString
                TDataRc.Fields("UPrice").Value = DS.Tables(S).Rows(X).Item("UPrice").ToString
                TDataRc.Fields("Money").Value = DS.Tables(S).Rows(X).Item("Money").ToString
                TDataRc.Fields("SolM").Value = DS.Tables(S).Rows(X).Item("SolM").ToString
                TDataRc.Fields("Type").Value = DS.Tables(S).Rows(X).Item("Type").ToString

            ' Stock_F is the header side of the sales export. That routine reads Number from the
            ' same DS row, not from this copy, to select the matching Stock_G lines and to mark
            ' the header. Number must therefore be numeric in the source for those queries to run.
            Case "Stock_F"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Date").Value = DS.Tables(S).Rows(X).Item("Date").ToString
                TDataRc.Fields("NumB").Value = DS.Tables(S).Rows(X).Item("NumB").ToString
                TDataRc.Fields("NumInv").Value = DS.Tables(S).Rows(X).Item("NumInv").ToString
                TDataRc.Fields("NumOrder").Value = DS.Tables(S).Rows(X).Item("NumOrder").ToString
                TDataRc.Fields("NumRec").Value = DS.Tables(S).Rows(X).Item("NumRec").ToString
                TDataRc.Fields("CodeInv").Value = DS.Tables(S).Rows(X).Item("CodeInv").ToString
                TDataRc.Fields("NoInv").Value = DS.Tables(S).Rows(X).Item("NoInv").ToString
                TDataRc.Fields("NoInvE").Value = DS.Tables(S).Rows(X).Item("NoInvE").ToString
                TDataRc.Fields("Total").Value = DS.Tables(S).Rows(X).Item("Total").ToString
                TDataRc.Fields("SolNet").Value = DS.Tables(S).Rows(X).Item("SolNet").ToString
                TDataRc.Fields("SolH").Value = DS.Tables(S).Rows(X).Item("SolH").ToString
                TDataRc.Fields("SolOther").Value = DS.Tables(S).Rows(X).Item("SolOther").ToString
                TDataRc.Fields("SolD").Value = DS.Tables(S).Rows(X).Item("SolD").ToString
                TDataRc.Fields("SolPay").Value = DS.Tables(S).Rows(X).Item("SolPay").ToString
                TDataRc.Fields("SolRet").Value = DS.Tables(S).Rows(X).Item("SolRet").ToString
                TDataRc.Fields("MVAT").Value = DS.Tables(S).Rows(X).Item("MVAT").ToString
                TDataRc.Fields("Discount").Value = DS.Tables(S).Rows(X).Item("Discount").ToString
                TDataRc.Fields("Money").Value = DS.Tables(S).Rows(X).Item("Money").ToString
                TDataRc.Fields("RMoney").Value = DS.Tables(S).Rows(X).Item("RMoney").ToString
                TDataRc.Fields("SolM").Value = DS.Tables(S).Rows(X).Item("SolM").ToString
                TDataRc.Fields("NumCode").Value = DS.Tables(S).Rows(X).Item("NumCode").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("Name").Value = DS.Tables(S).Rows(X).Item("Name").ToString
                TDataRc.Fields("NCustomer").Value = DS.Tables(S).Rows(X).Item("NCustomer").ToString
                TDataRc.Fields("CCode").Value = DS.Tables(S).Rows(X).Item("CCode").ToString
                TDataRc.Fields("Customer").Value = DS.Tables(S).Rows(X).Item("Customer").ToString
                TDataRc.Fields("TSale").Value = DS.Tables(S).Rows(X).Item("TSale").ToString
                TDataRc.Fields("TSaleE").Value = DS.Tables(S).Rows(X).Item("TSaleE").ToString
                TDataRc.Fields("TPay").Value = DS.Tables(S).Rows(X).Item("TPay").ToString
                TDataRc.Fields("TPayE").Value = DS.Tables(S).Rows(X).Item("TPayE").ToString
                TDataRc.Fields("PayTime").Value = DS.Tables(S).Rows(X).Item("PayTime").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("SalesMan").Value = DS.Tables(S).Rows(X).Item("SalesMan").ToString
                TDataRc.Fields("Audit").Value = DS.Tables(S).Rows(X).Item("Audit").ToString
                ' Like the flag columns of ACC_A and Stock_A, SP is copied with the value it had
                ' when Stock_F was read. The export marks the source only after this header and
                ' its lines are written.
                TDataRc.Fields("SP").Value = DS.Tables(S).Rows(X).Item("SP").ToString
                TDataRc.Fields("Send").Value = DS.Tables(S).Rows(X).Item("Send").ToString
                TDataRc.Fields("SSend").Value = DS.Tables(S).Rows(X).Item("SSend").ToString
                TDataRc.Fields("SSendE").Value = DS.Tables(S).Rows(X).Item("SSendE").ToString
                TDataRc.Fields("Pay").Value = DS.Tables(S).Rows(X).Item("Pay").ToString
                TDataRc.Fields("PayE").Value = DS.Tables(S).Rows(X).Item("PayE").ToString
                TDataRc.Fields("Payment").Value = DS.Tables(S).Rows(X).Item("Payment").ToString
                TDataRc.Fields("CPay").Value = DS.Tables(S).Rows(X).Item("CPay").ToString
                TDataRc.Fields("FPay").Value = DS.Tables(S).Rows(X).Item("FPay").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString

            ' This list matches the one in Add_To_Temp1, column for column. The backup copies
            ' Stock_G through this branch into TDataRc as a whole table, while the sales export
            ' sends each header's lines through Add_To_Temp1. A new Stock_G column has to be added
            ' in both places.
            Case "Stock_G"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Num").Value = DS.Tables(S).Rows(X).Item("Num").ToString
                TDataRc.Fields("Stock").Value = DS.Tables(S).Rows(X).Item("Stock").ToString
                TDataRc.Fields("SGroup").Value = DS.Tables(S).Rows(X).Item("SGroup").ToString
                TDataRc.Fields("NumCode").Value = DS.Tables(S).Rows(X).Item("NumCode").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("Name").Value = DS.Tables(S).Rows(X).Item("Name").ToString
                TDataRc.Fields("Serial").Value = DS.Tables(S).Rows(X).Item("Serial").ToString
                TDataRc.Fields("BarCode").Value = DS.Tables(S).Rows(X).Item("BarCode").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("Mensure").Value = DS.Tables(S).Rows(X).Item("Mensure").ToString
                TDataRc.Fields("Color").Value = DS.Tables(S).Rows(X).Item("Color").ToString
                TDataRc.Fields("Date1").Value = DS.Tables(S).Rows(X).Item("Date1").ToString
                TDataRc.Fields("Date2").Value = DS.Tables(S).Rows(X).Item("Date2").ToString
                TDataRc.Fields("Type").Value = DS.Tables(S).Rows(X).Item("Type").ToString
                TDataRc.Fields("TypeE").Value = DS.Tables(S).Rows(X).Item("TypeE").ToString
                TDataRc.Fields("Discount").Value = DS.Tables(S).Rows(X).Item("Discount").ToString
                TDataRc.Fields("VAT").Value = DS.Tables(S).Rows(X).Item("VAT").ToString
                TDataRc.Fields("Qty").Value = DS.Tables(S).Rows(X).Item("Qty").ToString
                TDataRc.Fields("UPrice").Value = DS.Tables(S).Rows(X).Item("UPrice").ToString
                TDataRc.Fields("Total").Value = DS.Tables(S).Rows(X).Item("Total").ToString
                TDataRc.Fields("TVAT").Value = DS.Tables(S).Rows(X).Item("TVAT").ToString
                TDataRc.Fields("SolRet").Value = DS.Tables(S).Rows(X).Item("SolRet").ToString
                TDataRc.Fields("Gather").Value = DS.Tables(S).Rows(X).Item("Gather").ToString

            ' Stock_I copies five columns. Amount also appears in ACC_K and ACC_T under the same
            ' name.
            Case "Stock_I"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Num").Value = DS.Tables(S).Rows(X).Item("Num").ToString
                TDataRc.Fields("SDesc").Value = DS.Tables(S).Rows(X).Item("SDesc").ToString
                TDataRc.Fields("Amount").Value = DS.Tables(S).Rows(X).Item("Amount").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString

            ' Stock_J copies no Number column either; it starts from NumInv.
            Case "Stock_J"
                TDataRc.Fields("NumInv").Value = DS.Tables(S).Rows(X).Item("NumInv").ToString
                TDataRc.Fields("NumDoc").Value = DS.Tables(S).Rows(X).Item("NumDoc").ToString
                TDataRc.Fields("NumCode").Value = DS.Tables(S).Rows(X).Item("NumCode").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("CCode").Value = DS.Tables(S).Rows(X).Item("CCode").ToString
                TDataRc.Fields("Date").Value = DS.Tables(S).Rows(X).Item("Date").ToString
                TDataRc.Fields("Payment").Value = DS.Tables(S).Rows(X).Item("Payment").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString

            ' Every column listed for Stock_L also appears in the Stock_F branch, which adds
            ' others such as NumOrder, MVAT, TSale and the Pay columns. The two lists are still
            ' maintained separately.
            Case "Stock_L"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Date").Value = DS.Tables(S).Rows(X).Item("Date").ToString
                TDataRc.Fields("NumB").Value = DS.Tables(S).Rows(X).Item("NumB").ToString
                TDataRc.Fields("NumInv").Value = DS.Tables(S).Rows(X).Item("NumInv").ToString
                TDataRc.Fields("NumRec").Value = DS.Tables(S).Rows(X).Item("NumRec").ToString
                TDataRc.Fields("NoInv").Value = DS.Tables(S).Rows(X).Item("NoInv").ToString
                TDataRc.Fields("NoInvE").Value = DS.Tables(S).Rows(X).Item("NoInvE").ToString
                TDataRc.Fields("Total").Value = DS.Tables(S).Rows(X).Item("Total").ToString
                TDataRc.Fields("SolNet").Value = DS.Tables(S).Rows(X).Item("SolNet").ToString
                TDataRc.Fields("SolH").Value = DS.Tables(S).Rows(X).Item("SolH").ToString
                TDataRc.Fields("SolD").Value = DS.Tables(S).Rows(X).Item("SolD").ToString
                TDataRc.Fields("Discount").Value = DS.Tables(S).Rows(X).Item("Discount").ToString
                TDataRc.Fields("Money").Value = DS.Tables(S).Rows(X).Item("Money").ToString
                TDataRc.Fields("RMoney").Value = DS.Tables(S).Rows(X).Item("RMoney").ToString
                TDataRc.Fields("SolM").Value = DS.Tables(S).Rows(X).Item("SolM").ToString
                TDataRc.Fields("NumCode").Value = DS.Tables(S).Rows(X).Item("NumCode").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("Name").Value = DS.Tables(S).Rows(X).Item("Name").ToString
                TDataRc.Fields("NCustomer").Value = DS.Tables(S).Rows(X).Item("NCustomer").ToString
                TDataRc.Fields("CCode").Value = DS.Tables(S).Rows(X).Item("CCode").ToString
                TDataRc.Fields("Customer").Value = DS.Tables(S).Rows(X).Item("Customer").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("SalesMan").Value = DS.Tables(S).Rows(X).Item("SalesMan").ToString
                TDataRc.Fields("Audit").Value = DS.Tables(S).Rows(X).Item("Audit").ToString
                TDataRc.Fields("SP").Value = DS.Tables(S).Rows(X).Item("SP").ToString
                TDataRc.Fields("Send").Value = DS.Tables(S).Rows(X).Item("Send").ToString
                TDataRc.Fields("SSend").Value = DS.Tables(S).Rows(X).Item("SSend").ToString
                TDataRc.Fields("SSendE").Value = DS.Tables(S).Rows(X).Item("SSendE").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString

            ' Stock_M copies seven columns, including Qty, UPrice and Total, the same three names
            ' used in Stock_C and Stock_G.
            Case "Stock_M"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Num").Value = DS.Tables(S).Rows(X).Item("Num").ToString
                TDataRc.Fields("Name").Value = DS.Tables(S).Rows(X).Item("Name").ToString
                TDataRc.Fields("Qty").Value = DS.Tables(S).Rows(X).Item("Qty").ToString
                TDataRc.Fields("UPrice").Value = DS.Tables(S).Rows(X).Item("UPrice").ToString
                TDataRc.Fields("Total").Value = DS.Tables(S).Rows(X).Item("Total").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString

            ' Stock_V and Stock_W copy the same six column names in the same order. They differ
            ' only in the DS table that S selects.
            Case "Stock_V"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("Name").Value = DS.Tables(S).Rows(X).Item("Name").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString

            ' In the backup, Stock_W is the last table copied, right after Stock_V.
            Case "Stock_W"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("Name").Value = DS.Tables(S).Rows(X).Item("Name").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString

            ' Users copies PassWord exactly as stored, turned into text, so the target holds the
            ' same value the source table holds.
            Case "Users"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("PassWord").Value = DS.Tables(S).Rows(X).Item("PassWord").ToString
                TDataRc.Fields("Net").Value = DS.Tables(S).Rows(X).Item("Net").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                ' This uses the same naming as Emp_Users, but Users runs to U169, which is 69 more
                ' U columns than Emp_Users. The two loop bounds are independent, and each must
                ' match its own table's columns.
                For I As Integer = 1 To 169
                    ' At I = 169 the last field is "U169". At I = 9 the trimmed name is "U9", with
                    ' no leading zero.
                    TDataRc.Fields("U" & Trim(Str(I))).Value = DS.Tables(S).Rows(X).Item("U" & Trim(Str(I))).ToString
                Next

        End Select
        ' Update saves the record started by AddNew with whatever fields were set. It runs even
        ' when every assignment above failed, so each call attempts to save exactly one record. If
        ' Update itself fails, Resume Next drops that error too, and the new record stays pending
        ' in the recordset.
        TDataRc.Update()
    End Sub

    ''' <summary>
    ''' Appends one row of table S, at index X, from DS to TDataRc1. Only the "Stock_G" table has
    ''' its fields copied.
    ''' </summary>
    Private Sub Add_To_Temp1(ByVal X As Integer, ByVal S As String)
        ' Any failing step is skipped and the next one runs, so a missing column or a bad X leaves
        ' those fields unset while the record is still added and saved.
        On Error Resume Next
        ' The new record is added before S is checked, so any other table name still saves a
        ' record with no values copied.
        TDataRc1.AddNew()
        Select Case S
            ' Only one table name has a branch, so within this module Add_To_Temp1 serves only the
            ' Stock_G lines of the sales export.
            Case "Stock_G"
                ' ToString turns DBNull into an empty string, so null cells arrive as text rather
                ' than as null.
                TDataRc1.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                ' Number is the value the sales export uses to select these lines for their
                ' header. It is copied as text like the rest, so the target's Number field must
                ' accept numeric text.
                TDataRc1.Fields("Num").Value = DS.Tables(S).Rows(X).Item("Num").ToString
                TDataRc1.Fields("Stock").Value = DS.Tables(S).Rows(X).Item("Stock").ToString
                TDataRc1.Fields("SGroup").Value = DS.Tables(S).Rows(X).Item("SGroup").ToString
                TDataRc1.Fields("NumCode").Value = DS.Tables(S).Rows(X).Item("NumCode").ToString
                TDataRc1.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc1.Fields("Name").Value = DS.Tables(S).Rows(X).Item("Name").ToString
                TDataRc1.Fields("Serial").Value = DS.Tables(S).Rows(X).Item("Serial").ToString
                TDataRc1.Fields("BarCode").Value = DS.Tables(S).Rows(X).Item("BarCode").ToString
                TDataRc1.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc1.Fields("Mensure").Value = DS.Tables(S).Rows(X).Item("Mensure").ToString
                TDataRc1.Fields("Color").Value = DS.Tables(S).Rows(X).Item("Color").ToString
                ' Dates are passed as text in the current culture's format.
                TDataRc1.Fields("Date1").Value = DS.Tables(S).Rows(X).Item("Date1").ToString
                TDataRc1.Fields("Date2").Value = DS.Tables(S).Rows(X).Item("Date2").ToString
                TDataRc1.Fields("Type").Value = DS.Tables(S).Rows(X).Item("Type").ToString
                TDataRc1.Fields("TypeE").Value = DS.Tables(S).Rows(X).Item("TypeE").ToString
                TDataRc1.Fields("Discount").Value = DS.Tables(S).Rows(X).Item("Discount").ToString
                TDataRc1.Fields("VAT").Value = DS.Tables(S).Rows(X).Item("VAT").ToString
                TDataRc1.Fields("Qty").Value = DS.Tables(S).Rows(X).Item("Qty").ToString
                TDataRc1.Fields("UPrice").Value = DS.Tables(S).Rows(X).Item("UPrice").ToString
                TDataRc1.Fields("Total").Value = DS.Tables(S).Rows(X).Item("Total").ToString
                TDataRc1.Fields("TVAT").Value = DS.Tables(S).Rows(X).Item("TVAT").ToString
                TDataRc1.Fields("SolRet").Value = DS.Tables(S).Rows(X).Item("SolRet").ToString
                ' Gather closes the list, matching the last line of the Stock_G branch in
                ' Add_To_Temp.
                TDataRc1.Fields("Gather").Value = DS.Tables(S).Rows(X).Item("Gather").ToString
        End Select
        ' Update runs once per call, so the sales export attempts to save one Stock_G record in
        ' TDataRc1 for each line row it reads. TDataRc1 is closed by the caller, not here.
        TDataRc1.Update()
    End Sub



    ''' <summary>
    ''' Backs up the business data into an Access file the user chooses. A blank template,
    ''' Backup.dat in the startup folder, is compacted into that file, and each table is then copied
    ''' into it one at a time. Nothing happens if the user cancels the dialog.
    ''' </summary>
    Public Sub BackUp_Database_Access()
        ' Any runtime error skips to the next statement. A failed compact, open or table copy
        ' therefore does not stop the routine, and the confirmation at the end is still shown.
        On Error Resume Next
        ' The part before the bar is the label shown in the dialog's type list, and the part after
        ' it is the pattern, so the dialog lists .MDB files.
        FrmMain.SaveFileDialog1.Filter = "Microsoft Office Access Files (*.MDB) | *.MDB"
        ' Cleared before the dialog opens, so a cancelled dialog leaves it empty and the check
        ' below ends the routine.
        FrmMain.SaveFileDialog1.FileName = ""
        ' The dialog title reuses the menu item's caption, so it follows the current language.
        FrmMain.SaveFileDialog1.Title = FrmMain.MenuF6.Text
        ' An empty InitialDirectory leaves the starting folder to the dialog's own default.
        FrmMain.SaveFileDialog1.InitialDirectory = ""
        ' With ValidateNames off, the dialog returns the typed name without checking it as a file
        ' name. A name the file system rejects is only met when the later steps run on it.
        FrmMain.SaveFileDialog1.ValidateNames = False
        ' The DialogResult is not read. A cancel is recognised afterwards only through the cleared
        ' FileName.
        FrmMain.SaveFileDialog1.ShowDialog()
        ' Everything below, including restoring the cursor and the final message, runs only when a
        ' name was given.
        If FrmMain.SaveFileDialog1.FileName <> "" Then
            Dim xCompact As Object
            Dim I As Boolean = True
            ' The last four characters of the path are compared with ".MDB", and the extension is
            ' appended when they differ. For example, "C:\Data\Shop" becomes "C:\Data\Shop.MDB".
            If Mid(FrmMain.SaveFileDialog1.FileName, Len(FrmMain.SaveFileDialog1.FileName) - 3, 4) <> ".MDB" Then
                ' The extension is written back into the dialog's FileName itself. Every later
                ' step, including the delete, the compact and the connection string, then uses the
                ' completed path.
                FrmMain.SaveFileDialog1.FileName = FrmMain.SaveFileDialog1.FileName & ".MDB"
            End If
            ' JRO's CompactDatabase will not write over an existing destination file, so any file
            ' already at the chosen path is deleted first.
            If System.IO.File.Exists(FrmMain.SaveFileDialog1.FileName) = True Then
                ' The delete runs only after the name has its .MDB ending, so it removes the exact
                ' file the compact is about to write.
                System.IO.File.Delete(FrmMain.SaveFileDialog1.FileName)
            End If
            ' The wait cursor stays for the whole copy. It is set back to Default only at the end
            ' of this block.
            FrmMain.Cursor = Cursors.WaitCursor
            ' JRO is created late-bound by its ProgID, so it must be registered on the machine.
            ' The calls on xCompact are resolved only at run time.
            xCompact = CreateObject("JRO.JetEngine")
            ' The template is compacted into the chosen file, which gives the backup the table
            ' structure that the copy steps below fill in. The template itself stays unchanged.
            xCompact.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Backup.dat", "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FrmMain.SaveFileDialog1.FileName)

            ' A State of 1 means the connection is open. ADO raises an error when Open is called
            ' on an open connection, so any earlier connection is closed first.
            If dbTemp.State = ADODB.ObjectStateEnum.adStateOpen Then dbTemp.Close()
            ' From here on, every Open_Rec call targets dbTemp, so all records written by
            ' Add_To_Temp land in the new backup file. Read_To_DataSet is called without this
            ' connection, so the source side is read separately.
            dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FrmMain.SaveFileDialog1.FileName)

            ' Every table uses the same pattern. Open_Rec opens TDataRc on the backup file.
            ' Read_To_DataSet loads the table into DS under the table's name. Each row index is
            ' passed to Add_To_Temp together with that name.
            FrmMain.Bar1.Visible = True
            ' Status text is set only for the first table of each group. Tables without their own
            ' line, such as ACC_E, ACC_T, Emp_C, Others, Users, Emp_Users, List, Panel and the
            ' later Stock tables, keep the text of the group before them.
            If xLang = 0 Then FrmMain.SP7.Text = "جاري نسخ جدول الحسابات" Else FrmMain.SP7.Text = "Copying Accounts Table ..."
            ' Each table goes through the same five steps in this order: open the target, read the
            ' source, size the bar, copy each row, then close TDataRc and clear DS. Add_To_Temp
            ' writes to whatever TDataRc is open on and reads DS by name, so these steps cannot be
            ' reordered.
            Open_Rec(dbTemp, TDataRc, "Select * From ACC_A")
            ' The name passed here, "ACC_A", is the key that Add_To_Temp uses both to pick its
            ' branch and to find the table in DS. The two strings must match for any field to be
            ' copied.
            Read_To_DataSet("SELECT * FROM [ACC_A]", "ACC_A", DS)
            ' Maximum is reset to each table's row count. Value is set to I1 + 1, so it reaches
            ' exactly Maximum on the last row. For example, with 250 rows the last pass sets 250.
            ' An empty table runs no passes and leaves Value untouched.
            FrmMain.Bar1.Maximum = DS.Tables("ACC_A").Rows.Count
            ' Row indices run from 0 to Count - 1, the zero-based range Add_To_Temp expects for X.
            ' With 3 rows the sub is called with 0, 1 and 2.
            For I1 As Integer = 0 To DS.Tables("ACC_A").Rows.Count - 1
                ' Each call adds and saves one record, so the backup table receives one record per
                ' source row, added in DS row order.
                Add_To_Temp(I1, "ACC_A")
                ' When a table has fewer rows than the one before, setting Maximum first pulls the
                ' bar's Value down to the new Maximum. The Value left from the previous table
                ' therefore never lies above the new range.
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

            ' An xLang of 0 selects the first text of each pair. Any other value shows the English
            ' text.
            If xLang = 0 Then FrmMain.SP7.Text = "جاري نسخ جدول الزبائن" Else FrmMain.SP7.Text = "Copying Customers Table ..."
            ' ACC_B goes through the same open, read, copy, close and clear sequence as ACC_A,
            ' into its own table in the backup file.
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
            ' DS was cleared after ACC_B, so the ACC_D read starts from an empty DataSet and the
            ' row count below is ACC_D's alone.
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
            ' ACC_K gets its own status text, and only its own row count sizes the bar for this
            ' step.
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

            ' Each status change comes before its table's Open_Rec, so the new text is already
            ' showing while that table is opened and read.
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

            ' ACC_X, ACC_Y and ACC_Z each get their own status text, one table per text.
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

            ' Employee is read whole with SELECT *, so every column reaches DS, but only the
            ' columns named in its branch reach the backup.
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

            ' The employee tables follow Employee in the order Emp_A, Emp_B, Emp_C, Emp_S.
            ' Emp_Users is copied much later, after Users.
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

            ' Phones is copied under its own status text, before the Constants group begins.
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

            ' Constants is copied row by row like the other tables. Inside Add_To_Temp, each of
            ' its rows costs the 40 looped Check assignments plus the written-out fields.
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

            ' Users is copied with its PassWord column and 169 U fields per row, all as text.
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

            ' Emp_Users comes after Users but goes through its own branch with 100 U fields. The
            ' two tables share the U naming but use separate loop bounds.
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


            ' List is read with SELECT *. Any List column not named in its branch is read into DS
            ' but left out by Add_To_Temp.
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

            ' Panel is the last table shown under the Constants status text. The next status
            ' change comes just before Stock_A.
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
            ' Stock_B follows with no status change. The bar is resized to Stock_B's own row
            ' count.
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
            ' The backup copies Stock_G as a whole table through TDataRc and Add_To_Temp, not per
            ' header through TDataRc1 as the sales export does. Add_To_Temp1 plays no part in a
            ' full backup.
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
            ' The Stock_J branch starts at NumInv. If the backup's Stock_J table has a Number
            ' field, it keeps its default in every copied record.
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

            ' Stock_V and Stock_W, copied last, each get their own status text.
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

            ' Stock_W is the last table. After its DS.Clear the DataSet is empty again when the
            ' routine ends.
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
            ' The cursor and bar are restored only inside this block. A cancelled dialog skips the
            ' block, and it also never changed them.
            FrmMain.Cursor = Cursors.Default
            FrmMain.Bar1.Visible = False
            ' The status text is restored to NameData once the copy status messages are finished.
            FrmMain.SP7.Text = NameData
            ' This confirmation is shown whenever a file name was given. It appears even if some
            ' steps failed and were skipped because of On Error Resume Next.
            MessageBox.Show(LMessage(12), STitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub


    ''' <summary>
    ''' Copies the chosen groups into a new Access file built from Backup.dat. Check1 is accounts
    ''' and customers, Check2 is tables, sections, products and categories, and Check3 is unsent
    ''' daily sales. Exporter True names the file by database and day with no dialog or message. On
    ''' Error Resume Next means a failed step is skipped and the export carries on.
    ''' </summary>
    Public Sub POS_Export_Database_Access(ByVal Exporter As Boolean, ByVal Check1 As Boolean, ByVal Check2 As Boolean, ByVal Check3 As Boolean)
        ' Any error is skipped here as well. With Exporter True nothing is shown at the end,
        ' whether every step worked or not.
        On Error Resume Next

        ' DataJet holds the target path. It stays empty only when the dialog is cancelled, and an
        ' empty value skips the whole export.
        Dim DataJet As String = ""
        ' JRO holds the late-bound Jet engine object. i walks the rows of each copied table, and
        ' ii walks the Stock_G lines of the current header.
        Dim JRO As Object, Hide_Item As Boolean, i As Integer, ii As Integer
        ' Exporter True is the unattended run: no dialog, a fixed Export folder under the startup
        ' path, and a file name that changes only with the day. For an Access database at
        ' "C:\Data\Shop.mdb" the name begins "SHOP", because Safe_Datafile strips the folder and
        ' extension and ToUpper capitalises the rest.
        If Exporter = True Then
            ' Day and month are padded to two digits, so the name ends in a fixed DDMMYYYY block.
            ' For example, day 5 of month 3 gives 0503 followed by the year.
            DataJet = Application.StartupPath & "\Export\" & Safe_Datafile(DataName).ToUpper & Format(Now.Day, "00") & Format(Now.Month, "00") & Format(Now.Year, "0000") & ".MDB"
        Else
            ' The dialog setup matches the backup routine's, so both share FrmMain.SaveFileDialog1
            ' and take its title from MenuF6.
            With FrmMain.SaveFileDialog1
                .Filter = "Microsoft Office Access Files (*.MDB) | *.MDB"
                ' Cleared first so a cancelled dialog leaves the name empty and the block below is
                ' skipped.
                .FileName = ""
                .Title = FrmMain.MenuF6.Text
                .InitialDirectory = ""
                .ValidateNames = False
                .ShowDialog()
                ' FileName is copied into DataJet, and only DataJet is used from here on. The .MDB
                ' step below changes DataJet, not the dialog's FileName.
                DataJet = .FileName
            End With
        End If
        If DataJet <> "" Then

            Hide_Item = True
            ' Only an exact upper-case .MDB ending is kept as it is. Any other ending gets .MDB
            ' added.
            If Mid(DataJet, Len(DataJet) - 3, 4) <> ".MDB" Then
                ' In unattended mode DataJet already ends in ".MDB", so nothing is added. A dialog
                ' name such as "C:\Out\Shop" becomes "C:\Out\Shop.MDB".
                DataJet = DataJet & ".MDB"
            End If
            ' CompactDatabase will not write over an existing file, so a same-day or chosen file
            ' is replaced.
            If System.IO.File.Exists(DataJet) = True Then
                ' In unattended mode, a second export on the same day builds the identical name,
                ' so it replaces the file made earlier that day.
                System.IO.File.Delete(DataJet)
            End If
            FrmMain.Cursor = System.Windows.Forms.Cursors.WaitCursor
            JRO = CreateObject("JRO.JetEngine")
            ' Compacting the Backup.dat template into the target gives the new file its tables
            ' before any rows are added.
            JRO.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Backup.dat", "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DataJet)

            ' The bar is shown before any table is read, and each copied table resizes it to its
            ' own row count.
            FrmMain.Bar1.Visible = True
            ' dbTemp is shared, so a connection left open (State 1) is closed before the new file
            ' is opened.
            If dbTemp.State = ADODB.ObjectStateEnum.adStateOpen Then dbTemp.Close()
            ' The two empty strings are the user ID and the password, and -1 is ADO's unspecified
            ' connect option. The connection is therefore open before the first Open_Rec runs.
            dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DataJet, "", "", -1)
            ' Check1 covers ACC_A and ACC_B. Each is filtered to unsent rows and, unless
            ' Users_Check(8) is True, marked as sent after its copy.
            If Check1 = True Then
                If xLang = 0 Then
                    FrmMain.SP7.Text = "جاري نسخ جدول الحسابات"
                Else
                    FrmMain.SP7.Text = "Copying Accounts Table ..."
                End If
                ' Each target recordset is opened before its rows are read and closed only after
                ' its loop. DS is cleared after each table so the next table starts empty.
                Open_Rec(dbTemp, TDataRc, "Select * From ACC_A")
                ' DatabaseType 0 compares the flag with the string 'False'. The other types use a
                ' boolean literal.
                If DatabaseType = 0 Then
                    Read_To_DataSet("SELECT * FROM [ACC_A] Where Tools = 'False'", "ACC_A", DS)
                Else
                    Read_To_DataSet("SELECT * FROM [ACC_A] Where Tools = False", "ACC_A", DS)
                End If
                ' With zero rows the maximum is 0 and the loop does not run.
                FrmMain.Bar1.Maximum = DS.Tables("ACC_A").Rows.Count
                ' i is a routine-level counter reused by every loop here. Each For starts it again
                ' at 0, so no value carries over between tables.
                For i = 0 To DS.Tables("ACC_A").Rows.Count - 1
                    Add_To_Temp(i, "ACC_A")
                    ' Value is i + 1, so with 40 unsent accounts the last pass sets 40, equal to
                    ' Maximum.
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                TDataRc.Close()
                DS.Clear()
                ' The empty condition marks every account as sent, not only the rows copied above.
                ' Users_Check(8) True leaves the flags unchanged, so the same rows go out again
                ' next time.
                If Users_Check(8) = False Then Data_UpDate("ACC_A", "[Tools] = " & Change_To_String(True), "")

                If xLang = 0 Then
                    FrmMain.SP7.Text = "جاري نسخ جدول الزبائن"
                Else
                    FrmMain.SP7.Text = "Copying Customers Table ..."
                End If
                ' ACC_B is filtered and marked on SP, not Tools, so the two account tables keep
                ' separate sent flags.
                Open_Rec(dbTemp, TDataRc, "Select * From ACC_B")
                If DatabaseType = 0 Then
                    Read_To_DataSet("SELECT * FROM [ACC_B] Where SP = 'False'", "ACC_B", DS)
                Else
                    Read_To_DataSet("SELECT * FROM [ACC_B] Where SP = False", "ACC_B", DS)
                End If
                FrmMain.Bar1.Maximum = DS.Tables("ACC_B").Rows.Count
                For i = 0 To DS.Tables("ACC_B").Rows.Count - 1
                    Add_To_Temp(i, "ACC_B")
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                TDataRc.Close()
                DS.Clear()
                ' Data_UpDate receives the table, the assignment text and an empty condition. The
                ' value joined after "[SP] = " is the text Change_To_String makes from True. The
                ' mark runs after TDataRc.Close and DS.Clear, so it cannot alter the rows already
                ' copied.
                If Users_Check(8) = False Then Data_UpDate("ACC_B", "[SP] = " & Change_To_String(True), "")
            End If

            ' Check2 covers ACC_X, ACC_Z, Stock_A, Stock_C, Stock_W and Stock_V, in that order.
            ' Only Stock_A among them is filtered and marked.
            If Check2 = True Then
                If xLang = 0 Then
                    FrmMain.SP7.Text = "جاري نسخ جدول الطاولات"
                Else
                    FrmMain.SP7.Text = "Copying Tables List ..."
                End If
                ' Tables, sections, categories and Stock_C/Stock_V have no sent flag, so every
                ' export copies them in full.
                Open_Rec(dbTemp, TDataRc, "Select * From ACC_X")
                Read_To_DataSet("SELECT * FROM [ACC_X]", "ACC_X", DS)
                FrmMain.Bar1.Maximum = DS.Tables("ACC_X").Rows.Count
                For i = 0 To DS.Tables("ACC_X").Rows.Count - 1
                    Add_To_Temp(i, "ACC_X")
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                TDataRc.Close()
                DS.Clear()

                If xLang = 0 Then
                    FrmMain.SP7.Text = "جاري نسخ جدول الأقسام"
                Else
                    FrmMain.SP7.Text = "Copying Sections Table ..."
                End If
                Open_Rec(dbTemp, TDataRc, "Select * From ACC_Z")
                Read_To_DataSet("SELECT * FROM [ACC_Z]", "ACC_Z", DS)
                FrmMain.Bar1.Maximum = DS.Tables("ACC_Z").Rows.Count
                For i = 0 To DS.Tables("ACC_Z").Rows.Count - 1
                    Add_To_Temp(i, "ACC_Z")
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                TDataRc.Close()
                DS.Clear()

                If xLang = 0 Then
                    FrmMain.SP7.Text = "جاري نسخ جداول المواد"
                Else
                    FrmMain.SP7.Text = "Copying Products Tables ..."
                End If
                ' Stock_A is opened before the filter branch, in the same order as ACC_A, so the
                ' target is ready whichever query runs.
                Open_Rec(dbTemp, TDataRc, "Select * From Stock_A")
                If DatabaseType = 0 Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where SP = 'False'", "Stock_A", DS)
                Else
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where SP = False", "Stock_A", DS)
                End If
                FrmMain.Bar1.Maximum = DS.Tables("Stock_A").Rows.Count
                For i = 0 To DS.Tables("Stock_A").Rows.Count - 1
                    Add_To_Temp(i, "Stock_A")
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                TDataRc.Close()
                DS.Clear()
                Open_Rec(dbTemp, TDataRc, "Select * From Stock_C")
                Read_To_DataSet("SELECT * FROM [Stock_C]", "Stock_C", DS)
                FrmMain.Bar1.Maximum = DS.Tables("Stock_C").Rows.Count
                For i = 0 To DS.Tables("Stock_C").Rows.Count - 1
                    Add_To_Temp(i, "Stock_C")
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                TDataRc.Close()
                DS.Clear()
                ' Products are marked only after both Stock_A and Stock_C have been copied.
                If Users_Check(8) = False Then Data_UpDate("Stock_A", "[SP] = " & Change_To_String(True), "")

                If xLang = 0 Then
                    FrmMain.SP7.Text = "جاري نسخ جدول المجموعات"
                Else
                    FrmMain.SP7.Text = "Copying Categoris Tables ..."
                End If
                ' Stock_W is copied before Stock_V here, the reverse of the backup routine's
                ' order.
                Open_Rec(dbTemp, TDataRc, "Select * From Stock_W")
                Read_To_DataSet("SELECT * FROM [Stock_W]", "Stock_W", DS)
                FrmMain.Bar1.Maximum = DS.Tables("Stock_W").Rows.Count
                For i = 0 To DS.Tables("Stock_W").Rows.Count - 1
                    Add_To_Temp(i, "Stock_W")
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                TDataRc.Close()
                DS.Clear()

                Open_Rec(dbTemp, TDataRc, "Select * From Stock_V")
                Read_To_DataSet("SELECT * FROM [Stock_V]", "Stock_V", DS)
                FrmMain.Bar1.Maximum = DS.Tables("Stock_V").Rows.Count
                For i = 0 To DS.Tables("Stock_V").Rows.Count - 1
                    Add_To_Temp(i, "Stock_V")
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                TDataRc.Close()
                DS.Clear()
            End If

            ' Check3 exports the Stock_F headers that are still unsent, each one followed by its
            ' Stock_G lines.
            If Check3 = True Then
                If xLang = 0 Then
                    FrmMain.SP7.Text = "جاري نسخ جداول المبيعات اليومية"
                Else
                    FrmMain.SP7.Text = "Copying Point Of Sale Tables ..."
                End If
                Open_Rec(dbTemp, TDataRc, "Select * From Stock_F")
                ' Stock_G lines go through their own recordset, so both recordsets stay open for
                ' the whole sales loop.
                Open_Rec(dbTemp, TDataRc1, "Select * From Stock_G")
                If DatabaseType = 0 Then
                    ' SP is written in square brackets here but bare in the ACC_B and Stock_A
                    ' filters. Both forms name the same column.
                    Read_To_DataSet("SELECT * FROM [Stock_F] Where [SP] = 'False'", "Stock_F", DS)
                Else
                    Read_To_DataSet("SELECT * FROM [Stock_F] Where [SP] = False", "Stock_F", DS)
                End If
                ' Maximum counts headers only. The lines copied for each header do not move the
                ' bar.
                FrmMain.Bar1.Maximum = DS.Tables("Stock_F").Rows.Count
                ' The Stock_F table in DS stays loaded for the whole loop, because only
                ' DS.Tables("Stock_G") is cleared inside it. Row i is still present when its
                ' Number is used for the line query and the mark.
                For i = 0 To DS.Tables("Stock_F").Rows.Count - 1
                    ' The header is added to TDataRc before any of its lines are read, so each
                    ' header is written ahead of its own lines.
                    Add_To_Temp(i, "Stock_F")
                    FrmMain.Bar1.Value = i + 1
                    ' Number is joined into the SQL without quotes, so it must be numeric. Lines
                    ' are copied in Num order.
                    Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & DS.Tables("Stock_F").Rows(i).Item("Number").ToString & " Order By [Num]", "Stock_G", DS)
                    ' For a header whose Number is 42, the query reads only the Stock_G rows whose
                    ' Number is 42, sorted by Num, and ii walks them from 0. A header with no
                    ' lines gives zero passes.
                    For ii = 0 To DS.Tables("Stock_G").Rows.Count - 1
                        ' Each line goes to TDataRc1 through Add_To_Temp1, which reads the same DS
                        ' as the header copy. Passing "Stock_G" picks the line table within DS.
                        Add_To_Temp1(ii, "Stock_G")
                    Next
                    ' Cleared so the next header's read starts from an empty Stock_G table.
                    DS.Tables("Stock_G").Clear()
                    Application.DoEvents()
                    ' Unlike the other tables, sales are marked one header at a time, right after
                    ' that header's lines are copied.
                    If Users_Check(8) = False Then
                        ' With Number 42 the condition becomes " Where [Number] = 42", so only
                        ' that header is marked. Headers are marked one by one as the loop reaches
                        ' them.
                        Data_UpDate("Stock_F", "[SP] = " & Change_To_String(True), " Where [Number] = " & DS.Tables("Stock_F").Rows(i).Item("Number").ToString)
                    End If
                Next
                ' Both recordsets close only after the last header, since every header and its
                ' lines are written while both are open.
                TDataRc.Close()
                TDataRc1.Close()
                DS.Clear()
            End If
            ' dbTemp is closed after all three groups, which ends this routine's hold on the
            ' export file before the message or, in unattended mode, before control returns to the
            ' caller.
            dbTemp.Close()
            FrmMain.Cursor = System.Windows.Forms.Cursors.Default
            FrmMain.Bar1.Visible = False
            FrmMain.SP7.Text = NameData
            ' Only the interactive export shows the completion message.
            If Exporter = False Then MessageBox.Show(LMessage(12), STitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' For Access (DatabaseType 1), DataName is a file path, and this returns the text between the
    ''' last backslash and the last dot. For example, a path ending in \Shop.mdb gives Shop. Other
    ''' types return the name unchanged. A path with no dot gives an empty result.
    ''' </summary>
    Private Function Safe_Datafile(ByVal SFile As String) As String
        ' Under Resume Next a failing Mid call is skipped and the loop goes on. This matters when
        ' the path has no backslash.
        On Error Resume Next
        ' Start_Safe and Finish_Safe are declared without a value and so start at 0. They keep 0
        ' if their character is not found.
        Dim i As Integer, Start_Safe As Integer, Finish_Safe As Integer, Safe_Text As String

        ' For any type other than 1, DataName is used as it is, so the export and daily backup
        ' names take the database name directly.
        If DatabaseType <> 1 Then
            Safe_Datafile = SFile
            Exit Function
        End If

        Safe_Text = ""
        i = Len(SFile)
        ' Scans from the end for the last backslash, and Start_Safe becomes the position just
        ' after it. In "C:\Data\Shop.mdb" the last backslash is at 8, so Start_Safe is 9.
        Do While i >= 1
            If Mid(SFile, i, 1) = "\" Then
                Start_Safe = i + 1
                Exit Do
            End If
            i = i - 1
        Loop
        ' With no backslash, as in "Shop.mdb", Start_Safe stays 0. Mid rejects a start of 0,
        ' Resume Next skips that pass, and positions 1 to 4 still give "Shop".
        i = Len(SFile)
        Do While i >= 1
            If Mid(SFile, i, 1) = "." Then
                ' The second scan finds the last dot, and Finish_Safe becomes the position just
                ' before it. In "C:\Data\Shop.mdb" the dot is at 13, so Finish_Safe is 12.
                Finish_Safe = i - 1
                Exit Do
            End If
            i = i - 1
        Loop
        ' Copies positions Start_Safe to Finish_Safe, 9 to 12 in the example, giving "Shop". If
        ' the last dot lies before the last backslash, as in "C:\My.Dir\Shop", Start_Safe 11
        ' exceeds Finish_Safe 5 and the loop does not run, so the result is empty.
        For i = Start_Safe To Finish_Safe
            Safe_Text = Safe_Text & Mid(SFile, i, 1)
        Next
        Safe_Datafile = Safe_Text
    End Function

    ''' <summary>
    ''' Returns True only when a backup attempt failed. An existing file at SS means nothing is
    ''' written and the result is False.
    ''' </summary>
    Public Function Database_BackUp(ByVal SS As String) As Boolean
        ' The result is set True only inside a Catch. A DatabaseType other than 0, 1 or 2 falls
        ' through every branch and also returns False.
        Database_BackUp = False
        If System.IO.File.Exists(SS) = False Then
            ' DatabaseType 0 backs up through SQL Server's management objects, 1 compacts the
            ' Access file into SS, and 2 dumps MySQL. Each branch shows its own error message.
            If DatabaseType = 0 Then
                ' SqlCon is built from SrvrConnectionString and handed to SMO through
                ' ServerConnection. SMO connects when the backup needs the server.
                Dim SqlCon = New SqlClient.SqlConnection(SrvrConnectionString)
                Dim ManageComputer As New Microsoft.SqlServer.Management.Common.ServerConnection(SqlCon)
                Dim ManageServer As New Microsoft.SqlServer.Management.Smo.Server(ManageComputer)
                Dim databackup = New Microsoft.SqlServer.Management.Smo.Backup()
                databackup.Action = Microsoft.SqlServer.Management.Smo.BackupActionType.Database
                ' Here DataName is the SQL Server database name, the same value Safe_Datafile
                ' passes through unchanged for this type.
                databackup.Database = DataName
                ' ToShortDateString follows the current culture, so the description text differs
                ' between machines with different date settings.
                databackup.BackupSetDescription = "Database " & DataName & " Backup " & Date.Today().ToShortDateString
                ' The set name is DataName followed by "_backup", and it is the same on every run.
                databackup.BackupSetName = DataName & "_backup"
                databackup.Incremental = False
                ' A full backup with page checksums.
                databackup.Checksum = True
                databackup.LogTruncation = Microsoft.SqlServer.Management.Smo.BackupTruncateLogType.TruncateOnly
                ' SMO passes SS to the server, which writes the file itself, so the path is
                ' resolved on the server's machine. The File.Exists check above looks at the local
                ' file system, so the two agree only when client and server see the same path.
                Dim bckdevice As New Microsoft.SqlServer.Management.Smo.BackupDeviceItem(SS, Microsoft.SqlServer.Management.Smo.DeviceType.File)
                databackup.Devices.Add(bckdevice)
                Try
                    ' SqlBackup returns when the backup ends. A failure reported by the server
                    ' arrives here as an exception.
                    databackup.SqlBackup(ManageServer)
                Catch ex As Exception
                    ' The message is LMessage(13), then the exception text on a new line after a
                    ' tab, and the result is then set to True.
                    MessageBox.Show(LMessage(13) & vbCrLf & "Exception message :" & vbCrLf & Chr(9) & ex.Message, STitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Database_BackUp = True
                End Try
            ElseIf DatabaseType = 1 Then
                Try
                    ' JRO is created inside the Try, so a machine that cannot create it ends up in
                    ' the Catch, with the message and the reconnect.
                    Dim JRO As Object = CreateObject("JRO.JetEngine")
                    ' Jet compaction needs the source file closed. The connection is reopened on
                    ' both success and failure.
                    AccessConnection.Close()
                    ' The compact reads the live Access file named by DataName and writes the
                    ' compacted copy to SS, and that copy is the Access backup.
                    JRO.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DataName, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & SS)
                    GeneralConnection(DataName, False)
                Catch ex As Exception
                    MessageBox.Show(LMessage(13) & vbCrLf & "Exception message :" & vbCrLf & Chr(9) & ex.Message, STitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    GeneralConnection(DataName, False)
                    Database_BackUp = True
                End Try

            ElseIf DatabaseType = 2 Then
                Try
                    ' The command is created empty and gets only a connection; MySqlBackup uses it
                    ' to run the export.
                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand()
                        Using mb As New MySql.Data.MySqlClient.MySqlBackup(cmd)
                            ' The connection is set after MySqlBackup wraps the command but before
                            ' the export.
                            cmd.Connection = MySQLConnection
                            ' ExportToFile writes a dump of the connected MySQL database to SS.
                            mb.ExportToFile(SS)
                        End Using
                    End Using
                Catch ex As Exception
                    MessageBox.Show(LMessage(13) & vbCrLf & "Exception message :" & vbCrLf & Chr(9) & ex.Message, STitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Database_BackUp = True
                End Try
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns True only when the restore raised an error. The backup file at SS replaces the
    ''' current database.
    ''' </summary>
    Public Function Database_Restore(ByVal SS As String) As Boolean
        ' As in the backup, the result becomes True only in a Catch. A DatabaseType other than 0,
        ' 1 or 2 falls through and returns False.
        Database_Restore = False
        If DatabaseType = 0 Then
            Dim SqlCon = New SqlClient.SqlConnection(SrvrConnectionString)
            Dim ManageComputer As New Microsoft.SqlServer.Management.Common.ServerConnection(SqlCon)
            Dim ManageServer As New Microsoft.SqlServer.Management.Smo.Server(ManageComputer)
            Dim dataRestore As New Microsoft.SqlServer.Management.Smo.Restore()
            dataRestore.Action = Microsoft.SqlServer.Management.Smo.RestoreActionType.Database
            ' Checksum True has the server verify page checksums during the restore.
            dataRestore.Checksum = True
            ' ContinueAfterError True lets the restore go on past damaged data instead of stopping
            ' at the first error it meets.
            dataRestore.ContinueAfterError = True
            dataRestore.Database = DataName
            ' As in the backup, SS names a file that the server reads from its own machine.
            dataRestore.Devices.Add(New Microsoft.SqlServer.Management.Smo.BackupDeviceItem(SS, Microsoft.SqlServer.Management.Smo.DeviceType.File))
            ' ReplaceDatabase True lets the restore overwrite a database that already has the same
            ' name.
            dataRestore.ReplaceDatabase = True
            ' Partial False restores the whole database, not selected filegroups.
            dataRestore.Partial = False
            Try
                ' A file that fails verification is skipped without any message, and the result
                ' stays False.
                If dataRestore.SqlVerify(ManageServer) = True Then
                    ' Sessions are ended and the database detached so SqlRestore can replace it.
                    ManageServer.KillAllProcesses(DataName)
                    ' The True argument asks SQL Server to update statistics before it detaches
                    ' the database.
                    ManageServer.DetachDatabase(DataName, True)
                    dataRestore.SqlRestore(ManageServer)
                End If
            Catch ex As Exception
                ' Here the message is LMessage(14), where the backup uses LMessage(13).
                MessageBox.Show(LMessage(14) & vbCrLf & "Exception message :" & vbCrLf & Chr(9) & ex.Message, STitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Database_Restore = True
            End Try
        ElseIf DatabaseType = 1 Then
            Try
                Dim JRO As Object = CreateObject("JRO.JetEngine")
                ' The connection is closed first so that the live file can be deleted and rebuilt
                ' below.
                AccessConnection.Close()
                ' The live file is deleted first because CompactDatabase cannot write over an
                ' existing file.
                If System.IO.File.Exists(New OleDb.OleDbConnection("Data Source=" & DataName).DataSource) = True Then System.IO.File.Delete(New OleDb.OleDbConnection("Data Source=" & DataName).DataSource)
                ' The direction is the reverse of the backup: SS is compacted into the DataName
                ' path, rebuilding the live file from the backup.
                JRO.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & SS, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DataName)
                GeneralConnection(DataName, False)
            Catch ex As Exception
                MessageBox.Show(LMessage(14) & vbCrLf & "Exception message :" & vbCrLf & Chr(9) & ex.Message, STitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                GeneralConnection(DataName, False)
                Database_Restore = True
            End Try
        ElseIf DatabaseType = 2 Then
            Try
                ' As in the backup, the command only carries the connection that MySqlBackup runs
                ' on.
                Using cmd As New MySql.Data.MySqlClient.MySqlCommand()
                    Using mb As New MySql.Data.MySqlClient.MySqlBackup(cmd)
                        cmd.Connection = MySQLConnection
                        ' ImportFromFile runs the dump in SS against the current MySQL connection.
                        mb.ImportFromFile(SS)
                    End Using
                End Using
            Catch ex As Exception
                MessageBox.Show(LMessage(13) & vbCrLf & "Exception message :" & vbCrLf & Chr(9) & ex.Message, STitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Database_Restore = True
            End Try
        End If
    End Function

    ''' <summary>
    ''' Runs only when Users_Check(2) is True. It writes at most one backup per day, to
    ''' BackUp\&lt;name&gt;_DDMMYYYY.BAK under the startup folder.
    ''' </summary>
    Public Sub Backup_Dealy()
        ' Users_Check(2) switches the daily backup on. When it is False nothing is touched, not
        ' even the cursor.
        If Users_Check(2) = False Then Exit Sub
        Dim DateA As Date = DateAdd("D", -15, Now.Date)
        Dim FileName As String
        Dim n1 As String
        Dim n2 As String
        Dim n3 As String
        ' The wait cursor covers the file check and the backup call, and it is reset after them.
        FrmMain.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' For Access this is the file name without folder or extension, so a database at
        ' "C:\Data\Shop.mdb" gives backup names that start with "Shop_". For other types it is
        ' DataName itself.
        FileName = Safe_Datafile(DataName)
        ' The "00" format pads to two digits, so day 7 gives "07" and month 11 stays "11". The
        ' year uses four digits.
        n1 = Format(Now.Day, "00")
        n2 = Format(Now.Month, "00")
        n3 = Format(Now.Year, "0000")

        ' The day-stamped name makes this check skip a second run on the same day. Database_BackUp
        ' repeats the check, and its result is not used here.
        If System.IO.File.Exists(Application.StartupPath & "\BackUp\" & FileName & "_" & n1 & n2 & n3 & ".BAK") = False Then
            ' For SQL Server, Database_BackUp hands this path to the server, so the BackUp folder
            ' under the startup path is resolved where the server runs.
            Database_BackUp(Application.StartupPath & "\BackUp\" & FileName & "_" & n1 & n2 & n3 & ".BAK")
        End If
        FrmMain.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

End Module
