''' <summary>
''' Takes pictures of windows as they are on the screen.
''' </summary>
Friend Class ScreenshotHelper

	''' <summary>
	''' The whole window with its frame, or Nothing when the handle is no window of this process.
	''' </summary>
	Friend Shared Function CaptureWindowByHwnd(ByVal hWnd As Integer, ByVal bringWindowToTop As Boolean) As Image
		Dim window As Control = Control.FromHandle(New IntPtr(hWnd))
		If window Is Nothing Then Return Nothing
		Dim bounds As Rectangle = window.Bounds
		If window.Parent IsNot Nothing Then bounds = window.Parent.RectangleToScreen(bounds)
		Return CaptureScreen(window, bringWindowToTop, bounds)
	End Function

	''' <summary>
	''' The rectangle at left, top of the window's client area, or Nothing when the handle is no
	''' window of this process.
	''' </summary>
	Friend Shared Function CaptureWindow(ByVal handle As IntPtr, ByVal bringToTop As Boolean, ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer) As Image
		Dim window As Control = Control.FromHandle(handle)
		If window Is Nothing Then Return Nothing
		Return CaptureScreen(window, bringToTop, New Rectangle(window.PointToScreen(New Point(left, top)), New Size(width, height)))
	End Function

	Private Shared Function CaptureScreen(ByVal window As Control, ByVal bringToTop As Boolean, ByVal bounds As Rectangle) As Image
		If bringToTop Then window.TopLevelControl.BringToFront()
		window.Update()
		Application.DoEvents()
		Dim picture As New Bitmap(bounds.Width, bounds.Height)
		Using g As Graphics = Graphics.FromImage(picture)
			g.CopyFromScreen(bounds.Location, Point.Empty, bounds.Size)
		End Using
		Return picture
	End Function

End Class
