''' <summary>The settings dialog, opened directly: the licence check stands before it in Connect.</summary>
Public Class AddinStartFormTests

    <Fact>
    Public Sub OkGivesBackTheSettings()
        Using form As New hgaddin2.AddinStartForm
            form.ProjectName = "Shop"
            ' Shown fires while ShowDialog is running modally, so the test fills in the fields and
            ' clicks OK from inside the dialog, and ShowDialog returns only after that click
            ' closes it.
            AddHandler form.Shown, Sub()
                                       Assert.Equal("Project: Shop", form.lblProject.Text)
                                       form.txtHelpProjectFile.Text = "/help/Shop.hhp"
                                       form.txtRootFolder.Text = "/help/pages"
                                       form.txtHelpProvider.Text = "Shop.chm"
                                       form.txtFramePage.Text = "frame.htm"
                                       form.chkAddJavaScript.Checked = True
                                       form.btnOK.PerformClick()
                                   End Sub
            Assert.Equal(DialogResult.OK, form.ShowDialog())
            ' The four strings are compared as one array, so a single assertion checks that each
            ' text box reaches its own property.
            Assert.Equal({"/help/Shop.hhp", "/help/pages", "Shop.chm", "frame.htm"}, {form.HelpProjectFile, form.RootFolder, form.HelpProvider, form.FramePage})
            Assert.True(form.AddJavaScript)
        End Using
    End Sub

    <Fact>
    Public Sub AnEmptyRootFolderIsRefused()
        Using form As New hgaddin2.AddinStartForm, dialogs As New Dialogs(testForm:=form)
            Dim stillOpen As Boolean
            AddHandler form.Shown, Sub()
                                       form.btnOK.PerformClick()
                                       ' This is read straight after the OK click: if the form is
                                       ' still visible with no DialogResult, the refused OK did
                                       ' not close it.
                                       stillOpen = form.Visible AndAlso form.DialogResult = DialogResult.None
                                       ' Cancel is what ends the modal loop here, so ShowDialog
                                       ' returns Cancel.
                                       form.btnCancel.PerformClick()
                                   End Sub
            Assert.Equal(DialogResult.Cancel, form.ShowDialog())
            Assert.True(stillOpen)
            ' The dialog must show exactly one message, the one about the root folder.
            Assert.Equal({"Choose the root folder for the help pages."}, dialogs.Texts)
            Assert.Equal("", form.HelpProvider)
        End Using
    End Sub

End Class
