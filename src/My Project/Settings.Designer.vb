Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property TerminalFileLocation() As String
            Get
                Return CType(Me("TerminalFileLocation"), String)
            End Get
            Set(ByVal value As String)
                Me("TerminalFileLocation") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property StorageDirectory() As String
            Get
                Return CType(Me("StorageDirectory"), String)
            End Get
            Set(ByVal value As String)
                Me("StorageDirectory") = value
            End Set
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public ReadOnly Property WorkingDirectory() As String
            Get
                Return CType(Me("WorkingDirectory"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public ReadOnly Property OverwriteSummary() As Boolean
            Get
                Return CType(Me("OverwriteSummary"), Boolean)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public ReadOnly Property OverwriteScannedProducts() As Boolean
            Get
                Return CType(Me("OverwriteScannedProducts"), Boolean)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.ECom_Transfer.My.MySettings
            Get
                Return Global.ECom_Transfer.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
