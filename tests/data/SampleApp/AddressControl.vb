''' <summary>
''' Empty class; processor tests expect an AddressControl page in forms.htm.
''' </summary>
Public Class AddressControl
End Class
