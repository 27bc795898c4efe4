''' <summary>
''' A panel of generic type hosted on a "Generic" form; processor tests expect its description to
''' fail and the form to be left out.
''' </summary>
Public Class Holder(Of T)
    Inherits System.Windows.Forms.Panel
End Class

Public Class GenericForm
    Inherits System.Windows.Forms.Form
    Friend WithEvents pnlHolder As New Holder(Of String) With {.Name = "pnlHolder"}

    Public Sub New()
        Controls.Add(pnlHolder)
        Text = "Generic"
    End Sub
End Class
