' The label design window (frmDiseñoEtiqueta). Its queries, captions and list separator are hidden
' strings (its load ends in an error here), so only what stands without them is driven here.
Public Class EtiquetaTests
    Private Shared Function Abrir(conexion As Object, id As Integer) As frmDiseñoEtiqueta
        Return frmDiseñoEtiqueta.Instance(conexion, "HD", "PRO", New Redimensionar(conexion, "HD", "PRO"), "Español", id)
    End Function

    ' Shown, the window's load fails here and leaves the toolkit unsettled for later tests, so it is
    ' closed unshown: as after its close box, the window kept by Instance is then disposed.
    <Fact>
    Public Sub CerradaLaSiguienteLlamadaAbreUnaVentanaNueva()
        Dim conexion As Object = BaseDatos.Crear()
        Dim primera As frmDiseñoEtiqueta = Abrir(conexion, 0)
        primera.Close()
        Assert.True(primera.IsDisposed)
        Dim siguiente As frmDiseñoEtiqueta = Abrir(conexion, 5)
        Assert.NotSame(primera, siguiente)
        Assert.False(siguiente.IsDisposed)
        siguiente.Close()
    End Sub

    <Fact>
    Public Sub CorteDeUnCodigoEnviaEseCodigo()
        Dim conexion As Object = BaseDatos.Crear()
        Dim form As New frmDiseñoEtiqueta(conexion, "HD", "PRO", New Redimensionar(conexion, "HD", "PRO"), "Español", 0)
        Assert.Equal(New Byte() {27, 0, 0, 0, 0}, ImpresoraCruda.Enviado(Sub() form.CortarTicket("PDF", "27", "")))
        form.Dispose()
    End Sub
End Class
