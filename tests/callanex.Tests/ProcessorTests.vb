Imports System.ComponentModel.Design
Imports System.IO

''' <summary>Processor.Start on the sample solution, behind the licence check, as Connect calls it.</summary>
Public Class ProcessorTests

    ''' <summary>
    ''' Runs Processor.Start on the IDE's solution while a Dialogs answers each modal message; a
    ''' Nothing answer means OK. Leaving the Using only stops the timer, so the returned Texts
    ''' remain readable.
    ''' </summary>
    Private Shared Function Run(ByVal ide As VisualStudio.Ide, Optional ByVal answer As Func(Of String, DialogResult) = Nothing) As Dialogs
        Using dialogs As New Dialogs(answer)
            Dim processor As New Processor()
            processor.Start(ide.Solution, CType(ide.Proxy(), EnvDTE80.DTE2))
            Return dialogs
        End Using
    End Function

    ''' <summary>
    ''' Counts occurrences by how much length removing them all takes away: "aXbX" with "X" gives
    ''' (4-2)\1 = 2. An empty part cannot be used, because Replace throws on it.
    ''' </summary>
    Private Shared Function Count(ByVal text As String, ByVal part As String) As Integer
        Return (text.Length - text.Replace(part, "").Length) \ part.Length
    End Function

    ''' <summary>
    ''' A full run on the sample reports 3 forms. The MainForm screenshot is larger than 400 pixels
    ''' each way, each listed container gets its own image, and the two tabStartup pages produce
    ''' different images.
    ''' </summary>
    <Fact>
    Public Sub StartWritesHelpForEveryForm()
        Dim sample As New Sample()
        sample.Settings()
        Dim ide As New VisualStudio.Ide(sample.ProjectFile)
        Dim dialogs As Dialogs = Run(ide)

        Assert.Equal("Help topic pages and screenshots are created for the 3 forms", dialogs.Texts(0))
        Using picture As Image = Image.FromFile(Path.Combine(sample.RootFolder, "images", "MainForm.png"))
            Assert.True(picture.Width > 400 AndAlso picture.Height > 400)
        End Using
        For Each container As String In {"grpContact", "tabDetails_0", "tabDetails_1", "dgvOrders", "grpStartup", "pnlButtons"}
            Assert.True(File.Exists(Path.Combine(sample.RootFolder, "images", container & ".png")), container)
        Next
        Assert.NotEqual(File.ReadAllBytes(Path.Combine(sample.RootFolder, "images", "tabStartup_0.png")), File.ReadAllBytes(Path.Combine(sample.RootFolder, "images", "tabStartup_1.png")))
        ' XML descriptions go into a folder named xml_, then today's yyMMdd, then _1; _1 is
        ' expected because each Sample starts from a fresh folder.
        Dim xml As String = sample.Read(Path.Combine("xml_" & Date.Now.ToString("yyMMdd") & "_1", "MainForm.xml"))
        Assert.Contains("<TextBox Name=""txtFirstName"" Caption=""First name"" Bookmark=""lblFirstName""", xml)
        Assert.Contains("<ToolStripMenuItem Name=""mnuExit"" Caption=""Exit""", xml)
        Dim page As String = sample.Read("MainForm.htm")
        ' The image map area for the label links to the bookmark lblFirstName, which the TextBox
        ' also carries as its Bookmark, and the page holds the matching anchor.
        Assert.Contains("<area shape=""rect"" coords=""104,81,264,101"" href=""#lblFirstName"" alt=""First name"">", page)
        Assert.Contains("<dt><a name=""lblFirstName""><b>First name</b></a></dt>", page)
        Assert.Contains("<img src=""images/tabDetails_1.png""", page)
        Assert.Contains("<a href=""AddressControl.htm""><b>AddressControl</b></a>", sample.Read("forms.htm"))

        ' The contents file sits next to the help project with the .hhc extension and must contain
        ' exactly one "Forms" node.
        Dim contents As String = File.ReadAllText(Path.ChangeExtension(sample.HelpProject, ".hhc"))
        Assert.Equal(1, Count(contents, """Forms"""))
        Assert.Contains("<param name=""Local"" value=""OptionsForm.htm"">", contents)
        Dim index As String = File.ReadAllText(Path.ChangeExtension(sample.HelpProject, ".hhk"))
        ' Index entries point from the help project's folder to ../help/, with CRLF and two tabs
        ' between the params; the "First name" keyword appears only once.
        Assert.Contains("<param name=""Name"" value=""Active customer"">" & vbCrLf & vbTab & vbTab & "<param name=""Local"" value=""../help/MainForm.htm"">", index)
        Assert.Equal(1, Count(index, "value=""First name"""))
        ' CopyHelpFileTo.txt holds the project's bin\Debug\ folder; a leading byte-order mark is
        ' trimmed before comparing.
        Assert.Equal(Path.Combine(Path.GetDirectoryName(sample.ProjectFile), "bin\Debug\"), sample.Read("CopyHelpFileTo.txt").Trim().TrimStart(ChrW(&HFEFF)))

        ' After the run no designer windows remain open and full-screen mode is off.
        Assert.Equal(0, ide.Windows.Count)
        Assert.False(ide.IsFullScreen)
    End Sub

    ''' <summary>
    ''' GenericApp is listed first and fails with an XmlException message, but SampleApp's 3 forms
    ''' are still processed and the failing form is absent from forms.htm.
    ''' </summary>
    <Fact>
    Public Sub AFormThatCannotBeDescribedIsLeftOut()
        Dim sample As New Sample()
        sample.Settings()
        Dim ide As New VisualStudio.Ide(Path.Combine(sample.Folder, "GenericApp", "GenericApp.vbproj"), sample.ProjectFile)
        Dim dialogs As Dialogs = Run(ide)

        Assert.Contains("XmlException", dialogs.Texts(0))
        Assert.Equal("Help topic pages and screenshots are created for the 3 forms", dialogs.Texts(1))
        Assert.DoesNotContain("GenericForm", sample.Read("forms.htm"))
        Assert.Equal(0, ide.Windows.Count)
    End Sub

    ''' <summary>
    ''' A second run writes MainForm_1 pages and images instead of overwriting, leaves forms.htm and
    ''' the contents unchanged, and adds exactly one index entry per page.
    ''' </summary>
    <Fact>
    Public Sub ASecondRunAddsNothingTwice()
        Dim sample As New Sample()
        sample.Settings()
        Run(New VisualStudio.Ide(sample.ProjectFile))
        Dim forms As String = sample.Read("forms.htm")
        Dim contents As String = File.ReadAllText(Path.ChangeExtension(sample.HelpProject, ".hhc"))
        sample.Settings()
        Run(New VisualStudio.Ide(sample.ProjectFile))

        Assert.True(File.Exists(Path.Combine(sample.RootFolder, "MainForm_1.htm")))
        Assert.True(File.Exists(Path.Combine(sample.RootFolder, "images", "MainForm_1.png")))
        Assert.Equal(forms, sample.Read("forms.htm"))
        Assert.Equal(contents, File.ReadAllText(Path.ChangeExtension(sample.HelpProject, ".hhc")))
        Dim index As String = File.ReadAllText(Path.ChangeExtension(sample.HelpProject, ".hhk"))
        Dim entry As String = "value=""Active customer"">" & vbCrLf & vbTab & vbTab & "<param name=""Local"" value=""../help/MainForm"
        Assert.Equal(1, Count(index, entry & ".htm"""))
        Assert.Equal(1, Count(index, entry & "_1.htm"""))
    End Sub

    ''' <summary>
    ''' A help project naming only a contents file, whose contents lack a "Forms" node, gains
    ''' Sample.hhk and a Forms node placed after the existing "Other" one.
    ''' </summary>
    <Fact>
    Public Sub AHelpProjectWithoutIndexOrFormsEntryGetsBoth()
        Dim sample As New Sample()
        File.WriteAllText(sample.HelpProject, "[OPTIONS]" & vbCrLf & "Contents file=Sample.hhc" & vbCrLf)
        Dim hhc As String = Path.ChangeExtension(sample.HelpProject, ".hhc")
        File.WriteAllText(hhc, File.ReadAllText(hhc).Replace("Forms", "Other"))
        sample.Settings()
        Run(New VisualStudio.Ide(sample.ProjectFile))

        Assert.Contains("value=""Customer""", sample.Read("Sample.hhk"))
        Dim contents As String = File.ReadAllText(hhc)
        Assert.True(contents.IndexOf("""Forms""") > contents.IndexOf("""Other"""))
    End Sub

    ''' <summary>
    ''' Only the first script element of the script file is placed before &lt;/body&gt;. The
    ''' designer receives a HelpProviderHG component with the given namespace, keywords of page or
    ''' page#bookmark, and a saved document.
    ''' </summary>
    <Fact>
    Public Sub HelpProviderAndScriptGoIntoFormsAndPages()
        Dim sample As New Sample()
        sample.Settings(helpProvider:="Sample.chm", addJavaScript:=True)
        Directory.CreateDirectory(AppSettings.AppDataFolder())
        File.WriteAllText(AppSettings.ScriptFile, "<script type=""text/javascript"">openFrame();</script><script>second();</script>")
        Dim ide As New VisualStudio.Ide(sample.ProjectFile)
        Try
            Run(ide)
        Finally
            ' The script file is removed even on failure, so later runs do not pick it up.
            File.Delete(AppSettings.ScriptFile)
        End Try

        Dim page As String = sample.Read("MainForm.htm")
        Assert.Contains("<script type=""text/javascript"">openFrame();</script></body>", page)
        Assert.DoesNotContain("second()", page)
        Dim item As EnvDTE.ProjectItem = ide.Solution.FindProjectItem(Path.Combine(Path.GetDirectoryName(sample.ProjectFile), "MainForm.vb"))
        Dim host As IDesignerHost = CType(item.Open(EnvDTE.Constants.vsViewKindDesigner).Object, IDesignerHost)
        Dim provider As HelpProvider = CType(host.Container.Components("HelpProviderHG"), HelpProvider)
        Assert.Equal("Sample.chm", provider.HelpNamespace)
        Assert.Equal("MainForm.htm", provider.GetHelpKeyword(CType(host.RootComponent, Control)))
        Assert.Equal("MainForm.htm#lblFirstName", provider.GetHelpKeyword(CType(host.Container.Components("txtFirstName"), Control)))
        Assert.True(item.Document.Saved)
    End Sub

    ''' <summary>
    ''' A read-only project and form file cause exactly one prompt. Answering No ends with "not
    ''' created"; answering Yes asks once and then finishes all 3 forms.
    ''' </summary>
    <Fact>
    Public Sub ItemsUnderSourceControlAskOnce()
        Dim sample As New Sample()
        sample.Settings()
        File.SetAttributes(sample.ProjectFile, FileAttributes.ReadOnly)
        File.SetAttributes(Path.Combine(Path.GetDirectoryName(sample.ProjectFile), "MainForm.vb"), FileAttributes.ReadOnly)
        Dim dialogs As Dialogs = Run(New VisualStudio.Ide(sample.ProjectFile), Function(text) DialogResult.No)
        Assert.Equal(2, dialogs.Texts.Count)
        Assert.StartsWith("One or more project items have not been checked out.", dialogs.Texts(0))
        Assert.Equal("Help topic pages are not created", dialogs.Texts(1))

        dialogs = Run(New VisualStudio.Ide(sample.ProjectFile), Function(text) DialogResult.Yes)
        Assert.Equal(1, dialogs.Texts.Where(Function(t) t.StartsWith("One or more")).Count())
        Assert.True(dialogs.Saw("created for the 3 forms"))
    End Sub

    ''' <summary>
    ''' A designer that was open before the run is still the only window afterwards, is the same
    ''' object, and is visible.
    ''' </summary>
    <Fact>
    Public Sub DesignersOpenBeforeTheRunAreShownAgain()
        Dim sample As New Sample()
        sample.Settings()
        Dim ide As New VisualStudio.Ide(sample.ProjectFile)
        Dim item As EnvDTE.ProjectItem = ide.Solution.FindProjectItem(Path.Combine(Path.GetDirectoryName(sample.ProjectFile), "OptionsForm.vb"))
        Dim window As EnvDTE.Window = item.Open(EnvDTE.Constants.vsViewKindDesigner)
        Run(ide)
        Assert.Equal(1, ide.Windows.Count)
        Assert.Same(window, ide.Windows.Item(1))
        Assert.True(window.Visible)
    End Sub

    ''' <summary>
    ''' A C++ project yields no help pages, but its single supported item is MainWindow.h with kind
    ''' kkWinComponent.
    ''' </summary>
    <Fact>
    Public Sub FormHeadersOfACppProjectAreRead()
        Dim sample As New Sample()
        sample.Settings()
        Dim ide As New VisualStudio.Ide(Path.Combine(sample.Folder, "CppApp", "CppApp.vcxproj"))
        Dim processor As New Processor()
        Using dialogs As New Dialogs()
            processor.Start(ide.Solution, CType(ide.Proxy(), EnvDTE80.DTE2))
            Assert.Equal({"Help topic pages are not created"}, dialogs.Texts)
        End Using
        Dim header As SupportedProjectItem = CType(Assert.Single(processor.SupportedProjectItems), SupportedProjectItem)
        Assert.Equal(Path.Combine(sample.Folder, "CppApp", "MainWindow.h"), header.FileName)
        Assert.Equal(Processor.ComponentKind.kkWinComponent, header.Kind)
    End Sub

End Class
