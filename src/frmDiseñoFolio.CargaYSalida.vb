' Reads the label printer's migration setting from ajustes_etiquetadora into Reglamentada and
' DatosMigra, opens the auxiliary database connection when the form loads, and clears the form's
' shared references when it is closed.
Partial Public Class frmDiseñoFolio
    Inherits System.Windows.Forms.Form

    '----DATOS PARA LA MIGRACION
    Public Sub CargarDatosMigracion()
        Dim TablaDatos As DataTableReader
        ' Defaults are reset first, so an empty table or a null column leaves Reglamentada False
        ' and DatosMigra empty.
        DatosMigra = ""
        Reglamentada = False

        TablaDatos = ConexionBDAux.ConsultaBD_DataTableReader(" SELECT * FROM ajustes_etiquetadora")
        If TablaDatos.Read = True Then
            ' Null is tested first so the string comparisons below never meet a DBNull value.
            If IsDBNull(TablaDatos("dis_impresoraapp")) Then
                Reglamentada = False
                DatosMigra = ""
            Else
                ' These are separate Ifs; any value other than "", POS or APP keeps the defaults.
                If TablaDatos("dis_impresoraapp") = "" Then
                    Reglamentada = False
                    DatosMigra = ""
                End If
                If TablaDatos("dis_impresoraapp") = "POS" Then
                    Reglamentada = True
                    DatosMigra = TablaDatos("dis_impresorapos")
                End If
                ' APP and POS both take DatosMigra from the dis_impresorapos column.
                If TablaDatos("dis_impresoraapp") = "APP" Then
                    Reglamentada = True
                    DatosMigra = TablaDatos("dis_impresorapos")
                End If
            End If
        End If

    End Sub
    Private Sub cmd_Salir_Click(sender As System.Object, e As System.EventArgs) Handles cmd_Salir.Click
        Formulariobusquedapadre = Nothing
        ' Clearing the shared instance lets Instance build a fresh window on the next call.
        Instancia = Nothing
        Me.DialogResult = DialogResult.OK
        Me.txt_nombreetiqueta.Text = ""
        Me.Close()
    End Sub
    Private Sub frmDiseñoFolio_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' CargarDatosMigracion queries through ConexionBDAux, which is assigned here.
        ConexionBDAux = New ConexionBD(conectadoExterno)
        fr_horizontal.BackColor = ColorearForm.ObtenerColor_Barras
        CargarDatosIniciales()
    End Sub

End Class
