Imports System.Data.OleDb
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json 'libreria Json.NET

Partial Public Class frmArbol
    Inherits System.Windows.Forms.Form

    Sub BuscarTablaArbol(ByVal texto As String)

        Dim Conexion As ConexionBD = Nothing
        Dim ConnBD As OleDb.OleDbConnection = Nothing

        If AbrirConexionNuevo(ConnBD) Then

            Conexion = New ConexionBD(ConnBD)
            Conexion.GrabacionBD(uAPI_Cls("ExisteTablaArbol"))

            Dim sel As String = uAPI_Cls("SeleccionarTablaArbol") & acronimo & uAPI_Cls("CondicionIdInstituto") & idInstituto & uAPI_Cls("IrAPaso3_EducacionInfantil") & idCurso & uAPI_Cls("CondicionBuscarTablaArbol")

            'Tratamiento para las palabras a buscar
            Dim PalabrasABuscar() As String = texto.Split(" "c)
            Dim cadenaWhere As String = uAPI_Cls("IrAPaso4_EducacionInfantil")
            ' Each word becomes a '*word*' literal with single quotes doubled, so a quote in the
            ' text cannot end the literal. The patterns are joined with cadenaWhere. Consecutive
            ' spaces give empty words and so a '**' pattern; "casa roja" gives two patterns.
            Dim CondicionWhere As String = String.Join(cadenaWhere, PalabrasABuscar.Select(Function(c) "'*" & c.Replace("'", "''") & "*'" & uAPI_Cls("buscarComoEn_EducacionInfantil_TablaArbol") & "(" & uAPI_Cls("Diminutivo_NombreColumna") & ")"))
            sel = sel & CondicionWhere

            Dim drNov As DataTableReader = Conexion.ConsultaBD_DataTableReader(sel)

            While drNov.Read

                '------------- Actualizamos el ProgressBar -----------------------
                Me.pgBuscar.Refresh()
                ' The loop runs on the UI thread without yielding, so Refresh forces a repaint.
                ' The bar gains 10 per row; the tenth row brings it to 100 and it is reset to 0 at
                ' once.
                With pgBuscar
                    .Value += 10
                End With
                If Not pgBuscar.Value < 100 Then
                    pgBuscar.Value = 0
                End If

                'Obtenemos las variables del DataReader de Buscar del árbol
                Dim idArbol As Integer = drNov.Item(uAPI_Cls("idArbol_nombreColumn"))
                Dim idPadre As Integer = drNov.Item(uAPI_Cls("idPadre_nombreColumn"))
                Dim des As String = drNov.Item(uAPI_Cls("Descripcion_nombreColumn"))
                ' A null group or order is stored as -1. IIf evaluates both branches, so the
                ' column is read twice.
                Dim id_grupo As Integer = IIf(IsDBNull(drNov.Item(uAPI_Cls("id_gruoColumn"))), -1, drNov.Item(uAPI_Cls("id_gruoColumn")))
                Dim id_orden As Integer = IIf(IsDBNull(drNov.Item(uAPI_Cls("id_ordenColumn"))), -1, drNov.Item(uAPI_Cls("id_ordenColumn")))

                'Definimos la consulta a realizar
                Dim insert As String = uAPI_Cls("InsertarIdsBusquedaTablaArbol") & idPadre & uAPI_Cls("ComaId") & idArbol & uAPI_Cls("Completar_Select_InsertTablaArbol") & des.Replace("'", "''") & uAPI_Cls("InsertarDescripcionTablaArbol_EducacionInfantil") & "1" & uAPI_Cls("ComaId") & id_grupo & uAPI_Cls("ComaId") & id_orden & uAPI_Cls("FinInsertTablaArbol")

                'Realizamos la consulta si no existe ya en la LSI
                If Not ExisteNodoPadre(idPadre) Then
                    ' The row is written only when ExisteNodoPadre finds no entry for idPadre in
                    ' the working table.
                    Conexion.GrabacionBD(insert)
                End If

                'Intentamos ver si el nodo actual está en la LSI o no
                If idArbol > 0 Then
                    ' Ids of 0 or less are not followed up the tree.
                    If Not ExisteNodoPadre(idArbol) Then 'No existe el nodo actual en la LSI
                        'Para conseguir traer de la BD todos los padres
                        GuardarPadreTablaArbol(idArbol)
                    End If
                End If

            End While

            drNov.Close()
            ConnBD.Close()

        End If
    End Sub

    Function ExisteNodoPadre(ByVal idPadre As Integer) As Boolean

        Dim Existe As Boolean = False
        Dim Conexion As ConexionBD = Nothing
        Dim ConnBD As OleDb.OleDbConnection = Nothing

        If AbrirConexionNuevo(ConnBD) Then

            Conexion = New ConexionBD(ConnBD)
            Dim sel As String = uAPI_Cls("ExisteNodoPadreTablaArbol") & idPadre

            Dim drNov As DataTableReader = Conexion.ConsultaBD_DataTableReader(sel)

            ' The result is True when the query returns at least one row. It is also False when
            ' the connection cannot be opened.
            If drNov.Read Then
                Existe = True
            End If
            ConnBD.Close()

        End If
        Return Existe
    End Function

    ''' <summary>
    ''' Copies the row selected by idPadre into the working table and then recurses. Recursion ends
    ''' when no row is found, when the row's idArbol is 0 or less, or when ExisteNodoPadre reports
    ''' it present. Each level opens its own connection.
    ''' </summary>
    Sub GuardarPadreTablaArbol(ByVal idPadre As Integer)

        Dim Conexion As ConexionBD = Nothing
        Dim ConnBD As OleDb.OleDbConnection = Nothing

        If AbrirConexionNuevo(ConnBD) Then

            Conexion = New ConexionBD(ConnBD)

            'Si el padre actual no está en la LSI, debemos buscarlo en la BD y guardarlo tambien.
            Dim sel As String = uAPI_Cls("SeleccionarTablaArbol") & acronimo & uAPI_Cls("condicionIdArbol") & idPadre

            Dim drNov As DataTableReader = Conexion.ConsultaBD_DataTableReader(sel)

            If drNov.Read Then

                'Obtenemos las variables del DataReader de Buscar del árbol
                Dim idArbol As Integer = drNov.Item(uAPI_Cls("idArbol_nombreColumn"))
                Dim idPadreNuevo As Integer = drNov.Item(uAPI_Cls("idPadre_nombreColumn"))
                Dim des As String = drNov.Item(uAPI_Cls("Descripcion_nombreColumn"))
                Dim id_grupo As Integer = IIf(IsDBNull(drNov.Item(uAPI_Cls("id_gruoColumn"))), -1, drNov.Item(uAPI_Cls("id_gruoColumn")))
                Dim id_orden As Integer = IIf(IsDBNull(drNov.Item(uAPI_Cls("id_ordenColumn"))), -1, drNov.Item(uAPI_Cls("id_ordenColumn")))

                'Definimos la consulta a realizar
                Dim insert As String = uAPI_Cls("InsertarIdsBusquedaTablaArbol") & idPadreNuevo & uAPI_Cls("ComaId") & idArbol & uAPI_Cls("Completar_Select_InsertTablaArbol") & des.Replace("'", "''") & uAPI_Cls("InsertarDescripcionTablaArbol_EducacionInfantil") & "1" & uAPI_Cls("ComaId") & id_grupo & uAPI_Cls("ComaId") & id_orden & uAPI_Cls("FinInsertTablaArbol")

                ' Here the insert is unconditional, unlike in BuscarTablaArbol.
                Conexion.GrabacionBD(insert)

                'Si tiene padre, buscamos si el padre está en la LSI para añadirlo también
                If idArbol > 0 Then
                    If Not (ExisteNodoPadre(idArbol)) Then 'Si no existe el nodo padre en la LSI
                        GuardarPadreTablaArbol(idArbol)
                    End If
                End If

            End If
            drNov.Close()
            ConnBD.Close()

        End If

    End Sub

    Private Sub CargarFamilias()

        Dim ConnBD As OleDb.OleDbConnection = Nothing

        If AbrirConexionNuevo(ConnBD) Then

            Dim sel As String = uAPI_Cls("SeleccionarFamilias") & idInstituto & uAPI_Cls("IrAPaso3_EducacionInfantil") & idCurso & uAPI_Cls("OrdenarFamilias")

            Dim da As OleDbDataAdapter = New OleDbDataAdapter(sel, ConnBD)

            ds = New DataSet(uAPI_Cls("DatosTitle_EducacionInfantil"))
            ds.Reset()

            da.Fill(ds, uAPI_Cls("FromFamilias"))
            ConnBD.Close()

        End If

    End Sub

#Region " Árbol "

    Private Sub FiltrarCategorias(ByVal filtro As String)

        _nodosEncontrados.Clear()
        For Each objNodoPadre As TreeNode In trvEnlaces.Nodes

            If objNodoPadre IsNot Nothing Then

                ' Every node's Tag must hold a Categoria with a Descripcion. The filter is
                ' compared against the lowercased description with a case-sensitive Contains, so
                ' callers must pass filtro already in lower case.
                Dim objCategoriaPadre As Categoria = objNodoPadre.Tag

                'Si cumple el filtro
                If objCategoriaPadre.Descripcion.ToLower.Contains(filtro) Then
                    _nodosEncontrados.Add(objNodoPadre)
                End If

                ' First pass, with val False: it only collects matches, and nothing is removed
                ' until the tree is rebuilt.
                FiltrarNodo(objNodoPadre, filtro, False)
            End If

        Next
        ' Clearing detaches the roots, so the collected nodes are added back as the only roots.
        trvEnlaces.Nodes.Clear()

        For Each obj As TreeNode In _nodosEncontrados
            ' FiltrarNodo adds both a matching node and its parent, so the list can hold a node
            ' and its ancestor. Find searches every level by Name, and a node already in the
            ' rebuilt tree, directly or under an added ancestor, is skipped.
            Dim tnc() As TreeNode = trvEnlaces.Nodes.Find(obj.Name, True)
            If tnc.Length = 0 Then
                trvEnlaces.Nodes.Add(obj)
            End If
        Next

        For Each objNodoPadre As TreeNode In trvEnlaces.Nodes

            If objNodoPadre IsNot Nothing Then

                Dim objCategoriaPadre As Categoria = objNodoPadre.Tag

                'Si cumple el filtro
                If objCategoriaPadre.Descripcion.ToLower.Contains(filtro) Then
                    _nodosEncontrados.Add(objNodoPadre)
                End If

                ' Second pass, with val True: it prunes non-matching leaves from the rebuilt tree.
                ' _nodosEncontrados grows here but is not read again in this method.
                FiltrarNodo(objNodoPadre, filtro, True)
            End If

        Next

    End Sub
    Private Sub FiltrarNodo(ByVal nod As TreeNode, ByVal filtro As String, ByVal val As Boolean)

        ' Walks nod and its descendants. With val False it collects matching nodes, and for each
        ' matching child also its parent. With val True it removes nodes that do not match and
        ' have no children.
        Dim objCategoria As Categoria = nod.Tag

        'Si cumple el filtro
        If objCategoria.Descripcion.ToLower.Contains(filtro) Then

            If Not val Then
                _nodosEncontrados.Add(nod)
            End If

        Else 'Si no cumple el filtro

            'Es un hijo sin descendencia
            If val Then
                ' Only leaves are removed. A non-matching node keeps its place while it has
                ' children, because its own check runs before its children are pruned.
                If nod.Nodes.Count = 0 Then
                    nod.Remove()
                End If
            End If

        End If

        If nod.Nodes.Count > 0 Then

            'Probamos los hijos, sobre una copia de la lista: quitar uno no hace saltar al siguiente
            For Each objNodoHijo As TreeNode In nod.Nodes.Cast(Of TreeNode).ToList()

                If objNodoHijo IsNot Nothing Then

                    Dim objCategoriaHijo As Categoria = objNodoHijo.Tag

                    If objCategoriaHijo.Descripcion.ToLower.Contains(filtro) Then

                        If Not val Then
                            ' The parent is added here, not the child; the recursive call below
                            ' adds the child.
                            _nodosEncontrados.Add(nod)
                        End If

                    Else 'Si no cumple el filtro

                        'Es un hijo sin descendencia
                        If val Then
                            If objNodoHijo.Nodes.Count = 0 Then
                                objNodoHijo.Remove()
                            End If
                        End If

                    End If

                    FiltrarNodo(objNodoHijo, filtro, val)
                End If
            Next
        End If

    End Sub

#End Region

#Region " Eventos Objetos "

#Region "TextBox's - Teclado"

    Private Sub TextBox_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBuscar.GotFocus
        ' _cajaActiva keeps the last focused TextBox for the on-screen keyboard. LostFocus leaves it set,
        ' because clicking a key button takes focus from the box before the key is written.
        _cajaActiva = sender
        sender.BackColor = Color.Yellow
    End Sub

    Private Sub TextBox_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBuscar.LostFocus
        sender.BackColor = Color.White
    End Sub

    Private Sub txtBuscar_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBuscar.KeyPress
        'Si pulsan ENTER, buscamos el texto en el Arbol
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            ' Enter runs the same search as the button, passing Nothing as the event arguments.
            cmdBuscar_Click(cmdBuscar, Nothing)
        End If
    End Sub

#End Region

    Private Sub LimpiarVistaAcceso()

        'Ponermos vacío el TextBox del Local
        txtRespuestaCliente.Text = ""

        'Limpiamos el respuesta_texto del evento Click
        txtRespuestaTexto.Text = ""


        Me.lblPregunta.Text = uAPI_Cls("PalabraBusquedaPorTitulo")

        'No encontrado
        lblNoEncontrado.Visible = False

    End Sub

    'Evento Click Boton Salir del formulario
    Private Sub cmd_Salir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Salir.Click

        Me.Close()

    End Sub

    'Evento Click del boton Borrar Datos. Limpia el arbol y el formulario en general
    Private Sub cmdBorrarDatos_Click(sender As Object, e As EventArgs) Handles Button1.Click
        LimpiarVistaAcceso()
        txtBuscar.Text = ""
        'Limpiamos el arbol
        trvEnlaces.Nodes.Clear()
        LimpiarSeleccionNodo()
        CargarNodosArbol(0, Nothing)


    End Sub

    'Quita la selección del árbol
    Private Sub LimpiarSeleccionNodo()
        trvEnlaces.SelectedNode = Nothing
    End Sub

    'Evento Click del boton LANZAR NAVEGADOR EXTERNO
    Private Sub cmdLanzarNavegador_Click(sender As Object, e As EventArgs) Handles Button2.Click

        'Si el textBox no esá vacío, lanzamos el navegador
        If txtRespuestaCliente.Text.Length > 0 Then
            ' Process.Start hands the text to the shell, so it opens with whatever program is
            ' associated with it. With no association it throws.
            System.Diagnostics.Process.Start(txtRespuestaCliente.Text)

        End If

    End Sub

    'Evento Closing del formulario
    Private Sub frmArbol_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        'Liberamos el hilo para poder cerrar el frmArbol
        hiloNavegarPagina = Nothing

    End Sub

    'Lanza la ayuda del frmArbol
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        'LLamamos al formulario de ayuda de Arbol
        Dim rutaAyuda As String = EnlacesWeb_Cls("ayudaArbol")
        rutaAyuda &= RutaArchivoAyuda()

        System.Diagnostics.Process.Start(rutaAyuda)

    End Sub

    'La dirección de la ayuda del árbol viene entera de EnlacesWeb_Cls("ayudaArbol"): no se añade ninguna ruta
    Private Function RutaArchivoAyuda() As String
        Return ""
    End Function

    'No hace nada al hacer click en la etiqueta de presentación de la ayuda
    Private Sub Label3_Click(sender As Object, e As EventArgs) Handles Label3.Click

    End Sub

    ''' <summary>
    ''' Activated fires each time the form regains activation, so focus returns to txtBuscar every
    ''' time. That raises GotFocus, which makes it the keyboard target.
    ''' </summary>
    Private Sub frmArbol_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        'Ponemos el foco en el cuadro de texto
        Me.txtBuscar.Focus()
    End Sub

    Private Sub tmrBarra_Tick(sender As Object, e As EventArgs) Handles tmrBarra.Tick

        'Avanzamos el ProgressBar
        With pgBuscar
            ' The bar cycles 0, 10, …, 100 and back to 0, eleven ticks per cycle. It shares
            ' pgBuscar with the search loop.
            If pgBuscar.Value < 100 Then
                .Value += 10
            Else
                pgBuscar.Value = 0
            End If
        End With
    End Sub

#End Region

#Region " LECTOR AUTOMATICO "

    Private Sub tmrLectura_Tick(sender As Object, e As EventArgs) Handles tmrLectura.Tick
        'Vamos cogiendo letras del array, y las vamos añadiendo a la respuesta de texto
        If FraseActual <= TextoLectura.Length - 1 Then
            txtRespuestaTexto.AppendText(TextoLectura(FraseActual))
            FraseActual += 1
        Else
            tmrLectura.Enabled = False

        End If
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

    End Sub

    Private Sub tmrResalto_Tick(sender As Object, e As EventArgs) Handles tmrResalto.Tick
        ' Any colour other than the highlight becomes the highlight on the next tick.
        If Me.Button4.BackColor = _objColor.ObtenerColor_Resalto Then
            Me.Button4.BackColor = _objColor.ObtenercolorFondoBoton
        Else
            Me.Button4.BackColor = _objColor.ObtenerColor_Resalto
        End If
    End Sub

    Private Sub TrackBar1_Scroll(sender As Object, e As EventArgs) Handles TrackBar1.Scroll
        lblNumVelocidad.Text = TrackBar1.Value
        ' Interval is in milliseconds and must be greater than 0, so the TrackBar minimum must be
        ' at least 1. A value of 200 appends five elements per second.
        tmrLectura.Interval = TrackBar1.Value
    End Sub

#End Region

#Region "Teclado"

    'Esconde el teclado en pantalla
    Private Sub VaciarTeclado()
        PanelTeclado.Visible = False
    End Sub

    ''' <summary>
    ''' KeyPress de los botones del teclado personalizado que hemos creado
    ''' </summary>
    ''' <param name="sender">Objeto sobre el que se clicka</param>
    ''' <param name="e">Eventos de Press</param>
    ''' <remarks></remarks>
    Private Sub ControlTeclado(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button24.Click, Button25.Click, Button26.Click, Button27.Click, Button28.Click, Button32.Click, Button33.Click, Button11.Click, Button13.Click, Button10.Click, Button14.Click, Button9.Click, Button15.Click, Button16.Click, Button17.Click, Button21.Click, Button22.Click, Button34.Click, Button35.Click, Button36.Click, Button23.Click, Button29.Click, Button30.Click, Button31.Click, Button12.Click, Button8.Click, Button7.Click, Button19.Click, Button20.Click, Button37.Click
        EscribirTeclado(sender)
    End Sub

    ''' <summary>
    ''' "Escribimos por teclado" en el campo de texto que haya seleccionado, segun lo pulsemos en el teclado personalizado.
    ''' </summary>
    ''' <param name="tecla">Conjunto de teclas QWERTY creadas</param>
    ''' <remarks></remarks>
    Sub EscribirTeclado(ByVal tecla)

        Dim res As Integer
        'Comprobación de si hay algún textbox activo para escribir la tecla pulsada
        If _cajaActiva IsNot Nothing Then

            ' When all text is selected, a key press replaces it, as with a physical keyboard.
            ' This is also true of an empty box.
            If _cajaActiva.SelectionLength = _cajaActiva.Text.Length Then _cajaActiva.Text = ""
            ' Edits always happen at the end of the text, not at the caret.
            _cajaActiva.SelectionStart = _cajaActiva.Text.Length

            Dim objButton As System.Windows.Forms.Button
            objButton = tecla
            If "®£ç".Contains(objButton.Tag) Then
                If objButton.Tag = "®" Then
                    res = Keys.Back
                Else
                    If objButton.Tag = "£" Then
                        res = Keys.Space
                    Else
                        If objButton.Tag = "ç" Then
                            res = Keys.Enter
                            ' Hiding the panel raises VisibleChanged, which shows the other
                            ' elements again.
                            cmdBuscar_Click(cmdBuscar, Nothing)
                            'Escondemos el teclado
                            PanelTeclado.Visible = False
                        End If
                    End If
                End If
            Else
                Dim ch As Char
                ch = objButton.Tag
                ' Asc and Chr convert through the current ANSI code page, so a Tag outside it may
                ' not come back as the same character.
                res = Asc(ch)
            End If

            ' Any runtime error in the edit below is ignored, and execution carries on with the
            ' next statement.
            On Error Resume Next

            If _cajaActiva.ReadOnly = False Then
                ' Backspace on an empty box falls to the else branch and changes nothing.
                If res = Keys.Back And Len(_cajaActiva.Text) > 0 Then
                    _cajaActiva.Text = _cajaActiva.Text.Substring(0, Len(_cajaActiva.Text) - 1)
                Else
                    If res <> Keys.Back And res <> Keys.Enter Then
                        _cajaActiva.Text = _cajaActiva.Text & Chr(res)
                    End If
                End If
                txtBuscar.BackColor = Color.Yellow
            End If

            On Error GoTo 0

        End If
    End Sub

    ''' <summary>
    ''' Evento Mostrar/Esconder teclado
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MostrarTeclado(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMostrarTeclado.Click
        'Si el teclado está visible lo escondemos, si no lo mostramos sobre el árbol
        If PanelTeclado.Visible = True Then
            PanelTeclado.Visible = False
        Else
            ' The keyboard is laid over the tree, which stays hidden while the keyboard shows.
            PanelTeclado.Location = trvEnlaces.Location
            PanelTeclado.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Escondemos los elementos de la pantalla según el valor de visibilidad pasado y la existencia del teclado activo.
    ''' </summary>
    ''' <param name="valVisibilidad">Si el valor es False, escondemos los elementos del formulario, y si es True, los mostramos</param>
    ''' <remarks></remarks>
    Private Sub EsconderLectorVoz(ByVal valVisibilidad As Boolean)
        'Escondemos los elementos del formulario si el teclado está desplegado
        Me.Label2.Visible = valVisibilidad
        Me.lblPregunta.Visible = valVisibilidad
        Me.TrackBar1.Visible = valVisibilidad
        Me.lblNumVelocidad.Visible = valVisibilidad
        Me.txtRespuestaTexto.Visible = valVisibilidad
        Me.txtRespuestaCliente.Visible = valVisibilidad
        Me.Label14.Visible = valVisibilidad
        Me.Button2.Visible = valVisibilidad
        Me.trvEnlaces.Visible = valVisibilidad
        Me.Button3.Visible = valVisibilidad
        Me.LocucionVozTextoLectura.Visible = valVisibilidad

    End Sub

    ''' <summary>
    ''' VisibleChanged also fires when a parent's visibility changes, so the other elements follow
    ''' the panel's effective visibility.
    ''' </summary>
    Private Sub PanelTeclado_VisibleChanged(sender As Object, e As EventArgs) Handles PanelTeclado.VisibleChanged
        'Si el teclado no esta visible metemos en el texto del botoon el teclado...
        If PanelTeclado.Visible <> True Then
            btnMostrarTeclado.Text = uAPI_Cls("mostrarTeclado")
        Else
            btnMostrarTeclado.Text = uAPI_Cls("esconderTeclado")
        End If

        'Si el teclado se vuelve visible, esconde los demás elementos
        EsconderLectorVoz(Not PanelTeclado.Visible)

    End Sub

#End Region

#Region "Ir a la web"

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ' explorer.exe given a web address opens it in the default browser.
        Dim processPath = "explorer.exe"
        Dim myHtmlDocument As String = "http://www.proveedor.example"

        Dim startInfo As ProcessStartInfo
        startInfo = New ProcessStartInfo(processPath, myHtmlDocument)

        startInfo.WindowStyle = ProcessWindowStyle.Normal
        Process.Start(startInfo)
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Dim processPath = "explorer.exe"
        Dim myHtmlDocument As String = "http://www.documentacion.example/manuales"

        Dim startInfo As ProcessStartInfo
        startInfo = New ProcessStartInfo(processPath, myHtmlDocument)

        startInfo.WindowStyle = ProcessWindowStyle.Normal
        Process.Start(startInfo)
    End Sub
#End Region

End Class
