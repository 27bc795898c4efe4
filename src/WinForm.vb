' Wraps the Visual Studio designer of one project item so that its form, user control or XAML
' window can be inspected and given context help. The constructor reuses a "[Design]" window of
' the same project that is already open, or opens one. For a Windows Forms designer host it then
' keeps the root component and that component's property descriptors; for a .xaml item it keeps a
' UI Automation element for the design pane. Geometry, caption, controls and handle members answer
' from whichever of the form, the user control or the WPF element is set.
' SetHelpForFormAndItsControls either fills a HelpProvider component created in the designer host
' or rewrites the XAML text with help attributes, after which IsNeedToReopen turns True. Option
' Compare Text makes each = and <> string comparison here case-insensitive, including the caption,
' extension and control-name matches.
Option Compare Text
Option Strict On
Option Explicit On

Imports System.Drawing.Imaging
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports EnvDTE
Imports EnvDTE80
Imports System.Web.HttpUtility
Imports System.Windows.Automation
Imports System.Text
Imports vslangproj 'for VB "referencesPro"
Imports vslangproj2
Imports System.Guid
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Xml

Imports hgutils

Friend Class WinForm
    Implements IDisposable
    Private mUseRole As Boolean
    ''' <summary>
    ''' Source item; Project is read from it on every call.
    ''' </summary>
    Private mComponent As SupportedProjectItem
    Private mProject As Project
    Private mcmp As EnvDTE.ProjectItem 'VB item file name (*.vb)
    ''' <summary>
    ''' A UserControl is not a Form, so at most one of mfrm and mctl is set from the designer root.
    ''' </summary>
    Private mfrm As Form
    Private mctl As UserControl
    Private mstrProjectItemSubTypeName As String
    Private mwin As EnvDTE.Window 'corresponded Designer window
    ''' <summary>
    ''' Descriptors of the designer root, used by the Properties indexer and PropertiesCount;
    ''' Nothing when there is no Windows Forms designer host.
    ''' </summary>
    Private mpdc As PropertyDescriptorCollection
    ''' <summary>
    ''' When True, DesignerWindowDeactivate and Dispose leave the window open because it belonged to
    ''' the user.
    ''' </summary>
    Private mfDesignWindowWasOpened As Boolean 'designer window is open in VS IDE
    ''' <summary>
    ''' Remembers the construction-time result so IsForm can still answer after mwin has been
    ''' cleared.
    ''' </summary>
    Private mfIsForm As Boolean
    Private mstrPicFileNamePrefix As String
    Private mstrSourceProjectTypeName As String
    ''' <summary>
    ''' Set only by LoadFormDesign for .xaml items; IsWpf and every WPF branch test this field.
    ''' </summary>
    Private mobjWPFDesigner As AutomationElement
    Private mintTabIndex As Integer
    ''' <summary>
    ''' Set after the XAML text has been rewritten with help attributes.
    ''' </summary>
    Private mIsNeedToReopen As Boolean
    Private mHandle As IntPtr 'Window Handle 

    ''' <summary>
    ''' Takes the designer window already open for the item, or opens one, and reads the form or
    ''' user control at the root of the designer.
    ''' </summary>
    Friend Sub New(ByVal item As SupportedProjectItem, ByVal vstrPicFileNamePrefix As String)
        mComponent = item
        mProject = item.Project
        mcmp = item.ProjectItem
        mstrPicFileNamePrefix = vstrPicFileNamePrefix
        mAllWPFControls = New List(Of String)
        ' Captions of the form "Name.ext [Design]" are matched, and DesignerOpenedWindow also
        ' requires the same project, so a same-named item in another project is not reused.
        mwin = DesignerOpenedWindow(mcmp.Name & " [Design]", CType(mcmp.DTE, EnvDTE80.DTE2))
        If mwin Is Nothing Then
            ' When an open window is found, this step is skipped, so the WPF automation element is
            ' not looked up and IsWpf stays False for that item.
            LoadFormDesign()
        Else
            mfDesignWindowWasOpened = True
        End If
        ' IsForm is False when opening failed and mwin is Nothing, so a failed load leaves all of
        ' the root fields empty.
        If IsForm Then
            Dim root As IComponent = CType(mwin.Object, IDesignerHost).RootComponent
            mfrm = TryCast(root, Form)
            mctl = TryCast(root, UserControl)
            mpdc = TypeDescriptor.GetProperties(root)
            mfIsForm = True
        End If
    End Sub
    Friend ReadOnly Property Description() As String
        Get
            Dim strDescription As String = String.Empty
            ' Any exception while reading the form yields an empty string.
            Try
                If Form IsNot Nothing Then
                    strDescription = Form.AccessibleDescription
                End If
            Catch ex As Exception
            End Try
            Return strDescription
        End Get
    End Property

    Friend ReadOnly Property BorderWidth() As Integer
        Get
            Try
                If Me.BorderStyle <> 0 Then
                    ' Outer width minus client width covers the left and right borders. For
                    ' example, Width 300 with a client width of 284 gives 16 \ 2 = 8.
                    Return (Form.Width - Form.ClientSize.Width) \ 2
                Else
                    Return 0
                End If
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property
    Friend ReadOnly Property ClientAreaOffsetX() As Integer
        Get
            Try
                ' BorderStyle only returns values from 0 to 5, so this test matches the non-zero
                ' test in BorderWidth.
                If Me.BorderStyle > 0 Then
                    Return BorderWidth
                Else
                    Return 0
                End If
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property
    Friend ReadOnly Property ClientAreaOffsetY() As Integer
        Get
            Try
                ' Outer height minus client height covers the title bar plus the top and bottom
                ' borders; subtracting one border leaves the distance from the outer top to the
                ' client top. For example, 330 - 292 - 8 = 30. With no form, the exception gives
                ' 0.
                Return Form.Height - Form.ClientSize.Height - BorderWidth
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    Friend ReadOnly Property Project() As Project
        Get
            Return mComponent.Project
        End Get
    End Property
    Public ReadOnly Property FormNamePrefix() As String
        Get
            Return "dlg"
        End Get
    End Property
    Public ReadOnly Property IsWpf() As Boolean
        Get
            Return mobjWPFDesigner IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property Form() As Form
        Get
            Return mfrm
        End Get
    End Property

    Public ReadOnly Property WPFDesigner() As AutomationElement
        Get
            Return mobjWPFDesigner
        End Get
    End Property
    Private mWPFDesignPaneRectangle As Rectangle
    Public ReadOnly Property WPFDesignPaneRectangle() As Rectangle
        Get
            ' The result is cached after the first lookup, but an empty rectangle is looked up
            ' again on each read.
            If IsWpf AndAlso mWPFDesignPaneRectangle.IsEmpty Then
                mWPFDesignPaneRectangle = WpfWindow.GetWPFDesignPaneRectangle(Me.WPFDesigner)
            End If
            Return mWPFDesignPaneRectangle
        End Get
    End Property
    Public ReadOnly Property IsLoaded() As Boolean
        Get
            Return mfrm IsNot Nothing Or mctl IsNot Nothing Or mobjWPFDesigner IsNot Nothing
        End Get
    End Property
    Friend ReadOnly Property IsNeedToReopen() As Boolean
        Get
            Return mIsNeedToReopen
        End Get
    End Property
    Friend ReadOnly Property ProjectItem() As EnvDTE.ProjectItem
        Get
            Return mcmp
        End Get
    End Property


    ''' <summary>
    ''' Type always reports Form, whatever kind of designer is wrapped.
    ''' </summary>
    Private Enum AllowedUIObjectType
        Form = 2
    End Enum

#Region "Dispose"
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' Force-closes with saving, but only a window this object opened itself.
            DesignerWindowDeactivate(vsSaveChanges.vsSaveChangesYes, True)
            If mfrm IsNot Nothing Then
                ' Disposes the root component taken from the designer host.
                mfrm.Dispose()
                mfrm = Nothing
            End If
            If mctl IsNot Nothing Then
                mctl.Dispose()
                mctl = Nothing
            End If
            If mpdc IsNot Nothing Then
                mpdc = Nothing
            End If
            If mwin IsNot Nothing Then mwin = Nothing
            If mcmp IsNot Nothing Then mcmp = Nothing
        End If
    End Sub
#End Region

#Region "Design Window operations"

#Region "Find"
    Private Function DesignerOpenedWindow(ByVal vstrCaption As String, _
        ByRef rapp As EnvDTE80.DTE2) As EnvDTE.Window
        Dim dw As EnvDTE.Window
        ' Scans every DTE window; the caption test is case-insensitive because of Option Compare
        ' Text.
        For Each dw In rapp.Windows
            If dw.Caption = vstrCaption Then
                'is it a window for this control?
                If dw.ProjectItem.ContainingProject.FullName = mComponent.Project.FullName Then Return dw
            End If
        Next
        Return Nothing
    End Function

#End Region

#Region "Open"
    Private Sub LoadFormDesign()
        Try
            ' Only a .xaml extension, in any letter case, takes the WPF path.
            If mcmp.Name.ToLower.EndsWith(".xaml") Then
                mwin = mcmp.Open(EnvDTE.Constants.vsViewKindDesigner)
                mwin.Visible = True
                Me.mwin.Activate()
                ' The handle returned by the wait is stored in mHandle, so the Handle property on
                ' the next line returns it instead of computing one.
                mHandle = WpfWindow.WaitWpfDesigner(mwin.DTE.MainWindow.HWnd.ToInt32, mcmp.Name)
                mobjWPFDesigner = WpfWindow.GetWpfDesignPane(Me.Handle)
            Else
                mwin = mcmp.Open(EnvDTE.Constants.vsViewKindDesigner)
            End If
            ' Pumps pending messages so the designer can finish loading before its object is read.
            HelpGenUtils.myDoevents()
            ' Marks the window as opened here, which lets DesignerWindowDeactivate and Dispose
            ' close it later.
            mfDesignWindowWasOpened = False
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Access TO *.Designer.vb file"

    Public ReadOnly Property IsForm() As Boolean
        Get
            If mwin IsNot Nothing Then
                If mwin.Object IsNot Nothing Then
                    ' True only when the window's object is a Windows Forms designer host; once
                    ' mwin is Nothing, the stored construction-time answer is used.
                    If TypeOf mwin.Object Is IDesignerHost Then Return True Else Return False
                Else : Return False
                End If
            Else : Return mfIsForm
            End If
        End Get
    End Property
#End Region

#End Region

#Region "Access to ProjectItem (*.vb, *.frm,...)"

    Private Sub listComponentProperties(ByRef mcmp As EnvDTE.ProjectItem)
        Dim p As EnvDTE.Property, proj As EnvDTE.Properties
        proj = mcmp.Properties
        For Each p In proj
        Next p
    End Sub
    Private Function getProjectItemSubType() As String
        Try
            Dim s As String = ""
            Try 'some project items don't have SubType property
                ' Items without a SubType property throw here; s then stays empty and the
                ' extension is tried instead.
                s = CType(mcmp.Properties.Item("SubType").Value, String).ToString
            Catch ex As Exception
            End Try
            If s.Length = 0 Then
                'trying get from file extension:
                Dim ext As String = CType(mcmp.Properties.Item("Extension").Value, String).ToString
                ' Only .aspx and .ascx are mapped; any other extension returns an empty string.
                If ext = ".aspx" Then s = "Form"
                If ext = ".ascx" Then s = "UserControl"
            End If
            Return s
        Catch ex As Exception
            Return ""
        End Try
    End Function
    Private Function getProjectItemFileExt() As String
        Try
            ' Returns an empty string when the Extension property is missing.
            Return CType(mcmp.Properties.Item("Extension").Value, String).ToString
        Catch ex As Exception
            Return ""
        End Try
    End Function
#End Region

#Region "Designer Window"

    Public ReadOnly Property DesignerWindow() As EnvDTE.Window
        Get
            Return mwin
        End Get
    End Property
    Public Sub DesignerWindowActivate()
        Try
            mwin.Activate()
            HelpGenUtils.myDoevents()
        Catch ex As Exception
        End Try
    End Sub
    Public Sub DesignerWindowDeactivate()
        ' These overloads do not save changes. Without the force flag they do nothing at all.
        DesignerWindowDeactivate(vsSaveChanges.vsSaveChangesNo, False)
    End Sub
    Public Sub DesignerWindowDeactivate(ByVal vfForceClosing As Boolean)
        DesignerWindowDeactivate(vsSaveChanges.vsSaveChangesNo, vfForceClosing)
    End Sub
    Public Sub DesignerWindowDeactivate(ByVal saveChanges As vsSaveChanges,
                                        ByVal vfForceClosing As Boolean)
        Try
            ' A window that was already open before construction is never closed here, even when
            ' forced.
            If Not mfDesignWindowWasOpened Then
                If vfForceClosing Then
                    If mwin IsNot Nothing Then
                        mwin.Close(saveChanges)
                        HelpGenUtils.myDoevents()
                    End If
                    ' After this, IsForm falls back to mfIsForm and DesignerWindowCaption would
                    ' throw.
                    mwin = Nothing
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public ReadOnly Property DesignerWindowCaption() As String
        Get
            Return mwin.Caption
        End Get
    End Property

    Public Sub DesignerWindowClose()
        ' Unlike DesignerWindowDeactivate, this closes the window whoever opened it, and it saves
        ' by default.
        DesignerWindowClose(vsSaveChanges.vsSaveChangesYes)
    End Sub
    Public Sub DesignerWindowClose(ByVal saveChanges As vsSaveChanges)
        Try
            If mwin IsNot Nothing Then
                mwin.Close(saveChanges)
                HelpGenUtils.myDoevents()
                mwin = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Windows Forms Designer Interaction"
    Public ReadOnly Property PropertiesCount() As Integer
        Get
            ' Throws when no Windows Forms root was read, because mpdc is then Nothing.
            Return mpdc.Count
        End Get
    End Property
    Default Public ReadOnly Property Properties(ByVal vstrPrpIndex As Object) As WinFormProperty
        Get
            Try
                If mfrm IsNot Nothing Then
                    ' The key is converted to text first. Integer text such as "3" selects a
                    ' descriptor by position, and any other text selects it by property name.
                    If HelpGenUtils.IsInteger(CStr(vstrPrpIndex)) Then
                        Return New WinFormProperty(mfrm, mpdc(CInt(CStr(vstrPrpIndex))))
                    Else
                        Return New WinFormProperty(mfrm, mpdc(CStr(vstrPrpIndex)))
                    End If
                ElseIf mobjWPFDesigner IsNot Nothing Then
                    ' The WPF path and a user-control root have no property wrapper and return
                    ' Nothing.
                    Return Nothing
                End If
            Catch ex As Exception
            End Try
            Return Nothing
        End Get
    End Property
    Public Sub ListFormProperties()
        Dim intPrp As Integer = 1
        Dim strPrpValue As String
        Dim strPrpName As String
        Dim ex As Exception

        ' Each property is read by index and then again by name; a failure on one property is
        ' swallowed so the loop continues.
        For intPrp = 0 To PropertiesCount - 1

            strPrpName = Properties(intPrp).Name

            Try
                strPrpValue = Properties(strPrpName).Value.ToString
            Catch ex
            End Try

        Next intPrp
    End Sub

#Region "Form Properties"
    Public ReadOnly Property ComponentNameWithFileType() As String
        'VB file name (*.frm)
        Get
            Return mcmp.Name
        End Get
    End Property
    Public ReadOnly Property Name() As String
        Get
            Try
                If mfrm IsNot Nothing Then
                    ' Form and user control names come from the designer instance, while a WPF
                    ' item reports its file name.
                    Return mfrm.Name
                ElseIf mctl IsNot Nothing Then
                    Return mctl.Name
                ElseIf mobjWPFDesigner IsNot Nothing Then
                    Return mcmp.Name
                Else
                    Return String.Empty
                End If
            Catch ex As Exception
                Return String.Empty
            End Try
        End Get
    End Property
    Public ReadOnly Property Caption() As String
        Get
            ' On Error Resume Next lets any failing statement be skipped rather than thrown.
            On Error Resume Next
            Dim strCaption As String = ""
            If mfrm IsNot Nothing Then
                strCaption = mfrm.Text
                ' A form with empty Text falls back to its Name.
                If strCaption.Length = 0 Then strCaption = mfrm.Name
                Return strCaption
            ElseIf mctl IsNot Nothing Then
                Return mctl.Name
            ElseIf mobjWPFDesigner IsNot Nothing Then
                ' WPF captions come from the Title attribute in the XAML file.
                Return WPFFormTitle()
            Else
                Return String.Empty
            End If
        End Get
    End Property
    Public ReadOnly Property Top() As Integer
        Get
            ' Returns 0 when neither a form nor a user control was loaded; Left, Width and Height
            ' follow the same rule.
            If mfrm IsNot Nothing Then Return mfrm.Top
            If mctl IsNot Nothing Then Return mctl.Top
            Return 0
        End Get
    End Property
    Public ReadOnly Property Left() As Integer
        Get
            If mfrm IsNot Nothing Then Return mfrm.Left
            If mctl IsNot Nothing Then Return mctl.Left
            Return 0
        End Get
    End Property
    Public ReadOnly Property Width() As Integer
        Get
            If mfrm IsNot Nothing Then Return mfrm.Width
            If mctl IsNot Nothing Then Return mctl.Width
            Return 0
        End Get
    End Property
    Public ReadOnly Property Height() As Integer
        Get
            If mfrm IsNot Nothing Then
                Return mfrm.Height
            ElseIf mctl IsNot Nothing Then
                Return mctl.Height
            Else : Return 0
            End If
        End Get
    End Property
    Public ReadOnly Property Handle() As IntPtr
        Get
            ' Computed lazily; a zero result is not cached, so it is looked up again on the next
            ' read.
            If mHandle = IntPtr.Zero Then mHandle = GetHandle()
            Return mHandle
        End Get
    End Property
    Public ReadOnly Property AppHandle() As IntPtr
        Get
            Return Me.mwin.DTE.MainWindow.HWnd
        End Get
    End Property
    Private Function GetHandle() As IntPtr
        Dim h As IntPtr = IntPtr.Zero
        Try
            If mfrm IsNot Nothing Then
                If mfrm.Handle = IntPtr.Zero Then ' for WPF Forms the Handle is always 0 !
                    h = Me.mwin.HWnd
                Else
                    h = mfrm.Handle
                End If
            ElseIf mctl IsNot Nothing Then
                h = mctl.Handle
            ElseIf mobjWPFDesigner IsNot Nothing Then
                ' For WPF, the designer window is found from the IDE main window handle and the
                ' item's file name returned by Name.
                h = WpfWindow.GetWpfDesignerWindow(Me.mwin.DTE.MainWindow.HWnd.ToInt32, Me.Name)
            Else
                h = IntPtr.Zero
            End If
        Catch ex As Exception
        End Try
        Return h
    End Function

    Public ReadOnly Property Type() As Integer
        Get
            Return AllowedUIObjectType.Form
        End Get
    End Property
    ''' <summary>
    ''' Always reads 0, and assigning a value has no effect.
    ''' </summary>
    Public Property HelpContextId() As Integer
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property
    Public ReadOnly Property ScaleMode() As Integer
        Get
            Return ScaleModeConstants.vbTwips
        End Get
    End Property
