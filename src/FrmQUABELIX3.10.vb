Imports System.Drawing.Printing


Partial Public Class FrmQUABELIX3
    Inherits System.Windows.Forms.Form


    Private Sub PrintPageHandler5(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' On Error Resume Next skips any statement that throws and carries on with the next one. A
        ' failed query or a bad grid cell leaves a gap on the slip rather than stopping the print.
        On Error Resume Next

        Dim FAt As Integer = 0
        Dim Font08 As New Font("Tahoma", 8)
        Dim Font08B As New Font("Tahoma", 8, FontStyle.Bold)
        Dim Font14B As New Font("Tahoma", 14, FontStyle.Bold)
        Dim Font10B As New Font("Tahoma", 10, FontStyle.Bold)
        '-----------------
        Dim objformat As New StringFormat
        objformat.Alignment = StringAlignment.Center
        objformat.LineAlignment = StringAlignment.Center
        objformat.Trimming = StringTrimming.EllipsisCharacter
        ' With DirectionRightToLeft set, Near aligns text to the right edge of a rectangle and Far
        ' to the left. The Near/Far choices below depend on this.
        objformat.FormatFlags = StringFormatFlags.DirectionRightToLeft
        '-----------------


        If System.IO.File.Exists(Application.StartupPath & "\Logo.Png") Then
            ' The logo sits at y 5 and is 100 high, so text starts at 110 (5 + 100 + 5 gap). The
            ' file is loaded again on every page print.
            e.Graphics.DrawImage(Bitmap.FromFile(Application.StartupPath & "\Logo.Png"), 70, 5, 135, 100)
            i = 110
        Else
            i = 10
        End If

        objformat.Alignment = StringAlignment.Center

        ' The large shop name in header 0 is printed only in place of the logo. i = 10 means no
        ' logo was drawn.
        If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), Font14B, Brushes.Black, New RectangleF(5, i, 265, 20), objformat)
            i += 20
        End If

        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), Font08, Brushes.Black, New RectangleF(5, i, 265, 15), objformat)
            i += 15
        End If

        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), Font08, Brushes.Black, New RectangleF(5, i, 265, 15), objformat)
            i += 15
        End If

        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), Font08, Brushes.Black, New RectangleF(5, i, 265, 15), objformat)
            i += 15
        End If

        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), Font08, Brushes.Black, New RectangleF(5, i, 265, 15), objformat)
            i += 15
        End If

        If CheckL16.Checked = True Then
            e.Graphics.DrawString("*** طلب توصيل ***", Font14B, Brushes.Black, New RectangleF(5, i, 265, 30), objformat)
            i += 30
        End If

        '-----------------
        objformat.Alignment = StringAlignment.Far


        i += 10
        ' With Far alignment the order number is placed against x 40. Each payment label below
        ' gets its own x so it sits beside the number. Any other PayE prints no label.
        e.Graphics.DrawString("رقم : " & PayTime.Text, Font14B, Brushes.Black, 40, i, objformat)

        If PayE = "Cash" Then
            e.Graphics.DrawString("(نقداً)", Font08, Brushes.Black, 220, i, objformat)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(بطاقة إئتمان)", Font08, Brushes.Black, 180, i, objformat)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(على الحساب)", Font08, Brushes.Black, 175, i, objformat)
        End If


        ' This 1-high rectangle draws the rule line under the order number.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 1))

        objformat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("الزبون : " & Customer.Text, Font08B, Brushes.Black, New RectangleF(5, i + 20, 260, 30), objformat)
        ' The 50 covers the 20-high number row plus the 30-high customer box.
        i += 50

        ' The note, when present, takes the place of the address line. The address is looked up
        ' only when the note is empty.
        gStr = Note.Text

        ' Debit (on account) orders take the address from ACC_A by SCode. Others take it from
        ' ACC_B by CCode, but only when NCustomer is nonzero.
        If PayE = "Debit" And gStr = "" Then
            '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^
            Select Case DatabaseType
                Case 0
                    ' Type 0 compares NoName with the text 'False', while types 1 and 2 use a
                    ' boolean literal. Quotes in the code are doubled before it goes into the
                    ' query.
                    Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "' And [NoName] = 'False'", "ACC_A", DS)
                Case 1, 2
                    Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "' And [NoName] = False", "ACC_A", DS)
            End Select
            '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^

            If DS.Tables("ACC_A").Rows.Count > 0 Then
                ' Non-empty parts are joined with " / " and empty ones are dropped. Example: Addr3
                ' "A", Addr4 empty, Addr6 "C", Phone3 "P" gives "A / C / P".
                gStr = DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString
                If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString <> "" Then
                    gStr = DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString
                End If
                '--------------
                If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Addr6").ToString <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr6").ToString
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Addr6").ToString <> "" Then
                    gStr = DS.Tables("ACC_A").Rows(0).Item("Addr6").ToString
                End If
                '--------------
                If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString <> "" Then
                    gStr = DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString
                End If

            End If
            '^^^^^^^^^^^^^^^^^^^
            DS.Clear()
            '^^^^^^^^^^^^^^^^^^^
        Else
            If NCustomer <> 0 And gStr = "" Then
                '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^
                Select Case DatabaseType
                    Case 0
                        Call Read_To_DataSet("SELECT * FROM [ACC_B] Where [Code] = '" & Replace(CCode, "'", "''") & "' And [NoName] = 'False'", "ACC_B", DS)
                    Case 1, 2
                        Call Read_To_DataSet("SELECT * FROM [ACC_B] Where [Code] = '" & Replace(CCode, "'", "''") & "' And [NoName] = False", "ACC_B", DS)
                End Select
                '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^

                If DS.Tables("ACC_B").Rows.Count > 0 Then
                    ' This is the same join as above, but ACC_B also includes Addr5.
                    gStr = DS.Tables("ACC_B").Rows(0).Item("Addr3").ToString
                    If gStr <> "" And DS.Tables("ACC_B").Rows(0).Item("Addr4").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0).Item("Addr4").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0).Item("Addr4").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0).Item("Addr4").ToString
                    End If
                    '--------
                    If gStr <> "" And DS.Tables("ACC_B").Rows(0).Item("Addr5").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0).Item("Addr5").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0).Item("Addr5").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0).Item("Addr5").ToString
                    End If
                    '--------
                    If gStr <> "" And DS.Tables("ACC_B").Rows(0).Item("Addr6").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0).Item("Addr6").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0).Item("Addr6").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0).Item("Addr6").ToString
                    End If
                    '--------
                    If gStr <> "" And DS.Tables("ACC_B").Rows(0).Item("Phone3").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0).Item("Phone3").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0).Item("Phone3").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0).Item("Phone3").ToString
                    End If

                End If

                '^^^^^^^^^^^^^^^^^^^
                DS.Clear()
                '^^^^^^^^^^^^^^^^^^^
            End If


        End If


        If gStr <> "" Then
            objformat.Alignment = StringAlignment.Center
            ' The 40-high box leaves room for the address to wrap onto two lines.
            e.Graphics.DrawString(gStr, Font08, Brushes.Black, New RectangleF(5, i, 265, 40), objformat)
            i += 40
        End If


        ' The columns span x 5 to 270: code 5–60, quantity 60–90, item 90–270. This matches the
        ' 265-wide text area used elsewhere.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 55, 20))
        objformat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الكود", Font08B, Brushes.Black, New RectangleF(5, i, 55, 20), objformat)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(60, i, 30, 20))
        objformat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("كمية", Font08B, Brushes.Black, New RectangleF(60, i, 30, 20), objformat)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(90, i, 180, 20))
        objformat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", Font08B, Brushes.Black, New RectangleF(90, i, 180, 20), objformat)
        i += 20

        Dim Y As Integer
        With DG1
            For Y = 0 To .RowCount - 1
                ' Rows with an empty code, such as the grid's blank new row, are not printed.
                If .Item(2, Y).Value <> "" Then

                    ' ^^^^^^^^^^^^^^^ لا تطبع الصنف المجانى ^^^^^^^^^^^^^^^^
                    If Val(.Item(10, Y).Value) = -1 And Val(.Item(12, Y).Value) = 0 Then
                    Else
                        ' ^^^^^^^^^^^^^^^ لا تطبع الصنف المجانى ^^^^^^^^^^^^^^^^

                        If Users_Check(27) = True Then
                            ' When Users_Check(27) is set, each row gets a second line under the
                            ' item name for NameE from Stock_A. Boxes are then 40 high, or 60 when
                            ' column 15 holds a note. Example: a row with a note advances i by 20
                            ' + 20 + 20 = 60.
                            If .Item(15, Y).Value <> "" Then
                                FAt = 60
                            Else
                                FAt = 40
                            End If

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 55, FAt))
                            objformat.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(2, Y).Value, Font08, Brushes.Black, New RectangleF(5, i, 55, FAt), objformat)

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(60, i, 30, FAt))
                            objformat.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(8, Y).Value, Font08B, Brushes.Black, New RectangleF(60, i, 30, FAt), objformat)

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(90, i, 180, FAt))
                            objformat.Alignment = StringAlignment.Near
                            ' The item name is kept to the first 20-high line so the lines below
                            ' stay free for NameE and the note.
                            e.Graphics.DrawString(.Item(3, Y).Value, Font08, Brushes.Black, New RectangleF(90, i, 180, 20), objformat)
                            '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^
                            Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, Y).Value), "'", "''") & "'", "Stock_A", DS)
                            '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^
                            If DS.Tables("Stock_A").Rows.Count > 0 Then
                                objformat.Alignment = StringAlignment.Far
                                ' Far puts the NameE line against the left edge of the item
                                ' column.
                                e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0).Item("NameE").ToString, Font08, Brushes.Black, New RectangleF(90, i + 20, 180, 20), objformat)
                            End If
                            '^^^^^^^^^^^^^^^^^^^
                            DS.Clear()
                            '^^^^^^^^^^^^^^^^^^^
                            i += 20
                            ' i has already moved down one line here, so i + 20 places the note on
                            ' the third line.
                            If .Item(15, Y).Value <> "" Then
                                objformat.Alignment = StringAlignment.Near
                                e.Graphics.DrawString(.Item(15, Y).Value, Font08, Brushes.Black, New RectangleF(90, i + 20, 180, 20), objformat)
                                i += 20
                            End If
                        Else

                            ' Without the second name, boxes are 20 high, or 40 with a note, and
                            ' the note goes on the second line.
                            If .Item(15, Y).Value <> "" Then
                                FAt = 40
                            Else
                                FAt = 20
                            End If

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 55, FAt))
                            objformat.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(2, Y).Value, Font08, Brushes.Black, New RectangleF(5, i, 55, FAt), objformat)

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(60, i, 30, FAt))
                            objformat.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(8, Y).Value, Font08B, Brushes.Black, New RectangleF(60, i, 30, FAt), objformat)

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(90, i, 180, FAt))
                            objformat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, Y).Value, Font08, Brushes.Black, New RectangleF(90, i, 180, 20), objformat)

                            If .Item(15, Y).Value <> "" Then
                                objformat.Alignment = StringAlignment.Near
                                e.Graphics.DrawString(.Item(15, Y).Value, Font08, Brushes.Black, New RectangleF(90, i + 20, 180, 20), objformat)
                                i += 20
                            End If
                        End If
                        ' This closing step brings the total advance for the row to its box height
                        ' FAt.
                        i += 20

                    End If



                End If

            Next
        End With
        '-----------------
        If NumRec <> 0 Then
            ' التحقق من عدد نسخ ////////////////////////////////////////////////
            CPay = CPay + 1
            ' The copy count is raised and saved to Stock_F each time this page is printed, but
            ' only when NumRec is nonzero. Every PrintPage call, including a preview render,
            ' raises it.
            Call Data_UpDate("Stock_F", "[CPay] = " & CPay, " Where [Number] = " & NumRec)
        End If

        '-----------------
        objformat.Alignment = StringAlignment.Near
        ' When NumRec is 0, CPay is printed as it stands without being raised.
        e.Graphics.DrawString("طلب " & CPay & " نسخة", Font08B, Brushes.Black, New RectangleF(5, i, 265, 20), objformat)
        objformat.Alignment = StringAlignment.Center
        ' The date and time are taken at print time, not from the order.
        gStr = Microsoft.VisualBasic.Now.ToShortDateString & " " & Microsoft.VisualBasic.Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, Font08B, Brushes.Black, New RectangleF(5, i + 20, 265, 20), objformat)
        i += 40
        '-----------------
        If Me.Note.Text.Trim <> "" Then
            objformat.Alignment = StringAlignment.Center
            ' The note prints here as well, even when it already stood in for the address above.
            e.Graphics.DrawString(Me.Note.Text, Font08, Brushes.Black, New RectangleF(5, i, 265, 40), objformat)
            i += 40
        End If

        objformat.Alignment = StringAlignment.Center
        For Y = 0 To 4
            If Users_ACC_T_Users_Footer(Y) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(Y), Font08, Brushes.Black, New RectangleF(5, i, 265, 15), objformat)
                i += 15
            End If
        Next


        ' The whole slip is drawn on a single page.
        e.HasMorePages = False

    End Sub

End Class
