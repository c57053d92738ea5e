
<Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "16.10.0.0"),  _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
Friend NotInheritable Class Settings
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared defaultInstance As Settings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New Settings()),Settings)
    
    Public Shared ReadOnly Property [Default]() As Settings
        Get
            Return defaultInstance
        End Get
    End Property

    ''' <summary>
    ''' Address of the portal's API; the host's configuration file may set another
    ''' (section Qualevia.AldeTra.Allgemein.bp_AdeApi.Settings).
    ''' </summary>
    <Global.System.Configuration.ApplicationScopedSettingAttribute(),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
     Global.System.Configuration.DefaultSettingValueAttribute("https://api.ausschreiben.de")>
    Public ReadOnly Property AdeApiUrl() As String
        Get
            Return CType(Me("AdeApiUrl"), String)
        End Get
    End Property
End Class
