' Represents one menu item as a tree node that is built from XML and written back as XML. Parse
' loads an element and reads its Name, Text or Caption, and Bookmark attributes with fallbacks. It
' then creates a child XmlMenu for each element under a ToolStripControls or Items child, sets
' each child's parent through Init, and stores the child in Controls keyed by its name. AddXML
' walks the same tree depth-first to write elements, always nesting children under
' ToolStripControls. Terminate breaks the parent and child references from the bottom up and
' leaves Controls as Nothing.
Imports System.Runtime.InteropServices
Imports System.Xml

Public Class XmlMenu

    Private Const mcstrModuleName = "XmlMenu"

    Public Const MenuControlsCollectionName As String = "ToolStripControls"
    Public Const WpfMenuControlsCollectionName As String = "Items"

    ''' <summary>
    ''' Children are keyed by Name. Collection.Add raises an error on a duplicate key, and Parse
    ''' turns that error into its return value.
    ''' </summary>
    Private mcolControls As Collection = New Collection()

    Private mfTerminated As Boolean

    ''' <summary>
    ''' The parent is typed as Object. Init sets it and Terminate clears it.
    ''' </summary>
    Private mobjParent As Object

    Private mlngLevel As Integer

    Private mstrTagName As String
    Private mstrName As String
    Private mstrText As String
    Private mlngHelpContextId As Integer
    Private mstrBookmark As String = String.Empty
    Private mstrMenuControlType As String = String.Empty

    Friend Property ControlType() As String
        Get
            Return mstrMenuControlType
        End Get
        Set(ByVal value As String)
            mstrMenuControlType = value
        End Set
    End Property

    Friend ReadOnly Property Name4Xml() As String
        Get
            Return ProcessSpecialChars.ReplaceSpecialChars(mstrName)
        End Get
    End Property

    Friend ReadOnly Property NameNormalized() As String
        Get
            Return HelpGenUtils.NormalizeText(mstrName)
        End Get
    End Property

    Friend Property Name() As String
        Get
            Return mstrName
        End Get
        Set(ByVal value As String)
            mstrName = value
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
        Set(ByVal value As String)
            mstrText = value
        End Set
    End Property

    Friend Property HelpContextId() As Integer
        Get
            Return mlngHelpContextId
        End Get
        Set(ByVal value As Integer)
            mlngHelpContextId = value
        End Set
    End Property

    Friend Property Bookmark() As String
        Get
            Bookmark = mstrBookmark
        End Get
        Set(ByVal Value As String)
            mstrBookmark = Value
        End Set
    End Property

    Friend ReadOnly Property Controls() As Collection
        Get
            Return mcolControls
        End Get
    End Property

    Friend ReadOnly Property Parent() As Object
        Get
            Return mobjParent
        End Get
    End Property

    ''' <summary>
    ''' "Name" returns the name, "Text" or "Caption" returns the text, and any other key returns
    ''' Nothing. A Nothing index makes ToString raise an error, which the handler turns into a
    ''' Nothing result.
    ''' </summary>
    <System.Runtime.CompilerServices.IndexerName("Properties")> _
    Friend ReadOnly Property Item(ByVal vvarIdx As Object) As Object
        Get
            On Error GoTo Err_Item

            Select Case vvarIdx.ToString

                Case "Name"
                    Item = mstrName
                Case "Text", "Caption"
                    Item = mstrText
                Case Else
                    Item = Nothing

            End Select
End_Item:
            Exit Property

