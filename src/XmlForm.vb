' Holds an in-memory description of a form window that is read from XML: its attributes, top-level
' controls, menus, context menus, tool and status strips or bars, and lists of documented controls
' and menus. Loading goes through Load or LoadXml to Parse, which reads the form attributes and
' hands each child element to XmlControl or XmlMenu, keying the collections by name. The full
' constructor then runs Adjust, which computes client-area offsets, per-control picture paths and
' tab-page positions, and then sorts the top-level controls by TabIndex. XmlDocument writes the
' state back out as a new XmlDocument, and Terminate releases the control and menu trees once.
Imports hgutils
Imports System.Xml
Imports System.IO

Public Class XmlForm

	'----- Form window definition

	Private Const mcstrModuleName$ = "XmlForm"

	''' <summary>
	''' Top-level controls keyed by name. Parse appends "_" to a key until it is unique, so a key
	''' may differ from the control's Name. SortControlsUsingTabIndex replaces this collection with
	''' a reordered copy.
	''' </summary>
	Private mcolControls As New Collection
	Private mcolMenus As New Collection
	Private mcolContextMenus As New Collection
	Private mcolToolStrips As New Collection
	Private mcolStatusStrips As New Collection
	Private mcolToolBars As New Collection
	Private mcolStatusBars As New Collection

	Private mobjMenu As XmlControl
	Private mcolDocumentedMenus As New Collection
	Private mcolDocumentedControls As New Collection
	''' <summary>
	''' Top-level controls whose ControlType is "Label", filled by Parse alongside mcolControls.
	''' Nested labels are not added here.
	''' </summary>
	Private _labels As New List(Of XmlControl)
	''' <summary>
	''' Set by Terminate so that a second call does nothing.
	''' </summary>
	Private mfTerminated As Boolean

	Private mstrName As String = String.Empty
	Private mstrType As String = "Form"
	Private mstrOriginalClassName As String = String.Empty
	Private mstrText As String = String.Empty
	Private mintWidth As Integer
	Private mintHeight As Integer
	Private mintClientAreaOffsetX As Integer
	Private mintClientAreaOffsetY As Integer
	Private mintAutoScaleBaseWidth As Integer
	Private mintAutoScaleBaseHeight As Integer
	Private mintHelpContextId As Integer
	Private mstrPicFileName$ = String.Empty
	Private mstrPicFullPath$ = String.Empty
	Private mstrHtmlFileName$ = String.Empty
	Private mstrHtmlFullPath$ = String.Empty
	Private mstrSourceProjectType$ = String.Empty
	Private mstrSourceProjectName$ = String.Empty
	Private mfHasMap As Boolean
	Private mstrCharset As String = String.Empty
	Private mstrLanguage As String = String.Empty
	Private mstrStylesheetFullPath As String = String.Empty
	Private mstrNamePrefix As String = String.Empty
	Private mstrDescription As String = String.Empty
	Private mintSourceObjectType As Integer
	''' <summary>
	''' When the form XML has no BorderStyle attribute, Parse sets -1. The "&gt; 0" tests in
	''' FormClientAreaOffsetX and FormClientAreaOffsetY treat -1 like no border.
	''' </summary>
	Private mintBorderStyle As Integer = 2				'0- window has no border
														'1- window has fixed border
														'2- window has dialog frame (pushed), i.e. thick border
	Private mintNewHelpContextIdsCount As Integer
	Private mstrGuiObjectSubType As String = String.Empty
	Private mintHwnd As Integer					'the window's handle
	''' <summary>
	''' The constructor replaces this with the extension of the picture path. AdjustControl builds
	''' component picture names with its own ".png" instead.
	''' </summary>
	Private mstrPicFileExt As String = ".png"

	Private mstrFolderForGeneratedHelp As String = String.Empty		'folder, where generated help is to be saved, taken from HtmlFullPath
	Private mstrCompHtmlFileName As String = String.Empty		'comp_name.htm

	'----- end of Form window definition

	Public Sub New()
	End Sub

	''' <summary>
	''' Builds a form ready for help generation. The paths are stored after LoadXml but before
	''' Adjust, because Adjust derives the help folder and the component file name from them.
	''' </summary>
	Public Sub New(ByVal Document As XmlDocument, ByVal PictureFullPath As String, _
			ByVal HtmlFullPath As String)
		LoadXml(Document)
		' Overrides any HasMap value read from the XML.
		HasMap = True
		mstrPicFullPath = PictureFullPath
		mstrPicFileExt = System.IO.Path.GetExtension(PictureFullPath)
		mstrHtmlFullPath = HtmlFullPath

		' Sorting comes last, so the reordered collection holds controls that Adjust has already
		' positioned.
		Adjust()
		SortControlsUsingTabIndex()

	End Sub

	Friend ReadOnly Property SourceProjectType() As String
		Get
			Return mstrSourceProjectType
		End Get
	End Property

	Friend Property SourceProjectName() As String
		Get
			Return mstrSourceProjectName
		End Get
		Set(ByVal Value As String)
			mstrSourceProjectName = Value
		End Set
	End Property

	Friend ReadOnly Property Menus() As Collection
		Get
			Return mcolMenus
		End Get
	End Property

	Friend ReadOnly Property ContextMenus() As Collection
		Get
			Return mcolContextMenus
		End Get
	End Property

	Friend ReadOnly Property ToolStrips() As Collection
		Get
			Return mcolToolStrips
		End Get
	End Property

	Friend ReadOnly Property StatusStrips() As Collection
		Get
			Return mcolStatusStrips
		End Get
	End Property

	Friend ReadOnly Property ToolBars() As Collection
		Get
			Return mcolToolBars
		End Get
	End Property

	Friend ReadOnly Property StatusBars() As Collection
		Get
			Return mcolStatusBars
		End Get
	End Property

	Friend ReadOnly Property Controls() As Collection
		Get
			Return mcolControls
		End Get
	End Property

	Friend ReadOnly Property Labels() As List(Of XmlControl)
		Get
			Return _labels
		End Get
	End Property

	Friend ReadOnly Property DocumentedControls() As Collection
		Get
			Return mcolDocumentedControls
		End Get
	End Property

	Friend ReadOnly Property DocumentedMenus() As Collection
		Get
			Return mcolDocumentedMenus
		End Get
	End Property

	''' <summary>
	''' Name4Xml and Text4Xml pass the stored values through ProcessSpecialChars.ReplaceSpecialChars
	''' for use in XML attributes.
	''' </summary>
	Friend ReadOnly Property Name4Xml() As String
		Get
			Return ProcessSpecialChars.ReplaceSpecialChars(mstrName)
		End Get
	End Property

	Friend ReadOnly Property NameNormalized() As String
		Get
			Return NormalizeText(mstrName)
		End Get
	End Property

	Friend Property Name() As String
		Get
			Return mstrName
		End Get
		Set(ByVal Value As String)
			mstrName = Value
		End Set
	End Property

	''' <summary>
	''' Base name of the HTML path: "C:\help\main.htm" gives "main", and XmlFileName then gives
	''' "main.xml".
	''' </summary>
	Friend ReadOnly Property UniqueName() As String
		Get
			Return System.IO.Path.GetFileNameWithoutExtension(mstrHtmlFullPath)
		End Get
	End Property

	Friend ReadOnly Property XmlFileName() As String
		Get
			Return UniqueName & ".xml"
		End Get
	End Property

	Friend ReadOnly Property Caption4Xml() As String
		Get
			Return Text4Xml
		End Get
	End Property

	''' <summary>
	''' Reads through Text, so Caption and Text share mstrText.
	''' </summary>
	Friend Property Caption() As String
		Get
			Return Text
		End Get
		Set(ByVal Value As String)
			mstrText = Value
		End Set
	End Property

	Friend ReadOnly Property Text4Xml() As String
		Get
			Return ProcessSpecialChars.ReplaceSpecialChars(mstrText)
		End Get
	End Property

	Friend Property Text() As String
		Get
			Return mstrText
		End Get
		Set(ByVal Value As String)
			mstrText = Value
		End Set
	End Property

	Friend Property Width() As Integer
		Get
			Return mintWidth
		End Get
		Set(ByVal Value As Integer)
			mintWidth = Value
		End Set
	End Property

	Friend Property Height() As Integer
		Get
			Return mintHeight
		End Get
		Set(ByVal Value As Integer)
			mintHeight = Value
		End Set
	End Property

	Friend Property ClientAreaOffsetX() As Integer
		Get
			Return mintClientAreaOffsetX
		End Get
		Set(ByVal Value As Integer)
			mintClientAreaOffsetX = Value
		End Set
	End Property

	Friend Property ClientAreaOffsetY() As Integer
		Get
			Return mintClientAreaOffsetY
		End Get
		Set(ByVal Value As Integer)
			mintClientAreaOffsetY = Value
		End Set
	End Property

	Friend Property HelpContextId() As Integer
		Get
			Return mintHelpContextId
		End Get
		Set(ByVal Value As Integer)
			mintHelpContextId = Value
		End Set
	End Property

	Friend Property NewHelpContextIdsCount() As Integer
		Get
			Return mintNewHelpContextIdsCount
		End Get
		Set(ByVal Value As Integer)
			mintNewHelpContextIdsCount = Value
		End Set
	End Property

	Friend ReadOnly Property Type_() As String
		Get
			Return mstrType
		End Get
	End Property

	Friend ReadOnly Property OriginalClassName() As String
		Get
			Return mstrOriginalClassName
		End Get
	End Property

	''' <summary>
	''' Relative path for the page: "C:\shots\main.png" gives "images\main.png". The folder part of
	''' mstrPicFullPath is dropped.
	''' </summary>
	Friend ReadOnly Property PicLocalPath() As String
		Get
			Return System.IO.Path.Combine("images", System.IO.Path.GetFileName(mstrPicFullPath))
		End Get
	End Property

	''' <summary>
	''' A stored bare file name with no folder is joined to AppSettings.RootFolder and written back
	''' through the setter. A value that already has a folder is returned unchanged.
	''' </summary>
	Friend Property PicFullPath() As String
		Get
			Dim strPath$ = System.IO.Path.GetDirectoryName(mstrPicFullPath)
			Dim strNewPath$

			If strPath.Length = 0 Then
				strNewPath = System.IO.Path.Combine(AppSettings.RootFolder, mstrPicFullPath)
				If strNewPath.Length = 0 Then strNewPath = mstrPicFullPath
				PicFullPath = strNewPath
			Else
				Return mstrPicFullPath			 'is full path already.
			End If
		End Get
		Set(ByVal Value As String)
			mstrPicFullPath = Value
		End Set
	End Property

	''' <summary>
	''' Same resolution as PicFullPath: a bare file name is joined to AppSettings.RootFolder and
	''' stored back, and a value with a folder is returned as is.
	''' </summary>
	Friend Property HtmlFullPath() As String
		Get
			Dim strPath$ = System.IO.Path.GetDirectoryName(mstrHtmlFullPath)
			Dim strNewPath$

			If strPath.Length = 0 Then
				strNewPath = System.IO.Path.Combine(AppSettings.RootFolder, mstrHtmlFullPath)
				If strNewPath.Length = 0 Then strNewPath = mstrPicFullPath
				HtmlFullPath = strNewPath
			Else
				Return mstrHtmlFullPath			 'is full path already.
			End If
		End Get
		Set(ByVal Value As String)
			mstrHtmlFullPath = Value
		End Set
	End Property

	Friend Property HasMap() As Boolean
		Get
			Return mfHasMap
		End Get
		Set(ByVal Value As Boolean)
			mfHasMap = Value
		End Set
	End Property

	Friend Property Charset() As String
		Get
			Return mstrCharset
		End Get
		Set(ByVal Value As String)
			mstrCharset = Value
		End Set
	End Property

	Friend Property Description() As String
		Get
			Return mstrDescription
		End Get
		Set(ByVal Value As String)
			mstrDescription = Value
		End Set
	End Property

	Friend Property Language() As String
		Get
			Return mstrLanguage
		End Get
		Set(ByVal Value As String)
			mstrLanguage = Value
		End Set
	End Property

	''' <summary>
	''' Resolves without storing anything. "site.css" becomes RootFolder\site.css, an empty value
	''' stays empty, and a path with a folder is returned unchanged.
	''' </summary>
	Friend Property StylesheetFullPath() As String
		Get
			Dim strPath$ = System.IO.Path.GetDirectoryName(mstrStylesheetFullPath)

			If strPath.Length = 0 Then
				If mstrStylesheetFullPath.Length > 0 Then
					Return System.IO.Path.Combine(AppSettings.RootFolder, mstrStylesheetFullPath)
				Else
					Return String.Empty
				End If
			Else
				Return mstrStylesheetFullPath			 'is full path already.
			End If
		End Get
		Set(ByVal Value As String)
			mstrStylesheetFullPath = Value
		End Set
	End Property

	Friend Property NamePrefix() As String
		Get
			Return mstrNamePrefix
		End Get
		Set(ByVal Value As String)
			mstrNamePrefix = Value
		End Set
	End Property

	Friend ReadOnly Property SourceObjectType() As Integer
		Get
			Return mintSourceObjectType
		End Get
	End Property

	Friend Property BorderStyle() As Integer
		Get
			Return mintBorderStyle
		End Get
		Set(ByVal Value As Integer)
			mintBorderStyle = Value
		End Set
	End Property

	''' <summary>
	''' True when at least one main menu was parsed. Context menus are not counted.
	''' </summary>
	Friend ReadOnly Property HasMenu() As Boolean
		Get
			Return Menus.Count > 0
		End Get
	End Property

	''' <summary>
	''' Releases the control and menu trees with all errors ignored. Afterwards mcolControls and
	''' mcolMenus are Nothing, so members that read Controls or Menus must not be used after this
	''' call.
	''' </summary>
	Public Sub Terminate()

		On Error Resume Next

		Dim robjForm As XmlControl
		Dim robjMenu As XmlMenu
		Dim lngItem As Integer

		If Not mfTerminated Then
			If mcolControls IsNot Nothing Then
				' Counting from Count down to 1 visits the items last-to-first.
				For lngItem = mcolControls.Count To 1 Step -1
					robjForm = mcolControls.Item(lngItem)
					robjForm.Terminate()
					robjForm = Nothing
				Next lngItem
			End If
			mcolControls = Nothing

			If mcolMenus IsNot Nothing Then
				For lngItem = mcolMenus.Count To 1 Step -1
					robjMenu = mcolMenus.Item(lngItem)
					robjMenu.Terminate()
					robjMenu = Nothing
				Next lngItem
			End If
			mcolMenus = Nothing
			mobjMenu = Nothing

			mfTerminated = True

		End If
	End Sub

	''' <summary>
	''' Flattens the control tree depth-first, with each parent before its children: top-level A
	''' with child B and sibling C gives A, B, C. Called without arguments, it starts at
	''' mcolControls with a new collection. The recursive calls pass the same accumulator and the
	''' current control, so every level appends to one list.
	''' </summary>
	Public Function AllControls(Optional ByRef rcol As Collection = Nothing, _
			Optional ByRef rctl As XmlControl = Nothing) As Collection
		Dim pcolNewColl As Collection
		Dim pctlControl As XmlControl
		Dim pcolParentColl As Collection

		If rcol Is Nothing Then
			pcolNewColl = New Collection
		Else
			pcolNewColl = rcol
		End If

		If rctl Is Nothing Then
			pcolParentColl = mcolControls
		Else
			pcolParentColl = rctl.Controls
		End If
		If pcolParentColl.Count > 0 Then
			For Each pctlControl In pcolParentColl
				pcolNewColl.Add(pctlControl)
				Call AllControls(pcolNewColl, pctlControl)
			Next pctlControl
		End If

		Return pcolNewColl
	End Function

	''' <summary>
	''' Reads a form file from disk. A missing file or malformed XML is swallowed, and the object
	''' keeps whatever state it had. Parse's return code is discarded.
	''' </summary>
	Public Sub Load(ByVal xmlFileFullPath As String)
		Dim xDocForm As New XmlDocument
		Dim xNode As XmlNode

		On Error GoTo L1

		' With no resolver, DTDs and other external resources referenced by the file are not
		' fetched.
		xDocForm.XmlResolver = Nothing
		xDocForm.Load(xmlFileFullPath)

		' Prefers a Form under a MyXaml element and falls back to any Form element in the
		' document, taking the first match.
		xNode = xDocForm.SelectSingleNode("//MyXaml/Form")
		If xNode Is Nothing Then
			xNode = xDocForm.SelectSingleNode("//Form")
		End If

		If xNode IsNot Nothing Then
			Parse(xNode.OuterXml)
		End If

L0:
		Exit Sub

' Error handler that jumps to the normal exit without reporting anything.
L1:
		Resume L0
		Resume

	End Sub

	''' <summary>
	''' Same as Load but from a string. It only looks for "//Form", and malformed input is ignored
	''' silently.
	''' </summary>
	Public Sub LoadXml(ByVal XMLSTr As String)
		Dim xDocForm As New XmlDocument
		Dim xNode As XmlNode

		On Error GoTo L1

		xDocForm.XmlResolver = Nothing
		xDocForm.LoadXml(XMLSTr)

		xNode = xDocForm.SelectSingleNode("//Form")
		If xNode IsNot Nothing Then
			Parse(xNode.OuterXml)
		End If

L0:
		Exit Sub

L1:
		Resume L0

	End Sub

	''' <summary>
	''' Takes an already loaded document, such as the one passed to the constructor. Exceptions are
	''' swallowed, and Parse's return code is discarded as in the other loaders.
	''' </summary>
	Public Sub LoadXml(ByVal xmlDocument As XmlDocument)
		Try
			Dim xNode As XmlNode = xmlDocument.SelectSingleNode("//Form")
			If xNode IsNot Nothing Then
				Parse(xNode.OuterXml)
			End If
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Fills the form from the OuterXml of a Form element and returns 0, or an error number set by
	''' the L2 handler. Order matters here: mstrType is set before the queries that embed it, all
	''' controls are collected before bookmark names are assigned, and menus are parsed before the
	''' documented controls so that GetMenu can find them. The collections are appended to, not
	''' cleared, except the two documented lists, which are recreated.
	''' </summary>
	Private Function Parse(ByVal XmlStr As String) As Integer
		'===== 05-09-2011
		Dim xDocForm As New XmlDocument
		Dim xNode As XmlNode
		Dim ppos$()
		Dim pobjControlDef As XmlControl
		Dim pcolMenuBars As Collection
		Dim pobjMenuBar As XmlControl
		Dim prctlMenu As XmlMenu
		Dim lngCollItem As Integer
		Dim lngItem As Integer 'Tabs item
		Dim pdefFormHtmlControlDef As FormHtmlControlDef
		Dim pstrItemBookmarkName$

		On Error GoTo L2

		' Parsing a copy makes the Form element the document root, which is why the next query
		' uses the relative path "Form".
		xDocForm.LoadXml(XmlStr)

		' A root that is not Form raises an error, and the L2 handler returns it as Parse's result
		' before any attribute is read.
		xNode = xDocForm.SelectSingleNode("Form")
		If xNode Is Nothing Then
			Err.Raise(-2147221502, "XmlForm.Parse", "Undefined source object tag")
		Else
			mintSourceObjectType = OBJECT_TYPE_FORM
			mstrType = "Form"
		End If

		mstrName = GetXmlAttributeValue(xNode.Attributes("Name"))
		mstrText = GetXmlAttributeValue(xNode.Attributes("Text"))
		' The title can also be stored as Caption. It is used when Text is missing or empty.
		If String.IsNullOrEmpty(mstrText) Then
			mstrText = GetXmlAttributeValue(xNode.Attributes("Caption"))
		End If
		mintHelpContextId = ToInteger(GetXmlAttributeValue(xNode.Attributes("HelpContextId")))
		mintNewHelpContextIdsCount = ToInteger(GetXmlAttributeValue(xNode.Attributes("NewHelpContextIdsCount")))
		mintHwnd = ToInteger(GetXmlAttributeValue(xNode.Attributes("HWND")))
		' The size is given as "width, height". After Split on ",", only exactly two parts are
		' accepted: "640, 480" sets 640 by 480, while "640" or "1,2,3" leaves the previous size.
		' AutoScaleBaseSize and ClientAreaOffset below follow the same rule, and
		' pstrItemBookmarkName serves as a scratch string.
		pstrItemBookmarkName = GetXmlAttributeValue(xNode.Attributes("WindowSize"))
		If Not String.IsNullOrEmpty(pstrItemBookmarkName) Then
			ppos = Split(pstrItemBookmarkName, ",")
			If UBound(ppos) = 1 Then
				mintWidth = ToInteger(ppos(0).Trim())
				mintHeight = ToInteger(ppos(1).Trim())
			End If
		End If
		pstrItemBookmarkName = GetXmlAttributeValue(xNode.Attributes("AutoScaleBaseSize"))
		If Not String.IsNullOrEmpty(pstrItemBookmarkName) Then
			ppos = Split(pstrItemBookmarkName, ",")
			If UBound(ppos) = 1 Then
				mintAutoScaleBaseWidth = ToInteger(ppos(0).Trim())
				mintAutoScaleBaseHeight = ToInteger(ppos(1).Trim())
			End If
		End If
		pstrItemBookmarkName = GetXmlAttributeValue(xNode.Attributes("ClientAreaOffset"))
		If Not String.IsNullOrEmpty(pstrItemBookmarkName) Then
			ppos = Split(pstrItemBookmarkName, ",")
			If UBound(ppos) = 1 Then
				mintClientAreaOffsetX = ToInteger(ppos(0).Trim())
				mintClientAreaOffsetY = ToInteger(ppos(1).Trim())
			End If
		End If
		mstrOriginalClassName = GetXmlAttributeValue(xNode.Attributes("OriginalClassName"))
		mfHasMap = ToBoolean(GetXmlAttributeValue(xNode.Attributes("HasMap")))
		mstrCharset = GetXmlAttributeValue(xNode.Attributes("Charset"))
		mstrDescription = GetXmlAttributeValue(xNode.Attributes("Description"))
		mstrLanguage = GetXmlAttributeValue(xNode.Attributes("Language"))
		mstrStylesheetFullPath = GetXmlAttributeValue(xNode.Attributes("Stylesheet"))
		mstrSourceProjectType = GetXmlAttributeValue(xNode.Attributes("SourceProjectType"))
		mstrSourceProjectName = GetXmlAttributeValue(xNode.Attributes("SourceProjectName"))
		' A prefix assigned before loading takes precedence over the one in the file.
		If String.IsNullOrEmpty(mstrNamePrefix) Then
			mstrNamePrefix = GetXmlAttributeValue(xNode.Attributes("NamePrefix"))
		End If
		pstrItemBookmarkName = GetXmlAttributeValue(xNode.Attributes("BorderStyle"))
		If Not String.IsNullOrEmpty(pstrItemBookmarkName) Then
			mintBorderStyle = ToInteger(pstrItemBookmarkName)
		Else
			mintBorderStyle = -1
		End If
		mstrGuiObjectSubType = GetXmlAttributeValue(xNode.Attributes("GUIObjectSubType"))

		' Menus and strips are read from direct children of Form. Each helper skips items that
		' fail to parse, have no name, or repeat a name already in the collection.
		Call ParseMenuCollection(xDocForm, "Menus", mcolMenus)
		Call ParseMenuCollection(xDocForm, "ContextMenus", mcolContextMenus)

		Call ParseControlsCollection(xDocForm, "ToolStrips", mcolToolStrips)
		Call ParseControlsCollection(xDocForm, "StatusStrips", mcolStatusStrips)
		Call ParseControlsCollection(xDocForm, "ToolBars", mcolToolBars)
		Call ParseControlsCollection(xDocForm, "StatusBars", mcolStatusBars)

		'--- parse controls
		xNode = xDocForm.SelectSingleNode("//" & mstrType & "/Controls")
		' Only direct child elements of Form/Controls become entries here. Nested elements travel
		' inside the OuterXml passed to XmlControl.Parse.
		If xNode IsNot Nothing Then
			Dim pNodes As XmlNodeList = xNode.SelectNodes("*")

			If pNodes IsNot Nothing Then
				If pNodes.Count > 0 Then
					For lngItem = 0 To pNodes.Count - 1
						xNode = pNodes.Item(lngItem)
						pobjControlDef = New XmlControl()
						' Offsets are taken as they were parsed from ClientAreaOffset, because
						' Adjust only runs after Parse has finished.
						pobjControlDef.FormOffset = New System.Drawing.Rectangle(ClientAreaOffsetX, ClientAreaOffsetY, 0, 0)
						pobjControlDef.Init(1, Me)

						' A nonzero result jumps to L1. This skips the remaining controls, the
						' bookmark assignment and both documented lists.
						lngCollItem = pobjControlDef.Parse(xNode.OuterXml)
						If lngCollItem <> 0 Then
							GoTo L1
						End If
						pstrItemBookmarkName = pobjControlDef.Name
						' A duplicate key raises error 457. The L2 handler appends "_" to
						' pstrItemBookmarkName and Resume retries this Add, so three controls
						' named "btn" are stored as "btn", "btn_" and "btn__".
						mcolControls.Add(pobjControlDef, pstrItemBookmarkName)
						If pobjControlDef.ControlType = "Label" Then
							_labels.Add(pobjControlDef)
						End If
					Next lngItem
				End If
			End If
		End If
		'--- end of parse controls

		'--- assign bookmark names to all controls
		pcolMenuBars = New Collection
		' A throwaway XmlControl is used only to run AssignControlsBookmarkNames over the
		' top-level controls. The menu-bar collection passed with it is discarded afterwards.
		pobjMenuBar = New XmlControl
		pobjMenuBar.AssignControlsBookmarkNames(mcolControls, pcolMenuBars)
		pcolMenuBars = Nothing
		'--- end of assign bookmark names to all controls

		mcolDocumentedControls = New Collection
		' Recreated on every Parse that gets this far, which drops the items from any earlier
		' load.
		mcolDocumentedMenus = New Collection

		'--- Load Documented commands and menu items
		xNode = xDocForm.SelectSingleNode("//" & mstrType & "/Documented/Menus")
		If xNode IsNot Nothing Then
			Dim pNodes As XmlNodeList = xNode.SelectNodes("*")
			If pNodes IsNot Nothing Then
				If pNodes.Count > 0 Then
					For lngItem = 0 To pNodes.Count - 1
						xNode = pNodes.Item(lngItem)
						pdefFormHtmlControlDef = New FormHtmlControlDef
						lngCollItem = pdefFormHtmlControlDef.ParseXML(xNode.OuterXml)
						If lngCollItem <> 0 Then
							GoTo L1
						End If
						pdefFormHtmlControlDef.FormName = Name
						pstrItemBookmarkName = pdefFormHtmlControlDef.BookmarkName
						' Keyed by bookmark name. Duplicates get the same "_" suffix through the
						' L2 handler, and a failed item stops Parse just as in the controls loop.
						mcolDocumentedMenus.Add(pdefFormHtmlControlDef, pstrItemBookmarkName)
					Next lngItem 'doc menu item
				End If
			End If
		End If

		' Unlike the documented menus, a failed item here only ends this loop.
		xNode = xDocForm.SelectSingleNode("//" & mstrType & "/Documented/Controls")
		If xNode IsNot Nothing Then
			Dim pNodes As XmlNodeList = xNode.SelectNodes("*")
			If pNodes IsNot Nothing Then
				If pNodes.Count > 0 Then
					For lngItem = 0 To pNodes.Count - 1
						xNode = pNodes.Item(lngItem)
						pdefFormHtmlControlDef = New FormHtmlControlDef
						lngCollItem = pdefFormHtmlControlDef.ParseXML(xNode.OuterXml)
						If lngCollItem <> 0 Then
							Exit For
						End If
						pdefFormHtmlControlDef.FormName = Name
						' Items that are marked as menus, and items whose bookmark name matches a
						' parsed menu's NameNormalized through GetMenu, are flagged as menus.
						' Every item is offered to mcolDocumentedControls under its bookmark name.
						If pdefFormHtmlControlDef.IsMenu Then
							AddDocumentedControl(pdefFormHtmlControlDef, pdefFormHtmlControlDef.BookmarkName)
						Else
							prctlMenu = GetMenu(pdefFormHtmlControlDef.BookmarkName)
							If prctlMenu IsNot Nothing Then
								pdefFormHtmlControlDef.IsMenu = True
								AddDocumentedControl(pdefFormHtmlControlDef, pdefFormHtmlControlDef.BookmarkName)
							End If
							' AddDocumentedControl ignores an Add whose key already exists. An
							' item added just above, or any later item with the same bookmark
							' name, is therefore not stored a second time.
							AddDocumentedControl(pdefFormHtmlControlDef, pdefFormHtmlControlDef.BookmarkName)
							prctlMenu = Nothing
						End If
					Next lngItem 'doc control item
				End If
			End If
		End If
		'--- end of load controls

