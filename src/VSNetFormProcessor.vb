Option Compare Text
Imports System.ComponentModel.Design
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports System.Drawing


Imports EnvDTE80
Imports EnvDTE

Imports System.Windows.Automation

Imports System.Web
Imports System.Collections.Generic
Imports System.Windows.Forms

Friend Class VSNetFormProcessor
    Private Const mcstrModuleName As String = "VSNetFormProcessor"
    ''' <summary>
    ''' When False, form operations go through the Visual Studio designer window (activate, close,
    ''' designer caption); when True they act on the live window instead. The parameterless
    ''' constructor leaves it False.
    ''' </summary>
    Private mfIsRuntime As Boolean = False
    ''' <summary>
    ''' Set by Terminate; once True it stays True.
    ''' </summary>
    Private mfTerminated As Boolean

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Fixes design-time or runtime behaviour for the life of the instance, since no other member
    ''' assigns the flag.
    ''' </summary>
    Public Sub New(ByVal vfIsRuntime As Boolean)
        MyBase.New()
        mfIsRuntime = vfIsRuntime
    End Sub
    ''' <summary>
    ''' Brings the form forward, activating the designer window at design time or setting keyboard
    ''' focus at runtime, and returns its window handle as a 32-bit integer. robjComp must hold a
    ''' WinForm, otherwise DirectCast raises InvalidCastException to the caller because nothing here
    ''' catches it.
    ''' </summary>
    Friend Function ActivateComponent(ByRef robjComp As Object) As Integer
        'If this is runtime then the Form object should not be in design mode, and therefore should be visible
        Dim formActual As WinForm = DirectCast(robjComp, WinForm)
        If Not mfIsRuntime Then
            formActual.DesignerWindowActivate()
        Else
            formActual.SetFocus()
        End If
        Return formActual.Handle.ToInt32()
    End Function
    ''' <summary>
    ''' Only at design time does anything happen: the designer window is closed, saving changes when
    ''' vfSave is True and discarding them otherwise. The form is taken from rfrm, not from
    ''' robjComp.
    ''' </summary>
    Friend Sub ActualFormClose(ByRef robjComp As Object, ByRef rfrm As Object, Optional ByVal vfSave As Boolean = False)
        Dim formActual As WinForm = DirectCast(rfrm, WinForm)
        If Not mfIsRuntime Then

            If vfSave Then
                formActual.DesignerWindowClose(vsSaveChanges.vsSaveChangesYes)
            Else
                formActual.DesignerWindowClose(vsSaveChanges.vsSaveChangesNo)
            End If


        End If
    End Sub
    Private Sub ActualReportClose(ByRef robjComp As Object, ByRef rrpt As Object, Optional ByVal vfSave As Boolean = False)
    End Sub
    ''' <summary>
    ''' Reads the form's border style as an integer; if rformActual is not a WinForm the cast
    ''' failure is swallowed and 0 comes back.
    ''' </summary>
    Private Function BorderStyle(ByRef rformActual As Object) As Integer
        Dim intStyle As Integer = 0
        'System.Windows.Forms not supported
        Try
            Dim form = DirectCast(rformActual, WinForm)
            intStyle = form.BorderStyle
        Catch ex As Exception
        End Try
        Return intStyle
    End Function
    ''' <summary>
    ''' Late-bound read of Caption; under On Error Resume Next a failing read leaves strName as
    ''' Nothing, so the function returns Nothing rather than an empty string.
    ''' </summary>
    Private Function ComponentCaptionGet(ByRef robjComp As Object) As String
        On Error Resume Next
        Dim strName As String = robjComp.Caption
        Return strName
    End Function
    Private Function ComponentTypeName(ByRef robjComp As Object) As String
        Return "Form"
    End Function
    ''' <summary>
    ''' Design time reads the designer window's caption and runtime reads the object's Caption
    ''' late-bound; a failure on either path yields an empty string.
    ''' </summary>
    Private Function ComponentWindowCaptionGet(ByRef robjComp As Object) As String

        ' Pass back the Caption property from the Form object
        ComponentWindowCaptionGet = ""
        Try
            If Not mfIsRuntime Then
                ComponentWindowCaptionGet = DirectCast(robjComp, WinForm).DesignerWindowCaption
            Else
                ComponentWindowCaptionGet = robjComp.Caption
            End If
        Catch ex As Exception
            ComponentWindowCaptionGet = ""
        End Try
    End Function

    ''' <summary>
    ''' The caption comes from the Caption property when HasProperty reports one, and is read again
    ''' when the object's own IsWebControl member is True. Any late-binding error jumps to the exit
    ''' label and returns whatever was read so far, without the ampersand removal below.
    ''' </summary>
    Friend Function ControlCaptionGet(ByRef TheControl As Object) As String
        On Error GoTo GetControlCaptionExit

        ' Pass back the Caption property from the control
        ControlCaptionGet = ""


        If HasProperty(TheControl, "Caption") Then
            ControlCaptionGet = TheControl.Caption
        End If

        'if the control is a MAB style article control, else...

        If TheControl.IsWebControl Then
            ControlCaptionGet = TheControl.Caption
        End If

        ' Hotkey ampersands are stripped with count -1, so every one goes, e.g. "&Save" becomes
        ' "Save" and "A && B" becomes "A  B"; an empty or Nothing caption is returned as it is.
        If Not String.IsNullOrEmpty(ControlCaptionGet) Then
            ControlCaptionGet = Replace(ControlCaptionGet, "&", String.Empty, 1, -1, CompareMethod.Text)
        End If

GetControlCaptionExit:
        Exit Function
    End Function

    ''' <summary>
    ''' Returns GetNameControl's result, or an empty string if that call raises.
    ''' </summary>
    Friend Function ControlNameGet(ByRef TheControl As Object) As String

        On Error GoTo GetControlNameExit

        ControlNameGet = ""

        ControlNameGet = GetNameControl(TheControl)

GetControlNameExit:
        Exit Function 'Function Terminating Point

    End Function
    ''' <summary>
    ''' Reads a named property by reflection; for a WinFormControl it reads the wrapped Control
    ''' rather than the wrapper. Any failure, such as a missing property or a Nothing Control, gives
    ''' an empty string, and CStr of a Nothing value gives an empty string as well.
    ''' </summary>
    Friend Function GetPropertyValue(ByRef TheObject As Object, ByVal PropertyName As String) As String
        Dim propertyValue = String.Empty
        Try
            'the Control of a WinFormControl could be a DataGridViewColumn which does not have an AccessibleName property
            If TypeOf TheObject Is WinFormControl Then
                propertyValue = _
                    CStr(TheObject.Control.GetType().InvokeMember(PropertyName, _
                    Reflection.BindingFlags.GetProperty, _
                    Nothing, _
                    TheObject.Control, Nothing))
            Else
                propertyValue = _
                    CStr(TheObject.GetType().InvokeMember(PropertyName, _
                    Reflection.BindingFlags.GetProperty, _
                    Nothing, _
                    TheObject, Nothing))
            End If
        Catch ex As Exception
        End Try
        Return propertyValue
    End Function
    ''' <summary>
    ''' DirectCast succeeds only when rctl is a System.Web.UI.Control or Nothing, and the
    ''' InvalidCastException for any other type becomes False, so a Nothing argument returns True.
    ''' </summary>
    Private Function IsWebControl(ByRef rctl As Object) As Boolean
        'Code added to handle a bug which prevents the drop of any controls from the toolbox on a form that previously contained a System.Web component
        Try
            Dim ctl As System.Web.UI.Control
            ctl = DirectCast(rctl, System.Web.UI.Control)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Same cast test for System.Windows.Forms.Control; a Nothing argument also returns True
    ''' because DirectCast of Nothing does not throw.
    ''' </summary>
    Private Function IsWinFormControl(ByRef rctl As Object) As Boolean
        'Code added to handle a bug which prevents the drop of any controls from the toolbox on a form that previously contained a System.Web component
        Try
            Dim ctl As System.Windows.Forms.Control
            ctl = DirectCast(rctl, System.Windows.Forms.Control)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' DataGridViewColumn is a component, not a Control, so ControlsCollectionGet needs this
    ''' separate test to pick the column constructor of WinFormControl.
    ''' </summary>
    Private Function IsWinFormDataGridViewColumn(ByRef rctl As Object) As Boolean
        'Code added to handle a bug which prevents the drop of any controls from the toolbox on a form that previously contained a System.Web component
        Try
            Dim ctl As System.Windows.Forms.DataGridViewColumn
            ctl = DirectCast(rctl, System.Windows.Forms.DataGridViewColumn)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Wraps each child in rctl.Controls as a WinFormControl. The access is late-bound, so any
    ''' object exposing Controls works, such as the TabPage passed by TabPageControlsCollectionGet.
    ''' Children are tested in order (AutomationElement, Windows Forms Control, DataGridViewColumn,
    ''' anything else) and the first match picks the wrapper constructor.
    ''' </summary>
    Friend Function ControlsCollectionGet(ByVal rctl As Object) As ControlsCollection

        'Some of the controls contained in a rctl object can be Web Controls and a syntax error could be
        'triggered when a 'Web control assignment' statement is performed on a variable declared As
        'System.Windows.Forms?!?!?!

        Dim colControls As New ControlsCollection

        'Code added to handle a bug which prevents the drop of any controls from the toolbox on a form that previously contained a System.Web component
        Try
            ' Only the probe's exception matters: an object without Controls returns an empty
            ' collection here instead of failing in the loop; the count itself is discarded.
            Dim lngControlsCount As Integer = rctl.Controls.Count
        Catch ex As Exception
            Return colControls
        End Try

        For Each win As Object In rctl.Controls
            ' A failure on one child skips only that child; the loop goes on with the next.
            Try
                ' The class name is used only by the ignored-type check on Windows Forms controls.
                Dim strName As String = HelpGenUtils.ClassName(win)
                'Must be a control
                If TypeOf win Is AutomationElement Then
                    colControls.Add(New WinFormControl(DirectCast(win, AutomationElement), Nothing, Nothing, ""))
                ElseIf IsWinFormControl(win) Then
                    'To avoid parsing controls we are not processing
                    'they are handed by the parent tab controls code
                    If Not HelpGenUtils.IsIgnoredControlType(strName) Then
                        'If the control is a stand-alone control, else...
                        colControls.Add(New WinFormControl(DirectCast(win, Control), Nothing, Nothing, ""))
                    End If
                ElseIf IsWinFormDataGridViewColumn(win) Then
                    colControls.Add(New WinFormControl(DirectCast(win, DataGridViewColumn), Nothing, Nothing, ""))
                Else
                    ' Objects of any other type are still wrapped through the general constructor
                    ' rather than dropped.
                    colControls.Add(New WinFormControl(win, Nothing, Nothing, ""))
                End If
            Catch ex As Exception
            End Try
        Next

        ControlsCollectionGet = colControls


    End Function

    ''' <summary>
    ''' UI Automation overload: WpfWindow.GetChilds fills lstElements starting from element, and
    ''' each entry whose class name is not an ignored type is wrapped. Only arguments statically
    ''' typed AutomationElement reach this overload; a WinFormControl or TabPage goes to the Object
    ''' overload.
    ''' </summary>
    Friend Function ControlsCollectionGet(ByVal element As AutomationElement) As ControlsCollection
        Dim colControls As New ControlsCollection
        Dim lstElements As New System.Collections.Generic.List(Of AutomationElement)
        WpfWindow.GetChilds(element, lstElements, True)

        For Each win As AutomationElement In lstElements
            Try
                ' Current.ClassName queries the live element; if that fails the element is
                ' skipped.
                Dim strName As String = win.Current.ClassName
                If Not IsIgnoredControlType(strName) Then
                    colControls.Add(New WinFormControl(win, Nothing, Nothing, ""))
                End If
            Catch ex As Exception
            End Try
        Next
        Return colControls

    End Function

    ''' <summary>
    ''' Returns a fixed empty section name whatever control is passed; the section offset and title
    ''' height members below likewise return fixed zeros.
    ''' </summary>
    Private Function ControlSectionName(ByRef rctl As Object) As String
        Return ""
    End Function
    Private Function ControlSectionOffsetX(ByRef rctl As Object) As Integer
        Return 0

    End Function
    Private Function ControlSectionOffsetY(ByRef rctl As Object) As Integer
        Return 0

    End Function
    Private Function ControlSectionTitleHeight(ByRef rctl As Object) As Integer
        Return 0

    End Function
    ''' <summary>
    ''' Returns an empty seed text whatever form or control is passed.
    ''' </summary>
    Private Function ControlSeedTextGet(ByRef rformActual As Object, ByRef rctl As Object) As String
        Return ""
    End Function
    ''' <summary>
    ''' Returns the fixed display-model constant; no input changes it.
    ''' </summary>
    Private Function DisplayModel() As Integer

        Return VBIDE_vbext_VBADisplayModel_vbext_dm_MDI

    End Function
    ''' <summary>
    ''' Casts robjComp to WinForm, activates its designer window and pumps messages so the window
    ''' can finish opening before the caller uses it. A failed cast or activation returns Nothing.
    ''' Activation happens in runtime mode too, since mfIsRuntime is not consulted here.
    ''' </summary>
    Friend Function FindActualFormOfComponent(ByRef robjComp As Object, Optional ByVal vfHidden As Boolean = False, Optional ByVal vfForceOpenInDesignView As Boolean = False) As Object

        Dim formActual As WinForm
        'This code should be refactored and merged with DesignerFormProcessor and WxxxProcessors
        'The vfHidden parameter was defined to add support to complete VSNet solutions which have hidden parts, including help sections
        'If the component could not be located or is not a match then exit
        On Error GoTo FindActualFormOfComponentError

        'Is this a VB object?

        formActual = DirectCast(robjComp, WinForm)

        formActual.DesignerWindowActivate()

        myDoevents()
        Return formActual

FindActualFormOfComponentError:
        Return Nothing
    End Function
    Private Function FindActualReportOfComponent(ByRef robjComp As Object, Optional ByVal vfHidden As Boolean = False, Optional ByVal vfForceOpenInDesignView As Boolean = False) As Object
        'This code should be refactored and merged with DesignerFormProcessor and WxxxProcessors
        Return Nothing

    End Function
    ''' <summary>
    ''' Reads the legacy MainMenu from Form.Menu; any exception gives Nothing.
    ''' </summary>
    Private Function getMainMenu(ByRef rfrm As Form) As MainMenu
        Try
            getMainMenu = rfrm.Menu

        Catch ex As Exception
            getMainMenu = Nothing

        End Try

    End Function
    ''' <summary>
    ''' Fixed prefix, the same for every form.
    ''' </summary>
    Friend ReadOnly Property FormNamePrefix() As String
        Get
            Return "dlg"
        End Get
    End Property
    Private Function FormSectionsXML(ByRef rformActual As Object) As String
        Return ""

    End Function
    ''' <summary>
    ''' Under Resume Next, an argument that is not a WinFormControl leaves rlngTabIndex at the
    ''' caller's value. rlngIndex is always 0, which ControlAttributesXML treats as no Index
    ''' attribute because it writes Index only above 0.
    ''' </summary>
    Friend Sub GetControlIndexes(ByRef rctl As Object, ByRef rlngTabIndex As Integer, ByRef rlngIndex As Integer)
        On Error Resume Next

        'Pass back just the Tab Order

        rlngTabIndex = DirectCast(rctl, WinFormControl).TabIndex

        'Each control does not have its own index
        'all the controls of the same type have a common index

        rlngIndex = 0
    End Sub

    ''' <summary>
    ''' Fills the four ByRef outputs from GetObjectRectangle and rounds them with CInt. Both scale
    ''' factors are 1, so the form-parent branch and the other branch give the same numbers: Left
    ''' 12.6 becomes 13, and 12.5 becomes 12 because CInt rounds halves to even. A control whose
    ''' rectangle cannot be read comes out as all zeros.
    ''' </summary>
    Friend Sub GetControlRectangleInTwips(ByRef rctl As Object, ByRef rlngLeft As Integer, ByRef rlngTop As Integer, ByRef rlngWidth As Integer, ByRef rlngHeight As Integer)
        Dim singTwipsPerPixelX As Double = 1
        Dim singTwipsPerPixelY As Double = 1

        Dim C As ObjectRectangle = GetObjectRectangle(rctl)

        'Return all parameters back in twips

        If MyContainerIsForm(rctl) Then
            rlngLeft = CInt(C.Left * singTwipsPerPixelX)
            rlngTop = CInt(C.Top * singTwipsPerPixelY)
            rlngWidth = CInt(C.Width * singTwipsPerPixelX)
            rlngHeight = CInt(C.Height * singTwipsPerPixelY)

        Else
            rlngLeft = CInt(C.Left)
            rlngTop = CInt(C.Top)
            rlngWidth = CInt(C.Width)
            rlngHeight = CInt(C.Height)
        End If


    End Sub
    ''' <summary>
    ''' Returns an empty parent label name whatever control is passed.
    ''' </summary>
    Private Function GetLabelControlParentName(ByRef rctl As Object) As String
        'We should add an 'Order' property to the WinFormControl object and store the captions of the labels
        'to add them to the collection of controls available for step targeting
        Return ""

    End Function
    ''' <summary>
    ''' Estimates the header rectangle of page vlngTabIdx from its text length rather than measuring
    ''' it: width is (characters + 3) * 5, so "General" gives (7 + 3) * 5 = 50, and height is the
    ''' wrapper's TabFixedHeight. Any exception, including a page index out of range or division by
    ''' zero when TabsPerRow is 0, leaves the ByRef outputs as the caller passed them.
    ''' </summary>
    Friend Sub GetTabPageTabRectangleInTwips(ByVal vlngTabIdx As Integer, ByRef rctl As Object, ByRef rlngLeft As Integer, ByRef rlngTop As Integer, ByRef rlngWidth As Integer, ByRef rlngHeight As Integer)

        Try

            Dim lngColumnIdx As Integer
            Dim lngRowIdx As Integer
            Dim lngTabsQty As Integer
            Dim lngTabsPerRow As Integer
            Dim singTabFixedHeight As Single
            Dim singTabFixedWidth As Single


            Dim C As ObjectRectangle = GetObjectRectangle(rctl)

            Dim ctlWinForm As WinFormControl = DirectCast(rctl, WinFormControl)
            Dim ctlTabs As System.Windows.Forms.TabControl = DirectCast(ctlWinForm.Control, System.Windows.Forms.TabControl)
            Dim ctlTabPage As System.Windows.Forms.TabPage = ctlTabs.TabPages(vlngTabIdx)

            lngTabsQty = ctlWinForm.TabsQTy
            lngTabsPerRow = ctlWinForm.TabsPerRow
            singTabFixedHeight = ctlWinForm.TabFixedHeight
            'Calculate the length of the title + room for the system menu
            ' too many tab controls were appearing side-by-side.  Added 3 to compensate
            singTabFixedWidth = (ctlTabPage.Text.Length + 3) * 5

            ' Columns count left to right within a row, and rows are numbered so that the row
            ' holding the last tab is 0. With 5 tabs, 3 per row and height 20 on a control at top
            ' 40, tab 4 is column 1, row 1 - 1 = 0, top 40; tab 0 is column 0, row 1 - 0 = 1, top
            ' 60.
            lngColumnIdx = vlngTabIdx Mod lngTabsPerRow
            lngRowIdx = (lngTabsQty - 1) \ lngTabsPerRow - vlngTabIdx \ lngTabsPerRow

            ' Left moves by whole tab widths from the control's left, e.g. column 1 with width 50
            ' on a control at left 10 gives 60.
            rlngLeft = CInt(lngColumnIdx * singTabFixedWidth + C.Left)
            rlngTop = CInt(lngRowIdx * singTabFixedHeight + C.Top)
            rlngWidth = CInt(singTabFixedWidth)
            rlngHeight = CInt(singTabFixedHeight)
        Catch ex As Exception
        End Try
    End Sub
    '****************************************************************
    'Description:   Determines whether a control contains a specific
    '               property
    'Parameters:    robjComp - control being tested
    '               vstrPropertyName - property name
    'Returns:       True/False
    '****************************************************************
    Friend Function HasProperty(ByRef robjComp As Object, ByVal vstrPropertyName As String) As Boolean

        ' "Caption" is answered by the object's own HasCaption, and under Option Compare Text
        ' "caption" matches as well; if HasCaption cannot be read the check falls through to the
        ' Properties lookup. Any other name counts as present when Properties(name).value is not
        ' Nothing, so a property that exists but holds Nothing reports False.
        Try
            'Special case for caption
            If vstrPropertyName = "Caption" Then
                Return robjComp.HasCaption
            End If
        Catch ex As Exception
        End Try

        Try
            Return Not robjComp.Properties(vstrPropertyName).value Is Nothing
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' True only when TypeComponent equals 1; every other value, and any error, gives False.
    ''' </summary>
    Private Function IsCorrectTypeForAForm(ByRef TypeComponent As Integer) As Boolean
        'Description:   Returns true of the type of component matches the type of object we're looking for in FindActualFormOfComponent

        On Error GoTo IsCorrectTypeForAFormError
        IsCorrectTypeForAForm = True
        If TypeComponent = 1 Then Exit Function

        IsCorrectTypeForAForm = False

IsCorrectTypeForAFormExit:
        Exit Function

IsCorrectTypeForAFormError:
        IsCorrectTypeForAForm = False
        Resume IsCorrectTypeForAFormExit

    End Function
    ''' <summary>
    ''' Returns False on every call.
    ''' </summary>
    Private ReadOnly Property IsMSAccess() As Boolean
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Processes pending window messages so that selection and activation changes made just before
    ''' take effect before the next read. The cursor current beforehand is then restored, so a
    ''' cursor change during message processing does not carry over.
    ''' </summary>
    Friend Sub myDoevents()
        Dim ret = Cursor.Current
        System.Windows.Forms.Application.DoEvents()
        Cursor.Current = ret
    End Sub
    ''' <summary>
    ''' For a WinFormControl this returns the wrapped control's type name, through the wrapper's
    ''' own GetType.
    ''' </summary>
    Friend Function ObjectTypeName(ByRef robj As Object) As String

        ' Falls back to "(unknown)" if GetType or the string work throws. The Windows Forms
        ' namespace is removed only when it starts the name, e.g. "System.Windows.Forms.Button"
        ' becomes "Button"; other namespaces are kept whole.
        Dim strRet As String = "(unknown)"
        'this will crash is robj is a Label designer component
        Try
            'Remove the prefix System.Windows.Forms.
            strRet = robj.GetType.ToString
            If TypeOf robj Is WinFormControl Then
                strRet = DirectCast(robj, WinFormControl).GetType.ToString
            End If


            If strRet.IndexOf("System.Windows.Forms.") = 0 Then
                strRet = strRet.Substring("System.Windows.Forms.".Length)
            End If
            Return strRet
        Catch ex As Exception

            'NOP
            Return strRet
        End Try

    End Function
    ''' <summary>
    ''' Returns Nothing for every property name.
    ''' </summary>
    Private Function PropertyValue(ByRef robjComp As Object, ByVal vstrPropertyName As String) As Object
        Return Nothing
    End Function
    Private ReadOnly Property ReportNamePrefix() As String
        Get
            Return "rpt"
        End Get
    End Property
    ''' <summary>
    ''' Takes no action for any input.
    ''' </summary>
    Private Sub ResetInsideWidthAndHeight(ByVal vlngObjectType As Integer, ByRef rfrm As Object, ByVal vfCompIsInDesignView As Boolean)

    End Sub

    ''' <summary>
    ''' Late-bound ScaleMode read; an object without it gives 0.
    ''' </summary>
    Private Function ScaleMode(ByRef rformActual As Object) As Integer
        Try
            Return rformActual.ScaleMode
        Catch ex As Exception
            Return 0

        End Try
    End Function
    ''' <summary>
    ''' Selects the first page of each control in rformActual.Controls whose runtime type name is
    ''' exactly "TabControl", pumping messages after each change; a subclass with its own name is
    ''' passed over and nested containers are not scanned. An exception, such as a TabControl with
    ''' no pages, ends the whole loop silently and leaves later tab controls as they were.
    ''' </summary>
    Friend Sub SetFirstPageVisibleForTabControls(ByRef rformActual As WinForm)
        Dim ctl As System.Windows.Forms.Control
        Dim ctlTab As TabControl

        Dim strType As String
        If rformActual.Form Is Nothing Then Exit Sub

        Try

            For Each ctl In rformActual.Controls

                strType = ctl.GetType.Name

                If strType = "TabControl" Then
                    ctlTab = DirectCast(ctl, TabControl)
                    ctlTab.SelectedTab = ctlTab.TabPages(0)
                    myDoevents()

                End If

            Next

        Catch ex As Exception

            ' NOP
        End Try
    End Sub
    Private Sub SetIdeAppInstance(ByRef robjApp As Object)


    End Sub
    ''' <summary>
    ''' Returns the TabControl's Name, not its text, with every ampersand removed; an object whose
    ''' Control is not a TabControl, or cannot be read late-bound, gives an empty string.
    ''' </summary>
    Private Function TabControlCaptionGet(ByRef rctlTab As Object) As String
        Dim strName As String
        Try

            If TypeOf rctlTab.Control Is System.Windows.Forms.TabControl Then
                Dim ctlTabs As System.Windows.Forms.TabControl = DirectCast(rctlTab.Control, System.Windows.Forms.TabControl)
                strName = ctlTabs.Name


                Return Replace(strName, "&", String.Empty, 1, -1, CompareMethod.Text)
            End If
        Catch ex As Exception
        End Try
        Return ""

    End Function
    ''' <summary>
    ''' Page count of the wrapped TabControl, or 0 when rctlTab.Control is not a TabControl or
    ''' cannot be read; CreateXMLFragmentForControl writes no tab pages for 0.
    ''' </summary>
    Friend Function TabControlPagesQtyGet(ByRef rctlTab As Object) As Integer

        Try
            If TypeOf rctlTab.Control Is System.Windows.Forms.TabControl Then
                Dim ctlTabs As System.Windows.Forms.TabControl = DirectCast(rctlTab.Control, System.Windows.Forms.TabControl)

                Return ctlTabs.TabPages.Count
            End If
        Catch ex As Exception
        End Try
        Return 0

    End Function
    ''' <summary>
    ''' Selects page vlngTabPageIdx and pumps messages so the page is shown before its controls and
    ''' rectangle are read, then returns the now-selected TabPage; any failure returns Nothing.
    ''' </summary>
    Friend Function TabPageActivate(ByRef rformActual As Object, ByRef rctlTabComp As Object, ByVal vlngTabPageIdx As Integer) As Object

        Try
            If TypeOf rctlTabComp.Control Is System.Windows.Forms.TabControl Then
                Dim ctlTabs As System.Windows.Forms.TabControl = DirectCast(rctlTabComp.Control, System.Windows.Forms.TabControl)

                ctlTabs.SelectedIndex = vlngTabPageIdx

                myDoevents()

                Return ctlTabs.SelectedTab
            End If
        Catch ex As Exception
            'NOP
        End Try
        Return Nothing

    End Function
    ''' <summary>
    ''' Reads the text of the selected page, so with vfSetTabAsActive False it returns the caption
    ''' of whatever page is already selected, not necessarily page vlngTabIdx;
    ''' CreateXMLFragmentForControl calls TabPageActivate for the same index first. Ampersands are
    ''' removed, e.g. "&amp;Options" becomes "Options".
    ''' </summary>
    Friend Function TabPageCaptionGet(ByRef rctlTabComp As Object, ByVal vlngTabIdx As Integer, Optional ByVal vfSetTabAsActive As Boolean = True) As String
        Try
            If TypeOf rctlTabComp.Control Is System.Windows.Forms.TabControl Then
                Dim ctlTabs As System.Windows.Forms.TabControl = DirectCast(rctlTabComp.Control, System.Windows.Forms.TabControl)

                If vfSetTabAsActive Then
                    ctlTabs.SelectedTab = ctlTabs.TabPages(vlngTabIdx)
                    myDoevents()
                End If

                Dim strName As String = ctlTabs.SelectedTab.Text

                'This removes the HotKey position from the object name
                Return Replace(strName, "&", String.Empty, 1, -1, CompareMethod.Text)
            End If
        Catch ex As Exception
        End Try
        Return ""

    End Function
    ''' <summary>
    ''' Hands the TabPage to the Object overload of ControlsCollectionGet, which walks its Controls.
    ''' Returns Nothing when rctlTab.Control is not a TabControl or the page index fails.
    ''' </summary>
    Friend Function TabPageControlsCollectionGet(ByRef rctlTab As Object, ByVal vlngTabIdx As Integer) As ControlsCollection

        Try
            If TypeOf rctlTab.Control Is System.Windows.Forms.TabControl Then
                Dim ctlTabs As System.Windows.Forms.TabControl = DirectCast(rctlTab.Control, System.Windows.Forms.TabControl)
                Dim ctlTabPage As System.Windows.Forms.TabPage

                ctlTabPage = ctlTabs.TabPages(vlngTabIdx)
                Return ControlsCollectionGet(ctlTabPage)
            End If
        Catch ex As Exception
        End Try
        Return Nothing

    End Function
    ''' <summary>
    ''' Repeated calls change nothing after the first.
    ''' </summary>
    Friend Sub Terminate()
        If Not mfTerminated Then
            mfTerminated = True
        End If
    End Sub

    ''' <summary>
    ''' Tries three sources in order: the object's Properties("Name").value, then for a
    ''' WinFormControl its Control's Properties("Name") as text, then the late-bound name member.
    ''' Under Resume Next a failing step is skipped, so if every source fails the result stays
    ''' "(none)"; a Nothing argument returns an empty string instead.
    ''' </summary>
    Private Function GetNameControl(ByRef oControl As Object) As String
        On Error Resume Next
        If oControl Is Nothing Then
            Return ""
        End If
        GetNameControl = "(none)"
        Dim strName As String = Nothing
        strName = oControl.Properties("Name").value
        If strName Is Nothing Then
            If TypeName(oControl) = "WinFormControl" Then
                strName = oControl.Control.Properties("Name").ToString
            End If
        End If
        If strName Is Nothing Then
            GetNameControl = oControl.name
        Else
            GetNameControl = strName
        End If
    End Function
    ''' <summary>
    ''' Assigns the wrapper's Control to a DataGridViewColumn variable; a failed conversion jumps to
    ''' noOne and gives False, and a Control that is Nothing also gives False.
    ''' </summary>
    Private Function isGridViewColumn(ByVal cnt As Object) As Boolean
        On Error GoTo noOne
        Dim oObj As System.Windows.Forms.DataGridViewColumn = cnt.Control
        Return Not oObj Is Nothing
noOne:
        Return False

    End Function
    ''' <summary>
    ''' Looks for the control whose TabIndex is exactly one less than rctl's and returns its text
    ''' only if that control is a Label and rctl's class is one of the listed input classes.
    ''' Example: a TextBox with TabIndex 5 and a Label with TabIndex 4 gives the label's text. The
    ''' loop stops at the first control with that TabIndex whether or not it qualifies; any error,
    ''' including a TabIndex too large for Short, returns an empty string.
    ''' </summary>
    Private Function ControlAssociatedLabel(ByRef rfrm As Object, ByRef rctl As Object) As String
        On Error GoTo ControlAssociatedLabelExit

        Dim strRet As String = ""
        Dim lngIdxCtrl As Short

        'Attempt to find a label associated with the control

        lngIdxCtrl = rctl.TabIndex

        ' Must be close to the control to be considered

        For Each win As System.Windows.Forms.Control In rfrm.Controls

            If win.TabIndex + 1 = lngIdxCtrl Then
                'Must be a label or the control itself
                If HelpGenUtils.ClassName(win) = "Label" Then
                    'Should prefix the Caption of the target control with the name of the section where the control was defined
                    Select Case HelpGenUtils.ClassName(rctl)
                        Case "TextBox", "ListBox", _
                            "CheckedListBox", "ComboBox", "ListView", "TreeView", _
                            "DateTimePicker", "MonthCalendar", "DomainUpDown", "NumericUpDown", _
                            "TrackBar", "ProgressBar", "RichTextBox", "CrystalReportViewer"

                            Return win.Text
                    End Select
                End If
                'If excessive gap then exit
                Exit For
            End If

        Next


ControlAssociatedLabelExit:
        Return strRet
    End Function
    ''' <summary>
    ''' Pixel rectangle in Single precision, filled by GetObjectRectangle and rounded to integers by
    ''' the rectangle helpers.
    ''' </summary>
    Private Structure ObjectRectangle
        Public Left As Single
        Public Width As Single
        Public Top As Single
        Public Height As Single

    End Structure
    ''' <summary>
    ''' Reads Left, Width, Top and Height late-bound from C. If any read fails, all four fields are
    ''' reset to 0, so a partly filled rectangle is never returned.
    ''' </summary>
    Private Function GetObjectRectangle(ByVal C As Object) As ObjectRectangle
        On Error GoTo GetObjectRectangleError

        With C
            GetObjectRectangle.Left = .left
            GetObjectRectangle.Width = .Width
            GetObjectRectangle.Top = .Top
            GetObjectRectangle.Height = .Height
        End With
        Exit Function

GetObjectRectangleError:
        Err.Clear()
        GetObjectRectangle.Left = 0
        GetObjectRectangle.Width = 0
        GetObjectRectangle.Top = 0
        GetObjectRectangle.Height = 0
    End Function
    ''' <summary>
    ''' Parent of robj read late-bound; under Resume Next a failing read returns Nothing.
    ''' </summary>
    Private ReadOnly Property myContainer(ByVal robj As Object) As Object
        Get
            On Error Resume Next

            Return robj.Parent
        End Get
    End Property

    ''' <summary>
    ''' True only when robj and its Parent both exist and the Parent's IsForm reports True.
    ''' </summary>
    Private Function MyContainerIsForm(ByRef robj As Object) As Boolean
        If robj Is Nothing Then
            Return False
        End If

        Dim cnt = myContainer(robj)
        If cnt Is Nothing Then Return False

        Return ObjectIsForm(cnt)
    End Function

    ''' <summary>
    ''' Late-bound IsForm; Nothing, or an object without IsForm, gives False.
    ''' </summary>
    Private Function ObjectIsForm(ByRef robj As Object) As Boolean
        On Error GoTo ObjectIsFormError
        If robj Is Nothing Then Return False
        Return robj.IsForm
ObjectIsFormExit:
        Exit Function

ObjectIsFormError:
        Return False
    End Function
#Region "Menu processing"
    ''' <summary>
    ''' A form with a Windows Forms Form gathers the designer components in Form.Container into four
    ''' lists by class name; otherwise, for WPF, the same four kinds are searched among the
    ''' descendants of WPFDesigner. Each kind writes its wrapper element only when at least one item
    ''' was found. Any exception, for instance a form with no container, goes to
    ''' Processor.ReportError and ends the menu output.
    ''' </summary>
    Friend Sub ProcessMenuWinForm(ByVal formActual As WinForm, ByRef xmlTextWriter As System.Xml.XmlTextWriter)
        Dim winFormMenusList As List(Of MenuStrip)
        Dim winFormContextMenusList As List(Of ContextMenuStrip)
        Dim winFormStatusStripsList As List(Of StatusStrip)
        Dim winFormToolStripsList As List(Of ToolStrip)
        Try

            If Not formActual.Form Is Nothing Then

                ' Instead on WinForm menu calling Translator.OutputMenuLine
                winFormMenusList = New List(Of MenuStrip)
                winFormContextMenusList = New List(Of ContextMenuStrip)
                winFormToolStripsList = New List(Of ToolStrip)
                winFormStatusStripsList = New List(Of StatusStrip)

                ' Sorting the components by class name first keeps each kind's output grouped,
                ' whatever order the container lists them in.
                For Each comp As System.ComponentModel.IComponent In formActual.Form.Container.Components
                    If HelpGenUtils.ClassName(comp) = "MenuStrip" Then
                        winFormMenusList.Add(DirectCast(comp, MenuStrip))
                    ElseIf HelpGenUtils.ClassName(comp) = "ContextMenuStrip" Then
                        winFormContextMenusList.Add(DirectCast(comp, ContextMenuStrip))
                    ElseIf HelpGenUtils.ClassName(comp) = "ToolStrip" Then
                        winFormToolStripsList.Add(DirectCast(comp, ToolStrip))
                    ElseIf HelpGenUtils.ClassName(comp) = "StatusStrip" Then
                        winFormStatusStripsList.Add(DirectCast(comp, StatusStrip))
                    End If

                Next

                If winFormMenusList.Count > 0 Then
                    xmlTextWriter.WriteStartElement("Menus")
                    For Each oMenuStrip As MenuStrip In winFormMenusList
                        xmlTextWriter.WriteStartElement("MenuStrip")
                        xmlTextWriter.WriteAttributeString("Name", oMenuStrip.Name)
                        If oMenuStrip.Items.Count > 0 Then
                            xmlTextWriter.WriteStartElement("ToolStripControls")
                            For Each toolStripItemEntry As ToolStripItem In oMenuStrip.Items
                                ' Only ToolStripMenuItem entries are written; separators and other
                                ' item types on the strip produce nothing.
                                If TypeOf toolStripItemEntry Is ToolStripMenuItem Then
                                    WinFormMenuStripEntryXML(DirectCast(toolStripItemEntry, ToolStripMenuItem), xmlTextWriter)
                                End If
                            Next
                            xmlTextWriter.WriteEndElement()
                        End If
                        xmlTextWriter.WriteEndElement()
                    Next
                    xmlTextWriter.WriteEndElement()
                End If


                If winFormContextMenusList.Count > 0 Then
                    xmlTextWriter.WriteStartElement("ContextMenus")
                    For Each oContextMenu As ContextMenuStrip In winFormContextMenusList
                        xmlTextWriter.WriteStartElement("ContextMenuStrip")
                        xmlTextWriter.WriteAttributeString("Name", oContextMenu.Name)
                        If oContextMenu.Items.Count > 0 Then
                            xmlTextWriter.WriteStartElement("ToolStripControls")
                            For Each toolStripItemEntry As ToolStripItem In oContextMenu.Items
                                If TypeOf toolStripItemEntry Is ToolStripMenuItem Then
                                    WinFormMenuStripEntryXML(DirectCast(toolStripItemEntry, ToolStripMenuItem), xmlTextWriter)
                                End If
                            Next
                            xmlTextWriter.WriteEndElement()
                        End If
                        xmlTextWriter.WriteEndElement()
                    Next
                    xmlTextWriter.WriteEndElement()
                End If

                If winFormToolStripsList.Count > 0 Then
                    xmlTextWriter.WriteStartElement("ToolStrips")
                    For Each oToolStrip As ToolStrip In winFormToolStripsList
                        ' Tool and status strips go through the general control writer at level 0,
                        ' which writes Level 1 and then, by class name, lists the strip's items.
                        CreateXMLFragmentForControl(xmlTextWriter, 0, formActual, New WinFormControl(DirectCast(oToolStrip, Control), Nothing, Nothing, ""))
                    Next
                    xmlTextWriter.WriteEndElement()
                End If

                If winFormStatusStripsList.Count > 0 Then
                    xmlTextWriter.WriteStartElement("StatusStrips")
                    For Each oStatusStrip As StatusStrip In winFormStatusStripsList
                        CreateXMLFragmentForControl(xmlTextWriter, 0, formActual, New WinFormControl(DirectCast(oStatusStrip, Control), Nothing, Nothing, ""))
                    Next
                    xmlTextWriter.WriteEndElement()
                End If
            ElseIf formActual.IsWpf Then
                ' Descendant searches by class name; a result that is Nothing or empty skips the
                ' matching section.
                Dim menus As System.Windows.Automation.AutomationElementCollection = WpfWindow.SearchElements(formActual.WPFDesigner, "Menu", System.Windows.Automation.TreeScope.Descendants)
                Dim contextMenus As System.Windows.Automation.AutomationElementCollection = WpfWindow.SearchElements(formActual.WPFDesigner, "ContextMenu", System.Windows.Automation.TreeScope.Descendants)
                Dim toolBars As System.Windows.Automation.AutomationElementCollection = WpfWindow.SearchElements(formActual.WPFDesigner, "ToolBar", System.Windows.Automation.TreeScope.Descendants)
                Dim statusBars As System.Windows.Automation.AutomationElementCollection = WpfWindow.SearchElements(formActual.WPFDesigner, "StatusBar", System.Windows.Automation.TreeScope.Descendants)

                If Not menus Is Nothing AndAlso menus.Count > 0 Then
                    'Menu
                    xmlTextWriter.WriteStartElement("Menus")
                    For Each oMenu As System.Windows.Automation.AutomationElement In menus
                        ' The element is named after the WPF class, e.g. Menu, and its Name
                        ' attribute comes from NameOfAutomationElement, which also reserves that
                        ' name for the form.
                        xmlTextWriter.WriteStartElement(oMenu.Current.ClassName)
                        xmlTextWriter.WriteAttributeString("Name", NameOfAutomationElement(oMenu, formActual))
                        ' Only direct MenuItem children are read here; deeper levels come from
                        ' WPFMenuEntryXML's recursion.
                        Dim menuItems As System.Windows.Automation.AutomationElementCollection = WpfWindow.SearchElements(oMenu, "MenuItem", System.Windows.Automation.TreeScope.Children)
                        If Not menuItems Is Nothing AndAlso menuItems.Count > 0 Then
                            xmlTextWriter.WriteStartElement("Items")
                            For Each oMenuItem As System.Windows.Automation.AutomationElement In menuItems
                                WPFMenuEntryXML(oMenuItem, xmlTextWriter, formActual)
                            Next
                            xmlTextWriter.WriteEndElement()
                        End If
                        xmlTextWriter.WriteEndElement()
                    Next
                    xmlTextWriter.WriteEndElement()
                End If
                'ContextMenu
                If Not contextMenus Is Nothing AndAlso contextMenus.Count > 0 Then
                    xmlTextWriter.WriteStartElement("ContextMenus")
                    For Each oContextMenu As System.Windows.Automation.AutomationElement In contextMenus
                        xmlTextWriter.WriteStartElement(oContextMenu.Current.ClassName)
                        xmlTextWriter.WriteAttributeString("Name", NameOfAutomationElement(oContextMenu, formActual))
                        Dim menuItems As System.Windows.Automation.AutomationElementCollection = WpfWindow.SearchElements(oContextMenu, "MenuItem", System.Windows.Automation.TreeScope.Children)
                        If Not menuItems Is Nothing AndAlso menuItems.Count > 0 Then
                            xmlTextWriter.WriteStartElement("Items")
                            For Each oMenuItem As System.Windows.Automation.AutomationElement In menuItems
                                WPFMenuEntryXML(oMenuItem, xmlTextWriter, formActual)
                            Next
                            xmlTextWriter.WriteEndElement()
                        End If
                        xmlTextWriter.WriteEndElement()
                    Next
                    xmlTextWriter.WriteEndElement()
                End If

                If Not toolBars Is Nothing AndAlso toolBars.Count > 0 Then
                    xmlTextWriter.WriteStartElement("ToolBars")
                    For Each oToolBar As System.Windows.Automation.AutomationElement In toolBars

                        ' WPF bars go through the UI Automation writer at level 0, so they carry
                        ' Level 1 and their children Level 2.
                        CreateXMLFragmentForAutomationElement(xmlTextWriter, 0, New WinFormControl(oToolBar, Nothing, Nothing, ""), formActual)

                    Next
                    xmlTextWriter.WriteEndElement()
                End If

                If Not statusBars Is Nothing AndAlso statusBars.Count > 0 Then
                    xmlTextWriter.WriteStartElement("StatusBars")
                    For Each oStatusBar As System.Windows.Automation.AutomationElement In statusBars

                        CreateXMLFragmentForAutomationElement(xmlTextWriter, 0, New WinFormControl(oStatusBar, Nothing, Nothing, ""), formActual)

                    Next
                    xmlTextWriter.WriteEndElement()
                End If
            End If


        Catch ex As Exception
            Processor.ReportError(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Writes one legacy MenuItem and its submenus. At design time the name is the designer site
    ''' name; at runtime names are numbered depth-first through the shared ByRef counter, which
    ''' advances before the separator check. Starting from 0, File, -, Exit give mnu1 and mnu3, with
    ''' mnu2 taken by the separator.
    ''' </summary>
    Private Sub WinFormMenuEntryXML(ByVal menuEntry As MenuItem, ByRef index As Integer, ByRef xmlTextWriter As System.Xml.XmlTextWriter)
        Dim strName As String
        Dim strText As String
        If Not mfIsRuntime Then
            strName = menuEntry.Site.Name
        Else
            index += 1
            strName = "mnu" + index.ToString
        End If
        strText = menuEntry.Text
        If strText = "-" Then
            Exit Sub
        End If

        'Normalize
        With xmlTextWriter
            .WriteStartElement("MenuEntry")
            .WriteAttributeString("Name", strName)
            .WriteAttributeString("Caption", ReplaceSpecialChars(strText))

            If menuEntry.MenuItems.Count > 0 Then
                .WriteStartElement("ToolStripControls")
                For Each subMenu As MenuItem In menuEntry.MenuItems
                    WinFormMenuEntryXML(subMenu, index, xmlTextWriter)
                Next
                .WriteEndElement()
            End If
            .WriteEndElement()
        End With
    End Sub
    ''' <summary>
    ''' Writes only a ToolStripControls wrapper holding the drop-down's menu items; the caller has
    ''' already opened the element for the item itself. An item whose text is "-", or that has no
    ''' drop-down items, writes nothing.
    ''' </summary>
    Private Sub WinFormToolStripDropDownEntryXML(ByVal dropDownItem As ToolStripDropDownItem, ByRef xmlTextWriter As System.Xml.XmlTextWriter)
        Dim strName As String
        Dim strText As String
        strName = dropDownItem.Name
        strText = dropDownItem.Text
        If strText = "-" Then
            Exit Sub
        End If
        Dim i As Integer
        Dim ctlSubEntry As ToolStripMenuItem

        'Normalize
        With xmlTextWriter
            If dropDownItem.DropDownItems.Count > 0 Then
                .WriteStartElement("ToolStripControls")
                For i = 0 To dropDownItem.DropDownItems.Count - 1
                    ' Items that are not ToolStripMenuItem make TryCast return Nothing and are
                    ' skipped.
                    ctlSubEntry = TryCast(dropDownItem.DropDownItems(i), ToolStripMenuItem)
                    If Not ctlSubEntry Is Nothing Then
                        WinFormMenuStripEntryXML(ctlSubEntry, xmlTextWriter)
                    End If
                Next
                .WriteEndElement()
            End If
        End With
    End Sub
    ''' <summary>
    ''' Writes an element named by the runtime type name (ToolStripMenuItem for a plain item) with
    ''' Name and Caption, then recurses into drop-down items that are menu items, giving nested
    ''' elements that follow the menu's own tree. An item whose text is "-" writes nothing for
    ''' itself or its children.
    ''' </summary>
    Private Sub WinFormMenuStripEntryXML(ByVal menuEntry As ToolStripMenuItem, ByRef xmlTextWriter As System.Xml.XmlTextWriter)

        Dim strName As String
        Dim strText As String
        strName = menuEntry.Name
        strText = menuEntry.Text
        If strText = "-" Then
            Exit Sub
        End If
        Dim i As Integer
        Dim ctlSubEntry As ToolStripMenuItem

        'Normalize
        With xmlTextWriter
            .WriteStartElement(TypeName(menuEntry))
            .WriteAttributeString("Name", strName)
            .WriteAttributeString("Caption", ReplaceSpecialChars(strText))
            If menuEntry.DropDownItems.Count > 0 Then
                .WriteStartElement("ToolStripControls")
                For i = 0 To menuEntry.DropDownItems.Count - 1
                    ctlSubEntry = TryCast(menuEntry.DropDownItems(i), ToolStripMenuItem)
                    If Not ctlSubEntry Is Nothing Then
                        WinFormMenuStripEntryXML(ctlSubEntry, xmlTextWriter)
                    End If
                Next
                .WriteEndElement()
            End If
            .WriteEndElement()
        End With
    End Sub
    ''' <summary>
    ''' Lists the strip's items inside ToolStripControls, skipping unnamed items and separators.
    ''' Location and Size come from each item's Bounds within the strip, e.g. Bounds 4, 2, 23, 22
    ''' give Location "4, 2" and Size "23, 22". Drop-down and split buttons also get their menu
    ''' items nested inside their element.
    ''' </summary>
    Private Sub CreateXMLFragmentForToolStrip(ByRef xmlTextWriter As System.Xml.XmlTextWriter, ByVal oToolStrip As System.Windows.Forms.ToolStrip)
        Dim ctlToolBarControl As System.Windows.Forms.ToolStripItem

        With xmlTextWriter

            .WriteStartElement("ToolStripControls")
            For Each ctlToolBarControl In oToolStrip.Items
                ' And evaluates both tests; neither has side effects, so the result is the same as
                ' with AndAlso.
                If ctlToolBarControl.Name <> "" And HelpGenUtils.ClassName(ctlToolBarControl) <> "ToolStripSeparator" Then
                    .WriteStartElement(HelpGenUtils.ClassName(ctlToolBarControl))
                    .WriteAttributeString("Name", ctlToolBarControl.Name)
                    .WriteAttributeString("Caption", ctlToolBarControl.Text)
                    .WriteAttributeString("Location", ctlToolBarControl.Bounds.Left & ", " & ctlToolBarControl.Bounds.Top)
                    .WriteAttributeString("Size", ctlToolBarControl.Bounds.Width & ", " & ctlToolBarControl.Bounds.Height)
                    If TypeOf ctlToolBarControl Is ToolStripDropDownButton Or TypeOf ctlToolBarControl Is ToolStripSplitButton Then

                        WinFormToolStripDropDownEntryXML(DirectCast(ctlToolBarControl, ToolStripDropDownItem), xmlTextWriter)
                    End If
                    .WriteEndElement()
                End If
            Next
            .WriteEndElement()
        End With
    End Sub
    ''' <summary>
    ''' Same item listing as CreateXMLFragmentForToolStrip, applied to a StatusStrip's items.
    ''' </summary>
    Private Sub CreateXMLFragmentForStatusStrip(ByRef xmlTextWriter As System.Xml.XmlTextWriter, ByVal oStatusStrip As System.Windows.Forms.StatusStrip)
        Dim ctlToolBarControl As System.Windows.Forms.ToolStripItem

        With xmlTextWriter
            .WriteStartElement("ToolStripControls")
            For Each ctlToolBarControl In oStatusStrip.Items
                If ctlToolBarControl.Name <> "" And HelpGenUtils.ClassName(ctlToolBarControl) <> "ToolStripSeparator" Then
                    .WriteStartElement(HelpGenUtils.ClassName(ctlToolBarControl))
                    .WriteAttributeString("Name", ctlToolBarControl.Name)
                    .WriteAttributeString("Caption", ctlToolBarControl.Text)
                    .WriteAttributeString("Location", ctlToolBarControl.Bounds.Left & ", " & ctlToolBarControl.Bounds.Top)
                    .WriteAttributeString("Size", ctlToolBarControl.Bounds.Width & ", " & ctlToolBarControl.Bounds.Height)
                    If TypeOf ctlToolBarControl Is ToolStripDropDownButton Or TypeOf ctlToolBarControl Is ToolStripSplitButton Then
                        WinFormToolStripDropDownEntryXML(DirectCast(ctlToolBarControl, ToolStripDropDownItem), xmlTextWriter)
                    End If
                    .WriteEndElement()
                End If
            Next
            .WriteEndElement()
        End With
    End Sub
    ''' <summary>
    ''' Writes a WPF menu item named through NameOfAutomationElement, with its UI Automation Name as
    ''' Caption, then recurses into its direct MenuItem children; the recursion ends at items that
    ''' have none.
    ''' </summary>
    Private Sub WPFMenuEntryXML(ByVal oMenuItem As AutomationElement, ByRef xmlTextWriter As System.Xml.XmlTextWriter, ByVal formActual As WinForm)

        With xmlTextWriter

            .WriteStartElement(oMenuItem.Current.ClassName)
            .WriteAttributeString("Name", NameOfAutomationElement(oMenuItem, formActual))
            .WriteAttributeString("Caption", ReplaceSpecialChars(oMenuItem.Current.Name))

            Dim menuItems As System.Windows.Automation.AutomationElementCollection = WpfWindow.SearchElements(oMenuItem, "MenuItem", System.Windows.Automation.TreeScope.Children)
            If Not menuItems Is Nothing AndAlso menuItems.Count > 0 Then
                .WriteStartElement("ToolStripControls")
                For Each subMenu As AutomationElement In menuItems
                    WPFMenuEntryXML(subMenu, xmlTextWriter, formActual)
                Next
                .WriteEndElement()
            End If
            .WriteEndElement()
        End With
    End Sub
#End Region
    ''' <summary>
    ''' Help context of the form; a cast failure jumps to the error label, which falls through to
    ''' the end and returns 0.
    ''' </summary>
    Private Function GetComponentHelpContextId(ByRef robjComp As Object, ByRef rformActual As Object) As Integer
        On Error GoTo GetComponentHelpContextIdError

        Dim formActual As WinForm = DirectCast(rformActual, WinForm)
        Return formActual.HelpContextId

GetComponentHelpContextIdExit:
        Exit Function 'Function Terminating Point

GetComponentHelpContextIdError:

    End Function
    ''' <summary>
    ''' Same pattern for a control: an argument that is not a WinFormControl yields 0.
    ''' </summary>
    Private Function GetControlHelpContextId(ByRef robjControl As Object) As Integer
        On Error GoTo GetControlHelpContextIdError

        Dim ctl As WinFormControl = DirectCast(robjControl, WinFormControl)
        Return ctl.HelpContextId

GetControlHelpContextIdExit:
        Exit Function 'Function Terminating Point

GetControlHelpContextIdError:

        Exit Function 'Function Terminating Point

    End Function
    ''' <summary>
    ''' Writes a WPF element and, recursively, each non-ignored child found by the AutomationElement
    ''' overload of ControlsCollectionGet. The element gets intLevel + 1 and its children are called
    ''' with intLevel + 1, so a top call at level 0 gives Level 1, its children Level 2, and so on.
    ''' Resume Next lets a failing step be skipped while the rest of the element is still written.
    ''' </summary>
    Friend Sub CreateXMLFragmentForAutomationElement(ByRef xmlTextWriter As System.Xml.XmlTextWriter, _
                                        ByVal intLevel As Integer, _
                                        ByVal TheControl As WinFormControl, _
                                        ByVal formActual As WinForm)

        If TheControl Is Nothing Then
            Exit Sub
        End If

        On Error Resume Next

        Dim ctl As AutomationElement = CType(TheControl.Control, AutomationElement)
        ' Keyboard focus moves to the element before its properties are read; a failure here is
        ' ignored.
        ctl.SetFocus()

        Dim c As Collection
        Dim childControl As Object
        Dim strControlClass As String
        Dim info = ctl.Current
        strControlClass = info.ClassName

        xmlTextWriter.WriteStartElement(strControlClass)
        WriteXmlAttributesForAutomationElementNode(xmlTextWriter, intLevel + 1, ctl, formActual)
        c = ControlsCollectionGet(ctl).Items
        If Not c Is Nothing Then
            If c.Count > 0 Then
                xmlTextWriter.WriteStartElement("Controls")
                For Each childControl In c
                    CreateXMLFragmentForAutomationElement(xmlTextWriter, intLevel + 1, CType(childControl, WinFormControl), formActual)
                Next
                xmlTextWriter.WriteEndElement()
            End If
        End If
        xmlTextWriter.WriteEndElement() 'Close the control node

    End Sub
    ''' <summary>
    ''' Maps a UI Automation element onto the common attribute writer. Position is relative to the
    ''' designer pane: an element at screen 350, 220 with the pane at 300, 200 gets Location "50,
    ''' 20", and a failed read leaves all four values at 0. TabIndex, Index and TabPageIndex are
    ''' passed as -1, so those attributes are omitted, and HelpText becomes AccessibleDescription.
    ''' </summary>
    Friend Sub WriteXmlAttributesForAutomationElementNode(ByRef xmlTextWriter As System.Xml.XmlTextWriter, _
                                                        ByVal intLevel As Integer, _
                                                        ByVal element As AutomationElement, _
                                                        ByVal formActual As WinForm)
        Dim strTypeName As String = "AutomationElement"
        ' Calling NameOfAutomationElement reserves the name, so the same element written twice
        ' receives two different names.
        Dim strElementName = NameOfAutomationElement(element, formActual)
        Dim strElementCaption = element.Current.Name
        Dim strHelpText = element.Current.HelpText
        Dim intLeft As Integer = 0
        Dim intTop As Integer = 0
        Dim intWidth As Integer = 0
        Dim intHeight As Integer = 0
        Try
            intLeft = CInt(element.Current.BoundingRectangle.Left - formActual.WPFDesignPaneRectangle.Left)
            intTop = CInt(element.Current.BoundingRectangle.Top - formActual.WPFDesignPaneRectangle.Top)
            intWidth = CInt(element.Current.BoundingRectangle.Width)
            intHeight = CInt(element.Current.BoundingRectangle.Height)
        Catch ex As Exception
        End Try


        ControlAttributesXML(xmlTextWriter, _
                            intLevel, _
                            strElementName, _
                            strElementCaption, _
                            intLeft, _
                            intTop, _
                            intWidth, _
                            intHeight, _
                            -1, -1, String.Empty, String.Empty, strTypeName, -1, _
                            String.Empty, _
                            strHelpText)
    End Sub
    ''' <summary>
    ''' Recursive writer for one Windows Forms control: name, caption, accessibility text, class,
    ''' type, tab index and rectangle are gathered first, then one element named after the class is
    ''' written and its content follows by class. Containers recurse through ControlsCollectionGet,
    ''' tab controls write one element per page, and tool and status strips list their items. Any
    ''' exception ends this control silently, keeping whatever was already written.
    ''' </summary>
    Friend Sub CreateXMLFragmentForControl(ByRef xmlTextWriter As System.Xml.XmlTextWriter, _
                                         ByVal intLevel As Integer, ByVal formActual As WinForm, _
                                         ByVal TheControl As WinFormControl)

        Dim c As Collection
        Dim lngControlIdx As Integer
        Dim childControl As Object
        Dim lngLeft As Integer
        Dim lngTop As Integer
        Dim lngWidth As Integer
        Dim lngHeight As Integer
        Dim lngTabIdx As Integer
        Dim strTabArea As String = String.Empty
        Dim strTabCaption As String = String.Empty
        Dim strControlName As String = String.Empty

        Dim strAccessibleName As String = String.Empty
        Dim strAccessibleDescr As String = String.Empty

        Dim strTabName As String = String.Empty
        Dim lngTabsQty As Integer
        Dim objTab As Object
        Dim lngTabPageIdx As Integer
        Dim CollChildControls As Object
        Dim intTabTop As Integer
        Dim intTabWidth As Integer
        Dim intTabHeight As Integer
        Dim strTabControlClass As String
        Dim strControlClass As String
        Dim strTabPageTabArea As String
        Dim lngTabCurrentLeft As Integer
        Dim lngTabFirstLeft As Integer
        Dim strTypeName As String
        Dim sngLeft As Single


        'Skip menu entries specified as '-'
        Try
            strControlName = ControlNameGet(TheControl)
            strAccessibleName = GetPropertyValue(TheControl, "AccessibleName")
            strAccessibleDescr = GetPropertyValue(TheControl, "AccessibleDescription")
            ' Level is raised before writing, so this element gets the caller's level + 1 and
            ' calls for its direct children pass the raised value.
            intLevel += 1
            strTabCaption = ControlCaptionGet(TheControl)
            strControlClass = HelpGenUtils.ClassName(TheControl)
            strTypeName = ObjectTypeName(TheControl)
            ' Separator entries of menu classes, with caption "-", write nothing at all.
            If strTabCaption = "-" And (LCase(strControlClass) = "menu" Or LCase(strControlClass) = "mainmenu") Then Exit Sub


            GetControlIndexes(TheControl, lngTabIdx, lngControlIdx)

            ' Provide information about the location of this control
            GetControlRectangleInTwips(TheControl, lngLeft, lngTop, lngWidth, lngHeight)

            'Change to TabControl so VSHELP can read it
            '  If so, we are not interested on working with the TabPage
            '  but we still need to process the tab pages controls
            If strControlClass = "SSTab" Then
                ' Renaming the class changes both the element name and the Select Case branch
                ' below, so this control is walked as a tab control.
                strControlClass = "TabControl"
            End If

            'These controls should normally write only one tag
            xmlTextWriter.WriteStartElement(strControlClass)
            ControlAttributesXML(xmlTextWriter, _
                                intLevel, _
                                strControlName, _
                                strTabCaption, _
                                lngLeft, _
                                lngTop, _
                                lngWidth, _
                                lngHeight, _
                                lngTabIdx, _
                                lngControlIdx, _
                                strTabArea, _
                                strTabName, _
                                strTypeName, _
                                -1, _
                                strAccessibleName, strAccessibleDescr)
            Select Case strControlClass
                Case "ToolStrip"
                    CreateXMLFragmentForToolStrip(xmlTextWriter, TheControl.Control)
                Case "StatusStrip"
                    CreateXMLFragmentForStatusStrip(xmlTextWriter, TheControl.Control)
                ' Container classes whose children come from their Controls collection; children
                ' are passed the already-raised level and raise it again, so each carries one
                ' Level more than this element.
                Case "GroupBox", "Frame", "PictureBox", _
                     "Panel", "DataGridView", "FormView", _
                     "TableLayoutPanel", "FlowLayoutPanel", "SplitterPanel", "SplitContainer", _
                    "ToolStripContainer", "ToolStripContentPanel"
                    'Handle the process of capturing the available Form controls
                    c = ControlsCollectionGet(TheControl).Items
                    If Not c Is Nothing AndAlso c.Count > 0 Then
                        xmlTextWriter.WriteStartElement("Controls")
                        For Each childControl In c
                            CreateXMLFragmentForControl(xmlTextWriter, intLevel, formActual, CType(childControl, WinFormControl))
                        Next
                        xmlTextWriter.WriteEndElement()
                    End If
                Case "TabControl"

                    ' For each page: select it, read its caption and controls, then write a page
                    ' element named by the page's type with the page's rectangle, its header area
                    ' and its index.
                    lngTabsQty = TabControlPagesQtyGet(TheControl)
                    If lngTabsQty > 0 Then
                        xmlTextWriter.WriteStartElement("Controls")

                        ' -1 marks that the first header's left is not yet known; on the first
                        ' page it takes the TabControl's own left.
                        lngTabFirstLeft = -1
                        For lngTabPageIdx = 0 To lngTabsQty - 1
                            ' Activation has to come before TabPageCaptionGet with False, which
                            ' reads the text of whichever page is selected.
                            objTab = TabPageActivate(formActual, TheControl, lngTabPageIdx)

                            'Improve the performance and extract once the caption of the Tab page
                            strTabName = TabPageCaptionGet(TheControl, lngTabPageIdx, False)
                            CollChildControls = TabPageControlsCollectionGet(TheControl, lngTabPageIdx).Items

                            strTabControlClass = TypeName(objTab)
                            ' These values only seed lngTabFirstLeft on the first page; the next
                            ' call overwrites them with the page's own rectangle.
                            GetControlRectangleInTwips(TheControl, lngLeft, lngTop, lngWidth, lngHeight)
                            If lngTabFirstLeft = -1 Then lngTabFirstLeft = lngLeft

                            'Get tab page tab info
                            GetControlRectangleInTwips(objTab, lngLeft, lngTop, lngWidth, lngHeight)
                            GetControlIndexes(objTab, lngTabIdx, lngControlIdx)
                            GetTabPageTabRectangleInTwips(lngTabPageIdx, TheControl, lngTabCurrentLeft, intTabTop, intTabWidth, intTabHeight)

                            'Set the left-top point for the next tab item
                            lngTabCurrentLeft = lngTabFirstLeft
                            lngTabFirstLeft += intTabWidth
                            ' The header area is written as "left,top,width,height" without
                            ' spaces, unlike the Location and Size attributes.
                            strTabPageTabArea = lngTabCurrentLeft & "," & intTabTop & "," & intTabWidth & "," & intTabHeight

                            xmlTextWriter.WriteStartElement(TypeName(objTab))
                            ' Page names are the control name plus the page index, e.g. tabMain_2,
                            ' and the page sits one level below the tab control.
                            ControlAttributesXML(xmlTextWriter, _
                                                intLevel + 1, _
                                                ControlNameGet(TheControl) & "_" & lngTabPageIdx, _
                                                strTabName, _
                                                lngLeft, _
                                                lngTop, _
                                                lngWidth, _
                                                lngHeight, _
                                                lngTabIdx, _
                                                lngControlIdx, _
                                                strTabPageTabArea, _
                                                String.Empty, _
                                                strTabControlClass, _
                                                lngTabPageIdx, _
                                                String.Empty, _
                                                String.Empty)

                            If Not CollChildControls Is Nothing AndAlso CollChildControls.Count > 0 Then
                                xmlTextWriter.WriteStartElement("Controls")
                                For Each childControl In CollChildControls
                                    ' Only children reporting a Left property with a value of 0 or
                                    ' more are written; a child at negative Left, or without Left,
                                    ' is left out. These children are passed intLevel + 1, which
                                    ' the callee raises again, so they land two levels below the
                                    ' tab control.
                                    If HasProperty(childControl, "Left") Then
                                        sngLeft = childControl.Properties("Left").Value
                                        If sngLeft >= 0 Then
                                            CreateXMLFragmentForControl(xmlTextWriter, intLevel + 1, formActual, CType(childControl, WinFormControl))
                                        End If
                                    End If
                                Next
                                xmlTextWriter.WriteEndElement()
                            End If

                            xmlTextWriter.WriteEndElement()

                        Next

                        xmlTextWriter.WriteEndElement()

                        ' Page 0 is selected again after the walk, so the control ends on its
                        ' first page.
                        TabPageActivate(formActual, TheControl, 0)
                    End If

            End Select

            xmlTextWriter.WriteEndElement() 'Close the control node
        Catch ex As Exception
            'NOP
        End Try
    End Sub
    ''' <summary>
    ''' Writes the attributes shared by every control element; Text and Caption receive the same
    ''' processed caption. Optional attributes follow sentinel rules: TabPageTab, ParentControlName
    ''' and OriginalClassName only when non-empty, TabIndex and TabPageIndex when above -1 (so 0 is
    ''' written), and Index and Level only when above 0.
    ''' </summary>
    Private Sub ControlAttributesXML(ByRef xmlTextWriter As System.Xml.XmlTextWriter, _
                                    ByVal vintLevel As Integer, _
                                    ByVal vstrControlName As String, _
                                    ByVal vstrControlCaption As String, _
                                    ByVal vintLeft As Integer, _
                                    ByVal vintTop As Integer, _
                                    ByVal vintWidth As Integer, _
                                    ByVal vintHeight As Integer, _
                                    ByVal vintTabIndex As Integer, _
                                    ByVal vintIndex As Integer, _
                                    ByVal vstrTabPageTabArea As String, _
                                    ByVal vstrParentControlName As String, _
                                    ByVal vstrOriginalControlTypeName As String, _
                                    ByVal vintTabPageIndex As Integer, _
                                    Optional ByVal vstrAccessibleName As String = "", _
                                    Optional ByVal vstrAccessibleDescription As String = "")
        With xmlTextWriter
            'Normalize
            .WriteAttributeString("Name", vstrControlName)
            .WriteAttributeString("Text", ReplaceSpecialChars(vstrControlCaption))
            .WriteAttributeString("Caption", ReplaceSpecialChars(vstrControlCaption))
            .WriteAttributeString("AccessibleName", ReplaceSpecialChars(vstrAccessibleName))
            .WriteAttributeString("AccessibleDescription", ReplaceSpecialChars(vstrAccessibleDescription))
            .WriteAttributeString("Location", vintLeft & ", " & vintTop)
            .WriteAttributeString("Size", vintWidth & ", " & vintHeight)
            If Len(vstrTabPageTabArea) > 0 Then
                .WriteAttributeString("TabPageTab", vstrTabPageTabArea)
            End If
            If vintTabIndex > -1 Then
                .WriteAttributeString("TabIndex", vintTabIndex)
            End If
            If vintIndex > 0 Then
                .WriteAttributeString("Index", vintIndex)
            End If
            If Len(vstrParentControlName) > 0 Then
                .WriteAttributeString("ParentControlName", vstrParentControlName)
            End If
            If Len(vstrOriginalControlTypeName) > 0 Then
                .WriteAttributeString("OriginalClassName", vstrOriginalControlTypeName)
            End If
            If vintLevel > 0 Then
                .WriteAttributeString("Level", vintLevel)
            End If
            If vintTabPageIndex > -1 Then
                .WriteAttributeString("TabPageIndex", vintTabPageIndex)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Keeps the element's AutomationId when it is non-empty, not yet used on this form and not an
    ''' integer. Otherwise the role text from GetRole is used, with a counter appended to the
    ''' undecorated text until the result is unused: if R is taken, R1 is tried, then R2. Every
    ''' returned name is added to AllWPFControls, so later calls on the same form avoid it.
    ''' </summary>
    Friend Shared Function NameOfAutomationElement(ByVal element As AutomationElement, ByVal formActual As WinForm) As String
        Dim accessibleName As String = String.Empty
        Dim startIndexForNewControl As Integer = 0
        accessibleName = element.Current.AutomationId
        If String.IsNullOrEmpty(accessibleName) OrElse formActual.AllWPFControls.Contains(accessibleName) OrElse HelpGenUtils.IsInteger(accessibleName.Substring(0)) Then
            accessibleName = VSNetFormProcessor.GetRole(element.Current.ClassName)
            Dim lengthWithoutDecoration As Integer = accessibleName.Length
            While formActual.AllWPFControls.Contains(accessibleName)
                startIndexForNewControl += 1
                accessibleName = accessibleName.Substring(0, lengthWithoutDecoration) & startIndexForNewControl
            End While
        End If
        formActual.AllWPFControls.Add(accessibleName)
        Return accessibleName
    End Function

    ''' <summary>
    ''' Maps a WPF class name to a role constant and returns that role's text; classes outside the
    ''' list, or roles whose text comes back empty, return the class name itself, e.g. "Slider"
    ''' stays "Slider".
    ''' </summary>
    Private Shared Function GetRole(ByVal controlTypeName As String) As String
        Dim accessibleName As String = String.Empty
        Dim role As Integer = 0
        Select Case controlTypeName
            Case "Button"
                role = ROLE_PUSHBUTTON
            ' TextBox and PasswordBox share a role, so their base names match and only
            ' NameOfAutomationElement's counter tells them apart.
            Case "TextBox", "PasswordBox"
                role = ROLE_TEXT
                'Control type
            Case "ComboBox"
                role = ROLE_COMBOBOX
            Case "ListBox", "ListView"
                role = ROLE_LIST
            Case "RadioButton"
                role = ROLE_RADIOBUTTON
            Case "CheckBox"
                role = ROLE_CHECKBUTTON
                'Navigating containers
            Case "TabControl"
                role = ROLE_PAGETABLIST
            Case "TabItem"
                role = ROLE_PAGETAB
            Case "RichTextBox"
                role = ROLE_DOCUMENT
            Case "GroupBox"
                role = ROLE_GROUPING
            Case "Frame"
                role = ROLE_PANE
            Case "TreeView"
                role = ROLE_OUTLINE
            Case "ToolBar"
                role = ROLE_TOOLBAR
            Case "Menu"
                role = ROLE_MENUBAR
            Case "MenuItem"
                role = ROLE_MENUITEM
        End Select
        If role > 0 Then
            accessibleName = RoleToString(role)
        End If
        If accessibleName.Length = 0 Then
            accessibleName = controlTypeName
        End If
        Return accessibleName
    End Function
    ''' <summary>
    ''' Fills a 1024-character buffer with the role's text through GetRoleText; a zero return is
    ''' treated as no text and gives an empty string, otherwise the buffer's contents are returned.
    ''' </summary>
    Private Shared Function RoleToString(ByVal roleNumber As Integer) As String
        Dim sizeNeeded As UInt32
        Dim theString As New System.Text.StringBuilder(1024)

        'First call gets the size of the item string
        sizeNeeded = GetRoleText(CType(roleNumber, UInt32), theString, 1024)
        If sizeNeeded = 0 Then
            Return String.Empty
        Else
            Return theString.ToString
        End If
    End Function
End Class
