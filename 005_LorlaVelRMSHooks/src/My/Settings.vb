Namespace My

    ''' <summary>
    ''' My.Settings: the settings of the project.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        ''' <summary>
        ''' Returns MySettings.Default, the shared instance, so every read or change through
        ''' My.Settings works on the same settings object.
        ''' </summary>
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.LorlaVel.RMSHooks.My.MySettings
            Get
                Return Global.LorlaVel.RMSHooks.My.MySettings.Default
            End Get
        End Property

    End Module

End Namespace
