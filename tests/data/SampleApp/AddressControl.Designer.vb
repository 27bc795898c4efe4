<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddressControl
    Inherits System.Windows.Forms.UserControl

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblStreet = New System.Windows.Forms.Label()
        Me.txtStreet = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'lblStreet
        '
        Me.lblStreet.Location = New System.Drawing.Point(4, 8)
        Me.lblStreet.Name = "lblStreet"
        Me.lblStreet.Size = New System.Drawing.Size(60, 20)
        Me.lblStreet.TabIndex = 0
        Me.lblStreet.Text = "Street:"
        '
        'txtStreet
        '
        Me.txtStreet.Location = New System.Drawing.Point(70, 6)
        Me.txtStreet.Name = "txtStreet"
        Me.txtStreet.Size = New System.Drawing.Size(160, 20)
        Me.txtStreet.TabIndex = 1
        '
        'AddressControl
        '
        Me.Controls.Add(Me.txtStreet)
        Me.Controls.Add(Me.lblStreet)
        Me.Name = "AddressControl"
        Me.Size = New System.Drawing.Size(240, 34)
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lblStreet As System.Windows.Forms.Label
    Friend WithEvents txtStreet As System.Windows.Forms.TextBox

End Class
