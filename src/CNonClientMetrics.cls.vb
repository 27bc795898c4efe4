' Reads the window non-client metrics from Windows and caches them for later size calculations.
' SearchMetrics fills six private integers from a NONCLIENTMETRICS structure through
' SystemParametersInfo. The read-only properties and GetFormNCM only return those cached values,
' so every value is zero until SearchMetrics has succeeded. GetFormNCM turns a numeric border
' style into the caption height it implies.
Imports System.Runtime.InteropServices

Namespace Global.hgutils

Friend Class CNonClientMetrics

#Region "Global Variables" ' --------------------------------------------------

    ''' <summary>
    ''' MaxHeight holds the normal caption height and MinHeight the small caption height, as
    ''' SearchMetrics assigns them; both stay 0 until a successful call.
    ''' </summary>
    Private mlngMaxHeight As Integer
    Private mlngMinHeight As Integer
    Private mlngHeightMenus As Integer
    Private mlngBorderWidth As Integer
    Private mlngScrollWidth As Integer
    Private mlngScrollHeight As Integer

#End Region

#Region "Properties" ' -------------------------------------------------------------

    Public ReadOnly Property MaxHeight As Integer
        Get
            MaxHeight = mlngMaxHeight
        End Get
    End Property

    Public ReadOnly Property MinHeight As Integer
        Get
            MinHeight = mlngMinHeight
        End Get
    End Property

    Public ReadOnly Property HeightMenus As Integer
        Get
            HeightMenus = mlngHeightMenus
        End Get
    End Property

    Public ReadOnly Property BorderWidth As Integer
        Get
            BorderWidth = mlngBorderWidth
        End Get
    End Property

    Public ReadOnly Property ScrollWidth As Integer
        Get
            ScrollWidth = mlngScrollWidth
        End Get
    End Property

    Public ReadOnly Property ScrollHeight As Integer
        Get
            ScrollHeight = mlngScrollHeight
        End Get
    End Property

#End Region

#Region "Methods"

    Public Sub SearchMetrics()
        ' Any exception inside the call is swallowed, so the cached values stay as they were,
        ' which is zero on a fresh instance.
        On Error Resume Next

        Const SPI_GETNONCLIENTMETRICS As Integer = 41

        Dim objMetrics As User32.NONCLIENTMETRICS
        objMetrics = New User32.NONCLIENTMETRICS()
        ' The Win32 call requires cbSize to hold the structure's size before the call.
        ' Marshal.SizeOf measures the unmanaged layout, not the managed one.
        objMetrics.cbSize = System.Runtime.InteropServices.Marshal.SizeOf(objMetrics)
        ' The second argument repeats the size. A zero return means failure, and then no cached
        ' field is touched.
        Dim blnRetVal As Boolean = User32.SystemParametersInfo(SPI_GETNONCLIENTMETRICS, objMetrics.cbSize, objMetrics, 0) <> 0
        If blnRetVal Then
            mlngMaxHeight = objMetrics.iCaptionHeight
            mlngMinHeight = objMetrics.iSMCaptionHeight
            mlngHeightMenus = objMetrics.iMenuHeight
            mlngBorderWidth = objMetrics.iBorderWidth
            mlngScrollWidth = objMetrics.iScrollWidth
            mlngScrollHeight = objMetrics.iScrollHeight
        End If

    End Sub

    ''' <summary>
    ''' Calcul du border style
    ''' </summary>
    Public Function GetFormNCM(ByVal vlngBorderStyle As Integer) As Integer
        On Error GoTo ERR_GetFormNCM

        Dim lngData As Integer
        ' Styles 1, 2 and 3 give the normal caption height and 4 and 5 the small one. Style 0, or
        ' any unlisted value, gives 0 because lngData starts at 0. For example, after
        ' SearchMetrics read a caption height of 23, GetFormNCM(2) returns 23.
        Select Case vlngBorderStyle
            Case 0
                lngData = 0
            Case 3
                lngData = mlngMaxHeight
            Case 1
                lngData = mlngMaxHeight
            Case 4
                lngData = mlngMinHeight
            Case 2
                lngData = mlngMaxHeight
            Case 5
                lngData = mlngMinHeight
        End Select
End_GetFormNCM:
        GetFormNCM = lngData
        Exit Function
' On any error the result is forced to 0 and control rejoins the single exit point.
ERR_GetFormNCM:
        lngData = 0
        Resume End_GetFormNCM


    End Function

#End Region 'Methods

End Class

End Namespace
