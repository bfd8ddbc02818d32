Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports System.Data.SQLite
Imports System.Drawing.Printing

Partial Public Class FrmSNE3
    Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Draws the whole ticket on one page. The form field i is the running vertical offset, in
        ''' page units, from the top.
        ''' </summary>
        Private Sub PrintPageHandler5(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

            ' A statement that throws is skipped and drawing goes on, so a failed read or an odd
            ' grid value leaves a gap instead of stopping the print.
            On Error Resume Next

            Dim PrntFont, PrntFont1, GFont As Font

            PrntFont = New Font("Tahoma", 8)
            PrntFont1 = New Font("Tahoma", 8, FontStyle.Bold)
            GFont = New Font("Tahoma", 14, FontStyle.Bold)

            Dim format = New StringFormat
            format.Alignment = StringAlignment.Center
            format.LineAlignment = StringAlignment.Center
            format.Trimming = StringTrimming.EllipsisCharacter

            If IO.File.Exists(Application.StartupPath & "\Logo.Png") Then
                e.Graphics.DrawImage(Image.FromFile(Application.StartupPath & "\Logo.Png"), 70, 5, 135, 100)
                ' The logo is drawn 100 high from y 5, so text starts just below it at 110.
                i = 110

            Else
                i = 10

            End If

            format.Alignment = StringAlignment.Center

            If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then
                e.Graphics.DrawString(Users_ACC_T_Users_Header(0), GFont, Brushes.Black, New RectangleF(5, i, 265, 20), format)
                i = i + 20
            End If

            If Users_ACC_T_Users_Header(1) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Header(1), PrntFont, Brushes.Black, New RectangleF(5, i, 265, 15), format)
                i = i + 15
            End If

            If Users_ACC_T_Users_Header(2) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Header(2), PrntFont, Brushes.Black, New RectangleF(5, i, 265, 15), format)
                i = i + 15
            End If

            If Users_ACC_T_Users_Header(3) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Header(3), PrntFont, Brushes.Black, New RectangleF(5, i, 265, 15), format)
                i = i + 15
            End If

            If Users_ACC_T_Users_Header(4) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Header(4), PrntFont, Brushes.Black, New RectangleF(5, i, 265, 15), format)
                i = i + 15
            End If

            If CheckL16.Checked = True Then
                e.Graphics.DrawString("*** DELIVERY ***", GFont, Brushes.Black, New RectangleF(5, i, 265, 30), format)
                i = i + 30
            End If

            format.Alignment = StringAlignment.Near
            i = i + 10
            ' The number and the payment label share this baseline. i is only advanced at the
            ' later step by 50, which covers this line (20) and the customer line (30).
            e.Graphics.DrawString("No : " & PayTime.Text, GFont, Brushes.Black, 20, i, format)


            ' "Debit" prints as "(CREDIT)" and "Credit" as "(CREDIT CARD)". Any other PayE prints
            ' no label.
            If PayE = "Cash" Then
                e.Graphics.DrawString("(CASH)", PrntFont, Brushes.Black, 220, i, format)
            ElseIf PayE = "Credit" Then
                e.Graphics.DrawString("(CREDIT CARD)", PrntFont, Brushes.Black, 180, i, format)
            ElseIf PayE = "Debit" Then
                e.Graphics.DrawString("(CREDIT)", PrntFont, Brushes.Black, 200, i, format)
            End If

            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 1))

            e.Graphics.DrawString("Customer : " & Customer.Text, PrntFont1, Brushes.Black, New RectangleF(5, i + 20, 260, 30), format)

            i = i + 50

            ' A non-empty note is used as the address line, so neither account lookup runs. The
            ' note is printed again near the bottom.
            gStr = Note.Text

            ' "Debit" looks up the ACC_A account by SCode. Otherwise, when NCustomer is not 0, the
            ' ACC_B account is looked up by CCode. Non-empty fields are joined with " / ", for
            ' example Addr3 "", Addr4 "A", Phone3 "B" gives "A / B".
            If PayE = "Debit" And gStr = "" Then
                ' Type 0 compares NoName with the text 'False' and types 1 and 2 with a boolean
                ' literal. Any other type runs no query. Quotes in the code are doubled to keep it
                ' inside the SQL string.
                If DatabaseType = 0 Then
                    Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "' And [NoName] = 'False'", "ACC_A", DS)
                ElseIf DatabaseType = 1 Or DatabaseType = 2 Then
                    Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "' And [NoName] = False", "ACC_A", DS)
                End If

                If DS.Tables("ACC_A").Rows.Count > 0 Then
                    ' ACC_A uses Addr3, Addr4, Addr6 and Phone3. ACC_B also uses Addr5.
                    gStr = DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString

                    If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString <> "" Then
                        gStr = DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString
                    End If

                    If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Addr6").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr6").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Addr6").ToString <> "" Then
                        gStr = DS.Tables("ACC_A").Rows(0).Item("Addr6").ToString
                    End If

                    If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString <> "" Then
                        gStr = DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString
                    End If
                End If
                ' DS is shared by every read in this handler, so its rows are cleared after each
                ' use.
                DS.Clear()

            ElseIf NCustomer <> 0 And gStr = "" Then
                If DatabaseType = 0 Then
                    Read_To_DataSet("SELECT * FROM [ACC_B] Where [Code] = '" & Replace(CCode, "'", "''") & "' And [NoName] = 'False'", "ACC_B", DS)
                ElseIf DatabaseType = 1 Or DatabaseType = 2 Then
                    Read_To_DataSet("SELECT * FROM [ACC_B] Where [Code] = '" & Replace(CCode, "'", "''") & "' And [NoName] = False", "ACC_B", DS)
                End If

                If DS.Tables("ACC_B").Rows.Count > 0 Then
                    gStr = DS.Tables("ACC_B").Rows(0).Item("Addr3").ToString

                    If gStr <> "" And DS.Tables("ACC_B").Rows(0).Item("Addr4").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0).Item("Addr4").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0).Item("Addr4").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0).Item("Addr4").ToString
                    End If

                    If gStr <> "" And DS.Tables("ACC_B").Rows(0).Item("Addr5").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0).Item("Addr5").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0).Item("Addr5").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0).Item("Addr5").ToString
                    End If

                    If gStr <> "" And DS.Tables("ACC_B").Rows(0).Item("Addr6").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0).Item("Addr6").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0).Item("Addr6").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0).Item("Addr6").ToString
                    End If

                    If gStr <> "" And DS.Tables("ACC_B").Rows(0).Item("Phone3").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0).Item("Phone3").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0).Item("Phone3").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0).Item("Phone3").ToString
                    End If
                End If
                DS.Clear()

            End If

            If gStr <> "" Then
                format.Alignment = StringAlignment.Center
                ' The address box is a fixed 40 high. Longer text is cut with an ellipsis by the
                ' format's trimming.
                e.Graphics.DrawString(gStr, PrntFont, Brushes.Black, New RectangleF(5, i, 265, 40), format)
                i = i + 40
            End If


            ' Columns are Description x 5 to 185, Qty 185 to 215 and Code 215 to 270, matching the
            ' 265-wide header area.
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 180, 20))

            format.Alignment = StringAlignment.Center

            e.Graphics.DrawString("Description", PrntFont1, Brushes.Black, New RectangleF(5, i, 180, 20), format)

            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(185, i, 30, 20))


            format.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Qty", PrntFont1, Brushes.Black, New RectangleF(185, i, 30, 20), format)

            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(215, i, 55, 20))


            format.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Code", PrntFont1, Brushes.Black, New RectangleF(215, i, 55, 20), format)

            i = i + 20

            Dim ii, j As Integer
            With DG1
                For ii = 0 To .RowCount - 1
                    ' Rows with an empty code in column 2 are not printed and add no height.
                    If .Item(2, ii).Value <> "" Then

                        ' Rows whose column 10 is -1 while column 12 is 0 are skipped.
                        If Val(.Item(10, ii).Value) = -1 And Val(.Item(12, ii).Value) = 0 Then
                            GoTo NextRec
                        End If

                        ' With this option each item gets a second line with the Stock_A NameE,
                        ' right-aligned. The row box is 40 high, or 60 when column 15 has text.
                        ' Without it the box is 20 or 40.
                        If Users_Check(27) = True Then

                            If .Item(15, ii).Value <> "" Then
                                j = 60
                            Else
                                j = 40
                            End If

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 180, j))
                            format.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, ii).Value, PrntFont, Brushes.Black, New RectangleF(5, i, 180, 20), format)

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(185, i, 30, j))

                            format.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(8, ii).Value, PrntFont1, Brushes.Black, New RectangleF(185, i, 30, j), format)

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(215, i, 55, j))

                            format.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(2, ii).Value, PrntFont1, Brushes.Black, New RectangleF(215, i, 55, j), format)
                            ' This runs one Stock_A query for each printed item.
                            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, ii).Value.ToString, "'", "''") & "'", "Stock_A", DS)
                            If DS.Tables("Stock_A").Rows.Count > 0 Then
                                format.Alignment = StringAlignment.Far
                                e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0).Item("NameE").ToString, PrntFont, Brushes.Black, New RectangleF(5, i + 20, 180, 20), format)
                            End If
                            DS.Clear()

                            ' i grows by 20 here, 20 more for the column 15 line, and 20 at the
                            ' end of the row, so the total equals j.
                            i = i + 20
                            If .Item(15, ii).Value <> "" Then
                                format.Alignment = StringAlignment.Near
                                e.Graphics.DrawString(.Item(15, ii).Value, PrntFont, Brushes.Black, New RectangleF(5, i + 20, 180, 20), format)
                                i = i + 20
                            End If
                        Else
                            If .Item(15, ii).Value <> "" Then
                                j = 40
                            Else
                                j = 20
                            End If

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 180, j))
                            format.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, ii).Value, PrntFont, Brushes.Black, New RectangleF(5, i, 180, 20), format)

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(185, i, 30, j))

                            format.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(8, ii).Value, PrntFont1, Brushes.Black, New RectangleF(185, i, 30, j), format)

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(215, i, 55, j))

                            format.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(2, ii).Value, PrntFont1, Brushes.Black, New RectangleF(215, i, 55, j), format)
                            If .Item(15, ii).Value <> "" Then
                                format.Alignment = StringAlignment.Near
                                e.Graphics.DrawString(.Item(15, ii).Value, PrntFont, Brushes.Black, New RectangleF(5, i + 20, 180, 20), format)
                                i = i + 20
                            End If
                        End If

                        i = i + 20
                    End If
