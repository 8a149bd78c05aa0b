Namespace My

    'アプリケーション設定 (設定項目なし)
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property
    End Class

    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.WinPrint.My.MySettings
            Get
                Return Global.WinPrint.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
