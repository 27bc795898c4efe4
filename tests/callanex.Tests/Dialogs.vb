''' <summary>
''' Answers the modal dialogs that a test's call opens, as a user would, and keeps their texts: a
''' message box by its text, another dialog (noted by its type) with Cancel.
''' </summary>
Friend Class Dialogs
    Implements IDisposable

    Private ReadOnly _timer As New Timer With {.Interval = 100}
    Private ReadOnly _answer As Func(Of String, DialogResult)
    Private ReadOnly _testForm As Form
    Public ReadOnly Texts As New List(Of String)

    ''' <summary>answer gives the button for a message, OK when it is Nothing; testForm is left alone.</summary>
    Public Sub New(Optional ByVal answer As Func(Of String, DialogResult) = Nothing, Optional ByVal testForm As Form = Nothing)
        _answer = If(answer, Function(text) DialogResult.OK)
        _testForm = testForm
        AddHandler _timer.Tick, AddressOf OnTick
        _timer.Start()
    End Sub

    Private Sub OnTick(ByVal sender As Object, ByVal e As EventArgs)
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If form Is _testForm OrElse Not form.Visible OrElse Not form.Modal Then Continue For
            Dim field = form.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            Dim text As String = If(field Is Nothing, form.GetType().Name, CStr(field?.GetValue(form)))
            Texts.Add(text)
            form.DialogResult = If(field Is Nothing, DialogResult.Cancel, _answer(text))
        Next
    End Sub

    Public Function Saw(ByVal part As String) As Boolean
        Return Texts.Any(Function(t) t.Contains(part))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Dispose()
    End Sub
End Class
