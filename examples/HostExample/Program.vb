' Does Visual Studio's part for the add-in, on the Visual Studio stand-in: opens the project files
' given on the command line as one solution, loads callanex.Connect and runs its command.
Imports EnvDTE
Imports Extensibility
Imports Microsoft.VisualStudio.CommandBars

Module Program

    Sub Main(ByVal args() As String)
        Dim ide As New VisualStudio.Ide(args)
        Dim addIn As New VisualStudio.AddInStandIn("callanex.Connect")
        Dim connect As New callanex.Connect()
        Dim custom As Array = New Object() {}

        connect.OnConnection(ide.Proxy(), ext_ConnectMode.ext_cm_UISetup, addIn.Proxy(), custom)
        connect.OnConnection(ide.Proxy(), ext_ConnectMode.ext_cm_AfterStartup, addIn.Proxy(), custom)
        Dim menuBar As CommandBar = CType(ide.CommandBars, CommandBars)("MenuBar")
        Dim tools As CommandBarPopup = CType(menuBar.Controls(ide.ToolsMenuCaption), CommandBarPopup)
        For Each entry As CommandBarControl In tools.CommandBar.Controls
            Console.WriteLine("Tools menu: " & entry.Caption)
        Next

        Dim status As vsCommandStatus = vsCommandStatus.vsCommandStatusUnsupported
        connect.QueryStatus("callanex.Connect.callanex", vsCommandStatusTextWanted.vsCommandStatusTextWantedNone, status, Nothing)
        Console.WriteLine("Status: " & status.ToString())

        Dim handled As Boolean
        connect.Exec("callanex.Connect.callanex", vsCommandExecOption.vsCommandExecOptionDoDefault, Nothing, Nothing, handled)
        Console.WriteLine("Handled: " & handled.ToString())
    End Sub

End Module
