Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        ''' <summary>
        ''' Each read of My.Settings returns whatever MySettings.GetInstance gives back.
        ''' </summary>
        Friend ReadOnly Property Settings() As Global.My.MySettings
            Get
                Return Global.My.MySettings.GetInstance()
            End Get
        End Property

    End Module
End Namespace
