Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The part's settings: DK_L_NULL, the reference value that marks a missing text or statement of
    ''' the BIM server.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("2147483647")>
        Public Property DK_L_NULL() As Integer
            Get
                Return CType(Me("DK_L_NULL"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("DK_L_NULL") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.bp_BimDataServerUI.My.MySettings
            Get
                Return Global.bp_BimDataServerUI.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
