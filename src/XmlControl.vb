' Models one control of a form read from XML and writes it back as XML. Parse loads one element's
' attributes and builds a child XmlControl for each element under its Controls or
' ToolStripControls node, keyed by name, with labels also kept in a separate list. Caption,
' Bookmark and Description fall back to other data, including a label found beside the control
' among its siblings. Hotspot rectangles are built from the parent chain's client-area offset.
' Init must run before Parse so a control knows its parent, and Terminate cuts the links through
' the tree recursively.
#If VBA_IS_LATE_BINDING Then
#Else
Imports VB = Microsoft.VisualBasic
#End If
Imports System.Drawing
Imports System.Xml
''' <summary>
''' Each instance is one node of a control tree whose root parent is an XmlForm, and whose other
''' parents are XmlControl objects.
''' </summary>
Public Class XmlControl
    Private Const mcstrModuleName As String = "XmlControl"
    ''' <summary>
    ''' Child controls keyed by Name. Collection.Add raises an error on a duplicate key, so sibling
    ''' names must be unique for Parse to succeed.
    ''' </summary>
    Private mcolControls As New Collection
    ''' <summary>
    ''' Children whose ControlType is "Label". Sibling input controls search this list through their
    ''' parent in GetAssociatedLabel.
    ''' </summary>
    Private _labels As New List(Of XmlControl)
    ''' <summary>
    ''' Cached result of GetAssociatedLabel. A Nothing result is cached as well, because the flag
    ''' below is set even when no label matches.
    ''' </summary>
    Private _associatedLabel As XmlControl
    ''' <summary>
    ''' Set at the end of GetAssociatedLabel. If the search throws before that point, the flag stays
    ''' False and the next AssociatedLabel read searches again.
    ''' </summary>
    Private _searchOfAssociatedLabelIsExecuted As Boolean
    '--- True when the caption was taken from the associated label
    Private _viaLabel As Boolean
    ''' <summary>
    ''' Makes Terminate run only once per object.
    ''' </summary>
    Private mfTerminated As Boolean
    ''' <summary>
    ''' Either an XmlForm or an XmlControl, set by Init. The offset, label and hotspot code branches
    ''' on which of the two it is.
    ''' </summary>
    Private mobjParent As Object
    ''' <summary>
    ''' Init sets this first, then Parse replaces it with the converted Level attribute.
    ''' </summary>
    Private mintLevel As Integer
    ''' <summary>
    ''' Full XML element name, including any prefix. It is the element written by AddXML, the base
    ''' of Parse's XPath query, the fallback for ClassName and the value tested by IsTabPage,
    ''' IsTabControl and IsSubFormOrSubReport.
    ''' </summary>
    Private mstrTagName As String
    Private mstrClassName As String
    Private mstrOriginalClassName As String
    Private mstrControlType As String
    Private mstrName As String
    Private mstrHtmlBookMarkName As String
    Private mstrCaption As String
    Private mstrDescription As String
    Private mintWidth As Integer
    Private mintHeight As Integer
    Private mintTop As Integer
    Private mintLeft As Integer
    Private mintTabIndex As Integer
    Private mfVisible As Boolean
    Private mintHandle As Integer
    Private mintIndex As Integer
    Private mintHelpContextId As Integer
    Private mstrControlSectionName As String
    Private mstrParentControlName As String 'only used when dealing with custom controls in .Net
    Private mfHasCaption As Boolean
    Private mintTabLeft As Integer 'only used when the control is a tab page in a tabControl
    Private mintTabTop As Integer 'only used when the control is a tab page in a tabControl
    Private mintTabWidth As Integer 'only used when the control is a tab page in a tabControl
    Private mintTabHeight As Integer 'only used when the control is a tab page in a tabControl
    ''' <summary>
    ''' Set to -1 by Parse when the TabPageIndex attribute is absent. AddXML writes the attribute
    ''' only when the value is above -1.
    ''' </summary>
    Private mintTabPageIndex As Integer 'only used when the control is a tab control
    Private mstrPicFullPath As String
    ''' <summary>
    ''' Parse builds a child's offsets by adding this control's Left and Top to its own offsets.
    ''' This makes positions cumulative down the tree, with width and height left at 0.
    ''' </summary>
    Private mFormOffset As Rectangle
    Private mFormClientOffset As Rectangle
    Private mstrBookmark As String
    Private mstrAccessibleName As String
    Private mstrAccessibleDescription As String
    '--- offset of the form to which this control belongs
    Friend Property FormOffset As Rectangle
        Get
            Return mFormOffset
        End Get
        Set(ByVal value As Rectangle)
            mFormOffset = value
        End Set
    End Property
    Friend Property FormClientOffset As Rectangle
        Get
            Return mFormClientOffset
        End Get
        Set(ByVal value As Rectangle)
            mFormClientOffset = value
        End Set
    End Property
    Friend Property Level() As Integer
        Get
            Level = mintLevel
        End Get
        Set(ByVal vintLevel As Integer)
            mintLevel = vintLevel
        End Set
    End Property
    Friend Property ControlType() As String
        Get
            ControlType = mstrControlType
        End Get
        Set(ByVal vstrControlType As String)
            mstrControlType = vstrControlType
            ' The tag name takes the control type only when it has no value yet, so a tag read by
            ' Parse is kept.
            If String.IsNullOrEmpty(mstrTagName) Then mstrTagName = vstrControlType
        End Set
    End Property
    Friend Property Name() As String
        Get
            Name = mstrName
        End Get
        Set(ByVal vstrName As String)
            mstrName = vstrName
        End Set
    End Property
    '--- property used when writing xml data. This is
    '--- required for characters not natively supported by Xml
    Friend ReadOnly Property Name4Xml() As String
        Get
            ' Escapes the raw stored name. It does not apply the normalisation used by
            ' NameNormalized.
            Name4Xml = ProcessSpecialChars.ReplaceSpecialChars(mstrName)
        End Get
    End Property
    Friend ReadOnly Property NameNormalized() As String
        Get
            NameNormalized = HelpGenUtils.NormalizeText(mstrName)
        End Get
    End Property
    ''' <summary>
    ''' Resolves the caption through an ordered fallback: the trimmed stored caption, then the
    ''' accessible name, then the associated label's caption, then a name split by ParseName. One
    ''' trailing colon is dropped from the result.
    ''' </summary>
    Friend Property Caption() As String
        Get
            Dim strCaption As String = String.Empty


            If Not String.IsNullOrEmpty(mstrCaption) Then
                ' Trimming first means a caption of only spaces counts as empty and falls through
                ' to the next source.
                strCaption = Trim(mstrCaption)
            End If

            If String.IsNullOrEmpty(strCaption) Then strCaption = mstrAccessibleName
            If String.IsNullOrEmpty(strCaption) Then
                ' Reading AssociatedLabel here can trigger the one-time label search. That search
                ' needs the parent's Labels and Controls to be fully populated.
                strCaption = GetAssociatedLabelCaption()
                If String.IsNullOrEmpty(strCaption) = False Then _viaLabel = True
            End If

            If String.IsNullOrEmpty(strCaption) Then strCaption = ParseName()

            If Not String.IsNullOrEmpty(strCaption) Then
                ' A caption that is a lone ":" is kept. "Name:" becomes "Name".
                If strCaption.Length > 1 Then
                    If strCaption.EndsWith(":") Then strCaption = strCaption.Substring(0, strCaption.Length - 1)
                End If
            End If
            Caption = strCaption
        End Get
        Set(ByVal vstrCaption As String)
            mstrCaption = vstrCaption
            ' An empty value does not clear mfHasCaption. The flag can only be turned off through
            ' HasCaption.
            If String.IsNullOrEmpty(vstrCaption) = False Then mfHasCaption = True
        End Set
    End Property
    ''' <summary>
    ''' Derives a caption from Name. A name equal to its own lowercase form, including an empty one,
    ''' is returned unchanged. Otherwise leading characters that equal their lowercase form are
    ''' removed, and the remainder is passed to SplitCamelCase. For example, "txtFirstName" loses
    ''' "t", "x" and "t" and passes on "FirstName".
    ''' </summary>
    Private Function ParseName() As String
        Dim strWrk As String = Name
        If StrComp(LCase(strWrk), strWrk, vbBinaryCompare) = 0 Then Return strWrk
        If String.IsNullOrEmpty(strWrk) = False Then
            ' Digits also equal their lowercase form, so they are stripped too: "12Name" becomes
            ' "Name". The loop stops at one character or when the remaining text is numeric, and
            ' it never empties the string.
            Do While strWrk.Length > 1 And IsNumeric(strWrk) = False And StrComp(LCase(Mid(strWrk, 1, 1)), Mid(strWrk, 1, 1), vbBinaryCompare) = 0
                strWrk = Mid(strWrk, 2)
            Loop
            strWrk = hgutils.Utils.SplitCamelCase(strWrk)
        End If
        Return strWrk
    End Function
    '--- property used when writing xml data. This is
    '--- required for characters not natively supported by Xml
    Friend ReadOnly Property Caption4Xml() As String
        Get
            ' Uses the resolved Caption. Text4Xml below escapes only the raw stored caption.
            Caption4Xml = ProcessSpecialChars.ReplaceSpecialChars(Caption)
        End Get
    End Property
    Friend ReadOnly Property Text4Xml() As String
        Get
            Text4Xml = ProcessSpecialChars.ReplaceSpecialChars(mstrCaption)
        End Get
    End Property
    Friend Property Description() As String
        Get
            ' The getter writes the accessible description into the field. After the first read,
            ' Description4Xml also reflects that fallback.
            If String.IsNullOrEmpty(mstrDescription) Then mstrDescription = mstrAccessibleDescription
            Description = mstrDescription
        End Get
        Set(ByVal vstrDescription As String)
            mstrDescription = vstrDescription
        End Set
    End Property
    '--- property used when writing xml data. This is
    '--- required for characters not natively supported by Xml
    Friend ReadOnly Property Description4Xml() As String
        Get
            ' Escapes the field as it stands now. Before any Description read, this does not
            ' include the accessible-description fallback.
            Description4Xml = ProcessSpecialChars.ReplaceSpecialChars(mstrDescription)
        End Get
    End Property
    Friend Property HelpContextId() As Integer
        Get
            HelpContextId = mintHelpContextId
        End Get
        Set(ByVal vintHelpContextId As Integer)
            mintHelpContextId = vintHelpContextId
        End Set
    End Property
    Friend Property Top() As Integer
        Get
            Top = mintTop
        End Get
        Set(ByVal vintTop As Integer)
            mintTop = vintTop
        End Set
    End Property
    Friend Property Left() As Integer
        Get
            Left = mintLeft
        End Get
        Set(ByVal vintLeft As Integer)
            mintLeft = vintLeft
        End Set
    End Property
    Friend Property Width() As Integer
        Get
            Width = mintWidth
        End Get
        Set(ByVal vintWidth As Integer)
            mintWidth = vintWidth
        End Set
    End Property
    Friend Property Height() As Integer
        Get
            Height = mintHeight
        End Get
        Set(ByVal vintHeight As Integer)
            mintHeight = vintHeight
        End Set
    End Property
    '--- gap added to the top left corner of the client area of the
    '--- form containing this control, when the form belongs to
    '--- a vb6 ocx project.
    '--- This fixed the problem where the hotspot hosting the ocx control
    '--- needed to be moved by several pixels in comparison to the original
    '--- location recorded for the control.
    Friend ReadOnly Property ClientAreaOffsetX() As Integer
        Get
            ' Walks up the parent chain recursively until an XmlForm supplies the offset. A
            ' missing parent (a member access on Nothing) or a parent of another type throws, and
            ' the result becomes 0.
            Try
                If TypeOf mobjParent Is XmlForm Then
                    ClientAreaOffsetX = DirectCast(mobjParent, XmlForm).ClientAreaOffsetX
                Else
                    ClientAreaOffsetX = DirectCast(mobjParent, XmlControl).ClientAreaOffsetX
                End If
            Catch ex As Exception
                ClientAreaOffsetX = 0
            End Try
        End Get
    End Property

    Friend ReadOnly Property ClientAreaOffsetY() As Integer
        Get
            Try
                If TypeOf mobjParent Is XmlForm Then
                    ClientAreaOffsetY = DirectCast(mobjParent, XmlForm).ClientAreaOffsetY
                Else
                    ClientAreaOffsetY = DirectCast(mobjParent, XmlControl).ClientAreaOffsetY
                End If
            Catch ex As Exception
                ClientAreaOffsetY = 0
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Both shift values are 0, so the HostIsWindowsVista checks in the hotspot getters leave the
    ''' coordinates unchanged.
    ''' </summary>
    Private ReadOnly Property vistaLeftShift() As Integer
        Get
            vistaLeftShift = 0
        End Get
    End Property
    Private ReadOnly Property vistaTopShift() As Integer
        Get
            vistaTopShift = 0
        End Get
    End Property
    ''' <summary>
    ''' Left edge of the hotspot in the form's client coordinates. For example, a client offset of 4
    ''' and Left of 10 give 14. If the parent is an XmlControl with a picture path, the offset is
    ''' skipped and the result is 10.
    ''' </summary>
    Private ReadOnly Property HotSpotLeft(Optional ByVal vfNoClientAreaOffset As Boolean = False) As Integer
        Get
            Dim lngLeft As Integer
            '--- check if the parent object originated from a XmlControl object
            '--- In such case, no need to add any offset
            If ParentObjectIsForm = False Then
                Dim objXmlCtlParent As XmlControl = Nothing
                Try
                    objXmlCtlParent = DirectCast(Parent, XmlControl)
                    ' The flag is ByVal, so setting it here affects only this call. The cast
                    ' failure when the parent is not an XmlControl is swallowed.
                    If String.IsNullOrEmpty(objXmlCtlParent.PicFullPath) = False Then vfNoClientAreaOffset = True
                Catch ex As Exception
                End Try
            End If
            If vfNoClientAreaOffset = False Then
                lngLeft = ClientAreaOffsetX + mintLeft
            Else
                lngLeft = mintLeft
            End If
            If HostIsWindowsVista() Then lngLeft = lngLeft + vistaLeftShift
            HotSpotLeft = lngLeft
        End Get
    End Property
    ''' <summary>
    ''' Mirrors HotSpotLeft on the vertical axis, using ClientAreaOffsetY and Top.
    ''' </summary>
    Private ReadOnly Property HotSpotTop(Optional ByVal vfNoClientAreaOffset As Boolean = False) As Integer
        Get
            Dim lngTop As Integer
            '--- check if the parent object originated from a XmlControl object
            '--- In such case, no need to add any offset
            If ParentObjectIsForm = False Then
                Dim objXmlCtlParent As XmlControl = Nothing
                Try
                    objXmlCtlParent = DirectCast(Parent, XmlControl)
                    If String.IsNullOrEmpty(objXmlCtlParent.PicFullPath) = False Then vfNoClientAreaOffset = True
                Catch ex As Exception
                End Try
            End If
            If vfNoClientAreaOffset = False Then
                lngTop = ClientAreaOffsetY + mintTop
            Else
                lngTop = mintTop
            End If
            If HostIsWindowsVista() Then lngTop = lngTop + vistaTopShift
            HotSpotTop = lngTop
        End Get
    End Property
    ''' <summary>
    ''' Right edge is the left edge plus width. For example, 14 + 100 gives 114. The same offset
    ''' flag is passed through so both edges use the same origin.
    ''' </summary>
    Private ReadOnly Property HotSpotRight(Optional ByVal vfNoClientAreaOffset As Boolean = False) As Integer
        Get
            HotSpotRight = HotSpotLeft(vfNoClientAreaOffset) + mintWidth
        End Get
    End Property
    Private ReadOnly Property HotSpotBottom(Optional ByVal vfNoClientAreaOffset As Boolean = False) As Integer
        Get
            HotSpotBottom = HotSpotTop(vfNoClientAreaOffset) + mintHeight
        End Get
    End Property
    Friend Property TabIndex() As Integer
        Get
            TabIndex = mintTabIndex
        End Get
        Set(ByVal vintTabIndex As Integer)
            mintTabIndex = vintTabIndex
        End Set
    End Property
    Private ReadOnly Property Visible() As Boolean
        Get
            Visible = mfVisible
        End Get
    End Property
    Friend Property ParentControlName() As String
        Get
            ParentControlName = mstrParentControlName
        End Get
        Set(ByVal value As String)
            mstrParentControlName = value
        End Set
    End Property
    '------------------------------------------------------------
    '--- Initialize an object (usually before being parsed in order to setup
    '--- mobjParent)
    '--- In: vlngLevel, the form tree level
    '--- In: robjParent, parent object of this control (Form or another control)
    '--- return: 0
    '------------------------------------------------------------
    Public Function Init(ByVal vlngLevel As Integer, ByRef robjParent As Object) As Integer
        mintLevel = vlngLevel
        mobjParent = robjParent
    End Function
    '------------------------------------------------------------
    '--- Terminate an object by releasing (assigning nothing to)
    '--- all referenced objects or collection
    '------------------------------------------------------------
    Public Sub Terminate()
        ' ********************************************************************
        ' this procedure must be called when releasing this object. It ensures
        ' that all references to other objects are cut, thus avoiding any 
        ' circular reference problem. If a circular reference occurred, .Net
        ' garbage collector might fail in reclaiming all used resources
        '
        ' *******************************************************
        On Error Resume Next
        ' Makes repeated calls harmless. After the first call, Controls returns Nothing.
        If mfTerminated = True Then Exit Sub
        Dim objXmlControl As XmlControl
        '--- release reference to parent object
        mobjParent = Nothing
        '--- if there are controls contained in this one, release
        '--- reference to them if they exist
        If mcolControls Is Nothing = False Then
            Dim intControlIdx As Integer
            ' Each child terminates its own subtree before this collection is dropped. On Error
            ' Resume Next lets the loop continue past an item that fails.
            For intControlIdx = mcolControls.Count() To 1 Step -1
                objXmlControl = CType(mcolControls.Item(intControlIdx), XmlControl)
                objXmlControl.Terminate()
                objXmlControl = Nothing
            Next
        End If
        mcolControls = Nothing
        mfTerminated = True
    End Sub
    Friend ReadOnly Property Controls() As Collection
        Get
            Controls = mcolControls
        End Get
    End Property
    Friend ReadOnly Property Labels() As List(Of XmlControl)
        Get
            Labels = _labels
        End Get
    End Property
    '------------------------------------------------------------
    '--- Parse the XML string in order to initialize the object's properties
    '--- and to add contained controls to it's collection control
    '--- In: XMLStr, an XML string generated by a ComboBox or Command object
    '--- return: 0 if successful, else error number.
    '------------------------------------------------------------
    Public Function Parse(ByVal XMLStr As String) As Integer
        On Error GoTo EH
        Dim saVal() As String
        Dim objXmlControl As XmlControl
        Dim intControlIdx, intOuterDocIdx As Integer
        Dim strTabPageIndex As String
        Dim strTabPageTabArea As String
        Dim strLevel As String
        Dim strLocation As String
        Dim strPicFullPath As String
        Dim strSize As String
        Dim strTabIndex As String
        Dim strVisible As String
        Dim strIndex As String

        Dim objXmlDoc As New System.Xml.XmlDocument()
        ' No external resources are fetched while the string is loaded.
        objXmlDoc.XmlResolver = Nothing
        objXmlDoc.LoadXml(XMLStr)
        ' The document's first child node is taken as the control element, so the string must
        ' begin with that element rather than with a declaration or comment.
        Dim objXmlNode As Xml.XmlNode = objXmlDoc.FirstChild
        '--- code section to generate the appropriate xml code
        mstrTagName = objXmlNode.Name
        mstrControlType = objXmlNode.LocalName
        mstrName = hgutils.Utils.GetXmlAttributeValue(objXmlNode.Attributes("Name"))
        mstrHtmlBookMarkName = hgutils.Utils.GetXmlAttributeValue(objXmlNode.Attributes("BookmarkName"))
        mstrBookmark = hgutils.Utils.GetXmlAttributeValue(objXmlNode.Attributes("Bookmark"))
        mstrAccessibleName = hgutils.Utils.GetXmlAttributeValue(objXmlNode.Attributes("AccessibleName"))
        mstrAccessibleDescription = hgutils.Utils.GetXmlAttributeValue(objXmlNode.Attributes("AccessibleDescription"))

        ' A Text attribute takes priority over Caption, and Caption is read only when Text is
        ' empty.
        mstrCaption = hgutils.Utils.GetXmlAttributeValue(objXmlNode.Attributes("Text"))
        If String.IsNullOrEmpty(mstrCaption) Then
            mstrCaption = hgutils.Utils.GetXmlAttributeValue(objXmlNode.Attributes("Caption"))
        End If
        If String.IsNullOrEmpty(mstrCaption) = False Then mfHasCaption = True
        mstrClassName = hgutils.Utils.GetXmlAttributeValue(objXmlNode.Attributes("ClassName"))
        mstrOriginalClassName = hgutils.Utils.GetXmlAttributeValue(objXmlNode.Attributes("OriginalClassName"))
        ' An explicit PicFullPath is used as given. Otherwise PicFileName is reduced to its file
        ' name and placed under AppSettings.PictureFolder, so "pics\a.bmp" becomes
        ' PictureFolder\a.bmp.
        strPicFullPath = hgutils.Utils.GetXmlAttributeValue(objXmlNode.Attributes("PicFullPath"))
        If String.IsNullOrEmpty(strPicFullPath) Then
            strPicFullPath = hgutils.Utils.GetXmlAttributeValue(objXmlNode.Attributes("PicFileName"))
            If String.IsNullOrEmpty(strPicFullPath) = False Then
                strPicFullPath = System.IO.Path.Combine(AppSettings.PictureFolder, System.IO.Path.GetFileName(strPicFullPath))

            End If
        End If
        mstrPicFullPath = strPicFullPath

        mintHelpContextId = ToInteger(hgutils.Utils.GetXmlAttributeValue(objXmlNode.Attributes("HelpContextId")))
        '--- added 2004/08/24
        strSize = hgutils.Utils.GetXmlAttributeValue(objXmlNode.Attributes("Size"))
        If String.IsNullOrEmpty(strSize) = False Then
            ' "120, 30" splits into two parts (UBound 1), giving width 120 and height 30. Any
            ' other number of parts leaves width and height unchanged.
            saVal = Split(strSize, ",")
            If UBound(saVal) = 1 Then
                mintWidth = ToInteger(saVal(0).Trim())
                mintHeight = ToInteger(saVal(1).Trim())
            End If
        End If
        strLocation = hgutils.Utils.GetXmlAttributeValue(objXmlNode.Attributes("Location"))
        If String.IsNullOrEmpty(strLocation) = False Then
            saVal = Split(strLocation, ",")
            If UBound(saVal) = 1 Then
                mintLeft = ToInteger(saVal(0).Trim())
                mintTop = ToInteger(saVal(1).Trim())
            End If
        End If
        strTabPageTabArea = hgutils.Utils.GetXmlAttributeValue(objXmlNode.Attributes("TabPageTab"))
        If String.IsNullOrEmpty(strTabPageTabArea) = False Then
            saVal = Split(strTabPageTabArea, ",")
            ' The tab-area rectangle is taken only when exactly four values are present: left,
            ' top, width and height.
            If UBound(saVal) = 3 Then
                mintTabLeft = ToInteger(saVal(0).Trim())
                mintTabTop = ToInteger(saVal(1).Trim())
                mintTabWidth = ToInteger(saVal(2).Trim())
                mintTabHeight = ToInteger(saVal(3).Trim())
            End If
        End If
        strLevel = hgutils.Utils.GetXmlAttributeValue(objXmlNode.Attributes("Level"))
        ' This replaces the level given by Init, including the mintLevel + 1 assigned when this
        ' control was created as a child.
        mintLevel = ToInteger(strLevel)
        strTabIndex = hgutils.Utils.GetXmlAttributeValue(objXmlNode.Attributes("TabIndex"))
        mintTabIndex = ToInteger(strTabIndex)
        ' An unnamed control gets seconds-since-midnight plus "_" plus its tab index, so it still
        ' has a key for the parent's Collection. That key must still differ from every sibling's
        ' name.
        If String.IsNullOrEmpty(mstrName) Then mstrName = DateTime.Now.TimeOfDay.TotalSeconds & "_" & mintTabIndex
        strVisible = hgutils.Utils.GetXmlAttributeValue(objXmlNode.Attributes("Visible"))
        ' Visible is set only when present. Without it mfVisible stays False, and AddXML then
        ' writes Visible="False".
        If String.IsNullOrEmpty(strVisible) = False Then
            mfVisible = ToBoolean(strVisible)
        End If
        strIndex = hgutils.Utils.GetXmlAttributeValue(objXmlNode.Attributes("Index"))
        If String.IsNullOrEmpty(strIndex) = False Then
            mintIndex = ToInteger(strIndex)
        End If
        strTabPageIndex = hgutils.Utils.GetXmlAttributeValue(objXmlNode.Attributes("TabPageIndex"))
        If String.IsNullOrEmpty(strTabPageIndex) = False Then
            mintTabPageIndex = ToInteger(strTabPageIndex)
        Else
            mintTabPageIndex = -1
        End If
        mstrControlSectionName = hgutils.Utils.GetXmlAttributeValue(objXmlNode.Attributes("SectionName"))
        mstrParentControlName = hgutils.Utils.GetXmlAttributeValue(objXmlNode.Attributes("ParentControlName"))

        ' Takes the first element in document order that has the root's tag and a Controls child.
        ' ToolStripControls is the fallback container name, matching the choice AddXML makes when
        ' writing.
        Dim objXmlControlsNode As Xml.XmlNode = objXmlDoc.SelectSingleNode("//" & mstrTagName & "/Controls")
        If objXmlControlsNode Is Nothing Then
            objXmlControlsNode = objXmlDoc.SelectSingleNode("//" & mstrTagName & "/ToolStripControls")
        End If
        If objXmlControlsNode IsNot Nothing Then
            Dim objXmlControlsNodeList As Xml.XmlNodeList = objXmlControlsNode.SelectNodes("*")
            If objXmlControlsNodeList IsNot Nothing Then
                If objXmlControlsNodeList.Count > 0 Then
                    '--- get each subitem of Controls node
                    For intOuterDocIdx = 0 To objXmlControlsNodeList.Count - 1
                        objXmlNode = objXmlControlsNodeList.Item(intOuterDocIdx)
                        objXmlControl = New XmlControl()
                        ' Computed after Location has been read, so the child's offsets include
                        ' this control's own Left and Top. For example, FormOffset.Left 20 plus
                        ' Left 15 gives 35.
                        objXmlControl.FormOffset = New Rectangle(FormOffset.Left + Left, FormOffset.Top + Top, 0, 0)
                        objXmlControl.FormClientOffset = New Rectangle(FormClientOffset.Left + Left, FormClientOffset.Top + Top, 0, 0)
                        objXmlControl.Init(mintLevel + 1, Me)
                        ' Each child parses its own OuterXml in a fresh XmlDocument. Its "//"
                        ' query therefore searches only its own subtree.
                        intControlIdx = objXmlControl.Parse(objXmlNode.OuterXml)
                        ' A failing child ends the loop; it and all later siblings are left out,
                        ' and its result is returned.
                        If intControlIdx <> 0 Then
                            Return intControlIdx
                        End If
                        ' Keyed by the child's final name, which may be the generated one. A
                        ' duplicate key raises an error that is handled at EH.
                        mcolControls.Add(objXmlControl, objXmlControl.Name)
                        ' The label list holds the same objects as mcolControls, so both see the
                        ' same instances.
                        If objXmlControl.ControlType = "Label" Then
                            _labels.Add(objXmlControl)


                        End If
                    Next
                End If
            End If
        End If
