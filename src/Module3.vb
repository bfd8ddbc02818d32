Imports ADODB
Imports MySql.Data.MySqlClient
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Math

''' <summary>
''' Lays down the application's database, its tables and then six views over them, on SQL Server or
''' MySQL as DatabaseType selects. Each statement is built in the shared gStr and run through shared
''' command objects; table text is in SQL Server form and, for MySQL, goes through Replace_MySql and
''' a bit-type substitution first. The views come last because each reads tables built earlier.
''' Separately, a scratch database reached through dbTemp gets working tables in six fixed layouts
''' and [Temp] rows whose Number is returned as text. Every routine runs under On Error Resume Next,
''' so failures pass silently.
''' </summary>
Module Module3

    'Create_Tables_Data
    '--------------=== الانشاء الاولي لجداول القاعدة ===------------
    Sub Create_Tables_Data()
        ' Every statement below runs under On Error Resume Next. A CREATE that fails because the
        ' table exists, a type is rejected or the connection dropped is skipped with no message,
        ' and the next statement runs. A partly built schema is possible, and the only sign of it
        ' is a missing table or view later on. A syntax error in a newly added statement will not
        ' surface here either.
        On Error Resume Next
        ' g counts the generated flag columns in both loops below, 1 to 99 for Emp_Users and 1 to
        ' 169 for Users. Each For statement resets it, so nothing carries over from the first loop
        ' to the second, and nothing else in the routine reads it.
        Dim g As Long
        ' Any DatabaseType other than SqlServer takes the MySQL branch.
        If DatabaseType = DatabaseTypes.SqlServer Then
            ' IDENTITY (1, 1) starts Number at 1 and adds 1 for each row. NOT FOR REPLICATION
            ' keeps the values that SQL Server replication agents insert, instead of generating
            ' new ones. On SQL Server the table goes into whatever database GSQLConnection
            ' currently has open.
            gStr = "CREATE TABLE [ACC_A] " _
                 & "([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            ' On MySQL each table is dropped before it is created, so running this against an
            ' existing MySQL database replaces the table and its rows go with it. The SQL Server
            ' branch has no DROP. There the CREATE fails on an existing table, the error is passed
            ' over, and the old table and its data stay as they were. The USE names DataName
            ' inside the same command, so the table lands in that database and not whichever one
            ' the connection happened to open. The command therefore carries three statements in
            ' one text.
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [ACC_A]; CREATE TABLE [ACC_A] " _
                 & "([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If
        ' The column list must not end with a comma. The closing step puts ")" on SQL Server, or
        ' ", Primary Key (...)" on MySQL, directly after the last column. No bit NOT NULL column
        ' has a DEFAULT, so on SQL Server every INSERT must give each of them a value or it fails.
        gStr = gStr & "[Code] nvarchar (9) NULL, [Name] nvarchar (50) NULL, [CodeR] nvarchar (9) NULL, " _
                    & "[NameR] nvarchar (50) NULL, [Mos] tinyint NULL, [NoName] bit NOT NULL, " _
                    & "[SNoName] nvarchar (5) NULL, [SNoNameE] nvarchar (4) NULL, " _
                    & "[NameKh] nvarchar (20) NULL, [NameKhE] nvarchar (20) NULL, " _
                    & "[Maden] float NULL, [Daen] float NULL, [Sol] float NULL, " _
                    & "[Bak] float NULL, [Rased] float NULL, " _
                    & "[SRased] nvarchar (4) NULL, [SRasedE] nvarchar (6) NULL, " _
                    & "[Money] nvarchar (25) NULL, [RMoney] nvarchar (10) NULL, " _
                    & "[Kind] nvarchar (20) NULL, [KindE] nvarchar (20) NULL, " _
                    & "[KindR] nvarchar (50) NULL, [Date] date NULL, [Note] nvarchar (120) NULL, " _
                    & "[Nationality] nvarchar (25) NULL, [Phone1] nvarchar (15) NULL, " _
                    & "[Phone2] nvarchar (15) NULL, [Phone3] nvarchar (15) NULL, " _
                    & "[Fax] nvarchar (15) NULL, [Identity] nvarchar (25) NULL, [EMail] nvarchar (80) NULL, " _
                    & "[Web] nvarchar (80) NULL, [Addr1] nvarchar (50) NULL, [Addr2] nvarchar (50) NULL, " _
                    & "[Addr3] nvarchar (50) NULL, [Addr4] nvarchar (80) NULL, [Addr5] nvarchar (30) NULL, " _
                    & "[Addr6] nvarchar (120) NULL, [TSale] nvarchar (25) NULL, " _
                    & "[TSaleE] nvarchar (25) NULL, [Discount] float NULL, [Gift] bit NOT NULL, " _
                    & "[TPay] nvarchar (20) NULL, [TPayE] nvarchar (20) NULL, [Day] nvarchar (10) NULL, " _
                    & "[PayPer] float NULL, [SP] bit NOT NULL, [Tools] bit NOT NULL, [SSelect] nvarchar (1) NULL, " _
                    & "[UserName] nvarchar (50) NULL, [LastDate] date NULL"
        ' The column text above reaches both servers unchanged except for what Replace_MySql does
        ' to it. If float and tinyint pass to MySQL as written, they mean something else there.
        ' MySQL's FLOAT is single precision and keeps about seven significant digits, where SQL
        ' Server's float is double precision. MySQL's signed TINYINT runs from -128 to 127, where
        ' SQL Server's tinyint runs from 0 to 255, so a Mos of 200 would then fit only on SQL
        ' Server.
        If DatabaseType = DatabaseTypes.SqlServer Then
            ' On SQL Server the key was already declared inline in the head, so only the closing
            ' bracket is needed.
            gStr = gStr & ")"
            ' A fresh SqlCommand is built on GSQLConnection for every statement, with no
            ' transaction around them, so each table that succeeds stays in place even if later
            ' ones fail. CommandTimeout is left at the SqlClient default of 30 seconds per
            ' statement. GSQLCmd is overwritten by each block, so afterwards it holds only the
            ' last statement sent.
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            ' For a CREATE TABLE, ExecuteNonQuery returns -1 rather than a row count, and the
            ' result is discarded anyway. The only way to learn whether ACC_A now exists is to
            ' query the database catalogue afterwards.
            GSQLCmd.ExecuteNonQuery()
        Else
            ' MySQL requires an AUTO_INCREMENT column to be a key, so the key is declared here as
            ' a separate clause. The column named here must match the one in the head: Number for
            ' most tables, Id for the ones keyed on Id.
            gStr = gStr & ", Primary Key ([Number]));"
            ' The statement is written in SQL Server form and passes through Replace_MySql before
            ' it reaches MySQL. That call has to come before the bit replacement on the next line.
            gStr = Replace_MySql(gStr)
            ' This runs after Replace_MySql, so it only matches if "bit NOT" is still in the text
            ' at that point. The match consumes the word NOT along with bit. "[SP] bit NOT NULL"
            ' becomes "[SP] TINYINT(1) NULL", so on MySQL every one of these flag columns accepts
            ' NULL, while on SQL Server the same columns reject it. Code that reads these flags
            ' back from MySQL has to allow for NULL.
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            ' ExecuteNonQuery needs MySQLConnection to be open. If it is closed the call throws,
            ' and under Resume Next the table is simply not created.
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            ' MySQL runs the USE, DROP and CREATE in that order, and if the USE fails the other
            ' two do not run. If the DROP succeeds and the CREATE then fails, the table is gone
            ' and nothing replaces it, and Resume Next hides that as well. Each later block
            ' repeats the same three steps for its own table, so one failed CREATE does not stop
            ' the next table from being built.
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Code and Name are wider here (20 and 255 characters) than in ACC_A (9 and 50). A value
        ' moved from here into ACC_A has to fit the narrower columns.
        If DatabaseType = DatabaseTypes.SqlServer Then
            ' ACC_B shares most of ACC_A's contact and balance columns but has FRased and Allow,
            ' which ACC_A lacks. It leaves out NameKh, NameKhE, Sol, Bak, Kind, KindE, Date,
            ' EMail, Web, TSale, TPay, Day, PayPer, Discount, Gift and Tools. A routine that
            ' copies rows between the two tables has to map columns by name, because the positions
            ' do not line up.
            gStr = "CREATE TABLE [ACC_B] " _
                 & "([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            ' DataName is pasted into the text with no brackets or quotes, so it has to be a
            ' database name MySQL accepts bare. A name MySQL cannot take unquoted makes the USE
            ' fail, and with it this table's DROP and CREATE.
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [ACC_B]; CREATE TABLE [ACC_B] " _
                 & "([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If
        ' The only flags in ACC_B are NoName and SP, so on SQL Server an insert here needs values
        ' for just those two bit columns. Allow is int and FRased is float, and both accept NULL.
        gStr = gStr & "[Code] nvarchar (20) NULL, [Name] nvarchar (255) NULL, [CodeR] nvarchar (20) NULL, " _
                    & "[NameR] nvarchar (255) NULL, [Mos] tinyint NULL, [NoName] bit NOT NULL, " _
                    & "[SNoName] nvarchar (5) NULL, [SNoNameE] nvarchar (4) NULL, " _
                    & "[Maden] float NULL, [Daen] float NULL, [Rased] float NULL, " _
                    & "[SRased] nvarchar (4) NULL, [SRasedE] nvarchar (6) NULL, " _
                    & "[FRased] float NULL, [Money] nvarchar (25) NULL, [RMoney] nvarchar (10) NULL, " _
                    & "[KindR] nvarchar (50) NULL, [Note] nvarchar (120) NULL, [Nationality] nvarchar (25) NULL, " _
                    & "[Phone1] nvarchar (15) NULL, [Phone2] nvarchar (15) NULL, [Phone3] nvarchar (15) NULL, " _
                    & "[Fax] nvarchar (15) NULL, [Identity] nvarchar (25) NULL, " _
                    & "[Addr1] nvarchar (50) NULL, [Addr2] nvarchar (50) NULL, [Addr3] nvarchar (50) NULL, " _
                    & "[Addr4] nvarchar (80) NULL, [Addr5] nvarchar (30) NULL, [Addr6] nvarchar (120) NULL, " _
                    & "[Allow] int NULL, [SP] bit NOT NULL, [SSelect] nvarchar (1) NULL, [UserName] nvarchar (50) NULL, " _
                    & "[LastDate] date NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Number]));"
            ' Replace_MySql receives the whole command, USE and DROP included, so anything it
            ' rewrites applies to the table name in the DROP as well as to the CREATE.
            gStr = Replace_MySql(gStr)
            ' VB's Replace compares as binary text unless Option Compare Text is in effect, so
            ' only the exact spelling "bit NOT" is matched. Layout 2 in Create_Tables writes "bit
            ' Not NULL", a form this step would not catch. That text goes to dbTemp, however, and
            ' never passes through here.
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Voucher header keyed on Number. ACC_E lines point back to it through ACC_E.Number, and
        ' ACC_D_E joins the two. No FOREIGN KEY is declared, so nothing blocks lines without a
        ' header, or a header deleted while its lines remain.
        If DatabaseType = DatabaseTypes.SqlServer Then
            ' Every ACC_D column reappears in ACC_D_E under its own name and in the order declared
            ' here. A column added to this table stays invisible through the view until both the
            ' view's column list and its SELECT list gain it at matching positions.
            gStr = "CREATE TABLE [ACC_D] " _
                 & "([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [ACC_D]; CREATE TABLE [ACC_D] " _
                 & "([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If
        ' Maden and Daen here are the pair that ACC_D_E adds into Amount. The ACC_E columns of the
        ' same names come out in the view as E_Maden and E_Daen and take no part in that sum.
        ' Abeer, SP, Audit and Send are the four flags, so a SQL Server insert into ACC_D has to
        ' give all four.
        gStr = gStr & "[Date] date NULL, [NumB] bigint NULL, [NumRec] nvarchar (15) NULL, " _
                    & "[NumInv] bigint NULL, [Code] tinyint NULL, [NoInv] nvarchar (20) NULL, " _
                    & "[NoInvE] nvarchar (30) NULL, [Maden] float NULL, [Daen] float NULL, " _
                    & "[Betwen] float NULL, [Money] nvarchar (25) NULL, " _
                    & "[RMoney] nvarchar (10) NULL, [SolM] float NULL, [NumCodeD] bigint NULL, " _
                    & "[CodeD] nvarchar (9) NULL, [NameD] nvarchar (50) NULL, [Note] nvarchar (255) NULL, " _
                    & "[Abeer] bit NOT NULL, [SP] bit NOT NULL, [Audit] bit NOT NULL, [Send] bit NOT NULL, " _
                    & "[SSend] nvarchar (8) NULL, [SSendE] nvarchar (8) NULL, [UserName] nvarchar (50) NULL, " _
                    & "[LastDate] date NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Number]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Keyed on Id. Number is the link to ACC_D and repeats, once for each line of a voucher.
        If DatabaseType = DatabaseTypes.SqlServer Then
            ' ACC_E.NumInv is int, while ACC_D.NumInv is bigint, and in ACC_D_E they come out as
            ' E_NumInv and NumInv. A number above 2,147,483,647 fits the header column but not the
            ' line column, and on SQL Server an insert of such a value into ACC_E fails.
            gStr = "CREATE TABLE [ACC_E] " _
                 & "([Id] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [ACC_E]; CREATE TABLE [ACC_E] " _
                 & "([Id] bigint NOT NULL AUTO_INCREMENT, "
        End If
        ' Abeer is the only bit column, so it is the one value an insert into ACC_E must supply on
        ' SQL Server. NCustomer is int here, where ACC_K and Stock_F hold it as bigint. CCode and
        ' Customer keep the widths used in those tables, 20 and 255.
        gStr = gStr & "[Number] bigint NULL, [Num] int NULL, [Money] nvarchar (25) NULL, " _
                    & "[RMoney] nvarchar (10) NULL, [SolM] float NULL, [NumCode] bigint NULL, " _
                    & "[Code] nvarchar (9) NULL, [Name] nvarchar (50) NULL, [Maden] float NULL, " _
                    & "[Daen] float NULL, [Note] nvarchar (255) NULL, [Abeer] bit NOT NULL, " _
                    & "[SNumInv] nvarchar (15) NULL, [NumInv] int NULL, [SNumDoc] nvarchar (15) NULL, " _
                    & "[NumDoc] int NULL, [Type] tinyint NULL, " _
                    & "[NCustomer] int NULL, [CCode] nvarchar (20) NULL, [Customer] nvarchar (255) NULL, " _
                    & "[Date] date NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Id]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' PDate, RDate, EnDate and EmDate are nvarchar (10) rather than date, so they sort and
        ' compare as text, unlike FDate and TDate.
        If DatabaseType = DatabaseTypes.SqlServer Then
            ' No view created below reads ACC_K, so its columns can change here without touching
            ' any view definition. NumCode, Code and Name come in three parallel sets, and NumRec
            ' in five.
            gStr = "CREATE TABLE [ACC_K] " _
                 & "([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [ACC_K]; CREATE TABLE [ACC_K] " _
                 & "([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If
        ' Part1, Audit, SP and Send are the four flags, and a SQL Server insert must supply each
        ' of them. NumB is bigint, as it is in ACC_D, ACC_S, Stock_F and Stock_L. SAmount is free
        ' text up to 255 characters.
        gStr = gStr & "[NumB] bigint NULL, [NumDoc] nvarchar (15) NULL, " _
                    & "[Type] nvarchar (30) NULL, [NoInv] nvarchar (20) NULL, " _
                    & "[NoInvE] nvarchar (30) NULL, " _
                    & "[FDate] date NULL, [TDate] date NULL, [PDate] nvarchar (10) NULL, " _
                    & "[RDate] nvarchar (10) NULL, [EnDate] nvarchar (10) NULL, [EmDate] nvarchar (10) NULL, " _
                    & "[NumRec1] bigint NULL, [NumRec2] bigint NULL, [NumRec3] bigint NULL, " _
                    & "[NumRec4] bigint NULL, [NumRec5] bigint NULL, [Part1] bit NOT NULL, " _
                    & "[Amount] float NULL, [SolPay] float NULL, " _
                    & "[Money] nvarchar (25) NULL, [RMoney] nvarchar (10) NULL, [SolM] float NULL, " _
                    & "[NumCode1] bigint NULL, [Code1] nvarchar (9) NULL, [Name1] nvarchar (50) NULL, " _
                    & "[NumCode2] bigint NULL, [Code2] nvarchar (9) NULL, [Name2] nvarchar (50) NULL, " _
                    & "[NumCode3] bigint NULL, [Code3] nvarchar (9) NULL, [Name3] nvarchar (50) NULL, " _
                    & "[NCustomer] bigint NULL, [CCode] nvarchar (20) NULL, [Customer] nvarchar (255) NULL, " _
                    & "[Note] nvarchar (255) NULL, " _
                    & "[TypeInv] tinyint NULL, [NumInv] bigint NULL, [SNumInv] nvarchar (15) NULL, " _
                    & "[Audit] bit NOT NULL, [SP] bit NOT NULL, [Send] bit NOT NULL, " _
                    & "[SSend] nvarchar (8) NULL, [SSendE] nvarchar (8) NULL, " _
                    & "[SPay] nvarchar (20) NULL, [SPayE] nvarchar (20) NULL, " _
                    & "[UserName] nvarchar (50) NULL, [LastDate] date NULL, " _
                    & "[SAmount] nvarchar (255) NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Number]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' NumInv is text and NumRec is bigint here, the reverse of ACC_D, so a join on either
        ' column between the two tables compares text with a number.
        If DatabaseType = DatabaseTypes.SqlServer Then
            ' Like ACC_K, ACC_S is read by no view here. Its CodeInv is tinyint as in Stock_F, and
            ' its NoInv and NoInvE widths of 20 and 30 match Stock_F's, so the same text values
            ' fit both tables.
            gStr = "CREATE TABLE [ACC_S] " _
                 & "([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [ACC_S]; CREATE TABLE [ACC_S] " _
                 & "([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If
        ' Audit, SP and Send are the flags a SQL Server insert must fill. NDoc is bigint and has
        ' no counterpart column in ACC_D. ACC_S carries two NumCode, Code and Name sets where
        ' ACC_K has three.
        gStr = gStr & "[Date] date NULL, [NumB] bigint NULL, " _
                    & "[NumInv] nvarchar (15) NULL, [NumRec] bigint NULL, [CodeInv] tinyint NULL, " _
                    & "[NoInv] nvarchar (20) NULL, [NoInvE] nvarchar (30) NULL, " _
                    & "[Total] float NULL, [NDoc] bigint NULL, " _
                    & "[Money] nvarchar (25) NULL, [RMoney] nvarchar (10) NULL, [SolM] float NULL, " _
                    & "[NumCode1] bigint NULL, [Code1] nvarchar (9) NULL, [Name1] nvarchar (50) NULL, " _
                    & "[NumCode2] bigint NULL, [Code2] nvarchar (9) NULL, [Name2] nvarchar (50) NULL, " _
                    & "[Note] nvarchar (255) NULL, " _
                    & "[Audit] bit NOT NULL, [SP] bit NOT NULL, [Send] bit NOT NULL, " _
                    & "[SSend] nvarchar (8) NULL, [SSendE] nvarchar (8) NULL, " _
                    & "[UserName] nvarchar (50) NULL, [LastDate] date NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Number]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Keyed on Id. Number repeats, one row per line.
        If DatabaseType = DatabaseTypes.SqlServer Then
            ' Number is bigint while Num and NumK are int. NumDoc is 15-character text, the same
            ' width as ACC_K.NumDoc. There are no flag columns, so on SQL Server an insert may
            ' leave out every column and still succeed, with Id generated.
            gStr = "CREATE TABLE [ACC_T] " _
                 & "([Id] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [ACC_T]; CREATE TABLE [ACC_T] " _
                 & "([Id] bigint NOT NULL AUTO_INCREMENT, "
        End If
        gStr = gStr & "[Number] bigint NULL, [Num] int NULL, [NumK] int NULL, [NumDoc] nvarchar (15) NULL, " _
                    & "[Amount] float NULL, [Note] nvarchar (255) NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Id]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DatabaseTypes.SqlServer Then
            ' ACC_X has nothing beyond the key, Note, UserName and LastDate, and only the key is
            ' NOT NULL. An insert that sets just Note therefore succeeds on both servers, with
            ' Number generated.
            gStr = "CREATE TABLE [ACC_X] " _
                 & "([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [ACC_X]; CREATE TABLE [ACC_X] " _
                 & "([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If
        gStr = gStr & "[Note] nvarchar(255) NULL, " _
                    & "[UserName] nvarchar(50) NULL, [LastDate] date NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Number]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Stock_0, Stock_1 and Stock_2 join this table on Money and carry its SolM into their
        ' rows. An item's Money needs exactly one match here, but nothing in the table enforces
        ' that.
        If DatabaseType = DatabaseTypes.SqlServer Then
            ' SolM is float, so the value carried from here into Stock_0, Stock_1 and Stock_2 is a
            ' floating-point number. SolO is smallint, which on SQL Server runs from -32,768 to
            ' 32,767. Money is 25 characters, the same width as Stock_A.Money, the column it is
            ' joined to in those views.
            gStr = "CREATE TABLE [ACC_Y] " _
                 & "([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [ACC_Y]; CREATE TABLE [ACC_Y] " _
                 & "([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If
        gStr = gStr & "[Money] nvarchar (25) NULL, [RMoney] nvarchar (10) NULL, " _
                    & "[PMoney] nvarchar (10) NULL, [SolM] float NULL, [SolN] float NULL, " _
                    & "[SolO] smallint NULL, [UserName] nvarchar (50) NULL, [LastDate] date NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Number]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DatabaseTypes.SqlServer Then
            ' ACC_Z holds one 50-character text column, Ras, next to the usual UserName and
            ' LastDate. No other statement in this routine refers to it.
            gStr = "CREATE TABLE [ACC_Z] " _
                 & "([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [ACC_Z]; CREATE TABLE [ACC_Z] " _
                 & "([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If
        gStr = gStr & "[Ras] nvarchar(50) NULL, " _
                    & "[UserName] nvarchar(50) NULL, [LastDate] date NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Number]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Check0 to Check39 make 40 flags, all NOT NULL with no default on SQL Server. Code, Name
        ' and NumCode run from 1 to 14 as parallel sets.
        If DatabaseType = DatabaseTypes.SqlServer Then
            ' This routine inserts no row, so a newly created Constants table is empty. Code that
            ' reads its first row has to allow for there being none.
            gStr = "CREATE TABLE [Constants] " _
                 & "([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [Constants]; CREATE TABLE [Constants] " _
                 & "([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If
        ' Code1 to Code14 are 9 characters wide and Name1 to Name14 are 50, the widths of Code and
        ' Name in ACC_A, so a Code and Name taken from ACC_A fit. Stock, SGroup and Kind are 50
        ' wide, matching Stock_B.Stock and Stock_A.SGroup. Digits is tinyint, and SDataBase and
        ' Title1 to Title3 are 255-character text.
        gStr = gStr & "[Check0] bit NOT NULL, [Check1] bit NOT NULL, [Check2] bit NOT NULL, " _
                    & "[Check3] bit NOT NULL, [Check4] bit NOT NULL, [Check5] bit NOT NULL, " _
                    & "[Check6] bit NOT NULL, [Check7] bit NOT NULL, [Check8] bit NOT NULL, " _
                    & "[Check9] bit NOT NULL, [Check10] bit NOT NULL, [Check11] bit NOT NULL, " _
                    & "[Check12] bit NOT NULL, [Check13] bit NOT NULL, [Check14] bit NOT NULL, " _
                    & "[Check15] bit NOT NULL, [Check16] bit NOT NULL, [Check17] bit NOT NULL, " _
                    & "[Check18] bit NOT NULL, [Check19] bit NOT NULL, [Check20] bit NOT NULL, " _
                    & "[Check21] bit NOT NULL, [Check22] bit NOT NULL, [Check23] bit NOT NULL, " _
                    & "[Check24] bit NOT NULL, [Check25] bit NOT NULL, [Check26] bit NOT NULL, " _
                    & "[Check27] bit NOT NULL, [Check28] bit NOT NULL, [Check29] bit NOT NULL, " _
                    & "[Check30] bit NOT NULL, [Check31] bit NOT NULL, [Check32] bit NOT NULL, " _
                    & "[Check33] bit NOT NULL, [Check34] bit NOT NULL, [Check35] bit NOT NULL, " _
                    & "[Check36] bit NOT NULL, [Check37] bit NOT NULL, [Check38] bit NOT NULL, " _
                    & "[Check39] bit NOT NULL, " _
                    & "[Stock] nvarchar (50) NULL, " _
                    & "[SGroup] nvarchar (50) NULL, [Kind] nvarchar (50) NULL, " _
                    & "[Money] nvarchar (25) NULL, [SalePrice] nvarchar (50) NULL, " _
                    & "[SalePriceE] nvarchar (50) NULL, [PurPrice] nvarchar (50) NULL, " _
                    & "[PurPriceE] nvarchar (50) NULL, [Code1] nvarchar (9) NULL, " _
                    & "[Name1] nvarchar (50) NULL, [Code2] nvarchar (9) NULL, [Name2] nvarchar (50) NULL, " _
                    & "[Code3] nvarchar (9) NULL, [Name3] nvarchar (50) NULL, [Code4] nvarchar (9) NULL, " _
                    & "[Name4] nvarchar (50) NULL, [Code5] nvarchar (9) NULL, [Name5] nvarchar (50) NULL, " _
                    & "[Code6] nvarchar (9) NULL, [Name6] nvarchar (50) NULL, [Code7] nvarchar (9) NULL, " _
                    & "[Name7] nvarchar (50) NULL, [Code8] nvarchar (9) NULL, [Name8] nvarchar (50) NULL, " _
                    & "[Code9] nvarchar (9) NULL, [Name9] nvarchar (50) NULL, [Code10] nvarchar (9) NULL, " _
                    & "[Name10] nvarchar (50) NULL, [Code11] nvarchar (9) NULL, [Name11] nvarchar (50) NULL, " _
                    & "[Code12] nvarchar (9) NULL, [Name12] nvarchar (50) NULL, [Code13] nvarchar (9) NULL, " _
                    & "[Name13] nvarchar (50) NULL, [Code14] nvarchar (9) NULL, [Name14] nvarchar (50) NULL, " _
                    & "[NumCode1] bigint NULL, [NumCode2] bigint NULL, [NumCode3] bigint NULL, " _
                    & "[NumCode4] bigint NULL, [NumCode5] bigint NULL, [NumCode6] bigint NULL, " _
                    & "[NumCode7] bigint NULL, [NumCode8] bigint NULL, [NumCode9] bigint NULL, " _
                    & "[NumCode10] bigint NULL, [NumCode11] bigint NULL, [NumCode12] bigint NULL, " _
                    & "[NumCode13] bigint NULL, [NumCode14] bigint NULL, [UserName] nvarchar (50) NULL, " _
                    & "[Title1] nvarchar (255) NULL, [Title2] nvarchar (255) NULL, [Title3] nvarchar (255) NULL, " _
                    & "[Digits] tinyint NULL, " _
                    & "[SDataBase] nvarchar (255) NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Number]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Hour1 and Hour2 are five-character text, not time values.
        If DatabaseType = DatabaseTypes.SqlServer Then
            ' Times, Times1 and Times2 are bigint, while Hours, Hours1 and Hours2 are
            ' ten-character text. Each count therefore has a text partner, and the database does
            ' nothing to keep the two in step. Audit is the only flag.
            gStr = "CREATE TABLE [Emp_A] " _
                 & "([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [Emp_A]; CREATE TABLE [Emp_A] " _
                 & "([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If
        gStr = gStr & "[Date] date NULL, " _
                    & "[Hour1] nvarchar (5) NULL, [Hour2] nvarchar (5) NULL, " _
                    & "[Times] bigint NULL, [Hours] nvarchar (10) NULL, " _
                    & "[Times1] bigint NULL, [Hours1] nvarchar (10) NULL, " _
                    & "[Times2] bigint NULL, [Hours2] nvarchar (10) NULL, " _
                    & "[Shift] nvarchar (20) NULL, " _
                    & "[NCustomer] bigint NULL, [CCode] nvarchar (20) NULL, [Customer] nvarchar (255) NULL, " _
                    & "[Note] nvarchar (255) NULL, [Audit] bit NOT NULL, " _
                    & "[UserName] nvarchar (50) NULL, [LastDate] date NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Number]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DatabaseTypes.SqlServer Then
            ' Emp_B has no flag columns. SQty, SMonth, SWeek and SYear are bigint, while SSum and
            ' SPaid are float. Its Code1 to Code3 are 20 wide and Name1 to Name3 are 255, wider
            ' than the 9 and 50 used for codes and names in the ACC tables.
            gStr = "CREATE TABLE [Emp_B] " _
                 & "([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [Emp_B]; CREATE TABLE [Emp_B] " _
                 & "([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If
        gStr = gStr & "[Date] date NULL, [NumRec1] bigint NULL, [NumRec2] bigint NULL, " _
                    & "[NoInv] nvarchar (20) NULL, " _
                    & "[SQty] bigint NULL, [SMonth] bigint NULL, [SWeek] bigint NULL, [SYear] bigint NULL, " _
                    & "[SSum] float NULL, [SPaid] float NULL, " _
                    & "[NumCode1] bigint NULL, [Code1] nvarchar (20) NULL, [Name1] nvarchar (255) NULL, " _
                    & "[NumCode2] bigint NULL, [Code2] nvarchar (20) NULL, [Name2] nvarchar (255) NULL, " _
                    & "[NumCode3] bigint NULL, [Code3] nvarchar (20) NULL, [Name3] nvarchar (255) NULL, " _
                    & "[Note] nvarchar (255) NULL, " _
                    & "[UserName] nvarchar (50) NULL, [LastDate] date NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Number]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Keyed on Id. Number repeats, one row per line.
        If DatabaseType = DatabaseTypes.SqlServer Then
            ' All the amounts here (SRate, SHour, SPaid, Wages, Extra, Rased1 and Rased2) are
            ' float and nullable, and there is no flag. An insert can therefore name only Number
            ' and leave every other column NULL.
            gStr = "CREATE TABLE [Emp_C] " _
                 & "([Id] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [Emp_C]; CREATE TABLE [Emp_C] " _
                 & "([Id] bigint NOT NULL AUTO_INCREMENT, "
        End If
        gStr = gStr & "[Number] bigint NULL, [NumP] int NULL, [Money] nvarchar (25) NULL, " _
                    & "[RMoney] nvarchar (10) NULL, [SolM] float NULL, [NCustomer] int NULL, " _
                    & "[CCode] nvarchar (20) NULL, [Customer] nvarchar (255) NULL, " _
                    & "[SRate] float NULL, [SHour] float NULL, [SPaid] float NULL, " _
                    & "[Wages] float NULL, [Extra] float NULL, [Rased1] float NULL, " _
                    & "[Rased2] float NULL, [Note] nvarchar (255) NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Id]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DatabaseTypes.SqlServer Then
            ' Shift, Hour1, Hour2, Times and Hours have the same types and widths here as in
            ' Emp_A, so values move between the two tables without truncation. Rate1 and Rate2 are
            ' float.
            gStr = "CREATE TABLE [Emp_S] " _
                 & "([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [Emp_S]; CREATE TABLE [Emp_S] " _
                 & "([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If
        gStr = gStr & "[Shift] nvarchar (20) NULL, [Hour1] nvarchar (5) NULL, [Hour2] nvarchar (5) NULL, " _
                    & "[Times] bigint NULL, [Hours] nvarchar (10) NULL, [Rate1] float NULL, [Rate2] float NULL, " _
                    & "[Note] nvarchar (255) NULL, " _
                    & "[UserName] nvarchar (50) NULL, [LastDate] date NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Number]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Holds only the Number key and the flag columns built by the loop below.
        If DatabaseType = DatabaseTypes.SqlServer Then
            ' On SQL Server all 100 U columns are bit NOT NULL with no default, so an insert into
            ' Emp_Users has to list every one of them.
            gStr = "CREATE TABLE [Emp_Users] " _
                 & "([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [Emp_Users]; CREATE TABLE [Emp_Users] " _
                 & "([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If
        ' Adds U1 through U99, each followed by ", ". U100 is added after the loop without a
        ' trailing comma, so the closing step can follow it directly. Str turns 7 into " 7", with
        ' a leading space held for the sign, and Trim removes that space to give "[U7]". The table
        ' ends up with 100 flag columns plus Number.
        For g = 1 To 99
            gStr = gStr & "[U" & Trim(Str(g)) & "] bit NOT NULL, "
        Next g
        gStr = gStr & "[U100] bit NOT NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Number]));"
            gStr = Replace_MySql(gStr)
            ' Replace rewrites every occurrence in a single call, not just the first, so all 100
            ' generated flag columns in this statement become TINYINT(1).
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DatabaseTypes.SqlServer Then
            ' Employee has no flag column. Its date columns use the date type, so they sort by
            ' calendar order, unlike the text dates in Phones and ACC_K. Code is 20 wide and NameA
            ' and NameE are 200, wider than the Code and Name columns of ACC_A.
            gStr = "CREATE TABLE [Employee] " _
                 & "([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [Employee]; CREATE TABLE [Employee] " _
                 & "([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If
        gStr = gStr & "[Mos] tinyint NULL, [Code] nvarchar (20) NULL, [NameA] nvarchar (200) NULL, [NameE] nvarchar (200) NULL, [Salary] float NULL, " _
                    & "[JobType] nvarchar (50) NULL, [Nationality] nvarchar (50) NULL, " _
                    & "[PassportNo] nvarchar (25) NULL, [IDNumber] nvarchar (25) NULL, " _
                    & "[ResidentFileNo] nvarchar (20) NULL, [JoiningDate] date NULL, [LeavingDate] date NULL, " _
                    & "[PassportIssueDate] date NULL, [PassportExpiryDate] date NULL, " _
                    & "[ResidentIssueDate] date NULL, [ResidentExpiryDate] date NULL, " _
                    & "[IDIssueDate] date NULL, [IDExpiryDate] date NULL, [Notes] nvarchar (255) NULL, " _
                    & "[Text01] nvarchar (50) NULL, [Text02] nvarchar (50) NULL, [Text03] nvarchar (50) NULL, " _
                    & "[Text04] nvarchar (50) NULL, [Text05] nvarchar (50) NULL, [Text06] nvarchar (50) NULL, " _
                    & "[Text07] nvarchar (50) NULL, [Text08] nvarchar (50) NULL, [Text09] nvarchar (50) NULL, " _
                    & "[Text10] nvarchar (50) NULL, [UserName] nvarchar (50) NULL, [LastDate] date NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Number]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DatabaseTypes.SqlServer Then
            ' List is keyed on Id. Nothing makes the pair Table_Number and Serial_Number unique,
            ' so two rows can carry the same pair, and a reader that expects one row per pair has
            ' to choose between them.
            gStr = "CREATE TABLE [List] " _
                 & "([Id] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [List]; CREATE TABLE [List] " _
                 & "([Id] bigint NOT NULL AUTO_INCREMENT, "
        End If
        ' Field_Type holds a single character. Field_Caption2 and Field_Width each have a Def_
        ' counterpart, while Field_Caption1 has none.
        gStr = gStr & "[Table_Number] int NULL, [Serial_Number] int NULL, [Field_Name] nvarchar (255) NULL, " _
                    & "[Field_Caption1] nvarchar (255) NULL, [Field_Caption2] nvarchar (255) NULL, " _
                    & "[Field_Width] int NULL, [Def_Field_Caption2] nvarchar (255) NULL, " _
                    & "[Def_Field_Width] int NULL, [Field_Type] nvarchar (1) NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Id]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DatabaseTypes.SqlServer Then
            ' Others is twenty 255-character text columns plus the key. No column is numeric or
            ' dated, so any value stored here is text and compares as text.
            gStr = "CREATE TABLE [Others] " _
                 & "([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [Others]; CREATE TABLE [Others] " _
                 & "([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If
        gStr = gStr & "[Text01] nvarchar (255) NULL, [Text02] nvarchar (255) NULL, " _
                    & "[Text03] nvarchar (255) NULL, [Text04] nvarchar (255) NULL, " _
                    & "[Text05] nvarchar (255) NULL, [Text06] nvarchar (255) NULL, " _
                    & "[Text07] nvarchar (255) NULL, [Text08] nvarchar (255) NULL, " _
                    & "[Text09] nvarchar (255) NULL, [Text10] nvarchar (255) NULL, " _
                    & "[Text11] nvarchar (255) NULL, [Text12] nvarchar (255) NULL, " _
                    & "[Text13] nvarchar (255) NULL, [Text14] nvarchar (255) NULL, " _
                    & "[Text15] nvarchar (255) NULL, [Text16] nvarchar (255) NULL, " _
                    & "[Text17] nvarchar (255) NULL, [Text18] nvarchar (255) NULL, " _
                    & "[Text19] nvarchar (255) NULL, [Text20] nvarchar (255) NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Number]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DatabaseTypes.SqlServer Then
            ' Alert is int and has a ten-character SAlert beside it. Date uses the date type.
            ' Unlike most tables here, Panel has no UserName or LastDate.
            gStr = "CREATE TABLE [Panel] " _
                 & "([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [Panel]; CREATE TABLE [Panel] " _
                 & "([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If
        gStr = gStr & "[SDesc] nvarchar (100) NULL, [Type] nvarchar (50) NULL, " _
                    & "[Alert] int NULL, [SAlert] nvarchar (10) NULL, [Date] date NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Number]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DatabaseTypes.SqlServer Then
            ' Code is 50 wide here, wider than in any ACC or Stock table. The place column is
            ' named Palce in this schema, and queries have to use that exact spelling. None of the
            ' columns is NOT NULL apart from the key.
            gStr = "CREATE TABLE [Phones] " _
                 & "([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [Phones]; CREATE TABLE [Phones] " _
                 & "([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If
        ' Birthday, DateBegin and DateEnd are nvarchar (10), so they compare as text.
        gStr = gStr & "[Code] nvarchar (50) NULL, [FirstName] nvarchar (100) NULL, [LastName] nvarchar (100) NULL, " _
                    & "[Father] nvarchar (100) NULL, [Mother] nvarchar (100) NULL, [Palce] nvarchar (100) NULL, " _
                    & "[Birthday] nvarchar (10) NULL, " _
                    & "[DateBegin] nvarchar (10) NULL, [DateEnd] nvarchar (10) NULL, " _
                    & "[Nationality] nvarchar (25) NULL, [Phone1] nvarchar (15) NULL, " _
                    & "[Phone2] nvarchar (15) NULL, [Phone3] nvarchar (15) NULL, " _
                    & "[Fax] nvarchar (15) NULL, [EMail] nvarchar (80) NULL, [Web] nvarchar (80) NULL, " _
                    & "[Addr1] nvarchar (50) NULL, [Addr2] nvarchar (50) NULL, " _
                    & "[Addr3] nvarchar (50) NULL, [Addr4] nvarchar (80) NULL, [Addr5] nvarchar (30) NULL, " _
                    & "[Addr6] nvarchar (120) NULL, [Job] nvarchar (120) NULL, [Mark] nvarchar (120) NULL, " _
                    & "[ByName] nvarchar (120) NULL, [Note] nvarchar (120) NULL, " _
                    & "[UserName] nvarchar (50) NULL, [LastDate] date NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Number]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Keyed on Id.
        If DatabaseType = DatabaseTypes.SqlServer Then
            ' Stock and SGroup are 70 characters here, against 50 in Stock_B, Stock_G and Stock_A.
            ' A value longer than 50 that is kept here does not fit back into those columns. FDate
            ' and TDate are real dates, while the Text columns are 255-character text.
            gStr = "CREATE TABLE [Save] " _
                 & "([Id] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [Save]; CREATE TABLE [Save] " _
                 & "([Id] bigint NOT NULL AUTO_INCREMENT, "
        End If
        gStr = gStr & "[CodeA] nvarchar (50) NULL, [FDate] date NULL, [TDate] date NULL, " _
                    & "[SMoney] nvarchar (50) NULL, [AMoney] nvarchar (50) NULL, [SName] nvarchar (255) NULL, " _
                    & "[Stock] nvarchar (70) NULL, [SGroup] nvarchar (70) NULL, " _
                    & "[Text01] nvarchar (255) NULL, [Text02] nvarchar (255) NULL, " _
                    & "[Text03] nvarchar (255) NULL, [Text04] nvarchar (255) NULL, " _
                    & "[Text05] nvarchar (255) NULL, [Text06] nvarchar (255) NULL, " _
                    & "[Text07] nvarchar (255) NULL, [Text08] nvarchar (255) NULL, " _
                    & "[Text09] nvarchar (255) NULL, [Text10] nvarchar (255) NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Id]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Item master keyed on Number. Per-store quantities live in Stock_B rows that point back
        ' through Stock_B.Number. An item whose Money has no row in ACC_Y is missing from the
        ' three stock views.
        If DatabaseType = DatabaseTypes.SqlServer Then
            ' Stock_A holds its own per-item quantity and balance columns (FNum, NumIn, NumOut,
            ' NumNow, their U forms, Rased and SolRet). The three views ignore those and sum the
            ' Stock_B columns of the same names instead, so the Stock_A copies can drift from the
            ' Stock_B totals without any view showing it.
            gStr = "CREATE TABLE [Stock_A] " _
                 & "([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [Stock_A]; CREATE TABLE [Stock_A] " _
                 & "([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If
        ' Gather, DefType and SP are the three flags a SQL Server insert must fill. Gift is float
        ' here, while ACC_A.Gift is bit. FileName appears in Stock_0 under the column name Stock.
        gStr = gStr & "[Code] nvarchar (20) NULL, [NameA] nvarchar (50) NULL, [NameE] nvarchar (50) NULL, " _
                    & "[NoPec] nvarchar (9) NULL, [NoPecE] nvarchar (9) NULL, [Gather] bit NOT NULL, " _
                    & "[FileName] nvarchar (255) NULL, " _
                    & "[GNum] bigint NULL, [GCode] nvarchar (10) NULL, [SGroup] nvarchar (50) NULL, " _
                    & "[Quality] nvarchar (80) NULL, [Mensure] nvarchar (50) NULL, " _
                    & "[Source] nvarchar (50) NULL, [Place] nvarchar (50) NULL, [Maker] nvarchar (50) NULL, " _
                    & "[Color] nvarchar (50) NULL, [Origin] nvarchar (50) NULL, " _
                    & "[Style] nvarchar (50) NULL, [Type1] nvarchar (10) NULL, [Type2] nvarchar (10) NULL, " _
                    & "[Serial1] nvarchar (30) NULL, [Serial2] nvarchar (30) NULL, " _
                    & "[NumType] float NULL, [DefType] bit NOT NULL, " _
                    & "[NumLow] float NULL, [NumHigh] float NULL, " _
                    & "[FNum1] float NULL, [FNum2] float NULL, [NumIn1] float NULL, [NumIn2] float NULL, " _
                    & "[NumOut1] float NULL, [NumOut2] float NULL, [NumNow1] float NULL, [NumNow2] float NULL, " _
                    & "[UFNum1] float NULL, [UFNum2] float NULL, [UNumIn1] float NULL, [UNumIn2] float NULL, " _
                    & "[UNumOut1] float NULL, [UNumOut2] float NULL, [UNumNow1] float NULL, [UNumNow2] float NULL, " _
                    & "[NH] float NULL, [VAT] float NULL, " _
                    & "[Gift] float NULL, [NumG] bigint NULL, [CodeG] nvarchar (20) NULL, " _
                    & "[TypeG1] nvarchar (10) NULL, " _
                    & "[NumT] float NULL, [TypeG2] nvarchar (10) NULL, " _
                    & "[Money] nvarchar (25) NULL, [RMoney] nvarchar (10) NULL, " _
                    & "[NoTK] nvarchar (25) NULL, [NoTKE] nvarchar (25) NULL, " _
                    & "[Pur01] float NULL, [Pur02] float NULL, [Pur03] float NULL, " _
                    & "[Pur04] float NULL, [Pur05] float NULL, [Pur06] float NULL, " _
                    & "[Pur11] float NULL, [Pur12] float NULL, [Pur13] float NULL, " _
                    & "[Pur14] float NULL, [Pur15] float NULL, [Pur16] float NULL, " _
                    & "[PurF11] float NULL, [PurF12] float NULL, [PurF21] float NULL, [PurF22] float NULL, " _
                    & "[Sale01] float NULL, [Sale02] float NULL, [Sale03] float NULL, " _
                    & "[Sale04] float NULL, [Sale05] float NULL, [Sale06] float NULL, " _
                    & "[Sale11] float NULL, [Sale12] float NULL, [Sale13] float NULL, " _
                    & "[Sale14] float NULL, [Sale15] float NULL, [Sale16] float NULL, " _
                    & "[LSale1] float NULL, [OSale1] float NULL, [WSale1] float NULL, [ASale1] float NULL, " _
                    & "[LSale2] float NULL, [OSale2] float NULL, [WSale2] float NULL, [ASale2] float NULL, " _
                    & "[Rased1] float NULL, [Rased2] float NULL, [SolRet] float NULL, " _
                    & "[Note] nvarchar (120) NULL, " _
                    & "[SP] bit NOT NULL, [SSelect] nvarchar (1) NULL, [UserName] nvarchar (50) NULL, " _
                    & "[LastDate] date NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Number]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Keyed on Id. Number links to Stock_A and repeats once per store, unit and colour row. No
        ' FOREIGN KEY is declared, so Stock_B rows can outlive their item, and those rows then
        ' drop out of the views.
        If DatabaseType = DatabaseTypes.SqlServer Then
            ' Stock_B has no bit columns, so an insert succeeds with nothing but Number set. Code
            ' is 20 wide like Stock_A.Code. Stock, Mensure and Color are 50, matching the Stock_G
            ' columns of the same names.
            gStr = "CREATE TABLE [Stock_B] " _
                 & "([Id] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [Stock_B]; CREATE TABLE [Stock_B] " _
                 & "([Id] bigint NOT NULL AUTO_INCREMENT, "
        End If
        ' The Pur, PurF, Sale, LSale, OSale, WSale and ASale columns repeat Stock_A's names. All
        ' three stock views read these from Stock_A, however, so values stored in the Stock_B
        ' copies never appear through the views.
        gStr = gStr & "[Number] bigint NULL, [Code] nvarchar (20) NULL, [Stock] nvarchar (50) NULL, " _
                    & "[Mensure] nvarchar (50) NULL, [Color] nvarchar (50) NULL, " _
                    & "[FNum1] float NULL, [FNum2] float NULL, [NumIn1] float NULL, [NumIn2] float NULL, " _
                    & "[NumOut1] float NULL, [NumOut2] float NULL, [NumNow1] float NULL, [NumNow2] float NULL, " _
                    & "[UFNum1] float NULL, [UFNum2] float NULL, [UNumIn1] float NULL, [UNumIn2] float NULL, " _
                    & "[UNumOut1] float NULL, [UNumOut2] float NULL, [UNumNow1] float NULL, [UNumNow2] float NULL, " _
                    & "[Pur01] float NULL, [Pur02] float NULL, [Pur03] float NULL, [Pur04] float NULL, " _
                    & "[Pur05] float NULL, [Pur06] float NULL, " _
                    & "[Pur11] float NULL, [Pur12] float NULL, [Pur13] float NULL, " _
                    & "[Pur14] float NULL, [Pur15] float NULL, [Pur16] float NULL, " _
                    & "[PurF11] float NULL, [PurF12] float NULL, [PurF21] float NULL, [PurF22] float NULL, " _
                    & "[Sale01] float NULL, [Sale02] float NULL, [Sale03] float NULL, " _
                    & "[Sale04] float NULL, [Sale05] float NULL, [Sale06] float NULL, " _
                    & "[Sale11] float NULL, [Sale12] float NULL, [Sale13] float NULL, " _
                    & "[Sale14] float NULL, [Sale15] float NULL, [Sale16] float NULL, " _
                    & "[LSale1] float NULL, [OSale1] float NULL, [WSale1] float NULL, [ASale1] float NULL, " _
                    & "[LSale2] float NULL, [OSale2] float NULL, [WSale2] float NULL, [ASale2] float NULL, " _
                    & "[Rased1] float NULL, [Rased2] float NULL, [SolRet] float NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Id]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DatabaseTypes.SqlServer Then
            ' Stock_C is keyed on Id. Qty, UPrice and Total are float, while TPrice is
            ' 25-character text. It has no flag, and no view reads it.
            gStr = "CREATE TABLE [Stock_C] " _
                 & "([Id] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [Stock_C]; CREATE TABLE [Stock_C] " _
                 & "([Id] bigint NOT NULL AUTO_INCREMENT, "
        End If
        gStr = gStr & "[Number] bigint NULL, [NumCode] bigint NULL, [Code] nvarchar (20) NULL, " _
                    & "[Name] nvarchar (50) NULL, " _
                    & "[Mensure] nvarchar (50) NULL, [Color] nvarchar (50) NULL, " _
                    & "[Type] nvarchar (10) NULL, [Qty] float NULL, " _
                    & "[TPrice] nvarchar (25) NULL, [UPrice] float NULL, [Total] float NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Id]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DatabaseTypes.SqlServer Then
            ' NumInv is bigint here, while Stock_F.NumInv is 15-character text, so matching
            ' Stock_D rows to Stock_F by NumInv compares a number with text. CodeA and CodeB are
            ' 20 wide, the width of Stock_A.Code.
            gStr = "CREATE TABLE [Stock_D] " _
                 & "([Id] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [Stock_D]; CREATE TABLE [Stock_D] " _
                 & "([Id] bigint NOT NULL AUTO_INCREMENT, "
        End If
        gStr = gStr & "[NumInv] bigint NULL, [CodeA] nvarchar (20) NULL, [CodeB] nvarchar (20) NULL, " _
                    & "[Date] date NULL, [UPrice] float NULL, [Money] nvarchar (25) NULL, " _
                    & "[SolM] float NULL, [Type] nvarchar (10) NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Id]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Invoice header keyed on Number, with its lines in Stock_G. The NoInv text and CodeInv
        ' decide the signs and quantities in Stock_F_G, so the stored text must match the literals
        ' in that view character for character.
        If DatabaseType = DatabaseTypes.SqlServer Then
            ' Every Stock_F column appears in Stock_F_G, mostly in the order declared here. In the
            ' view, SP comes before Audit, while in this table Audit comes first. A column added
            ' here has to be added to both the view's column list and its SELECT list.
            gStr = "CREATE TABLE [Stock_F] " _
                 & "([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [Stock_F]; CREATE TABLE [Stock_F] " _
                 & "([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If
        ' Audit, SP and Send are the flags a SQL Server insert must fill. PayTime and CPay are int
        ' and FPay is a date. NumInv and NumOrder are 15-character text, while NumRec is bigint.
        gStr = gStr & "[Date] date NULL, [NumB] bigint NULL, " _
                    & "[NumInv] nvarchar (15) NULL, [NumOrder] nvarchar (15) NULL, [NumRec] bigint NULL, " _
                    & "[CodeInv] tinyint NULL, [NoInv] nvarchar (20) NULL, " _
                    & "[NoInvE] nvarchar (30) NULL, [Total] float NULL, [SolNet] float NULL, " _
                    & "[SolH] float NULL, [SolOther] float NULL, " _
                    & "[SolD] float NULL, [SolPay] float NULL, [SolRet] float NULL, " _
                    & "[MVAT] float NULL, [Discount] float NULL, " _
                    & "[Money] nvarchar (25) NULL, [RMoney] nvarchar (10) NULL, [SolM] float NULL, " _
                    & "[NumCode] bigint NULL, [Code] nvarchar (9) NULL, [Name] nvarchar (50) NULL, " _
                    & "[NCustomer] bigint NULL, [CCode] nvarchar (20) NULL, " _
                    & "[Customer] nvarchar (255) NULL, [TSale] nvarchar (25) NULL, [TSaleE] nvarchar (25) NULL, " _
                    & "[TPay] nvarchar (20) NULL, [TPayE] nvarchar (20) NULL, [PayTime] int NULL, " _
                    & "[Note] nvarchar (255) NULL, " _
                    & "[SalesMan] nvarchar (50) NULL, " _
                    & "[Audit] bit NOT NULL, [SP] bit NOT NULL, [Send] bit NOT NULL, " _
                    & "[SSend] nvarchar (8) NULL, [SSendE] nvarchar (8) NULL, " _
                    & "[Pay] nvarchar (7) NULL, [PayE] nvarchar (7) NULL, " _
                    & "[Payment] float NULL, [CPay] int NULL, " _
                    & "[FPay] date NULL, [UserName] nvarchar (50) NULL, [LastDate] date NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Number]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Keyed on Id; Number links to Stock_F. TypeE, Gather and VAT together pick whether a line
        ' counts in QtyIn or QtyOut in Stock_F_G. A TypeE stored as NULL counts in neither.
        If DatabaseType = DatabaseTypes.SqlServer Then
            ' Qty, TVAT, VAT and Total are float. Stock_F_G tests VAT against exactly 0 and 1, so
            ' only those two values steer the assembly branches there.
            gStr = "CREATE TABLE [Stock_G] " _
                 & "([Id] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [Stock_G]; CREATE TABLE [Stock_G] " _
                 & "([Id] bigint NOT NULL AUTO_INCREMENT, "
        End If
        ' Gather is the only flag. Note is 50 wide here, against 255 in Stock_F, and Stock_F_G
        ' shows it as G_Note. NumCode is int, while NumCode in Stock_F is bigint.
        gStr = gStr & "[Number] bigint NULL, [Num] int NULL, [Stock] nvarchar (50) NULL, " _
                    & "[SGroup] nvarchar (50) NULL, [NumCode] int NULL, [Code] nvarchar (20) NULL, " _
                    & "[Name] nvarchar (50) NULL, [Serial] nvarchar (30) NULL, [BarCode] nvarchar (30) NULL, " _
                    & "[Note] nvarchar (50) NULL, " _
                    & "[Mensure] nvarchar (50) NULL, [Color] nvarchar (50) NULL, " _
                    & "[Date1] date NULL, [Date2] date NULL, " _
                    & "[Type] nvarchar (10) NULL, [TypeE] nvarchar (10) NULL, " _
                    & "[Discount] float NULL, [VAT] float NULL, [Qty] float NULL, [UPrice] float NULL, " _
                    & "[Total] float NULL, [TVAT] float NULL, [SolRet] float NULL, " _
                    & "[Gather] bit NOT NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Id]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DatabaseTypes.SqlServer Then
            ' Stock_I rows carry only Num, SDesc, Amount and an 80-character Note against a
            ' Number. No view joins them to a header.
            gStr = "CREATE TABLE [Stock_I] " _
                 & "([Id] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [Stock_I]; CREATE TABLE [Stock_I] " _
                 & "([Id] bigint NOT NULL AUTO_INCREMENT, "
        End If
        gStr = gStr & "[Number] bigint NULL, [Num] int NULL, [SDesc] nvarchar (50) NULL, " _
                    & "[Amount] float NULL, [Note] nvarchar (80) NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Id]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DatabaseTypes.SqlServer Then
            ' Code is 9 wide as in Stock_F.Code, and CCode is 20 as in Stock_F.CCode. NumInv and
            ' NumDoc are bigint. There is no flag column, so an insert needs nothing beyond what
            ' the database generates for Id.
            gStr = "CREATE TABLE [Stock_J] " _
                 & "([Id] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [Stock_J]; CREATE TABLE [Stock_J] " _
                 & "([Id] bigint NOT NULL AUTO_INCREMENT, "
        End If
        gStr = gStr & "[NumInv] bigint NULL, " _
                    & "[NumDoc] bigint NULL, " _
                    & "[NumCode] bigint NULL, " _
                    & "[Code] nvarchar (9) NULL, " _
                    & "[CCode] nvarchar (20) NULL, " _
                    & "[Date] date NULL, " _
                    & "[Payment] float NULL, " _
                    & "[Note] nvarchar (255) NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Id]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DatabaseTypes.SqlServer Then
            ' Stock_L repeats most of Stock_F's header columns but has no CodeInv, NumOrder,
            ' SolOther, SolPay, SolRet, MVAT, TSale, TPay, PayTime, Pay, Payment, CPay or FPay.
            ' The CodeInv tests in Stock_F_G therefore have no counterpart in Stock_L_M.
            gStr = "CREATE TABLE [Stock_L] " _
                 & "([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [Stock_L]; CREATE TABLE [Stock_L] " _
                 & "([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If
        ' Audit, SP and Send are the flags a SQL Server insert must fill. NoInv and NoInvE keep
        ' Stock_F's widths of 20 and 30.
        gStr = gStr & "[Date] date NULL, [NumB] bigint NULL, " _
                    & "[NumInv] nvarchar (15) NULL, [NumRec] bigint NULL, " _
                    & "[NoInv] nvarchar (20) NULL, [NoInvE] nvarchar (30) NULL, " _
                    & "[Total] float NULL, [SolNet] float NULL, [SolH] float NULL, " _
                    & "[SolD] float NULL, [Discount] float NULL, " _
                    & "[Money] nvarchar (25) NULL, [RMoney] nvarchar (10) NULL, [SolM] float NULL, " _
                    & "[NumCode] bigint NULL, [Code] nvarchar (9) NULL, [Name] nvarchar (50) NULL, " _
                    & "[NCustomer] bigint NULL, [CCode] nvarchar (20) NULL, " _
                    & "[Customer] nvarchar (255) NULL, [Note] nvarchar (255) NULL, " _
                    & "[SalesMan] nvarchar (50) NULL, " _
                    & "[Audit] bit NOT NULL, [SP] bit NOT NULL, [Send] bit NOT NULL, " _
                    & "[SSend] nvarchar (8) NULL, [SSendE] nvarchar (8) NULL, " _
                    & "[UserName] nvarchar (50) NULL, [LastDate] date NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Number]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Keyed on Id. Number links to Stock_L.
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = "CREATE TABLE [Stock_M] " _
                 & "([Id] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [Stock_M]; CREATE TABLE [Stock_M] " _
                 & "([Id] bigint NOT NULL AUTO_INCREMENT, "
        End If
        ' Name is 75 wide here, the same as NameI in layout 2 of Create_Tables. Stock_L_M shows it
        ' as M_Name.
        gStr = gStr & "[Number] bigint NULL, [Num] int NULL, " _
                    & "[Name] nvarchar (75) NULL, [Qty] float NULL, " _
                    & "[UPrice] float NULL, [Total] float NULL, [Note] nvarchar (80) NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Id]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DatabaseTypes.SqlServer Then
            ' Stock_V and Stock_W are built with identical columns. Code is 10 wide, narrower than
            ' the 20 used for item codes in Stock_A.
            gStr = "CREATE TABLE [Stock_V] " _
                 & "([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [Stock_V]; CREATE TABLE [Stock_V] " _
                 & "([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If
        gStr = gStr & "[Code] nvarchar (10) NULL, [Name] nvarchar (50) NULL, [Note] nvarchar (80) NULL, " _
                    & "[UserName] nvarchar (50) NULL, [LastDate] date NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Number]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DatabaseTypes.SqlServer Then
            ' Same layout as Stock_V, so any change to one table's columns has to be repeated in
            ' the other if the two are to stay interchangeable.
            gStr = "CREATE TABLE [Stock_W] " _
                 & "([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [Stock_W]; CREATE TABLE [Stock_W] " _
                 & "([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If
        gStr = gStr & "[Code] nvarchar (10) NULL, [Name] nvarchar (50) NULL, [Note] nvarchar (80) NULL, " _
                    & "[UserName] nvarchar (50) NULL, [LastDate] date NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Number]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Number is a plain nullable bigint here, with no generated value. Get_TableName reads a
        ' [Temp] table through dbTemp, not through this connection.
        If DatabaseType = DatabaseTypes.SqlServer Then
            ' Total1, Total2, Money1 and Money2 are text. Numbers stored in them compare and sort
            ' as strings, so "100" comes before "20".
            gStr = "CREATE TABLE [Temp] " _
                 & "([Id] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [Temp]; CREATE TABLE [Temp] " _
                 & "([Id] bigint NOT NULL AUTO_INCREMENT, "
        End If
        gStr = gStr & "[Number] bigint NULL, [Total1] nvarchar (255) NULL, [Total2] nvarchar (255) NULL, " _
                    & "[Money1] nvarchar (50) NULL, [Money2] nvarchar (50) NULL, " _
                    & "[Text01] nvarchar (255) NULL, [Text02] nvarchar (255) NULL, " _
                    & "[Text03] nvarchar (255) NULL, [Text04] nvarchar (255) NULL, " _
                    & "[Text05] nvarchar (255) NULL, [Text06] nvarchar (255) NULL, " _
                    & "[Text07] nvarchar (255) NULL, [Text08] nvarchar (255) NULL, " _
                    & "[Text09] nvarchar (255) NULL, [Text10] nvarchar (255) NULL"
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Id]));"
            gStr = Replace_MySql(gStr)
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' The user table. Its flag columns are added by the loop below.
        If DatabaseType = DatabaseTypes.SqlServer Then
            ' UserName and PassWord are 50-character text with no unique constraint, so two rows
            ' can share a UserName. A lookup by name can return more than one row.
            gStr = "CREATE TABLE [Users] " _
                 & "([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            gStr = "USE " & DataName & "; DROP TABLE IF EXISTS [Users]; CREATE TABLE [Users] " _
                 & "([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If
        ' Code is a bit column here, unlike the text Code columns in other tables, and Net is the
        ' other named flag.
        gStr = gStr & "[UserName] nvarchar (50) NULL, [PassWord] nvarchar (50) NULL, [Net] bit NOT NULL, [Code] bit NOT NULL"
        ' Here each of U1 to U169 carries a leading ", " instead of a trailing one, so the list
        ' after [Code] never ends in a comma. Together with UserName, PassWord, Net and Code that
        ' is 173 columns, plus Number for 174 in all. On SQL Server, 171 of them are bit NOT NULL
        ' with no default, so an INSERT has to supply every one of them.
        For g = 1 To 169
            gStr = gStr & ", [U" & Trim(Str(g)) & "] bit NOT NULL"
        Next g
        If DatabaseType = DatabaseTypes.SqlServer Then
            gStr = gStr & ")"
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = gStr & ", Primary Key ([Number]));"
            gStr = Replace_MySql(gStr)
            ' Replace changes every occurrence in one call, so all 171 "bit NOT" pieces in this
            ' statement (Net, Code and U1 to U169) are rewritten together.
            gStr = Replace(gStr, "bit NOT", "TINYINT(1)")
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' No DROP is issued for views on either server. If a view of this name already exists, the
        ' CREATE fails quietly and the earlier definition stays in use, so changing a view here
        ' also means dropping the old one first. The bracketed names pair with the SELECT list by
        ' position, and the two lists must stay the same length and order. ACC_E columns whose
        ' names clash with ACC_D's are given an E_ prefix to keep them distinct. Amount is Maden +
        ' Daen and becomes NULL if either side is NULL: 150 + 0 gives 150, but 150 + NULL gives
        ' NULL. Only vouchers with at least one ACC_E line appear.
        gStr = "CREATE VIEW ACC_D_E " _
                    & "([Number], [Date], [NumB], [NumRec], [NumInv], [Code], [NoInv], [NoInvE], " _
                    & "[Maden], [Daen], [Betwen], [Money], [RMoney], [SolM], [NumCodeD], [CodeD], " _
                    & "[NameD], [Note], [Abeer], [SP], [Audit], [Send], [SSend], [SSendE], " _
                    & "[UserName], [LastDate], [E_Number], [Num], [E_Money], [E_RMoney], [E_SolM], " _
                    & "[NumCode], [E_Code], [Name], [E_Maden], [E_Daen], [E_Note], [E_Abeer], " _
                    & "[SNumInv], [E_NumInv], [SNumDoc], [NumDoc], [Type], [NCustomer], [CCode], " _
                    & "[Customer], [E_Date], [Amount]) AS SELECT " _
                    & "ACC_D.Number, ACC_D.Date, ACC_D.NumB, ACC_D.NumRec, ACC_D.NumInv, ACC_D.Code, ACC_D.NoInv, " _
                    & "ACC_D.NoInvE, ACC_D.Maden, ACC_D.Daen, ACC_D.Betwen, ACC_D.Money, ACC_D.RMoney, " _
                    & "ACC_D.SolM, ACC_D.NumCodeD, ACC_D.CodeD, ACC_D.NameD, ACC_D.Note, ACC_D.Abeer, ACC_D.SP, " _
                    & "ACC_D.Audit, ACC_D.Send, ACC_D.SSend, ACC_D.SSendE, ACC_D.UserName, ACC_D.LastDate, " _
                    & "ACC_E.Number, ACC_E.Num, ACC_E.Money, ACC_E.RMoney, ACC_E.SolM, ACC_E.NumCode, " _
                    & "ACC_E.Code, ACC_E.Name, ACC_E.Maden, ACC_E.Daen, ACC_E.Note, ACC_E.Abeer, " _
                    & "ACC_E.SNumInv, ACC_E.NumInv, ACC_E.SNumDoc, ACC_E.NumDoc, ACC_E.Type, " _
                    & "ACC_E.NCustomer, ACC_E.CCode, ACC_E.Customer, ACC_E.Date, (ACC_D.Maden + ACC_D.Daen) " _
                    & "FROM ACC_D INNER JOIN ACC_E ON ACC_D.Number = ACC_E.Number"

        ' Each view is sent as its own command. SQL Server requires CREATE VIEW to be the only
        ' statement in its batch. Both servers check the referenced tables and columns when a view
        ' is created, so every view has to come after the tables it reads, and a table that failed
        ' to build above also keeps its views from being created.
        If DatabaseType = DatabaseTypes.SqlServer Then
            ' ACC_E.Id is not in the view, so code that must change one particular line cannot
            ' take its key from ACC_D_E. E_Number always equals Number here, because the join
            ' requires it.
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            ' The view statements carry no USE. On MySQL they depend on the session database left
            ' by the USE DataName sent earlier on this same connection, because USE stays in
            ' effect for the rest of the session. If the view block ever runs on its own, or on a
            ' fresh connection, the views are created in whatever database that connection has
            ' open. Views have no bit columns, so only Replace_MySql is applied here.
            gStr = Replace_MySql(gStr)
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' One row per item, summing the quantity and balance columns over all of that item's
        ' Stock_B rows. The inner joins drop any item with no Stock_B row, and any item whose
        ' Money has no matching row in ACC_Y. ACC_Y.Money has no unique constraint. Two ACC_Y rows
        ' with the same Money either split the item into one row per SolM or, when their SolM is
        ' equal, count every Stock_B row twice. For example, NumNow1 values of 5 and 3 then sum to
        ' 16 instead of 8. SUM skips NULL values, and an item whose values are all NULL shows
        ' NULL, not 0. Every column that is not inside Sum must also appear in the GROUP BY list,
        ' or SQL Server rejects the view.
        gStr = "CREATE VIEW Stock_0 " _
                    & "([Number], [Code], [NameA], [NameE], [NoPec], [NoPecE], [Gather], [Stock], [GNum], " _
                    & "[GCode], SGroup , [Quality], [Mensure], [Source], [Place], [Maker], [Color], " _
                    & "[Origin], [Style], [Type1], [Type2], [Serial1], [Serial2], [NumType], " _
                    & "[DefType], [NumLow], [NumHigh], [SFNum1], [SFNum2], [SNumIn1], [SNumIn2], " _
                    & "[SNumOut1], [SNumOut2], [SNumNow1], [SNumNow2], [SUFNum1], [SUFNum2], " _
                    & "[SUNumIn1], [SUNumIn2], [SUNumOut1], [SUNumOut2], [SUNumNow1], [SUNumNow2], " _
                    & "[NH], [VAT], [Gift], [NumG], [CodeG], [TypeG1], [NumT], [TypeG2], " _
                    & "[Money], [RMoney], [NoTK], [NoTKE], [Pur01], [Pur02], [Pur03], [Pur04], " _
                    & "[Pur05], [Pur06], [Pur11], [Pur12], [Pur13], [Pur14], [Pur15], [Pur16], " _
                    & "[PurF11], [PurF12], [PurF21], [PurF22], [Sale01], [Sale02], [Sale03], " _
                    & "[Sale04], [Sale05], [Sale06], [Sale11], [Sale12], [Sale13], [Sale14], " _
                    & "[Sale15], [Sale16], [LSale1], [OSale1], [WSale1], [ASale1], [LSale2], " _
                    & "[OSale2], [WSale2], [ASale2], [SRased1], [SRased2], [SSolRet], [Note], [SP], " _
                    & "SSelect , [UserName], [LastDate], [SolM]) AS " _
                    & "SELECT Stock_A.Number, Stock_A.Code, Stock_A.NameA, Stock_A.NameE, Stock_A.NoPec, " _
                    & "Stock_A.NoPecE, Stock_A.Gather, Stock_A.FileName, Stock_A.GNum, Stock_A.GCode, " _
                    & "Stock_A.SGroup , Stock_A.Quality, " _
                    & "Stock_A.Mensure, Stock_A.Source, Stock_A.Place, Stock_A.Maker, Stock_A.Color, " _
                    & "Stock_A.Origin, Stock_A.Style, Stock_A.Type1, Stock_A.Type2, Stock_A.Serial1, " _
                    & "Stock_A.Serial2, Stock_A.NumType, Stock_A.DefType, Stock_A.NumLow, " _
                    & "Stock_A.NumHigh, Sum(Stock_B.FNum1), Sum(Stock_B.FNum2), Sum(Stock_B.NumIn1), " _
                    & "Sum(Stock_B.NumIn2), Sum(Stock_B.NumOut1), Sum(Stock_B.NumOut2), " _
                    & "Sum(Stock_B.NumNow1), Sum(Stock_B.NumNow2), Sum(Stock_B.UFNum1), " _
                    & "Sum(Stock_B.UFNum2), Sum(Stock_B.UNumIn1), Sum(Stock_B.UNumIn2), " _
                    & "Sum(Stock_B.UNumOut1), Sum(Stock_B.UNumOut2), Sum(Stock_B.UNumNow1), " _
                    & "Sum(Stock_B.UNumNow2), Stock_A.NH, Stock_A.VAT, Stock_A.Gift, Stock_A.NumG, " _
                    & "Stock_A.CodeG, Stock_A.TypeG1, " _
                    & "Stock_A.NumT, Stock_A.TypeG2, Stock_A.Money, Stock_A.RMoney, Stock_A.NoTK, " _
                    & "Stock_A.NoTKE, Stock_A.Pur01, " _
                    & "Stock_A.Pur02, Stock_A.Pur03, Stock_A.Pur04, Stock_A.Pur05, Stock_A.Pur06, " _
                    & "Stock_A.Pur11, Stock_A.Pur12, Stock_A.Pur13, Stock_A.Pur14, Stock_A.Pur15, " _
                    & "Stock_A.Pur16, Stock_A.PurF11, Stock_A.PurF12, Stock_A.PurF21, Stock_A.PurF22, " _
                    & "Stock_A.Sale01, Stock_A.Sale02, Stock_A.Sale03, Stock_A.Sale04, Stock_A.Sale05, " _
                    & "Stock_A.Sale06, Stock_A.Sale11, Stock_A.Sale12, Stock_A.Sale13, Stock_A.Sale14, " _
                    & "Stock_A.Sale15, Stock_A.Sale16, Stock_A.LSale1, Stock_A.OSale1, Stock_A.WSale1, " _
                    & "Stock_A.ASale1, Stock_A.LSale2, Stock_A.OSale2, Stock_A.WSale2, Stock_A.ASale2, " _
                    & "Sum(Stock_B.Rased1), Sum(Stock_B.Rased2), Sum(Stock_B.SolRet), Stock_A.Note, " _
                    & "Stock_A.SP, Stock_A.SSelect , Stock_A.UserName, Stock_A.LastDate, ACC_Y.SolM " _
                    & "FROM (Stock_A INNER JOIN Stock_B ON Stock_A.Number = Stock_B.Number) " _
                    & "INNER JOIN ACC_Y ON ACC_Y.Money = Stock_A.Money GROUP BY Stock_A.Number, " _
                    & "Stock_A.Code, Stock_A.NameA, Stock_A.NameE, Stock_A.NoPec, Stock_A.NoPecE, " _
                    & "Stock_A.Gather, Stock_A.FileName, Stock_A.GNum, Stock_A.GCode, Stock_A.SGroup , " _
                    & "Stock_A.Quality, Stock_A.Mensure, " _
                    & "Stock_A.Source, Stock_A.Place, Stock_A.Maker, Stock_A.Color, Stock_A.Origin, " _
                    & "Stock_A.Style, Stock_A.Type1, Stock_A.Type2, Stock_A.Serial1, Stock_A.Serial2, " _
                    & "Stock_A.NumType, Stock_A.DefType, Stock_A.NumLow, Stock_A.NumHigh, Stock_A.NH, " _
                    & "Stock_A.VAT, Stock_A.Gift, Stock_A.NumG, Stock_A.CodeG, Stock_A.TypeG1, " _
                    & "Stock_A.NumT, Stock_A.TypeG2, " _
                    & "Stock_A.Money, Stock_A.RMoney, Stock_A.NoTK, Stock_A.NoTKE, Stock_A.Pur01, " _
                    & "Stock_A.Pur02, Stock_A.Pur03, " _
                    & "Stock_A.Pur04, Stock_A.Pur05, Stock_A.Pur06, Stock_A.Pur11, Stock_A.Pur12, " _
                    & "Stock_A.Pur13, Stock_A.Pur14, Stock_A.Pur15, Stock_A.Pur16, Stock_A.PurF11, " _
                    & "Stock_A.PurF12, Stock_A.PurF21, Stock_A.PurF22, Stock_A.Sale01, Stock_A.Sale02, " _
                    & "Stock_A.Sale03, Stock_A.Sale04, Stock_A.Sale05, Stock_A.Sale06, Stock_A.Sale11, " _
                    & "Stock_A.Sale12, Stock_A.Sale13, Stock_A.Sale14, Stock_A.Sale15, Stock_A.Sale16, " _
                    & "Stock_A.LSale1, Stock_A.OSale1, Stock_A.WSale1, Stock_A.ASale1, Stock_A.LSale2, " _
                    & "Stock_A.OSale2, Stock_A.WSale2, Stock_A.ASale2, Stock_A.Note, Stock_A.SP, " _
                    & "Stock_A.SSelect , Stock_A.UserName, Stock_A.LastDate, ACC_Y.SolM"
        ' In Stock_0, the column listed as Stock receives Stock_A.FileName, while Stock_1 and
        ' Stock_2 fill the same column from Stock_B.Stock. Code that reads Stock from Stock_0
        ' therefore gets the FileName value.
        If DatabaseType = DatabaseTypes.SqlServer Then
            ' Summed columns come out under names with an S prefix: FNum1 as SFNum1, NumNow1 as
            ' SNumNow1, Rased1 as SRased1 and SolRet as SSolRet. A reader that asks the view for
            ' FNum1 finds no such column. Example: Stock_B rows with FNum1 of 2 and 6 for one item
            ' give SFNum1 8.
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = Replace_MySql(gStr)
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Same columns as Stock_0, but Stock_B.Stock is added to the grouping, so an item gives
        ' one row per store. Example: store one holds NumNow1 rows of 5 and 3, and store two a row
        ' of 4. That gives rows of 8 and 4 here, where Stock_0 shows a single 12.
        gStr = "CREATE VIEW Stock_1 " _
                    & "([Number], [Code], [NameA], [NameE], [NoPec], [NoPecE], [Gather], [Stock], [GNum], " _
                    & "[GCode], SGroup , [Quality], [Mensure], [Source], [Place], [Maker], [Color], " _
                    & "[Origin], [Style], [Type1], [Type2], [Serial1], [Serial2], [NumType], " _
                    & "[DefType], [NumLow], [NumHigh], [SFNum1], [SFNum2], [SNumIn1], [SNumIn2], " _
                    & "[SNumOut1], [SNumOut2], [SNumNow1], [SNumNow2], [SUFNum1], [SUFNum2], " _
                    & "[SUNumIn1], [SUNumIn2], [SUNumOut1], [SUNumOut2], [SUNumNow1], [SUNumNow2], " _
                    & "[NH], [VAT], [Gift], [NumG], [CodeG], [TypeG1], [NumT], [TypeG2], " _
                    & "[Money], [RMoney], [NoTK], [NoTKE], [Pur01], [Pur02], [Pur03], [Pur04], " _
                    & "[Pur05], [Pur06], [Pur11], [Pur12], [Pur13], [Pur14], [Pur15], [Pur16], " _
                    & "[PurF11], [PurF12], [PurF21], [PurF22], [Sale01], [Sale02], [Sale03], " _
                    & "[Sale04], [Sale05], [Sale06], [Sale11], [Sale12], [Sale13], [Sale14], " _
                    & "[Sale15], [Sale16], [LSale1], [OSale1], [WSale1], [ASale1], [LSale2], " _
                    & "[OSale2], [WSale2], [ASale2], [SRased1], [SRased2], [SSolRet], [Note], [SP], " _
                    & "SSelect , [UserName], [LastDate], [SolM]) AS " _
                    & "SELECT Stock_A.Number, Stock_A.Code, Stock_A.NameA, Stock_A.NameE, Stock_A.NoPec, " _
                    & "Stock_A.NoPecE, Stock_A.Gather, Stock_B.Stock, Stock_A.GNum, Stock_A.GCode, " _
                    & "Stock_A.SGroup, Stock_A.Quality, " _
                    & "Stock_A.Mensure, Stock_A.Source, Stock_A.Place, Stock_A.Maker, Stock_A.Color, " _
                    & "Stock_A.Origin, Stock_A.Style, Stock_A.Type1, Stock_A.Type2, Stock_A.Serial1, " _
                    & "Stock_A.Serial2, Stock_A.NumType, Stock_A.DefType, Stock_A.NumLow, " _
                    & "Stock_A.NumHigh, Sum(Stock_B.FNum1), Sum(Stock_B.FNum2), Sum(Stock_B.NumIn1), " _
                    & "Sum(Stock_B.NumIn2), Sum(Stock_B.NumOut1), Sum(Stock_B.NumOut2), " _
                    & "Sum(Stock_B.NumNow1), Sum(Stock_B.NumNow2), Sum(Stock_B.UFNum1), " _
                    & "Sum(Stock_B.UFNum2), Sum(Stock_B.UNumIn1), Sum(Stock_B.UNumIn2), " _
                    & "Sum(Stock_B.UNumOut1), Sum(Stock_B.UNumOut2), Sum(Stock_B.UNumNow1), " _
                    & "Sum(Stock_B.UNumNow2), Stock_A.NH, Stock_A.VAT, Stock_A.Gift, Stock_A.NumG, " _
                    & "Stock_A.CodeG, Stock_A.TypeG1, " _
                    & "Stock_A.NumT, Stock_A.TypeG2, Stock_A.Money, Stock_A.RMoney, Stock_A.NoTK, " _
                    & "Stock_A.NoTKE, Stock_A.Pur01, " _
                    & "Stock_A.Pur02, Stock_A.Pur03, Stock_A.Pur04, Stock_A.Pur05, Stock_A.Pur06, " _
                    & "Stock_A.Pur11, Stock_A.Pur12, Stock_A.Pur13, Stock_A.Pur14, Stock_A.Pur15, " _
                    & "Stock_A.Pur16, Stock_A.PurF11, Stock_A.PurF12, Stock_A.PurF21, Stock_A.PurF22, " _
                    & "Stock_A.Sale01, Stock_A.Sale02, Stock_A.Sale03, Stock_A.Sale04, Stock_A.Sale05, " _
                    & "Stock_A.Sale06, Stock_A.Sale11, Stock_A.Sale12, Stock_A.Sale13, Stock_A.Sale14, " _
                    & "Stock_A.Sale15, Stock_A.Sale16, Stock_A.LSale1, Stock_A.OSale1, Stock_A.WSale1, " _
                    & "Stock_A.ASale1, Stock_A.LSale2, Stock_A.OSale2, Stock_A.WSale2, Stock_A.ASale2, " _
                    & "Sum(Stock_B.Rased1), Sum(Stock_B.Rased2), Sum(Stock_B.SolRet), Stock_A.Note, " _
                    & "Stock_A.SP, Stock_A.SSelect , Stock_A.UserName, Stock_A.LastDate, ACC_Y.SolM " _
                    & "FROM (Stock_A INNER JOIN Stock_B ON Stock_A.Number = Stock_B.Number) " _
                    & "INNER JOIN ACC_Y ON ACC_Y.Money = Stock_A.Money GROUP BY Stock_A.Number, " _
                    & "Stock_A.Code, Stock_A.NameA, Stock_A.NameE, Stock_A.NoPec, Stock_A.NoPecE, " _
                    & "Stock_A.Gather, Stock_B.Stock, Stock_A.GNum, Stock_A.GCode, Stock_A.SGroup , " _
                    & "Stock_A.Quality, Stock_A.Mensure, " _
                    & "Stock_A.Source, Stock_A.Place, Stock_A.Maker, Stock_A.Color, Stock_A.Origin, " _
                    & "Stock_A.Style, Stock_A.Type1, Stock_A.Type2, Stock_A.Serial1, Stock_A.Serial2, " _
                    & "Stock_A.NumType, Stock_A.DefType, Stock_A.NumLow, Stock_A.NumHigh, Stock_A.NH, " _
                    & "Stock_A.VAT, Stock_A.Gift, Stock_A.NumG, Stock_A.CodeG, Stock_A.TypeG1, " _
                    & "Stock_A.NumT, Stock_A.TypeG2, " _
                    & "Stock_A.Money, Stock_A.RMoney, Stock_A.NoTK, Stock_A.NoTKE, Stock_A.Pur01, " _
                    & "Stock_A.Pur02, Stock_A.Pur03, " _
                    & "Stock_A.Pur04, Stock_A.Pur05, Stock_A.Pur06, Stock_A.Pur11, Stock_A.Pur12, " _
                    & "Stock_A.Pur13, Stock_A.Pur14, Stock_A.Pur15, Stock_A.Pur16, Stock_A.PurF11, " _
                    & "Stock_A.PurF12, Stock_A.PurF21, Stock_A.PurF22, Stock_A.Sale01, Stock_A.Sale02, " _
                    & "Stock_A.Sale03, Stock_A.Sale04, Stock_A.Sale05, Stock_A.Sale06, Stock_A.Sale11, " _
                    & "Stock_A.Sale12, Stock_A.Sale13, Stock_A.Sale14, Stock_A.Sale15, Stock_A.Sale16, " _
                    & "Stock_A.LSale1, Stock_A.OSale1, Stock_A.WSale1, Stock_A.ASale1, Stock_A.LSale2, " _
                    & "Stock_A.OSale2, Stock_A.WSale2, Stock_A.ASale2, Stock_A.Note, Stock_A.SP, " _
                    & "Stock_A.SSelect , Stock_A.UserName, Stock_A.LastDate, ACC_Y.SolM"
        ' Stock_1 repeats Stock_0's text, with Stock_B.Stock in place of Stock_A.FileName in both
        ' the SELECT and the GROUP BY. The two places must change together. A selected column left
        ' out of GROUP BY makes SQL Server reject the view, and makes MySQL reject it too when
        ' ONLY_FULL_GROUP_BY is on.
        If DatabaseType = DatabaseTypes.SqlServer Then
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = Replace_MySql(gStr)
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Groups by Stock_B.Mensure and Stock_B.Color as well, and takes those two columns from
        ' Stock_B instead of Stock_A. The result is one row per item, store, unit and colour.
        gStr = "CREATE VIEW Stock_2 " _
                    & "([Number], [Code], [NameA], [NameE], [NoPec], [NoPecE], [Gather], [Stock], [GNum], " _
                    & "[GCode], SGroup , [Quality], [Mensure], [Source], [Place], [Maker], [Color], " _
                    & "[Origin], [Style], [Type1], [Type2], [Serial1], [Serial2], [NumType], " _
                    & "[DefType], [NumLow], [NumHigh], [SFNum1], [SFNum2], [SNumIn1], [SNumIn2], " _
                    & "[SNumOut1], [SNumOut2], [SNumNow1], [SNumNow2], [SUFNum1], [SUFNum2], " _
                    & "[SUNumIn1], [SUNumIn2], [SUNumOut1], [SUNumOut2], [SUNumNow1], [SUNumNow2], " _
                    & "[NH], [VAT], [Gift], [NumG], [CodeG], [TypeG1], [NumT], [TypeG2], " _
                    & "[Money], [RMoney], [NoTK], [NoTKE], [Pur01], [Pur02], [Pur03], [Pur04], " _
                    & "[Pur05], [Pur06], [Pur11], [Pur12], [Pur13], [Pur14], [Pur15], [Pur16], " _
                    & "[PurF11], [PurF12], [PurF21], [PurF22], [Sale01], [Sale02], [Sale03], " _
                    & "[Sale04], [Sale05], [Sale06], [Sale11], [Sale12], [Sale13], [Sale14], " _
                    & "[Sale15], [Sale16], [LSale1], [OSale1], [WSale1], [ASale1], [LSale2], " _
                    & "[OSale2], [WSale2], [ASale2], [SRased1], [SRased2], [SSolRet], [Note], [SP], " _
                    & "SSelect , [UserName], [LastDate], [SolM]) AS " _
                    & "SELECT Stock_A.Number, Stock_A.Code, Stock_A.NameA, Stock_A.NameE, Stock_A.NoPec, " _
                    & "Stock_A.NoPecE, Stock_A.Gather, Stock_B.Stock, Stock_A.GNum, Stock_A.GCode, " _
                    & "Stock_A.SGroup, Stock_A.Quality, " _
                    & "Stock_B.Mensure, Stock_A.Source, Stock_A.Place, Stock_A.Maker, Stock_B.Color, " _
                    & "Stock_A.Origin, Stock_A.Style, Stock_A.Type1, Stock_A.Type2, Stock_A.Serial1, " _
                    & "Stock_A.Serial2, Stock_A.NumType, Stock_A.DefType, Stock_A.NumLow, " _
                    & "Stock_A.NumHigh, Sum(Stock_B.FNum1), Sum(Stock_B.FNum2), Sum(Stock_B.NumIn1), " _
                    & "Sum(Stock_B.NumIn2), Sum(Stock_B.NumOut1), Sum(Stock_B.NumOut2), " _
                    & "Sum(Stock_B.NumNow1), Sum(Stock_B.NumNow2), Sum(Stock_B.UFNum1), " _
                    & "Sum(Stock_B.UFNum2), Sum(Stock_B.UNumIn1), Sum(Stock_B.UNumIn2), " _
                    & "Sum(Stock_B.UNumOut1), Sum(Stock_B.UNumOut2), Sum(Stock_B.UNumNow1), " _
                    & "Sum(Stock_B.UNumNow2), Stock_A.NH, Stock_A.VAT, Stock_A.Gift, Stock_A.NumG, " _
                    & "Stock_A.CodeG, Stock_A.TypeG1, " _
                    & "Stock_A.NumT, Stock_A.TypeG2, Stock_A.Money, Stock_A.RMoney, Stock_A.NoTK, " _
                    & "Stock_A.NoTKE, Stock_A.Pur01, " _
                    & "Stock_A.Pur02, Stock_A.Pur03, Stock_A.Pur04, Stock_A.Pur05, Stock_A.Pur06, " _
                    & "Stock_A.Pur11, Stock_A.Pur12, Stock_A.Pur13, Stock_A.Pur14, Stock_A.Pur15, " _
                    & "Stock_A.Pur16, Stock_A.PurF11, Stock_A.PurF12, Stock_A.PurF21, Stock_A.PurF22, " _
                    & "Stock_A.Sale01, Stock_A.Sale02, Stock_A.Sale03, Stock_A.Sale04, Stock_A.Sale05, " _
                    & "Stock_A.Sale06, Stock_A.Sale11, Stock_A.Sale12, Stock_A.Sale13, Stock_A.Sale14, " _
                    & "Stock_A.Sale15, Stock_A.Sale16, Stock_A.LSale1, Stock_A.OSale1, Stock_A.WSale1, " _
                    & "Stock_A.ASale1, Stock_A.LSale2, Stock_A.OSale2, Stock_A.WSale2, Stock_A.ASale2, " _
                    & "Sum(Stock_B.Rased1), Sum(Stock_B.Rased2), Sum(Stock_B.SolRet), Stock_A.Note, " _
                    & "Stock_A.SP, Stock_A.SSelect , Stock_A.UserName, Stock_A.LastDate, ACC_Y.SolM " _
                    & "FROM (Stock_A INNER JOIN Stock_B ON Stock_A.Number = Stock_B.Number) " _
                    & "INNER JOIN ACC_Y ON ACC_Y.Money = Stock_A.Money GROUP BY Stock_A.Number, " _
                    & "Stock_A.Code, Stock_A.NameA, Stock_A.NameE, Stock_A.NoPec, Stock_A.NoPecE, " _
                    & "Stock_A.Gather, Stock_B.Stock, Stock_A.GNum, Stock_A.GCode, Stock_A.SGroup , " _
                    & "Stock_A.Quality, Stock_B.Mensure, " _
                    & "Stock_A.Source, Stock_A.Place, Stock_A.Maker, Stock_B.Color, Stock_A.Origin, " _
                    & "Stock_A.Style, Stock_A.Type1, Stock_A.Type2, Stock_A.Serial1, Stock_A.Serial2, " _
                    & "Stock_A.NumType, Stock_A.DefType, Stock_A.NumLow, Stock_A.NumHigh, Stock_A.NH, " _
                    & "Stock_A.VAT, Stock_A.Gift, Stock_A.NumG, Stock_A.CodeG, Stock_A.TypeG1, " _
                    & "Stock_A.NumT, Stock_A.TypeG2, " _
                    & "Stock_A.Money, Stock_A.RMoney, Stock_A.NoTK, Stock_A.NoTKE, Stock_A.Pur01, " _
                    & "Stock_A.Pur02, Stock_A.Pur03, " _
                    & "Stock_A.Pur04, Stock_A.Pur05, Stock_A.Pur06, Stock_A.Pur11, Stock_A.Pur12, " _
                    & "Stock_A.Pur13, Stock_A.Pur14, Stock_A.Pur15, Stock_A.Pur16, Stock_A.PurF11, " _
                    & "Stock_A.PurF12, Stock_A.PurF21, Stock_A.PurF22, Stock_A.Sale01, Stock_A.Sale02, " _
                    & "Stock_A.Sale03, Stock_A.Sale04, Stock_A.Sale05, Stock_A.Sale06, Stock_A.Sale11, " _
                    & "Stock_A.Sale12, Stock_A.Sale13, Stock_A.Sale14, Stock_A.Sale15, Stock_A.Sale16, " _
                    & "Stock_A.LSale1, Stock_A.OSale1, Stock_A.WSale1, Stock_A.ASale1, Stock_A.LSale2, " _
                    & "Stock_A.OSale2, Stock_A.WSale2, Stock_A.ASale2, Stock_A.Note, Stock_A.SP, " _
                    & "Stock_A.SSelect , Stock_A.UserName, Stock_A.LastDate, ACC_Y.SolM"
        ' Example: one item in one store has Stock_B rows (piece, red, NumNow1 2), (piece, red, 1)
        ' and (box, red, 5). Stock_2 gives two rows for it, 3 and 5, where Stock_1 shows 8 for
        ' that store. Stock_A's own Mensure and Color do not appear in this view.
        If DatabaseType = DatabaseTypes.SqlServer Then
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = Replace_MySql(gStr)
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' One row per invoice line: Stock_F headers joined to their Stock_G lines through Number.
        ' A header with no lines does not appear. The last five columns are computed: NNoInv,
        ' QtyIn, QtyOut, G_VAT and GG_Total. The sign CASE that gives -1 for the NoInv values in
        ' its first list, or for NoInv = 'تصحيح' with a negative Qty, is written out four times:
        ' as NNoInv, inside QtyIn, inside QtyOut and inside GG_Total. Any change to which values
        ' count as negative has to be made in all four copies, or the columns stop agreeing. NoInv
        ' must equal the literals exactly. Any other text gives sign 1 and puts 0 in both QtyIn
        ' and QtyOut. GG_Total example: a line with Total 120 under a NoInv from the sign list
        ' gives -120.
        gStr = "CREATE VIEW Stock_F_G " _
                    & "([Number], [Date], [NumB], [NumInv], [NumOrder], [NumRec], [CodeInv], [NoInv], " _
                    & "[NoInvE], [Total], [SolNet], [SolH], [SolOther], " _
                    & "SolD, SolPay, SolRet, MVAT, " _
                    & "[Discount], [Money], [RMoney], [SolM], [NumCode], [Code], " _
                    & "[Name], [NCustomer], [CCode], [Customer], [TSale], [TSaleE], " _
                    & "[TPay], [TPayE], [PayTime], [Note], [SalesMan], [SP], " _
                    & "[Audit], [Send], [SSend], [SSendE], [Pay], [PayE], [Payment], [CPay], " _
                    & "[FPay], [UserName], [LastDate], [G_Number], [Num], [Stock], SGroup , " _
                    & "[G_NumCode], [G_Code], [G_Name], [Serial], [BarCode], [G_Note], [Mensure], " _
                    & "[Color], [Date1], [Date2], [Type], [TypeE], [G_Discount], [VAT], [Qty], [UPrice], " _
                    & "G_Total, TVAT, G_SolRet, Gather, NNoInv, [QtyIn], [QtyOut], G_VAT, GG_Total) AS " _
                    & "Select Stock_F.Number, Stock_F.Date, Stock_F.NumB, Stock_F.NumInv, " _
                    & "Stock_F.NumOrder, Stock_F.NumRec, Stock_F.CodeInv, Stock_F.NoInv, Stock_F.NoInvE, " _
                    & "Stock_F.Total, Stock_F.SolNet, Stock_F.SolH, Stock_F.SolOther, Stock_F.SolD, " _
                    & "Stock_F.SolPay, Stock_F.SolRet, Stock_F.MVAT, Stock_F.Discount, Stock_F.Money, " _
                    & "Stock_F.RMoney, Stock_F.SolM, Stock_F.NumCode, Stock_F.Code, Stock_F.Name, " _
                    & "Stock_F.NCustomer, Stock_F.CCode, Stock_F.Customer, Stock_F.TSale, " _
                    & "Stock_F.TSaleE, Stock_F.TPay, Stock_F.TPayE, Stock_F.PayTime, Stock_F.Note, " _
                    & "Stock_F.SalesMan, Stock_F.SP, Stock_F.Audit, Stock_F.Send, Stock_F.SSend, " _
                    & "Stock_F.SSendE, Stock_F.Pay, Stock_F.PayE, Stock_F.Payment, Stock_F.CPay, " _
                    & "Stock_F.FPay, Stock_F.UserName, Stock_F.LastDate, Stock_G.Number, Stock_G.Num, " _
                    & "Stock_G.Stock, Stock_G.SGroup , Stock_G.NumCode, Stock_G.Code, Stock_G.Name, " _
                    & "Stock_G.Serial, Stock_G.BarCode, Stock_G.Note, Stock_G.Mensure, " _
                    & "Stock_G.Color, Stock_G.Date1, Stock_G.Date2, Stock_G.Type, Stock_G.TypeE, " _
                    & "Stock_G.Discount, Stock_G.VAT, Stock_G.Qty, Stock_G.UPrice, Stock_G.Total, " _
                    & "Stock_G.TVAT, Stock_G.SolRet, Stock_G.Gather, " _
                    & "CASE " _
                    & "WHEN Stock_F.NoInv IN ('مر.مشتريات','مر.مبيعات','مر.مبيعات نقدية') Or (Stock_F.NoInv = 'تصحيح' AND Stock_G.Qty < 0) THEN -1 " _
                    & "ELSE 1 " _
                    & "END, " _
                    & "CASE " _
                    & "WHEN (Stock_F.NoInv IN ('مشتريات','إدخال','إدخال أمانات','أول المدة','مر.مشتريات') And " _
                    & "(Stock_F.CodeInv <> 6 And Stock_F.CodeInv <> 7 And Stock_G.TypeE = '')) Or " _
                    & "(Stock_F.NoInv IN ('مبيعات','إخراج','إخراج أمانات','مبيعات نقدية','نقاط البيع','مر.مبيعات','مر.مبيعات نقدية') And " _
                    & "(Stock_F.CodeInv <> 6 And Stock_F.CodeInv <> 7 And Stock_G.TypeE = 'X' And Stock_G.Gather = 'True')) Or " _
                    & "(Stock_F.NoInv IN ('تجميع','تفكيك') And " _
                    & "(Stock_G.VAT = 1 And Stock_G.TypeE = '')) Or " _
                    & "(Stock_F.NoInv IN ('تجميع','تفكيك') And " _
                    & "(Stock_G.VAT = 0 And Stock_G.TypeE = 'X' And Stock_G.Gather = 'True')) Or " _
                    & "((Stock_F.NoInv = 'تصحيح') Or (Stock_F.NoInv = 'مناقلة' And Stock_G.TypeE = 'X')) THEN " _
                    & "Stock_G.Qty * " _
                    & "CASE " _
                    & "WHEN Stock_F.NoInv IN ('مر.مشتريات','مر.مبيعات','مر.مبيعات نقدية') Or (Stock_F.NoInv = 'تصحيح' AND Stock_G.Qty < 0) THEN -1 " _
                    & "ELSE 1 " _
                    & "END * " _
                    & "CASE " _
                    & "WHEN Stock_F.NoInv = 'تصحيح' AND Stock_G.Qty < 0 THEN Stock_G.TVAT " _
                    & "ELSE 1 " _
                    & "END " _
                    & "ELSE 0 " _
                    & "END, " _
                    & "CASE " _
                    & "WHEN (Stock_F.NoInv IN ('مبيعات','إخراج','إخراج أمانات','مبيعات نقدية','نقاط البيع','مر.مبيعات','مر.مبيعات نقدية') And " _
                    & "(Stock_F.CodeInv <> 6 And Stock_F.CodeInv <> 7 And Stock_G.TypeE = '')) Or " _
                    & "(Stock_F.NoInv IN ('مبيعات','إخراج','إخراج أمانات','مبيعات نقدية','نقاط البيع','مر.مبيعات','مر.مبيعات نقدية') And " _
                    & "(Stock_F.CodeInv <> 6 And Stock_F.CodeInv <> 7 And Stock_G.TypeE = 'X' And Stock_G.Gather = 'False')) Or " _
                    & "(Stock_F.NoInv IN ('تجميع','تفكيك') And " _
                    & "(Stock_G.VAT = 0 And Stock_G.TypeE = '')) Or " _
                    & "(Stock_F.NoInv IN ('تجميع','تفكيك') And " _
                    & "(Stock_G.VAT = 0 And Stock_G.TypeE = 'X' And Stock_G.Gather = 'False')) Or " _
                    & "((Stock_F.NoInv = 'تصحيح') Or (Stock_F.NoInv = 'مناقلة' And Stock_G.TypeE = '')) THEN " _
                    & "Stock_G.Qty * " _
                    & "CASE " _
                    & "WHEN Stock_F.NoInv IN ('مر.مشتريات','مر.مبيعات','مر.مبيعات نقدية') Or (Stock_F.NoInv = 'تصحيح' AND Stock_G.Qty < 0) THEN -1 " _
                    & "ELSE 1 " _
                    & "END * " _
                    & "CASE " _
                    & "WHEN Stock_F.NoInv = 'تصحيح' AND Stock_G.Qty > 0 THEN Stock_G.TVAT " _
                    & "ELSE 1 " _
                    & "END " _
                    & "ELSE 0 " _
                    & "END, " _
                    & "CASE WHEN Stock_F.CodeInv <> 6 And Stock_F.CodeInv <> 7 THEN Stock_G.VAT ELSE 0 END, " _
                    & "Stock_G.Total * " _
                    & "CASE " _
                    & "WHEN Stock_F.NoInv IN ('مر.مشتريات','مر.مبيعات','مر.مبيعات نقدية') Or (Stock_F.NoInv = 'تصحيح' AND Stock_G.Qty < 0) THEN -1 " _
                    & "ELSE 1 " _
                    & "END " _
                    & "FROM Stock_F INNER JOIN Stock_G ON Stock_F.Number = Stock_G.Number"
        ' For NoInv = 'تصحيح' both the QtyIn and the QtyOut conditions are true, so such a line
        ' fills both columns. TVAT scales QtyIn when Qty is negative and scales QtyOut when Qty is
        ' positive. With Qty -4 and TVAT 2: QtyIn = -4 × -1 × 2 = 8 and QtyOut = -4 × -1 × 1 = 4.
        ' A CodeInv of 6 or 7 keeps a line out of the purchase and sale branches and sets G_VAT to
        ' 0. A NULL CodeInv makes "<> 6" unknown, which has the same effect. A NULL TypeE matches
        ' neither '' nor 'X'. On SQL Server, comparing Gather with 'True' and 'False' converts
        ' those strings to bit 1 and 0.
        If DatabaseType = DatabaseTypes.SqlServer Then
            ' Purchase traces, with CodeInv outside 6 and 7: a 'مشتريات' line with TypeE '' and
            ' Qty 10 gives QtyIn 10 and QtyOut 0. A 'مر.مشتريات' line with Qty 2 gives QtyIn -2,
            ' because that literal sits in both the purchase list and the sign list. A 'مشتريات'
            ' line with TypeE 'X' matches no QtyIn or QtyOut branch, so it counts in neither
            ' column.
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            ' Sale traces: a 'مبيعات' line with TypeE '' and Qty 3 gives QtyOut 3 and QtyIn 0.
            ' With TypeE 'X', Gather true sends the 3 to QtyIn and Gather false sends it to
            ' QtyOut. A 'مر.مبيعات' line with TypeE '' and Qty 3 gives QtyOut -3.
            GSQLCmd.ExecuteNonQuery()
        Else
            ' The two assembly literals ignore CodeInv. A line with VAT 1 and TypeE '' goes to
            ' QtyIn. A line with VAT 0 and TypeE '' goes to QtyOut. A line with VAT 0 and TypeE
            ' 'X' goes to QtyIn when Gather is true and to QtyOut when it is false. A line with
            ' VAT 1 and TypeE 'X', or with VAT 0.5, counts in neither column.
            gStr = Replace_MySql(gStr)
            ' 'مناقلة' lines ignore CodeInv, Gather and VAT. TypeE 'X' puts Qty in QtyIn, and
            ' TypeE '' puts it in QtyOut, so each line of that kind lands in exactly one column
            ' with sign 1.
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            ' A positive correction is scaled on the QtyOut side: Qty 5 with TVAT 3 gives QtyIn 5
            ' and QtyOut 15. A NULL TVAT on a correction line gives NULL in the column it scales.
            ' A NULL Qty makes whichever column the line is routed to NULL, and a NULL Total gives
            ' a NULL GG_Total.
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Stock_L headers joined to their Stock_M lines through Number. Headers with no line are
        ' left out. Line columns whose names clash with the header's are given an M_ prefix.
        gStr = "CREATE VIEW Stock_L_M " _
                    & "([Number], [Date], [NumB], [NumInv], [NumRec], [NoInv], [NoInvE], [Total], [SolNet], " _
                    & "[SolH], [SolD], [Discount], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], " _
                    & "[NCustomer], [CCode], [Customer], [Note], [SalesMan], " _
                    & "[Audit], [SP], [Send], [SSend], [SSendE], [UserName], [LastDate], [M_Number], " _
                    & "[Num], [M_Name], [Qty], [UPrice], [M_Total], [M_Note]) AS " _
                    & "SELECT Stock_L.Number, Stock_L.Date, Stock_L.NumB, Stock_L.NumInv, Stock_L.NumRec, " _
                    & "Stock_L.NoInv, Stock_L.NoInvE, Stock_L.Total, Stock_L.SolNet, Stock_L.SolH, " _
                    & "Stock_L.SolD, Stock_L.Discount, Stock_L.Money, Stock_L.RMoney, Stock_L.SolM, " _
                    & "Stock_L.NumCode, Stock_L.Code, Stock_L.Name, Stock_L.NCustomer, Stock_L.CCode, " _
                    & "Stock_L.Customer, Stock_L.Note, Stock_L.SalesMan, Stock_L.Audit, Stock_L.SP, " _
                    & "Stock_L.Send, Stock_L.SSend, Stock_L.SSendE, Stock_L.UserName, Stock_L.LastDate, " _
                    & "Stock_M.Number, Stock_M.Num, Stock_M.Name, Stock_M.Qty, Stock_M.UPrice, " _
                    & "Stock_M.Total, Stock_M.Note FROM Stock_L INNER JOIN Stock_M ON " _
                    & "Stock_L.Number = Stock_M.Number;"
        ' The view's text ends in a semicolon, which both servers accept as the end of one
        ' statement. Stock_M.Id is left out, and M_Number always equals Number because of the
        ' join.
        If DatabaseType = DatabaseTypes.SqlServer Then
            GSQLCmd = New SqlClient.SqlCommand(gStr, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            gStr = Replace_MySql(gStr)
            MySQLCmd = New MySqlCommand(gStr, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

    End Sub

    ''' <summary>
    ''' Creates one report table in the scratch database through dbTemp, in one of six layouts
    ''' chosen by A. Any other value of A creates nothing. TableName is placed inside brackets as
    ''' given, so a name containing "]" ends the identifier early and the statement fails quietly.
    ''' No DROP is issued. If a table of that name exists, the CREATE is skipped and the caller goes
    ''' on using the old table with whatever rows it already holds.
    ''' </summary>
    Sub Create_Tables(ByVal TableName As String, ByVal A As Byte)
        ' Errors from dbTemp.Execute are swallowed, so the caller cannot tell from here whether
        ' the table was created.
        On Error Resume Next
        ' A is a Byte, so it runs from 0 to 255. Values 0 and 7 to 255 match no Case, and gStr
        ' then keeps whatever text it held before, with nothing executed.
        Select Case A
            ' Layout 1 has QtyIn and QtyOut, the same names Stock_F_G computes, plus Rased1 and
            ' Rased2. It has no bit column, so an insert may leave any column out.
            Case 1
                ' Date, Date1 and Date2 are smalldatetime here. In layout 2 the matching Date1 and
                ' Date2 are text.
                gStr = "CREATE TABLE [" & TableName & "] (" _
                     & "[Number] int NULL, " _
                     & "[NumInv] int NULL, " _
                     & "[RecInv] nvarchar (15) NULL, " _
                     & "[CodeInv] tinyint NULL, " _
                     & "[NoInv] nvarchar (30) NULL, " _
                     & "[Date] smalldatetime NULL, " _
                     & "[Money] nvarchar (25) NULL, " _
                     & "[RMoney] nvarchar (10) NULL, " _
                     & "[SolM] float NULL, " _
                     & "[CodeA] nvarchar (9) NULL, " _
                     & "[NameA] nvarchar (50) NULL, " _
                     & "[CCode] nvarchar (20) NULL, " _
                     & "[Customer] nvarchar (255) NULL, " _
                     & "[NoteA] nvarchar (255) NULL, " _
                     & "[Stock] nvarchar (50) NULL, " _
                     & "[SGroup] nvarchar (50) NULL, " _
                     & "[NumCodeI] int NULL, " _
                     & "[CodeI] nvarchar (20) NULL, " _
                     & "[NameI] nvarchar (50) NULL, " _
                     & "[Type] nvarchar (10) NULL, " _
                     & "[Serial] nvarchar (30) NULL, " _
                     & "[Note] nvarchar (50) NULL, " _
                     & "[Mensure] nvarchar (50) NULL, " _
                     & "[Color] nvarchar (50) NULL, " _
                     & "[Discount] float NULL, " _
                     & "[VAT] float NULL, " _
                     & "[QtyIn] float NULL, " _
                     & "[QtyOut] float NULL, " _
                     & "[UPrice] float NULL, " _
                     & "[Total] float NULL, " _
                     & "[SolRet] float NULL, " _
                     & "[SSend] nvarchar (8) NULL, " _
                     & "[Date1] smalldatetime NULL, " _
                     & "[Date2] smalldatetime NULL, " _
                     & "[Rased1] float NULL, " _
                     & "[Rased2] float NULL)"
                ' Execute goes to the scratch database through dbTemp, not to the SQL Server or
                ' MySQL connection used above.
                dbTemp.Execute(gStr)
            ' Layout 2 holds a single Qty in place of QtyIn and QtyOut, with Maden, Daen and Rased
            ' beside it. CodeI and NameI are 50 and 75 here, against 20 and 50 in layout 1, and
            ' SNumInv is 25 against 15 in ACC_E.
            Case 2
                ' Detail, IsView and IsInvoice are bit Not NULL with no default, so every insert
                ' must set them. Date1, Date2 and TDate are nvarchar (10), unlike Date, so they
                ' sort and compare as text.
                gStr = "CREATE TABLE [" & TableName & "] (" _
                     & "[Number] int NULL, " _
                     & "[NumRec] int NULL, " _
                     & "[NumInv] int NULL, " _
                     & "[RecInv] nvarchar (15) NULL, " _
                     & "[NoInv] nvarchar (30) NULL, " _
                     & "[Code] tinyint NULL, " _
                     & "[Date] smalldatetime NULL, " _
                     & "[Maden] float NULL, " _
                     & "[Daen] float NULL, " _
                     & "[Rased] float NULL, " _
                     & "[SRased] nvarchar (6) NULL, " _
                     & "[Money] nvarchar (25) NULL, " _
                     & "[RMoney] nvarchar (10) NULL, " _
                     & "[SolM] float NULL, " _
                     & "[NumCodeA] int NULL, " _
                     & "[CodeA] nvarchar (9) NULL, " _
                     & "[NameA] nvarchar (50) NULL, " _
                     & "[NoteA] nvarchar (255) NULL, " _
                     & "[NCustomer] int NULL, " _
                     & "[CCode] nvarchar (20) NULL, " _
                     & "[Customer] nvarchar (255) NULL, " _
                     & "[Detail] bit Not NULL, " _
                     & "[Stock] nvarchar (50) NULL, " _
                     & "[SGroup] nvarchar (50) NULL, " _
                     & "[NumCodeI] int NULL, " _
                     & "[CodeI] nvarchar (50) NULL, " _
                     & "[NameI] nvarchar (75) NULL, " _
                     & "[Type] nvarchar (10) NULL, " _
                     & "[Serial] nvarchar (30) NULL, " _
                     & "[Note] nvarchar (80) NULL, " _
                     & "[Mensure] nvarchar (50) NULL, " _
                     & "[Color] nvarchar (50) NULL, " _
                     & "[Discount] float NULL, " _
                     & "[VAT] float NULL, " _
                     & "[Qty] float NULL, " _
                     & "[UPrice] float NULL, " _
                     & "[Total] float NULL, " _
                     & "[SSend] nvarchar (8) NULL, " _
                     & "[Date1] nvarchar (10) NULL, " _
                     & "[Date2] nvarchar (10) NULL, " _
                     & "[TDate] nvarchar (10) NULL, " _
                     & "[SType] tinyint NULL, " _
                     & "[SNumInv] nvarchar (25) NULL, " _
                     & "[SNumDoc] nvarchar (15) NULL, " _
                     & "[NumDoc] int NULL, " _
                     & "[IsView] bit Not NULL, " _
                     & "[IsInvoice] bit Not NULL)"
                dbTemp.Execute(gStr)
            ' Layouts 3 to 6 share a base of Number, Code, Name, CodeR, NoName, Maden, Daen,
            ' RMaden, RDaen, Money, RMoney and SolM. In each of them NoName is the only NOT NULL
            ' column, so every insert has to set it. Code and Name keep ACC_A's widths of 9 and
            ' 50.
            Case 3
                gStr = "CREATE TABLE [" & TableName & "] (" _
                     & "[Number] int NULL, " _
                     & "[Code] nvarchar (9) NULL, " _
                     & "[Name] nvarchar (50) NULL, " _
                     & "[CodeR] nvarchar (9) NULL, " _
                     & "[NoName] bit NOT NULL, " _
                     & "[Maden] float NULL, " _
                     & "[Daen] float NULL, " _
                     & "[RMaden] float NULL, " _
                     & "[RDaen] float NULL, " _
                     & "[Money] nvarchar (25) NULL, " _
                     & "[RMoney] nvarchar (10) NULL, " _
                     & "[SolM] float NULL)"
                dbTemp.Execute(gStr)
            Case 4
                ' Layout 3 with NameKh added.
                gStr = "CREATE TABLE [" & TableName & "] (" _
                     & "[Number] int NULL, " _
                     & "[Code] nvarchar (9) NULL, " _
                     & "[Name] nvarchar (50) NULL, " _
                     & "[CodeR] nvarchar (9) NULL, " _
                     & "[NameKh] nvarchar (20) NULL, " _
                     & "[NoName] bit NOT NULL, " _
                     & "[Maden] float NULL, " _
                     & "[Daen] float NULL, " _
                     & "[RMaden] float NULL, " _
                     & "[RDaen] float NULL, " _
                     & "[Money] nvarchar (25) NULL, " _
                     & "[RMoney] nvarchar (10) NULL, " _
                     & "[SolM] float NULL)"
                ' NameKh is 20 characters, the width of ACC_A.NameKh, so values taken from there
                ' fit.
                dbTemp.Execute(gStr)
            Case 5
                ' Layout 3 plus twelve numbered groups of Maden, Daen, RMaden and RDaen, which
                ' makes 52 amount columns in all.
                gStr = "CREATE TABLE [" & TableName & "] (" _
                     & "[Number] int NULL, " _
                     & "[Code] nvarchar (9) NULL, " _
                     & "[Name] nvarchar (50) NULL, " _
                     & "[CodeR] nvarchar (9) NULL, " _
                     & "[NoName] bit NOT NULL, " _
                     & "[Maden] float NULL, " _
                     & "[Daen] float NULL, " _
                     & "[RMaden] float NULL, " _
                     & "[RDaen] float NULL, " _
                     & "[Maden1] float NULL, " _
                     & "[Daen1] float NULL, " _
                     & "[RMaden1] float NULL, " _
                     & "[RDaen1] float NULL, " _
                     & "[Maden2] float NULL, " _
                     & "[Daen2] float NULL, " _
                     & "[RMaden2] float NULL, " _
                     & "[RDaen2] float NULL, " _
                     & "[Maden3] float NULL, " _
                     & "[Daen3] float NULL, " _
                     & "[RMaden3] float NULL, " _
                     & "[RDaen3] float NULL, " _
                     & "[Maden4] float NULL, " _
                     & "[Daen4] float NULL, " _
                     & "[RMaden4] float NULL, " _
                     & "[RDaen4] float NULL, " _
                     & "[Maden5] float NULL, " _
                     & "[Daen5] float NULL, " _
                     & "[RMaden5] float NULL, " _
                     & "[RDaen5] float NULL, " _
                     & "[Maden6] float NULL, " _
                     & "[Daen6] float NULL, " _
                     & "[RMaden6] float NULL, " _
                     & "[RDaen6] float NULL, " _
                     & "[Maden7] float NULL, " _
                     & "[Daen7] float NULL, " _
                     & "[RMaden7] float NULL, " _
                     & "[RDaen7] float NULL, " _
                     & "[Maden8] float NULL, " _
                     & "[Daen8] float NULL, " _
                     & "[RMaden8] float NULL, " _
                     & "[RDaen8] float NULL, " _
                     & "[Maden9] float NULL, " _
                     & "[Daen9] float NULL, " _
                     & "[RMaden9] float NULL, " _
                     & "[RDaen9] float NULL, " _
                     & "[Maden10] float NULL, " _
                     & "[Daen10] float NULL, " _
                     & "[RMaden10] float NULL, " _
                     & "[RDaen10] float NULL, " _
                     & "[Maden11] float NULL, " _
                     & "[Daen11] float NULL, " _
                     & "[RMaden11] float NULL, " _
                     & "[RDaen11] float NULL, " _
                     & "[Maden12] float NULL, " _
                     & "[Daen12] float NULL, " _
                     & "[RMaden12] float NULL, " _
                     & "[RDaen12] float NULL, " _
                     & "[Money] nvarchar (25) NULL, " _
                     & "[RMoney] nvarchar (10) NULL, " _
                     & "[SolM] float NULL)"
                ' The statement declares 60 columns in all: 52 amounts, plus Number, Code, Name,
                ' CodeR and NoName ahead of them and Money, RMoney and SolM after.
                dbTemp.Execute(gStr)
            Case 6
                ' Layout 3 with Moving added.
                gStr = "CREATE TABLE [" & TableName & "] (" _
                     & "[Number] int NULL, " _
                     & "[Code] nvarchar (9) NULL, " _
                     & "[Name] nvarchar (50) NULL, " _
                     & "[CodeR] nvarchar (9) NULL, " _
                     & "[NoName] bit NOT NULL, " _
                     & "[Maden] float NULL, " _
                     & "[Daen] float NULL, " _
                     & "[RMaden] float NULL, " _
                     & "[RDaen] float NULL, " _
                     & "[Money] nvarchar (25) NULL, " _
                     & "[RMoney] nvarchar (10) NULL, " _
                     & "[SolM] float NULL, " _
                     & "[Moving] int NULL)"
                ' Moving is int, and apart from Number it is the only integer column across
                ' layouts 3 to 6.
                dbTemp.Execute(gStr)
        End Select
    End Sub

    ''' <summary>
    ''' Adds a blank row to [Temp] in the scratch database and returns that row's Number as text; 17
    ''' comes back as "17". Nothing here assigns Number, so the value has to come from the scratch
    ''' table itself. Each call leaves one row behind, and nothing here removes it. Under On Error
    ''' Resume Next, a failure before the Number is read leaves the function at its default,
    ''' Nothing.
    ''' </summary>
    Function Get_TableName() As String
        On Error Resume Next
        ' RstTemp is local and created anew on each call, so no cursor position carries from one
        ' call to the next.
        Dim RstTemp As New ADODB.Recordset
        ' AddNew and Update need the recordset opened by Open_Rec to allow changes. If it does
        ' not, both calls fail without notice.
        Open_Rec(dbTemp, RstTemp, "Select * From [Temp]")
        ' AddNew starts a row with every field unset, and nothing is assigned before Update. Each
        ' column of the stored row therefore holds whatever the scratch table supplies by default,
        ' which for a plain nullable column is NULL.
        RstTemp.AddNew()
        ' Update writes the blank row to [Temp]. The SELECT has no WHERE, so the table grows by
        ' one row per call and the recordset opened on each later call spans every earlier row as
        ' well.
        RstTemp.Update()
        ' The number read comes from the last row in recordset order, and the SELECT sets no
        ' order. The row just added must therefore be the one placed last. If AddNew or Update
        ' failed quietly, the last existing row's Number is returned instead.
        RstTemp.MoveLast()
        ' The field value is an Object converted to String on assignment, so a Number of 17
        ' becomes "17". If the field holds DBNull, the conversion raises an error, Resume Next
        ' skips the assignment, and the result stays unset.
        Get_TableName = RstTemp.Fields("Number").Value
        ' Close runs even when an earlier step failed. If the recordset was never opened, Close
        ' raises an error of its own, which Resume Next also passes over.
        RstTemp.Close()
    End Function

End Module
