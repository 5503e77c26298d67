Namespace My

    ''' <summary>
    ''' The program's settings: the addresses that it opens. Their values are in app.config
    ''' (Editor.exe.config); a relative one is taken from the program's folder.
    ''' </summary>
    Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared mDefault As MySettings = CType(Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return mDefault
            End Get
        End Property

        ''' <summary>
        ''' The file that holds the newest published version number.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSetting()> _
        Public ReadOnly Property UpdateAddress() As String
            Get
                Return CStr(Me("UpdateAddress"))
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSetting()> _
        Public ReadOnly Property DonateAddress() As String
            Get
                Return CStr(Me("DonateAddress"))
            End Get
        End Property

        ''' <summary>
        ''' The mail address that takes translations.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSetting()> _
        Public ReadOnly Property TranslationsAddress() As String
            Get
                Return CStr(Me("TranslationsAddress"))
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As MySettings
            Get
                Return MySettings.Default
            End Get
        End Property
    End Module

End Namespace
