Imports System.Xml
Imports HtmlAgilityPack

Namespace Global.hgutils

    Public Module Utils

        ''' <summary>
        ''' The attribute's value, or an empty string when the node has no such attribute.
        ''' </summary>
        Public Function GetXmlAttributeValue(ByVal attribute As XmlAttribute) As String
            If attribute Is Nothing Then Return String.Empty
            Return attribute.Value
        End Function

        ''' <summary>
        ''' Puts a space before each capital that follows a small letter or digit, or that starts
        ''' a word after a run of capitals: "FirstName" gives "First Name", "OKButton" "OK Button".
        ''' </summary>
        Public Function SplitCamelCase(ByVal text As String) As String
            Return System.Text.RegularExpressions.Regex.Replace(text, "(?<=[a-z0-9])(?=[A-Z])|(?<=[A-Z])(?=[A-Z][a-z])", " ")
        End Function

    End Module

    ''' <summary>
    ''' Reads the page settings of a help project from its options file (.hproj), an XML file such
    ''' as &lt;HelpProject&gt;&lt;DocType&gt;XHTML 1.0 Transitional&lt;/DocType&gt;&lt;/HelpProject&gt;.
    ''' </summary>
    Public Class DocTypeClassifier

        Private Shared Function ReadDocType(ByVal optionsFile As String) As String
            Dim doc As New XmlDocument
            doc.Load(optionsFile)
            Dim node As XmlNode = doc.SelectSingleNode("//DocType")
            If node Is Nothing Then Return String.Empty
            Return node.InnerText.ToLowerInvariant()
        End Function

        ''' <summary>"frameset", "transitional" (or "loose") or, for anything else, "strict".</summary>
        Public Shared Function GetDocTypeFromConfig(ByVal optionsFile As String) As String
            Dim docType As String = ReadDocType(optionsFile)
            If docType.Contains("frameset") Then Return "frameset"
            If docType.Contains("transitional") OrElse docType.Contains("loose") Then Return "transitional"
            Return "strict"
        End Function

        Public Shared Function GetUseXhtmlFromConfig(ByVal optionsFile As String) As Boolean
            Return ReadDocType(optionsFile).Contains("xhtml")
        End Function

    End Class

    ''' <summary>
    ''' Makes a page a complete document of the chosen document type.
    ''' </summary>
    Public Class TidyParse

        ''' <summary>
        ''' Puts the page into an html element with head, title and body, behind the DOCTYPE of
        ''' "strict", "transitional" or "frameset", as XHTML 1.0 when useXhtml is True and as HTML
        ''' 4.01 otherwise. Content outside head and body moves into body (head elements into
        ''' head). options is kept for callers that pass tidy settings; none are read.
        ''' </summary>
        Public Shared Sub Parse(ByRef html As String, ByVal options As Object, ByVal docType As String, ByVal useXhtml As Boolean)
            Dim doc As New HtmlDocument
            doc.OptionWriteEmptyNodes = useXhtml
            doc.LoadHtml(html)
            For Each node As HtmlNode In doc.DocumentNode.ChildNodes.ToArray()
                If node.NodeType = HtmlNodeType.Comment AndAlso node.OuterHtml.StartsWith("<!DOCTYPE", StringComparison.OrdinalIgnoreCase) Then node.Remove()
            Next
            Dim root As HtmlNode = doc.DocumentNode.SelectSingleNode("/html")
            If root Is Nothing Then
                root = doc.CreateElement("html")
                For Each node As HtmlNode In doc.DocumentNode.ChildNodes.ToArray()
                    node.Remove()
                    root.AppendChild(node)
                Next
                doc.DocumentNode.AppendChild(root)
            End If
            Dim head As HtmlNode = root.SelectSingleNode("head")
            If head Is Nothing Then
                head = doc.CreateElement("head")
                root.PrependChild(head)
            End If
            Dim body As HtmlNode = root.SelectSingleNode("body")
            If body Is Nothing AndAlso docType <> "frameset" Then
                body = doc.CreateElement("body")
                root.AppendChild(body)
            End If
            For Each node As HtmlNode In root.ChildNodes.ToArray()
                If node Is head OrElse node Is body OrElse node.Name = "frameset" Then Continue For
                node.Remove()
                If node.Name = "title" OrElse node.Name = "meta" OrElse node.Name = "link" OrElse node.Name = "style" Then
                    head.AppendChild(node)
                ElseIf body IsNot Nothing Then
                    body.AppendChild(node)
                End If
            Next
            If head.SelectSingleNode("title") Is Nothing Then head.PrependChild(doc.CreateElement("title"))
            If useXhtml Then root.SetAttributeValue("xmlns", "http://www.w3.org/1999/xhtml")

            Dim kind As String = "Strict"
            Dim dtd As String = "strict"
            If docType = "transitional" Then
                kind = "Transitional"
                dtd = If(useXhtml, "transitional", "loose")
            ElseIf docType = "frameset" Then
                kind = "Frameset"
                dtd = "frameset"
            End If
            Dim declaration As String
            If useXhtml Then
                declaration = "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 " & kind & "//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-" & dtd & ".dtd"">"
            Else
                declaration = "<!DOCTYPE HTML PUBLIC ""-//W3C//DTD HTML 4.01" & If(kind = "Strict", "", " " & kind) & "//EN"" ""http://www.w3.org/TR/html4/" & dtd & ".dtd"">"
            End If
            html = declaration & Environment.NewLine & root.OuterHtml
        End Sub

    End Class

End Namespace
