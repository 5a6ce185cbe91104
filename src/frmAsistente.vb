Imports System.Net
Imports System.Text
Imports System.IO
Imports System.Net.Http
Imports Newtonsoft.Json

Public Class frmAsistente
 
    Dim conectar_SQL As System.Data.OleDb.OleDbConnection
    Dim miConexion As ConexionBD
    Dim disc As String
    Dim proc As String
    Dim redimensionado As Redimensionar
    Dim nombre_BD As String = ""
    Dim TB_nombre As String = ""
    Dim TC_nombre As String = ""
    Dim Coloreo As Colorear
    Dim anchoMdiPrincipal As Double
    Dim altoMdiPrincipal As Double
    Dim idiomaTraductor As String
    Dim idiomaT As Idiomas
    Dim discoProcesador As String
    Private Shared _frmInstance As frmAsistente

    Public Sub New(conexion As System.Data.OleDb.OleDbConnection, disco As String, proc As String, tamaño As Redimensionar, idiomaTrad As String)
        Me.conectar_SQL = conexion
        Me.disc = disco
        Me.proc = proc
        Me.redimensionado = tamaño
        idiomaTraductor = idiomaTrad
        discoProcesador = disc + proc
        ' miConexion, nombre_BD and Coloreo all read conectar_SQL, so it must be assigned before
        ' them.
        miConexion = New ConexionBD(conectar_SQL)

        nombre_BD = obtenerNombreBD()
        Coloreo = New Colorear(conectar_SQL, disc, proc, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name & clsCentralizaMensajes.MensajesError(Mensajes.otros, 1) & Me.GetType.ToString)
        lanzarPrincipal()
        ' Translation must come after lanzarPrincipal, because InitializeComponent there creates
        ' the controls it rewrites.
        TraducirFormularioIdiomas()
    End Sub


    Public Sub New()
        ' disc and proc are filled ByRef from the local database. On failure they stay empty.
        ObtenerDisco_Procesador(disc, proc)

        'CONEXIÓN GLOBAL------------------------------------------------------------------- 
        miConexion = ConexionBD.AbrirConexion
        conectar_SQL = miConexion._conexion
        'CONEXIÓN GLOBAL
        'CLASE DIMENSIONES
        redimensionado = New Redimensionar(conectar_SQL, disc, proc)
        'CLASE DIMENSIONES
        'CLASE PARA COLOREAR
        Coloreo = New Colorear(conectar_SQL, disc, proc, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name & clsCentralizaMensajes.MensajesError(Mensajes.otros, 1) & Me.GetType.ToString)
        'CLASE PARA COLOREAR

        nombre_BD = obtenerNombreBD()

        lanzarPrincipal()

    End Sub

    Public Shared Shadows ReadOnly Property Instance(conexion As System.Data.OleDb.OleDbConnection, disco As String, proc As String, tamaño As Redimensionar, idiomaTrad As String) As frmAsistente
        Get
            ' Only one window is kept. FormClosing resets _frmInstance, so the next call builds a
            ' new form instead of returning a disposed one.
            If _frmInstance Is Nothing Then
                _frmInstance = New frmAsistente(conexion, disco, proc, tamaño, idiomaTrad)

            Else
                ' An existing window is only brought to the front. The new arguments are ignored
                ' in that case.
                _frmInstance.Activate()

            End If
            Return _frmInstance
        End Get
    End Property


    Public Sub lanzarPrincipal()
        InitializeComponent()

        Coloreo.ColorearFormulario(Me)

        ' The designed width and height are passed together with the primary screen's working area
        ' so the form can be scaled to it.
        redimensionado.CambiarTamaño(Me,
                         Me.Width, Me.Height,
                         Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height, True)
    End Sub

    Public Sub ObtenerDisco_Procesador(ByRef disco As String, ByRef procesador As String)
        disco = ""
        procesador = ""
        Dim conex As String
        ' The path is wrapped in Chr(34) so that a startup folder containing spaces still forms a
        ' valid Data Source.
        conex = "Provider=Microsoft.Jet.OLEDB.4.0;Password='';User ID='Admin';Data Source=" & Chr(34) & Application.StartupPath & "\Gestion_BBDD.mdb" & Chr(34) & ";Persist Security Info=False"
        Try
            Using miConexionInterna As New System.Data.OleDb.OleDbConnection(conex)
                miConexionInterna.Open()
                Dim conectar As ConexionBD
                conectar = New ConexionBD(miConexionInterna)
                Dim myLector As DataTableReader

                myLector = conectar.ConsultaBD_DataTableReader("select * from identif")
                ' Only the first row of identif is used. An empty table leaves disco and procesador
                ' empty.
                If myLector.Read = True Then
                    disco = myLector.Item("disco")
                    procesador = myLector.Item("procesador")
                End If
                miConexionInterna.Close()
            End Using
        Catch ex As Exception
            ' Any failure opening or reading the database starts the helper program instead of
            ' raising an error.
            System.Diagnostics.Process.Start((Application.StartupPath & "\Resources\Conexion_no_establecida.exe"))
        End Try
    End Sub

    Function obtenerNombreBD() As String
        Dim cadena As String = ""
        ' The database file name without extension is taken, for example "C:\Datos\gestion.mdb"
        ' gives "GESTION" after UCase.
        cadena = Split(System.IO.Path.GetFileName(conectar_SQL.DataSource), ".")(0)
        ' Only when the lowercased connection string has exactly these key pairs is the catalog
        ' name used instead.
        If (LCase(conectar_SQL.ConnectionString).Contains("persist security info=false;database=") Or LCase(conectar_SQL.ConnectionString).Contains("persist security info=false;initial catalog=")) Then
            cadena = conectar_SQL.Database

        End If

        Return UCase(cadena)
    End Function

    Private Sub TraducirFormularioIdiomas()
        ' The designer texts are in Castellano, so no translation is done for that language.
        If idiomaTraductor <> Idioma.CASTELLANO Then
            idiomaT = New Idiomas
            idiomaT.TraducirFormulario(conectar_SQL, Me)
        End If
    End Sub


    Private Sub cmd_Salir_Click(sender As Object, e As EventArgs) Handles cmd_Salir.Click
        Me.Close()

    End Sub

    Private Sub frmAsistente_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Without this reset, Instance would keep handing back the closed, disposed form.
        _frmInstance = Nothing
    End Sub

    Public Sub enviarMensaje()
        ' Configurar el protocolo de seguridad
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

        ' URL de la API v1/engines/:engine_id/completions
        Dim apiUrl As String = My.Settings.DireccionAsistente
        ' Crear una solicitud HTTP POST
        Dim httpRequest As HttpWebRequest = DirectCast(WebRequest.Create(apiUrl), HttpWebRequest)
        httpRequest.Method = "POST"
        httpRequest.ContentType = "application/json"

        ' Configurar la autorización de la API agregando una cabecera "Authorization"
        httpRequest.Headers.Add("Authorization", "Bearer YOUR_API_KEY")

        ' Enviar la solicitud de pregunta al asistente
        Using streamWriter As New StreamWriter(httpRequest.GetRequestStream())
            Dim requestData As String = "{""prompt"": ""Hola,  ¿qué día es hoy?"", ""max_tokens"": 50}"
            streamWriter.Write(requestData)
        End Using

        ' Obtener la respuesta del asistente
        Dim httpResponse As HttpWebResponse = DirectCast(httpRequest.GetResponse(), HttpWebResponse)
        Using streamReader As New StreamReader(httpResponse.GetResponseStream())
            Dim responseData As String = streamReader.ReadToEnd()
            txtRespuestaTexto.Text = responseData
        End Using
    End Sub

    Private Async Sub cmdBuscar_Click(sender As Object, e As EventArgs) Handles cmdBuscar.Click
        ' Chr(13) & Chr(10) ends each question line. The box may keep the break as one character,
        ' so the question's length is taken from the box itself. The red bold runs on over the
        ' line break, so the answer appended next is red bold too and shows on the black that
        ' Colorear gives this box.
        Dim pregunta = "Pregunta: " & txtBuscar.Text & Chr(13) & Chr(10)
        Dim inicio = txtRespuestaTexto.TextLength
        txtRespuestaTexto.AppendText(pregunta)

        ' Situar el cursor al final del texto
        txtRespuestaTexto.SelectionStart = txtRespuestaTexto.TextLength

        ' Obtener la longitud de la pregunta con el salto de línea, tal como la guarda el cuadro
        Dim preguntaLongitud = txtRespuestaTexto.TextLength - inicio

        ' Retroceder el inicio de la selección hasta la pregunta
        txtRespuestaTexto.SelectionStart -= preguntaLongitud

        ' Establecer la longitud de la selección en la pregunta
        txtRespuestaTexto.SelectionLength = preguntaLongitud

        ' Establecer las propiedades de la selección para pintar de rojo y poner negrita
        txtRespuestaTexto.SelectionFont = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
        txtRespuestaTexto.SelectionColor = Color.Red

        ' Llamar a la función para obtener la respuesta del asistente
        Dim respuesta As Task(Of String) = EnviarPreguntaAsistente(txtBuscar.Text)

        ' Escribir la respuesta en la pantalla; la ventana sigue atendiendo mientras llega
        txtRespuestaTexto.AppendText("Respuesta: " & Await respuesta & Chr(13) & Chr(10))
        ' Putting the caret at the end makes ScrollToCaret show the newest answer.
        txtRespuestaTexto.SelectionStart = txtRespuestaTexto.TextLength

        ' Hace scroll para mostrar el texto insertado
        txtRespuestaTexto.ScrollToCaret()
    End Sub

 
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        System.Diagnostics.Process.Start(Application.StartupPath + "\Resources\Conexion_no_establecida.exe")
    End Sub

    Private Async Function EnviarPreguntaAsistente(textoPregunta As String) As Task(Of String)
        Dim respuesta As String
        Dim apiKey As String = "" ' Reemplaza con tu propia API key de OpenAI
        ' The header is set on the shared client on every call, replacing whatever value was there
        ' before.
        client.DefaultRequestHeaders.Authorization = New Headers.AuthenticationHeaderValue("Bearer", apiKey)

        Dim request = New With {.prompt = textoPregunta, .max_tokens = 100}
        Dim requestJson As String = JsonConvert.SerializeObject(request)
        Dim requestContent As New StringContent(requestJson, Encoding.UTF8, "application/json")

        ' ConfigureAwait(False): nothing below touches the window, so the rest need not wait
        ' for the UI thread; cmdBuscar_Click awaits the result there.
        Try
            Dim response As HttpResponseMessage = Await client.PostAsync(My.Settings.DireccionAsistente, requestContent).ConfigureAwait(False)

            If response.IsSuccessStatusCode Then
                Dim responseJson As String = Await response.Content.ReadAsStringAsync().ConfigureAwait(False)
                Dim responseObj As CompletionResponse = JsonConvert.DeserializeObject(Of CompletionResponse)(responseJson)
                ' Only the first choice is shown. An empty or missing choices list makes this line
                ' throw, and the Catch below shows that as an error.
                respuesta = responseObj.choices(0).text
            Else
                ' A non-success status is returned as text, so it appears in the conversation box
                ' instead of raising an exception.
                respuesta = "Error: " & response.ReasonPhrase
            End If
        Catch ex As Exception
            ' So is a failure to reach the server or to read its reply.
            respuesta = "Error: " & ex.Message
        End Try

        Return respuesta
    End Function

    Private Class CompletionResponse
        Public Property choices As List(Of Choice)
    End Class

    Private Class Choice
        Public Property text As String
    End Class
    Private client As HttpClient

    Private Sub frmAsistente_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' EnviarPreguntaAsistente relies on this client, so it must not run before Load.
        client = New HttpClient()
    End Sub
End Class
