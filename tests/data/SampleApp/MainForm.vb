''' <summary>
''' Form whose mnuExit Click handler closes the form itself.
''' </summary>
Public Class MainForm

    Private Sub mnuExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuExit.Click
        Close()
    End Sub

End Class
