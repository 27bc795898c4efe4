' Shared constants, enums and a few computed properties used across the add-in. They cover return
' codes, project type names and kind GUIDs, IDE window type numbers, component names and key
' prefixes, XML tag names, file extensions, tree view icon indexes and operation codes, and menu
' captions and icon ids. The properties derive the add-in folder, title and version from the
' executing assembly, and they recompute on every read. TemplateFilesFolder first reads a one-line
' redirect file from a Redirect subfolder next to the assembly and falls back to a Templates
' subfolder there. Option Compare Text makes = and Like string comparisons written in this module
' case-insensitive.
Option Compare Text

Imports System.IO
Imports System.Reflection
Imports System.Diagnostics

Friend Module GlobalDefsAndVars

#Region "Constants"
    Friend Const HELP_PROVIDER_COMPONENT_NAME As String = "HelpProviderHG"

    ''' <summary>
    ''' These constants have no As clause, so each takes the type of its literal. The two hex
    ''' failure codes do not fit a positive Int32, so they are stored as negative Integers. RET_OK
    ''' is zero.
    ''' </summary>
    Friend Const RET_OK = &H0
    Friend Const RET_FAIL = &H8003FE09
    Friend Const RET_NOT_FOUND = &H8003FE07

    ''' <summary>
    ''' These are readable project type labels, kept separate from the GUID kind strings below.
    ''' </summary>
    Friend Const PROJECT_TYPE_VB6 = "VB6"
    Friend Const PROJECT_TYPE_MS_ACCESS = "MS ACCESS"
    Friend Const PROJECT_TYPE_VS_NET = "VS.NET"
    Friend Const PROJECT_TYPE_VB_NET = "VB.NET"
    Friend Const PROJECT_TYPE_CS = "C#"
    Friend Const PROJECT_TYPE_JS = "J#"
    Friend Const PROJECT_TYPE_CPP = "C++"
    Friend Const PROJECT_TYPE_ASP_NET = "ASP.NET"

    ''' <summary>
    ''' Project kinds are braced, uppercase GUID strings. A case-sensitive comparison matches only
    ''' kinds written in exactly this form.
    ''' </summary>
    Friend Const PROJECT_KIND_VB_NET = "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}"
    Friend Const PROJECT_KIND_CS = "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}"
    Friend Const PROJECT_KIND_JS = "{E6FDF86B-F3D1-11D4-8576-0002A516ECE8}"
    Friend Const PROJECT_KIND_CPP = "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}"
    Friend Const PROJECT_KIND_ASP_NET = "{E24C65DC-7377-472B-9ABA-BC803B73C61A}"

    ''' <summary>
    ''' Item kind for a project item that is a file, in the same braced GUID form.
    ''' </summary>
    Friend Const PROJECT_ITEM_IS_FILE = "{6BB5F8EE-4483-11D3-8BCF-00C04F8EC28C}"

    ''' <summary>
    ''' Integer values named after the VBIDE enumeration and the member each one mirrors.
    ''' </summary>
    Friend Const VBIDE_vbext_VBADisplayModel_vbext_dm_MDI = 1
    Friend Const VBIDE_vbext_WindowState_vbext_ws_Maximize = 2

    ''' <summary>
    ''' The window type numbers are listed out of numeric order. As values they cover 0 (code
    ''' window) to 15 (tool window) with no gaps.
    ''' </summary>
    Friend Const VBIDE_vbext_WindowType_vbext_wt_Find = 8
    Friend Const VBIDE_vbext_WindowType_vbext_wt_FindReplace = 9
    Friend Const VBIDE_vbext_WindowType_vbext_wt_Toolbox = 10
    Friend Const VBIDE_vbext_WindowType_vbext_wt_LinkedWindowFrame = 11
    Friend Const VBIDE_vbext_WindowType_vbext_wt_MainWindow = 12
    Friend Const VBIDE_vbext_WindowType_vbext_wt_CodeWindow = 0
    Friend Const VBIDE_vbext_WindowType_vbext_wt_Designer = 1
    Friend Const VBIDE_vbext_WindowType_vbext_wt_Browser = 2
    Friend Const VBIDE_vbext_WindowType_vbext_wt_Watch = 3
    Friend Const VBIDE_vbext_WindowType_vbext_wt_Locals = 4
    Friend Const VBIDE_vbext_WindowType_vbext_wt_Immediate = 5
    Friend Const VBIDE_vbext_WindowType_vbext_wt_ProjectWindow = 6
    Friend Const VBIDE_vbext_WindowType_vbext_wt_PropertyWindow = 7
    Friend Const VBIDE_vbext_WindowType_vbext_wt_Preview = 13
    Friend Const VBIDE_vbext_WindowType_vbext_wt_ColorPalette = 14
    Friend Const VBIDE_vbext_WindowType_vbext_wt_ToolWindow = 15

    Friend Const ADD_IN_TITLE As String = "Help Generator Add-In for Visual Studio"
    Friend Const ADD_IN_SUPPORT_URL As String = "support@helpdesk.example"

    Friend Const GUI_OBJECT_SUBTYPE_USERCONTROL = "UserControl"
    Friend Const GUI_OBJECT_SUBTYPE_USERDOCUMENT = "UserDocument"

    Friend Const COMPONENT_TYPE_NAME_WPF_DESIGNER = "Designer"

    Friend Const HELP_INDEX_VALUE_MAX_LEN As Integer = 32
    Friend Const XML_FORM_ROOT_NODE_TAG = "MyXaml"

    Friend Const BORDER_WIDTH_MULTIPLIER As Integer = 4

#End Region

#Region "Dynamic Globals"

#Region "properties"
    ''' <summary>
    ''' Returns the folder of the currently executing assembly file. FileInfo.Directory gives the
    ''' parent folder, so the result holds no file name.
    ''' </summary>
    Friend ReadOnly Property App_Path() As String
        Get
            Dim objInfo As New FileInfo(Reflection.Assembly.GetExecutingAssembly.Location)
            Return objInfo.Directory.FullName
        End Get
    End Property

    Friend ReadOnly Property APP_TITLE() As String
        Get
            APP_TITLE = ADD_IN_TITLE
        End Get
    End Property

    Friend ReadOnly Property APP_VERSION() As String
        Get
            APP_VERSION = FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).FileMajorPart & "." & FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).FileMinorPart & "." & FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).FileBuildPart
        End Get
    End Property

    Friend ReadOnly Property APP_TITLE_AND_VERSION() As String
        Get
            ' Joins APP_TITLE, then " v.", then APP_VERSION, giving a string that ends in "
            ' v.2.4.117" for the version above.
            APP_TITLE_AND_VERSION = APP_TITLE() & " v." & APP_VERSION
        End Get
    End Property

