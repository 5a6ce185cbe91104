' Lets the user create or edit a gondola label design: which preview lines are printed (long name,
' price, barcode), their bold and centring flags, whether the printer cuts between labels or
' leaves a set distance, and the printer to use. The constructors open the connections, build the
' controls, and colour, resize and translate them. Load then runs CargarDatosIniciales, which
' either prepares a blank design (list code 0) or loads the CODIGOS_ETIQUETAS row for that code
' and locks the controls until Modificar is pressed. The field vModificar ("NUEVO" or "MODIFICAR")
' is the mode that the toggle handlers and the save share. Saving either inserts a row plus a
' codigos_barras entry or rewrites the row and renames its list entry.
Imports System.Data.OleDb
Imports System.IO
Imports System.Drawing.Printing

Public Class frmDiseñoGondola

#Region "Declaraciones"

#Disable Warning IDE1006 ' Estilos de nombres
    ''' <summary>
    ''' Main data connection, either passed in or taken from ConexionBD.AbrirConexion in the
    ''' parameterless constructor; its connection string decides how obtenerNombreBD names the
    ''' database and which scanner name is used.
    ''' </summary>
    Dim ConexionBDPrincipal As OleDbConnection
    ''' <summary>
    ''' Built by AbroConexionInformes on Datos.mdb in the application folder; the object is created
    ''' here but not opened.
    ''' </summary>
    Dim ConexionBDInformes As OleDbConnection
    Dim oRedimensionar As Redimensionar
    Dim oColorear As Colorear
    ''' <summary>
    ''' Disk and processor values concatenated into BD_Principal, which is the BD key
    ''' CargarDatosIniciales filters CODIGOS_ETIQUETAS by.
    ''' </summary>
    Dim discoPrini As String
    Dim procesadorPrini As String
    ''' <summary>
    ''' Width and height recorded in lanzarPrincipal after CambiarTamaño has run, so they hold the
    ''' resized size, not the designed one.
    ''' </summary>
    Dim principalAncho As Double
    Dim principalAlto As Double
    Dim idioma As String
    Dim BD_Principal As String 'Dice el nombre de la Base con la que se esta trabajando
    Dim BD_Informes As String
    Dim c_idioma As Idiomas
    Dim lista As Long
    ''' <summary>
    ''' Zero means a new design; any other value is the IDETIQUETA that CargarDatosDiseñoGondola
    ''' loads.
    ''' </summary>
    Dim iCodigoLista As Integer
    Dim gondola As Integer
    ''' <summary>
    ''' Becomes "Escaner SQL" in either constructor when the connection string mentions northwind or
    ''' tpvdatos, in any letter case.
    ''' </summary>
    Dim sNombreScaner As String = "Escaner"
    Dim cargaCompletaControles As Boolean = False
    ''' <summary>
    ''' Chooses BUNDADORA "SI" or "NO" in both save branches and list type "3" or "2" for a new
    ''' design.
    ''' </summary>
    Dim bGondola_40 As Boolean = False
#Enable Warning IDE1006 ' Estilos de nombres
#End Region

    ''' <summary>
    ''' Order matters: the connection must be stored before ConexionBD_Detalle wraps it,
    ''' oRedimensionar must be set before lanzarPrincipal uses it, and CambiarIdioma must follow
    ''' lanzarPrincipal because the controls only exist after InitializeComponent.
    ''' </summary>
    Public Sub New(ByVal conexion As OleDbConnection, ByVal disco As String, ByVal proc As String, ByVal tamaño As Redimensionar, ByVal idiomaTrad As String, ByVal codigolista As Integer, Optional _Gondola_40 As Boolean = False)
        'no uso el mensaje de InitializeComponent por aquello de la definicion compartida
        ConexionBDPrincipal = conexion
        ' Every query and write in this form goes through this wrapper rather than through
        ' ConexionBDPrincipal directly.
        ConexionBD_Detalle = New ConexionBD(ConexionBDPrincipal)
        discoPrini = disco
        procesadorPrini = proc

        oRedimensionar = tamaño
        idioma = idiomaTrad
        bGondola_40 = _Gondola_40
        iCodigoLista = codigolista
        'definicion compartida
        BD_Principal = discoPrini & procesadorPrini
        'Abrimos la conexión con la BD_Informes
        AbroConexionInformes()
        BD_Informes = obtenerNombreBD()

        ' Builds, colours and resizes the controls; no data is read until the Load event calls
        ' CargarDatosIniciales.
        lanzarPrincipal()
        CambiarIdioma()

        lista = -1
        ' LCase makes the test case-insensitive, so "Initial Catalog=TPVDatos" matches the same
        ' way as "tpvdatos".
        If LCase(ConexionBD_Detalle._conexion.ConnectionString).Contains("northwind") Or LCase(ConexionBD_Detalle._conexion.ConnectionString).Contains("tpvdatos") Then
            cargaCompletaControles = True

            sNombreScaner = "Escaner SQL"
        End If
    End Sub
    ''' <summary>
    ''' Unlike the other constructor, this one finds its own settings: disk and processor come from
    ''' the Parametros table in Datos.mdb, the main connection comes from ConexionBD.AbrirConexion,
    ''' and a new Redimensionar is built before lanzarPrincipal needs it.
    ''' </summary>
    Public Sub New()

        'no uso el mensaje de InitializeComponent por aquello de la definicion compartida
        ObtenerDisco_Procesador(discoPrini, procesadorPrini)
        'definicion compartida
        BD_Principal = discoPrini & procesadorPrini
        'Abrimos la conexión con la BD_Informes
        AbroConexionInformes()
        ' The wrapper is opened first and the raw connection is then taken from it, because
        ' obtenerNombreBD reads ConexionBDPrincipal.
        ConexionBD_Detalle = ConexionBD.AbrirConexion()
        ConexionBDPrincipal = ConexionBD_Detalle._conexion
        BD_Informes = obtenerNombreBD()

        ' Must come before lanzarPrincipal, which calls CambiarTamaño on this object.
        oRedimensionar = New Redimensionar(ConexionBDPrincipal, discoPrini, procesadorPrini)
        lanzarPrincipal()
        CambiarIdioma()

        If LCase(ConexionBD_Detalle._conexion.ConnectionString).Contains("northwind") Or LCase(ConexionBD_Detalle._conexion.ConnectionString).Contains("tpvdatos") Then
            cargaCompletaControles = True

            sNombreScaner = "Escaner SQL"
        End If
    End Sub
#Region "Funciones de la Cabecera"

    ''' <summary>
    ''' A single form on screen per process. The arguments build a new form; while it is on screen,
    ''' later calls just bring it forward. Once it is closed (Salir, a save or its close box) the next
    ''' call builds a fresh form.
    ''' </summary>
    Private Shared _instance As frmDiseñoGondola
    Public Shared ReadOnly Property Instance(ByVal conexion As OleDbConnection, ByVal disco As String, ByVal proc As String, ByVal tamaño As Redimensionar, ByVal idiomaTrad As String, ByVal codigolista As Integer, Optional _Gondola_40 As Boolean = False) As frmDiseñoGondola
        Get
            ' The test is Visible, so a form that was closed or hidden is replaced rather than
            ' reused; when the form is still visible the new arguments, including a different
            ' codigolista, are ignored.
            If _instance Is Nothing OrElse Not _instance.Visible Then
                _instance = New frmDiseñoGondola(conexion, disco, proc, tamaño, idiomaTrad, codigolista, _Gondola_40)
            Else
                _instance.Activate()
            End If
            Return _instance
        End Get
    End Property
    ''' <summary>
    ''' CargandoFormulario is false only while InitializeComponent runs, and true once the controls
    ''' exist and before colouring, resizing and the modify restriction are applied.
    ''' </summary>
    Public Sub lanzarPrincipal()
        'PONEMOS UNA VARIABLE GLOBAL QUE INDICA EL INICIO DE LA CARGA DEL FORMULARIO
        CargandoFormulario = False
        InitializeComponent()
        ' Colorear is keyed by assembly name, a dot and the form's full type name; for assembly
        ' "App" and type "App.frmDiseñoGondola" the key is "App.App.frmDiseñoGondola".
        oColorear = New Colorear(ConexionBDPrincipal, discoPrini, procesadorPrini, System.Reflection.Assembly.GetExecutingAssembly.GetName().Name & "." & Me.GetType().ToString)
        'PONEMOS UNA VARIABLE GLOBAL QUE INDICA QUE YA SE HA CARGADO EL FORMULARIO
        CargandoFormulario = True
        oColorear.ColorearFormulario(Me)
        'Enviar el formulario y el tamaño actual
        oRedimensionar.CambiarTamaño(Me, Me.Width, Me.Height, Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height, True)
        principalAncho = Me.Width
        principalAlto = Me.Height
        'Recoger la restriccion de modificar  True=SI, False=NO
        restriccionModificar = oColorear.ObtenerRestriccionModificar(Me.Name)

    End Sub

    ''' <summary>
    ''' Opens Datos.mdb through the Jet 4.0 provider in the application folder and takes the first
    ''' Parametros row; when the table is empty both ByRef values stay "" and BD_Principal becomes
    ''' "".
    ''' </summary>
    Public Sub ObtenerDisco_Procesador(ByRef disco As String, ByRef procesador As String)
        'Inicializamos los valores
        disco = ""
        procesador = ""
        'Abrimos la conexión
        Dim BDAccess As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & Application.StartupPath & "\Datos.mdb"
        Dim ConexionAcceso As New OleDbConnection(BDAccess)
        ConexionAcceso.Open()
        Try
            Dim BD As New ConexionBD(ConexionAcceso)

            'Nos traemos el registro del discos y procesador
            Dim rRegistros As DataTableReader
            rRegistros = BD.ConsultaBD_DataTableReader("Select * From Parametros")

            ' Only the first row counts; any further Parametros rows are not read.
            If rRegistros.Read Then
                disco = rRegistros.Item("DiscoDuro")
                procesador = rRegistros.Item("Procesador")
            End If
        Finally
            ' In Finally, so the Access file is closed even when the query throws.
            ConexionAcceso.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Only a language other than "Castellano" triggers translation, and CargandoFormulario is
    ''' false while the form's controls are translated.
    ''' </summary>
    Private Sub CambiarIdioma()
        If idioma <> "Castellano" Then
            CargandoFormulario = False
            c_idioma = New Idiomas
            Call c_idioma.TraducirFormulario(ConexionBDPrincipal, Me)
            CargandoFormulario = True
        End If
    End Sub
    ''' <summary>
    ''' Only builds the connection object; nothing in the form opens it.
    ''' </summary>
    Public Sub AbroConexionInformes()
        'Abrimos la conexión con la BD_Informes
        Dim BDAccess As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & Application.StartupPath & "\Datos.mdb"
        ConexionBDInformes = New OleDbConnection(BDAccess)
    End Sub
    ''' <summary>
    ''' Takes the DataSource file name up to its first dot and uppercases it, so
    ''' "C:\Datos\Tienda.mdb" gives "TIENDA".
    ''' </summary>
    Public Function obtenerNombreBD() As String
        'Obtengo el nombre de la BD con la que se estan cargando los datos
        Dim nombreBD As String = ""
        Dim matrizBD() As String = Split(IO.Path.GetFileName(ConexionBDPrincipal.DataSource), ".")
        nombreBD = matrizBD(0)

        'Si el proveedor no es de acces pillamos la database
        If LCase(ConexionBDPrincipal.ConnectionString).Contains("northwind") Or LCase(ConexionBDPrincipal.ConnectionString).Contains("tpvdatos") Then
            ' For a connection string that mentions northwind or tpvdatos, the catalogue name
            ' replaces the file-based name; a Database of "TPVDatos" returns "TPVDATOS".
            nombreBD = ConexionBDPrincipal.Database
        End If
        Return UCase(nombreBD)
    End Function
