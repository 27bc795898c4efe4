<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OptionsForm
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpStartup = New System.Windows.Forms.GroupBox()
        Me.chkShowTips = New System.Windows.Forms.CheckBox()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'grpStartup
        '
        Me.grpStartup.Controls.Add(Me.chkShowTips)
        Me.grpStartup.Location = New System.Drawing.Point(12, 12)
        Me.grpStartup.Name = "grpStartup"
        Me.grpStartup.Size = New System.Drawing.Size(220, 60)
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
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.btnClose)
        Me.pnlButtons.Location = New System.Drawing.Point(12, 80)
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
        Me.ClientSize = New System.Drawing.Size(244, 128)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.grpStartup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "OptionsForm"
        Me.Text = "Options"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents grpStartup As System.Windows.Forms.GroupBox
    Friend WithEvents chkShowTips As System.Windows.Forms.CheckBox
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents btnClose As System.Windows.Forms.Button

End Class
