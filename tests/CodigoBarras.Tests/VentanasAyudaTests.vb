' The help, tree, assistant and product-printing windows, opened through Instance as a caller does.
Public Class VentanasAyudaTests
    Implements IDisposable
    ''' <summary>
    ''' Read when xUnit builds the class, which happens once per test. Dispose puts the directory
    ''' back after each test, because several tests move it to a temporary folder.
    ''' </summary>
    Private ReadOnly carpetaInicial As String = Environment.CurrentDirectory
    ''' <summary>
    ''' One root at depth 1 and two children at depth 2 under IDTEMA 1. VARIABLE points at answers
    ''' 10 and 11 and VARIABLEQ at reading 20. The second topic's 0 matches no reading.
    ''' </summary>
    Private Const Temas As String = "INSERT INTO tablaArbol (textoDesES, IDTEMA, VARIABLE, VARIABLEQ, IDTEXTO, IDIDIOMA, CPROFUNDIDAD, NivelBusqueda) VALUES " &
        "('Etiquetas', 0, NULL, NULL, 1, 2, 1, 1), ('Imprimir una etiqueta', 1, 10, 20, 2, 2, 2, 1), ('Diseñar una góndola', 1, 11, 0, 3, 2, 2, 1)"
    Private Const Respuestas As String = "INSERT INTO textoAyudaESRespuestas VALUES ('Elija el producto y pulse Imprimir.', 10), ('Abra el diseño de góndola.', 11)"
    Private Const Lectura As String = "INSERT INTO varResultadoRespuestas VALUES ('Primero el producto.', 20)"

    ''' <summary>
    ''' Searches the whole control tree by name and takes the first hit. A missing name throws on
    ''' the index, and a control of another type fails the cast.
    ''' </summary>
    Private Shared Function Control(Of T As Control)(ventana As Form, nombre As String) As T
        Return CType(ventana.Controls.Find(nombre, True)(0), T)
    End Function

    ' frmArbol reads its topics from Datos.accdb in the current folder: a copy of a database made from ayuda.sql.
    Private Shared Sub CarpetaConDatosDeAyuda()
        Dim ayuda As Object = BaseDatos.CrearDesde("ayuda.sql", Temas, Respuestas, Lectura)
        ' A fresh folder for each call, so tests never share or overwrite each other's
        ' Datos.accdb.
        Dim carpeta As String = IO.Path.Combine(IO.Path.GetTempPath(), "cb_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(carpeta)
        ' The file behind the built database is copied under the fixed name, and then the
        ' builder's own connection is closed.
        IO.File.Copy(ayuda.DataSource, IO.Path.Combine(carpeta, "Datos.accdb"))
        ayuda.Close()
        ' This changes the directory for the whole process; Dispose restores it.
        Environment.CurrentDirectory = carpeta
    End Sub

    ' The help tree, built as the help menu builds it, on a temporary shop database.
    Private Shared Function AbrirArbol() As frmArbol
        Dim conexion As Object = BaseDatos.Crear()
        Return frmArbol.Instance(conexion, "HD", "PRO", New Redimensionar(conexion, "HD", "PRO"), "Español")
    End Function

    <Fact>
    Public Sub ManualDeUsuarioAbreElArbolDeTemas()
        CarpetaConDatosDeAyuda()
        Dim conexion As Object = BaseDatos.Crear()
        Dim menu As Form = frmMenuAyuda.Instance(conexion, "HD", "PRO", New Redimensionar(conexion, "HD", "PRO"), "Español")
        menu.Show()
        Control(Of Button)(menu, "cmdManual").PerformClick()
        ' Single fails unless the button opened exactly one tree window.
        Dim arbol As Form = Application.OpenForms.OfType(Of frmArbol)().Single()
        ' Expects a single root, with its two children in insert order.
        Dim raiz As TreeNode = Control(Of TreeView)(arbol, "trvEnlaces").Nodes.Cast(Of TreeNode)().Single()
        Assert.Equal({"Etiquetas", "Imprimir una etiqueta", "Diseñar una góndola"}, {raiz.Text, raiz.Nodes(0).Text, raiz.Nodes(1).Text})
        arbol.Close()
        menu.Close()
    End Sub

    <Fact>
    Public Sub ElegirUnTemaMuestraSuRespuestaYSuLectura()
        CarpetaConDatosDeAyuda()
        Dim arbol As Form = AbrirArbol()
        arbol.Show()
        Dim temas As TreeView = Control(Of TreeView)(arbol, "trvEnlaces")
        temas.SelectedNode = temas.Nodes(0).Nodes(0)
        Dim limite As Date = Now.AddSeconds(10)
        ' The reading may arrive after the selection returns. Messages are pumped until the box
        ' holds 20 characters, the length of 'Primero el producto.', or until 10 seconds pass.
        While Control(Of TextBox)(arbol, "txtRespuestaTexto").Text.Length < 20 And Now < limite
            Application.DoEvents()
        End While
        Assert.Equal("Elija el producto y pulse Imprimir.", Control(Of TextBox)(arbol, "txtRespuestaCliente").Text)
        Assert.Equal("Primero el producto.", Control(Of TextBox)(arbol, "txtRespuestaTexto").Text)
        ' The second topic is checked straight after selecting it. Its VARIABLEQ of 0 finds no
        ' reading, so the reading box is emptied rather than keeping the first topic's text.
        temas.SelectedNode = temas.Nodes(0).Nodes(1)
        Assert.Equal("Abra el diseño de góndola.", Control(Of TextBox)(arbol, "txtRespuestaCliente").Text)
        Assert.Equal("", Control(Of TextBox)(arbol, "txtRespuestaTexto").Text)
        arbol.Close()
    End Sub

    ' The touch keyboard writes into the search box: Espacio adds a space, Borrar takes off the last letter.
    <Fact>
    Public Sub ElTecladoEscribeUnEspacioYBorra()
        CarpetaConDatosDeAyuda()
        Dim arbol As Form = AbrirArbol()
        arbol.Show()
        ' The keyboard panel is shown first, and with the search box focused its keys type into
        ' that box.
        Control(Of Button)(arbol, "btnMostrarTeclado").PerformClick()
        Dim caja As TextBox = Control(Of TextBox)(arbol, "txtBuscar")
        caja.Focus()
        ' E, then a space, then T gives 'E T', and Borrar removes the T to leave 'E '.
        For Each tecla As String In {"E", "Espacio", "T", "Borrar"}
            Control(Of Panel)(arbol, "PanelTeclado").Controls.OfType(Of Button)().First(Function(b) b.Text = tecla).PerformClick()
        Next
        Assert.Equal("E ", caja.Text)
        arbol.Close()
    End Sub

    ' The open files of this process that are the given file.
    Private Shared Function VecesAbierto(ruta As String) As Integer
        ' Lists those of this process's descriptors under /proc whose link target is the path, one
        ' per output line. This needs a Linux-style /proc and the find program.
        Dim find As New Process With {.StartInfo = New ProcessStartInfo("find", "/proc/" & Process.GetCurrentProcess().Id & "/fd -lname " & ruta) With {.UseShellExecute = False, .RedirectStandardOutput = True}}
        find.Start()
        Dim salida As String = find.StandardOutput.ReadToEnd()
        find.WaitForExit()
        ' Empty lines are dropped, so no output counts as zero.
        Return salida.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Length
    End Function

    ' Loading the tree and choosing topics reads Datos.accdb and leaves no connection to it open.
    <Fact>
    Public Sub ElArbolCierraSusConexionesAlLeerTemas()
        CarpetaConDatosDeAyuda()
        Dim arbol As Form = AbrirArbol()
        arbol.Show()
        Dim temas As TreeView = Control(Of TreeView)(arbol, "trvEnlaces")
        temas.SelectedNode = temas.Nodes(0).Nodes(0)
        temas.SelectedNode = temas.Nodes(0).Nodes(1)
        Dim respuesta As String = Control(Of TextBox)(arbol, "txtRespuestaCliente").Text
        ' Counted while the window is still open, so any connection it kept would show. The window
        ' is closed before the asserts so that a failure leaves nothing open.
        Dim abiertos As Integer = VecesAbierto(IO.Path.Combine(Environment.CurrentDirectory, "Datos.accdb"))
        arbol.Close()
        Assert.Equal("Abra el diseño de góndola.", respuesta)
        Assert.Equal(0, abiertos)
    End Sub

    ' The search drops the listed prepositions as well as the short words.
    <Fact>
    Public Sub LaBusquedaQuitaLasPreposiciones()
        Dim arbol As frmArbol = AbrirArbol()
        ' Called on a window that is never shown. 'para' and 'desde' go as prepositions, and 'los'
        ' and 'el' as short words.
        Dim palabras As String = arbol.QuitarArticulosYDeterminantes("etiquetas para los productos desde el almacén")
        arbol.Dispose()
        Assert.Equal("etiquetas productos almacén", palabras)
    End Sub

    ' Filtering keeps the matching topic and prunes every child that does not match, each one.
    <Fact>
    Public Sub FiltrarQuitaTodasLasHojasQueNoCumplen()
        CarpetaConDatosDeAyuda()
        Dim arbol As Form = AbrirArbol()
        arbol.Show()
        ' The non-public filter is invoked directly with the search word.
        GetType(frmArbol).GetMethod("FiltrarCategorias", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(arbol, {"etiquetas"})
        Dim raiz As TreeNode = Control(Of TreeView)(arbol, "trvEnlaces").Nodes.Cast(Of TreeNode)().Single()
        arbol.Close()
        Assert.Equal("Etiquetas", raiz.Text)
        ' 'Imprimir una etiqueta' holds 'etiqueta' rather than 'etiquetas', so it is pruned along
        ' with the other child.
        Assert.Empty(raiz.Nodes)
    End Sub

    ' Each fruit code gives its own barcode: "L" lemon, "P" poro poro and "PA" papaya.
    <Fact>
    Public Sub CadaCodigoDeFrutaDaSuCodigoDeBarras()
        Dim arbol As frmArbol = AbrirArbol()
        ' The field is set by reflection and read back through the public ComprobarProducto. The
        ' codes are given in lower case.
        Dim dato As Reflection.FieldInfo = GetType(frmArbol).GetField("cDato", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim codigos As New List(Of String)
        For Each fruta As String In {"l", "p", "pa"}
            dato.SetValue(arbol, fruta)
            codigos.Add(arbol.ComprobarProducto())
        Next
        arbol.Dispose()
        Assert.Equal({"6414833372", "6425356573", "6414626093"}, codigos)
    End Sub

    ' A study keeps its category whether written with or without accent, in singular or plural.
    <Fact>
    Public Sub CadaEstudioTieneSuCategoriaConOSinAcento()
        Dim arbol As frmArbol = AbrirArbol()
        Dim dato As Reflection.FieldInfo = GetType(frmArbol).GetField("diagnostico", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim categoria = Function(estudio As String)
                            dato.SetValue(arbol, estudio)
                            Return arbol.TraduccionTipoOperacionServicios()
                        End Function
        ' Accents make no difference, a plural gives ESTUDIOS, and 'sono' alone counts as
        ' ultrasound.
        Dim estudios() As String = {"radiografia", "radiografía", "radiografías", "tomografia", "tomografía", "sonografia", "sonografía", "sono", "sonografias", "sonografías"}
        Dim categorias() As String = estudios.Select(categoria).ToArray()
        Dim sinAcento() As String = {"gammagrafia", "mamografia", "genetico", "universo grafia", "histopatologico", "espirometria"}.Select(categoria).ToArray()
        Dim conAcento() As String = {"gammagrafía", "mamografía", "genético", "universo grafía", "histopatológico", "espirometría"}.Select(categoria).ToArray()
        arbol.Dispose()
        Assert.Equal({"ESTUDIO DE RADIOLOGIA", "ESTUDIO DE RADIOLOGIA", "ESTUDIOS DE RADIOLOGIA", "ESTUDIO CON TOMOGRAFIA", "ESTUDIO CON TOMOGRAFIA",
                      "ESTUDIO DE ULTRASONIDO", "ESTUDIO DE ULTRASONIDO", "ESTUDIO DE ULTRASONIDO", "ESTUDIOS DE ULTRASONIDO", "ESTUDIOS DE ULTRASONIDO"}, categorias)
        ' Only checks that both spellings get the same category, whatever that category is.
        Assert.Equal(sinAcento, conAcento)
    End Sub

    ' Mono (6.8) finds no browser for an address handed to Process.Start: it runs a program of that
    ' name from the current folder. Here that program notes the path it was started under.
    <Fact>
    Public Sub WhatsappDaSuDireccionAlSistemaYCierraElMenu()
        Dim carpeta As String = IO.Path.Combine(IO.Path.GetTempPath(), "cb_" & Guid.NewGuid().ToString("N"))
        ' Path.Combine turns the address into a relative path under the folder. Its last part
        ' becomes the script's file name.
        Dim navegador As String = IO.Path.Combine(carpeta, "https:", "api.whatsapp.com", "send?phone=+34600000001&text=")
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(navegador))
        ' The script writes $0, the path it was started under, into the file direccion in the same
        ' folder.
        IO.File.WriteAllText(navegador, "#!/bin/sh" & vbLf & "echo ""$0"" > " & carpeta & "/direccion" & vbLf)
        Process.Start("chmod", "+x """ & navegador & """").WaitForExit()
        ' The address is resolved from this folder, which is how the script gets found.
        Environment.CurrentDirectory = carpeta
        Dim conexion As Object = BaseDatos.Crear()
        Dim menu As Form = frmMenuAyuda.Instance(conexion, "HD", "PRO", New Redimensionar(conexion, "HD", "PRO"), "Español")
        menu.Show()
        Control(Of Button)(menu, "cmdWhatsapp").PerformClick()
        Dim limite As Date = Now.AddSeconds(10)
        ' The script runs as a separate process, so the test sleeps and polls for its output file
        ' for up to 10 seconds.
        While Not IO.File.Exists(carpeta & "/direccion") And Now < limite
            Threading.Thread.Sleep(100)
        End While
        Assert.Equal(carpeta & "/https://api.whatsapp.com/send?phone=+34600000001&text=", IO.File.ReadAllText(carpeta & "/direccion").Trim())
        Assert.True(menu.IsDisposed)
    End Sub

    <Fact>
    Public Sub SalirCierraElMenuYElSiguienteEsNuevo()
        Dim conexion As Object = BaseDatos.Crear()
        Dim menu As Form = frmMenuAyuda.Instance(conexion, "HD", "PRO", New Redimensionar(conexion, "HD", "PRO"), "Español")
        menu.Show()
        Control(Of Button)(menu, "cmd_Salir").PerformClick()
        ' Asked again after Salir, Instance must give a new window because the old one is
        ' disposed.
        Dim otro As Form = frmMenuAyuda.Instance(conexion, "HD", "PRO", New Redimensionar(conexion, "HD", "PRO"), "Español")
        Assert.True(menu.IsDisposed)
        Assert.NotSame(menu, otro)
        otro.Dispose()
    End Sub

    ' Asks the assistant as a user does, in a window whose messages are handled as Application.Run does:
    ' the click gives back the window at once, with the question shown, and the answer follows.
    Private Shared Function Preguntar(direccion As String, pregunta As String) As String
        ' The assistant sends its question to the address held in the application settings, so
        ' each call points it at the test's own server.
        Global.CodigoBarras.My.MySettings.Default.DireccionAsistente = direccion
        ' This context lets awaited work resume on this thread, where the DoEvents loop below runs
        ' it.
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim conexion As Object = BaseDatos.Crear()
        Dim asistente As Form = frmAsistente.Instance(conexion, "HD", "PRO", New Redimensionar(conexion, "HD", "PRO"), "Español")
        asistente.Show()
        Dim conversacion As RichTextBox = Control(Of RichTextBox)(asistente, "txtRespuestaTexto")
        Control(Of TextBox)(asistente, "txtBuscar").Text = pregunta
        Control(Of Button)(asistente, "cmdBuscar").PerformClick()
        ' Read straight after the click and before any pumping. It must hold only the question
        ' line, which shows that the click returns before the answer.
        Dim alVolver As String = conversacion.Text.Replace(vbCr, "")
        Dim limite As Date = Now.AddSeconds(10)
        While Not conversacion.Text.Contains("Respuesta: ") And Now < limite
            Application.DoEvents()
        End While
        ' Carriage returns are dropped so the text is compared with LF line ends only.
        Dim texto As String = conversacion.Text.Replace(vbCr, "")
        asistente.Close()
        Assert.Equal("Pregunta: " & pregunta & vbLf, alVolver)
        Return texto
    End Function

    <Fact>
    Public Sub ElAsistenteAñadeLaRespuestaDelServidor()
        Using servidor As New ServidorAsistente()
            ' The expected answer is whatever ServidorAsistente.Responder gives for the question,
            ' followed by LF.
            Assert.Equal("Pregunta: ¿Cómo imprimo etiquetas?" & vbLf & "Respuesta: " & ServidorAsistente.Responder("¿Cómo imprimo etiquetas?") & vbLf,
                         Preguntar(servidor.Direccion, "¿Cómo imprimo etiquetas?"))
        End Using
    End Sub

    ' With no server at the address, or a reply that holds no choice, the answer is an error line.
    <Fact>
    Public Sub ElAsistenteMuestraElErrorSinServidorOSinRespuesta()
        ' Binding to port 0 gets a free port from the system. Releasing it at once leaves nothing
        ' listening there for the first question.
        Dim libre As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        libre.Start()
        Dim puerto As Integer = CType(libre.LocalEndpoint, Net.IPEndPoint).Port
        libre.Stop()
        Assert.StartsWith("Pregunta: ¿Hay alguien?" & vbLf & "Respuesta: Error: ", Preguntar("http://127.0.0.1:" & puerto & "/v1/completions", "¿Hay alguien?"))
        Dim escucha As New Net.HttpListener()
        escucha.Prefixes.Add("http://127.0.0.1:" & puerto & "/")
        escucha.Start()
        ' Answers a single request with a body whose choices list is empty.
        escucha.BeginGetContext(Sub(r)
                                    Dim contexto As Net.HttpListenerContext = escucha.EndGetContext(r)
                                    Dim vacio() As Byte = Text.Encoding.UTF8.GetBytes("{""choices"":[]}")
                                    contexto.Response.OutputStream.Write(vacio, 0, vacio.Length)
                                    contexto.Response.Close()
                                End Sub, Nothing)
        Dim texto As String = Preguntar("http://127.0.0.1:" & puerto & "/v1/completions", "¿Hay alguien?")
        escucha.Close()
        Assert.StartsWith("Pregunta: ¿Hay alguien?" & vbLf & "Respuesta: Error: ", texto)
        ' The error line ends in LF, just like an answer does.
        Assert.EndsWith(vbLf, texto)
    End Sub

    <Fact>
    Public Sub ImprimirProductosSeAbreDondeYDelTamañoDados()
        Dim conexion As Object = BaseDatos.Crear()
        Dim ventana As Form = frmImprimirProductos.Instance(conexion, "HD", "PRO", New Redimensionar(conexion, "HD", "PRO"), "es-ES", New Point(100, 120), New Size(420, 396), 7)
        ' The given position and size become the window's bounds before it is ever shown.
        Assert.Equal(New Rectangle(100, 120, 420, 396), ventana.Bounds)
        ventana.Dispose()
    End Sub

    ' Its Load rests on hidden SQL (UnesDesencriptar): the keys are given to the quantity box of the built window.
    <Fact>
    Public Sub LaCantidadDeEtiquetasSoloAdmiteCifras()
        Dim conexion As Object = BaseDatos.Crear()
        Dim ventana As Form = frmImprimirProductos.Instance(conexion, "HD", "PRO", New Redimensionar(conexion, "HD", "PRO"), "es-ES", New Point(100, 120), New Size(350, 330), 7)
        ' A digit, a letter and backspace, Chr(8).
        Dim teclas() As KeyPressEventArgs = {New KeyPressEventArgs("7"c), New KeyPressEventArgs("a"c), New KeyPressEventArgs(Chr(8))}
        For Each tecla As KeyPressEventArgs In teclas
            ' OnKeyPress is protected, so it is invoked by reflection to run the box's KeyPress
            ' handlers on each event.
            GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Control(Of TextBox)(ventana, "txt_cantidadetiquetas"), {tecla})
        Next
        ' A rejected key is blanked to Chr(0): '7' and backspace pass unchanged, and 'a' becomes
        ' Chr(0).
        Assert.Equal({"7"c, Chr(0), Chr(8)}, teclas.Select(Function(t) t.KeyChar).ToArray())
        ventana.Dispose()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = carpetaInicial
    End Sub
End Class
