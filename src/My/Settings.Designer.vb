Option Strict On
Option Explicit On

Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "17.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:8088")>  _
        Public Property calneRelAPI() As String
            Get
                Return CType(Me("calneRelAPI"), String)
            End Get
            Set
                Me("calneRelAPI") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property SelectedTitle() As String
            Get
                Return CType(Me("SelectedTitle"), String)
            End Get
            Set
                Me("SelectedTitle") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property OverlayIndex() As Integer
            Get
                Return CType(Me("OverlayIndex"), Integer)
            End Get
            Set
                Me("OverlayIndex") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property TriggerOverlay() As Boolean
            Get
                Return CType(Me("TriggerOverlay"), Boolean)
            End Get
            Set
                Me("TriggerOverlay") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property AutoSend() As Boolean
            Get
                Return CType(Me("AutoSend"), Boolean)
            End Get
            Set
                Me("AutoSend") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property AutoSeconds() As Integer
            Get
                Return CType(Me("AutoSeconds"), Integer)
            End Get
            Set
                Me("AutoSeconds") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("10")>  _
        Public Property AutoRotation() As Integer
            Get
                Return CType(Me("AutoRotation"), Integer)
            End Get
            Set
                Me("AutoRotation") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property QueuedOnly() As Boolean
            Get
                Return CType(Me("QueuedOnly"), Boolean)
            End Get
            Set
                Me("QueuedOnly") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property LimitText() As Boolean
            Get
                Return CType(Me("LimitText"), Boolean)
            End Get
            Set
                Me("LimitText") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("140")>  _
        Public Property LimitTextCharacters() As Integer
            Get
                Return CType(Me("LimitTextCharacters"), Integer)
            End Get
            Set
                Me("LimitTextCharacters") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property Repeat() As Boolean
            Get
                Return CType(Me("Repeat"), Boolean)
            End Get
            Set
                Me("Repeat") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property MappingsXML() As String
            Get
                Return CType(Me("MappingsXML"), String)
            End Get
            Set
                Me("MappingsXML") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property QueueXML() As String
            Get
                Return CType(Me("QueueXML"), String)
            End Get
            Set
                Me("QueueXML") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property DataSourcesXML() As String
            Get
                Return CType(Me("DataSourcesXML"), String)
            End Get
            Set
                Me("DataSourcesXML") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Upgraded() As Boolean
            Get
                Return CType(Me("Upgraded"), Boolean)
            End Get
            Set
                Me("Upgraded") = value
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
        Friend ReadOnly Property Settings() As Global.lanviNix.My.MySettings
            Get
                Return Global.lanviNix.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
