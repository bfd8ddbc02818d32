''' <summary>
''' Reads a user's rights and options for FrmPassA and FrmPassE. The user's rows in Users,
''' Constants, Others and Emp_Users share the user's Number.
''' </summary>
Module MdlUsers

    ''' <summary>
    ''' Makes user Number the signed-in user: Users gives the name and rights (Code is
    ''' Users_CheckL(0), the owner flag, and U1..U169 the rest), Constants the options Check0..39
    ''' and defaults, Others the printers and photo folder, Emp_Users the POS rights U1..U100.
    ''' </summary>
    Public Sub Read_Users_Data(ByVal Number As Long)
        Dim DS As New DataSet
        Dim I As Integer

        Read_To_DataSet("SELECT * FROM [Users] Where [Number] = " & Number, "Users", DS)
        Read_To_DataSet("SELECT * FROM [Constants] Where [Number] = " & Number, "Constants", DS)
        Read_To_DataSet("SELECT * FROM [Others] Where [Number] = " & Number, "Others", DS)
        Read_To_DataSet("SELECT * FROM [Emp_Users] Where [Number] = " & Number, "Emp_Users", DS)
        Read_To_DataSet("SELECT * FROM [ACC_Y] Order By [Number]", "ACC_Y", DS)

        Users_Number = Number
        With DS.Tables("Users").Rows(0)
            Users_UserName = .Item("UserName").ToString
            Users_CheckL(0) = To_Boolean(.Item("Code"))
            For I = 1 To 169
                Users_CheckL(I) = To_Boolean(.Item("U" & I))
            Next
        End With

        If DS.Tables("Constants").Rows.Count > 0 Then
            With DS.Tables("Constants").Rows(0)
                For I = 0 To 39
                    Users_Check(I) = To_Boolean(.Item("Check" & I))
                Next
                Users_Kind = .Item("Kind").ToString
                Users_Group = .Item("SGroup").ToString
                Users_Stock = .Item("Stock").ToString
                Users_Digits = Val(.Item("Digits").ToString)
                Users_SalePrice = .Item("SalePrice").ToString
                Users_SalePriceE = To_English(Users_SalePrice)
                ' The SalePriceE column holds the default currency (Money1 on the constants screen).
                Users_Money1 = .Item("SalePriceE").ToString
                Users_Code3 = .Item("Code3").ToString
                Users_Name3 = .Item("Name3").ToString
                Users_NumCode3 = Val(.Item("NumCode3").ToString)
                Users_Code13 = .Item("Code13").ToString
                Users_Name13 = .Item("Name13").ToString
                Users_Title1 = .Item("Title1").ToString
            End With
        End If

        ' Symbol and rate of the default currency.
        For Each Row As DataRow In DS.Tables("ACC_Y").Rows
            If Row("Money").ToString = Users_Money1 Then
                Users_RmzMoney1 = Row("RMoney").ToString
                Users_SolM1 = Val(Row("SolM").ToString)
                Exit For
            End If
        Next

        If DS.Tables("Others").Rows.Count > 0 Then
            With DS.Tables("Others").Rows(0)
                Users_Text01 = .Item("Text01").ToString
                Users_Text02 = .Item("Text02").ToString
                Users_Text03 = .Item("Text03").ToString
                Users_Text04 = .Item("Text04").ToString
            End With
        End If

        If DS.Tables("Emp_Users").Rows.Count > 0 Then
            With DS.Tables("Emp_Users").Rows(0)
                For I = 1 To 100
                    Users_EmpChk(I) = To_Boolean(.Item("U" & I))
                Next
            End With
        End If
    End Sub

    ''' <summary>
    ''' The value of user Number's Constants flag SField (such as "Check20"); False when the row or
    ''' the value is missing.
    ''' </summary>
    Public Function Read_Users_Check(ByVal Number As Long, ByVal SField As String) As Boolean
        Dim DS As New DataSet
        Read_To_DataSet("SELECT * FROM [Constants] Where [Number] = " & Number, "Constants", DS)
        If DS.Tables("Constants").Rows.Count = 0 Then Return False
        Return To_Boolean(DS.Tables("Constants").Rows(0)(SField))
    End Function

    ''' <summary>A flag column read back as Boolean; on MySQL the flags may hold NULL.</summary>
    Private Function To_Boolean(ByVal X As Object) As Boolean
        If IsDBNull(X) Then Return False
        Return CBool(X)
    End Function

End Module
