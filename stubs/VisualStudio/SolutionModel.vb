' Part of the stand-in for Visual Studio's automation model (EnvDTE): the solution, its projects
' and their items, read from the project files.
Imports System.IO
Imports System.Xml
Imports EnvDTE

Friend Class SolutionStandIn
    Inherits StandIn

    Private ReadOnly _projects As New List(Of ProjectStandIn)

    Friend Sub New(ByVal ide As Ide, ByVal projectFiles() As String)
        MyBase.New(GetType(Solution))
        For Each file As String In projectFiles
            _projects.Add(New ProjectStandIn(ide, Path.GetFullPath(file)))
        Next
    End Sub

    ''' <summary>A solution file named after the first project, beside it.</summary>
    Public ReadOnly Property FullName As String
        Get
            If _projects.Count = 0 Then Return String.Empty
            Return Path.ChangeExtension(_projects(0).FullName, ".sln")
        End Get
    End Property

    Public ReadOnly Property Projects As Projects
        Get
            Return CType(New ListStandIn(GetType(Projects), _projects.ToArray()).Proxy(), Projects)
        End Get
    End Property

    ''' <summary>A project by name or by position from 1.</summary>
    Public Function Item(ByVal index As Object) As Project
        If TypeOf index Is String Then Return CType(_projects.First(Function(p) p.Name = CStr(index)).Proxy(), Project)
        Return CType(_projects(CInt(index) - 1).Proxy(), Project)
    End Function

    Public Function FindProjectItem(ByVal fileName As String) As ProjectItem
        For Each project As ProjectStandIn In _projects
            For Each item As ProjectItemStandIn In project.Items
                If String.Equals(item.FullPath, Path.GetFullPath(fileName), StringComparison.OrdinalIgnoreCase) Then Return CType(item.Proxy(), ProjectItem)
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>The first project is the start-up project.</summary>
    Public ReadOnly Property SolutionBuild As SolutionBuild
        Get
            Dim startup As New PropertiesStandIn(GetType(SolutionBuild))
            startup.Values("StartupProjects") = _projects.Take(1).Select(Function(p) CObj(p.Name)).ToArray()
            Return CType(startup.Proxy(), SolutionBuild)
        End Get
    End Property
End Class

