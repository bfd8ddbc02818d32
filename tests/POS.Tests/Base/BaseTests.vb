Imports POS

''' <summary>The shared modules on MariaDB (issue "Build, CI, tests and the shared modules").</summary>
Public Class BaseTests
    <Fact>
    Public Sub CreateTablesDataBuildsEveryTableAndView()
        Using C As New Company(1, signIn:=False)
            Dim Kinds = C.Query("SELECT TABLE_TYPE, COUNT(*) FROM information_schema.TABLES Where TABLE_SCHEMA = '" & C.File & "' Group By TABLE_TYPE")
            Dim Count = Kinds.Rows.Cast(Of DataRow).ToDictionary(Function(R) CStr(R(0)), Function(R) CInt(R(1)))
            Assert.Equal(36, Count("BASE TABLE"))
            Assert.Equal(6, Count("VIEW"))
        End Using
    End Sub

    <Fact>
    Public Sub RowGoesInChangesAndGoesOutThroughTheDataHelpers()
        Using C As New Company(1)
            Data_Insert("Phones", "[Code], [FirstName]", "'7', 'Sami'")
            Data_UpDate("Phones", "[FirstName] = 'Samir'", " Where [Code] = '7'")
            Dim DS As New DataSet
            Read_To_DataSet("SELECT * FROM [Phones] Where [Code] = '7'", "Phones", DS)
            Assert.Equal("Samir", DS.Tables("Phones").Rows(0)("FirstName"))
            Data_Delete("Phones", " Where [Code] = '7'")
            Assert.Equal(0L, C.Scalar("SELECT COUNT(*) FROM Phones"))
        End Using
    End Sub

    <Fact>
    Public Sub ScreenSqlRunsOnMariaDbThroughReplaceMySql()
        Using C As New Company(1)
            ' Brackets, a quoted flag on a TINYINT column and the Stock_F_G view, as the screens send them.
            Data_Insert("Stock_F", "[NumB], [CodeInv], [Audit], [SP], [Send]", "1, 9, " & Change_To_String(False) & ", " & Change_To_String(False) & ", " & Change_To_String(True))
            Dim DS As New DataSet
            Read_To_DataSet("SELECT [NumB] FROM [Stock_F] Where [SP] = 'False' And [Send] = 'True'", "Stock_F", DS)
            Read_To_DataSet("SELECT * FROM [Stock_F_G] Where [Gather] = 'False'", "Stock_F_G", DS)
            Assert.Equal(1L, DS.Tables("Stock_F").Rows(0)("NumB"))
            Assert.Equal(0, DS.Tables("Stock_F_G").Rows.Count)
        End Using
    End Sub
End Class