#End Region

#Region "Generic components type names and paths"
    ''' <summary>
    ''' The plural tag names below are not always the type name plus "s": Query becomes Queries.
    ''' VBForm has no tag name.
    ''' </summary>
    Public Const COMPONENT_TYPE_NAME_TABLE = "Table"
    Public Const COMPONENT_TYPE_NAME_FORM = "Form"
    Public Const COMPONENT_TYPE_NAME_REPORT = "Report"
    Public Const COMPONENT_TYPE_NAME_QUERY = "Query"
    Public Const COMPONENT_TYPE_NAME_MACRO = "Macro"
    Public Const COMPONENT_TYPE_NAME_WORKSHEET = "Worksheet"
    Public Const COMPONENT_TYPE_NAME_CHART = "Chart"
    Public Const COMPONENT_TYPE_NAME_VBFORM = "VBForm"

    Public Const COMPONENT_TAG_NAME_TABLES = "Tables"
    Public Const COMPONENT_TAG_NAME_FORMS = "Forms"
    Public Const COMPONENT_TAG_NAME_REPORTS = "Reports"
    Public Const COMPONENT_TAG_NAME_QUERIES = "Queries"
    Public Const COMPONENT_TAG_NAME_MACROS = "Macros"
    Public Const COMPONENT_TAG_NAME_WORKSHEETS = "Worksheets"
    Public Const COMPONENT_TAG_NAME_CHARTS = "Charts"

    ''' <summary>
    ''' Each _LENGTH constant is a literal equal to its prefix's character count ("Form_" is 5,
    ''' "Report_" is 7). It is not computed, so it must change together with its prefix.
    ''' </summary>
    Public Const OBJECT_TYPE_NAME_PREFIX_FORM = "Form_"
    Public Const OBJECT_TYPE_NAME_PREFIX_FORM_LENGTH = 5

    Public Const OBJECT_TYPE_NAME_PREFIX_REPORT = "Report_"
    Public Const OBJECT_TYPE_NAME_PREFIX_REPORT_LENGTH = 7


    ''' <summary>
    ''' Each key prefix is the type name plus an underscore, which keeps keys for different object
    ''' types with the same object name distinct.
    ''' </summary>
    Public Const FORM_KEY_PREFIX = "Form_"
    Public Const REPORT_KEY_PREFIX = "Report_"
    Public Const TABLE_KEY_PREFIX = "Table_"
    Public Const QUERY_KEY_PREFIX = "Query_"
    Public Const MACRO_KEY_PREFIX = "Macro_"
    Public Const WORKSHEET_KEY_PREFIX = "Worksheet_"
    Public Const CHART_KEY_PREFIX = "Chart_"

    ' -- used to store "processed" (non-pseudo-HHCed) form/report objects
    Public Const FORM_REPORT_PROCESS_CODE As Integer = 999


