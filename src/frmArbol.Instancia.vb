' Hands out one shared window of this form through Instance and prepares it: lanzarPrincipal
' builds the controls, then colours them and resizes them to the primary screen's working area.
' ObtenerDisco_Procesador reads two values from an Access file in the program folder.
' obtenerNombreBD and _traducir both work from the connection held in cx.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.IO

Partial Public Class frmArbol
    Inherits System.Windows.Forms.Form

    Dim conexion As OleDbConnection
    Dim objRedimensionar As Redimensionar
    Dim objColorear As Colorear
    Dim sDatosEmpresa As String
    Dim objIdiomas As Idiomas
    Private Shared _instance As frmArbol

    'Requerido por el Diseñador de Windows Forms

    ''' <summary>
    ''' A call builds the form when none is open (the first, or the first after it was closed); while
    ''' it is open, later calls ignore their arguments and just bring the window to the front.
    ''' </summary>
    Public Shared ReadOnly Property Instance(ByVal conexion As OleDbConnection, ByVal disco As String, ByVal proc As String, ByVal tamaño As Redimensionar, ByVal idiomaTrad As String) As frmArbol
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmArbol(conexion, disco, proc, tamaño, idiomaTrad)
            Else
                _instance.Activate()
            End If
            Return _instance
        End Get
    End Property

    Public Sub lanzarPrincipal()
        InitializeComponent()
        ' InitializeComponent must run before these two calls, because they act on the controls it
        ' creates.
        _objColor.ColorearFormulario(Me)
        _objRedimensionar.CambiarTamaño(Me, Me.Width, Me.Height, Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height, True)
    End Sub

    Public Sub ObtenerDisco_Procesador(ByRef disco As String, ByRef procesador As String)
        ' Both outputs are cleared first, so the caller gets empty strings when the table has no
        ' rows.
        disco = ""
        procesador = ""

        Dim _strConn = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Application.StartupPath & "\GESTION.accdb"
        Try
            Using objConexion As New OleDbConnection(_strConn)
                objConexion.Open()

                Dim bd As ConexionBD = New ConexionBD(objConexion)
                Dim drDatos = bd.ConsultaBD_DataTableReader("SELECT * FROM Usuarios")
                ' Only the first row of the query is read.
                If drDatos.Read Then
                    disco = drDatos("Ide_Almacen")
                    procesador = drDatos("Nombre_Tienda")
                End If
                objConexion.Close()
            End Using
        Catch ex As Exception
            ' Any failure, such as a missing database file or provider, starts GestionNueva.exe
            ' instead of passing the error on.
            Process.Start(Application.StartupPath & "\GestionNueva.exe")
        End Try
    End Sub

    Public Function obtenerNombreBD() As String
        Dim bd As String = ""
        ' The file name is cut at its first ".ac", so a data source ending in GESTION.accdb gives
        ' GESTION.
        bd = Split(Path.GetFileName(cx.DataSource), ".ac")(0)
        ' A connection string containing "sistema", in any letter case, takes the name from
        ' Database instead.
        If LCase(cx.ConnectionString).Contains("sistemabd") Or LCase(cx.ConnectionString).Contains("sistema") Then
            bd = cx.Database
        End If
        Return UCase(bd)
    End Function

    Private Sub _traducir()
        ' When sDatosEmpresa holds "1", no translation runs.
        If sDatosEmpresa <> "1" Then
            objIdioma = New Idiomas()
            objIdioma.TraducirFormulario(cx, Me)
        End If
    End Sub

    'Descartar las referencias de recursos utilizados
    <System.Diagnostics.DebuggerNonUserCode()> _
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
