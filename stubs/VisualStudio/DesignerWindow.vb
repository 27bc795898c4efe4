' Part of the stand-in for Visual Studio's automation model (EnvDTE): project items and the
' designer window that Open gives for a form, a System.Design DesignSurface shown in a window.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.IO
Imports EnvDTE

Friend Class ProjectItemStandIn
    Inherits StandIn

    Private ReadOnly _project As ProjectStandIn
    Private ReadOnly _subType As String
    Public ReadOnly Property FullPath As String
    ''' <summary>The designer as last saved; Nothing until the item is first opened.</summary>
    Friend Surface As DesignSurface
    Friend Window As DesignerWindow
    Friend Saved As Boolean = True

    Friend Sub New(ByVal project As ProjectStandIn, ByVal include As String, ByVal subType As String)
        MyBase.New(GetType(ProjectItem))
        _project = project
        _subType = subType
        FullPath = Path.Combine(project.Folder, include.Replace("\"c, Path.DirectorySeparatorChar))
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return Path.GetFileName(FullPath)
        End Get
    End Property

    ''' <summary>
    ''' The index is ignored and every index gives the one full path, unlike Visual Studio, where it
    ''' picks one of the item's files, counted from 1.
    ''' </summary>
    Public ReadOnly Property FileNames(ByVal index As Short) As String
        Get
            Return FullPath
        End Get
    End Property

    ''' <summary>
    ''' A new collection is built on each call, holding only SubType, Extension and FullPath, where
    ''' Visual Studio's item properties hold many more.
    ''' </summary>
    Public ReadOnly Property Properties As Properties
        Get
            Dim values As New PropertiesStandIn(GetType(Properties))
            values.Values("SubType") = _subType
            values.Values("Extension") = Path.GetExtension(FullPath)
            values.Values("FullPath") = FullPath
            Return CType(values.Proxy(), Properties)
        End Get
    End Property

    Public ReadOnly Property ContainingProject As Project
        Get
            Return CType(_project.Proxy(), Project)
        End Get
    End Property

    Public ReadOnly Property DTE As DTE
        Get
            Return CType(_project.Ide.Proxy(), DTE)
        End Get
    End Property

    ''' <summary>The item's designer window, opened when it is not open yet.</summary>
    Public Function Open(ByVal viewKind As String) As Window
        ' viewKind is ignored: every view kind opens the designer, where Visual Studio opens the
        ' view it names.
        If Window Is Nothing Then
            If Surface Is Nothing Then Surface = LoadDesigner()
            Window = New DesignerWindow(_project.Ide, Me)
        End If
        Return CType(Window.Proxy(), Window)
    End Function

    ''' <summary>Nothing while the item is not open.</summary>
    Public ReadOnly Property Document As Document
        Get
            If Window Is Nothing Then Return Nothing
            Return CType(Window.DocumentStandIn.Proxy(), Document)
        End Get
    End Property

    ''' <summary>
    ''' This marks the item saved and writes nothing to disk, and the file name is ignored.
    ''' </summary>
    Public Sub Save(ByVal fileName As String)
        Saved = True
    End Sub

    ''' <summary>
    ''' Loads the form class of this file from the project's built assembly into a design surface
    ''' and sites each of its designer fields under its name, with the captions that its code sets.
    ''' </summary>
    Private Function LoadDesigner() As DesignSurface
        ' Unlike Visual Studio, which builds the designer from the form's source, this loads the
        ' compiled class from the project's output. The project must therefore be built and must
        ' hold a Control type named like the file.
        Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(_project.OutputAssembly)
        Dim className As String = Path.GetFileNameWithoutExtension(FullPath)
        Dim rootType As Type = assembly.GetTypes().First(Function(t) t.Name = className AndAlso GetType(Control).IsAssignableFrom(t))
        Dim original As Control = CType(Activator.CreateInstance(rootType), Control)
        Dim designer As New DesignSurface()
        designer.BeginLoad(rootType)
        Dim host As IDesignerHost = CType(designer.GetService(GetType(IDesignerHost)), IDesignerHost)
        Dim fields = rootType.GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.DeclaredOnly)
        For Each field As Reflection.FieldInfo In fields
            Dim component As IComponent = TryCast(field.GetValue(host.RootComponent), IComponent)
            If component IsNot Nothing AndAlso component.Site Is Nothing Then host.Container.Add(component, field.Name.TrimStart("_"c))
        Next
        ' Mono's designers reset Text to the site name: the captions from the form's code go back.
        CopyText(original, host.RootComponent)
        For Each field As Reflection.FieldInfo In fields
            CopyText(field.GetValue(original), field.GetValue(host.RootComponent))
        Next
        original.Dispose()
        Dim changes As IComponentChangeService = CType(designer.GetService(GetType(IComponentChangeService)), IComponentChangeService)
        AddHandler changes.ComponentChanged, Sub() Saved = False
        AddHandler changes.ComponentAdded, Sub() Saved = False
        AddHandler changes.ComponentRemoved, Sub() Saved = False
        Return designer
    End Function

    Private Shared Sub CopyText(ByVal source As Object, ByVal target As Object)
        Dim text As Reflection.PropertyInfo = If(source Is Nothing, Nothing, source.GetType().GetProperty("Text", GetType(String)))
        If text IsNot Nothing AndAlso text.CanWrite Then text.SetValue(target, text.GetValue(source))
    End Sub
