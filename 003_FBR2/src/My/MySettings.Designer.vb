Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "15.1.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(sender As Global.System.Object, e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                
#If _MyType = "WindowsForms" Then
               If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property color_TopLevelNode() As Global.System.Drawing.Color
            Get
                Return CType(Me("color_TopLevelNode"),Global.System.Drawing.Color)
            End Get
            Set
                Me("color_TopLevelNode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property color_Leve1lNode() As Global.System.Drawing.Color
            Get
                Return CType(Me("color_Leve1lNode"),Global.System.Drawing.Color)
            End Get
            Set
                Me("color_Leve1lNode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property color_Leve2lNode() As Global.System.Drawing.Color
            Get
                Return CType(Me("color_Leve2lNode"),Global.System.Drawing.Color)
            End Get
            Set
                Me("color_Leve2lNode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property color_Leve3lNode() As Global.System.Drawing.Color
            Get
                Return CType(Me("color_Leve3lNode"),Global.System.Drawing.Color)
            End Get
            Set
                Me("color_Leve3lNode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property color_Leve4lNode() As Global.System.Drawing.Color
            Get
                Return CType(Me("color_Leve4lNode"),Global.System.Drawing.Color)
            End Get
            Set
                Me("color_Leve4lNode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property color_ViewNode() As Global.System.Drawing.Color
            Get
                Return CType(Me("color_ViewNode"),Global.System.Drawing.Color)
            End Get
            Set
                Me("color_ViewNode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property color_ViewNotOnSheetsNode() As Global.System.Drawing.Color
            Get
                Return CType(Me("color_ViewNotOnSheetsNode"),Global.System.Drawing.Color)
            End Get
            Set
                Me("color_ViewNotOnSheetsNode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Arial, 9.75pt")>  _
        Public Property font_TopLevelNode() As Global.System.Drawing.Font
            Get
                Return CType(Me("font_TopLevelNode"),Global.System.Drawing.Font)
            End Get
            Set
                Me("font_TopLevelNode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Arial, 9.75pt")>  _
        Public Property font_Leve1lNode() As Global.System.Drawing.Font
            Get
                Return CType(Me("font_Leve1lNode"),Global.System.Drawing.Font)
            End Get
            Set
                Me("font_Leve1lNode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Arial, 9.75pt")>  _
        Public Property font_Leve2lNode() As Global.System.Drawing.Font
            Get
                Return CType(Me("font_Leve2lNode"),Global.System.Drawing.Font)
            End Get
            Set
                Me("font_Leve2lNode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Arial, 9.75pt")>  _
        Public Property font_Leve3lNode() As Global.System.Drawing.Font
            Get
                Return CType(Me("font_Leve3lNode"),Global.System.Drawing.Font)
            End Get
            Set
                Me("font_Leve3lNode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Arial, 9.75pt")>  _
        Public Property font_Leve4lNode() As Global.System.Drawing.Font
            Get
                Return CType(Me("font_Leve4lNode"),Global.System.Drawing.Font)
            End Get
            Set
                Me("font_Leve4lNode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Arial, 9.75pt")>  _
        Public Property font_ViewNode() As Global.System.Drawing.Font
            Get
                Return CType(Me("font_ViewNode"),Global.System.Drawing.Font)
            End Get
            Set
                Me("font_ViewNode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Arial, 9.75pt")>  _
        Public Property font_ViewNotOnSheetsNode() As Global.System.Drawing.Font
            Get
                Return CType(Me("font_ViewNotOnSheetsNode"),Global.System.Drawing.Font)
            End Get
            Set
                Me("font_ViewNotOnSheetsNode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property bDebugModeOn() As Boolean
            Get
                Return CType(Me("bDebugModeOn"),Boolean)
            End Get
            Set
                Me("bDebugModeOn") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property bNeeds2BUpdated() As Boolean
            Get
                Return CType(Me("bNeeds2BUpdated"),Boolean)
            End Get
            Set
                Me("bNeeds2BUpdated") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property sInstaleldVersion() As String
            Get
                Return CType(Me("sInstaleldVersion"),String)
            End Get
            Set
                Me("sInstaleldVersion") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property sServerVersion() As String
            Get
                Return CType(Me("sServerVersion"),String)
            End Get
            Set
                Me("sServerVersion") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property sGroupSelected() As String
            Get
                Return CType(Me("sGroupSelected"),String)
            End Get
            Set
                Me("sGroupSelected") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property sTabSelected() As String
            Get
                Return CType(Me("sTabSelected"),String)
            End Get
            Set
                Me("sTabSelected") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property bSearchFilterOn() As Boolean
            Get
                Return CType(Me("bSearchFilterOn"),Boolean)
            End Get
            Set
                Me("bSearchFilterOn") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property bSearchFamName() As Boolean
            Get
                Return CType(Me("bSearchFamName"),Boolean)
            End Get
            Set
                Me("bSearchFamName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property bSearchFamTypeName() As Boolean
            Get
                Return CType(Me("bSearchFamTypeName"),Boolean)
            End Get
            Set
                Me("bSearchFamTypeName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property bSearchCat() As Boolean
            Get
                Return CType(Me("bSearchCat"),Boolean)
            End Get
            Set
                Me("bSearchCat") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property bSearchparm() As Boolean
            Get
                Return CType(Me("bSearchparm"),Boolean)
            End Get
            Set
                Me("bSearchparm") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property bSearchRevitVer() As Boolean
            Get
                Return CType(Me("bSearchRevitVer"),Boolean)
            End Get
            Set
                Me("bSearchRevitVer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property bSearchTags() As Boolean
            Get
                Return CType(Me("bSearchTags"),Boolean)
            End Get
            Set
                Me("bSearchTags") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property bSearchStarRating() As Boolean
            Get
                Return CType(Me("bSearchStarRating"),Boolean)
            End Get
            Set
                Me("bSearchStarRating") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("50")>  _
        Public Property iFamListCount() As Integer
            Get
                Return CType(Me("iFamListCount"),Integer)
            End Get
            Set
                Me("iFamListCount") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property sAnalyticsIDTrial() As String
            Get
                Return CType(Me("sAnalyticsIDTrial"),String)
            End Get
            Set
                Me("sAnalyticsIDTrial") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property sAnalyticsIDPaid() As String
            Get
                Return CType(Me("sAnalyticsIDPaid"),String)
            End Get
            Set
                Me("sAnalyticsIDPaid") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property bPalShown() As Boolean
            Get
                Return CType(Me("bPalShown"),Boolean)
            End Get
            Set
                Me("bPalShown") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property sAnalyticsBuildNo() As String
            Get
                Return CType(Me("sAnalyticsBuildNo"),String)
            End Get
            Set
                Me("sAnalyticsBuildNo") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.FBR2.My.MySettings
            Get
                Return Global.FBR2.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
