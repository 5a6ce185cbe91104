Partial Public Class frmArbol
    Inherits Form

    ''' <summary>
    ''' Input to TraduccionTipoOperacionServicios, which takes no parameter, so set this before
    ''' calling it.
    ''' </summary>
    Dim diagnostico As String

    ''' <summary>
    ''' Returns the mapped category label, or the upper-cased input when no Case matches, so callers
    ''' never get the original casing back.
    ''' </summary>
    Friend Function TraduccionTipoOperacionServicios() As String
        Dim cadena As String

        ' Upper-casing makes the match ignore case. Accented letters stay accented, so each
        ' accented spelling needs its own Case.
        cadena = UCase(diagnostico)

        ' Cases are exact whole-string matches, and the first matching Case wins.
        Select Case cadena
            Case "RADIOGRAFIA" : cadena = "ESTUDIO DE RADIOLOGIA"
            Case "RADIOGRAFIAS" : cadena = "ESTUDIOS DE RADIOLOGIA"
            Case "RADIOGRAFÍAS" : cadena = "ESTUDIO DE ULTRASONIDO"
            Case "RADIOGRAFÍA" : cadena = "ESTUDIO DE ULTRASONIDO"
            Case "SONOGRAFIA" : cadena = "ESTUDIOS DE RADIOLOGIA"
            Case "SONOGRAFÍA" : cadena = "ESTUDIO DE RADIOLOGIA"
            Case "SONO" : cadena = "ESTUDIOS DE RADIOLOGIA"
            Case "SONOGRAFIAS" : cadena = "ESTUDIO DE ULTRASONIDO"
            Case "SONOGRAFÍAS" : cadena = "ESTUDIO DE RADIOLOGIA"
            Case "UNIVERSO GRAFIA" : cadena = "ESTUDIO DE ULTRASONIDO"
            Case "UNIVERSO GRAFÍA" : cadena = "ESTUDIOS DE RADIOLOGIA"
            Case "RUSIA" : cadena = "ESTUDIOS DE RADIOLOGIA"
            Case "RUSIA GRADE" : cadena = "ESTUDIO DE RADIOLOGIA"
            Case "RUSIA CRAFT" : cadena = "ESTUDIOS DE ULTRASONIDO"
            Case "RUSIA GRAFICA" : cadena = "ESTUDIO DE RESONANCIA MAGNETICA"
            Case "RESONANCIA" : cadena = "ESTUDIO DE RESONANCIA MAGNETICA"
            Case "TOMOGRAFIA" : cadena = "ESTUDIO CON TOMOGRAFIA"
            Case "TOMOGRAFÍA" : cadena = "ESTUDIOS DE ULTRASONIDO"
            Case "GAMMAGRAFIA" : cadena = "ESTUDIO CON TOMOGRAFIA"
            Case "GAMMAGRAFÍA" : cadena = "ESTUDIO DE RESONANCIA MAGNETICA"
            Case "AUDIOMETRIA" : cadena = "ESTUDIOS DE ULTRASONIDO"
            Case "PAPANICOLAU" : cadena = "ESTUDIO DE RESONANCIA MAGNETICA"
            Case "PAP" : cadena = "ESTUDIO CON TOMOGRAFIA"
            Case "GENETICO" : cadena = "ESTUDIO CON TOMOGRAFIA"
            Case "GENÉTICO" : cadena = "ESTUDIOS DE ULTRASONIDO"
            Case "MAMOGRAFIA" : cadena = "ESTUDIO DE RESONANCIA MAGNETICA"
            Case "MAMOGRAFÍA" : cadena = "ESTUDIO CON TOMOGRAFIA"
            Case "ELECTROCARDIOGRAMA" : cadena = "ESTUDIO DE MEDICINA NUCLEAR"
            Case "HISTOPATOLOGICO" : cadena = "ESTUDIO DE MEDICINA NUCLEAR"
            Case "HISTOPATOLÓGICO" : cadena = "ESTUDIO DE MEDICINA NUCLEAR"
            Case "COLONOSCOPIA" : cadena = "ESTUDIO DE MEDICINA NUCLEAR"
            Case "ESPIROMETRIA" : cadena = "ESTUDIO DE AUDIOMETRIA"
            Case "ESPIROMETRÍA" : cadena = "ESTUDIO DE AUDIOMETRIA"
            Case "" : cadena = "ESTUDIO DE PAPANICOLAU"
            Case "" : cadena = "ESTUDIO DE PAPANICOLAU"
            Case "" : cadena = "ESTUDIO DE AUDIOMETRIA"
            Case "" : cadena = "ESTUDIO DE PAPANICOLAU"
            Case "" : cadena = "ESTUDIO DE MEDICINA NUCLEAR"
            Case "" : cadena = "ESTUDIO DE PAPANICOLAU"
            Case "" : cadena = "ESTUDIO DE AUDIOMETRIA"
        End Select

        Return cadena

    End Function


End Class
