' Loads a label design into the form and prepares it for viewing or creating. CargarDatosIniciales
' reads the label's code and printer, then takes one of two paths. For a new label (gNumEtiq = 0)
' it fills in default sizes and hides most groups until a name is typed. For an existing label it
' calls MostrarDatosEtiqueta to fill the controls from the database and then locks them with
' Bloq_Datos_Etiq. CargarListaImpresoras shows one panel button per installed printer, and a click
' on one runs Seleccionar_Impresora, which stores the chosen name in the shared gEtiqImpres.
Option Explicit On

Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports Microsoft.Reporting.WinForms
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Runtime.InteropServices


Partial Public Class frmDiseñoFolio
    Inherits Form

#Region "VARIABLES"
#End Region

    Public Sub CargarDatosIniciales()
        Dim TblEtiq As DataTableReader
        ' The query is the text of gNumEtiqTexto placed between two resource fragments. The reader
        ' is closed before either branch runs, so it is finished before MostrarDatosEtiqueta opens
        ' its own reader.
        TblEtiq = ConexionBDAux.ConsultaBD_DataTableReader(My.Resources.Msg_LoadinTblEtiqXNumEtiq & gNumEtiqTexto & My.Resources.Msg_Tabla_tblEtiquetas)
        ' With no matching row, gEtiqcodigo and ImpresoraEtiqueta keep their previous values. A null
        ' code becomes -1, and a null in the printer column gives ImpresoraEtiqueta 1.
        If TblEtiq.Read Then
            gEtiqcodigo = IIf(IsDBNull(TblEtiq.Item(My.Resources.Msg_etiqcodigo)), -1, TblEtiq.Item(My.Resources.Msg_etiqcodigo))
            ImpresoraEtiqueta = IIf(IsDBNull(TblEtiq.Item(My.Resources.Msg_etiqimpresora)), 1, TblEtiq.Item(My.Resources.Msg_etiqimpresora))
        End If
        TblEtiq.Close()

        ' Zero in gNumEtiq means a label with no stored record yet. Every other value is treated
        ' as an existing label and loaded from the database.
        If gNumEtiq = 0 Then
            ' Es una nueva etiqueta
            bt_on_codigobarras.Valor = False
            bt_on_color.Valor = False
            bt_on_nombre.Valor = False
            bt_on_pvp.Valor = False
            bt_on_talla.Valor = False
            gAncho = 0
            ' Defaults for a new label: 5 for every margin and spacing box, a 20 by 6 grid, a 25
            ' by 40 label and a 297 by 210 sheet. cmd80 is highlighted as the starting
            ' orientation, the same fallback MostrarDatosEtiqueta uses when the grid fields come
            ' back empty.
            txt_a.Text = CStr(5)
            txt_b.Text = CStr(5)
            txt_c.Text = CStr(5)
            txt_d.Text = CStr(5)
            txt_e.Text = CStr(5)
            txt_f.Text = CStr(5)
            txt_etiqxfila.Text = CStr(20)
            txt_etixcol.Text = CStr(6)
            cmd80.BackColor = Color.LightGreen

            txt_altoetiqueta.Text = CStr(25)
            txt_anchoetiqueta.Text = CStr(40)
            txt_altopapel.Text = CStr(297)
            txt_anchopapel.Text = CStr(210)

            ' Both branches build the printer list, so the printer panel is filled whether or not
            ' a record exists.
            Call CargarListaImpresoras()

            ' The design groups and the save button stay hidden, and the name box gets the focus
            ' colour and the cursor, so the user starts by naming the label.
            Group_datos.Visible = False
            Group_impresora.Visible = False
            panel_impresoras.Visible = False
            Group_tamano.Visible = False
            Group_margenes.Visible = False
            Group_diseno.Visible = False
            cmdGuardarDiseño.Visible = False
            txt_nombreetiqueta.BackColor = ColorearForm.ObtenerColor_Foco
            txt_nombreetiqueta.Focus()

        Else
            '' Es una etiqueta con un codigo correcto
            ' mostrar cada control con los datos de la etiqueta
            Group_impresora.Visible = True
            ' The printer panel is made visible here and then filled by the next call.
            ' MostrarDatosEtiqueta sets these same groups visible again.
            panel_impresoras.Visible = True

            Call CargarListaImpresoras()

            Call MostrarDatosEtiqueta()
            cmd_modificar.Visible = True
            cmdGuardarDiseño.Visible = False
            ' Locking runs last, after the values are loaded, so the stored settings show as
            ' read-only. Desbloq_Datos_Etiq re-enables exactly the same set of controls.
            Call Bloq_Datos_Etiq()
        End If

        ' Layout runs after both branches: the name box starts at the right edge of its label, and
        ' Label2 sits 5 pixels past the end of the box.
        txt_nombreetiqueta.Left = lb_nombreetiqueta.Left + lb_nombreetiqueta.Width
        Label2.Left = txt_nombreetiqueta.Left + txt_nombreetiqueta.Width + 5


    End Sub

    ''' <summary>
    ''' txt_etiqxfila is in neither this list nor the unlock list, so its enabled state never
    ''' changes here.
    ''' </summary>
    Private Sub Bloq_Datos_Etiq()
        ' Se va a mostrar la información de la etiqueta, por lo tanto se deshabilitan los campos
        bt_on_nombre.Enabled = False
        bt_on_talla.Enabled = False
        bt_on_color.Enabled = False
        bt_on_pvp.Enabled = False
        bt_on_codigobarras.Enabled = False

        check_nombre_neg.Enabled = False
        check_talla_neg.Enabled = False
        check_color_neg.Enabled = False
        check_pvp_neg.Enabled = False
        check_codigo_neg.Enabled = False

        panel_impresoras.Enabled = False
        txt_altopapel.Enabled = False
        txt_anchopapel.Enabled = False
        txt_etixcol.Enabled = False
        txt_altoetiqueta.Enabled = False
        txt_anchoetiqueta.Enabled = False

        txt_a.Enabled = False
        txt_b.Enabled = False
        txt_c.Enabled = False
        txt_d.Enabled = False
        txt_e.Enabled = False
        txt_f.Enabled = False
    End Sub

    ''' <summary>
    ''' Mirror of Bloq_Datos_Etiq; the two must list the same controls so that locking and unlocking
    ''' stay symmetric.
    ''' </summary>
    Private Sub Desbloq_Datos_Etiq()
        bt_on_nombre.Enabled = True
        bt_on_talla.Enabled = True
        bt_on_color.Enabled = True
        bt_on_pvp.Enabled = True
        bt_on_codigobarras.Enabled = True

        check_nombre_neg.Enabled = True
        check_talla_neg.Enabled = True
        check_color_neg.Enabled = True
        check_pvp_neg.Enabled = True
        check_codigo_neg.Enabled = True

        panel_impresoras.Enabled = True
        txt_altopapel.Enabled = True
        txt_anchopapel.Enabled = True
        txt_etixcol.Enabled = True
        txt_altoetiqueta.Enabled = True
        txt_anchoetiqueta.Enabled = True

        txt_a.Enabled = True
        txt_b.Enabled = True
        txt_c.Enabled = True
        txt_d.Enabled = True
        txt_e.Enabled = True
        txt_f.Enabled = True
    End Sub

    ''' <summary>
    ''' Fills every design control from the stored record of gNumEtiq. Each "on" and "negative"
    ''' column is compared with 1, and any other value switches the option off. A guide line such as
    ''' txtLinea_nombre is only made visible here; the off branch leaves its visibility unchanged.
    ''' </summary>
    Private Sub MostrarDatosEtiqueta()
        Group_datos.Visible = True
        Group_diseno.Visible = True
        Group_impresora.Visible = True
        panel_impresoras.Visible = True
        GroupNumEtiquetas.Visible = True
        GroupBox3.Visible = True

        Dim DatoAux As String
        Dim DatoNeg As String
        Dim DtReader As DataTableReader

        Dim SqlEt As String

        SqlEt = My.Resources.Msg_loadDatos & gNumEtiq & ""

        DtReader = ConexionBDAux.ConsultaBD_DataTableReader(SqlEt)
        lb_codigoetiqueta.Text = CStr(gNumEtiq)

        ' With several matching rows the last one's values remain in the controls. With none,
        ' every control keeps its earlier content and only lb_codigoetiqueta changes.
        While DtReader.Read
            txt_nombreetiqueta.Text = IIf(IsDBNull(DtReader.Item(My.Resources.Msg_etiqnombre)), "", DtReader.Item(My.Resources.Msg_etiqnombre))
            ' The flag and size columns are read with no DBNull check, unlike the name and printer
            ' columns. DatoAux is a String, so the comparison with 1 is numeric: "1" counts as on,
            ' "0" as off.
            DatoAux = DtReader.Item(My.Resources.Msg_etiqnomon)
            If DatoAux = 1 Then
                bt_on_nombre.Valor = True
                txtLinea_nombre.Visible = True
            Else
                bt_on_nombre.Valor = False

            End If

            DatoNeg = DtReader.Item(My.Resources.Msg_etiqnombreneg)

            If DatoNeg = 1 Then check_nombre_neg.Checked = True Else check_nombre_neg.Checked = False

            DatoAux = DtReader.Item(My.Resources.Msg_etiqtallaon)
            If DatoAux = 1 Then
                bt_on_talla.Valor = True
                txtLinea_talla.Visible = True
            Else
                bt_on_talla.Valor = False
            End If

            DatoNeg = DtReader.Item(My.Resources.Msg_etiqtallaneg)
            If DatoNeg = 1 Then check_talla_neg.Checked = True Else check_talla_neg.Checked = False

            DatoAux = DtReader.Item(My.Resources.Msg_etiqcoloron)
            If DatoAux = 1 Then
                bt_on_color.Valor = True
                txtLinea_color.Visible = True
            Else
                bt_on_color.Valor = False
            End If

            DatoNeg = DtReader.Item(My.Resources.Msg_etiqcolorneg)
            If DatoNeg = 1 Then check_color_neg.Checked = True Else check_color_neg.Checked = False

            DatoAux = DtReader.Item(My.Resources.Msg_etiqpvpon)
            If DatoAux = 1 Then
                bt_on_pvp.Valor = True
                txtLinea_pvp.Visible = True
            Else
                bt_on_pvp.Valor = False
            End If

            DatoNeg = DtReader.Item(My.Resources.Msg_etiqpvpneg)
            If DatoNeg = 1 Then check_pvp_neg.Checked = True Else check_pvp_neg.Checked = False

            DatoAux = DtReader.Item(My.Resources.Msg_etiqcodigoon)
            If DatoAux = 1 Then
                bt_on_codigobarras.Valor = True
                txtCodBarras.Visible = True
            Else
                bt_on_codigobarras.Valor = False
            End If

            DatoNeg = DtReader.Item(My.Resources.Msg_etiqcodigoneg)
            If DatoNeg = 1 Then check_codigo_neg.Checked = True Else check_codigo_neg.Checked = False

            ' A null printer column leaves just the resource prefix in lb_impresora and an empty
            ' gEtiqImpres.
            lb_impresora.Text = My.Resources.Msg_Printer & IIf(IsDBNull(DtReader.Item(My.Resources.Msg_etiqimpresora)), "", DtReader.Item(My.Resources.Msg_etiqimpresora))

            gEtiqImpres = IIf(IsDBNull(DtReader.Item(My.Resources.Msg_etiqimpresora)), "", DtReader.Item(My.Resources.Msg_etiqimpresora))

            ' a to d hold the four margins; e and f take the horizontal spacing and the
            ' blank-count column.
            txt_a.Text = CStr(DtReader.Item(My.Resources.Msg_etiqMargIzq))
            txt_b.Text = CStr(DtReader.Item(My.Resources.Msg_etiqMargSup))
            txt_c.Text = CStr(DtReader.Item(My.Resources.Msg_etiqMargDer))
            txt_d.Text = CStr(DtReader.Item(My.Resources.Msg_etiqMargInf))

            txt_e.Text = CStr(DtReader.Item(My.Resources.Msg_etiqEspHorizontal))

            txt_f.Text = CStr(DtReader.Item(My.Resources.Msg_nBlancos))

            txt_etiqxfila.Text = CStr(DtReader.Item(My.Resources.Msg_etiqespvert))

            txt_etixcol.Text = CStr(DtReader.Item(My.Resources.Msg_etiquetasxfila))

            txt_altoetiqueta.Text = CStr(DtReader.Item(My.Resources.Msg_etiqAltoAEnca))
            txt_anchoetiqueta.Text = CStr(DtReader.Item(My.Resources.Msg_etiqAnchoAEnc))
            txt_altopapel.Text = CStr(DtReader.Item(My.Resources.Msg_papelAlto))
            txt_anchopapel.Text = CStr(DtReader.Item(My.Resources.Msg_PapelAncho))

            ' Called before exactly one orientation button is set to LightGreen below.
            Call LimpiarColor()

            ' Panel Orientaciones Etiqueta
            If txt_etiqxfila.Text.Length > 0 And txt_etixcol.Text.Length > 0 Then
                ' Matches the exact text of the grid fields against six known layouts. For
                ' example, columns "6" and rows "10" highlight cmd60. Text such as "06" matches
                ' none, so no button is highlighted.
                If txt_etixcol.Text = "5" And txt_etiqxfila.Text = "10" Then
                    cmd40.BackColor = Color.LightGreen

                ElseIf txt_etixcol.Text = "6" And txt_etiqxfila.Text = "10" Then
                    cmd60.BackColor = Color.LightGreen

                ElseIf txt_etixcol.Text = "3" And txt_etiqxfila.Text = "8" Then
                    cmd80.BackColor = Color.LightGreen

                ElseIf txt_etixcol.Text = "4" And txt_etiqxfila.Text = "6" Then
                    cmd27.BackColor = Color.LightGreen

                ElseIf txt_etixcol.Text = "5" And txt_etiqxfila.Text = "5" Then
                    cmd44.BackColor = Color.LightGreen

                ElseIf txt_etixcol.Text = "4" And txt_etiqxfila.Text = "5" Then
                    cmd33.BackColor = Color.LightGreen
                End If
            Else
                ' With either grid field empty, both fall back to 20 and 6 and cmd80 is
                ' highlighted, the same as for a new label.
                txt_etiqxfila.Text = CStr(20)
                txt_etixcol.Text = CStr(6)
                cmd80.BackColor = Color.LightGreen
            End If

        End While
    End Sub

    ''' <summary>
    ''' One ObjetoPanel is built per printer in PrinterSettings.InstalledPrinters, and the whole
    ''' list goes to panel_impresoras in a single MostrarLista call. With no printers installed, the
    ''' list is empty.
    ''' </summary>
    Private Sub CargarListaImpresoras()
        Const PrinterPorFila = 4
        Dim nPrinter As Integer = 0
        Dim nFila As Integer
        Dim NombreImpresora As String

        Dim listaPrinter As New List(Of Object)

        For Each NombreImpresora In PrinterSettings.InstalledPrinters
            Dim objpanel_Imp As New ObjetoPanel

            ' nFila cycles through 0 to 3 in install order. For example, the sixth printer has
            ' nPrinter = 5, and 5 Mod 4 = 1. Since ColorImp returns the focus colour for 0 to 3,
            ' every button currently gets the same colour.
            nFila = nPrinter Mod PrinterPorFila
            objpanel_Imp.ColorBoton = ColorImp(nFila)
            objpanel_Imp.AlineacionTextoLabel = ContentAlignment.MiddleCenter
            objpanel_Imp.ColorLetraLabel = lblTitulo.ForeColor
            objpanel_Imp.TextoBoton = NombreImpresora.ToString
            objpanel_Imp.FuenteTextoBoton = New Font("Arial", 9, FontStyle.Bold)
            objpanel_Imp.Anchor = AnchorStyles.Top + AnchorStyles.Bottom + AnchorStyles.Left + AnchorStyles.Right
            objpanel_Imp.ColorMarcoBoton = ColorearForm.ObtenerColor_MarcoBoton
            objpanel_Imp.MostrarImagen = False
            objpanel_Imp.VisibleLabel = False

            ' Every printer panel carries its name together with the current ImpresoraEtiqueta.
            ' ImpresoraEtiqueta must therefore be loaded before this list is built.
            Dim objNombre As New Objpanel_nombreImpresora(ImpresoraEtiqueta, NombreImpresora.ToString)
            objpanel_Imp.Valor = objNombre

            ' Each button shares one handler; the clicked panel itself tells it which printer was
            ' chosen.
            AddHandler objpanel_Imp.ClickBoton, AddressOf Seleccionar_Impresora

            listaPrinter.Add(objpanel_Imp)
            nPrinter = nPrinter + 1
        Next

        panel_impresoras.MostrarLista(listaPrinter)

    End Sub

    ''' <summary>
    ''' The clicked ObjetoPanel arrives in e, not in sender, and its Valor holds the
    ''' Objpanel_nombreImpresora set when the list was built. Only the display label and gEtiqImpres
    ''' change; ImpresoraEtiqueta is left as loaded.
    ''' </summary>
    Private Sub Seleccionar_Impresora(ByVal sender As System.Object, ByVal e As System.Object)
        Dim CPanel As ObjetoPanel
        CPanel = CType(e, ObjetoPanel)
        Dim objNombreImpresora As Objpanel_nombreImpresora = CType(CPanel.Valor, Objpanel_nombreImpresora)
        lb_impresora.Text = My.Resources.Msg_Printer + objNombreImpresora.NombreImpresora
        gEtiqImpres = objNombreImpresora.NombreImpresora
        GroupNumEtiquetas.Visible = True
        GroupBox3.Visible = True
    End Sub

    ''' <summary>
    ''' Assigns the printer resource prefix only when the value is empty, so later calls keep
    ''' whatever was set first.
    ''' </summary>
    Public Sub ModoCambios()
        If IDProgramadorImpresoraLibre = "" Then
            IDProgramadorImpresoraLibre = My.Resources.Msg_Printer
        End If
    End Sub

    ''' <summary>
    ''' TipoEtiqueta is an Object, so Select Case compares it numerically. Values outside 0 to 3
    ''' fall to Case Else and return Color.Empty, which never happens for the Mod 4 values passed in
    ''' by CargarListaImpresoras.
    ''' </summary>
    Private Function ColorImp(ByVal TipoEtiqueta As Object) As Color
        Dim Color_Etiq As Color
        Select Case TipoEtiqueta
            Case 0
                Color_Etiq = ColorearForm.ObtenerColor_Foco
            Case 1
                Color_Etiq = ColorearForm.ObtenerColor_Foco
            Case 2
                Color_Etiq = ColorearForm.ObtenerColor_Foco
            Case 3
                Color_Etiq = ColorearForm.ObtenerColor_Foco
            Case Else

        End Select
        Return Color_Etiq
    End Function


    Private Sub LlamarguardarDiseño(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub CamposSelTextBox()
        Select Case SelControl

            Case My.Resources.Msg_A

            Case My.Resources.Msg_B

            Case My.Resources.Msg_C

            Case My.Resources.Msg_D

            Case My.Resources.Msg_E

        End Select

    End Sub

    ''' <summary>
    ''' Returns the code column of the first row from the built query, or an empty string when no
    ''' row comes back. The value is turned into a String by implicit conversion.
    ''' </summary>
    Private Function ConsultaUltimoCodEtiqueta(ByVal nNumetiq As Long) As String
        Dim etiq_Cod As String = ""
        Dim GuardarEtiq_CMD As String = My.Resources.Msg_UltimoCod_etiqXNumEtiq & nNumetiq & My.Resources.Msg_LoadultimoCod_etiq
        Dim DtReader As DataTableReader

        DtReader = ConexionBDAux.ConsultaBD_DataTableReader(GuardarEtiq_CMD)
        If DtReader.Read Then
            etiq_Cod = DtReader.Item(My.Resources.Msg_etiqcodigo)
        End If
        Return etiq_Cod

    End Function

End Class
