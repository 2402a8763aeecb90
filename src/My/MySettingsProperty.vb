Namespace My

    ''' <summary>
    ''' Hands out MySettings.Default as My.Settings.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        ''' <summary>
        ''' Read-only and Friend, so code in this assembly reaches the settings through My.Settings
        ''' but cannot replace the object.
        ''' </summary>
        Friend ReadOnly Property Settings() As Global.Seldevik.My.MySettings
            Get
                Return Global.Seldevik.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