End Class

''' <summary>The designer of a project item, shown in a window of its own.</summary>
Friend Class DesignerWindow
    Inherits StandIn

    Private ReadOnly _ide As Ide
    Private ReadOnly _item As ProjectItemStandIn
    Private ReadOnly _frame As New Form
    Friend ReadOnly DocumentStandIn As DesignerDocument

    Friend Sub New(ByVal ide As Ide, ByVal item As ProjectItemStandIn)
        MyBase.New(GetType(Window))
        _ide = ide
        _item = item
        DocumentStandIn = New DesignerDocument(Me, item)
        Dim root As Control = CType(CType([Object], IDesignerHost).RootComponent, Control)
        Dim view As Control = CType(item.Surface.View, Control)
        view.Dock = DockStyle.Fill
        _frame.Text = Caption
        _frame.StartPosition = FormStartPosition.Manual
        _frame.Location = New Point(0, 0)
        _frame.ClientSize = New Size(root.Width + 60, root.Height + 60)
        _frame.Controls.Add(view)
        _frame.Show()
        Application.DoEvents()
        ide.OpenWindows.Add(Me)
    End Sub

    Public ReadOnly Property Caption As String
        Get
            Return _item.Name & " [Design]"
        End Get
    End Property

    Public Property Visible As Boolean
        Get
            Return _frame.Visible
        End Get
        Set(ByVal value As Boolean)
            _frame.Visible = value
            Application.DoEvents()
        End Set
    End Property

    ''' <summary>Shows the window in front of the others.</summary>
    Public Sub Activate()
        _frame.Show()
        _frame.BringToFront()
        _frame.Activate()
        Application.DoEvents()
    End Sub

    ''' <summary>A designer closed with changes that were not saved is loaded anew next time.</summary>
    Public Sub Close(ByVal saveChanges As vsSaveChanges)
        ' Only vsSaveChangesYes counts as saving, and nothing is written. vsSaveChangesPrompt asks
        ' nothing and acts as No, where Visual Studio would ask.
        If saveChanges = vsSaveChanges.vsSaveChangesYes Then _item.Saved = True
        _frame.Controls.Clear()
        _frame.Dispose()
        _ide.OpenWindows.Remove(Me)
        _item.Window = Nothing
        If Not _item.Saved Then
            _item.Surface.Dispose()
            _item.Surface = Nothing
            _item.Saved = True
        End If
    End Sub

    Public ReadOnly Property HWnd As IntPtr
        Get
            Return _frame.Handle
        End Get
    End Property

    Public ReadOnly Property DTE As DTE
        Get
            Return CType(_ide.Proxy(), DTE)
        End Get
    End Property

    Public ReadOnly Property ProjectItem As ProjectItem
        Get
            Return CType(_item.Proxy(), ProjectItem)
        End Get
    End Property

    Public ReadOnly Property Document As Document
        Get
            Return CType(DocumentStandIn.Proxy(), Document)
        End Get
    End Property

    ''' <summary>The designer host of the form.</summary>
    Public ReadOnly Property [Object] As Object
        Get
            Return _item.Surface.GetService(GetType(IDesignerHost))
        End Get
    End Property
End Class

Friend Class DesignerDocument
    Inherits StandIn

    Private ReadOnly _window As DesignerWindow
    Private ReadOnly _item As ProjectItemStandIn

    Friend Sub New(ByVal window As DesignerWindow, ByVal item As ProjectItemStandIn)
        MyBase.New(GetType(Document))
        _window = window
        _item = item
    End Sub

    Public ReadOnly Property FullName As String
        Get
            Return _item.FullPath
        End Get
    End Property

    Public ReadOnly Property Saved As Boolean
        Get
            Return _item.Saved
        End Get
    End Property

    ''' <summary>
    ''' It always reports success without writing the file.
    ''' </summary>
    Public Function Save(ByVal fileName As String) As vsSaveStatus
        _item.Saved = True
        Return vsSaveStatus.vsSaveSucceeded
    End Function

    Public Sub Close(ByVal saveChanges As vsSaveChanges)
        _window.Close(saveChanges)
    End Sub

    Public ReadOnly Property Windows As Windows
        Get
            Return CType(New ListStandIn(GetType(Windows), {_window}).Proxy(), Windows)
        End Get
    End Property
End Class
