' CheckLicense below is a stand-in: the vendor's licence verification is not rebuilt here, so it
' always refuses and tells the user why. The other members are the add-in's own code.
Imports System.IO

Namespace Global.hgaddin2

    Public Module Utils

        ''' <summary>
        ''' Stand-in for the vendor's licence verification: it always refuses.
        ''' </summary>
        Public Function CheckLicense(ByVal product As String) As Boolean
            MessageBox.Show("The licence of " & product & " cannot be verified: the licence service is not part of this build.", _
                            product, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False
        End Function

        ''' <summary>
        ''' The value of key in an HTML Help Workshop project (INI style, "Contents file=x.hhc"),
        ''' the key matched in any case. A file name is made absolute from the project's folder.
        ''' "" when the key is absent.
        ''' </summary>
        Public Function GetValueFromHHP(ByVal hhpFile As String, ByVal key As String) As String
            For Each line As String In File.ReadAllLines(hhpFile)
                Dim equals As Integer = line.IndexOf("="c)
                If equals > 0 AndAlso String.Equals(line.Substring(0, equals).Trim(), key, StringComparison.OrdinalIgnoreCase) Then
                    Dim value As String = line.Substring(equals + 1).Trim()
                    If value.Length = 0 Then Return value
                    Return Path.Combine(Path.GetDirectoryName(Path.GetFullPath(hhpFile)), value.Replace("\"c, Path.DirectorySeparatorChar))
                End If
            Next
            Return String.Empty
        End Function

        ''' <summary>An index with no entries.</summary>
        Public Sub CreateIndexFile(ByVal hhkFile As String)
            HtmlHelpContentTree.Utils.WriteIndexFile(hhkFile, New List(Of HtmlHelpContentTree.IndexItem), vbCrLf)
        End Sub

        ''' <summary>
        ''' The help editor is a program of its own, looked for as HelpEditor.exe in the shared app
        ''' data folder "Help Generator"; its folder "projectfolder" holds the page templates.
        ''' </summary>
        Public Function HelpEditorPath() As String
            Return Path.Combine(callanex.AppSettings.CommonAppDataFolder(), "HelpEditor.exe")
        End Function

        Public Sub OpenHelpEditor(ByVal hhpFile As String)
            Process.Start(HelpEditorPath(), """" & hhpFile & """")
        End Sub

        ''' <summary>Shows the folder in the desktop's file manager.</summary>
        Public Sub OpenFolder(ByVal folder As String)
            Try
                Process.Start(folder)
            Catch ex As Exception
                MessageBox.Show("The folder " & folder & " cannot be opened: " & ex.Message, callanex.AppSettings.AppProduct, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End Sub

    End Module

End Namespace
