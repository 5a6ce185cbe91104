' STAND-IN for the text-completion server that frmAsistente asks (My.Settings.DireccionAsistente):
' a small HTTP server on 127.0.0.1, on a free port, that answers each POST in the JSON shape that
' the window reads, {"choices":[{"text": ...}]}, with a text made from the question's "prompt".
' It is compiled into the test project and the example (ejemplo/), which start it and point the
' setting at Direccion.
Public Class ServidorAsistente
    Implements IDisposable

    Private ReadOnly escucha As New System.Net.HttpListener()
    Public ReadOnly Property Direccion As String

    Public Sub New()
        Dim libre As New System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0)
        libre.Start()
        Dim puerto As Integer = CType(libre.LocalEndpoint, System.Net.IPEndPoint).Port
        libre.Stop()
        escucha.Prefixes.Add("http://127.0.0.1:" & puerto & "/")
        escucha.Start()
        Direccion = "http://127.0.0.1:" & puerto & "/v1/completions"
        escucha.BeginGetContext(AddressOf Atender, Nothing)
    End Sub

    ' The answer repeats the question and counts its words.
    Public Shared Function Responder(pregunta As String) As String
        Dim palabras As Integer = pregunta.Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Length
        Return "Ha preguntado «" & pregunta & "» (" & palabras & " palabras)."
    End Function

    Private Sub Atender(resultado As IAsyncResult)
        Dim contexto As System.Net.HttpListenerContext
        Try
            contexto = escucha.EndGetContext(resultado)
        Catch ex As Exception
            Return ' stopped
        End Try
        escucha.BeginGetContext(AddressOf Atender, Nothing)
        Dim cuerpo As String
        Using lector As New IO.StreamReader(contexto.Request.InputStream, Text.Encoding.UTF8)
            cuerpo = lector.ReadToEnd()
        End Using
        Dim pregunta As String = CStr(Newtonsoft.Json.Linq.JObject.Parse(cuerpo)("prompt"))
        Dim json As String = Newtonsoft.Json.JsonConvert.SerializeObject(New With {.choices = {New With {.text = Responder(pregunta)}}})
        Dim bytes() As Byte = Text.Encoding.UTF8.GetBytes(json)
        contexto.Response.ContentType = "application/json"
        contexto.Response.OutputStream.Write(bytes, 0, bytes.Length)
        contexto.Response.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        escucha.Close()
    End Sub

End Class
