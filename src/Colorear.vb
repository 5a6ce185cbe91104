''' <summary>
''' Applies a colour scheme from the colores table to a Windows Forms form and all its nested
''' controls, and answers related per-form permission queries. ColorearFormulario is the entry
''' point. It first loads the names of controls to disable, then picks a scheme row through
''' ObtenerIndicecol and loads it with ColorFormPadre into the string fields, and only then walks
''' the controls, handing each container to the recursive ColorearControles. Each colour is stored
''' as three numbers joined by the Chr(227) separator and is parsed into a Color when used; the
''' Obtener properties expose the same fields with fixed fallback colours. AumentarIndicecol moves
''' the stored scheme index forward, and when EsNuevoEquipo is set, the texts met during colouring
''' are gathered and written to Procesos_Guardados.
''' </summary>
Public Class Colorear

    ''' <summary>
    ''' ColorFormPadre fills these colour fields, and both the Obtener properties and the colouring
    ''' routines read them. Each one holds three integer components joined by Chr(227), or the
    ''' string "0" when its column was null.
    ''' </summary>
    Dim Var_ColorPadre As String
    Dim Var_ColorHijo As String
    Dim Var_ColorNieto As String
    Dim Var_ColorBisNieto As String
    Dim Var_ColorFondoTextBox As String
    Dim Var_ColorFondoBoton As String
    Dim Var_Color_Letra As String
    Dim Var_ColorZoom1 As String
    Dim Var_ColorZoom2 As String
    Dim Var_ColorZoom3 As String
    Dim Var_ColorZoom4 As String
    Dim Var_ColorBarras As String
    Dim Var_ColorFoco As String
    Dim Var_ColorResalto As String
    Dim Var_Color_Marco_Boton As String
    Dim Var_ColorLetraBoton As String
    Dim Var_ColorFondoGrid As String
    Dim Var_ColorFondoLista As String
    Dim Var_ColorCabeceraGrid As String
    Dim Var_ColorLetraBotonPanel As String
    Dim Var_ColorBordeGrid As String
    Dim Var_Campo3 As String
    Dim Var_Campo4 As String

    ''' <summary>
    ''' AddNombreFormularioAcumulador adds texts here during colouring. The list may hold repeats,
    ''' which GrabarProceso checks against the table before inserting.
    ''' </summary>
    Dim ProcesosGuardados As New List(Of String)
    ''' <summary>
    ''' Every query here uses this shared connection, both through OleDbDataAdapter and through
    ''' ConexionBD.
    ''' </summary>
    Dim Conexion As OleDb.OleDbConnection
    ''' <summary>
    ''' disco and proc are always concatenated with no separator into the value matched against the
    ''' disco column of colores, usu_no_modificar and colores_formularios_nula.
    ''' </summary>
    Dim disco As String
    Dim proc As String
    ''' <summary>
    ''' This is the caller name. The part before its first dash is the parent process name used in
    ''' the permission and disabled-control queries, and usu_conectados uses the whole name as its
    ''' key.
    ''' </summary>
    Dim formularioLlamador As String
    ''' <summary>
    ''' When set, control texts are collected during colouring. The constructor clears it, and
    ''' GrabarProceso clears it again after writing.
    ''' </summary>
    Dim EsNuevoEquipo As Boolean = True

    Dim ContadorBusquedas_Spool As Long

    ''' <summary>
    ''' Set by ColorearFormulario before any recursion. ColorearControles reads it, so it must not
    ''' run first.
    ''' </summary>
    Dim controlesDesactivados As List(Of String)

    ''' <summary>
    ''' Stores the connection and keys without running any query. The colour fields stay unset until
    ''' ColorearFormulario runs, so before that the Obtener properties return their fallbacks.
    ''' </summary>
    Public Sub New(ByVal Conexion As OleDb.OleDbConnection, ByVal disco As String, ByVal proc As String, ByVal llamador As String)
        formularioLlamador = llamador
        Me.Conexion = Conexion
        Me.disco = disco
        Me.proc = proc
        EsNuevoEquipo = False
    End Sub

    ''' <summary>
    ''' Splits the stored string on Chr(227) and uses the first three parts as red, green and blue;
    ''' "10&lt;sep&gt;200&lt;sep&gt;30" gives Color.FromArgb(10, 200, 30). Any failure returns the
    ''' fallback instead of raising. Failures include an unset field, the "0" written for a null
    ''' column (one part only, so index 1 throws) and a part outside 0 to 255.
    ''' </summary>
    Public ReadOnly Property ObtenerColorPadre() As Color
        Get
            Try
                Dim datosColor(3) As String
                datosColor = Split(Var_ColorPadre, CStr(Chr(227)))
                Return Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
            Catch ex As Exception
                Return Color.WhiteSmoke
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Uses the same parse as ObtenerColorPadre. ColorearControles uses this colour for panels and
    ''' group boxes at nesting level 2.
    ''' </summary>
    Public ReadOnly Property ObtenercolorHijo() As Color
        Get
            Try
                Dim datosColor(3) As String
                datosColor = Split(Var_ColorHijo, CStr(Chr(227)))
                Return Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
            Catch ex As Exception
                Return Color.Gray
            End Try
        End Get
    End Property

    ''' <summary>
    ''' ColorearControles uses this colour for panels and group boxes at nesting level 3.
    ''' </summary>
    Public ReadOnly Property ObtenercolorNieto() As Color
        Get
            Try
                Dim datosColor(3) As String
                datosColor = Split(Var_ColorNieto, CStr(Chr(227)))
                Return Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
            Catch ex As Exception
                Return Color.DarkGray
            End Try
        End Get
    End Property

    ''' <summary>
    ''' ColorearControles uses this colour for panels and group boxes at nesting level 4 and deeper.
    ''' </summary>
    Public ReadOnly Property ObtenercolorBisNieto() As Color
        Get
            Try
                Dim datosColor(3) As String
                datosColor = Split(Var_ColorBisNieto, CStr(Chr(227)))
                Return Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
            Catch ex As Exception
                Return Color.WhiteSmoke
            End Try
        End Get
    End Property

    Public ReadOnly Property ObtenercolorTextBox() As Color
        Get
            Try
                Dim datosColor(3) As String
                datosColor = Split(Var_ColorFondoTextBox, CStr(Chr(227)))
                Return Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
            Catch ex As Exception
                Return Color.White
            End Try
        End Get
    End Property

    Public ReadOnly Property ObtenercolorFondoBoton() As Color
        Get
            Try
                Dim datosColor(3) As String
                datosColor = Split(Var_ColorFondoBoton, CStr(Chr(227)))
                Return Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
            Catch ex As Exception
                Return Color.White
            End Try
        End Get
    End Property

    Public ReadOnly Property Obtenercolorletra() As Color
        Get
            Try
                Dim datosColor(3) As String
                datosColor = Split(Var_Color_Letra, CStr(Chr(227)))
                Return Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
            Catch ex As Exception
                Return Color.Black
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The four zoom colours apply only to buttons named Boton__ZoomMas1 to Boton__ZoomMas4, in
    ''' that order, and replace only their fill colour.
    ''' </summary>
    Public ReadOnly Property ObtenercolorZoom1() As Color
        Get
            Try
                Dim datosColor(3) As String
                datosColor = Split(Var_ColorZoom1, CStr(Chr(227)))
                Return Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
            Catch ex As Exception
                Return Color.Gray
            End Try
        End Get
    End Property

    Public ReadOnly Property ObtenercolorZoom2() As Color
        Get
            Try
                Dim datosColor(3) As String
                datosColor = Split(Var_ColorZoom2, CStr(Chr(227)))
                Return Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
            Catch ex As Exception
                Return Color.Gray
            End Try
        End Get
    End Property

    Public ReadOnly Property ObtenercolorZoom3() As Color
        Get
            Try
                Dim datosColor(3) As String
                datosColor = Split(Var_ColorZoom3, CStr(Chr(227)))
                Return Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
            Catch ex As Exception
                Return Color.Gray
            End Try
        End Get
    End Property

    Public ReadOnly Property ObtenercolorZoom4() As Color
        Get
            Try
                Dim datosColor(3) As String
                datosColor = Split(Var_ColorZoom4, CStr(Chr(227)))
                Return Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
            Catch ex As Exception
                Return Color.Gray
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Var_ColorBarras colours panels or group boxes whose name contains "resalto" and also the
    ''' title bar of MonthCalendar controls.
    ''' </summary>
    Public ReadOnly Property ObtenerColor_Barras() As Color
        Get
            Try
                Dim datosColor(3) As String
                datosColor = Split(Var_ColorBarras, CStr(Chr(227)))
                Return Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
            Catch ex As Exception
                Return Color.Gray
            End Try
        End Get
    End Property

    Public ReadOnly Property ObtenerColor_Foco() As Color
        Get
            Try
                Dim datosColor(3) As String
                datosColor = Split(Var_ColorFoco, CStr(Chr(227)))
                Return Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
            Catch ex As Exception
                Return Color.Yellow
            End Try
        End Get
    End Property

    Public ReadOnly Property ObtenerColor_Resalto() As Color
        Get
            Try
                Dim datosColor(3) As String
                datosColor = Split(Var_ColorResalto, CStr(Chr(227)))
                Return Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
            Catch ex As Exception
                Return Color.Yellow
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Every coloured button gets this border colour through FlatAppearance.BorderColor, which only
    ''' shows when the button's FlatStyle is Flat.
    ''' </summary>
    Public ReadOnly Property ObtenerColor_MarcoBoton() As Color
        Get
            Try
                Dim datosColor(3) As String
                datosColor = Split(Var_Color_Marco_Boton, CStr(Chr(227)))
                Return Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
            Catch ex As Exception
                Return Color.Silver
            End Try
        End Get
    End Property

    Public ReadOnly Property ObtenerColor_Letra_Boton() As Color
        Get
            Try
                Dim datosColor(3) As String
                datosColor = Split(Var_ColorLetraBoton, CStr(Chr(227)))
                Return Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
            Catch ex As Exception
                Return Color.Black
            End Try
        End Get
    End Property

    Public ReadOnly Property ObtenerColor_Cabecera_Grid() As Color
        Get
            Try
                Dim datosColor(3) As String
                datosColor = Split(Var_ColorCabeceraGrid, CStr(Chr(227)))
                Return Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
            Catch ex As Exception
                Return Color.Black
            End Try
        End Get
    End Property

    Public ReadOnly Property ObtenerColor_Fondo_Grid() As Color
        Get
            Try
                Dim datosColor(3) As String
                datosColor = Split(Var_ColorFondoGrid, CStr(Chr(227)))
                Return Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
            Catch ex As Exception
                Return Color.Black
            End Try
        End Get
    End Property

    Public ReadOnly Property ObtenerColor_Fondo_Lista() As Color
        Get
            Try
                Dim datosColor(3) As String
                datosColor = Split(Var_ColorFondoLista, CStr(Chr(227)))
                Return Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
            Catch ex As Exception
                Return Color.White
            End Try
        End Get
    End Property

    Public ReadOnly Property ObtenerColor_Color_Letra_Boton_Panel() As Color
        Get
            Try
                Dim datosColor(3) As String
                datosColor = Split(Var_ColorLetraBotonPanel, CStr(Chr(227)))
                Return Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
            Catch ex As Exception
                Return Color.Black
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Reads Var_ColorBordeGrid, which the colouring routines use as the grid's selection
    ''' background.
    ''' </summary>
    Public ReadOnly Property ObtenerColor_Color_Foco_Grid() As Color
        Get
            Try
                Dim datosColor(3) As String
                datosColor = Split(Var_ColorBordeGrid, CStr(Chr(227)))
                Return Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
            Catch ex As Exception
                Return Color.White
            End Try
        End Get
    End Property

    Public ReadOnly Property ObtenerColor_Campo3() As Color
        Get
            Try
                Dim datosColor(3) As String
                datosColor = Split(Var_Campo3, CStr(Chr(227)))
                Return Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
            Catch ex As Exception
                Return Color.White
            End Try
        End Get
    End Property

    Public ReadOnly Property ObtenerColor_Campo4() As Color
        Get
            Try
                Dim datosColor(3) As String
                datosColor = Split(Var_Campo4, CStr(Chr(227)))
                Return Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
            Catch ex As Exception
                Return Color.White
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Chooses the scheme row code. It starts at 1 and is overridden by each known database name
    ''' found in the connection's DataSource; the names are checked in order, so the last match
    ''' wins. Finally, the indicecol column of the colores row for disco &amp; proc replaces it when
    ''' such a row exists. If that query fails, the name-based value is returned.
    ''' </summary>
    Public Function ObtenerIndicecol() As Integer
        Dim sql As String
        Dim dbR As System.Data.DataTableReader = Nothing

        Dim Indicecol As Integer = 1


        If Me.Conexion.DataSource.Contains("NUEVOS_DESARROLLOS") Then
            Indicecol = 3
        End If

        If Me.Conexion.DataSource.Contains("GMAOM_CANARIAS") Then
            Indicecol = 1
        End If

        If Me.Conexion.DataSource.Contains("GMAOM_DORSAZA") Then
            Indicecol = 2
        End If

        If Me.Conexion.DataSource.Contains("Monitoreo_Tuneles") Then
            Indicecol = 4
        End If
        If Me.Conexion.DataSource.Contains("ALCANTARILLADO_GMAOM") Then
            Indicecol = 4
        End If

        If Me.Conexion.DataSource.Contains("GMAOM_VELNOREL") Then
            Indicecol = 3
        End If

        If Me.Conexion.DataSource.Contains("GMAOM_MAHOMA") Then
            Indicecol = 5
        End If

        If Me.Conexion.DataSource.Contains("GMAOM_NUEVO_AGUILAS") Then
            Indicecol = 3
        End If

        If Me.Conexion.DataSource.Contains("GMAOM_FUSTES") Then
            Indicecol = 2
        End If

        If Me.Conexion.DataSource.Contains("GMAOM_MADR_SER") Then
            Indicecol = 1
        End If

        If Me.Conexion.DataSource.Contains("GMAOM_AGUAS_MEDINA") Then
            Indicecol = 2
        End If

        If Me.Conexion.DataSource.Contains("LANRERIA") Then
            Indicecol = 4
        End If

        ' Fill opens a closed connection for the query and leaves it as it found it, so this works
        ' whether Conexion is open or not.
        Try
            sql = "select indicecol from colores where disco='" & Me.disco & Me.proc & "'"

            Dim da As New OleDb.OleDbDataAdapter(sql, Me.Conexion)
            Dim dt As New DataTable()
            da.Fill(dt)
            dbR = dt.CreateDataReader
            ' Only the first matching row counts; with no row the name-based value stands. CInt of
            ' a null value throws, and the catch then keeps the name-based index.
            If dbR.Read Then
                Indicecol = CInt(dbR.GetValue(0))
            End If

        Catch ex As Exception

        End Try

        If dbR IsNot Nothing Then
            dbR.Close()
        End If

        Return Indicecol

    End Function

    ''' <summary>
    ''' Loads the colour fields from the colores row whose codigo equals codigoform. When no row
    ''' matches or the query fails, the fields keep their previous values. ColorearFormulario passes
    ''' ObtenerIndicecol here, so codigo and indicecol share one numbering.
    ''' </summary>
    Private Sub ColorFormPadre(ByVal codigoform As Integer)

        Dim sql As String
        Dim dbR As System.Data.DataTableReader = Nothing

        Try
            ' The row is read once into a DataTable, so the reader below works on that copy and
            ' holds no connection while the fields are filled.
            sql = "select color,colorKm,colorPunto,colordatos,combocabecera,colorcelda,colorpestaña,colorConectividad,colorConmutadores,colorseccionamiento,FontSize,fontStyle,colorRamificaciones,fondhistoria,fondodatos,fondocabecera,botonesdatos,marcoBotones,fuente,colorZ1,ColorZ2,ColorZ3,ColorZ4,colorBarras,colorFoco,colorResalto,marcoBotones,colorlletreroBoton,colorCabeceraGrid,colorFondoGrid,colorFondoLista,colorLetraPanel,colorfondoGrid,campo3,campo4 from colores where codigo=" & codigoform

            Dim da As New OleDb.OleDbDataAdapter(sql, Me.Conexion)
            Dim dt As New DataTable()
            da.Fill(dt)
            dbR = dt.CreateDataReader
            If dbR.Read Then
                ' Each field is paired with the column named on its own line. A null column is
                ' stored as "0", which the parsers reject, so the matching Obtener property
                ' returns its fallback and Resume Next in the colouring code skips that
                ' assignment.
                Var_ColorPadre = CStr(IIf(IsDBNull(dbR.Item("color")), 0, dbR.Item("color")))
                Var_ColorHijo = CStr(IIf(IsDBNull(dbR.Item("colorKm")), 0, dbR.Item("colorKm")))
                Var_ColorNieto = CStr(IIf(IsDBNull(dbR.Item("colorPunto")), 0, dbR.Item("colorPunto")))
                Var_ColorBisNieto = CStr(IIf(IsDBNull(dbR.Item("colordatos")), 0, dbR.Item("colordatos")))
                Var_ColorFondoTextBox = CStr(IIf(IsDBNull(dbR.Item("combocabecera")), 0, dbR.Item("combocabecera")))
                Var_Color_Letra = CStr(IIf(IsDBNull(dbR.Item("colorpestaña")), 0, dbR.Item("colorpestaña")))
                Var_ColorFondoBoton = CStr(IIf(IsDBNull(dbR.Item("colorcelda")), 0, dbR.Item("colorcelda")))
                Var_ColorZoom1 = CStr(IIf(IsDBNull(dbR.Item("colorConectividad")), 0, dbR.Item("colorConectividad")))
                Var_ColorZoom2 = CStr(IIf(IsDBNull(dbR.Item("colorConmutadores")), 0, dbR.Item("colorConmutadores")))
                Var_ColorZoom3 = CStr(IIf(IsDBNull(dbR.Item("colorseccionamiento")), 0, dbR.Item("colorseccionamiento")))
                Var_ColorZoom4 = CStr(IIf(IsDBNull(dbR.Item("FontSize")), 0, dbR.Item("FontSize")))
                Var_ColorBarras = CStr(IIf(IsDBNull(dbR.Item("fontStyle")), 0, dbR.Item("fontStyle")))
                Var_ColorFoco = CStr(IIf(IsDBNull(dbR.Item("colorRamificaciones")), 0, dbR.Item("colorRamificaciones")))
                Var_ColorResalto = CStr(IIf(IsDBNull(dbR.Item("fondhistoria")), 0, dbR.Item("fondhistoria")))
                Var_Color_Marco_Boton = CStr(IIf(IsDBNull(dbR.Item("fondodatos")), 0, dbR.Item("fondodatos")))
                Var_ColorLetraBoton = CStr(IIf(IsDBNull(dbR.Item("fondocabecera")), 0, dbR.Item("fondocabecera")))
                Var_ColorFondoGrid = CStr(IIf(IsDBNull(dbR.Item("fuente")), 0, dbR.Item("fuente")))
                Var_ColorCabeceraGrid = CStr(IIf(IsDBNull(dbR.Item("marcoBotones")), 0, dbR.Item("marcoBotones")))
                Var_ColorLetraBotonPanel = CStr(IIf(IsDBNull(dbR.Item("botonesdatos")), 0, dbR.Item("botonesdatos")))
                Var_ColorBordeGrid = CStr(IIf(IsDBNull(dbR.Item("ColorZ2")), 0, dbR.Item("ColorZ2")))
                Var_Campo3 = CStr(IIf(IsDBNull(dbR.Item("ColorZ3")), 0, dbR.Item("ColorZ3")))
                Var_Campo4 = CStr(IIf(IsDBNull(dbR.Item("ColorZ4")), 0, dbR.Item("ColorZ4")))
            End If

            ' This close releases the reader on success. The check after the Try handles the path
            ' where an exception skipped this line.
            dbR.Close()

        Catch ex As Exception

        End Try


        If dbR IsNot Nothing Then
            dbR.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns True unless usu_no_modificar has at least one row for the parent process, the form
    ''' and disco &amp; proc, in which case it returns False. A caller name containing
    ''' _PadreSuperposiciones, in any letter case, replaces the form argument with that fixed name.
    ''' For example, caller "Obras-2" and form "frmA" look up nombreform "Obras" and proceso "frmA".
    ''' </summary>
    Public Function ObtenerRestriccionModificar(ByVal formulario As String) As Boolean

        ObtenerRestriccionModificar = True
        Dim sProcesoPadre As String = formularioLlamador
        If LCase(formularioLlamador).Contains(LCase("_PadreSuperposiciones")) Then
            formulario = "_PadreSuperposiciones"
        End If

        If formularioLlamador.Contains("-") Then
            ' Splitting on "-" keeps only the text before the first dash; a caller name with no
            ' dash is used whole.
            sProcesoPadre = formularioLlamador.Split("-"c)(0)
        End If
        Dim Sql As String = "Select usuario from usu_no_modificar where nombreform='" & sProcesoPadre & "' and " & _
        "proceso='" & formulario & "' and disco='" & Me.disco & Me.proc & "' order by usuario"

        Dim Conex As New ConexionBD(Me.Conexion)

        Dim drU As DataTableReader = Conex.ConsultaBD_DataTableReader(Sql)

        ' Any matching row, whichever user it names, is enough to return False.
        If drU.Read Then
            ObtenerRestriccionModificar = False
        End If

        drU.Close()

    End Function

    ''' <summary>
    ''' Lists the controlform names in colores_formularios_nula for the parent process, the form and
    ''' disco &amp; proc, sorted. ColorearFormulario stores the result in controlesDesactivados, and
    ''' an empty list means nothing is disabled.
    ''' </summary>
    Private Function ColoresFormularioNULO(ByVal formulario As String) As List(Of String)

        Dim datos As New List(Of String)

        Dim sProcesoPadre As String = formularioLlamador
        If formularioLlamador.Contains("-") Then
            sProcesoPadre = formularioLlamador.Split("-"c)(0)
        End If
        Dim Sql As String = "Select controlform from colores_formularios_nula WHERE codigoform='" & sProcesoPadre & "' and " & _
        "proceso='" & formulario & "' and disco='" & Me.disco & Me.proc & "' order by controlform"

        Dim Conex As New ConexionBD(Me.Conexion)

        Dim dR As DataTableReader = Conex.ConsultaBD_DataTableReader(Sql)

        While dR.Read
            datos.Add(CStr(dR("controlform")))
        End While

        dR.Close()

        Return datos

    End Function

    ''' <summary>
    ''' This is the entry point for colouring, and the order of steps matters: the disabled names
    ''' must be loaded before any control is tested, and the colour fields before any split. Direct
    ''' children of the form are coloured here with level-1 rules (Var_ColorPadre for panels), and
    ''' each container's contents go to ColorearControles at level 2.
    ''' </summary>
    Public Sub ColorearFormulario(ByRef form As Form)

        Dim Nombre_Formulario As String = form.Name

        ' Forms opened for a _PadreSuperposiciones caller share one configuration, matching the
        ' substitution in ObtenerRestriccionModificar.
        If LCase(formularioLlamador).Contains(LCase("_PadreSuperposiciones")) Then
            Nombre_Formulario = "_PadreSuperposiciones"
        End If

        controlesDesactivados = Me.ColoresFormularioNULO(Nombre_Formulario)

        ' ObtenerIndicecol runs its own query first, and its result is the codigo of the colores
        ' row to load.
        ColorFormPadre(Me.ObtenerIndicecol)

        Dim datosColor(3) As String
        Dim datosColor_bordeBoton(3) As String
        ' The button border colour is split once and reused for every button in the loop.
        datosColor_bordeBoton = Split(Var_Color_Marco_Boton, CStr(Chr(227)))

        ' Each control's children are coloured before the control itself, so work proceeds
        ' bottom-up within each container.
        For Each control As Control In form.Controls
            ' With Resume Next, a failing statement is skipped and the loop goes on. Examples are
            ' reading the Tag of a control that has none, or parsing an unset colour. On Error
            ' GoTo 0 at the end of each pass switches this off again.
            On Error Resume Next
            ' Menus with these names are not descended into, but the menu control itself still
            ' passes through the colouring below.
            If Not control.Name = "mnuxProcesos" And Not control.Name = "MenuPrincipal" And Not control.Name = "Menu_Secundario" Then
                If control.HasChildren Then
                    ColorearControles(control, 2)
                End If
            End If
            ' A Tag containing NOCOLOREO leaves the control uncoloured and skips the disable and
            ' logo steps, though its children were already coloured above.
            If Not control.Tag.ToString.Contains("NOCOLOREO") Then
                ' datosColor is chosen by type here and applied by type further down. For a type
                ' none of these branches names, it keeps the value left by the previous control.
                If (TypeOf (control) Is Panel) Or (TypeOf (control) Is GroupBox) Then

                    If InStr(LCase(control.Name), "resalto") > 0 Then
                        datosColor = Split(Var_ColorBarras, CStr(Chr(227)))
                    Else
                        datosColor = Split(Var_ColorPadre, CStr(Chr(227)))
                    End If
                Else
                    ' Input-like controls share Var_ColorFondoTextBox as their background.
                    If (TypeOf (control) Is TextBox) Or (TypeOf (control) Is ComboBox) Or (TypeOf (control) Is ProgressBar) Or (TypeOf (control) Is MaskedTextBox) Or (TypeOf (control) Is NumericUpDown) Then
                        datosColor = Split(Var_ColorFondoTextBox, CStr(Chr(227)))
                    Else
                        If (TypeOf (control) Is ListBox) Then
                            datosColor = Split(Var_ColorFondoLista, CStr(Chr(227)))

                        Else
                            ' Labels, check boxes, radio buttons and track bars take
                            ' Var_Color_Letra, which is applied below as text colour rather than
                            ' background.
                            If (TypeOf (control) Is Label) Or (TypeOf (control) Is CheckBox) Or (TypeOf (control) Is RadioButton) Or (TypeOf (control) Is TrackBar) Then
                                datosColor = Split(Var_Color_Letra, CStr(Chr(227)))
                            Else
                                If (TypeOf (control) Is Button) Then
                                    If control.Name = "Boton__ZoomMas1" Then
                                        datosColor = Split(Var_ColorZoom1, CStr(Chr(227)))
                                    Else
                                        If control.Name = "Boton__ZoomMas2" Then
                                            datosColor = Split(Var_ColorZoom2, CStr(Chr(227)))
                                        Else
                                            If control.Name = "Boton__ZoomMas3" Then
                                                datosColor = Split(Var_ColorZoom3, CStr(Chr(227)))
                                            Else
                                                If control.Name = "Boton__ZoomMas4" Then
                                                    datosColor = Split(Var_ColorZoom4, CStr(Chr(227)))
                                                Else
                                                    datosColor = Split(Var_ColorFondoBoton, CStr(Chr(227)))
                                                End If
                                            End If
                                        End If
                                    End If
                                    ' Buttons are re-enabled on each pass and disabled again only
                                    ' if named in controlesDesactivados, so removing a name from
                                    ' the table re-enables the button on the next pass.
                                    control.Enabled = True
                                    If controlesDesactivados.Contains(control.Name) Then
                                        control.Enabled = False
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

                ' Date pickers are only ever disabled here, never re-enabled.
                If TypeOf (control) Is DateTimePicker Then
                    If controlesDesactivados.Contains(control.Name) Then
                        control.Enabled = False
                    End If
                End If


                ' Labels get only a text colour; their background is left unchanged.
                If TypeOf (control) Is Label Then

                    control.ForeColor = Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))

                Else
                    If (TypeOf (control) Is CheckBox) Or (TypeOf (control) Is RadioButton) Or (TypeOf (control) Is TrackBar) Then

                        ' The background is made transparent so the container colour shows
                        ' through, and Var_Color_Letra goes to the text.
                        control.BackColor = Color.Transparent
                        control.ForeColor = Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
                    Else
                        ' Grids ignore the datosColor chosen above and take their three colours
                        ' directly; selected text is always black.
                        If (TypeOf (control) Is DataGridView) Then
                            Dim Grid As DataGridView = control
                            datosColor = Split(Var_ColorFondoGrid, CStr(Chr(227)))
                            Grid.BackgroundColor = Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
                            datosColor = Split(Var_ColorCabeceraGrid, CStr(Chr(227)))
                            Grid.ColumnHeadersDefaultCellStyle.BackColor = Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
                            datosColor = Split(Var_ColorBordeGrid, CStr(Chr(227)))
                            Grid.DefaultCellStyle.SelectionBackColor = Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
                            Grid.DefaultCellStyle.SelectionForeColor = Color.Black


                        Else
                            ' Calendars take the text-box background and Var_ColorBarras for the
                            ' title bar.
                            If (TypeOf (control) Is MonthCalendar) Then
                                Dim calendario As MonthCalendar = control
                                datosColor = Split(Var_ColorFondoTextBox, CStr(Chr(227)))
                                calendario.BackColor = Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))

                                datosColor = Split(Var_ColorBarras, CStr(Chr(227)))
                                calendario.TitleBackColor = Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
                            Else
                                ' Picture boxes get a transparent background so the parent's
                                ' colour shows through.
                                If (TypeOf (control) Is PictureBox) Then
                                    control.BackColor = Color.Transparent
                                Else
                                    control.BackColor = Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
                                    If (TypeOf (control) Is Button) Then
                                        Dim boton As Button = control
                                        ' Buttons also get the border colour split before the
                                        ' loop, and their text colour from Var_ColorLetraBoton.
                                        boton.FlatAppearance.BorderColor = Color.FromArgb(CInt(datosColor_bordeBoton(0)), CInt(datosColor_bordeBoton(1)), CInt(datosColor_bordeBoton(2)))
                                        datosColor = Split(Var_ColorLetraBoton, CStr(Chr(227)))
                                        boton.ForeColor = Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
                                    Else
                                        If (TypeOf (control) Is PictureBox) Then
                                            control.BackColor = Color.Transparent
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' The control named PbLogo is reloaded from the file named in the logo1 column of
                ' the first registrador row, looked up in a fixed folder under the startup path.
                ' The image is cleared first, so a missing file leaves the box empty.
                If TypeOf (control) Is PictureBox Then
                    If control.Name = "PbLogo" Then
                        Dim logo As PictureBox = control
                        Dim conex As New ConexionBD(Conexion)
                        logo.Image = Nothing
                        Dim dR As DataTableReader = conex.ConsultaBD_DataTableReader("Select logo1,logo2 from registrador")
                        If dR.Read Then
                            If System.IO.File.Exists(CStr(System.Windows.Forms.Application.StartupPath & "\BD_SIGIN\" & dR("logo1"))) Then
                                logo.Load(CStr(System.Windows.Forms.Application.StartupPath & "\BD_SIGIN\" & dR("logo1")))
                            End If
                        End If
                    End If
                End If
            End If
            ' Text collection runs for every control, including those tagged NOCOLOREO.
            If EsNuevoEquipo Then
                ColoresTituloControles(control)
            End If
            On Error GoTo 0
        Next
        ' Writing happens once, after the whole tree has been walked, because ColorearControles
        ' only adds to ProcesosGuardados.
        If EsNuevoEquipo Then
            GrabarProceso()
        End If

    End Sub

    ''' <summary>
    ''' This is the recursive worker for containers. nivel is the depth below the form and picks the
    ''' panel and group box colour: 1 gives Var_ColorPadre, 2 Var_ColorHijo, 3 Var_ColorNieto, and 4
    ''' or more Var_ColorBisNieto. For example, a panel inside a top-level panel is reached at nivel
    ''' 2 and gets Var_ColorHijo, and a group box inside it is reached at nivel 3 and gets
    ''' Var_ColorNieto.
    ''' </summary>
    Private Sub ColorearControles(ByRef padre As Control, ByVal nivel As Integer)
        Dim control As Control
        Dim datosColor(3) As String
        Dim datosColor_bordeBoton(3) As String
        datosColor_bordeBoton = Split(Var_Color_Marco_Boton, CStr(Chr(227)))
        Dim colorPadre As String
        Select Case nivel
            Case 1
                colorPadre = Var_ColorPadre
            Case 2
                colorPadre = Var_ColorHijo
            Case 3
                colorPadre = Var_ColorNieto
            Case 4
                colorPadre = Var_ColorBisNieto
            Case Else
                colorPadre = Var_ColorBisNieto
        End Select

        For Each control In padre.Controls
            On Error Resume Next
            If Not control.Name = "mnuxProcesos" And Not control.Name = "MenuPrincipal" And Not control.Name = "Menu_Secundario" Then
                If control.HasChildren Then
                    ' Depth grows by one per container, so all deeper nesting settles on
                    ' Var_ColorBisNieto.
                    ColorearControles(control, nivel + 1)
                End If
            End If
            If Not control.Tag.ToString.Contains("NOCOLOREO") Then
                ' Panels and group boxes whose name contains "resalto" (any letter case) use
                ' Var_ColorBarras at any depth; the others use the level colour chosen above.
                If (TypeOf (control) Is Panel) Or (TypeOf (control) Is GroupBox) Then
                    If InStr(LCase(control.Name), "resalto") > 0 Then
                        datosColor = Split(Var_ColorBarras, CStr(Chr(227)))
                    Else
                        datosColor = Split(colorPadre, CStr(Chr(227)))
                    End If
                Else
                    If (TypeOf (control) Is TextBox) Or (TypeOf (control) Is ComboBox) Or (TypeOf (control) Is ProgressBar) Or (TypeOf (control) Is MaskedTextBox) Or (TypeOf (control) Is NumericUpDown) Then
                        datosColor = Split(Var_ColorFondoTextBox, CStr(Chr(227)))
                    Else
                        If (TypeOf (control) Is ListBox) Then
                            datosColor = Split(Var_ColorFondoLista, CStr(Chr(227)))

                        Else
                            If (TypeOf (control) Is Label) Or (TypeOf (control) Is CheckBox) Or (TypeOf (control) Is RadioButton) Or (TypeOf (control) Is TrackBar) Then
                                datosColor = Split(Var_Color_Letra, CStr(Chr(227)))
                            Else
                                If (TypeOf (control) Is Button) Then
                                    If control.Name = "Boton__ZoomMas1" Then
                                        datosColor = Split(Var_ColorZoom1, CStr(Chr(227)))
                                    Else
                                        If control.Name = "Boton__ZoomMas2" Then
                                            datosColor = Split(Var_ColorZoom2, CStr(Chr(227)))
                                        Else
                                            If control.Name = "Boton__ZoomMas3" Then
                                                datosColor = Split(Var_ColorZoom3, CStr(Chr(227)))
                                            Else
                                                If control.Name = "Boton__ZoomMas4" Then
                                                    datosColor = Split(Var_ColorZoom4, CStr(Chr(227)))
                                                Else
                                                    datosColor = Split(Var_ColorFondoBoton, CStr(Chr(227)))
                                                End If
                                            End If
                                        End If
                                    End If
                                    control.Enabled = True
                                    If controlesDesactivados.Contains(control.Name) Then
                                        control.Enabled = False
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

                If TypeOf (control) Is DateTimePicker Then
                    If controlesDesactivados.Contains(control.Name) Then
                        control.Enabled = False
                    End If
                End If


                If TypeOf (control) Is Label Then
                    control.ForeColor = Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
                Else
                    If (TypeOf (control) Is CheckBox) Or (TypeOf (control) Is RadioButton) Or (TypeOf (control) Is TrackBar) Then
                        control.BackColor = Color.Transparent
                        control.ForeColor = Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
                    Else
                        If (TypeOf (control) Is DataGridView) Then
                            Dim Grid As DataGridView = control
                            datosColor = Split(Var_ColorFondoGrid, CStr(Chr(227)))
                            Grid.BackgroundColor = Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
                            datosColor = Split(Var_ColorCabeceraGrid, CStr(Chr(227)))
                            Grid.ColumnHeadersDefaultCellStyle.BackColor = Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
                            datosColor = Split(Var_ColorBordeGrid, CStr(Chr(227)))
                            Grid.DefaultCellStyle.SelectionBackColor = Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
                            Grid.DefaultCellStyle.SelectionForeColor = Color.Black

                        Else
                            If (TypeOf (control) Is MonthCalendar) Then
                                Dim calendario As MonthCalendar = control
                                datosColor = Split(Var_ColorFondoTextBox, CStr(Chr(227)))
                                calendario.BackColor = Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))

                                datosColor = Split(Var_ColorBarras, CStr(Chr(227)))
                                calendario.TitleBackColor = Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
                            Else
                                If (TypeOf (control) Is PictureBox) Then
                                    control.BackColor = Color.Transparent
                                Else
                                    control.BackColor = Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
                                    If (TypeOf (control) Is Button) Then
                                        Dim boton As Button = control
                                        boton.FlatAppearance.BorderColor = Color.FromArgb(CInt(datosColor_bordeBoton(0)), CInt(datosColor_bordeBoton(1)), CInt(datosColor_bordeBoton(2)))
                                        datosColor = Split(Var_ColorLetraBoton, CStr(Chr(227)))
                                        boton.ForeColor = Color.FromArgb(CInt(datosColor(0)), CInt(datosColor(1)), CInt(datosColor(2)))
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                If TypeOf (control) Is PictureBox Then
                    If control.Name = "PbLogo" Then
                        Dim logo As PictureBox = control
                        Dim conex As New ConexionBD(Conexion)
                        logo.Image = Nothing
                        Dim dR As DataTableReader = conex.ConsultaBD_DataTableReader("Select logo1,logo2 from registrador")
                        If dR.Read Then
                            If System.IO.File.Exists(CStr(System.Windows.Forms.Application.StartupPath & "\BD_SIGIN\" & dR("logo1"))) Then
                                logo.Load(CStr(System.Windows.Forms.Application.StartupPath & "\BD_SIGIN\" & dR("logo1")))
                            End If
                        End If
                    End If
                End If
            End If
            If EsNuevoEquipo Then ColoresTituloControles(control)
            On Error GoTo 0
        Next
    End Sub

    ''' <summary>
    ''' Moves the stored scheme index to the next code, wrapping to 1 after the highest codigo in
    ''' colores. For example, with codes up to 5, index 3 becomes 4 and index 5 becomes 1. If the
    ''' table is empty, the maximum is null, CInt throws, and nothing is written.
    ''' </summary>
    Public Sub AumentarIndicecol()
        Dim sql As String
        Dim cm As New OleDb.OleDbCommand
        Dim dbR As System.Data.DataTableReader = Nothing
        Dim Indicecol_Sig As Integer = 1
        Dim Indicecol As Integer = ObtenerIndicecol()
        Try
            sql = "select max(codigo) from colores"

            Dim da As New OleDb.OleDbDataAdapter(sql, Me.Conexion)
            Dim dt As New DataTable()
            da.Fill(dt)
            dbR = dt.CreateDataReader
            If dbR.Read Then
                Indicecol_Sig = CInt(dbR.GetValue(0))
            End If


            ' The empty Then branch keeps the index; only an index at or above the maximum is
            ' reset to 0 before the +1.
            If Indicecol < Indicecol_Sig Then
            Else
                Indicecol = 0
            End If


            ' Updates every colores row whose disco equals disco & proc; ObtenerIndicecol reads
            ' the first of them on its next call.
            sql = "update colores set indicecol=" & Indicecol + 1 & " WHERE disco='" & Me.disco & Me.proc & "'"

            cm = New OleDb.OleDbCommand(sql, Me.Conexion)
            ' Unlike the adapter, the command needs Conexion already open. Otherwise the exception
            ' is swallowed and the index stays as it was.
            cm.ExecuteNonQuery

        Catch ex As Exception

        End Try

        If cm IsNot Nothing Then cm.Dispose()
        If dbR IsNot Nothing Then dbR.Close()

    End Sub

    ''' <summary>
    ''' Collects visible texts for Procesos_Guardados: column header texts for grids, and the
    ''' control's Text for everything else. Controls with the listed names are skipped.
    ''' </summary>
    Private Sub ColoresTituloControles(ByVal control As Control)
        If control.Name = "LabelTitulo" Or control.Name = "LabelTItuloCerrar" Or control.Name = "lblSeleccionado" Or control.Name = "lblNumeroRegPosicionado" Or control.Name = "txtNumRegistros" Then Exit Sub
        If TypeOf control Is DataGridView Then
            Dim Grid As DataGridView = control
            For Each columna As DataGridViewColumn In Grid.Columns
                If columna.HeaderText.Length > 0 Then AddNombreFormularioAcumulador(columna.HeaderText)
            Next
        Else
            If control.Text.Length > 0 Then AddNombreFormularioAcumulador(control.Text)
        End If

    End Sub

    ''' <summary>
    ''' Adds the text unchanged when it is longer than one character and its lower-case form
    ''' contains at least one letter a to z, digit, underscore, or one of . , / -. For example, "Ok"
    ''' passes as "ok", while "??" has no match and is dropped.
    ''' </summary>
    Private Sub AddNombreFormularioAcumulador(ByVal nombre As String)
        If nombre.Length > 1 Then
            Dim matchPattern As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("[a-z_0-9.,\/-]+")
            Dim colmatch As System.Text.RegularExpressions.MatchCollection = matchPattern.Matches(LCase(nombre))
            If colmatch.Count > 0 Then
                ProcesosGuardados.Add(nombre)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the collected texts to Procesos_Guardados with codes counting up from max(codigo) +
    ''' 1. Only texts not already stored get a row, and the code advances only on an insert.
    ''' </summary>
    Private Sub GrabarProceso()
        ' Any failure skips to the next statement, so one bad text does not stop the rest.
        On Error Resume Next
        Dim dB As System.Data.DataTableReader
        Dim c As Long = 1
        Dim Conex As New ConexionBD(Me.Conexion)
        dB = Conex.ConsultaBD_DataTableReader("Select max(codigo) as maximo from Procesos_Guardados")
        If dB.Read Then
            ' A null maximum from an empty table becomes 0, so the first code written is 1.
            c = IIf(IsDBNull(dB("maximo")), 0, dB("maximo")) + 1
        End If
        dB.Close()
        For Each proceso As String In ProcesosGuardados
            If proceso.Length > 1 Then
                ' Longer texts are cut to their first 255 characters before the lookup and the
                ' insert.
                If proceso.Length > 255 Then
                    proceso = proceso.Substring(0, 255)
                End If
                ' Each apostrophe becomes the letters bpc before the duplicate check, so stored
                ' values differ from the text on screen: "Don't" is stored as "Donbpct".
                If proceso.Contains("'") Then proceso = proceso.Replace("'", "bpc")
                dB = Conex.ConsultaBD_DataTableReader("select proceso from Procesos_guardados where proceso='" & Replace(proceso, "'", "bpc") & "'")
                If Not dB.Read Then
                    dB.Close()
                    Conex.GrabacionBD("Insert into Procesos_Guardados (Codigo,proceso) values (" & c & ",'" & Replace(proceso, "'", "bpc") & "')")
                    c += 1
                End If
            End If
        Next

        ' Cleared so that later colouring passes on this instance do not collect again.
        EsNuevoEquipo = False

        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Claims the caller name in usu_conectados. It returns False if a row for that name already
    ''' exists; otherwise it inserts one and returns True.
    ''' </summary>
    Private Function AdjudicarIndice() As Boolean
        AdjudicarIndice = True
        Dim Conex As New ConexionBD(Me.Conexion)

        Dim dB As System.Data.DataTableReader = Conex.ConsultaBD_DataTableReader("select usuario from usu_conectados where proceso='" & Me.formularioLlamador & "'")
        If dB.Read Then
            AdjudicarIndice = False
        Else
            Conex.GrabacionBD("Insert into usu_conectados (proceso) values ('" & Me.formularioLlamador & "')")
        End If

        dB.Close()

    End Function

End Class
