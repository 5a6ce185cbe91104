''' <summary>
''' One sheet of labels for the report: the name, barcode, price and size/colour of each slot,
''' addressed by slot number.
''' </summary>
Public Class DatosListados
    Public ReadOnly Textos As New Dictionary(Of Integer, String)
    Public ReadOnly Codigos As New Dictionary(Of Integer, String)
    Public ReadOnly Numeros As New Dictionary(Of Integer, Double)
    Public ReadOnly TallasColores As New Dictionary(Of Integer, String)

    Public Sub texto(ByVal registro As Integer, ByVal valor As String)
        Textos(registro) = valor
    End Sub

    Public Sub codigo(ByVal registro As Integer, ByVal valor As String)
        Codigos(registro) = valor
    End Sub

    Public Sub numero(ByVal registro As Integer, ByVal valor As Double)
        Numeros(registro) = valor
    End Sub

    Public Sub TallaColor(ByVal registro As Integer, ByVal valor As String)
        TallasColores(registro) = valor
    End Sub
End Class