EX:
        Exit Function
EH:
        ' Resume EX clears the error state and leaves through the normal exit with the error
        ' number as the result.
        Parse = Err.Number
        Resume EX
        Resume
    End Function
    ''' <summary>
    ''' Writes this element and, recursively, its children. It should run after the whole tree is
    ''' parsed, because Caption and Bookmark may consult sibling labels through the parent.
    ''' </summary>
    Friend Sub AddXML(ByRef xmlTextWriter As System.Xml.XmlTextWriter)
        Dim objXmlControl As XmlControl
        With xmlTextWriter
            .WriteStartElement(mstrTagName)
            .WriteAttributeString("Name", Name4Xml)
            .WriteAttributeString("Caption", ProcessSpecialChars.ReplaceSpecialChars(Caption))
            ' The computed bookmark is stored in the field, so later reads of Bookmark return the
            ' same value.
            If String.IsNullOrEmpty(mstrBookmark) Then mstrBookmark = GetBookmarkName()
            .WriteAttributeString("Bookmark", mstrBookmark)
            ' Reading Description here also copies the accessible description into mstrDescription
            ' when the field is empty.
            .WriteAttributeString("Description", ProcessSpecialChars.ReplaceSpecialChars(Description))
            If String.IsNullOrEmpty(ClassName) = False Then .WriteAttributeString("ClassName", ClassName)
            ' OriginalClassName is written only when it differs from the effective ClassName. This
            ' avoids a redundant attribute.
            If String.IsNullOrEmpty(OriginalClassName) = False Then
                If ClassName <> OriginalClassName Then .WriteAttributeString("OriginalClassName", OriginalClassName)
            End If
            ' TabIndex is written when it is 0 or greater. Index and HelpContextId are written
            ' only when positive.
            If mintTabIndex > -1 Then .WriteAttributeString("TabIndex", mintTabIndex)
            If mintIndex > 0 Then .WriteAttributeString("Index", mintIndex)
            If mintHelpContextId > 0 Then .WriteAttributeString("HelpContextId", mintHelpContextId)
            ' Written relative to AppSettings.PictureFolderName, which Parse resolves again
            ' through the PicFileName branch.
            If String.IsNullOrEmpty(mstrPicFullPath) = False Then .WriteAttributeString("PicFileName", System.IO.Path.Combine(AppSettings.PictureFolderName, System.IO.Path.GetFileName(mstrPicFullPath)))
            If mfVisible = False Then
                .WriteAttributeString("Visible", mfVisible)
            End If
            ' HotSpot comes from Properties, which returns "" when Left is negative. In that case
            ' the attribute is omitted.
            If Properties("HotSpot") IsNot Nothing Then
                If CStr(Properties("HotSpot")).Length > 0 Then
                    .WriteAttributeString("HotSpot", Properties("HotSpot"))
                End If
            End If
            ' The tab fields default to 0, so a control without TabPageTab data still yields
            ' "0,0,0,0" here, and that value is written.
            If Properties("TabPageTab") IsNot Nothing Then
                If CStr(Properties("TabPageTab")).Length > 0 Then
                    .WriteAttributeString("TabPageTab", Properties("TabPageTab"))
                End If
            End If
            If String.IsNullOrEmpty(mstrParentControlName) = False Then .WriteAttributeString("ParentControlName", ProcessSpecialChars.ReplaceSpecialChars(mstrParentControlName))
            If mintTabPageIndex > -1 Then .WriteAttributeString("TabPageIndex", mintTabPageIndex)

            If String.IsNullOrEmpty(mstrHtmlBookMarkName) = False Then
                ' BookmarkName is written only when it differs from Name, because HtmlBookMarkName
                ' already falls back to Name.
                If mstrHtmlBookMarkName <> mstrName Then .WriteAttributeString("BookmarkName", ProcessSpecialChars.ReplaceSpecialChars(mstrHtmlBookMarkName))
            End If
            If mcolControls.Count > 0 Then
                ' The container element name follows ClassName, mirroring Parse's Controls then
                ' ToolStripControls lookup.
                If ClassName.StartsWith("ToolStrip") Then
                    .WriteStartElement("ToolStripControls")
                Else
                    .WriteStartElement("Controls")
                End If
                ' Children are written in collection order. After SortControlsUsingTabIndex this
                ' is ascending TabIndex.
                For Each objXmlControl In mcolControls
                    objXmlControl.AddXML(xmlTextWriter)
                Next
                .WriteEndElement()
            End If
            .WriteEndElement()
        End With
    End Sub

    Friend Property HasCaption() As Boolean
        Get
            HasCaption = mfHasCaption
        End Get
        Set(ByVal vfHasCaption As Boolean)
            mfHasCaption = vfHasCaption
        End Set
    End Property
    Friend Property Handle() As Integer
        Get
            Handle = mintHandle
        End Get
        Set(ByVal vintHandle As Integer)
            mintHandle = vintHandle
        End Set
    End Property
    Friend ReadOnly Property Parent() As Object
        Get
            Parent = mobjParent
        End Get
    End Property
    ''' <summary>
    ''' Gives string-keyed access to stored values. An unknown key returns Nothing, and an error
    ''' during evaluation exits with whatever was assigned so far.
    ''' </summary>
    Friend ReadOnly Property Properties(ByVal vvarIdx As Object) As Object
        Get
            On Error GoTo EH
            Select Case vvarIdx.ToString
                Case "Name"
                    Properties = mstrName
                Case "Bookmark"
                    Properties = mstrBookmark
                Case "BookmarkName"
                    Properties = mstrHtmlBookMarkName
                Case "Text"
                    Properties = mstrCaption
                Case "Caption"
                    Properties = mstrCaption
                Case "Width"
                    Properties = mintWidth
                Case "Height"
                    Properties = mintHeight
                Case "Top"
                    Properties = mintTop
                Case "Left"
                    Properties = mintLeft
                Case "TabIndex"
                    Properties = mintTabIndex
                Case "Visible"
                    Properties = mfVisible
                Case "Index"
                    Properties = mintIndex
                Case "HelpContextId"
                    Properties = mintHelpContextId
                Case "ClassName"
                    Properties = mstrClassName
                Case "OriginalClassName"
                    Properties = mstrOriginalClassName
                Case "TabPageTab"
                    If mintTabLeft > -1 Then
                        Properties = mintTabLeft & "," & mintTabTop & "," & mintTabWidth & "," & mintTabHeight
                    Else
                        Properties = ""
                    End If
                Case "HotSpot"
                    ' For example, a left of 14, top of 20, width of 100 and height of 25 give
                    ' "14,20,114,45". A negative Left gives "".
                    If mintLeft > -1 Then
                        Properties = HotSpotLeft() & "," & HotSpotTop() & "," & HotSpotRight() & "," & HotSpotBottom()
                    Else
                        Properties = ""
                    End If
                Case Else
                    Properties = Nothing
            End Select
