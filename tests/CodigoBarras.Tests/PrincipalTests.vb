Imports System.Reflection

Public Class PrincipalTests
    ''' <summary>
    ''' Builds the form directly rather than through Instance and shows it, so the grid is already
    ''' filled when a test reads it.
    ''' </summary>
    Private Shared Function Abrir(conexion As Object) As frm_principal
        Dim form As New frm_principal(conexion, "HD", "PRO", New Redimensionar(conexion, "HD", "PRO"), "Español")
        form.Show()
        Return form
    End Function

    ''' <summary>
    ''' Four designs whose type values are '0', '2', '3' and '4'. ListaNombreTipoYFecha shows they
    ''' are listed as Normal, Gondola 50, Gondola 40 and Folio.
    ''' </summary>
    Private Shared Function ConDisenos() As Object
        Return BaseDatos.Crear("INSERT INTO codigos_barras VALUES (1, 'Normal A', '2026-12-01 10:30:00', '0', NULL)",
                               "INSERT INTO codigos_barras VALUES (2, 'Gondola B', '2026-12-02', '2', NULL)",
                               "INSERT INTO codigos_barras VALUES (3, 'Gondola C', '2026-12-03', '3', NULL)",
                               "INSERT INTO codigos_barras VALUES (4, 'Folio D', '2026-12-04', '4', NULL)")
    End Function

    ' The cell is clicked only where the grid displays it: a column out of the user's reach fails here.
    Private Shared Sub Celda(form As frm_principal, fila As Integer, columna As String)
        Dim zona As Rectangle = form.grid_etiquetas.GetCellDisplayRectangle(form.grid_etiquetas.Columns(columna).Index, fila, False)
        Assert.True(form.grid_etiquetas.ClientRectangle.Contains(zona), columna & " " & zona.ToString())
        ' The current cell is moved to the clicked row first, as a real click would do, because
        ' the handler is reached by reflection and not through the grid.
        form.grid_etiquetas.CurrentCell = form.grid_etiquetas.Rows(fila).Cells(1)
        Dim clic As MethodInfo = GetType(frm_principal).GetMethod("grid_etiquetas_CellClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        clic.Invoke(form, {form.grid_etiquetas, New DataGridViewCellEventArgs(form.grid_etiquetas.Columns(columna).Index, fila)})
    End Sub

    Private Shared Function Abre(accion As Action) As Form
        ' Single fails unless exactly one window came out of the action, so every caller checks
        ' both that an editor opened and which type it was.
        Return Dialogos.Responder("salir", accion).Single()
    End Function

    <Fact>
    Public Sub ListaNombreTipoYFecha()
        Dim form As frm_principal = Abrir(ConDisenos())
        ' The type text is compared trimmed, and the date column shows only the day: '2026-12-01
        ' 10:30:00' is listed as '2026-12-01'.
        Dim filas = form.grid_etiquetas.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(1).Value & "|" & Trim(r.Cells(2).Value) & "|" & r.Cells(3).Value).ToList()
        Assert.Equal({"Normal A|Normal|2026-12-01", "Gondola B|Gondola 50|2026-12-02", "Gondola C|Gondola 40|2026-12-03", "Folio D|Folio|2026-12-04"}, filas)
    End Sub

    <Fact>
    Public Sub BorrarPreguntaSiONo()
        Dim conexion As Object = ConDisenos()
        Dim form As frm_principal = Abrir(conexion)
        ' Row 1 is Gondola B, with ID 2. Answering no keeps all four rows, and answering yes
        ' removes that row.
        Dialogos.Responder("no", Sub() Celda(form, 1, "Eliminar"))
        Assert.Equal(4, form.grid_etiquetas.Rows.Count)
        Dialogos.Responder("yes", Sub() Celda(form, 1, "Eliminar"))
        Assert.Equal(3, form.grid_etiquetas.Rows.Count)
        Assert.Equal(0, New ConexionBD(conexion).ConsultaBD_DataTable("SELECT * FROM codigos_barras WHERE ID_CODIGO_BARRAS=2").Rows.Count)
    End Sub

    <Fact>
    Public Sub CrearEtiquetaEncogeYMuestraLasOpciones()
        Dim form As frm_principal = Abrir(ConDisenos())
        Dim ancho As Integer = form.bt_diseno.Width
        form.bt_diseno.PerformClick()
        ' The option frame comes up after the click returns, so messages are pumped for up to 10
        ' seconds. The button then has half its width with CInt rounding half to even, so a width
        ' of 75 would give 38.
        Dim limite As Date = Now.AddSeconds(10)
        Do Until form.frOpcion.Visible OrElse Now > limite
            Application.DoEvents()
        Loop
        Assert.True(form.frOpcion.Visible)
        Assert.Equal(CInt(ancho / 2), form.bt_diseno.Width)
    End Sub

    <Fact>
    Public Sub CadaBotonYCadaTipoAbreSuEditor()
        Dim form As frm_principal = Abrir(ConDisenos())
        ' Rows 1 and 2 have types 2 and 3, and both open the gondola editor. Row 3 has type 4 and
        ' opens the folio editor. Row 0 is not checked here.
        Assert.IsType(Of frmDiseñoGondola)(Abre(Sub() Celda(form, 1, "VerDiseno")))
        Assert.IsType(Of frmDiseñoGondola)(Abre(Sub() Celda(form, 2, "VerDiseno")))
        Assert.IsType(Of frmDiseñoFolio)(Abre(Sub() Celda(form, 3, "VerDiseno")))
        Dim botones As New Dictionary(Of Button, Type) From {
            {form.cmdGondola, GetType(frmDiseñoGondola)}, {form.cmdGondola40, GetType(frmDiseñoGondola)},
            {form.cmdNuevo, GetType(frmDiseñoFolio)}}
        For Each par In botones
            ' The frame is shown again before each click, because PerformClick acts only on a
            ' button that can be selected, and the previous click may have hidden it.
            form.frOpcion.Visible = True
            Assert.IsType(par.Value, Abre(Sub() par.Key.PerformClick()))
        Next
        Assert.IsType(Of frm_imprimiretiquetas)(Abre(Sub() form.bt_generar.PerformClick()))
    End Sub

    <Fact>
    Public Sub SalirCierra()
        Dim form As frm_principal = Abrir(ConDisenos())
        ' The form must end up disposed, not just hidden.
        form.Button3.PerformClick()
        Assert.True(form.IsDisposed)
    End Sub

    ' A design whose type is null in the database is listed with no type and opens no editor.
    <Fact>
    Public Sub VerUnDisenoSinTipoNoAbreNada()
        Dim form As frm_principal = Abrir(BaseDatos.Crear("INSERT INTO codigos_barras VALUES (1, 'Sin tipo', '2026-12-01', NULL, NULL)"))
        ' No window opens at all, and the row stays listed.
        Assert.Empty(Dialogos.Responder("salir", Sub() Celda(form, 0, "VerDiseno")))
        Assert.Equal(1, form.grid_etiquetas.Rows.Count)
    End Sub

    ' Closed with its close box rather than Salir, the main window is built anew by the next Instance.
    <Fact>
    Public Sub InstanceTrasCerrarDaOtraVentana()
        Dim conexion As Object = ConDisenos()
        Dim primera As frm_principal = frm_principal.Instance(conexion, "HD", "PRO", New Redimensionar(conexion, "HD", "PRO"), "Español")
        primera.Show()
        primera.Close()
        ' The first window was closed, and so disposed, so Instance must build a fresh one rather
        ' than hand it back.
        Dim segunda As frm_principal = frm_principal.Instance(conexion, "HD", "PRO", New Redimensionar(conexion, "HD", "PRO"), "Español")
        Assert.NotSame(primera, segunda)
        Assert.False(segunda.IsDisposed)
        ' Closed through its Salir button so the test leaves no window open.
        segunda.Button3.PerformClick()
    End Sub
End Class
