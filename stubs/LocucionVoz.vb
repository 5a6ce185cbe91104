' STAND-IN for the maker's voice-help library LocucionVoz: its buttons play a help audio (sound is a
' device). Here they are plain UserControls that keep the members that the forms set.
Namespace Global.LocucionVoz

    Public Class LocucionVoz
        Inherits UserControl
        Public Property AudiosBotonAyuda As String
        Public Property AudiosNomPrograma As String
        Public Property AudiosTipoProgramaAyuda As String
        Public Property IdAudio As String
        Public Property CambiarTextoBoton As String
    End Class

    Public Class LocucionVozMini
        Inherits LocucionVoz
        Public Property ColorFondoBoton As Color
    End Class

    Public Class LocucionVozTexto
        Inherits LocucionVoz
        Public Property TextoAudio As String
    End Class

    Public Class LocucionVozMiniTexto
        Inherits LocucionVozTexto
        Public Property ColorFondoBoton As Color
    End Class

End Namespace
