''' <summary>
''' Permite acceder a las propiedades de los objetos
''' </summary>
''' <remarks>
''' Pairs an object with one of its property descriptors so the value can be read or written by
''' name.
''' </remarks>
Friend Class WinFormProperty
    Implements IDisposable

    Private mobj As Object
    Private mpd As System.ComponentModel.PropertyDescriptor

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not mpd Is Nothing Then mpd = Nothing
            If Not mobj Is Nothing Then mobj = Nothing
        End If
    End Sub

    Public Sub New(ByVal robj As Object, ByVal rpd As System.ComponentModel.PropertyDescriptor)
        mobj = robj
        mpd = rpd
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return mpd.DisplayName
        End Get
    End Property

    ''' <summary>
    ''' The getter returns the value's string form, or Nothing for a property whose value is
    ''' Nothing.
    ''' </summary>
    Public Property Value() As Object
        Get
            Return mpd.GetValue(mobj)?.ToString
        End Get
        Set(ByVal value As Object)
            mpd.SetValue(mobj, value)
        End Set
    End Property

End Class
