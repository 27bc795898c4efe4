Option Strict Off
Option Explicit On

''' <summary>
''' Declarations of GDI calls for palette handling and copying between device contexts.
''' </summary>
Friend Module GDI32
	
	''' <summary>
	''' Bit in the GetDeviceCaps(hdc, RASTERCAPS) result. Test it with And; a nonzero result means
	''' the device is palette-based.
	''' </summary>
	Public Const RC_PALETTE As Integer = &H100 'Palette handling is available
	Public Const RASTERCAPS As Integer = 38 'Used for GetDeviceCaps(). Returns raster capabilities
	Public Const SIZEPALETTE As Integer = 104 'Used for GetDeviceCaps(). Returns only the number of system-reserved colors in palette
	
	<System.Runtime.InteropServices.StructLayoutAttribute(System.Runtime.InteropServices.LayoutKind.Sequential)> Structure PALETTEENTRY
		Dim peRed As Byte 'The red intensity value for this logical palette entry
		Dim peGreen As Byte 'The green intensity value for this logical palette entry
		Dim peBlue As Byte 'The blue intensity value for this logical palette entry
		Dim peFlags As Byte 'Palette entry flags. We will not use this field.
	End Structure
	
	<System.Runtime.InteropServices.StructLayoutAttribute(System.Runtime.InteropServices.LayoutKind.Sequential)> Structure LOGPALETTE
		Dim palVersion As Short
		Dim palNumEntries As Short
		<VBFixedArray(255)> Dim palPalEntry() As PALETTEENTRY
		Public Sub Initialize()
			' 256 entries, indices 0 to 255, as VBFixedArray(255) declares. Until Initialize is
			' called, palPalEntry is Nothing.
			ReDim palPalEntry(255)
		End Sub
	End Structure
	
	''' <summary>
	''' A DC from CreateCompatibleDC must be released with DeleteDC. SelectObject returns the
	''' previously selected object, which should be selected back before the DC is deleted.
	''' </summary>
	Public Declare Function CreateCompatibleDC Lib "GDI32.DLL" (ByVal hdc As IntPtr) As IntPtr
	Public Declare Function CreateCompatibleBitmap Lib "GDI32.DLL" (ByVal hdc As IntPtr, ByVal nWidth As Integer, ByVal nHeight As Integer) As IntPtr
	Public Declare Function GetDeviceCaps Lib "GDI32.DLL" (ByVal hdc As IntPtr, ByVal iCapabilitiy As Integer) As Integer
	Public Declare Function GetSystemPaletteEntries Lib "GDI32.DLL" (ByVal hdc As IntPtr, ByVal wStartIndex As Integer, ByVal wNumEntries As Integer, ByRef lpPaletteEntries As PALETTEENTRY) As Integer
	Public Declare Function CreatePalette Lib "GDI32.DLL" (ByRef lpLogPalette As LOGPALETTE) As IntPtr
	Public Declare Function SelectObject Lib "GDI32.DLL" (ByVal hdc As IntPtr, ByVal hObject As IntPtr) As IntPtr
	Public Declare Function BitBlt Lib "GDI32.DLL" (ByVal hDCDest As IntPtr, ByVal XDest As Integer, ByVal YDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hDCSrc As IntPtr, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal dwRop As Integer) As Integer
	Public Declare Function DeleteDC Lib "GDI32.DLL" (ByVal hdc As IntPtr) As Integer
	Public Declare Function SelectPalette Lib "GDI32.DLL" (ByVal hdc As IntPtr, ByVal hPalette As IntPtr, ByVal bForceBackground As Integer) As IntPtr
	Public Declare Function RealizePalette Lib "GDI32.DLL" (ByVal hdc As IntPtr) As Integer
	
	
End Module
