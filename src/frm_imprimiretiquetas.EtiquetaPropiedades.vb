' Holds, in the nested partial Etiqueta class, only auto-implemented label-printing settings:
' per-field Boolean flags, six integer positions, row, column, label and paper sizes, a printer
' name and a date.
Partial Public Class frm_imprimiretiquetas
    Inherits Form

	Partial Public Class Etiqueta
        ''' <summary>
        ''' Each printed field has three independent flags, all False until set; nothing here
        ''' requires the base flag to be True before negrita or centrado apply.
        ''' </summary>
        Property Talla() As Boolean
        Property Talla_negrita() As Boolean
        Property Talla_centrado() As Boolean
        Property Color() As Boolean
        Property Color_negrita() As Boolean
        Property Color_centrado() As Boolean
        Property Pvp() As Boolean
        Property Pvp_negrita() As Boolean
        Property Pvp_centrado() As Boolean
        Property Codigobarras() As Boolean
        Property Codigobarras_negrita() As Boolean
        Property Codigobarras_centrado() As Boolean
        'POSICIONES
        Property A() As Integer
        Property B() As Integer
        Property C() As Integer
        Property D() As Integer
        Property E() As Integer
        Property F() As Integer
        'PROPIEDADES
        Property Filas() As Integer
        Property Columnas() As Integer
        Property Altoetiqueta() As Integer
        Property Anchoetiqueta() As Integer
        Property Altopapel() As Integer
        Property Anchopapel() As Integer
        ''' <summary>
        ''' Impresora stays Nothing until assigned.
        ''' </summary>
        Property Impresora() As String
        Property Fecha() As Date
    End Class
End Class
