Option Strict On
Option Explicit On

' The library's application settings: the addresses of the AMC directory's SOAP services (production,
' demo and test) that the R01ServicesService proxies of fr.annuaireamc read when they are created.

Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://ws.annuaireamc.fr/")>  _
        Public ReadOnly Property TransCAM_Library_fr_annuaireamc_ws_R01ServicesService() As String
            Get
                Return CType(Me("TransCAM_Library_fr_annuaireamc_ws_R01ServicesService"),String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://ws.demo.annuaireamc.fr/")>  _
        Public ReadOnly Property TransCAM_Library_fr_annuaireamc_demo_ws_R01ServicesService() As String
            Get
                Return CType(Me("TransCAM_Library_fr_annuaireamc_demo_ws_R01ServicesService"),String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://ws.test.annuaireamc.fr/")>  _
        Public ReadOnly Property TransCAM_Library_fr_annuaireamc_test_ws_R01ServicesService() As String
            Get
                Return CType(Me("TransCAM_Library_fr_annuaireamc_test_ws_R01ServicesService"),String)
            End Get
        End Property
    End Class
End Namespace
