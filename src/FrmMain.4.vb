Imports POS.MdlConnection
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Applies the Tools table to the toolbar buttons: visibility, width and caption for the
    ''' language in xLang, and a tooltip taken from the matching menu item's text.
    ''' </summary>
    Private Sub Read_Tools()
        PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        ' Rows are applied in Serial_Number order. If two rows share a Tool_Name, the later row's
        ' settings are the ones left on the button.
        Cmd.CommandText = "Select * From [Tools] Order By [Serial_Number]"
        Cmd.Connection = Cn
        DR = Cmd.ExecuteReader
        Do While DR.Read

            ' A Tool_Name that matches none of these cases is skipped, and buttons with no row
            ' keep their designer settings.
            Select Case DR("Tool_Name")

                Case "ToolF2"
                    ' xLang 0 reads Tool_Width and Tool_Caption2, and xLang 1 reads the Def_
                    ' columns. A width of 0 in the active language hides the button, and its width
                    ' and caption are then left unchanged. For example, Tool_Width 80 with xLang 0
                    ' shows the button 80 wide with Tool_Caption2, whatever Def_Tool_Width holds.
                    ' For any other xLang value no branch matches, so only the tooltip is set.
                    If DR("Tool_Width") = 0 And xLang = 0 Then
                        Me.ToolF2.Visible = False
                    ElseIf DR("Def_Tool_Width") = 0 And xLang = 1 Then
                        Me.ToolF2.Visible = False
                    ElseIf xLang = 0 Then
                        Me.ToolF2.Visible = True
                        Me.ToolF2.Width = DR("Tool_Width")
                        Me.ToolF2.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        Me.ToolF2.Visible = True
                        Me.ToolF2.Width = DR("Def_Tool_Width")
                        Me.ToolF2.Text = DR("Def_Tool_Caption2")
                    End If
                    ' In menu text "&&" shows one literal ampersand, and tooltips do not treat "&"
                    ' specially, so the pair is collapsed here. A single "&" mnemonic marker is
                    ' copied into the tooltip unchanged. This runs for every language, including
                    ' when the button is hidden.
                    Me.ToolF2.ToolTipText = Replace(Me.MenuF2.Text, "&&", "&")

                Case "ToolI1"
                    If DR("Tool_Width") = 0 And xLang = 0 Then
                        Me.ToolI1.Visible = False
                    ElseIf DR("Def_Tool_Width") = 0 And xLang = 1 Then
                        Me.ToolI1.Visible = False
                    ElseIf xLang = 0 Then
                        Me.ToolI1.Visible = True
                        Me.ToolI1.Width = DR("Tool_Width")
                        Me.ToolI1.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        Me.ToolI1.Visible = True
                        Me.ToolI1.Width = DR("Def_Tool_Width")
                        Me.ToolI1.Text = DR("Def_Tool_Caption2")
                    End If
                    Me.ToolI1.ToolTipText = Replace(Me.MenuI1.Text, "&&", "&")

                Case "ToolI2"
                    If DR("Tool_Width") = 0 And xLang = 0 Then
                        Me.ToolI2.Visible = False
                    ElseIf DR("Def_Tool_Width") = 0 And xLang = 1 Then
                        Me.ToolI2.Visible = False
                    ElseIf xLang = 0 Then
                        Me.ToolI2.Visible = True
                        Me.ToolI2.Width = DR("Tool_Width")
                        Me.ToolI2.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        Me.ToolI2.Visible = True
                        Me.ToolI2.Width = DR("Def_Tool_Width")
                        Me.ToolI2.Text = DR("Def_Tool_Caption2")
                    End If

                    Me.ToolI2.ToolTipText = Replace(Me.MenuI2.Text, "&&", "&")

                Case "ToolI3"
                    If DR("Tool_Width") = 0 And xLang = 0 Then
                        Me.ToolI3.Visible = False
                    ElseIf DR("Def_Tool_Width") = 0 And xLang = 1 Then
                        Me.ToolI3.Visible = False
                    ElseIf xLang = 0 Then
                        Me.ToolI3.Visible = True
                        Me.ToolI3.Width = DR("Tool_Width")
                        Me.ToolI3.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        Me.ToolI3.Visible = True
                        Me.ToolI3.Width = DR("Def_Tool_Width")
                        Me.ToolI3.Text = DR("Def_Tool_Caption2")
                    End If

                    Me.ToolI3.ToolTipText = Replace(Me.MenuI3.Text, "&&", "&")

                Case "ToolS1"
                    If DR("Tool_Width") = 0 And xLang = 0 Then
                        Me.ToolS1.Visible = False
                    ElseIf DR("Def_Tool_Width") = 0 And xLang = 1 Then
                        Me.ToolS1.Visible = False
                    ElseIf xLang = 0 Then
                        Me.ToolS1.Visible = True
                        Me.ToolS1.Width = DR("Tool_Width")
                        Me.ToolS1.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        Me.ToolS1.Visible = True
                        Me.ToolS1.Width = DR("Def_Tool_Width")
                        Me.ToolS1.Text = DR("Def_Tool_Caption2")
                    End If


                    Me.ToolS1.ToolTipText = Replace(Me.MenuS1.Text, "&&", "&")

                Case "ToolS31"
                    If DR("Tool_Width") = 0 And xLang = 0 Then
                        Me.ToolS31.Visible = False
                    ElseIf DR("Def_Tool_Width") = 0 And xLang = 1 Then
                        Me.ToolS31.Visible = False
                    ElseIf xLang = 0 Then
                        Me.ToolS31.Visible = True
                        Me.ToolS31.Width = DR("Tool_Width")
                        Me.ToolS31.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        Me.ToolS31.Visible = True
                        Me.ToolS31.Width = DR("Def_Tool_Width")
                        Me.ToolS31.Text = DR("Def_Tool_Caption2")
                    End If

                    Me.ToolS31.ToolTipText = Replace(Me.MenuS31.Text, "&&", "&")

                Case "ToolS32"
                    If DR("Tool_Width") = 0 And xLang = 0 Then
                        Me.ToolS32.Visible = False
                    ElseIf DR("Def_Tool_Width") = 0 And xLang = 1 Then
                        Me.ToolS32.Visible = False
                    ElseIf xLang = 0 Then
                        Me.ToolS32.Visible = True
                        Me.ToolS32.Width = DR("Tool_Width")
                        Me.ToolS32.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        Me.ToolS32.Visible = True
                        Me.ToolS32.Width = DR("Def_Tool_Width")
                        Me.ToolS32.Text = DR("Def_Tool_Caption2")
                    End If


                    Me.ToolS32.ToolTipText = Replace(Me.MenuS32.Text, "&&", "&")

                Case "ToolS33"
                    If DR("Tool_Width") = 0 And xLang = 0 Then
                        Me.ToolS33.Visible = False
                    ElseIf DR("Def_Tool_Width") = 0 And xLang = 1 Then
                        Me.ToolS33.Visible = False
                    ElseIf xLang = 0 Then
                        Me.ToolS33.Visible = True
                        Me.ToolS33.Width = DR("Tool_Width")
                        Me.ToolS33.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        Me.ToolS33.Visible = True
                        Me.ToolS33.Width = DR("Def_Tool_Width")
                        Me.ToolS33.Text = DR("Def_Tool_Caption2")
                    End If

                    Me.ToolS33.ToolTipText = Replace(Me.MenuS33.Text, "&&", "&")

                Case "ToolExit"
                    If DR("Tool_Width") = 0 And xLang = 0 Then
                        Me.ToolExit.Visible = False
                    ElseIf DR("Def_Tool_Width") = 0 And xLang = 1 Then
                        Me.ToolExit.Visible = False
                    ElseIf xLang = 0 Then
                        Me.ToolExit.Visible = True
                        Me.ToolExit.Width = DR("Tool_Width")
                        Me.ToolExit.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        Me.ToolExit.Visible = True
                        Me.ToolExit.Width = DR("Def_Tool_Width")
                        Me.ToolExit.Text = DR("Def_Tool_Caption2")
                    End If

                    Me.ToolExit.ToolTipText = Replace(Me.MenuExit.Text, "&&", "&")

            End Select
        Loop

        ' This has to stay after the loop, because the loop would otherwise make these two buttons
        ' visible again from their rows. VB "Or" does not short-circuit, so Users_Check(6) is
        ' evaluated even when DataName is empty.
        If DataName = "" Or Users_Check(6) = True Then
            Me.ToolS1.Visible = False
            Me.ToolS33.Visible = False

        End If
        ' The reader is closed before the connection it reads from.
        DR.Close()
        Cn.Close()

        ' This is called only after every button's visibility is settled, including the override
        ' above.
        ToolsSeparatorVisible()
    End Sub
End Class