#End Region

#Region "Controls"
    ''' <summary>
    ''' The return type is Object because it is a control collection for a form or user control but
    ''' a list of automation elements for WPF.
    ''' </summary>
    Public ReadOnly Property Controls() As Object
        Get
            If mfrm IsNot Nothing Then
                Return mfrm.Controls
            ElseIf mctl IsNot Nothing Then
                Return mctl.Controls
            ElseIf mobjWPFDesigner IsNot Nothing Then
                Return WPFControls
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Function GetControlByName(ByRef rctl As Control, ByVal controlName As String) As Object
        Dim cti As Control
        Dim ctls As Control.ControlCollection = Nothing
        ' Depth-first search. A Nothing start control means the search begins at the form, or else
        ' at the user control.
        GetControlByName = Nothing
        If rctl Is Nothing Then
            If mfrm IsNot Nothing Then
                ctls = mfrm.Controls
            ElseIf mctl IsNot Nothing Then
                ctls = mctl.Controls
            End If
        Else : ctls = rctl.Controls
        End If
        If Not ctls Is Nothing Then
            For Each cti In ctls
                ' The name match is case-insensitive because of Option Compare Text.
                If cti.Name() = controlName Then
                    GetControlByName = cti : Exit For
                End If
                If cti.Controls.Count > 0 Then
                    ' The recursive result is Nothing when the subtree has no match, so the loop
                    ' goes on to the next sibling; the first match in pre-order wins.
                    GetControlByName = GetControlByName(cti, controlName)
                    If GetControlByName IsNot Nothing Then Exit For
                End If
            Next cti
        End If
    End Function

    Public ReadOnly Property BorderStyle() As Integer
        Get
            Try
                If mfrm IsNot Nothing Then
                    ' FormBorderStyle values are mapped to small integers. Fixed3D shares 1 with
                    ' FixedSingle; any unlisted value, and any non-form, gives 0.
                    Select Case mfrm.FormBorderStyle
                        Case FormBorderStyle.None
                            Return 0
                        Case FormBorderStyle.FixedSingle
                            Return 1
                        Case FormBorderStyle.Sizable
                            Return 2
                        Case FormBorderStyle.FixedDialog
                            Return 3
                        Case FormBorderStyle.FixedToolWindow
                            Return 4
                        Case FormBorderStyle.SizableToolWindow
                            Return 5
                        Case FormBorderStyle.Fixed3D
                            Return 1
                    End Select
                    Return 0
                End If
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property
#End Region

