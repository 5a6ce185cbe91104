' Startup and helper code for a form. lanzarPrincipal copies the shared connection, machine ids
' and resize helper through InicializarDatos, then builds a Colorear from them. It uses that
' Colorear to color the form and read its modify restriction, and uses the resize helper to fit
' the form to the screen. _Loaded stays False while setup or translation is running. Other helpers
' build a report connection, derive an uppercase database name, and read disk and processor values
' from a one-row query.
Imports Microsoft.Reporting.WinForms
Imports System.IO
Imports System.Drawing.Printing
Imports BotonAyuda

Partial Public Class frm_imprimiretiquetas
    Inherits System.Windows.Forms.Form

    Dim conexion As OleDb.OleDbConnection
    Dim conexionInformes As OleDb.OleDbConnection

    Dim R As Redimensionar
    Dim C As Colorear
    Dim discoEquipo As String
    Dim procesadorEquipo As String
    Dim anchoFormulario As Double
    Dim altoFormulario As Double
    Dim NOMBRETABLA As String
    Dim I As Idiomas
    Dim _Loaded As Boolean
    Dim restriccionModificar As Boolean

    Public Sub lanzarPrincipal()
        ' _Loaded is cleared for setup and set again once C exists, which is before the form is
        ' colored and resized.
        _Loaded = False
        InicializarDatos()
        ' C is built from conexion and the two ids as they stand after InicializarDatos, so that
        ' call must come first.
        C = New Colorear(conexion, discoEquipo, procesadorEquipo, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name & "" & Me.GetType().ToString())
        _Loaded = True
        C.ColorearFormulario(Me)
        ' The form is scaled from its current size to the primary screen's working area, so the
        ' size recorded next is the scaled one.
        R.CambiarTamaño(Me, Me.Width, Me.Height, Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height, True)
        anchoFormulario = Me.Width
        altoFormulario = Me.Height
        restriccionModificar = C.ObtenerRestriccionModificar(Me.Name)
    End Sub

    ''' <summary>
    ''' Takes the connection, the disk and processor ids and the resize helper that the constructor
    ''' was given, for lanzarPrincipal.
    ''' </summary>
    Private Sub InicializarDatos()
        conexion = conexBD_LeerDatos
        discoEquipo = discoActivo
        procesadorEquipo = procesadorActivo
        R = reDimension
    End Sub

    Private Sub Traducir()
        ' Translation is skipped entirely while NOMBRETABLA is empty.
        If NOMBRETABLA <> "" Then
            _Loaded = False
            I = New Idiomas()
            I.TraducirFormulario(conexion, Me)
            _Loaded = True
        End If
    End Sub

    Public Sub AbroConexionInformes()
        Dim cadena As String = "" & Application.StartupPath & ""
        ' The connection object is only created here, not opened.
        conexionInformes = New OleDb.OleDbConnection(cadena)
    End Sub

    Public Function obtenerNombreBD() As String
        Dim nombre As String = ""
        ' The name is the first piece of the data source's file name after splitting.
        nombre = Split(Path.GetFileName(conexBD_LeerDatos.DataSource), "")(0)
        If LCase(conexBD_LeerDatos.ConnectionString).Contains("") Or LCase(conexBD_LeerDatos.ConnectionString).Contains("") Then nombre = conexBD_LeerDatos.Database
        ' The result is always uppercased, whichever source supplied it.
        Return UCase(nombre)
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The base Dispose runs even if disposing components throws.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Public Sub ObtenerDisco_Procesador(ByRef disco As String, ByRef procesador As String)
        ' Both outputs are reset first, so they come back empty when the query returns no row.
        disco = ""
        procesador = ""
        Dim cadena As String = "" & Application.StartupPath & ""
        Dim con As New OleDb.OleDbConnection(cadena)
        con.Open()
        ' The connection is closed even when the query or a null column throws.
        Try
            Dim consulta As New ConexionBD(con)
            Dim lector As DataTableReader = consulta.ConsultaBD_DataTableReader("")
            ' Only the first row is read.
            If lector.Read() Then
                disco = CStr(lector(""))
                procesador = CStr(lector(""))
            End If
        Finally
            con.Close()
        End Try
    End Sub

End Class
