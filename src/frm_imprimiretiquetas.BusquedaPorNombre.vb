' Lets the user find products in the productos table by name or code, list them in grid_productos,
' pick one row and confirm how many labels to print. The name box or button sets productoBuscar,
' empties the grid and calls Buscarproductopornombre, whose query and row layout depend on which
' mode words tipoImpresion contains. In some modes a kit is expanded into one grid row per item
' that hangs on it. A grid click copies the chosen row's cells into the form fields, and the
' confirm button stores the typed count, calls cargaretiquetasseleccionada and resets the boxes.
' Entering either search box clears the other.
Partial Public Class frm_imprimiretiquetas
    Inherits System.Windows.Forms.Form

    Dim objColorear As Colorear
    Dim accesoBaseDatos As ConexionBD
    Dim codigoProduct As String
    ''' <summary>
    ''' Code of the database row being handled; every grid row stores it in cell 5, so a kit item's
    ''' row carries its kit's code, not its own.
    ''' </summary>
    Dim existeCodigoProducto As Long
    ''' <summary>
    ''' Search text, copied from the name box before the length check.
    ''' </summary>
    Dim productoBuscar As String
    Dim indiceFila As Integer
    Dim codigoProducto As String
    Dim nombreProducto2 As String
    Dim precioVenta As String
    Dim cantidadetiquetas As String
    ''' <summary>
    ''' Table that the search by name reads.
    ''' </summary>
    Dim variableconsulta As String = "productos"

    ''' <summary>
    ''' A kit is a product whose items hang on it: rows whose id_producto is its code.
    ''' </summary>
    Private Function DetectarSiEsKit(ByVal codigo As Long) As Boolean
        ' The ? placeholder is bound by position, so the parameter name does not matter. Read
        ' returns True as soon as one product has this code in id_producto, so a product that no
        ' rows point to counts as not a kit.
        Dim consulta As New OleDb.OleDbCommand("SELECT codigo FROM " & variableconsulta & " WHERE id_producto = ?", conexBD_LeerDatos)
        consulta.Parameters.AddWithValue("@id_producto", codigo)
        Return consulta.ExecuteReader().Read()
    End Function

    ''' <summary>
    ''' Fills grid_productos with one row per match of productoBuscar, or for kits one row per item.
    ''' Cells 0 to 5 take different columns in each branch, and the grid click reads them back by
    ''' position.
    ''' </summary>
    Sub Buscarproductopornombre()
        existeCodigoProducto = 0
        Dim codigomDiv As String
        Dim nombreProductoDiv As String
        Dim cantidadDiv As String
        Dim precioVentaDiv As String
        Dim cantidadproductoKit As String
        Dim precioKit As String

        Dim filaNueva As Integer
        'Aquí se ve el tipo de búsqueda por nombre que se va a realizar
        Dim consultaRapida As String = "select codigo,descripcion, precio, cantidad, producto_kit from " & variableconsulta & "  where descripcion  like '" & productoBuscar.Replace("'", "''") & "%'"
        ' Modes not named here keep the query above, which matches names starting with the text.
        ' The Bolivar modes match the text anywhere in the name, and the dollar modes match codes
        ' starting with it. Single quotes are doubled so the text stays inside the literal, e.g.
        ' caf in lataBolivar gives descripcion like '%caf%'.
        If tipoImpresion.Contains("imprimirSelecionada") = True Or tipoImpresion.Contains("lataBolivar") = True Or tipoImpresion.Contains("BsMasIva") = True Then

            consultaRapida = "select codigo,descripcion, precio, cantidad, producto_kit from " & variableconsulta & "  where descripcion  like '%" & productoBuscar.Replace("'", "''") & "%'"

        ElseIf tipoImpresion.Contains("imprimirDolar") = True Or tipoImpresion.Contains("lataDolar") = True Or tipoImpresion.Contains("DolarMasIva") = True Then

            consultaRapida = "select codigo,descripcion, precio, cantidad, producto_kit from " & variableconsulta & "  where codigo  like '" & productoBuscar.Replace("'", "''") & "%'"

        End If

        Dim varDatos = C_ConexionBD.ConsultaBD_DataTableReader(consultaRapida)
        Do While varDatos.Read
            'Con esta variable se hace la comparación por nombre a la base de datos
            existeCodigoProducto = varDatos("codigo")
            ' CargarTodosProductos takes this branch but not the query choice above, so with it
            ' the name-prefix query feeds the kit expansion.
            If tipoImpresion.Contains("imprimirSelecionada") = True Or tipoImpresion.Contains("CargarTodosProductos") = True Or tipoImpresion.Contains("lataBolivar") = True Or tipoImpresion.Contains("BsMasIva") = True Then

                If DetectarSiEsKit(existeCodigoProducto) = True Then

                    Dim seleccionarproductos As String
                    ' Kit items are the rows whose id_producto equals the kit's code. The code is
                    ' numeric, so it is appended without quotes.
                    seleccionarproductos = "select codigo,descripcion, precio, cantidad, producto_kit, mca, material, navegacion from " & variableconsulta & " where id_producto=" & existeCodigoProducto
                    Dim selecionarProductoskits = C_ConexionBD.ConsultaBD_DataTableReader(seleccionarproductos)
                    Do While selecionarProductoskits.Read


                        codigomDiv = selecionarProductoskits("codigo")
                        nombreProductoDiv = selecionarProductoskits("mca")
                        ' Null columns become "" so the empty-string tests below can pick a
                        ' fallback.
                        nombreProductoDiv = IIf(IsDBNull(selecionarProductoskits("mca")), "", selecionarProductoskits("mca"))
                        cantidadDiv = IIf(IsDBNull(selecionarProductoskits("material")), "", selecionarProductoskits("material"))
                        precioVentaDiv = IIf(IsDBNull(selecionarProductoskits("navegacion")), "", selecionarProductoskits("navegacion"))
                        precioKit = selecionarProductoskits("precio")
                        cantidadproductoKit = IIf(IsDBNull(selecionarProductoskits("producto_kit")), "", selecionarProductoskits("producto_kit"))
                        precioVentaDiv = IIf(IsDBNull(selecionarProductoskits("navegacion")), "", selecionarProductoskits("navegacion"))

                        'añadir filas en el gris




                        filaNueva = grid_productos.RowCount
                        ' filaNueva is the row count read just before Add, used as the index of
                        ' the row Add appends.
                        Dim Indice As Integer = grid_productos.Rows.Add()
                        ' Cell 0 gets navegacion, falling back to the item's precio when
                        ' navegacion is null or empty. Cells 1 to 4 take codigo, material, mca and
                        ' producto_kit.
                        If precioVentaDiv <> "" Then
                            grid_productos.Rows(filaNueva).Cells(0).Value = precioVentaDiv
                        Else
                            grid_productos.Rows(filaNueva).Cells(0).Value = precioKit
                        End If
                        grid_productos.Rows(filaNueva).Cells(1).Value = codigomDiv
                        grid_productos.Rows(filaNueva).Cells(2).Value = cantidadDiv
                        grid_productos.Rows(filaNueva).Cells(3).Value = nombreProductoDiv
                        grid_productos.Rows(filaNueva).Cells(4).Value = cantidadproductoKit
                        grid_productos.Rows(filaNueva).Cells(5).Value = existeCodigoProducto


                    Loop
                    selecionarProductoskits.Close()

                Else
                    'Leemos el registro de la base de datos y lo añadimos a las variables que se muestran en la pantalla
                    codigomDiv = varDatos("descripcion")
                    ' Here codigomDiv holds descripcion and nombreProductoDiv holds codigo. So
                    ' cell 1 shows the name, and cell 0 shows cantidad or, when that is null or
                    ' empty, the code.
                    nombreProductoDiv = varDatos("codigo")

                    cantidadDiv = IIf(IsDBNull(varDatos("cantidad")), "", varDatos("cantidad"))
                    precioVentaDiv = IIf(IsDBNull(varDatos("precio")), "", varDatos("precio"))




                    filaNueva = grid_productos.RowCount
                    Dim Indice As Integer = grid_productos.Rows.Add()

                    If cantidadDiv <> "" Then
                        grid_productos.Rows(filaNueva).Cells(0).Value = cantidadDiv
                    Else
                        grid_productos.Rows(filaNueva).Cells(0).Value = nombreProductoDiv
                    End If
                    grid_productos.Rows(filaNueva).Cells(1).Value = codigomDiv
                    ' Cells 2 and 3 stay "" for these rows, so a later grid click reads
                    ' nombreProducto2 and precioVenta as "" and finds the price in cell 4.
                    grid_productos.Rows(filaNueva).Cells(2).Value = ""
                    grid_productos.Rows(filaNueva).Cells(3).Value = ""
                    grid_productos.Rows(filaNueva).Cells(4).Value = precioVentaDiv
                    grid_productos.Rows(filaNueva).Cells(5).Value = existeCodigoProducto

                End If

            Else


                ' The default looks the product up by its own code. The dollar modes replace this
                ' with a lookup of rows hanging on it by id_producto, and when none exist the Else
                ' branch uses the outer row.
                Dim consulta_Directa As String = "select codigo,descripcion,precio,cantidad,producto_kit,codigo_barras  from " & variableconsulta & " where codigo=" & existeCodigoProducto & ""

                If tipoImpresion.Contains("imprimirSelecionada") = True Or tipoImpresion.Contains("lataBolivar") = True Or tipoImpresion.Contains("BsMasIva") = True Then

                    consulta_Directa = "select codigo,descripcion, precio, cantidad, producto_kit, codigo_barras from " & variableconsulta & "  where id_producto=" & existeCodigoProducto & ""

                ElseIf tipoImpresion.Contains("imprimirDolar") = True Or tipoImpresion.Contains("lataDolar") = True Or tipoImpresion.Contains("DolarMasIva") = True Then

                    consulta_Directa = "select codigo,descripcion, precio, cantidad, producto_kit, codigo_barras from " & variableconsulta & " where id_producto=" & existeCodigoProducto & ""

                End If

                Dim varDatos2 = C_ConexionBD.ConsultaBD_DataTableReader(consulta_Directa)



                ' Only the first returned row is used, even if several items hang on the product.
                If varDatos2.Read Then

                    nombreProductoDiv = varDatos2("descripcion")

                    If tipoImpresion.Contains("imprimirSelecionada") = True Or tipoImpresion.Contains("lataBolivar") = True Or tipoImpresion.Contains("BsMasIva") = True Or tipoImpresion.Contains("imprimirDolar") = True Or tipoImpresion.Contains("lataDolar") = True Or tipoImpresion.Contains("DolarMasIva") = True Then


                        ' In the six named modes the code is left blank, so cell 0 is blank when
                        ' both cantidad and codigo_barras are null or empty.
                        codigomDiv = ""


                    Else

                        codigomDiv = varDatos2("codigo")

                    End If


                    cantidadDiv = IIf(IsDBNull(varDatos2("cantidad")), "", varDatos2("cantidad"))
                    ' Cell 0 prefers cantidad, then codigo_barras, e.g. cantidad null and
                    ' codigo_barras 7501 gives 7501.
                    If cantidadDiv = "" Then
                        cantidadDiv = IIf(IsDBNull(varDatos2("codigo_barras")), "", varDatos2("codigo_barras"))
                    End If

                    precioVentaDiv = IIf(IsDBNull(varDatos2("precio")), "", varDatos2("precio"))
                    filaNueva = grid_productos.RowCount
                    Dim Indice As Integer = grid_productos.Rows.Add()
                    If cantidadDiv <> "" Then
                        grid_productos.Rows(filaNueva).Cells(0).Value = cantidadDiv
                    Else
                        grid_productos.Rows(filaNueva).Cells(0).Value = codigomDiv
                    End If
                    grid_productos.Rows(filaNueva).Cells(1).Value = nombreProductoDiv
                    grid_productos.Rows(filaNueva).Cells(2).Value = ""
                    grid_productos.Rows(filaNueva).Cells(3).Value = ""
                    grid_productos.Rows(filaNueva).Cells(4).Value = precioVentaDiv
                    grid_productos.Rows(filaNueva).Cells(5).Value = existeCodigoProducto


                Else
                    ' No row matched, so the values come from the outer reader, still positioned
                    ' on the current search result.
                    nombreProductoDiv = varDatos.Item("descripcion")
                    If tipoImpresion.Contains("imprimirSelecionada") = True Or tipoImpresion.Contains("lataBolivar") = True Or tipoImpresion.Contains("BsMasIva") = True Or tipoImpresion.Contains("imprimirDolar") = True Or tipoImpresion.Contains("lataDolar") = True Or tipoImpresion.Contains("DolarMasIva") = True Then

                        codigomDiv = ""
                    Else
                        codigomDiv = varDatos("codigo")
                    End If


                    cantidadDiv = IIf(IsDBNull(varDatos("cantidad")), "", varDatos("cantidad"))

                    precioVentaDiv = IIf(IsDBNull(varDatos("precio")), "", varDatos("precio"))


                    filaNueva = grid_productos.RowCount

                    grid_productos.Rows.Add()

                    If cantidadDiv <> "" Then
                        grid_productos.Rows(filaNueva).Cells(0).Value = cantidadDiv
                    Else
                        grid_productos.Rows(filaNueva).Cells(0).Value = codigomDiv
                    End If


                    grid_productos.Rows(filaNueva).Cells(1).Value = nombreProductoDiv
                    grid_productos.Rows(filaNueva).Cells(2).Value = ""
                    grid_productos.Rows(filaNueva).Cells(3).Value = ""
                    grid_productos.Rows(filaNueva).Cells(4).Value = precioVentaDiv
                    grid_productos.Rows(filaNueva).Cells(5).Value = existeCodigoProducto
                End If
                ' Each inner reader is closed before the outer loop reads its next row.
                varDatos2.Close()

            End If
        Loop
        varDatos.Close()

    End Sub


    Private Sub txt_codigoproducto_TextChanged(sender As Object, e As EventArgs) Handles txt_codigoproducto.TextChanged
    End Sub

    Private Sub txt_nombreproducto_TextChanged(sender As Object, e As EventArgs) Handles txt_nombreproducto.TextChanged
    End Sub

    ''' <summary>
    ''' Runs on both Enter and Click, so tabbing into the box also clears the code box and moves the
    ''' highlight.
    ''' </summary>
    Private Sub txt_nombreproducto_Click(sender As Object, e As EventArgs) Handles txt_nombreproducto.Enter, txt_nombreproducto.Click
        txt_codigoproducto.BackColor = C.ObtenercolorTextBox
        txt_nombreproducto.BackColor = C.ObtenerColor_Foco
        txt_codigoproducto.Text = ""
    End Sub

    ''' <summary>
    ''' Mirror of the name-box handler: the code box is highlighted and the name box cleared.
    ''' </summary>
    Private Sub txt_codigoproducto_Click(sender As Object, e As EventArgs) Handles txt_codigoproducto.Enter, txt_codigoproducto.Click
        txt_codigoproducto.BackColor = C.ObtenerColor_Foco
        txt_nombreproducto.BackColor = C.ObtenercolorTextBox
        txt_nombreproducto.Text = ""
    End Sub

    Private Sub txt_codigoproducto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_codigoproducto.KeyDown

        If e.KeyCode = Keys.Enter Then
            grid_productos.Visible = True
            lb_titulogrid.Visible = True
            If txt_codigoproducto.Text <> "" Then
                codigoProduct = txt_codigoproducto.Text
                ' Rows are removed one at a time from the front until none remain, so each search
                ' starts on an empty grid.
                While grid_productos.Rows.Count > 0
                    grid_productos.Rows.RemoveAt(0)
                End While
                Buscarproductoporcodigo()
            Else
                ' An empty code box only shows the warning and leaves the grid as it was.
                Dim result As MsgBoxResult = MsgBox("Debe colocar el código del producto o el nombre del mismo.")
            End If
        End If
    End Sub

    Private Sub bt_buscarnombre_Click(sender As Object, e As EventArgs) Handles bt_buscarnombre.Click
        grid_productos.Visible = True
        lb_titulogrid.Visible = True
        ' The code box is cleared first, so a button search always works from the name.
        txt_codigoproducto.Text = ""


        If txt_nombreproducto.Text <> "" Then
            productoBuscar = txt_nombreproducto.Text

            ' With one or two characters nothing happens and the earlier results stay in the grid.
            If productoBuscar.Length > 2 Then
                While grid_productos.Rows.Count > 0
                    grid_productos.Rows.RemoveAt(0)
                End While
                Buscarproductopornombre()
            End If
        Else
            While grid_productos.Rows.Count > 0
                grid_productos.Rows.RemoveAt(0)
            End While
            ' An empty name box lists every product through cargartodosproductos, while Enter in
            ' the same empty box shows a warning instead.
            cargartodosproductos()
        End If

    End Sub

    Private Sub txt_nombreproducto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_nombreproducto.KeyDown

        If e.KeyCode = Keys.Enter Then
            grid_productos.Visible = True
            lb_titulogrid.Visible = True
            If txt_nombreproducto.Text <> "" Then
                productoBuscar = txt_nombreproducto.Text

                ' Same three-character minimum as the search button.
                If productoBuscar.Length > 2 Then
                    While grid_productos.Rows.Count > 0
                        grid_productos.Rows.RemoveAt(0)
                    End While
                    Buscarproductopornombre()
                End If
            Else
                Dim result As MsgBoxResult = MsgBox("Debe colocar el código del producto o el nombre del mismo.")
            End If
        End If
    End Sub

    Private Sub grid_productos_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles grid_productos.CellClick, grid_productos.CellContentClick
        ' RowIndex -1 is the column header row; clicks there select nothing.
        If e.RowIndex = -1 Then
            Return
        End If

        indiceFila = grid_productos.CurrentRow.Index
        ' Cells 0, 2 and 3 are kept for the label step. Their meaning depends on the branch that
        ' built the row: for non-kit rows cells 2 and 3 are "".
        codigoProducto = grid_productos.Rows(indiceFila).Cells(0).Value.ToString
        nombreProducto2 = grid_productos.Rows(indiceFila).Cells(2).Value.ToString
        precioVenta = grid_productos.Rows(indiceFila).Cells(3).Value.ToString()
        indiceFila = grid_productos.CurrentRow.Index


        ' Cell 1 holds the name for non-kit rows and the item code for kit rows; it is shown as
        ' the current selection.
        lb_nombreproducto.Text = grid_productos.Rows(indiceFila).Cells(1).Value.ToString()

        ' Focus moves to the count box so the user can type the number of labels right after
        ' choosing.
        txt_cantidadetiquetas.Focus()

        txt_cantidadetiquetas.BackColor = C.ObtenerColor_Foco
        txt_codigoproducto.BackColor = C.ObtenercolorTextBox
        txt_nombreproducto.BackColor = C.ObtenercolorTextBox



    End Sub

    Private Sub txt_cantidadetiquetas_OnlynumberPress(sender As Object, e As KeyPressEventArgs)

        ' Digits and control keys such as Backspace pass. Any other key is dropped by setting
        ' Handled, e.g. 5 passes while a and - do not.
        If Char.IsDigit(e.KeyChar) Then 'es un número
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True 'no permite pasar los caracteres
        End If
    End Sub

    Private Sub bt_confirmarcantidad_Click(sender As Object, e As EventArgs) Handles bt_confirmarcantidad.Click


        ' An empty count skips printing, but the grid is hidden below either way.
        If txt_cantidadetiquetas.Text.Length > 0 Then
            cantidadetiquetas = txt_cantidadetiquetas.Text
            ' cargaretiquetasseleccionada runs after cantidadetiquetas is set and before the boxes
            ' are cleared.
            cargaretiquetasseleccionada()
            txt_cantidadetiquetas.Text = ""
            ' The form is reset for the next product: focus and highlight return to the code box
            ' and both search boxes and the name label are emptied.
            txt_codigoproducto.Focus()
            txt_codigoproducto.BackColor = C.ObtenerColor_Foco
            txt_cantidadetiquetas.BackColor = C.ObtenercolorTextBox
            lb_nombreproducto.Text = ""
            txt_nombreproducto.Text = ""
            txt_codigoproducto.Text = ""

        End If
        grid_productos.Visible = False
        lb_titulogrid.Visible = False

    End Sub

End Class
