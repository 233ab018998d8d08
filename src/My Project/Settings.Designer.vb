Namespace My

    ' Settings of the program (user scope), saved by My.Settings.Save.
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property LicenseKey() As String
            Get
                Return CType(Me("LicenseKey"), String)
            End Get
            Set(value As String)
                Me("LicenseKey") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Label() As String
            Get
                Return CType(Me("Label"), String)
            End Get
            Set(value As String)
                Me("Label") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Build() As String
            Get
                Return CType(Me("Build"), String)
            End Get
            Set(value As String)
                Me("Build") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1")> _
        Public Property UseIF() As Integer
            Get
                Return CType(Me("UseIF"), Integer)
            End Get
            Set(value As Integer)
                Me("UseIF") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("COM1")> _
        Public Property ComName() As String
            Get
                Return CType(Me("ComName"), String)
            End Get
            Set(value As String)
                Me("ComName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1")> _
        Public Property ComRate() As Integer
            Get
                Return CType(Me("ComRate"), Integer)
            End Get
            Set(value As Integer)
                Me("ComRate") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property ComParity() As Integer
            Get
                Return CType(Me("ComParity"), Integer)
            End Get
            Set(value As Integer)
                Me("ComParity") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("127.0.0.1")> _
        Public Property HostIp() As String
            Get
                Return CType(Me("HostIp"), String)
            End Get
            Set(value As String)
                Me("HostIp") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("10001")> _
        Public Property HostPort() As Integer
            Get
                Return CType(Me("HostPort"), Integer)
            End Get
            Set(value As Integer)
                Me("HostPort") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property FilePath() As String
            Get
                Return CType(Me("FilePath"), String)
            End Get
            Set(value As String)
                Me("FilePath") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property FileSave() As Boolean
            Get
                Return CType(Me("FileSave"), Boolean)
            End Get
            Set(value As Boolean)
                Me("FileSave") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1")> _
        Public Property SampSec() As Integer
            Get
                Return CType(Me("SampSec"), Integer)
            End Get
            Set(value As Integer)
                Me("SampSec") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property chkSoftVoltLim() As Boolean
            Get
                Return CType(Me("chkSoftVoltLim"), Boolean)
            End Get
            Set(value As Boolean)
                Me("chkSoftVoltLim") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property SoftVoltMAX() As Double
            Get
                Return CType(Me("SoftVoltMAX"), Double)
            End Get
            Set(value As Double)
                Me("SoftVoltMAX") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property SoftVoltmin() As Double
            Get
                Return CType(Me("SoftVoltmin"), Double)
            End Get
            Set(value As Double)
                Me("SoftVoltmin") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property chkSoftCurrLim() As Boolean
            Get
                Return CType(Me("chkSoftCurrLim"), Boolean)
            End Get
            Set(value As Boolean)
                Me("chkSoftCurrLim") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property SoftCurrMAX() As Double
            Get
                Return CType(Me("SoftCurrMAX"), Double)
            End Get
            Set(value As Double)
                Me("SoftCurrMAX") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property SoftCurrmin() As Double
            Get
                Return CType(Me("SoftCurrmin"), Double)
            End Get
            Set(value As Double)
                Me("SoftCurrmin") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property chkProgWindow() As Boolean
            Get
                Return CType(Me("chkProgWindow"), Boolean)
            End Get
            Set(value As Boolean)
                Me("chkProgWindow") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property chkRealWindow() As Boolean
            Get
                Return CType(Me("chkRealWindow"), Boolean)
            End Get
            Set(value As Boolean)
                Me("chkRealWindow") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property chkProgStop() As Boolean
            Get
                Return CType(Me("chkProgStop"), Boolean)
            End Get
            Set(value As Boolean)
                Me("chkProgStop") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0.01")> _
        Public Property VoltStep() As Decimal
            Get
                Return CType(Me("VoltStep"), Decimal)
            End Get
            Set(value As Decimal)
                Me("VoltStep") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0.01")> _
        Public Property CurrStep() As Decimal
            Get
                Return CType(Me("CurrStep"), Decimal)
            End Get
            Set(value As Decimal)
                Me("CurrStep") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property chkGrobalOutp() As Boolean
            Get
                Return CType(Me("chkGrobalOutp"), Boolean)
            End Get
            Set(value As Boolean)
                Me("chkGrobalOutp") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0, 0")> _
        Public Property frmControlLocation() As Global.System.Drawing.Point
            Get
                Return CType(Me("frmControlLocation"), Global.System.Drawing.Point)
            End Get
            Set(value As Global.System.Drawing.Point)
                Me("frmControlLocation") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0, 0")> _
        Public Property frmMonitorLocation() As Global.System.Drawing.Point
            Get
                Return CType(Me("frmMonitorLocation"), Global.System.Drawing.Point)
            End Get
            Set(value As Global.System.Drawing.Point)
                Me("frmMonitorLocation") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.WindowsApplication.My.MySettings
            Get
                Return Global.WindowsApplication.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
