Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The user's settings of the library manager, kept between runs (user scope).
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' Synchronized wraps the one instance so that reads and writes of its values from several
        ''' threads are locked; every caller of Default gets this same instance, so a value set
        ''' through one caller is seen by all the others.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' With the default of False, autoIndex reads False until another value is set; a value
        ''' lasts to the next run only once Save is called on the instance, and nothing in this
        ''' class calls it.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property autoIndex() As Boolean
            Get
                ' The indexer returns the stored value as Object and CType unboxes it; the key
                ' must match a defined setting name exactly, or the base class throws for an
                ' unknown property.
                Return CType(Me("autoIndex"), Boolean)
            End Get
            Set
                Me("autoIndex") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property prevSelUser() As String
            Get
                Return CType(Me("prevSelUser"), String)
            End Get
            Set
                ' The setter only changes the value held in memory; writing it to the user's
                ' settings file waits for a Save call.
                Me("prevSelUser") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property prevSelGroup() As String
            Get
                Return CType(Me("prevSelGroup"), String)
            End Get
            Set
                Me("prevSelGroup") = Value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        ''' <summary>
        ''' This property lets code write My.Settings.prevSelUser, while HideModuleName keeps the
        ''' module's name out of IntelliSense.
        ''' </summary>
        Friend ReadOnly Property Settings() As Global.AlraLix.My.MySettings
            Get
                Return Global.AlraLix.My.MySettings.Default
            End Get
        End Property
    End Module

End Namespace
