Imports System.IO
Imports System.Web
Imports HtmlAgilityPack

''' <summary>
''' The keyword index of an HTML Help project (.hhk), a sitemap of OBJECT entries, each with a
''' Name param (the keyword) and a Local param (the page, relative to the index file's folder).
''' </summary>
Namespace Global.HtmlHelpContentTree

    Public Class IndexItem
        Public Keyword As String
        Public Local As String
    End Class

    Public Class HHKParser

        ''' <summary>
        ''' Every sitemap entry of the file, nested keywords included, in file order.
        ''' lineSeparator receives the file's line break ("\r\n" unless the file uses "\n").
        ''' </summary>
        Public Shared Function ParseHHK(ByVal hhkFile As String, ByRef lineSeparator As String) As List(Of IndexItem)
            Dim text As String = File.ReadAllText(hhkFile)
            lineSeparator = If(text.Contains(vbLf) AndAlso Not text.Contains(vbCrLf), vbLf, vbCrLf)
            Dim doc As New HtmlDocument
            doc.LoadHtml(text)
            Dim items As New List(Of IndexItem)
            Dim objects As HtmlNodeCollection = doc.DocumentNode.SelectNodes("//object[@type='text/sitemap']")
            If objects Is Nothing Then Return items
            For Each entry As HtmlNode In objects
                Dim name As HtmlNode = entry.SelectSingleNode("param[@name='Name']")
                Dim local As HtmlNode = entry.SelectSingleNode("param[@name='Local']")
                If name Is Nothing Then Continue For
                Dim item As New IndexItem
                item.Keyword = HtmlEntity.DeEntitize(name.GetAttributeValue("value", ""))
                If local IsNot Nothing Then item.Local = HtmlEntity.DeEntitize(local.GetAttributeValue("value", ""))
                items.Add(item)
            Next
            Return items
        End Function

    End Class

    Public Module Utils

        ''' <summary>
        ''' An entry for the keyword pointing at htmlFile, relative to rootFolder. The keyword may
        ''' hold HTML references, as captions made for the XML descriptions do: the entry keeps the
        ''' text that they stand for. Nothing for an empty keyword, or when items already hold that
        ''' text for that page and allowDuplicates is False.
        ''' </summary>
        Public Function CreateIndexItem(ByVal keyword As String, ByVal htmlFile As String, ByVal rootFolder As String, _
                                        ByVal items As List(Of IndexItem), ByVal allowDuplicates As Boolean) As IndexItem
            If String.IsNullOrEmpty(keyword) Then Return Nothing
            keyword = HtmlEntity.DeEntitize(keyword)
            Dim folder As New Uri(Path.GetFullPath(rootFolder).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar)
            Dim local As String = Uri.UnescapeDataString(folder.MakeRelativeUri(New Uri(Path.GetFullPath(htmlFile))).ToString())
            If Not allowDuplicates Then
                For Each item As IndexItem In items
                    If String.Equals(item.Keyword, keyword, StringComparison.OrdinalIgnoreCase) AndAlso _
                       String.Equals(item.Local, local, StringComparison.OrdinalIgnoreCase) Then Return Nothing
                Next
            End If
            Dim result As New IndexItem
            result.Keyword = keyword
            result.Local = local
            Return result
        End Function

        ''' <summary>
        ''' Writes the items as an HTML Help index, one entry a keyword, with lineSeparator between
        ''' lines (a CR LF when it is empty).
        ''' </summary>
        Public Sub WriteIndexFile(ByVal hhkFile As String, ByVal items As List(Of IndexItem), ByVal lineSeparator As String)
            If String.IsNullOrEmpty(lineSeparator) Then lineSeparator = vbCrLf
            Dim sb As New System.Text.StringBuilder
            sb.Append("<!DOCTYPE HTML PUBLIC ""-//IETF//DTD HTML//EN"">" & lineSeparator)
            sb.Append("<HTML>" & lineSeparator & "<HEAD>" & lineSeparator)
            sb.Append("<!-- Sitemap 1.0 -->" & lineSeparator & "</HEAD><BODY>" & lineSeparator & "<UL>" & lineSeparator)
            For Each item As IndexItem In items
                sb.Append(vbTab & "<LI> <OBJECT type=""text/sitemap"">" & lineSeparator)
                sb.Append(vbTab & vbTab & "<param name=""Name"" value=""" & HttpUtility.HtmlAttributeEncode(item.Keyword) & """>" & lineSeparator)
                If item.Local IsNot Nothing Then
                    sb.Append(vbTab & vbTab & "<param name=""Local"" value=""" & HttpUtility.HtmlAttributeEncode(item.Local) & """>" & lineSeparator)
                End If
                sb.Append(vbTab & vbTab & "</OBJECT>" & lineSeparator)
            Next
            sb.Append("</UL>" & lineSeparator & "</BODY></HTML>" & lineSeparator)
            File.WriteAllText(hhkFile, sb.ToString())
        End Sub

    End Module

End Namespace