#End Region

#Disable Warning IDE1006 ' Estilos de nombres
    ''' <summary>
    ''' Read from NOMBRELARGO of the BD_Principal row, or 1 when that field is null; passed as the
    ''' Nombre of every clImpresora built in CargarPanelImpresoras.
    ''' </summary>
    Dim nombreLargoLinea As String
    ''' <summary>
    ''' Printer name from the printer panel or, when modifying, recovered from lb_impresora's text;
    ''' it is written to IMPRESORADOS and used as PrinterName for printing.
    ''' </summary>
    Dim idImpresora As String
    ''' <summary>
    ''' Stays "NUEVO" until cmd_modificar is pressed; AñadirDatosAlaBD branches on it, and the
    ''' toggle and text handlers show the save button only in "MODIFICAR".
    ''' </summary>
    Dim vModificar As String = "NUEVO"
#Enable Warning IDE1006 ' Estilos de nombres
    Dim ConexionBD_Detalle As ConexionBD
    Dim CargandoFormulario As Boolean = True
    Dim restriccionModificar As Boolean = True
#Disable Warning IDE1006 ' Estilos de nombres
    ''' <summary>
    ''' Stays -1 unless the BD_Principal row exists and has a non-null IDETIQUETA.
    ''' </summary>
    Dim ultimoIDEtiqueta As Long = -1
    Dim contadorControlesSelect As Integer = 0 'Me cuenta el numero de objetos que selecciono
    Dim alturalinea As Integer = 78 'Me va sumando la altura de linea segun aparece el objeto en la etiqueta
    Dim alturaimpresoras As Integer = 78 'Me va armacenando donde empezara el panel de las impresoras (100 no hay objetos, 200 si hay)

    Public secuenciaCorte As String = ""
    Public puerto As String = ""

    ''' <summary>
    ''' Not changed in the shown code, so every new or modified design stores NUMEROCOPIAS = 1.
    ''' </summary>
    Dim NumeroCopias As Integer = 1 'Por instancia se cargan 1 copia