L1:	'exit function
		Exit Function

' Error 457 is the Collection duplicate-key error. Appending "_" and calling Resume retries the
' failing Add with a new key. Any other error becomes Parse's return value and ends parsing.
L2:	If Err.Number = 457 Then
			pstrItemBookmarkName = pstrItemBookmarkName & "_"
			Resume
		Else
			Parse = Err.Number
			Resume L1
		End If
		Resume

	End Function

	''' <summary>
	''' Errors from Add, such as an existing key, are ignored, so the first item stored under a
	''' bookmark name is the one kept.
	''' </summary>
	Private Sub AddDocumentedControl(ByRef robj As FormHtmlControlDef, vstrBmkName As String)
		On Error Resume Next
		mcolDocumentedControls.Add(robj, vstrBmkName)
	End Sub

	''' <summary>
	''' Serializes the form as indented UTF-8 XML into memory and reloads the text into a new
	''' XmlDocument after CorrectXml. The element order is fixed: form attributes, ToolStrips,
	''' ToolBars, Menus, ContextMenus, Body with Controls, StatusStrips, StatusBars. Empty
	''' collections produce no element, except Body, which is always written. Documented menus and
	''' controls are not written.
	''' </summary>
	Friend Function XmlDocument() As XmlDocument
		Dim pstrm As New MemoryStream
		Dim xdoc As XmlDocument
		Dim pxmlwrt As New XmlTextWriter(pstrm, System.Text.Encoding.UTF8)
		Dim ctlCtrl As XmlControl
		Dim itmMenu As XmlMenu
		Dim itmContextMenu As XmlMenu
		Dim itmToolStrip As XmlControl
		Dim itmStatusStrip As XmlControl
		Dim itmToolBar As XmlControl
		Dim itmStatusBar As XmlControl

		With pxmlwrt
			.Formatting = Formatting.Indented
			.Indentation = 2

			.WriteStartDocument()
			.WriteStartElement(mstrType)
			.WriteAttributeString("Name", Name4Xml)
			.WriteAttributeString("Text", ProcessSpecialChars.ReplaceSpecialChars(mstrText))
			' Optional attributes are written only when set. AutoScaleBaseSize needs a positive
			' width, HelpContextId and HWND must be nonzero, NewHelpContextIdsCount must be
			' positive, and strings must be non-empty.
			If mintAutoScaleBaseWidth > 0 Then
				.WriteAttributeString("AutoScaleBaseSize", mintAutoScaleBaseWidth & ", " & mintAutoScaleBaseHeight)
			End If
			' WindowSize, ClientAreaOffset and BorderStyle are always written. The sizes use the
			' same "a, b" form that Parse splits, so 640 by 480 is written as "640, 480", and
			' BorderStyle may be -1.
			.WriteAttributeString("WindowSize", mintWidth & ", " & mintHeight)
			.WriteAttributeString("ClientAreaOffset", mintClientAreaOffsetX & ", " & mintClientAreaOffsetY)
			.WriteAttributeString("BorderStyle", mintBorderStyle)
			If mfHasMap Then
				.WriteAttributeString("HasMap", "True")
			End If
			If Not String.IsNullOrEmpty(mstrCharset) Then
				.WriteAttributeString("Charset", mstrCharset)
			End If
			If Not String.IsNullOrEmpty(mstrDescription) Then
				.WriteAttributeString("Description", ProcessSpecialChars.ReplaceSpecialChars(mstrDescription))
			End If
			If Not String.IsNullOrEmpty(mstrLanguage) Then
				.WriteAttributeString("Language", mstrLanguage)
			End If
			If Not String.IsNullOrEmpty(mstrStylesheetFullPath) Then
				.WriteAttributeString("Stylesheet", System.IO.Path.GetFileName(mstrStylesheetFullPath))
			End If
			If Not String.IsNullOrEmpty(mstrNamePrefix) Then
				.WriteAttributeString("NamePrefix", mstrNamePrefix)
			End If
			If Not String.IsNullOrEmpty(mstrPicFullPath) Then
				' Paths are reduced to file names. The picture is written relative to
				' AppSettings.PictureFolderName, and the HTML file and stylesheet are written
				' without folders.
				.WriteAttributeString("PicFileName", System.IO.Path.Combine(AppSettings.PictureFolderName, System.IO.Path.GetFileName(mstrPicFullPath)))
			End If
			If Not String.IsNullOrEmpty(mstrHtmlFullPath) Then
				.WriteAttributeString("HtmlFileName", System.IO.Path.GetFileName(mstrHtmlFullPath))
			End If
			If mintHelpContextId <> 0 Then
				.WriteAttributeString("HelpContextId", mintHelpContextId)
			End If
			If mintNewHelpContextIdsCount > 0 Then
				.WriteAttributeString("NewHelpContextIdsCount", mintNewHelpContextIdsCount)
			End If
			If Not String.IsNullOrEmpty(mstrSourceProjectType) Then
				.WriteAttributeString("SourceProjectType", mstrSourceProjectType)
			End If
			If Not String.IsNullOrEmpty(mstrSourceProjectName) Then
				.WriteAttributeString("SourceProjectName", mstrSourceProjectName)
			End If
			If Not String.IsNullOrEmpty(mstrOriginalClassName) Then
				.WriteAttributeString("OriginalClassName", ProcessSpecialChars.ReplaceSpecialChars(mstrOriginalClassName))
			End If
			If Not String.IsNullOrEmpty(mstrGuiObjectSubType) Then
				.WriteAttributeString("GUIObjectSubType", mstrGuiObjectSubType)
			End If
			If mintHwnd <> 0 Then
				.WriteAttributeString("HWND", mintHwnd)
			End If

			If mcolToolStrips.Count > 0 Then
				.WriteStartElement("ToolStrips")
				For Each itmToolStrip In mcolToolStrips
					itmToolStrip.AddXML(pxmlwrt)
				Next
				.WriteEndElement()
			End If

			If mcolToolBars.Count > 0 Then
				.WriteStartElement("ToolBars")
				For Each itmToolBar In mcolToolBars
					itmToolBar.AddXML(pxmlwrt)
				Next
				.WriteEndElement()
			End If

			If mcolMenus.Count > 0 Then
				.WriteStartElement("Menus")
				For Each itmMenu In mcolMenus
					itmMenu.AddXML(pxmlwrt)
				Next
				.WriteEndElement()
			End If

			If mcolContextMenus.Count > 0 Then
				.WriteStartElement("ContextMenus")
				For Each itmContextMenu In mcolContextMenus
					itmContextMenu.AddXML(pxmlwrt)
				Next
				.WriteEndElement()
			End If

			' Top-level controls are nested under Body, and each writes itself through AddXML.
			.WriteStartElement("Body")
			If mcolControls.Count > 0 Then
				.WriteStartElement("Controls")
				For Each ctlCtrl In mcolControls
					ctlCtrl.AddXML(pxmlwrt)
				Next ctlCtrl
				.WriteEndElement()
			End If
			.WriteEndElement() 'Body

			If mcolStatusStrips.Count > 0 Then
				.WriteStartElement("StatusStrips")
				For Each itmStatusStrip In mcolStatusStrips
					itmStatusStrip.AddXML(pxmlwrt)
				Next
				.WriteEndElement()
			End If

			If mcolStatusBars.Count > 0 Then
				.WriteStartElement("StatusBars")
				For Each itmStatusBar In mcolStatusBars
					itmStatusBar.AddXML(pxmlwrt)
				Next
				.WriteEndElement()
			End If

			.WriteEndElement() 'Form
			.WriteEndDocument()
			.Flush()

		End With

		' Rewinds the stream so the reader starts at the first byte written.
		pstrm.Position = 0
		xdoc = New XmlDocument
		Using srmWriter As New StreamReader(pstrm, System.Text.Encoding.UTF8)
			Dim XMLSTr As String = srmWriter.ReadToEnd()
			XMLSTr = CorrectXml(XMLSTr)
			xdoc.LoadXml(XMLSTr)    ' Load Xml from buffer
		End Using
		Return xdoc

	End Function

	''' <summary>
	''' Default indexer for three form values by name: "Name", "Caption" and "HelpContextId". Any
	''' other key returns Nothing. A Nothing key makes ToString fail, and the handler turns that
	''' into Nothing as well.
	''' </summary>
	Default Friend ReadOnly Property Properties(ByVal vvarIdx As Object) As Object
		Get
			On Error GoTo L1
			Select Case vvarIdx.ToString()
				Case "Name"
					Properties = mstrName
				Case "Caption"
					Properties = mstrText
				Case "HelpContextId"
					Properties = mintHelpContextId
			End Select
