' Help-menu form whose buttons open a manual window, web pages and a WhatsApp chat, picking the
' destination from the uppercase name of the connected database. The full constructor takes an
' existing connection, while the parameterless one reads the disk and processor values from the
' local data file and opens its own connection. Both build the controls in lanzarPrincipal, but
' only the full one translates the form. The shared _formulario keeps at most one open form
' through Instance and is cleared again in FormClosing.
Imports System.Data.OleDb
Imports System.IO
Imports Newtonsoft.Json
Public Class frmMenuAyuda
    Dim conexionMSAccess As OleDbConnection
    Dim _conexionBD As ConexionBD
    Dim _disco As String
    Dim _procesador As String
    Dim redimensionado As Redimensionar
    ''' <summary>
    ''' Uppercase database name from obtenerNombreBD; every button's destination is chosen from it.
    ''' </summary>
    Dim NombreBD As String = ""
    Dim ambito As String = ""
    Dim offline As String = ""
    Dim discoProcesador As String
    Dim colorado As Colorear
    Dim ancho As Double
    Dim alto As Double
    Dim objIdiomas As Idiomas
    Dim idiomaTraduccion As String
    ''' <summary>
    ''' Single live instance handed out by Instance, reset to Nothing when the form closes.
    ''' </summary>
    Shared _formulario As frmMenuAyuda
    ''' <summary>
    ''' Order matters: the connection must be stored before obtenerNombreBD reads it, and colorado
    ''' must exist before lanzarPrincipal colours the form. Idioma runs last because it translates
    ''' controls that InitializeComponent creates.
    ''' </summary>
    Sub New(conexion As OleDbConnection, disco As String, proc As String, tamaño As Redimensionar, idiomaTrad As String)
        conexionMSAccess = conexion
        _disco = disco
        _procesador = proc
        redimensionado = tamaño
        idiomaTraduccion = idiomaTrad
        discoProcesador = _disco + _procesador
        _conexionBD = New ConexionBD(conexionMSAccess)
        NombreBD = obtenerNombreBD()
        colorado = New Colorear(conexionMSAccess, _disco, _procesador, System.reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + Me.GetType.ToString)
        lanzarPrincipal()
        Idioma()
    End Sub

    ''' <summary>
    ''' Disk and processor are read first because Redimensionar and Colorear are built from them.
    ''' Idioma is never called here, so the form keeps its designer texts.
    ''' </summary>
    Sub New()
        ObtenerDisco_Procesador(_disco, _procesador)

        _conexionBD = ConexionBD.AbrirConexion()
        conexionMSAccess = _conexionBD._conexion

        redimensionado = New Redimensionar(conexionMSAccess, _disco, _procesador)
        colorado = New Colorear(conexionMSAccess, _disco, _procesador, System.reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + Me.GetType.ToString)
        NombreBD = obtenerNombreBD()
        lanzarPrincipal()
    End Sub
    ''' <summary>
    ''' The arguments are used only when no form exists yet. Otherwise they are ignored and the
    ''' existing form is activated and returned.
    ''' </summary>
    Public Shared ReadOnly Property Instance(conexion As OleDbConnection, disco As String, proc As String, tamaño As Redimensionar, idiomaTrad As String) As frmMenuAyuda
        Get
            If (_formulario Is Nothing) Then
                _formulario = New frmMenuAyuda(conexion, disco, proc, tamaño, idiomaTrad)
            Else
                _formulario.Activate()
            End If
            Return _formulario
        End Get
    End Property
    Public Sub lanzarPrincipal()
        'Carga el diseño del formulario
        InitializeComponent()

        colorado.ColorearFormulario(Me)

        ' Scales the form from its designer size to the primary screen's working area.
        redimensionado.CambiarTamaño(Me, Me.Width, Me.Height, Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height, True)

    End Sub
    ''' <summary>
    ''' Both outputs are reset first, so they stay empty when the query returns no row or anything
    ''' throws. Only the first row of consulta_disco_proc is read.
    ''' </summary>
    Public Sub ObtenerDisco_Procesador(ByRef disco As String, ByRef procesador As String)
        disco = ""
        procesador = ""
        Dim strDirectorioDatos As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + Application.StartupPath + "\Datos\datos_visor.accdb"
        'Aquí establecemos la conexión en sí
        Try
            Using objConner As OleDbConnection = New OleDbConnection(strDirectorioDatos)
                objConner.Open()
                Dim _conexionBBDD As ConexionBD = New ConexionBD(objConner)

                Dim reader As DataTableReader = _conexionBBDD.ConsultaBD_DataTableReader("Select * from consulta_disco_proc")

                If (reader.Read()) Then
                    disco = CStr(reader.Item("disco"))
                    procesador = CStr(reader.Item("procesador"))
                End If
                objConner.Close()
            End Using
        Catch ex As Exception
            ' On any failure it launches Traza1.exe from the startup folder and returns with empty
            ' values.
            Process.Start(Application.StartupPath + "\Traza1.exe")
        End Try
    End Sub
    Public Function obtenerNombreBD() As String
        Dim NombreBD = ""
        ' Keeps the text before ".mdb" in the data source's file name, so "C:\Datos\traza.mdb"
        ' gives "traza". The split is case-sensitive and returns the whole name when ".mdb" is
        ' absent, so "traza.accdb" stays as it is.
        NombreBD = Split(Path.GetFileName(conexionMSAccess.DataSource), ".mdb")(0)
        ' The connection-string check ignores case. When it contains postgres or wordpress, the
        ' database name replaces the file name.
        If LCase(conexionMSAccess.ConnectionString).Contains("postgres") Or LCase(conexionMSAccess.ConnectionString).Contains("wordpress") Then
            NombreBD = conexionMSAccess.Database
        End If
        ' Uppercasing lets later Select Case and Contains checks compare against uppercase
        ' literals.
        Return UCase(NombreBD)

    End Function
    Private Sub Idioma()
        ' Translation is skipped only for "esp"; any other code goes through Idiomas.
        If idiomaTraduccion <> "esp" Then
            objIdiomas = New Idiomas
            objIdiomas.TraducirFormulario(conexionMSAccess, Me)
        End If
    End Sub

#Region "Botones"


    Private Sub frmMenuAyuda_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' Maps the database name to the path segment appended to the search address. Both sides are
    ''' uppercased, so lowercase literals such as "trzfarmadengra" still match. Returned values keep
    ''' their own case, for example "sermepro". An unknown name returns "", leaving the bare base
    ''' address.
    ''' </summary>
    Friend Function obtenerTextoOnlineEnBaseALaWeb() As String
        Dim Opcion As String = ""
        Select Case UCase(NombreBD)
            Case UCase("TRAZAFARMEMA")
                Opcion = "EUROPLAZA"
            Case UCase("TRAZAFARMA_IMPRENTA")
                Opcion = "IMPRENTA"
            Case UCase("TRAZA")
                Opcion = "FARMACIA"
            Case UCase("TRAZABOLIVIA")
                Opcion = "FARMACIA"
            Case UCase("TRAZAFARMA_FARMASANJUAN")
                Opcion = "FARMACIA"
            Case UCase("TRAZAFARMA_CLIENTE1")
                Opcion = "FARMACIA"
            Case UCase("TRAZA_BOTIGUES")
                Opcion = "BOTIGUES"
            Case UCase("TRAZA_STACRISTINA")
                Opcion = "TRAZA_STACRISTINA"
            Case UCase("TRAZA_FARMASANLUCAS")
                Opcion = "FARMACIA"
            Case UCase("TRAZAFARMACLIENTE2")
                Opcion = "FARMACIA"
            Case UCase("TRAZAMANUALIDADES")
                Opcion = "FARMACIA"
            Case UCase("TRAZAPROTEFAR")
                Opcion = "FARMACIA"
            Case UCase("TRAZATITANFARMA")
                Opcion = "TITANFARMA"
            Case UCase("trzfarmadengra")
                Opcion = "FARMACIA"
            Case UCase("TRAZAFARMATAGUS")
                Opcion = "FARMACIA"
            Case UCase("TRAZA_POUS")
                Opcion = "TRAZA_POUS"
            Case UCase("TRAZA_FARMASAUQUI")
                Opcion = "FARMACIA"
            Case UCase("TRAZAFARMASUR")
                Opcion = "FARMACIA"
            Case UCase("TRAZAFARMAOPCION")
                Opcion = "FARMACIA"
            Case UCase("TRAZA_FARMAMEDICINA")
                Opcion = "FARMACIA"
            Case UCase("TRAZAIBERICA")
                Opcion = "FARMACIA"
            Case UCase("TRAZANUEVAFARMA")
                Opcion = "NUEVA_FARMA"
            Case UCase("TRAZAVICFARMA")
                Opcion = "VICFARMA"
            Case UCase("TRAZADUPLOFARMA")
                Opcion = "FARMACIA"
            Case UCase("TRAZAFARMADR")
                Opcion = "FARMACIA"
            Case UCase("TRZFARMAROC")
                Opcion = "BOTIGUES"
            Case UCase("TRAZASANSALVADOR")
                Opcion = "SANTSALVADOR"
            Case UCase("TRAZASANCARLOS")
                Opcion = "SANTSALVADOR"
            Case UCase("traza_sermepro")
                Opcion = "sermepro"
            Case UCase("TRAZAFARSALUT")
                Opcion = "FARMACIA"

        End Select
        Return Opcion
    End Function
    ''' <summary>
    ''' Same mapping style for the manual. Its list is shorter, so some names the online list maps,
    ''' such as TRAZAFARSALUT, return "" here. Most names give "FARMACIA".
    ''' </summary>
    Friend Function obtenerTextoManualEnBaseALaWeb() As String
        Dim Opcion As String = ""
        Select Case UCase(NombreBD)
            Case UCase("TRAZA")
                Opcion = "FARMACIA"
            Case UCase("TRAZABOLIVIA")
                Opcion = "FARMACIA"
            Case UCase("TRAZAFARMA_FARMASANJUAN")
                Opcion = "FARMACIA"
            Case UCase("TRAZAFARMA_CLIENTE1")
                Opcion = "FARMACIA"
            Case UCase("TRAZA_BOTIGUES")
                Opcion = "FARMACIA"
            Case UCase("TRAZA_STACRISTINA")
                Opcion = "FARMACIA"
            Case UCase("TRAZA_FARMASANLUCAS")
                Opcion = "FARMACIA"
            Case UCase("TRAZAFARMACLIENTE2")
                Opcion = "FARMACIA"
            Case UCase("TRAZAMANUALIDADES")
                Opcion = "FARMACIA"
            Case UCase("TRAZAPROTEFAR")
                Opcion = "FARMACIA"
            Case UCase("TRAZATITANFARMA")
                Opcion = "FARMACIA"
            Case UCase("trzfarmadengra")
                Opcion = "FARMACIA"
            Case UCase("TRAZAFARMATAGUS")
                Opcion = "FARMACIA"
            Case UCase("TRAZA_POUS")
                Opcion = "FARMACIA"
            Case UCase("TRAZA_FARMASAUQUI")
                Opcion = "FARMACIA"
            Case UCase("TRAZAFARMASUR")
                Opcion = "FARMACIA"
            Case UCase("TRAZAFARMAOPCION")
                Opcion = "FARMACIA"
            Case UCase("TRAZA_FARMAMEDICINA")
                Opcion = "FARMACIA"
            Case UCase("TRAZAIBERICA")
                Opcion = "FARMACIA"
            Case UCase("TRAZANUEVAFARMA")
                Opcion = "NUEVA"
            Case UCase("TRAZAVICFARMA")
                Opcion = "FARMACIA"
            Case UCase("TRAZADUPLOFARMA")
                Opcion = "FARMACIA"
            Case UCase("TRAZAFARMADR")
                Opcion = "FARMACIA"
            Case UCase("TRZFARMAROC")
                Opcion = "BOTIGUES"
            Case UCase("TRAZASANSALVADOR")
                Opcion = "SANTSALVADOR"
            Case UCase("TRAZASANCARLOS")
                Opcion = "SANTSALVADOR"
            Case UCase("traza_sermepro")
                Opcion = "sermepro"

        End Select
        Return Opcion
    End Function


    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmd_Salir.Click

        Me.Close()

    End Sub

    Private Sub frmMenuAyuda_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Clearing the shared reference makes the next Instance call build a fresh form instead of
        ' activating a disposed one.
        _formulario = Nothing

    End Sub


    Private Sub cmdManual_Click(sender As Object, e As EventArgs) Handles cmdManual.Click

        ' The tree window gets its own Redimensionar together with this form's connection, disk,
        ' processor and language.
        Dim tamañoArbol = New Redimensionar(conexionMSAccess, _disco, _procesador)
        Dim arbol As frmArbol = frmArbol.Instance(conexionMSAccess, _disco, _procesador, tamañoArbol, idiomaTraduccion)
        arbol.Show()

    End Sub


    Private Sub cmdOnline_Click(sender As Object, e As EventArgs) Handles cmdOnline.Click
        Dim webpage As String = "https://www.trazaweb.example/trazadm/admin/search/place/"
        ' Example: a database named TRAZA_POUS gives ".../search/place/TRAZA_POUS".
        webpage += obtenerTextoOnlineEnBaseALaWeb()
        Process.Start(webpage)

    End Sub

    Private Sub cmdFormulario_Click(sender As Object, e As EventArgs) Handles cmdFormulario.Click
        Dim webpage As String = "https://www.trazaweb.example/trazadm/admin/online/tutorials/online-traza2/"
        ' Contains rather than equality, so any name holding the substring matches. TRAZABOLIVIA
        ' is tested before TRAZAFARMA24, and anything else keeps the default tutorial.
        If NombreBD.Contains("TRAZABOLIVIA") Then
            webpage = "https://www.trazaweb.example/trazadm/admin/online/tutorials/trazabolivia/"
        Else
            If NombreBD.Contains("TRAZAFARMA24") Then
                webpage = "https://www.trazaweb.example/trazadm/admin/online/tutorials/traza24/"
            End If
        End If
        Process.Start(webpage)
    End Sub

    Private Sub cmdWhatsapp_Click(sender As Object, e As EventArgs) Handles cmdWhatsapp.Click

        Dim telefono As String = "+34600000001"
        Dim mensaje As String = ""
        ' Same substring rules choose the phone number; the message is always empty here.
        If NombreBD.Contains("TRAZAFARMA24") Then
            telefono = "+34600000002"
        Else
            If NombreBD.Contains("TRAZABOLIVIA") Then
                telefono = "+573000000000"
            End If
        End If

        EnvioMensaje("", telefono, mensaje)
    End Sub

    Sub EnvioMensaje(prefijo As String, telefono As String, mensaje As String)
        Dim phoneNum As String = prefijo + telefono
        'quitar "+", "(", ")" y "-"
        phoneNum = System.Text.RegularExpressions.Regex.Replace(phoneNum, "\+|\(|\)|\-", String.Empty)
        ' Only line breaks are encoded; no other character of the message is URL-escaped.
        mensaje = mensaje.Replace(vbCrLf, "%0A")

        ' The stripped "+" is added back in front of the number in the query string.
        Process.Start("https://api.whatsapp.com/send?phone=+" + phoneNum + "&text=" + mensaje)
        ' Closing here also fires FormClosing, so the shared instance is released after the chat
        ' link opens.
        Me.Close()
    End Sub

#End Region

End Class
