' Turns the form's free-text diagnostico into a fixed study-category label. The text is
' upper-cased, matched as a whole string against listed spellings (accented and unaccented), and
' replaced by that spelling's label. Text with no match comes back upper-cased but otherwise
' unchanged.
Partial Public Class frmArbol
    Inherits Form

    ''' <summary>
    ''' Input for TraduccionTipoOperacionServicios, which takes no argument, so this field must be
    ''' set before calling it.
    ''' </summary>
    Dim diagnostico As String

    Friend Function TraduccionTipoOperacionServicios() As String
        Dim cadena As String

        ' UCase makes matching ignore letter case and upper-cases accented letters too, so
        ' "radiografía" becomes "RADIOGRAFÍA". That is why accented spellings need their own Case
        ' entries.
        cadena = UCase(diagnostico)

        ' Each Case compares the whole string exactly, with no trimming or partial match. "sono"
        ' becomes "SONO" and returns "ESTUDIO DE ULTRASONIDO", while "RADIOGRAFIA DE TORAX" or "
        ' SONO" match nothing.
        Select Case cadena
            Case "RADIOGRAFIA" : cadena = "ESTUDIO DE RADIOLOGIA"
            Case "RADIOGRAFIAS" : cadena = "ESTUDIOS DE RADIOLOGIA"
            Case "RADIOGRAFÍAS" : cadena = "ESTUDIOS DE RADIOLOGIA"
            Case "RADIOGRAFÍA" : cadena = "ESTUDIO DE RADIOLOGIA"
            Case "SONOGRAFIA" : cadena = "ESTUDIO DE ULTRASONIDO"
            Case "SONOGRAFÍA" : cadena = "ESTUDIO DE ULTRASONIDO"
            Case "SONO" : cadena = "ESTUDIO DE ULTRASONIDO"
            Case "SONOGRAFIAS" : cadena = "ESTUDIOS DE ULTRASONIDO"
            Case "SONOGRAFÍAS" : cadena = "ESTUDIOS DE ULTRASONIDO"
            Case "UNIVERSO GRAFIA" : cadena = "ESTUDIO DE ULTRASONIDO"
            Case "UNIVERSO GRAFÍA" : cadena = "ESTUDIO DE ULTRASONIDO"
            Case "RUSIA" : cadena = "ESTUDIOS DE RADIOLOGIA"
            Case "RUSIA GRADE" : cadena = "ESTUDIO DE RADIOLOGIA"
            Case "RUSIA CRAFT" : cadena = "ESTUDIOS DE ULTRASONIDO"
            Case "RUSIA GRAFICA" : cadena = "ESTUDIO DE RESONANCIA MAGNETICA"
            Case "RESONANCIA" : cadena = "ESTUDIO DE RESONANCIA MAGNETICA"
            Case "TOMOGRAFIA" : cadena = "ESTUDIO CON TOMOGRAFIA"
            Case "TOMOGRAFÍA" : cadena = "ESTUDIO CON TOMOGRAFIA"
            Case "GAMMAGRAFIA" : cadena = "ESTUDIO CON TOMOGRAFIA"
            Case "GAMMAGRAFÍA" : cadena = "ESTUDIO CON TOMOGRAFIA"
            Case "AUDIOMETRIA" : cadena = "ESTUDIOS DE ULTRASONIDO"
            Case "PAPANICOLAU" : cadena = "ESTUDIO DE RESONANCIA MAGNETICA"
            Case "PAP" : cadena = "ESTUDIO CON TOMOGRAFIA"
            Case "GENETICO" : cadena = "ESTUDIO CON TOMOGRAFIA"
            Case "GENÉTICO" : cadena = "ESTUDIO CON TOMOGRAFIA"
            Case "MAMOGRAFIA" : cadena = "ESTUDIO DE RESONANCIA MAGNETICA"
            Case "MAMOGRAFÍA" : cadena = "ESTUDIO DE RESONANCIA MAGNETICA"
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

        ' Result is either a mapped label or the input in upper case, so callers cannot tell an
        ' unmatched value from a label by its case alone.
        Return cadena

    End Function


End Class
