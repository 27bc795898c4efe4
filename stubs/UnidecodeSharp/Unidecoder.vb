' Replacement for the UnidecodeSharp library (BinaryAnalysis.UnidecodeSharp), which NuGet does not
' serve: Unicode text to plain ASCII, for the Latin letters that file names are made of.
Imports System.Text

Namespace BinaryAnalysis.UnidecodeSharp

    Public Module Unidecoder

        ''' <summary>Latin letters that do not decompose into a base letter and marks.</summary>
        Private ReadOnly Spelled As New Dictionary(Of Char, String) From {
            {"ß"c, "ss"}, {"æ"c, "ae"}, {"Æ"c, "AE"}, {"ø"c, "o"}, {"Ø"c, "O"}, {"œ"c, "oe"}, {"Œ"c, "OE"},
            {"ł"c, "l"}, {"Ł"c, "L"}, {"đ"c, "d"}, {"Đ"c, "D"}, {"ð"c, "d"}, {"Ð"c, "D"}, {"þ"c, "th"},
            {"Þ"c, "Th"}, {"ħ"c, "h"}, {"Ħ"c, "H"}, {"ı"c, "i"}, {"ĳ"c, "ij"}, {"Ĳ"c, "IJ"}, {"ŀ"c, "l"},
            {"Ŀ"c, "L"}, {"ŉ"c, "'n"}, {"ŋ"c, "ng"}, {"Ŋ"c, "NG"}, {"ſ"c, "s"}, {"ŧ"c, "t"}, {"Ŧ"c, "T"}}

        ''' <summary>
        ''' Accents are dropped by decomposition ("é" gives "e"), the letters above are spelled out,
        ''' and any other character beyond ASCII is left out.
        ''' </summary>
        Public Function Unidecode(ByVal text As String) As String
            If String.IsNullOrEmpty(text) Then Return String.Empty
            Dim sb As New StringBuilder
            For Each c As Char In text.Normalize(NormalizationForm.FormD)
                If AscW(c) < 128 Then
                    sb.Append(c)
                ElseIf Spelled.ContainsKey(c) Then
                    sb.Append(Spelled(c))
                End If
            Next
            Return sb.ToString()
        End Function

    End Module

End Namespace
