Imports System.Drawing.Printing

' The folio sheet design window (frmDiseñoFolio), built as frm_principal builds it.
Public Class FolioTests
    ' A saved design 7: name on, 12 labels in 3 columns of 50x25 mm on A4, printer "PDF".
    Private Const Diseno7 As String = "INSERT INTO Tbl_Posiciones_Impresion_Etiqueta VALUES (7,'Folio B','1','0','0','0','0','0','0','0','0'," &
        "'1','1','0','0','0','0',5,5,5,5,5,5,12,3,25,50,297,210,'PDF','','2026-01-01',0,0);" &
        "INSERT INTO codigos_barras VALUES (7,'Folio B','2026-01-01','4',NULL)"

    ''' <summary>
    ''' Show runs the window's load, so its controls hold design id (0 for a new, empty one) before
    ''' a test drives them.
    ''' </summary>
    Private Function Abrir(conexion As Object, id As Integer) As frmDiseñoFolio
        Dim form As frmDiseñoFolio = frmDiseñoFolio.Instance(conexion, "HD", "PRO", New Redimensionar(conexion, "HD", "PRO"), "Español", id)
        form.Show()
        Return form
    End Function

    Private Function Fila(conexion As Object, sql As String) As DataRow
        Dim tabla As DataTable = New ConexionBD(conexion).ConsultaBD_DataTable(sql)
        ' The test fails here unless the query matches exactly one row.
        Assert.Equal(1, tabla.Rows.Count)
        Return tabla.Rows(0)
    End Function

    ' Job 1: name, a header line, a printer tile, a preset, save.
    Private Function NuevoDiseno(conexion As Object) As frmDiseñoFolio
        Dim form As frmDiseñoFolio = Abrir(conexion, 0)
        form.txt_nombreetiqueta.Text = "Folio A"
        form.bt_on_nombre.cmdOn.PerformClick()
        ' The printer tiles sit inside the first control of panel_impresoras; the click is skipped
        ' when there is none, so an empty list still lets the design save.
        Dim tiles As Control.ControlCollection = form.panel_impresoras.Controls(0).Controls
        If tiles.Count > 0 Then CType(tiles(0), ObjetoPanel).cmdBoton.PerformClick()
        ' Preset cmd60 gives the 12 and 3 counts and the 50 mm width that the saved row is checked
        ' for.
        form.cmd60.PerformClick()
        form.cmdGuardarDiseño.PerformClick()
        Return form
    End Function

    <Fact>
    Public Sub NuevoDisenoGuardaSuFilaYLaDeLaListaConTipo4()
        ' The database already lists design 7, so the new design must be saved with id 8.
        Dim conexion As Object = BaseDatos.Crear(Diseno7)
        NuevoDiseno(conexion)
        Dim diseno As DataRow = Fila(conexion, "SELECT * FROM Tbl_Posiciones_Impresion_Etiqueta WHERE col_n_id_posicion_etiqueta = 8")
        Assert.Equal("Folio A", diseno("col_s_nombre"))
        Assert.Equal("1", diseno("col_s_visible_nombre"))
        Assert.Equal("0", diseno("col_s_visible_pvp"))
        Assert.Equal(12, diseno("col_n_numero_etiq_x_fila"))
        Assert.Equal(3, diseno("col_n_numero_etiq_x_columna"))
        Assert.Equal(50, diseno("col_n_ancho_etiq_mm"))
        ' The printer column holds whatever gEtiqImpres holds after the tile click.
        Assert.Equal(gEtiqImpres, diseno("col_s_impresora"))
        ' The new id follows the highest one already listed; its list row has kind "4" and today's date.
        Dim lista As DataRow = Fila(conexion, "SELECT * FROM codigos_barras WHERE ID_CODIGO_BARRAS = 8")
        Assert.Equal("Folio A", lista("NOMBRE_CODIGO_BARRAS"))
        Assert.Equal("4", lista("tipo_etiqueta_HIJO"))
        ' Only the date part is compared, so the time of day the row was written does not matter.
        Assert.Equal(Today, CDate(lista("FECHA_CREACION_ETIQUETA")).Date)
    End Sub

    <Fact>
    Public Sub AbrirPorIdMuestraEseDisenoBloqueado()
        ' A saved design opens locked: its values show, its inputs are disabled, and cmd_modificar
        ' takes the save button's place.
        Dim form As frmDiseñoFolio = Abrir(BaseDatos.Crear(Diseno7), 7)
        Assert.Equal("Folio B", form.txt_nombreetiqueta.Text)
        Assert.True(form.bt_on_nombre.Valor)
        Assert.False(form.bt_on_talla.Valor)
        Assert.True(form.bt_on_pvp.Valor)
        Assert.Equal("12", form.txt_etiqxfila.Text)
        Assert.Equal("50", form.txt_anchoetiqueta.Text)
        Assert.Equal("Impresora: PDF", form.lb_impresora.Text)
        Assert.False(form.bt_on_nombre.Enabled)
        Assert.False(form.txt_anchoetiqueta.Enabled)
        Assert.True(form.cmd_modificar.Visible)
        Assert.False(form.cmdGuardarDiseño.Visible)
        form.cmd_Salir.PerformClick()
    End Sub

    <Fact>
    Public Sub ModificarYGuardarActualizaLaFila()
        Dim conexion As Object = BaseDatos.Crear(Diseno7)
        Dim form As frmDiseñoFolio = Abrir(conexion, 7)
        ' cmd_modificar unlocks the inputs, as the next line checks.
        form.cmd_modificar.PerformClick()
        Assert.True(form.txt_anchoetiqueta.Enabled)
        form.txt_nombreetiqueta.Text = "Folio C"
        form.bt_on_pvp.cmdOff.PerformClick()
        ' Preset cmd40 changes the columns to 4 and the width to 55 mm; the emptied txt_f then
        ' ends up as 0 in col_n_posicion_nombre_f.
        form.cmd40.PerformClick()
        form.txt_f.Text = ""
        form.cmdGuardarDiseño.PerformClick()
        ' Through Fila this also proves that saving a modified design updates its row instead of
        ' adding another.
        Dim diseno As DataRow = Fila(conexion, "SELECT * FROM Tbl_Posiciones_Impresion_Etiqueta")
        Assert.Equal("Folio C", diseno("col_s_nombre"))
        Assert.Equal("0", diseno("col_s_visible_pvp"))
        Assert.Equal(4, diseno("col_n_numero_etiq_x_columna"))
        Assert.Equal(55, diseno("col_n_ancho_etiq_mm"))
        Assert.Equal(0, diseno("col_n_posicion_nombre_f"))
        Assert.Equal("Folio C", Fila(conexion, "SELECT * FROM codigos_barras WHERE ID_CODIGO_BARRAS = 7")("NOMBRE_CODIGO_BARRAS"))
    End Sub

    <Fact>
    Public Sub TrasGuardarLaSiguienteLlamadaAbreUnaVentanaNueva()
        Dim conexion As Object = BaseDatos.Crear()
        ' On an empty database the saved design gets id 1, and asking for that id returns a new
        ' window showing it.
        Dim primera As frmDiseñoFolio = NuevoDiseno(conexion)
        Dim siguiente As frmDiseñoFolio = Abrir(conexion, 1)
        Assert.NotSame(primera, siguiente)
        Assert.Equal("Folio A", siguiente.txt_nombreetiqueta.Text)
        ' Salir ends the window as well.
        siguiente.cmd_Salir.PerformClick()
        Dim otra As frmDiseñoFolio = Abrir(conexion, 0)
        Assert.NotSame(siguiente, otra)
        otra.cmd_Salir.PerformClick()
        ' So does its close box: the next call opens the design asked for.
        Dim cerrada As frmDiseñoFolio = frmDiseñoFolio.Instance(conexion, "HD", "PRO", New Redimensionar(conexion, "HD", "PRO"), "Español", 0)
        ' A timer calls form.Close after 50 ms while ShowDialog is running, as a click on the
        ' close box would.
        Cruz.CerrarConLaCruz(cerrada)
        Dim ultima As frmDiseñoFolio = Abrir(conexion, 1)
        Assert.NotSame(cerrada, ultima)
        Assert.Equal("Folio A", ultima.txt_nombreetiqueta.Text)
        ultima.cmd_Salir.PerformClick()
    End Sub

    ' A new design, named, with the name line on, a printer tile and the preset given, not saved.
    Private Function SinGuardar(preset As Func(Of frmDiseñoFolio, Button)) As frmDiseñoFolio
        Dim form As frmDiseñoFolio = Abrir(BaseDatos.Crear(), 0)
        form.txt_nombreetiqueta.Text = "Muestra"
        form.bt_on_nombre.cmdOn.PerformClick()
        ' Here the first tile is clicked without a check, so these tests need at least one printer
        ' tile.
        CType(form.panel_impresoras.Controls(0).Controls(0), ObjetoPanel).cmdBoton.PerformClick()
        preset(form).PerformClick()
        Return form
    End Function

    ' The sample sheet's page handler printed to a preview: the number of pages.
    Private Shared Function Paginas(form As frmDiseñoFolio) As Integer
        ' PreviewPrintController renders pages in memory, so no printer is needed; the counting
        ' handler is added first, and each page raises both handlers.
        Dim documento As New PrintDocument With {.PrintController = New PreviewPrintController()}
        Dim n As Integer = 0
        AddHandler documento.PrintPage, Sub(s, e) n += 1
        ' document_PrintPage is private, so it is bound to this form through reflection (Hoja).
        AddHandler documento.PrintPage, CType([Delegate].CreateDelegate(GetType(PrintPageEventHandler), form, Hoja), PrintPageEventHandler)
        documento.Print()
        Return n
    End Function

    Private Shared ReadOnly Property Hoja As Reflection.MethodInfo
        Get
            Return GetType(frmDiseñoFolio).GetMethod("document_PrintPage", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        End Get
    End Property

    ' The top of the sheet's first page drawn on white: the number of dark pixels.
    Private Shared Function Tinta(form As frmDiseñoFolio) As Integer
        Dim oscuros As Integer = 0
        ' The page bounds, 827 by 1169 hundredths of an inch, are A4 with 100-unit margins; only
        ' the top 300 rows land on the bitmap, and anything below is clipped.
        Using dibujo As New Bitmap(827, 300), g As Graphics = Graphics.FromImage(dibujo)
            g.Clear(Color.White)
            Hoja.Invoke(form, {Nothing, New PrintPageEventArgs(g, New Rectangle(100, 100, 627, 969), New Rectangle(0, 0, 827, 1169), New PageSettings())})
            For x As Integer = 0 To dibujo.Width - 1
                For y As Integer = 0 To dibujo.Height - 1
                    ' Brightness below 0.5 counts as ink; the white background stays at 1.
                    If dibujo.GetPixel(x, y).GetBrightness() < 0.5 Then oscuros += 1
                Next
            Next
        End Using
        Return oscuros
    End Function

    <Fact>
    Public Sub HojaDeMuestraSigueEnOtraPaginaLoQueNoCabe()
        Dim form As frmDiseñoFolio = SinGuardar(Function(f) f.cmd27)
        ' Preset cmd27 puts 65 in txt_etiqxfila.
        Assert.Equal("65", form.txt_etiqxfila.Text)
        ' 65 labels three across need more than one page; a second print starts again from the first label.
        Dim primera As Integer = Paginas(form)
        Assert.True(primera > 1, primera & " página(s)")
        ' Equal counts on a second print show that the handler resets its position once the last
        ' page is done.
        Assert.Equal(primera, Paginas(form))
        ' Ten labels two across fit on one.
        form.cmd80.PerformClick()
        ' cmd80 gives ten labels two across (the next test reads the 2).
        Assert.Equal(1, Paginas(form))
        form.cmd_Salir.PerformClick()
    End Sub

    <Fact>
    Public Sub SinEtiquetasPorFilaLaImpresionTermina()
        Dim form As frmDiseñoFolio = SinGuardar(Function(f) f.cmd80)
        Assert.Equal("2", form.txt_etixcol.Text)
        ' With txt_etixcol empty the print must still end; it runs on another task, and the 20 s
        ' wait fails the test instead of hanging it.
        form.txt_etixcol.Text = ""
        Assert.True(Threading.Tasks.Task.Run(Function() Paginas(form)).Wait(20000))
        form.cmd_Salir.PerformClick()
    End Sub

    <Fact>
    Public Sub SoloSeImprimenLasLineasEncendidas()
        Dim form As frmDiseñoFolio = SinGuardar(Function(f) f.cmd80)
        ' Only the name line is on after SinGuardar, so switching it off leaves no ink and turning
        ' the talla line on brings ink back.
        Assert.True(Tinta(form) > 0)
        form.bt_on_nombre.cmdOff.PerformClick()
        Assert.Equal(0, Tinta(form))
        form.bt_on_talla.cmdOn.PerformClick()
        Assert.True(Tinta(form) > 0)
        form.cmd_Salir.PerformClick()
    End Sub
End Class
