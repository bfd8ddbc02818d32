Imports System.Drawing.Printing

Partial Public Class FrmSNE3
    Inherits System.Windows.Forms.Form

    Private Sub PrintPageHandler2(sender As Object, e As PrintPageEventArgs)
        ' Any failing draw, file read or database call is passed over and the rest of the receipt
        ' still prints.
        On Error Resume Next
        Dim TInt As Integer = 0
        Dim Dic As Double
        Dim Dis_H As Double
        Dim Dis_P As Double
        Dim tTT1 As Double
        Dim tTT2 As Double
        Dim i_pr As Integer
        Dim i_ft As Integer

        ' Set up fonts used for printing.

        Dim font_nrm As New Font("Tahoma", 8)
        Dim font_bld As New Font("Tahoma", 8, FontStyle.Bold)
        Dim font_max As New Font("Tahoma", 14, FontStyle.Bold)
        Dim font_mid As New Font("Tahoma", 12, FontStyle.Bold)

        ' Define some other drawing items we will need.
        Dim string_format As New StringFormat()

        string_format.Alignment = StringAlignment.Center
        string_format.LineAlignment = StringAlignment.Center
        ' Any text drawn into a rectangle that does not fit is cut with an ellipsis. This includes
        ' descriptions in the fixed 20-high cell.
        string_format.Trimming = StringTrimming.EllipsisCharacter

        If System.IO.File.Exists(Application.StartupPath & "\" & "Logo.Png") Then
            ' The 135-wide logo at x = 70 has its centre at 137.5, the same as the 5..270 print
            ' column.
            e.Graphics.DrawImage(Image.FromFile(Application.StartupPath & "\" & "Logo.Png"), 70, 5, 135, 100)
            i = 110
        Else
            i = 10
        End If

        ' Header(0) prints only when no logo was drawn (i is still 10). The logo takes its place.
        string_format.Alignment = StringAlignment.Center
        '-----= Comp Name =-----
        If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), font_max, Brushes.Black, New RectangleF(5, i, 265, 20), string_format)
            i = i + 20
        End If

        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), font_nrm, Brushes.Black, New RectangleF(5, i, 265, 15), string_format)
            i = i + 15
        End If
        '-----= Comp Sub Name =-----
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), font_nrm, Brushes.Black, New RectangleF(5, i, 265, 15), string_format)
            i = i + 15
        End If

        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), font_nrm, Brushes.Black, New RectangleF(5, i, 265, 15), string_format)
            i = i + 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), font_nrm, Brushes.Black, New RectangleF(5, i, 265, 15), string_format)
            i = i + 15
        End If
        If CheckL16.Checked = True Then
            e.Graphics.DrawString("*** DELIVERY ***", font_max, Brushes.Black, New RectangleF(5, i, 265, 30), string_format)
            i = i + 30
        End If
        string_format.Alignment = StringAlignment.Near
        i = i + 10

        ' LineAlignment stays Center, so text drawn at a point is centred vertically on y rather
        ' than hanging from it.
        e.Graphics.DrawString("No : " & PayTime.Text, font_max, Brushes.Black, 20, i, string_format)
        ' Debit is labelled "(CREDIT)" and Credit "(CREDIT CARD)". The x positions move left as
        ' the label gets longer.
        If PayE = "Cash" Then
            e.Graphics.DrawString("(CASH)", font_nrm, Brushes.Black, 220, i, string_format)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(CREDIT CARD)", font_nrm, Brushes.Black, 180, i, string_format)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(CREDIT)", font_nrm, Brushes.Black, 200, i, string_format)
        End If
        ' -----= Line =-----
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 1))
        e.Graphics.DrawString("Customer : " & Customer.Text, font_bld, Brushes.Black, New RectangleF(5, i + 20, 260, 30), string_format)
        i = i + 50
        ' A non-empty Note takes the place of the account address. Otherwise the address comes
        ' from ACC_A by SCode for Debit, or from ACC_B by CCode when NumCustomer is not 0. Blank
        ' fields are skipped and the rest joined with " / ". Example: Addr3 "", Addr4 "Main St",
        ' Phone3 "123" gives "Main St / 123". ACC_A reads no Addr5.
        gStr = Note.Text
        If PayE = "Debit" And gStr = "" Then

            ' Single quotes in the code are doubled to stay inside the SQL literal.
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "'", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                gStr = DS.Tables("ACC_A").Rows(0)("Addr3").ToString()
                If gStr <> "" And DS.Tables("ACC_A").Rows(0)("Addr4").ToString() <> "" Then
                    gStr &= " / " & DS.Tables("ACC_A").Rows(0)("Addr4").ToString()
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0)("Addr4").ToString() <> "" Then
                    gStr = DS.Tables("ACC_A").Rows(0)("Addr4").ToString()
                End If
                If gStr <> "" And DS.Tables("ACC_A").Rows(0)("Addr6").ToString() <> "" Then
                    gStr &= " / " & DS.Tables("ACC_A").Rows(0)("Addr6").ToString()
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0)("Addr6").ToString() <> "" Then
                    gStr = DS.Tables("ACC_A").Rows(0)("Addr6").ToString()
                End If
                If gStr <> "" And DS.Tables("ACC_A").Rows(0)("Phone3").ToString() <> "" Then
                    gStr &= " / " & DS.Tables("ACC_A").Rows(0)("Phone3").ToString()
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0)("Phone3").ToString() <> "" Then
                    gStr = DS.Tables("ACC_A").Rows(0)("Phone3").ToString()
                End If
            End If
            DS.Clear()
        Else
            If NCustomer <> 0 And gStr = "" Then

                Read_To_DataSet("SELECT * FROM [ACC_B] Where [Code] = '" & Replace(CCode, "'", "''") & "'", "ACC_B", DS)
                If DS.Tables("ACC_B").Rows.Count > 0 Then
                    gStr = DS.Tables("ACC_B").Rows(0)("Addr3").ToString()
                    If gStr <> "" And DS.Tables("ACC_B").Rows(0)("Addr4").ToString() <> "" Then
                        gStr &= " / " & DS.Tables("ACC_B").Rows(0)("Addr4").ToString()
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0)("Addr4").ToString() <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0)("Addr4").ToString()
                    End If

                    If gStr <> "" And DS.Tables("ACC_B").Rows(0)("Addr5").ToString() <> "" Then
                        gStr &= " / " & DS.Tables("ACC_B").Rows(0)("Addr5").ToString()
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0)("Addr5").ToString() <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0)("Addr5").ToString()
                    End If

                    If gStr <> "" And DS.Tables("ACC_B").Rows(0)("Addr6").ToString() <> "" Then
                        gStr &= " / " & DS.Tables("ACC_B").Rows(0)("Addr6").ToString()
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0)("Addr6").ToString() <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0)("Addr6").ToString()
                    End If

                    If gStr <> "" And DS.Tables("ACC_B").Rows(0)("Phone3").ToString() <> "" Then
                        gStr &= " / " & DS.Tables("ACC_B").Rows(0)("Phone3").ToString()
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0)("Phone3").ToString() <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0)("Phone3").ToString()
                    End If
                End If
                DS.Clear()
            End If
        End If
        ' The address or note gets a 40-high centred box. Longer text is trimmed.
        If gStr <> "" Then
            string_format.Alignment = StringAlignment.Center
            e.Graphics.DrawString(gStr, font_nrm, Brushes.Black, New RectangleF(5, i, 265, 40), string_format)
            i = i + 40
        End If
        ' Users_EmpChk(93) picks boxed cells for every column. Otherwise only horizontal rules are
        ' drawn. Columns run 5-145, 145-175, 175-220 and 220-270, together the 265 width of the
        ' rules.
        If Users_EmpChk(93) = False Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        End If
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 140, 20))
        string_format.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", font_bld, Brushes.Black, New RectangleF(5, i, 140, 20), string_format)
        ' -----= Line =-----
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i, 30, 20))
        string_format.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", font_bld, Brushes.Black, New RectangleF(145, i, 30, 20), string_format)
        ' -----= Line =-----
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, i, 45, 20))
        string_format.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Price", font_bld, Brushes.Black, New RectangleF(175, i, 45, 20), string_format)
        ' -----= Line =-----
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, 20))
        string_format.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Amount", font_bld, Brushes.Black, New RectangleF(220, i, 50, 20), string_format)
        ' -----= Line =-----
        i = i + 20
        If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        ' -----= Product loop =-----
        With DG1
            For i_pr = 0 To .RowCount - 1
                ' Rows with an empty column 2 are skipped, but the rule after the If is still
                ' drawn at the current i.
                If .Item(2, i_pr).Value <> "" Then
                    ' With Users_Check(20) the price is shown net of the column 10 percentage.
                    ' Example: 50 with 10 gives 45. It is rounded to Users_Digits and then shown
                    ' with two decimals.
                    If Users_Check(20) = True Then
                        tTT1 = Math.Round(Val(.Item(12, i_pr).Value) - (Val(.Item(12, i_pr).Value) * Val(.Item(10, i_pr).Value) / 100), Users_Digits)
                    Else
                        tTT1 = Math.Round(Val(.Item(12, i_pr).Value), Users_Digits)
                    End If
                    tTT2 = Math.Round(Val(.Item(13, i_pr).Value), Users_Digits)

                    ' A row with column 10 = -1 and column 12 = 0 draws nothing and leaves i
                    ' unchanged. Only the rule below it is drawn.
                    If Val(.Item(10, i_pr).Value) = -1 And Val(.Item(12, i_pr).Value) = 0 Then
                    Else
                        ' Two-line layout: cells are 40 high and column 18 goes right-aligned on
                        ' the second line of the description column. The extra 20 here plus the 20
                        ' after the If moves i by 40.
                        If Users_Check(27) = True Then
                            TInt = 40
                            '-----= draw Rectangle =-----
                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 140, TInt))
                            string_format.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, i_pr).Value, font_nrm, Brushes.Black, New RectangleF(5, i, 140, 20), string_format)
                            '-----= Qty =-----
                            '-----= draw Rectangle =-----
                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i, 30, TInt))
                            string_format.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(8, i_pr).Value, font_bld, Brushes.Black, New RectangleF(145, i, 30, TInt), string_format)
                            '-----= Price =-----
                            '-----= draw Rectangle =-----
                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, i, 45, TInt))
                            string_format.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(tTT1, "0.00"), font_nrm, Brushes.Black, New RectangleF(175, i, 45, TInt), string_format)
                            ' -----= Total =-----
                            '-----= draw Rectangle =-----
                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, TInt))
                            string_format.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(tTT2, "0.00"), font_nrm, Brushes.Black, New RectangleF(220, i, 50, TInt), string_format)
                            '-----= draw Rectangle =-----
                            If .Item(18, i_pr).Value <> "" Then
                                string_format.Alignment = StringAlignment.Far
                                e.Graphics.DrawString(.Item(18, i_pr).Value, font_nrm, Brushes.Black, New RectangleF(5, i + 20, 140, 20), string_format)
                            End If
                            i = i + 20
                        Else

                            TInt = 20
                            '-----= draw Rectangle =-----
                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 140, TInt))
                            string_format.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, i_pr).Value, font_nrm, Brushes.Black, New RectangleF(5, i, 140, 20), string_format)
                            '-----= Qty =-----
                            '-----= draw Rectangle =-----
                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i, 30, TInt))
                            string_format.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(8, i_pr).Value, font_bld, Brushes.Black, New RectangleF(145, i, 30, TInt), string_format)
                            '-----= Price =-----
                            '-----= draw Rectangle =-----
                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, i, 45, TInt))
                            string_format.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(tTT1, "0.00"), font_nrm, Brushes.Black, New RectangleF(175, i, 45, TInt), string_format)
                            ' -----= Total =-----
                            '-----= draw Rectangle =-----
                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, TInt))
                            string_format.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(tTT2, "0.00"), font_nrm, Brushes.Black, New RectangleF(220, i, 50, TInt), string_format)
                            '--------------------------------------------
                        End If

                        i = i + 20
                    End If
                End If

                If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))

            Next
        End With
        '-----= Footer =-----
        Dic = 0 : Dis_H = 0 : Dis_P = 0

        ' When Note6 is set, each of the three extra amounts is either a fixed NumDoc value or
        ' "n%" of (Total - SolH). Example: Total 200, SolH 20, NumDoc2 "5%" gives Dic = 9. An
        ' amount is used only when its Note label is also non-empty.
        If Users_ACC_T_Note6 <> "" Then
            If Users_ACC_T_Note2 <> "" And Users_ACC_T_NumDoc2 <> "" Then
                If Users_ACC_T_NumDoc2.IndexOf("%") = -1 Then
                    Dic = Val(Users_ACC_T_NumDoc2)
                Else
                    Dic = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc2.Replace("%", "")) / 100), Users_Digits)
                End If
            End If
            If Users_ACC_T_Note3 <> "" And Users_ACC_T_NumDoc3 <> "" Then
                If Users_ACC_T_NumDoc3.IndexOf("%") = -1 Then
                    Dis_H = Val(Users_ACC_T_NumDoc3)
                Else
                    Dis_H = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc3.Replace("%", "")) / 100), Users_Digits)
                End If
            End If
            If Users_ACC_T_Note4 <> "" And Users_ACC_T_NumDoc4 <> "" Then
                If Users_ACC_T_NumDoc4.IndexOf("%") = -1 Then
                    Dis_P = Val(Users_ACC_T_NumDoc4)
                Else
                    Dis_P = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc4.Replace("%", "")) / 100), Users_Digits)
                End If
            End If
        End If

        string_format.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Sub Total", font_bld, Brushes.Black, New RectangleF(5, i, 140, 20), string_format)
        string_format.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Val(Total.Text), "0.00"), font_bld, Brushes.Black, New RectangleF(145, i, 125, 20), string_format)

        ' The discount shown is SolH plus Payment, with a trailing "-". It prints only when
        ' non-zero and Users_Check(32) is on.
        tTT1 = Math.Round(Val(SolH.Text) + Payment, Users_Digits)
        If tTT1 <> 0 And Users_Check(32) = True Then
            i = i + 20
            string_format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Discount", font_bld, Brushes.Black, New RectangleF(5, i, 140, 20), string_format)
            string_format.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(tTT1, "0.00") & "-", font_bld, Brushes.Black, New RectangleF(145, i, 125, 20), string_format)
        End If
        If Users_ACC_T_Note6 = "" Then
            If Val(MVAT.Text) <> 0 Then
                i = i + 20
                string_format.Alignment = StringAlignment.Near
                e.Graphics.DrawString("VAT", font_bld, Brushes.Black, New RectangleF(5, i, 140, 20), string_format)

                gStr = Format(Val(MVAT.Text), "0.00")
                string_format.Alignment = StringAlignment.Far
                e.Graphics.DrawString(gStr, font_bld, Brushes.Black, New RectangleF(145, i, 125, 20), string_format)
            End If
        Else
            ' With Note6 set, the VAT row shows MVAT less the three amounts, which then follow on
            ' their own rows. Example: MVAT 30, Dic 9, Dis_H 5 prints VAT 16.00. A row whose value
            ' is zero is left out.
            If Val(MVAT.Text) - (Dic + Dis_H + Dis_P) <> 0 Then
                i = i + 20
                string_format.Alignment = StringAlignment.Near
                e.Graphics.DrawString("VAT", font_bld, Brushes.Black, New RectangleF(5, i, 140, 20), string_format)

                gStr = Format((Val(MVAT.Text) - (Dic + Dis_H + Dis_P)), "0.00")
                string_format.Alignment = StringAlignment.Far
                e.Graphics.DrawString(gStr, font_bld, Brushes.Black, New RectangleF(145, i, 125, 20), string_format)
            End If
            If Dic <> 0 Then
                i = i + 20
                string_format.Alignment = StringAlignment.Near
                e.Graphics.DrawString(Users_ACC_T_Note2, font_bld, Brushes.Black, New RectangleF(5, i, 140, 20), string_format)
                string_format.Alignment = StringAlignment.Far
                e.Graphics.DrawString(Format(Dic, "0.00"), font_bld, Brushes.Black, New RectangleF(145, i, 125, 20), string_format)
            End If
            If Dis_H <> 0 Then
                i = i + 20
                string_format.Alignment = StringAlignment.Near
                e.Graphics.DrawString(Users_ACC_T_Note3, font_bld, Brushes.Black, New RectangleF(5, i, 140, 20), string_format)
                string_format.Alignment = StringAlignment.Far
                e.Graphics.DrawString(Format(Dis_H, "0.00"), font_bld, Brushes.Black, New RectangleF(145, i, 125, 20), string_format)
            End If
            If Dis_P <> 0 Then
                i = i + 20
                string_format.Alignment = StringAlignment.Near
                e.Graphics.DrawString(Users_ACC_T_Note4, font_bld, Brushes.Black, New RectangleF(5, i, 140, 20), string_format)
                string_format.Alignment = StringAlignment.Far
                e.Graphics.DrawString(Format(Dis_P, "0.00"), font_bld, Brushes.Black, New RectangleF(145, i, 125, 20), string_format)
            End If
        End If

        If Val(SolOther.Text) <> 0 And Users_Check(32) = True Then
            i = i + 20
            string_format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Delivery", font_bld, Brushes.Black, New RectangleF(5, i, 140, 20), string_format)
            string_format.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(SolOther.Text), "0.00"), font_bld, Brushes.Black, New RectangleF(145, i, 125, 20), string_format)
        End If

        ' Balance and the payment rows use offsets from i rather than advancing i, so the offsets
        ' below must stay in step.
        string_format.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Balance", font_mid, Brushes.Black, New RectangleF(5, i + 20, 140, 20), string_format)
        string_format.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Val(SolNet.Text), "0.00"), font_mid, Brushes.Black, New RectangleF(145, i + 20, 125, 20), string_format)

        ' For Debit the two steps of i = i + 20 shift later rows: Cash at i+40, Credit Card at
        ' i+60, On Account at i+80 and Change at i+100 of the old i. The closing rule at i+80 then
        ' lands just under Change in both branches.
        If PayE = "Debit" Then
            string_format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Cash Payment", font_bld, Brushes.Black, New RectangleF(5, i + 40, 140, 20), string_format)
            string_format.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(PCash, "0.00"), font_bld, Brushes.Black, New RectangleF(145, i + 40, 125, 20), string_format)
            i = i + 20
            string_format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Credit Card Payment", font_bld, Brushes.Black, New RectangleF(5, i + 40, 140, 20), string_format)
            string_format.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(PCredit, "0.00"), font_bld, Brushes.Black, New RectangleF(145, i + 40, 125, 20), string_format)

            string_format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("On Account", font_bld, Brushes.Black, New RectangleF(5, i + 60, 140, 20), string_format)
            string_format.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(PDebit, "0.00"), font_bld, Brushes.Black, New RectangleF(145, i + 60, 125, 20), string_format)

            string_format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Change", font_bld, Brushes.Black, New RectangleF(5, i + 80, 140, 20), string_format)
            string_format.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(tMensure), "0.00"), font_bld, Brushes.Black, New RectangleF(145, i + 80, 125, 20), string_format)

            i = i + 20
        Else
            string_format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Payment", font_bld, Brushes.Black, New RectangleF(5, i + 40, 140, 20), string_format)
            string_format.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(tColor), "0.00"), font_bld, Brushes.Black, New RectangleF(145, i + 40, 125, 20), string_format)

            string_format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Change", font_bld, Brushes.Black, New RectangleF(5, i + 60, 140, 20), string_format)
            string_format.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(tMensure), "0.00"), font_bld, Brushes.Black, New RectangleF(145, i + 60, 125, 20), string_format)
        End If

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 80, 265, 1))

        ' The copy count is raised before it is drawn, so a stored CPay of 0 prints as 1. Every
        ' call of this handler bumps it. With NumRec = 0 the number still prints but nothing is
        ' written to Stock_F.
        If NumRec <> 0 Then
            CPay = CPay + 1
            Data_UpDate("Stock_F", "[CPay] = " & CPay, " Where [Number] = " & NumRec)
        End If
        ' Send = False prefixes the count with "Order".
        If Send = False Then
            string_format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Order " & CPay & " Copy", font_bld, Brushes.Black, New RectangleF(5, i + 80, 265, 20), string_format)
        Else
            string_format.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " Copy", font_bld, Brushes.Black, New RectangleF(5, i + 80, 265, 20), string_format)
        End If
        string_format.Alignment = StringAlignment.Center
        ' -----= User Name =-----
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, font_bld, Brushes.Black, New RectangleF(5, i + 100, 265, 20), string_format)
        ' -----= Bill No =-----
        gStr = "* " & NumInv.Text & " *"
        e.Graphics.DrawString(gStr, font_bld, Brushes.Black, New RectangleF(5, i + 120, 265, 20), string_format)

        ' Skips the copy, date/user and invoice rows (up to i+140) plus a 20 gap.
        i = i + 160
        ' -----= Note =-----
        If Note.Text.Trim <> "" Then
            ' A non-empty Note is printed here as well as in the address box near the top.
            string_format.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note.Text, font_nrm, Brushes.Black, New RectangleF(5, i, 265, 40), string_format)
            i = i + 40
        End If
        string_format.Alignment = StringAlignment.Center
        ' Up to five footer lines, each 15 high. Empty slots take no space.
        For i_ft = 0 To 4
            If Users_ACC_T_Users_Footer(i_ft) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(i_ft), font_nrm, Brushes.Black, New RectangleF(5, i, 265, 15), string_format)
                i = i + 15
            End If
        Next

        ' Everything goes on one page. Content past the page bottom is cut off, not continued.
        e.HasMorePages = False 'For one page.
    End Sub

End Class
