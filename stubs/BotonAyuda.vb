' STAND-IN for the maker's web-help button (library BotonAyuda): it opens the help page named by
' WebAyuda. Here a plain control that keeps that member.
Namespace Global.BotonAyuda

    Public Class BotonAyuda
        Inherits UserControl
        Public Property WebAyuda As String
    End Class

End Namespace
