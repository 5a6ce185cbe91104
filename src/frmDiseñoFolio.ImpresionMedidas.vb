' Lets the user set up a label sheet design and print a sample of it. Six preset buttons fill the
' count, margin and size boxes and turn themselves green after limpiarColor resets the others, and
' edits to most of those boxes, or the modify button, bring up the save button. miImpresion starts
' a print job whose PrintPage handler, document_PrintPage, reads the same boxes and scales each by
' 3.78. It picks font sizes from the width left for each label and draws placeholder name,
' barcode, price and size/colour lines row by row. The field etiquetas_impresas carries the label
' reached from one page call to the next, so a sample of several pages continues where the
' previous page stopped.
Imports System.Drawing.Printing
Partial Public Class frmDiseñoFolio
    Inherits System.Windows.Forms.Form

    Private _ColoreadorFondos As Colorear
    ''' <summary>
    ''' Its starting value passes the design test in CargaControles, so unless it is changed the
    ''' size and colour switches are shown.
    ''' </summary>
    Dim ope_dato As String = "Diseño Etiquetas"
    Dim columna1 As Long
    ''' <summary>
    ''' Printer name handed to the PrintDocument in miImpresion.
    ''' </summary>
    Dim impresora As String
    ''' <summary>
    ''' Only the value "modificar", set by cmd_modificar_Click, is tested; it brings the save button
    ''' back after CargaControles hides it.
    ''' </summary>
    Dim accion As String
    ' Labels already printed on the earlier pages of the sample sheet; back to 0 when it ends.
    Dim etiquetas_impresas As Integer

#Region "Metodos Privados"


    ''' <summary>
    ''' ope_dato names the window's operation; a design operation shows the size and colour lines.
    ''' Or evaluates all four tests every time.
    ''' </summary>
    Private Sub CargaControles(sender As Object, e As EventArgs) Handles txt_nombreetiqueta.TextChanged

        ' Hidden on every change of the name box; the accion test at the end shows it again only
        ' while modifying.
        cmdGuardarDiseño.Visible = False
        Group_datos.Visible = True
        Group_diseno.Visible = True

        If ope_dato.Contains("Modificación") Or ope_dato.Contains("Diseños") Or ope_dato.Contains("Diseño Etiquetas") Or ope_dato.Contains("Creación Diseño Etiquetas") Then
            bt_on_talla.Visible = True
            bt_on_color.Visible = True
            Label5.Visible = True
            Label11.Visible = True
            check_color_neg.Visible = True
            check_talla_neg.Visible = True
        Else
            bt_on_talla.Visible = False
            bt_on_color.Visible = False
            ' This branch also hides the size and colour text boxes, which the design branch
            ' leaves as they are.
            txtLinea_talla.Visible = False
            txtLinea_color.Visible = False
            Label5.Visible = False
            Label11.Visible = False
            check_color_neg.Visible = False
            check_talla_neg.Visible = False

        End If

        If accion = "modificar" Then
            cmdGuardarDiseño.Visible = True
        End If



    End Sub

#End Region

#Region "Metodos Publicos  & Events"


    ''' <summary>
    ''' Pads a value with leading zeros to three characters: the loop runs from its length up to 2,
    ''' so "7" gets two zeros and becomes "007", "12" becomes "012", and three or more characters
    ''' are returned unchanged. The parameter hides the form field of the same name.
    ''' </summary>
    Private Function rellena_cero(ByVal columna1 As String) As String
        Dim cadena As String = columna1
        Dim x As Integer
        For x = Len(columna1) To 2
            cadena = "0" & cadena
        Next
        Return cadena
    End Function


    ''' <summary>
    ''' Prints the sample sheet on the printer named in impresora, drawn by document_PrintPage
    ''' over as many pages as its rows need.
    ''' </summary>
    Private Sub miImpresion(sender As Object, e As EventArgs)
        Dim document As New PrintDocument()
        document.PrinterSettings.PrinterName = impresora
        AddHandler document.PrintPage, AddressOf document_PrintPage
        ' Print calls document_PrintPage once per page for as long as that handler sets
        ' HasMorePages, and each job starts from the label held in etiquetas_impresas.
        document.Print()
    End Sub

    Private Sub document_PrintPage(sender As Object, e As PrintPageEventArgs)
        Dim pos_columna, ancho_posicion, pos_etiquetas, pos_fila, desp_row_linea, desp_col_linea As Integer
        ' Every per-line counter starts at the label reached on the previous page; within a row
        ' each advances by one per label slot on its line.
        Dim contador As Integer = etiquetas_impresas
        Dim fila_de_impresion As Integer = etiquetas_impresas
        Dim columna_de_impres As Integer = etiquetas_impresas
        Dim columna_de_impres_talla As Integer = etiquetas_impresas
        Dim columna_de_impres_color As Integer = 0
        Dim texto_talla_color As String
        ' Total labels to print; Etiq_X_fila below is the number across. Val returns 0 for text
        ' without a leading number, and then no row is printed.
        Dim etiq_por_fila As Integer = Val(txt_etiqxfila.Text)
        Dim pos_fila_print As Single = 0.0F
        Dim lineas_talla = bt_on_talla.Valor
        Dim lineas_color = bt_on_color.Valor
        Dim pos_vertical As Single
        Dim tamaño_fuente As Single = 10
        Dim tamaño_fuente_codigo As Single = 25


        ' Every measurement box is scaled by the same 3.78 and rounded on assignment to Integer;
        ' the presets' value 5 becomes 19 (18.9 rounded).
        pos_etiquetas = Val(txt_d.Text) * 3.78
        ancho_posicion = Val(txt_a.Text) * 3.78
        pos_columna = Val(txt_c.Text) * 3.78
        desp_col_linea = Val(txt_f.Text) * 3.78
        pos_fila = Val(txt_b.Text) * 3.78
        desp_row_linea = Val(txt_e.Text) * 3.78
        Dim Etiq_X_fila As Integer = Val(txt_etixcol.Text)

        Dim anchoT As Integer = Val(txt_anchopapel.Text) * 3.78
        ' Width left for labels is the paper width less the a and d margins and one b gap between
        ' each pair of neighbours. With the 2-across preset: 794 - 19 - 19 - 1*19 = 737, so
        ' anchoEtiq is 368.5.
        Dim anchoEtiquetaPrinter As Integer = (anchoT - (ancho_posicion) - (pos_etiquetas)) - ((Etiq_X_fila - 1) * (pos_fila))
        Dim anchoEtiq As Double = (anchoEtiquetaPrinter / Etiq_X_fila)

        'comparamos y vemos que fuentes vamos a usar
        If anchoEtiq >= 150 Then
            ' Widths of 150 and more take 8-point text and a 15-point code font; narrower labels
            ' take 7 and 16 below.
            pos_vertical = pos_vertical + pos_columna
            tamaño_fuente = "8"
            tamaño_fuente_codigo = "15"
        Else
            If anchoEtiq < 150 Then
                pos_vertical = pos_vertical + pos_columna
                tamaño_fuente = "7"
                tamaño_fuente_codigo = "16"

            End If
        End If
        ' Checked after the first choice, so widths above 300 end with 12 and 19. The 2-across
        ' preset (368.5) lands here; the 3-across presets (239.3) and 4-across ones (174.75) stay
        ' at 8 and 15.
        If anchoEtiq > 300 Then
            pos_vertical = pos_vertical + pos_columna
            tamaño_fuente = "12"
            tamaño_fuente_codigo = "19"
        End If


            'asignamos el tipo de fuente
            Dim f As New Font("Arial", tamaño_fuente, FontStyle.Regular)
            Dim fb As New Font("Arial", tamaño_fuente, FontStyle.Bold)
            Dim f2 As New Font("Andale Mono (Bodoni MT)", tamaño_fuente_codigo, FontStyle.Regular)
            Dim f2b As New Font("Andale Mono (Bodoni MT)", tamaño_fuente_codigo, FontStyle.Bold)
            ' The first row starts one regular-font line height below the top of the page; this
            ' assignment sets pos_vertical for the rows that follow.
            pos_vertical = f.GetHeight(e.Graphics)


        ' Each pass draws one row of up to Etiq_X_fila labels, stepping down through the name,
        ' barcode, price and size/colour lines. The loop ends when the price counter reaches
        ' etiq_por_fila; with no labels across (Etiq_X_fila 0) nothing is printed. With 10
        ' labels and 2 across this takes 5 passes.
        While columna_de_impres < etiq_por_fila And Etiq_X_fila > 0

            ' Row start, kept so the page-break test at the end of the pass can measure this row's
            ' height.
            Dim inicio_fila As Single = pos_vertical
            pos_fila_print = 0 + ancho_posicion
            ' Name line: contador only advances when the name is switched on, so with it off
            ' nothing is drawn here and the loop depends on the price counter to move on.
            For i = 1 To Etiq_X_fila
                If contador < etiq_por_fila Then
                    If bt_on_nombre.Valor = True Then

                        If check_nombre_neg.Checked Then

                            e.Graphics.DrawString("nombre_etiqueta", fb, Brushes.Black, pos_fila_print, pos_vertical)

                        Else
                            e.Graphics.DrawString("nombre_etiqueta", f, Brushes.Black, pos_fila_print, pos_vertical)
                        End If
                        ' Each label starts one anchoEtiq plus 10 plus the b gap to the right of
                        ' the one before; with the 2-across preset the second label starts 368.5 +
                        ' 10 + 19 = 397.5 further on.
                        pos_fila_print = pos_fila_print + anchoEtiq + 10 + (pos_fila)
                        contador = contador + 1
                    End If
                End If

            Next

            pos_vertical = pos_vertical + 20
            pos_fila_print = 0 + ancho_posicion

            If bt_on_codigobarras.Valor = True Then
                For i = 1 To Etiq_X_fila

                    If fila_de_impresion < etiq_por_fila Then

                        If check_codigo_neg.Checked Then
                            e.Graphics.DrawString("cod_producto", f2b, Brushes.Black, pos_fila_print, pos_vertical)

                        Else
                            e.Graphics.DrawString("cod_producto", f2, Brushes.Black, pos_fila_print, pos_vertical)

                        End If

                        pos_fila_print = pos_fila_print + anchoEtiq + 10 + (pos_fila)
                        fila_de_impresion = fila_de_impresion + 1

                    End If

                Next
            End If
            ' Space below the barcode line depends on the code font: 35 for the 15-point font, 50
            ' for the others.
            If tamaño_fuente_codigo = 15 Then
                pos_vertical = pos_vertical + 35
                pos_fila_print = 0 + ancho_posicion

            Else
                pos_vertical = pos_vertical + 50
                pos_fila_print = 0 + ancho_posicion

            End If

            For i = 1 To Etiq_X_fila


                If columna_de_impres < etiq_por_fila Then
                    If bt_on_pvp.Valor = True Then
                        If check_pvp_neg.Checked Then
                            e.Graphics.DrawString("PVP: 00 €", fb, Brushes.Black, pos_fila_print, pos_vertical)
                        Else
                            e.Graphics.DrawString("PVP: 00 €", f, Brushes.Black, pos_fila_print, pos_vertical)
                        End If
                    End If
                    ' The step and the price counter advance even when the price is switched off,
                    ' so the While loop always moves forward and ends once every label has had its
                    ' price slot.
                    pos_fila_print = pos_fila_print + anchoEtiq + 10 + (pos_fila)
                    columna_de_impres = columna_de_impres + 1

                End If
            Next
            pos_vertical = pos_vertical + 20
            pos_fila_print = 0 + ancho_posicion

            ' Size and colour share one text per label, each part present only when its switch is
            ' on, and the whole text goes bold if either bold box is ticked.
            If lineas_talla = True Or lineas_color = True Then
                If lineas_talla = True Then
                    texto_talla_color = "TALLA: xxx"
                Else
                    texto_talla_color = ""
                End If
                If lineas_color = True Then
                    texto_talla_color = texto_talla_color & "COLOR: xxx"
                Else
                    texto_talla_color = texto_talla_color
                End If

                For i = 1 To Etiq_X_fila
                    If columna_de_impres_talla < etiq_por_fila Then
                        If check_talla_neg.Checked Or check_color_neg.Checked Then

                            e.Graphics.DrawString(texto_talla_color, fb, Brushes.Black, pos_fila_print, pos_vertical)

                        Else
                            e.Graphics.DrawString(texto_talla_color, f, Brushes.Black, pos_fila_print, pos_vertical)

                        End If

                        pos_fila_print = pos_fila_print + anchoEtiq + 10 + (pos_fila)
                        columna_de_impres_talla = columna_de_impres_talla + 1

                    End If

                Next
                ' The e offset widens the gap below a row only when this line is printed.
                pos_vertical = pos_vertical + 20 + desp_row_linea
            End If

            ' A next row as tall as this one that would pass the bottom margin starts a new page.
            If columna_de_impres < etiq_por_fila And pos_vertical + (pos_vertical - inicio_fila) > e.MarginBounds.Bottom Then
                ' The price counter is saved, so on the next page all four counters restart
                ' together from it, even if the name or size/colour lines were off and their
                ' counters lagged.
                etiquetas_impresas = columna_de_impres
                e.HasMorePages = True
                Exit Sub
            End If

        End While

        etiquetas_impresas = 0
        e.HasMorePages = False


    End Sub

    Private Sub txt_altopapel_TextChanged(sender As Object, e As EventArgs) Handles txt_altopapel.TextChanged
    End Sub

    ''' <summary>
    ''' Editing this or the measurement boxes below shows the save button; the preset buttons raise
    ''' these handlers too when they change the text.
    ''' </summary>
    Private Sub txt_anchopapel_TextChanged(sender As Object, e As EventArgs) Handles txt_anchopapel.TextChanged
        cmdGuardarDiseño.Visible = True
    End Sub

    Private Sub txt_etiqxfila_TextChanged(sender As Object, e As EventArgs) Handles txt_etiqxfila.TextChanged
        cmdGuardarDiseño.Visible = True
    End Sub


    Private Sub txt_etixcol_TextChanged(sender As Object, e As EventArgs) Handles txt_etixcol.TextChanged
        cmdGuardarDiseño.Visible = True
    End Sub

    Private Sub txt_altoetiqueta_TextChanged(sender As Object, e As EventArgs) Handles txt_altoetiqueta.TextChanged
        cmdGuardarDiseño.Visible = True
    End Sub

    Private Sub txt_anchoetiqueta_TextChanged(sender As Object, e As EventArgs) Handles txt_anchoetiqueta.TextChanged
        cmdGuardarDiseño.Visible = True
    End Sub

    Private Sub txt_a_TextChanged(sender As Object, e As EventArgs) Handles txt_a.TextChanged
        cmdGuardarDiseño.Visible = True
    End Sub

    Private Sub txt_b_TextChanged(sender As Object, e As EventArgs) Handles txt_b.TextChanged
        cmdGuardarDiseño.Visible = True
    End Sub

    Private Sub txt_c_TextChanged(sender As Object, e As EventArgs) Handles txt_c.TextChanged
        cmdGuardarDiseño.Visible = True
    End Sub

    Private Sub txt_d_TextChanged(sender As Object, e As EventArgs) Handles txt_d.TextChanged
        cmdGuardarDiseño.Visible = True
    End Sub

    Private Sub txt_e_TextChanged(sender As Object, e As EventArgs) Handles txt_e.TextChanged
        cmdGuardarDiseño.Visible = True
    End Sub

    Private Sub txt_f_TextChanged(sender As Object, e As EventArgs) Handles txt_f.TextChanged
        cmdGuardarDiseño.Visible = True
    End Sub

    Private Sub cmd_modificar_Click(sender As Object, e As EventArgs) Handles cmd_modificar.Click

        Desbloq_Datos_Etiq()
        sEstadoRegistro = sModReg
        cmd_modificar.Visible = False
        cmdGuardarDiseño.Visible = True
        ' Later runs of CargaControles, on each change of the name box, keep the save button
        ' visible because of this value.
        accion = "modificar"

    End Sub

    Private Sub Panel_datos_Paint(sender As Object, e As PaintEventArgs) Handles Panel_datos.Paint


    End Sub

    'Medidas 
    Private Sub cmd80_Click(sender As Object, e As EventArgs) Handles cmd80.Click

        limpiarColor()


        ' document_PrintPage reads txt_etiqxfila as the total count and txt_etixcol as the number
        ' across, so 10 labels, 2 across, print as 5 rows, each margin and gap being 5.
        txt_etiqxfila.Text = "10" 'Etiquetas por fila
        txt_etixcol.Text = "2" 'Etiquetas por columna
        txt_a.Text = 5
        txt_b.Text = 5
        txt_c.Text = 5
        txt_d.Text = 5
        txt_e.Text = 5
        txt_f.Text = 5
        txt_altoetiqueta.Text = 25 'Alto etiquetas 
        txt_anchoetiqueta.Text = 40 'Ancho etiquetas
        txt_altopapel.Text = 297 'Alto papel
        txt_anchopapel.Text = 210 'Ancho papel
        cmd80.BackColor = Color.LightGreen

        cmdGuardarDiseño.Visible = True


    End Sub

    Private Sub cmd60_Click(sender As Object, e As EventArgs) Handles cmd60.Click

        limpiarColor()

        ' 12 labels, 3 across: 4 rows, with 239.3 per label after scaling, so 8 and 15 point
        ' fonts.
        txt_etiqxfila.Text = "12"
        txt_etixcol.Text = "3"
        txt_a.Text = 5
        txt_b.Text = 5
        txt_c.Text = 5
        txt_d.Text = 5
        txt_e.Text = 5
        txt_f.Text = 5
        txt_altoetiqueta.Text = 25
        txt_anchoetiqueta.Text = 50
        txt_altopapel.Text = 297
        txt_anchopapel.Text = 210
        cmd60.BackColor = Color.LightGreen

        cmdGuardarDiseño.Visible = True

    End Sub

    Private Sub cmd40_Click(sender As Object, e As EventArgs) Handles cmd40.Click

        limpiarColor()
        ' 12 labels, 4 across: 3 rows.
        txt_etiqxfila.Text = "12"
        txt_etixcol.Text = "4"
        txt_a.Text = 5
        txt_b.Text = 5
        txt_c.Text = 5
        txt_d.Text = 5
        txt_e.Text = 5
        txt_f.Text = 5
        txt_altoetiqueta.Text = 25
        txt_anchoetiqueta.Text = 55
        txt_altopapel.Text = 297
        txt_anchopapel.Text = 210
        cmd40.BackColor = Color.LightGreen

        cmdGuardarDiseño.Visible = True

    End Sub

    ''' <summary>
    ''' Resets all six preset buttons so only the one just picked stays green.
    ''' </summary>
    Public Sub limpiarColor()
        cmd40.BackColor = ColorearForm.ObtenercolorFondoBoton
        cmd60.BackColor = ColorearForm.ObtenercolorFondoBoton
        cmd80.BackColor = ColorearForm.ObtenercolorFondoBoton
        cmd27.BackColor = ColorearForm.ObtenercolorFondoBoton
        cmd33.BackColor = ColorearForm.ObtenercolorFondoBoton
        cmd44.BackColor = ColorearForm.ObtenercolorFondoBoton

    End Sub

    Private Sub cmd27_Click(sender As Object, e As EventArgs) Handles cmd27.Click

        limpiarColor()
        ' 65 labels, 3 across: 22 rows, the last holding 2 labels.
        txt_etiqxfila.Text = "65"
        txt_etixcol.Text = "3"
        txt_a.Text = 5
        txt_b.Text = 5
        txt_c.Text = 5
        txt_d.Text = 5
        txt_e.Text = 5
        txt_f.Text = 5
        txt_altoetiqueta.Text = 30
        txt_anchoetiqueta.Text = 70
        txt_altopapel.Text = 297
        txt_anchopapel.Text = 210
        cmd27.BackColor = Color.LightGreen

        cmdGuardarDiseño.Visible = True

    End Sub

    Private Sub cmd44_Click(sender As Object, e As EventArgs) Handles cmd44.Click

        limpiarColor()
        ' 36 labels, 4 across: 9 rows.
        txt_etiqxfila.Text = "36"
        txt_etixcol.Text = "4"
        txt_a.Text = 5
        txt_b.Text = 5
        txt_c.Text = 5
        txt_d.Text = 5
        txt_e.Text = 5
        txt_f.Text = 5
        txt_altoetiqueta.Text = 25.4
        txt_anchoetiqueta.Text = 48.5
        txt_altopapel.Text = 297
        txt_anchopapel.Text = 210
        cmd44.BackColor = Color.LightGreen

        cmdGuardarDiseño.Visible = True


    End Sub

    Private Sub cmd33_Click(sender As Object, e As EventArgs) Handles cmd33.Click

        limpiarColor()
        ' 36 labels, 3 across: 12 rows.
        txt_etiqxfila.Text = "36"
        txt_etixcol.Text = "3"
        txt_a.Text = 5
        txt_b.Text = 5
        txt_c.Text = 5
        txt_d.Text = 5
        txt_e.Text = 5
        txt_f.Text = 5
        txt_altoetiqueta.Text = 25.4
        txt_anchoetiqueta.Text = 70
        txt_altopapel.Text = 297
        txt_anchopapel.Text = 210
        cmd33.BackColor = Color.LightGreen

        cmdGuardarDiseño.Visible = True

    End Sub

#End Region


    ''' <summary>
    ''' What a printer tile carries: the printer's name.
    ''' </summary>
    Private Class Objpanel_nombreImpresora
        Public ReadOnly Property NombreImpresora As String

        Public Sub New(ByVal ImpresoraEtiqueta As String, ByVal NombreImpresora As String)
            Me.NombreImpresora = NombreImpresora
        End Sub
    End Class

    ''' <summary>
    ''' Holds two width values as text, set once through the constructor and read through read-only
    ''' properties.
    ''' </summary>
    Private Class tamaño
        Private _ancho_real As String
        Private _ancho_secundario As String

        Public Sub New(ByVal _ancho_real As String, ByVal _ancho_secundario As String)
            Me._ancho_real = _ancho_real
            Me._ancho_secundario = _ancho_secundario

        End Sub

        Public ReadOnly Property ancho_real As String
            Get
                Return _ancho_real
            End Get
        End Property


        Public ReadOnly Property ancho_secundario As String
            Get
                Return _ancho_secundario
            End Get
        End Property
    End Class

End Class
