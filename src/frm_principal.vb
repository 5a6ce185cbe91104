' Main window of the label tool: it lists the barcode labels stored in the codigos_barras table
' and opens the design and print forms for them. Each constructor gets a connection, a disk and
' processor pair and a Redimensionar, then calls lanzarPrincipal to build, color and scale the
' controls. Instance keeps a single live window. A click on bt_diseno starts a timer that narrows
' the clicked button and then shows the frOpcion panel of design choices. Every editor opens
' modally through its own Instance, gets the selected label id through codigolista or
' codigolista1, and the grid reloads when it returns OK.
Option Explicit On
Imports System.Data.OleDb
Imports System.IO
Public Class frm_principal
    ''' <summary>
    ''' Main database connection; the same object is passed to every editor and print form opened
    ''' from here.
    ''' </summary>
    Private conexion As OleDbConnection
    ''' <summary>
    ''' Built in AbroConexionInformes but never opened there.
    ''' </summary>
    Private conexionInformes As OleDbConnection
    Private NomBD As String
    Private idioma As Idiomas
    Private myred As Redimensionar
    Private myCol As Colorear
    Private Disco As String
    Private Proc As String
    Private FondoFrmW As Double
    Private FondoFrmH As Double
    ''' <summary>
    ''' Disk and processor strings joined, e.g. "A" and "B" give "AB".
    ''' </summary>
    Private Proc_Disco As String
    Private NomIdioma As String
    Private IdLicencia As Long
    ''' <summary>
    ''' Both ids carry the chosen label's ID_CODIGO_BARRAS to an editor; assigning Nothing to these
    ''' Integer fields stores 0.
    ''' </summary>
    Public codigolista As Integer
    Public codigolista1 As Integer
    Private NumSerieProcesador As String = Nothing
    ''' <summary>
    ''' Set True when the connection string contains either of the two markers tested in the
    ''' constructors.
    ''' </summary>
    Private esMDI As Boolean = False
    ''' <summary>
    ''' Order matters: ConBD and myred must exist before lanzarPrincipal, and TraducirControles runs
    ''' after it because it walks the controls InitializeComponent creates.
    ''' </summary>
    Public Sub New(ByVal conexion As OleDbConnection, ByVal disco As String, ByVal proc As String, ByVal tamaño As Redimensionar, ByVal idiomaTrad As String)
        Me.conexion = conexion
        Me.ConBD = New ConexionBD(Me.conexion)
        Me.Disco = disco
        Me.Proc = proc
        Me.myred = tamaño
        Me.NomIdioma = idiomaTrad
        Me.Proc_Disco = Me.Disco & Me.Proc
        AbroConexionInformes()
        NomBD = obtenerNombreBD()
        lanzarPrincipal()
        TraducirControles()
        IdLicencia = -1
        ' The connection string is lowercased first, so the marker match ignores case; Or
        ' evaluates both tests.
        If LCase(ConBD._conexion.ConnectionString).Contains("galrovia") Or LCase(ConBD._conexion.ConnectionString).Contains("cc2002") Then
            esMDI = True
            NumSerieProcesador = "<NUM_SERIE_PROCESADOR>"
        End If
    End Sub
    ''' <summary>
    ''' Reads disk and processor from the RDO table first, because the Redimensionar built below
    ''' needs them before lanzarPrincipal uses it; this path opens its own connection and never
    ''' calls TraducirControles.
    ''' </summary>
    Public Sub New()
        ObtenerDisco_Procesador(Disco, Proc)
        Proc_Disco = Disco & Proc
        AbroConexionInformes()
        ConBD = ConexionBD.AbrirConexion
        conexion = ConBD._conexion
        NomBD = obtenerNombreBD()
        myred = New Redimensionar(conexion, Disco, Proc)
        lanzarPrincipal()
        If LCase(ConBD._conexion.ConnectionString).Contains("galrovia") Or LCase(ConBD._conexion.ConnectionString).Contains("cc2002") Then
            esMDI = True
            NumSerieProcesador = "<NUM_SERIE_PROCESADOR>"
        End If
    End Sub

    '-- Singleton 
    Private Shared Inst As frm_principal
    ''' <summary>
    ''' The arguments are used only when an instance is built: the first time, or after the form
    ''' was closed. Later calls ignore them and bring the existing form forward.
    ''' </summary>
    Public Shared ReadOnly Property Instance(ByVal conexion As OleDbConnection, ByVal disco As String, ByVal proc As String, ByVal tamaño As Redimensionar, ByVal idiomaTrad As String) As frm_principal
        Get
            ' A closed form is disposed, so IsDisposed makes the next call build a fresh window
            ' rather than return a dead one.
            If Inst Is Nothing OrElse Inst.IsDisposed Then
                Inst = New frm_principal(conexion, disco, proc, tamaño, idiomaTrad)
            Else
                Inst.Activate()
            End If
            Return Inst
        End Get
    End Property
    Public Sub lanzarPrincipal()
        ' Cargo stays False while the designer creates the controls and is set True again before
        ' coloring.
        Cargo = False
        InitializeComponent()
        ' Colorear is keyed by assembly name, a backslash and the form's full type name, e.g.
        ' "MyApp\MyApp.frm_principal".
        myCol = New Colorear(conexion, Disco, Proc, Reflection.Assembly.GetExecutingAssembly().GetName().Name & "\" & Me.GetType().ToString)
        Cargo = True
        myCol.ColorearFormulario(Me)
        ' Scales the form against the primary screen's working area; FondoFrmW and FondoFrmH then
        ' keep the scaled size.
        myred.CambiarTamaño(Me, Me.Width, Me.Height, Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height, True)
        FondoFrmW = Me.Width
        FondoFrmH = Me.Height
        Restriccion_Modificar = myCol.ObtenerRestriccionModificar(Me.Name)
    End Sub
    Private Sub TraducirControles()
        ' Only a language other than "Español" triggers translation.
        If NomIdioma <> "Español" Then
            Cargo = False
            idioma = New Idiomas
            idioma.TraducirFormulario(conexion, Me)
            Cargo = True
        End If
    End Sub


    Public Sub AbroConexionInformes()
        ' The file path is the application folder followed by CSISTEMA06; the connection is only
        ' created here, not opened.
        Dim constr As String = "PROVIDER=Microsoft.Jet.OLEDB.4.0; Data Source= " & Application.StartupPath & CSISTEMA06
        conexionInformes = New OleDbConnection(constr)
    End Sub
    Public Function obtenerNombreBD() As String
        Dim miBD = ""
        ' Takes the file name of DataSource and keeps the text before ".mdb", e.g. "C:\d\shop.mdb"
        ' gives "shop" and then "SHOP"; the split is case-sensitive, so "shop.MDB" stays whole.
        miBD = Split(Path.GetFileName(conexion.DataSource), ".mdb")(0)
        If LCase(conexion.ConnectionString).Contains("galrovia") Or LCase(conexion.ConnectionString).Contains("cc2002") Then
            ' For the two marker connections the name comes from the Database property instead of
            ' the file name.
            miBD = conexion.Database
        End If
        Return UCase(miBD)
    End Function

    ''' <summary>
    ''' Both ByRef outputs are cleared first, so an empty RDO table leaves them as empty strings;
    ''' only the first row is read.
    ''' </summary>
    Public Sub ObtenerDisco_Procesador(ByRef disco As String, ByRef procesador As String)

        disco = ""
        procesador = ""
        Dim constr As String = "PROVIDER=Microsoft.Jet.OLEDB.4.0; Data Source= " & Application.StartupPath & CSISTEMA06
        Dim miconexion As OleDbConnection
        miconexion = New OleDbConnection(constr)
        miconexion.Open()
        Dim ConBD As New ConexionBD(miconexion)
        Dim REGISTRO As DataTableReader
        Dim consulta As String = "Select * from RDO"
        REGISTRO = ConBD.ConsultaBD_DataTableReader(consulta)
        If REGISTRO.Read = True Then
            disco = CStr(REGISTRO.Item("HD"))
            procesador = CStr(REGISTRO.Item("PRO"))
        End If
        miconexion.Close()
    End Sub

    Private Sub frm_principal_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The full width of bt_diseno at load becomes AnchoBoton, the width the timer animation
        ' shrinks from and restores to.
        Me.AnchoBoton = bt_diseno.Width
        Me.frOpcion.Top = bt_diseno.Top
        Me.pantallainicial()
        Me.cargargridetiquetas()
        fr_horizontal.BackColor = myCol.ObtenerColor_Barras
    End Sub

    Private Function obteneridcolorhijo(color As Object) As Color
        ' Codes 0 to 3 all give the same color from ObtenercolorHijo.
        Select Case color
            Case 0
                obteneridcolorhijo = myCol.ObtenercolorHijo
            Case 1
                obteneridcolorhijo = myCol.ObtenercolorHijo
            Case 2
                obteneridcolorhijo = myCol.ObtenercolorHijo
            Case 3
                obteneridcolorhijo = myCol.ObtenercolorHijo
            Case Else

        End Select
    End Function
    Public Sub pantallainicial()
        Me.frOpcion.Top = Me.bt_diseno.Top

        Me.LocucionVozMini1.ColorFondoBoton = myCol.ObtenerColor_MarcoBoton
        Me.LocucionVozMini2.ColorFondoBoton = myCol.ObtenerColor_MarcoBoton
        Me.LocucionVozMini3.ColorFondoBoton = myCol.ObtenerColor_MarcoBoton
        Me.LocucionVozMini4.ColorFondoBoton = myCol.ObtenerColor_MarcoBoton

        ' Each voice control sits 3 pixels right of its button with its top at the button's
        ' vertical middle, e.g. Top 40 and Height 30 give Top 55.
        Me.LocucionVozMini1.Top = CInt(cmdVer.Top + (Me.cmdVer.Height / 2))
        Me.LocucionVozMini1.Left = cmdVer.Left + cmdVer.Width + 3

        Me.LocucionVozMini2.Top = CInt(cmdNuevo.Top + (Me.cmdNuevo.Height / 2))
        Me.LocucionVozMini2.Left = cmdNuevo.Left + cmdNuevo.Width + 3

        Me.LocucionVozMini3.Top = CInt(cmdGondola.Top + (Me.cmdGondola.Height / 2))
        Me.LocucionVozMini3.Left = cmdGondola.Left + cmdGondola.Width + 3

        Me.LocucionVozMini4.Top = CInt(bt_generar.Top + (Me.bt_generar.Height / 2))
        Me.LocucionVozMini4.Left = bt_generar.Left + bt_generar.Width + 3

    End Sub

    Public Sub cargargridetiquetas()
        'Vaciar el grid de las etiquetas
        While grid_etiquetas.Rows.Count > 0
            Me.grid_etiquetas.Rows.RemoveAt(0)
        End While

        'añadir las etiquetas que tenemos
        Dim id_codigo As Integer
        Dim nombre As String
        Dim fecha As Date
        Dim fila As Integer
        Dim tip_etiqueta As String = "SELECT ID_CODIGO_BARRAS,NOMBRE_CODIGO_BARRAS,FECHA_CREACION_ETIQUETA,tipo_etiqueta_HIJO,tamano_etiqueta FROM codigos_barras"
        Dim REGISTRO As DataTableReader
        REGISTRO = ConBD.ConsultaBD_DataTableReader(tip_etiqueta)
        While REGISTRO.Read = True
            id_codigo = CInt(REGISTRO.Item("ID_CODIGO_BARRAS"))
            nombre = CStr(IIf(IsDBNull(REGISTRO.Item("NOMBRE_CODIGO_BARRAS")) = True, "", REGISTRO.Item("NOMBRE_CODIGO_BARRAS")))
            ' A DBNull creation date would make CDate throw, so this column must always hold a
            ' value.
            fecha = CDate(REGISTRO.Item("FECHA_CREACION_ETIQUETA"))
            ' Round-trips the date through a "yyyy-MM-dd" string, which drops the time of day.
            fecha = CDate(Format(fecha.ToString("yyyy-MM-dd"), "yyyy-MM-dd"))
            ' AllowUserToAddRows is False, so RowCount holds only real rows and the count taken
            ' before Rows.Add is the index the new row gets.
            fila = grid_etiquetas.RowCount

            Dim tipo_etiqueta As String = CStr(IIf(IsDBNull(REGISTRO.Item("tipo_etiqueta_HIJO")) = True, "", REGISTRO.Item("tipo_etiqueta_HIJO")))

            Dim tamano_etiqueta = CStr(IIf(IsDBNull(REGISTRO.Item("tamano_etiqueta")) = True, "", REGISTRO.Item("tamano_etiqueta")))
            Dim descripcion_capa = ""
            ' Unknown type codes show an empty type column. Each code names the editor that a
            ' click on the row opens (grid_etiquetas_CellClick).
            If tipo_etiqueta.Length > 0 Then
                ' Code "1" and any other code leave the description empty; each text starts with a
                ' space.
                If tipo_etiqueta = "0" Then descripcion_capa = " Normal"
                If tipo_etiqueta = "2" Then descripcion_capa = " Gondola 50"
                If tipo_etiqueta = "3" Then descripcion_capa = " Gondola 40"
                If tipo_etiqueta = "4" Then descripcion_capa = " Folio"
            End If


            Me.grid_etiquetas.Rows.Add()
            ' Cells are filled by position: 0 id, 1 name, 2 type description, 3 date.
            Me.grid_etiquetas.Rows.Item(fila).Cells(0).Value = id_codigo
            Me.grid_etiquetas.Rows.Item(fila).Cells(1).Value = nombre
            Me.grid_etiquetas.Rows.Item(fila).Cells(2).Value = descripcion_capa
            Me.grid_etiquetas.Rows.Item(fila).Cells(3).Value = fecha.ToString("yyyy-MM-dd")
        End While
        ' The reader is closed only after every row has been read.
        REGISTRO.Close()

    End Sub

    Private Sub bt_generar_Click(sender As Object, e As EventArgs) Handles bt_generar.Click
        Dim form As frm_imprimiretiquetas = frm_imprimiretiquetas.Instance(Me.conexion, Me.Disco, Me.Proc, Me.myred, Me.NomIdioma)
        ' The grid reloads only when the print form returns OK.
        If form.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.cargargridetiquetas()
        End If
        ' After any dialog the option panel collapses: frOpcion hidden, bt_diseno back to
        ' bt_generar's width and no active button, so the next click restarts the animation.
        Me.frOpcion.Visible = False
        Me.bt_diseno.Width = bt_generar.Width
        nombrebotonactivo = Nothing
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        bModificando = False
        ' Clearing Inst makes the next Instance call build a new window.
        Inst = Nothing
        Me.Close()
    End Sub



    Private Sub bt_diseno_Click(sender As Object, e As EventArgs) Handles bt_diseno.Click
        bModificando = False
        ' The first click marks the sender as active and starts the shrink timer.
        If nombrebotonactivo Is Nothing = True Then
            Me.frOpcion.Visible = False
            nombrebotonactivo = CType(sender, Button)
            Me.tmrMovBoton.Enabled = True
        Else
            ' A click on a different button records the old one so the timer grows it back;
            ' clicking the active button again does nothing.
            If sender.Name <> nombrebotonactivo.Name Then
                Me.frOpcion.Visible = False
                botonantiguo = nombrebotonactivo
                nombrebotonactivo = CType(sender, Button)
                Me.tmrMovBoton.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each tick narrows the active button by 10. With an earlier button the stop test is that one
    ''' growing back to AnchoBoton; otherwise it stops at half width, e.g. AnchoBoton 200 stops
    ''' after ten ticks at 100.
    ''' </summary>
    Private Sub tmrMovBoton_Tick(sender As Object, e As EventArgs) Handles tmrMovBoton.Tick
        nombrebotonactivo.Width = nombrebotonactivo.Width - 10
        If Not (botonantiguo Is Nothing) Then
            botonantiguo.Width = botonantiguo.Width + 10
            If botonantiguo.Width >= AnchoBoton Then
                botonantiguo.Width = AnchoBoton
                Me.tmrMovBoton.Enabled = False
                Me.obtenerfrOpcion()
            End If
        Else
            If nombrebotonactivo.Width <= AnchoBoton / 2 Then
                nombrebotonactivo.Width = CInt(AnchoBoton / 2)
                Me.tmrMovBoton.Enabled = False
                Me.obtenerfrOpcion()
            End If
        End If

    End Sub
    Private Sub obtenerfrOpcion()
        Me.frOpcion.Top = bt_diseno.Top
        ' The panel opens 10 pixels right of the narrowed button, level with bt_diseno.
        Me.frOpcion.Left = nombrebotonactivo.Left + nombrebotonactivo.Width + 10
        Me.frOpcion.Visible = True
    End Sub

    Private Sub cmdNuevo_Click(sender As Object, e As EventArgs) Handles cmdNuevo.Click
        ' The folio editor receives codigolista; the grid reloads on OK.
        Dim form As frmDiseñoFolio = frmDiseñoFolio.Instance(Me.conexion, Me.Disco, Me.Proc, Me.myred, Me.NomIdioma, codigolista)
        If form.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.cargargridetiquetas()
        End If
        Me.frOpcion.Visible = False
        Me.bt_diseno.Width = bt_generar.Width
        nombrebotonactivo = Nothing
    End Sub

    Private Sub cmdVer_Click(sender As Object, e As EventArgs) Handles cmdVer.Click
        ' The plain label editor receives codigolista1; both ids are reset to 0 after it closes.
        Dim form As frmDiseñoEtiqueta = frmDiseñoEtiqueta.Instance(Me.conexion, Me.Disco, Me.Proc, Me.myred, Me.NomIdioma, codigolista1)
        If form.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.cargargridetiquetas()
        End If
        codigolista = Nothing
        codigolista1 = Nothing
        Me.frOpcion.Visible = False
        Me.bt_diseno.Width = bt_generar.Width
        nombrebotonactivo = Nothing
    End Sub

    Private Sub cmdGondola_Click(sender As Object, e As EventArgs) Handles cmdGondola.Click
        ' False here and True in cmdGondola40 match type codes "2" and "3" in the grid click
        ' handler.
        Dim form As frmDiseñoGondola = frmDiseñoGondola.Instance(Me.conexion, Me.Disco, Me.Proc, Me.myred, Me.NomIdioma, codigolista1, False)
        If form.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.cargargridetiquetas()
        End If
        codigolista = Nothing
        codigolista1 = Nothing
        Me.frOpcion.Visible = False
        Me.bt_diseno.Width = bt_generar.Width
        nombrebotonactivo = Nothing
    End Sub

    Private Sub grid_etiquetas_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles grid_etiquetas.CellClick
        'PRIMER PASO:
        'seleccionar el codigo del Folio/normal/Gondola en la celda 0 de el registro seleccionado
        'Segundo Paso: FORMULARIO DisenoFolio (Opcion 1)
        'Datos Que tiene que recibir el formulario:
        'Necesita el Folio
        'Conexion
        'Disco
        'Idioma..
        Dim etiqueta = "0"

        ' Header clicks give RowIndex -1 and are skipped; the row used below is CurrentRow, not
        ' e.RowIndex.
        If e.RowIndex > -1 Then
            ' Columns are found by their names "Eliminar" and "VerDiseno", so renaming either
            ' breaks this test.
            If e.ColumnIndex = Me.grid_etiquetas.Columns("Eliminar").Index Then
                indice_lista = grid_etiquetas.CurrentRow.Index
                codigolista = CInt(Me.grid_etiquetas.Rows.Item(indice_lista).Cells(0).Value.ToString)
                Select Case MsgBox("¿Desea borrar la etiqueta " & Me.grid_etiquetas.Rows.Item(indice_lista).Cells(1).Value.ToString & " ?", MsgBoxStyle.YesNo)
                    Case MsgBoxResult.Yes
                        ' Deletes by the integer id put into the filter; the grid itself refreshes
                        ' through the cargargridetiquetas call at the end of the handler.
                        Me.ConBD.Delete_BD_Local("codigos_barras", "", False, "id_codigo_barras=" & Me.codigolista)
                        Me.pantallainicial()
                    Case Else
                End Select
            ElseIf e.ColumnIndex = Me.grid_etiquetas.Columns("VerDiseno").Index Then
                bModificando = True
                indice_lista = grid_etiquetas.CurrentRow.Index
                codigolista = CInt(Me.grid_etiquetas.Rows.Item(indice_lista).Cells(0).Value.ToString)
                codigolista1 = CInt(Me.grid_etiquetas.Rows.Item(indice_lista).Cells(0).Value.ToString)
                'entramos con el código único que esta en la 1 columna 
                Dim REGISTRO As DataTableReader
                ' The type is read again from the table because the grid shows only its
                ' description text.
                REGISTRO = Me.ConBD.ConsultaBD_DataTableReader("Select Tipo_Etiqueta_Hijo from codigos_barras where id_codigo_barras=" & codigolista & "")
                If REGISTRO.Read Then
                    etiqueta = CStr(IIf(IsDBNull(REGISTRO.Item("Tipo_Etiqueta_Hijo")) = True, "", REGISTRO.Item("Tipo_Etiqueta_Hijo")))
                End If
                ' The type code picks the editor: "4" opens the folio design, "0" the plain label,
                ' "2" the gondola with False and "3" the gondola with True. When no row matches,
                ' etiqueta keeps its "0" default. Any other code, or none, opens nothing.
                If etiqueta = "4" Then
                    Dim form As frmDiseñoFolio = frmDiseñoFolio.Instance(Me.conexion, Me.Disco, Me.Proc, Me.myred, Me.NomIdioma, codigolista1)
                    If form.ShowDialog = Windows.Forms.DialogResult.OK Then
                        Me.pantallainicial()
                    End If
                ElseIf etiqueta = "0" Then
                    Dim form As frmDiseñoEtiqueta = frmDiseñoEtiqueta.Instance(Me.conexion, Me.Disco, Me.Proc, Me.myred, Me.NomIdioma, codigolista)
                    If form.ShowDialog = Windows.Forms.DialogResult.OK Then
                        Me.pantallainicial()
                    End If
                ElseIf etiqueta = "2" Then
                    Dim form As frmDiseñoGondola = frmDiseñoGondola.Instance(Me.conexion, Me.Disco, Me.Proc, Me.myred, Me.NomIdioma, codigolista, False)
                    If form.ShowDialog = Windows.Forms.DialogResult.OK Then
                        Me.pantallainicial()
                    End If
                ElseIf etiqueta = "3" Then
                    Dim form As frmDiseñoGondola = frmDiseñoGondola.Instance(Me.conexion, Me.Disco, Me.Proc, Me.myred, Me.NomIdioma, codigolista, True)
                    If form.ShowDialog = Windows.Forms.DialogResult.OK Then
                        Me.pantallainicial()
                    End If
                End If
            End If
        End If
        ' Any click, in any column, reloads the grid and resets both ids to 0.
        Me.cargargridetiquetas()
        codigolista = Nothing
        codigolista1 = Nothing
    End Sub

    Private Sub cmdGondola40_Click(sender As Object, e As EventArgs) Handles cmdGondola40.Click
        Dim form As frmDiseñoGondola = frmDiseñoGondola.Instance(Me.conexion, Me.Disco, Me.Proc, Me.myred, Me.NomIdioma, codigolista1, True)
        If form.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.cargargridetiquetas()
        End If
        codigolista = Nothing
        codigolista1 = Nothing
        Me.frOpcion.Visible = False
        Me.bt_diseno.Width = bt_generar.Width
        nombrebotonactivo = Nothing
    End Sub

#Region "FORMULARIOS MDI"
    Private Cargo As Boolean = True
    Private ConBD As ConexionBD
    ''' <summary>
    ''' Starts True and is replaced in lanzarPrincipal by the value myCol gives for this form's
    ''' name.
    ''' </summary>
    Private Restriccion_Modificar As Boolean = True
    ''' <summary>
    ''' Index of CurrentRow when the Eliminar or VerDiseno column is clicked.
    ''' </summary>
    Private indice_lista As Integer

    ''' <summary>
    ''' Animation state: the button being narrowed, the one growing back and the full width both
    ''' return to.
    ''' </summary>
    Dim nombrebotonactivo As Button = Nothing
    Dim botonantiguo As Button = Nothing
    Dim AnchoBoton As Integer
    ''' <summary>
    ''' Set True when an existing design opens from the grid, and False by the design menu and the
    ''' close button.
    ''' </summary>
    Dim bModificando As Boolean = False
#End Region
End Class
