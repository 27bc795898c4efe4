' Generates help topics for the forms of a Visual Studio solution through the IDE automation
' model, covering Windows Forms, WPF windows and C++ headers marked as CppForm. Start hides the
' IDE's windows, then ParseProjects reads each supported project file into mSupportedProjectItems.
' Each item the solution can locate has its designer opened, described as XML, captured as PNG
' screenshots and transformed by an XSLT stylesheet into an .htm page. Forms described
' successfully are gathered in _xmlForms, which then feeds a forms page, the help contents file
' and the .hhk index. The window lists are shared between Start and ProcessWinForm and are
' released at the end of Start, so one instance serves a single run.
#Region "Imports"

Imports EnvDTE80
Imports System.IO
Imports System.Text
Imports System.Web.HttpUtility
Imports System.Drawing.Imaging
Imports HtmlAgilityPack
Imports System.Xml
Imports System.Xml.Xsl
Imports HtmlHelpContentTree
Imports System.Web
Imports hgutils.TidyParse
Imports hgaddin2.Utils
Imports EnvDTE

#End Region

Public Class Processor

	''' <summary>
	''' Rebuilt by each ParseProjects call; holds one SupportedProjectItem per form found in the
	''' project files, in project order.
	''' </summary>
	Private mSupportedProjectItems As Collection
	''' <summary>
	''' Forms whose XML description succeeded; Start's summary, CreateFormsFile and UpdateIndexFile
	''' all read this list, so its count is the number of topics reported.
	''' </summary>
	Private _xmlForms As List(Of XmlForm) = New List(Of XmlForm)
	''' <summary>
	''' Windows that Start found visible and hid; ProcessWinForm checks it to tell a designer that
	''' was open before the run from one this run opened.
	''' </summary>
	Private mWindows As List(Of Window) = New List(Of Window)
	''' <summary>
	''' Project items whose designer windows ProcessWinForm closed; Start reopens each in designer
	''' view after processing.
	''' </summary>
	Private mReopenWindows As List(Of EnvDTE.ProjectItem) = New List(Of EnvDTE.ProjectItem)
	''' <summary>
	''' XAML items closed by CloseWPFDesigners before processing; reopened in designer view at the
	''' end of Start.
	''' </summary>
	Private mReopenProjectItems As List(Of EnvDTE.ProjectItem) = New List(Of EnvDTE.ProjectItem)
	''' <summary>
	''' Set once the user agrees to continue under source control; after that no further
	''' source-control prompt is shown in this run.
	''' </summary>
	Private mIsProcessAllowedUnderSourceControl As Boolean = False

	''' <summary>
	''' Zero means unsupported: IsProjectSupported returns kind &gt; 0.
	''' </summary>
	Friend Enum ProjectKind
		pkUndefined = 0
		pkVB = 1
		pkCS = 2
		pkCPP = 3
	End Enum
	''' <summary>
	''' Chosen by ParseProjectFile from the item's element and SubType, then used to pick the
	''' processing path and the XSLT stylesheet.
	''' </summary>
	Friend Enum ComponentKind
		kkUndefined = 0
		kkWinComponent = 1
		kkWebComponent = 2
		kkWPFComponent = 3
	End Enum

#Region "Properties"

	Friend Property SupportedProjectItems() As Collection
		Get
			Return Me.mSupportedProjectItems
		End Get
		Set(ByVal Value As Collection)
			Me.mSupportedProjectItems = Value
		End Set
	End Property

	''' <summary>
	''' Gives the project type label written into each form's XML. An ASP.NET version property wins
	''' over the project kind; an unknown kind yields the kind GUID wrapped as ?-kind-?, and any
	''' automation failure yields an empty string.
	''' </summary>
	Private ReadOnly Property ProjectType(ByVal project As EnvDTE.Project) As String
		Get
			Try
				If Not String.IsNullOrEmpty(AspNetVersion(project)) Then Return PROJECT_TYPE_ASP_NET
				' Upper-casing lets lower-case GUIDs match the upper-case constants.
				Select Case project.Kind.ToUpper()
					Case PROJECT_KIND_VB_NET
						Return PROJECT_TYPE_VB_NET
					Case PROJECT_KIND_CS
						Return PROJECT_TYPE_CS
					Case PROJECT_KIND_JS
						Return PROJECT_TYPE_JS
					Case PROJECT_KIND_CPP
						Return PROJECT_TYPE_CPP
					Case PROJECT_KIND_ASP_NET
						Return PROJECT_TYPE_ASP_NET
					Case Else
						Return "?-" & project.Kind & "-?"
				End Select
			Catch
			End Try
			Return ""
		End Get
	End Property

#End Region