L0:
			Exit Property
L1:
			Resume L0
		End Get
	End Property

	''' <summary>
	''' A stable insertion sort by TabIndex into a new collection. Each control goes before the
	''' first already placed control with a larger TabIndex, or else at the end. TabIndex 2, 0, 1
	''' builds [2], then [0, 2], then [0, 1, 2], and equal values keep their parse order. Children
	''' are sorted by their own SortControlsUsingTabIndex. An error other than a duplicate key
	''' leaves mcolControls unchanged.
	''' </summary>
	Public Sub SortControlsUsingTabIndex()
		Dim pcolNewColl As New Collection
		Dim pctl As XmlControl
		Dim pctlControl As XmlControl
		Dim pfInserted As Boolean
		Dim plngItem As Integer
		Dim pstrKey As String

		On Error GoTo L1

		For Each pctl In mcolControls
			pstrKey = pctl.Name
			If pcolNewColl.Count = 0 Then
				pcolNewColl.Add(pctl, pstrKey)
			Else
				pfInserted = False
				For plngItem = 1 To pcolNewColl.Count
					pctlControl = pcolNewColl(plngItem)
					If pctlControl.TabIndex > pctl.TabIndex Then
						' The third argument of Collection.Add inserts the item before that
						' 1-based position.
						pcolNewColl.Add(pctl, pstrKey, plngItem)
						pfInserted = True
						Exit For
					End If
				Next plngItem
				If Not pfInserted Then
					pcolNewColl.Add(pctl, pstrKey)
				End If
			End If

			If pctl.Controls.Count > 0 Then
				pctl.SortControlsUsingTabIndex()            'Recursion
			End If
		Next pctl

		mcolControls = pcolNewColl

L0:
		Exit Sub

L1:
		' A duplicate name raises 457, so "_" is appended and the Add is retried, as in Parse.
		If Err.Number = 457 Then
			pstrKey = pstrKey & "_"
			Resume
		End If
		Resume L0

	End Sub

	Friend Property hWnd() As Integer
		Get
			Return mintHwnd
		End Get
		Set(ByVal Value As Integer)
			mintHwnd = Value
		End Set
	End Property

	Friend ReadOnly Property IsForm() As Boolean
		Get
			Return True
		End Get
	End Property

	Friend ReadOnly Property ClassName() As String
		Get
			Return mstrType
		End Get
	End Property

	Friend Property GUIObjectSubType() As String
		Get
			Return mstrGuiObjectSubType
		End Get
		Set(ByVal Value As String)
			mstrGuiObjectSubType = Value
		End Set
	End Property

	''' <summary>
	''' Depth-first search by NameNormalized, starting at the top-level controls or at rctl's
	''' children. It returns the first match, or Nothing. A control's children are searched only
	''' when its own name does not match. vstrName is compared exactly as given, so it must already
	''' be normalized.
	''' </summary>
	Public Function GetControl(vstrName As String, _
			Optional ByRef rctl As XmlControl = Nothing) As XmlControl
		Dim pctlControl As XmlControl = Nothing
		Dim pcol As Collection
		Dim pctl As XmlControl

		On Error GoTo L0

		If rctl Is Nothing Then
			pcol = mcolControls
		Else
			pcol = rctl.Controls
		End If
		For Each pctl In pcol
			If pctl.NameNormalized = vstrName Then
				pctlControl = pctl
				Exit For
			ElseIf pctl.Controls.Count > 0 Then
				pctlControl = GetControl(vstrName, pctl)
				If pctlControl IsNot Nothing Then
					Exit For
				End If
			End If
		Next pctl

L0:
		Return pctlControl
	End Function

	''' <summary>
	''' Same search as GetControl, but over the main menu tree, starting at mcolMenus or at rctl's
	''' submenus. Context menus are not searched.
	''' </summary>
	Public Function GetMenu(vstrName As String, _
			Optional ByRef rctl As XmlMenu = Nothing) As XmlMenu
		Dim prctlMenu As XmlMenu = Nothing
		Dim pcol As Collection
		Dim pmnu As XmlMenu

		On Error GoTo L0

		If rctl Is Nothing Then
			pcol = mcolMenus
		Else
			pcol = rctl.Controls
		End If

		For Each pmnu In pcol
			If pmnu.NameNormalized = vstrName Then
				prctlMenu = pmnu
				Exit For
			ElseIf pmnu.Controls.Count > 0 Then
				prctlMenu = GetMenu(vstrName, pmnu)
				If prctlMenu IsNot Nothing Then
					Exit For
				End If
			End If
		Next pmnu

L0:
		Return prctlMenu

	End Function

	''' <summary>
	''' Reads the direct children of Form/colName into col as XmlMenu items, each initialised with
	''' this form before parsing. An item is kept when its Parse returns 0 and its name is non-empty
	''' and not yet a key. Duplicates are dropped rather than renamed as in Parse. A missing
	''' document, collection or section leaves col unchanged.
	''' </summary>
	Private Sub ParseMenuCollection(ByVal xDocForm As XmlDocument, _
			ByVal colName As String, ByRef col As Collection)
		Dim xNode As XmlNode
		Dim lngItem As Integer
		Dim robjMenu As XmlMenu
		Dim plngSubmenuItem As Integer
		Dim pNodes As XmlNodeList
		Dim pstrKey As String

		If xDocForm Is Nothing Then Return
		If col Is Nothing Then Return

		' Relies on Parse having set mstrType before this call.
		xNode = xDocForm.SelectSingleNode("//" & mstrType & "/" & colName)
		If xNode IsNot Nothing Then
			pNodes = xNode.SelectNodes("*")
			If pNodes IsNot Nothing Then
				If pNodes.Count > 0 Then
					Dim pNode As XmlNode
					For lngItem = 0 To pNodes.Count - 1
						pNode = pNodes.Item(lngItem)
						robjMenu = New XmlMenu
						robjMenu.Init(Me)
						plngSubmenuItem = robjMenu.Parse(pNode.OuterXml)
						If plngSubmenuItem = 0 Then
							pstrKey = robjMenu.Name
							If Not String.IsNullOrEmpty(pstrKey) AndAlso Not col.Contains(pstrKey) Then
								col.Add(robjMenu, pstrKey)
							End If
						End If
					Next lngItem 'submenu item
				End If
			End If
		End If

	End Sub

	''' <summary>
	''' Same as ParseMenuCollection, but for XmlControl items, which also receive the current
	''' client-area offsets before parsing.
	''' </summary>
	Private Sub ParseControlsCollection(ByVal xdocform As XmlDocument, _
			ByVal colName As String, ByRef col As Collection)
		Dim xNode As XmlNode
		Dim lngItem As Integer
		Dim pctlControl As XmlControl
		Dim plngSubmenuItem As Integer
		Dim pNodes As XmlNodeList
		Dim pstrKey As String

		If xdocform Is Nothing Then Return
		If col Is Nothing Then Return

		xNode = xdocform.SelectSingleNode("//" & mstrType & "/" & colName)
		If xNode IsNot Nothing Then
			pNodes = xNode.SelectNodes("*")
			If pNodes IsNot Nothing Then
				If pNodes.Count > 0 Then
					Dim pNode As XmlNode
					For lngItem = 0 To pNodes.Count - 1
						pNode = pNodes.Item(lngItem)
						pctlControl = New XmlControl
						pctlControl.FormOffset = New System.Drawing.Rectangle(ClientAreaOffsetX, ClientAreaOffsetY, 0, 0)
						pctlControl.Init(1, Me)
						plngSubmenuItem = pctlControl.Parse(pNode.OuterXml)
						If plngSubmenuItem = 0 Then
							pstrKey = pctlControl.Name
							If Not String.IsNullOrEmpty(pstrKey) AndAlso Not col.Contains(pstrKey) Then
								col.Add(pctlControl, pstrKey)
							End If
						End If
					Next lngItem
				End If
			End If
		End If

	End Sub

	''' <summary>
	''' Fills zero client-area offsets from system metrics and derives the help folder and the
	''' component HTML file name. It then repositions tab pages for the PROJECT_TYPE_VB_NET,
	''' PROJECT_TYPE_CS, PROJECT_TYPE_JS and PROJECT_TYPE_CPP project types. After that, it assigns
	''' picture paths and tab offsets through AdjustControl. Finally, it escapes special characters
	''' in the control captions. Each pass covers all top-level controls before the next pass
	''' begins.
	''' </summary>
	Private Sub Adjust()
		Dim pctlControl As XmlControl
		Dim pdefControl As XmlControl
		Dim pcolLocationShifts As New Collection

		' Only a zero offset is replaced, so a nonzero ClientAreaOffset from the file is kept.
		' FormClientAreaOffsetY reads Menus, which Parse has already filled.
		If ClientAreaOffsetX = 0 Then
			ClientAreaOffsetX = FormClientAreaOffsetX()
		End If
		If ClientAreaOffsetY = 0 Then
			ClientAreaOffsetY = FormClientAreaOffsetY()
		End If

		' 07.09.2011
		mstrFolderForGeneratedHelp = System.IO.Path.GetDirectoryName(mstrHtmlFullPath)
		' Falls back to the picture's folder when the HTML path has no folder.
		If Len(mstrFolderForGeneratedHelp) = 0 Then
			mstrFolderForGeneratedHelp = System.IO.Path.GetDirectoryName(mstrPicFullPath)
		End If

		' Without an HTML name, the picture name is used: "C:\shots\main.png" gives "main.htm".
		' AdjustControl uses the base name of this value as the prefix of component picture names.
		mstrCompHtmlFileName = System.IO.Path.GetFileName(mstrHtmlFullPath)
		If Len(mstrCompHtmlFileName) = 0 Then
			mstrCompHtmlFileName = System.IO.Path.GetFileNameWithoutExtension(mstrPicFullPath) & ".htm"
		End If

		' This pass runs before AdjustControl, which reads the recalculated positions.
		For Each pctlControl In Controls
			Select Case SourceProjectType
				Case PROJECT_TYPE_VB_NET, PROJECT_TYPE_CS, PROJECT_TYPE_JS, PROJECT_TYPE_CPP
					RecalcVSNetPageControlAttributes(pctlControl)
			End Select
		Next pctlControl

		For Each pctlControl In Controls
			AdjustControl(1, pctlControl, pcolLocationShifts)
		Next pctlControl

		' Escaping comes last, after all positioning, and covers the whole tree.
		For Each pdefControl In Controls
			ReplaceSpecialCharsInControlDef(pdefControl)
		Next pdefControl

	End Sub

	''' <summary>
	''' Replaces special characters in this control's Caption, then recursively in the captions of
	''' all its descendants.
	''' </summary>
	Private Sub ReplaceSpecialCharsInControlDef(ByRef rctl As XmlControl)
		Dim pctlCtrl As XmlControl

		rctl.Caption = ProcessSpecialChars.ReplaceSpecialChars(rctl.Caption)
		For Each pctlCtrl In rctl.Controls
			Call ReplaceSpecialCharsInControlDef(pctlCtrl)
		Next pctlCtrl

	End Sub

	''' <summary>
	''' For each child: a TabPage takes the bounds of its parent, and its former Left and Top are
	''' added to its descendants. Any other child is searched recursively for TabPages. Example:
	''' with a tab control at (10, 20) sized 300 by 200 and a page at (4, 22), the page becomes (10,
	''' 20, 300, 200) and a button inside at (5, 5) moves to (9, 27). Errors end the walk silently.
	''' </summary>
	Private Sub RecalcVSNetPageControlAttributes(ByRef rxmlCtl As XmlControl)
		Dim pctlControl As XmlControl
		Dim pctlTabPage As XmlControl
		Dim plngTabPageTop As Integer
		Dim plngTabPageLeft As Integer

		On Error GoTo L1

		For Each pctlControl In rxmlCtl.Controls
			If pctlControl.ClassName = "TabPage" Then
				pctlTabPage = pctlControl.Parent

				plngTabPageLeft = pctlControl.Left
				plngTabPageTop = pctlControl.Top

				pctlControl.Top = pctlTabPage.Top
				pctlControl.Left = pctlTabPage.Left
				pctlControl.Width = pctlTabPage.Width
				pctlControl.Height = pctlTabPage.Height
				Call RecalcVSNetPageChildrenControlsAttributes(pctlControl, plngTabPageLeft, plngTabPageTop)
			Else
				RecalcVSNetPageControlAttributes(pctlControl)
			End If
		Next pctlControl

L0:
		Exit Sub

L1:
		Resume L0

	End Sub

	''' <summary>
	''' Shifts every non-TabPage descendant by the enclosing page's offset and passes the same
	''' offset down, so deeper levels get the same shift rather than an accumulated one. A nested
	''' TabPage takes its parent's bounds, and its own former position becomes the offset for its
	''' subtree.
	''' </summary>
	Private Sub RecalcVSNetPageChildrenControlsAttributes(ByRef rxmlCtl As XmlControl, vlngTabPageLeft As Integer, vlngTabPageTop As Integer)
		Dim pctlControl As XmlControl
		Dim pctlTabPage As XmlControl
		Dim plngTabPageTop As Integer
		Dim plngTabPageLeft As Integer

		On Error GoTo L1

		For Each pctlControl In rxmlCtl.Controls
			If pctlControl.ClassName <> "TabPage" Then
				pctlControl.Left += vlngTabPageLeft
				pctlControl.Top += vlngTabPageTop
				RecalcVSNetPageChildrenControlsAttributes(pctlControl, vlngTabPageLeft, vlngTabPageTop)
			Else
				plngTabPageLeft = pctlControl.Left
				plngTabPageTop = pctlControl.Top

				pctlTabPage = pctlControl.Parent
				pctlControl.Top = pctlTabPage.Top
				pctlControl.Left = pctlTabPage.Left
				pctlControl.Width = pctlTabPage.Width
				pctlControl.Height = pctlTabPage.Height
				Call RecalcVSNetPageChildrenControlsAttributes(pctlControl, plngTabPageLeft, plngTabPageTop)
			End If
		Next pctlControl

L0:
		Exit Sub

L1:
		Resume L0

	End Sub

	''' <summary>
	''' Gives container controls and tab pages picture paths in AppSettings.PictureFolder and
	''' corrects tab-page offsets for nesting. Other classes are left untouched. rcolLocationShifts
	''' is a stack of Left, Top pairs for the enclosing containers and tab controls. Each pair is
	''' pushed before descending and popped afterwards, so the last two items always belong to the
	''' nearest enclosing one.
	''' </summary>
	Private Sub AdjustControl(lngLevel As Integer, ByRef rxmlCtl As XmlControl, ByRef rcolLocationShifts As Collection)
		Dim pctlControl As XmlControl
		Dim pdefControl As XmlControl
		Dim plngCollItem As Integer
		Dim pstrExtension$ = ".png"
		Dim pstrTmp$
		Dim pstrFileName$
		Dim pstrPicFullPath$

		On Error GoTo L25

		plngCollItem = 0

		lngLevel += 1


		' Picture names are built from the component HTML base name and the control name, always
		' with ".png".
		pstrTmp = System.IO.Path.GetFileNameWithoutExtension(mstrCompHtmlFileName)

		pstrFileName = GetComponentFileName(pstrTmp, rxmlCtl.Name, "") & pstrExtension
		pstrPicFullPath = IO.Path.Combine(AppSettings.PictureFolder, pstrFileName)

		' The container classes listed here get their own picture and push their position before
		' recursing into their children.
		Select Case rxmlCtl.ClassName
			Case "Toolbar", "GroupBox", "Frame", _
					"PictureBox", "Panel", "DataGridView", "TableLayoutPanel", "ToolStrip", _
					"FlowLayoutPanel", "SplitterPanel", "SplitContainer", "StatusStrip", _
					"ToolStripContainer", "ToolStripContentPanel" 'Container

				rxmlCtl.PicFullPath = pstrPicFullPath

				'* 28-12-18
				rcolLocationShifts.Add(rxmlCtl.Left)
				rcolLocationShifts.Add(rxmlCtl.Top)

				For Each pctlControl In rxmlCtl.Controls
					AdjustControl(lngLevel + 1, pctlControl, rcolLocationShifts)
				Next pctlControl

				' * 28-12-18
				rcolLocationShifts.Remove(rcolLocationShifts.Count)
				' Pops the pair pushed above, which keeps the stack balanced for the next sibling.
				rcolLocationShifts.Remove(rcolLocationShifts.Count)

			' Each tab page gets its own picture and the tab control's bounds. Its children are
			' then adjusted with the tab control's position on the stack.
			Case "TabControl"
				'* 28-12-18
				rcolLocationShifts.Add(rxmlCtl.Left)
				rcolLocationShifts.Add(rxmlCtl.Top)

				plngCollItem = 0
				For Each pctlControl In rxmlCtl.Controls
					pstrFileName = GetComponentFileName(pstrTmp, pctlControl.Name, "") & pstrExtension
					pstrPicFullPath = IO.Path.Combine(AppSettings.PictureFolder, pstrFileName)
					pctlControl.PicFullPath = pstrPicFullPath
					pctlControl.Left = rxmlCtl.Left
					pctlControl.Top = rxmlCtl.Top
					pctlControl.Width = rxmlCtl.Width
					pctlControl.Height = rxmlCtl.Height
					' With more than two items, items Count-3 and Count-2 of the 1-based
					' collection are the Left and Top of the container enclosing this tab control.
					' Example: a GroupBox at (50, 60) holding a TabControl at (8, 16) gives [50,
					' 60, 8, 16], so each page's TabLeft gains 50 and its TabTop gains 60.
					If rcolLocationShifts.Count > 2 Then
						pctlControl.TabLeft += CInt(rcolLocationShifts(rcolLocationShifts.Count - 3))
						pctlControl.TabTop += CInt(rcolLocationShifts(rcolLocationShifts.Count - 2))
					End If

					For Each pdefControl In pctlControl.Controls
						AdjustControl(lngLevel + 2, pdefControl, rcolLocationShifts)
					Next pdefControl
					plngCollItem += 1

				Next pctlControl

				'* 28-12-18
				rcolLocationShifts.Remove(rcolLocationShifts.Count)
				rcolLocationShifts.Remove(rcolLocationShifts.Count)
		End Select

