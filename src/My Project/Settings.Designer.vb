Namespace My
    ' The user settings of Settings.settings; Save writes them to the user's settings file.
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property hasReplacer() As Boolean
            Get
                Return CType(Me("hasReplacer"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("hasReplacer") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property unitTemperature() As Boolean
            Get
                Return CType(Me("unitTemperature"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("unitTemperature") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1")> _
        Public Property openFilter() As Integer
            Get
                Return CType(Me("openFilter"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("openFilter") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("50")> _
        Public Property printMarginLeft() As Integer
            Get
                Return CType(Me("printMarginLeft"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("printMarginLeft") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("50")> _
        Public Property printMarginRight() As Integer
            Get
                Return CType(Me("printMarginRight"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("printMarginRight") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("50")> _
        Public Property printMarginTop() As Integer
            Get
                Return CType(Me("printMarginTop"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("printMarginTop") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("50")> _
        Public Property printMarginBottom() As Integer
            Get
                Return CType(Me("printMarginBottom"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("printMarginBottom") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property printLandscape() As Boolean
            Get
                Return CType(Me("printLandscape"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("printLandscape") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("COM1")> _
        Public Property portName() As String
            Get
                Return CType(Me("portName"), String)
            End Get
            Set(ByVal value As String)
                Me("portName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1")> _
        Public Property socketNo() As Integer
            Get
                Return CType(Me("socketNo"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("socketNo") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property recentFiles() As String
            Get
                Return CType(Me("recentFiles"), String)
            End Get
            Set(ByVal value As String)
                Me("recentFiles") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.SemiFull_DATA_Editer_MONKEY125_JB02_PRO.My.MySettings
            Get
                Return Global.SemiFull_DATA_Editer_MONKEY125_JB02_PRO.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
