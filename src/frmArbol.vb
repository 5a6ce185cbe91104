Imports System.Data.OleDb
Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmArbol
    Inherits System.Windows.Forms.Form

    Dim cx As OleDbConnection
    'conexion a la BD
    Dim _conexionBD As ConexionBD
    Dim _Disco As String
    Dim _Procesador As String
    Dim _objRedimensionar As Redimensionar
    Dim _nombreBD As String = ""
    Dim _ConexionInternet As String = ""
    Dim _Idioma_web As String = ""
    Dim _objColor As Colorear
    Dim _velocidadLectura As Double
    Dim _velocidadTemporal As Double
    Dim _idiomaTraduccion As String
    Dim objIdioma As Idiomas
    Dim _URLorigenDestino As String
    ''' <summary>
    ''' Because this field is Shared, every frmArbol instance uses the same slot.
    ''' </summary>
    Private Shared _Arbol As frmArbol

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button17 As Button
    Friend WithEvents Button21 As Button
    Friend WithEvents Button22 As Button
    Friend WithEvents Button34 As Button
    Friend WithEvents Button35 As Button
    Friend WithEvents Button36 As Button
    Friend WithEvents Button23 As Button
    Friend WithEvents Button29 As Button
    Friend WithEvents Button30 As Button
    Friend WithEvents Button31 As Button
    Friend WithEvents Button12 As Button
    Friend WithEvents Button8 As Button
    Friend WithEvents Button7 As Button
    Friend WithEvents Button19 As Button
    Friend WithEvents Button20 As Button
    Friend WithEvents Button37 As Button
    Friend WithEvents btnMostrarTeclado As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents Button6 As Button
    Friend WithEvents Button18 As Button

    Dim ds As DataSet
    Dim dt As DataTable
    Public lstCategoria As List(Of Categoria)
    Dim _primeraCarga As Boolean = True
    Dim _nivelActual As Integer = 1
    Dim _cadenaInicio As String = ""
    Dim _cadenaFin As String = ""
    Dim _cadenaMedia As String = ""
    ''' <summary>
    ''' This starts at -1, which is outside any list index.
    ''' </summary>
    Dim _indiceSeleccionado As Integer = -1
    Dim _textoLectura As String = ""
    Dim _posicionInicio As Integer = 0
    Dim _posicionFin As Integer = 0
    Dim _palabraResaltada As String = ""
    Dim _indiceResultado As Integer = 0
    Dim _cajaActiva As TextBox
    ''' <summary>
    ''' The list is created here, so it is never Nothing before the first search.
    ''' </summary>
    Dim _nodosEncontrados As List(Of TreeNode) = New List(Of TreeNode)
    Dim hiloNavegarPagina As Thread
    ' Filtros de la búsqueda (tabla, instituto y curso), que la consulta oculta completa.
    Dim acronimo As String = ""
    Dim idInstituto As Integer
    Dim idCurso As Integer


#Region "Constructor"
    Public Sub New(ByVal conexion As OleDbConnection, ByVal disco As String, ByVal proc As String, ByVal tamaño As Redimensionar, ByVal idiomaTrad As String)
        ' el argumento designado del procedimiento, las pasamos para así ser guardadas como propiedades
        ' luego de esa manera, podremos acceder a ellas en cualquier momento en el tiempo de ejecución
        cx = conexion
        _Disco = disco
        _Procesador = proc
        _objRedimensionar = tamaño
        _idiomaTraduccion = idiomaTrad
        ' The two strings are joined with no separator between them.
        _URLorigenDestino = _Disco + _Procesador
        'establecer conexión con la Clases BD
        _conexionBD = New ConexionBD(cx)
        'coger el nombre de la BD
        _nombreBD = obtenerNombreBD()
        ' The key is built at run time from the assembly name and this form's full type name, so
        ' renaming the class or namespace changes which stored colour entry is used.
        _objColor = New Colorear(cx, _Disco, _Procesador, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name + "/" + Me.GetType.ToString)
        ' lanzarPrincipal runs after cx, _conexionBD, _nombreBD and _objColor are all set.
        lanzarPrincipal()
        ' Only this constructor calls iniciarVariables.
        iniciarVariables()
    End Sub

    ''' <summary>
    ''' Unlike the other constructor, this one opens its own connection and never sets
    ''' _idiomaTraduccion or _URLorigenDestino.
    ''' </summary>
    Public Sub New()

        ' This must run first, because Redimensionar and Colorear below read _Disco and
        ' _Procesador.
        ObtenerDisco_Procesador(_Disco, _Procesador)
        'establece conexion con la BD
        _conexionBD = ConexionBD.AbrirConexion
        'paso el valor de la conexion a la variable cx
        cx = _conexionBD._conexion
        'creamos una instancia de la clase redimensionar
        _objRedimensionar = New Redimensionar(cx, _Disco, _Procesador)
        ' cx is taken from _conexionBD just above, so Redimensionar and Colorear must stay after
        ' that line or they would receive Nothing.
        _objColor = New Colorear(cx, _Disco, _Procesador, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name + "/" + Me.GetType.ToString)
        'coger el nombre de la BD
        _nombreBD = obtenerNombreBD()
        lanzarPrincipal()

    End Sub

#End Region

End Class
