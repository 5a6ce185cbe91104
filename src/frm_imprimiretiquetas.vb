' Sets up the label-printing window. Its constructors link it to a database, open the report
' connection, read the database name, then build and size the controls before checking the
' connection string to decide whether MySQL mode and its price text apply. One constructor reuses
' the connection, sizing helper and language passed in by the caller. The parameterless one opens
' its own connection and builds its own Redimensionar from it. The shared Instance property keeps
' one form, creating it on first use and afterwards only activating it.
Imports Newtonsoft.Json

Imports System.Drawing.Printing
Imports Utilidades.BasesDeDatos.Cache
Imports Utilidades.Helpers.Print
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Imports Utilidades
Imports LocucionVoz
Imports BotonAyuda

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frm_imprimiretiquetas
    Inherits System.Windows.Forms.Form

    Dim conexBD_LeerDatos As System.Data.OleDb.OleDbConnection
    Dim conexbD_AlbaranesTemp As System.Data.OleDb.OleDbConnection
    Dim reDimension As Redimensionar
    Dim clseleccionatcontrol As Colorear

    Dim discoActivo As String
    Dim procesadorActivo As String
    Dim num_pvp_iva1 As Double
    Dim num_pvp_iva2 As Double

    Dim idiomaTraduccion As String
    Dim discoProcesador As String
    Dim nombreBD As String

    Dim C_Idiomas As Idiomas
    Dim idIdioma As Long
    Dim Casillas As Integer

    ''' <summary>
    ''' Default price-display text; both constructors replace it with text 23496 when the connection
    ''' string contains either of the two checked texts.
    ''' </summary>
    Dim mostrarPrecios As String = UtilidadesMultilenguaje.obtenerTextoIdioma(23475)

    Dim MysqlEsActivo As Boolean = False

    Dim mostrarTecladoTactil As Boolean = True

    Private Shared _Instance As frm_imprimiretiquetas

    Dim aveMostrarCombos As Boolean = True

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents LocucionVoz1 As LocucionVoz.LocucionVoz

    Dim C_ConexionBD As ConexionBD

    Dim DS As New DataSet

    Dim EsTPV As Boolean = False
    Dim nomPC As String = ""
    Dim idAlbaranCabecera As Long = -1
    Dim codErr_Ticket As String
    Dim numSerieExtra As Long = 0
    Dim QueVentanasEstan As String
    Dim fila As Integer
    Dim paginasImprimirDesde As String
    Dim valorDameStringComp As String
    Dim caracterTextoComp As String
    Dim idIdiomaEstado As String

    Dim contenidoEtiquetaTipo1 As Etiqueta

    Dim ultimoSubidoEnSerie As Integer = 1
    Dim cantidadArticulosEnSerie As Integer = 0
    Dim fichaActual As Integer = 1
    Dim numImpActual As Integer = 0
    Dim caracterActual As Integer = 0
    Dim numVeces As Integer = 0
    Dim caracterTexto As String
    Dim valorDameString As String

    Friend paginaAimprimir As System.Drawing.Point
    Friend tamañoA3 As System.Drawing.Size

    Dim RO_consulta As String = ""

    Dim numVeces2 As Integer = 0
    Dim numVeces3 As Integer = 0

    Dim tipoImpresion As String = UtilidadesMultilenguaje.obtenerTextoIdioma(29750)

    Friend WithEvents objpanel_Imp As ObjetoPanel

    Dim numImpirmir As Integer = 0
    Dim Fichas_Codigo As Integer = 0

    Public secuenciaCorte As String = ""

    Public puerto As String = ""

    ''' <summary>
    ''' The caller supplies the connection, drive and processor strings, sizing helper and
    ''' translation language; discoProcesador is the two strings joined, so "C" and "X1" give "CX1".
    ''' </summary>
    Public Sub New(conexion As System.Data.OleDb.OleDbConnection, disco As String, proc As String, tamaño As Redimensionar, idiomaTrad As String)
        conexBD_LeerDatos = conexion
        C_ConexionBD = New ConexionBD(conexBD_LeerDatos)
        discoActivo = disco
        procesadorActivo = proc
        reDimension = tamaño
        idiomaTraduccion = idiomaTrad
        discoProcesador = discoActivo & procesadorActivo
        ' The designer controls are created first, so that lanzarPrincipal colours and sizes them.
        InitializeComponent()
        AbroConexionInformes()
        nombreBD = obtenerNombreBD()
        lanzarPrincipal()
        ' idIdioma is set only after lanzarPrincipal, so that call still sees the field's default
        ' of 0; the parameterless constructor never sets it and leaves it at 0.
        idIdioma = -1
        ' The connection string is lowercased before the search, so a match needs the returned
        ' texts to be lowercase as well; Or evaluates both Contains calls even when the first one
        ' matches.
        If LCase(C_ConexionBD._conexion.ConnectionString).Contains(UtilidadesMultilenguaje.obtenerTextoIdioma(7465)) Or LCase(C_ConexionBD._conexion.ConnectionString).Contains(UtilidadesMultilenguaje.obtenerTextoIdioma(7474)) Then
            MysqlEsActivo = True
            mostrarPrecios = UtilidadesMultilenguaje.obtenerTextoIdioma(23496)
        End If
    End Sub

    ''' <summary>
    ''' Builds everything itself: the connection opened by AbrirConexion must exist before
    ''' Redimensionar is created from it, and InitializeComponent runs later here than in the other
    ''' constructor.
    ''' </summary>
    Public Sub New()
        ObtenerDisco_Procesador(discoActivo, procesadorActivo)
        discoProcesador = discoActivo & procesadorActivo
        AbroConexionInformes()
        C_ConexionBD = ConexionBD.AbrirConexion()
        conexBD_LeerDatos = C_ConexionBD._conexion
        nombreBD = obtenerNombreBD()
        reDimension = New Redimensionar(conexBD_LeerDatos, discoActivo, procesadorActivo)
        InitializeComponent()
        lanzarPrincipal()
        If LCase(C_ConexionBD._conexion.ConnectionString).Contains(UtilidadesMultilenguaje.obtenerTextoIdioma(7465)) Or LCase(C_ConexionBD._conexion.ConnectionString).Contains(UtilidadesMultilenguaje.obtenerTextoIdioma(7474)) Then
            MysqlEsActivo = True
            mostrarPrecios = UtilidadesMultilenguaje.obtenerTextoIdioma(23496)
        End If
    End Sub

    Public Shared ReadOnly Property Instance(conexion As System.Data.OleDb.OleDbConnection, disco As String, proc As String, tamaño As Redimensionar, idiomaTrad As String) As frm_imprimiretiquetas
        Get
            ' The arguments are used only when no form exists yet; later calls ignore them, even a
            ' different connection, and just activate the existing form.
            If _Instance Is Nothing Then
                _Instance = New frm_imprimiretiquetas(conexion, disco, proc, tamaño, idiomaTrad)
            Else
                _Instance.Activate()
            End If
            Return _Instance
        End Get
    End Property
End Class
