#Region "Librerias"
Imports CodigoBarras.CargarListados
#End Region
Partial Public Class frmDiseñoFolio
    Inherits System.Windows.Forms.Form


#Region "Declaraciones"
    Dim conectadoExterno As OleDb.OleDbConnection
    Dim conexionDcto As OleDb.OleDbConnection
    Dim [Redim] As Redimensionar
    Dim ColorearForm As Colorear
    Dim discoEmpresa, procesadorEmpresa As String
    Dim AnchoFormulario, AltoFormulario As Double
    Dim idioma As String
    Dim discoProcesador As String
    Dim BDInformes As String
    Dim c_idioma As Idiomas

    Dim IdModulo As Long

    Dim IdEmpresa As Integer
    Dim mensajeIntEmp As String = "Int. Empresa"
    Dim BDAbierta As Boolean = False 'Defino si la base de datos está abierta o no para hacer una cosa u otra.

    Private Shared Instancia As frmDiseñoFolio

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Dim arrastrando_imagen As Boolean = False
    Dim retornaValor As Boolean = False

    Dim Al_Cargar_Plantilla As Boolean = False 'Ver si se está cargando alguna plantilla, para atajar algunos eventos. 

    Dim ConexionBDAux As ConexionBD
    Dim dsPlantilla As New DataSet

    Dim Habia_Plantilla As Boolean = False 'Por si al entrar ya hay una plantilla cargada
    Dim Habia_Plantilla_Serie As String = "" 'Serie de la plantilla que habia al entrar

    Dim Habia_Plantilla_Codigo As Int64 = -1 'Cod de la plantila

    Dim Habia_Plantilla_Nombre As String = "" 'Nombre de la plantilla de la que habia al entrar

    Dim hayModificacionEnPlantilla As Boolean = True 'Por si hay alguna modificacion de caracteristicas de la plantilla para poder guardar
    Dim resdimensionar As Boolean = True

    Dim EtiquetaActual As String = "" 'Etiqeuta seleccionada


    'Variables para escala.
    Dim Habia_Plantilla_Longitud As Int32 = 0
    Dim Habia_Plantilla_Altura As Int32 = 78
    Dim Habia_Plantilla_Anything As Int32 = 78
    Dim Habia_Plantilla_Proceso As String = ""
    Dim Habia_Plantilla_Variables As String = ""

    Dim tamanhoFuente As Integer = 38

    Dim textoPorDefecto As String = ""


