' The print labels window, built and shown as frm_principal does, on a temporary shop database.
Public Class ImprimirEtiquetasTests
    ''' <summary>
    ''' Three imp_etiquetas rows; only the two ending in 'a' get a tile, the zebra row (with '203'
    ''' and 'DPI') showing as zebra_501xiii and the laser row as its type.
    ''' </summary>
    Private Const Impresoras As String = "INSERT INTO imp_etiquetas VALUES (1,'PDF','laser','','','a'), (2,'Z1','zebra','203','DPI','a'), (3,'Vieja','matrix','','','b')"

    ''' <summary>
    ''' Friend so ImprimirPaginasTests reuses it; each call gets its own database built from the
    ''' inserts given. Callers press bt_salir_imprimir in a Finally, since that disposes the window
    ''' and the next Instance call then builds a new one.
    ''' </summary>
    Friend Shared Function Abrir(ParamArray datos() As String) As frm_imprimiretiquetas
        Dim conexion As Object = BaseDatos.Crear(datos)
        Dim form = frm_imprimiretiquetas.Instance(conexion, "HD", "PRO", New Redimensionar(conexion, "HD", "PRO"), "Español")
        form.Show()
        Return form
    End Function

    ' Raises a control's protected On... event method, as a key press or a click does.
    Private Shared Sub Lanzar(control As Control, metodo As String, e As EventArgs)
        ' Looks the method up by name and by the runtime type of e, with NonPublic and Instance so
        ' the protected On... methods inherited from Control are found; a mismatched argument type
        ' gives Nothing, and the call then throws NullReferenceException.
        control.GetType().GetMethod(metodo, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(control, {e})
    End Sub

    ''' <summary>
    ''' Walks panelEtiquetas depth first with a stack, taking each ObjetoPanel it meets without
    ''' looking inside it and pushing any other control to search its children; tiles placed
    ''' directly in a container therefore come before those nested in its child containers.
    ''' </summary>
    Private Shared Function Fichas(form As frm_imprimiretiquetas) As List(Of ObjetoPanel)
        Dim lista As New List(Of ObjetoPanel)
        Dim pendientes As New Stack(Of Control)({form.panelEtiquetas})
        While pendientes.Count > 0
            For Each hijo As Control In pendientes.Pop().Controls
                If TypeOf hijo Is ObjetoPanel Then lista.Add(hijo) Else pendientes.Push(hijo)
            Next
        End While
        Return lista
    End Function

    <Fact>
    Public Sub AbreConUnaFichaPorImpresoraActiva()
        Dim form = Abrir(Impresoras, "INSERT INTO Moneda VALUES ('€')")
        Try
            ' Tiles come in the order Fichas finds them, Z1 before PDF.
            Assert.Equal({"zebra_501xiii", "laser"}, Fichas(form).Select(Function(f) f.TextoBoton).ToArray())
            Assert.Equal({"Z1", "PDF"}, Fichas(form).Select(Function(f) f.TextoLabel).ToArray())
        Finally
            form.bt_salir_imprimir.PerformClick()
        End Try
    End Sub

    ' The template's mode, sizes and printer sit in columns named by hidden strings: reading the
    ' first of them stops the load.
    <Fact>
    Public Sub ElegirFichaLeeSuPlantillaHastaLasColumnasOcultas()
        Dim form = Abrir(Impresoras, "INSERT INTO ETIQUETAS (id_etiquetas, NOMBRE_ETQ) VALUES (1, 'Estantes')")
        Try
            Dim ficha = Fichas(form).Single(Function(f) f.TextoLabel = "PDF")
            Assert.Throws(Of ArgumentException)(Sub() ficha.cmdBoton.PerformClick())
            ' The click threw, yet lblNomEtiqueta already shows the tile's type 'laser', so the
            ' steps before the hidden columns did run.
            Assert.Equal("laser", form.lblNomEtiqueta.Text)
        Finally
            form.bt_salir_imprimir.PerformClick()
        End Try
    End Sub

    <Fact>
    Public Sub BuscaPorCodigoYPorNombre()
        ' Each of the three product tables answers a different search below.
        Dim form = Abrir("INSERT INTO Producto (IDProducto, IDTallaColor, Activo, SKU, CodigoBarra, Descripcion, Stock) VALUES (5, 5, 1, 'CAM-R', '8400001', 'Camiseta', 7)",
                         "INSERT INTO productos (codigo, descripcion, precio, cantidad, codigo_barras) VALUES (12, 'Camiseta roja', 9.5, '8400012', NULL), (13, 'Camisa azul', 12, NULL, '8400013')",
                         "INSERT INTO products VALUES (1, 'Gorra', '8400099', 4.5, 'a', 'a', '1')")
        Try
            Dim grid = form.grid_productos
            form.txt_codigoproducto.Text = "8400001"
            form.bt_buscarcodigo.PerformClick()
            ' A code found in Producto fills cell 0 with the barcode, cell 1 with the SKU and cell
            ' 4 with the Stock, here 7.
            Assert.Equal({"8400001", "CAM-R", "7"}, {grid.Rows(0).Cells(0).Value, grid.Rows(0).Cells(1).Value, grid.Rows(0).Cells(4).Value})
            form.txt_codigoproducto.Text = "999"
            ' Enter in the code box searches as the button does; '999' matches nothing and leaves
            ' the grid empty.
            Lanzar(form.txt_codigoproducto, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            Assert.Equal(0, grid.Rows.Count)
            form.txt_codigoproducto.Text = ""
            ' An empty code lists the products table, whose only row here is Gorra.
            form.bt_buscarcodigo.PerformClick()
            Assert.Equal("Gorra", grid.Rows(0).Cells(1).Value)

            form.txt_nombreproducto.Text = "Ca"
            form.bt_buscarnombre.PerformClick()
            ' Two letters still leave Gorra from products on top, while the three letters 'Cam'
            ' below give the productos rows.
            Assert.Equal("Gorra", grid.Rows(0).Cells(1).Value)
            form.txt_nombreproducto.Text = "Cam"
            Lanzar(form.txt_nombreproducto, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            ' Row 12 has cantidad '8400012' and no codigo_barras, and cell 0 shows that cantidad;
            ' cell 4 holds the price.
            Assert.Equal({"8400012", "Camiseta roja", "9.5"}, {grid.Rows(0).Cells(0).Value, grid.Rows(0).Cells(1).Value, grid.Rows(0).Cells(4).Value})
            ' With no cantidad the row shows the product's barcode.
            Assert.Equal({"8400013", "Camisa azul", "12"}, {grid.Rows(1).Cells(0).Value, grid.Rows(1).Cells(1).Value, grid.Rows(1).Cells(4).Value})
        Finally
            form.bt_salir_imprimir.PerformClick()
        End Try
    End Sub

    ' A product with no size/colour variant is found too, and each row carries the product's own id.
    <Fact>
    Public Sub BuscaPorCodigoUnProductoConOSinVarianteYMuestraSuId()
        Dim form = Abrir("INSERT INTO Producto (IDProducto, IDTallaColor, Activo, SKU, CodigoBarra, Descripcion, Stock) VALUES (6, NULL, 1, 'GOR-A', '8400002', 'Gorro', 3), (8, 40, 1, 'BUF', '8400008', 'Bufanda', 2)")
        Try
            Dim grid = form.grid_productos
            ' The ids are Long because Assert.Equal on object arrays compares boxed values, and a
            ' boxed Integer 6 is not equal to a boxed Long 6.
            For Each producto In {Tuple.Create("8400002", "GOR-A", 6L), Tuple.Create("8400008", "BUF", 8L)}
                form.txt_codigoproducto.Text = producto.Item1
                form.bt_buscarcodigo.PerformClick()
                ' Cell 5 holds the product id, for product 6 with a NULL IDTallaColor just as for
                ' product 8 with 40.
                Assert.Equal({producto.Item1, producto.Item2, producto.Item3}, {grid.Rows(0).Cells(0).Value, grid.Rows(0).Cells(1).Value, grid.Rows(0).Cells(5).Value})
            Next
        Finally
            form.bt_salir_imprimir.PerformClick()
        End Try
    End Sub

    ' With both search boxes empty, each search button lists every product once, however often it is pressed.
    <Fact>
    Public Sub ListarTodosOtraVezNoRepiteProductos()
        Dim form = Abrir("INSERT INTO products VALUES (1, 'Gorra', '8400099', 4.5, 'a', 'a', '1'), (2, 'Bolso', '8400077', 20, 'a', 'a', '1')")
        Try
            For Each boton In {form.bt_buscarcodigo, form.bt_buscarcodigo, form.bt_buscarnombre}
                boton.PerformClick()
                ' Gorra was inserted first, yet Bolso comes first; getting two rows on every press
                ' shows that each press refills the grid instead of adding to it.
                Assert.Equal({"Bolso", "Gorra"}, form.grid_productos.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(1).Value).ToArray())
            Next
        Finally
            form.bt_salir_imprimir.PerformClick()
        End Try
    End Sub

    ''' <summary>
    ''' Each pair is a grid row index and a quantity text. The list is refilled first (an empty code
    ''' box lists products, Bolso at 0 and Gorra at 1), then the row is clicked so the form records
    ''' the pick, then the quantity is confirmed; confirming without the click queues nothing.
    ''' </summary>
    Private Shared Sub Encolar(form As frm_imprimiretiquetas, ParamArray filas() As Tuple(Of Integer, String))
        Dim grid = form.grid_productos
        For Each fila In filas
            form.bt_buscarcodigo.PerformClick()
            ' CurrentCell is set before the click event is raised, as a real click would set it.
            grid.CurrentCell = grid.Rows(fila.Item1).Cells(1)
            Lanzar(grid, "OnCellClick", New DataGridViewCellEventArgs(1, fila.Item1))
            form.txt_cantidadetiquetas.Text = fila.Item2
            form.bt_confirmarcantidad.PerformClick()
        Next
    End Sub

    ''' <summary>
    ''' One value per row of the column, in grid order.
    ''' </summary>
    Private Shared Function Columna(grid As DataGridView, indice As Integer) As Object()
        Return grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(indice).Value).ToArray()
    End Function

    ' A double click on a delete cell raises the cell's click and then its double click: one product
    ' (first grid) or one copy (second grid) goes, and the two grids stay in step.
    <Fact>
    Public Sub BorrarQuitaSoloSuFilaYLasRejillasSiguenALaPar()
        Dim form = Abrir("INSERT INTO products VALUES (1, 'Gorra', '8400099', 4.5, 'a', 'a', '1'), (2, 'Bolso', '8400077', 20, 'a', 'a', '1')")
        Try
            ' Queues Gorra x2, Bolso x3, Gorra x1, so grid_seleccion holds Gorra, Bolso, Gorra and
            ' grid_seleccion_2 holds six copies.
            Encolar(form, Tuple.Create(1, "2"), Tuple.Create(0, "3"), Tuple.Create(1, "1"))
            Dim borrar As Integer = form.grid_seleccion.Columns("Borrar2").Index
            Lanzar(form.grid_seleccion, "OnCellClick", New DataGridViewCellEventArgs(borrar, 0))
            Lanzar(form.grid_seleccion, "OnCellDoubleClick", New DataGridViewCellEventArgs(borrar, 0))
            ' Only the first Gorra row and its two copies go; the later Gorra row keeps its single
            ' copy.
            Assert.Equal({"Bolso", "Gorra"}, Columna(form.grid_seleccion, 1))
            Assert.Equal({"Bolso", "Bolso", "Bolso", "Gorra"}, Columna(form.grid_seleccion_2, 1))

            ' The delete cell of the second grid takes one copy off its product's quantity.
            borrar = form.grid_seleccion_2.Columns("Borrar").Index
            Lanzar(form.grid_seleccion_2, "OnCellClick", New DataGridViewCellEventArgs(borrar, 1))
            Assert.Equal({"Bolso", "Gorra"}, Columna(form.grid_seleccion, 1))
            ' Bolso's quantity falls from 3 to 2.
            Assert.Equal(2.0, Val(form.grid_seleccion.Rows(0).Cells(5).Value))
            Assert.Equal({"Bolso", "Bolso", "Gorra"}, Columna(form.grid_seleccion_2, 1))
            ' Its last copy takes the product with it.
            Lanzar(form.grid_seleccion_2, "OnCellClick", New DataGridViewCellEventArgs(borrar, 2))
            Assert.Equal({"Bolso"}, Columna(form.grid_seleccion, 1))
            Assert.Equal({"Bolso", "Bolso"}, Columna(form.grid_seleccion_2, 1))
            ' Then the first grid's delete cell finds the product's copies where they are.
            Lanzar(form.grid_seleccion, "OnCellClick", New DataGridViewCellEventArgs(form.grid_seleccion.Columns("Borrar2").Index, 0))
            ' Deleting Bolso takes both of its remaining copies from the second grid.
            Assert.Empty(Columna(form.grid_seleccion_2, 1))
        Finally
            form.bt_salir_imprimir.PerformClick()
        End Try
    End Sub

    ' A quantity confirmed before any product is picked queues nothing.
    <Fact>
    Public Sub CantidadSinProductoElegidoNoEncolaNada()
        Dim form = Abrir("INSERT INTO products VALUES (1, 'Gorra', '8400099', 4.5, 'a', 'a', '1')")
        Try
            form.txt_cantidadetiquetas.Text = "3"
            form.bt_confirmarcantidad.PerformClick()
            Assert.Equal(0, form.grid_seleccion.Rows.Count)
        Finally
            form.bt_salir_imprimir.PerformClick()
        End Try
    End Sub

    <Fact>
    Public Sub EncolaConCantidadYBorraLaFila()
        Dim form = Abrir("INSERT INTO products VALUES (1, 'Gorra', '8400099', 4.5, 'a', 'a', '1'), (2, 'Bolso', '8400077', 20, 'a', 'a', '1')")
        Try
            Encolar(form, Tuple.Create(1, "2"), Tuple.Create(0, "3"))
            ' grid_seleccion gets one row per confirm and grid_seleccion_2 one row per copy: 2 + 3
            ' = 5.
            Assert.Equal({"Gorra", "Bolso"}, form.grid_seleccion.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(1).Value).ToArray())
            Assert.Equal({"Gorra", "Gorra", "Bolso", "Bolso", "Bolso"}, form.grid_seleccion_2.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(1).Value).ToArray())

            ' Borrar2 is hidden: the user removes a queued product by double-clicking it.
            Lanzar(form.grid_seleccion, "OnCellDoubleClick", New DataGridViewCellEventArgs(1, 0))
            Assert.Equal({"Bolso"}, form.grid_seleccion.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(1).Value).ToArray())
            Assert.Equal({"Bolso", "Bolso", "Bolso"}, form.grid_seleccion_2.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(1).Value).ToArray())
        Finally
            form.bt_salir_imprimir.PerformClick()
        End Try
    End Sub

    <Fact>
    Public Sub SalirCierraYLaSiguienteVentanaEsNueva()
        Dim form = Abrir()
        form.bt_salir_imprimir.PerformClick()
        ' Exit disposes the window rather than hiding it.
        Assert.True(form.IsDisposed)
        Dim nueva = Abrir()
        Try
            ' Instance hands out a new window once the old one is disposed.
            Assert.NotSame(form, nueva)
            Assert.False(nueva.IsDisposed)
        Finally
            nueva.bt_salir_imprimir.PerformClick()
        End Try
    End Sub
End Class
