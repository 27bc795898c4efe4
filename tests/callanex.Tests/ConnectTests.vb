Imports System.IO
Imports EnvDTE
Imports Extensibility
Imports Microsoft.VisualStudio.CommandBars

''' <summary>Connect as Visual Studio drives it: registration, status and the command.</summary>
Public Class ConnectTests

    ''' <summary>
    ''' The add-in object handed to every OnConnection call; its name matches the prefix of the full
    ''' command name that the tests execute and query.
    ''' </summary>
    Private ReadOnly _addIn As New VisualStudio.AddInStandIn("callanex.Connect")

    ''' <summary>
    ''' Calls OnConnection once for each mode, in the order given, on a single Connect, so a test
    ''' can replay UISetup followed by AfterStartup as the IDE would; with no modes the Connect
    ''' comes back unconnected.
    ''' </summary>
    Private Function Connected(ByVal ide As VisualStudio.Ide, ByVal ParamArray modes() As ext_ConnectMode) As Connect
        Dim connect As New Connect
        Dim custom As Array = New Object() {}
        For Each mode As ext_ConnectMode In modes
            connect.OnConnection(ide.Proxy(), mode, _addIn.Proxy(), custom)
        Next
        Return connect
    End Function

    ''' <summary>
    ''' Finds the Tools menu on the "MenuBar" command bar by the IDE's own caption for it, so the
    ''' German case looks it up as "Extras", and returns the captions beneath it.
    ''' </summary>
    Private Shared Function MenuEntries(ByVal ide As VisualStudio.Ide) As List(Of String)
        Dim menuBar As Microsoft.VisualStudio.CommandBars.CommandBar = CType(ide.CommandBars, CommandBars)("MenuBar")
        Dim menu As CommandBarPopup = CType(menuBar.Controls(ide.ToolsMenuCaption), CommandBarPopup)
        Return menu.CommandBar.Controls.Cast(Of CommandBarControl)().Select(Function(c) c.Caption).ToList()
    End Function

    ''' <summary>
    ''' Returns the handled flag that Exec sets; the defaults are the add-in's full command name and
    ''' the default execute option, the pair the tests show being handled.
    ''' </summary>
    Private Shared Function Exec(ByVal connect As Connect, Optional ByVal commandName As String = "callanex.Connect.callanex", _
                                 Optional ByVal executeOption As vsCommandExecOption = vsCommandExecOption.vsCommandExecOptionDoDefault) As Boolean
        Dim handled As Boolean
        connect.Exec(commandName, executeOption, Nothing, Nothing, handled)
        Return handled
    End Function

    ''' <summary>
    ''' UISetup followed by AfterStartup must leave exactly one entry, so the second mode must not
    ''' add the command again.
    ''' </summary>
    <Fact>
    Public Sub UISetupPutsTheCommandFirstOnTheToolsMenuOnce()
        Dim ide As New VisualStudio.Ide()
        Connected(ide, ext_ConnectMode.ext_cm_UISetup, ext_ConnectMode.ext_cm_AfterStartup)
        Assert.Equal({"Help Generator"}, MenuEntries(ide))
    End Sub

    ''' <summary>
    ''' External mode plus a later OnStartupComplete adds nothing, while a German locale (1031)
    ''' whose Tools menu is captioned "Extras" still gets the entry.
    ''' </summary>
    <Fact>
    Public Sub RegistrationFollowsTheModeAndLanguage()
        Dim external As New VisualStudio.Ide()
        Connected(external, ext_ConnectMode.ext_cm_External).OnStartupComplete(Nothing)
        Assert.Empty(MenuEntries(external))

        Dim german As New VisualStudio.Ide() With {.LocaleID = 1031, .ToolsMenuCaption = "Extras"}
        Connected(german, ext_ConnectMode.ext_cm_AfterStartup)
        Assert.Equal({"Help Generator"}, MenuEntries(german))
    End Sub

    ''' <summary>
    ''' The add-in's own command is Enabled and Supported whether or not text is wanted; any other
    ''' name is Unsupported.
    ''' </summary>
    <Fact>
    Public Sub QueryStatusAnswersForItsOwnCommand()
        Dim connect As Connect = Connected(New VisualStudio.Ide(), ext_ConnectMode.ext_cm_UISetup)
        Dim status As vsCommandStatus
        connect.QueryStatus("callanex.Connect.callanex", vsCommandStatusTextWanted.vsCommandStatusTextWantedNone, status, Nothing)
        Assert.Equal(vsCommandStatus.vsCommandStatusEnabled Or vsCommandStatus.vsCommandStatusSupported, status)
        connect.QueryStatus("callanex.Connect.callanex", vsCommandStatusTextWanted.vsCommandStatusTextWantedName, status, Nothing)
        Assert.Equal(vsCommandStatus.vsCommandStatusEnabled Or vsCommandStatus.vsCommandStatusSupported, status)
        connect.QueryStatus("Other.Command", vsCommandStatusTextWanted.vsCommandStatusTextWantedNone, status, Nothing)
        Assert.Equal(vsCommandStatus.vsCommandStatusUnsupported, status)
    End Sub

    ''' <summary>
    ''' Exec counts as handled even though it stops at the licence message; afterwards the app data
    ''' folder exists and the sample keeps its file count, so nothing was written into the project.
    ''' </summary>
    <Fact>
    Public Sub ExecStopsAtTheLicenceCheck()
        Dim sample As New Sample()
        Dim files As Integer = Directory.GetFiles(sample.Folder, "*", SearchOption.AllDirectories).Length
        Dim connect As Connect = Connected(New VisualStudio.Ide(sample.ProjectFile), ext_ConnectMode.ext_cm_UISetup)
        Using dialogs As New Dialogs()
            Assert.True(Exec(connect))
            Assert.Equal({"The licence of callanex cannot be verified: the licence service is not part of this build."}, dialogs.Texts)
        End Using
        Assert.True(Directory.Exists(AppSettings.AppDataFolder()))
        Assert.Equal(files, Directory.GetFiles(sample.Folder, "*", SearchOption.AllDirectories).Length)
    End Sub

    ''' <summary>
    ''' With no solution open, the first message asks for a project; a project marked unsaved gets
    ''' its own message, and no licence text follows either of them.
    ''' </summary>
    <Fact>
    Public Sub ExecChecksTheSolutionFirst()
        Using dialogs As New Dialogs()
            Assert.True(Exec(Connected(New VisualStudio.Ide(), ext_ConnectMode.ext_cm_UISetup)))
            Dim ide As New VisualStudio.Ide(New Sample().ProjectFile)
            ide.Solution.Projects.Item(1).Saved = False
            Assert.True(Exec(Connected(ide, ext_ConnectMode.ext_cm_UISetup)))
            Assert.Equal({"Open any project or solution", "Project SampleApp is not saved"}, dialogs.Texts)
        End Using
    End Sub

    ''' <summary>
    ''' The PromptUser option or a foreign command name leaves handled False.
    ''' </summary>
    <Fact>
    Public Sub ExecHandlesOnlyItsCommandByDefault()
        Dim connect As Connect = Connected(New VisualStudio.Ide(), ext_ConnectMode.ext_cm_UISetup)
        Assert.False(Exec(connect, executeOption:=vsCommandExecOption.vsCommandExecOptionPromptUser))
        Assert.False(Exec(connect, commandName:="Other.Command"))
    End Sub

End Class