#Enable Warning IDE1006 ' Estilos de nombres

    ''' <summary>
    ''' Reassigned for each installed printer in CargarPanelImpresoras, so it ends up holding only
    ''' the last one; the click handler is attached to each panel with AddHandler, which keeps every
    ''' button wired.
    ''' </summary>
    Friend WithEvents objpanel_Imp As ObjetoPanel

    ''' <summary>
    ''' Runs from the Load event. It reads the BD_Principal row for defaults, then either resets the
    ''' form for a new design or loads and locks the existing one, depending on iCodigoLista.
    ''' </summary>
    Public Sub CargarDatosIniciales()

        Dim recProducto As DataTableReader
        ' BD_Principal is concatenated into the SQL between quotes; only the first matching row is
        ' read below.
        recProducto = ConexionBD_Detalle.ConsultaBD_DataTableReader("SELECT * FROM [CODIGOS_ETIQUETAS] WHERE BD='" & BD_Principal & "'")

        If recProducto.Read Then
            ' IIf turns a null IDETIQUETA into -1 and a null NOMBRELARGO into 1.
            ultimoIDEtiqueta = IIf(IsDBNull(recProducto.Item("IDETIQUETA")), -1, recProducto.Item("IDETIQUETA"))
            nombreLargoLinea = IIf(IsDBNull(recProducto.Item("NOMBRELARGO")), 1, recProducto.Item("NOMBRELARGO"))
        End If
        recProducto.Close()

        ' New design: content lines off and cut on, so the distance box is hidden; the design
        ' groups and the printer panel stay hidden until a name is typed, because
        ' txt_nombreetiqueta_TextChanged shows them.
        If iCodigoLista = 0 Then
            bt_on_codigobarras.Valor = False
            bt_on_nombre.Valor = False
            bt_on_pvp.Valor = False
            bt_on_corte.Valor = True
            If bt_on_corte.Valor = True Then
                txt_e.Visible = False
                lb_distanciaetiquetas.Visible = False
            End If
            NumeroCopias = 1
            txt_e.Text = 0
            ' The printer buttons are built before their panel is hidden, so they are already in
            ' place when the panel is shown.
            CargarPanelImpresoras()
            Group_datos.Visible = False
            Group_impresora.Visible = False
            panelImpresoras.Visible = False
            Group_diseno.Visible = False
            cmdGuardarDiseño.Visible = False
            txt_nombreetiqueta.BackColor = oColorear.ObtenerColor_Foco
            txt_nombreetiqueta.Focus()
        Else
            Group_impresora.Visible = True
            panelImpresoras.Visible = True
            CargarPanelImpresoras()
            CargarDatosDiseñoGondola()
            cmd_modificar.Visible = True
            cmdGuardarDiseño.Visible = False
            DesHabilitar_Controles_Diseño_Etiqueta()
        End If
        ' Placed from the label's final width, which may have changed when CambiarIdioma
        ' translated its text.
        txt_nombreetiqueta.Left = lb_nombreetiqueta.Left + lb_nombreetiqueta.Width

    End Sub

#Region "Cabecera"
    ''' <summary>
    ''' Clearing _instance makes the next Instance call build a fresh form even when this one has
    ''' not been disposed yet.
    ''' </summary>
    Private Sub cmd_Salir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Salir.Click
        _instance = Nothing
        Me.DialogResult = DialogResult.OK
        txt_nombreetiqueta.Text = ""
        Me.Close()
    End Sub

#End Region

#Region "controles"
    ''' <summary>
    ''' Any change to the name, including the one CargarDatosDiseñoGondola makes while loading,
    ''' shows both design groups. In NUEVO mode it also hides the save button, which only the
    ''' printer panel shows again, so the name must be typed before the printer is chosen.
    ''' </summary>
    Private Sub txt_nombreetiqueta_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_nombreetiqueta.TextChanged
        cmdGuardarDiseño.Visible = False

        Group_datos.Visible = True
        Group_diseno.Visible = True
        If vModificar = "MODIFICAR" Then
            cmdGuardarDiseño.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Fills every control from the CODIGOS_ETIQUETAS row whose IDETIQUETA is iCodigoLista. With no
    ''' such row the loop never runs and only the code label changes. The flags are read into a
    ''' String and compared with 1 or CheckState.Checked, so VB converts "1" to a number for the
    ''' comparison.
    ''' </summary>
    Private Sub CargarDatosDiseñoGondola()
        Group_datos.Visible = True
        Group_diseno.Visible = True
        Group_impresora.Visible = True
        panelImpresoras.Visible = True

        Dim recEtiquetas As DataTableReader
        ' iCodigoLista is an Integer, so it is concatenated into the SQL without quotes.
        recEtiquetas = ConexionBD_Detalle.ConsultaBD_DataTableReader("SELECT * FROM CODIGOS_ETIQUETAS WHERE IDETIQUETA=" & iCodigoLista)

        ' AñadirDatosAlaBD reads this label back with Val to build the WHERE clause in MODIFICAR
        ' mode, so it must keep holding the bare id.
        lb_codigoetiqueta.Text = iCodigoLista

        Dim encontrado As String
        While recEtiquetas.Read
            ' Setting the text fires txt_nombreetiqueta_TextChanged, which makes the data and
            ' design groups visible.
            txt_nombreetiqueta.Text = recEtiquetas.Item("NOMBREETIQUETA")
            encontrado = recEtiquetas.Item("NOMBRELARGO") 'Miramos si el campo de la BD tiene nombre o no............
            If encontrado = 1 Then
                bt_on_nombre.Valor = True
                txtLinea_nombre.Visible = True
            Else
                bt_on_nombre.Valor = False
            End If

            encontrado = recEtiquetas.Item("NOMBRELARGONEGRITA")
            ' CheckState.Checked has the value 1, so a stored "1" means bold.
            If encontrado = CheckState.Checked Then
                check_nombre_neg.Checked = True
            Else
                check_nombre_neg.Checked = False
            End If
            ' The centring flags may be empty; only "1" checks them, so a modify writes them back.
            check_nombre_cen.Checked = (recEtiquetas.Item("NOMBRELARGOCENTRADO").ToString = "1")
            check_codigo_cen.Checked = (recEtiquetas.Item("CODIGOALEMBALAJECENTRADO").ToString = "1")
            '----corte
            encontrado = recEtiquetas.Item("CortaLinea")
            ' Cut on means the printer cuts between labels, so the distance field is hidden; cut
            ' off shows the field with the stored distance.
            If encontrado = 1 Then
                bt_on_corte.Valor = True
                lb_distanciaetiquetas.Visible = False
                txt_e.Visible = False

            Else
                bt_on_corte.Valor = False
                lb_distanciaetiquetas.Visible = True
                txt_e.Visible = True
                txt_e.Text = recEtiquetas.Item("DistanciaEtiquetas")
            End If

            '-----precio
            encontrado = recEtiquetas.Item("PVP")
            If encontrado = 1 Then
                bt_on_pvp.Valor = True
                txtLinea_pvp.Visible = True
            Else
                bt_on_pvp.Valor = False
            End If

            encontrado = recEtiquetas.Item("PVPNEGRITA")
            If encontrado = CheckState.Checked Then
                check_pvp_neg.Checked = True
            Else
                check_pvp_neg.Checked = False
            End If

            '--codigo de barras
            encontrado = recEtiquetas.Item("CODIGOBARRAS")
            If encontrado = 1 Then
                bt_on_codigobarras.Valor = True
                txtCodBarras.Visible = True
            Else
                bt_on_codigobarras.Valor = False
            End If

            encontrado = recEtiquetas.Item("CODIGOALEMBALAJENEGRITA")
            If encontrado = CheckState.Checked Then
                check_codigo_neg.Checked = True
            Else
                check_codigo_neg.Checked = False
            End If

            encontrado = recEtiquetas.Item("CortaLinea")
            If encontrado = 1 Then
                bt_on_corte.Valor = True
            Else
                bt_on_corte.Valor = False
            End If

            ' The same "Impresora Seleccionada:" prefix is written in objpanel_Imp_ClickBoton and
            ' removed with Replace in the MODIFICAR save, so all three must stay identical or the
            ' wrong printer name is saved.
            lb_impresora.Text = "Impresora Seleccionada:" & recEtiquetas.Item("IMPRESORADOS")

            ' The distance is loaded even when cut is on and the box is hidden, so a later modify
            ' writes back the stored value unchanged.
            txt_e.Text = recEtiquetas.Item("DistanciaEtiquetas")

        End While

    End Sub

    ''' <summary>
    ''' Locks the design toggles, bold flags, distance and printer panel while an existing design is
    ''' only being viewed; the name box stays editable.
    ''' </summary>
    Private Sub DesHabilitar_Controles_Diseño_Etiqueta()
        bt_on_nombre.Enabled = False
        bt_on_pvp.Enabled = False
        bt_on_codigobarras.Enabled = False
        bt_on_corte.Enabled = False
        check_nombre_neg.Enabled = False
        check_pvp_neg.Enabled = False
        check_codigo_neg.Enabled = False
        panelImpresoras.Enabled = False
        txt_e.Enabled = False
        bt_on_corte.Enabled = False
        lb_distanciaetiquetas.Enabled = False
    End Sub

    ''' <summary>
    ''' Mirror of DesHabilitar_Controles_Diseño_Etiqueta, called when cmd_modificar switches the
    ''' form to MODIFICAR.
    ''' </summary>
    Private Sub Habilitar_Controles_Diseño_Etiqueta()
        bt_on_nombre.Enabled = True
        bt_on_pvp.Enabled = True
        bt_on_corte.Enabled = True
        bt_on_codigobarras.Enabled = True
        check_nombre_neg.Enabled = True
        check_pvp_neg.Enabled = True
        check_codigo_neg.Enabled = True
        panelImpresoras.Enabled = True
        txt_e.Enabled = True
        bt_on_corte.Enabled = True
        lb_distanciaetiquetas.Enabled = True
    End Sub

    ''' <summary>
    ''' Turning the name line on shows its preview text box and the printer area, and raises
    ''' alturaimpresoras by that box's height; turning it off only hides the box.
    ''' </summary>
    Private Sub bt_on_nombre_CambiaValor() Handles bt_on_nombre.CambiaValor

        If bt_on_nombre.Valor = True Then
            txtLinea_nombre.Visible = True
            contadorControlesSelect = contadorControlesSelect + 1
            alturaimpresoras = alturaimpresoras + txtLinea_nombre.Height
            Group_impresora.Visible = True
            panelImpresoras.Visible = True
        Else
            txtLinea_nombre.Visible = False
        End If

        ' In NUEVO mode the save button is left alone here; for a new design it appears once a
        ' printer is chosen.
        If vModificar = "MODIFICAR" Then
            cmdGuardarDiseño.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the name toggle for the barcode preview, without any height change.
    ''' </summary>
    Private Sub bt_on_codigobarras_CambiaValor() Handles bt_on_codigobarras.CambiaValor

        If bt_on_codigobarras.Valor = True Then
            txtCodBarras.Visible = True
            contadorControlesSelect = contadorControlesSelect + 1
            Group_impresora.Visible = True
            panelImpresoras.Visible = True
        Else
            txtCodBarras.Visible = False
        End If

        If vModificar = "MODIFICAR" Then
            cmdGuardarDiseño.Visible = True
        End If
    End Sub

    Private Sub bt_on_pvp_CambiaValor() Handles bt_on_pvp.CambiaValor

        If bt_on_pvp.Valor = True Then
            txtLinea_pvp.Visible = True
            contadorControlesSelect = contadorControlesSelect + 1
            Group_impresora.Visible = True
            panelImpresoras.Visible = True
        Else
            txtLinea_pvp.Visible = False
        End If

        If vModificar = "MODIFICAR" Then
            cmdGuardarDiseño.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' New Font(existing, style) replaces the whole style, so Regular also drops any other style.
    ''' The handler also fires when CargarDatosDiseñoGondola sets Checked, which makes a loaded
    ''' design's preview match its stored flags.
    ''' </summary>
    Private Sub check_nombre_neg_Click(sender As System.Object, e As System.EventArgs) Handles check_nombre_neg.CheckedChanged
        If check_nombre_neg.Checked Then
            txtLinea_nombre.Font = New Font(txtLinea_nombre.Font, System.Drawing.FontStyle.Bold)
        Else
            txtLinea_nombre.Font = New Font(txtLinea_nombre.Font, System.Drawing.FontStyle.Regular)
        End If
    End Sub

    ''' <summary>
    ''' Centring only changes the preview alignment; the stored flag is taken from this checkbox
    ''' when saving.
    ''' </summary>
    Private Sub check_nombre_cen_Click(sender As System.Object, e As System.EventArgs) Handles check_nombre_cen.CheckedChanged

        If check_nombre_cen.Checked Then
            txtLinea_nombre.TextAlign = HorizontalAlignment.Center
        Else
            txtLinea_nombre.TextAlign = HorizontalAlignment.Left
        End If

    End Sub

    Private Sub check_pvp_neg_Click(sender As System.Object, e As System.EventArgs) Handles check_pvp_neg.CheckedChanged
        If check_pvp_neg.Checked Then
            txtLinea_pvp.Font = New Font(txtLinea_pvp.Font, System.Drawing.FontStyle.Bold)
        Else
            txtLinea_pvp.Font = New Font(txtLinea_pvp.Font, System.Drawing.FontStyle.Regular)
        End If
    End Sub

    Private Sub check_codigo_neg_Click(sender As System.Object, e As System.EventArgs) Handles check_codigo_neg.CheckedChanged
        If check_codigo_neg.Checked Then
            txtCodBarras.Font = New Font(txtCodBarras.Font, System.Drawing.FontStyle.Bold)
        Else
            txtCodBarras.Font = New Font(txtCodBarras.Font, System.Drawing.FontStyle.Regular)
        End If

    End Sub

    ''' <summary>
    ''' Changes the price preview alignment; in NUEVO mode its state is written as PVPCENTRADO.
    ''' </summary>
    Private Sub check_pvp_cen_Click(sender As System.Object, e As System.EventArgs) Handles check_pvp_cen.CheckedChanged
        If check_pvp_cen.Checked Then
            txtLinea_pvp.TextAlign = HorizontalAlignment.Center
        Else
            txtLinea_pvp.TextAlign = HorizontalAlignment.Left
        End If

    End Sub

    ''' <summary>
    ''' Cut and distance are alternatives: cut on hides the distance field, cut off shows it for
    ''' editing.
    ''' </summary>
    Private Sub bt_on_corte_CambiaValor() Handles bt_on_corte.CambiaValor
        If bt_on_corte.Valor = True Then
            txt_e.Visible = False
            lb_distanciaetiquetas.Visible = False
            contadorControlesSelect = contadorControlesSelect + 1
            Group_impresora.Visible = True
            panelImpresoras.Visible = True
        Else
            lb_distanciaetiquetas.Visible = True
            txt_e.Visible = True
        End If

        If vModificar = "MODIFICAR" Then
            cmdGuardarDiseño.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' From this point, changes to the toggles, the name, the distance or the printer keep the save
    ''' button visible, and the save takes the update branch.
    ''' </summary>
    Private Sub cmd_modificar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_modificar.Click
        Call Habilitar_Controles_Diseño_Etiqueta()
        cmd_modificar.Visible = False
        cmdGuardarDiseño.Visible = True
        vModificar = "MODIFICAR"
    End Sub

    ''' <summary>
    ''' Any edit of the distance shows the save button, but only in MODIFICAR; in NUEVO mode it
    ''' depends on the printer choice.
    ''' </summary>
    Private Sub txt_e_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_e.TextChanged
        If vModificar = "MODIFICAR" Then
            cmdGuardarDiseño.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' An empty name stops the save and returns focus to the name box, and nothing is written.
    ''' </summary>
    Private Sub cmdGuardarDiseño_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGuardarDiseño.Click
        If txt_nombreetiqueta.Text.Length = 0 Then
            MsgBox("El nombre de la Etiqueta no puede estar vacio.")
            txt_nombreetiqueta.Focus()
        Else
            ' DialogResult OK ends the dialog, so the next Instance call builds a fresh form.
            Me.DialogResult = DialogResult.OK
            ' Cleared before the write, so the next Instance call builds a new form even if the
            ' save throws.
            _instance = Nothing

            'Guardamos los datos en la BD
            AñadirDatosAlaBD()
            cmd_modificar.Visible = True

            ' Clearing the name fires TextChanged, which shows the groups again and hides the save
            ' button in NUEVO mode.
            txt_nombreetiqueta.Text = ""

        End If
    End Sub

    ''' <summary>
    ''' Picks the next id as one more than the larger of the highest IDETIQUETA and the highest
    ''' ID_CODIGO_BARRAS; empty tables give 1. NUEVO mode inserts a full row through a data adapter
    ''' plus a codigos_barras entry. MODIFICAR mode rewrites the row as a "FIELD=value;" string
    ''' through Update_BD_Local and renames the list entry.
    ''' </summary>
    Private Sub AñadirDatosAlaBD()
        Dim sCadena As String = ""
        Dim orden As String
        Dim check_nombre As String
        Dim check_nombre_negrita As String
        Dim check_nombre_centrado As String
        Dim check_nombre_corto As String
        Dim check_nombre_corto_neg As String
        Dim check_nombre_corto_cen As String
        Dim check_pvp As String
        Dim check_corta_linea As String
        Dim check_pvp_neg_bd As String
        Dim check_cod_barras As String
        Dim check_cod_barras_neg As String
        Dim codigoCentrado As Integer
        ' These Integers are never assigned, so they keep VB's default 0, the same value the
        ' insert branch writes for these columns.
        Dim modularAlturaCod As Integer
        Dim tipoModularAlturaCod As Integer
        Dim codigoCustom As Integer
        Dim dispositivoPorDefecto As Integer
        Dim posicionCod As Integer
        Dim numeridasXLinea As Integer
        Dim altural As Integer
        Dim alturan As Integer
        Dim altural2 As Integer
        Dim alturan2 As Integer

        'Nos traemos el Siguiente IDETIQUETA
        Dim rDISEÑO As DataTableReader
        ' MAX over an empty table returns one row holding null, which the IIf turns into 0.
        rDISEÑO = ConexionBD_Detalle.ConsultaBD_DataTableReader("SELECT MAX ([IDETIQUETA]) AS IDDISEÑO FROM [CODIGOS_ETIQUETAS]")

        Dim IDDISEÑO As Integer
        If rDISEÑO.Read Then
            IDDISEÑO = IIf(IsDBNull(rDISEÑO.Item("IDDISEÑO")), 0, rDISEÑO.Item("IDDISEÑO"))
        Else
            IDDISEÑO = 0
        End If
        ' The id is also the design's id in codigos_barras, which every kind of design shares.
        Dim rLista As DataTableReader = ConexionBD_Detalle.ConsultaBD_DataTableReader("SELECT MAX(ID_CODIGO_BARRAS) AS IDLISTA FROM codigos_barras")
        ' A null maximum, meaning an empty codigos_barras, leaves the CODIGOS_ETIQUETAS value
        ' unchanged.
        If rLista.Read AndAlso Not IsDBNull(rLista("IDLISTA")) Then IDDISEÑO = Math.Max(IDDISEÑO, CInt(rLista("IDLISTA")))

        ' With maxima 12 and 15 the id becomes 16; orden is a String, so it holds "16".
        orden = IDDISEÑO + 1

        Dim dtbCodigoEtiquetas As DataTable
        Dim daCodigoEtiquetas As OleDbDataAdapter
        Dim dcbCodigoEtiquetas As OleDbCommandBuilder
        Dim fila As DataRow

        ' NUEVO inserts a new row; after the insert the mode is not reset, so a second save in the
        ' same session inserts again.
        If vModificar = "NUEVO" Then
            dtbCodigoEtiquetas = New DataTable
            ' Fill loads the whole table; only the row added below is sent back by Update.
            daCodigoEtiquetas = New OleDbDataAdapter("SELECT * FROM CODIGOS_ETIQUETAS", ConexionBD_Detalle._conexion)
            dcbCodigoEtiquetas = New OleDbCommandBuilder(daCodigoEtiquetas)
            ' True makes the generated insert use column names as parameter names.
            daCodigoEtiquetas.InsertCommand = dcbCodigoEtiquetas.GetInsertCommand(True)
            daCodigoEtiquetas.Fill(dtbCodigoEtiquetas)

            fila = dtbCodigoEtiquetas.NewRow

            fila.Item("IDETIQUETA") = orden

            If txt_nombreetiqueta.Text = "" Then
                MsgBox("El nombre de la Etiqueta no puede estar vacio.")
            Else
                fila.Item("NOMBREETIQUETA") = IIf(IsDBNull(txt_nombreetiqueta.Text), txt_nombreetiqueta.Text, txt_nombreetiqueta.Text)
            End If

            If bt_on_nombre.Valor = "True" Then
                fila.Item("NOMBRELARGO") = "1"
            Else
                fila.Item("NOMBRELARGO") = "0"
            End If

            If bt_on_corte.Valor = "True" Then
                fila.Item("CortaLinea") = "1"
            Else
                fila.Item("CortaLinea") = "0"
            End If

            If check_nombre_neg.Checked Then
                fila.Item("NOMBRELARGONEGRITA") = "1"
            Else
                fila.Item("NOMBRELARGONEGRITA") = "0"
            End If

            If check_nombre_cen.Checked Then
                fila.Item("NOMBRELARGOCENTRADO") = "1"
            Else
                fila.Item("NOMBRELARGOCENTRADO") = "0"
            End If

            ' Columns this editor doesn't expose are written as "0"; the MODIFICAR branch writes
            ' the same zeros.
            fila.Item("NOMBRECORTO") = "0"
            fila.Item("NOMBRECORTONEGRITA") = "0"
            fila.Item("NOMBRECORTOCENTRADO") = "0"
            fila.Item("EAN128") = "0"
            fila.Item("CODIGOCUSTOM") = "0"
            fila.Item("IMPRESORATICKETS") = "0"

            If bt_on_pvp.Valor = True Then
                fila.Item("PVP") = "1"
            Else
                fila.Item("PVP") = "0"
            End If

            If check_pvp_neg.Checked Then
                fila.Item("PVPNEGRITA") = "1"
            Else
                fila.Item("PVPNEGRITA") = "0"
            End If

            If check_pvp_cen.Checked Then
                fila.Item("PVPCENTRADO") = "1"
            Else
                fila.Item("PVPCENTRADO") = "0"
            End If

            If bt_on_codigobarras.Valor = True Then
                fila.Item("CODIGOBARRAS") = "1"
            Else
                fila.Item("CODIGOBARRAS") = "0"
            End If

            If check_codigo_neg.Checked Then
                fila.Item("CODIGOALEMBALAJENEGRITA") = "1"
            Else
                fila.Item("CODIGOALEMBALAJENEGRITA") = "0"
            End If

            If check_codigo_cen.Checked Then
                fila.Item("CODIGOALEMBALAJECENTRADO") = "1"
            Else
                fila.Item("CODIGOALEMBALAJECENTRADO") = "0"
            End If

            Dim s_bundadora As String = "NO"
            ' The flag chosen in the constructor decides the BUNDADORA value, "SI" or "NO".
            If bGondola_40 = True Then
                s_bundadora = "SI"
            End If

            fila.Item("MODULARALTURACOD") = "0"
            fila.Item("TIPOMODULARALTURACOD") = "0"
            fila.Item("DispositivoPorDefecto") = "0"
            fila.Item("POSICIONCOD") = "0"
            ' Val reads the leading number and stops at the first character it can't use: "3.5"
            ' gives 3.5, "12,5" gives 12 and "" gives 0.
            fila.Item("DistanciaEtiquetas") = IIf(IsDBNull(Val(txt_e.Text)), "0", Val(txt_e.Text))
            fila.Item("NumeridasXLinea") = "0"
            fila.Item("CODIGOETIQUETAALIADO") = "1"
            fila.Item("NUMEROCOPIAS") = NumeroCopias
            fila.Item("ALTURAL") = "1451"
            fila.Item("ALTURAN") = "1410"
            fila.Item("ALTURAL2") = "1451"
            fila.Item("ALTURAN2") = "1410"
            ' idImpresora is set when a printer button is pressed; in NUEVO mode that press is
            ' what shows the save button.
            fila.Item("IMPRESORADOS") = IIf(IsDBNull(idImpresora), "", idImpresora)
            ' Stored as a short date text in the current culture's format.
            fila.Item("FECHA") = Today.ToShortDateString
            fila.Item("BUNDADORA") = s_bundadora

            dtbCodigoEtiquetas.Rows.Add(fila)
            ' Sends only the added row through the generated InsertCommand.
            daCodigoEtiquetas.Update(dtbCodigoEtiquetas)

            dtbCodigoEtiquetas.Dispose()
            dcbCodigoEtiquetas.Dispose()
            daCodigoEtiquetas.Dispose()

            ConexionBD_Detalle.GrabacionBD("SET DATEFORMAT DMY  ")

            ' The main window lists the design from codigos_barras; "2" and "3" open this editor.
            Dim cmdLista As New OleDbCommand(sGrabaNuevaImpEtiqueta, ConexionBD_Detalle._conexion)
            ' OleDb binds parameters by position, so id, nombre, fecha and tipo must be added in
            ' the order of the placeholders in sGrabaNuevaImpEtiqueta.
            cmdLista.Parameters.AddWithValue("id", CInt(orden))
            cmdLista.Parameters.AddWithValue("nombre", txt_nombreetiqueta.Text)
            cmdLista.Parameters.AddWithValue("fecha", Now)
            cmdLista.Parameters.AddWithValue("tipo", IIf(bGondola_40, "3", "2"))
            cmdLista.ExecuteNonQuery()
            ' Shows the new id, which a later MODIFICAR save reads back as its WHERE key.
            lb_codigoetiqueta.Text = orden

            cmdGuardarDiseño.Visible = False

        ElseIf vModificar = "MODIFICAR" Then

            ' MODIFICAR builds the same flags as text values for the update string.
            If bt_on_nombre.Valor = "True" Then
                check_nombre = "1"
            Else
                check_nombre = "0"
            End If

            If check_nombre_neg.Checked Then
                check_nombre_negrita = "1"
            Else
                check_nombre_negrita = "0"
            End If

            ' Centring is taken from the checkboxes, which CargarDatosDiseñoGondola loaded from
            ' the row, so a flag the user leaves alone is written back unchanged.
            check_nombre_centrado = IIf(check_nombre_cen.Checked, "1", "0")
            codigoCentrado = IIf(check_codigo_cen.Checked, 1, 0)
            check_nombre_corto = "0"
            check_nombre_corto_neg = "0"
            check_nombre_corto_cen = "0"

            If bt_on_pvp.Valor = True Then
                check_pvp = "1"
            Else
                check_pvp = "0"
            End If

            If bt_on_corte.Valor = True Then
                check_corta_linea = "1"
            Else
                check_corta_linea = "0"
            End If

            If check_pvp_neg.Checked Then
                check_pvp_neg_bd = "1"
            Else
                check_pvp_neg_bd = "0"
            End If

            If bt_on_codigobarras.Valor = True Then
                check_cod_barras = "1"
            Else
                check_cod_barras = "0"
            End If

            If check_codigo_neg.Checked Then
                check_cod_barras_neg = "1"
            Else
                check_cod_barras_neg = "0"
            End If

            ' Same height constants as the insert branch, converted to Integer here.
            altural = "1451"
            alturan = "1410"
            altural2 = "1451"
            alturan2 = "1410"

            '----------------------------------------------------------------------------------------------------------

            ' The label shows the stored or chosen printer after its fixed prefix text.
            idImpresora = Replace(lb_impresora.Text, "Impresora Seleccionada:", "")

            Dim s_bundadora As String = "NO"
            If bGondola_40 = True Then
                s_bundadora = "SI"
            End If

            ' Each pair is a space, FIELD=value and a semicolon, for example " PVP=1;
            ' PVPNEGRITA=0;"; the name and printer go in unquoted.
            sCadena = " NOMBREETIQUETA=" & txt_nombreetiqueta.Text & ";"
            sCadena = sCadena & " NOMBRELARGO=" & check_nombre & ";"
            sCadena = sCadena & " NOMBRELARGONEGRITA=" & check_nombre_negrita & ";"
            sCadena = sCadena & " NOMBRELARGOCENTRADO=" & check_nombre_centrado & ";"
            sCadena = sCadena & " NOMBRECORTO=" & check_nombre_corto & ";"
            sCadena = sCadena & " NOMBRECORTONEGRITA=" & check_nombre_corto_neg & ";"
            sCadena = sCadena & " NOMBRECORTOCENTRADO=" & check_nombre_corto_cen & ";"
            sCadena = sCadena & " PVP=" & check_pvp & ";"
            sCadena = sCadena & " PVPNEGRITA=" & check_pvp_neg_bd & ";"
            sCadena = sCadena & " CODIGOBARRAS=" & check_cod_barras & ";"
            sCadena = sCadena & " CODIGOALEMBALAJENEGRITA=" & check_cod_barras_neg & ";"
            sCadena = sCadena & " CODIGOALEMBALAJECENTRADO=" & codigoCentrado & ";"
            sCadena = sCadena & " MODULARALTURACOD=" & modularAlturaCod & ";"
            sCadena = sCadena & " TIPOMODULARALTURACOD=" & tipoModularAlturaCod & ";"
            sCadena = sCadena & " CODIGOCUSTOM=" & codigoCustom & ";"
            sCadena = sCadena & " DispositivoPorDefecto=" & dispositivoPorDefecto & ";"
            sCadena = sCadena & " POSICIONCOD=" & posicionCod & ";"
            sCadena = sCadena & " NumeridasXLinea=" & numeridasXLinea & ";"
            sCadena = sCadena & " NUMEROCOPIAS=" & NumeroCopias & ";"
            sCadena = sCadena & " ALTURAL=" & altural & ";"
            sCadena = sCadena & " ALTURAN=" & alturan & ";"
            sCadena = sCadena & " ALTURAL2=" & altural2 & ";"
            sCadena = sCadena & " ALTURAN2=" & alturan2 & ";"
            sCadena = sCadena & " BUNDADORA=" & s_bundadora & ";"
            sCadena = sCadena & " CortaLinea=" & check_corta_linea & ";"
            sCadena = sCadena & " IMPRESORADOS=" & idImpresora & ";"
            sCadena = sCadena & " DistanciaEtiquetas=" & Val(txt_e.Text) & ";"
            ' The row is picked by the id in lb_codigoetiqueta; a label of "16" gives
            ' "IDETIQUETA=16 ".
            ConexionBD_Detalle.Update_BD_Local("CODIGOS_ETIQUETAS", sCadena, "", False, "IDETIQUETA=" & Val(lb_codigoetiqueta.Text) & " ", False, "", "", "", -1)
            ' Positional OleDb binding again: the name must come before the id to match
            ' sRenombraEtiqueta's placeholders.
            Dim cmdLista As New OleDbCommand(sRenombraEtiqueta, ConexionBD_Detalle._conexion)
            cmdLista.Parameters.AddWithValue("nombre", txt_nombreetiqueta.Text)
            cmdLista.Parameters.AddWithValue("id", CInt(Val(lb_codigoetiqueta.Text)))
            cmdLista.ExecuteNonQuery()
        End If
        ' After either branch the form returns to showing Modificar, with the mode left as it was.
        cmdGuardarDiseño.Visible = False
        cmd_modificar.Visible = True
    End Sub


    ''' <summary>
    ''' Builds one button per installed printer, with the printer name as its text, a clImpresora as
    ''' its Valor, and a colour picked by its index modulo 4.
    ''' </summary>
    Private Sub CargarPanelImpresoras()
        Dim numero As Integer = 0
        Dim objetosImpresoras As New List(Of Object)

        For Each elemento As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            objpanel_Imp = New ObjetoPanel
            ' The fifth printer (numero 4) gives 4 Mod 4 = 0, the same colour slot as the first.
            objpanel_Imp.ColorBoton = ColorBotonImpresoras((numero Mod 4))
            objpanel_Imp.AlineacionTextoLabel = ContentAlignment.MiddleCenter
            objpanel_Imp.ColorLetraLabel = lblTitulo.ForeColor
            objpanel_Imp.VisibleLabel = False
            objpanel_Imp.MostrarImagen = False
            objpanel_Imp.TextoBoton = elemento.ToString
            objpanel_Imp.FuenteTextoBoton = New Font("Arial", 9, FontStyle.Bold)
            ' The four AnchorStyles flags are separate bits, so adding them gives the same value
            ' as combining them with Or.
            objpanel_Imp.Anchor = AnchorStyles.Top + AnchorStyles.Bottom + AnchorStyles.Left + AnchorStyles.Right
            objpanel_Imp.ColorMarcoBoton = oColorear.ObtenerColor_MarcoBoton

            'En el nombre cargamos puerto ** En el codigo cargamos impresora
            objpanel_Imp.Valor = New clImpresora(nombreLargoLinea, elemento.ToString)

            ' Each new panel gets the handler directly; the WithEvents field alone would only wire
            ' the last panel.
            AddHandler objpanel_Imp.ClickBoton, AddressOf objpanel_Imp_ClickBoton
            objetosImpresoras.Add(objpanel_Imp)

            numero += 1
        Next

        panelImpresoras.MostrarLista(objetosImpresoras)
    End Sub

    ''' <summary>
    ''' Sets the printer from the pressed button's clImpresora, shows it in lb_impresora and shows
    ''' the save button in either mode.
    ''' </summary>
    Private Sub objpanel_Imp_ClickBoton(ByVal sender As System.Object, ByVal data As System.Object)
        Dim objPanel As ObjetoPanel
        ' data is the ObjetoPanel that was pressed. Its Valor was set to a clImpresora in
        ' CargarPanelImpresoras.
        objPanel = data

        Dim impresoraSeleccionada As clImpresora = objPanel.Valor

        ' Codigo holds the printer name passed in CargarPanelImpresoras, not a numeric code.
        lb_impresora.Text = "Impresora Seleccionada:" & impresoraSeleccionada.Codigo

        idImpresora = impresoraSeleccionada.Codigo

        'habilitamos boton guardar
        cmdGuardarDiseño.Visible = True

        If vModificar = "MODIFICAR" Then
            cmdGuardarDiseño.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' The caller only passes 0 to 3, and each of these returns the focus colour; any other value
    ''' leaves the result as the default Color.
    ''' </summary>
    Private Function ColorBotonImpresoras(ByVal cc As Object) As Color
        Select Case cc
            Case Is = 0
                ColorBotonImpresoras = oColorear.ObtenerColor_Foco
            Case Is = 1
                ColorBotonImpresoras = oColorear.ObtenerColor_Foco
            Case Is = 2
                ColorBotonImpresoras = oColorear.ObtenerColor_Foco
            Case Is = 3
                ColorBotonImpresoras = oColorear.ObtenerColor_Foco
            ' No assignment here, so the function returns Color.Empty for other values.
            Case Else
        End Select
    End Function