#Region "SetHelp"

    Private Function getPicFileNamePrefix() As String
        ' For example, "abc" becomes "abc_", and an empty prefix stays empty.
        If mstrPicFileNamePrefix.Length = 0 Then Return ""
        Return mstrPicFileNamePrefix & "_"
    End Function
    Private Function getFileExtByImageType(ByVal format As ImageFormat) As String
        ' Is compares references to the shared Jpeg format object; every other format maps to
        ' .bmp.
        If format Is ImageFormat.Jpeg Then Return ".jpg"
        Return ".bmp"
    End Function

    Public ReadOnly Property HelpProvider() As HelpProvider
        Get
            Dim cmp As IComponent
            Try
                If mfrm IsNot Nothing Then
                    ' Only a HelpProvider sited under HELP_PROVIDER_COMPONENT_NAME counts; if
                    ' there is no container, the exception is caught and the result is Nothing.
                    If mfrm.Container.Components.Count > 0 Then
                        For Each cmp In mfrm.Container.Components
                            If TypeOf cmp Is HelpProvider AndAlso cmp.Site.Name = HELP_PROVIDER_COMPONENT_NAME Then
                                Return CType(cmp, HelpProvider)
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
            End Try
            Return Nothing
        End Get
    End Property
    Public Function AddHelpProvider() As HelpProvider
        If mfrm Is Nothing Then Return Nothing
        Try
            Dim prv As HelpProvider = Nothing, dsg As IDesignerHost
            prv = Me.HelpProvider
            If prv Is Nothing Then
                ' Creating the component through the designer host sites it in the designer
                ' container, which is where the HelpProvider property looks for it next time.
                dsg = CType(mwin.Object, IDesignerHost)
                prv = CType(dsg.CreateComponent(GetType(HelpProvider), HELP_PROVIDER_COMPONENT_NAME), HelpProvider)
            End If
            Return prv
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
    Private Sub SetControlsHelp(ByVal hlp As HelpProvider, _
                                ByVal strFileNameHtm As String, _
                                ByVal ctls As Control.ControlCollection, _
                                ByVal xmlform As XmlForm)
        If mfrm Is Nothing Then Exit Sub
        Dim cti As Control, intTabIndex As Integer, strBM As String, strFNpart As String
        Try
            intTabIndex = 0
            strFNpart = String.Empty
            ' SetHelp assigns HelpNamespace before calling here, so this test sees the final
            ' value. For a .chm file, keywords become "page.htm#bookmark", for example
            ' "dlgMain.htm#btnOK"; otherwise only the bookmark is used.
            If hlp.HelpNamespace.ToLower.EndsWith(".chm") Then strFNpart = strFileNameHtm & "#"
            For Each cti In ctls
                strBM = String.Empty
                Try
                    ' Selecting each control activates it in the designer; controls that cannot be
                    ' selected throw, and that exception is ignored.
                    cti.Select()
                Catch ex As Exception
                End Try
                If HelpGenUtils.IsIgnoredControlType(HelpGenUtils.ClassName(cti)) = False Then
                    Try
                        If TypeOf cti IsNot TabPage Then
                            ' Only selectable controls, apart from tab pages, get a bookmark, so
                            ' labels and similar controls keep no keyword.
                            If cti.CanSelect Then
                                strBM = strFNpart & GetControlBookmark(cti, xmlform)
                            End If
                        Else
                            ' A tab page is brought to the front and keyed by name and position,
                            ' for example "tabGeneral_0". The counter is local to this recursion
                            ' level and counts every sibling in this collection.
                            CType(cti.Parent, TabControl).SelectedIndex = intTabIndex
                            strBM = strFNpart & cti.Name & "_" & intTabIndex.ToString
                        End If
                        If strBM.Length > 0 Then
                            hlp.SetHelpKeyword(cti, strBM)
                            hlp.SetShowHelp(cti, True)
                            hlp.SetHelpNavigator(cti, HelpNavigator.Topic)
                        End If
                    Catch ex As Exception
                    End Try
                End If
                ' Children are visited even when the parent's type is ignored.
                If cti.Controls.Count > 0 Then SetControlsHelp(hlp, strFileNameHtm, cti.Controls, xmlform)
                intTabIndex += 1
            Next cti
        Catch ex As Exception
        End Try
    End Sub

    Private Function GetControlBookmark(ByVal ctl As Control, ByVal xmlForm As XmlForm) As String
        GetControlBookmark = String.Empty
        Try
            ' The XPath searches the whole XmlForm document for an element named by the control's
            ' class name with a matching Name attribute.
            Dim node As XmlNode = xmlForm.XmlDocument.DocumentElement.SelectSingleNode(
                                                                "//" & TypeName(ctl) & "[@Name='" & ctl.Name & "']")
            If node Is Nothing Then
                ' Controls missing from the XML fall back to their own name. A matching node
                ' without a Bookmark attribute throws, and the caught exception leaves the result
                ' empty.
                Return ctl.Name
            Else
                Return node.Attributes.GetNamedItem("Bookmark").Value
            End If
        Catch ex As Exception
        End Try
    End Function

    Private Sub SetHelp(ByVal helpNamespace As String, _
                        ByVal xmlForm As XmlForm)
        If mfrm Is Nothing Then Exit Sub
        Dim strHtmlFileName As String = System.IO.Path.GetFileName(xmlForm.HtmlFullPath)
        Try
            Dim prv As HelpProvider = Me.HelpProvider
            If Not prv Is Nothing Then
                prv.SetShowHelp(mfrm, True)
                If helpNamespace.ToLower.EndsWith(".chm") Then
                    helpNamespace = System.IO.Path.GetFileName(helpNamespace)
                Else
                    If Not helpNamespace.EndsWith("/") Then helpNamespace &= "/"
                    helpNamespace &= strHtmlFileName
                End If
                prv.HelpNamespace = helpNamespace
                prv.SetHelpNavigator(mfrm, HelpNavigator.Topic)
                ' The form itself is keyed by the HTML file name alone.
                prv.SetHelpKeyword(mfrm, strHtmlFileName)
                If mfrm.Controls.Count > 0 Then
                    SetControlsHelp(prv, strHtmlFileName, mfrm.Controls, xmlForm)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub SetHelpForFormAndItsControls(ByVal helpNamespace As String, _
                                            ByVal xmlForm As XmlForm)
        Try
            If mfrm IsNot Nothing Then
                With Me
                    ' SetHelp does nothing without a provider, so one is created first when none
                    ' exists.
                    If .HelpProvider Is Nothing Then Me.AddHelpProvider()
                    .SetHelp(helpNamespace, xmlForm)
                End With
            ElseIf IsWpf Then
                AddHelpProviderToXAML(helpNamespace, xmlForm.HtmlFullPath)
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Graphic attributes"
    Friend Sub SetFocus()
        Try
            If mfrm IsNot Nothing Then mfrm.Activate()
        Catch ex As Exception
        End Try
    End Sub

    Private Function WPFFormTitle() As String
        Dim strTitleName As String = String.Empty
        Dim xml As New XmlDocument
        Dim strFullPath As String = CType(mcmp.Properties.Item("FullPath").Value, String).ToString
        ' Reads the XAML file from disk, not from the editor buffer. Exceptions are not caught
        ' here; the Caption property's On Error Resume Next covers them.
        xml.Load(strFullPath)

        If xml.DocumentElement.Attributes.Count() > 0 Then
            For Each attr As XmlAttribute In xml.DocumentElement.Attributes
                With attr
                    If .LocalName.ToLower = "title" Then
                        strTitleName = .Value
                        Exit For
                    End If
                End With
            Next
        End If
        ' When there is no Title attribute, the file name without its extension is used, so
        ' "MainWindow.xaml" gives "MainWindow".
        If strTitleName.Length = 0 Then Return IO.Path.GetFileNameWithoutExtension(strFullPath)
        Return strTitleName

    End Function
