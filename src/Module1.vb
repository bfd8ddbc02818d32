''' <summary>
''' Column layouts of the list screens, kept in the List table of the company database.
''' </summary>
Module Module1

    ''' <summary>
    ''' Appends the columns of screen Table_Number (English screens are numbered 100 above their
    ''' Arabic twins) in Serial_Number order: field name, the two captions and the width ("0"
    ''' hides the column). STable becomes the field list for the SELECT, written for the open
    ''' engine.
    ''' </summary>
    Public Sub Read_Records(ByRef STable As String, ByVal Field_List As ListBox, ByVal Caption1_List As ListBox, ByVal Caption2_List As ListBox, ByVal Width_List As ListBox, ByVal Table_Number As Integer)
        Dim DS As New DataSet
        Read_To_DataSet("SELECT * FROM [List] WHERE [Table_Number] = @P0 ORDER BY [Serial_Number]", "List", DS, Table_Number)
        STable = ""
        Dim SField As String
        Dim I As Integer
        For Each R As DataRow In DS.Tables("List").Rows
            SField = R("Field_Name").ToString
            I = InStrRev(SField, " AS ", -1, CompareMethod.Text)
            If STable <> "" Then STable &= ", "
            If I > 0 Then
                ' A calculated field "expression AS Alias" goes into the SELECT as written; its column is the alias.
                STable &= SField
                Field_List.Items.Add(Trim(Mid(SField, I + 4)))
            Else
                STable &= "[" & SField & "]"
                Field_List.Items.Add(SField)
            End If
            Caption1_List.Items.Add(R("Field_Caption1").ToString)
            Caption2_List.Items.Add(R("Field_Caption2").ToString)
            Width_List.Items.Add(Val(R("Field_Width").ToString).ToString)
        Next
        If DatabaseType = 2 Then STable = Replace_MySql(STable)
    End Sub

End Module
