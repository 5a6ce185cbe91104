' Moves products chosen in grid_productos into two selection grids and loads one label template
' from the ETIQUETAS table. When Enter is pressed in the quantity box, the typed text goes into
' cantidadetiquetas. cargaretiquetasseleccionada then copies the product row at indiceFila once
' into grid_seleccion as a summary row, and once per label into grid_seleccion_2.
' cargaretiqueta(indice) reads one template row and turns its flag columns into booleans and its
' layout columns into numbers. From these it builds the Etiqueta kept in ETQ, and it also sets
' textvistaprevia, nombrecortado and whether frImprimirAPartir is visible.
Imports System.Drawing.Printing
Imports Microsoft.Reporting.WinForms

Partial Public Class frm_imprimiretiquetas
    Inherits System.Windows.Forms.Form

    Dim objColor As Colorear                 'objeto que servirá para llamar a la clase que le pone el color


    Dim objConexionBD As ConexionBD
    Dim indiceproducto As Integer
    ''' <summary>
    ''' Replaced each time cargaretiqueta finds a row; when the id matches no row, the previous
    ''' template stays in place.
    ''' </summary>
    Dim ETQ As Etiqueta
    ''' <summary>
    ''' Set by cargaretiqueta to one of two text values; left unchanged when its source column is
    ''' null or no template row is found.
    ''' </summary>
    Dim textvistaprevia As String
    ''' <summary>
    ''' First value cargaretiqueta reads from the template row, set to empty when the column is
    ''' null; a non-empty value decides whether frImprimirAPartir is shown.
    ''' </summary>
    Dim nombrecortado As String


    ''' <summary>
    ''' Adds the product at row indiceFila of grid_productos as one summary row in
    ''' grid_seleccion, then one row per label in grid_seleccion_2. When indiceFila points to no
    ''' row, as before any product is listed, nothing is added.
    ''' </summary>
    Public Sub cargaretiquetasseleccionada()
        If indiceFila >= grid_productos.RowCount Then Return
        Dim indicepos_grid_temporal As Integer = 0
        Dim indicepos_grid_2 As Integer = 0
        ' The count taken before Rows.Add is used as the index of the new row; with 3 rows already
        ' present, the new row is addressed as 3.
        indicepos_grid_temporal = grid_seleccion.RowCount
        grid_seleccion.Rows.Add()
        grid_seleccion.Rows(indicepos_grid_temporal).Cells(0).Value = grid_productos.Rows(indiceFila).Cells(0).Value
        grid_seleccion.Rows(indicepos_grid_temporal).Cells(1).Value = grid_productos.Rows(indiceFila).Cells(1).Value
        grid_seleccion.Rows(indicepos_grid_temporal).Cells(2).Value = grid_productos.Rows(indiceFila).Cells(2).Value
        grid_seleccion.Rows(indicepos_grid_temporal).Cells(3).Value = grid_productos.Rows(indiceFila).Cells(3).Value
        grid_seleccion.Rows(indicepos_grid_temporal).Cells(4).Value = grid_productos.Rows(indiceFila).Cells(4).Value
        ' Column 5 of the selection receives the quantity text as typed, so product column 5
        ' shifts to column 6; only columns 0 to 4 keep the same position in both grids.
        grid_seleccion.Rows(indicepos_grid_temporal).Cells(5).Value = cantidadetiquetas
        grid_seleccion.Rows(indicepos_grid_temporal).Cells(6).Value = grid_productos.Rows(indiceFila).Cells(5).Value

        ' Val reads the leading number of the text: "3" gives 3 and "3 uds" gives 3, while "" or
        ' "abc" gives 0, which skips the loop and leaves only the summary row. "2.5" gives 2.5, so
        ' i takes the values 1 and 2 and two detail rows are added.
        Dim cantidad As Double = Val(cantidadetiquetas)
        For i As Double = 1 To cantidad

            ' Same count-before-add indexing. Values are copied from the summary row just added
            ' rather than from grid_productos, so both grids carry identical product data.
            indicepos_grid_2 = grid_seleccion_2.RowCount
            grid_seleccion_2.Rows.Add()
            grid_seleccion_2.Rows(indicepos_grid_2).Cells(0).Value = grid_seleccion.Rows(indicepos_grid_temporal).Cells(0).Value
            grid_seleccion_2.Rows(indicepos_grid_2).Cells(1).Value = grid_seleccion.Rows(indicepos_grid_temporal).Cells(1).Value
            grid_seleccion_2.Rows(indicepos_grid_2).Cells(2).Value = grid_seleccion.Rows(indicepos_grid_temporal).Cells(2).Value
            grid_seleccion_2.Rows(indicepos_grid_2).Cells(3).Value = grid_seleccion.Rows(indicepos_grid_temporal).Cells(3).Value
            grid_seleccion_2.Rows(indicepos_grid_2).Cells(4).Value = grid_seleccion.Rows(indicepos_grid_temporal).Cells(4).Value
            ' Each detail row stands for a single label, so the column 5 values in
            ' grid_seleccion_2 add up to the number of loop passes.
            grid_seleccion_2.Rows(indicepos_grid_2).Cells(5).Value = 1
            grid_seleccion_2.Rows(indicepos_grid_2).Cells(6).Value = grid_seleccion.Rows(indicepos_grid_temporal).Cells(6).Value

        Next

    End Sub

    ''' <summary>
    ''' cantidadetiquetas must be set before cargaretiquetasseleccionada runs because that method
    ''' reads the field. Nothing is merged: each Enter adds new rows, and pressing Enter again after
    ''' the reset adds the same product again, since indiceFila is not cleared.
    ''' </summary>
    Private Sub txt_cantidadetiquetas_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_cantidadetiquetas.KeyDown
        ' Any other key leaves the grids and text boxes untouched.
        If e.KeyCode = Keys.Enter Then

            ' The raw text is stored without checks; any conversion happens later through Val.
            cantidadetiquetas = txt_cantidadetiquetas.Text
            cargaretiquetasseleccionada()
            ' Clearing the inputs and moving focus back to the code box readies the form for the
            ' next product, while indiceFila keeps pointing at the last one.
            txt_cantidadetiquetas.Text = ""
            txt_nombreproducto.Text = ""
            txt_codigoproducto.Text = ""
            txt_codigoproducto.Focus()
            txt_codigoproducto.BackColor = C.ObtenerColor_Foco
            txt_cantidadetiquetas.BackColor = C.ObtenercolorTextBox

            lb_nombreproducto.Text = ""
        End If
    End Sub

    'funcion que nos va a traer las etiquetas para imprimir
    Private Sub cargaretiqueta(indice As Integer)
        ' indice is an Integer, so the query is the fixed text followed by its decimal digits; 4
        ' gives "... where id_etiquetas = 4".
        Dim StrQuery As String = "SELECT * FROM ETIQUETAS where id_etiquetas = " & indice & ""
        Dim dtr_etiquetas As Data.DataTableReader

        ' Only the first row of the reader is used; any further rows with the same id are ignored.
        dtr_etiquetas = C_ConexionBD.ConsultaBD_DataTableReader(StrQuery)
        ' With no matching row, ETQ, textvistaprevia, nombrecortado and the frame all keep their
        ' previous values, and the reader is still closed at the end.
        If dtr_etiquetas.Read Then

            nombrecortado = IIf(IsDBNull(dtr_etiquetas(TextosOcultos.Obtener(29280))), "", dtr_etiquetas(TextosOcultos.Obtener(29280)))
            ' An empty value leaves frImprimirAPartir as it was. Three specific values hide it,
            ' and any other non-empty value shows it.
            If nombrecortado.Length > 0 Then
                If nombrecortado = TextosOcultos.Obtener(4383) Or nombrecortado = TextosOcultos.Obtener(9031) Or nombrecortado = TextosOcultos.Obtener(26525) Then
                    frImprimirAPartir.Visible = False
                Else
                    frImprimirAPartir.Visible = True
                End If
            End If

            'cargo los valores que me llegan en el datareader
            Dim tamano_etiq As Integer = IIf(IsDBNull(dtr_etiquetas(TextosOcultos.Obtener(20057))), 0, dtr_etiquetas(TextosOcultos.Obtener(29267)))
            Dim nombre_etiqueta As String = IIf(IsDBNull(dtr_etiquetas("NOMBRE_ETQ")), "", dtr_etiquetas("NOMBRE_ETQ"))
            ' Each flag column becomes True only when it is non-null and equal to the single text
            ' from TextosOcultos.Obtener(4389); null or any other value gives False. The same
            ' pattern repeats down to opcion_etiqueta_2.
            Dim codigo_producto As Boolean = False
            If IsDBNull(dtr_etiquetas("CODIGO_PRODUCTO_ETQ")) = False Then
                If dtr_etiquetas("CODIGO_PRODUCTO_ETQ") = TextosOcultos.Obtener(4389) Then
                    codigo_producto = True
                End If
            End If
            Dim nombre_producto As Boolean = False
            If IsDBNull(dtr_etiquetas("NOMBRE_PRODUCTO_ETQ")) = False Then
                If dtr_etiquetas("NOMBRE_PRODUCTO_ETQ") = TextosOcultos.Obtener(4389) Then
                    nombre_producto = True
                End If
            End If
            Dim pvp As Boolean = False
            If IsDBNull(dtr_etiquetas("PVP_ETQ")) = False Then
                If dtr_etiquetas("PVP_ETQ") = TextosOcultos.Obtener(4389) Then
                    pvp = True
                End If
            End If

            Dim referencia_producto As Boolean = False
            If IsDBNull(dtr_etiquetas("REFERENCIA_ETQ")) = False Then
                If dtr_etiquetas("REFERENCIA_ETQ") = TextosOcultos.Obtener(4389) Then
                    referencia_producto = True
                End If
            End If
            Dim PROVEEDOR_ETQ As Boolean = False
            If IsDBNull(dtr_etiquetas("PROVEEDOR_ETQ")) = False Then
                If dtr_etiquetas("PROVEEDOR_ETQ") = TextosOcultos.Obtener(4389) Then
                    PROVEEDOR_ETQ = True
                End If
            End If
            Dim PRECIO_COSTO_ETQ As Boolean = False
            If IsDBNull(dtr_etiquetas("PRECIO_COSTO_ETQ")) = False Then
                If dtr_etiquetas("PRECIO_COSTO_ETQ") = TextosOcultos.Obtener(4389) Then
                    PRECIO_COSTO_ETQ = True
                End If
            End If
            Dim FECHA_ADQUISICION_ETQ As Boolean = False
            If IsDBNull(dtr_etiquetas("FECHA_ADQUISICION_ETQ")) = False Then
                If dtr_etiquetas("FECHA_ADQUISICION_ETQ") = TextosOcultos.Obtener(4389) Then
                    FECHA_ADQUISICION_ETQ = True
                End If
            End If
            Dim DESCUENTO1_ETQ As Boolean = False
            If IsDBNull(dtr_etiquetas("DESCUENTO_PVP_ETQ")) = False Then
                If dtr_etiquetas("DESCUENTO_PVP_ETQ") = TextosOcultos.Obtener(4389) Then
                    DESCUENTO1_ETQ = True
                End If
            End If
            Dim DESCUENTO2_ETQ As Boolean = False
            If IsDBNull(dtr_etiquetas("DESCUENTO_PVP_ETQ_2")) = False Then
                If dtr_etiquetas("DESCUENTO_PVP_ETQ_2") = TextosOcultos.Obtener(4389) Then
                    DESCUENTO2_ETQ = True
                End If
            End If

            Dim MARCA_PRODUCTO_ETQ As Boolean = False
            If IsDBNull(dtr_etiquetas("MARCA_PRODUCTO_ETQ")) = False Then
                If dtr_etiquetas("MARCA_PRODUCTO_ETQ") = TextosOcultos.Obtener(4389) Then
                    MARCA_PRODUCTO_ETQ = True
                End If
            End If
            Dim CODIGO_BARRAS_ETQ As Boolean = False
            If IsDBNull(dtr_etiquetas("CODIGO_BARRAS_ETQ")) = False Then
                If dtr_etiquetas("CODIGO_BARRAS_ETQ") = TextosOcultos.Obtener(4389) Then
                    CODIGO_BARRAS_ETQ = True
                End If
            End If
            Dim PRECIO_TARIFA_1 As Boolean = False
            If IsDBNull(dtr_etiquetas("PRECIO_TARIFA_1")) = False Then
                If dtr_etiquetas("PRECIO_TARIFA_1") = TextosOcultos.Obtener(4389) Then
                    PRECIO_TARIFA_1 = True
                End If
            End If
            Dim PRECIO_TARIFA_2 As Boolean = False
            If IsDBNull(dtr_etiquetas("PRECIO_TARIFA_2")) = False Then
                If dtr_etiquetas("PRECIO_TARIFA_2") = TextosOcultos.Obtener(4389) Then
                    PRECIO_TARIFA_2 = True
                End If
            End If
            ' Unlike the boolean flags, this column is kept as text in the field: the
            ' Obtener(4389) value when it matches, the Obtener(3437) value otherwise. A null
            ' column skips the assignment.
            If IsDBNull(dtr_etiquetas(TextosOcultos.Obtener(19556))) = False Then
                If dtr_etiquetas(TextosOcultos.Obtener(19556)) = TextosOcultos.Obtener(4389) Then
                    textvistaprevia = TextosOcultos.Obtener(4389)
                Else
                    textvistaprevia = TextosOcultos.Obtener(3437)
                End If
            End If
            Dim opcion_etiqueta_1 As Boolean = False
            If IsDBNull(dtr_etiquetas(TextosOcultos.Obtener(19690))) = False Then
                If dtr_etiquetas(TextosOcultos.Obtener(19690)) = TextosOcultos.Obtener(4389) Then
                    opcion_etiqueta_1 = True
                End If
            End If
            Dim opcion_etiqueta_2 As Boolean = False
            If IsDBNull(dtr_etiquetas(TextosOcultos.Obtener(20184))) = False Then
                If dtr_etiquetas(TextosOcultos.Obtener(20184)) = TextosOcultos.Obtener(4389) Then
                    opcion_etiqueta_2 = True
                End If
            End If

            ' Layout numbers default to 0 when their column is null; non-null values are converted
            ' implicitly to Integer.
            Dim altura As Integer = IIf(IsDBNull(dtr_etiquetas(TextosOcultos.Obtener(20227))), 0, dtr_etiquetas(TextosOcultos.Obtener(20227)))
            Dim anchura As Integer = IIf(IsDBNull(dtr_etiquetas(TextosOcultos.Obtener(20230))), 0, dtr_etiquetas(TextosOcultos.Obtener(20230)))
            Dim filas As Integer = IIf(IsDBNull(dtr_etiquetas(TextosOcultos.Obtener(20233))), 0, dtr_etiquetas(TextosOcultos.Obtener(20233)))
            Dim columnas As Integer = IIf(IsDBNull(dtr_etiquetas(TextosOcultos.Obtener(20236))), 0, dtr_etiquetas(TextosOcultos.Obtener(20236)))
            Dim fuente_tamano As Integer = IIf(IsDBNull(dtr_etiquetas(TextosOcultos.Obtener(19567))), 0, dtr_etiquetas(TextosOcultos.Obtener(19567)))
            Dim fuente_letra As Integer = IIf(IsDBNull(dtr_etiquetas(TextosOcultos.Obtener(20239))), 0, dtr_etiquetas(TextosOcultos.Obtener(20239)))
            Dim fuente_texto As Integer = IIf(IsDBNull(dtr_etiquetas(TextosOcultos.Obtener(20242))), 0, dtr_etiquetas(TextosOcultos.Obtener(20242)))
            ' Font type defaults to 1 rather than 0 when the column is null.
            Dim tipoletra As Integer = IIf(IsDBNull(dtr_etiquetas(TextosOcultos.Obtener(19793))), 1, dtr_etiquetas(TextosOcultos.Obtener(19793)))
            Dim margen_superior As Integer = IIf(IsDBNull(dtr_etiquetas(TextosOcultos.Obtener(20253))), 0, dtr_etiquetas(TextosOcultos.Obtener(20253)))
            Dim margen_inferior As Integer = IIf(IsDBNull(dtr_etiquetas(TextosOcultos.Obtener(20283))), 0, dtr_etiquetas(TextosOcultos.Obtener(20283)))
            Dim margen_izquierda As Integer = IIf(IsDBNull(dtr_etiquetas(TextosOcultos.Obtener(20315))), 0, dtr_etiquetas(TextosOcultos.Obtener(20315)))
            Dim margen_derecha As Integer = IIf(IsDBNull(dtr_etiquetas(TextosOcultos.Obtener(20334))), 0, dtr_etiquetas(TextosOcultos.Obtener(20334)))

            Dim dato_texto As String = IIf(IsDBNull(dtr_etiquetas(TextosOcultos.Obtener(19774))), 0, dtr_etiquetas(TextosOcultos.Obtener(19774)))
            ' A null date becomes the current date and time at the moment the template is loaded.
            Dim fecha_etiqueta As Date = IIf(IsDBNull(dtr_etiquetas(TextosOcultos.Obtener(20355))), Now, dtr_etiquetas(TextosOcultos.Obtener(20355)))

            ' cargo las propiedades de la etiqueta
            ETQ = New Etiqueta(CStr(tamano_etiq), nombre_etiqueta, codigo_producto, nombre_producto, pvp, referencia_producto, PROVEEDOR_ETQ, PRECIO_COSTO_ETQ, FECHA_ADQUISICION_ETQ, DESCUENTO1_ETQ, DESCUENTO2_ETQ, MARCA_PRODUCTO_ETQ, CODIGO_BARRAS_ETQ, PRECIO_TARIFA_1, PRECIO_TARIFA_2,
                              opcion_etiqueta_1, opcion_etiqueta_2, altura, anchura, filas, columnas, fuente_tamano, fuente_letra, fuente_texto, tipoletra, margen_superior, margen_inferior, margen_izquierda, margen_derecha, dato_texto, fecha_etiqueta)
        End If
        ' Runs whether or not a row was read.
        dtr_etiquetas.Close()   'cerrar datareader
    End Sub

End Class
