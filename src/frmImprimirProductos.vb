' Prints product labels for one product. It loads the product's name, code and price and the shop
' currency, lets the user pick a saved label layout and a quantity, and sends that many labels to
' the layout's printer through a PrintDocument. The constructors wrap the connection, scale,
' colour and position the form, and work out the database name. Load then collapses the form and
' runs pantallainicial, which fills the fields that the PrintPage handlers read. Choosing a layout
' builds etiquetaActual, and Button1_Click checks it and picks one of three handlers by the
' printer marker and the column count. The form opens and closes with timer-driven height
' animations, and Instance reuses one live copy through the shared _instance field.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports Microsoft.Reporting.WinForms
Public Class frmImprimirProductos
    ''' <summary>
    ''' Main database connection, either passed in or opened by the parameterless constructor. All
    ''' product, currency and label queries go through instanciaConexionBD, which wraps this same
    ''' object.
    ''' </summary>
    Private conexion As OleDbConnection
    ''' <summary>
    ''' Built in AbroConexionInformes from the configuration path next to the executable. It is
    ''' created here but never opened by this form.
    ''' </summary>
    Private conexInformes As OleDbConnection
    ''' <summary>
    ''' Upper-cased name from obtenerNombreBD. CargarDatosProducto and ObtenerMoneda lower-case it
    ''' again and test it for substrings to choose which query text to run.
    ''' </summary>
    Dim nombreBD As String


    Private mTraducir As Idiomas

    Dim redimensionar As Redimensionar
    Dim mColores As Colorear
    ''' <summary>
    ''' Together with TipoProcesador, read from the configuration database or passed in. Both are
    ''' concatenated into strRutaLogo and handed to Colorear and Redimensionar.
    ''' </summary>
    Dim disco As String
    Dim TipoProcesador As String

    ''' <summary>
    ''' Form size recorded right after InitializeComponent and colouring, before any resize or
    ''' animation changes it.
    ''' </summary>
    Dim anchoInicial As Double
    Dim altoInicial As Double

    Dim strRutaLogo As String
    Dim idiomaSeleccionado As String
    Dim bd_disco As Long

    ''' <summary>
    ''' codigolista1 is reset to 0 each time a print job is sent from Button1_Click.
    ''' </summary>
    Public codigolista As Integer
    Public codigolista1 As Integer
    ''' <summary>
    ''' Filled during field initialisation, before either constructor body runs. Both constructors
    ''' replace it with another decoded string when the connection string names one of the two
    ''' recognised databases.
    ''' </summary>
    Dim cadena As String = UnesDesencriptar(77)


    ''' <summary>
    ''' Set to True only alongside that replacement of cadena in the constructors.
    ''' </summary>
    Dim marca_agua As Boolean = False

    ''' <summary>
    ''' Backing field for Instance. Button1_Click clears it after printing, so the next Instance
    ''' call builds a fresh form even while this one is still closing.
    ''' </summary>
    Shared _instance As frmImprimirProductos

    ''' <summary>
    ''' Product key appended to the product query in CargarDatosProducto. Only the parameterised
    ''' constructor sets it, so the parameterless one leaves it at 0.
    ''' </summary>
    Dim codproducto As Integer

    Dim instanciaConexionBD As ConexionBD
    Dim ds_informes As DataSet = New DataSet

    Dim ExisteListado As Boolean = False

    Dim fechasherramienta As String = ""
    Dim iddisco As Long = -1
    Dim fechaentrada As String
    Dim idproducto As Long = 0
    Dim almacen As String
    Dim tiempo As Integer
    Dim nombre As String
    Dim proveedor As String
    Dim referencia As String
    Dim productoaccion As String
    ''''GESTION DE ETIQUETAS PERSONALIZABLES
    Dim etiquetaActual As Etiqueta
    ''' <summary>
    ''' fin_salto is set in Button1_Click to half the requested quantity. etiquetas_a_imprimir holds
    ''' the typed quantity and bounds the loop in every print handler.
    ''' </summary>
    Dim filas_por_etiqueta As Integer = 1
    Dim fin_salto As Integer = 0
    Dim columnas_por_fila As Integer = 1
    Dim esSalto As Integer = 0
    Dim etiquetas_a_imprimir As Integer = 0
    Dim esSaltoImp As Integer = 0
    Dim imprimirinc As String
    Dim linea_tarifa As String

    Friend puntaboton_OpcSub As Point
    Friend dimensionboton_OpcSub As Size

    ''' <summary>
    ''' Printer marker read from the label row in CargarDatosEtiqueta. Button1_Click compares it
    ''' with fixed decoded values to choose the print path. It is separate from
    ''' etiquetaActual.Impresora, which names the printer actually used.
    ''' </summary>
    Dim nombre_impresora As String = ""
    ''' <summary>
    ''' Incremented once per label by each print handler and not reset by them.
    ''' </summary>
    Dim etiquetas_a_imprimir_Col1 As Integer = 0
    Dim etiquetas_a_imprimir_Col2 As Integer = 0
    ''' <summary>
    ''' Default currency symbol. It is kept when ObtenerMoneda finds no row or a null value.
    ''' </summary>
    Dim moneda As String = "€"
    Dim pag As Integer = 0
    Dim paginicio As Integer = 0
    ''' <summary>
    ''' Raw control sequence sent to the printer by CortarTicket after printing. It is assigned only
    ''' on the raw-sequence paths of Button1_Click.
    ''' </summary>
    Dim destino_pdf As String
    ''' <summary>
    ''' ocultarcodpro, nombreproducto and nuevoprecio are filled by CargarDatosProducto. talla and
    ''' colorproducto start as empty strings and are drawn as they stand.
    ''' </summary>
    Dim ocultarcodpro As String = ""
    Dim nombreproducto As String = ""
    Dim colorproducto As String = ""
    Dim talla As String = ""
    Dim nuevoprecio As String = ""
    ''' <summary>
    ''' Target height and top for the opening animation. Load saves them before it collapses the
    ''' form, and tmrAbrir_Tick restores them exactly at the end.
    ''' </summary>
    Dim alturaTotal As Integer
    Dim alturapanelinicial As Integer

    ''' <summary>
    ''' Builds the form for a caller that already holds a connection, paths and a resizer. The
    ''' connection is wrapped first and the report connection and database name are prepared before
    ''' the controls exist. The given position is applied only after scaling, so it becomes the
    ''' top-left corner of the scaled form.
    ''' </summary>
    Public Sub New(ByVal conexion As OleDbConnection, disco As String, proc As String,
                   tamaño As Redimensionar, idiomaTrad As String, posicion As Point,
                   dimensiones As Size, _codProducto As Integer)

        Me.conexion = conexion
        instanciaConexionBD = New ConexionBD(Me.conexion)
        Me.disco = disco
        Me.TipoProcesador = proc
        Me.redimensionar = tamaño
        Me.idiomaSeleccionado = idiomaTrad

        strRutaLogo = Me.disco + TipoProcesador

        codproducto = _codProducto
        AbroConexionInformes()

        nombreBD = obtenerNombreBD()

        ' lanzarPrincipal calls InitializeComponent, so the designed size is scaled to the size
        ' given. TraducirFormulario runs after it so that the controls it receives already exist.
        lanzarPrincipal()
        redimensionar.CambiarTamaño(Me, Me.Width, Me.Height, dimensiones.Width, dimensiones.Height, False)
        ' Load later saves this Top as the point the opening animation climbs back to.
        Me.Top = posicion.Y
        Me.Left = posicion.X

        TraducirFormulario()
        ' Reset to -1 only on this path; the parameterless constructor leaves it at 0.
        bd_disco = -1

        ' Case-insensitive test of the connection string for two database names. Or evaluates both
        ' tests, and either match turns on marca_agua and swaps cadena.
        If LCase(instanciaConexionBD._conexion.ConnectionString).Contains("comerc_demo") Or LCase(instanciaConexionBD._conexion.ConnectionString).Contains("comerc_airis") Then
            marca_agua = True
            cadena = UnesDesencriptar(105)
        End If

    End Sub
    'Cuando llamas a un formulario directamente
    Public Sub New()
        ' Reads disco and TipoProcesador first, because strRutaLogo, Redimensionar and Colorear
        ' all depend on them. This path skips TraducirFormulario and the resize and positioning
        ' steps, so the form keeps its designed size and text.
        ObtenerDisco_Procesador(disco, TipoProcesador)
        strRutaLogo = disco + TipoProcesador

        AbroConexionInformes()
        ' conexion is taken from the opened helper, so both refer to the same connection. It must
        ' be set before obtenerNombreBD and lanzarPrincipal, which both use it.
        instanciaConexionBD = ConexionBD.AbrirConexion()
        conexion = instanciaConexionBD._conexion

        nombreBD = obtenerNombreBD()
        redimensionar = New Redimensionar(conexion, disco, TipoProcesador)

        lanzarPrincipal()


        If LCase(instanciaConexionBD._conexion.ConnectionString).Contains("comerc_demo") Or LCase(instanciaConexionBD._conexion.ConnectionString).Contains("comerc_airis") Then
            marca_agua = True
            cadena = UnesDesencriptar(105)
        End If


    End Sub

    ''' <summary>
    ''' Returns the live form when one exists and only activates it. The arguments are used only
    ''' when a new form is built, so a second call with a different product code still shows the
    ''' first product. A closed form counts as disposed, so it is replaced.
    ''' </summary>
    Public Shared ReadOnly Property Instance(ByVal conexion As OleDbConnection, disco As String, proc As String,
                                             tamaño As Redimensionar, idiomaTrad As String, posicion As Point,
                                             dimensiones As Size, _codProducto As Integer) As frmImprimirProductos
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmImprimirProductos(conexion, disco, proc, tamaño, idiomaTrad, posicion, dimensiones, _codProducto)
            Else
                _instance.Activate()
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Clears both ByRef outputs first, so they come back as empty strings when the configuration
    ''' query returns no row. Only the first row is read, and the configuration connection is opened
    ''' and closed inside this call.
    ''' </summary>
    Public Sub ObtenerDisco_Procesador(ByRef disco As String, ByRef procesador As String)
        disco = ""
        procesador = ""
        ' The connection string is a decoded prefix, the executable's folder and a decoded suffix,
        ' so the configuration database is found relative to the program folder.
        Dim ruta As String = UnesDesencriptar(389) + Application.StartupPath + UnesDesencriptar(390)
        Dim conexionConfig As New OleDbConnection(ruta)
        conexionConfig.Open()
        Dim consultaConfig As New ConexionBD(conexionConfig)
        Dim dtrConfig As DataTableReader = consultaConfig.ConsultaBD_DataTableReader(UnesDesencriptar(391))
        If dtrConfig.Read() Then
            disco = dtrConfig(UnesDesencriptar(392))
            procesador = dtrConfig(UnesDesencriptar(393))
        End If
        conexionConfig.Close()
    End Sub


    ''' <summary>
    ''' InitializeComponent has to run before ColorearFormulario, because colouring walks controls
    ''' that only exist afterwards. Colorear receives a key made of the assembly name, a dot and the
    ''' form's full type name. The width and height recorded at the end are the designed size after
    ''' colouring.
    ''' </summary>
    Public Sub lanzarPrincipal()
        InitializeComponent()
        mColores = New Colorear(conexion,
                                disco,
                                TipoProcesador,
                                Reflection.Assembly.GetExecutingAssembly().GetName().Name + "." + Me.GetType.ToString)

        mColores.ColorearFormulario(Me)
        anchoInicial = Me.Width
        altoInicial = Me.Height
    End Sub

    ''' <summary>
    ''' The designed text is kept as it is for "es-ES". Any other selection creates an Idiomas
    ''' translator that reads its texts through the main connection.
    ''' </summary>
    Private Sub TraducirFormulario()
        If idiomaSeleccionado <> "es-ES" Then
            mTraducir = New Idiomas
            mTraducir.TraducirFormulario(conexion, Me)
        End If
    End Sub
    Public Sub AbroConexionInformes()
        Dim ruta As String = UnesDesencriptar(389) + Application.StartupPath + UnesDesencriptar(390)
        conexInformes = New OleDbConnection(ruta)
    End Sub
    ''' <summary>
    ''' Takes the data source's file name up to its first dot and upper-cases it; for example
    ''' "tienda.mdb" gives "TIENDA" and "copia.v2.mdb" gives "COPIA". For the two recognised
    ''' databases it uses conexion.Database instead.
    ''' </summary>
    Public Function obtenerNombreBD() As String
        Dim mNombreBD As String = ""

        mNombreBD = Split(IO.Path.GetFileName(conexion.DataSource), ".")(0)

        If LCase(conexion.ConnectionString).Contains("comerc_demo") Or LCase(conexion.ConnectionString).Contains("comerc_airis") Then
            mNombreBD = conexion.Database

        End If

        Return UCase(mNombreBD)
    End Function
    ''' <summary>
    ''' Saves the current top and height, then sets the height to 0 and moves Top down by the full
    ''' height. The bottom edge stays where it was, and tmrAbrir_Tick can grow the form upward from
    ''' there. For example, Top 100 and Height 300 start the form at Top 400 with Height 0.
    ''' </summary>
    Private Sub frmImprimirProductos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        alturapanelinicial = Me.Top
        alturaTotal = Me.Height
        Me.Height = 0

        Me.Top = Me.Top + alturaTotal
        Me.BackColor = mColores.ObtenerColor_Barras

        pantallainicial()

    End Sub
    ''' <summary>
    ''' Loads the currency, then the layout list, then the product. etiquetaActual stays Nothing
    ''' until the user picks a layout in the combo.
    ''' </summary>
    Sub pantallainicial()
        ObtenerMoneda()
        cargaEtiquetas()
        CargarDatosProducto()
    End Sub

    ''' <summary>
    ''' Chooses the query by the database name, and the first matching branch wins; for example
    ''' "DEMO_X" lower-cases to contain "demo" and uses the second text. The product code is
    ''' appended as a number. With no row, the product fields keep their previous values, which on
    ''' first load are empty strings. Only the code column is guarded against null.
    ''' </summary>
    Sub CargarDatosProducto()

        idproducto = 0

        Dim sConsulta As String = UnesDesencriptar(106) & codproducto

        If LCase(nombreBD).Contains("demo") Or LCase(nombreBD).Contains("comerc") Or nombreBD.Contains(UnesDesencriptar(394)) Then
            sConsulta = UnesDesencriptar(107) & codproducto
        ElseIf LCase(nombreBD).Contains("scanner") Or nombreBD.Contains(UnesDesencriptar(395)) Or nombreBD.Contains(UnesDesencriptar(396)) Then
            sConsulta = UnesDesencriptar(108) & codproducto
        End If

        Dim dtrProducto As DataTableReader = instanciaConexionBD.ConsultaBD_DataTableReader(sConsulta)
        If dtrProducto.Read() Then

            nombreproducto = dtrProducto(UnesDesencriptar(113))

            ocultarcodpro = IIf(IsDBNull(dtrProducto(UnesDesencriptar(114))), "", dtrProducto(UnesDesencriptar(114)))
            nuevoprecio = dtrProducto(UnesDesencriptar(110))

        End If
    End Sub
    ''' <summary>
    ''' Uses the default query unless the database name matches the same demo tests as
    ''' CargarDatosProducto. A missing row or a null column keeps the "€" default.
    ''' </summary>
    Sub ObtenerMoneda()
        Dim consultamoneda As String = UnesDesencriptar(115)
        If LCase(nombreBD).Contains("demo") Or LCase(nombreBD).Contains("comerc") Or nombreBD.Contains(UnesDesencriptar(394)) Then

            consultamoneda = UnesDesencriptar(116)
        End If

        Dim dtrMoneda As DataTableReader = instanciaConexionBD.ConsultaBD_DataTableReader(consultamoneda)
        If dtrMoneda.Read() Then

            If Not IsDBNull(dtrMoneda(UnesDesencriptar(117))) Then

                moneda = dtrMoneda(UnesDesencriptar(117))
            End If


        End If

        ' The reader is closed whether or not a row was read.
        dtrMoneda.Close()

    End Sub



    ''' <summary>
    ''' Clears the combo first so that reloading does not duplicate entries. Each row is shown by
    ''' its name and carries its numeric code. Convert.ToInt32 throws when the code column is null.
    ''' </summary>
    Private Sub cargaEtiquetas()
        cmbEtiquetas.Items.Clear()
        Dim dtEtiquetas As DataTable = instanciaConexionBD.ConsultaBD_DataTable(UnesDesencriptar(118))

        For Each row As DataRow In dtEtiquetas.Rows
            Dim Texto As String = row("NombreEtiqueta").ToString()
            Dim id As Integer = Convert.ToInt32(row("CodigoEtiqueta"))

            cmbEtiquetas.Items.Add(New ComboBoxItem(Texto, id))
        Next
    End Sub
    ''' <summary>
    ''' Reads one layout row by code and turns each flag column into a Boolean. A flag is True only
    ''' when the column is non-null and equals the decoded marker; null gives False. Integer columns
    ''' default to 0, the column count defaults to 1 and the date defaults to now. With no row,
    ''' etiquetaActual keeps the layout chosen before.
    ''' </summary>
    Private Sub CargarDatosEtiqueta(ByVal _codigoEtiqueta As Integer)
        Dim dtr As DataTableReader
        dtr = instanciaConexionBD.ConsultaBD_DataTableReader(UnesDesencriptar(119) & _codigoEtiqueta)

        If dtr.Read() Then

            ' Kept in a form field rather than in Etiqueta, because Button1_Click branches on it.
            nombre_impresora = IIf(IsDBNull(dtr(UnesDesencriptar(120))), "", dtr(UnesDesencriptar(120)))
            Dim NumEtiqueta As Integer = IIf(IsDBNull(dtr(UnesDesencriptar(121))), 0, dtr("CodigoEtiqueta"))
            Dim nomEtiqueta As String = IIf(IsDBNull(dtr("NombreEtiqueta")), "", dtr("NombreEtiqueta"))

            Dim Gen_nombre As Boolean = False
            If Not IsDBNull(dtr(UnesDesencriptar(123))) Then
                If dtr(UnesDesencriptar(123)) = UnesDesencriptar(124) Then Gen_nombre = True
            End If

            Dim Gen_nombre_negrita As Boolean = False
            If Not IsDBNull(dtr(UnesDesencriptar(125))) Then
                If dtr(UnesDesencriptar(125)) = UnesDesencriptar(124) Then Gen_nombre_negrita = True
            End If

            Dim Gen_nombre_centrado As Boolean = False
            If Not IsDBNull(dtr(UnesDesencriptar(123))) Then
                If dtr(UnesDesencriptar(123)) = UnesDesencriptar(124) Then Gen_nombre_centrado = True
            End If

            Dim Gen_Talla As Boolean = False

            If Not IsDBNull(dtr(UnesDesencriptar(127))) Then
                If dtr(UnesDesencriptar(127)) = UnesDesencriptar(124) Then Gen_Talla = True
            End If

            Dim Gen_Talla_negrita As Boolean = False
            If Not IsDBNull(dtr(UnesDesencriptar(128))) Then
                If dtr(UnesDesencriptar(128)) = UnesDesencriptar(124) Then Gen_Talla_negrita = True
            End If

            Dim Gen_Talla_centrado As Boolean = False
            If Not IsDBNull(dtr(UnesDesencriptar(130))) Then
                If dtr(UnesDesencriptar(130)) = UnesDesencriptar(124) Then Gen_Talla_centrado = True
            End If

            Dim Gen_Color As Boolean = False
            If Not IsDBNull(dtr(UnesDesencriptar(131))) Then
                If dtr(UnesDesencriptar(131)) = UnesDesencriptar(124) Then Gen_Color = True
            End If

            Dim Gen_Color_negrita As Boolean = False
            If Not IsDBNull(dtr(UnesDesencriptar(132))) Then
                If dtr(UnesDesencriptar(132)) = UnesDesencriptar(124) Then Gen_Color_negrita = True
            End If

            Dim Gen_Color_centrado As Boolean = False
            If Not IsDBNull(dtr(UnesDesencriptar(134))) Then
                If dtr(UnesDesencriptar(134)) = UnesDesencriptar(124) Then Gen_Color_centrado = True
            End If
            Dim Gen_Pvp As Boolean = False
            If Not IsDBNull(dtr(UnesDesencriptar(135))) Then
                If dtr(UnesDesencriptar(135)) = UnesDesencriptar(124) Then Gen_Pvp = True
            End If
            Dim Gen_Pvp_negrita As Boolean = False
            If Not IsDBNull(dtr(UnesDesencriptar(136))) Then
                If dtr(UnesDesencriptar(136)) = UnesDesencriptar(124) Then Gen_Pvp_negrita = True
            End If
            Dim Gen_Pvp_Centrado As Boolean = False
            If Not IsDBNull(dtr(UnesDesencriptar(138))) Then
                If dtr(UnesDesencriptar(138)) = UnesDesencriptar(124) Then Gen_Pvp_Centrado = True
            End If
            Dim Gen_codigobarra As Boolean = False
            If Not IsDBNull(dtr(UnesDesencriptar(139))) Then
                If dtr(UnesDesencriptar(139)) = UnesDesencriptar(124) Then Gen_codigobarra = True
            End If

            ' A null column leaves imprimirinc at its previous value. Otherwise it becomes the
            ' marker or "0".
            If Not IsDBNull(dtr(UnesDesencriptar(126))) Then
                If dtr(UnesDesencriptar(126)) = UnesDesencriptar(124) Then
                    imprimirinc = UnesDesencriptar(124)
                Else
                    imprimirinc = "0"
                End If
            End If

            Dim Gen_codigo_negrita As Boolean = False
            If Not IsDBNull(dtr(UnesDesencriptar(140))) Then
                If dtr(UnesDesencriptar(140)) = UnesDesencriptar(124) Then Gen_codigo_negrita = True
            End If
            Dim Gen_CodigoCentrado As Boolean = False
            If Not IsDBNull(dtr(UnesDesencriptar(141))) Then
                If dtr(UnesDesencriptar(141)) = UnesDesencriptar(124) Then Gen_CodigoCentrado = True
            End If

            ' IIf evaluates both of its value arguments, so the column is read even when it is
            ' null. The conversion to Integer applies only to the value IIf returns.
            Dim AlMarginSuperior As Integer = IIf(IsDBNull(dtr(UnesDesencriptar(143))), 0, dtr(UnesDesencriptar(143)))
            Dim ALMarginLeft As Integer = IIf(IsDBNull(dtr(UnesDesencriptar(144))), 0, dtr(UnesDesencriptar(144)))
            Dim ALMarginRight As Integer = IIf(IsDBNull(dtr(UnesDesencriptar(145))), 0, dtr(UnesDesencriptar(145)))
            Dim AltoexposeEtiq As Integer = IIf(IsDBNull(dtr(UnesDesencriptar(146))), 0, dtr(UnesDesencriptar(146)))
            Dim an As Integer = IIf(IsDBNull(dtr(UnesDesencriptar(147))), 0, dtr(UnesDesencriptar(147)))
            Dim AnTextoEtiq As Integer = IIf(IsDBNull(dtr(UnesDesencriptar(148))), 0, dtr(UnesDesencriptar(148)))
            Dim al As Integer = IIf(IsDBNull(dtr(UnesDesencriptar(149))), 0, dtr(UnesDesencriptar(149)))
            ' The default of 1 makes Button1_Click choose the single-column handler when the
            ' column is null.
            Dim Columnas As Integer = IIf(IsDBNull(dtr(UnesDesencriptar(152))), 1, dtr(UnesDesencriptar(152)))
            Dim alto_etiq As Integer = IIf(IsDBNull(dtr(UnesDesencriptar(154))), 0, dtr(UnesDesencriptar(154)))
            Dim ancho_etiq As Integer = IIf(IsDBNull(dtr(UnesDesencriptar(153))), 0, dtr(UnesDesencriptar(153)))
            Dim altopapel As Integer = IIf(IsDBNull(dtr(UnesDesencriptar(156))), 0, dtr(UnesDesencriptar(156)))
            Dim Anchopapel As Integer = IIf(IsDBNull(dtr(UnesDesencriptar(155))), 0, dtr(UnesDesencriptar(155)))
            ' A null printer column becomes an empty string, which the Impresora.Length check in
            ' Button1_Click stops with its message.
            Dim nombreimpresora As String = IIf(IsDBNull(dtr(UnesDesencriptar(157))), "", dtr(UnesDesencriptar(157)))
            ' A null verification date becomes the current time, so Etiqueta.Fecha always holds a
            ' value.
            Dim fechaVerificacion As Date = IIf(IsDBNull(dtr(UnesDesencriptar(158))), Date.Now, dtr(UnesDesencriptar(158)))

            ' The argument order must match Etiqueta.New. The six integers from AlMarginSuperior
            ' to AnTextoEtiq go to a through f, and al goes to filas.
            etiquetaActual = New Etiqueta(NumEtiqueta, _
                                         nomEtiqueta, _
                                         Gen_nombre, Gen_nombre_negrita, Gen_nombre_centrado, _
                                         Gen_Talla, Gen_Talla_negrita, Gen_Talla_centrado, _
                                         Gen_Color, Gen_Color_negrita, Gen_Color_centrado, _
                                         Gen_Pvp, Gen_Pvp_negrita, Gen_Pvp_Centrado, _
                                         Gen_codigobarra, Gen_codigo_negrita, Gen_CodigoCentrado, _
                                         AlMarginSuperior, ALMarginLeft, ALMarginRight, AltoexposeEtiq, _
                                         an, AnTextoEtiq, _
                                         al, _
                                         Columnas, _
                                         alto_etiq, _
                                         ancho_etiq, _
                                         altopapel, _
                                         Anchopapel, _
                                         nombreimpresora, _
                                         fechaVerificacion)


        End If

        dtr.Close()

    End Sub

    ''' <summary>
    ''' Three checks run in order, each with its own message: a quantity has been typed, a layout
    ''' has been chosen, and the layout names a printer. Then nombre_impresora selects the path. The
    ''' first marker does nothing, the second prints free-form and always sends the raw sequence,
    ''' and anything else uses the column handlers. After sending, the form closes itself through
    ''' tmrCerrar.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        If txt_cantidadetiquetas.Text.Length > 0 Then

            If IsNothing(etiquetaActual) = False Then

                If etiquetaActual.Impresora.Length > 0 Then


                    ' A match on this first marker does nothing: no print, no close and no
                    ' message.
                    If nombre_impresora = UnesDesencriptar(159) Then

                    ElseIf nombre_impresora = UnesDesencriptar(160) Then


                        ' The key filter keeps the text numeric, so Val reads it directly; for
                        ' example "12" gives 12.
                        etiquetas_a_imprimir = Val(txt_cantidadetiquetas.Text)
                        destino_pdf = UnesDesencriptar(161)

                        Dim PrinterDocu As New Printing.PrintDocument()
                        PrinterDocu.PrinterSettings.PrinterName = etiquetaActual.Impresora
                        AddHandler PrinterDocu.PrintPage, AddressOf ImprimirEtiquetaPersonalizada
                        ' Print raises PrintPage. The handlers never set HasMorePages, so a single
                        ' page holds every label.
                        PrinterDocu.Print()

                        If destino_pdf.Length > 0 Then
                            CortarTicket(etiquetaActual.Impresora, destino_pdf, "")

                        End If

                        ' Clearing _instance lets the next Instance call build a new form while
                        ' this one is still running its closing animation.
                        _instance = Nothing
                        codigolista1 = 0
                        tmrCerrar.Enabled = True
                    Else
                        Dim PrinterDocu As New Printing.PrintDocument()

                        etiquetas_a_imprimir = Val(txt_cantidadetiquetas.Text)


                        ' Halves the quantity and rounds odd counts up. For 6 labels, 6 / 2 = 3
                        ' exactly. For 5 labels, 2.5 is stored in the Integer as 2 and the extra 1
                        ' makes 3.
                        fin_salto = etiquetas_a_imprimir

                        Dim res As Double = fin_salto / 2
                        If res - CInt(res) <> 0 Then
                            fin_salto = etiquetas_a_imprimir / 2
                            fin_salto += 1
                        Else
                            fin_salto = etiquetas_a_imprimir / 2
                        End If

                        ' destino_pdf is filled only for the third marker, and the same test
                        ' guards CortarTicket after printing.
                        If nombre_impresora.Length > 0 Then
                            If nombre_impresora = UnesDesencriptar(162) Then
                                destino_pdf = UnesDesencriptar(161)

                            End If
                        End If

                        PrinterDocu.PrinterSettings.PrinterName = etiquetaActual.Impresora

                        ' A column count of exactly 2 gives the two-column handler. Any other
                        ' value, including 0, gives the single-column handler.
                        If etiquetaActual.Columnas = 2 Then
                            AddHandler PrinterDocu.PrintPage, AddressOf ImprimirEtiquetaPersonalizada_2Columnas
                        Else
                            AddHandler PrinterDocu.PrintPage, AddressOf ImprimirEtiquetaPersonalizada_1Columna
                        End If

                        PrinterDocu.Print()

                        ' The raw sequence is sent only after Print returns and only for the third
                        ' marker.
                        If nombre_impresora.Length > 0 Then
                            If nombre_impresora = UnesDesencriptar(162) Then
                                If destino_pdf.Length > 0 Then
                                    CortarTicket(etiquetaActual.Impresora, destino_pdf, "")

                                End If
                            End If
                        End If


                        _instance = Nothing
                        codigolista1 = 0
                        tmrCerrar.Enabled = True

                    End If

                Else
                    MsgBox(UnesDesencriptar(163), MsgBoxStyle.Information, UnesDesencriptar(164))
                End If

            Else
                MsgBox(UnesDesencriptar(165), MsgBoxStyle.Information, UnesDesencriptar(164))
            End If

        Else
            MsgBox(UnesDesencriptar(166), MsgBoxStyle.Information, UnesDesencriptar(164))
            txt_cantidadetiquetas.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Draws every label in one column down a single page. Each label gets the name wrapped at 35
    ''' characters, the price in a 30-point bold font 70 units from the left, and the padded code. A
    ''' dash then separates it from the next label whenever any of those fields was drawn.
    ''' </summary>
    Private Sub ImprimirEtiquetaPersonalizada(sender As Object, e As PrintPageEventArgs)


        Dim linesAEt As Integer = 0


        Dim FuenteNomEtiqueta As New Font(UnesDesencriptar(21), 10, FontStyle.Regular)
        Dim FuentePvp As New Font(UnesDesencriptar(21), 20, FontStyle.Regular)
        Dim FuentePvpBold As New Font(UnesDesencriptar(21), 20, FontStyle.Bold)
        Dim FuentePreSizePvp As New Font(UnesDesencriptar(21), 30, FontStyle.Bold)

        Dim FuenteTexto As New Font(UnesDesencriptar(21), 10, FontStyle.Regular)
        Dim FuenteTextoBold As New Font(UnesDesencriptar(21), 10, FontStyle.Bold)


        Dim FuenteCodigoBarras As New Font(UnesDesencriptar(22), 20, FontStyle.Regular)
        Dim FuenteCodigoBarrasBold As New Font(UnesDesencriptar(22), 20, FontStyle.Bold)


        Dim PosIncialTicketY As Single = 5
        Dim ColumnaEtiqueta As Single = 0
        Dim cont As Integer = 1
        Dim PosFinalTicketY1 As Single = 5
        Dim PosFinalTicketY2 As Single = 5
        Dim espaciostraseras As String = " "

        ' cont runs from 1 to etiquetas_a_imprimir. A quantity of 0 draws no labels, only the
        ' closing dot.
        While Not cont > etiquetas_a_imprimir

            Dim Codigoetiq As String = ocultarcodpro
            Dim precio_printer As String = nuevoprecio

            ' An empty price is printed as zero rather than passed empty to FormatNumber.
            If precio_printer.Length = 0 Then
                precio_printer = "0"
            End If

            ' FormatNumber follows the current culture, so "12" becomes "12,00 €" under es-ES with
            ' the default currency.
            precio_printer = FormatNumber(precio_printer, 2) + espaciostraseras + moneda

            If etiquetaActual.Nombre Then

                ' DibujarCuadro returns the Y just below its last line, so the price starts right
                ' under the wrapped name.
                PosIncialTicketY = DibujarCuadro(e.Graphics, nombreproducto, FuentePvp, ColumnaEtiqueta, PosIncialTicketY, 35)

            End If


            If etiquetaActual.Pvp Then


                e.Graphics.DrawString(precio_printer, FuentePreSizePvp, Brushes.Black,
                                          ColumnaEtiqueta + 70, PosIncialTicketY)
                PosIncialTicketY += e.Graphics.MeasureString(precio_printer,
                                                                 FuentePreSizePvp).Height

            End If

            If etiquetaActual.Codigobarras Then


                ' CompletaCodigo pads the code to seven characters before the asterisks are added,
                ' so "123" becomes "*0000123*".
                Codigoetiq = CompletaCodigo(Codigoetiq)
                Codigoetiq = "*" + Codigoetiq + "*"


                e.Graphics.DrawString(Codigoetiq, FuenteCodigoBarras, Brushes.Black,
                                          ColumnaEtiqueta + 70, PosIncialTicketY)
                PosIncialTicketY += e.Graphics.MeasureString(Codigoetiq,
                                                                 FuenteCodigoBarras).Height

            End If

            ' When no field is enabled, nothing is drawn and Y does not move, but the loop still
            ' counts the label.
            If etiquetaActual.Nombre = True OrElse etiquetaActual.Pvp = True OrElse etiquetaActual.Codigobarras = True Then

                Dim guion As String = "-"

                e.Graphics.DrawString(guion, FuenteNomEtiqueta, Brushes.Black,
                                          0, PosIncialTicketY)
                PosIncialTicketY += e.Graphics.MeasureString(guion,
                                                            FuenteNomEtiqueta).Height
            End If

            ColumnaEtiqueta = 0

            cont = cont + 1
            etiquetas_a_imprimir_Col1 += 1

        End While


        'Fin_salto 
        e.Graphics.DrawString(".", FuentePvp, Brushes.Black,
                                  0, PosIncialTicketY + 60)

    End Sub
    ''' <summary>
    ''' The value returned is the Y just below the last drawn line. Empty text yields no lines and
    ''' returns the input Y unchanged.
    ''' </summary>
    Private Function DibujarCuadro(ByVal gDestino As Graphics, ByVal sTexto As String, ByVal fDibujar As Font, ByVal posXL As Single, ByVal posYLinea1 As Single, maxCaracteres As Integer) As Single
        ' ##########################################################
        ' # FUNCION: DibujarCuadro()
        ' # Dibuja y divide un String en varias lineas 
        ' # respetando la palabra completa
        ' # ENTRADA: Objeto Graphics donde queremos dibujarlo
        ' # Texto a escribir
        ' # Fuente
        ' # PosX
        ' # PosY
        ' # Número máximo de caracteres por linea
        ' # SALIDA: Retorna la posYLinea1 de la última linea del cuadro
        ' ##########################################################
        Dim sListaPalabras() As String = sTexto.Split(" "c)
        ' array con las palabras que tenemos
        Dim sLineaActual As String = ""
        Dim vListaLineas As New List(Of String)
        For Each sPalabra As String In sListaPalabras
            ' Fills each line greedily while the trimmed line stays within maxCaracteres. With a
            ' limit of 10 and "ABC DEFG HIJKL", "ABC DEFG" (8) fits. Adding "HIJKL" would make 14,
            ' so "ABC DEFG" is stored and "HIJKL" starts the next line.
            If (sLineaActual + " " + sPalabra).Trim().Length <= maxCaracteres Then
                ' si entra la añadimos
                sLineaActual = sLineaActual + " " + sPalabra
            Else
                ' sino, dibujamos la linea
                vListaLineas.Add(sLineaActual.Trim())
                ' A word longer than the limit is never split; it becomes a line of its own.
                sLineaActual = sPalabra
            End If
        Next
        ' comprobamos si queda algo en la linea
        If sLineaActual.Trim().Length > 0 Then
            vListaLineas.Add(sLineaActual.Trim())
        End If

        ' dibujamos las lineas que quedan
        For Each sLinea As String In vListaLineas
            gDestino.DrawString(sLinea, fDibujar, Brushes.Black, posXL, posYLinea1)
            ' vamos a dibujar en el mismo punto X
            posYLinea1 += gDestino.MeasureString(sLinea, fDibujar).Height ' incrementamos Y
        Next

        Return posYLinea1
    End Function

    ''' <summary>
    ''' Splits secuencia on a decoded separator into up to five numeric fields. Each field becomes
    ''' one character through Chr(Val(...)), and the five characters go straight to the named
    ''' printer through RawPrinterHelper, bypassing PrintDocument. A field that is not taken stays
    ''' empty, and Val("") is 0, so it contributes Chr(0).
    ''' </summary>
    Public Sub CortarTicket(ByVal impresora As String, ByVal secuencia As String, ByVal puerto As String)

        Dim saltosPD As String = ""
        Dim saltosGD As String = ""
        Dim PlantillaPD As String = ""
        Dim PlantillaGD As String = ""
        Dim resetImp As String = ""


        If UBound(Split(secuencia, UnesDesencriptar(31))) > 0 Then saltosPD = Split(secuencia, UnesDesencriptar(31))(0)
        If UBound(Split(secuencia, UnesDesencriptar(31))) > 1 Then saltosGD = Split(secuencia, UnesDesencriptar(31))(1)
        If UBound(Split(secuencia, UnesDesencriptar(31))) > 2 Then PlantillaPD = Split(secuencia, UnesDesencriptar(31))(2)
        If UBound(Split(secuencia, UnesDesencriptar(31))) > 3 Then PlantillaGD = Split(secuencia, UnesDesencriptar(31))(3)
        If UBound(Split(secuencia, UnesDesencriptar(31))) >= 4 Then resetImp = Split(secuencia, UnesDesencriptar(31))(4)

        RawPrinterHelper.SendStringToPrinter(impresora, Chr(Val(saltosPD)) & Chr(Val(saltosGD)) & Chr(Val(PlantillaPD)) & Chr(Val(PlantillaGD)) & Chr(Val(resetImp)))


    End Sub


    ''' <summary>
    ''' Opens frmGrafico without blocking, passing the list as its data and the report's embedded
    ''' resource name. That name has to match a resource embedded in the assembly.
    ''' </summary>
    Private Sub imprimiralm(ByVal tablaASeleccionar As String, ByVal tablaAImprimir As List(Of DatosListados))
        Dim visor As New frmGrafico()
        visor.tabla = tablaAImprimir
        visor.ReportViewer1.LocalReport.ReportEmbeddedResource = tablaASeleccionar
        visor.Show()
    End Sub

    ''' <summary>
    ''' The loop adds one zero for each value from the current length up to 6, so a shorter code
    ''' grows to seven characters; "123" gains four zeros and becomes "0000123". Codes of seven or
    ''' more characters are returned unchanged, and "" becomes "0000000".
    ''' </summary>
    Private Function CompletaCodigo(ByVal texto As String) As String
        Dim FinalCod As String = texto
        Dim contL As Integer
        Dim LONGITUD As Integer = Len(texto)

        For contL = LONGITUD To 6
            FinalCod = "0" + FinalCod
        Next
        Return FinalCod
    End Function
    ''' <summary>
    ''' Odd-numbered labels go in the left column at x 0 and even ones in the right column at half
    ''' the paper width, so labels 1 and 2 share the first row. Each column keeps its own running Y:
    ''' PosFinalTicketY2 for the left and PosFinalTicketY1 for the right. PaperSize.Width is in
    ''' hundredths of an inch, the same unit the print Graphics uses by default.
    ''' </summary>
    Private Sub ImprimirEtiquetaPersonalizada_2Columnas(sender As Object, e As PrintPageEventArgs)


        Dim linesAEt As Integer = 0


        Dim FuenteTexto As New Font(UnesDesencriptar(21), 9, FontStyle.Regular)
        Dim FuenteTextoBold As New Font(UnesDesencriptar(21), 9, FontStyle.Bold)


        Dim FuenteCodigoBarras As New Font(UnesDesencriptar(22), 20, FontStyle.Regular)
        Dim FuenteCodigoBarrasBold As New Font(UnesDesencriptar(22), 20, FontStyle.Bold)


        Dim PosIncialTicketY As Single = 5
        Dim ColumnaEtiqueta As Single = 0
        Dim cont As Integer = 1
        Dim PosFinalTicketY1 As Single = 5
        Dim PosFinalTicketY2 As Single = 5
        Dim espaciostraseras As String = " "

        While Not cont > etiquetas_a_imprimir

            Dim Codigoetiq As String = ocultarcodpro

            ' The truncation changes the nombreproducto field itself, so the name stays shortened
            ' for any later print from this form.
            If nombreproducto.Length > 17 Then
                nombreproducto = nombreproducto.Substring(0, 17)
            End If

            ' Unlike the free-form handler, the price is not run through FormatNumber. It is a
            ' decoded prefix, the raw price, a space and the currency.
            Dim precio_printer As String = UnesDesencriptar(167) + nuevoprecio + espaciostraseras + moneda

            ' Even numbers take the right column; for example label 4 sets x to half the paper
            ' width and continues from the right column's Y.
            If cont Mod 2 = 0 Then
                ColumnaEtiqueta = e.PageSettings.PaperSize.Width / 2
                PosIncialTicketY = PosFinalTicketY1

            Else
                ColumnaEtiqueta = 0
                PosIncialTicketY = PosFinalTicketY2


            End If

            If etiquetaActual.Nombre Then
                e.Graphics.DrawString(nombreproducto, FuenteTexto, Brushes.Black,
                                          ColumnaEtiqueta, PosIncialTicketY)
                PosIncialTicketY += e.Graphics.MeasureString(nombreproducto,
                                                                 FuenteTexto).Height

                If cont Mod 2 = 0 Then
                    PosFinalTicketY1 += e.Graphics.MeasureString(nombreproducto,
                                                                 FuenteTexto).Height

                Else
                    PosFinalTicketY2 += e.Graphics.MeasureString(nombreproducto,
                                                                 FuenteTexto).Height
                End If

            End If


            If etiquetaActual.Pvp Then


                e.Graphics.DrawString(precio_printer, FuenteTexto, Brushes.Black,
                                          ColumnaEtiqueta, PosIncialTicketY)
                PosIncialTicketY += e.Graphics.MeasureString(precio_printer,
                                                                 FuenteTexto).Height


                If cont Mod 2 = 0 Then
                    PosFinalTicketY1 += e.Graphics.MeasureString(precio_printer,
                                                                 FuenteTexto).Height

                Else
                    PosFinalTicketY2 += e.Graphics.MeasureString(precio_printer,
                                                                 FuenteTexto).Height
                End If

            End If

            If etiquetaActual.Codigobarras Then


                Codigoetiq = CompletaCodigo(Codigoetiq)
                Codigoetiq = "*" + Codigoetiq + "*"


                e.Graphics.DrawString(Codigoetiq, FuenteCodigoBarras, Brushes.Black,
                                          ColumnaEtiqueta, PosIncialTicketY)
                PosIncialTicketY += e.Graphics.MeasureString(Codigoetiq,
                                                                 FuenteCodigoBarras).Height


                If cont Mod 2 = 0 Then
                    PosFinalTicketY1 += e.Graphics.MeasureString(Codigoetiq,
                                                                 FuenteCodigoBarras).Height

                Else
                    PosFinalTicketY2 += e.Graphics.MeasureString(Codigoetiq,
                                                                 FuenteCodigoBarras).Height
                End If

            End If


            If etiquetaActual.Talla Then
                e.Graphics.DrawString(talla, FuenteTexto, Brushes.Black,
                                  ColumnaEtiqueta, PosIncialTicketY)

                ' When Color is also on, Y is not advanced after the size text, so the colour is
                ' drawn on the same row.
                If etiquetaActual.Color = False Then

                    PosIncialTicketY += e.Graphics.MeasureString(talla,
                                                                 FuenteTexto).Height


                    If cont Mod 2 = 0 Then
                        PosFinalTicketY1 += e.Graphics.MeasureString(talla,
                                                                 FuenteTexto).Height

                    Else
                        PosFinalTicketY2 += e.Graphics.MeasureString(talla,
                                                                 FuenteTexto).Height
                    End If

                End If


            End If

            If etiquetaActual.Color Then

                ' The colour starts 5 units to the right of the measured size text. The row then
                ' advances by the size text's height, not the colour's.
                ColumnaEtiqueta += e.Graphics.MeasureString(talla,
                                                                 FuenteTexto).Width
                e.Graphics.DrawString(colorproducto, FuenteTexto, Brushes.Black,
                                  ColumnaEtiqueta + 5, PosIncialTicketY)
                PosIncialTicketY += e.Graphics.MeasureString(talla,
                                                                 FuenteTexto).Height


                If cont Mod 2 = 0 Then
                    PosFinalTicketY1 += e.Graphics.MeasureString(talla,
                                                                 FuenteTexto).Height
                Else
                    PosFinalTicketY2 += e.Graphics.MeasureString(talla,
                                                                 FuenteTexto).Height

                End If

            End If

            ' A dot closes every label and advances that column's Y, which keeps space between
            ' rows even when no field is enabled.
            e.Graphics.DrawString(".", FuenteTexto, Brushes.Black,
                                  ColumnaEtiqueta, PosIncialTicketY)
            PosIncialTicketY += e.Graphics.MeasureString(".",
                                                                 FuenteTexto).Height


            If cont Mod 2 = 0 Then
                PosFinalTicketY1 += e.Graphics.MeasureString(".",
                                                                 FuenteTexto).Height
            Else
                PosFinalTicketY2 += e.Graphics.MeasureString(".",
                                                                 FuenteTexto).Height

            End If

            ColumnaEtiqueta = 0

            cont = cont + 1
            etiquetas_a_imprimir_Col1 += 1

        End While


        'Fin_salto 
        e.Graphics.DrawString(".", FuenteTexto, Brushes.Black,
                                  0, PosFinalTicketY2 + 50)

    End Sub

    ''' <summary>
    ''' Stacks labels one per row down a single page and centres the name, price and code
    ''' horizontally on the printable width. Names longer than 35 characters are cut in the shared
    ''' field. Size and colour are drawn left-aligned, to the right of the centre line.
    ''' </summary>
    Private Sub ImprimirEtiquetaPersonalizada_1Columna(sender As Object, e As PrintPageEventArgs)

        'Centrar etiquetas 
        Dim formatoCentrado As New StringFormat()
        ' With Center alignment the X passed to DrawString is the centre of the text, so half the
        ' printable width centres each field.
        formatoCentrado.Alignment = StringAlignment.Center

        Dim linesAEt As Integer = 0

        Dim FuenteNomEtiqueta As New Font(UnesDesencriptar(21), 10, FontStyle.Regular)
        Dim FuentePrecioNeg As New Font(UnesDesencriptar(21), 10, FontStyle.Bold)


        Dim FuenteTexto As New Font(UnesDesencriptar(21), 10, FontStyle.Regular)
        Dim FuenteTextoBold As New Font(UnesDesencriptar(21), 10, FontStyle.Bold)


        Dim FuenteCodigoBarras As New Font(UnesDesencriptar(22), 24, FontStyle.Regular)
        Dim FuenteCodigoBarrasBold As New Font(UnesDesencriptar(22), 24, FontStyle.Bold)

        'Fila superior
        Dim PosYColumna1 As Single = 5

        'Margenes de cada etiqueta 
        Dim ColumnaEtiqueta As Single = 0

        'Contador de las etiquetas faltantes
        Dim cont As Integer = 1

        Dim marginLeft As Single = 5
        Dim marginTopBottom As Single = 5

        Dim espaciostraseras As String = " "

        'Mientras el contador sea menor o igual al numero de etiquetas a imprimir
        While Not cont > etiquetas_a_imprimir

            'Variables para el nombre, codigo y precio del producto
            Dim Codigoetiq As String = ocultarcodpro

            If nombreproducto.Length > 35 Then
                nombreproducto = nombreproducto.Substring(0, 35)
            End If

            Dim precio_printer As String = UnesDesencriptar(167) + nuevoprecio + espaciostraseras + moneda

            If etiquetaActual.Nombre Then
                ' ColumnaEtiqueta is set to the centre only for this draw and reset to 0 right
                ' after.
                ColumnaEtiqueta = e.PageSettings.PrintableArea.Width / 2
                e.Graphics.DrawString(nombreproducto, FuenteNomEtiqueta, Brushes.Black,
                                          ColumnaEtiqueta, PosYColumna1, formatoCentrado)
                ColumnaEtiqueta = 0
                PosYColumna1 += e.Graphics.MeasureString(nombreproducto,
                                                             FuenteNomEtiqueta).Height
            End If
            If etiquetaActual.Pvp Then
                ColumnaEtiqueta = e.PageSettings.PrintableArea.Width / 2
                e.Graphics.DrawString(precio_printer, FuentePrecioNeg, Brushes.Black,
                                          ColumnaEtiqueta, PosYColumna1, formatoCentrado)
                ColumnaEtiqueta = 0
                PosYColumna1 += e.Graphics.MeasureString(precio_printer,
                                                             FuentePrecioNeg).Height

            End If

            If etiquetaActual.Codigobarras Then


                Codigoetiq = CompletaCodigo(Codigoetiq)
                Codigoetiq = "*" + Codigoetiq + "*"

                ColumnaEtiqueta = e.PageSettings.PrintableArea.Width / 2
                e.Graphics.DrawString(Codigoetiq, FuenteCodigoBarras, Brushes.Black,
                                          ColumnaEtiqueta, PosYColumna1, formatoCentrado)
                ColumnaEtiqueta = 0
                PosYColumna1 += e.Graphics.MeasureString(Codigoetiq,
                                                             FuenteCodigoBarras).Height

            End If

            ' The size text starts 30 units right of the centre and is not centred. The row
            ' advances here only when Color is off and either text is non-empty.
            If etiquetaActual.Talla Then
                ColumnaEtiqueta = e.PageSettings.PrintableArea.Width / 2
                e.Graphics.DrawString(talla, FuenteTexto, Brushes.Black,
                                          ColumnaEtiqueta + 30, PosYColumna1)
                If etiquetaActual.Color = False Then
                    If talla.Length > 0 Or colorproducto.Length > 0 Then
                        PosYColumna1 += e.Graphics.MeasureString(talla,
                                                                     FuenteTexto).Height
                    End If
                End If
            End If

            ' The colour's X is ColumnaEtiqueta (the centre when Talla drew, otherwise 0) plus the
            ' size text's width plus 35. The row advances by the size text's height only when size
            ' or colour text exists.
            If etiquetaActual.Color Then
                ColumnaEtiqueta += e.Graphics.MeasureString(talla,
                                                                FuenteTexto).Width
                e.Graphics.DrawString(colorproducto, FuenteNomEtiqueta, Brushes.Black,
                                          ColumnaEtiqueta + 35, PosYColumna1)
                If talla.Length > 0 Or colorproducto.Length > 0 Then
                    PosYColumna1 += e.Graphics.MeasureString(talla,
                                                                 FuenteTexto).Height
                End If
            End If

            ' A dot at the left edge closes each label and adds one line of spacing before the
            ' next.
            e.Graphics.DrawString(".", FuenteNomEtiqueta, Brushes.Black,
                                  0, PosYColumna1)


            PosYColumna1 += e.Graphics.MeasureString(".",
                                                         FuenteNomEtiqueta).Height

            ColumnaEtiqueta = 0

            cont = cont + 1
            etiquetas_a_imprimir_Col1 += 1

        End While

        ' A final dot 60 units below the last label extends the printed area past it.
        e.Graphics.DrawString(".", FuenteNomEtiqueta, Brushes.Black,
                                  0, PosYColumna1 + 60)

    End Sub



    Private Sub cmbEtiquetas_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbEtiquetas.SelectedIndexChanged
        ' Clearing the items in cargaEtiquetas can raise this event with no selection, and this
        ' test skips that case.
        If cmbEtiquetas.SelectedItem IsNot Nothing Then
            ' DirectCast assumes every item is a ComboBoxItem; cargaEtiquetas adds only that type.
            Dim selectedItem = DirectCast(cmbEtiquetas.SelectedItem, ComboBoxItem)
            Dim valorCodigoEtiqueta = selectedItem.Valor
            CargarDatosEtiqueta(valorCodigoEtiqueta)
        End If
    End Sub
    ''' <summary>
    ''' Holds a layout's display name and numeric code. ToString returns Texto, so the combo shows
    ''' the name while Valor carries the code.
    ''' </summary>
    Public Class ComboBoxItem
        Public Property Texto As String
        Public Property Valor As Integer

        Public Sub New(texto As String, valor As Integer)
            Me.Texto = texto
            Me.Valor = valor
        End Sub

        Public Overrides Function ToString() As String
            Return Texto
        End Function
    End Class
    'Permite insertar solo los numeros en cantidad de etiquetas 
    Private Sub txt_cantidadetiquetas_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_cantidadetiquetas.KeyPress
        Dim objComprobaciones As New Comprobaciones

        objComprobaciones.textoSoloNumeros(e.KeyChar)
    End Sub


    'Boton para salir del formulario 
    Private Sub bt_salir_imprimir_Click(sender As Object, e As EventArgs) Handles bt_salir_imprimir.Click
        ' Closing goes through tmrCerrar so the form shrinks before Close. tmrEspera_Tick reuses
        ' this handler for the same effect.
        tmrCerrar.Enabled = True

    End Sub
    ''' <summary>
    ''' Holds one layout row as loaded by CargarDatosEtiqueta. The constructor copies each argument
    ''' into its field in order, and every property reads or writes its field without checks. In
    ''' this form, the print path reads only Nombre, Pvp, Codigobarras, Talla, Color, Columnas and
    ''' Impresora.
    ''' </summary>
    Public Class Etiqueta
        ''' <summary>
        ''' Declared as String although CargarDatosEtiqueta passes an Integer, which converts
        ''' implicitly; for example 5 becomes "5".
        ''' </summary>
        Private codigonumetiqueta As String
        Private mNombreetiqueta As String

        Private mNombre As Boolean
        Private mNombre_negrita As Boolean
        Private mNombre_centrado As Boolean
        Private mTalla As Boolean
        Private mTalla_negrita As Boolean
        Private mTalla_centrado As Boolean
        Private mColor As Boolean
        Private mColor_negrita As Boolean
        Private mColor_centrado As Boolean
        Private mPvp As Boolean
        Private mPvp_negrita As Boolean
        Private mPvp_centrado As Boolean
        Private mCodigobarras As Boolean
        Private mCodigobarras_negrita As Boolean
        Private mCodigobarras_centrado As Boolean

        ''' <summary>
        ''' mA to mF receive the constructor's a to f. CargarDatosEtiqueta fills them from
        ''' AlMarginSuperior through AnTextoEtiq, in that order.
        ''' </summary>
        Private mA As Integer
        Private mB As Integer
        Private mC As Integer
        Private mD As Integer
        Private [mE] As Integer
        Private mF As Integer
        ''' <summary>
        ''' CargarDatosEtiqueta passes the value read into al here.
        ''' </summary>
        Private mFilas As Integer
        Private mColumnas As Integer
        Private mAltoetiqueta As Integer
        Private mAnchoetiqueta As Integer
        Private mAltopapel As Integer
        Private mAnchopapel As Integer
        Private mImpresora As String
        Private mFecha As Date

        Public Sub New(ByVal codigo As String,
                       ByVal nombreetiqueta As String,
                       ByVal nombre As Boolean,
                       ByVal nombre_negrita As Boolean,
                       ByVal nombre_centrado As Boolean,
                       ByVal talla As Boolean,
                       ByVal talla_negrita As Boolean,
                       ByVal talla_centrado As Boolean,
                       ByVal color As Boolean,
                       ByVal color_negrita As Boolean,
                       ByVal color_centrado As Boolean,
                       ByVal pvp As Boolean,
                       ByVal pvp_negrita As Boolean,
                       ByVal pvp_centrado As Boolean,
                       ByVal codigobarras As Boolean,
                       ByVal codigobarras_negrita As Boolean,
                       ByVal codigobarras_centrado As Boolean,
                       ByVal a As Integer,
                       ByVal b As Integer,
                       ByVal c As Integer,
                       ByVal d As Integer,
                       ByVal e As Integer,
                       ByVal f As Integer,
                       ByVal filas As Integer,
                       ByVal columnas As Integer,
                       ByVal altoetiqueta As Integer,
                       ByVal anchoetiqueta As Integer,
                       ByVal altopapel As Integer,
                       ByVal anchopapel As Integer,
                       ByVal impresora As String,
                       ByVal fecha As Date)

            Me.codigonumetiqueta = codigo
            Me.mNombreetiqueta = nombreetiqueta
            Me.mNombre = nombre
            Me.mNombre_negrita = nombre_negrita
            Me.mNombre_centrado = nombre_centrado
            Me.mTalla = talla
            Me.mTalla_negrita = talla_negrita
            Me.mTalla_centrado = talla_centrado
            Me.mColor = color
            Me.mColor_negrita = color_negrita
            Me.mColor_centrado = color_centrado
            Me.mPvp = pvp
            Me.mPvp_negrita = pvp_negrita
            Me.mPvp_centrado = pvp_centrado
            Me.mCodigobarras = codigobarras
            Me.mCodigobarras_negrita = codigobarras_negrita
            Me.mCodigobarras_centrado = codigobarras_centrado
            Me.mA = a
            Me.mB = b
            Me.mC = c
            Me.mD = d
            Me.mE = e
            Me.mF = f
            Me.mFilas = filas
            Me.mColumnas = columnas
            Me.mAltoetiqueta = altoetiqueta
            Me.mAnchoetiqueta = anchoetiqueta
            Me.mAltopapel = altopapel
            Me.mAnchopapel = anchopapel
            Me.mImpresora = impresora
            Me.mFecha = fecha
        End Sub


        Public Property Codigo() As String
            Get
                Return codigonumetiqueta
            End Get
            Set(ByVal value As String)
                codigonumetiqueta = value
            End Set
        End Property
        Public Property Nombreetiqueta() As String
            Get
                Return mNombreetiqueta
            End Get
            Set(ByVal value As String)
                mNombreetiqueta = value
            End Set
        End Property
        Public Property Nombre() As Boolean
            Get
                Return mNombre
            End Get
            Set(ByVal value As Boolean)
                mNombre = value
            End Set
        End Property
        Public Property Nombre_negrita() As Boolean
            Get
                Return mNombre_negrita
            End Get
            Set(ByVal value As Boolean)
                mNombre_negrita = value
            End Set
        End Property
        Public Property Nombre_centrado() As Boolean
            Get
                Return mNombre_centrado
            End Get
            Set(ByVal value As Boolean)
                mNombre_centrado = value
            End Set
        End Property

        Public Property Talla() As Boolean
            Get
                Return mTalla
            End Get
            Set(ByVal value As Boolean)
                mTalla = value
            End Set
        End Property
        Public Property Talla_negrita() As Boolean
            Get
                Return mTalla_negrita
            End Get
            Set(ByVal value As Boolean)
                mTalla_negrita = value
            End Set
        End Property
        Public Property Talla_centrado() As Boolean
            Get
                Return mTalla_centrado
            End Get
            Set(ByVal value As Boolean)
                mTalla_centrado = value
            End Set
        End Property

        Public Property Color() As Boolean
            Get
                Return mColor
            End Get
            Set(ByVal value As Boolean)
                mColor = value
            End Set
        End Property
        Public Property Color_negrita() As Boolean
            Get
                Return mColor_negrita
            End Get
            Set(ByVal value As Boolean)
                mColor_negrita = value
            End Set
        End Property
        Public Property Color_centrado() As Boolean
            Get
                Return mColor_centrado
            End Get
            Set(ByVal value As Boolean)
                mColor_centrado = value
            End Set
        End Property

        Public Property Pvp() As Boolean
            Get
                Return mPvp
            End Get
            Set(ByVal value As Boolean)
                mPvp = value
            End Set
        End Property
        Public Property Pvp_negrita() As Boolean
            Get
                Return mPvp_negrita
            End Get
            Set(ByVal value As Boolean)
                mPvp_negrita = value
            End Set
        End Property
        Public Property Pvp_centrado() As Boolean
            Get
                Return mPvp_centrado
            End Get
            Set(ByVal value As Boolean)
                mPvp_centrado = value
            End Set
        End Property

        Public Property Codigobarras() As Boolean
            Get
                Return mCodigobarras
            End Get
            Set(ByVal value As Boolean)
                mCodigobarras = value
            End Set
        End Property
        Public Property Codigobarras_negrita() As Boolean
            Get
                Return mCodigobarras_negrita
            End Get
            Set(ByVal value As Boolean)
                mCodigobarras_negrita = value
            End Set
        End Property
        Public Property Codigobarras_centrado() As Boolean
            Get
                Return mCodigobarras_centrado
            End Get
            Set(ByVal value As Boolean)
                mCodigobarras_centrado = value
            End Set
        End Property
        Public Property A() As Integer
            Get
                Return mA
            End Get
            Set(ByVal value As Integer)
                mA = value
            End Set
        End Property
        Public Property B() As Integer
            Get
                Return mB
            End Get
            Set(ByVal value As Integer)
                mB = value
            End Set
        End Property
        Public Property C() As Integer
            Get
                Return mC
            End Get
            Set(ByVal value As Integer)
                mC = value
            End Set
        End Property
        Public Property D() As Integer
            Get
                Return mD
            End Get
            Set(ByVal value As Integer)
                mD = value
            End Set
        End Property
        Public Property E() As Integer
            Get
                Return [mE]
            End Get
            Set(ByVal value As Integer)
                [mE] = value
            End Set
        End Property
        Public Property F() As Integer
            Get
                Return mF
            End Get
            Set(ByVal value As Integer)
                mF = value
            End Set
        End Property
        Public Property Filas() As Integer
            Get
                Return mFilas
            End Get
            Set(ByVal value As Integer)
                mFilas = value
            End Set
        End Property
        Public Property Columnas() As Integer
            Get
                Return mColumnas
            End Get
            Set(ByVal value As Integer)
                mColumnas = value
            End Set
        End Property
        Public Property Altoetiqueta() As Integer
            Get
                Return mAltoetiqueta
            End Get
            Set(ByVal value As Integer)
                mAltoetiqueta = value
            End Set
        End Property
        Public Property Anchoetiqueta() As Integer
            Get
                Return mAnchoetiqueta
            End Get
            Set(ByVal value As Integer)
                mAnchoetiqueta = value
            End Set
        End Property
        Public Property Altopapel() As Integer
            Get
                Return mAltopapel
            End Get
            Set(ByVal value As Integer)
                mAltopapel = value
            End Set
        End Property
        Public Property Anchopapel() As Integer
            Get
                Return mAnchopapel
            End Get
            Set(ByVal value As Integer)
                mAnchopapel = value
            End Set
        End Property
        Public Property Impresora() As String
            Get
                Return mImpresora
            End Get
            Set(ByVal value As String)
                mImpresora = value
            End Set
        End Property
        Public Property Fecha() As Date
            Get
                Return mFecha
            End Get
            Set(ByVal value As Date)
                mFecha = value
            End Set
        End Property

    End Class

