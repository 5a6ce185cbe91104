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

Public Class TextosOcultos
    Public Shared Function Obtener(ByVal numero As Integer) As String
        Return ""
    End Function
End Class
