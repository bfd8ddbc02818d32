Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    Public WithEvents SP7 As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents Bar1 As System.Windows.Forms.ToolStripProgressBar

    'disable all menus and toolbar buttons
    Private Sub Dorrivia()

        ' Puts the window into its signed-out state. Any code that restores access after sign-in
        ' must undo exactly these settings, including the Visible ones.
        MenuF1.Enabled = False
        MenuF3.Enabled = False
        MenuF4.Enabled = False
        MenuF5.Enabled = False
        MenuF6.Enabled = False
        ' MenuF7 and MenuF9 are hidden rather than disabled, so setting Enabled alone will not
        ' bring them back.
        MenuF7.Visible = False
        MenuF8.Enabled = False
        MenuF9.Visible = False
        MenuC1.Enabled = False
        MenuC2.Enabled = False
        MenuC3.Enabled = False
        MenuC4.Enabled = False
        MenuC5.Enabled = False
        MenuC7.Enabled = False
        MenuA1.Enabled = False
        MenuA5.Enabled = False
        MenuB1.Enabled = False
        MenuI1.Enabled = False
        MenuI2.Enabled = False
        MenuI3.Enabled = False
        MenuS1.Enabled = False
        MenuS2.Enabled = False
        MenuS3.Enabled = False
        MenuS4.Enabled = False
        MenuZ2.Enabled = False
        MenuZ4.Enabled = False
        ToolI1.Enabled = False
        ToolI2.Enabled = False
        ToolI3.Enabled = False
        ToolS1.Enabled = False
        ToolS31.Enabled = False
        ToolS32.Enabled = False
        ToolS33.Enabled = False
        ' ToolS1 and ToolS33 are both disabled and hidden, so showing them again needs Visible and
        ' Enabled set to True.
        ToolS1.Visible = False
        ToolS33.Visible = False
        ' These three are only hidden. Hiding a parent menu also hides its dropdown, so their
        ' child items are not disabled one by one.
        CardsMenu.Visible = False
        ReportsMenu.Visible = False
        ToolStripMenuItem2.Visible = False
        ' Resetting both status fields keeps the previous user's status text from staying on
        ' screen after sign-out.
        SP1.Text = "Ready"
        SP7.Text = ""
        ' The title is taken from LMessage(0) each time, so a changed entry there changes the
        ' signed-out title.
        Me.Text = LMessage(0)
    End Sub

End Class