#Region "ACCIONES  Y EVENTOS "

    ''' <summary>
    ''' Grows the form by 5 and raises its top by 5 on each tick, so the bottom edge stays fixed. At
    ''' the end it sets the exact saved height and top; for example a target of 300 takes 60 ticks.
    ''' </summary>
    Private Sub tmrAbrir_Tick(sender As Object, e As EventArgs) Handles tmrAbrir.Tick


        Me.Height = Me.Height + 5
        Me.Top = Me.Top - 5

        If Me.Height >= alturaTotal Then
            tmrAbrir.Enabled = False
            Me.Height = alturaTotal
            Me.Top = alturapanelinicial

        End If
    End Sub

    ''' <summary>
    ''' Shrinks the form by 5 and lowers its top by 5 on each tick. It closes once the height
    ''' reaches 5 or less; a height of 300 needs 59 ticks. Closing a modeless form disposes it, so
    ''' Instance then builds a new one.
    ''' </summary>
    Private Sub tmrCerrar_Tick(sender As Object, e As EventArgs) Handles tmrCerrar.Tick


        Me.Height = Me.Height - 5
        Me.Top = Me.Top + 5

        If Me.Height <= 5 Then
            tmrCerrar.Enabled = False
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Passes the timer as sender and Nothing as the arguments; the exit handler uses neither and
    ''' only starts tmrCerrar.
    ''' </summary>
    Private Sub tmrEspera_Tick(sender As Object, e As EventArgs) Handles tmrEspera.Tick

        Me.bt_salir_imprimir_Click(sender, Nothing)
    End Sub

#End Region



End Class
