Namespace Global.hgaddin2

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class AddinStartForm
        Inherits System.Windows.Forms.Form

        'Form overrides dispose to clean up the component list.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing AndAlso components IsNot Nothing Then
                    components.Dispose()
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.lblProject = New System.Windows.Forms.Label()
            Me.lblHelpProjectFile = New System.Windows.Forms.Label()
            Me.txtHelpProjectFile = New System.Windows.Forms.TextBox()
            Me.btnBrowseHelpProjectFile = New System.Windows.Forms.Button()
            Me.lblRootFolder = New System.Windows.Forms.Label()
            Me.txtRootFolder = New System.Windows.Forms.TextBox()
            Me.btnBrowseRootFolder = New System.Windows.Forms.Button()
            Me.lblHelpProvider = New System.Windows.Forms.Label()
            Me.txtHelpProvider = New System.Windows.Forms.TextBox()
            Me.lblFramePage = New System.Windows.Forms.Label()
            Me.txtFramePage = New System.Windows.Forms.TextBox()
            Me.chkAddJavaScript = New System.Windows.Forms.CheckBox()
            Me.btnOK = New System.Windows.Forms.Button()
            Me.btnCancel = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            '
            'lblProject
            '
            Me.lblProject.AutoSize = True
            Me.lblProject.Location = New System.Drawing.Point(12, 12)
            Me.lblProject.Name = "lblProject"
            Me.lblProject.TabIndex = 0
            '
            'lblHelpProjectFile
            '
            Me.lblHelpProjectFile.AutoSize = True
            Me.lblHelpProjectFile.Location = New System.Drawing.Point(12, 44)
            Me.lblHelpProjectFile.Name = "lblHelpProjectFile"
            Me.lblHelpProjectFile.TabIndex = 1
            Me.lblHelpProjectFile.Text = "Help project file (.hhp):"
            '
            'txtHelpProjectFile
            '
            Me.txtHelpProjectFile.Location = New System.Drawing.Point(160, 41)
            Me.txtHelpProjectFile.Name = "txtHelpProjectFile"
            Me.txtHelpProjectFile.Size = New System.Drawing.Size(280, 20)
            Me.txtHelpProjectFile.TabIndex = 2
            '
            'btnBrowseHelpProjectFile
            '
            Me.btnBrowseHelpProjectFile.Location = New System.Drawing.Point(446, 39)
            Me.btnBrowseHelpProjectFile.Name = "btnBrowseHelpProjectFile"
            Me.btnBrowseHelpProjectFile.Size = New System.Drawing.Size(30, 23)
            Me.btnBrowseHelpProjectFile.TabIndex = 3
            Me.btnBrowseHelpProjectFile.Text = "..."
            '
            'lblRootFolder
            '
            Me.lblRootFolder.AutoSize = True
            Me.lblRootFolder.Location = New System.Drawing.Point(12, 74)
            Me.lblRootFolder.Name = "lblRootFolder"
            Me.lblRootFolder.TabIndex = 4
            Me.lblRootFolder.Text = "Root folder:"
            '
            'txtRootFolder
            '
            Me.txtRootFolder.Location = New System.Drawing.Point(160, 71)
            Me.txtRootFolder.Name = "txtRootFolder"
            Me.txtRootFolder.Size = New System.Drawing.Size(280, 20)
            Me.txtRootFolder.TabIndex = 5
            '
            'btnBrowseRootFolder
            '
            Me.btnBrowseRootFolder.Location = New System.Drawing.Point(446, 69)
            Me.btnBrowseRootFolder.Name = "btnBrowseRootFolder"
            Me.btnBrowseRootFolder.Size = New System.Drawing.Size(30, 23)
            Me.btnBrowseRootFolder.TabIndex = 6
            Me.btnBrowseRootFolder.Text = "..."
            '
            'lblHelpProvider
            '
            Me.lblHelpProvider.AutoSize = True
            Me.lblHelpProvider.Location = New System.Drawing.Point(12, 104)
            Me.lblHelpProvider.Name = "lblHelpProvider"
            Me.lblHelpProvider.TabIndex = 7
            Me.lblHelpProvider.Text = "Help provider namespace:"
            '
            'txtHelpProvider
            '
            Me.txtHelpProvider.Location = New System.Drawing.Point(160, 101)
            Me.txtHelpProvider.Name = "txtHelpProvider"
            Me.txtHelpProvider.Size = New System.Drawing.Size(280, 20)
            Me.txtHelpProvider.TabIndex = 8
            '
            'lblFramePage
            '
            Me.lblFramePage.AutoSize = True
            Me.lblFramePage.Location = New System.Drawing.Point(12, 134)
            Me.lblFramePage.Name = "lblFramePage"
            Me.lblFramePage.TabIndex = 9
            Me.lblFramePage.Text = "Frame page:"
            '
            'txtFramePage
            '
            Me.txtFramePage.Location = New System.Drawing.Point(160, 131)
            Me.txtFramePage.Name = "txtFramePage"
            Me.txtFramePage.Size = New System.Drawing.Size(280, 20)
            Me.txtFramePage.TabIndex = 10
            '
            'chkAddJavaScript
            '
            Me.chkAddJavaScript.AutoSize = True
            Me.chkAddJavaScript.Location = New System.Drawing.Point(160, 161)
            Me.chkAddJavaScript.Name = "chkAddJavaScript"
            Me.chkAddJavaScript.TabIndex = 11
            Me.chkAddJavaScript.Text = "Add the script to each page"
            '
            'btnOK
            '
            Me.btnOK.Location = New System.Drawing.Point(320, 195)
            Me.btnOK.Name = "btnOK"
            Me.btnOK.Size = New System.Drawing.Size(75, 23)
            Me.btnOK.TabIndex = 12
            Me.btnOK.Text = "OK"
            '
            'btnCancel
            '
            Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.btnCancel.Location = New System.Drawing.Point(401, 195)
            Me.btnCancel.Name = "btnCancel"
            Me.btnCancel.Size = New System.Drawing.Size(75, 23)
            Me.btnCancel.TabIndex = 13
            Me.btnCancel.Text = "Cancel"
            '
            'AddinStartForm
            '
            Me.AcceptButton = Me.btnOK
            Me.CancelButton = Me.btnCancel
            Me.ClientSize = New System.Drawing.Size(490, 232)
            Me.Controls.Add(Me.lblProject)
            Me.Controls.Add(Me.lblHelpProjectFile)
            Me.Controls.Add(Me.txtHelpProjectFile)
            Me.Controls.Add(Me.btnBrowseHelpProjectFile)
            Me.Controls.Add(Me.lblRootFolder)
            Me.Controls.Add(Me.txtRootFolder)
            Me.Controls.Add(Me.btnBrowseRootFolder)
            Me.Controls.Add(Me.lblHelpProvider)
            Me.Controls.Add(Me.txtHelpProvider)
            Me.Controls.Add(Me.lblFramePage)
            Me.Controls.Add(Me.txtFramePage)
            Me.Controls.Add(Me.chkAddJavaScript)
            Me.Controls.Add(Me.btnOK)
            Me.Controls.Add(Me.btnCancel)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "AddinStartForm"
            Me.Text = "Help Generator"
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub

        Friend WithEvents lblProject As System.Windows.Forms.Label
        Friend WithEvents lblHelpProjectFile As System.Windows.Forms.Label
        Friend WithEvents txtHelpProjectFile As System.Windows.Forms.TextBox
        Friend WithEvents btnBrowseHelpProjectFile As System.Windows.Forms.Button
        Friend WithEvents lblRootFolder As System.Windows.Forms.Label
        Friend WithEvents txtRootFolder As System.Windows.Forms.TextBox
        Friend WithEvents btnBrowseRootFolder As System.Windows.Forms.Button
        Friend WithEvents lblHelpProvider As System.Windows.Forms.Label
        Friend WithEvents txtHelpProvider As System.Windows.Forms.TextBox
        Friend WithEvents lblFramePage As System.Windows.Forms.Label
        Friend WithEvents txtFramePage As System.Windows.Forms.TextBox
        Friend WithEvents chkAddJavaScript As System.Windows.Forms.CheckBox
        Friend WithEvents btnOK As System.Windows.Forms.Button
        Friend WithEvents btnCancel As System.Windows.Forms.Button

    End Class

End Namespace
