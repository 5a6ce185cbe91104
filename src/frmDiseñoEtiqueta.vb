Imports System.IO
Imports System.Drawing.Printing

''' <summary>
''' Form for designing a label template. Its constructors build the controls, and Load fills them
''' from the database. A template code of 0 starts a blank design, while any other code loads that
''' template read-only until the modify button unlocks it. Toggle buttons choose which text lines
''' the label shows, a list of installed printers picks the target, and GuardarDiseño either inserts
''' a new template row or rewrites the existing one.
''' </summary>
Public Class frmDiseñoEtiqueta
    Dim codigo_barra As String
    Dim nombre_impresora As String
    ''' <summary>
    ''' Starts at the value that GuardarDiseño treats as the insert branch. cmd_modificar_Click
    ''' switches it to the value at index 19378, and from then on every change handler shows the
    ''' save button and GuardarDiseño takes the update branch.
    ''' </summary>
    Dim modoEditar As String = Diccionario.Traducir(19995)
    Private _BD As ConexionBD
    ''' <summary>
    ''' Lowered while InitializeComponent and the form translation run, and raised again once they
    ''' finish.
    ''' </summary>
    Private FormularioCargado As Boolean = True
    ''' <summary>
    ''' Filled in lanzarPrincipal from _Colorear.ObtenerRestriccionModificar using this form's Name.
    ''' </summary>
    Private RestriccionAcceso As Boolean = True

    'Variables de insercion en BD
    Dim Codigobarras As Long = -1

    ' cuenta las lineas activas de la etiqueta
    Dim contador_veces As Integer = 0
    ''' <summary>
    ''' Both start at 78. contador_nombre grows by a line's height each time a name, talla or color
    ''' line is switched on, and nothing in this form lowers it again.
    ''' </summary>
    Dim contador_codigo As Integer = 78
    Dim contador_nombre As Integer = 78
    Public secuenciaCorte As String = ""
    Public puerto As String = ""
    ''' <summary>
    ''' Only ever 1 or 2 through the column buttons, though a stored template can load any value. It
    ''' picks the PrintPage handler, decides which column button is highlighted green, and is
    ''' written to the template on both insert and update.
    ''' </summary>
    Dim ColumnasEtiquetas As Integer = 1

    'Objetos clases de ficheros y vbles globales --------------------
    Friend WithEvents objpanel_Imp As ObjetoPanel
    'Privadas----------------
    Private _ConexionGlobal As OleDb.OleDbConnection
    ''' <summary>
    ''' Built by AbroConexionInformes from the application's startup folder. It is created but not
    ''' opened here.
    ''' </summary>
    Private _ConexionInformes As OleDb.OleDbConnection
    Private _Redimensionar As Redimensionar
    Private _Colorear As Colorear
    Private _Disco As String
    Private _Procesador As String
    ''' <summary>
    ''' Taken after _Redimensionar has resized the form, so they hold the resized size and not the
    ''' designer size.
    ''' </summary>
    Private _Ancho_original, _Alto_original As Double
    Private _Idioma1 As String
    Private _Directorio As String
    Private _Master As String
    Private _Idioma As Idiomas
    Private _Codigobarras As Long
    Private _CodigoEtiqueta As Integer
    Private idImagenActual As Integer
    ''' <summary>
    ''' Default printer caption. It is replaced in the constructors when the connection string
    ''' matches one of the two server markers.
    ''' </summary>
    Private _impresoraSeleccionada As String = Diccionario.Traducir(23475)
    ''' <summary>
    ''' Set by the same connection-string test that obtenerNombreBD uses to switch from the file
    ''' name to the Database name.
    ''' </summary>
    Private _DirectorioBD As Boolean = False
    ''' <summary>
    ''' Backing field for the Instance property. cmd_Salir_Click sets it to Nothing so the next
    ''' request builds a fresh form.
    ''' </summary>
    Private Shared _Instance As frmDiseñoEtiqueta

    ''' <summary>
    ''' The steps depend on their order. obtenerNombreBD needs _ConexionGlobal, lanzarPrincipal
    ''' needs _Redimensionar and creates every control, and PoneIdioma can only translate controls
    ''' that exist. A codigolista of 0 makes CargarDatosIniciales treat the form as a new template.
    ''' </summary>
    Public Sub New(ByVal conexion As OleDb.OleDbConnection, ByVal disco As String, ByVal proc As String, ByVal tamaño As Redimensionar, ByVal idiomaTrad As String, ByVal codigolista As Integer)
        _ConexionGlobal = conexion
        _BD = New ConexionBD(_ConexionGlobal)
        _Disco = disco
        _Procesador = proc
        _Redimensionar = tamaño
        _Idioma1 = idiomaTrad
        _CodigoEtiqueta = codigolista

        ' The disk prefix and processor name joined into one string, which CargarDatosIniciales
        ' puts into its startup query.
        _Directorio = _Disco & _Procesador
        AbroConexionInformes()
        _Master = obtenerNombreBD()
        lanzarPrincipal()
        PoneIdioma()
        ' Reset after setup so a value left over from an earlier form cannot leak into this one.
        _Codigobarras = -1
        ' LCase lowers the connection string before the search, so the match ignores the string's
        ' case, but the dictionary markers must themselves be lowercase to be found.
        If LCase(_BD._Conexion.ConnectionString).Contains(Diccionario.Traducir(7465)) _
        Or LCase(_BD._Conexion.ConnectionString).Contains(Diccionario.Traducir(7474)) Then
            _DirectorioBD = True
            _impresoraSeleccionada = Diccionario.Traducir(23496)
        End If
    End Sub
    ''' <summary>
    ''' Reads the disk and processor from the local startup database first, because both _Directorio
    ''' and the Redimensionar built below depend on them. _CodigoEtiqueta is never set here, so it
    ''' keeps the Integer default 0 and Load opens a blank template.
    ''' </summary>
    Public Sub New()
        ObtenerDisco_Procesador(_Disco, _Procesador)
        _Directorio = _Disco & _Procesador
        AbroConexionInformes()
        'Let me open the conexion sql server
        _BD = ConexionBD.AbrirConexion
        _ConexionGlobal = _BD._Conexion
        _Master = obtenerNombreBD()
        ' Must exist before lanzarPrincipal, which calls CambiarTamaño on it.
        _Redimensionar = New Redimensionar(_ConexionGlobal, _Disco, _Procesador)
        lanzarPrincipal()
        PoneIdioma()
        If LCase(_BD._Conexion.ConnectionString).Contains(Diccionario.Traducir(7465)) _
           Or LCase(_BD._Conexion.ConnectionString).Contains(Diccionario.Traducir(7474)) Then
            _DirectorioBD = True
            _impresoraSeleccionada = Diccionario.Traducir(23496)
        End If
    End Sub

    ''' <summary>
    ''' Hands back one shared form. A new form is built when none exists or the last one is hidden
    ''' or closed; otherwise the open form is brought forward and all the arguments are ignored,
    ''' including codigolista.
    ''' </summary>
    Public Shared ReadOnly Property Instance(ByVal conexion As OleDb.OleDbConnection, ByVal disco As String, ByVal proc As String, ByVal tamaño As Redimensionar, ByVal idiomaTrad As String, ByVal codigolista As Integer) As frmDiseñoEtiqueta
        Get
            If _Instance Is Nothing OrElse Not _Instance.Visible Then 'cerrada (salir, guardar o la cruz): otra nueva
                _Instance = New frmDiseñoEtiqueta(conexion, disco, proc, tamaño, idiomaTrad, codigolista)
            Else
                ' A visible form is reused as it stands, so asking for another template code while
                ' it is open still shows the template already loaded.
                _Instance.Activate()
            End If
            Return _Instance
        End Get
    End Property

    ''' <summary>
    ''' Runs from the Load event, after the constructor has built the controls. It reads the stored
    ''' barcode values, then either resets the toggles for a blank template or loads and locks an
    ''' existing one.
    ''' </summary>
    Public Sub CargarDatosIniciales()
        ' The startup query is the dictionary prefix, then _Directorio, then the dictionary
        ' suffix. Only the first row is used.
        Dim dr As DataTableReader = _BD.ConsultaBD_DataTableReader(Diccionario.Traducir(19198) & _Directorio & Diccionario.Traducir(648))
        If dr.Read Then
            ' IIf evaluates both branches, but reading a DBNull item does not throw, so a null
            ' column simply falls back to -1.
            Codigobarras = IIf(IsDBNull(dr.Item(Diccionario.Traducir(19344))), -1, dr.Item(Diccionario.Traducir(19344)))
            ' A null column becomes 1, stored as the string "1". This value later becomes the
            ' driver field of every printer button, so it must be read before
            ' ImpresorasDisponibles runs, which both branches below respect.
            codigo_barra = IIf(IsDBNull(dr.Item(Diccionario.Traducir(19361))), 1, dr.Item(Diccionario.Traducir(19361)))

        End If
        ' Closed before MostrarPlantilla opens its own reader on the same ConexionBD.
        dr.Close()

        ' 0 is the code for a blank template. Any other value is looked up as an existing
        ' template.
        If _CodigoEtiqueta = 0 Then
            'plantilla nueva
            bt_on_codigobarras.Valor = False
            bt_on_color.Valor = False
            bt_on_nombre.Valor = False
            bt_on_pvp.Valor = False
            bt_on_talla.Valor = False
            ' A new design starts with the cut line on. The test below therefore always passes and
            ' hides the distance box, and txt_e is preset to "0" so a distance value exists if the
            ' cut is turned off later.
            bt_on_corte.Valor = True
            If bt_on_corte.Valor = True Then
                txt_e.Visible = False
                lb_distanciaetiquetas.Visible = False
            End If
            ColumnasEtiquetas = 1
            cmdUnaColumna.BackColor = Color.LightGreen
            cmdDosColumnas.BackColor = _Colorear.ObtenercolorFondoBoton
            txt_e.Text = "0"
            ImpresorasDisponibles()
            ' The data, design and printer groups stay hidden until a name is typed.
            ' txt_nombreetiqueta_TextChanged reveals the data and design groups, and the line
            ' toggles reveal the printer panel.
            Group_datos.Visible = False
            Group_impresora.Visible = False
            panelImpresoras.Visible = False
            Group_diseno.Visible = False
            cmdGuardarDiseño.Visible = False
            txt_nombreetiqueta.BackColor = _Colorear.ObtenerColor_Foco
            txt_nombreetiqueta.Focus()
        Else
            ' For an existing template the printer list is built first, then MostrarPlantilla
            ' fills the controls, and Boton_No_Modificar locks them until cmd_modificar is
            ' pressed.
            Group_impresora.Visible = True
            panelImpresoras.Visible = True
            ImpresorasDisponibles()
            'modificar la plantilla
            MostrarPlantilla()
            cmd_modificar.Visible = True
            cmdGuardarDiseño.Visible = False
            Boton_No_Modificar()
        End If
        ' Places the name box right after its label's right edge, so the pair stays together after
        ' translation or resizing changes the label width.
        txt_nombreetiqueta.Left = lb_nombreetiqueta.Left + lb_nombreetiqueta.Width
    End Sub

    ''' <summary>
    ''' Clearing _Instance makes the next Instance call build a new form. Clearing the name fires
    ''' txt_nombreetiqueta_TextChanged once more before Close runs.
    ''' </summary>
    Private Sub cmd_Salir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Salir.Click
        _Instance = Nothing
        Me.DialogResult = Windows.Forms.DialogResult.OK
        txt_nombreetiqueta.Text = ""
        Me.Close()
    End Sub
    '6 Modificar plantilla------------------
    Private Sub txt_nombreetiqueta_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_nombreetiqueta.TextChanged
        ' Fires on typing, when MostrarPlantilla loads the stored name and when a save clears the
        ' box. Each time it reveals the data and design groups, and it shows the talla and color
        ' controls only for the four database names tested below.
        cmdGuardarDiseño.Visible = False
        Group_datos.Visible = True
        ' _Master comes from obtenerNombreBD already upper-cased. Contains is case-sensitive, so
        ' these markers only match in the same case.
        If _Master.Contains(Diccionario.Traducir(4532)) Or _Master.Contains(Diccionario.Traducir(4560)) _
            Or _Master.Contains(Diccionario.Traducir(12728)) Or _Master.Contains(Diccionario.Traducir(4579)) Then
            'solo estas bases de datos tienen tallas y color
            bt_on_talla.Visible = True
            bt_on_color.Visible = True
            Label5.Visible = True
            Label11.Visible = True
            check_color_neg.Visible = True
            check_talla_neg.Visible = True
        Else
            bt_on_talla.Visible = False
            bt_on_color.Visible = False
            txtLinea_talla.Visible = False
            txtLinea_color.Visible = False
            Label5.Visible = False
            Label11.Visible = False
            check_color_neg.Visible = False
            check_talla_neg.Visible = False
            ' When talla and color are hidden, the cut toggle moves up into the talla slot so the
            ' toggle column has no gap.
            bt_on_corte.Top = bt_on_talla.Top
        End If
        Group_diseno.Visible = True
        ' A name change only offers saving in edit mode. A blank template gets its save button
        ' from other events.
        If modoEditar = Diccionario.Traducir(19378) Then
            cmdGuardarDiseño.Visible = True
        End If
    End Sub

    'desplegables etiquetas
    'inicio impresoras---------------------------------------------------------------------------
    Private Sub MostrarPlantilla()
        ' Loads the template row matching _CodigoEtiqueta. Each stored flag is compared with 1 to
        ' set a toggle or a bold box, and the matching preview line is shown when a flag is on. If
        ' the query returned several rows, the last one read would decide every control.
        Group_datos.Visible = True
        Group_diseno.Visible = True
        Group_impresora.Visible = True
        panelImpresoras.Visible = True

        ' The filter is the dictionary prefix with the numeric code appended, for example code 42
        ' gives prefix followed by 42.
        Dim dr As DataTableReader = _BD.ConsultaBD_DataTableReader(Diccionario.Traducir(19397) & _CodigoEtiqueta)

        Dim columnaNegrita, columnaVerCodG, columnaVerNombreG, columnaVerCorte As String
        lb_codigoetiqueta.Text = _CodigoEtiqueta
        Do While dr.Read
            ' Assigning the name raises txt_nombreetiqueta_TextChanged, which sets the talla and
            ' color visibility for this database before those flags are read below.
            txt_nombreetiqueta.Text = dr.Item(Diccionario.Traducir(19474))
            ' The column value is stored as a String and compared with the number 1, so VB
            ' converts it to a number. A value of "1" counts as on, and anything that is not
            ' numeric throws.
            columnaVerCodG = dr.Item(Diccionario.Traducir(19503))
            'nombre
            If columnaVerCodG = 1 Then
                bt_on_nombre.Valor = True
                txtLinea_nombre.Visible = True
            Else
                bt_on_nombre.Valor = False
            End If
            columnaNegrita = dr.Item(Diccionario.Traducir(19516))
            'nombre negrita
            If columnaNegrita = 1 Then
                check_nombre_neg.Checked = True
            Else
                check_nombre_neg.Checked = False
            End If

            ' This variable is reused in turn for the talla, color and pvp flags. Only the column
            ' it is read from changes.
            columnaVerNombreG = dr.Item(Diccionario.Traducir(19545))
            'talla
            If columnaVerNombreG = 1 Then
                bt_on_talla.Valor = True
                txtLinea_talla.Visible = True
            Else
                bt_on_talla.Valor = False
            End If
            ' The cut flag is read twice: here it decides whether the distance box is shown and
            ' filled, and again near the end of the loop it sets the toggle.
            columnaVerCorte = dr.Item(Diccionario.Traducir(19556))
            If columnaVerCorte = 1 Then
                bt_on_corte.Valor = True
                lb_distanciaetiquetas.Visible = False
                txt_e.Visible = False
            Else
                bt_on_corte.Valor = False
                lb_distanciaetiquetas.Visible = True
                txt_e.Visible = True
                ' The distance is loaded here only when the cut is off. The later assignment in
                ' this loop overwrites it with the same column in every case.
                txt_e.Text = dr.Item(Diccionario.Traducir(19567))
            End If

            columnaNegrita = dr.Item(Diccionario.Traducir(19570))
            'talla negrita
            If columnaNegrita = 1 Then
                check_talla_neg.Checked = True
            Else
                check_talla_neg.Checked = False
            End If
            columnaVerNombreG = dr.Item(Diccionario.Traducir(19597))
            'color
            If columnaVerNombreG = 1 Then
                bt_on_color.Valor = True
                txtLinea_color.Visible = True
            Else
                bt_on_color.Valor = False
            End If

            columnaNegrita = dr.Item(Diccionario.Traducir(19608))
            'color negrita
            If columnaNegrita = 1 Then
                check_color_neg.Checked = True
            Else
                check_color_neg.Checked = False
            End If
            columnaVerNombreG = dr.Item(Diccionario.Traducir(19635))
            'pvp
            If columnaVerNombreG = 1 Then
                bt_on_pvp.Valor = True
                txtLinea_pvp.Visible = True
            Else
                bt_on_pvp.Valor = False
            End If
            columnaNegrita = dr.Item(Diccionario.Traducir(19642))
            'pvp negrita
            If columnaNegrita = 1 Then
                check_pvp_neg.Checked = True
            Else
                check_pvp_neg.Checked = False
            End If
            columnaVerCodG = dr.Item(Diccionario.Traducir(19665))
            'codigo de barras
            If columnaVerCodG = 1 Then
                bt_on_codigobarras.Valor = True
                txtCodBarras.Visible = True
            Else
                bt_on_codigobarras.Valor = False
            End If
            columnaNegrita = dr.Item(Diccionario.Traducir(19690))
            'codigo negrita
            If columnaNegrita = 1 Then
                check_codigo_neg.Checked = True
            Else
                check_codigo_neg.Checked = False
            End If

            'corte
            columnaVerCorte = dr.Item(Diccionario.Traducir(19556))
            ' Second read of the cut column. It gives the same result as the earlier read, so the
            ' toggle ends up matching the distance-box visibility.
            If columnaVerCorte = 1 Then
                bt_on_corte.Valor = True
            Else
                bt_on_corte.Valor = False
            End If
            ' The stored printer name is shown after a dictionary prefix. The update branch of
            ' GuardarDiseño reads this label text back as the printer name.
            lb_impresora.Text = Diccionario.Traducir(19731) & dr.Item(Diccionario.Traducir(19774))
            txt_e.Text = dr.Item(Diccionario.Traducir(19567))
            ' Templates with a null column count are treated as single-column, and the buttons are
            ' highlighted to match.
            If Not IsDBNull(dr.Item(Diccionario.Traducir(19793))) Then
                ColumnasEtiquetas = dr.Item(Diccionario.Traducir(19793))
                ' Any stored value other than 2 highlights the single-column button, but
                ' ColumnasEtiquetas keeps the stored number.
                If ColumnasEtiquetas = 2 Then
                    cmdDosColumnas.BackColor = Color.LightGreen
                    cmdUnaColumna.BackColor = _Colorear.ObtenercolorFondoBoton
                Else
                    cmdUnaColumna.BackColor = Color.LightGreen
                    cmdDosColumnas.BackColor = _Colorear.ObtenercolorFondoBoton
                End If
            Else
                ColumnasEtiquetas = 1
                cmdUnaColumna.BackColor = Color.LightGreen
                cmdDosColumnas.BackColor = _Colorear.ObtenercolorFondoBoton
            End If

        Loop
    End Sub


    'Ya estan formada las linea deshabilitados
    Private Sub Boton_No_Modificar()
        ' Locks every design control, the printer panel, the distance box and both column buttons,
        ' so a loaded template cannot change until cmd_modificar_Click calls Boton_Si_Modificar.
        bt_on_nombre.Enabled = False
        bt_on_talla.Enabled = False
        bt_on_color.Enabled = False
        bt_on_pvp.Enabled = False
        bt_on_codigobarras.Enabled = False
        bt_on_corte.Enabled = False
        check_nombre_neg.Enabled = False
        check_talla_neg.Enabled = False
        check_color_neg.Enabled = False
        check_pvp_neg.Enabled = False
        check_codigo_neg.Enabled = False
        panelImpresoras.Enabled = False
        txt_e.Enabled = False
        bt_on_corte.Enabled = False
        lb_distanciaetiquetas.Enabled = False
        cmdUnaColumna.Enabled = False
        cmdDosColumnas.Enabled = False
    End Sub
    ''' <summary>
    ''' Mirror of Boton_No_Modificar, enabling the same set of controls. It is called only after the
    ''' user presses the modify button.
    ''' </summary>
    Private Sub Boton_Si_Modificar()
        bt_on_nombre.Enabled = True
        bt_on_talla.Enabled = True
        bt_on_color.Enabled = True
        bt_on_pvp.Enabled = True
        bt_on_corte.Enabled = True
        bt_on_codigobarras.Enabled = True
        check_nombre_neg.Enabled = True
        check_talla_neg.Enabled = True
        check_color_neg.Enabled = True
        check_pvp_neg.Enabled = True
        check_codigo_neg.Enabled = True
        panelImpresoras.Enabled = True
        txt_e.Enabled = True
        bt_on_corte.Enabled = True
        lb_distanciaetiquetas.Enabled = True
        cmdUnaColumna.Enabled = True
        cmdDosColumnas.Enabled = True
    End Sub
    'Mostramos los que vamos a usar para crear su diseño
    'y los impresoras
    Private Sub Linea_nombre() Handles bt_on_nombre.CambiaValor
        'los cargamos en la plantilla---------------------
        If bt_on_nombre.Valor = True Then
            ' Turning the name line on shows its preview, bumps contador_veces, grows
            ' contador_nombre by the line height and reveals the printer panel. Turning it off
            ' only hides the preview, and the counters keep their values.
            txtLinea_nombre.Visible = True
            contador_veces += 1
            contador_nombre += txtLinea_nombre.Height
            Group_impresora.Visible = True
            panelImpresoras.Visible = True
        Else
            txtLinea_nombre.Visible = False
        End If
        If modoEditar = Diccionario.Traducir(19378) Then
            cmdGuardarDiseño.Visible = True
        End If
    End Sub


    Private Sub Linea_talla() Handles bt_on_talla.CambiaValor
        ' Talla and color share one preview row, so contador_nombre grows only if color is not
        ' already showing. For example, with a line height of 20, talla on moves it from 78 to 98,
        ' and color switched on afterwards leaves it at 98.
        If bt_on_talla.Valor = True Then
            txtLinea_talla.Visible = True
            contador_veces += 1
            If txtLinea_color.Visible = True Then

            Else
                contador_nombre += txtLinea_talla.Height
            End If
            Group_impresora.Visible = True
            panelImpresoras.Visible = True
        Else
            txtLinea_talla.Visible = False
        End If
        If modoEditar = Diccionario.Traducir(19378) Then
            cmdGuardarDiseño.Visible = True
        End If
    End Sub


    Private Sub Linea_color() Handles bt_on_color.CambiaValor
        ' Same shared-row rule as Linea_talla, using the talla line height, so switching on talla
        ' and color in either order adds one row height in total.
        If bt_on_color.Valor = True Then
            txtLinea_color.Visible = True
            contador_veces += 1
            If txtLinea_talla.Visible = True Then

            Else
                contador_nombre += txtLinea_talla.Height
            End If
            Group_impresora.Visible = True
            panelImpresoras.Visible = True
        Else
            txtLinea_color.Visible = False
        End If
        If modoEditar = Diccionario.Traducir(19378) Then
            cmdGuardarDiseño.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' The barcode line counts in contador_veces but does not change contador_nombre.
    ''' </summary>
    Private Sub Linea_cod_barra() Handles bt_on_codigobarras.CambiaValor
        If bt_on_codigobarras.Valor = True Then
            txtCodBarras.Visible = True
            contador_veces += 1
            Group_impresora.Visible = True
            panelImpresoras.Visible = True
        Else
            txtCodBarras.Visible = False
        End If
        If modoEditar = Diccionario.Traducir(19378) Then
            cmdGuardarDiseño.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' The pvp line follows the barcode pattern: it shows its preview, counts in contador_veces and
    ''' leaves contador_nombre alone.
    ''' </summary>
    Private Sub Linea_pvp() Handles bt_on_pvp.CambiaValor
        If bt_on_pvp.Valor = True Then
            txtLinea_pvp.Visible = True
            contador_veces += 1
            Group_impresora.Visible = True
            panelImpresoras.Visible = True
        Else
            txtLinea_pvp.Visible = False
        End If
        If modoEditar = Diccionario.Traducir(19378) Then
            cmdGuardarDiseño.Visible = True
        End If
    End Sub
    '	--------------------------------------------------------
    '	-----------------------------------------------------------
    Private Sub check_nombre_neg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles check_nombre_neg.CheckedChanged
        'NEGRITA---------------------------
        If check_nombre_neg.Checked = True Then
            ' New Font(font, style) keeps the family and size and replaces the whole style, so
            ' unchecking sets Regular and does not just remove Bold.
            txtLinea_nombre.Font = New Font(txtLinea_nombre.Font, FontStyle.Bold)
        Else
            txtLinea_nombre.Font = New Font(txtLinea_nombre.Font, FontStyle.Regular)
        End If
    End Sub

    ''' <summary>
    ''' Centering only changes the preview alignment. The centering flags are written only when a
    ''' new template is inserted, and MostrarPlantilla does not read them back.
    ''' </summary>
    Private Sub check_nombre_cen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles check_nombre_cen.CheckedChanged
        'CENTRADO horizontal
        If check_nombre_cen.Checked = True Then
            txtLinea_nombre.TextAlign = HorizontalAlignment.Center
        Else
            txtLinea_nombre.TextAlign = HorizontalAlignment.Left
        End If
    End Sub

    Private Sub check_talla_neg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles check_talla_neg.CheckedChanged
        If check_talla_neg.Checked = True Then
            txtLinea_talla.Font = New Font(txtLinea_talla.Font, FontStyle.Bold)
        Else
            txtLinea_talla.Font = New Font(txtLinea_talla.Font, FontStyle.Regular)
        End If
    End Sub

    Private Sub check_color_neg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles check_color_neg.CheckedChanged
        If check_color_neg.Checked = True Then
            txtLinea_color.Font = New Font(txtLinea_color.Font, FontStyle.Bold)
        Else
            txtLinea_color.Font = New Font(txtLinea_color.Font, FontStyle.Regular)
        End If
    End Sub

    Private Sub check_pvp_neg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles check_pvp_neg.CheckedChanged
        If check_pvp_neg.Checked = True Then
            txtLinea_pvp.Font = New Font(txtLinea_pvp.Font, FontStyle.Bold)
        Else
            txtLinea_pvp.Font = New Font(txtLinea_pvp.Font, FontStyle.Regular)
        End If
    End Sub

    Private Sub check_codigo_neg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles check_codigo_neg.CheckedChanged
        If check_codigo_neg.Checked = True Then
            txtCodBarras.Font = New Font(txtCodBarras.Font, FontStyle.Bold)
        Else
            txtCodBarras.Font = New Font(txtCodBarras.Font, FontStyle.Regular)
        End If
    End Sub
    '--------------------------------------------------
    'Alineado centrado
    Private Sub check_talla_cen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles check_talla_cen.CheckedChanged
        'CENTRADO horizontal
        If check_talla_cen.Checked = True Then
            txtLinea_talla.TextAlign = HorizontalAlignment.Center
        Else
            txtLinea_talla.TextAlign = HorizontalAlignment.Left
        End If
    End Sub

    Private Sub check_color_cen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles check_color_cen.CheckedChanged
        'CENTRADO horizontal
        If check_color_cen.Checked = True Then
            txtLinea_color.TextAlign = HorizontalAlignment.Center
        Else
            txtLinea_color.TextAlign = HorizontalAlignment.Left
        End If
    End Sub


    Private Sub check_pvp_cen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles check_pvp_cen.CheckedChanged
        'CENTRADO horizontal
        If check_pvp_cen.Checked = True Then
            txtLinea_pvp.TextAlign = HorizontalAlignment.Center
        Else
            txtLinea_pvp.TextAlign = HorizontalAlignment.Left
        End If
    End Sub
    '-------------------------------------------------------------------------------------------------------
    'linea de corte
    Private Sub Linea_corte() Handles bt_on_corte.CambiaValor
        ' With the cut line on, no gap between labels is needed, so the distance box and its label
        ' are hidden. Turning the cut off shows them again.
        If bt_on_corte.Valor = True Then
            txt_e.Visible = False
            lb_distanciaetiquetas.Visible = False
            contador_veces += 1
            Group_impresora.Visible = True
            panelImpresoras.Visible = True
        Else
            lb_distanciaetiquetas.Visible = True
            txt_e.Visible = True
        End If
        If modoEditar = Diccionario.Traducir(19378) Then
            cmdGuardarDiseño.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Unlocks the controls and switches modoEditar to edit mode. From then on the change handlers
    ''' offer saving and GuardarDiseño takes the update branch.
    ''' </summary>
    Private Sub cmd_modificar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_modificar.Click
        Boton_Si_Modificar()
        cmd_modificar.Visible = False
        cmdGuardarDiseño.Visible = True
        modoEditar = Diccionario.Traducir(19378) 'modificar
    End Sub
    ''' <summary>
    ''' Any change to the distance offers saving, but only once edit mode is on.
    ''' </summary>
    Private Sub txt_e_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_e.TextChanged
        If modoEditar = Diccionario.Traducir(19378) Then
            cmdGuardarDiseño.Visible = True
        End If
    End Sub
    Private Sub cmdGuardarDiseño_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGuardarDiseño.Click
        ' An empty name stops the save and returns focus to the name box. Nothing is written.
        If txt_nombreetiqueta.Text.Length = 0 Then
            MsgBox(Diccionario.Traducir(19808), MsgBoxStyle.OkOnly)
            txt_nombreetiqueta.Focus()
        Else
            ' On a form shown with ShowDialog, setting DialogResult closes the form once this
            ' handler returns.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            GuardarDiseño()
            cmd_modificar.Visible = True
            ' Clearing the name fires txt_nombreetiqueta_TextChanged after GuardarDiseño has
            ' hidden the save button. In edit mode that handler makes the button visible again.
            txt_nombreetiqueta.Text = ""
        End If
    End Sub

    '---------------------------------------------------------------
    'Guardamos el diseño de la etiqueta en la BD
    'si es nueva la insertamos, si no la modificamos
    '-----------------------------------------------------------
    Private Sub GuardarDiseño()
        ' In new mode it reserves the next image id and inserts a full template row through a
        ' DataAdapter. In edit mode it builds a list of name-value pairs and passes it to
        ' Update_BD_Local, filtered by the code shown in lb_codigoetiqueta.
        Dim cabeceraImprimir As String = ""
        Dim ultimoIdImagen As Integer
        Dim consulta As String

        Dim strsLineaNombre As String
        Dim strsNombreNeg As String
        Dim strsLineaTalla As String
        Dim strsTallaNeg As String
        Dim strsLineaColor As String
        Dim strsColorNeg As String
        Dim strsLineaPvp As String
        Dim strsCorte As String
        Dim strsPvpNeg As String
        Dim strsLineaCodigo As String
        Dim strsCodigoNeg As String
        '----------------------
        Dim ColumnaCodG As Integer = Nothing
        ' Integer variables initialised to Nothing hold 0. These column positions are never
        ' reassigned, so the update writes 0 for each of them.
        Dim ColumnaNombreG As Integer = Nothing
        Dim ColumnaTalla As Integer = Nothing
        Dim ColumnaColor As Integer = Nothing
        Dim ColumnaPvp As Integer = Nothing
        Dim ColumnaCorte As Integer = Nothing
        Dim ColumnaImagen As Integer = Nothing
        Dim x, y, linea_codigo_bar, linea_nombre As Integer

        'consultamos el ultimo idImagen de la BD para aumentarlo en 1
        consulta = Diccionario.Traducir(19849)

        ' Reads the highest stored id. No row or a null value gives 0, so the first template gets
        ' id 1; a last id of 41 gives 42.
        Dim dr3 As DataTableReader = _BD.ConsultaBD_DataTableReader(consulta)
        If dr3.Read Then
            ultimoIdImagen = IIf(IsDBNull(dr3.Item(Diccionario.Traducir(19970))), 0, dr3.Item(Diccionario.Traducir(19970)))
        Else
            ultimoIdImagen = 0
        End If
        ' The Integer sum is converted implicitly to a String and written into the id column.
        Dim idNuevo As String = ultimoIdImagen + 1

        If modoEditar = Diccionario.Traducir(19995) Then 'nuevo
            'Añadimos los valores de condicion para guardar
            Dim DS As New DataTable
            ' The command builder derives the INSERT from this adapter's select. Fill brings in
            ' the table's columns so NewRow has every field the assignments below expect.
            Dim DA As New OleDb.OleDbDataAdapter(Diccionario.Traducir(20010), _BD._Conexion)
            Dim objcmdbuilEtiqueta As New OleDb.OleDbCommandBuilder(DA)

            ' Passing True makes the generated command name its parameters after the columns.
            DA.InsertCommand = objcmdbuilEtiqueta.GetInsertCommand(True)
            DA.Fill(DS)
            Dim NewFila As DataRow = DS.NewRow

            'Dices el campo que quieres hacer insert
            NewFila.Item(Diccionario.Traducir(20057)) = idNuevo
            ' A repeat of the caller's name check. If the name were empty here, the name column
            ' would be left unset and the row would still be added.
            If txt_nombreetiqueta.Text = "" Then
                MsgBox(Diccionario.Traducir(19808), MsgBoxStyle.OkOnly) 'introducir un nombre de diseño
            Else
                ' Both IIf branches are the same text, so the name is always copied from the text
                ' box.
                NewFila.Item(Diccionario.Traducir(19474)) = IIf(IsDBNull(txt_nombreetiqueta.Text), txt_nombreetiqueta.Text, txt_nombreetiqueta.Text)
            End If
            ' These flags are compared with a Boolean parsed from a dictionary entry, while the
            ' other toggles below are compared with True directly.
            If bt_on_nombre.Valor = CBool(Diccionario.Traducir(5360)) Then
                NewFila.Item(Diccionario.Traducir(19503)) = Diccionario.Traducir(4389)
            Else
                NewFila.Item(Diccionario.Traducir(19503)) = Diccionario.Traducir(3437)
            End If
            If bt_on_corte.Valor = CBool(Diccionario.Traducir(5360)) Then
                NewFila.Item(Diccionario.Traducir(19556)) = Diccionario.Traducir(4389) 'corte
            Else
                NewFila.Item(Diccionario.Traducir(19556)) = Diccionario.Traducir(3437) 'corte
            End If


            If check_nombre_neg.Checked = True Then
                NewFila.Item(Diccionario.Traducir(19516)) = Diccionario.Traducir(4389)
            Else
                NewFila.Item(Diccionario.Traducir(19516)) = Diccionario.Traducir(3437)
            End If
            If check_nombre_cen.Checked = True Then
                NewFila.Item(Diccionario.Traducir(20070)) = Diccionario.Traducir(4389)
            Else
                NewFila.Item(Diccionario.Traducir(20070)) = Diccionario.Traducir(3437)
            End If
            If bt_on_talla.Valor = True Then
                NewFila.Item(Diccionario.Traducir(19545)) = Diccionario.Traducir(4389) 'TALLA
            Else
                NewFila.Item(Diccionario.Traducir(19545)) = Diccionario.Traducir(3437) 'talla vacio
            End If
            If check_talla_neg.Checked = True Then
                NewFila.Item(Diccionario.Traducir(19570)) = Diccionario.Traducir(4389) 'TALLA
            Else
                NewFila.Item(Diccionario.Traducir(19570)) = Diccionario.Traducir(3437) 'talla vacio
            End If
            If check_talla_cen.Checked = True Then
                NewFila.Item(Diccionario.Traducir(20101)) = Diccionario.Traducir(4389) 'TALLA
            Else
                NewFila.Item(Diccionario.Traducir(20101)) = Diccionario.Traducir(3437) 'talla vacio
            End If
            If bt_on_color.Valor = True Then
                NewFila.Item(Diccionario.Traducir(19597)) = Diccionario.Traducir(4389) 'COLOR
            Else
                NewFila.Item(Diccionario.Traducir(19597)) = Diccionario.Traducir(3437) 'color vacio
            End If
            If check_color_neg.Checked = True Then
                NewFila.Item(Diccionario.Traducir(19608)) = Diccionario.Traducir(4389) 'COLOR
            Else
                NewFila.Item(Diccionario.Traducir(19608)) = Diccionario.Traducir(3437) 'color
            End If
            If check_color_cen.Checked = True Then
                NewFila.Item(Diccionario.Traducir(20130)) = Diccionario.Traducir(4389) 'COLOR
            Else
                NewFila.Item(Diccionario.Traducir(20130)) = Diccionario.Traducir(3437) 'color
            End If
            If bt_on_pvp.Valor = True Then
                NewFila.Item(Diccionario.Traducir(19635)) = Diccionario.Traducir(4389) 'PVP
            Else
                NewFila.Item(Diccionario.Traducir(19635)) = Diccionario.Traducir(3437)
            End If
            If check_pvp_neg.Checked = True Then
                NewFila.Item(Diccionario.Traducir(19642)) = Diccionario.Traducir(4389) 'PVP
            Else
                NewFila.Item(Diccionario.Traducir(19642)) = Diccionario.Traducir(3437) 'pvp
            End If

            If check_pvp_cen.Checked = True Then
                NewFila.Item(Diccionario.Traducir(20159)) = Diccionario.Traducir(4389) 'PVP
            Else
                NewFila.Item(Diccionario.Traducir(20159)) = Diccionario.Traducir(3437) 'pvp
            End If
            If bt_on_codigobarras.Valor = True Then
                NewFila.Item(Diccionario.Traducir(19665)) = Diccionario.Traducir(4389) 'codigoBarra
            Else
                NewFila.Item(Diccionario.Traducir(19665)) = Diccionario.Traducir(3437) 'codigoBarra
            End If
            If check_codigo_neg.Checked = True Then
                NewFila.Item(Diccionario.Traducir(19690)) = Diccionario.Traducir(4389) 'codigoBarra
            Else
                NewFila.Item(Diccionario.Traducir(19690)) = Diccionario.Traducir(3437) 'codigoBarra
            End If
            If check_codigo_cen.Checked = True Then
                NewFila.Item(Diccionario.Traducir(20184)) = Diccionario.Traducir(4389) 'codigoBarra
            Else
                NewFila.Item(Diccionario.Traducir(20184)) = Diccionario.Traducir(3437) 'codigoBarra
            End If
            ' These four columns are always written with the same value as an off flag.
            NewFila.Item(Diccionario.Traducir(20227)) = Diccionario.Traducir(3437)
            NewFila.Item(Diccionario.Traducir(20230)) = Diccionario.Traducir(3437)
            NewFila.Item(Diccionario.Traducir(20233)) = Diccionario.Traducir(3437)
            NewFila.Item(Diccionario.Traducir(20236)) = Diccionario.Traducir(3437)
            ' Val always returns a number, so the parsed distance is what is stored. For example,
            ' "12mm" stores 12 and "abc" stores 0.
            NewFila.Item(Diccionario.Traducir(19567)) = IIf(IsDBNull(Val(txt_e.Text)), Diccionario.Traducir(3437), Val(txt_e.Text)) 'distanciaLineas
            NewFila.Item(Diccionario.Traducir(20239)) = Diccionario.Traducir(3437)
            NewFila.Item(Diccionario.Traducir(20242)) = Diccionario.Traducir(4389)

            ' Stores the current column choice, which is 1 or 2 from the column buttons.
            NewFila.Item(Diccionario.Traducir(19793)) = ColumnasEtiquetas 'una y dos columnas
            'los valores vacios
            NewFila.Item(Diccionario.Traducir(20253)) = Diccionario.Traducir(20278)
            NewFila.Item(Diccionario.Traducir(20283)) = Diccionario.Traducir(20310)
            NewFila.Item(Diccionario.Traducir(20315)) = Diccionario.Traducir(20278)
            NewFila.Item(Diccionario.Traducir(20334)) = Diccionario.Traducir(20310)

            ' The printer name is the one last picked with BotonSeleccionado_Click on this form.
            NewFila.Item(Diccionario.Traducir(19774)) = IIf(IsDBNull(nombre_impresora), "", nombre_impresora)
            ' Today's date in the current culture's short date format.
            NewFila.Item(Diccionario.Traducir(20355)) = Today.ToShortDateString
            NewFila.Item(Diccionario.Traducir(20366)) = Diccionario.Traducir(4383)
            DS.Rows.Add(NewFila)
            ' Sends only the added row through the generated insert command. The adapter, builder
            ' and table are disposed straight after.
            DA.Update(DS)
            DS.Dispose()
            objcmdbuilEtiqueta.Dispose()
            DA.Dispose()
            _BD.GrabacionBD(Diccionario.Traducir(20393))
            ' Shows the new id, so a later switch to edit mode updates this new row, because the
            ' update filter is built from this label.
            lb_codigoetiqueta.Text = idNuevo 'la plantilla nueva se modifica por su codigo
            cmdGuardarDiseño.Visible = False
        ElseIf modoEditar = Diccionario.Traducir(19378) Then 'modificar
            ' Edit branch: each toggle and bold box becomes one of two dictionary values, the same
            ' pair the insert branch writes.
            If bt_on_nombre.Valor = CBool(Diccionario.Traducir(5360)) Then
                strsLineaNombre = Diccionario.Traducir(4389)
            Else
                strsLineaNombre = Diccionario.Traducir(3437)
            End If
            If check_nombre_neg.Checked = True Then
                strsNombreNeg = Diccionario.Traducir(4389)
            Else
                strsNombreNeg = Diccionario.Traducir(3437)
            End If
            If bt_on_talla.Valor = True Then
                strsLineaTalla = Diccionario.Traducir(4389)
            Else
                strsLineaTalla = Diccionario.Traducir(3437)
            End If
            If check_talla_neg.Checked = True Then
                strsTallaNeg = Diccionario.Traducir(4389)
            Else
                strsTallaNeg = Diccionario.Traducir(3437)
            End If
            If bt_on_color.Valor = True Then
                strsLineaColor = Diccionario.Traducir(4389)
            Else
                strsLineaColor = Diccionario.Traducir(3437)
            End If
            If check_color_neg.Checked = True Then
                strsColorNeg = Diccionario.Traducir(4389)
            Else
                strsColorNeg = Diccionario.Traducir(3437)
            End If
            If bt_on_pvp.Valor = True Then
                strsLineaPvp = Diccionario.Traducir(4389)
            Else
                strsLineaPvp = Diccionario.Traducir(3437)
            End If
            If bt_on_corte.Valor = True Then
                strsCorte = Diccionario.Traducir(4389)
            Else
                strsCorte = Diccionario.Traducir(3437)
            End If
            If check_pvp_neg.Checked = True Then
                strsPvpNeg = Diccionario.Traducir(4389)
            Else
                strsPvpNeg = Diccionario.Traducir(3437)
            End If
            If bt_on_codigobarras.Valor = True Then
                strsLineaCodigo = Diccionario.Traducir(4389)
            Else
                strsLineaCodigo = Diccionario.Traducir(3437)
            End If
            If check_codigo_neg.Checked = True Then
                strsCodigoNeg = Diccionario.Traducir(4389)
            Else
                strsCodigoNeg = Diccionario.Traducir(3437)
            End If
            ' Dictionary strings converted implicitly to Integer. They match the values the insert
            ' branch stores for the same position fields.
            x = Diccionario.Traducir(20278)
            y = Diccionario.Traducir(20310)
            linea_codigo_bar = Diccionario.Traducir(20278)
            linea_nombre = Diccionario.Traducir(20310)

            ' Taken from the label text, so the saved printer value is whatever lb_impresora
            ' currently shows, prefix included.
            nombre_impresora = lb_impresora.Text
            Dim constante As String = Diccionario.Traducir(4383) ' constante

            ' Each field is written as a dictionary prefix, then the value, then the separator at
            ' index 5522. The whole string is one chained list of pairs handed to Update_BD_Local.
            cabeceraImprimir = Diccionario.Traducir(20436) & txt_nombreetiqueta.Text & Diccionario.Traducir(5522)
            cabeceraImprimir += Diccionario.Traducir(20467) & strsLineaNombre & Diccionario.Traducir(5522)
            cabeceraImprimir += Diccionario.Traducir(20482) & strsNombreNeg & Diccionario.Traducir(5522)
            cabeceraImprimir += Diccionario.Traducir(20513) & strsLineaTalla & Diccionario.Traducir(5522)
            cabeceraImprimir += Diccionario.Traducir(20526) & strsTallaNeg & Diccionario.Traducir(5522)
            cabeceraImprimir += Diccionario.Traducir(20555) & strsLineaColor & Diccionario.Traducir(5522)
            cabeceraImprimir += Diccionario.Traducir(20568) & strsColorNeg & Diccionario.Traducir(5522)
            cabeceraImprimir += Diccionario.Traducir(20597) & strsLineaPvp & Diccionario.Traducir(5522)
            cabeceraImprimir += Diccionario.Traducir(20606) & strsPvpNeg & Diccionario.Traducir(5522)
            cabeceraImprimir += Diccionario.Traducir(20631) & strsLineaCodigo & Diccionario.Traducir(5522)
            cabeceraImprimir += Diccionario.Traducir(20658) & strsCodigoNeg & Diccionario.Traducir(5522)
            cabeceraImprimir += Diccionario.Traducir(20701) & ColumnaCodG & Diccionario.Traducir(5522)
            cabeceraImprimir += Diccionario.Traducir(20706) & ColumnaNombreG & Diccionario.Traducir(5522)
            cabeceraImprimir += Diccionario.Traducir(20711) & ColumnaTalla & Diccionario.Traducir(5522)
            cabeceraImprimir += Diccionario.Traducir(20716) & ColumnaColor & Diccionario.Traducir(5522)
            cabeceraImprimir += Diccionario.Traducir(20721) & ColumnaPvp & Diccionario.Traducir(5522)
            cabeceraImprimir += Diccionario.Traducir(20726) & ColumnaCorte & Diccionario.Traducir(5522)
            cabeceraImprimir += Diccionario.Traducir(20731) & ColumnaImagen & Diccionario.Traducir(5522)
            ' Saves the current column choice, so switching between one and two columns in edit
            ' mode persists.
            cabeceraImprimir += Diccionario.Traducir(20744) & ColumnasEtiquetas & Diccionario.Traducir(5522)
            cabeceraImprimir += Diccionario.Traducir(20761) & x & Diccionario.Traducir(5522)
            cabeceraImprimir += Diccionario.Traducir(20788) & y & Diccionario.Traducir(5522)
            cabeceraImprimir += Diccionario.Traducir(20817) & linea_codigo_bar & Diccionario.Traducir(5522)
            cabeceraImprimir += Diccionario.Traducir(20838) & linea_nombre & Diccionario.Traducir(5522)
            cabeceraImprimir += Diccionario.Traducir(20861) & constante & Diccionario.Traducir(5522)
            'Corte
            cabeceraImprimir += Diccionario.Traducir(20890) & strsCorte & Diccionario.Traducir(5522)
            ' The filter wraps Val of the shown code. For example, a label of "42" filters on 42,
            ' and a non-numeric label gives 0.
            _BD.Update_BD_Local(Diccionario.Traducir(20903), cabeceraImprimir, "", False, Diccionario.Traducir(20922) & Val(lb_codigoetiqueta.Text) & Diccionario.Traducir(2888), False, "", "", "", -1)
        End If
        ' Both branches finish with the save button hidden and the modify button shown.
        cmdGuardarDiseño.Visible = False
        cmd_modificar.Visible = True
    End Sub
    'El valor de la lista se ponen todas las impresoras disponibles
    '
    Private Sub ImpresorasDisponibles()
        ' Builds one ObjetoPanel button per installed printer, each colored by its index Mod 4 and
        ' carrying an ImpresorasSelecionadas value. The whole list is then handed to
        ' panelImpresoras in one call. With six printers the color indexes run 0, 1, 2, 3, 0, 1.
        Dim contador As Integer = 0
        Dim variosArticulos As New List(Of Object)
        For Each Impresoras As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            'buscamos las impresoras disponibles y utilizamos una objeto para mostrarla
            objpanel_Imp = New ObjetoPanel
            Dim numero As Integer = contador Mod 4
            objpanel_Imp.ColorBoton = obtenerColor(numero)
            objpanel_Imp.AlineacionTextoLabel = ContentAlignment.MiddleCenter
            objpanel_Imp.ColorLetraLabel = lblTitulo.ForeColor
            objpanel_Imp.VisibleLabel = False
            objpanel_Imp.MostrarImagen = False
            objpanel_Imp.TextoBoton = Impresoras.ToString
            objpanel_Imp.FuenteTextoBoton = New Font(Diccionario.Traducir(20941), 9, FontStyle.Bold)
            objpanel_Imp.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            objpanel_Imp.ColorMarcoBoton = _Colorear.ObtenerColor_MarcoBoton
            ' Pairs the stored barcode value from CargarDatosIniciales with the printer name.
            ' BotonSeleccionado_Click later reads the name back.
            Dim impresora_mostrar As New ImpresorasSelecionadas(codigo_barra, Impresoras.ToString)
            objpanel_Imp.Valor = impresora_mostrar
            AddHandler objpanel_Imp.ClickBoton, AddressOf BotonSeleccionado_Click
            variosArticulos.Add(objpanel_Imp)
            contador += 1
        Next
        panelImpresoras.MostrarLista(variosArticulos)
    End Sub
    ''' <summary>
    ''' elemento is the clicked ObjetoPanel. Its Valor holds the ImpresorasSelecionadas built in
    ''' ImpresorasDisponibles, from which the printer name goes to the label and to
    ''' nombre_impresora.
    ''' </summary>
    Private Sub BotonSeleccionado_Click(ByVal sender As System.Object, ByVal elemento As Object)
        Dim objpanelSeleccionado As ObjetoPanel
        'leer el objeto cargado en el objetopanel creado anteriormente
        objpanelSeleccionado = CType(elemento, ObjetoPanel) 'Convertir el objeto a ObjetoPanel
        Dim impresora_seleccionada As ImpresorasSelecionadas = objpanelSeleccionado.Valor 'leemos el valor cargado en el objeto
        'Mandamos la impresora selecionada
        lb_impresora.Text = Diccionario.Traducir(20956) & impresora_seleccionada.NombreImpresora
        nombre_impresora = impresora_seleccionada.NombreImpresora
        ' Picking a printer shows the save button in either mode, so a new template can be saved
        ' once a printer is chosen.
        cmdGuardarDiseño.Visible = True
        If modoEditar = Diccionario.Traducir(19378) Then
            cmdGuardarDiseño.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Its callers pass contador Mod 4, which is 0 to 3 for a counter that starts at 0, and every
    ''' case returns the focus color. Any other value reaches the end of the function and returns
    ''' the default Color.
    ''' </summary>
    Private Function obtenerColor(ByVal numero As Object) As Color
        Select Case numero
            Case 0
                Return _Colorear.ObtenerColor_Foco
            Case 1
                Return _Colorear.ObtenerColor_Foco
            Case 2
                Return _Colorear.ObtenerColor_Foco
            Case 3
                Return _Colorear.ObtenerColor_Foco
            Case Else
        End Select
    End Function
    ''' <summary>
    ''' Splits the sequence on the dictionary separator and takes up to five parts. Each part goes
    ''' through Val and then Chr, and the resulting characters are sent raw to the printer. Missing
    ''' parts stay empty and Val("") is 0, so parts "10" and "20" send Chr(10), Chr(20) and then
    ''' three Chr(0).
    ''' </summary>
    Public Sub CortarTicket(ByVal impresora As String, ByVal secuencia As String, ByVal puerto As String)
        Dim a1, a2, a3, a4, a5 As String
        a1 = ""
        a2 = ""
        a3 = ""
        a4 = ""
        a5 = ""

        If UBound(Split(secuencia, Diccionario.Traducir(5522))) >= 0 Then a1 = Split(secuencia, Diccionario.Traducir(5522))(0)
        If UBound(Split(secuencia, Diccionario.Traducir(5522))) >= 1 Then a2 = Split(secuencia, Diccionario.Traducir(5522))(1)
        If UBound(Split(secuencia, Diccionario.Traducir(5522))) >= 2 Then a3 = Split(secuencia, Diccionario.Traducir(5522))(2)
        If UBound(Split(secuencia, Diccionario.Traducir(5522))) >= 3 Then a4 = Split(secuencia, Diccionario.Traducir(5522))(3)
        If UBound(Split(secuencia, Diccionario.Traducir(5522))) >= 4 Then a5 = Split(secuencia, Diccionario.Traducir(5522))(4)
        RawPrinterHelper.SendStringToPrinter(impresora, Chr(Val(a1)) & Chr(Val(a2)) & Chr(Val(a3)) & Chr(Val(a4)) & Chr(Val(a5)))
    End Sub

    ''' <summary>
    ''' Sends a sample print to the chosen printer. PrintDocument.Print raises PrintPage, which goes
    ''' to the one-column or two-column drawer depending on ColumnasEtiquetas, and any exception
    ''' ends in a message box instead of escaping.
    ''' </summary>
    Private Sub cmdImprimirCodBarras_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim pdd As New PrintDocument
            pdd.PrinterSettings.PrinterName = nombre_impresora
            If ColumnasEtiquetas = 1 Then
                AddHandler pdd.PrintPage, AddressOf imprimirCodigoBarraUnaColumna
            Else
                AddHandler pdd.PrintPage, AddressOf imprimirCodigoBarraDobleColumna
            End If
            pdd.Print()
        Catch ex As Exception
            MsgBox(Diccionario.Traducir(20999))
        End Try
    End Sub
    ''' <summary>
    ''' Draws the same sample label twice side by side. The second copy starts at half the paper
    ''' width, which is in hundredths of an inch, the default unit for printer graphics. The texts
    ''' are fixed dictionary samples, not article data.
    ''' </summary>
    Private Sub imprimirCodigoBarraDobleColumna(sender As Object, e As Printing.PrintPageEventArgs)
        Dim printFonte As New System.Drawing.Font(Diccionario.Traducir(21090), 9, FontStyle.Regular)
        Dim printFonteb As New System.Drawing.Font(Diccionario.Traducir(21090), 9, FontStyle.Bold)
        Dim fontCB As New System.Drawing.Font(Diccionario.Traducir(21105), 20, FontStyle.Regular)
        Dim fontCBBold As New System.Drawing.Font(Diccionario.Traducir(21105), 20, FontStyle.Bold)
        Dim left As Single = 5
        Dim top As Single = 0
        Dim contPrint As Integer = 1

        Dim CodBarras As String = Diccionario.Traducir(21130)
        Dim Nombre As String = Diccionario.Traducir(21157)
        Dim Pvp As String = Diccionario.Traducir(21184)
        Dim Talla As String = Diccionario.Traducir(8739)
        Dim Color As String = Diccionario.Traducir(21211)
        ' Pass 1 draws at left 0, and pass 2 draws at half the width. For example, with a paper
        ' width of 400, the second copy starts at 200.
        For contPrint = 1 To 2
            ' Each copy restarts 5 units from the top. Each drawn line then moves top down by its
            ' measured height.
            top = 5
            If contPrint Mod 2 = 0 Then
                left = e.PageSettings.PaperSize.Width / 2
            Else
                left = 0
            End If
            If bt_on_nombre.Valor = True Then
                e.Graphics.DrawString(Nombre, printFonte, System.Drawing.Brushes.Black, left, top)
                top += e.Graphics.MeasureString(Nombre, printFonte).Height
            End If
            If bt_on_pvp.Valor = True Then
                e.Graphics.DrawString(Pvp, printFonte, System.Drawing.Brushes.Black, left, top)
                top += e.Graphics.MeasureString(Pvp, printFonte).Height
            End If
            If bt_on_codigobarras.Valor = True Then
                e.Graphics.DrawString(CodBarras, fontCB, System.Drawing.Brushes.Black, left, top)
                top += e.Graphics.MeasureString(CodBarras, fontCB).Height
            End If
            ' Talla and color share the last row, so top is not advanced after talla.
            If bt_on_talla.Valor = True Then
                e.Graphics.DrawString(Talla, printFonte, System.Drawing.Brushes.Black, left, top)
            End If
            If bt_on_color.Valor = True Then
                ' Color is placed after the measured width of the talla text plus 5, keeping both
                ' on one row.
                left += e.Graphics.MeasureString(Talla, printFonte).Width
                e.Graphics.DrawString(Color, printFonte, System.Drawing.Brushes.Black, left + 5, top)
            End If
            left = 0
        Next
    End Sub
    ''' <summary>
    ''' Single-column version of the sample print. It uses larger fonts, 12 point for text and 24
    ''' point for the barcode, and draws one copy from left 0.
    ''' </summary>
    Private Sub imprimirCodigoBarraUnaColumna(sender As Object, e As Printing.PrintPageEventArgs)
        Dim printFonte As New System.Drawing.Font(Diccionario.Traducir(21090), 12, FontStyle.Regular)
        Dim printFonteb As New System.Drawing.Font(Diccionario.Traducir(21090), 12, FontStyle.Bold)
        Dim fontCB As New System.Drawing.Font(Diccionario.Traducir(21105), 24, FontStyle.Regular)
        Dim fontCBBold As New System.Drawing.Font(Diccionario.Traducir(21105), 24, FontStyle.Bold)
        Dim left As Single = 5
        Dim top As Single = 0
        Dim contPrint As Integer = 1

        Dim CodBarras As String = Diccionario.Traducir(21130)
        Dim Nombre As String = Diccionario.Traducir(21157)
        Dim Pvp As String = Diccionario.Traducir(21184)
        Dim Talla As String = Diccionario.Traducir(8739)
        Dim Color As String = Diccionario.Traducir(21211)
        ' The same top-down layout as the two-column drawer: each enabled line moves top by its
        ' measured height, and talla and color share the last row.
        top = 5
        left = 0
        If bt_on_nombre.Valor = True Then
            e.Graphics.DrawString(Nombre, printFonte, System.Drawing.Brushes.Black, left, top)
            top += e.Graphics.MeasureString(Nombre, printFonte).Height
        End If
        If bt_on_pvp.Valor = True Then
            e.Graphics.DrawString(Pvp, printFonte, System.Drawing.Brushes.Black, left, top)
            top += e.Graphics.MeasureString(Pvp, printFonte).Height
        End If
        If bt_on_codigobarras.Valor = True Then
            e.Graphics.DrawString(CodBarras, fontCB, System.Drawing.Brushes.Black, left, top)
            top += e.Graphics.MeasureString(CodBarras, fontCB).Height
        End If
        If bt_on_talla.Valor = True Then
            e.Graphics.DrawString(Talla, printFonte, System.Drawing.Brushes.Black, left, top)
        End If
        If bt_on_color.Valor = True Then
            left += e.Graphics.MeasureString(Talla, printFonte).Width
            e.Graphics.DrawString(Color, printFonte, System.Drawing.Brushes.Black, left + 5, top)
        End If
        left = 0
    End Sub
    ''' <summary>
    ''' The controls already exist from the constructor, so Load only fills them.
    ''' </summary>
    Private Sub frmDiseñoEtiqueta_Load(sender As Object, e As EventArgs) Handles Me.Load
        CargarDatosIniciales()
    End Sub

    ''' <summary>
    ''' Sets one column and swaps the highlight. The choice is saved only when GuardarDiseño runs.
    ''' </summary>
    Private Sub cmdUnaColumna_Click(sender As Object, e As EventArgs) Handles cmdUnaColumna.Click
        ColumnasEtiquetas = 1
        cmdDosColumnas.BackColor = _Colorear.ObtenercolorFondoBoton
        cmdUnaColumna.BackColor = Color.LightGreen
    End Sub

    ''' <summary>
    ''' Sets two columns, which sends the next sample print to imprimirCodigoBarraDobleColumna, and
    ''' highlights this button.
    ''' </summary>
    Private Sub cmdDosColumnas_Click(sender As Object, e As EventArgs) Handles cmdDosColumnas.Click
        ColumnasEtiquetas = 2
        cmdUnaColumna.BackColor = _Colorear.ObtenercolorFondoBoton
        cmdDosColumnas.BackColor = Color.LightGreen
    End Sub
    ''' <summary>
    ''' Builds the controls, colors them with a Colorear keyed by the assembly name and the form's
    ''' type name, resizes the form to the primary screen's working area, records the resulting size
    ''' and reads the modify restriction. It must run before anything touches a control.
    ''' </summary>
    Public Sub lanzarPrincipal()
        FormularioCargado = False
        InitializeComponent()
        ' Colorear depends on _ConexionGlobal, _Disco and _Procesador, so the constructors set
        ' those first.
        _Colorear = New Colorear(_ConexionGlobal, _Disco, _Procesador, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name & Diccionario.Traducir(1402) & Me.GetType().ToString())
        FormularioCargado = True
        _Colorear.ColorearFormulario(Me)
        'poner el tamaño al formulario 
        _Redimensionar.CambiarTamaño(Me, _
                                      Me.Width, Me.Height, _
                                      Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height, True)

        ' Recorded after CambiarTamaño, so they are the size fitted to the screen.
        _Ancho_original = Me.Width 'Capturamos el ancho original
        _Alto_original = Me.Height 'Capturamos el alto original

        RestriccionAcceso = _Colorear.ObtenerRestriccionModificar(Me.Name)
    End Sub

    ''' <summary>
    ''' Reads the disk prefix and processor name from the first row of the local startup database.
    ''' Both come back as empty strings when the query returns no row.
    ''' </summary>
    Sub ObtenerDisco_Procesador(ByRef disco As String, ByRef procesador As String)
        disco = ""
        procesador = ""
        Dim conexion As String = Diccionario.Traducir(5247) & Application.StartupPath & Diccionario.Traducir(7489)
        Dim con As New OleDb.OleDbConnection(conexion)
        ' Opened outside the Try, so a failed open throws before the Finally. Once open, the
        ' Finally closes it even if the query fails.
        con.Open()
        Try
            Dim BD As New ConexionBD(con)
            Dim dr As DataTableReader = BD.ConsultaBD_DataTableReader(Diccionario.Traducir(7520))
            If dr.Read() Then
                disco = dr.Item(Diccionario.Traducir(7581)) 'Rutadisco
                procesador = dr.Item(Diccionario.Traducir(7592)) 'ProcesoBD
            End If
        Finally
            con.Close()
        End Try
    End Sub

    Private Sub PoneIdioma()
        ' Translates the form unless the language matches the dictionary marker. The flag is
        ' lowered while the translation changes control texts.
        If _Idioma1 <> Diccionario.Traducir(7654) Then
            FormularioCargado = False
            _Idioma = New Idiomas
            _Idioma.TraducirFormulario(_ConexionGlobal, Me)
            FormularioCargado = True
        End If
    End Sub
    ''' <summary>
    ''' Only builds the connection to the startup-folder database. Opening it is left to whoever
    ''' uses it.
    ''' </summary>
    Public Sub AbroConexionInformes()
        Dim conexion As String = Diccionario.Traducir(5247) & Application.StartupPath & Diccionario.Traducir(7489)
        _ConexionInformes = New OleDb.OleDbConnection(conexion)
    End Sub

    ''' <summary>
    ''' Uses the text before the first separator in the data source file name. For a server
    ''' connection, detected by the same two markers as the constructors, it uses the Database name
    ''' instead. The result is upper-cased, for example "Tienda" becomes "TIENDA".
    ''' </summary>
    Public Function obtenerNombreBD() As String
        Dim nombre As String = ""
        nombre = Split(Path.GetFileName(_ConexionGlobal.DataSource), Diccionario.Traducir(6152))(0) 'nombre desde bd
        If LCase(_ConexionGlobal.ConnectionString).Contains(Diccionario.Traducir(7465)) _
        Or LCase(_ConexionGlobal.ConnectionString).Contains(Diccionario.Traducir(7474)) Then
            nombre = _ConexionGlobal.Database
        End If
        Return UCase(nombre)
    End Function

    ''' <summary>
    ''' Read-only pair of the stored barcode value and a printer name. Each printer button carries
    ''' one as its Valor.
    ''' </summary>
    Private Class ImpresorasSelecionadas
        Private _DriverImpresora As String
        Private _NombreImpresora As String
        Public Sub New(ByVal DriverImpresora As String, ByVal NombreImpresora As String)
            _DriverImpresora = DriverImpresora
            _NombreImpresora = NombreImpresora
        End Sub
        Public ReadOnly Property DriverImpresora As String
            Get
                Return _DriverImpresora
            End Get
        End Property
        Public ReadOnly Property NombreImpresora As String
            Get
                Return _NombreImpresora
            End Get
        End Property
    End Class
End Class
