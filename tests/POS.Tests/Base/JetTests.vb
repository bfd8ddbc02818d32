Imports POS

''' <summary>
''' The settings and work files through the Jet and ADO stand-ins (issue "Jet and ADO stand-ins"):
''' the program's own connections, SQL and routines, on the files the build makes.
''' </summary>
Public Class JetTests
    <Fact>
    Public Sub ToolbarRowsAreReadFromDataBaseMdb()
        Assert.True(Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb"))
        ' The program's connection is the stand-in, never Mono's OleDb.
        Assert.Same(GetType(FrmMain).Assembly, Cn.GetType().Assembly)
        Cmd.CommandText = "Select * From [Tools] Order By [Serial_Number]"
        Cmd.Connection = Cn
        DR = Cmd.ExecuteReader
        Dim Names As New List(Of String)
        While DR.Read()
            Names.Add(DR("Tool_Name"))
        End While
        DR.Close()
        CLose_DataBaseAccess(Cn)
        Assert.Equal({"ToolF2", "ToolI1", "ToolI2", "ToolI3", "ToolS1", "ToolS31", "ToolS32", "ToolS33", "ToolExit"}, Names)
    End Sub

    <Fact>
    Public Sub FilesRowIsWrittenAndReadWithParameters()
        Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        Cmd.Connection = Cn
        Cmd.CommandText = "INSERT INTO [Files] ([DataName], [FileName], [Type], [SType]) VALUES (?, ?, ?, ?)"
        Cmd.Parameters.Clear()
        Cmd.Parameters.AddWithValue("@DataName", "Jet test")
        Cmd.Parameters.AddWithValue("@FileName", "JETTEST")
        Cmd.Parameters.AddWithValue("@Type", False)
        Cmd.Parameters.AddWithValue("@SType", 2)
        Cmd.ExecuteNonQuery()
        Cmd.Parameters.Clear()
        Cmd.CommandText = "Select * From [Files] Where [FileName] = ? And [Type] = False"
        Cmd.Parameters.AddWithValue("@FileName", "JETTEST")
        DR = Cmd.ExecuteReader
        Assert.True(DR.Read())
        Assert.Equal("Jet test", DR("DataName"))
        DR.Close()
        Cmd.CommandText = "Delete From [Files] Where [FileName] = ?"
        Cmd.ExecuteNonQuery()
        Cmd.Parameters.Clear()
        CLose_DataBaseAccess(Cn)
    End Sub

    <Fact>
    Public Sub ScratchTableInTempMdbIsFilledAndCopiedIntoReportMdb()
        If dbTemp.State = ADODB.ObjectStateEnum.adStateOpen Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")
        Dim TTi As String = Get_TableName()
        Assert.False(String.IsNullOrEmpty(TTi))
        Create_Tables(TTi, 1)
        Dim Rs As New ADODB.Recordset
        Open_Rec(dbTemp, Rs, "Select * From [" & TTi & "]")
        For I = 1 To 2
            Rs.AddNew()
            Rs.Fields("Number").Value = I
            Rs.Fields("NameI").Value = "Item " & I
            Rs.Fields("Date").Value = Today
            Rs.Fields("QtyIn").Value = I * 1.5
            Rs.Update()
        Next
        Rs.Close()
        dbTemp.Close()
        ' As the statements' report button does: Report.mdb is emptied, then filled from Temp.mdb.
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb")
        dbTemp.Execute("Delete * From FrmIN24")
        dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")
        dbTemp.Execute("INSERT INTO FrmIN24 IN '" & Application.StartupPath & "\Report\Report.mdb' SELECT * FROM [" & TTi & "] Where [Number] > 0 Order By [Number]")
        dbTemp.Execute("Drop table [" & TTi & "]")
        dbTemp.Close()

        Open_DatabaseAccess(Cn, Application.StartupPath & "\Report\Report.mdb")
        Cmd.Connection = Cn
        Cmd.CommandText = "SELECT * FROM [FrmIN24] Order By [Number]"
        Dim T As New DataTable
        T.Load(Cmd.ExecuteReader)
        CLose_DataBaseAccess(Cn)
        Assert.Equal(2, T.Rows.Count)
        Assert.Equal("Item 2", T.Rows(1)("NameI"))
        Assert.Equal(3.0, CDbl(T.Rows(1)("QtyIn")))
    End Sub

    <Fact>
    Public Sub JetEngineCompactsAFile()
        Dim Target = IO.Path.Combine(Application.StartupPath, "Temp", "Compact_test.mdb")
        If IO.File.Exists(Target) Then IO.File.Delete(Target)
        Dim xCompact As Object = CreateObject("JRO.JetEngine")
        xCompact.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\DataBase.Mdb", "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Target)
        Open_DatabaseAccess(Cn, Target)
        Cmd.Connection = Cn
        Cmd.CommandText = "Select Count(*) From [Tools]"
        Assert.Equal(9, CInt(Cmd.ExecuteScalar()))
        CLose_DataBaseAccess(Cn)
        IO.File.Delete(Target)
    End Sub
End Class
