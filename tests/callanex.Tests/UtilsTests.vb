Imports System.IO
Imports System.Text
Imports System.Xml
Imports HtmlHelpContentTree

''' <summary>The rules under the XML descriptions, the pages, the index and the help project.</summary>
Public Class UtilsTests

    ''' <summary>
    ''' Each file gets its own new temporary folder, so files with the same name never clash; the
    ''' folder is kept.
    ''' </summary>
    Private Shared Function TempFile(ByVal name As String, ByVal content As String) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "callanex-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim file As String = Path.Combine(folder, name)
        IO.File.WriteAllText(file, content)
        Return file
    End Function

    <Fact>
    Public Sub SpecialCharsSurviveTheXmlDescription()
        Dim stream As New MemoryStream
        Dim writer As New XmlTextWriter(stream, Encoding.UTF8)
        writer.WriteStartElement("Form")
        ' Mixes a named entity, markup characters, quotes, a non-Latin letter and the control
        ' character ChrW(1) in one attribute.
        writer.WriteAttributeString("Text", ProcessSpecialChars.ReplaceSpecialChars("Café &eacute; <Fish & Chips> ""Ω""" & ChrW(1)))
        writer.WriteEndElement()
        writer.Flush()
        ' The byte-order mark that the UTF-8 writer puts into the stream is trimmed before
        ' CorrectXml runs.
        Dim xml As String = HelpGenUtils.CorrectXml(Encoding.UTF8.GetString(stream.ToArray()).TrimStart(ChrW(&HFEFF)))
        Dim doc As New XmlDocument
        doc.LoadXml(xml)
        ' Reading back yields the resolved entity and no control character; é appears in the XML
        ' as &#233;.
        Assert.Equal("Café é <Fish & Chips> ""Ω""", doc.DocumentElement.GetAttribute("Text"))
        Assert.Contains("&#233;", xml)
    End Sub

    <Fact>
    Public Sub AttributeValueAndCamelCase()
        Dim doc As New XmlDocument
        doc.LoadXml("<c Name=""x"" />")
        ' A missing attribute gives an empty string rather than Nothing.
        Assert.Equal("x", hgutils.Utils.GetXmlAttributeValue(doc.DocumentElement.Attributes("Name")))
        Assert.Equal("", hgutils.Utils.GetXmlAttributeValue(doc.DocumentElement.Attributes("Text")))
        ' A run of capitals such as "OK" stays together and splits only before the next word.
        Assert.Equal("First Name", hgutils.Utils.SplitCamelCase("FirstName"))
        Assert.Equal("OK Button", hgutils.Utils.SplitCamelCase("OKButton"))
    End Sub

    <Fact>
    Public Sub TidyMakesCompleteDocuments()
        Dim page As String = "<HTML>"
        ' Parse rewrites page through its reference argument. "strict" without XHTML adds the HTML
        ' 4.01 doctype and fills in head, title and body.
        hgutils.TidyParse.Parse(page, Nothing, "strict", False)
        Assert.StartsWith("<!DOCTYPE HTML PUBLIC ""-//W3C//DTD HTML 4.01//EN""", page)
        Assert.Contains("<head><title></title></head><body></body>", page)

        page = "<title>T</title><p>One<br></p>"
        ' "transitional" with XHTML gives the XHTML 1.0 Transitional doctype, an xmlns root and a
        ' self-closed br.
        hgutils.TidyParse.Parse(page, Nothing, "transitional", True)
        Assert.StartsWith("<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN""", page)
        Assert.Contains("<html xmlns=""http://www.w3.org/1999/xhtml""><head><title>T</title></head><body><p>One<br /></p></body></html>", page)
    End Sub

    <Fact>
    Public Sub DocTypeComesFromTheOptionsFile()
        ' With no .hproj beside the help project, the doc type is strict and not XHTML; a DocType
        ' of "XHTML 1.0 Frameset" turns it into frameset, XHTML and the forms2xhtml.xsl transform.
        AppSettings.HelpProjectFile = TempFile("Help.hhp", "[OPTIONS]")
        Assert.Equal("strict", AppSettings.DefaultDocType)
        Assert.False(AppSettings.DefaultUseXhtml)
        IO.File.WriteAllText(Path.ChangeExtension(AppSettings.HelpProjectFile, ".hproj"), "<HelpProject><DocType>XHTML 1.0 Frameset</DocType></HelpProject>")
        Assert.Equal("frameset", AppSettings.DefaultDocType)
        Assert.True(AppSettings.DefaultUseXhtml)
        Assert.EndsWith("forms2xhtml.xsl", AppSettings.Forms2htmlFile)
    End Sub

    <Fact>
    Public Sub ValuesFromTheHelpProject()
        ' Keys match regardless of case and spaces around "=", relative paths resolve against the
        ' .hhp folder, and a missing key gives "".
        Dim hhp As String = TempFile("Help.hhp", "[OPTIONS]" & vbCrLf & "Contents file=toc\Help.hhc" & vbCrLf & "index file = Help.hhk" & vbCrLf)
        Dim folder As String = Path.GetDirectoryName(hhp)
        Assert.Equal(Path.Combine(folder, "toc", "Help.hhc"), hgaddin2.Utils.GetValueFromHHP(hhp, "contents file"))
        Assert.Equal(Path.Combine(folder, "Help.hhk"), hgaddin2.Utils.GetValueFromHHP(hhp, "Index file"))
        Assert.Equal("", hgaddin2.Utils.GetValueFromHHP(hhp, "default topic"))
    End Sub

    ''' <summary>
    ''' A freshly created index parses to no items. A keyword repeated in other case, or an empty
    ''' one, gets Nothing back.
    ''' </summary>
    <Fact>
    Public Sub IndexRoundTripKeepsEachEntryOnce()
        Dim hhk As String = TempFile("Help.hhk", "")
        Dim folder As String = Path.GetDirectoryName(hhk)
        hgaddin2.Utils.CreateIndexFile(hhk)
        Dim separator As String = Nothing
        Dim items As List(Of IndexItem) = HHKParser.ParseHHK(hhk, separator)
        Assert.Empty(items)
        items.Add(HtmlHelpContentTree.Utils.CreateIndexItem("Fish & Chips", Path.Combine(folder, "pages", "Menu.htm"), folder, items, False))
        Assert.Null(HtmlHelpContentTree.Utils.CreateIndexItem("fish & chips", Path.Combine(folder, "pages", "Menu.htm"), folder, items, False))
        Assert.Null(HtmlHelpContentTree.Utils.CreateIndexItem("", Path.Combine(folder, "Menu.htm"), folder, items, False))
        ' The page is stored relative to the index folder with forward slashes, and the vbLf
        ' separator used for writing is reported back by the parser.
        HtmlHelpContentTree.Utils.WriteIndexFile(hhk, items, vbLf)

        items = HHKParser.ParseHHK(hhk, separator)
        Assert.Equal(vbLf, separator)
        Assert.Equal("Fish & Chips", Assert.Single(items).Keyword)
        Assert.Equal("pages/Menu.htm", items(0).Local)
    End Sub

    ''' <summary>
    ''' An entity-escaped caption and its plain form count as the same keyword; the file keeps ä as
    ''' a character but writes &lt; as &amp;lt;.
    ''' </summary>
    <Fact>
    Public Sub EscapedAndPlainCaptionsMakeOneIndexEntryOfText()
        Dim hhk As String = TempFile("Help.hhk", "")
        Dim page As String = Path.Combine(Path.GetDirectoryName(hhk), "Invoice.htm")
        Dim items As New List(Of IndexItem)
        items.Add(HtmlHelpContentTree.Utils.CreateIndexItem("K&#228;ufer &lt;Firma&gt;", page, Path.GetDirectoryName(hhk), items, False))
        Assert.Null(HtmlHelpContentTree.Utils.CreateIndexItem("Käufer <Firma>", page, Path.GetDirectoryName(hhk), items, False))
        HtmlHelpContentTree.Utils.WriteIndexFile(hhk, items, vbCrLf)

        Assert.Contains("value=""Käufer &lt;Firma", IO.File.ReadAllText(hhk))
        Assert.Equal("Käufer <Firma>", Assert.Single(HHKParser.ParseHHK(hhk, Nothing)).Keyword)
    End Sub

    <Fact>
    Public Sub FileNamesAreAscii()
        ' Trims the text, spells out ß, Œ and Ł, drops diacritics and punctuation, and joins the
        ' words with underscores.
        Assert.Equal("Strasse_OEuvre_Lodz", HelpGenUtils.NormalizeText(" Straße Œuvre Łódź! "))
    End Sub

    ''' <summary>
    ''' Order.xml holds 4 top-level controls, the check box nested in the group, and each TextBox
    ''' bookmarked to the label before it.
    ''' </summary>
    <Fact>
    Public Sub FormDescriptionIsReadWithItsControls()
        Dim sample As New Sample()
        sample.Settings()
        Dim file As String = Path.Combine(sample.Folder, "forms", "Order.xml")
        Dim loaded As New XmlForm
        loaded.Load(file)
        Assert.Equal("Order", loaded.Caption)
        Assert.Equal(4, loaded.Controls.Count)

        Dim document As New XmlDocument
        document.Load(file)
        Dim form As New XmlForm(document, Path.Combine(sample.RootFolder, "images", "Order.png"), Path.Combine(sample.RootFolder, "Order.htm"))
        Dim names As New List(Of String)
        For Each control As XmlControl In form.Controls
            names.Add(control.Name)
        Next
        Assert.Equal({"lblCustomer", "txtCustomer", "grpDelivery", "btnSave"}, names)
        Dim group As XmlControl = CType(form.Controls("grpDelivery"), XmlControl)
        Assert.Equal("Express", CType(group.Controls("chkExpress"), XmlControl).Caption)

        Dim written As XmlElement = form.XmlDocument().DocumentElement
        Dim field As XmlElement = CType(written.SelectSingleNode("//TextBox[@Name='txtCustomer']"), XmlElement)
        Assert.Equal("Customer", field.GetAttribute("Caption"))
        Assert.Equal("lblCustomer", field.GetAttribute("Bookmark"))
        Assert.Equal("grpDelivery", CType(written.SelectSingleNode("//GroupBox"), XmlElement).GetAttribute("Bookmark"))
        ' The picture path is written relative to the page folder with a forward slash.
        Assert.Equal("images/Order.png", written.GetAttribute("PicFileName"))
        Assert.Equal("42", written.GetAttribute("HelpContextId"))
    End Sub

    ''' <summary>
    ''' The ampersand mnemonic is removed from the menu caption while the ellipsis stays.
    ''' </summary>
    <Fact>
    Public Sub MenuCaptionLosesItsMnemonicNotItsReferences()
        Dim document As New XmlDocument
        document.LoadXml("<Form Name=""InvoiceForm"" Text=""Invoice""><Menus><MenuStrip Name=""mnuMain"" Caption=""mnuMain""><ToolStripControls>" & _
                         "<ToolStripMenuItem Name=""mnuPrint"" Caption=""&amp;Print…"" /></ToolStripControls></MenuStrip></Menus></Form>")
        Dim folder As String = Path.GetDirectoryName(TempFile("Invoice.htm", ""))
        Dim form As New XmlForm(document, Path.Combine(folder, "images", "Invoice.png"), Path.Combine(folder, "Invoice.htm"))
        Dim item As XmlElement = CType(form.XmlDocument().SelectSingleNode("//ToolStripMenuItem"), XmlElement)
        Assert.Equal("Print…", item.GetAttribute("Caption"))
    End Sub

    ''' <summary>
    ''' Two items named alike inside a submenu make Parse return nonzero for the whole menu.
    ''' </summary>
    <Fact>
    Public Sub AMenuWithAnItemThatFailsToParseFailsToo()
        Dim menu As New XmlMenu
        Assert.NotEqual(0, menu.Parse("<MenuStrip Name=""mnuMain""><ToolStripControls><ToolStripMenuItem Name=""mnuFile""><ToolStripControls>" & _
                                      "<ToolStripMenuItem Name=""mnuOpen"" /><ToolStripMenuItem Name=""mnuOpen"" /></ToolStripControls></ToolStripMenuItem></ToolStripControls></MenuStrip>"))
    End Sub

    ''' <summary>
    ''' An unset Tag yields Nothing, a CControl without a name takes its Caption, and a zero window
    ''' handle yields no design pane.
    ''' </summary>
    <Fact>
    Public Sub ValuesThatAreNotThereGiveTheirFallback()
        Assert.Null(New WinFormProperty(New Label(), ComponentModel.TypeDescriptor.GetProperties(GetType(Label))("Tag")).Value)
        Assert.Equal("OK", New CControl With {.Caption = "OK"}.Name)
        Assert.Null(WpfWindow.GetWpfDesignPane(IntPtr.Zero))
    End Sub

End Class
