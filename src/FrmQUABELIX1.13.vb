Imports MySql.Data.MySqlClient
Imports Analog.Analog
Partial Public Class FrmQUABELIX1
    Inherits System.Windows.Forms.Form

#Region "Bank_Shunt"

    Private Sub GroupBox3_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles GroupBox3.MouseDoubleClick
        On Error Resume Next
        With New FrmKey

            .Text1.MaxLength = 25
            If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

                If .Text1.Text = "" Then Exit Sub
                Read_To_DataSet("SELECT * FROM [ACC_B] Where [Code] = '" & .Text1.Text.Replace("'", "''") & "' Or [Identity] = '" & .Text1.Text.Replace("'", "''") & "'", "ACC_B", DS)
                If DS.Tables("ACC_B").Rows.Count > 0 Then
                    Pay = DS.Tables("ACC_B").Rows(0)("Number").ToString
                    Discount = Val(DS.Tables("ACC_B").Rows(0)("KindR").ToString)
                    GroupBox3.Text = DS.Tables("ACC_B").Rows(0)("Name").ToString
                Else
                    Pay = 0
                    Discount = 0
                    SolH.Text = 0
                    GroupBox3.Text = " VIP "
                End If
                DS.Tables("ACC_B").Clear()
                SumNumbers()
            End If

        End With

    End Sub
#End Region
#Region "x"
    Private Sub GroupBox1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles GroupBox1.MouseDoubleClick
        With New FrmZNA1

            .ShowDialog(Me)

            For j As Integer = 0 To GroupList.Count - 1
                GroupList(j).Dispose()
            Next
            GroupList.Clear()
            Read_Main_Groups()

        End With
    End Sub
#End Region
End Class
