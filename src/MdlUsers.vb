''' <summary>
''' Reads a user's rights for FrmPassA and FrmPassE. The user's rows in Users, Constants, Others
''' and Emp_Users share the user's Number.
''' </summary>
Module MdlUsers

    ''' <summary>
    ''' Makes user Number the signed-in user: Users gives the name and rights (Code is
    ''' Users_CheckL(0), the owner flag, and U1..U169 the rest) and Emp_Users the POS rights
    ''' U1..U100. The options in Constants and Others follow from Read_Constants, which reads the
    ''' rows numbered Users_Number.
    ''' </summary>
    Public Sub Read_Users_Data(ByVal Number As Long)
        Dim DS As New DataSet
        Dim I As Integer

        Read_To_DataSet("SELECT * FROM [Users] Where [Number] = @P0", "Users", DS, Number)
        Read_To_DataSet("SELECT * FROM [Emp_Users] Where [Number] = @P0", "Emp_Users", DS, Number)

        Users_Number = Number
        With DS.Tables("Users").Rows(0)
            Users_UserName = .Item("UserName").ToString
            Users_CheckL(0) = To_Boolean(.Item("Code"))
            For I = 1 To 169
                Users_CheckL(I) = To_Boolean(.Item("U" & I))
            Next
        End With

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
        Read_To_DataSet("SELECT * FROM [Constants] Where [Number] = @P0", "Constants", DS, Number)
        If DS.Tables("Constants").Rows.Count = 0 Then Return False
        Return To_Boolean(DS.Tables("Constants").Rows(0)(SField))
    End Function

    ''' <summary>A flag column read back as Boolean; on MySQL the flags may hold NULL.</summary>
    Private Function To_Boolean(ByVal X As Object) As Boolean
        If IsDBNull(X) Then Return False
        Return CBool(X)
    End Function

End Module
