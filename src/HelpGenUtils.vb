' Shared helpers for building help output: they repair double-escaped XML entities, decide which
' WinForms and ASP.NET control types to leave out, derive a short class name from a live object
' through reflection, and turn raw names into ASCII file-name stems. ComponentFileName relies on
' NormalizeText, which transliterates with Unidecode and then filters through the regex helper.
' The module keeps no state of its own; ComponentFileName reads folder paths from AppSettings and
' checks the disk. ToInteger and ToBoolean validate through IsInteger and IsBoolean before they
' parse.
Imports System.IO
Imports System.Windows.Forms

Module HelpGenUtils

    ''' <summary>
    ''' Undoes one extra level of escaping for four entity forms only, e.g. "&amp;amp;#169;" becomes
    ''' "&amp;#169;" and "&amp;amp;lt;" becomes "&amp;lt;"; other "&amp;amp;" sequences are left as
    ''' they are.
    ''' </summary>
    Friend Function CorrectXml(ByVal xml As String) As String
        xml = xml.Replace("&amp;#", "&#")
        xml = xml.Replace("&amp;gt;", "&gt;")
        xml = xml.Replace("&amp;lt;", "&lt;")
        xml = xml.Replace("&amp;quot;", "&quot;")
  
        Return xml
    End Function
    

    Public Function IsIgnoredControlType(ByVal vstrCtlTypeName As String) As Boolean
#If TRACING Then
        Dim objTimer As New EnterLeaveTimer("IsIgnoredControlType")
#End If
        ' Defaults to False, so only the listed names return True and Case Else needs no
        ' assignment.
        IsIgnoredControlType = False
        Select Case vstrCtlTypeName
            Case "Data", _
                "HScrollBar", _
                "Timer", _
                "VScrollBar", _
                "ImageList", _
                "DataGrid", _
                "Splitter", _
                "ToolBar", _
                "StatusBar", _
                "MenuStrip", _
                "ContextMenuStrip", _
                "ToolStrip", _
                "StatusStrip"
                'come from \Windows\System32\hgaddin.chm
                'it defines all MS vstrCtlTypeName's
                IsIgnoredControlType = True
            Case Else

        End Select

    End Function

    Public Function IsIgnoredWebControlType(ByVal vstrCtlTypeName As String) As Boolean
        'strips off any www: prefix
        'if not asp then return true to indicate this control type should be discarded
        'returns true if the control type should be filtered out
        'then once stripped, filter by class name alone

#If TRACING Then
        Dim objTimer As New EnterLeaveTimer("IsIgnoredWebControlType")
#End If

        ' An empty type name is treated as something to discard.
        If vstrCtlTypeName.Length = 0 Then
            Return True
        End If

        ' Of the prefixed names, only "asp:" in any letter case survives; Mid from position 5
        ' drops those four characters, e.g. "asp:RequiredFieldValidator" becomes
        ' "RequiredFieldValidator". Any other prefix such as "uc1:MyCtl" is discarded at once.
        If vstrCtlTypeName Like "*:*" Then
            If LCase(vstrCtlTypeName) Like "asp:*" Then
                vstrCtlTypeName = Mid(vstrCtlTypeName, 5)
            Else
                Return True
            End If
        End If

        ' The first matching branch wins: suffix families collapse to one family name, and a
        ' namespace prefix is stripped only when no suffix matched. For example
        ' "RequiredFieldValidator" becomes "Validator", and "WebParts.WebPartZone" becomes
        ' "WebPartZone"; both are then found in the list below.
        If vstrCtlTypeName Like "*DataSource" Then
            vstrCtlTypeName = "DataSource"
        ElseIf vstrCtlTypeName Like "*Validator" Then
            vstrCtlTypeName = "Validator"
        ElseIf vstrCtlTypeName Like "*Extender" Then
            vstrCtlTypeName = "Extender"
        ElseIf vstrCtlTypeName Like "*DynamicDataManager" Then
            vstrCtlTypeName = "DynamicDataManager"
        ElseIf vstrCtlTypeName Like "*DynamicControl" Then
            vstrCtlTypeName = "DynamicControl"
        ElseIf vstrCtlTypeName Like "WebParts.*" Then
            ' Starting Mid at the prefix length plus one keeps everything after the prefix.
            vstrCtlTypeName = Mid(vstrCtlTypeName, ("WebParts.".Length) + 1)
        ElseIf vstrCtlTypeName Like "System.Web.UI.*" Then
            vstrCtlTypeName = Mid(vstrCtlTypeName, ("System.Web.UI.".Length) + 1)
        ElseIf vstrCtlTypeName Like "AjaxControlToolkit.*" Then
            vstrCtlTypeName = Mid(vstrCtlTypeName, ("AjaxControlToolkit.".Length) + 1)
        End If


        Select Case vstrCtlTypeName
            Case "ContentPlaceHolder", _
                "PlaceHolder", _
                "DataSource", _
                "Extender", _
                "Validator", _
                "DynamicDataManager", _
                "DynamicControl", _
                "Label", _
                "BulletedList", _
                "HiddenField", _
                "Substitution", _
                "Localize", _
                "WebPartManager", _
                "ProxyWebPartManager", _
                "WebPartZone", _
                "CatalogZone", _
                "EditorZone", _
                "ConnectionsZone", _
                "ScriptManager", _
                "ScriptManagerProxy", _
                "Timer", _
                "UpdatePanel", _
                "UpdateProgress", _
                "NoBot", _
                "ToolkitScriptManager"
                Return True
            Case Else
                Return False
        End Select
    End Function

    Public Function ClassName(ByVal robj As Object) As String

        'strips off System.Windows.Forms   or System.Web.UI.WebControls
        'This is complicated because System.__ComObject probably
        'doesn't work because everything is being cast as an IDIspatch
        'in other words System.__ComObject is the first type found when 
        'directly casting a COM object to an IDIspatch
        Dim s As String = ""
        ' Failures in this block leave s at its last value, which may still be "".
        Try
            'from the assembly that has the object:
            'From the type that contains the object
            'By direct inspection of the object
            s = robj.GetType.ToString


            If TypeOf robj Is WinFormControl Then
                Dim oControl As WinFormControl = robj

                s = oControl.GetType.ToString
                ' A WinFormControl whose type name ends in "ccontrol" is asked, through late-bound
                ' reflection, for its Control property and then that object's TypeName. If either
                ' call fails, the runtime type name is kept.
                If s.ToLower.EndsWith("ccontrol") Then
                    Try
                        Dim objCtlAX As Object = Nothing
                        objCtlAX = robj.GetType().InvokeMember("Control", System.Reflection.BindingFlags.GetProperty, Nothing, robj, Nothing)
                        s = objCtlAX.GetType().InvokeMember("TypeName", System.Reflection.BindingFlags.GetProperty, Nothing, objCtlAX, Nothing)
                    Catch ex As System.Exception
                    End Try
                End If
            End If

            ' IndexOf = 0 means the prefix sits at the start, so "System.Windows.Forms.Button"
            ' yields "Button". Only the first matching namespace is removed.
            If s.IndexOf("System.Windows.Forms.") = 0 Then
                s = s.Substring("System.Windows.Forms.".Length)

            ElseIf s.IndexOf("System.Web.UI.WebControls.") = 0 Then
                s = s.Substring("System.Web.UI.WebControls.".Length)

            ElseIf s.IndexOf("System.Web.UI.HtmlControls.") = 0 Then
                s = s.Substring("System.Web.UI.HtmlControls.".Length)
            End If
        Catch ex As Exception
            'when can this happen?  When robj is empty?  When robj is a namespace?
            'in any event, screw it.
        End Try

        'Check for COM objects and use tagName
        Try
            ' A COM wrapper reports only "System.__ComObject", so VB's TypeName is used to get the
            ' object's own type name.
            If s = "System.__ComObject" Then
                s = TypeName(robj) 'of object, not string
            End If


            If s = "DispWebPartElement" Then
                s = robj.GetType().InvokeMember("tagName", System.Reflection.BindingFlags.GetProperty, Nothing, robj, Nothing)
            End If

        Catch ex As Exception
            ' Any failure in the COM lookups returns "" instead of a partial name.
            s = ""
        End Try

        Return s

    End Function


    'VS 2005 and up only
    'WARNING: this can randomly crash IE.  Why?
    Friend Sub myDoevents()
        ' DoEvents processes queued messages, and they can change the cursor, so the current
        ' cursor is saved and restored around the call.
        Dim cs As Cursor = Cursor.Current
        Application.DoEvents()
        Cursor.Current = cs
    End Sub

    'VS 2005 and up only
    Friend Function getVS8ASPNetProjectName(ByVal vstr As String) As String
        Dim i As Integer
        Dim strChar As String
        vstr = Trim(vstr)
        If vstr.Length = 0 Then
            Return ""
        End If
        strChar = vstr.Substring(vstr.Length - 1, 1)

        ' Only one trailing separator is dropped, so "MyWeb\\" still ends in "\" and the loop
        ' below returns "".
        If strChar = "\" Or strChar = "/" Then
            vstr = vstr.Substring(0, vstr.Length - 1)
        End If

        For i = vstr.Length - 1 To 0 Step -1
            strChar = vstr.Substring(i, 1)
            If strChar = "\" Or strChar = "/" Then
                vstr = vstr.Substring(i + 1)
                Exit For
            End If
        Next i

        Return vstr
    End Function

    Public Function MakeIndexValue(ByVal vstr As String) As String
        ' The result can be up to three characters longer than HELP_INDEX_VALUE_MAX_LEN because of
        ' the appended "...".
        If vstr.Length > HELP_INDEX_VALUE_MAX_LEN Then
            Return Left(vstr, HELP_INDEX_VALUE_MAX_LEN) & "..."
        Else
            Return vstr
        End If
    End Function


    ''' <summary>
    ''' Transliterates to ASCII, trims, turns spaces into underscores, then removes every character
    ''' that is not a letter, digit or underscore. For example "Café Menu!" gives "Cafe Menu!", then
    ''' "Cafe_Menu!", then "Cafe_Menu".
    ''' </summary>
    Friend Function NormalizeText(ByVal inputText As String) As String
        inputText = BinaryAnalysis.UnidecodeSharp.Unidecoder.Unidecode(inputText)
        inputText = inputText.Trim()
        inputText = inputText.Replace(" ", "_") ' replace all whitespace characters with underscore
        inputText = ReplaceAllNonAlphaNumericCharacters(inputText, "_") ' replace all other non-alphanumeric characters with underscore
        Return inputText
    End Function

    Private Function ReplaceAllNonAlphaNumericCharacters(ByVal stringToCleanUp As String) As String
        Return System.Text.RegularExpressions.Regex.Replace(stringToCleanUp, "[^a-zA-Z0-9]", String.Empty)
    End Function

    ''' <summary>
    ''' The extra characters are placed inside a regex character class unescaped, so they must be
    ''' valid there; "_" is.
    ''' </summary>
    Private Function ReplaceAllNonAlphaNumericCharacters(ByVal stringToCleanUp As String, ByVal acceptableNonAlphaNumericCharacters As String) As String
        Return System.Text.RegularExpressions.Regex.Replace(stringToCleanUp, "[^a-zA-Z0-9" & acceptableNonAlphaNumericCharacters & "]", String.Empty)
    End Function

    ''' <summary>
    ''' Only Nothing is replaced; DBNull.Value and empty strings pass through unchanged.
    ''' </summary>
    Friend Function CustomNZ(ByVal vValue As Object, Optional ByVal vValueToSetIfNothing As Object = "") As Object
        If vValue Is Nothing Then
            Return vValueToSetIfNothing
        Else
            Return vValue
        End If
    End Function

    Friend Function HostIsWindowsVista() As Boolean
        ' Win32NT with a major version above 5 means 6 or later, so this is also True on any newer
        ' Windows.
        Return Environment.OSVersion.Platform = PlatformID.Win32NT And Environment.OSVersion.Version.Major > 5
    End Function

    ''' <summary>
    ''' The stem is unique across all three output folders: suffixes _1, _2 and so on are tried
    ''' until no .xml, .htm or .png with that stem exists. For example, if "Main_Form.htm" exists
    ''' and no "Main_Form_1" file does, the result is "Main_Form_1".
    ''' </summary>
    Friend Function ComponentFileName(ByVal item As SupportedProjectItem) As String
        Dim newFileName As String = NormalizeText(Path.GetFileNameWithoutExtension(item.FileName))

        Dim i As Integer = 0
        Dim htXml As String = Path.Combine(AppSettings.XmlFolder, newFileName & ".xml")
        Dim htPage As String = Path.Combine(AppSettings.RootFolder, newFileName & ".htm")
        Dim htPic As String = Path.Combine(AppSettings.PictureFolder, newFileName & ".png")
        While True
            ' Or evaluates all three File.Exists calls, and a clash in any one folder moves on to
            ' the next suffix.
            If File.Exists(htXml) Or File.Exists(htPage) Or File.Exists(htPic) Then
                i += 1
                htXml = Path.Combine(AppSettings.XmlFolder, newFileName & "_" & i & ".xml")
                htPage = Path.Combine(AppSettings.RootFolder, newFileName & "_" & i & ".htm")
                htPic = Path.Combine(AppSettings.PictureFolder, newFileName & "_" & i & ".png")
            Else
                Exit While
            End If
        End While

        If i = 0 Then
            Return newFileName
        Else
            Return newFileName & "_" & i
        End If

    End Function

    'legacy function only used in SupportedObjectModelGenerator
    Friend Function GetComponentFileName(ByVal vstrObjName As String, Optional ByVal vstrCtlName As String = "", Optional ByVal vstrPredefinedFileName As String = "") As String
