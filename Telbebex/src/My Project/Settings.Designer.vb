Namespace My

    ''' <summary>
    ''' The program's own settings (Settings.settings), read from Telbebex.exe.config.
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "11.0.0.0")> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl), _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost:8733/ProductMetadataSharingService.svc")> _
        Public ReadOnly Property Nomenclatures_PMSService_ProductMetadataSharingService() As String
            Get
                Return CType(Me("Nomenclatures_PMSService_ProductMetadataSharingService"), String)
            End Get
        End Property
    End Class

End Namespace