#End Region

#End Region

#Region "WPF Controls"
    Private mWPFControls As List(Of AutomationElement)
    Friend ReadOnly Property WPFControls() As List(Of AutomationElement)
        Get
            ' The child lookup is requested only while the list is still Nothing and a WPF pane
            ' exists.
            If mWPFControls Is Nothing And Me.IsWpf Then
                WpfWindow.GetChilds(Me.mobjWPFDesigner, Me.mWPFControls, False)
            End If
            Return Me.mWPFControls
        End Get
    End Property

    Private mAllWPFControls As List(Of String)
    Friend ReadOnly Property AllWPFControls() As List(Of String)
        Get
            ' The list starts empty in the constructor.
            Return mAllWPFControls
        End Get
    End Property
    Friend Function ObjectTypeName(ByRef robj As Object) As String
        ObjectTypeName = "(unknown)"
        Try
            ' When robj is Nothing, the exception leaves the result as "(unknown)".
            ObjectTypeName = robj.GetType().ToString()
            If TypeOf robj Is WinFormControl Then ObjectTypeName = CType(robj, WinFormControl).GetType().ToString
            ' The Windows Forms namespace is stripped, so "System.Windows.Forms.Button" becomes
            ' "Button".
            If ObjectTypeName.IndexOf("System.Windows.Forms.") = 0 Then ObjectTypeName = ObjectTypeName.Substring("System.Windows.Forms.".Length)
            Return ObjectTypeName
        Catch ex As Exception
        End Try
    End Function
    Private Sub AddHelpProviderToXAML(ByVal helpNamespace As String, _
                                                ByVal htmlFile As String)
        ' Parses the document's file from disk; the edited result is then written back into the
        ' editor buffer further down.
        Dim strFullName As String = mcmp.Document.FullName
        Dim xml As New XmlDocument()
        xml.Load(strFullName)

        'Add HelpProvider namespace declaration
        'Add HelpProvider:Help.Filename property
        Dim root As XmlElement = xml.DocumentElement

        ' An existing help namespace declaration is treated as already processed, so repeated
        ' calls change nothing.
        If root.HasAttribute("xmlns:help") Then Exit Sub

        Dim attrXmlns As XmlAttribute = xml.CreateAttribute("xmlns:help")
        attrXmlns.Value = "clr-namespace:HelpProvider;assembly=HelpProvider"
        root.Attributes.Append(attrXmlns)

        Dim attrHelpProvider As XmlAttribute
        If root.HasAttribute("help:Help.Filename") Then
            attrHelpProvider = root.GetAttributeNode("help:Help.Filename")
        Else
            ' Uses the same prefix and namespace URI as the declaration above, so the attribute is
            ' written as help:Help.Filename.
            attrHelpProvider = xml.CreateAttribute("help", "Help.Filename", "clr-namespace:HelpProvider;assembly=HelpProvider")
            root.Attributes.Append(attrHelpProvider)
        End If

        ' Same rule as in SetHelp: a .chm path is reduced to its file name; any other value is
        ' used as a base URL followed by the HTML file name.
        If helpNamespace.ToLower.EndsWith(".chm") Then
            helpNamespace = System.IO.Path.GetFileName(helpNamespace)
        Else
            If Not helpNamespace.EndsWith("/") Then helpNamespace &= "/"
            helpNamespace &= System.IO.Path.GetFileName(htmlFile)
        End If
        attrHelpProvider.Value = helpNamespace

        ' Keywords must be added before serializing, because the buffer is replaced with the
        ' serialized result.
        Me.SetHelpForWpfControls(xml, root, helpNamespace, htmlFile)

        'create string for xaml
        Dim dt As TextDocument = CType(mcmp.Document.Object(""), TextDocument)
        ' Deletes the whole editor text and inserts the re-serialized XAML, so the change goes
        ' through the open document rather than the file directly.
        Dim ePStart As EditPoint = dt.StartPoint.CreateEditPoint
        ePStart.Delete(dt.EndPoint)
        ePStart.Insert(BeautifyXml(xml))

        mIsNeedToReopen = True 'need to reopen the document

        'refresh all
        System.Windows.Forms.Application.DoEvents()
        ' Saves both the document and the project item so the new text reaches disk.
        mcmp.Document.Save()
        mcmp.Save()
    End Sub

    Private Sub SetHelpForWpfControls(ByVal xmlDocument As XmlDocument, _
                                      ByVal xmlNode As XmlNode, _
                                      ByVal helpNamespace As String, _
                                      ByVal htmlFile As String)
        ' Only elements with these local names get keywords. List.Contains compares ordinally and
        ' case-sensitively; Option Compare Text does not apply to it.
        Dim lstWpfControls As New List(Of String)(New String() {"Button", "TextBox", "CheckBox", "ComboBox", 
                                                                "ListBox", "RadioButton", "TabControl", "TabItem", 
                                                                "RichTextBox", "ListView", "TreeView", "GroupBox", "Frame"})
        'add help for wpf controls
        If Not xmlNode.HasChildNodes Then Exit Sub
        If xmlNode.ChildNodes.Count = 0 Then Exit Sub

        Dim str As String
        For Each cn As XmlNode In xmlNode.ChildNodes
            ' Comments, text and other non-element nodes are skipped.
            If cn.NodeType = XmlNodeType.Element Then
                str = cn.LocalName
                If lstWpfControls.Contains(str) Then
                    AddKeyWord(xmlDocument, cn, helpNamespace, htmlFile)
                End If
                ' Recursion also enters matched elements, so controls nested inside a TabItem or
                ' GroupBox are handled too.
                SetHelpForWpfControls(xmlDocument, cn, helpNamespace, htmlFile)
            End If
        Next
    End Sub
    Private Sub AddKeyWord(ByVal xmlDocument As XmlDocument, _
                           ByVal node As XmlNode, _
                           ByVal helpNamespace As String, _
                           ByVal htmlFile As String)
        Dim strKeyword As String = String.Empty
        htmlFile = System.IO.Path.GetFileName(htmlFile)
        ' For a .chm file the keyword is "file.htm#Name", for example "Window1.htm#btnOK";
        ' otherwise it is just the element's Name. An element without a Name gets "file.htm#" or
        ' an empty keyword.
        If helpNamespace.ToLower.EndsWith(".chm") Then strKeyword = htmlFile & "#"

        Dim xmlElement As XmlElement = TryCast(node, XmlElement)
        If xmlElement IsNot Nothing Then
            If xmlElement.HasAttribute("Name") Then
                strKeyword &= xmlElement.GetAttribute("Name")
            End If
            ' A new attribute is appended on each call; the namespace check in
            ' AddHelpProviderToXAML keeps a second pass from running.
            Dim attrKeyWord As XmlAttribute = xmlDocument.CreateAttribute("help", "Help.Keyword", "clr-namespace:HelpProvider;assembly=HelpProvider")
            attrKeyWord.Value = strKeyword
            xmlElement.Attributes.Append(attrKeyWord)
        End If
    End Sub
    Private Shared Function BeautifyXml(ByVal doc As XmlDocument) As String
        Dim sb As New StringBuilder()

        Dim settings As New XmlWriterSettings()
        With settings
            ' Four-space indentation and the platform newline are used, and the XML declaration is
            ' omitted.
            .Indent = True
            .IndentChars = ("    ")
            .NewLineChars = System.Environment.NewLine
            .OmitXmlDeclaration = True
        End With

        Using writer As XmlWriter = XmlWriter.Create(sb, settings)
            ' Removes a leading processing instruction from the passed-in document itself, so the
            ' caller's document is changed too.
            If TypeOf doc.ChildNodes(0) Is System.Xml.XmlProcessingInstruction Then
                doc.RemoveChild(doc.ChildNodes(0))
            End If
            doc.Save(writer)
            Return sb.ToString()
        End Using
    End Function
#End Region

End Class