#If TRACING Then
        Dim objTimer As New EnterLeaveTimer("GetComponentFileName")
#End If
        'ms doesn't do the full checking here
        'hgtagx does a better job
        Dim s As String
        s = vstrObjName
        ' Precedence runs from control name, to predefined file name, to object name; the later
        ' non-empty assignment overrides the earlier one.
        If Len(vstrPredefinedFileName) > 0 Then
            s = vstrPredefinedFileName
        End If
        If Len(vstrCtlName) > 0 Then
            s = vstrCtlName
        End If

        Return NormalizeText(s)

    End Function

  
  
    Friend Function IsInteger(ByVal value As String) As Boolean
        ' Integer.TryParse already rejects these, but the check spells out the null and empty
        ' case. Overflowing values such as "99999999999" also give False.
        If String.IsNullOrEmpty(value) Then Return False
        Dim i As Integer = 0
        Return Integer.TryParse(value, i)
    End Function

    ''' <summary>
    ''' Invalid input returns 0, so callers cannot tell "0" apart from text that is not a number.
    ''' </summary>
    Friend Function ToInteger(ByVal value As String) As Integer
        If IsInteger(value) Then
            Return Integer.Parse(value)
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Boolean.TryParse accepts only "True" or "False", ignoring case and surrounding whitespace;
    ''' "1" and "yes" give False.
    ''' </summary>
    Friend Function IsBoolean(ByVal value As String) As Boolean
        If String.IsNullOrEmpty(value) Then Return False
        Dim b As Boolean = False
        Return Boolean.TryParse(value, b)
    End Function

    ''' <summary>
    ''' Unparseable input returns False, the same as a real "False".
    ''' </summary>
    Friend Function ToBoolean(ByVal value As String) As Boolean
        If IsBoolean(value) Then
            Return Boolean.Parse(value)
        End If

        Return False
    End Function

End Module
