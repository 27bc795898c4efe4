' Gathers process-wide settings for the help generator into one shared class that cannot be
' instantiated. Assembly metadata and command-line arguments are each parsed once into a
' NameValueCollection on first read, and the App* and CommandLineArgs properties then serve values
' from those cached collections. Output locations hang off RootFolder, which callers set before
' reading PictureFolder or XmlFolder. Those getters create their folders on first read, and
' ResetParameters clears them so the next read makes fresh ones. HelpProjectFile determines
' OptionsFile, which decides DefaultDocType and DefaultUseXhtml and so which XSL file
' Forms2htmlFile and Wpf2htmlFile return.
Imports System.Collections.Specialized

Friend Class AppSettings
    Private Sub New()
        ' prevent direct creation of this class
    End Sub
    Friend Const HELP_GENERATOR As String = "Help Generator"
    Friend Const FORMS_FILE = "forms.htm"
    Friend Const FILE_WITH_TARGET_FOLDERS_FOR_CHM As String = "CopyHelpFileTo.txt"
    ''' <summary>
    ''' The path fields below start as Nothing. Getters that test for Nothing compute and cache
    ''' their value on first read, while the settable ones hold whatever callers assign.
    ''' </summary>
    Private Shared _strAppBase As String
    Private Shared _strLicenseFile As String
    Private Shared _strRuntimeVersion As String
    Private Shared _strPictureFolder As String
    Private Shared _strRootFolder As String
    Private Shared _strXmlFolder As String
    Private Shared _strHelpProvider As String
    Private Shared _strHelpProjectFile As String
    Private Shared _strFramePage As String
    Private Const DefaultEmailTo As String = "support@vendor.example"
    ''' <summary>
    ''' Three caches: the parsed command line, the attributes of the executing assembly, and the
    ''' attributes of the entry (or calling) assembly. Each stays Nothing until a property read
    ''' fills it.
    ''' </summary>
    Private Shared _objCommandLineArgs As System.Collections.Specialized.NameValueCollection = Nothing
    Private Shared _objAssemblyExecutedAttribs As System.Collections.Specialized.NameValueCollection = Nothing
    Private Shared _objAssemblyAttribs As System.Collections.Specialized.NameValueCollection = Nothing
    Private Shared _boolAddJavaScript As Boolean = False
    Private Shared _strScriptFile As String = Nothing

    Friend Shared ReadOnly Property DebugMode As Boolean
        Get
            ' True when a "debug" key was parsed, for example from "-debug=1" or "debug=", or when
            ' a debugger is attached. The CommandLineArgs property parses the arguments first if
            ' that has not happened yet.
            Return CommandLineArgs("debug") IsNot Nothing OrElse Debugger.IsAttached
        End Get
    End Property

    Friend Shared ReadOnly Property ParentAppProduct As String
        Get
            If _objAssemblyAttribs Is Nothing Then
                ' Reads the entry assembly rather than this one, falling back to the calling
                ' assembly when there is no entry assembly, and caches the result apart from the
                ' executing-assembly attributes.
                _objAssemblyAttribs = AppSettings.GetAssemblyAttribs(False)
            End If
            Return _objAssemblyAttribs("Product")
        End Get
    End Property

    Friend Shared ReadOnly Property AppBuildDate As String
        Get
            If _objAssemblyExecutedAttribs Is Nothing Then
                ' All App* properties share this one cache of the executing assembly's attributes,
                ' so whichever is read first pays for the reflection.
                _objAssemblyExecutedAttribs = AppSettings.GetAssemblyAttribs()
            End If
            ' BuildDate, Version and FullName are always added by GetAssemblyAttribs. The
            ' descriptive keys such as Product are absent, and the lookup returns Nothing, when
            ' the assembly lacks that attribute or its value is empty.
            Return _objAssemblyExecutedAttribs("BuildDate")
        End Get
    End Property

    Friend Shared ReadOnly Property AppProduct As String
        Get
            If _objAssemblyExecutedAttribs Is Nothing Then
                _objAssemblyExecutedAttribs = AppSettings.GetAssemblyAttribs()
            End If
            Return _objAssemblyExecutedAttribs("Product")
        End Get
    End Property

    Friend Shared ReadOnly Property AppCompany As String
        Get
            If _objAssemblyExecutedAttribs Is Nothing Then
                _objAssemblyExecutedAttribs = AppSettings.GetAssemblyAttribs()
            End If
            Return _objAssemblyExecutedAttribs("Company")
        End Get
    End Property

    Friend Shared ReadOnly Property AppCopyright As String
        Get
            If _objAssemblyExecutedAttribs Is Nothing Then
                _objAssemblyExecutedAttribs = AppSettings.GetAssemblyAttribs()
            End If
            Return _objAssemblyExecutedAttribs("Copyright")
        End Get
    End Property

    Friend Shared ReadOnly Property AppDescription As String
        Get
            If _objAssemblyExecutedAttribs Is Nothing Then
                _objAssemblyExecutedAttribs = AppSettings.GetAssemblyAttribs()
            End If
            Return _objAssemblyExecutedAttribs("Description")
        End Get
    End Property

    Friend Shared ReadOnly Property AppTitle As String
        Get
            If _objAssemblyExecutedAttribs Is Nothing Then
                _objAssemblyExecutedAttribs = AppSettings.GetAssemblyAttribs()
            End If
            Return _objAssemblyExecutedAttribs("Title")
        End Get
    End Property

    Friend Shared ReadOnly Property AppFullName As String
        Get
            If _objAssemblyExecutedAttribs Is Nothing Then
                _objAssemblyExecutedAttribs = AppSettings.GetAssemblyAttribs()
            End If
            Return _objAssemblyExecutedAttribs("FullName")
        End Get
    End Property

    Friend Shared ReadOnly Property CommandLineArgs As System.Collections.Specialized.NameValueCollection
        Get
            If _objCommandLineArgs Is Nothing Then
                _objCommandLineArgs = GetCommandLineArgs()
            End If
            Return _objCommandLineArgs
        End Get
    End Property

    Friend Shared ReadOnly Property CommandLineHelpRequested As Boolean
        Get
            If _objCommandLineArgs Is Nothing Then
                _objCommandLineArgs = GetCommandLineArgs()
            End If
            ' An empty collection means no help was asked for.
            If Not _objCommandLineArgs.HasKeys Then
                Return False
            End If
            For Each strKey As String In _objCommandLineArgs.AllKeys
                ' Matches a key or a value that starts with help or ?, ignoring case. For example
                ' "/?" has no "=", so it is stored as the positional value "?" and the value test
                ' returns True; "-help" is stored as "help" and matches the same way.
                If Text.RegularExpressions.Regex.IsMatch(strKey, "^(help|\?)", Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    Return True
                ElseIf Text.RegularExpressions.Regex.IsMatch(_objCommandLineArgs.Item(strKey), "^(help|\?)", Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    Friend Shared ReadOnly Property RuntimeVersion As String
        Get
            If _strRuntimeVersion Is Nothing Then
                ' Keeps the first three dot-separated numbers of the runtime version, so
                ' "4.0.30319.42000" gives "4.0.30319".
                _strRuntimeVersion = Text.RegularExpressions.Regex.Match(System.Environment.Version.ToString(), "\d+.\d+.\d+").ToString()
            End If
            Return _strRuntimeVersion
        End Get
    End Property

    Friend Shared ReadOnly Property AppVersion As String
        Get
            If _objAssemblyExecutedAttribs Is Nothing Then
                _objAssemblyExecutedAttribs = AppSettings.GetAssemblyAttribs()
            End If
            Return _objAssemblyExecutedAttribs("Version")
        End Get
    End Property
    Friend Shared ReadOnly Property AppBase As String
        Get
            If _strAppBase Is Nothing Then
                ' Reads the application domain's base directory from its APPBASE data slot.
                ' Convert.ToString turns a missing value into an empty string, so the cache is
                ' filled even then.
                _strAppBase = Convert.ToString(AppDomain.CurrentDomain.GetData("APPBASE"))
            End If
            Return _strAppBase
        End Get
    End Property

    Friend Shared ReadOnly Property AppHelpFileName As String
        Get
            ' Swaps the executing assembly's file extension for .chm, so "tool.exe" gives
            ' "tool.chm". AppHelpFileFullName places this name in AppPath.
            Return System.IO.Path.GetFileNameWithoutExtension(
                System.Reflection.Assembly.GetExecutingAssembly().Location) & ".chm"
        End Get
    End Property

    Friend Shared ReadOnly Property AppHelpFileFullName As String
        Get
            Return System.IO.Path.Combine(AppPath, AppHelpFileName)
        End Get
    End Property

    Friend Shared ReadOnly Property AppPath As String
        Get
            Return System.IO.Path.GetDirectoryName(
                System.Reflection.Assembly.GetExecutingAssembly().Location)
        End Get
    End Property

    Friend Shared ReadOnly Property AppFileName As String
        Get
            Return System.IO.Path.GetFileName(
                System.Reflection.Assembly.GetExecutingAssembly().Location)
        End Get
    End Property

    Private Shared Function GetAssembly(ByVal GetExecutingAssembly As Boolean) As System.Reflection.Assembly

        ' True selects the assembly holding this code. False prefers the entry assembly, which can
        ' be Nothing in some hosts, and then falls back to the calling assembly.
        If GetExecutingAssembly Then
            Return System.Reflection.Assembly.GetExecutingAssembly()
        Else
            If System.Reflection.Assembly.GetEntryAssembly() Is Nothing Then
                Return System.Reflection.Assembly.GetCallingAssembly()
            Else
                Return System.Reflection.Assembly.GetEntryAssembly()
            End If

        End If

    End Function

    Private Shared Function GetAssemblyAttribs(Optional ByVal GetExecutingAssembly As Boolean = True) As System.Collections.Specialized.NameValueCollection
        Dim objCustAttr As Object
        Dim strKey As String
        Dim strValue As String
        Dim newNV As NameValueCollection
        Dim objAssembly As System.Reflection.Assembly
        Dim objAttributes() As Object

        newNV = New NameValueCollection
        objAssembly = GetAssembly(GetExecutingAssembly)
        objAttributes = objAssembly.GetCustomAttributes(False)

        For Each objCustAttr In objAttributes
            ' The attribute's full type name picks which of six known attributes to read. Any
            ' other attribute keeps strValue empty and is skipped below.
            strKey = objCustAttr.GetType.ToString
            strValue = ""
            Select Case strKey
                Case "System.Reflection.AssemblyTrademarkAttribute"
                    strKey = "Trademark"
                    strValue = CType(objCustAttr, System.Reflection.AssemblyTrademarkAttribute).Trademark.ToString
                Case "System.Reflection.AssemblyProductAttribute"
                    strKey = "Product"
                    strValue = CType(objCustAttr, System.Reflection.AssemblyProductAttribute).Product.ToString
                Case "System.Reflection.AssemblyCopyrightAttribute"
                    strKey = "Copyright"
                    strValue = CType(objCustAttr, System.Reflection.AssemblyCopyrightAttribute).Copyright.ToString
                Case "System.Reflection.AssemblyCompanyAttribute"
                    strKey = "Company"
                    strValue = CType(objCustAttr, System.Reflection.AssemblyCompanyAttribute).Company.ToString
                Case "System.Reflection.AssemblyTitleAttribute"
                    strKey = "Title"
                    strValue = CType(objCustAttr, System.Reflection.AssemblyTitleAttribute).Title.ToString
                Case "System.Reflection.AssemblyDescriptionAttribute"
                    strKey = "Description"
                    strValue = CType(objCustAttr, System.Reflection.AssemblyDescriptionAttribute).Description.ToString
            End Select
            ' Adds a key only once and only with a non-empty value, so the first non-empty
            ' attribute of each kind wins and empty ones leave the key absent.
            If strValue <> "" AndAlso newNV(strKey) = "" Then
                newNV.Add(strKey, strValue)
            End If
        Next

        With newNV
            ' These three keys are added unconditionally. BuildDate comes from the version numbers
            ' or from the file time, as decided by AssemblyBuildDate.
            .Add("BuildDate", AssemblyBuildDate(objAssembly).ToString)
            .Add("Version", objAssembly.GetName.Version.ToString)
            .Add("FullName", objAssembly.FullName)
        End With
        Return newNV

    End Function

    Private Shared Sub GetURLCommandLineArgs(ByVal strURL As String, ByRef objNameValueCollection As System.Collections.Specialized.NameValueCollection)
        Dim objMatch As System.Text.RegularExpressions.Match
        Dim objMatches As System.Text.RegularExpressions.MatchCollection
        'regular expression to recognize name - value pairs
        'e.g. ?arg1=1&arg2Arg=2+2
        objMatches = System.Text.RegularExpressions.Regex.Matches(strURL, "(?<Key>[^=#&?]+)=(?<Value>[^=#&]*)")
        For Each objMatch In objMatches
            objNameValueCollection.Add(objMatch.Groups("Key").ToString, objMatch.Groups("Value").ToString)
        Next
    End Sub

    Private Shared Function IsURL(ByVal strAny As String) As Boolean
        Return (strAny.IndexOf("&") > -1 OrElse strAny.StartsWith("?")) OrElse strAny.ToLower.StartsWith("http://")
    End Function

    Private Shared Function RemoveArgPrefix(ByVal strArg As String) As String
        ' Strips exactly one leading - or /, so "--x" becomes "-x".
        If strArg.StartsWith("-") Or strArg.StartsWith("/") Then
            Return strArg.Substring(1)
        Else
            Return strArg
        End If
    End Function

    ''' <summary>
    ''' Handles a whole argument of the form key=value, where the value holds no = or space;
    ''' "-out=C:\docs" adds out=C:\docs after RemoveArgPrefix. Returns False when the argument does
    ''' not have that shape, so the caller stores it as a positional argument instead.
    ''' </summary>
    Private Shared Function GetKeyValueCommandLineArg(ByVal strArg As String, _
        ByRef objNameValueCollection As System.Collections.Specialized.NameValueCollection) As Boolean
        Dim objMatch As System.Text.RegularExpressions.Match
        Dim objMatches As System.Text.RegularExpressions.MatchCollection

        'regular expression to recognize name - value pairs
        'e.g.
        '-arg1=1 -arg2Arg=2+2
        objMatches = System.Text.RegularExpressions.Regex.Matches(strArg, _
            "(?<Key>^[^=]+)=(?<Value>[^= ]*$)")
        If objMatches.Count = 0 Then
            Return False
        End If
        For Each objMatch In objMatches
            objNameValueCollection.Add(RemoveArgPrefix(objMatch.Groups("Key").ToString), objMatch.Groups("Value").ToString)
        Next
        Return True
    End Function


    ''' <summary>
    ''' Sorts each argument into URL pairs, key=value pairs, or numbered positional entries arg0,
    ''' arg1 and so on, in order of appearance. Environment.GetCommandLineArgs lists the program
    ''' itself first, so "prog.exe -x=1 /verbose" gives arg0=prog.exe, x=1 and arg1=verbose.
    ''' </summary>
    Private Shared Function GetCommandLineArgs() As System.Collections.Specialized.NameValueCollection
        Dim objNameValueCollection As System.Collections.Specialized.NameValueCollection
        Dim strArgs() As String
        Dim strArg As String
        Dim intArg As Integer

        strArgs = System.Environment.GetCommandLineArgs()
        objNameValueCollection = New NameValueCollection
        If strArgs.Length > 0 Then
            intArg = 0
            For Each strArg In strArgs
                ' The ElseIf below calls GetKeyValueCommandLineArg for its side effect. When it
                ' returns True the pair is already stored, the empty branch runs, and no
                ' positional number is used up.
                If IsURL(strArg) Then
                    GetURLCommandLineArgs(strArg, objNameValueCollection)
                ElseIf GetKeyValueCommandLineArg(strArg, objNameValueCollection) Then
                Else
                    objNameValueCollection.Add("arg" & intArg, RemoveArgPrefix(strArg))
                    intArg += 1
                End If
            Next
        End If
        Return objNameValueCollection
    End Function

    ''' <summary>
    ''' Last write time of the assembly file. Any failure, such as an empty location for an assembly
    ''' loaded from memory, yields DateTime.MaxValue.
    ''' </summary>
    Private Shared Function AssemblyFileTime(ByVal objAssembly As Reflection.Assembly) As DateTime
        Try
            Return System.IO.File.GetLastWriteTime(objAssembly.Location)
        Catch ex As Exception
            Return DateTime.MaxValue

        End Try

    End Function

    ''' <summary>
    ''' Reads a build time encoded in the version: Build counts days and Revision counts two-second
    ''' steps from a fixed base date. For example, Build 7000 and Revision 3600 give the base plus
    ''' 7000 days and 7200 seconds, which is two hours past midnight. With blnForceFileDate set, the
    ''' file time is used outright.
    ''' </summary>
    Private Shared Function AssemblyBuildDate(ByVal objAssembly As Reflection.Assembly, Optional ByVal blnForceFileDate As Boolean = False) As DateTime
        Dim datResult As DateTime
        Dim objVersion As Version = objAssembly.GetName.Version
        If blnForceFileDate Then
            datResult = AssemblyFileTime(objAssembly)
        Else

            datResult = CDate("01/01/2000").AddDays(objVersion.Build).AddSeconds(objVersion.Revision * 2)
            ' Adds an hour when the computed moment lies within the current time zone's daylight
            ' saving period for that year.
            If TimeZone.IsDaylightSavingTime(datResult, _
                System.TimeZone.CurrentTimeZone.GetDaylightChanges(datResult.Year)) Then
                datResult = datResult.AddHours(1)
            End If
            If datResult > Date.Now Or objVersion.Build < 730 Or objVersion.Revision = 0 Then
                datResult = AssemblyFileTime(objAssembly)
            End If
        End If
        Return datResult

    End Function

    Friend Shared Function AppDataFolder() As String
        ' Per-user application data folder joined with the HELP_GENERATOR name. The folder itself
        ' is not created here.
        Return System.IO.Path.Combine(
            System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData), HELP_GENERATOR)
    End Function

    Friend Shared Function CommonAppDataFolder() As String
        ' Machine-wide counterpart of AppDataFolder, also only a path and not created here.
        Return System.IO.Path.Combine(
            System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), HELP_GENERATOR)

    End Function

    Friend Shared ReadOnly Property ScriptFile As String
        Get
            If _strScriptFile Is Nothing Then
                ' Cached on first read, so later changes to the user's application data location
                ' are not picked up.
                _strScriptFile = System.IO.Path.Combine(AppDataFolder(), "jsopenframe.txt")
            End If
            Return _strScriptFile
        End Get
    End Property

    Friend Shared ReadOnly Property LicenseFile As String
        Get
            If _strLicenseFile Is Nothing Then
                _strLicenseFile = System.IO.Path.Combine(AppDataFolder(), "helpgenerator_licenses.xml")
            End If
            Return _strLicenseFile
        End Get
    End Property

    Friend Shared Property RootFolder As String
        Get
            Return _strRootFolder
        End Get
        Set(ByVal Value As String)
            _strRootFolder = Value
        End Set
    End Property

    Friend Shared ReadOnly Property PictureFolderName As String
        Get
            Return "images"
        End Get
    End Property

    Friend Shared Property PictureFolder As String
        Get
            If _strPictureFolder Is Nothing Then
                ' RootFolder must already hold a path, since Path.Combine throws on Nothing.
                _strPictureFolder = System.IO.Path.Combine(RootFolder, PictureFolderName)
                ' The folder is created on the first read after a reset and its path cached, so
                ' later reads do no file checks. A path assigned through the setter is returned as
                ' is and never created.
                If System.IO.Directory.Exists(_strPictureFolder) = False Then
                    System.IO.Directory.CreateDirectory(_strPictureFolder)
                End If
            End If
            Return _strPictureFolder
        End Get
        Set(ByVal Value As String)
            _strPictureFolder = Value
        End Set
    End Property

    Friend Shared Property XmlFolder As String
        Get
            If _strXmlFolder Is Nothing Then
                ' After each reset a fresh name comes from NewXmlFolderName, so a new run does not
                ' write into an earlier run's XML folder.
                _strXmlFolder = System.IO.Path.Combine(RootFolder, NewXmlFolderName)
                If System.IO.Directory.Exists(_strXmlFolder) = False Then
                    System.IO.Directory.CreateDirectory(_strXmlFolder)
                End If
            End If
            Return _strXmlFolder
        End Get
        Set(ByVal Value As String)
            _strXmlFolder = Value
        End Set
    End Property

    Friend Shared ReadOnly Property Forms2htmlFile As String
        Get
            ' Chooses the XHTML or HTML stylesheet beside the executable by DefaultUseXhtml, which
            ' reads the options file again on every call.
            If DefaultUseXhtml Then
                Return System.IO.Path.Combine(AppPath, "forms2xhtml.xsl")
            Else
                Return System.IO.Path.Combine(AppPath, "forms2html.xsl")
            End If
        End Get
    End Property

    Friend Shared ReadOnly Property Wpf2htmlFile As String
        Get
            If DefaultUseXhtml Then
                Return System.IO.Path.Combine(AppPath, "wpf2xhtml.xsl")
            Else
                Return System.IO.Path.Combine(AppPath, "wpf2html.xsl")
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the first name xml_&lt;yyMMdd&gt;_&lt;n&gt;, counting n up from 1, whose folder
    ''' under RootFolder does not exist yet; if _1 and _2 exist for today, _3 is returned. It only
    ''' checks and creates nothing, and the function-name variable carries the result.
    ''' </summary>
    Friend Shared Function NewXmlFolderName() As String
        Const strXmlBase As String = "xml_"
        Dim strXmlDayFolder As String = strXmlBase & Date.Now.ToString("yyMMdd")
        Dim intSuffix As Integer = 0
        Do
            intSuffix += 1
            NewXmlFolderName = strXmlDayFolder & "_" & CStr(intSuffix)
            If System.IO.Directory.Exists(System.IO.Path.Combine(RootFolder, NewXmlFolderName)) = False Then
                Exit Do
            End If
        Loop
    End Function

    Friend Shared Property HelpProjectFile As String
        Get
            Return _strHelpProjectFile
        End Get
        Set(ByVal Value As String)
            _strHelpProjectFile = Value
        End Set
    End Property

    Friend Shared Property HelpProvider As String
        Get
            Return _strHelpProvider
        End Get
        Set(ByVal Value As String)
            _strHelpProvider = Value
        End Set
    End Property

    Friend Shared ReadOnly Property AddHelpProvider As Boolean
        Get
            ' True when HelpProvider holds a non-empty string. Because this reads Length,
            ' HelpProvider must have been assigned first.
            Return AppSettings.HelpProvider.Length > 0
        End Get
    End Property

    Friend Shared Property FramePage As String
        Get
            Return _strFramePage
        End Get
        Set(ByVal Value As String)
            _strFramePage = Value
        End Set
    End Property

    Friend Shared Property AddJavaScript As Boolean
        Get
            Return _boolAddJavaScript
        End Get
        Set(ByVal Value As Boolean)
            _boolAddJavaScript = Value
        End Set
    End Property

    ''' <summary>
    ''' Clears only the two cached output folders so their next reads recompute them from
    ''' RootFolder. All other settings keep their values.
    ''' </summary>
    Friend Shared Sub ResetParameters()
        _strPictureFolder = Nothing
        _strXmlFolder = Nothing
    End Sub

    ''' <summary>
    ''' Empty string unless HelpProjectFile names an existing file. In that case it is the .hproj
    ''' file beside it with the same base name, so D\guide.x gives D\guide.hproj. When that file
    ''' does not exist, it is HelpCapture.hproj in AppDataFolder, returned whether or not that file
    ''' exists.
    ''' </summary>
    Friend Shared ReadOnly Property OptionsFile As String
        Get
            Dim strOptionsFile As String = String.Empty
            If System.IO.File.Exists(HelpProjectFile) Then
                strOptionsFile = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(HelpProjectFile), System.IO.Path.GetFileNameWithoutExtension(HelpProjectFile) & ".hproj")
                If Not System.IO.File.Exists(strOptionsFile) Then
                    strOptionsFile = System.IO.Path.Combine(AppDataFolder(), "HelpCapture.hproj")
                End If
            End If
            Return strOptionsFile
        End Get
    End Property

    Friend Shared ReadOnly Property DefaultDocType As String
        Get
            ' Any failure while reading the options file is swallowed, and both a failure and a
            ' missing options file give the default "strict".
            Try
                If System.IO.File.Exists(OptionsFile) Then
                    Return hgutils.DocTypeClassifier.GetDocTypeFromConfig(OptionsFile)
                End If
            Catch ex As Exception
            End Try
            Return "strict"
        End Get
    End Property

    Friend Shared ReadOnly Property DefaultUseXhtml As Boolean
        Get
            ' Follows the same pattern as DefaultDocType: a missing or unreadable options file
            ' means HTML rather than XHTML.
            Try
                If System.IO.File.Exists(OptionsFile) Then
                    Return hgutils.DocTypeClassifier.GetUseXhtmlFromConfig(OptionsFile)
                End If
            Catch ex As Exception
            End Try
            Return False
        End Get
    End Property

End Class
