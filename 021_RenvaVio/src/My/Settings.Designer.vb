Option Strict On
Option Explicit On

Namespace My

    ''' <summary>RenvaVio's settings: the connection string of the dsOverview table adapters.</summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.ConnectionString), _
         Global.System.Configuration.DefaultSettingValueAttribute("Data Source=(local)\IMMS;Initial Catalog=IMSdb;Integrated Security=True")> _
        Public ReadOnly Property IMSdbConnectionString() As String
            Get
                Return CType(Me("IMSdbConnectionString"), String)
            End Get
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.RenvaVio.My.MySettings
            Get
                Return Global.RenvaVio.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
