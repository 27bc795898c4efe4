
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
 System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Friend Class CommandBar
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Friend Sub New()
        MyBase.New
    End Sub
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("callanex.CommandBar", GetType(CommandBar).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    Friend Shared ReadOnly Property deAction() As String
        Get
            Return ResourceManager.GetString("deAction", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deAddins() As String
        Get
            Return ResourceManager.GetString("deAddins", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deAnalyze() As String
        Get
            Return ResourceManager.GetString("deAnalyze", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deBuild() As String
        Get
            Return ResourceManager.GetString("deBuild", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deClass_Diagram() As String
        Get
            Return ResourceManager.GetString("deClass Diagram", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deCommunity() As String
        Get
            Return ResourceManager.GetString("deCommunity", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deData() As String
        Get
            Return ResourceManager.GetString("deData", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deDatabase() As String
        Get
            Return ResourceManager.GetString("deDatabase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deDatabase_Diagram() As String
        Get
            Return ResourceManager.GetString("deDatabase Diagram", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deDebug() As String
        Get
            Return ResourceManager.GetString("deDebug", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deDiagram() As String
        Get
            Return ResourceManager.GetString("deDiagram", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deEdit() As String
        Get
            Return ResourceManager.GetString("deEdit", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deFile() As String
        Get
            Return ResourceManager.GetString("deFile", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deFormat() As String
        Get
            Return ResourceManager.GetString("deFormat", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deFrames() As String
        Get
            Return ResourceManager.GetString("deFrames", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deHelp() As String
        Get
            Return ResourceManager.GetString("deHelp", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deImage() As String
        Get
            Return ResourceManager.GetString("deImage", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deLayout() As String
        Get
            Return ResourceManager.GetString("deLayout", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deMacros() As String
        Get
            Return ResourceManager.GetString("deMacros", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deProject() As String
        Get
            Return ResourceManager.GetString("deProject", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deQuery() As String
        Get
            Return ResourceManager.GetString("deQuery", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deQuery_Designer() As String
        Get
            Return ResourceManager.GetString("deQuery Designer", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deRefactor() As String
        Get
            Return ResourceManager.GetString("deRefactor", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deReport() As String
        Get
            Return ResourceManager.GetString("deReport", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deResources() As String
        Get
            Return ResourceManager.GetString("deResources", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deSchema() As String
        Get
            Return ResourceManager.GetString("deSchema", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deStyles() As String
        Get
            Return ResourceManager.GetString("deStyles", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deTable() As String
        Get
            Return ResourceManager.GetString("deTable", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deTable_Designer() As String
        Get
            Return ResourceManager.GetString("deTable Designer", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deTeam() As String
        Get
            Return ResourceManager.GetString("deTeam", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deTest() As String
        Get
            Return ResourceManager.GetString("deTest", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deTools() As String
        Get
            Return ResourceManager.GetString("deTools", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deView() As String
        Get
            Return ResourceManager.GetString("deView", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deWindow() As String
        Get
            Return ResourceManager.GetString("deWindow", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property deXML() As String
        Get
            Return ResourceManager.GetString("deXML", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enAction() As String
        Get
            Return ResourceManager.GetString("enAction", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enAddins() As String
        Get
            Return ResourceManager.GetString("enAddins", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enAnalyze() As String
        Get
            Return ResourceManager.GetString("enAnalyze", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enBuild() As String
        Get
            Return ResourceManager.GetString("enBuild", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enClass_Diagram() As String
        Get
            Return ResourceManager.GetString("enClass Diagram", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enCommunity() As String
        Get
            Return ResourceManager.GetString("enCommunity", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enData() As String
        Get
            Return ResourceManager.GetString("enData", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enDatabase() As String
        Get
            Return ResourceManager.GetString("enDatabase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enDatabase_Diagram() As String
        Get
            Return ResourceManager.GetString("enDatabase Diagram", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enDebug() As String
        Get
            Return ResourceManager.GetString("enDebug", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enDiagram() As String
        Get
            Return ResourceManager.GetString("enDiagram", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enEdit() As String
        Get
            Return ResourceManager.GetString("enEdit", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enFile() As String
        Get
            Return ResourceManager.GetString("enFile", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enFormat() As String
        Get
            Return ResourceManager.GetString("enFormat", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enFrames() As String
        Get
            Return ResourceManager.GetString("enFrames", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enHelp() As String
        Get
            Return ResourceManager.GetString("enHelp", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enImage() As String
        Get
            Return ResourceManager.GetString("enImage", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enLayout() As String
        Get
            Return ResourceManager.GetString("enLayout", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enMacros() As String
        Get
            Return ResourceManager.GetString("enMacros", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enProject() As String
        Get
            Return ResourceManager.GetString("enProject", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enQuery() As String
        Get
            Return ResourceManager.GetString("enQuery", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enQuery_Designer() As String
        Get
            Return ResourceManager.GetString("enQuery Designer", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enRefactor() As String
        Get
            Return ResourceManager.GetString("enRefactor", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enReport() As String
        Get
            Return ResourceManager.GetString("enReport", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enResources() As String
        Get
            Return ResourceManager.GetString("enResources", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enSchema() As String
        Get
            Return ResourceManager.GetString("enSchema", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enStyles() As String
        Get
            Return ResourceManager.GetString("enStyles", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enTable() As String
        Get
            Return ResourceManager.GetString("enTable", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enTable_Designer() As String
        Get
            Return ResourceManager.GetString("enTable Designer", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enTeam() As String
        Get
            Return ResourceManager.GetString("enTeam", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enTest() As String
        Get
            Return ResourceManager.GetString("enTest", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enTools() As String
        Get
            Return ResourceManager.GetString("enTools", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enView() As String
        Get
            Return ResourceManager.GetString("enView", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enWindow() As String
        Get
            Return ResourceManager.GetString("enWindow", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property enXML() As String
        Get
            Return ResourceManager.GetString("enXML", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esAction() As String
        Get
            Return ResourceManager.GetString("esAction", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esAddins() As String
        Get
            Return ResourceManager.GetString("esAddins", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esAnalyze() As String
        Get
            Return ResourceManager.GetString("esAnalyze", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esBuild() As String
        Get
            Return ResourceManager.GetString("esBuild", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esClass_Diagram() As String
        Get
            Return ResourceManager.GetString("esClass Diagram", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esCommunity() As String
        Get
            Return ResourceManager.GetString("esCommunity", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esData() As String
        Get
            Return ResourceManager.GetString("esData", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esDatabase() As String
        Get
            Return ResourceManager.GetString("esDatabase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esDatabase_Diagram() As String
        Get
            Return ResourceManager.GetString("esDatabase Diagram", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esDebug() As String
        Get
            Return ResourceManager.GetString("esDebug", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esDiagram() As String
        Get
            Return ResourceManager.GetString("esDiagram", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esEdit() As String
        Get
            Return ResourceManager.GetString("esEdit", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esFile() As String
        Get
            Return ResourceManager.GetString("esFile", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esFormat() As String
        Get
            Return ResourceManager.GetString("esFormat", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esFrames() As String
        Get
            Return ResourceManager.GetString("esFrames", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esHelp() As String
        Get
            Return ResourceManager.GetString("esHelp", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esImage() As String
        Get
            Return ResourceManager.GetString("esImage", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esLayout() As String
        Get
            Return ResourceManager.GetString("esLayout", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esMacros() As String
        Get
            Return ResourceManager.GetString("esMacros", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esProject() As String
        Get
            Return ResourceManager.GetString("esProject", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esQuery() As String
        Get
            Return ResourceManager.GetString("esQuery", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esQuery_Designer() As String
        Get
            Return ResourceManager.GetString("esQuery Designer", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esRefactor() As String
        Get
            Return ResourceManager.GetString("esRefactor", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esReport() As String
        Get
            Return ResourceManager.GetString("esReport", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esResources() As String
        Get
            Return ResourceManager.GetString("esResources", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esSchema() As String
        Get
            Return ResourceManager.GetString("esSchema", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esStyles() As String
        Get
            Return ResourceManager.GetString("esStyles", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esTable() As String
        Get
            Return ResourceManager.GetString("esTable", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esTable_Designer() As String
        Get
            Return ResourceManager.GetString("esTable Designer", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esTeam() As String
        Get
            Return ResourceManager.GetString("esTeam", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esTest() As String
        Get
            Return ResourceManager.GetString("esTest", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esTools() As String
        Get
            Return ResourceManager.GetString("esTools", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esView() As String
        Get
            Return ResourceManager.GetString("esView", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esWindow() As String
        Get
            Return ResourceManager.GetString("esWindow", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property esXML() As String
        Get
            Return ResourceManager.GetString("esXML", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frAction() As String
        Get
            Return ResourceManager.GetString("frAction", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frAddins() As String
        Get
            Return ResourceManager.GetString("frAddins", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frAnalyze() As String
        Get
            Return ResourceManager.GetString("frAnalyze", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frBuild() As String
        Get
            Return ResourceManager.GetString("frBuild", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frClass_Diagram() As String
        Get
            Return ResourceManager.GetString("frClass Diagram", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frCommunity() As String
        Get
            Return ResourceManager.GetString("frCommunity", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frData() As String
        Get
            Return ResourceManager.GetString("frData", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frDatabase() As String
        Get
            Return ResourceManager.GetString("frDatabase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frDatabase_Diagram() As String
        Get
            Return ResourceManager.GetString("frDatabase Diagram", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frDebug() As String
        Get
            Return ResourceManager.GetString("frDebug", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frDiagram() As String
        Get
            Return ResourceManager.GetString("frDiagram", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frEdit() As String
        Get
            Return ResourceManager.GetString("frEdit", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frFile() As String
        Get
            Return ResourceManager.GetString("frFile", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frFormat() As String
        Get
            Return ResourceManager.GetString("frFormat", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frFrames() As String
        Get
            Return ResourceManager.GetString("frFrames", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frHelp() As String
        Get
            Return ResourceManager.GetString("frHelp", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frImage() As String
        Get
            Return ResourceManager.GetString("frImage", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frLayout() As String
        Get
            Return ResourceManager.GetString("frLayout", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frMacros() As String
        Get
            Return ResourceManager.GetString("frMacros", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frProject() As String
        Get
            Return ResourceManager.GetString("frProject", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frQuery() As String
        Get
            Return ResourceManager.GetString("frQuery", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frQuery_Designer() As String
        Get
            Return ResourceManager.GetString("frQuery Designer", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frRefactor() As String
        Get
            Return ResourceManager.GetString("frRefactor", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frReport() As String
        Get
            Return ResourceManager.GetString("frReport", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frResources() As String
        Get
            Return ResourceManager.GetString("frResources", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frSchema() As String
        Get
            Return ResourceManager.GetString("frSchema", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frStyles() As String
        Get
            Return ResourceManager.GetString("frStyles", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frTable() As String
        Get
            Return ResourceManager.GetString("frTable", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frTable_Designer() As String
        Get
            Return ResourceManager.GetString("frTable Designer", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frTeam() As String
        Get
            Return ResourceManager.GetString("frTeam", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frTest() As String
        Get
            Return ResourceManager.GetString("frTest", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frTools() As String
        Get
            Return ResourceManager.GetString("frTools", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frView() As String
        Get
            Return ResourceManager.GetString("frView", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frWindow() As String
        Get
            Return ResourceManager.GetString("frWindow", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property frXML() As String
        Get
            Return ResourceManager.GetString("frXML", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itAction() As String
        Get
            Return ResourceManager.GetString("itAction", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itAddins() As String
        Get
            Return ResourceManager.GetString("itAddins", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itAnalyze() As String
        Get
            Return ResourceManager.GetString("itAnalyze", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itBuild() As String
        Get
            Return ResourceManager.GetString("itBuild", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itClass_Diagram() As String
        Get
            Return ResourceManager.GetString("itClass Diagram", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itCommunity() As String
        Get
            Return ResourceManager.GetString("itCommunity", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itData() As String
        Get
            Return ResourceManager.GetString("itData", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itDatabase() As String
        Get
            Return ResourceManager.GetString("itDatabase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itDatabase_Diagram() As String
        Get
            Return ResourceManager.GetString("itDatabase Diagram", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itDebug() As String
        Get
            Return ResourceManager.GetString("itDebug", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itDiagram() As String
        Get
            Return ResourceManager.GetString("itDiagram", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itEdit() As String
        Get
            Return ResourceManager.GetString("itEdit", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itFile() As String
        Get
            Return ResourceManager.GetString("itFile", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itFormat() As String
        Get
            Return ResourceManager.GetString("itFormat", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itFrames() As String
        Get
            Return ResourceManager.GetString("itFrames", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itHelp() As String
        Get
            Return ResourceManager.GetString("itHelp", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itImage() As String
        Get
            Return ResourceManager.GetString("itImage", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itLayout() As String
        Get
            Return ResourceManager.GetString("itLayout", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itMacros() As String
        Get
            Return ResourceManager.GetString("itMacros", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itProject() As String
        Get
            Return ResourceManager.GetString("itProject", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itQuery() As String
        Get
            Return ResourceManager.GetString("itQuery", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itQuery_Designer() As String
        Get
            Return ResourceManager.GetString("itQuery Designer", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itRefactor() As String
        Get
            Return ResourceManager.GetString("itRefactor", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itReport() As String
        Get
            Return ResourceManager.GetString("itReport", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itResources() As String
        Get
            Return ResourceManager.GetString("itResources", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itSchema() As String
        Get
            Return ResourceManager.GetString("itSchema", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itStyles() As String
        Get
            Return ResourceManager.GetString("itStyles", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itTable() As String
        Get
            Return ResourceManager.GetString("itTable", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itTable_Designer() As String
        Get
            Return ResourceManager.GetString("itTable Designer", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itTeam() As String
        Get
            Return ResourceManager.GetString("itTeam", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itTest() As String
        Get
            Return ResourceManager.GetString("itTest", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itTools() As String
        Get
            Return ResourceManager.GetString("itTools", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itView() As String
        Get
            Return ResourceManager.GetString("itView", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itWindow() As String
        Get
            Return ResourceManager.GetString("itWindow", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property itXML() As String
        Get
            Return ResourceManager.GetString("itXML", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaAction() As String
        Get
            Return ResourceManager.GetString("jaAction", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaAddins() As String
        Get
            Return ResourceManager.GetString("jaAddins", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaAnalyze() As String
        Get
            Return ResourceManager.GetString("jaAnalyze", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaBuild() As String
        Get
            Return ResourceManager.GetString("jaBuild", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaClass_Diagram() As String
        Get
            Return ResourceManager.GetString("jaClass Diagram", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaCommunity() As String
        Get
            Return ResourceManager.GetString("jaCommunity", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaData() As String
        Get
            Return ResourceManager.GetString("jaData", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaDatabase() As String
        Get
            Return ResourceManager.GetString("jaDatabase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaDatabase_Diagram() As String
        Get
            Return ResourceManager.GetString("jaDatabase Diagram", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaDebug() As String
        Get
            Return ResourceManager.GetString("jaDebug", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaDiagram() As String
        Get
            Return ResourceManager.GetString("jaDiagram", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaEdit() As String
        Get
            Return ResourceManager.GetString("jaEdit", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaFile() As String
        Get
            Return ResourceManager.GetString("jaFile", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaFormat() As String
        Get
            Return ResourceManager.GetString("jaFormat", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaFrames() As String
        Get
            Return ResourceManager.GetString("jaFrames", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaHelp() As String
        Get
            Return ResourceManager.GetString("jaHelp", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaImage() As String
        Get
            Return ResourceManager.GetString("jaImage", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaLayout() As String
        Get
            Return ResourceManager.GetString("jaLayout", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaMacros() As String
        Get
            Return ResourceManager.GetString("jaMacros", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaProject() As String
        Get
            Return ResourceManager.GetString("jaProject", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaQuery() As String
        Get
            Return ResourceManager.GetString("jaQuery", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaQuery_Designer() As String
        Get
            Return ResourceManager.GetString("jaQuery Designer", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaRefactor() As String
        Get
            Return ResourceManager.GetString("jaRefactor", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaReport() As String
        Get
            Return ResourceManager.GetString("jaReport", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaResources() As String
        Get
            Return ResourceManager.GetString("jaResources", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaSchema() As String
        Get
            Return ResourceManager.GetString("jaSchema", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaStyles() As String
        Get
            Return ResourceManager.GetString("jaStyles", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaTable() As String
        Get
            Return ResourceManager.GetString("jaTable", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaTable_Designer() As String
        Get
            Return ResourceManager.GetString("jaTable Designer", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaTeam() As String
        Get
            Return ResourceManager.GetString("jaTeam", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaTest() As String
        Get
            Return ResourceManager.GetString("jaTest", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaTools() As String
        Get
            Return ResourceManager.GetString("jaTools", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaView() As String
        Get
            Return ResourceManager.GetString("jaView", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaWindow() As String
        Get
            Return ResourceManager.GetString("jaWindow", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property jaXML() As String
        Get
            Return ResourceManager.GetString("jaXML", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koAction() As String
        Get
            Return ResourceManager.GetString("koAction", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koAddins() As String
        Get
            Return ResourceManager.GetString("koAddins", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koAnalyze() As String
        Get
            Return ResourceManager.GetString("koAnalyze", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koBuild() As String
        Get
            Return ResourceManager.GetString("koBuild", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koClass_Diagram() As String
        Get
            Return ResourceManager.GetString("koClass Diagram", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koCommunity() As String
        Get
            Return ResourceManager.GetString("koCommunity", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koData() As String
        Get
            Return ResourceManager.GetString("koData", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koDatabase() As String
        Get
            Return ResourceManager.GetString("koDatabase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koDatabase_Diagram() As String
        Get
            Return ResourceManager.GetString("koDatabase Diagram", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koDebug() As String
        Get
            Return ResourceManager.GetString("koDebug", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koDiagram() As String
        Get
            Return ResourceManager.GetString("koDiagram", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koEdit() As String
        Get
            Return ResourceManager.GetString("koEdit", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koFile() As String
        Get
            Return ResourceManager.GetString("koFile", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koFormat() As String
        Get
            Return ResourceManager.GetString("koFormat", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koFrames() As String
        Get
            Return ResourceManager.GetString("koFrames", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koHelp() As String
        Get
            Return ResourceManager.GetString("koHelp", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koImage() As String
        Get
            Return ResourceManager.GetString("koImage", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koLayout() As String
        Get
            Return ResourceManager.GetString("koLayout", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koMacros() As String
        Get
            Return ResourceManager.GetString("koMacros", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koProject() As String
        Get
            Return ResourceManager.GetString("koProject", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koQuery() As String
        Get
            Return ResourceManager.GetString("koQuery", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koQuery_Designer() As String
        Get
            Return ResourceManager.GetString("koQuery Designer", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koRefactor() As String
        Get
            Return ResourceManager.GetString("koRefactor", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koReport() As String
        Get
            Return ResourceManager.GetString("koReport", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koResources() As String
        Get
            Return ResourceManager.GetString("koResources", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koSchema() As String
        Get
            Return ResourceManager.GetString("koSchema", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koStyles() As String
        Get
            Return ResourceManager.GetString("koStyles", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koTable() As String
        Get
            Return ResourceManager.GetString("koTable", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koTable_Designer() As String
        Get
            Return ResourceManager.GetString("koTable Designer", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koTeam() As String
        Get
            Return ResourceManager.GetString("koTeam", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koTest() As String
        Get
            Return ResourceManager.GetString("koTest", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koTools() As String
        Get
            Return ResourceManager.GetString("koTools", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koView() As String
        Get
            Return ResourceManager.GetString("koView", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koWindow() As String
        Get
            Return ResourceManager.GetString("koWindow", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property koXML() As String
        Get
            Return ResourceManager.GetString("koXML", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSAction() As String
        Get
            Return ResourceManager.GetString("zh-CHSAction", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSAddins() As String
        Get
            Return ResourceManager.GetString("zh-CHSAddins", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSAnalyze() As String
        Get
            Return ResourceManager.GetString("zh-CHSAnalyze", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSBuild() As String
        Get
            Return ResourceManager.GetString("zh-CHSBuild", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSClass_Diagram() As String
        Get
            Return ResourceManager.GetString("zh-CHSClass Diagram", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSCommunity() As String
        Get
            Return ResourceManager.GetString("zh-CHSCommunity", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSData() As String
        Get
            Return ResourceManager.GetString("zh-CHSData", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSDatabase() As String
        Get
            Return ResourceManager.GetString("zh-CHSDatabase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSDatabase_Diagram() As String
        Get
            Return ResourceManager.GetString("zh-CHSDatabase Diagram", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSDebug() As String
        Get
            Return ResourceManager.GetString("zh-CHSDebug", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSDiagram() As String
        Get
            Return ResourceManager.GetString("zh-CHSDiagram", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSEdit() As String
        Get
            Return ResourceManager.GetString("zh-CHSEdit", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSFile() As String
        Get
            Return ResourceManager.GetString("zh-CHSFile", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSFormat() As String
        Get
            Return ResourceManager.GetString("zh-CHSFormat", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSFrames() As String
        Get
            Return ResourceManager.GetString("zh-CHSFrames", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSHelp() As String
        Get
            Return ResourceManager.GetString("zh-CHSHelp", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSImage() As String
        Get
            Return ResourceManager.GetString("zh-CHSImage", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSLayout() As String
        Get
            Return ResourceManager.GetString("zh-CHSLayout", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSMacros() As String
        Get
            Return ResourceManager.GetString("zh-CHSMacros", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSProject() As String
        Get
            Return ResourceManager.GetString("zh-CHSProject", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSQuery() As String
        Get
            Return ResourceManager.GetString("zh-CHSQuery", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSQuery_Designer() As String
        Get
            Return ResourceManager.GetString("zh-CHSQuery Designer", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSRefactor() As String
        Get
            Return ResourceManager.GetString("zh-CHSRefactor", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSReport() As String
        Get
            Return ResourceManager.GetString("zh-CHSReport", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSResources() As String
        Get
            Return ResourceManager.GetString("zh-CHSResources", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSSchema() As String
        Get
            Return ResourceManager.GetString("zh-CHSSchema", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSStyles() As String
        Get
            Return ResourceManager.GetString("zh-CHSStyles", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSTable() As String
        Get
            Return ResourceManager.GetString("zh-CHSTable", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSTable_Designer() As String
        Get
            Return ResourceManager.GetString("zh-CHSTable Designer", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSTeam() As String
        Get
            Return ResourceManager.GetString("zh-CHSTeam", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSTest() As String
        Get
            Return ResourceManager.GetString("zh-CHSTest", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSTools() As String
        Get
            Return ResourceManager.GetString("zh-CHSTools", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSView() As String
        Get
            Return ResourceManager.GetString("zh-CHSView", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSWindow() As String
        Get
            Return ResourceManager.GetString("zh-CHSWindow", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHSXML() As String
        Get
            Return ResourceManager.GetString("zh-CHSXML", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTAction() As String
        Get
            Return ResourceManager.GetString("zh-CHTAction", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTAddins() As String
        Get
            Return ResourceManager.GetString("zh-CHTAddins", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTAnalyze() As String
        Get
            Return ResourceManager.GetString("zh-CHTAnalyze", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTBuild() As String
        Get
            Return ResourceManager.GetString("zh-CHTBuild", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTClass_Diagram() As String
        Get
            Return ResourceManager.GetString("zh-CHTClass Diagram", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTCommunity() As String
        Get
            Return ResourceManager.GetString("zh-CHTCommunity", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTData() As String
        Get
            Return ResourceManager.GetString("zh-CHTData", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTDatabase() As String
        Get
            Return ResourceManager.GetString("zh-CHTDatabase", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTDatabase_Diagram() As String
        Get
            Return ResourceManager.GetString("zh-CHTDatabase Diagram", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTDebug() As String
        Get
            Return ResourceManager.GetString("zh-CHTDebug", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTDiagram() As String
        Get
            Return ResourceManager.GetString("zh-CHTDiagram", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTEdit() As String
        Get
            Return ResourceManager.GetString("zh-CHTEdit", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTFile() As String
        Get
            Return ResourceManager.GetString("zh-CHTFile", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTFormat() As String
        Get
            Return ResourceManager.GetString("zh-CHTFormat", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTFrames() As String
        Get
            Return ResourceManager.GetString("zh-CHTFrames", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTHelp() As String
        Get
            Return ResourceManager.GetString("zh-CHTHelp", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTImage() As String
        Get
            Return ResourceManager.GetString("zh-CHTImage", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTLayout() As String
        Get
            Return ResourceManager.GetString("zh-CHTLayout", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTMacros() As String
        Get
            Return ResourceManager.GetString("zh-CHTMacros", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTProject() As String
        Get
            Return ResourceManager.GetString("zh-CHTProject", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTQuery() As String
        Get
            Return ResourceManager.GetString("zh-CHTQuery", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTQuery_Designer() As String
        Get
            Return ResourceManager.GetString("zh-CHTQuery Designer", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTRefactor() As String
        Get
            Return ResourceManager.GetString("zh-CHTRefactor", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTReport() As String
        Get
            Return ResourceManager.GetString("zh-CHTReport", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTResources() As String
        Get
            Return ResourceManager.GetString("zh-CHTResources", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTSchema() As String
        Get
            Return ResourceManager.GetString("zh-CHTSchema", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTStyles() As String
        Get
            Return ResourceManager.GetString("zh-CHTStyles", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTTable() As String
        Get
            Return ResourceManager.GetString("zh-CHTTable", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTTable_Designer() As String
        Get
            Return ResourceManager.GetString("zh-CHTTable Designer", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTTeam() As String
        Get
            Return ResourceManager.GetString("zh-CHTTeam", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTTest() As String
        Get
            Return ResourceManager.GetString("zh-CHTTest", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTTools() As String
        Get
            Return ResourceManager.GetString("zh-CHTTools", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTView() As String
        Get
            Return ResourceManager.GetString("zh-CHTView", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTWindow() As String
        Get
            Return ResourceManager.GetString("zh-CHTWindow", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property zh_CHTXML() As String
        Get
            Return ResourceManager.GetString("zh-CHTXML", resourceCulture)
        End Get
    End Property
End Class