Friend Class ProjectStandIn
    Inherits StandIn

    Private Const MSBuild As String = "http://schemas.microsoft.com/developer/msbuild/2003"
    Private Const WpfProjectType As String = "{60dc8134-eba5-43b8-bcc9-bb4bc16c2548}"
    Private ReadOnly _document As New XmlDocument
    Friend ReadOnly Ide As Ide
    Friend ReadOnly Items As New List(Of ProjectItemStandIn)
    Private ReadOnly _references As New List(Of StandIn)

    ''' <summary>True unless the project was changed since it was opened or saved.</summary>
    Public Property Saved As Boolean = True
    Public ReadOnly Property FullName As String

    Friend Sub New(ByVal ide As Ide, ByVal fullName As String)
        MyBase.New(GetType(Project))
        Me.Ide = ide
        Me.FullName = fullName
        _document.Load(fullName)
        ' The project file is read as plain XML by element name only, so Condition attributes,
        ' imported targets and wildcards are not evaluated as they are when Visual Studio loads a
        ' project through MSBuild; items under a configuration that is not active count as well.
        For Each node As XmlElement In _document.GetElementsByTagName("*")
            If (node.LocalName = "Compile" OrElse node.LocalName = "Page") AndAlso node.HasAttribute("Include") Then
                Items.Add(New ProjectItemStandIn(Me, node.GetAttribute("Include"), Setting(node, "SubType")))
            ElseIf node.LocalName = "Reference" Then
                _references.Add(NewReference(node.GetAttribute("Include").Split(","c)(0)))
            End If
        Next
    End Sub

    ''' <summary>The text of the first element of that name below node, or "".</summary>
    Friend Shared Function Setting(ByVal node As XmlNode, ByVal name As String) As String
        For Each element As XmlElement In DirectCast(node, XmlElement).GetElementsByTagName(name, If(node.NamespaceURI, ""))
            Return element.InnerText
        Next
        Return String.Empty
    End Function

    Friend ReadOnly Property Folder As String
        Get
            Return Path.GetDirectoryName(FullName)
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Return Path.GetFileNameWithoutExtension(FullName)
        End Get
    End Property

    Public ReadOnly Property Kind As String
        Get
            Select Case Path.GetExtension(FullName).ToLowerInvariant()
                Case ".vbproj" : Return "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}"
                Case ".csproj" : Return "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}"
                Case ".vcxproj" : Return "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}"
            End Select
            ' A project file with any other extension gets an empty Kind in this stub, whereas
            ' Visual Studio gives every loaded project a kind GUID.
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property ExtenderNames As Object
        Get
            If Setting(_document.DocumentElement, "ProjectTypeGuids").ToLowerInvariant().Contains(WpfProjectType) Then Return New Object() {"WPFProjectExtender"}
            Return New Object() {}
        End Get
    End Property

    ''' <summary>No project property is known: every Item throws, as for a missing property.</summary>
    Public ReadOnly Property Properties As Properties
        Get
            Return CType(New PropertiesStandIn(GetType(Properties)).Proxy(), Properties)
        End Get
    End Property

    ''' <summary>The active configuration's OutputPath, as the project file gives it.</summary>
    Public ReadOnly Property ConfigurationManager As ConfigurationManager
        Get
            Dim properties As New PropertiesStandIn(GetType(Properties))
            ' The first OutputPath element anywhere in the file is used, whatever its Condition,
            ' while Visual Studio gives the path of the configuration that is really active.
            properties.Values("OutputPath") = Setting(_document.DocumentElement, "OutputPath")
            Dim configuration As New PropertiesStandIn(GetType(Configuration))
            configuration.Values("Properties") = properties.Proxy()
            Dim manager As New PropertiesStandIn(GetType(ConfigurationManager))
            manager.Values("ActiveConfiguration") = configuration.Proxy()
            Return CType(manager.Proxy(), ConfigurationManager)
        End Get
    End Property

    ''' <summary>The built assembly, from the project file's OutputPath and AssemblyName.</summary>
    Friend ReadOnly Property OutputAssembly As String
        Get
            Dim extension As String = If(Setting(_document.DocumentElement, "OutputType").ToLowerInvariant().EndsWith("exe"), ".exe", ".dll")
            Dim folder As String = Path.Combine(Me.Folder, Setting(_document.DocumentElement, "OutputPath").Replace("\"c, Path.DirectorySeparatorChar))
            Return Path.Combine(folder, Setting(_document.DocumentElement, "AssemblyName") & extension)
        End Get
    End Property

    ''' <summary>The project as VSLangProj sees it: its references, to which Add adds one.</summary>
    Public ReadOnly Property [Object] As Object
        Get
            Dim vsProject As New PropertiesStandIn(GetType(VSLangProj.VSProject))
            vsProject.Values("References") = New ReferenceList(Me, _references).Proxy()
            Return vsProject.Proxy()
        End Get
    End Property

    Friend Function NewReference(ByVal name As String) As StandIn
        Dim reference As New PropertiesStandIn(GetType(VSLangProj.Reference))
        reference.Values("Name") = name
        Return reference
    End Function

    ''' <summary>
    ''' Only Saved is set: fileName is ignored and nothing is written to disk, unlike Visual Studio,
    ''' which writes the project file.
    ''' </summary>
    Public Sub Save(ByVal fileName As String)
        Saved = True
    End Sub
End Class

Friend Class ReferenceList
    Inherits StandIn
    Implements IEnumerable

    Private ReadOnly _project As ProjectStandIn
    Private ReadOnly _references As List(Of StandIn)

    Friend Sub New(ByVal project As ProjectStandIn, ByVal references As List(Of StandIn))
        MyBase.New(GetType(VSLangProj.References))
        _project = project
        _references = references
    End Sub

    Public Function Add(ByVal path As String) As VSLangProj.Reference
        Dim reference As StandIn = _project.NewReference(IO.Path.GetFileNameWithoutExtension(path))
        _references.Add(reference)
        _project.Saved = False
        Return CType(reference.Proxy(), VSLangProj.Reference)
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _references.Select(Function(r) r.Proxy()).ToList().GetEnumerator()
    End Function
End Class

''' <summary>
''' An object that only holds values: each is a property of its name (Item(name).Value for
''' Properties). A value that is not there throws, as a missing property does.
''' </summary>
Friend Class PropertiesStandIn
    Inherits StandIn

    Friend ReadOnly Values As New Dictionary(Of String, Object)

    Friend Sub New(ByVal [interface] As Type)
        MyBase.New([interface])
    End Sub

    Public Function Item(ByVal index As Object) As EnvDTE.Property
        If Not Values.ContainsKey(CStr(index)) Then Throw New ArgumentException("No property " & CStr(index))
        Dim found As New PropertiesStandIn(GetType(EnvDTE.Property))
        found.Values("Value") = Values(CStr(index))
        Return CType(found.Proxy(), EnvDTE.Property)
    End Function

    Friend Overrides Function TryGetValue(ByVal name As String, ByRef value As Object) As Boolean
        Return Values.TryGetValue(name, value)
    End Function
End Class
