Imports System.IO

''' <summary>
''' The sample project under tests/data, copied to a folder of the test's own, and the settings
''' that Connect takes from the settings dialog.
''' </summary>
Friend Class Sample
    ''' <summary>
    ''' A fresh temporary folder per instance keeps tests from sharing output; nothing here deletes
    ''' it.
    ''' </summary>
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "callanex-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly RootFolder As String = Path.Combine(Folder, "help")
    Public ReadOnly HelpProject As String = Path.Combine(Folder, "helpproject", "Sample.hhp")

    Public Sub New()
        Dim data As String = AppDomain.CurrentDomain.BaseDirectory
        ' Walks up from the test binaries' folder until one contains tests\data.
        Do Until Directory.Exists(Path.Combine(data, "tests", "data"))
            data = Path.GetDirectoryName(data)
        Loop
        CopyFolder(Path.Combine(data, "tests", "data"), Folder)
    End Sub

    Public ReadOnly Property ProjectFile As String
        Get
            Return Path.Combine(Folder, "SampleApp", "SampleApp.vbproj")
        End Get
    End Property

    Private Shared Sub CopyFolder(ByVal source As String, ByVal target As String)
        Directory.CreateDirectory(target)
        For Each file As String In Directory.GetFiles(source)
            IO.File.Copy(file, Path.Combine(target, Path.GetFileName(file)))
        Next
        For Each folder As String In Directory.GetDirectories(source)
            ' Folders named obj are skipped at every depth.
            If Path.GetFileName(folder) <> "obj" Then CopyFolder(folder, Path.Combine(target, Path.GetFileName(folder)))
        Next
    End Sub

    ''' <summary>Sets AppSettings as Connect does after the settings dialog.</summary>
    Public Sub Settings(Optional ByVal helpProvider As String = "", Optional ByVal addJavaScript As Boolean = False, Optional ByVal withHelpProject As Boolean = True)
        ' RootFolder is set both before and after ResetParameters, so it holds whatever the reset
        ' does with it.
        AppSettings.RootFolder = RootFolder
        AppSettings.ResetParameters()
        ' When withHelpProject is False, the help project path is set empty.
        AppSettings.HelpProjectFile = If(withHelpProject, HelpProject, String.Empty)
        AppSettings.RootFolder = RootFolder
        AppSettings.HelpProvider = helpProvider
        AppSettings.AddJavaScript = addJavaScript
        AppSettings.FramePage = String.Empty
        ' Creates the output folder ahead of the run, since Read and the tests expect pages
        ' beneath it.
        Directory.CreateDirectory(RootFolder)
    End Sub

    Public Function Read(ByVal relativePath As String) As String
        Return IO.File.ReadAllText(Path.Combine(RootFolder, relativePath))
    End Function
End Class
