Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Threading
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Reporting.WinForms
Imports Newtonsoft

Partial Public Class frmArbol
    Inherits Form

    ''' <summary>
    ''' Restarts the external tool in APRENDIZAJE mode: every running copy is killed, the handler
    ''' waits one second, then a new copy starts. Nothing happens if the executable is missing from
    ''' BD under the startup folder.
    ''' </summary>
    Private Sub Button18_Click(sender As Object, e As EventArgs) Handles Button18.Click
        Dim rutaEjecutable As String = Application.StartupPath + "\BD\FlexFino-BasadoEnArbol.exe"
        If File.Exists(rutaEjecutable) Then
            Dim nombreProceso As String = "FlexFino-BasadoEnArbol"

            ' GetProcessesByName takes the name without the .exe extension.
            Dim procesos As Process() = Process.GetProcessesByName(nombreProceso)

            For Each proceso As Process In procesos
                Try
                    proceso.Kill()
                    ' Waiting for each copy to exit keeps an old copy from overlapping the new
                    ' start.
                    proceso.WaitForExit()
                Catch ex As Exception
                    ' Se ignoran los errores si no se puede terminar el proceso
                End Try
                proceso.Dispose()
            Next

            ' The sleep blocks the UI thread, so the window does not respond for that second.
            Threading.Thread.Sleep(1000)

            Dim argumentos As String = "APRENDIZAJE"

            Dim proc As New Process()
            proc.StartInfo.FileName = rutaEjecutable
            proc.StartInfo.Arguments = argumentos
            proc.Start()
            ' Dispose releases only this object's handle. The started process keeps running.
            proc.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The tree's nodes carry these objects in their Tag. FiltrarCategorias calls ToLower on
    ''' Descripcion, so it must not be Nothing.
    ''' </summary>
    Public Class Categoria
        Public Sub New(_IdCategoria As Integer, _IdCategoriaPadre As Integer, _Descripcion As String, _Posicion As Integer, _idRespuesta As Integer, _idAudio As Integer, _idTexto As Integer)

            IdCategoria = _IdCategoria
            IdCategoriaPadre = _IdCategoriaPadre
            Descripcion = _Descripcion
            Posicion = _Posicion
            idRespuesta = _idRespuesta
            idAudio = _idAudio
            idTexto = _idTexto
        End Sub

        Public Property IdCategoria() As Integer
        Public Property IdCategoriaPadre() As Integer
        Public Property Descripcion() As String
        Public Property Posicion() As Integer
        Public Property idRespuesta() As Integer
        Public Property idAudio() As Integer
        Public Property idTexto() As Integer
    End Class
End Class
