''' <summary>
''' Drives the gondola label design window through its own buttons on a fresh database from
''' BaseDatos.Crear, then checks what lands in CODIGOS_ETIQUETAS and in the codigos_barras row that
''' shares its id. Windows come from the shared Instance call, with an id (0 for a new design,
''' otherwise the stored row to load) and a flag. The tests check that after a save, or a close by
''' the title-bar cross, the next Instance call builds a new window. The cut test builds the form
''' with New instead and reads the raw bytes that ImpresoraCruda catches.
''' </summary>
Public Class GondolaTests
    ''' <summary>
    ''' Instance is used rather than New, so the window reuse is what gets tested; Show matters
    ''' because PerformClick only raises Click on a button that is visible and enabled.
    ''' </summary>
    Private Shared Function Abrir(conexion As Object, id As Integer, de40 As Boolean) As frmDiseñoGondola
        Dim form As frmDiseñoGondola = frmDiseñoGondola.Instance(conexion, "HD", "PRO", New Redimensionar(conexion, "HD", "PRO"), "Español", id, de40)
        form.Show()
        Return form
    End Function

    ''' <summary>
    ''' Takes the first row only, and Rows(0) throws on an empty result, so it suits queries that
    ''' must find a row.
    ''' </summary>
    Private Shared Function Leer(conexion As Object, sql As String) As DataRow
        Return New ConexionBD(conexion).ConsultaBD_DataTable(sql).Rows(0)
    End Function

    <Fact>
    Public Sub NuevaGondolaSeGuardaYSeLista()
        Dim conexion As Object = BaseDatos.Crear()
        Dim form As frmDiseñoGondola = Abrir(conexion, 0, True)
        form.txt_nombreetiqueta.Text = "Gondola A"
        form.bt_on_nombre.cmdOn.PerformClick()
        ' The first ObjetoPanel in panelImpresoras' first child is a printer tile; clicking it
        ' picks that printer, whose TextoBoton is then stored as IMPRESORADOS.
        Dim tile As ObjetoPanel = form.panelImpresoras.Controls(0).Controls.OfType(Of ObjetoPanel).First()
        tile.cmdBoton.PerformClick()
        form.cmdGuardarDiseño.PerformClick()
        Dim fila As DataRow = Leer(conexion, "SELECT * FROM CODIGOS_ETIQUETAS")
        Assert.Equal("Gondola A", fila("NOMBREETIQUETA"))
        ' Name was switched on and price left off, giving '1' and '0'; the window was opened with
        ' the flag True, and BUNDADORA comes out 'SI'.
        Assert.Equal("1", fila("NOMBRELARGO"))
        Assert.Equal("0", fila("PVP"))
        Assert.Equal("SI", fila("BUNDADORA"))
        Assert.Equal(tile.TextoBoton, fila("IMPRESORADOS"))
        Dim lista As DataRow = Leer(conexion, "SELECT * FROM codigos_barras")
        Assert.Equal(CInt(fila("IDETIQUETA")), CInt(lista("ID_CODIGO_BARRAS")))
        Assert.Equal("3", lista("tipo_etiqueta_HIJO"))
        Assert.Equal(Today, CDate(lista("FECHA_CREACION_ETIQUETA")).Date)
        ' After the save the next call builds a fresh window.
        Dim otra As frmDiseñoGondola = Abrir(conexion, 0, False)
        Assert.NotSame(form, otra)
        otra.cmd_Salir.PerformClick()
    End Sub

    <Fact>
    Public Sub SinNombreNoSeGuarda()
        Dim conexion As Object = BaseDatos.Crear()
        Dim form As frmDiseñoGondola = Abrir(conexion, 0, False)
        form.txt_nombreetiqueta.Text = "A"
        form.bt_on_pvp.cmdOn.PerformClick()
        ' The name is typed, a toggle used, then the name emptied, so the save meets an empty name
        ' on an edited form.
        form.txt_nombreetiqueta.Text = ""
        form.panelImpresoras.Controls(0).Controls.OfType(Of ObjetoPanel).First().cmdBoton.PerformClick()
        ' Assert.Single requires exactly one item back from Responder, which answers 'ok' around
        ' the save click.
        Assert.Single(Dialogos.Responder("ok", Sub() form.cmdGuardarDiseño.PerformClick()))
        Assert.Equal(0, New ConexionBD(conexion).ConsultaBD_DataTable("SELECT * FROM CODIGOS_ETIQUETAS").Rows.Count)
        form.cmd_Salir.PerformClick()
    End Sub

    ' A stored design 7 with its list row: price and code on, name and code centred, printer "Otra".
    Private Shared ReadOnly Fila7() As String = {
        "INSERT INTO CODIGOS_ETIQUETAS (IDETIQUETA, NOMBREETIQUETA, NOMBRELARGO, NOMBRELARGONEGRITA, NOMBRELARGOCENTRADO, CortaLinea, PVP, PVPNEGRITA, PVPCENTRADO, CODIGOBARRAS, CODIGOALEMBALAJENEGRITA, CODIGOALEMBALAJECENTRADO, IMPRESORADOS, DistanciaEtiquetas, BUNDADORA) VALUES (7, 'Vieja', '0', '0', '1', '1', '1', '0', '0', '1', '0', '1', 'Otra', 0, 'NO')",
        "INSERT INTO codigos_barras VALUES (7, 'Vieja', '2026-01-01', '2', NULL)"}

    <Fact>
    Public Sub AbreBloqueadaYModificaLaFila()
        Dim conexion As Object = BaseDatos.Crear(Fila7)
        Dim form As frmDiseñoGondola = Abrir(conexion, 7, False)
        Assert.Equal("Vieja", form.txt_nombreetiqueta.Text)
        Assert.True(form.bt_on_pvp.Valor)
        Assert.False(form.bt_on_nombre.Valor)
        Assert.Equal("Impresora Seleccionada:Otra", form.lb_impresora.Text)
        ' A stored design opens with its toggles disabled until cmd_modificar unlocks them; before
        ' that, PerformClick on a disabled toggle's button raises nothing.
        Assert.False(form.bt_on_pvp.Enabled)
        form.cmd_modificar.PerformClick()
        form.txt_nombreetiqueta.Text = "Nueva"
        form.bt_on_nombre.cmdOn.PerformClick()
        Dim tile As ObjetoPanel = form.panelImpresoras.Controls(0).Controls.OfType(Of ObjetoPanel).First()
        tile.cmdBoton.PerformClick()
        ' The distance box takes '5', which is stored as 5.0 in DistanciaEtiquetas in place of the
        ' row's 0.
        form.txt_e.Text = "5"
        form.cmdGuardarDiseño.PerformClick()
        Dim fila As DataRow = Leer(conexion, "SELECT * FROM CODIGOS_ETIQUETAS WHERE IDETIQUETA=7")
        Assert.Equal(tile.TextoBoton, fila("IMPRESORADOS"))
        Assert.Equal(5.0, CDbl(fila("DistanciaEtiquetas")))
        Assert.Equal("Nueva", fila("NOMBREETIQUETA"))
        Assert.Equal("1", fila("NOMBRELARGO"))
        Assert.Equal("Nueva", Leer(conexion, "SELECT * FROM codigos_barras")("NOMBRE_CODIGO_BARRAS"))
        ' The centring that the row holds is kept.
        Assert.Equal("1", fila("NOMBRELARGOCENTRADO"))
        Assert.Equal("1", fila("CODIGOALEMBALAJECENTRADO"))
    End Sub

    <Fact>
    Public Sub CerradaConLaCruzOtraFilaAbreEsaFila()
        Dim conexion As Object = BaseDatos.Crear(Fila7)
        ' Built without Show and closed by the cross; the id 7 call after it must give a new
        ' window loaded from row 7, not the closed one.
        Dim primera As frmDiseñoGondola = frmDiseñoGondola.Instance(conexion, "HD", "PRO", New Redimensionar(conexion, "HD", "PRO"), "Español", 0, False)
        Cruz.CerrarConLaCruz(primera)
        Dim siguiente As frmDiseñoGondola = Abrir(conexion, 7, False)
        Assert.NotSame(primera, siguiente)
        Assert.Equal("Vieja", siguiente.txt_nombreetiqueta.Text)
        siguiente.cmd_Salir.PerformClick()
    End Sub

    <Fact>
    Public Sub CorteEnviaCadaCodigoDeLaSecuencia()
        Dim conexion As Object = BaseDatos.Crear()
        Dim form As New frmDiseñoGondola(conexion, "HD", "PRO", New Redimensionar(conexion, "HD", "PRO"), "Español", 0)
        ' A single code goes out as five bytes, 27 followed by four zeros, so shorter sequences
        ' are padded with zeros to five bytes, and five codes go out unchanged.
        Assert.Equal(New Byte() {27, 0, 0, 0, 0}, ImpresoraCruda.Enviado(Sub() form.CortarTicket("PDF", "27", "")))
        Assert.Equal(New Byte() {27, 105, 48, 0, 0}, ImpresoraCruda.Enviado(Sub() form.CortarTicket("PDF", "27,105,48", "")))
        Assert.Equal(New Byte() {29, 86, 65, 66, 3}, ImpresoraCruda.Enviado(Sub() form.CortarTicket("PDF", "29,86,65,66,3", "")))
        form.Dispose()
    End Sub
End Class
