''' <summary>
''' Prepares text for the XML descriptions. XmlTextWriter escapes every ampersand, and
''' HelpGenUtils.CorrectXml then restores the references written here, so they reach the XML as
''' references.
''' </summary>
Public Module ProcessSpecialChars

    Private ReadOnly mobjSpecialChars As New SpecialChars

    ''' <summary>
    ''' Characters beyond ASCII become numeric references ("é" gives "&amp;#233;"); &lt;, &gt; and
    ''' " become "&amp;lt;", "&amp;gt;" and "&amp;quot;"; a named HTML entity in the text becomes
    ''' its numeric reference through SpecialChars ("&amp;eacute;" gives "&amp;#233;"). Control
    ''' characters, which XML 1.0 cannot hold at all, are left out.
    ''' </summary>
    Public Function ReplaceSpecialChars(ByVal text As String) As String
        If String.IsNullOrEmpty(text) Then Return String.Empty
        Dim sb As New System.Text.StringBuilder
        Dim i As Integer = 0
        While i < text.Length
            Dim c As Char = text.Chars(i)
            If c = "&"c Then
                Dim semicolon As Integer = text.IndexOf(";"c, i)
                Dim numCode As String = String.Empty
                If semicolon > i + 1 Then numCode = mobjSpecialChars.GetNumCode(text.Substring(i, semicolon - i + 1))
                If numCode.Length > 0 Then
                    sb.Append(numCode)
                    i = semicolon + 1
                    Continue While
                End If
                sb.Append(c)
            ElseIf c = "<"c Then
                sb.Append("&lt;")
            ElseIf c = ">"c Then
                sb.Append("&gt;")
            ElseIf c = """"c Then
                sb.Append("&quot;")
            ElseIf AscW(c) > 126 Then
                sb.Append("&#" & Char.ConvertToUtf32(text, i) & ";")
                If Char.IsHighSurrogate(c) Then i += 1
            ElseIf AscW(c) >= 32 OrElse c = vbTab OrElse c = vbCr OrElse c = vbLf Then
                sb.Append(c)
            End If
            i += 1
        End While
        Return sb.ToString()
    End Function

End Module