#End Region

#Region "Cortar Ticket"

    ''' <summary>
    ''' Each comma-separated field is read with Val and sent as one character. A field missing from
    ''' secuencia stays empty, and Val of an empty string is 0, so it goes out as Chr(0). Five
    ''' characters are always sent, whatever the length of secuencia.
    ''' </summary>
    Public Sub CortarTicket(ByVal impresora As String, ByVal secuencia As String, ByVal puerto As String)

        'corte
        Dim codigo1, codigo2, codigo3, codigo4, codigo5 As String
        ' Fields after the fifth are ignored. A secuencia of "10,20" sends Chr(10), Chr(20) and
        ' three Chr(0).
        codigo1 = ""
        codigo2 = ""
        codigo3 = ""
        codigo4 = ""
        codigo5 = ""

        ' Split is recomputed for each test; UBound is the last index, so a one-field string
        ' passes only this first test.
        If UBound(Split(secuencia, ",")) >= 0 Then
            codigo1 = Split(secuencia, ",")(0)
        End If

        If UBound(Split(secuencia, ",")) >= 1 Then
            codigo2 = Split(secuencia, ",")(1)
        End If

        If UBound(Split(secuencia, ",")) >= 2 Then
            codigo3 = Split(secuencia, ",")(2)
        End If

        If UBound(Split(secuencia, ",")) >= 3 Then
            codigo4 = Split(secuencia, ",")(3)
        End If

        If UBound(Split(secuencia, ",")) >= 4 Then
            codigo5 = Split(secuencia, ",")(4)
        End If

        'mandamos la secuencia de corte a la impresora.
        RawPrinterHelper.SendStringToPrinter(impresora, Chr(Val(codigo1)) & Chr(Val(codigo2)) & Chr(Val(codigo3)) & Chr(Val(codigo4)) & Chr(Val(codigo5)))

    End Sub

#End Region

#Region "IMPRIMIR"

    ''' <summary>
    ''' Prints through the printer named in idImpresora; any failure, including an unknown printer
    ''' name, ends in the generic error message.
    ''' </summary>
    Private Sub cmd_imprimir_Click(sender As System.Object, e As System.EventArgs)
        Try
            ' With no PrintPage handler setting HasMorePages, Print stops after one page.
            Dim prnImprimir As New System.Drawing.Printing.PrintDocument
            ' Set the printer name
            prnImprimir.PrinterSettings.PrinterName = idImpresora
            AddHandler prnImprimir.PrintPage, AddressOf prnPrintToPrinter
            ' Print 
            prnImprimir.Print()
        Catch ex As Exception
            MsgBox("Error en la impresión...")
        End Try
    End Sub


    Private Sub prnPrintToPrinterWithMargins(ByVal sender As System.Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)

        Dim fuente As New Font("Arial", 9, FontStyle.Regular)
        Dim fuenteFecha As New Font("Arial", 9, FontStyle.Bold)
        Dim fuenteLetrasGrandes As New Font("Arial", 20, FontStyle.Regular)
        Dim fuenteLetrasGrandesIter As New Font("Arial", 20, FontStyle.Bold)

        Dim valorAGuardarEn_y As Single = 5
        Dim valorAGuardarEn_x As Single = 0
        Dim numeroSectores As Integer = 1
        Dim cadenaLeida As String = "Codigo"
        Dim linea1 As String = "Nombre de Producto"
        Dim linea2 As String = "PVP"
        Dim pcc As String = "PCC"
        Dim nombreEmpresa As String = "Empresa Ejemplo"

        While numeroSectores <= 2
            'comenzamos de inicio pos_y
            valorAGuardarEn_y = 5
            If numeroSectores Mod 2 = 0 Then
                valorAGuardarEn_x = ev.PageSettings.PaperSize.Width / 2
            Else
                valorAGuardarEn_x = 0
            End If

            'Si está el checkBox seleccionado imprimo la descripción
            If bt_on_nombre.Valor = True Then
                ev.Graphics.DrawString(linea1, fuente, Brushes.Black, valorAGuardarEn_x, valorAGuardarEn_y)
                valorAGuardarEn_y += ev.Graphics.MeasureString(linea1, fuente).Height
            End If

            If bt_on_pvp.Valor = True Then
                ev.Graphics.DrawString(linea2, fuente, Brushes.Black, valorAGuardarEn_x, valorAGuardarEn_y)
                valorAGuardarEn_y += ev.Graphics.MeasureString(linea2, fuente).Height
            End If

            If bt_on_codigobarras.Valor = True Then
                ev.Graphics.DrawString(cadenaLeida, fuenteLetrasGrandes, Brushes.Black, valorAGuardarEn_x, valorAGuardarEn_y)
                valorAGuardarEn_y += ev.Graphics.MeasureString(cadenaLeida, fuenteLetrasGrandes).Height
            End If

            valorAGuardarEn_x = 0
            numeroSectores = numeroSectores + 1
        End While

    End Sub

    ''' <summary>
    ''' Draws placeholder text for each enabled line, stacked from y = 5 at the left edge. Each line
    ''' starts below the one before by that line's measured height, so with the name on, the price
    ''' starts at 5 plus the height of the 10-point bold name.
    ''' </summary>
    Private Sub prnPrintToPrinter(ByVal sender As System.Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)

        Dim fuente As New Font("Arial", 12, FontStyle.Regular)
        Dim fuenteFecha As New Font("Arial", 10, FontStyle.Bold)
        Dim fuenteLetrasGrandes As New Font("Arial", 20, FontStyle.Bold)
        Dim fuenteLetrasGrandesIter As New Font("Arial", 20, FontStyle.Regular)
        Dim fuenteLetrasGrandesIter_Neg As New Font("Arial", 20, FontStyle.Bold)

        Dim valorAGuardarEn_y As Single = 5
        Dim valorAGuardarEn_x As Single = 0
        Dim numeroSectores As Integer = 1
        Dim cadenaLeida As String = "Codigo"
        Dim linea1 As String = "Nombre de Producto"
        Dim linea2 As String = "PVP"
        Dim pcc As String = "PCC"
        Dim nombreEmpresa As String = "Empresa Ejemplo"

        valorAGuardarEn_y = 5
        valorAGuardarEn_x = 0
        'Si está el checkBox seleccionado imprimo la descripción
        If bt_on_nombre.Valor = True Then
            ' The name line uses the 10-point bold font, the price the 20-point bold font and the
            ' code the 20-point regular font.
            ev.Graphics.DrawString(linea1, fuenteFecha, Brushes.Black, valorAGuardarEn_x, valorAGuardarEn_y)
            valorAGuardarEn_y += ev.Graphics.MeasureString(linea1, fuenteFecha).Height
        End If

        If bt_on_pvp.Valor = True Then
            ev.Graphics.DrawString(linea2, fuenteLetrasGrandes, Brushes.Black, valorAGuardarEn_x, valorAGuardarEn_y)
            valorAGuardarEn_y += ev.Graphics.MeasureString(linea2, fuenteLetrasGrandes).Height
        End If

        If bt_on_codigobarras.Valor = True Then
            ev.Graphics.DrawString(cadenaLeida, fuenteLetrasGrandesIter, Brushes.Black, valorAGuardarEn_x, valorAGuardarEn_y)
            valorAGuardarEn_y += ev.Graphics.MeasureString(cadenaLeida, fuenteLetrasGrandesIter).Height
        End If

        valorAGuardarEn_x = 0

    End Sub


#End Region

    ''' <summary>
    ''' The data query and the printer panel are built on first show, after the constructor has
    ''' built, coloured, resized and translated the controls.
    ''' </summary>
    Private Sub frmDiseñoGondola_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        CargarDatosIniciales()
    End Sub

    ''' <summary>
    ''' Pairs the value from NOMBRELARGO (Nombre) with an installed printer's name (Codigo); both
    ''' are fixed at construction and read-only afterwards.
    ''' </summary>
    Private Class clImpresora
        Private _nombre As String
        Private _codigo As String

        Public Sub New(ByVal nombre As String, ByVal codigo As String)
            _nombre = nombre
            _codigo = codigo
        End Sub

        Public ReadOnly Property Nombre As String
            Get
                Return _nombre
            End Get
        End Property

        ''' <summary>
        ''' objpanel_Imp_ClickBoton reads this as the printer name that is saved in IMPRESORADOS.
        ''' </summary>
        Public ReadOnly Property Codigo As String
            Get
                Return _codigo
            End Get
        End Property
    End Class

End Class
