' Sets up the label-printing form on load. Column widths and visibility follow the role text in
' vcargo. The currency symbol and one touch-panel button per active label printer are then read
' from the database. Clicking a printer button stores its id and passes it to cargaretiqueta. The
' view-all and search buttons empty the product grid and refill it, either with the whole product
' table the role selects or by barcode. The same role text picks the tables for currency and
' products, so the Contains tests in each method must change together when a role is added.
Imports System.Data.OleDb

Partial Public Class frm_imprimiretiquetas
    Inherits System.Windows.Forms.Form

    Dim conn As OleDbConnection
    Dim vcargo As String = ""
    ''' <summary>
    ''' Reset to zero when the exit button closes the form.
    ''' </summary>
    Dim _cantidadetiquetas As Integer

    Private Shared _frm_imprimiretiquetas As frm_imprimiretiquetas
    Dim _conexionBD As ConexionBD
    ''' <summary>
    ''' Id of the product row being read in cargartodosproductos; set back to 0 before each full
    ''' reload.
    ''' </summary>
    Dim product_id As Long

    ''' <summary>
    ''' Held as a string; ClickBoton_Imp assigns the Integer panel value to it, which converts it.
    ''' </summary>
    Dim idImpresora As String
    ''' <summary>
    ''' Captured by the view-all button: a screen point just inside the product grid, and the size
    ''' of the quantity box. Friend scope lets other code in the assembly read them.
    ''' </summary>
    Friend punto As Point
    Friend tamano As Size
    ''' <summary>
    ''' Symbol from the first currency row; it stays Nothing if the table is empty or simbolo is
    ''' null.
    ''' </summary>
    Dim Moneda As String

    Private Sub frm_imprimiretiquetas_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The connection helper must exist before pantallainicial runs, since ObtenerMoneda and
        ' cargarPanelTactil query through it.
        _conexionBD = New ConexionBD(conexBD_LeerDatos)

        ' Widths are percentages of the grid width and add up to 99.9%. For a 1000-pixel grid,
        ' that gives 200, 399, 100, 100 and 200 pixels.
        grid_productos.Columns(0).Width = grid_productos.Width * 20 / 100 'codigo
        grid_productos.Columns(1).Width = grid_productos.Width * 39.9 / 100 'nombre
        grid_productos.Columns(2).Width = grid_productos.Width * 10 / 100 'talla
        grid_productos.Columns(3).Width = grid_productos.Width * 10 / 100 'modelo
        grid_productos.Columns(4).Width = grid_productos.Width * 20 / 100 'precio

        ' These six columns add up to 15+35+10+10+20+10 = 100% of the grid, before the stock
        ' column is shrunk to its minimum.
        grid_seleccion.Columns(0).Width = grid_seleccion.Width * 15 / 100 'codigo
        grid_seleccion.Columns(1).Width = grid_seleccion.Width * 35 / 100 'nombre
        grid_seleccion.Columns(2).Width = grid_seleccion.Width * 10 / 100 'talla
        grid_seleccion.Columns(3).Width = grid_seleccion.Width * 10 / 100 'modelo
        grid_seleccion.Columns(4).Width = grid_seleccion.Width * 20 / 100 'precio
        grid_seleccion.Columns(5).Width = grid_seleccion.Width * 10 / 100 'cantidad
        ' The narrowest width a column takes keeps the stock title column out of view.
        grid_seleccion.Columns(6).Width = grid_seleccion.Columns(6).MinimumWidth 'titulo stock

        ' Contains is a case-sensitive substring test, so any role that includes one of these
        ' words counts; with no role set (vcargo empty) none does.
        If vcargo.Contains("instructor") Or
            vcargo.Contains("conductor") Or
            vcargo.Contains("evaluador") Or
            vcargo.Contains("evaluador externo") Then 'esto lo hago asi para no afectar el otro programa

            grid_productos.Columns(2).Visible = True
            grid_productos.Columns(3).Visible = True

            grid_seleccion.Columns(2).Visible = True
            grid_seleccion.Columns(3).Visible = True

        Else
            grid_productos.Columns(2).Visible = False
            grid_productos.Columns(3).Visible = False

            grid_seleccion.Columns(2).Visible = False
            grid_seleccion.Columns(3).Visible = False

            ' Hiding the size and model columns keeps their Width, so the name column takes it
            ' over; in a 1000-pixel product grid the name column grows from 399 to 599 pixels.
            grid_productos.Columns(1).Width = grid_productos.Columns(1).Width +
                                              grid_productos.Columns(2).Width +
                                              grid_productos.Columns(3).Width

            grid_seleccion.Columns(1).Width = grid_seleccion.Columns(1).Width +
                                              grid_seleccion.Columns(2).Width +
                                              grid_seleccion.Columns(3).Width

        End If

        pantallainicial()

        fr_horizontal.BackColor = c.ObtenerColor_Barras
        GroupBox1.ForeColor = c.Obtenercolorletra
        GroupBox2.ForeColor = c.Obtenercolorletra

    End Sub

    ''' <summary>
    ''' Loads the currency and printer buttons, clears the product label, focuses the code box, then
    ''' lines up the quantity controls with Button1.
    ''' </summary>
    Sub pantallainicial()
        ObtenerMoneda()

        cargarPanelTactil()

        lb_nombreproducto.Text = ""

        txt_codigoproducto.Focus()
        txt_codigoproducto.BackColor = c.ObtenerColor_Foco

        'posicionar todo lo de cantidad
        txt_cantidadetiquetas.Top = Button1.Top
        ' The label ends exactly where the quantity box begins, because its Left is the box's Left
        ' minus the label's own width.
        lb_cantidad.Left = txt_cantidadetiquetas.Left - lb_cantidad.Width
        ' Height / 2 is floating division, rounded when assigned back to Integer. A 23-pixel box
        ' gives 11.5, which rounds to the even 12.
        lb_cantidad.Top = txt_cantidadetiquetas.Top + txt_cantidadetiquetas.Height / 2
        bt_confirmarcantidad.Height = txt_cantidadetiquetas.Height
        bt_confirmarcantidad.Top = txt_cantidadetiquetas.Top

        lb_nombreproducto.Left = txt_cantidadetiquetas.Left


    End Sub

    ''' <summary>
    ''' Reads only the first row. Instructor, conductor and evaluador roles use Instructor_moneda;
    ''' "evaluador externo" needs no separate test because it already contains "evaluador".
    ''' </summary>
    Sub ObtenerMoneda()

        Dim sql As String = "Select * from Moneda"

        If vcargo.Contains("instructor") Or vcargo.Contains("conductor") Or vcargo.Contains("evaluador") Then
            sql = "SELECT * FROM Instructor_moneda"
        End If

        Dim dr As DataTableReader = _conexionBD.ConsultaBD_DataTableReader(sql)

        ' An empty result leaves Moneda unchanged.
        If dr.Read Then
            If Not (IsDBNull(dr("simbolo"))) Then
                Moneda = dr("simbolo")
            End If
        End If
        dr.Close()

    End Sub

    ''' <summary>
    ''' Builds one ObjetoPanel for each printer whose imp_estado is 'a', newest id first.
    ''' </summary>
    Private Sub cargarPanelTactil()
        Dim cc As Integer = 0
        Dim objetos_Imp As New List(Of Object)


        Dim sql As String = "Select * from imp_etiquetas where(imp_estado = 'a') order by imp_id desc"

        Dim dr = _conexionBD.ConsultaBD_DataTableReader(sql)
        While dr.Read
            ' IIf evaluates both arguments, so the column is read even when it is null. This works
            ' because a null column comes back as DBNull rather than failing.
            Dim imp_id As Integer = IIf(IsDBNull(dr("imp_id")), 0, dr("imp_id"))
            Dim imp_nombre As String = IIf(IsDBNull(dr("imp_nombre")), "", dr("imp_nombre"))
            Dim imp_tipo As String = IIf(IsDBNull(dr("imp_tipo")), "", dr("imp_tipo"))
            Dim imp_n As String = IIf(IsDBNull(dr("imp_n")), "", dr("imp_n"))
            Dim imp_k As String = IIf(IsDBNull(dr("imp_k")), "", dr("imp_k"))
            Dim nombre_id As String = ""

            ' The button text names the printer kind, and "matrix" is shown as "matriz". Zebra
            ' printers also get a suffix from the imp_n/imp_k pair: 300 with DPI gives
            ' zebra_zt411, and 200 with PPP gives zebra_zt230_ppp. An unknown type leaves the text
            ' empty, and an unmatched zebra pair leaves just "zebra".
            If imp_tipo.Length > 0 Then
                Select Case imp_tipo
                    Case "laser"
                        nombre_id = "laser"
                    Case "matrix"
                        nombre_id = "matriz"
                    Case "termica"
                        nombre_id = "termica"
                    Case "zebra"
                        nombre_id = "zebra"
                        If imp_n = "203" And imp_k = "DPI" Then
                            nombre_id += "_501xiii"
                        ElseIf imp_n = "300" And imp_k = "DPI" Then
                            nombre_id += "_zt411"
                        ElseIf imp_n = "300" And imp_k = "PPP" Then
                            nombre_id += "_igt4"
                        ElseIf imp_n = "200" And imp_k = "DPI" Then
                            nombre_id += "_zt230"
                        ElseIf imp_n = "200" And imp_k = "PPP" Then
                            nombre_id += "_zt230_ppp"
                        ElseIf imp_n = "203" And imp_k = "PPP" Then
                            nombre_id += "_501xiii_ppp"
                        End If
                End Select
            End If

            objpanel_Imp = New ObjetoPanel

            ' cc Mod 4 cycles 0, 1, 2, 3 across the buttons, and ObtenerColor_panel maps all four
            ' values to the same focus colour.
            Dim mod_cc As Integer = cc Mod 4

            objpanel_Imp.ColorBoton = ObtenerColor_panel(mod_cc)
            objpanel_Imp.AlineacionTextoLabel = ContentAlignment.MiddleCenter
            objpanel_Imp.ColorLetraLabel = lblTitulo.ForeColor

            objpanel_Imp.VisibleLabel = True
            objpanel_Imp.MostrarImagen = False

            objpanel_Imp.TextoLabel = imp_nombre
            objpanel_Imp.TextoBoton = nombre_id
            objpanel_Imp.FuenteTextoBoton = New Font("Arial", 9, FontStyle.Bold)

            objpanel_Imp.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Right
            objpanel_Imp.ColorMarcoBoton = c.ObtenerColor_MarcoBoton
            ' Valor carries the printer id back to ClickBoton_Imp.
            objpanel_Imp.Valor = imp_id
            AddHandler objpanel_Imp.ClickBoton, AddressOf ClickBoton_Imp


            objetos_Imp.Add(objpanel_Imp)
            cc += 1
            ' The whole list is passed after every row, so the panel is redrawn once per printer;
            ' with no active printers it is never called.
            panelEtiquetas.MostrarLista(objetos_Imp)

        End While
        dr.Close()

    End Sub

    ''' <summary>
    ''' Stores the clicked printer's id and shows its button text (the printer kind) in
    ''' lblNomEtiqueta before calling cargaretiqueta with that id.
    ''' </summary>
    Private Sub ClickBoton_Imp(sender As Object, obj As ObjetoPanel)

        Dim id_imp As Integer = obj.Valor

        idImpresora = id_imp

        lblNomEtiqueta.Text = obj.TextoBoton
        cargaretiqueta(id_imp)


    End Sub

    ''' <summary>
    ''' Values 0 to 3 return the focus colour; any other value returns the default Color, which is
    ''' Color.Empty.
    ''' </summary>
    Private Function ObtenerColor_panel(cc As Object) As Color
        Dim nuevo_color As Color


        Select Case cc
            Case 0
                nuevo_color = c.ObtenerColor_Foco
            Case 1
                nuevo_color = c.ObtenerColor_Foco
            Case 2
                nuevo_color = c.ObtenerColor_Foco
            Case 3
                nuevo_color = c.ObtenerColor_Foco
            Case Else

        End Select

        Return nuevo_color

    End Function

    Private Sub bt_salir_imprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_salir_imprimir.Click
        _Instance = Nothing
        _cantidadetiquetas = 0
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns True as soon as one row in the selection table matches, so duplicate rows give the
    ''' same answer as a single row. The parameter hides the product_id field.
    ''' </summary>
    Friend Function productoyaexiste(product_id As Long) As Boolean
        Dim flag As Boolean = False
        Dim dr As DataTableReader = _conexionBD.ConsultaBD_DataTableReader("select * from imp_productos_seleccion where psel_product_id = " & product_id)
        flag = False
        If dr.Read Then
            flag = True
        End If
        dr.Close()

        Return flag
    End Function

    ''' <summary>
    ''' Appends one or more grid rows per product from the table the role selects. It never clears
    ''' the grid, so both callers empty it first.
    ''' </summary>
    Sub cargartodosproductos()
        product_id = 0

        Dim nombre As String
        Dim modelo As String
        Dim codigobarra As String
        Dim talla As String
        Dim precio As String

        Dim id As Integer
        Dim sql As String

        ' Default query: active products flagged 'a' with product_activo 0, 1 or 2, ordered by
        ' product_name2.
        sql = "select * from products where (product_activador = 'a') and (product_cant_palas = 'a') and ((product_activo = '1') or (product_activo = '0') or (product_activo = '2')) order by product_name2"

        'filtro
        If vcargo.Contains("instructor") Or
            vcargo.Contains("conductor") Or
            vcargo.Contains("evaluador") Then
            sql = "select * from products_instructor where (product_activador = 'a') and (product_cant_palas = 'a') order by product_name2"
        End If
        ' The prevention, padel and tennis instructors, whom the test above takes in too, read their own table.
        If vcargo.Contains("instructor prev") Or
            vcargo.Contains("instructor padel") Or
            vcargo.Contains("instructor tenis") Then
            sql = "select * from products_prevencion where (product_activador = 'a') and (product_cant_palas = 'a') order by product_name2"
        End If


        Dim dr As DataTableReader = _conexionBD.ConsultaBD_DataTableReader(sql)


        While dr.Read

            product_id = dr("product_id")

            ' For these roles, a product already in the selection table becomes one row per
            ' matching products_instructor record, with size and model filled. Other products get
            ' a single row with those cells blank.
            If vcargo.Contains("instructor") Or
                vcargo.Contains("conductor") Or
                vcargo.Contains("evaluador") Or
                vcargo.Contains("evaluador externo") Then
                If productoyaexiste(product_id) Then
                    ' Only records with product_activo '1' are read here, so a selected product
                    ' without one adds no row at all.
                    Dim sql_talla As String = "select * From products_instructor Where (product_activador = 'a') and (product_cant_palas = 'a') and (product_activo = '1') AND product_id = " & product_id

                    Dim dr_talla As DataTableReader = _conexionBD.ConsultaBD_DataTableReader(sql_talla)
                    While dr_talla.Read
                        ' There is no null check on these reads, so a null in any of these columns
                        ' fails the conversion to String.
                        nombre = dr_talla("prodins_nombreproduct2")
                        talla = dr_talla("prodins_nombretalla")
                        modelo = dr_talla("prodins_nombreproduct1")
                        precio = dr_talla("prodins_precio_comercial")
                        codigobarra = dr_talla("prodins_codigo_barras")

                        id = grid_productos.RowCount
                        grid_productos.Rows.Add()
                        grid_productos.Rows(id).Cells(0).Value = codigobarra
                        grid_productos.Rows(id).Cells(1).Value = nombre
                        grid_productos.Rows(id).Cells(2).Value = talla
                        grid_productos.Rows(id).Cells(3).Value = modelo
                        grid_productos.Rows(id).Cells(4).Value = precio
                    End While
                    dr_talla.Close()

                Else
                    nombre = dr("product_name2")
                    codigobarra = dr("product_codigo_barras")
                    precio = dr("product_precio_comercial")

                    id = grid_productos.RowCount
                    grid_productos.Rows.Add()
                    grid_productos.Rows(id).Cells(0).Value = codigobarra
                    grid_productos.Rows(id).Cells(1).Value = nombre
                    grid_productos.Rows(id).Cells(2).Value = ""
                    grid_productos.Rows(id).Cells(3).Value = ""
                    grid_productos.Rows(id).Cells(4).Value = precio
                End If
            Else
                nombre = dr("product_name2")
                ' Only this branch guards a null barcode; a null name or price still fails here.
                codigobarra = IIf(IsDBNull(dr("product_codigo_barras")), "", dr("product_codigo_barras"))
                precio = dr("product_precio_comercial")

                id = grid_productos.RowCount
                grid_productos.Rows.Add()
                grid_productos.Rows(id).Cells(0).Value = codigobarra
                grid_productos.Rows(id).Cells(1).Value = nombre
                grid_productos.Rows(id).Cells(2).Value = ""
                grid_productos.Rows(id).Cells(3).Value = ""
                grid_productos.Rows(id).Cells(4).Value = precio
            End If
        End While
        dr.Close()

    End Sub

    Private Sub bt_ver_todos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_ver_todos.Click
        ' Form position plus grid offset gives the grid's top-left corner, nudged 3 pixels right
        ' and 23 down. A form at (100, 50) with the grid at (10, 40) gives (113, 113).
        punto = New Point(Left + grid_productos.Left + 3, Top + grid_productos.Top + 23)
        tamano = txt_cantidadetiquetas.Size
        grid_productos.Visible = True
        lb_titulogrid.Visible = True

        ' Removes rows from the front one at a time until the grid is empty.
        While (grid_productos.Rows.Count > 0)
            grid_productos.Rows.RemoveAt(0)
        End While

        product_id = 0
        cargartodosproductos()
    End Sub

    Private Sub bt_buscarcodigo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_buscarcodigo.Click

        grid_productos.Visible = True
        lb_titulogrid.Visible = True

        txt_nombreproducto.Text = ""

        ' The grid is cleared; a typed code then searches by barcode, and an empty code lists every
        ' product instead.
        While (grid_productos.Rows.Count > 0)
            grid_productos.Rows.RemoveAt(0)
        End While
        If (txt_codigoproducto.Text <> "") Then

            ' codigoProduct hands the typed code to Buscarproductoporcodigo.
            codigoProduct = txt_codigoproducto.Text
            Buscarproductoporcodigo()
        Else
            cargartodosproductos()
        End If

    End Sub

End Class
