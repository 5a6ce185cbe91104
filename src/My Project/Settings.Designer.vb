Namespace My

    ''' <summary>
    ''' The program's settings (My.Settings): the address of the text-completion server that
    ''' frmAsistente asks.
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("https://api.openai.com/v1/engines/davinci-codex/completions")>
        Public Property DireccionAsistente() As String
            Get
                Return CType(Me("DireccionAsistente"), String)
            End Get
            Set(value As String)
                Me("DireccionAsistente") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.CodigoBarras.My.MySettings
            Get
                Return Global.CodigoBarras.My.MySettings.Default
            End Get
        End Property
    End Module

End Namespace
