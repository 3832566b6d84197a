Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The add-in's application settings: the address of the cde web service. The default points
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
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost:8765/cde.asmx")>  _
        Public ReadOnly Property selnevel_cda_cde() As String
            Get
                Return CType(Me("selnevel_cda_cde"), String)
            End Get
        End Property
    End Class
End Namespace
