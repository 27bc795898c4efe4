Imports System.IO

<Collection("UI")>
Public Class ProcessorTests

    Private Shared Function Run(ByVal sample As Sample, Optional ByVal answer As Func(Of String, DialogResult) = Nothing) As Dialogs
        Dim ide As New VisualStudio.Ide(sample.ProjectFile)
        Dim dialogs As New Dialogs(answer)
        Dim processor As New Processor()
        processor.Start(ide.Solution, CType(ide.Proxy(), EnvDTE80.DTE2))
        dialogs.Dispose()
        Return dialogs
    End Function

    <Fact>
    Public Sub StartWritesHelpForEveryForm()
        Dim sample As New Sample()
        Environment.SetEnvironmentVariable("KEEP", sample.Folder)
        sample.Settings()
        Dim dialogs As Dialogs = Run(sample)
        Console.WriteLine(String.Join(vbLf & "---" & vbLf, dialogs.Texts))
        Assert.True(dialogs.Saw("created for the 3 forms"))
        Console.WriteLine(sample.RootFolder)
        Console.WriteLine(String.Join(vbLf, Directory.GetFiles(sample.RootFolder, "*", SearchOption.AllDirectories)))
    End Sub

End Class