#End Region

#Region "XML constants"
    '
    'Key attributes and values
    '
    Friend Const XML_CONTROL_TYPE_LABEL = "Label"
    ''' <summary>
    ''' Control type names as they appear in the XML. An = test against them in this module ignores
    ''' case because of Option Compare Text.
    ''' </summary>
    Friend Const XML_CONTROL_TYPE_COMMAND_BUTTON = "CommandButton"
    Friend Const XML_CONTROL_TYPE_CHECK_BOX = "CheckBox"
    Friend Const XML_CONTROL_TYPE_TAB_PAGE = "TabPage"
    Friend Const XML_CONTROL_TYPE_TAB_CONTROL = "TabControl"
    Friend Const XML_CONTROL_TYPE_TAB_CONTROL_SSTAB = "SSTab"
    Friend Const XML_CONTROL_TYPE_TABSTRIP = "TabStrip"
    Friend Const XML_CONTROL_TYPE_FRAME = "Frame"
    Friend Const XML_CONTROL_TYPE_SHAPE = "Shape"
    Friend Const XML_CONTROL_TYPE_GROUP_BOX = "GroupBox"
    Friend Const XML_CONTROL_TYPE_PICTURE_BOX = "PictureBox"
    Friend Const XML_CONTROL_TYPE_OPTION_GROUP = "OptionGroup"
    Friend Const XML_CONTROL_TYPE_SUBFORM = "Subform"
    Friend Const XML_CONTROL_TYPE_SUBREPORT = "Subreport"
    Friend Const XML_CONTROL_TYPE_PANEL = "Panel"
    Friend Const XML_CONTROL_TYPE_MAINMENU = "MainMenu"
    Friend Const XML_CONTROL_TYPE_MENU_STRIP = "MenuStrip"
    Friend Const XML_CONTROL_TYPE_TOOL_STRIP = "ToolStrip"
    Friend Const XML_CONTROL_TYPE_DATA_GRID_VIEW = "DataGridView"
    Friend Const XML_CONTROL_TYPE_TOOLBAR = "Toolbar"
    Friend Const XML_CONTROL_TYPE_TOOLBAR_BUTTON = "ToolbarButton"
    Friend Const XML_CONTROL_TYPE_FORM_VIEW = "FormView"

    Friend Const XML_CONTROL_TYPE_TABLE_LAYOUT_PANEL = "TableLayoutPanel"
    Friend Const XML_CONTROL_TYPE_FLOW_LAYOUT_PANEL = "FlowLayoutPanel"
    Friend Const XML_CONTROL_TYPE_SPLITTER_PANEL = "SplitterPanel"
    Friend Const XML_CONTROL_TYPE_SPLIT_CONTAINER = "SplitContainer"
    Friend Const XML_CONTROL_TYPE_STATUS_STRIP = "StatusStrip"
    Friend Const XML_CONTROL_TYPE_CONTEXT_MENU_STRIP = "ContextMenuStrip"
    Friend Const XML_CONTROL_TYPE_TOOL_STRIP_CONTAINER = "ToolStripContainer"
    Friend Const XML_CONTROL_TYPE_TOOL_STRIP_CONTENT_PANEL = "ToolStripContentPanel"

