''' <summary>
''' A form or window file found in a project file, waiting to be processed.
''' </summary>
Friend Class SupportedProjectItem
	Friend Kind As Processor.ComponentKind
	Friend FileName As String
	Friend Project As EnvDTE.Project
	Friend ProjectItem As EnvDTE.ProjectItem
End Class