EX:
            Exit Property
EH:
            Resume EX
        End Get
    End Property
    Friend ReadOnly Property ClassName() As String
        Get
            ' Falls back to the XML tag name when no ClassName attribute was read.
            If String.IsNullOrEmpty(mstrClassName) = False Then
                ClassName = mstrClassName
            Else
                ClassName = mstrTagName
            End If
        End Get
    End Property
    Friend ReadOnly Property OriginalClassName() As String
        Get
            OriginalClassName = mstrOriginalClassName
        End Get
    End Property

    Friend ReadOnly Property PicLocalPath() As String
        Get
            Return mstrPicFullPath
        End Get
    End Property
    Friend Property PicFullPath() As String
        Get
            PicFullPath = mstrPicFullPath
        End Get
        Set(ByVal vstrPicFullPath As String)
            mstrPicFullPath = vstrPicFullPath
        End Set
    End Property
    ''' <summary>
    ''' Insertion sort by TabIndex. Each control goes before the first sorted control with a
    ''' strictly greater TabIndex, so equal values keep their original order. For example, 2, 0, 1
    ''' gives [2], then [0,2], then [0,1,2].
    ''' </summary>
    Public Sub SortControlsUsingTabIndex()
        ' **************************************************************************
        ' Sort the collection of contained controls using TabIndex value
        ' *************************************************
        On Error GoTo EH
        Dim cc1 As XmlControl
        Dim cc2 As XmlControl
        Dim colSorted As Collection = New Collection
        Dim flAdded As Boolean
        Dim intControlIdx As Integer
        For Each cc1 In mcolControls
            If colSorted.Count = 0 Then
                colSorted.Add(cc1, cc1.Name)
                '--- is this a control hosting other controls?
            Else
                flAdded = False
                For intControlIdx = 1 To colSorted.Count
                    cc2 = CType(colSorted.Item(intControlIdx), XmlControl)
                    If cc2.TabIndex > cc1.TabIndex Then
                        ' The third argument of Collection.Add is the 1-based index to insert
                        ' before, so the key is kept while the position changes.
                        colSorted.Add(cc1, cc1.Name, intControlIdx)
                        flAdded = True
                        Exit For
                    End If
                Next
                If flAdded = False Then colSorted.Add(cc1, cc1.Name)
            End If
            ' Recurses into each child's own collection, so the whole subtree is ordered. The
            ' _labels list keeps its parse order.
            If cc1.Controls.Count > 0 Then cc1.SortControlsUsingTabIndex()
        Next
        ' If an error occurs before this line, the original collection stays in place.
        mcolControls = colSorted
EX:
        Exit Sub
EH:
        Resume EX
    End Sub
    Friend Property TabLeft() As Integer
        Get
            TabLeft = mintTabLeft
        End Get
        Set(ByVal vintLeft As Integer)
            mintTabLeft = vintLeft
        End Set
    End Property
    Friend Property TabTop() As Integer
        Get
            TabTop = mintTabTop
        End Get
        Set(ByVal vintTop As Integer)
            mintTabTop = vintTop
        End Set
    End Property
    Friend ReadOnly Property TabWidth() As Integer
        Get
            TabWidth = mintTabWidth
        End Get
    End Property
    Friend ReadOnly Property TabHeight() As Integer
        Get
            TabHeight = mintTabHeight
        End Get
    End Property
    ''' <summary>
    ''' The tab header hotspot always adds the client-area offset. Unlike HotSpotLeft, it does not
    ''' check whether the parent has a picture.
    ''' </summary>
    Friend ReadOnly Property TabHotSpotLeft() As Integer
        Get
            TabHotSpotLeft = ClientAreaOffsetX() + mintTabLeft
        End Get
    End Property
    Friend ReadOnly Property TabHotSpotTop() As Integer
        Get
            TabHotSpotTop = ClientAreaOffsetY() + mintTabTop
        End Get
    End Property
    Friend ReadOnly Property TabHotSpotRight() As Integer
        Get
            TabHotSpotRight = TabHotSpotLeft() + mintTabWidth
        End Get
    End Property
    Friend ReadOnly Property TabHotSpotBottom() As Integer
        Get
            TabHotSpotBottom = TabHotSpotTop() + mintTabHeight
        End Get
    End Property
    Friend ReadOnly Property IsTabPage() As Boolean
        Get
            IsTabPage = mstrTagName = "TabPage"
        End Get
    End Property
    Friend ReadOnly Property IsTabControl() As Boolean
        Get
            IsTabControl = mstrTagName = "TabControl"
        End Get
    End Property
    Friend ReadOnly Property IsSubFormOrSubReport() As Boolean
        Get
            IsSubFormOrSubReport = mstrTagName = "Subform" Or mstrTagName = "Subreport"
        End Get
    End Property
    Friend ReadOnly Property ParentObjectIsForm() As Boolean
        Get
            Try
                ' Compares the runtime type name as a string. A Nothing parent does not match
                ' "XmlForm", so the result is False.
                ParentObjectIsForm = TypeName(mobjParent) = "XmlForm"
            Catch ex As Exception
                ParentObjectIsForm = False
            End Try
        End Get
    End Property
    Friend ReadOnly Property IsForm() As Boolean
        Get
            ' Always False for a control.
            IsForm = False
        End Get
    End Property
    Friend ReadOnly Property TabPageIndex() As Integer
        Get
            TabPageIndex = mintTabPageIndex
        End Get
    End Property
    Friend Property HtmlBookMarkName() As String
        Get
            If String.IsNullOrEmpty(mstrHtmlBookMarkName) Then
                HtmlBookMarkName = mstrName
            Else
                ' Spaces in an explicit bookmark name become underscores. An unset value falls
                ' back to Name unchanged.
                HtmlBookMarkName = Replace(mstrHtmlBookMarkName, " ", "_")
            End If
        End Get
        Set(ByVal vstrBookMarkName As String)
            mstrHtmlBookMarkName = vstrBookMarkName
        End Set
    End Property
    Friend ReadOnly Property Bookmark() As String
        Get
            Bookmark = mstrBookmark
        End Get
    End Property
    Friend ReadOnly Property UniqueNameWithinXmlForm() As String
        Get
            ' Returns the stored bookmark name without the underscore replacement that
            ' HtmlBookMarkName applies.
            If String.IsNullOrEmpty(mstrHtmlBookMarkName) = False Then
                UniqueNameWithinXmlForm = mstrHtmlBookMarkName
            Else
                UniqueNameWithinXmlForm = mstrName
            End If
        End Get
    End Property
    '------------------------------------------------------------
    '--- Check if the given bookmark name is already defined within the collection
    '--- of bookmark names
    '--- In: rcol, a collection containing bookmark names
    '--- return: true if found, false if not
    '------------------------------------------------------------
    Friend ReadOnly Property BmkDefined(ByVal vstrBmkName As String, ByVal rcol As Collection) As Boolean
        Get
            Try
                ' Looking up a missing key throws, and that case is mapped to False. A found entry
                ' counts only when its stored string equals the key.
                BmkDefined = CStr(rcol.Item(vstrBmkName)) = vstrBmkName
            Catch ex As Exception
                BmkDefined = False
            End Try
        End Get
    End Property
    Friend ReadOnly Property AssociatedLabel As XmlControl
        Get
            ' *************************************************************
            ' if an associated label is found, then return it.
            '
            ' *************************************************
            If Not _searchOfAssociatedLabelIsExecuted Then
                Try
                    _associatedLabel = GetAssociatedLabel()
                Catch ex As Exception
                End Try
            End If
            AssociatedLabel = _associatedLabel
        End Get
    End Property
    '------------------------------------------------------------
    '--- Extract the bookmark to be used for the given control.
    '--- In: rctl, the target control's wrapper object
    '--- In: rcol, a collection of defined bookmark names
    '--- return: the bookmark name
    '------------------------------------------------------------
    Private Function GetBmkName(ByRef rctl As XmlControl, ByRef rcol As Collection) As String
        Dim intSuffix As Integer
        Dim strBmkPrefix As String = String.Empty
        Dim strBmkCandidate As String = String.Empty
        strBmkPrefix = rctl.Name
        If BmkDefined(strBmkPrefix, rcol) = False Then
            Return strBmkPrefix
        End If
        For intSuffix = 1 To 1000
            strBmkCandidate = strBmkPrefix & intSuffix
            If BmkDefined(strBmkCandidate, rcol) = False Then
                Return strBmkCandidate
            End If
        Next
        GetBmkName = String.Empty
    End Function

    ''' <summary>
    ''' Walks the tree depth-first with one shared collection, so bookmark names are unique across
    ''' every level, not only among siblings.
    ''' </summary>
    Public Sub AssignControlsBookmarkNames(ByRef rcolControls As Collection, ByRef rcolTest As Collection)
        Dim ctl As XmlControl
        Dim strBmkName As String
        For Each ctl In rcolControls
            strBmkName = GetBmkName(ctl, rcolTest)
            ctl.HtmlBookMarkName = strBmkName
            ' Each name is stored as both value and key, which is the pairing BmkDefined checks.
            rcolTest.Add(strBmkName, strBmkName)
            ctl.AssignControlsBookmarkNames(ctl.Controls, rcolTest)
        Next
    End Sub
    ''' <summary>
    ''' Prefers the associated label's name, so a field and its label share one bookmark.
    ''' </summary>
    Private Function GetBookmarkName() As String
        Dim strBookmarkName As String = String.Empty
        If AssociatedLabel IsNot Nothing Then
            strBookmarkName = AssociatedLabel.Name
        Else
            strBookmarkName = Name
        End If
        Return strBookmarkName
    End Function
    Private Function GetAssociatedLabelCaption() As String
        Dim strCaptionLabel As String = String.Empty
        If AssociatedLabel IsNot Nothing Then
            strCaptionLabel = AssociatedLabel.Caption
        End If
        Return strCaptionLabel
    End Function
    ''' <summary>
    ''' Only the listed input control types search for a label. Candidates are the parent's labels
    ''' that start left of or above this control. The first candidate whose union rectangle with
    ''' this control overlaps no other sibling is chosen.
    ''' </summary>
    Private Function GetAssociatedLabel() As XmlControl
        Dim objAssociatedLabel As XmlControl = Nothing
        Select Case ControlType
            Case "TextBox", "ListBox", "CheckedListBox", "ComboBox", "ListView", "TreeView", "DateTimePicker", "MonthCalendar",
                "DomainUpDown", "NumericUpDown", "TrackBar", "ProgressBar", "RichTextBox", "CrystalReportViewer"
                Dim colLabels As List(Of XmlControl) = Nothing
                Dim colControls As Collection = Nothing
                If TypeOf Parent Is XmlForm Then
                    colLabels = DirectCast(Parent, XmlForm).Labels
                    colControls = DirectCast(Parent, XmlForm).Controls
                Else
                    colLabels = DirectCast(Parent, XmlControl).Labels
                    colControls = DirectCast(Parent, XmlControl).Controls
                End If
                ' All rectangles use the parent-relative Left, Top, Width and Height of the
                ' siblings.
                Dim rectThisControl As New Rectangle(Left, Top, Width, Height)
                Dim hasIntersectOtherControl As Boolean
                Dim rectOtherControl As Rectangle
                For Each objLabelControl As XmlControl In colLabels
                    hasIntersectOtherControl = False
                    ' A label passes if it is left of or above this control on either axis. For
                    ' example, a label at left 10 qualifies for a text box at left 70, even at the
                    ' same top.
                    If objLabelControl.Left < Left Or objLabelControl.Top < Top Then
                        Dim rectLabel As New Rectangle(objLabelControl.Left, objLabelControl.Top, objLabelControl.Width, objLabelControl.Height)
                        ' For example, a label at (10,10,50,20) and a text box at (70,10,100,20)
                        ' give the union (10,10,160,20). A button at left 200 lies outside it, so
                        ' the label is accepted.
                        Dim rectArea As Rectangle = Rectangle.Union(rectLabel, rectThisControl)

                        For Each objControl As XmlControl In colControls
                            rectOtherControl = New Rectangle(objControl.Left, objControl.Top, objControl.Width, objControl.Height)
                            ' objControl is not the label or the control calling this method 
                            If Not objControl Is objLabelControl And Not objControl Is Me Then
                                ' Rectangle.IntersectsWith uses strict comparisons, so siblings
                                ' that only share an edge with the union do not block the match.
                                hasIntersectOtherControl = rectArea.IntersectsWith(rectOtherControl)
                                If hasIntersectOtherControl Then Exit For
                            End If
                        Next
                        If hasIntersectOtherControl = False Then
                            objAssociatedLabel = objLabelControl
                            Exit For
                        End If
                    End If
                Next

        End Select
        ' Set only after the search completes without an exception, including when no label was
        ' found.
        _searchOfAssociatedLabelIsExecuted = True
        Return objAssociatedLabel
    End Function

End Class
