' Registers a "Help Generator" command on the Visual Studio Tools menu and, when the command is
' run, checks the open solution, collects help settings from a dialog and passes the solution to a
' Processor. The host calls OnConnection first, which stores the DTE, add-in and connect mode in
' fields that OnStartupComplete, QueryStatus and Exec later read. Both the UI-setup path and the
' startup-complete path create the command and ignore an error if it already exists. Exec sends
' the command to OpenStartUpDialog, which validates projects, warns about WPF designer settings
' and checks a license before it copies the dialog's choices into AppSettings and starts the
' Processor. ControlsCollection wraps a Visual Basic Collection that keeps newer controls ahead of
' older ones.
Imports System
Imports System.IO

Imports Microsoft.Win32

Imports System.Windows.Forms
Imports Extensibility
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualStudio.CommandBars

Imports VSLangProj

Imports hgutils.Utils

''' <summary>The object for implementing an tools "Add-in".</summary>
''' <seealso class='IDTExtensibility2' />
Public Class Connect

  Implements IDTExtensibility2
  Implements IDTCommandTarget

  Private _applicationObject As DTE2
  Private _addInInstance As AddIn
  ''' <summary>
  ''' Kept so that OnStartupComplete can skip command creation for external connections.
  ''' </summary>
  Private _connectMode As ext_ConnectMode
  ''' <summary>
  ''' Replaced by a new Processor on each successful run of OpenStartUpDialog.
  ''' </summary>
  Private _processor As Processor

  Public Sub OnConnection(ByVal application As Object, _
                          ByVal connectMode As Extensibility.ext_ConnectMode, _
                          ByVal addInInst As Object, ByRef custom As System.Array) _
                          Implements Extensibility.IDTExtensibility2.OnConnection

    _applicationObject = CType(application, DTE2)
    _addInInstance = CType(addInInst, AddIn)
    _connectMode = connectMode

    Select Case connectMode
      Case ext_ConnectMode.ext_cm_UISetup
        ' no action required 
      Case ext_ConnectMode.ext_cm_Startup
        ' no action required 
      Case ext_ConnectMode.ext_cm_AfterStartup
        ' OnStartupComplete is not raised for add-ins loaded after startup, so it is called here
        ' to create the menu command; _connectMode must already be set above for its check to
        ' pass.
        OnStartupComplete(Nothing)
    End Select

    ' Command creation on this path runs only during the UI-setup pass; OnStartupComplete repeats
    ' the same steps.
    If connectMode = ext_ConnectMode.ext_cm_UISetup Then
      ' Create the command for this Add-In

      Dim objCmmds2 As Commands2 = _applicationObject.Commands


      Dim strToolMenuName As String

      Try

        ' The resource keys are a language name followed by "Tools"; for LocaleID 1031 the culture
        ' is de-DE, so the lookup key is "deTools".
        Dim resourceManager As System.Resources.ResourceManager = New System.Resources.ResourceManager("callanex.CommandBar", System.Reflection.Assembly.GetExecutingAssembly())

        Dim cultureInfo As System.Globalization.CultureInfo = New System.Globalization.CultureInfo(_applicationObject.LocaleID)

        ' Chinese is looked up by the parent culture's full name rather than the two-letter code
        ' "zh", so the simplified and traditional variants get distinct keys.
        If (cultureInfo.TwoLetterISOLanguageName = "zh") Then
          Dim parentCultureInfo As System.Globalization.CultureInfo = cultureInfo.Parent
          strToolMenuName = resourceManager.GetString(parentCultureInfo.Name & "Tools")
        Else
          strToolMenuName = resourceManager.GetString(cultureInfo.TwoLetterISOLanguageName & "Tools")
        End If
      Catch ex As System.Exception
        ' Any failure while building the culture or reading the resource falls back to the English
        ' menu name.
        strToolMenuName = "Tools"
      End Try


      '' Find the Tools command bar on the MenuBar command bar:

      Dim objCmndBars As CommandBars = _applicationObject.CommandBars
      Dim objCmndBar As Microsoft.VisualStudio.CommandBars.CommandBar = objCmndBars("MenuBar")
      Dim objCmndBarCtrl As CommandBarControl = objCmndBar.Controls(strToolMenuName)
      ' The Tools entry is treated as a popup so its CommandBar can host the new button control.
      Dim objCmndBarPopup As CommandBarPopup = objCmndBarCtrl


      '' Add a command to the Commands collection:

      Dim objCommand As Command

      Try
        ' The short name "callanex" must stay in step with the full name "callanex.Connect.callanex"
        ' tested in QueryStatus and Exec. Position 1 places the entry at the top of the Tools
        ' menu.
        objCommand = objCmmds2.AddNamedCommand2(_addInInstance, _
                                                "callanex", _
                                                "Help Generator", _
                                                "Executes the command for callanex", _
                                                False, 1, Nothing, _
                                                3, 3, _
                                                vsCommandControlType.vsCommandControlTypeButton)

        '' Add a control for the command to the tools menu:
        objCommand.AddControl(objCmndBarPopup.CommandBar, 1)

      Catch ex As System.ArgumentException
        '' If we are here, then the exception is probably because a command with that name
        '' already exists. If so there is no need to recreate the command and we can 
        '' safely ignore the exception.
      End Try
    End If
  End Sub

  ''' <summary>
  ''' Nothing is removed here, so the command created on connection is not deleted on disconnect.
  ''' </summary>
  Public Sub OnDisconnection(ByVal disconnectMode As Extensibility.ext_DisconnectMode, _
                             ByRef custom As System.Array) _
                             Implements Extensibility.IDTExtensibility2.OnDisconnection
  End Sub

  Public Sub OnAddInsUpdate(ByRef custom As System.Array) _
                            Implements Extensibility.IDTExtensibility2.OnAddInsUpdate
  End Sub

  Public Sub OnStartupComplete(ByRef custom As System.Array) _
                               Implements Extensibility.IDTExtensibility2.OnStartupComplete
    ' Repeats the UI-setup registration for every non-external connection; an ArgumentException
    ' for an existing command name is ignored below.
    If _connectMode <> ext_ConnectMode.ext_cm_External Then
      Dim objCmmds2 As Commands2 = _applicationObject.Commands

      Dim strToolMenuName As String

      Try

        Dim resourceManager As System.Resources.ResourceManager = New System.Resources.ResourceManager("callanex.CommandBar", System.Reflection.Assembly.GetExecutingAssembly())

        Dim cultureInfo As System.Globalization.CultureInfo = New System.Globalization.CultureInfo(_applicationObject.LocaleID)

        If (cultureInfo.TwoLetterISOLanguageName = "zh") Then

          Dim parentCultureInfo As System.Globalization.CultureInfo = cultureInfo.Parent

          strToolMenuName = resourceManager.GetString(parentCultureInfo.Name & "Tools")

        Else

          strToolMenuName = resourceManager.GetString(cultureInfo.TwoLetterISOLanguageName & "Tools")

        End If

      Catch ex As System.Exception
        '' We tried to find a localized version of the word Tools, but one was not found.
        '' Default to the en-US word, which may work for the current culture.
        strToolMenuName = "Tools"
      End Try

      '' Find the Tools command bar on the MenuBar command bar:

      Dim objCmndBars As CommandBars = _applicationObject.CommandBars
      Dim objCmndBar As Microsoft.VisualStudio.CommandBars.CommandBar = objCmndBars("MenuBar")
      Dim objCmndBarCtrl As CommandBarControl = objCmndBar.Controls(strToolMenuName)
      Dim objCmndBarPopup As CommandBarPopup = objCmndBarCtrl


      '' Add a command to the Commands collection:

      Dim objCommand As Command

      Try
        objCommand = objCmmds2.AddNamedCommand2(_addInInstance, _
                                                "callanex", _
                                                "Help Generator", _
                                                "Executes the command for callanex", _
                                                False, 1, Nothing, _
                                                3, 3, _
                                                vsCommandControlType.vsCommandControlTypeButton)

        '' Add a control for the command to the tools menu:
        objCommand.AddControl(objCmndBarPopup.CommandBar, 1)

      Catch ex As System.ArgumentException
        '' If we are here, then the exception is probably because a command with that name
        '' already exists. If so there is no need to recreate the command and we can 
        '' safely ignore the exception.
      End Try

    End If
  End Sub

  Public Sub OnBeginShutdown(ByRef custom As System.Array) _
                             Implements Extensibility.IDTExtensibility2.OnBeginShutdown
  End Sub

  Public Sub QueryStatus(ByVal commandName As String, ByVal neededText As EnvDTE.vsCommandStatusTextWanted, ByRef status As EnvDTE.vsCommandStatus, ByRef commandText As Object) Implements EnvDTE.IDTCommandTarget.QueryStatus
    ' Status is set only when no text is requested; for name or status-text queries the ByRef
    ' status keeps the value the host passed in.
    If neededText = EnvDTE.vsCommandStatusTextWanted.vsCommandStatusTextWantedNone Then
      If commandName = "callanex.Connect.callanex" Then
        ' Supported (1) plus Enabled (2) gives 3, which is then cast back to the enum type.
        status = CType(vsCommandStatus.vsCommandStatusEnabled + vsCommandStatus.vsCommandStatusSupported, EnvDTE.vsCommandStatus)
      Else
        status = vsCommandStatus.vsCommandStatusUnsupported
      End If
    End If
  End Sub

  Public Sub Exec(ByVal commandName As String, _
                  ByVal executeOption As EnvDTE.vsCommandExecOption, _
                  ByRef varIn As Object, _
                  ByRef varOut As Object, _
                  ByRef handled As Boolean) _
                  Implements EnvDTE.IDTCommandTarget.Exec

    ' Starts as unhandled so that other execution options or other command names go back to the
    ' host.
    handled = False
    ' Only a default execution opens the dialog; other options fall through with handled left
    ' False.
    If (executeOption = vsCommandExecOption.vsCommandExecOptionDoDefault) Then
      If commandName = "callanex.Connect.callanex" Then
        OpenStartUpDialog()
        handled = True
      End If
    End If
  End Sub

  ''' <summary>
  ''' Each failed check exits before the license check, so an empty solution, an unsaved project or
  ''' a WPF cancel stops the run before any dialog or processing.
  ''' </summary>
  Private Sub OpenStartUpDialog()
    Dim AppSettingsDir As String

    Dim IsWpfProject As Boolean = False

    ' The application data folder is created first, before any solution check.
    AppSettingsDir = AppSettings.AppDataFolder()
    If Not Directory.Exists(AppSettingsDir) Then
      Directory.CreateDirectory(AppSettingsDir)
    End If

    ' A solution with no projects shows a prompt and ends the run.
    If _applicationObject.Solution.Projects.Count = 0 Then
      MessageBox.Show("Open any project or solution")
      Exit Sub
    End If

    For Each project As EnvDTE.Project In _applicationObject.Solution.Projects
      ' An unsaved project blocks the run only if Processor reports it as supported, and the first
      ' unsaved one found ends the method.
      If Processor.IsProjectSupported(project) Then
        If Not project.Saved Then
          MessageBox.Show("Project " & project.Name & " is not saved")
          Exit Sub
        End If
      End If
      ' The WPF test runs for every project, supported or not, and one match is enough to trigger
      ' the designer checks below.
      If Processor.ProjectHasExtender(project, "WPFProjectExtender") Then
        IsWpfProject = True
      End If
    Next

    If IsWpfProject Then
      Try
        Const WPFCURRENTUSERKEY As String = "Software\Microsoft\VisualStudio\9.0\XamlEditor"
        Const MAXIMIZEXAMLEDITOR As String = "MaximizeXamlEditor"

        ' When the key does not exist, regKey is Nothing and the next line throws; the empty catch
        ' then skips both prompts and the run goes on to the license check.
        Dim regKey As RegistryKey = Registry.CurrentUser.OpenSubKey(WPFCURRENTUSERKEY, RegistryKeyPermissionCheck.ReadSubTree, System.Security.AccessControl.RegistryRights.ExecuteKey)
        Dim strMaximize As String = CType(regKey.GetValue(MAXIMIZEXAMLEDITOR, "False"), String)
        regKey.Close()
        Dim fMaximize As Boolean = False
        ' A missing value defaults to "False", and an unparseable one leaves fMaximize False.
        Boolean.TryParse(strMaximize, fMaximize)

        ' A maximized XAML editor stops the run after the warning; otherwise the user only has to
        ' confirm the designer layout or cancel.
        If fMaximize Then
          MessageBox.Show("For the Help Generator to be able to take screenshots you must allow Design view in the WPF Designer" & vbCrLf & _
                                 "Click Tools > Options, check the 'Show all settings', navigate to Text Editor > XAML > Miscellaneous, uncheck the 'Always open documents in full XAML view' option.", _
                                 AppSettings.AppProduct, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

          Exit Sub
        Else
          Dim choice As DialogResult = MessageBox.Show("To get usable screenshots make sure the WPF Designer has Design view selected and Collapse Pane." & vbCrLf & _
                                          "Is this Ok and you want to continue?", _
                                 AppSettings.AppProduct, MessageBoxButtons.OKCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
          If choice = DialogResult.Cancel Then
            Exit Sub
          End If
        End If
      Catch ex As Exception

      End Try
    End If

    ' The start form is shown only when the license check for AppSettings.AppProduct succeeds;
    ' otherwise nothing further happens here.
    If hgaddin2.Utils.CheckLicense(AppSettings.AppProduct) Then

      Using frmnew As New hgaddin2.AddinStartForm

        With frmnew
          .ShowInTaskbar = False
          .StartPosition = FormStartPosition.CenterParent

          ' The dialog's project name comes from the solution file, so "Demo.sln" is shown as
          ' "Demo".
          .ProjectName = Path.GetFileNameWithoutExtension(_applicationObject.Solution.FullName)

          If .ShowDialog() = DialogResult.OK Then
            ' Lets pending window messages run before the long processing starts.
            Application.DoEvents()
            ' The reset runs before the form's values are copied, so defaults cannot overwrite the
            ' user's choices; the five assignments below must stay after it.
            AppSettings.ResetParameters()


            AppSettings.HelpProjectFile = .HelpProjectFile
            AppSettings.RootFolder = .RootFolder
            AppSettings.HelpProvider = .HelpProvider
            AppSettings.AddJavaScript = .AddJavaScript
            AppSettings.FramePage = .FramePage

            ' A failure to create the root folder is reported, and the Exists test that follows
            ' then keeps the Processor from starting.
            If Not Directory.Exists(AppSettings.RootFolder) Then
              Try
                Directory.CreateDirectory(AppSettings.RootFolder)
              Catch ex As Exception
                Processor.ReportError(ex)
              End Try
            End If

            If Directory.Exists(AppSettings.RootFolder) Then
              _processor = New Processor()

              ' Receives both the solution and the DTE; _processor keeps a reference to this run
              ' after the method returns.
              _processor.Start(_applicationObject.Solution, _applicationObject)
            End If

          End If
        End With

      End Using


    End If


  End Sub

End Class

''' <summary>
''' Wraps a Visual Basic Collection, whose indexes start at 1, and exposes it to For Each through
''' GetEnumerator.
''' </summary>
Class ControlsCollection
  Implements System.Collections.IEnumerable

  'local variable to hold collection
  Private mcolControls As Microsoft.VisualBasic.Collection

  Public ReadOnly Property Items() As Microsoft.VisualBasic.Collection
    Get
      Items = mcolControls
    End Get
  End Property

  Public ReadOnly Property Count() As Integer
    Get
      Count = mcolControls.Count()
    End Get
  End Property


  ''' <summary>
  ''' The first control is appended; each later one is inserted before position 1 on the first loop
  ''' pass, which then exits, so enumeration yields the newest control first. With A, B and C added
  ''' in turn, the order is C, B, A.
  ''' </summary>
  Public Sub Add(ByRef TheControl As Object)

    If mcolControls.Count = 0 Then
      mcolControls.Add(TheControl)
    Else
      Dim i As Integer

      For i = 1 To mcolControls.Count
        mcolControls.Add(TheControl, , i)

        Exit Sub
      Next

      mcolControls.Add(TheControl)
    End If

  End Sub

  Private Sub Class_Initialize_Renamed()
    'creates the collection when this class is created
    mcolControls = New Microsoft.VisualBasic.Collection
  End Sub

  ''' <summary>
  ''' The constructor creates the inner collection, so Count and Add work on a new instance without
  ''' further setup.
  ''' </summary>
  Public Sub New()
    MyBase.New()
    Class_Initialize_Renamed()
  End Sub

  Private Sub Class_Terminate_Renamed()
    'destroys collection when this class is terminted
    mcolControls = Nothing
  End Sub

  ''' <summary>
  ''' Hands out the inner collection's enumerator, which follows the newest-first order that Add
  ''' builds.
  ''' </summary>
  Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
    GetEnumerator = mcolControls.GetEnumerator

  End Function

End Class
