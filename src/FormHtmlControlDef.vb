' Holds the link between one form control and a help bookmark and caption, and converts it to and
' from a single indented XML Item element. XMLSTr writes the Name, Bmk and Caption attributes,
' plus IsMenu only when it is set. ParseXML reads the same attributes back into the fields and
' leaves FormName to be set separately.
Option Compare Text
Option Explicit On
Option Strict On

Imports System.IO
Imports System.Xml
Imports hgutils.Utils

Friend Class FormHtmlControlDef

  Private Const mcstrModuleName As String = "FormHtmlControlDef"

  Private mstrFormName As String
  Private mstrControlName As String
  Private mstrBookmarkName As String
  Private mstrTopicCaption As String
  Private mfIsMenu As Boolean

  Friend Property FormName() As String
    Get
      FormName = mstrFormName
    End Get
    Set(ByVal Value As String)
      mstrFormName = Value
    End Set
  End Property

  Friend Property IsMenu() As Boolean
    Get
      IsMenu = mfIsMenu
    End Get
    Set(ByVal Value As Boolean)
      mfIsMenu = Value
    End Set
  End Property

  Friend ReadOnly Property ControlName() As String
    Get
      ControlName = mstrControlName
    End Get
  End Property

  Friend ReadOnly Property BookmarkName() As String
    Get
      BookmarkName = mstrBookmarkName
    End Get
  End Property

  Friend ReadOnly Property TopicCaption() As String
    Get
      TopicCaption = mstrTopicCaption
    End Get
  End Property

  Friend ReadOnly Property IsValid() As Boolean
    Get
      ' All four strings must be non-empty, including FormName, which the XML never carries.
      IsValid = ((Me.FormName.Length > 0) And (Me.ControlName.Length > 0) And (Me.BookmarkName.Length > 0) And (Me.TopicCaption.Length > 0))
    End Get
  End Property

  Friend Function EqualTo(ByRef robj As FormHtmlControlDef) As Boolean
    With robj
      ' FormName and IsMenu are ignored; under Option Compare Text, "OkButton" equals "okbutton".
      EqualTo = ((Me.ControlName = .ControlName) And (Me.BookmarkName = .BookmarkName) And (Me.TopicCaption = .TopicCaption))
    End With
  End Function

  Friend Function XMLSTr() As String
    Dim mstr As New IO.MemoryStream
    Dim xmlWriter As New XmlTextWriter(mstr, System.Text.Encoding.UTF8)

    With xmlWriter
      .Formatting = Xml.Formatting.Indented
      .Indentation = 2
      .WriteStartElement("Item")
      .WriteAttributeString("Name", Me.ControlName)
      .WriteAttributeString("Bmk", Me.BookmarkName)
      ' Only the caption passes through ReplaceSpecialChars; the name and bookmark are written
      ' unchanged.
      .WriteAttributeString("Caption", ProcessSpecialChars.ReplaceSpecialChars(Me.TopicCaption))
      If Me.IsMenu Then
        .WriteAttributeString("IsMenu", "True")
      End If
      .WriteEndElement()
      .Flush()
    End With

    ' The writer has been flushed into the memory stream, so rewinding to 0 lets the reader return
    ' the whole element.
    mstr.Position = 0
    XMLSTr = String.Empty

    Using reader As New StreamReader(mstr)
      XMLSTr = reader.ReadToEnd()
    End Using

  End Function

  ''' <summary>
  ''' Returns 0 when parsing succeeds and the error number otherwise; fields assigned before the
  ''' error keep their new values.
  ''' </summary>
  Friend Function ParseXML(ByVal XMLSTr As String) As Integer
    On Error GoTo L1

    Dim xmlDoc As New XmlDocument
    xmlDoc.LoadXml(XMLSTr)
    ' XMLSTr writes no XML declaration, so in a document it produced the first child is the Item
    ' element itself.
    With xmlDoc.FirstChild
      mstrControlName = GetXmlAttributeValue(.Attributes("Name"))
      mstrBookmarkName = GetXmlAttributeValue(.Attributes("Bmk"))
      mstrTopicCaption = GetXmlAttributeValue(.Attributes("Caption"))

      Dim strTmp As String = GetXmlAttributeValue(.Attributes("IsMenu"))
      If Len(strTmp) > 0 Then
        ' The text compare matches "true" as well as "True"; any other value leaves mfIsMenu
        ' unchanged, so a True from an earlier parse on the same object stays.
        If strTmp = "True" Then
          mfIsMenu = True
        End If
      End If
    End With


LBL_EXIT:
    Exit Function

L1:
    ParseXML = Err.Number
    Resume LBL_EXIT
  End Function

End Class
