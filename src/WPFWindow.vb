' Finds the WPF designer surface inside a host window and reads its UI Automation tree.
' GetWpfDesignerWindow follows Win32 child windows by window text to a ContentHolder handle.
' WaitWpfDesigner polls for that handle, and GetWpfDesignPane turns it into an AutomationElement
' whose screen bounds GetWPFDesignPaneRectangle returns. GetChilds and SearchElements collect
' controls under that pane, and GetChilds is steered by the shared WpfControls and
' WpfToolbarControls class-name lists. An instance keeps only a XAML path, which is parsed on
' construction when the file exists.
#Region " Imports "

Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Windows.Automation

#End Region

Public Class WpfWindow
    Private _file As String

    ''' <summary>
    ''' Class names that GetChilds collects as controls. An element with one of these names is
    ''' added, and its children are not visited. List.Contains compares case-sensitively, so a name
    ''' must match the ClassName exactly.
    ''' </summary>
    Public Shared WpfControls As New List(Of String)(New String() {"Button", "TextBox", "CheckBox", "ComboBox", "ListBox", "RadioButton", "TabControl", "TabItem", "RichTextBox", "ListView", "TreeView", "GroupBox", "Frame", "PasswordBox", "Label"})

    ''' <summary>
    ''' Class names that GetChilds neither adds nor descends into, so nothing inside a menu, toolbar
    ''' or status bar reaches the result.
    ''' </summary>
    Public Shared WpfToolbarControls As New List(Of String)(New String() {"Menu", "MenuBar", "ContextMenu", "ToolBar", "StatusBar"})

    ''' <summary>
    ''' A missing file is not an error: the path is kept and nothing is parsed.
    ''' </summary>
    Sub New(ByVal xamlFile As String)
        _file = xamlFile
        If IO.File.Exists(xamlFile) Then
            LoadXaml(xamlFile)
        End If
    End Sub

    ''' <summary>
    ''' XmlDocument.Load throws on unreadable or malformed XML, and nothing catches it, so the
    ''' exception escapes New.
    ''' </summary>
    Private Sub LoadXaml(ByVal xamlFile As String)
        Dim doc As New Xml.XmlDocument
        doc.Load(xamlFile)
        Dim docElement As Xml.XmlElement
        docElement = doc.DocumentElement
        If docElement.HasAttribute("xmlns:help") Then

        End If
    End Sub


    ''' <summary>
    ''' Screen coordinates are rounded by CInt. An element without bounds reports infinite values,
    ''' which CInt cannot convert, so it gives an empty rectangle, as a Nothing pane does.
    ''' </summary>
    Public Shared Function GetWPFDesignPaneRectangle(designPane As AutomationElement) As Rectangle
        Dim r As New Rectangle(0, 0, 0, 0)
        If Not designPane Is Nothing Then
            Dim ebrR As System.Windows.Rect = designPane.Current.BoundingRectangle
            If Not ebrR.IsEmpty Then r = New Rectangle(CInt(ebrR.Left), CInt(ebrR.Top), CInt(ebrR.Width), CInt(ebrR.Height))
        End If
        Return r
    End Function


    ''' <summary>
    ''' A zero handle returns Nothing before any automation call. Otherwise the result is the first
    ''' descendant whose Name and ClassName are both "Window", or Nothing when there is none.
    ''' </summary>
    Public Shared Function GetWpfDesignPane(designerHandle As IntPtr) As AutomationElement
        Dim ww As AutomationElement
        If designerHandle = IntPtr.Zero Then Return Nothing
        ww = AutomationElement.FromHandle(designerHandle)
        Return GetElement(ww, "Window", "Window")
    End Function

    ''' <summary>
    ''' Appends to childs rather than replacing it, and creates the list when the caller passes
    ''' Nothing, so repeated calls on one list accumulate. With AllChilds, only the direct children
    ''' are added and nothing recurses. Otherwise, for a Grid holding a Button and a StackPanel that
    ''' contains a TextBox, Button is added, StackPanel is descended into and TextBox is added.
    ''' </summary>
    Public Shared Sub GetChilds(rootElement As AutomationElement, ByRef childs As List(Of AutomationElement), Optional AllChilds As Boolean = False)
        'Parametro optional busca todos los hijos sin importar su control name
        '   Esto sirve para encontrar las propiedades del TreeWalker
        If rootElement Is Nothing Then
            Return
        End If
        If childs Is Nothing Then
            childs = New List(Of AutomationElement)
        End If
        Dim condIsControl As New PropertyCondition(AutomationElement.IsControlElementProperty, True)
        Dim condIsEnabled As New PropertyCondition(AutomationElement.IsEnabledProperty, True)

        ' The walker sees only elements that are both control elements and enabled.
        Dim walker As New TreeWalker(New AndCondition(condIsControl, condIsEnabled))

        Dim elementNode As AutomationElement = walker.GetFirstChild(rootElement)
        While Not elementNode Is Nothing
            If AllChilds Then
                childs.Add(elementNode)
            Else
                If WpfControls.Contains(elementNode.Current.ClassName) Then
                    childs.Add(elementNode)
                Else
                    If Not WpfToolbarControls.Contains(elementNode.Current.ClassName) Then
                        'on the child must be entered. if is not the toolbar/menubar.
                        GetChilds(elementNode, childs, AllChilds)
                    End If
                End If
            End If
            elementNode = walker.GetNextSibling(elementNode)
        End While
    End Sub

    ''' <summary>
    ''' Returns Nothing for a Nothing root. Otherwise it returns every enabled element in the given
    ''' scope whose ClassName equals className exactly, and no match gives an empty collection.
    ''' </summary>
    Public Shared Function SearchElements(ByVal rootElement As AutomationElement, className As String, scope As TreeScope) As AutomationElementCollection
        If rootElement Is Nothing Then
            Return Nothing
        End If
        Dim conditions As Condition() = {
                            New PropertyCondition(AutomationElement.IsEnabledProperty, True),
                            New PropertyCondition(AutomationElement.ClassNameProperty, className)}
        Dim conExpressions As AndCondition = New AndCondition(conditions)

        Dim collection As AutomationElementCollection = rootElement.FindAll(scope, conExpressions)

        Return collection

    End Function


