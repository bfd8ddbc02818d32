Public Class FrmBNE1
    ''' <summary>
    ''' Shared result flag. Is_Older sets it, S_Save clears it on a failed check, and the New/Close
    ''' handlers set it True first and then go on only if it is still True.
    ''' </summary>
    Dim Ok As Boolean
    ''' <summary>
    ''' 0 means a new, unsaved card. S_Save creates the row on the first save and keeps its number
    ''' here.
    ''' </summary>
    Dim NumRec As Long = 0
    ''' <summary>
    ''' Code and name as last loaded or saved. Invoice lines, components, balances and the price
    ''' history name the product by them, so a change is carried there on save.
    ''' </summary>
    Dim LCode As String
    Dim LName As String
    ''' <summary>
    ''' Values the card shows no control for but writes back: the Products Table mark (SSelect)
    ''' and a kind outside the two the combo offers.
    ''' </summary>
    Dim LSelect As String
    Dim LNoPec As String
    Dim LNoPecE As String
    ''' <summary>
    ''' Photo file name in the photos folder (FileName) and POS button colour "RRR; GGG; BBB"
    ''' (Origin), as the POS screens read them.
    ''' </summary>
    Dim FileName As String
    Dim SColor As String
    ''' <summary>
    ''' Numbers of the products of the list the card was opened from (GSearch(1)), in its order,
    ''' for First / Back / Next / Last.
    ''' </summary>
    Dim Nums As New List(Of Long)
    ''' <summary>
    ''' Kinds stored in NoPec (the lists' low-stock filter asks for 'مخزنية') and their English
    ''' twins stored in NoPecE. NoPec holds the index into both.
    ''' </summary>
    Dim Kinds() As String = {"مخزنية", "خدمية"}
    Dim KindsE() As String = {"Stock", "Service"}

    ''' <summary>
    ''' Hands back the shared command of the open database with this text and no parameters left
    ''' over. Values go in as parameters, added in the order they appear in the text.
    ''' </summary>
    Private Function Get_Cmd(ByVal Sql As String) As Object
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = Sql
            GSQLCmd.Parameters.Clear()
            Return GSQLCmd
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = Sql
            AccessCmd.Parameters.Clear()
            Return AccessCmd
        Else
            MySQLCmd.CommandText = Replace_MySql(Sql)
            MySQLCmd.Parameters.Clear()
            Return MySQLCmd
        End If
    End Function

    ''' <summary>
    ''' Rows of a SELECT that takes one value.
    ''' </summary>
    Private Function Read_Table(ByVal Sql As String, ByVal Name As String, ByVal Value As Object) As DataTable
        Dim DT As New DataTable
        Dim Cmd As Object = Get_Cmd(Sql)
        Cmd.Parameters.AddWithValue(Name, Value)
        Dim DR As Object = Cmd.ExecuteReader()
        DT.Load(DR)
        DR.Close()
        Cmd.Parameters.Clear()
        Return DT
    End Function

    ''' <summary>
    ''' Selects Value in a combo, adding it first when the list lacks it, so a saved value that is
    ''' no longer offered is still written back.
    ''' </summary>
    Private Sub Set_Combo(ByVal CB As ComboBox, ByVal Value As String)
        If Value <> "" And CB.FindStringExact(Value) < 0 Then CB.Items.Add(Value)
        CB.SelectedIndex = CB.FindStringExact(Value)
        If CB.DropDownStyle <> ComboBoxStyle.DropDownList Then CB.Text = Value
    End Sub

    Private Sub Fill_Card()
        On Error Resume Next
        Dim DT As DataTable
        SCode.Text = ""
        NameA.Text = ""
        NameE.Text = ""
        Serial1.Text = ""
        Serial2.Text = ""
        Type1.Text = ""
        Type2.Text = ""
        NumType.Text = "1"
        Quality.Text = ""
        NumLow.Text = "0"
        VAT.Text = "0"
        NH.Text = "0"
        Note.Text = ""
        DefType.Checked = True
        Style.Checked = False
        NoPec.SelectedIndex = 0
        If tGroup <> "" Then Set_Combo(SGroup, tGroup) Else Set_Combo(SGroup, Users_Group)
        Set_Combo(Mensure, "")
        Set_Combo(Source, "")
        Set_Combo(Money, Users_Money1)
        For Each T As TextBox In New TextBox() {Sale01, Sale02, Sale03, Sale04, Sale05, Sale06, Sale11, Sale12, Sale13, Sale14, Sale15, Sale16, Pur06, Pur16}
            T.Text = "0"
        Next
        LCode = ""
        LName = ""
        LSelect = ""
        LNoPec = ""
        LNoPecE = ""
        FileName = ""
        SColor = ""
        Me.Text = "Product Card / New"

        ' When no row matches, including a new card with NumRec 0, the Else branch proposes a
        ' fresh code instead of filling fields.
        DT = Read_Table("SELECT * FROM [Stock_A] Where [Number] = @Number", "@Number", NumRec)
        If DT.Rows.Count > 0 Then
            With DT.Rows(0)
                LCode = .Item("Code").ToString
                LName = .Item("NameA").ToString
                LSelect = .Item("SSelect").ToString
                LNoPec = .Item("NoPec").ToString
                LNoPecE = .Item("NoPecE").ToString
                FileName = .Item("FileName").ToString
                SColor = .Item("Origin").ToString
                SCode.Text = .Item("Code").ToString
                NameA.Text = .Item("NameA").ToString
                NameE.Text = .Item("NameE").ToString
                NoPec.SelectedIndex = Array.IndexOf(Kinds, LNoPec)
                Set_Combo(SGroup, .Item("SGroup").ToString)
                Set_Combo(Mensure, .Item("Mensure").ToString)
                Set_Combo(Source, .Item("Source").ToString)
                Set_Combo(Money, .Item("Money").ToString)
                Serial1.Text = .Item("Serial1").ToString
                Serial2.Text = .Item("Serial2").ToString
                Type1.Text = .Item("Type1").ToString
                Type2.Text = .Item("Type2").ToString
                NumType.Text = Val(.Item("NumType").ToString)
                DefType.Checked = CBool(.Item("DefType"))
                Quality.Text = .Item("Quality").ToString
                NumLow.Text = Val(.Item("NumLow").ToString)
                VAT.Text = Val(.Item("VAT").ToString)
                NH.Text = Val(.Item("NH").ToString)
                Note.Text = .Item("Note").ToString
                Style.Checked = (.Item("Style").ToString <> "")
                For Each T As TextBox In New TextBox() {Sale01, Sale02, Sale03, Sale04, Sale05, Sale06, Sale11, Sale12, Sale13, Sale14, Sale15, Sale16, Pur06, Pur16}
                    T.Text = Val(.Item(T.Name).ToString)
                Next
                ' CDate fails on an empty LastDate; the title then keeps "New" text.
                Me.Text = "Product Card / " & .Item("UserName").ToString & " - " & Format(CDate(.Item("LastDate").ToString), R_Date)
            End With
        Else
            SCode.Text = Read_SCode_Stock("Stock_A")
        End If
        Show_Photo()
        Majed()
    End Sub

    Private Sub Majed()
        CmdSave.Enabled = New_Edit(3)
        CmdNew.Enabled = Users_CheckL(13)

        ' Sale prices show with Users_CheckL(18), the cost with Users_CheckL(17), and the POS
        ' hiding mark (Style) with Users_CheckL(19), as in the Products Table.
        Label19.Visible = (Users_CheckL(17) Or Users_CheckL(18))
        Label20.Visible = (Users_CheckL(17) Or Users_CheckL(18))
        For Each T As Control In New Control() {LSale1, LSale2, LSale3, LSale4, LSale5, LSale6, Sale01, Sale02, Sale03, Sale04, Sale05, Sale06, Sale11, Sale12, Sale13, Sale14, Sale15, Sale16}
            T.Visible = Users_CheckL(18)
        Next
        LPur.Visible = Users_CheckL(17)
        Pur06.Visible = Users_CheckL(17)
        Pur16.Visible = Users_CheckL(17)
        Style.Visible = Users_CheckL(19)

        CmdFirst.Enabled = (Nums.Count > 0)
        CmdBack.Enabled = (Nums.Count > 0)
        CmdNext.Enabled = (Nums.Count > 0)
        CmdLast.Enabled = (Nums.Count > 0)
    End Sub

    Private Sub Show_Photo()
        On Error Resume Next
        Picx1.ImageLocation = ""
        Picx1.Image = Nothing
        If FileName <> "" And IO.File.Exists(Users_Text04 & FileName) Then Picx1.Load(Users_Text04 & FileName)
        LColor.BackColor = Color.White
        ' The colour is kept as 13 characters with ';' at positions 3 and 8, the layout the POS
        ' screens check for.
        If SColor.Length = 13 Then
            If SColor.Substring(3, 1) = ";" And SColor.Substring(8, 1) = ";" Then
                LColor.BackColor = Color.FromArgb(SColor.Substring(0, 3), SColor.Substring(5, 3), SColor.Substring(10, 3))
            End If
        End If
        Cmd_Del.Enabled = (FileName <> "" Or SColor <> "")
    End Sub

    ''' <summary>
    ''' Ok is True when no product has this code, or the one found is this record.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        Dim DT As DataTable = Read_Table("SELECT [Number] FROM [Stock_A] Where [Code] = @Code", "@Code", SCode.Text)
        If DT.Rows.Count = 0 Then
            Ok = True
        ElseIf DT.Rows(0).Item("Number") = NumRec Then
            Ok = True
        Else
            Ok = False
        End If
    End Sub

    Private Sub S_Save()
        On Error Resume Next
        Dim Cmd As Object
        Dim DT As DataTable
        Dim Place As String = ""
        Dim GNum As Long = 0
        Dim GCode As String = ""
        Dim RMoney As String = ""
        Open_Net()

        ' An empty code is replaced with a generated one before the uniqueness check.
        If SCode.Text.Trim = "" Then SCode.Text = Read_SCode_Stock("Stock_A")
        If NameA.Text.Trim = "" Then
            MsgBox("Type product name !", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, STitle)
            NameA.Focus()
            Ok = False
        Else
            Is_Older()
            If Ok = True Then
                ' Place holds the category's main group (the category card keeps it so), GNum and GCode
                ' the category's Number and Code (the Categories list refuses to delete one in use), RMoney the
                ' currency's symbol.
                DT = Read_Table("SELECT [Number], [Code], [UserName] FROM [Stock_W] Where [Name] = @Name", "@Name", SGroup.Text)
                If DT.Rows.Count > 0 Then
                    Place = DT.Rows(0).Item("UserName").ToString
                    GNum = DT.Rows(0).Item("Number")
                    GCode = DT.Rows(0).Item("Code").ToString
                End If
                DT = Read_Table("SELECT [RMoney] FROM [ACC_Y] Where [Money] = @Money", "@Money", Money.Text)
                If DT.Rows.Count > 0 Then RMoney = DT.Rows(0).Item("RMoney").ToString
                If NoPec.SelectedIndex >= 0 Then
                    LNoPec = Kinds(NoPec.SelectedIndex)
                    LNoPecE = KindsE(NoPec.SelectedIndex)
                End If

                ' A new card first gets an empty row, and its number is kept in NumRec. The update
                ' below then fills that row by Number.
                If NumRec = 0 Then NumRec = Add_Rec_Empty(1, "Stock_A")
                Cmd = Get_Cmd("UPDATE [Stock_A] SET [Code] = @Code, [NameA] = @NameA, [NameE] = @NameE, [NoPec] = @NoPec, [NoPecE] = @NoPecE, " & _
                              "[FileName] = @FileName, [GNum] = @GNum, [GCode] = @GCode, [SGroup] = @SGroup, [Quality] = @Quality, [Mensure] = @Mensure, [Source] = @Source, " & _
                              "[Place] = @Place, [Origin] = @Origin, [Style] = @Style, [Type1] = @Type1, [Type2] = @Type2, " & _
                              "[Serial1] = @Serial1, [Serial2] = @Serial2, [NumType] = @NumType, [DefType] = @DefType, [NumLow] = @NumLow, " & _
                              "[NH] = @NH, [VAT] = @VAT, [Money] = @Money, [RMoney] = @RMoney, [Pur06] = @Pur06, [Pur16] = @Pur16, " & _
                              "[Sale01] = @Sale01, [Sale02] = @Sale02, [Sale03] = @Sale03, [Sale04] = @Sale04, [Sale05] = @Sale05, [Sale06] = @Sale06, " & _
                              "[Sale11] = @Sale11, [Sale12] = @Sale12, [Sale13] = @Sale13, [Sale14] = @Sale14, [Sale15] = @Sale15, [Sale16] = @Sale16, " & _
                              "[Note] = @Note, [SSelect] = @SSelect, [UserName] = @UserName, [LastDate] = @LastDate Where [Number] = @Number")
                Cmd.Parameters.AddWithValue("@Code", SCode.Text)
                Cmd.Parameters.AddWithValue("@NameA", NameA.Text)
                Cmd.Parameters.AddWithValue("@NameE", NameE.Text)
                Cmd.Parameters.AddWithValue("@NoPec", LNoPec)
                Cmd.Parameters.AddWithValue("@NoPecE", LNoPecE)
                Cmd.Parameters.AddWithValue("@FileName", FileName)
                Cmd.Parameters.AddWithValue("@GNum", GNum)
                Cmd.Parameters.AddWithValue("@GCode", GCode)
                Cmd.Parameters.AddWithValue("@SGroup", SGroup.Text)
                Cmd.Parameters.AddWithValue("@Quality", Quality.Text)
                Cmd.Parameters.AddWithValue("@Mensure", Mensure.Text)
                Cmd.Parameters.AddWithValue("@Source", Source.Text)
                Cmd.Parameters.AddWithValue("@Place", Place)
                Cmd.Parameters.AddWithValue("@Origin", SColor)
                Cmd.Parameters.AddWithValue("@Style", IIf(Style.Checked, "X", ""))
                Cmd.Parameters.AddWithValue("@Type1", Type1.Text)
                Cmd.Parameters.AddWithValue("@Type2", Type2.Text)
                Cmd.Parameters.AddWithValue("@Serial1", Serial1.Text)
                Cmd.Parameters.AddWithValue("@Serial2", Serial2.Text)
                Cmd.Parameters.AddWithValue("@NumType", Val(NumType.Text))
                Cmd.Parameters.AddWithValue("@DefType", DefType.Checked)
                Cmd.Parameters.AddWithValue("@NumLow", Val(NumLow.Text))
                Cmd.Parameters.AddWithValue("@NH", Val(NH.Text))
                Cmd.Parameters.AddWithValue("@VAT", Val(VAT.Text))
                Cmd.Parameters.AddWithValue("@Money", Money.Text)
                Cmd.Parameters.AddWithValue("@RMoney", RMoney)
                For Each T As TextBox In New TextBox() {Pur06, Pur16, Sale01, Sale02, Sale03, Sale04, Sale05, Sale06, Sale11, Sale12, Sale13, Sale14, Sale15, Sale16}
                    Cmd.Parameters.AddWithValue("@" & T.Name, Val(T.Text))
                Next
                Cmd.Parameters.AddWithValue("@Note", Note.Text)
                Cmd.Parameters.AddWithValue("@SSelect", LSelect)
                Cmd.Parameters.AddWithValue("@UserName", Users_UserName)
                Cmd.Parameters.AddWithValue("@LastDate", Now.Date)
                Cmd.Parameters.AddWithValue("@Number", NumRec)
                Cmd.ExecuteNonQuery()
                Cmd.Parameters.Clear()
                Is_Save(3) = True

                ' Related records are rewritten only for a card that already had a code, and only if
                ' the code or name changed. New cards skip this.
                If LCode <> "" And (LCode <> SCode.Text Or LName <> NameA.Text) Then
                    For Each T As String In New String() {"Stock_G", "Stock_C"}
                        Cmd = Get_Cmd("UPDATE [" & T & "] SET [Code] = @Code, [Name] = @Name Where [NumCode] = @Number")
                        Cmd.Parameters.AddWithValue("@Code", SCode.Text)
                        Cmd.Parameters.AddWithValue("@Name", NameA.Text)
                        Cmd.Parameters.AddWithValue("@Number", NumRec)
                        Cmd.ExecuteNonQuery()
                        Cmd.Parameters.Clear()
                    Next
                    Cmd = Get_Cmd("UPDATE [Stock_B] SET [Code] = @Code Where [Number] = @Number")
                    Cmd.Parameters.AddWithValue("@Code", SCode.Text)
                    Cmd.Parameters.AddWithValue("@Number", NumRec)
                    Cmd.ExecuteNonQuery()
                    Cmd.Parameters.Clear()
                    Cmd = Get_Cmd("UPDATE [Stock_D] SET [CodeB] = @Code Where [CodeB] = @LCode")
                    Cmd.Parameters.AddWithValue("@Code", SCode.Text)
                    Cmd.Parameters.AddWithValue("@LCode", LCode)
                    Cmd.ExecuteNonQuery()
                    Cmd.Parameters.Clear()
                End If

                SCode.Focus()
                ' Moves the baseline to the saved values, so the next save does not repeat the related
                ' updates.
                LCode = SCode.Text
                LName = NameA.Text
            Else
                ' The code belongs to another product. A new code is proposed, nothing is written, and
                ' Ok False stops New/Close from discarding the card.
                MsgBox("Product code entry already exists, will be changed automatically, save again !", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, STitle)
                SCode.Text = Read_SCode_Stock("Stock_A")
                SCode.Focus()
                Ok = False
            End If
        End If
        Close_Net()
    End Sub

    ''' <summary>
    ''' Fills Nums from the list's query. Opened from the menu, with no list behind it, the card
    ''' goes through every product by code.
    ''' </summary>
    Private Sub Read_Nums()
        On Error Resume Next
        Dim DS As New DataSet
        Dim Sql As String = GSearch(1)
        Nums.Clear()
        If Sql = "" Then Sql = "SELECT [Number] FROM [Stock_A] Order By [Code]"
        Read_To_DataSet(Sql, "Stock_A", DS)
        For Each R As DataRow In DS.Tables("Stock_A").Rows
            Nums.Add(CLng(R.Item("Number")))
        Next
        DS.Clear()
    End Sub

    ''' <summary>
    ''' Shows the I-th product of Nums. Editing it then follows the edit right, as from the lists.
    ''' </summary>
    Private Sub Move_To(ByVal I As Integer)
        If I < 0 Or I > Nums.Count - 1 Then Exit Sub
        New_Edit(3) = Users_CheckL(12)
        NumRec = Nums(I)
        Fill_Card()
    End Sub

    Private Sub CmdFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFirst.Click
        Move_To(0)
    End Sub

    Private Sub CmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBack.Click
        ' A card not in the list (a new one) steps back to the last product.
        If Nums.IndexOf(NumRec) < 0 Then Move_To(Nums.Count - 1) Else Move_To(Nums.IndexOf(NumRec) - 1)
    End Sub

    Private Sub CmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNext.Click
        ' IndexOf gives -1 for a card not in the list, so Next goes to the first product.
        Move_To(Nums.IndexOf(NumRec) + 1)
    End Sub

    Private Sub CmdLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdLast.Click
        Move_To(Nums.Count - 1)
    End Sub

    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        Ok = True
        If CmdSave.Enabled = True And Users_Check(0) = True Then
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle)
            If T_NumRec = 2 Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            ' No (7) skips saving. Ok stays True, so the card is still cleared.
            If T_NumRec = 6 Then S_Save()
        End If

        If Ok = True Then
            New_Edit(3) = True
            ' NumRec 0 makes Fill_Card propose a new code and makes the next save insert a row.
            NumRec = 0
            Fill_Card()
            SCode.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        Me.Cursor = Cursors.WaitCursor
        S_Save()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        If CmdSave.Enabled = True And Users_Check(3) = True Then
            T_NumRec = MsgBox(LMessage(17), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle)
            If T_NumRec = 2 Then Exit Sub
            Ok = True
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = 6 Then S_Save()
            Me.Cursor = Cursors.Default
            If Ok = True Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub

    Private Sub Cmd_Photo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_Photo.Click
        On Error Resume Next
        With FrmMain.OpenFileDialog1
            .Filter = "JPEG Files|*.jpg|Bitmap Files|*.bmp|GIF Files|*.GIF|PNG Files|*.PNG"
            .FileName = ""
            .DefaultExt = "JPEG"
            .Title = "Add a photo from file ..."
            .ValidateNames = False
            .InitialDirectory = Users_Text04
            .ShowDialog()
            ' Only the file name is kept; the POS screens load it from the photos folder.
            If .FileName <> "" Then FileName = .SafeFileName
        End With
        Show_Photo()
    End Sub

    Private Sub Cmd_Del_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_Del.Click
        FileName = ""
        SColor = ""
        Show_Photo()
    End Sub

    Private Sub LColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LColor.Click
        If ColorDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' R=5, G=128, B=255 is kept as "005; 128; 255".
            SColor = Format(ColorDialog1.Color.R, "000") & "; " & Format(ColorDialog1.Color.G, "000") & "; " & Format(ColorDialog1.Color.B, "000")
            Show_Photo()
        End If
    End Sub

    Private Sub FrmBNE1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled = True Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub

    Private Sub FrmBNE1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Read_Group(SGroup)
        Read_Mensure(Mensure)
        Read_Mensure(Source)
        Read_SMoney(Money)
        Read_Text(Type1, "Stock_A", "Type1")
        Read_Text(Type2, "Stock_A", "Type2")
        NoPec.Items.AddRange(KindsE)
        Read_Nums()
        ' The caller passes the record number in T_NumRec before the form loads.
        NumRec = T_NumRec
        Fill_Card()
    End Sub

    Private Sub SCode_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _
        SCode.KeyDown, NameA.KeyDown, NameE.KeyDown, NoPec.KeyDown, SGroup.KeyDown, Mensure.KeyDown, Source.KeyDown, Money.KeyDown, Serial1.KeyDown, Serial2.KeyDown, _
        Type1.KeyDown, Type2.KeyDown, NumType.KeyDown, Quality.KeyDown, NumLow.KeyDown, VAT.KeyDown, NH.KeyDown, Note.KeyDown, _
        Sale01.KeyDown, Sale02.KeyDown, Sale03.KeyDown, Sale04.KeyDown, Sale05.KeyDown, Sale06.KeyDown, _
        Sale11.KeyDown, Sale12.KeyDown, Sale13.KeyDown, Sale14.KeyDown, Sale15.KeyDown, Sale16.KeyDown, Pur06.KeyDown, Pur16.KeyDown
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub

    ''' <summary>
    ''' The caption labels open FrmKey with the field's text and copy the result back only on OK.
    ''' </summary>
    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        On Error Resume Next
        Dim F As New FrmKey
        F.Text1.MaxLength = SCode.MaxLength
        F.Text1.Text = SCode.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then SCode.Text = F.Text1.Text
    End Sub
    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click
        On Error Resume Next
        Dim F As New FrmKey
        F.Text1.MaxLength = NameA.MaxLength
        F.Text1.Text = NameA.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then NameA.Text = F.Text1.Text
    End Sub
    Private Sub Label3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label3.Click
        On Error Resume Next
        Dim F As New FrmKey
        F.Text1.MaxLength = NameE.MaxLength
        F.Text1.Text = NameE.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then NameE.Text = F.Text1.Text
    End Sub
End Class
