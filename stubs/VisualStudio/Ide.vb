' Part of the stand-in for Visual Studio's automation model (EnvDTE): the IDE (DTE2) with its
' commands, menus and source control. It opens the project files given to it as one solution.
Imports EnvDTE
Imports Microsoft.VisualStudio.CommandBars

Public Class Ide
    Inherits StandIn

    Private ReadOnly _solution As SolutionStandIn
    Private ReadOnly _commands As New CommandList()
    Private _menuBar As BarStandIn
    Friend ReadOnly OpenWindows As New List(Of DesignerWindow)

    ''' <summary>The IDE's language; 1033 is English.</summary>
    Public Property LocaleID As Integer = 1033
    ''' <summary>The caption of the Tools menu, read when the menus are first asked for.</summary>
    Public Property ToolsMenuCaption As String = "Tools"
    Public Property IsFullScreen As Boolean

    Public Sub New(ByVal ParamArray projectFiles() As String)
        MyBase.New(GetType(EnvDTE80.DTE2))
        _solution = New SolutionStandIn(Me, projectFiles)
    End Sub

    Public ReadOnly Property Solution As Solution
        Get
            Return CType(_solution.Proxy(), Solution)
        End Get
    End Property

    ''' <summary>The designer windows that are open.</summary>
    Public ReadOnly Property Windows As Windows
        Get
            Return CType(New ListStandIn(GetType(Windows), OpenWindows.ToArray()).Proxy(), Windows)
        End Get
    End Property

    Public ReadOnly Property MainWindow As Window
        Get
            Dim main As New PropertiesStandIn(GetType(Window))
            main.Values("HWnd") = IntPtr.Zero
            Return CType(main.Proxy(), Window)
        End Get
    End Property

    Public ReadOnly Property Commands As Commands
        Get
            Return CType(_commands.Proxy(), Commands)
        End Get
    End Property

    Public ReadOnly Property CommandBars As Object
        Get
            If _menuBar Is Nothing Then
                _menuBar = New BarStandIn("MenuBar")
                _menuBar.Items.Add(New ControlStandIn(ToolsMenuCaption, New BarStandIn(ToolsMenuCaption)))
            End If
            Return New BarsStandIn(_menuBar).Proxy()
        End Get
    End Property

    Public ReadOnly Property SourceControl As SourceControl
        Get
            Return CType(New SourceControlStandIn().Proxy(), SourceControl)
        End Get
    End Property

    ''' <summary>"View.FullScreen" switches full screen on and off; no other command is known.</summary>
    Public Sub ExecuteCommand(ByVal commandName As String, ByVal commandArgs As String)
        If commandName <> "View.FullScreen" Then Throw New ArgumentException("Command """ & commandName & """ is not available.")
        IsFullScreen = Not IsFullScreen
    End Sub
End Class

''' <summary>A read-only collection of stand-ins: Count, Item (from 1) and For Each.</summary>
Friend Class ListStandIn
    Inherits StandIn
    Implements IEnumerable

    Private ReadOnly _items() As StandIn

    Friend Sub New(ByVal [interface] As Type, ByVal items() As StandIn)
        MyBase.New([interface])
        _items = items
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return _items.Length
        End Get
    End Property

    ''' <summary>By position from 1, or by caption.</summary>
    Public Function Item(ByVal index As Object) As Object
        If TypeOf index Is String Then Return _items.First(Function(i) CStr(CallByName(i, "Caption", CallType.Get)) = CStr(index)).Proxy()
        Return _items(CInt(index) - 1).Proxy()
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _items.Select(Function(i) i.Proxy()).GetEnumerator()
    End Function
End Class

''' <summary>A file that is read-only counts as under source control, as checked-in files are.</summary>
Friend Class SourceControlStandIn
    Inherits StandIn

    Friend Sub New()
        MyBase.New(GetType(SourceControl))
    End Sub

    Public Function IsItemUnderSCC(ByVal itemName As String) As Boolean
        Return IO.File.Exists(itemName) AndAlso (IO.File.GetAttributes(itemName) And IO.FileAttributes.ReadOnly) <> 0
    End Function
End Class

''' <summary>An add-in as the IDE knows it: its ProgID.</summary>
Public Class AddInStandIn
    Inherits StandIn

    Public ReadOnly Property ProgID As String

    Public Sub New(ByVal progId As String)
        MyBase.New(GetType(AddIn))
        Me.ProgID = progId
    End Sub
End Class

Friend Class CommandList
    Inherits StandIn

    Private ReadOnly _names As New List(Of String)

    Friend Sub New()
        MyBase.New(GetType(EnvDTE80.Commands2))
    End Sub

    ''' <summary>Adds "&lt;ProgID&gt;.&lt;name&gt;"; a command of that name already there throws.</summary>
    Public Function AddNamedCommand2(ByVal addInInstance As AddIn, ByVal name As String, ByVal buttonText As String, ByVal tooltip As String, _
                                     ByVal msoButton As Boolean, ByVal bitmap As Object, ByRef contextUIGUIDs() As Object, _
                                     ByVal statusValue As Integer, ByVal styleFlags As Integer, ByVal controlType As EnvDTE80.vsCommandControlType) As Command
        Dim fullName As String = addInInstance.ProgID & "." & name
        If _names.Contains(fullName) Then Throw New ArgumentException("The command " & fullName & " already exists.")
        _names.Add(fullName)
        Return CType(New CommandStandIn(fullName, buttonText).Proxy(), Command)
    End Function
End Class

Friend Class CommandStandIn
    Inherits StandIn

    Public ReadOnly Property Name As String
    Private ReadOnly _buttonText As String

    Friend Sub New(ByVal name As String, ByVal buttonText As String)
        MyBase.New(GetType(Command))
        Me.Name = name
        _buttonText = buttonText
    End Sub

    ''' <summary>Puts a button for the command on the bar, at the position counted from 1.</summary>
    Public Function AddControl(ByVal owner As Object, ByVal position As Integer) As Object
        Dim button As New ControlStandIn(_buttonText, Nothing)
        CType(FromProxy(owner), BarStandIn).Items.Insert(position - 1, button)
        Return button.Proxy()
    End Function
End Class

Friend Class BarsStandIn
    Inherits StandIn

    Private ReadOnly _menuBar As BarStandIn

    Friend Sub New(ByVal menuBar As BarStandIn)
        MyBase.New(GetType(CommandBars))
        _menuBar = menuBar
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Object) As CommandBar
        Get
            If CStr(index) <> _menuBar.Name Then Throw New ArgumentException("No command bar " & CStr(index))
            Return CType(_menuBar.Proxy(), CommandBar)
        End Get
    End Property
End Class

Friend Class BarStandIn
    Inherits StandIn

    Public ReadOnly Property Name As String
    Friend ReadOnly Items As New List(Of ControlStandIn)

    Friend Sub New(ByVal name As String)
        MyBase.New(GetType(CommandBar))
        Me.Name = name
    End Sub

    ''' <summary>The bar's controls: by caption or by position from 1, Count and For Each.</summary>
    Public ReadOnly Property Controls As CommandBarControls
        Get
            Return CType(New ListStandIn(GetType(CommandBarControls), Items.ToArray()).Proxy(), CommandBarControls)
        End Get
    End Property
End Class

''' <summary>A menu (with the bar of its entries) or a button.</summary>
Friend Class ControlStandIn
    Inherits StandIn

    Public ReadOnly Property Caption As String
    Private ReadOnly _bar As BarStandIn

    Friend Sub New(ByVal caption As String, ByVal bar As BarStandIn)
        MyBase.New(If(bar Is Nothing, GetType(CommandBarButton), GetType(CommandBarPopup)))
        Me.Caption = caption
        _bar = bar
    End Sub

    Public ReadOnly Property CommandBar As CommandBar
        Get
            Return CType(_bar.Proxy(), CommandBar)
        End Get
    End Property
End Class
