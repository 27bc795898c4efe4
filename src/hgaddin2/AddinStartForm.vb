Namespace Global.hgaddin2

    ''' <summary>
    ''' Asks for the settings of a help generation run.
    ''' </summary>
    Public Class AddinStartForm

        ''' <summary>
        ''' The value is only shown and never read back: a value of Calc puts "Project: Calc" on the
        ''' label.
        ''' </summary>
        Public WriteOnly Property ProjectName() As String
            Set(ByVal value As String)
                lblProject.Text = "Project: " & value
            End Set
        End Property

        ''' <summary>
        ''' The text comes back exactly as typed or picked, neither trimmed nor checked, so it may
        ''' be empty or name a file that does not exist.
        ''' </summary>
        Public ReadOnly Property HelpProjectFile() As String
            Get
                Return txtHelpProjectFile.Text
            End Get
        End Property

        ''' <summary>
        ''' The text is not trimmed: btnOK_Click only requires some non-blank text, so surrounding
        ''' spaces reach the caller.
        ''' </summary>
        Public ReadOnly Property RootFolder() As String
            Get
                Return txtRootFolder.Text
            End Get
        End Property

        ''' <summary>An empty namespace adds no help provider to the forms.</summary>
        Public ReadOnly Property HelpProvider() As String
            Get
                Return txtHelpProvider.Text
            End Get
        End Property

        Public ReadOnly Property AddJavaScript() As Boolean
            Get
                Return chkAddJavaScript.Checked
            End Get
        End Property

        Public ReadOnly Property FramePage() As String
            Get
                Return txtFramePage.Text
            End Get
        End Property

        ''' <summary>
        ''' Cancelling leaves the box as it was. The filter only narrows what the dialog lists, and
        ''' a name typed into the box is still taken.
        ''' </summary>
        Private Sub btnBrowseHelpProjectFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowseHelpProjectFile.Click
            Using dlg As New OpenFileDialog
                dlg.Filter = "HTML Help project (*.hhp)|*.hhp"
                If dlg.ShowDialog(Me) = DialogResult.OK Then txtHelpProjectFile.Text = dlg.FileName
            End Using
        End Sub

        Private Sub btnBrowseRootFolder_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowseRootFolder.Click
            Using dlg As New FolderBrowserDialog
                If dlg.ShowDialog(Me) = DialogResult.OK Then txtRootFolder.Text = dlg.SelectedPath
            End Using
        End Sub

        ''' <summary>The pages are written into the root folder, so it cannot be left empty.</summary>
        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            ' Text of spaces only counts as empty. Returning before DialogResult is set keeps the
            ' form open, with the root folder box focused.
            If txtRootFolder.Text.Trim().Length = 0 Then
                MessageBox.Show(Me, "Choose the root folder for the help pages.", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtRootFolder.Focus()
                Return
            End If
            ' Setting DialogResult closes a form shown with ShowDialog, which then returns OK to
            ' the caller.
            DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
