<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OptionsForm
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpStartup = New System.Windows.Forms.GroupBox()
        Me.chkShowTips = New System.Windows.Forms.CheckBox()
        Me.tabStartup = New System.Windows.Forms.TabControl()
        Me.tabTips = New System.Windows.Forms.TabPage()
        Me.lblTip = New System.Windows.Forms.Label()
        Me.tabNews = New System.Windows.Forms.TabPage()
        Me.chkNews = New System.Windows.Forms.CheckBox()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'grpStartup
        '
        Me.grpStartup.Controls.Add(Me.chkShowTips)
        Me.grpStartup.Controls.Add(Me.tabStartup)
        Me.grpStartup.Location = New System.Drawing.Point(12, 12)
        Me.grpStartup.Name = "grpStartup"
        Me.grpStartup.Size = New System.Drawing.Size(220, 150)
        Me.grpStartup.TabIndex = 0
        Me.grpStartup.TabStop = False
        Me.grpStartup.Text = "Start-up"
        '
        'chkShowTips
        '
        Me.chkShowTips.Location = New System.Drawing.Point(10, 24)
        Me.chkShowTips.Name = "chkShowTips"
        Me.chkShowTips.Size = New System.Drawing.Size(180, 20)
        Me.chkShowTips.TabIndex = 0
        Me.chkShowTips.Text = "Show tips at start-up"
        '
        'tabStartup
        '
        Me.tabStartup.Controls.Add(Me.tabTips)
        Me.tabStartup.Controls.Add(Me.tabNews)
        Me.tabStartup.Location = New System.Drawing.Point(10, 50)
        Me.tabStartup.Name = "tabStartup"
        Me.tabStartup.SelectedIndex = 0
        Me.tabStartup.Size = New System.Drawing.Size(200, 90)
        Me.tabStartup.TabIndex = 1
        '
        'tabTips
        '
        Me.tabTips.Controls.Add(Me.lblTip)
        Me.tabTips.Name = "tabTips"
        Me.tabTips.Text = "Tips"
        '
        'lblTip
        '
        Me.lblTip.Location = New System.Drawing.Point(6, 6)
        Me.lblTip.Name = "lblTip"
        Me.lblTip.Size = New System.Drawing.Size(150, 20)
        Me.lblTip.Text = "Tip of the day"
        '
        'tabNews
        '
        Me.tabNews.Controls.Add(Me.chkNews)
        Me.tabNews.Name = "tabNews"
        Me.tabNews.Text = "News"
        '
        'chkNews
        '
        Me.chkNews.Location = New System.Drawing.Point(6, 30)
        Me.chkNews.Name = "chkNews"
        Me.chkNews.Size = New System.Drawing.Size(150, 20)
        Me.chkNews.Text = "Show news"
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.btnClose)
        Me.pnlButtons.Location = New System.Drawing.Point(12, 170)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(220, 36)
        Me.pnlButtons.TabIndex = 1
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(140, 6)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "Close"
        '
        'OptionsForm
        '
        Me.ClientSize = New System.Drawing.Size(244, 218)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.grpStartup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "OptionsForm"
        Me.Text = "Options"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents grpStartup As System.Windows.Forms.GroupBox
    Friend WithEvents chkShowTips As System.Windows.Forms.CheckBox
    Friend WithEvents tabStartup As System.Windows.Forms.TabControl
    Friend WithEvents tabTips As System.Windows.Forms.TabPage
    Friend WithEvents lblTip As System.Windows.Forms.Label
    Friend WithEvents tabNews As System.Windows.Forms.TabPage
    Friend WithEvents chkNews As System.Windows.Forms.CheckBox
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents btnClose As System.Windows.Forms.Button

End Class
