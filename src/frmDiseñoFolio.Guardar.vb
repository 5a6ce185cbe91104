' Saves the label layout edited in the form, either as a new row or as changes to an existing row,
' as sEstadoRegistro selects. For a new design, the id is the value read from the first row of
' sSelectFolioPosiciones03 plus one. The row is then filled from the form's toggles, checkboxes
' and text boxes, written through an adapter with a generated insert command, and paired with a
' listing entry written by sGrabaNuevaImpEtiqueta. For an existing design, the values go into a
' "campo = valor;" string for Update_BD_Local, keyed by lb_codigoetiqueta, and the listing name is
' refreshed. Both paths end by closing the form with DialogResult.OK.
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports System.Drawing.Imaging
Partial Public Class frmDiseñoFolio
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' sGrabandoReg for a new design, sModReg once cmd_modificar is used.
    ''' </summary>
    Dim sEstadoRegistro As String = sGrabandoReg

    ''' <summary>
    ''' Both branches run their OleDb commands directly on ConexionBDAux._conexion, so the
    ''' connection must already be open. Fill opens and closes a closed connection, but
    ''' ExecuteNonQuery throws if the connection is not open.
    ''' </summary>
    Private Sub GuardarDiseño()

        Dim sentencia As String = ""

        ' These hold sSQLTRUE or sSQLFALSE per field and are set only in the update branch. The
        ' Cen_ and cen_ variables take the bt_on_ visibility toggles and are written to the
        ' col_s_visible_ columns.
        Dim Cen_nombre, cen_talla, cen_color, cen_pvp, cen_codigoBarra As String
        Dim neg_nombre, neg_talla, neg_color, neg_pvp, neg_codigoBarra As String

        Dim etixcol, etiqxfila, altoetiqueta, anchoetiqueta As Integer
        Dim altopapel, anchopapel As Integer

        Dim pos_nombre_a, pos_nombre_b, pos_nombre_c, pos_nombre_d, pos_nombre_e, pos_nombre_f As Integer

        Dim sSql As String = sSelectFolioPosiciones03
        ' Only the first row returned is read; its id is the base for the new design's id.
        Dim dt_marca As DataTableReader = ConexionBDAux.ConsultaBD_DataTableReader(sSql)
        Dim id_posicion_etiqueta As Integer
        ' With no rows, or a DBNull id, the base is 0 and the new id becomes 1. If the stored id
        ' read is 7, the new id is "8".
        If dt_marca.Read Then
            id_posicion_etiqueta = IIf(IsDBNull(dt_marca("col_n_id_posicion_etiqueta")), 0, dt_marca("col_n_id_posicion_etiqueta"))
        Else
            id_posicion_etiqueta = 0
        End If

        ' This is kept as a String. The DataRow converts it to the column type, and CInt turns it
        ' back into a number for the listing insert.
        Dim id_posicion_nueva As String = CStr(id_posicion_etiqueta + 1)

        'GRABAMOS NUEVO REGISTRO 
        If sEstadoRegistro = sGrabandoReg Then
            'GRABACION DE NUEVO REGISTRO
            Dim ds_e As DataTable = New DataTable()
            ' The command builder derives the INSERT from the columns of
            ' sSelectFolioPosiciones03New. GetInsertCommand(True) names the parameters after those
            ' columns. Fill loads the schema, so NewRow has every column that is assigned below.
            Dim da_e = New OleDb.OleDbDataAdapter(sSelectFolioPosiciones03New, ConexionBDAux._conexion)
            Dim cb_e = New OleDb.OleDbCommandBuilder(da_e)
            da_e.InsertCommand = cb_e.GetInsertCommand(True)
            da_e.Fill(ds_e)

            ' The row is detached until Rows.Add; without that step, Update would write nothing.
            Dim nueva_fila_ae As DataRow = ds_e.NewRow()

            nueva_fila_ae("col_n_id_posicion_etiqueta") = id_posicion_nueva
            ' An empty name only shows the sNombreEtiqueta message. The save goes on with
            ' col_s_nombre left unassigned.
            If txt_nombreetiqueta.Text = "" Then
                MsgBox(sNombreEtiqueta)
            Else
                nueva_fila_ae("col_s_nombre") = IIf(IsDBNull(txt_nombreetiqueta.Text), sNulabtest, txt_nombreetiqueta.Text)
            End If

            ' Each option sets two values: the bt_on_ toggle gives the visible column, the _neg
            ' checkbox the negrita column, and the _cen checkbox the centrado column. Each is
            ' stored as sSQLTRUE or sSQLFALSE.
            If bt_on_nombre.Valor = bSi Then
                nueva_fila_ae("col_s_visible_nombre") = sSQLTRUE
            Else
                nueva_fila_ae("col_s_visible_nombre") = sSQLFALSE
            End If
            If check_nombre_neg.Checked Then
                nueva_fila_ae("col_s_negrita_nombre") = sSQLTRUE
            Else
                nueva_fila_ae("col_s_negrita_nombre") = sSQLFALSE
            End If
            If check_nombre_cen.Checked Then
                nueva_fila_ae("col_s_centrado_nombre") = sSQLTRUE
            Else
                nueva_fila_ae("col_s_centrado_nombre") = sSQLFALSE
            End If

            If bt_on_talla.Valor Then
                nueva_fila_ae("col_s_visible_talla") = sSQLTRUE
            Else
                nueva_fila_ae("col_s_visible_talla") = sSQLFALSE
            End If

            If check_talla_neg.Checked Then
                nueva_fila_ae("col_s_negrita_talla") = sSQLTRUE
            Else
                nueva_fila_ae("col_s_negrita_talla") = sSQLFALSE
            End If
            If check_talla_cen.Checked Then
                nueva_fila_ae("col_s_centrado_talla") = sSQLTRUE
            Else
                nueva_fila_ae("col_s_centrado_talla") = sSQLFALSE
            End If

            If bt_on_color.Valor Then
                nueva_fila_ae("col_s_visible_color") = sSQLTRUE
            Else
                nueva_fila_ae("col_s_visible_color") = sSQLFALSE
            End If

            If check_color_neg.Checked Then
                nueva_fila_ae("col_s_negrita_color") = sSQLTRUE
            Else
                nueva_fila_ae("col_s_negrita_color") = sSQLFALSE
            End If
            If check_color_cen.Checked Then
                nueva_fila_ae("col_s_centrado_color") = sSQLTRUE
            Else
                nueva_fila_ae("col_s_centrado_color") = sSQLFALSE
            End If


            If bt_on_pvp.Valor Then
                nueva_fila_ae("col_s_visible_pvp") = sSQLTRUE
            Else
                nueva_fila_ae("col_s_visible_pvp") = sSQLFALSE
            End If
            If check_pvp_neg.Checked Then
                nueva_fila_ae("col_s_negrita_pvp") = sSQLTRUE
            Else
                nueva_fila_ae("col_s_negrita_pvp") = sSQLFALSE
            End If

            If check_pvp_cen.Checked Then
                nueva_fila_ae("col_s_centrado_pvp") = sSQLTRUE
            Else
                nueva_fila_ae("col_s_centrado_pvp") = sSQLFALSE
            End If


            If bt_on_codigobarras.Valor Then
                nueva_fila_ae("col_s_visible_codigo_barras") = sSQLTRUE
            Else
                nueva_fila_ae("col_s_visible_codigo_barras") = sSQLFALSE

            End If
            If check_codigo_neg.Checked Then
                nueva_fila_ae("col_s_negrita_codigobarras") = sSQLTRUE
            Else
                nueva_fila_ae("col_s_negrita_codigobarras") = sSQLFALSE
            End If
            If check_codigo_cen.Checked Then
                nueva_fila_ae("col_s_centrado_codigobarras") = sSQLTRUE

            Else
                nueva_fila_ae("col_s_centrado_codigobarras") = sSQLFALSE

            End If

            ' Val always returns a Double, so the value stored is Val's result. For example,
            ' "12,5" gives 12, because Val reads only a period as a decimal point, and empty text
            ' gives 0.
            nueva_fila_ae("col_n_posicion_nombre_a") = IIf(IsDBNull(Val(txt_a.Text)), sSQLFALSE, Val(txt_a.Text))
            nueva_fila_ae("col_n_posicion_nombre_b") = IIf(IsDBNull(Val(txt_b.Text)), sSQLFALSE, Val(txt_b.Text))
            nueva_fila_ae("col_n_posicion_nombre_c") = IIf(IsDBNull(Val(txt_c.Text)), sSQLFALSE, Val(txt_c.Text))
            nueva_fila_ae("col_n_posicion_nombre_d") = IIf(IsDBNull(Val(txt_d.Text)), sSQLFALSE, Val(txt_d.Text))
            nueva_fila_ae("col_n_posicion_nombre_e") = IIf(IsDBNull(Val(txt_e.Text)), sSQLFALSE, Val(txt_e.Text))
            nueva_fila_ae("col_n_posicion_nombre_f") = IIf(IsDBNull(Val(txt_f.Text)), sSQLFALSE, Val(txt_f.Text))

            ' Sheet and label sizes follow the same Val rule as the positions. "3" in the text box
            ' stores 3, and "abc" stores 0.
            nueva_fila_ae("col_n_numero_etiq_x_fila") = IIf(IsDBNull(Val(txt_etiqxfila.Text)), sSQLTRUE, Val(txt_etiqxfila.Text))
            nueva_fila_ae("col_n_numero_etiq_x_columna") = IIf(IsDBNull(Val(txt_etixcol.Text)), "3", Val(txt_etixcol.Text))
            nueva_fila_ae("col_n_alto_etiq_mm") = IIf(IsDBNull(Val(txt_altoetiqueta.Text)), sAlgoImage24, Val(txt_altoetiqueta.Text))
            nueva_fila_ae("col_n_ancho_etiq_mm") = IIf(IsDBNull(Val(txt_anchoetiqueta.Text)), sAnchoImage24, Val(txt_anchoetiqueta.Text))
            nueva_fila_ae("col_n_alto_papel_mm") = IIf(IsDBNull(Val(txt_altopapel.Text)), sAlgoImage24, Val(txt_altopapel.Text))
            nueva_fila_ae("col_n_ancho_papel_mm") = IIf(IsDBNull(Val(txt_anchopapel.Text)), sAnchoImage24, Val(txt_anchopapel.Text))
            ' The printer comes from gEtiqImpres and the template path from sPath, not from any
            ' control on this form.
            nueva_fila_ae("col_s_impresora") = gEtiqImpres
            nueva_fila_ae("col_s_plantilla") = IIf(IsDBNull(sPath), "", sPath)
            ' The date is stored as text in the current culture's short date format.
            nueva_fila_ae("col_d_fecha_validacion") = Today.ToShortDateString
            nueva_fila_ae("col_alta_baja_incluye_etiqueta") = sSQLFALSE
            nueva_fila_ae("col_n_pred") = sSQLFALSE

            ' Adding the row marks it Added, and the next line's Update then runs the generated
            ' INSERT for it.
            ds_e.Rows.Add(nueva_fila_ae)  'añadimos la fila con los datos
            ' la actualizacionde los datos
            da_e.Update(ds_e)
            ' The adapter objects are disposed here and are not used again in this method.
            ds_e.Dispose()
            cb_e.Dispose()
            da_e.Dispose()
            'GRABACION DE NUEVO REGISTRO
            ' The design's row in codigos_barras, which the main window lists, with kind "4".
            Dim cmd_cb As New OleDb.OleDbCommand(sGrabaNuevaImpEtiqueta, ConexionBDAux._conexion)
            ' OleDb binds parameters by position, so the order of these AddWithValue calls must
            ' match the placeholders in sGrabaNuevaImpEtiqueta. The id reuses the new design's id,
            ' which links the two rows.
            cmd_cb.Parameters.AddWithValue("ID_CODIGO_BARRAS", CInt(id_posicion_nueva))
            cmd_cb.Parameters.AddWithValue("NOMBRE_CODIGO_BARRAS", txt_nombreetiqueta.Text)
            cmd_cb.Parameters.AddWithValue("FECHA_CREACION_ETIQUETA", Now)
            cmd_cb.Parameters.AddWithValue("tipo_etiqueta_HIJO", "4")
            cmd_cb.ExecuteNonQuery()
            ' Hiding the save button stops a second insert under the same computed id before the
            ' form closes.
            cmdGuardarDiseño.Visible = False

        Else
            'UPDATE  MODIFICA REGISTRO 
            If sEstadoRegistro = sModReg Then

                'UPDATE  2 : MODIFICA REGISTRO 

                If bt_on_nombre.Valor = bSi Then
                    ' This branch reads no _cen checkboxes, so an update leaves the
                    ' col_s_centrado_ columns with their stored values.
                    Cen_nombre = sSQLTRUE
                Else
                    Cen_nombre = sSQLFALSE
                End If
                If check_nombre_neg.Checked Then
                    neg_nombre = sSQLTRUE
                Else
                    neg_nombre = sSQLFALSE
                End If

                If bt_on_talla.Valor Then
                    cen_talla = sSQLTRUE
                Else
                    cen_talla = sSQLFALSE
                End If

                ' Negrita flags are written alongside the visibility flags in the same order the
                ' sentencia string lists them.
                If check_talla_neg.Checked Then
                    neg_talla = sSQLTRUE
                Else
                    neg_talla = sSQLFALSE

                End If

                If bt_on_color.Valor Then
                    cen_color = sSQLTRUE
                Else
                    cen_color = sSQLFALSE
                End If
                If check_color_neg.Checked Then
                    neg_color = sSQLTRUE
                Else
                    neg_color = sSQLFALSE
                End If

                If bt_on_pvp.Valor Then
                    cen_pvp = sSQLTRUE
                Else
                    cen_pvp = sSQLFALSE
                End If
                If check_pvp_neg.Checked Then
                    neg_pvp = sSQLTRUE
                Else
                    neg_pvp = sSQLFALSE
                End If

                If bt_on_codigobarras.Valor Then
                    cen_codigoBarra = sSQLTRUE
                Else
                    cen_codigoBarra = sSQLFALSE
                End If

                If check_codigo_neg.Checked Then
                    neg_codigoBarra = sSQLTRUE
                Else
                    neg_codigoBarra = sSQLFALSE
                End If

                ' Val reads the leading number, as the insert does: empty or non-numeric text gives
                ' 0. The Integer rounds a value like 2.5 to even, giving 2.
                altopapel = Val(txt_altopapel.Text)
                anchopapel = Val(txt_anchopapel.Text)
                etixcol = Val(txt_etixcol.Text)
                etiqxfila = Val(txt_etiqxfila.Text)
                altoetiqueta = Val(txt_altoetiqueta.Text)
                anchoetiqueta = Val(txt_anchoetiqueta.Text)
                pos_nombre_a = Val(txt_a.Text)
                pos_nombre_b = Val(txt_b.Text)
                pos_nombre_c = Val(txt_c.Text)
                pos_nombre_d = Val(txt_d.Text)
                pos_nombre_e = Val(txt_e.Text)
                pos_nombre_f = Val(txt_f.Text)


                ' Update_BD_Local takes "campo = valor;" pairs and writes each value as its
                ' column's type asks (text quoted, numbers bare).
                sentencia = "col_s_nombre = " & txt_nombreetiqueta.Text & ";" &
                    "col_s_visible_nombre = " & Cen_nombre & ";" &
                    "col_s_negrita_nombre = " & neg_nombre & ";" &
                    "col_s_visible_talla = " & cen_talla & ";" &
                    "col_s_negrita_talla  = " & neg_talla & ";" &
                    "col_s_visible_color = " & cen_color & ";" &
                    "col_s_negrita_color = " & neg_color & ";" &
                    "col_s_visible_pvp = " & cen_pvp & ";" &
                    "col_s_negrita_pvp = " & neg_pvp & ";" &
                    "col_s_visible_codigo_barras = " & cen_codigoBarra & ";" &
                    "col_s_negrita_codigobarras = " & neg_codigoBarra & ";" &
                    "col_n_posicion_nombre_a = " & pos_nombre_a & ";" &
                    "col_n_posicion_nombre_b  = " & pos_nombre_b & ";" &
                    "col_n_posicion_nombre_c = " & pos_nombre_c & ";" &
                    "col_n_posicion_nombre_d = " & pos_nombre_d & ";" &
                    "col_n_posicion_nombre_e = " & pos_nombre_e & ";" &
                    "col_n_posicion_nombre_f = " & pos_nombre_f & ";" &
                    "col_n_numero_etiq_x_fila = " & etiqxfila & ";" &
                    "col_n_numero_etiq_x_columna = " & etixcol & ";" &
                    "col_n_alto_etiq_mm = " & altoetiqueta & ";" &
                    "col_n_ancho_etiq_mm = " & anchoetiqueta & ";" &
                    "col_n_alto_papel_mm = " & altopapel & ";" &
                    "col_n_ancho_papel_mm = " & anchopapel & ";" &
                    "col_s_impresora = " & gEtiqImpres & ";" &
                    "col_s_plantilla = " & sPath & ";"
                ' The target row is found by the numeric value of lb_codigoetiqueta. If that
                ' label's text is not numeric, Val gives 0.
                ConexionBDAux.Update_BD_Local(STABLAPosicon_Impresion_Etiqueta, sentencia, "", False, "col_n_id_posicion_etiqueta=" & Val(lb_codigoetiqueta.Text) & sNulabtest, False, "", "", "", -1L)
                ' The main window lists the design under its name in codigos_barras.
                Dim cmdLista As New OleDb.OleDbCommand(sRenombraEtiqueta, ConexionBDAux._conexion)
                ' These parameters are also positional: the name first, then the id, as
                ' sRenombraEtiqueta expects.
                cmdLista.Parameters.AddWithValue("nombre", txt_nombreetiqueta.Text)
                ' This id is the same Val of lb_codigoetiqueta used in the update's filter, so
                ' both tables refer to the same design.
                cmdLista.Parameters.AddWithValue("id", CInt(Val(lb_codigoetiqueta.Text)))
                cmdLista.ExecuteNonQuery()

            End If

        End If

        ' Both paths reach this point. The form is left in its modify state even though it closes
        ' right after.
        cmdGuardarDiseño.Visible = False
        cmd_modificar.Visible = True
        ' This releases the form's reference to the design object once the save has finished.
        objDiseño = Nothing

        ' If the form was opened with ShowDialog, the caller receives OK.
        DialogResult = DialogResult.OK
        ' The name box is cleared before Close, so nothing typed stays in the form afterwards.
        txt_nombreetiqueta.Text = ""
        Close()

    End Sub
End Class
