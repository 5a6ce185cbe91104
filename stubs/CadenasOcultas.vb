' STAND-IN for the look-ups behind which the program hides some of its own strings (their tables
' are not in the files). None is decoded here and no table is held: each returns an empty string.
Public Class Diccionario
    Public Shared Function Traducir(ByVal numero As Integer) As String
        Return ""
    End Function
End Class

Public Class UtilidadesMultilenguaje
    Public Shared Function obtenerTextoIdioma(ByVal numero As Integer) As String
        Return ""
    End Function
End Class

Public Enum Mensajes
    otros
End Enum

Public Class clsCentralizaMensajes
    Public Shared Function MensajesError(ByVal tipo As Mensajes, ByVal numero As Integer) As String
        Return ""
    End Function
End Class

Public Module CadenasOcultas
    Public Function UnesDesencriptar(ByVal numero As Integer) As String
        Return ""
    End Function

    Public Function uAPI_Cls(ByVal clave As String) As String
        Return ""
    End Function

    Public Function EnlacesWeb_Cls(ByVal clave As String) As String
        Return ""
    End Function
End Module

Namespace A
    Public Class c3197ab54b7bfe1e86420a0d10b49d78c
        Public Shared Function c45d298c34e0b3f0b46fd4acbfe65949c(ByVal numero As Integer) As String
            Return ""
        End Function
    End Class
End Namespace