L24:	Exit Sub

' Any error ends the call for this control silently, and the caller still processes its siblings.
L25:	Resume L24

	End Sub

	''' <summary>
	''' Horizontal client-area offset: the system border width times BORDER_WIDTH_MULTIPLIER when
	''' BorderStyle is positive, otherwise 0. The 0 case includes the -1 that Parse stores when the
	''' attribute is absent.
	''' </summary>
	Private Function FormClientAreaOffsetX() As Integer
		Dim pobjNCM As New hgutils.CNonClientMetrics

		pobjNCM.SearchMetrics()
		If BorderStyle > 0 Then
			FormClientAreaOffsetX = pobjNCM.BorderWidth * BORDER_WIDTH_MULTIPLIER
		Else
			FormClientAreaOffsetX = 0
		End If
	End Function

	''' <summary>
	''' Vertical offset: the non-client height that hgutils reports for the border style. For a
	''' positive BorderStyle it adds the scaled border width, and it adds the menu height when the
	''' form has main menus.
	''' </summary>
	Private Function FormClientAreaOffsetY() As Integer
		Dim pobjNCM As New hgutils.CNonClientMetrics

		pobjNCM.SearchMetrics()
		FormClientAreaOffsetY = pobjNCM.GetFormNCM(BorderStyle)
		If BorderStyle > 0 Then
			FormClientAreaOffsetY += pobjNCM.BorderWidth * BORDER_WIDTH_MULTIPLIER
		End If

		If Menus.Count > 0 Then
			FormClientAreaOffsetY += pobjNCM.HeightMenus
		End If
	End Function

End Class