#End Region

    ''' <summary>
    ''' Short prefixes for dialogs, forms and reports, separate from the longer FORM_KEY_PREFIX
    ''' family above.
    ''' </summary>
    Friend Const strprpCaption = "Caption"
    Friend Const strprpName = "Name"
    Friend Const strprpDIALOG_ = "dlg_"
    Friend Const strprpFORM_ = "frm_"
    Friend Const strprpREPORT_ = "rpt_"

    ''' <summary>
    ''' These extensions carry a leading dot. The STR_PICTURE_TYPE_ values name the same picture
    ''' types without the dot.
    ''' </summary>
    Friend Const strextHGP = ".hgp"
    Friend Const strextCHM = ".chm"
    Friend Const strextHHC = ".hhc"
    Friend Const strextHHK = ".hhk"
    Friend Const strextHHP = ".hhp"
    Friend Const strextBMP = ".bmp"
    Friend Const strextJPG = ".jpg"
    Friend Const strextPNG = ".png"
    Friend Const strextDOC = ".doc"
    Friend Const strextXML = ".xml"
    Friend Const STR_PICTURE_TYPE_PNG = "png"
    Friend Const STR_PICTURE_TYPE_BMP = "bmp"
    Friend Const STR_PICTURE_TYPE_JPG = "jpg"
    Friend Const strextHTM = ".htm"

    '
    '--- TreeView Icon indexes
    '
    Friend Const ICON_IDX_CLOSED_BOOK = 0
    ''' <summary>
    ''' The indexes are positions, running from 0 to 6 with no gaps.
    ''' </summary>
    Friend Const ICON_IDX_SKIPPED = 1
    Friend Const ICON_IDX_OPENED_BOOK = 2
    Friend Const ICON_IDX_DOCUMENT = 3
    Friend Const ICON_IDX_DOCUMENT1 = 4
    Friend Const ICON_IDX_FORM = 5
    Friend Const ICON_IDX_REPORT = 6

    '
    'Constant defining HHC file content
    '
    Friend Const pcstrXMLTagProject = "Project"
    Friend Const pcstrXMLTagDialogs = "Dialogs"
    Friend Const pcstrXMLTagForms = "Forms"
    Friend Const pcstrXMLTagReports = "Reports"
    Friend Const pcstrAllDialogs = "All Dialogs"
    Friend Const pcstrAllForms = "All Forms"
    Friend Const pcstrAllReports = "All Reports"
    ''' <summary>
    ''' These attribute fragments include leading and trailing spaces, so they can be placed between
    ''' other attributes without extra padding. Each doubled quote in the literal yields one quote
    ''' character.
    ''' </summary>
    Friend Const pcstrHiddenTrue = " hidden=""true"" "
    Friend Const pcstrIconForm = " icon=""form"" "
    Friend Const pcstrIconReport = " icon=""report"" "
    '
    ' HHC File Comment Structure
    '
    Friend Const pcstrHHCCommentHead = "HelpGen:"
    Friend Const pcstrHHCCommentLeftBracket = "{"
    Friend Const pcstrHHCCommentRightBracket = "}"
    Friend Const pcstrHHCCommentVersion = "Version"
    Friend Const pcstrHHCCommentSourceApp = "SourceApp"
    Friend Const pcstrHHCCommentSourceObjectType = "SourceObjectType"
    Friend Const pcstrHHCCommentSkipped = "Skipped"
    Friend Const pcstrHHCCommentIndexes = "Indexes"
    Friend Const pcstrHHCCommentExtraValue = "ExtraValue"
    Friend Const pcstrHHCCommentProcessCode = "ProcessCode"

    Friend Const pcstrHHCCommentHidden = "Hidden"

    '
    'HHC Comment Values
    '
    Friend Const pcstrSourceObjectTypeDialog = "Dialog"
    Friend Const pcstrSourceObjectTypeForm = "Form"
    Friend Const pcstrSourceObjectTypeReport = "Report"
    Friend Const pcstrSourceObjectTypeControl = "Control"

    Friend Const TREEVIEW_OPERATION_UNDO_STACK_MAX_LENGTH = 16
    '
    'TreeView Operation codes
    '
    Friend Const TREEVIEW_OPERATION_CODE_UNDO = "Undo"
    Friend Const TREEVIEW_OPERATION_CODE_MOVE_NODE = "MoveNode"
    Friend Const TREEVIEW_OPERATION_CODE_CUT = "Cut"
    Friend Const TREEVIEW_OPERATION_CODE_COPY = "Copy"
    Friend Const TREEVIEW_OPERATION_CODE_PASTE = "Paste"
    Friend Const TREEVIEW_OPERATION_CODE_PASTE_SPECIAL = "Paste Special"
    Friend Const TREEVIEW_OPERATION_CODE_DELETE = "Delete"
    Friend Const TREEVIEW_OPERATION_CODE_NEW = "New"
    Friend Const TREEVIEW_OPERATION_CODE_EDIT = "Edit"
    Friend Const TREEVIEW_OPERATION_CODE_UP = "Up"
    Friend Const TREEVIEW_OPERATION_CODE_DOWN = "Down"
    Friend Const TREEVIEW_OPERATION_CODE_LEFT = "Left"
    Friend Const TREEVIEW_OPERATION_CODE_RIGHT = "Right"
    Friend Const TREEVIEW_OPERATION_CODE_GET_HHC = "HHC"
    Friend Const TREEVIEW_OPERATION_CODE_GET_XML = "XML"
    Friend Const TREEVIEW_OPERATION_CODE_EDIT_NODE_INDEX = "Edit Node Index"

    Friend Const HTML_FILES_LIST_TEMP_FILE_NAME As String = "~htmlFiles.txt"
    Friend Const XML_KEY_PROJECT = "Project"
    Friend Const XML_KEY_GETTING_STARTED = "GetStart"
    Friend Const XML_KEY_INSTALLATION = "Install"
    Friend Const XML_KEY_STARTING_PROGRAM = "StartProgram"
    Friend Const XML_KEY_TUTORIAL = "Tutorial"
    Friend Const XML_KEY_DIALOGS = "Dialogs"
    Friend Const XML_KEY_REG_AND_SUPPORT = "RegSupport"
    Friend Const XML_KEY_REGISTRATION = "Registration"
    Friend Const XML_KEY_SUPPORT = "Support"
    Friend Const XML_KEY_COPYRIGHT = "Copyright"

    '--- Testing settings
    Friend Const TESTING_FOLDER As String = "f:\!code-vb\Testing\"
    ''' <summary>
    ''' Both paths are joined at compile time from TESTING_FOLDER. The folder's trailing backslash
    ''' is what separates it from the appended names.
    ''' </summary>
    Friend Const TESTING_FILE_FULLPATH As String = TESTING_FOLDER & "testing.txt"
    Friend Const TESTING_TARGET_FOLDER = TESTING_FOLDER & "HelpGen\CHM"

    '--- Object type for screenshot generation
    Friend Const OBJECT_TYPE_FORM As Integer = 2
    Friend Const OBJECT_TYPE_REPORT As Integer = 3
    Friend Const OBJECT_TYPE_TABLE As Integer = 0
    Friend Const OBJECT_TYPE_QUERY As Integer = 1
    Friend Const OBJECT_TYPE_MACRO As Integer = 4

    Friend Const OBJECT_VIEW_NORMAL As Integer = 0
    Friend Const OBJECT_VIEW_DESIGN As Integer = 1

    Friend Const SCREENSHOT_DIALOG_OPEN_MODE_OPTIONS As Integer = 0
    Friend Const SCREENSHOT_DIALOG_OPEN_MODE_TAKE As Integer = 1

    '*******************************************************
    '* Enumerations
    '*******************************************************

    Friend Enum eIdentifyControls
        ''' <summary>
        ''' Selects whether controls are identified by caption (0) or by name (1).
        ''' </summary>
        eCaption = 0
        eName = 1
    End Enum

    Friend Enum eSavePicture
        ''' <summary>
        ''' eNotSaved sits at -1, below the three saved formats, which take the values 0 to 2.
        ''' </summary>
        eNotSaved = -1
        eSavedPng = 0
        eSavedBitmap = 1
        eSavedJpeg = 2
    End Enum

    Friend Enum eAddinApplication
        ''' <summary>
        ''' These members have no explicit values, so they count from 0: eNotInitialized is 0 and
        ''' eVSNet is 5. A variable of this enum type therefore starts as eNotInitialized by
        ''' default.
        ''' </summary>
        eNotInitialized
        eVB
        eWord
        eExcel
        eAccess
        eVSNet
    End Enum

    Friend Enum AccCommandBarControls
        GRID = 966
        RULER = 967
        TOOLBOX = 548
        FIELD_LIST_WINDOW = 501
        PAGE_HEADER_FOOTER = 556
        FORM_HEADER_FOOTER = 557
        REPORT_HEADER_FOOTER = 574
        PROPERTIES_WINDOW = 222
    End Enum

    Friend Enum ScaleModeConstants
        ''' <summary>
        ''' The values run from vbUser 0 to vbContainerSize 10 with no gaps, listed alphabetically
        ''' rather than by value.
        ''' </summary>
        vbCentimeters = 7
        vbCharacters = 4
        vbContainerPosition = 9
        vbContainerSize = 10
        vbHimetric = 8
        vbInches = 5
        vbMillimeters = 6
        vbPixels = 3
        vbPoints = 2
        vbTwips = 1
        vbUser = 0
    End Enum

    '
    '/* Constants for HG Menus and Submenus */
    '
    Friend Const ADD_IN_MAIN_MENU As String = "Help &Generator"
    Friend Const ADD_IN_SUBMENU_NEW_PROJECT As String = "&New Help Project"
    Friend Const ADD_IN_SUBMENU_OPEN_PROJECT As String = "&Open Help Project..."
    Friend Const ADD_IN_SUBMENU_NEW_WIZARD As String = "&Wizard..."
    Friend Const ADD_IN_SUBMENU_EDITOR = "&Editor..."
    Friend Const ADD_IN_SUBMENU_WIZARD As String = "&Generator..."
    Friend Const ADD_IN_SUBMENU_SCREENSHOT As String = "Take &Screenshot"
    Friend Const ADD_IN_SUBMENU_SCREENSHOT_OPTIONS As String = "Screenshot &Options..."
    Friend Const ADD_IN_SUBMENU_RECOMPILE_HTML_HELP_PROJECT As String = "&Recompile Help Project"
    Friend Const ADD_IN_SUBMENU_OPEN_HTML_HELP As String = "Open &Help"
    Friend Const ADD_IN_SUBMENU_OPEN_HTML_HELP_PROJECT As String = "Open Help &Project"
    Friend Const ADD_IN_SUBMENU_OPEN_HTML_HELP_PROJECT_INDEX As String = "Open Help &Index"
    Friend Const ADD_IN_SUBMENU_OPEN_HTML_HELP_FOLDER As String = "&Explore Help Folder"
    Friend Const ADD_IN_SUBMENU_MSWORDEXPORT As String = "Export to &Word"
    Friend Const ADD_IN_SUBMENU_LICENSE As String = "&License..."
    Friend Const ADD_IN_SUBMENU_HELP_TOPICS As String = "Help &Contents"
    Friend Const ADD_IN_SUBMENU_ABOUT As String = "&About..."

    '
    '/* Constants for HG Menu Icons */
    '
    Friend Const MENU_ICON_ID_GENERATOR As Integer = 1010
    Friend Const MENU_ICON_ID_SNAPSHOT As Integer = 1020
    Friend Const MENU_ICON_ID_OPEN_HELP As Integer = 1030
    Friend Const MENU_ICON_ID_OPEN_HELP_PROJECT As Integer = 1040
    Friend Const MENU_ICON_ID_OPEN_HELP_PROJECT_INDEX As Integer = 1090
    Friend Const MENU_ICON_ID_OPEN_HELP_FOLDER As Integer = 1050
    Friend Const MENU_ICON_ID_RECOMPILE_HELP As Integer = 1060
    Friend Const MENU_ICON_ID_MSWORDEXPORT As Integer = 1070
    Friend Const MENU_ICON_HELP_TOPICS As Integer = 1080
    Friend Const MENU_ICON_OPEN_PROJECT As Integer = 1100

    '
    ' Add Tasks constants
    '
    Friend Const ADD_IN_TASK_GENERATE_HELP As Integer = 1

    ''' <summary>
    ''' Names of one-line redirect files that GetRedirectedValue looks for in the Redirect folder.
    ''' </summary>
    Friend Const REDIRECTED_SETTINGS_FOLDER_LINK_FILENAME As String = "Settings.rdt"
    Friend Const REDIRECTED_TEMPLATES_FOLDER_LINK_FILENAME As String = "Templates.rdt"

