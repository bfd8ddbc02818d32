''' <summary>
''' Customer display on the last monitor. FrmMain places it there and shows it when there is more
''' than one monitor; the POS screens call Set_Size(1) when they open and Set_Size(0) when they
''' close, Set_Item for each added line, and the tender dialogs call Set_Paid.
''' </summary>
Public Class Second_Screen

    Private Sub Second_Screen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If xLang = 0 Then Me.RightToLeft = Windows.Forms.RightToLeft.Yes Else Me.RightToLeft = Windows.Forms.RightToLeft.No
        Fit_Screen()
    End Sub

    ''' <summary>
    ''' Mono's ShowDialog disables every other open form, and a disabled form draws its labels
    ''' greyed; the customer display stays enabled, so it stays readable while a POS screen is open.
    ''' </summary>
    Private Sub Second_Screen_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
        If Not Enabled Then Enabled = True
    End Sub

    ''' <summary>
    ''' The form covers the whole monitor its Location lies on.
    ''' </summary>
    Private Sub Fit_Screen()
        Me.Bounds = Screen.FromPoint(Me.Location).Bounds
    End Sub

    ''' <summary>
    ''' 1 shows the sale layout (invoice lines and totals); 0 clears it and leaves the idle screen.
    ''' </summary>
    Public Sub Set_Size(ByVal Mode As Integer)
        Fit_Screen()
        If Mode = 0 Then
            DG.Rows.Clear()
            DG.Columns.Clear()
            LblItem.Text = ""
            LblPrice.Text = ""
            LblTotal.Text = ""
            LblPaid.Text = ""
        End If
        DG.Visible = (Mode = 1)
        PanelTotal.Visible = (Mode = 1)
    End Sub

    ''' <summary>
    ''' Line1 and Line2 are the two top lines (item and price, or welcome text and title); Grid is
    ''' the POS grid, whose visible columns and filled lines (those with a product code in cell 2,
    ''' as the POS screens count them) are copied; Total is the net total.
    ''' </summary>
    Public Sub Set_Item(ByVal Line1 As Object, ByVal Line2 As Object, ByVal Grid As DataGridView, ByVal Total As Object)
        LblItem.Text = "" & Line1
        LblPrice.Text = "" & Line2

        Dim Cols As New List(Of DataGridViewColumn)
        For Each Col As DataGridViewColumn In Grid.Columns
            If Col.Visible Then Cols.Add(Col)
        Next
        Cols.Sort(Function(a, b) a.DisplayIndex.CompareTo(b.DisplayIndex))

        DG.Rows.Clear()
        DG.Columns.Clear()
        DG.RightToLeft = Grid.RightToLeft
        For Each Col As DataGridViewColumn In Cols
            DG.Columns.Add(Col.Name, Col.HeaderText)
            DG.Columns(DG.Columns.Count - 1).FillWeight = Col.Width
        Next
        For Each Row As DataGridViewRow In Grid.Rows
            If Not Row.IsNewRow AndAlso "" & Row.Cells(2).Value <> "" Then
                Dim Values(Cols.Count - 1) As Object
                For i As Integer = 0 To Cols.Count - 1
                    Values(i) = Row.Cells(Cols(i).Index).FormattedValue
                Next
                DG.Rows.Add(Values)
            End If
        Next
        ' The newest line is kept in view.
        If DG.Rows.Count > 0 Then DG.FirstDisplayedScrollingRowIndex = DG.Rows.Count - 1

        If xLang = 0 Then LblTotal.Text = "المبلغ المطلوب : " & Total Else LblTotal.Text = "Total Due : " & Total
        LblPaid.Text = ""
    End Sub

    ''' <summary>
    ''' With a Change, Paid is the amount received; without one (the first tender dialog passes
    ''' ""), Paid is the amount to pay.
    ''' </summary>
    Public Sub Set_Paid(ByVal Paid As Object, ByVal Change As Object)
        If "" & Change = "" Then
            If xLang = 0 Then LblPaid.Text = "المبلغ المطلوب : " & Paid Else LblPaid.Text = "Required Value : " & Paid
        Else
            If xLang = 0 Then
                LblPaid.Text = "المبلغ المقبوض : " & Paid & "     المبلغ المرتجع : " & Change
            Else
                LblPaid.Text = "Received Value : " & Paid & "     Change Value : " & Change
            End If
        End If
    End Sub
End Class
