Namespace My

    ''' <summary>
    ''' The library's settings. A calling program overrides them in its configuration file
    ''' (section ElleVel.Obredex.My.MySettings) or sets them through MySettings.Default.
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Partial Public NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' Address of the central bank's daily exchange-rate file, read by Views.DovizKurlari.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("https://www.tcmb.gov.tr/kurlar/today.xml")>
        Public Property DovizKurlariAdresi() As String
            Get
                Return CType(Me("DovizKurlariAdresi"), String)
            End Get
            Set
                Me("DovizKurlariAdresi") = Value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.ElleVel.Obredex.My.MySettings
            Get
                Return Global.ElleVel.Obredex.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
