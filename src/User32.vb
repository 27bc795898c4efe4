Option Strict Off
Option Explicit On

''' <summary>
''' Declarations of user32 calls for the window frame metrics and for walking child windows.
''' </summary>
Namespace Global

Friend Module User32

	''' <summary>
	''' Sequential layout with CharSet Auto makes the marshaler use the same character width as the
	''' Auto declaration of SystemParametersInfo, so the structure has the size that entry point
	''' expects.
	''' </summary>
	<System.Runtime.InteropServices.StructLayoutAttribute(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Auto)> Structure LOGFONT
		Dim lfHeight As Integer
		Dim lfWidth As Integer
		Dim lfEscapement As Integer
		Dim lfOrientation As Integer
		Dim lfWeight As Integer
		Dim lfItalic As Byte
		Dim lfUnderline As Byte
		Dim lfStrikeOut As Byte
		Dim lfCharSet As Byte
		Dim lfOutPrecision As Byte
		Dim lfClipPrecision As Byte
		Dim lfQuality As Byte
		Dim lfPitchAndFamily As Byte
		''' <summary>
		''' ByValTStr with SizeConst 32 lays the face name inline as 32 characters, the fixed
		''' face-name buffer of the native LOGFONT, and a longer name is cut short when marshaled.
		''' </summary>
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=32)> Dim lfFaceName As String
	End Structure

	''' <summary>
	''' Sizes of the non-client parts of a window. cbSize must hold the structure's size before
	''' SystemParametersInfo reads into it.
	''' </summary>
	<System.Runtime.InteropServices.StructLayoutAttribute(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Auto)> Structure NONCLIENTMETRICS
		Dim cbSize As Integer
		Dim iBorderWidth As Integer
		Dim iScrollWidth As Integer
		Dim iScrollHeight As Integer
		Dim iCaptionWidth As Integer
		Dim iCaptionHeight As Integer
		Dim lfCaptionFont As LOGFONT
		Dim iSMCaptionWidth As Integer
		Dim iSMCaptionHeight As Integer
		Dim lfSMCaptionFont As LOGFONT
		Dim iMenuWidth As Integer
		Dim iMenuHeight As Integer
		Dim lfMenuFont As LOGFONT
		Dim lfStatusFont As LOGFONT
		Dim lfMessageFont As LOGFONT
	End Structure

	''' <summary>
	''' ByRef lets the call fill in the caller's structure, and a zero result means the call failed.
	''' </summary>
	Public Declare Auto Function SystemParametersInfo Lib "user32.dll" (ByVal uiAction As Integer, ByVal uiParam As Integer, ByRef pvParam As NONCLIENTMETRICS, ByVal fWinIni As Integer) As Integer

	Private Delegate Function EnumWindowsProc(ByVal hWnd As IntPtr, ByVal lParam As IntPtr) As Boolean
	''' <summary>
	''' It is declared without Auto because the call takes no string. The delegate only has to live
	''' while the call runs, because the enumeration finishes before the call returns.
	''' </summary>
	Private Declare Function EnumChildWindows Lib "user32.dll" (ByVal hWndParent As IntPtr, ByVal lpEnumFunc As EnumWindowsProc, ByVal lParam As IntPtr) As Boolean
	Private Declare Auto Function GetWindowTextLength Lib "user32.dll" (ByVal hWnd As IntPtr) As Integer
	Private Declare Auto Function GetWindowText Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal lpString As System.Text.StringBuilder, ByVal nMaxCount As Integer) As Integer

	''' <summary>
	''' All windows below the parent, at any depth, in the order Windows lists them.
	''' </summary>
	Public Function GetChildWindows(ByVal parent As IntPtr) As List(Of IntPtr)
		Dim result As New List(Of IntPtr)
		' The callback returns True each time, so the enumeration goes on to the last descendant.
		' lParam is not used because the list is reached through the closure, and a parent with no
		' children gives an empty list.
		EnumChildWindows(parent, Function(hWnd As IntPtr, lParam As IntPtr)
									 result.Add(hWnd)
									 Return True
								 End Function, IntPtr.Zero)
		Return result
	End Function

	Public Function WindowText(ByVal hWnd As IntPtr) As String
		' The buffer is one longer than the text because nMaxCount counts the terminating null: 5
		' characters need a buffer of 6, and a window with no text gets 1 and yields an empty
		' string.
		Dim sb As New System.Text.StringBuilder(GetWindowTextLength(hWnd) + 1)
		GetWindowText(hWnd, sb, sb.Capacity)
		Return sb.ToString()
	End Function

End Module

End Namespace
