Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The user's settings of the user manager, kept between runs (user scope).
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' Synchronized wraps the single shared instance so that access from several threads is
        ''' serialized.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' The value is kept per user and written only when Save is called. Before any save, the
        ''' property returns the empty default.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property prevDBFile() As String
            Get
                ' The indexer returns Object, so CType converts it to String.
                Return CType(Me("prevDBFile"), String)
            End Get
            Set
                Me("prevDBFile") = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' HideModuleName lets callers write My.Settings instead of naming this module.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.SYVOTRO_UserPro.My.MySettings
            Get
                Return Global.SYVOTRO_UserPro.My.MySettings.Default
            End Get
        End Property
    End Module

End Namespace