#Region "Methods for solution processing"

	''' <summary>
	''' Closes visible windows whose caption ends in xaml in any letter case, saving them and
	''' recording their items for reopening. Closing a window changes applicationObject.Windows, so
	''' after each close the scan restarts through recursion instead of continuing the enumeration;
	''' it ends when a full pass finds no such window.
	''' </summary>
	Private Sub CloseWPFDesigners(ByVal applicationObject As EnvDTE80.DTE2)
		For Each w As Window In applicationObject.Windows
			If w.Visible AndAlso w.Caption.ToLower.EndsWith("xaml") Then
				mReopenProjectItems.Add(w.ProjectItem)
				w.ProjectItem.Document.Close(EnvDTE.vsSaveChanges.vsSaveChangesYes)
				CloseWPFDesigners(applicationObject)
				Exit For
			End If
		Next
	End Sub

	''' <summary>
	''' Runs one whole generation pass. Visible windows are hidden so designers can be captured, and
	''' everything hidden or closed is brought back before the result is reported.
	''' </summary>
	Friend Sub Start(ByVal solutionObject As EnvDTE.Solution, ByVal applicationObject As EnvDTE80.DTE2)

		Dim ex As Exception

		Try
			' The same command is sent again after processing, so the pair relies on
			' View.FullScreen toggling; failures are ignored so a missing command does not stop
			' the run.
			applicationObject.ExecuteCommand("View.FullScreen", "")
		Catch ex
		End Try

		CloseWPFDesigners(applicationObject)

		' DoEvents after each hide lets the IDE apply the change before the next window is
		' handled.
		For Each w As Window In applicationObject.Windows
			If w.Visible = True Then
				mWindows.Add(w)
				w.Visible = False
				Application.DoEvents()
			End If
		Next

		ParseProjects(solutionObject, applicationObject)

		Try
			applicationObject.ExecuteCommand("View.FullScreen", "")
		Catch ex
		End Try

		Application.DoEvents()

		Dim tmp_itm As EnvDTE.ProjectItem
		Dim tmp_win As EnvDTE.Window
		' Designers closed by ProcessWinForm and XAML documents closed by CloseWPFDesigners are
		' both reopened in designer view and activated.
		For Each tmp_itm In mReopenWindows
			tmp_win = tmp_itm.Open(EnvDTE.Constants.vsViewKindDesigner)
			tmp_win.Visible = True
			tmp_win.Activate()
			Application.DoEvents()
		Next
		For Each tmp_itm In mReopenProjectItems
			tmp_win = tmp_itm.Open(EnvDTE.Constants.vsViewKindDesigner)
			tmp_win.Visible = True
			tmp_win.Activate()
			Application.DoEvents()
		Next

		' Restoring is wrapped per window so one window that can no longer be shown, such as one
		' closed during processing, does not stop the rest.
		For Each w As Window In mWindows
			Try
				w.Visible = True
			Catch ex
			End Try
		Next

		Application.DoEvents()
		' The lists are set to Nothing here, so a Processor instance is meant for a single call of
		' Start.
		mWindows.Clear()
		mWindows = Nothing
		mReopenWindows.Clear()
		mReopenWindows = Nothing
		mReopenProjectItems.Clear()
		mReopenProjectItems = Nothing

		' Success depends only on at least one form having been described. Index and target-folder
		' files are written only when the configured help project exists, and the help editor is
		' opened in preference to the output folder when it is found.
		If _xmlForms.Count > 0 Then
			MessageBox.Show("Help topic pages and screenshots are created for the " &
				_xmlForms.Count.ToString & " forms",
				"Process completed")
			If File.Exists(AppSettings.HelpProjectFile) Then
				UpdateIndexFile()
				CopyHelpFileTo(GetStartupProjects(solutionObject))
				If File.Exists(HelpEditorPath()) Then
					OpenHelpEditor(AppSettings.HelpProjectFile)
					Return
				End If
			End If
			OpenFolder(AppSettings.RootFolder)
		Else
			MessageBox.Show("Help topic pages are not created", "Process fail")
		End If
	End Sub

	''' <summary>
	''' Collects form items from every supported project first, then processes each one the solution
	''' can locate. A source-control refusal ends the whole pass at once, and any exception ends it
	''' through ReportError, including a project file that cannot be loaded.
	''' </summary>
	Private Sub ParseProjects(ByVal solutionObject As EnvDTE.Solution, ByVal applicationObject As EnvDTE80.DTE2)

		mSupportedProjectItems = New Collection

		Try
			Dim prjItem As EnvDTE.ProjectItem
			Dim supportedProjectItem As SupportedProjectItem

			'Process every projects
			Dim prj As EnvDTE.Project
			Dim Kind As ProjectKind
			For Each prj In solutionObject.Projects
				'Check if project is supported
				If IsProjectSupported(prj, Kind) Then
					' Checked per project and again per item until the user answers Yes once.
					If Not mIsProcessAllowedUnderSourceControl Then
						If StopProcessBecauseIsItemCheckedOut(applicationObject, prj) Then
							Exit Sub
						End If
					End If
					' The HelpProvider reference is added only to projects carrying the WPF
					' project extender, and only when the setting asks for it.
					If ProjectHasExtender(prj, "WPFProjectExtender") Then
						If AppSettings.AddHelpProvider Then
							AddReferenceToHelpProvider(prj)
						End If
					End If
					'Open project file and parse
					ParseProjectFile(prj, Kind)
				End If
			Next

			'Process every item
			For Each supportedProjectItem In mSupportedProjectItems
				'Find appropriate project item object in solution
				prjItem = solutionObject.FindProjectItem(supportedProjectItem.FileName)
				' Items whose files the solution cannot resolve are skipped without notice.
				If Not prjItem Is Nothing Then
					If Not mIsProcessAllowedUnderSourceControl Then
						If StopProcessBecauseIsItemCheckedOut(applicationObject, prjItem) Then
							Exit Sub
						End If
					End If
					supportedProjectItem.ProjectItem = prjItem
					'Process found project item
					ProcessComponent(supportedProjectItem)
				End If
			Next
			' Runs after all items, so the forms page and contents entry list every form processed
			' in this pass.
			CreateFormsFile()
			If AppSettings.AddJavaScript Then
				Dim helpHtm As String = Path.Combine(AppSettings.RootFolder, "help.htm")
				If Not File.Exists(helpHtm) Then
					' The help.htm template comes from the projectfolder subfolder beside the help
					' editor and is copied only when the root folder has none, so an existing copy
					' is kept.
					Dim source As String = IO.Path.Combine(IO.Path.Combine(Path.GetDirectoryName(HelpEditorPath()), "projectfolder"), "help.htm")
					If File.Exists(source) Then
						File.Copy(source, helpHtm)
					End If
				End If
			End If
		Catch ex As Exception
			ReportError(ex)
		End Try
	End Sub

	Private Sub ProcessComponent(ByRef item As SupportedProjectItem)
		' Web components take no action here; every other kind, WPF included, goes through
		' ProcessWinForm.
		Select Case item.Kind
			Case ComponentKind.kkWebComponent
			Case Else
				ProcessWinForm(item)
		End Select
	End Sub

	Private Sub ProcessWinForm(ByRef item As SupportedProjectItem)
		' Output paths share the name from ComponentFileName: for a form named Main they are
		' Main.png in the picture folder, Main.xml in the XML folder and Main.htm in the root
		' folder.
		Dim formName As String = HelpGenUtils.ComponentFileName(item)
		Dim screenFilePath As String = Path.Combine(AppSettings.PictureFolder, formName & ".png")
		Dim htmlFilePath As String = Path.Combine(AppSettings.RootFolder, formName & ".htm")
		Dim xmlDocument As System.Xml.XmlDocument
		Dim xmlFilePath As String = Path.Combine(AppSettings.XmlFolder, formName & ".xml")
		Dim sourceFrm As WinForm = New WinForm(item, "dlg")
		' The designer is activated before the XML is built because the description and the
		' screenshots both use the form's window handle.
		sourceFrm.DesignerWindowActivate()
		xmlDocument = CreateXMLDocumentForWinForm(sourceFrm)
		' A form whose description fails was reported there; its designer is closed if this run
		' opened it, and the form is left out.
		If xmlDocument Is Nothing Then
			sourceFrm.DesignerWindowDeactivate(EnvDTE.vsSaveChanges.vsSaveChangesYes, True)
			Return
		End If
		' Only forms with a description reach the list, which is what Start counts.
		Dim xmlForm As XmlForm = New XmlForm(xmlDocument, screenFilePath, htmlFilePath)
		_xmlForms.Add(xmlForm)
		' From here on the document held by xmlForm is the one saved and transformed.
		xmlDocument = xmlForm.XmlDocument
		' WPF windows are captured as a single pane image; Windows Forms also get a picture per
		' control.
		If sourceFrm.IsWpf Then
			TakeWpfWindowScreenshot(sourceFrm, xmlForm)
		Else
			TakeWinFormScreenshot(sourceFrm, xmlForm)
		End If

		Application.DoEvents()
		If AppSettings.AddHelpProvider Then
			sourceFrm.SetHelpForFormAndItsControls(AppSettings.HelpProvider, xmlForm)
		End If
		' A designer found in mWindows was open before the run, so it is saved and either closed
		' for reopening or hidden again; a designer this run opened is closed instead.
		If mWindows.Contains(sourceFrm.DesignerWindow) Then
			sourceFrm.DesignerWindow.Document.Save()
			If sourceFrm.IsNeedToReopen Then
				mReopenWindows.Add(sourceFrm.ProjectItem)
				' The windows are copied to a list first because closing them changes the
				' document's Windows collection.
				For Each w As EnvDTE.Window In sourceFrm.ProjectItem.Document.Windows.Cast(Of EnvDTE.Window).ToList()
					w.Close(EnvDTE.vsSaveChanges.vsSaveChangesYes)
				Next
			Else
				sourceFrm.DesignerWindow.Visible = False
			End If
		Else
			sourceFrm.DesignerWindowClose()
		End If
		' Saved only after the screenshot and help-provider steps have run.
		xmlDocument.Save(xmlFilePath)
		Dim fileHtml As String = String.Empty
		If item.Kind = ComponentKind.kkWPFComponent Then
			fileHtml = AppSettings.Wpf2htmlFile
		Else
			fileHtml = AppSettings.Forms2htmlFile
		End If
		' A missing stylesheet leaves the XML file written but no topic page for this form.
		If File.Exists(fileHtml) Then
			Dim htmlContent As String = XmlTransform(xmlDocument.DocumentElement.OuterXml, fileHtml, New XsltArgumentList)
			If AppSettings.AddJavaScript Then
				AddScriptToHtml(htmlContent)
			End If
			Parse(htmlContent, Nothing, AppSettings.DefaultDocType, AppSettings.DefaultUseXhtml)
			SaveHtmlContent(htmlContent, htmlFilePath)
		Else
			MessageBox.Show("File " & fileHtml & " not found")
		End If
	End Sub

	''' <summary>
	''' Appends a UTF-8 Content-Type meta element to the first head element and writes the page as
	''' UTF-8, so the declared and actual encodings agree.
	''' </summary>
	Private Sub SaveHtmlContent(ByVal htmlContent As String, ByVal htmlFile As String)
		Dim htmlDocument As HtmlDocument = New HtmlDocument
		htmlDocument.LoadHtml(htmlContent)
		Dim target As HtmlNode = htmlDocument.DocumentNode.SelectSingleNode("//head")
		Dim childNode As HtmlNode = htmlDocument.CreateElement("meta")
		childNode.Attributes.Append("content", "text/html; charset=utf-8")
		childNode.Attributes.Append("http-equiv", "Content-Type")
		target.AppendChild(childNode)
		htmlDocument.Save(htmlFile, System.Text.Encoding.UTF8)
	End Sub

	''' <summary>
	''' Captures the form by its handle without bringing it to the front and saves it as PNG,
	''' creating the folder if needed. Control pictures are taken only after the form picture
	''' succeeds; a null capture ends the method quietly, and other failures go to ReportError.
	''' </summary>
	Private Sub TakeWinFormScreenshot(ByVal frmActual As WinForm, ByVal xmlForm As XmlForm)
		Dim FormScreenShot As System.Drawing.Image = Nothing
		Try
			Dim frmHandle As IntPtr = frmActual.Handle
			Dim hWnd As Integer = frmHandle.ToInt32
			Dim bringWindowToTop As Boolean = False
			FormScreenShot = ScreenshotHelper.CaptureWindowByHwnd(hWnd, bringWindowToTop)
			If FormScreenShot Is Nothing Then
				Return
			End If
			Dim fileName As String = xmlForm.PicFullPath
			Dim directoryName As String = Path.GetDirectoryName(fileName)
			If Not Directory.Exists(directoryName) Then
				Directory.CreateDirectory(directoryName)
			End If
			FormScreenShot.Save(fileName, ImageFormat.Png)
			FormScreenShot.Dispose()
			' Only top-level controls are passed here; TakeWinFormControlScreenshot descends into
			' children itself.
			For Each ctrl As XmlControl In xmlForm.Controls
				TakeWinFormControlScreenshot(frmActual, xmlForm, ctrl)
			Next
		Catch ex As Exception
			ReportError(ex)
		End Try
	End Sub

	''' <summary>
	''' A WPF window is captured as the design-pane rectangle of the application window rather than
	''' by its own handle, and only when the form handle is non-zero and the rectangle is not empty.
	''' No per-control pictures are taken.
	''' </summary>
	Private Sub TakeWpfWindowScreenshot(ByVal frmActual As WinForm, ByVal xmlForm As XmlForm)
		Dim WindowScreenShot As System.Drawing.Image = Nothing
		Try
			Dim frmHandle As IntPtr = frmActual.Handle
			If Not frmHandle = IntPtr.Zero Then
				Dim bounds As Rectangle = frmActual.WPFDesignPaneRectangle
				If bounds.IsEmpty Then
					Return
				End If
				WindowScreenShot = ScreenshotHelper.CaptureWindow(frmActual.AppHandle, False, bounds.Left, bounds.Top, bounds.Width, bounds.Height)

				If WindowScreenShot Is Nothing Then
					Return
				End If
				Dim fileName As String = xmlForm.PicFullPath
				Dim directoryName As String = Path.GetDirectoryName(fileName)
				If Not Directory.Exists(directoryName) Then
					Directory.CreateDirectory(directoryName)
				End If
				WindowScreenShot.Save(fileName, ImageFormat.Png)
				WindowScreenShot.Dispose()
			End If
		Catch ex As Exception
			ReportError(ex)
		End Try
	End Sub

	''' <summary>
	''' Recursive. For a TabControl, the live control is looked up so each TabPage can be
	''' selected before it is captured. The page counter advances only on TabPage children, so
	''' SelectedIndex follows page order: two TabPage children get indexes 0 and 1. A failure on
	''' one page is swallowed and the next page is still tried.
	''' </summary>
	Private Sub TakeWinFormControlScreenshot(ByVal frmActual As WinForm, ByVal xmlForm As XmlForm, ByVal xmlControl As XmlControl)
		Dim tctl As TabControl = Nothing
		Try
			' A lookup failure leaves tctl Nothing, so the children are then visited without
			' selecting pages.
			If xmlControl.ControlType = "TabControl" Then
				Dim path As String = ""
				Try
					path = GetControlFullPath(xmlControl)
					tctl = CType(GetControlFromFullPath(path, frmActual), TabControl)
				Catch ex As Exception
				End Try
			End If
			' Controls without a picture path are not captured, but their children still are.
			If Len(xmlControl.PicFullPath) > 0 Then
				Dim fileName As String = xmlControl.PicFullPath
				Dim picture As Image
				' TabPage coordinates are used as they are, while other controls are shifted by
				' the form's client offset: a control at 10, 20 with an offset of 4, 30 is
				' captured at 14, 50.
				If xmlControl.ControlType = "TabPage" Then
					picture = ScreenshotHelper.CaptureWindow(frmActual.Handle, True, xmlControl.Left, xmlControl.Top, xmlControl.Width, xmlControl.Height)
				Else
					picture = ScreenshotHelper.CaptureWindow(frmActual.Handle, True, xmlControl.Left + xmlControl.FormClientOffset.Left, xmlControl.Top + xmlControl.FormClientOffset.Top, xmlControl.Width, xmlControl.Height)
				End If
				picture.Save(fileName, ImageFormat.Png)
				picture.Dispose()
				Application.DoEvents()
			End If
		Catch ex As Exception
			ReportError(ex)
		End Try
		If Not tctl Is Nothing Then
			Dim pageIndex As Integer = 0
			For Each ctrl As XmlControl In xmlControl.Controls
				Try
					If ctrl.ControlType.StartsWith("TabPage") Then
						tctl.SelectedIndex = pageIndex
						pageIndex = pageIndex + 1
						Application.DoEvents()
						TakeWinFormControlScreenshot(frmActual, xmlForm, ctrl)
						Application.DoEvents()
					End If
				Catch ex As Exception
				End Try
			Next
		Else
			For Each ctrl As XmlControl In xmlControl.Controls
				TakeWinFormControlScreenshot(frmActual, xmlForm, ctrl)
			Next
		End If
	End Sub

	''' <summary>
	''' Resolves a path built by GetControlFullPath to a live control. After the form's two segments
	''' the path alternates type and name, so names sit at odd indexes from 3: for
	''' Form.Main.TabControl.tabs the loop matches tabs among the form's controls. Each later name
	''' is searched in the previous match's Controls; an unmatched name returns Nothing, and an
	''' empty path returns Nothing at once.
	''' </summary>
	Private Function GetControlFromFullPath(ByVal controlPath As String, ByVal frmActual As WinForm) As Control

		Dim found_ctrl As Control = Nothing
		Dim CollectionOfControls As System.Windows.Forms.Control.ControlCollection = Nothing
		If controlPath.Length = 0 Then Return found_ctrl
		Dim lparts() As String = controlPath.Split("."c)
		For p As Integer = 3 To lparts.Length Step 2
			found_ctrl = Nothing
			Dim FoundControl As Boolean = False
			For Each found_ctrl In If(CollectionOfControls Is Nothing, frmActual.Controls, CollectionOfControls)
				Dim ctrl_name As String = String.Empty
				Try
					' Names are read by reflection, so any control type with a Name property can
					' match; a failure leaves the name empty and that control unmatched.
					ctrl_name = CType(found_ctrl.GetType.InvokeMember("Name", Reflection.BindingFlags.GetProperty, Nothing, found_ctrl, Nothing), String)
				Catch ex As Exception
				End Try
				If ctrl_name = lparts(p) Then
					FoundControl = True
					Exit For
				End If
			Next
			If Not FoundControl Then Return Nothing
			' Children are fetched only while another name remains; if they cannot be read, the
			' search stops and the last match is returned.
			If ((p + 2) < lparts.Length) Then
				Try
					CollectionOfControls = found_ctrl.Controls
				Catch ex As Exception
					CollectionOfControls = Nothing
				End Try
				If CollectionOfControls Is Nothing Then Exit For
			End If
		Next
		Return found_ctrl
	End Function


	''' <summary>
	''' Builds the dotted path from the form down to this control, parent segments first. A TabPage
	''' with a non-negative TabPageIndex gets an extra index segment, so a page with index 1 ends in
	''' .[1].
	''' </summary>
	Private Function GetControlFullPath(ByVal rctl As XmlControl) As String
		Dim res As String = rctl.ControlType & "." & rctl.Name
		If rctl.ClassName = "TabPage" Then
			If rctl.TabPageIndex > -1 Then
				res = res & ".[" & rctl.TabPageIndex & "]"
			End If
		End If
		If Not rctl.ParentObjectIsForm Then
			Dim parentControl As XmlControl = DirectCast(rctl.Parent, XmlControl)
			res = GetControlFullPath(parentControl) & "." & res
		Else
			Dim parentForm As XmlForm = DirectCast(rctl.Parent, XmlForm)
			res = parentForm.Type_ & "." & parentForm.Name & "." & res
		End If
		Return res
	End Function

	''' <summary>
	''' Writes the form into memory as a Form element with attributes, a Controls element with one
	''' fragment per control, then the menu. The text goes through CorrectXml before loading. Any
	''' failure is reported and Nothing is returned, which ProcessWinForm treats as leaving the form
	''' out.
	''' </summary>
	Private Function CreateXMLDocumentForWinForm(ByVal winForm As WinForm) As XmlDocument
		Try
			Dim vsnetProcessor As VSNetFormProcessor = New VSNetFormProcessor
			Dim formControls As ControlsCollection = New ControlsCollection
			Dim stream As MemoryStream = New MemoryStream
			Dim xmlDoc As XmlDocument
			Dim xmlWriter As XmlTextWriter = New XmlTextWriter(stream, Encoding.UTF8)
			With xmlWriter
				.Formatting = Formatting.Indented
				.Indentation = 2
				.WriteStartDocument()
				.WriteStartElement("Form")
				.WriteAttributeString("Name", winForm.Name)
				' Text and Caption both carry the caption with special characters replaced.
				.WriteAttributeString("Text", ProcessSpecialChars.ReplaceSpecialChars(winForm.Caption))
				.WriteAttributeString("Caption", ProcessSpecialChars.ReplaceSpecialChars(winForm.Caption))
				.WriteAttributeString("Description", ProcessSpecialChars.ReplaceSpecialChars(winForm.Description))
				.WriteAttributeString("WindowSize", winForm.Width & ", " & winForm.Height)
				.WriteAttributeString("BorderStyle", winForm.BorderStyle)
				.WriteAttributeString("FormNamePrefix", winForm.FormNamePrefix)
				.WriteAttributeString("ClientAreaOffset", winForm.ClientAreaOffsetX & ", " & winForm.ClientAreaOffsetY)
				.WriteAttributeString("SourceProjectType", Me.ProjectType(winForm.Project))
				.WriteAttributeString("OriginalClassName", winForm.Name)
				.WriteAttributeString("SourceProjectName", winForm.Project.Name)
				.WriteAttributeString("SourceProjectFullName", winForm.Project.FullName)
				.WriteAttributeString("HWND", winForm.Handle.ToInt32)

				'Start write controls
				.WriteStartElement("Controls")
				' First tab pages are made visible before the controls are collected.
				vsnetProcessor.SetFirstPageVisibleForTabControls(winForm)
				formControls = vsnetProcessor.ControlsCollectionGet(winForm)
				Dim ctrl As WinFormControl
				For Each ctrl In formControls.Items
					' WPF windows and Windows Forms use different fragment writers for each
					' collected control.
					If winForm.IsWpf Then
						vsnetProcessor.CreateXMLFragmentForAutomationElement(xmlWriter, 0, ctrl, winForm)
					Else
						vsnetProcessor.CreateXMLFragmentForControl(xmlWriter, 0, winForm, ctrl)
					End If
				Next
				'End write controls
				.WriteEndElement()

				vsnetProcessor.ProcessMenuWinForm(winForm, xmlWriter)

				.WriteEndElement()
				.WriteEndDocument()
				.Flush()
			End With
			' The stream is rewound after Flush so the reader starts at the XML declaration.
			stream.Position = 0
			xmlDoc = New XmlDocument
			Using sr As New StreamReader(stream, Encoding.UTF8)
				Dim xmlString As String = sr.ReadToEnd()
				xmlString = HelpGenUtils.CorrectXml(xmlString)
				xmlDoc.LoadXml(xmlString)
			End Using
			Return xmlDoc
		Catch ex As Exception
			ReportError(ex)
			Return Nothing
		End Try
	End Function

	''' <summary>
	''' Compares the kind GUID case-sensitively with the C#, VB and C++ constants; kind is reset to
	''' pkUndefined first, so an unsupported project leaves it zero and returns False.
	''' </summary>
	Friend Shared Function IsProjectSupported(ByVal project As Project, ByRef kind As ProjectKind) As Boolean
		kind = ProjectKind.pkUndefined
		If project.Kind.ToString = PROJECT_KIND_CS Then
			kind = ProjectKind.pkCS
		ElseIf project.Kind.ToString = PROJECT_KIND_VB_NET Then
			kind = ProjectKind.pkVB
		ElseIf project.Kind.ToString = PROJECT_KIND_CPP Then
			kind = ProjectKind.pkCPP
		End If
		Return kind > 0
	End Function

	''' <summary>
	''' Same test as the ByRef overload, for callers that do not need the kind.
	''' </summary>
	Friend Shared Function IsProjectSupported(ByVal project As Project) As Boolean
		Dim kind As ProjectKind = ProjectKind.pkUndefined
		If project.Kind.ToString = PROJECT_KIND_CS Then
			kind = ProjectKind.pkCS
		ElseIf project.Kind.ToString = PROJECT_KIND_VB_NET Then
			kind = ProjectKind.pkVB
		ElseIf project.Kind.ToString = PROJECT_KIND_CPP Then
			kind = ProjectKind.pkCPP
		End If
		Return kind > 0
	End Function

	''' <summary>
	''' Loads the project file as XML in the MSBuild 2003 namespace, so only files using that
	''' namespace yield items. C++ projects go to ParseCppProject; for the others each Compile or
	''' Page item is examined. A load failure propagates to the caller, while errors during the item
	''' scan are swallowed.
	''' </summary>
	Private Sub ParseProjectFile(ByVal project As Project, ByVal kind As ProjectKind)
		Dim doc As XmlDocument = New XmlDocument
		doc.Load(project.FullName)
		Dim nsmgr As New XmlNamespaceManager(doc.NameTable)
		nsmgr.AddNamespace("msb", "http://schemas.microsoft.com/developer/msbuild/2003")

		If kind = ProjectKind.pkCPP Then
			Me.ParseCppProject(project, doc, nsmgr)
		Else
			'Vb and C# projects. Try to found names of form files
			Try
				Dim itemNodes As XmlNodeList = doc.DocumentElement.SelectNodes("/msb:Project/msb:ItemGroup/*[self::msb:Compile or self::msb:Page]", nsmgr)
				If itemNodes Is Nothing Then
					' Do nothing
				Else
					Dim itemAttribute As XmlAttribute
					Dim itemFileName As String
					Dim itemCompilerType As String
					Dim dependentUponExists As Boolean
					Dim mustBeProcessed As Boolean
					Dim componentKind As ComponentKind
					For Each item As XmlNode In itemNodes
						dependentUponExists = False
						itemCompilerType = String.Empty
						itemFileName = ""
						mustBeProcessed = False
						componentKind = ComponentKind.kkUndefined
						itemAttribute = item.Attributes("Include")
						If Not itemAttribute Is Nothing Then
							itemFileName = item.Attributes("Include").Value
							If item.ChildNodes.Count > 0 Then
								For Each nd As XmlNode In item.ChildNodes
									If nd.Name = "SubType" Then
										itemCompilerType = nd.InnerText
									ElseIf nd.Name = "DependentUpon" Then
										dependentUponExists = True
									End If
								Next
							End If
						End If

						' Form1.vb with SubType Form and no DependentUpon counts as a Windows
						' form, while Form1.Designer.vb carrying DependentUpon does not, so each
						' form is listed once. A Page with SubType Designer counts as a WPF
						' window.
						If item.Name = "Compile" And (itemCompilerType = "Form" Or itemCompilerType = "UserControl") And dependentUponExists = False Then
							mustBeProcessed = True
							componentKind = ComponentKind.kkWinComponent
						ElseIf item.Name = "Page" And itemCompilerType = "Designer" Then
							mustBeProcessed = True
							componentKind = ComponentKind.kkWPFComponent
						End If

						If mustBeProcessed Then
							Dim prjItm As SupportedProjectItem = New SupportedProjectItem
							prjItm.Kind = componentKind
							' Include paths are relative to the project file's folder.
							prjItm.FileName = Path.Combine(Path.GetDirectoryName(project.FullName), itemFileName)
							prjItm.Project = project
							mSupportedProjectItems.Add(prjItm)
						End If
					Next
				End If
			Catch ex As Exception
			End Try
		End If
	End Sub

	Private Function DesignerExists(ByRef itemNodes As XmlNodeList, ByVal itemFileName As String) As Boolean
		Try
			Dim itemAttribute As XmlAttribute
			If Not itemNodes Is Nothing Then
				For Each item As XmlNode In itemNodes
					itemAttribute = item.Attributes("Include")
					If Not itemAttribute Is Nothing Then
						If itemAttribute.Value.ToLower.Contains(".designer.") Then
							For Each nd As XmlNode In item.ChildNodes
								If nd.Name = "DependentUpon" Then
									If itemFileName.Equals(nd.InnerText) Then
										Return True
									End If
								End If
							Next
						End If
					End If
				Next
			End If
		Catch ex As Exception
		End Try
		Return False
	End Function

	''' <summary>
	''' C++/CLI forms are the headers that the project file marks with FileType CppForm.
	''' </summary>
	Private Sub ParseCppProject(ByVal project As Project, ByVal xmlDocument As XmlDocument, ByVal nsmgr As XmlNamespaceManager)
		' Each matching ClInclude becomes a Windows Forms item whose path is its Include value
		' joined to the project folder.
		For Each item As XmlNode In xmlDocument.SelectNodes("/msb:Project/msb:ItemGroup/msb:ClInclude[msb:FileType='CppForm']", nsmgr)
			Dim prjItm As SupportedProjectItem = New SupportedProjectItem
			prjItm.Kind = ComponentKind.kkWinComponent
			prjItm.FileName = Path.Combine(Path.GetDirectoryName(project.FullName), item.Attributes("Include").Value)
			prjItm.Project = project
			mSupportedProjectItems.Add(prjItm)
		Next
	End Sub

	''' <summary>
	''' Empty when the project has no AspnetVersion property or reading it fails; ProjectType treats
	''' any non-empty value as ASP.NET.
	''' </summary>
	Private Function AspNetVersion(ByRef rprj As EnvDTE.Project) As String
		Dim rts As String = ""
		Try
			rts = CStr(rprj.Properties.Item("AspnetVersion").Value)
		Catch ex As Exception
			rts = ""
		End Try
		Return rts
	End Function

#End Region

	''' <summary>
	''' Loads the stylesheet with embedded script and the document() function enabled, transforms
	''' the XML string into a string buffer and HTML-decodes the result, so entities produced by the
	''' transform come back as characters.
	''' </summary>
	Private Function XmlTransform(ByVal xmlInput As String, ByVal xslFile As String, Optional ByVal arguments As XsltArgumentList = Nothing) As String
		Dim rdr As TextReader = New StringReader(xmlInput)
		Dim xmlR As XmlTextReader = New XmlTextReader(rdr)
		Dim sb As StringBuilder = New StringBuilder
		Dim writer As TextWriter = New StringWriter(sb)
		Dim xmlW As XmlTextWriter = New XmlTextWriter(writer)
		Dim xsltTransform As XslCompiledTransform = New XslCompiledTransform
		Dim settings As XsltSettings = New XsltSettings

		If arguments Is Nothing Then
			arguments = New XsltArgumentList
		End If

		settings.EnableScript = True
		settings.EnableDocumentFunction = True
		xsltTransform.Load(xslFile, settings, Nothing)
		xsltTransform.Transform(xmlR, arguments, xmlW)

		Return HtmlDecode(sb.ToString)
	End Function

	''' <summary>
	''' Builds an empty page: a bare HTML tag goes through Parse and is loaded, then an optional
	''' title, a Content-Type meta for the given charset and a body are added.
	''' </summary>
	Private Function CreateHtmlDocument(Optional ByVal title As String = "", _
	  Optional ByVal charset As String = "utf-8") As HtmlDocument
		Dim htDoc As HtmlDocument = New HtmlDocument
		Dim htHead As HtmlNode
		Dim htBody As HtmlNode
		Dim tmp As String = "<HTML>"
		Parse(tmp, Nothing, AppSettings.DefaultDocType, AppSettings.DefaultUseXhtml)
		htDoc.LoadHtml(tmp)
		htHead = htDoc.DocumentNode.SelectSingleNode("//head")
		' An existing title element is reused; one is created only when the parsed page has none.
		If title.Length > 0 Then
			Dim htTitle As HtmlNode = htDoc.DocumentNode.SelectSingleNode("//title")
			If htTitle Is Nothing Then
				htTitle = htDoc.CreateElement("title")
				htHead.AppendChild(htTitle)
			End If
			htTitle.InnerHtml = title
		End If
		Dim htMeta As HtmlNode = htDoc.CreateElement("meta")
		htMeta.Attributes.Append("content", "text/html; charset=" & charset)
		htMeta.Attributes.Append("http-equiv", "Content-Type")
		htHead.AppendChild(htMeta)

		htBody = htDoc.CreateElement("body")
		htDoc.DocumentNode.AppendChild(htBody)

		Return htDoc
	End Function

	''' <summary>
	''' Runs only when the forms page does not exist yet and at least one form was processed. It
	''' builds two lists from _xmlForms in the same order: bold links for the forms page, and a
	''' contents fragment that CorrectContentFile merges into the help contents.
	''' </summary>
	Private Sub CreateFormsFile()
		Dim formsFile As String = Path.Combine(AppSettings.RootFolder, AppSettings.FORMS_FILE)
		If File.Exists(formsFile) Then Return
		If _xmlForms.Count = 0 Then Return
		Dim htDoc As HtmlDocument = CreateHtmlDocument("Forms")
		Dim bsNode As HtmlNode = htDoc.DocumentNode.SelectSingleNode("//body")
		Dim ulNode As HtmlNode
		ulNode = htDoc.CreateElement("ul")
		Dim sb As New StringBuilder
		Dim writer As TextWriter = New StringWriter(sb)
		Dim xmlw As New XmlTextWriter(writer)
		With xmlw
			.Formatting = Formatting.Indented
			.Indentation = 4
		End With
		' The fragment is a Forms entry wrapping a UL with one entry per form; for forms Main and
		' Options it holds three OBJECT entries, Forms, Main and Options.
		xmlw.WriteStartElement("LI")
		WriteNodeHHC("Forms", AppSettings.FORMS_FILE, xmlw)
		xmlw.WriteStartElement("UL")
		For Each xmlForm As XmlForm In _xmlForms
			Dim liNode As HtmlNode = htDoc.CreateElement("li")
			Dim aNode As HtmlNode = htDoc.CreateElement("a")
			Dim attr As HtmlAttribute = htDoc.CreateAttribute("href", Path.GetFileName(xmlForm.HtmlFullPath))
			aNode.Attributes.Append(attr)
			Dim bNode As HtmlNode = htDoc.CreateElement("b")
			bNode.InnerHtml = xmlForm.Caption
			aNode.AppendChild(bNode)
			liNode.AppendChild(aNode)
			ulNode.AppendChild(liNode)
			xmlw.WriteStartElement("LI")
			WriteNodeHHC(xmlForm.Caption, Path.GetFileName(xmlForm.HtmlFullPath), xmlw)
			xmlw.WriteEndElement()
		Next
		xmlw.WriteEndElement()
		xmlw.WriteEndElement()
		CorrectContentFile(CorrectContentNode(sb.ToString))

		bsNode.AppendChild(ulNode)
		Dim tmp As String = htDoc.DocumentNode.WriteContentTo()
		Parse(tmp, Nothing, AppSettings.DefaultDocType, AppSettings.DefaultUseXhtml)
		htDoc.LoadHtml(tmp)
		htDoc.Save(formsFile, System.Text.Encoding.UTF8)
	End Sub

	''' <summary>
	''' Writes one entry in HTML Help sitemap form: an OBJECT of type text/sitemap with Name and
	''' Local params.
	''' </summary>
	Private Sub WriteNodeHHC(ByVal name As String, ByVal local As String, ByVal xmlWriter As XmlTextWriter)
		xmlWriter.WriteStartElement("OBJECT")
		xmlWriter.WriteAttributeString("type", "text/sitemap")
		xmlWriter.WriteStartElement("param")
		xmlWriter.WriteAttributeString("name", "Name")
		xmlWriter.WriteAttributeString("value", name)
		xmlWriter.WriteEndElement()
		xmlWriter.WriteStartElement("param")
		xmlWriter.WriteAttributeString("name", "Local")
		xmlWriter.WriteAttributeString("value", local)
		xmlWriter.WriteEndElement()
		xmlWriter.WriteEndElement()
	End Sub

	''' <summary>
	''' Reshapes the indented writer output into contents-file markup. With a dot that stops at line
	''' ends, LI followed by a line break and an indented OBJECT becomes one line; a line holding
	''' only a closing LI or an empty UL collapses to a line break. Self-closing tags then become
	''' open tags, and any closing li tags left over are removed before CorrectXml.
	''' </summary>
	Private Function CorrectContentNode(ByVal contentTree As String) As String
		contentTree = System.Text.RegularExpressions.Regex.Replace(contentTree, "<LI>\r\n.*?<OBJECT", "<LI> <OBJECT", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Multiline)
		contentTree = System.Text.RegularExpressions.Regex.Replace(contentTree, "\r\n.*?</LI>\r\n", vbCrLf, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Multiline)
		contentTree = System.Text.RegularExpressions.Regex.Replace(contentTree, "\r\n.*?<UL />\r\n", vbCrLf, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Multiline)
		contentTree = contentTree.Replace(" />", ">")
		contentTree = System.Text.RegularExpressions.Regex.Replace(contentTree, "</li>", String.Empty, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
		contentTree = HelpGenUtils.CorrectXml(contentTree)
		Return contentTree
	End Function

	''' <summary>
	''' Puts the Forms fragment into the contents file named in the help project. When a param with
	''' value Forms exists, the element two levels above it is replaced, so a later run replaces the
	''' old Forms entry instead of adding another; otherwise the fragment is appended to the first
	''' list under body. A missing help project or contents file leaves everything unchanged.
	''' </summary>
	Private Sub CorrectContentFile(ByVal formsContentNode As String)
		If Not File.Exists(AppSettings.HelpProjectFile) Then Return
		Dim contentFile As String = GetValueFromHHP(AppSettings.HelpProjectFile, "contents file")
		If Not File.Exists(contentFile) Then Return
		Dim htDoc As HtmlDocument = New HtmlDocument
		htDoc.Load(contentFile)
		Dim xmlDoc As HtmlDocument = New HtmlDocument
		xmlDoc.LoadHtml("<html><body>" & formsContentNode & "</body></html>")
		Dim sourceNode As HtmlNode = xmlDoc.DocumentNode.SelectSingleNode("//li")
		Dim destinationNode As HtmlNode = htDoc.DocumentNode.SelectSingleNode("//param[@value='Forms']")
		If Not destinationNode Is Nothing Then
			destinationNode = destinationNode.ParentNode.ParentNode
			destinationNode.ParentNode.ReplaceChild(sourceNode, destinationNode)
		Else
			destinationNode = htDoc.DocumentNode.SelectSingleNode("//body/ul")
			If Not destinationNode Is Nothing Then
				destinationNode.AppendChild(sourceNode)
			End If
		End If
		htDoc.Save(contentFile, System.Text.Encoding.UTF8)
	End Sub

	''' <summary>
	''' Appends the first script element of the configured script file to the page body; htmlContent
	''' is replaced only when such an element exists.
	''' </summary>
	Private Sub AddScriptToHtml(ByRef htmlContent As String)
		Dim scriptFile As String = AppSettings.ScriptFile
		Dim scriptContent As String = String.Empty
		If Not File.Exists(scriptFile) Then Return
		Dim htDoc As HtmlDocument = New HtmlDocument
		htDoc.LoadHtml(htmlContent)
		Dim bsNode As HtmlNode = htDoc.DocumentNode.SelectSingleNode("//body")
		Using stream As New StreamReader(scriptFile)
			scriptContent = stream.ReadToEnd()
		End Using
		Dim doc As New HtmlDocument
		doc.LoadHtml(scriptContent)
		Dim scriptNode As HtmlNode = doc.DocumentNode.SelectSingleNode("//script")
		If Not scriptNode Is Nothing Then
			bsNode.AppendChild(scriptNode)
			htmlContent = htDoc.DocumentNode.WriteContentTo
		End If
	End Sub

#Region "Executer utils"

	''' <summary>
	''' Shows the error in the exception manager's dialog with fixed message, action and solution
	''' texts; callers carry on after it returns.
	''' </summary>
	Friend Shared Sub ReportError(ByVal ex As System.Exception)
		Const ErrorMessage As String = "There was an error in callanex. This may be due to a programming bug."
		Const ErrorSolution As String = "Try alternative methods of performing the same action."
		Const ErrorUserAction As String = "The action you requested was not performed."
		ExceptionManager.UnhandledExceptionManager.DisplayDialog = True
		ExceptionManager.UnhandledExceptionManager.ExceptionHandler(ex, ErrorMessage, ErrorUserAction, ErrorSolution)
	End Sub


	''' <summary>
	''' Uses the project file path; any failure counts as not stopping.
	''' </summary>
	Private Function StopProcessBecauseIsItemCheckedOut(ByVal applicationObject As DTE2, ByVal projectObject As Project) As Boolean
		Dim result As Boolean = False
		Try
			Dim fileName As String = projectObject.FullName
			result = StopProcessBecauseIsItemCheckedOut(applicationObject, fileName)
		Catch ex As Exception
		End Try
		Return result
	End Function

	''' <summary>
	''' Uses the item's first file name; any failure counts as not stopping.
	''' </summary>
	Private Function StopProcessBecauseIsItemCheckedOut(ByVal applicationObject As DTE2, ByVal projectItemObject As ProjectItem) As Boolean
		Dim result As Boolean = False
		Try
			Dim fileName As String = projectItemObject.FileNames(0)
			result = StopProcessBecauseIsItemCheckedOut(applicationObject, fileName)
		Catch ex As Exception
		End Try
		Return result
	End Function

	''' <summary>
	''' Asks only about files under source control. Yes sets the shared flag and returns False, so
	''' the run continues and callers stop checking; No returns True, and ParseProjects then exits.
	''' </summary>
	Private Function StopProcessBecauseIsItemCheckedOut(ByVal applicationObject As DTE2, ByVal fileName As String) As Boolean
		If applicationObject.SourceControl.IsItemUnderSCC(fileName) Then
			Dim answer As DialogResult = MessageBox.Show("One or more project items have not been checked out." & _
			  "As a result no changes can be made to them." & _
			  "Topic pages however will be generated." & vbCrLf & _
			  "Do you want to continue with the Help Generation process?", _
			  "Under Source Control", _
			  MessageBoxButtons.YesNo, _
			  MessageBoxIcon.Question)
			If answer = DialogResult.Yes Then
				mIsProcessAllowedUnderSourceControl = True
			End If
			Return Not mIsProcessAllowedUnderSourceControl
		Else
			Return False
		End If
	End Function

	''' <summary>
	''' Adds HelpProvider.dll from the application folder unless a reference named HelpProvider
	''' exists, saving the project only when one is added; a missing DLL leaves the project
	''' unchanged.
	''' </summary>
	Private Sub AddReferenceToHelpProvider(ByVal projectObject As Project)
		Dim vsproject As VSLangProj.VSProject = CType(projectObject.Object, VSLangProj.VSProject)
		Dim reference As VSLangProj.Reference
		Dim hpReferenceExists As Boolean = False
		For Each reference In vsproject.References
			If reference.Name = "HelpProvider" Then
				hpReferenceExists = True
				Exit For
			End If
		Next
		If Not hpReferenceExists Then
			Dim helpProviderFile As String = Path.Combine(AppSettings.AppPath, "HelpProvider.dll")
			If File.Exists(helpProviderFile) Then
				vsproject.References.Add(helpProviderFile)
				projectObject.Save()
			End If
		End If
	End Sub

	''' <summary>
	''' True only when one of the project's extender names equals extenderName exactly; any
	''' automation or cast failure gives False.
	''' </summary>
	Public Shared Function ProjectHasExtender(ByVal proj As EnvDTE.Project, ByVal extenderName As String) As Boolean
		Dim ProjHasExtender As Boolean = False
		Try
			Dim extenders As Object() = CType(proj.ExtenderNames, Object())
			Dim extender As Object
			If extenders.Length > 0 Then
				For Each extender In extenders
					If extender.ToString = extenderName Then
						ProjHasExtender = True
						Exit For
					End If
				Next
			End If
		Catch
		End Try
		Return ProjHasExtender
	End Function

	''' <summary>
	''' Resolves the active configuration's OutputPath. A path starting with two separators or a
	''' drive letter is used as is; each leading ..\ moves one folder up from the project folder;
	''' anything else is joined to the project folder. For C:\src\App\App.vbproj and ..\bin\, one
	''' step up gives C:\src, then C:\src\bin\. Failures return an empty string.
	''' </summary>
	Private Function GetProjectOutputBuildFolder(ByVal proj As EnvDTE.Project) As String
		Dim result As String = String.Empty
		Try
			Dim cfgMgr As EnvDTE.ConfigurationManager = proj.ConfigurationManager
			If cfgMgr Is Nothing Then Return result
			Dim AtvCfg As EnvDTE.Configuration = cfgMgr.ActiveConfiguration
			Dim OutPth As String = AtvCfg.Properties.Item("OutputPath").Value.ToString

			If OutPth.StartsWith(Path.DirectorySeparatorChar & Path.DirectorySeparatorChar) Then
				result = OutPth
			ElseIf OutPth.Length >= 2 AndAlso OutPth.Chars(1) = Path.VolumeSeparatorChar Then
				result = OutPth
			ElseIf OutPth.IndexOf("..\") <> -1 Then
				Dim rootFolder As String = Path.GetDirectoryName(proj.FullName)
				While OutPth.StartsWith("..\")
					OutPth = OutPth.Substring(3)
					rootFolder = Path.GetDirectoryName(rootFolder)
				End While
				result = Path.Combine(rootFolder, OutPth)
			Else
				Dim rootFolder As String = Path.GetDirectoryName(proj.FullName)
				result = Path.Combine(rootFolder, OutPth)
			End If
		Catch ex As Exception
		End Try
		Return result
	End Function

	''' <summary>
	''' Startup names that cannot be resolved are skipped, so the list may be shorter than
	''' StartupProjects.
	''' </summary>
	Private Function GetStartupProjects(ByVal solutionObject As EnvDTE.Solution) As List(Of EnvDTE.Project)
		Dim sbld As EnvDTE.SolutionBuild = solutionObject.SolutionBuild
		Dim res As List(Of EnvDTE.Project) = New List(Of EnvDTE.Project)
		For Each sName As String In CType(sbld.StartupProjects, Array)
			Try
				res.Add(solutionObject.Item(sName))
			Catch ex As Exception
			End Try
		Next
		Return res
	End Function

	''' <summary>
	''' Overwrites the target-folders file in the root folder with one output folder per startup
	''' project, one per line, in the system's default encoding; an unresolved folder becomes an
	''' empty line.
	''' </summary>
	Private Sub CopyHelpFileTo(ByVal startupProjects As List(Of EnvDTE.Project))
		If startupProjects Is Nothing Then Return
		Dim fileForBuilder As String = Path.Combine(AppSettings.RootFolder, AppSettings.FILE_WITH_TARGET_FOLDERS_FOR_CHM)
		Using sw As New StreamWriter(fileForBuilder, False, System.Text.Encoding.Default)
			For Each proj As EnvDTE.Project In startupProjects
				sw.WriteLine(GetProjectOutputBuildFolder(proj))
			Next
			sw.Flush()
			sw.Close()
		End Using
	End Sub

#End Region

#Region "Index file processing"

	''' <summary>
	''' Adds index entries for every processed form and its controls. The index path comes from the
	''' help project's index file setting, or defaults to the project's base name with .hhk in the
	''' root folder, so Help.hhp gives Help.hhk. A missing file is created before parsing, and
	''' lineSeparator is handed to both the parser and the writer.
	''' </summary>
	Private Sub UpdateIndexFile()
		Dim hhkFile As String = GetValueFromHHP(AppSettings.HelpProjectFile, "index file")
		If hhkFile.Length = 0 Then
			hhkFile = Path.Combine(AppSettings.RootFolder, Path.GetFileNameWithoutExtension(AppSettings.HelpProjectFile) & ".hhk")
		End If
		If Not File.Exists(hhkFile) Then
			CreateIndexFile(hhkFile)
		End If
		Dim lineSeparator As String = String.Empty
		Dim hhkList As List(Of IndexItem) = HHKParser.ParseHHK(hhkFile, lineSeparator)
		Dim rootFolder As String = Path.GetDirectoryName(hhkFile)

		If hhkList Is Nothing Then
			hhkList = New List(Of IndexItem)
		End If

		Dim htmlFile As String
		For Each xmlForm As XmlForm In _xmlForms
			htmlFile = xmlForm.HtmlFullPath
			' Forms whose topic page was not written get no index entries.
			If Not File.Exists(htmlFile) Then Continue For
			Dim indexItem As IndexItem = HtmlHelpContentTree.Utils.CreateIndexItem(xmlForm.Caption, htmlFile, rootFolder, hhkList, False)
			If Not indexItem Is Nothing Then
				hhkList.Add(indexItem)
			End If

			' Failures are caught per top-level control, so one bad subtree does not stop the
			' other controls or forms.
			For Each xmlControl As Object In xmlForm.Controls
				Try
					CreateIndexForControl(CType(xmlControl, XmlControl), htmlFile, rootFolder, hhkList)
				Catch ex As Exception
				End Try
			Next
		Next

		HtmlHelpContentTree.Utils.WriteIndexFile(hhkFile, hhkList, lineSeparator)
	End Sub

	''' <summary>
	''' Adds an entry for the control's caption pointing at its form's page, then recurses into its
	''' children; an entry is added only when CreateIndexItem returns one.
	''' </summary>
	Private Sub CreateIndexForControl(ByVal xmlControl As XmlControl, ByVal htmlFile As String, _
	  ByVal rootFolder As String, ByVal indexList As List(Of IndexItem))
		Dim indexItem As IndexItem = HtmlHelpContentTree.Utils.CreateIndexItem(xmlControl.Caption, htmlFile, rootFolder, indexList, False)
		If Not indexItem Is Nothing Then
			indexList.Add(indexItem)
		End If
		If xmlControl.Controls Is Nothing Then Return
		For Each xmlCtl As Object In xmlControl.Controls
			CreateIndexForControl(CType(xmlCtl, XmlControl), htmlFile, rootFolder, indexList)
		Next
	End Sub

#End Region

End Class