Err_Item:
            Resume End_Item

        End Get
    End Property

    Friend ReadOnly Property IsForm() As Boolean
        Get

        End Get
    End Property

    ''' <summary>
    ''' Stores the parent. The function assigns no value, so it returns the Integer default of 0.
    ''' </summary>
    Public Function Init(ByRef robjParent As Object) As Integer

        mobjParent = robjParent

    End Function

    Public Sub Terminate()

        On Error Resume Next
        ' mfTerminated makes repeated calls do nothing.
        If Not mfTerminated Then
            mobjParent = Nothing

            If Not (mcolControls Is Nothing) Then
                Dim objControl As XmlMenu
                Dim lngIdx As Integer

                ' Children are terminated from last to first in the 1-based collection. Each child
                ' clears its own subtree recursively before the collection itself is dropped.
                For lngIdx = mcolControls.Count To 1 Step -1
                    objControl = mcolControls(lngIdx)
                    objControl.Terminate()

                    objControl = Nothing
                Next lngIdx

            End If

            mcolControls = Nothing

            mfTerminated = True

        End If

    End Sub

    ''' <summary>
    ''' Returns 0 on success, or the VB error number of the first failure. Failures include
    ''' malformed XML rejected by LoadXml and a duplicate child name.
    ''' </summary>
    Public Function Parse(ByVal XMLSTr As String) As Integer
        On Error GoTo Err_Parse

        Dim idx As Integer
        Dim ret As Integer

        'Loading Document and extraction Xml Node
        Dim XMLTree As XmlDocument = New XmlDocument
        XMLTree.LoadXml(XMLSTr)

        ' FirstChild is taken as the menu element, so the string must begin with that element and
        ' not with a declaration or a comment.
        Dim XMLNode_ As XmlNode = XMLTree.FirstChild

        ' parsing attributes
        'Name, caption, hidden
        mstrName = hgutils.Utils.GetXmlAttributeValue(XMLNode_.Attributes("Name"))

        mstrText = hgutils.Utils.GetXmlAttributeValue(XMLNode_.Attributes("Text"))

        mstrMenuControlType = XMLNode_.LocalName

        ' ToolStrip Designer in .NET generates Caption and not Text
        If String.IsNullOrEmpty(mstrText) Then
            ' Ampersands are removed from Caption, so "&File" becomes "File". A value read from
            ' Text keeps its ampersands.
            mstrText = hgutils.Utils.GetXmlAttributeValue(XMLNode_.Attributes("Caption")).Replace("&", String.Empty)
        End If

        If String.IsNullOrEmpty(mstrText) Then
            mstrText = mstrName
        End If

        ' take Bookmark attribute
        mstrBookmark = hgutils.Utils.GetXmlAttributeValue(XMLNode_.Attributes("Bookmark"))
        If mstrBookmark.Length = 0 Then
            ' Without a Bookmark attribute, a bookmark is derived from Text through
            ' MakeIndexValue, with ampersands stripped.
            mstrBookmark = Replace(HelpGenUtils.MakeIndexValue(Text), "&", String.Empty)
        End If

        ' parsing child nodes
        ' subcontrols
        Dim objControlsColl As XmlNode = XMLTree.SelectSingleNode("//" & XMLNode_.Name & "/" & MenuControlsCollectionName)
        If objControlsColl Is Nothing Then
            objControlsColl = XMLTree.SelectSingleNode("//" & XMLNode_.Name & "/" & WpfMenuControlsCollectionName)
        End If
        If Not objControlsColl Is Nothing Then
            Dim XMLNodeList_ As XmlNodeList = objControlsColl.SelectNodes("*")

            If Not XMLNodeList_ Is Nothing Then

                Dim objXmlCntrl As XmlMenu
                Dim intCtrlCntr As Short
                If XMLNodeList_.Count > 0 Then

                    For intCtrlCntr = 0 To XMLNodeList_.Count - 1

                        XMLNode_ = CType(XMLNodeList_.Item(intCtrlCntr), XmlNode)
                        objXmlCntrl = New XmlMenu
                        objXmlCntrl.Init(Me)

                        ' Each child is reparsed from its OuterXml as a separate document, so
                        ' parsing recurses once per nesting level.
                        ret = objXmlCntrl.Parse(XMLNode_.OuterXml)

                        ' The remaining siblings are skipped once one child reports a nonzero
                        ' result, which Parse then returns.
                        If ret Then Return ret

                        ' A child is added only after its whole subtree has parsed without error.
                        ' A duplicate Name raises an error here, and the siblings added before it
                        ' stay in the collection.
                        Call mcolControls.Add(objXmlCntrl, objXmlCntrl.Name)


                    Next

                End If
            End If
        End If
End_Parse:
        Exit Function

Err_Parse:
        Parse = Err.Number
        Resume End_Parse

    End Function

    Friend Sub AddXML(ByRef xmlTextWriter As XmlTextWriter)

        With xmlTextWriter

            .WriteStartElement(mstrMenuControlType)
            .WriteAttributeString("Name", Name4Xml)
            ' The caption is written without ampersands, so a text of "Save &As" is written as
            ' "Save As".
            .WriteAttributeString("Caption", ProcessSpecialChars.ReplaceSpecialChars(mstrText.Replace("&", String.Empty)))
            ' An empty bookmark is replaced by the escaped name, and that value stays in the
            ' field, so writing the XML changes the object's state.
            If String.IsNullOrEmpty(mstrBookmark) Then
                mstrBookmark = Name4Xml
            End If
            If mstrBookmark.Length > 0 Then
                .WriteAttributeString("Bookmark", mstrBookmark)
            End If

            ' The collection element is written only when there are children, so a leaf item
            ' produces an element that carries only attributes.
            If (mcolControls.Count > 0) Then
                .WriteStartElement(MenuControlsCollectionName)
                For Each objControl As XmlMenu In mcolControls
                    objControl.AddXML(xmlTextWriter)
                Next
                .WriteEndElement()
            End If

            .WriteEndElement()

        End With

    End Sub

End Class