#Region "functions"

    ''' <summary>
    ''' Returns the redirect file's first line if it is non-empty; otherwise returns Templates under
    ''' App_Path. A missing, empty or unreadable redirect file all lead to the same fallback.
    ''' </summary>
    Friend Function TemplateFilesFolder() As String
        Dim strVal As String = GetRedirectedValue(REDIRECTED_TEMPLATES_FOLDER_LINK_FILENAME)
        ' Length is converted to Boolean, so any nonzero length counts as true. GetRedirectedValue
        ' returns an empty string rather than Nothing on every path, so reading Length does not
        ' throw.
        If strVal.Length Then
            Return strVal
        End If
        Return Path.Combine(App_Path(), "Templates")
    End Function

    ''' <summary>
    ''' Reads only the first line of the named file inside the Redirect folder under App_Path and
    ''' trims it. Returns an empty string when the file is absent or empty, or when any error
    ''' occurs.
    ''' </summary>
    Private Function GetRedirectedValue(ByVal vstrRedirectionFileName As String) As String
        Dim strFileContent As String = ""


        Try
            Dim strRedirectFolder As String = ""

            strRedirectFolder = Path.Combine(App_Path(), "Redirect")

            Dim strFilename_ As String = Path.Combine(strRedirectFolder, vstrRedirectionFileName)

            If IO.File.Exists(strFilename_) Then
                ' FreeFile gives an unused file number, which FileOpen, EOF, LineInput and
                ' FileClose then share as the channel.
                Dim channel As Short = FreeFile()
                FileOpen(channel, strFilename_, OpenMode.Input)

                ' The EOF check keeps LineInput from raising an error on an empty file.
                If Not EOF(channel) Then
                    strFileContent = LineInput(channel)
                    ' LineInput already removes the line terminator. Trim strips spaces only, not
                    ' tabs.
                    strFileContent = Trim(Replace(strFileContent, vbCrLf, "", , , CompareMethod.Text))
                End If
                FileClose(channel)
            End If

        Catch ex As Exception

        End Try

        GetRedirectedValue = strFileContent

    End Function

#End Region

#End Region

End Module