NextRec:
                Next
            End With

            ' A saved order (NumRec not 0) counts each run of this handler as a copy and stores
            ' the new count in Stock_F. Starting from CPay 0, the first print reads "Order 1
            ' Copy". An unsaved order prints the current CPay without changing it.
            If NumRec <> 0 Then
                CPay = CPay + 1
                Data_UpDate("Stock_F", "[CPay] = " & CPay, " Where [Number] = " & NumRec)
            End If
            format.Alignment = StringAlignment.Near

            e.Graphics.DrawString("Order " & CPay & " Copy", PrntFont1, Brushes.Black, New RectangleF(5, i, 265, 20), format)

            format.Alignment = StringAlignment.Center
            ' Date and time use the current culture's short formats.
            gStr = DateTime.Now.ToShortDateString & " " & DateTime.Now.ToShortTimeString & " - " & Users_UserName
            e.Graphics.DrawString(gStr, PrntFont1, Brushes.Black, New RectangleF(5, i + 20, 265, 20), format)

            i = i + 40

            If Note.Text.Trim <> "" Then
                format.Alignment = StringAlignment.Center
                e.Graphics.DrawString(Note.Text, PrntFont, Brushes.Black, New RectangleF(5, i, 265, 40), format)
                i = i + 40
            End If

            format.Alignment = StringAlignment.Center
            For j = 0 To 4
                If Users_ACC_T_Users_Footer(j) <> "" Then
                    e.Graphics.DrawString(Users_ACC_T_Users_Footer(j), PrntFont, Brushes.Black, New RectangleF(5, i, 265, 15), format)
                    i = i + 15
                End If
            Next
            ' Everything is drawn on this single page. Content past the printable height is not
            ' carried to another page.
            e.HasMorePages = False

        End Sub
End Class
