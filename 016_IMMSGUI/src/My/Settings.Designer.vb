Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The user settings of the program: where and how large the main window was left, and which
    ''' ET settings columns are shown.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0, 0")> _
        Public Property MainFormLocation() As Global.System.Drawing.Point
            Get
                Return CType(Me("MainFormLocation"), Global.System.Drawing.Point)
            End Get
            Set(ByVal value As Global.System.Drawing.Point)
                Me("MainFormLocation") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1024, 768")> _
        Public Property MainFormSize() As Global.System.Drawing.Size
            Get
                Return CType(Me("MainFormSize"), Global.System.Drawing.Size)
            End Get
            Set(ByVal value As Global.System.Drawing.Size)
                Me("MainFormSize") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("Maximized")> _
        Public Property MainFormState() As Global.System.Windows.Forms.FormWindowState
            Get
                Return CType(Me("MainFormState"), Global.System.Windows.Forms.FormWindowState)
            End Get
            Set(ByVal value As Global.System.Windows.Forms.FormWindowState)
                Me("MainFormState") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("<?xml version=""1.0"" encoding=""utf-16""?><ArrayOfString xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema""><string>Name=1</string><string>Program=1</string><string>Deficit=1</string><string>Cycle=1</string><string>Soak=1</string><string>Maturity=1</string><string>Soil=1</string><string>Sun=1</string><string>Precip=1</string><string>Efficiency=1</string><string>Pct=1</string><string>CycleSoakMode=1</string><string>PlantType=1</string><string>SlopePct=1</string><string>SprinklerType=1</string></ArrayOfString>")> _
        Public Property ETSettingsColumnVisibility() As Global.System.Collections.Specialized.StringCollection
            Get
                Return CType(Me("ETSettingsColumnVisibility"), Global.System.Collections.Specialized.StringCollection)
            End Get
            Set(ByVal value As Global.System.Collections.Specialized.StringCollection)
                Me("ETSettingsColumnVisibility") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.IMMSGUI.My.MySettings
            Get
                Return Global.IMMSGUI.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
