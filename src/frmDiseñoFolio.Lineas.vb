' Lets the user build a label layout by switching lines on or off (name, size, colour, barcode and
' price) and setting each line bold or centred, then saves the layout under a name. Each on/off
' handler updates two shared counters, max_lineas and alto_linea, and reveals the printer group
' and panel when a line is switched on. In "Edicion" mode almost every change also reveals
' cmdGuardarDiseño. Saving checks that a name was typed, calls GuardarDiseño, clears Instancia and
' closes the form with DialogResult OK.
Partial Public Class frmDiseñoFolio
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Never set; the save clears the window's slot Instancia (frmDiseñoFolio.vb).
    ''' </summary>
    Shared _form As frmDiseñoFolio

    ''' <summary>
    ''' Count of lines switched on. Each on-handler adds one, and no handler shown lowers it when a
    ''' line is switched off.
    ''' </summary>
    Dim max_lineas As Integer
    ''' <summary>
    ''' Running height of the visible rows. Size and colour share one row and add its height only
    ''' once between them. Barcode and price add nothing here.
    ''' </summary>
    Dim alto_linea As Integer
    ''' <summary>
    ''' Form mode. Only the value "Edicion" is tested, and in that mode a layout change shows the
    ''' save button.
    ''' </summary>
    Dim tipo As String

    ''' <summary>
    ''' Switching the name line on shows its box, counts it and adds its own height. Switching it
    ''' off only hides the box and leaves both counters unchanged.
    ''' </summary>
    Private Sub bt_on_nombre_CambiaValor() Handles bt_on_nombre.CambiaValor
        If bt_on_nombre.Valor = True Then
            txtLinea_nombre.Visible = True
            max_lineas = max_lineas + 1
            alto_linea = alto_linea + txtLinea_nombre.Height
            Group_impresora.Visible = True
            panel_impresoras.Visible = True
        Else
            txtLinea_nombre.Visible = False
        End If
        If tipo = "Edicion" Then
            cmdGuardarDiseño.Visible = True
        End If
    End Sub

    Private Sub bt_on_talla_CambiaValor() Handles bt_on_talla.CambiaValor
        If bt_on_talla.Valor = True Then
            txtLinea_talla.Visible = True
            max_lineas = max_lineas + 1
            ' Size and colour share a row, so the height is added only if colour is not already
            ' showing. For example, if colour is switched on first it adds txtLinea_talla.Height,
            ' and size then adds 0.
            If txtLinea_color.Visible = True Then

            Else
                alto_linea = alto_linea + txtLinea_talla.Height
            End If
            Group_impresora.Visible = True
            panel_impresoras.Visible = True
        Else
            txtLinea_talla.Visible = False
        End If
        If tipo = "Edicion" Then
            cmdGuardarDiseño.Visible = True
        End If
    End Sub

    Private Sub bt_on_color_CambiaValor() Handles bt_on_color.CambiaValor
        If bt_on_color.Valor = True Then
            txtLinea_color.Visible = True
            max_lineas = max_lineas + 1
            ' Mirrors the size handler. The row height is taken from txtLinea_talla in both
            ' handlers, so the shared row costs the same amount whichever of the two is switched
            ' on first.
            If txtLinea_talla.Visible = True Then

            Else
                alto_linea = alto_linea + txtLinea_talla.Height
            End If
            Group_impresora.Visible = True
            panel_impresoras.Visible = True
        Else
            txtLinea_color.Visible = False
        End If
        If tipo = "Edicion" Then
            cmdGuardarDiseño.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Barcode and price raise the line count but leave alto_linea unchanged.
    ''' </summary>
    Private Sub bt_on_codigobarras_CambiaValor() Handles bt_on_codigobarras.CambiaValor
        If bt_on_codigobarras.Valor = True Then
            txtCodBarras.Visible = True
            max_lineas = max_lineas + 1
            Group_impresora.Visible = True
            panel_impresoras.Visible = True
        Else
            txtCodBarras.Visible = False
        End If
        If tipo = "Edicion" Then
            cmdGuardarDiseño.Visible = True
        End If
    End Sub

    Private Sub bt_on_pvp_CambiaValor() Handles bt_on_pvp.CambiaValor
        If bt_on_pvp.Valor = True Then
            txtLinea_pvp.Visible = True
            max_lineas = max_lineas + 1
            Group_impresora.Visible = True
            panel_impresoras.Visible = True
        Else
            txtLinea_pvp.Visible = False
        End If
        If tipo = "Edicion" Then
            cmdGuardarDiseño.Visible = True
        End If
    End Sub

    Private Sub check_nombre_neg_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles check_nombre_neg.CheckedChanged
        If check_nombre_neg.Checked = True Then
            ' New Font(font, style) replaces the whole style. Choosing Regular therefore clears
            ' bold as well as any other style the font had.
            txtLinea_nombre.Font = New Font(txtLinea_nombre.Font, FontStyle.Bold)
        Else
            txtLinea_nombre.Font = New Font(txtLinea_nombre.Font, FontStyle.Regular)
        End If
        If tipo = "Edicion" Then
            cmdGuardarDiseño.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Centring only toggles between Center and Left. A right-aligned setting is never produced.
    ''' </summary>
    Private Sub check_nombre_cen_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles check_nombre_cen.CheckedChanged
        If check_nombre_cen.Checked = True Then
            txtLinea_nombre.TextAlign = HorizontalAlignment.Center
        Else
            txtLinea_nombre.TextAlign = HorizontalAlignment.Left
        End If
        If tipo = "Edicion" Then
            cmdGuardarDiseño.Visible = True
        End If
    End Sub

    Private Sub check_talla_neg_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles check_talla_neg.CheckedChanged
        If check_talla_neg.Checked = True Then
            txtLinea_talla.Font = New Font(txtLinea_talla.Font, FontStyle.Bold)
        Else
            txtLinea_talla.Font = New Font(txtLinea_talla.Font, FontStyle.Regular)
        End If
        If tipo = "Edicion" Then
            cmdGuardarDiseño.Visible = True
        End If
    End Sub

    Private Sub check_color_neg_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles check_color_neg.CheckedChanged
        If check_color_neg.Checked = True Then
            txtLinea_color.Font = New Font(txtLinea_color.Font, FontStyle.Bold)
        Else
            txtLinea_color.Font = New Font(txtLinea_color.Font, FontStyle.Regular)
        End If
        If tipo = "Edicion" Then
            cmdGuardarDiseño.Visible = True
        End If
    End Sub

    Private Sub check_pvp_neg_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles check_pvp_neg.CheckedChanged
        If check_pvp_neg.Checked = True Then
            txtLinea_pvp.Font = New Font(txtLinea_pvp.Font, FontStyle.Bold)
        Else
            txtLinea_pvp.Font = New Font(txtLinea_pvp.Font, FontStyle.Regular)
        End If
        If tipo = "Edicion" Then
            cmdGuardarDiseño.Visible = True
        End If
    End Sub

    Private Sub check_codigo_neg_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles check_codigo_neg.CheckedChanged
        If check_codigo_neg.Checked = True Then
            txtCodBarras.Font = New Font(txtCodBarras.Font, FontStyle.Bold)
        Else
            txtCodBarras.Font = New Font(txtCodBarras.Font, FontStyle.Regular)
        End If
        If tipo = "Edicion" Then
            cmdGuardarDiseño.Visible = True
        End If
    End Sub

    Private Sub check_talla_cen_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles check_talla_cen.CheckedChanged
        If check_talla_cen.Checked = True Then
            txtLinea_talla.TextAlign = HorizontalAlignment.Center
        Else
            txtLinea_talla.TextAlign = HorizontalAlignment.Left
        End If
        If tipo = "Edicion" Then
            cmdGuardarDiseño.Visible = True
        End If
    End Sub

    Private Sub check_color_cen_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles check_color_cen.CheckedChanged
        If check_color_cen.Checked = True Then
            txtLinea_color.TextAlign = HorizontalAlignment.Center
        Else
            txtLinea_color.TextAlign = HorizontalAlignment.Left
        End If
        If tipo = "Edicion" Then
            cmdGuardarDiseño.Visible = True
        End If
    End Sub

    Private Sub check_pvp_cen_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles check_pvp_cen.CheckedChanged
        If check_pvp_cen.Checked = True Then
            txtLinea_pvp.TextAlign = HorizontalAlignment.Center
        Else
            txtLinea_pvp.TextAlign = HorizontalAlignment.Left
        End If
        If tipo = "Edicion" Then
            cmdGuardarDiseño.Visible = True
        End If

    End Sub

    Sub situacion_text()

    End Sub

    Private Sub check_codigo_cen_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles check_codigo_cen.CheckedChanged
        If check_codigo_cen.Checked = True Then
            txtCodBarras.TextAlign = HorizontalAlignment.Center
        Else
            txtCodBarras.TextAlign = HorizontalAlignment.Left
        End If
    End Sub

    Private Sub cmdGuardarDiseño_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGuardarDiseño.Click
        ' A blank name stops the save: the message in sNombreEtiqueta is shown, focus goes to the
        ' name box, and the form stays open with nothing written.
        If txt_nombreetiqueta.Text.Length = 0 Then
            MsgBox(sNombreEtiqueta)
            txt_nombreetiqueta.Focus()
            Exit Sub
        End If
        ' DialogResult is set to OK before GuardarDiseño runs. Instancia is then cleared before
        ' Close, so the shared slot no longer points at this form once it closes.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        GuardarDiseño()
        cmd_modificar.Visible = True
        Instancia = Nothing
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        txt_nombreetiqueta.Text = ""
        Me.Close()
    End Sub

End Class
