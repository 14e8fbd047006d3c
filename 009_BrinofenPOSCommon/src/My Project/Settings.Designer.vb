' The project's settings (My.Settings): the address the eRetailer proxy starts with. The program's
' .config can override it under applicationSettings; callers set Url from WebService_URL as well.
Option Strict On
Option Explicit On

Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:8080/eRetailer.asmx")>
        Public ReadOnly Property Mx_POS_Common_eRetailer_eRetailer() As String
            Get
                Return CType(Me("Mx_POS_Common_eRetailer_eRetailer"), String)
            End Get
        End Property
    End Class
End Namespace
