' Builds and drives a search tree of topics read from an Access database through OLE DB.
' ArmarConsultas fills DataSetTemas with the rows allowed by the depth and search-level limits.
' CargarNodosArbol then turns those rows into TreeView nodes, linking each row to its parent by
' IDTEMA. Selecting a node loads that node's reply text and its read-aloud text, each with its own
' query. The search button strips short and filler words from the typed text and rebuilds the
' whole tree in that order.
Imports System.Data.OleDb

Partial Public Class frmArbol
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Search text checked by ArmarConsultas; it sets the search level and, for Idioma 1 only, the
    ''' depth.
    ''' </summary>
    Dim ConsultaBuscar As String
    Dim DataSetTemas As DataSet
    Dim ExpandiendoNodo As Boolean
    ''' <summary>
    ''' Values 1 to 5 pick the language columns and tables; any other value leaves the previous
    ''' names in place.
    ''' </summary>
    Dim Idioma As Integer
    Dim TextoDescripcion As String
    Dim TextoTablesTextos As String
    Dim PrefijoRespuestas As String
    ''' <summary>
    ''' Upper bound for the NivelBusqueda column, derived from ConsultaBuscar in ArmarConsultas.
    ''' </summary>
    Dim NivelBusquedaMaximo As Integer
    ''' <summary>
    ''' Upper bound for the CPROFUNDIDAD column.
    ''' </summary>
    Dim Profundidad As Integer
    ''' <summary>
    ''' Text handed to the speech object; FraseActual is reset to 0 whenever this text changes.
    ''' </summary>
    Dim TextoLectura As String
    Dim FraseActual As Integer

    ''' <summary>
    ''' Valores de partida del árbol: sin texto de consulta, textos en castellano (columnas ES) y
    ''' hasta el tercer nivel de profundidad.
    ''' </summary>
    Private Sub iniciarVariables()
        strTipoArbol = ""
        ConsultaBuscar = ""
        Idioma = 2
        Profundidad = 3
    End Sub

    Private Sub ArmarConsultas()

        ' "TODAS" anywhere in the text wins over "ALGUNA". For example, "alguna cosa" gives level
        ' 2 and "ayuda" gives 1.
        If ConsultaBuscar.ToUpper.Contains("TODAS") Then
            NivelBusquedaMaximo = 3
        Else
            If ConsultaBuscar.ToUpper.Contains("ALGUNA") Then
                NivelBusquedaMaximo = 2
            Else
                NivelBusquedaMaximo = 1
            End If
        End If

        Select Case Idioma
            Case 1
                TextoDescripcion = "TextoDesCA"
                PrefijoRespuestas = "TextoAyudaCA"
                TextoTablesTextos = "tablaCATextos"
                ' Only exact whole-text matches change Profundidad, so "busco ayuda" keeps the
                ' current depth.
                Select Case ConsultaBuscar.ToUpper()
                    Case "ALGUNA", "BUSCAMOS", "BUSCO", "BUSCAR", "NECESITAMOS", "NECESITO"
                        Profundidad = 1
                    Case "ME PUEDE", "ME PUEDES", "PUEDES", "PUEDE", "AYUDAR", "AYUDARME", "HELP", "ME AYUDAS", "AYUDAS", "AYUDEN", "AYUDAN", "SOCORRO"
                        Profundidad = 3
                    Case "QUIERO"
                        Profundidad = 2
                End Select
            Case 2
                TextoDescripcion = "textoDesES"
                PrefijoRespuestas = "textoAyudaES"
                TextoTablesTextos = "tablaESTextos"
            Case 3
                TextoDescripcion = "textoDesEN"
                PrefijoRespuestas = "textoAyudaEN"
                TextoTablesTextos = "tablaENTextos"
            Case 4
                TextoDescripcion = "textoDesPO"
                PrefijoRespuestas = "textoAyudaPO"
                TextoTablesTextos = "tablaPOTextos"
            Case 5
                TextoDescripcion = "textoDesFR"
                PrefijoRespuestas = "textoAyudaFR"
                TextoTablesTextos = "tablaFRTextos"
        End Select

        Dim conexiondatasets As OleDbConnection
        conexiondatasets = Nothing

        If AbrirConexionNuevo(conexiondatasets) Then
            ' Profundidad and NivelBusquedaMaximo decide which rows can ever appear in the tree.
            ' ORDER BY IDTEXTO fixes the order of sibling nodes.
            Dim SQLSelectTemas As String = "SELECT idVariable," & TextoDescripcion & " AS TEXTODES, IDTEMA, VARIABLE, VARIABLEQ, IDTEXTO, IDIDIOMA, CPROFUNDIDAD FROM tablaArbol WHERE CPROFUNDIDAD<=" & Profundidad & " AND NivelBusqueda<=" & NivelBusquedaMaximo & " ORDER BY IDTEXTO"

            Dim dataAdapterTEMA As New OleDbDataAdapter(SQLSelectTemas, conexiondatasets)

            DataSetTemas = New DataSet("ARBOL")

            ' Reset leaves the set empty, so only the "TEMAS" table filled on the next line is
            ' present.
            DataSetTemas.Reset()

            dataAdapterTEMA.Fill(DataSetTemas, "TEMAS")
            ' If the connection cannot be opened, DataSetTemas keeps its previous contents.
            conexiondatasets.Close()
        End If

    End Sub

    ''' <summary>
    ''' Recursively adds every row whose IDTEMA equals IdPadre under NodoPadre, or at the tree root
    ''' when NodoPadre is Nothing. Each added row's IDTEXTO becomes the parent id for the next
    ''' level, so the first call with 0 builds the whole tree depth-first, in the IDTEXTO order of
    ''' the query.
    ''' </summary>
    Private _
        Sub CargarNodosArbol(ByVal IdPadre As Integer, ByVal NodoPadre As TreeNode)

        Dim dvNiveles As New DataView(DataSetTemas.Tables("TEMAS"))

        ' Builds a filter such as "IDTEMA=5" over the rows already in memory, so no database query
        ' runs per node.
        dvNiveles.RowFilter = DataSetTemas.Tables("TEMAS").Columns("IDTEMA").ColumnName & "=" + IdPadre.ToString

        For Each Renglon As DataRowView In dvNiveles

            ' -1 marks a row whose VARIABLE or VARIABLEQ is null.
            Dim RespuestaId As Integer = -1
            Dim ResultadoId As Integer = -1

            If Not IsDBNull(Renglon("VARIABLE")) Then RespuestaId = Integer.Parse(Renglon("VARIABLE").ToString())
            If Not IsDBNull(Renglon("VARIABLEQ")) Then ResultadoId = Integer.Parse(Renglon("VARIABLEQ").ToString())

            Dim NodoTemporal As TreeNode = New TreeNode

            NodoTemporal.Text = Renglon("TEXTODES").ToString.Trim
            NodoTemporal.Name = Renglon("TEXTODES").ToString.Trim
            ' The Tag carries the row's values, and trvEnlaces_AfterSelect reads them back when
            ' the node is selected.
            NodoTemporal.Tag = New Categoria(Integer.Parse(Renglon("IDTEXTO").ToString), Integer.Parse(
                                                 Renglon("IDTEMA").ToString), Renglon("TEXTODES").ToString.Trim,
                                             Integer.Parse(Renglon("IDIDIOMA").ToString),
                                             RespuestaId, Integer.Parse(Renglon("CPROFUNDIDAD").ToString), ResultadoId)

            If NodoPadre Is Nothing Then
                trvEnlaces.Nodes.Add(NodoTemporal)
            Else
                NodoPadre.Nodes.Add(NodoTemporal)
            End If

            CargarNodosArbol(Integer.Parse(Renglon("IDTEXTO").ToString), NodoTemporal)
        Next

    End Sub

    ''' <summary>
    ''' Returns True only when Open succeeds. The connection is assigned either way, and any
    ''' exception from Open is caught and reported as False. The data source is a relative file
    ''' name.
    ''' </summary>
    Function AbrirConexionNuevo _
   (ByRef conexion As OleDbConnection) As Boolean
        Dim cadenaConn As String
        cadenaConn = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=Datos.accdb"
        conexion = New OleDbConnection(cadenaConn)

        AbrirConexionNuevo = True

        Try
            'abrir la conexion
            conexion.Open()
        Catch ex As Exception
            AbrirConexionNuevo = False
        End Try

    End Function

    Private Sub trvEnlaces_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles trvEnlaces.AfterSelect

        ' While ExpandiendoNodo is set, one selection is ignored, and the flag is cleared after
        ' every selection either way.
        If Not ExpandiendoNodo Then
            VaciarTeclado()
            ' Carga la categoria seleccionada (idTexto que tiene esa descripcion las demas informaciones se van a buscar a los datasets de busqueda)
            Dim c As Categoria = CType(e.Node.Tag, Categoria)
            'Se guarda idTexto en el control para usarlo despues, por si es de Aplicar, descargar la explicacion y todo eso
            txtRespuestaTexto.Tag = c.idTexto

            ' Clears the previous reading state and stops the timer before any new text is loaded,
            ' so a node without text leaves nothing playing.
            LocucionVozTextoLectura.TextoAudio = ""
            TextoLectura = ""
            FraseActual = 0
            tmrLectura.Enabled = False
            txtRespuestaTexto.Text = ""
            If c.idTexto > 0 Then
                TextoLectura = ObtenerFrasesRespuesta(c.idTexto)
                LocucionVozTextoLectura.TextoAudio = TextoLectura
                FraseActual = 0
                ' The timer is switched on only once the full text is loaded, and reading starts
                ' again from sentence 0.
                tmrLectura.Enabled = True
            Else
                txtRespuestaTexto.Text = ""
            End If

            lblPregunta.Text = e.Node.Text

            ' ObtenerRespuesta returns an empty string when no row matches or the connection
            ' fails, which gives the black color below.
            txtRespuestaCliente.Text = ObtenerRespuesta(c.idRespuesta)

            If txtRespuestaCliente.Text.Length > 0 Then
                txtRespuestaCliente.ForeColor = Color.DarkRed
            Else
                txtRespuestaCliente.ForeColor = Color.Black
            End If
        End If
        ExpandiendoNodo = False

    End Sub

    ''' <summary>
    ''' Joins the TextoRes value of every row with the given id into one string, with no separator,
    ''' or returns an empty string.
    ''' </summary>
    Private Function ObtenerRespuesta(IdRespuestaTexto As Long) As String
        Dim Explicacion As String
        Explicacion = ""

        Dim conexion As OleDbConnection
        conexion = Nothing

        If AbrirConexionNuevo(conexion) Then
            Dim sql As String
            ' Table and column names are built from PrefijoRespuestas, so ArmarConsultas must have run with
            ' a known Idioma first. For example, "textoAyudaES" reads the table
            ' "textoAyudaESRespuestas".
            sql = "SELECT  " & PrefijoRespuestas & "Texto AS TextoRes, " & PrefijoRespuestas & "NIdRes FROM  " & PrefijoRespuestas & "Respuestas WHERE " & PrefijoRespuestas & "NIdRes=" & IdRespuestaTexto
            sql = sql & " ORDER BY " & PrefijoRespuestas & "NIdRes ASC"

            Dim Comando As OleDbDataAdapter
            Dim tabla As New DataTable
            Comando = New OleDbDataAdapter(sql, conexion)
            Comando.Fill(tabla)
            Dim dR As DataTableReader
            dR = tabla.CreateDataReader

            While dR.Read
                Explicacion = Explicacion & dR("TextoRes")
            End While
            dR.Close()
            conexion.Close()

        End If

        Return Explicacion
    End Function
    ''' <summary>
    ''' Same query shape as ObtenerRespuesta, but with the fixed prefix "varResultado", so the table
    ''' it reads does not depend on Idioma.
    ''' </summary>
    Private Function ObtenerFrasesRespuesta(IdRespuestaTexto As Long) As String
        Dim Explicacion As String
        Dim ColumnaFraseLee As String
        ColumnaFraseLee = "varResultado"

        Explicacion = ""

        Dim conexion As OleDbConnection
        conexion = Nothing

        If AbrirConexionNuevo(conexion) Then
            Dim sql As String
            sql = "SELECT  " & ColumnaFraseLee & "Texto AS TextoRes, " & ColumnaFraseLee & "NIdRes FROM  " & ColumnaFraseLee & "Respuestas WHERE " & ColumnaFraseLee & "NIdRes=" & IdRespuestaTexto
            sql = sql & " ORDER BY " & ColumnaFraseLee & "NIdRes ASC"

            Dim Comando As OleDbDataAdapter
            Dim tabla As New DataTable
            Comando = New OleDbDataAdapter(sql, conexion)
            Comando.Fill(tabla)
            Dim dR As DataTableReader
            dR = tabla.CreateDataReader

            While dR.Read
                Explicacion = Explicacion & dR("TextoRes")
            End While
            dR.Close()
            conexion.Close()

        End If

        Return Explicacion
    End Function


    Private Sub cmdBuscar_Click(sender As Object, e As EventArgs) Handles cmdBuscar.Click
        If txtBuscar.Text.Length > 0 Then
            pgBuscar.Value = 0
            pgBuscar.Visible = True
            pgBuscar.Refresh()
            VaciarTeclado()
            ' Filtered text goes to BuscarTablaArbol in lower case and trimmed.
            Dim NuevaCadena As String = QuitarArticulosYDeterminantes(txtBuscar.Text)
            'Buscar nuevamente un DataTable y un DataView
            BuscarTablaArbol(NuevaCadena.ToLower.Trim())

            'Limpiar el TreeView
            trvEnlaces.Nodes.Clear()

            'Dar todas las vueltas como si se hubieran abierto de nuevo el formulario y son todos los nuevos datos
            ArmarConsultas()

            ' The tree is rebuilt from the root id 0, after ArmarConsultas has refilled
            ' DataSetTemas.
            CargarNodosArbol(0, Nothing)

            ' An empty tree means no root rows passed the filters, and the user's original text is
            ' then shown in the message.
            If trvEnlaces.Nodes.Count > 0 Then
                lblNoEncontrado.Visible = False
                trvEnlaces.ExpandAll()
            Else
                lblNoEncontrado.Text = "No se encontraron resultados para '" & txtBuscar.Text & "'." & vbNewLine & "Por favor, intente nuevamente."
                lblNoEncontrado.Visible = True
            End If

            pgBuscar.Visible = False
            PanelTeclado.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Keeps only words longer than three characters that are not in the list, comparing in upper
    ''' case. For example, "ayuda para este equipo" becomes "ayuda equipo". Short words such as "DE"
    ''' or "SIN" already fail the length test, and empty pieces from repeated spaces are dropped the
    ''' same way.
    ''' </summary>
    Public Function QuitarArticulosYDeterminantes(ByVal cadena As String) As String

        Dim DelArtDet() As String = {"ESTE", "ESTA", "ESTOS", "ESTAS", "POR", "PARA", "ANTE", "BAJO", "CADA", "CONTRA", "DE", "DESDE", "ENTRE", "HACIA", "HASTA", "MEDIANTE", "SIN", "SEGUN", "SOBRE", "TRAS"}
        Dim Palabras() As String = cadena.Split(" "c)
        Dim StringList As New Generic.List(Of String)
        For Each strPart As String In Palabras
            If (strPart.Length > 3 And Not DelArtDet.Contains(strPart.ToUpper)) Then
                StringList.Add(strPart)
            End If
        Next

        Return String.Join(" ", StringList)
    End Function

End Class
