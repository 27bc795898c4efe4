<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mnuMain = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.tlsMain = New System.Windows.Forms.ToolStrip()
        Me.tsbNew = New System.Windows.Forms.ToolStripButton()
        Me.stsMain = New System.Windows.Forms.StatusStrip()
        Me.tslReady = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblFirstName = New System.Windows.Forms.Label()
        Me.txtFirstName = New System.Windows.Forms.TextBox()
        Me.lblLastName = New System.Windows.Forms.Label()
        Me.txtLastName = New System.Windows.Forms.TextBox()
        Me.grpContact = New System.Windows.Forms.GroupBox()
        Me.chkNewsletter = New System.Windows.Forms.CheckBox()
        Me.rdoEmail = New System.Windows.Forms.RadioButton()
        Me.tabDetails = New System.Windows.Forms.TabControl()
        Me.tabGeneral = New System.Windows.Forms.TabPage()
        Me.lblNotes = New System.Windows.Forms.Label()
        Me.txtNotes = New System.Windows.Forms.TextBox()
        Me.tabAdvanced = New System.Windows.Forms.TabPage()
        Me.chkActive = New System.Windows.Forms.CheckBox()
        Me.dgvOrders = New System.Windows.Forms.DataGridView()
        Me.colProduct = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colQuantity = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'mnuMain
        '
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile})
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.TabIndex = 0
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Text = "&File"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Text = "E&xit"
        '
        'tlsMain
        '
        Me.tlsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbNew})
        Me.tlsMain.Name = "tlsMain"
        Me.tlsMain.TabIndex = 1
        '
        'tsbNew
        '
        Me.tsbNew.Name = "tsbNew"
        Me.tsbNew.Text = "New"
        '
        'stsMain
        '
        Me.stsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tslReady})
        Me.stsMain.Name = "stsMain"
        Me.stsMain.TabIndex = 10
        '
        'tslReady
        '
        Me.tslReady.Name = "tslReady"
        Me.tslReady.Text = "Ready"
        '
        'lblFirstName
        '
        Me.lblFirstName.Location = New System.Drawing.Point(12, 60)
        Me.lblFirstName.Name = "lblFirstName"
        Me.lblFirstName.Size = New System.Drawing.Size(80, 20)
        Me.lblFirstName.TabIndex = 2
        Me.lblFirstName.Text = "First name:"
        '
        'txtFirstName
        '
        Me.txtFirstName.Location = New System.Drawing.Point(100, 58)
        Me.txtFirstName.Name = "txtFirstName"
        Me.txtFirstName.Size = New System.Drawing.Size(160, 20)
        Me.txtFirstName.TabIndex = 3
        '
        'lblLastName
        '
        Me.lblLastName.Location = New System.Drawing.Point(12, 88)
        Me.lblLastName.Name = "lblLastName"
        Me.lblLastName.Size = New System.Drawing.Size(80, 20)
        Me.lblLastName.TabIndex = 4
        Me.lblLastName.Text = "Last name:"
        '
        'txtLastName
        '
        Me.txtLastName.Location = New System.Drawing.Point(100, 86)
        Me.txtLastName.Name = "txtLastName"
        Me.txtLastName.Size = New System.Drawing.Size(160, 20)
        Me.txtLastName.TabIndex = 5
        '
        'grpContact
        '
        Me.grpContact.Controls.Add(Me.chkNewsletter)
        Me.grpContact.Controls.Add(Me.rdoEmail)
        Me.grpContact.Location = New System.Drawing.Point(280, 52)
        Me.grpContact.Name = "grpContact"
        Me.grpContact.Size = New System.Drawing.Size(200, 70)
        Me.grpContact.TabIndex = 6
        Me.grpContact.TabStop = False
        Me.grpContact.Text = "Contact"
        '
        'chkNewsletter
        '
        Me.chkNewsletter.Location = New System.Drawing.Point(10, 18)
        Me.chkNewsletter.Name = "chkNewsletter"
        Me.chkNewsletter.Size = New System.Drawing.Size(150, 20)
        Me.chkNewsletter.TabIndex = 0
        Me.chkNewsletter.Text = "Send the newsletter"
        '
        'rdoEmail
        '
        Me.rdoEmail.Location = New System.Drawing.Point(10, 42)
        Me.rdoEmail.Name = "rdoEmail"
        Me.rdoEmail.Size = New System.Drawing.Size(150, 20)
        Me.rdoEmail.TabIndex = 1
        Me.rdoEmail.Text = "By e-mail"
        '
        'tabDetails
        '
        Me.tabDetails.Controls.Add(Me.tabGeneral)
        Me.tabDetails.Controls.Add(Me.tabAdvanced)
        Me.tabDetails.Location = New System.Drawing.Point(12, 130)
        Me.tabDetails.Name = "tabDetails"
        Me.tabDetails.SelectedIndex = 0
        Me.tabDetails.Size = New System.Drawing.Size(468, 110)
        Me.tabDetails.TabIndex = 7
        '
        'tabGeneral
        '
        Me.tabGeneral.Controls.Add(Me.lblNotes)
        Me.tabGeneral.Controls.Add(Me.txtNotes)
        Me.tabGeneral.Location = New System.Drawing.Point(4, 22)
        Me.tabGeneral.Name = "tabGeneral"
        Me.tabGeneral.Size = New System.Drawing.Size(460, 84)
        Me.tabGeneral.TabIndex = 0
        Me.tabGeneral.Text = "General"
        '
        'lblNotes
        '
        Me.lblNotes.Location = New System.Drawing.Point(8, 10)
        Me.lblNotes.Name = "lblNotes"
        Me.lblNotes.Size = New System.Drawing.Size(60, 20)
        Me.lblNotes.TabIndex = 0
        Me.lblNotes.Text = "Notes:"
        '
        'txtNotes
        '
        Me.txtNotes.Location = New System.Drawing.Point(80, 8)
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.Size = New System.Drawing.Size(360, 20)
        Me.txtNotes.TabIndex = 1
        '
        'tabAdvanced
        '
        Me.tabAdvanced.Controls.Add(Me.chkActive)
        Me.tabAdvanced.Location = New System.Drawing.Point(4, 22)
        Me.tabAdvanced.Name = "tabAdvanced"
        Me.tabAdvanced.Size = New System.Drawing.Size(460, 84)
        Me.tabAdvanced.TabIndex = 1
        Me.tabAdvanced.Text = "Advanced"
        '
        'chkActive
        '
        Me.chkActive.Location = New System.Drawing.Point(8, 10)
        Me.chkActive.Name = "chkActive"
        Me.chkActive.Size = New System.Drawing.Size(150, 20)
        Me.chkActive.TabIndex = 0
        Me.chkActive.Text = "Active customer"
        '
        'dgvOrders
        '
        Me.dgvOrders.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colProduct, Me.colQuantity})
        Me.dgvOrders.Location = New System.Drawing.Point(12, 250)
        Me.dgvOrders.Name = "dgvOrders"
        Me.dgvOrders.Size = New System.Drawing.Size(468, 100)
        Me.dgvOrders.TabIndex = 8
        '
        'colProduct
        '
        Me.colProduct.HeaderText = "Product"
        Me.colProduct.Name = "colProduct"
        '
        'colQuantity
        '
        Me.colQuantity.HeaderText = "Quantity"
        Me.colQuantity.Name = "colQuantity"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(324, 360)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 9
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(405, 360)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "Cancel"
        '
        'MainForm
        '
        Me.ClientSize = New System.Drawing.Size(492, 418)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.dgvOrders)
        Me.Controls.Add(Me.tabDetails)
        Me.Controls.Add(Me.grpContact)
        Me.Controls.Add(Me.txtLastName)
        Me.Controls.Add(Me.lblLastName)
        Me.Controls.Add(Me.txtFirstName)
        Me.Controls.Add(Me.lblFirstName)
        Me.Controls.Add(Me.stsMain)
        Me.Controls.Add(Me.tlsMain)
        Me.Controls.Add(Me.mnuMain)
        Me.MainMenuStrip = Me.mnuMain
        Me.Name = "MainForm"
        Me.Text = "Customer"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlsMain As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents stsMain As System.Windows.Forms.StatusStrip
    Friend WithEvents tslReady As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblFirstName As System.Windows.Forms.Label
    Friend WithEvents txtFirstName As System.Windows.Forms.TextBox
    Friend WithEvents lblLastName As System.Windows.Forms.Label
    Friend WithEvents txtLastName As System.Windows.Forms.TextBox
    Friend WithEvents grpContact As System.Windows.Forms.GroupBox
    Friend WithEvents chkNewsletter As System.Windows.Forms.CheckBox
    Friend WithEvents rdoEmail As System.Windows.Forms.RadioButton
    Friend WithEvents tabDetails As System.Windows.Forms.TabControl
    Friend WithEvents tabGeneral As System.Windows.Forms.TabPage
    Friend WithEvents lblNotes As System.Windows.Forms.Label
    Friend WithEvents txtNotes As System.Windows.Forms.TextBox
    Friend WithEvents tabAdvanced As System.Windows.Forms.TabPage
    Friend WithEvents chkActive As System.Windows.Forms.CheckBox
    Friend WithEvents dgvOrders As System.Windows.Forms.DataGridView
    Friend WithEvents colProduct As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colQuantity As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

End Class
