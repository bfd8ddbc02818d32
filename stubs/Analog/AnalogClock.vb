' Stand-in for the analog clock control Analog.AnalogClock (namespace Analog) that FrmMain places on its window.
Namespace Global.Analog

    ''' <summary>
    ''' A round clock face that shows the current time and redraws itself every second. Click is
    ''' the ordinary Control.Click event.
    ''' </summary>
    Public Class AnalogClock
        Inherits System.Windows.Forms.Control

        Public Enum Themes
            Extended
        End Enum

        Public Enum Masks
            None
        End Enum

        Private WithEvents Timer1 As New System.Windows.Forms.Timer
        Private mTheme As Themes = Themes.Extended
        Private mThemeDotColor As Color = Color.Yellow
        Private mThemeImage As Image
        Private mThemeMask As Masks = Masks.None

        Public Sub New()
            Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or _
                        ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
            Me.ForeColor = Color.White
            Timer1.Interval = 1000
            Timer1.Enabled = True
        End Sub

        Public Property Theme() As Themes
            Get
                Return mTheme
            End Get
            Set(ByVal value As Themes)
                mTheme = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Colour of the minute dots round the face.</summary>
        Public Property ThemeDotColor() As Color
            Get
                Return mThemeDotColor
            End Get
            Set(ByVal value As Color)
                mThemeDotColor = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Picture drawn inside the face; Nothing draws the face in BackColor only.</summary>
        Public Property ThemeImage() As Image
            Get
                Return mThemeImage
            End Get
            Set(ByVal value As Image)
                mThemeImage = value
                Invalidate()
            End Set
        End Property

        Public Property ThemeMask() As Masks
            Get
                Return mThemeMask
            End Get
            Set(ByVal value As Masks)
                mThemeMask = value
                Invalidate()
            End Set
        End Property

        Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            g.Clear(Me.BackColor)

            ' The face is the largest circle that fits, centred in the control.
            Dim d As Single = Math.Min(Me.ClientSize.Width, Me.ClientSize.Height) - 4
            If d < 10 Then Exit Sub
            Dim r As Single = d / 2
            Dim cx As Single = Me.ClientSize.Width / 2
            Dim cy As Single = Me.ClientSize.Height / 2
            Dim Face As New RectangleF(cx - r, cy - r, d, d)

            If mThemeImage IsNot Nothing Then
                Using Path As New Drawing2D.GraphicsPath
                    Path.AddEllipse(Face)
                    g.SetClip(Path)
                    g.DrawImage(mThemeImage, Face)
                    g.ResetClip()
                End Using
            End If
            Using P As New Pen(Me.ForeColor, 2)
                g.DrawEllipse(P, Face)
            End Using

            ' Sixty marks: a line at every hour, a dot at every other minute.
            Using HourPen As New Pen(Me.ForeColor, 3), DotBrush As New SolidBrush(mThemeDotColor)
                For i As Integer = 0 To 59
                    Dim a As Double = i * Math.PI / 30
                    Dim sx As Single = Math.Sin(a)
                    Dim sy As Single = -Math.Cos(a)
                    If i Mod 5 = 0 Then
                        g.DrawLine(HourPen, cx + sx * r * 0.82F, cy + sy * r * 0.82F, cx + sx * r * 0.95F, cy + sy * r * 0.95F)
                    Else
                        Dim ds As Single = Math.Max(2.0F, r / 40)
                        g.FillEllipse(DotBrush, cx + sx * r * 0.9F - ds / 2, cy + sy * r * 0.9F - ds / 2, ds, ds)
                    End If
                Next
            End Using

            If Me.Text <> "" Then
                Using B As New SolidBrush(Me.ForeColor), SF As New StringFormat
                    SF.Alignment = StringAlignment.Center
                    g.DrawString(Me.Text, Me.Font, B, cx, cy + r * 0.35F, SF)
                End Using
            End If

            Dim T As Date = Now
            Dim HourAngle As Double = ((T.Hour Mod 12) + T.Minute / 60) * Math.PI / 6
            Dim MinuteAngle As Double = (T.Minute + T.Second / 60) * Math.PI / 30
            Dim SecondAngle As Double = T.Second * Math.PI / 30
            DrawHand(g, Me.ForeColor, Math.Max(3.0F, r / 18), HourAngle, r * 0.5F, cx, cy)
            DrawHand(g, Me.ForeColor, Math.Max(2.0F, r / 30), MinuteAngle, r * 0.75F, cx, cy)
            DrawHand(g, mThemeDotColor, 1, SecondAngle, r * 0.85F, cx, cy)
            Using B As New SolidBrush(mThemeDotColor)
                g.FillEllipse(B, cx - 4, cy - 4, 8, 8)
            End Using
            MyBase.OnPaint(e)
        End Sub

        Private Sub DrawHand(ByVal g As Graphics, ByVal c As Color, ByVal w As Single, ByVal a As Double, ByVal l As Single, ByVal cx As Single, ByVal cy As Single)
            Using P As New Pen(c, w)
                P.StartCap = Drawing2D.LineCap.Round
                P.EndCap = Drawing2D.LineCap.Round
                g.DrawLine(P, cx, cy, cx + CSng(Math.Sin(a)) * l, cy - CSng(Math.Cos(a)) * l)
            End Using
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Timer1.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace
