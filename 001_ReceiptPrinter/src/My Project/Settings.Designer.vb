Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The add-in's application settings: the addresses of its web services. The defaults point
    ''' at the web-service stand-in on this machine (stubs/WebServices).
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost:8765/prsv.asmx")>  _
        Public ReadOnly Property Talsanix_obtanor_prsv() As String
            Get
                Return CType(Me("Talsanix_obtanor_prsv"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost:8765/ym.asmx")>  _
        Public ReadOnly Property Talsanix_ym_ym() As String
            Get
                Return CType(Me("Talsanix_ym_ym"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost:8765/upd.asmx")>  _
        Public ReadOnly Property Talsanix_upc_upd() As String
            Get
                Return CType(Me("Talsanix_upc_upd"), String)
            End Get
        End Property
    End Class
End Namespace
