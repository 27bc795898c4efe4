' Wraps the oleacc.dll accessibility API: function declarations, object-ID, state-flag and role
' constants, and one helper that finds the window under a screen point. The helper calls
' AccessibleObjectFromPoint, then WindowFromAccessibleObject on the object it gets back. It moves
' to the next step only when the previous HRESULT is zero. The state flags are single bits that
' combine into one Integer. The role numbers are the values GetRoleText turns into text.
Option Strict Off
Option Explicit On

Module oleacc
	' CHILDID parameter
	Public Const CHILDID_SELF As Integer = 0

    'WindowFromAccessibleObject
    Function WindowFromAccessibleObjectFromPoint(ByVal pt As Point) As IntPtr
        ' o holds each HRESULT in turn. iac and ChildID start as Nothing, so they stay defined if
        ' the first call fails.
        Dim hWnd As IntPtr, iac As Accessibility.IAccessible = Nothing, o As Integer, ChildID As Object = Nothing
        ' The result is an HRESULT. 0 is S_OK, and only then are iac and ChildID filled.
        o = AccessibleObjectFromPoint(pt, iac, ChildID)
        If o = 0 Then
            ' Reuses o for the second HRESULT. hWnd is passed ByRef and is only meaningful when
            ' this call returns 0.
            o = WindowFromAccessibleObject(iac, hWnd)
            ' A window is returned only when both calls succeeded and the handle value is
            ' positive. A zero handle falls through to the failure return.
            If o = 0 AndAlso hWnd.ToInt32 > 0 Then Return hWnd
        End If
        ' Nothing converts to IntPtr.Zero, so callers get a zero handle on every failure path.
        Return Nothing
    End Function

    ''' <summary>
    ''' The empty body is never run. DllImport binds the call to the oleacc.dll export of the same
    ''' name.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("oleacc.dll")>
    Function WindowFromAccessibleObject(ByVal pacc As Accessibility.IAccessible, ByRef phwnd As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' The Point structure is passed by value. accObj comes back marshaled as a COM interface, and
    ''' ChildID receives a VARIANT as Object.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("oleacc.dll")>
    Function AccessibleObjectFromPoint(ByVal pt As Point, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)> ByRef accObj As Accessibility.IAccessible, ByRef ChildID As Object) As Integer
    End Function

    ''' <summary>
    ''' The caller must allocate rgvarChildren with at least cChildren slots; pcObtained reports how
    ''' many were actually filled. The HRESULT is declared UInteger, so failure codes read as large
    ''' unsigned numbers instead of negatives.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("oleacc.dll")>
    Function AccessibleChildren(ByVal paccContainer As Accessibility.IAccessible, ByVal iChildStart As Integer, ByVal cChildren As Integer, <System.Runtime.InteropServices.Out(), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPArray)> ByVal rgvarChildren() As Object,
        ByRef pcObtained As Integer) As UInteger
    End Function

    ''' <summary>
    ''' dwId takes one of the OBJID constants below, and riid names the interface wanted. The result
    ''' is marshaled as IUnknown into ppvObject.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("oleacc.dll")>
    Function AccessibleObjectFromWindow(ByVal Hwnd As IntPtr, ByVal dwId As Integer, ByRef riid As System.Guid,
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown)> ByRef ppvObject As Object) As Integer
    End Function


    ' OBJID constants
    Public Const OBJID_WINDOW As Integer = &H0
    ''' <summary>
    ''' Hex literals typed Integer are signed, so &amp;HFFFFFFFF is -1, &amp;HFFFFFFFC
    ''' (OBJID_CLIENT) is -4 and &amp;HFFFFFFF0 is -16.
    ''' </summary>
    Public Const OBJID_SYSMENU As Integer = &HFFFFFFFF
    Public Const OBJID_TITLEBAR As Integer = &HFFFFFFFE
    Public Const OBJID_MENU As Integer = &HFFFFFFFD
    Public Const OBJID_CLIENT As Integer = &HFFFFFFFC
    Public Const OBJID_VSCROLL As Integer = &HFFFFFFFB
    Public Const OBJID_HSCROLL As Integer = &HFFFFFFFA
    Public Const OBJID_SIZEGRIP As Integer = &HFFFFFFF9
    Public Const OBJID_CARET As Integer = &HFFFFFFF8
    Public Const OBJID_CURSOR As Integer = &HFFFFFFF7
    Public Const OBJID_ALERT As Integer = &HFFFFFFF6
    Public Const OBJID_SOUND As Integer = &HFFFFFFF5
    Public Const OBJID_QUERYCLASSNAMEIDX As Integer = &HFFFFFFF4
    Public Const OBJID_NATIVEOM As Integer = &HFFFFFFF0

    ' State constants
    Public Const STATE_NORMAL As Short = 0
    ''' <summary>
    ''' Each flag is a separate bit, so states combine with Or and are tested with And.
    ''' STATE_NORMAL, being 0, is the absence of every flag.
    ''' </summary>
    Public Const STATE_UNAVAILABLE As Integer = &H1 ' disabled
    Public Const STATE_SELECTED As Integer = &H2 '
    Public Const STATE_FOCUSED As Integer = &H4 '
    Public Const STATE_PRESSED As Integer = &H8 '
    Public Const STATE_CHECKED As Integer = &H10 '
    Public Const STATE_MIXED As Integer = &H20 '3-state checkbox or toolbar button
    Public Const STATE_INDETERMINATE As Integer = &H20 'same as mixed !
    Public Const STATE_READONLY As Integer = &H40 '
    Public Const STATE_HOTTRACKED As Integer = &H80 '
    Public Const STATE_DEFAULT As Integer = &H100 '
    Public Const STATE_EXPANDED As Integer = &H200 '
    Public Const STATE_COLLAPSED As Integer = &H400 '
    Public Const STATE_BUSY As Integer = &H800 '
    Public Const STATE_FLOATING As Integer = &H1000 ' children "floating" (not adjacent to parent)
    Public Const STATE_MARQUEED As Integer = &H2000 '
    Public Const STATE_ANIMATED As Integer = &H4000 '
    ''' <summary>
    ''' These literals fit in a positive Integer, so &amp;H8000 is 32768, not a negative Short
    ''' value.
    ''' </summary>
    Public Const STATE_INVISIBLE As Integer = &H8000 '
    Public Const STATE_OFFSCREEN As Integer = &H10000 ' clipped out of view
    Public Const STATE_SIZEABLE As Integer = &H20000 '
    Public Const STATE_MOVEABLE As Integer = &H40000 '
    Public Const STATE_SELFVOICING As Integer = &H80000 ' not implemented
    Public Const STATE_FOCUSABLE As Integer = &H100000 '
    Public Const STATE_SELECTABLE As Integer = &H200000 ' 
    Public Const STATE_LINKED As Integer = &H400000 '
    Public Const STATE_TRAVERSED As Integer = &H800000 '
    Public Const STATE_MULTISELECTABLE As Integer = &H1000000 ' supports multiple selection
    Public Const STATE_EXTSELECTABLE As Integer = &H2000000 ' supports extended selection
    Public Const STATE_ALERT_LOW As Integer = &H4000000 ' this information is of low priority
    Public Const STATE_ALERT_MEDIUM As Integer = &H8000000 ' this information is of medium priority
    Public Const STATE_ALERT_HIGH As Integer = &H10000000 ' this information is of high priority
    Public Const STATE_PROTECTED As Integer = &H20000000 ' access to this is restricted
    ''' <summary>
    ''' Thirty one-bits, covering &amp;H1 through &amp;H20000000, so ANDing a state with this mask
    ''' keeps only the flags declared above.
    ''' </summary>
    Public Const STATE_VALID As Integer = &H3FFFFFFF

    ''' <summary>
    ''' The ANSI entry point writes the state's text into szState, up to cchStateMax characters. The
    ''' string passed in must therefore already be at least that long.
    ''' </summary>
    Declare Function GetStateText Lib "oleacc" Alias "GetStateTextA" (ByVal dwState As Integer, ByVal szState As String, ByVal cchStateMax As Integer) As Integer


    ' Role constants
    Public Const ROLE_TITLEBAR As Integer = &H1
    ''' <summary>
    ''' Role numbers run consecutively from 1 (ROLE_TITLEBAR) up to &amp;H3D, which is 61
    ''' (ROLE_CLOCK).
    ''' </summary>
    Public Const ROLE_MENUBAR As Integer = &H2
    Public Const ROLE_SCROLLBAR As Integer = &H3
    Public Const ROLE_GRIP As Integer = &H4
    Public Const ROLE_SOUND As Integer = &H5
    Public Const ROLE_CURSOR As Integer = &H6
    Public Const ROLE_CARET As Integer = &H7
    Public Const ROLE_ALERT As Integer = &H8
    Public Const ROLE_WINDOW As Integer = &H9
    Public Const ROLE_CLIENT As Integer = &HA
    Public Const ROLE_MENUPOPUP As Integer = &HB
    Public Const ROLE_MENUITEM As Integer = &HC
    Public Const ROLE_TOOLTIP As Integer = &HD
    Public Const ROLE_APPLICATION As Integer = &HE
    Public Const ROLE_DOCUMENT As Integer = &HF
    Public Const ROLE_PANE As Integer = &H10
    Public Const ROLE_CHART As Integer = &H11
    Public Const ROLE_DIALOG As Integer = &H12
    Public Const ROLE_BORDER As Integer = &H13
    Public Const ROLE_GROUPING As Integer = &H14
    Public Const ROLE_SEPARATOR As Integer = &H15
    Public Const ROLE_TOOLBAR As Integer = &H16
    Public Const ROLE_STATUSBAR As Integer = &H17
    Public Const ROLE_TABLE As Integer = &H18
    Public Const ROLE_COLUMNHEADER As Integer = &H19
    Public Const ROLE_ROWHEADER As Integer = &H1A
    Public Const ROLE_COLUMN As Integer = &H1B
    Public Const ROLE_ROW As Integer = &H1C
    Public Const ROLE_CELL As Integer = &H1D
    Public Const ROLE_LINK As Integer = &H1E
    Public Const ROLE_HELPBALLOON As Integer = &H1F
    Public Const ROLE_CHARACTER As Integer = &H20
    Public Const ROLE_LIST As Integer = &H21
    Public Const ROLE_LISTITEM As Integer = &H22
    Public Const ROLE_OUTLINE As Integer = &H23
    Public Const ROLE_OUTLINEITEM As Integer = &H24
    Public Const ROLE_PAGETAB As Integer = &H25
    Public Const ROLE_PROPERTYPAGE As Integer = &H26
    Public Const ROLE_INDICATOR As Integer = &H27
    Public Const ROLE_GRAPHIC As Integer = &H28
    Public Const ROLE_STATICTEXT As Integer = &H29
    Public Const ROLE_TEXT As Integer = &H2A
    Public Const ROLE_PUSHBUTTON As Integer = &H2B
    Public Const ROLE_CHECKBUTTON As Integer = &H2C
    Public Const ROLE_RADIOBUTTON As Integer = &H2D
    Public Const ROLE_COMBOBOX As Integer = &H2E
    Public Const ROLE_DROPLIST As Integer = &H2F
    Public Const ROLE_PROGRESSBAR As Integer = &H30
    Public Const ROLE_DIAL As Integer = &H31
    Public Const ROLE_HOTKEYFIELD As Integer = &H32
    Public Const ROLE_SLIDER As Integer = &H33
    Public Const ROLE_SPINBUTTON As Integer = &H34
    Public Const ROLE_DIAGRAM As Integer = &H35
    Public Const ROLE_ANIMATION As Integer = &H36
    Public Const ROLE_EQUATION As Integer = &H37
    Public Const ROLE_BUTTONDROPDOWN As Integer = &H38
    Public Const ROLE_BUTTONMENU As Integer = &H39
    Public Const ROLE_BUTTONDROPDOWNGRID As Integer = &H3A
    Public Const ROLE_WHITESPACE As Integer = &H3B
    Public Const ROLE_PAGETABLIST As Integer = &H3C
    Public Const ROLE_CLOCK As Integer = &H3D

    ''' <summary>
    ''' lpszRole must have capacity of at least cchRoleMax characters. The role's text is written
    ''' into it, and the return value is the character count.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("oleacc.dll")>
    Function GetRoleText(ByVal dwRole As UInteger, <System.Runtime.InteropServices.Out> ByVal lpszRole As System.Text.StringBuilder, ByVal cchRoleMax As UInteger) As UInteger
    End Function
End Module