#Region " Funciones de WPF Designer "

    ''' <summary>
    ''' First finds a child of the main window with the text "DesignerPane.ContentHolder", then one
    ''' of its children with the text "ContentHolder". Neither loop exits early, so when several
    ''' windows match, the last one enumerated wins. Returns IntPtr.Zero when either window is not
    ''' found.
    ''' </summary>
    Public Shared Function GetWpfDesignerWindow(MainWindowHandle As Integer, ComponentName As String) As IntPtr
        Dim ret As IntPtr = IntPtr.Zero
        Dim main As IntPtr = New IntPtr(MainWindowHandle)
        If Not main = IntPtr.Zero Then
            Dim lstWnd As List(Of IntPtr) = User32.GetChildWindows(main)
            Dim designerPanel As IntPtr = IntPtr.Zero
            For Each i As IntPtr In lstWnd
                If User32.WindowText(i) = "DesignerPane.ContentHolder" Then
                    designerPanel = i
                End If
            Next
            If Not designerPanel = IntPtr.Zero Then
                lstWnd = User32.GetChildWindows(designerPanel)
                For Each k As IntPtr In lstWnd
                    If User32.WindowText(k) = "ContentHolder" Then
                        ret = k
                    End If
                Next
            End If
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Polls up to 100 times with a 50 ms sleep each time, about five seconds plus message-pump
    ''' time, and then returns IntPtr.Zero. DoEvents keeps the calling UI thread pumping messages
    ''' while it waits.
    ''' </summary>
    Public Shared Function WaitWpfDesigner(MainWindowHandle As Integer, ComponentName As String) As IntPtr
        Dim designerPane As IntPtr = IntPtr.Zero
        Dim i As Integer = 0
        Do Until designerPane <> IntPtr.Zero
            designerPane = GetWpfDesignerWindow(MainWindowHandle, ComponentName)
            Threading.Thread.Sleep(50)
            Application.DoEvents()
            i += 1
            If i = 100 Then
                Exit Do
            End If
        Loop
        Dim a As AutomationElement = GetWpfDesignPane(designerPane)
        Return designerPane
    End Function


    Private Shared Function GetElement(root As AutomationElement, name As String, className As String) As AutomationElement
        Dim byName As New PropertyCondition(AutomationElement.NameProperty, name)
        Dim byClassName As New PropertyCondition(AutomationElement.ClassNameProperty, className)

        Return root.FindFirst(TreeScope.Descendants, New AndCondition(byName, byClassName))
    End Function

#End Region

End Class