#End Region

    Public Sub New(ByVal conexion As OleDb.OleDbConnection, ByVal disco As String, ByVal proc As String, ByVal tamaño As Redimensionar, ByVal idiomaTrad As String, ByVal codigolista As Int32)

        'Crear conexión a la base de datos original. 
        conectadoExterno = conexion
        ConexionBDAux = New ConexionBD(conectadoExterno)

        discoEmpresa = disco
        procesadorEmpresa = proc
        Me.Redim = tamaño
        Me.idioma = idiomaTrad
        gNumEtiq = codigolista
        gNumEtiqTexto = CStr(codigolista)
        ' Joined with no separator added, e.g. "D:\" and "P1" give "D:\P1".
        discoProcesador = discoEmpresa & procesadorEmpresa

        AbroConexionInformes()
        BDInformes = obtenerNombreBD()

        lanzarPrincipal()

        Traducir()
        ' Only this constructor sets -1; the parameterless one leaves IdModulo at 0.
        IdModulo = -1
        ' The lowercased connection string is checked against both central users; on a match the
        ' database counts as open and the company label becomes "Recipient Company".
        If (LCase(ConexionBDAux._conexion.ConnectionString).Contains(f_Oracle_Centrales_Electricas.usuario_central) Or LCase(ConexionBDAux._conexion.ConnectionString).Contains(f_Oracle_Centrales_Electricas.usuario_replica_central)) Then
            BDAbierta = True
            mensajeIntEmp = "Recipient Company"
        End If
    End Sub

    Public Sub New()

        ObtenerDisco_Procesador(discoEmpresa, procesadorEmpresa)
        discoProcesador = discoEmpresa & procesadorEmpresa

        AbroConexionInformes()

        ConexionBDAux = ConexionBD.AbrirConexion()
        Me.conectadoExterno = ConexionBDAux._conexion
        BDInformes = obtenerNombreBD()
        ' Needs the external connection set just above and the disk and processor read at the
        ' start.
        Me.Redim = New Redimensionar(Me.conectadoExterno, discoEmpresa, procesadorEmpresa)

        lanzarPrincipal()

        Traducir()

        If (LCase(ConexionBDAux._conexion.ConnectionString).Contains(f_Oracle_Centrales_Electricas.usuario_central) Or LCase(ConexionBDAux._conexion.ConnectionString).Contains(f_Oracle_Centrales_Electricas.usuario_replica_central)) Then
            BDAbierta = True
            mensajeIntEmp = "Recipient Company"
        End If
    End Sub


    ''' <summary>
    ''' The arguments build a new form; while it is on screen, later calls ignore them and just
    ''' activate it. Once it is closed (Salir, a save or its close box) the next call builds a new one.
    ''' </summary>
    Public Shared ReadOnly Property Instance(ByVal conexion As OleDb.OleDbConnection, ByVal disco As String, ByVal proc As String, ByVal tamaño As Redimensionar, ByVal idiomaTrad As String, ByVal codigolista As Int32) As frmDiseñoFolio
        Get
            If Instancia Is Nothing OrElse Not Instancia.Visible Then
                Instancia = New frmDiseñoFolio(conexion, disco, proc, tamaño, idiomaTrad, codigolista)
            Else
                Instancia.Activate()
            End If
            Return Instancia
        End Get
    End Property

    Public Sub lanzarPrincipal()
        ' The designed layout is built with resdimensionar off, and CambiarTamaño then scales from
        ' the resulting Width and Height to the primary screen's working area.
        resdimensionar = False
        InitializeComponent()

        'Componentes involucrados en la redimension y colorear del formulario
        ColorearForm = New Colorear(Me.conectadoExterno, discoEmpresa, procesadorEmpresa, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & "." & Me.GetType.ToString)

        resdimensionar = True
        ColorearForm.ColorearFormulario(Me)

        'Redimensionar el formulario.
        [Redim].CambiarTamaño(Me, Me.Width, Me.Height, Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height, True)

        ' Read after scaling, so these hold the resized size, not the base layout size.
        AnchoFormulario = Me.Width
        AltoFormulario = Me.Height

        ' Replaces the initial True with the stored restriction for this form name on every
        ' launch.
        hayModificacionEnPlantilla = ColorearForm.ObtenerRestriccionModificar(Me.Name)

    End Sub


    Private Sub Traducir()
        ' The parameterless constructor never sets idioma, and Nothing compares unequal to
        ' "Español_Es", so that form is always translated.
        If idioma <> "Español_Es" Then
            resdimensionar = False

            c_idioma = New Idiomas()
            c_idioma.TraducirFormulario(conectadoExterno, Me)
            resdimensionar = True

        End If

    End Sub

    Sub AbroConexionInformes()
        Dim conex As String
        conex = "Provider=Microsoft.ACE.OLEDB.12.0 ;Persist Security Info=False;Data Source=" & Application.StartupPath & "\informesLorritro.mdb"
        ' The connection to the local Access file is only created here, not opened.
        conexionDcto = New OleDb.OleDbConnection(conex)
    End Sub

    Sub ObtenerDisco_Procesador(ByRef disco As String, ByRef procesador As String)
        ' Cleared first so that a PARAMETROS table with no rows leaves both values empty.
        disco = ""
        procesador = ""

        Dim conexint As String
        Dim conectadoInt As OleDb.OleDbConnection

        Dim ConexionAux As ConexionBD

        conexint = "Provider=Microsoft.ACE.OLEDB.12.0 ;Persist Security Info=False;Data Source=" & Application.StartupPath & "\informesLorritro.mdb"
        conectadoInt = New OleDb.OleDbConnection(conexint)
        conectadoInt.Open()
        Try
            ConexionAux = New ConexionBD(conectadoInt)
            Dim dtr As DataTableReader = ConexionAux.ConsultaBD_DataTableReader("SELECT * FROM PARAMETROS")

            ' Solo cogemos el primer registro.
            If dtr.Read Then
                disco = dtr.Item("DISCO_EMPRESA")
                procesador = dtr.Item("PROCESADOR")
            End If
        Finally
            conectadoInt.Close()
        End Try
    End Sub

    Public Function obtenerNombreBD() As String
        Dim nombre As String = ""
        ' Keeps the file name up to its first dot, e.g. "C:\Datos\empresa.v2.mdb" gives "empresa",
        ' returned as "EMPRESA".
        nombre = Split(IO.Path.GetFileName(conectadoExterno.DataSource), ".")(0)
        ' For the central users the name comes from the connection's Database instead of the data
        ' source file name.
        If (LCase(conectadoExterno.ConnectionString).Contains(f_Oracle_Centrales_Electricas.usuario_central) Or LCase(conectadoExterno.ConnectionString).Contains(f_Oracle_Centrales_Electricas.usuario_replica_central)) Then
            nombre = conectadoExterno.Database
        End If
        Return UCase(nombre)
    End Function


    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
