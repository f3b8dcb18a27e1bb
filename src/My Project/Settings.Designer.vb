Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Normal"), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Property MainFormWindowState() As Global.System.Windows.Forms.FormWindowState
            Get
                Return CType(Me("MainFormWindowState"), Global.System.Windows.Forms.FormWindowState)
            End Get
            Set(ByVal value As Global.System.Windows.Forms.FormWindowState)
                Me("MainFormWindowState") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("700"), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Property MainFormHeight() As Integer
            Get
                Return CType(Me("MainFormHeight"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("MainFormHeight") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("1000"), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Property MainFormWidth() As Integer
            Get
                Return CType(Me("MainFormWidth"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("MainFormWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("20"), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Property MainFormTop() As Integer
            Get
                Return CType(Me("MainFormTop"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("MainFormTop") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("20"), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Property MainFormLeft() As Integer
            Get
                Return CType(Me("MainFormLeft"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("MainFormLeft") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("16 X 16"), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Property MainToolbarIconSize() As String
            Get
                Return CType(Me("MainToolbarIconSize"), String)
            End Get
            Set(ByVal value As String)
                Me("MainToolbarIconSize") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute(""), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Property MainWindowLayout() As String
            Get
                Return CType(Me("MainWindowLayout"), String)
            End Get
            Set(ByVal value As String)
                Me("MainWindowLayout") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute(""), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Property MainMenuLayout() As String
            Get
                Return CType(Me("MainMenuLayout"), String)
            End Get
            Set(ByVal value As String)
                Me("MainMenuLayout") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("en"), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Property CurrentLanguage() As String
            Get
                Return CType(Me("CurrentLanguage"), String)
            End Get
            Set(ByVal value As String)
                Me("CurrentLanguage") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Property AllAuditsColumnFormat() As Global.System.Collections.Specialized.StringCollection
            Get
                Return CType(Me("AllAuditsColumnFormat"), Global.System.Collections.Specialized.StringCollection)
            End Get
            Set(ByVal value As Global.System.Collections.Specialized.StringCollection)
                Me("AllAuditsColumnFormat") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Property ConfigurationColumnFormat() As Global.System.Collections.Specialized.StringCollection
            Get
                Return CType(Me("ConfigurationColumnFormat"), Global.System.Collections.Specialized.StringCollection)
            End Get
            Set(ByVal value As Global.System.Collections.Specialized.StringCollection)
                Me("ConfigurationColumnFormat") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Property RuntimeColumnFormat() As Global.System.Collections.Specialized.StringCollection
            Get
                Return CType(Me("RuntimeColumnFormat"), Global.System.Collections.Specialized.StringCollection)
            End Get
            Set(ByVal value As Global.System.Collections.Specialized.StringCollection)
                Me("RuntimeColumnFormat") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Property DocumentControlColumnFormat() As Global.System.Collections.Specialized.StringCollection
            Get
                Return CType(Me("DocumentControlColumnFormat"), Global.System.Collections.Specialized.StringCollection)
            End Get
            Set(ByVal value As Global.System.Collections.Specialized.StringCollection)
                Me("DocumentControlColumnFormat") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Property WinCCAuditColumnFormat() As Global.System.Collections.Specialized.StringCollection
            Get
                Return CType(Me("WinCCAuditColumnFormat"), Global.System.Collections.Specialized.StringCollection)
            End Get
            Set(ByVal value As Global.System.Collections.Specialized.StringCollection)
                Me("WinCCAuditColumnFormat") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.AuditViewer.My.MySettings
            Get
                Return Global.AuditViewer.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
