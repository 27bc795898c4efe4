''' <summary>
''' Form that processor tests open in the designer and list in contents.
''' </summary>
Public Class OptionsForm
End Class
