' Looks up the code held in codigoProduct, first among the size/colour variants in
' Talla_color_productos and then among the products in Producto, and appends one row per match to
' grid_productos. Buscarproductoporcodigo builds each query by pasting the code into the SQL text
' with its quotes doubled, and reads the results through C_ConexionBD.ConsultaBD_DataTableReader.
' It calls existerow to decide between two kinds of row: the products linked to a match, or the
' match's own columns. The ID field and web_sku are shared between passes: web_sku picks the
' queries and the row layout, and ID carries the matched id into later queries and into column 5.
' existerow runs on conexBD_LeerDatos rather than C_ConexionBD, so that connection must be open
' before a search starts.
Partial Public Class frm_imprimiretiquetas
    Inherits Form

    ''' <summary>
    ''' Buscarproductoporcodigo sets this to 0 at the start of each search. A variant pass then sets
    ''' it to IDTallaColor and the product pass to IDProducto. The same value goes into column 5 of
    ''' every row added. The parameter of existerow shadows this field.
    ''' </summary>
    Dim ID As Long
    ''' <summary>
    ''' How the shop keeps its codes: "SKU" searches the size/colour variants first, and the
    ''' presentation markers or IND-4 to IND-6 narrow the product pass. Empty: no marker.
    ''' </summary>
    Dim web_sku As String = ""
    ' Names of the code columns of Talla_color_productos and Producto.
    Dim SKU As String = "SKU"
    ''' <summary>
    ''' These column names are pasted into the SQL text without brackets or quotes, so they must
    ''' stay plain identifiers. Renaming one changes which column every pass matches the code
    ''' against.
    ''' </summary>
    Dim CodigoBarra As String = "CodigoBarra"
    Dim CodigoBarra_Presentacion As String = "CodigoBarra_Presentacion"
    ''' <summary>
    ''' These three values are markers looked for inside web_sku, not column names. IND-4 to IND-6
    ''' are written as literals in the product pass.
    ''' </summary>
    Dim Indicador_Presentaciones_manual1 As String = "IND-1"
    Dim Indicador_Presentaciones_manual2 As String = "IND-2"
    Dim Indicador_Presentaciones_manual3 As String = "IND-3"

    ''' <summary>
    ''' True when some product hangs on the size/colour variant (or is the product) with this id.
    ''' </summary>
    Private Function existerow(ByVal ID As Long) As Boolean
        ' OleDb binds ? markers by position and ignores the names passed to AddWithValue, so the
        ' order of the two Add calls sets which marker each value fills. Both markers get the same
        ' id here, and Activo is not checked.
        Dim consulta As New OleDb.OleDbCommand("SELECT IDProducto FROM Producto WHERE IDTallaColor = ? OR IDProducto = ?", conexBD_LeerDatos)
        consulta.Parameters.AddWithValue("@IDTallaColor", ID)
        consulta.Parameters.AddWithValue("@IDProducto", ID)
        ' Only the first row is read, so the result is True when at least one Producto row
        ' matches. This reader is left open.
        Return consulta.ExecuteReader().Read()
    End Function

    ''' <summary>
    ''' Looks up codigoProduct in up to three passes and adds one grid row per match. The first
    ''' two passes search size/colour variants and run only when web_sku holds an SKU marker. The
    ''' third searches products and runs only when neither variant pass found a row. ID ends up
    ''' holding the id of the last row read, or 0 when no query returned a row.
    ''' </summary>
    Public Sub Buscarproductoporcodigo()
        ' These are Strings filled from Object reader values by implicit conversion. A DBNull
        ' converts to String with an error, which is why most reads are wrapped in
        ' IIf(IsDBNull(...), "", ...); a read without that wrap expects the column to hold a
        ' value.
        Dim condicion, descripcion, Codigo, Precio, caracteristicas, descripcioncategoria, idcategoria As String

        ' Reset on each call so that a variant description from an earlier search cannot replace
        ' Condicion in this one.
        Dim descripciontallacolor As String = ""
        ID = 0
        Dim encontrado As Boolean = False
        Dim encontrado2 As Boolean = False
        If encontrado = False Then
            ' String.Contains is case-sensitive, so only these four spellings count: "SkU" matches
            ' none of them. When web_sku is empty the block is skipped, and the product pass uses
            ' its final Else query.
            If web_sku.Contains("SKU") Or web_sku.Contains("sku") Or web_sku.Contains("Sku") Or web_sku.Contains("sKU") Then
                ' A single quote in the code is doubled to stay inside the literal, so O'Neil is
                ' sent as 'O''Neil'. The code is matched against the SKU, the barcode and the
                ' presentation barcode.
                Dim Consulta_sql As String = "SELECT* FROM Talla_color_productos WHERE " & SKU & "='" & Replace(codigoProduct, "'", "''") & "' OR " & CodigoBarra & "='" & Replace(codigoProduct, "'", "''") & "' OR " & CodigoBarra_Presentacion & "='" & Replace(codigoProduct, "'", "''") & "'"
                Dim lector1 As DataTableReader = C_ConexionBD.ConsultaBD_DataTableReader(Consulta_sql)
                ' This is an If and not a loop, so at most one variant, the first row returned, is
                ' used even when several share the code.
                If lector1.Read Then
                    ID = lector1("IDTallaColor")
                    descripciontallacolor = IIf(IsDBNull(lector1("Descripcion")), "", lector1("Descripcion"))
                    ' Set as soon as a variant row is read, before anything is added to the grid.
                    ' This skips the second pass even when the product query below returns no
                    ' rows.
                    encontrado = True
                    If web_sku.Contains("SKU") Or web_sku.Contains("sku") Or web_sku.Contains("Sku") Or web_sku.Contains("sKU") Then
                        ' When products hang on this variant id, those products are listed.
                        ' Otherwise the variant's own SKU, barcode and stock fill the row.
                        If existerow(ID) Then
                            ' In SQL, AND binds tighter than OR, so this means (IDTallaColor=ID
                            ' AND Activo=1) OR (IDProducto=ID AND Activo=1). existerow ignores
                            ' Activo, so it can return True while this query returns nothing, and
                            ' then no row is added.
                            Dim Consultaproducto_con_tallacolor As String = "SELECT* FROM Producto WHERE IDTallaColor=" & ID & " AND Activo=1 OR IDProducto=" & ID & " AND Activo=1 "
                            Dim lector2 As DataTableReader = C_ConexionBD.ConsultaBD_DataTableReader(Consultaproducto_con_tallacolor)
                            Do While lector2.Read

                                ' These four reads have no IsDBNull check, so a null
                                ' Descripcioncategoria, Descripcion, Categoria or Caracteristicas
                                ' cannot be converted.
                                descripcioncategoria = lector2("Descripcioncategoria")
                                descripcion = lector2("Descripcion")
                                idcategoria = lector2("Categoria")

                                caracteristicas = lector2("Caracteristicas")

                                ' The variant's description takes the place of the product's
                                ' Condicion. For example, a variant described as Rojo M shows Rojo
                                ' M for every linked product.
                                If descripciontallacolor <> "" Then
                                    condicion = descripciontallacolor
                                Else
                                    condicion = lector2("Condicion")
                                End If

                                Precio = IIf(IsDBNull(lector2("Precio")), "", lector2("Precio"))
                                ' The row count taken before Add is used as the new row's index. k
                                ' receives the index that Add reports.
                                Dim i As Integer = grid_productos.RowCount
                                Dim k = grid_productos.Rows.Add()
                                If Precio <> "" Then
                                    grid_productos.Rows(i).Cells(0).Value = Precio
                                Else
                                    grid_productos.Rows(i).Cells(0).Value = condicion
                                End If
                                grid_productos.Rows(i).Cells(0).Value = condicion
                                ' Product rows use this layout: 1 the category description, 2 the
                                ' category id, 3 the description, 4 Caracteristicas. Variant rows
                                ' instead put the SKU in 1 and the stock in 4.
                                grid_productos.Rows(i).Cells(1).Value = descripcioncategoria
                                grid_productos.Rows(i).Cells(2).Value = idcategoria
                                grid_productos.Rows(i).Cells(3).Value = descripcion
                                grid_productos.Rows(i).Cells(4).Value = caracteristicas
                                ' Every row of this loop gets the variant id here, not the
                                ' product's own IDProducto.
                                grid_productos.Rows(i).Cells(5).Value = ID


                            Loop
                            lector2.Close()
                        Else
                            ' Variant rows put the barcode (held in descripcion) in column 0, or
                            ' the description when the barcode is empty. The SKU goes in column 1
                            ' and the stock in column 4, and columns 2 and 3 stay blank. Null
                            ' columns read as the product pass reads them.
                            Codigo = IIf(IsDBNull(lector1("SKU")), "", lector1("SKU"))
                            condicion = descripciontallacolor
                            descripcion = IIf(IsDBNull(lector1(CodigoBarra)), "", lector1(CodigoBarra))
                            Precio = IIf(IsDBNull(lector1("Stock")), "0", lector1("Stock"))
                            Dim i As Integer = grid_productos.RowCount
                            Dim k = grid_productos.Rows.Add()
                            If descripcion <> "" Then
                                grid_productos.Rows(i).Cells(0).Value = descripcion
                            Else
                                grid_productos.Rows(i).Cells(0).Value = condicion
                            End If

                            grid_productos.Rows(i).Cells(1).Value = Codigo
                            grid_productos.Rows(i).Cells(2).Value = ""
                            grid_productos.Rows(i).Cells(3).Value = ""
                            grid_productos.Rows(i).Cells(4).Value = Precio
                            grid_productos.Rows(i).Cells(5).Value = ID
                        End If
                    Else
                        ' Unlike the matching reads in the branch above, these read the columns
                        ' directly, so a null SKU, Descripcion, barcode or Stock cannot be
                        ' converted to String.
                        Codigo = lector1("SKU")
                        condicion = lector1("Descripcion")
                        descripcion = lector1(CodigoBarra)
                        Precio = lector1("Stock")
                        Dim i As Integer = grid_productos.RowCount
                        Dim k = grid_productos.Rows.Add()
                        If descripcion <> "" Then
                            grid_productos.Rows(i).Cells(0).Value = descripcion
                        Else
                            grid_productos.Rows(i).Cells(0).Value = condicion
                        End If

                        grid_productos.Rows(i).Cells(1).Value = Codigo
                        grid_productos.Rows(i).Cells(2).Value = ""
                        grid_productos.Rows(i).Cells(3).Value = ""
                        grid_productos.Rows(i).Cells(4).Value = Precio
                        grid_productos.Rows(i).Cells(5).Value = ID
                    End If
                End If
                ' Closed whether or not a row was read.
                lector1.Close()
            End If
        End If
        If encontrado = False Then
            If web_sku.Contains("SKU") Or web_sku.Contains("sku") Or web_sku.Contains("Sku") Or web_sku.Contains("sKU") Then
                ' Matches only the barcode and the presentation barcode. The SKU column is left
                ' out of this pass.
                Dim Consulta_sql As String = "SELECT* FROM Talla_color_productos WHERE " & CodigoBarra & "='" & Replace(codigoProduct, "'", "''") & "' OR " & CodigoBarra_Presentacion & "='" & Replace(codigoProduct, "'", "''") & "'"
                Dim lector As DataTableReader = C_ConexionBD.ConsultaBD_DataTableReader(Consulta_sql)

                If lector.Read Then
                    ID = lector("IDTallaColor")
                    descripciontallacolor = IIf(IsDBNull(lector("Descripcion")), "", lector("Descripcion"))
                    ' Kept separate from encontrado so that the product pass can test both variant
                    ' passes.
                    encontrado2 = True
                    If web_sku.Contains("SKU") Or web_sku.Contains("sku") Or web_sku.Contains("Sku") Or web_sku.Contains("sKU") Then
                        If existerow(ID) Then
                            ' The same AND/OR grouping as in the first pass: only active products
                            ' linked to the variant id, or whose own id equals it.
                            Dim Consultaproducto_con_tallacolor As String = "SELECT* FROM Producto WHERE IDTallaColor=" & ID & " AND Activo=1 OR IDProducto=" & ID & " AND Activo=1 "
                            Dim lector2 As DataTableReader = C_ConexionBD.ConsultaBD_DataTableReader(Consultaproducto_con_tallacolor)
                            Do While lector2.Read

                                descripcioncategoria = lector2("Descripcioncategoria")
                                descripcion = lector2("Descripcion")
                                idcategoria = lector2("Categoria")

                                caracteristicas = lector2("Caracteristicas")

                                If descripciontallacolor <> "" Then
                                    condicion = descripciontallacolor
                                Else
                                    condicion = lector2("Condicion")
                                End If

                                Precio = IIf(IsDBNull(lector2("Precio")), "", lector2("Precio"))
                                Dim i As Integer = grid_productos.RowCount
                                Dim k = grid_productos.Rows.Add()
                                If Precio <> "" Then
                                    grid_productos.Rows(i).Cells(0).Value = Precio
                                Else
                                    grid_productos.Rows(i).Cells(0).Value = condicion
                                End If
                                grid_productos.Rows(i).Cells(0).Value = condicion
                                grid_productos.Rows(i).Cells(1).Value = descripcioncategoria
                                grid_productos.Rows(i).Cells(2).Value = idcategoria
                                grid_productos.Rows(i).Cells(3).Value = descripcion
                                grid_productos.Rows(i).Cells(4).Value = caracteristicas
                                grid_productos.Rows(i).Cells(5).Value = ID


                            Loop
                            lector2.Close()
                        Else
                            ' The variant's own columns, read without null checks.
                            Codigo = lector("SKU")
                            condicion = lector("Descripcion")
                            descripcion = lector(CodigoBarra)
                            Precio = lector("Stock")
                            Dim i As Integer = grid_productos.RowCount
                            Dim k = grid_productos.Rows.Add()
                            If descripcion <> "" Then
                                grid_productos.Rows(i).Cells(0).Value = descripcion
                            Else
                                grid_productos.Rows(i).Cells(0).Value = condicion
                            End If

                            grid_productos.Rows(i).Cells(1).Value = Codigo
                            grid_productos.Rows(i).Cells(2).Value = ""
                            grid_productos.Rows(i).Cells(3).Value = ""
                            grid_productos.Rows(i).Cells(4).Value = Precio
                            grid_productos.Rows(i).Cells(5).Value = ID
                        End If
                    Else
                        Codigo = lector("SKU")
                        condicion = lector("Descripcion")
                        descripcion = lector(CodigoBarra)
                        Precio = lector("Stock")
                        Dim i As Integer = grid_productos.RowCount
                        grid_productos.Rows.Add()
                        If descripcion <> "" Then
                            grid_productos.Rows(i).Cells(0).Value = descripcion
                        Else
                            grid_productos.Rows(i).Cells(0).Value = condicion
                        End If

                        grid_productos.Rows(i).Cells(1).Value = Codigo
                        grid_productos.Rows(i).Cells(2).Value = ""
                        grid_productos.Rows(i).Cells(3).Value = ""
                        grid_productos.Rows(i).Cells(4).Value = Precio
                        grid_productos.Rows(i).Cells(5).Value = ID
                    End If
                End If
                ' Closed whether or not a row was read.
                lector.Close()
            End If
        End If
        ' Runs only when neither variant pass read a row, which includes every search where
        ' web_sku has no SKU marker.
        If encontrado = False And encontrado2 = False Then
            Dim Consultasql As String
            ' The marker picks the columns matched. For example, "SKU" or an empty marker matches
            ' all three code columns, "IND-2" matches both barcodes, and "IND-5" matches the
            ' presentation barcode or the SKU.
            If web_sku.Contains("SKU") Or web_sku.Contains("sku") Or web_sku.Contains("Sku") Or web_sku.Contains("sKU") Then
                Consultasql = "SELECT* FROM Producto WHERE Activo=1 AND (" & SKU & "='" & Replace(codigoProduct, "'", "''") & "' OR " & CodigoBarra & "='" & Replace(codigoProduct, "'", "''") & "' OR " & CodigoBarra_Presentacion & "='" & Replace(codigoProduct, "'", "''") & "')"
            Else
                If web_sku.Contains(Indicador_Presentaciones_manual1) Or web_sku.Contains(Indicador_Presentaciones_manual2) Or web_sku.Contains(Indicador_Presentaciones_manual3) Then
                    ' There are no parentheses, but AND binds tighter than OR, so both
                    ' alternatives keep Activo=1.
                    Consultasql = "SELECT* FROM Producto WHERE Activo=1 AND " & CodigoBarra_Presentacion & "='" & Replace(codigoProduct, "'", "''") & "' OR Activo=1 AND " & CodigoBarra & "='" & Replace(codigoProduct, "'", "''") & "'"
                ElseIf web_sku.Contains("IND-4") Or web_sku.Contains("IND-5") Or web_sku.Contains("IND-6") Then
                    Consultasql = "SELECT* FROM Producto WHERE Activo=1 AND (" & CodigoBarra_Presentacion & "='" & Replace(codigoProduct, "'", "''") & "' OR " & SKU & "='" & Replace(codigoProduct, "'", "''") & "')"
                Else
                    Consultasql = "SELECT* FROM Producto WHERE Activo=1 AND (" & SKU & "='" & Replace(codigoProduct, "'", "''") & "' OR " & CodigoBarra & "='" & Replace(codigoProduct, "'", "''") & "' OR " & CodigoBarra_Presentacion & "='" & Replace(codigoProduct, "'", "''") & "')"
                End If
            End If

            Dim Lector As DataTableReader = C_ConexionBD.ConsultaBD_DataTableReader(Consultasql)
            ' A loop, unlike the variant passes, so every active product sharing the code adds
            ' rows. ID ends with the id of the last product read.
            While Lector.Read
                ID = Lector("IDProducto")
                descripcion = True
                If web_sku.Contains("SKU") Or web_sku.Contains("sku") Or web_sku.Contains("Sku") Or web_sku.Contains("sKU") Then
                    If existerow(ID) Then
                        ' This query has no Activo filter, unlike the variant passes, so inactive
                        ' linked products are listed too. It includes the product itself through
                        ' IDProducto=ID.
                        Dim Consultaproducto_con_tallacolor As String = "SELECT* FROM Producto WHERE (IDTallaColor=" & ID & " OR IDProducto=" & ID & ")"
                        Dim lector2 As DataTableReader = C_ConexionBD.ConsultaBD_DataTableReader(Consultaproducto_con_tallacolor)
                        Do While lector2.Read

                            descripcioncategoria = lector2("Descripcioncategoria")
                            descripcion = lector2("Descripcion")
                            idcategoria = lector2("Categoria")

                            caracteristicas = lector2("Caracteristicas")
                            ' Condicion is used directly here, because no variant description
                            ' applies in this pass.
                            condicion = lector2("Condicion")

                            Precio = IIf(IsDBNull(lector2("Precio")), "", lector2("Precio"))
                            Dim i As Integer = grid_productos.RowCount
                            Dim k = grid_productos.Rows.Add()
                            ' Column 0 shows the price when there is one. A null Precio becomes
                            ' "", so Condicion shows instead.
                            If Precio <> "" Then
                                grid_productos.Rows(i).Cells(0).Value = Precio
                            Else
                                grid_productos.Rows(i).Cells(0).Value = condicion
                            End If
                            grid_productos.Rows(i).Cells(1).Value = descripcioncategoria
                            grid_productos.Rows(i).Cells(2).Value = idcategoria
                            grid_productos.Rows(i).Cells(3).Value = descripcion
                            grid_productos.Rows(i).Cells(4).Value = caracteristicas
                            grid_productos.Rows(i).Cells(5).Value = ID
                        Loop
                        lector2.Close()
                    Else
                        Codigo = IIf(IsDBNull(Lector("SKU")), "", Lector("SKU"))
                        condicion = Lector("Descripcion")
                        descripcion = IIf(IsDBNull(Lector(CodigoBarra)), "", Lector(CodigoBarra))
                        ' When the barcode is empty or null the presentation barcode is used. For
                        ' example, a null CodigoBarra and a presentation barcode of P1 put P1 in
                        ' column 0.
                        If descripcion = "" Then
                            descripcion = IIf(IsDBNull(Lector(CodigoBarra_Presentacion)), "", Lector(CodigoBarra_Presentacion))
                        End If
                        ' A null stock is shown as 0 rather than left blank.
                        Precio = IIf(IsDBNull(Lector("Stock")), "0", Lector("Stock"))

                        Dim i As Integer = grid_productos.RowCount
                        Dim k = grid_productos.Rows.Add()
                        If descripcion <> "" Then
                            grid_productos.Rows(i).Cells(0).Value = descripcion
                        Else
                            grid_productos.Rows(i).Cells(0).Value = condicion
                        End If
                        grid_productos.Rows(i).Cells(1).Value = Codigo
                        grid_productos.Rows(i).Cells(2).Value = ""
                        grid_productos.Rows(i).Cells(3).Value = ""
                        grid_productos.Rows(i).Cells(4).Value = Precio
                        grid_productos.Rows(i).Cells(5).Value = ID
                    End If
                Else
                    Codigo = IIf(IsDBNull(Lector("SKU")), "", Lector("SKU"))
                    ' With any IND marker, a product with both barcodes empty leaves column 0
                    ' blank instead of showing its Descripcion.
                    If web_sku.Contains(Indicador_Presentaciones_manual1) Or web_sku.Contains(Indicador_Presentaciones_manual2) Or web_sku.Contains(Indicador_Presentaciones_manual3) Or web_sku.Contains("IND-4") Or web_sku.Contains("IND-5") Or web_sku.Contains("IND-6") Then
                        condicion = ""
                    Else
                        condicion = Lector("Descripcion")
                    End If
                    ' Column 0 prefers the barcode, then the presentation barcode, then condicion.
                    descripcion = IIf(IsDBNull(Lector(CodigoBarra)), "", Lector(CodigoBarra))
                    If descripcion = "" Then
                        descripcion = IIf(IsDBNull(Lector(CodigoBarra_Presentacion)), "", Lector(CodigoBarra_Presentacion))
                    End If
                    Precio = IIf(IsDBNull(Lector("Stock")), "0", Lector("Stock"))

                    Dim i As Integer = grid_productos.RowCount
                    Dim k = grid_productos.Rows.Add()
                    If descripcion <> "" Then
                        grid_productos.Rows(i).Cells(0).Value = descripcion
                    Else
                        grid_productos.Rows(i).Cells(0).Value = condicion
                    End If
                    ' Rows without linked products use the variant layout: the SKU in column 1 (""
                    ' when null), columns 2 and 3 blank, and the stock in column 4.
                    grid_productos.Rows(i).Cells(1).Value = Codigo
                    grid_productos.Rows(i).Cells(2).Value = ""
                    grid_productos.Rows(i).Cells(3).Value = ""
                    grid_productos.Rows(i).Cells(4).Value = Precio
                    grid_productos.Rows(i).Cells(5).Value = ID
                End If
            End While
            ' Closed only after every matching product has been read, because existerow and the
            ' nested queries run while it is still open.
            Lector.Close()

        End If

    End Sub

End Class
