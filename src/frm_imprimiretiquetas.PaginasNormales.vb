' Draws labels for a System.Drawing.Printing print job from the rows of grid_seleccion and
' grid_seleccion_2, with one PrintPage handler per layout. PageNomrmalB lays labels out as a grid
' of ETQ.Columnas columns and up to 20 rows a page, sized from the ETQ measurements, and keeps
' setting HasMorePages until every slot is printed. PageNomrmalC and PageNomrmalD stack
' etiquetasCopias labels down a single page. All three share contador_etiquetas, which carries the
' count of labels already printed from one PrintPage call to the next and decides which item is
' drawn next. DibujarNombre wraps a name onto at most two lines, and Transliterar filters barcode
' text before it is wrapped in asterisks.
Imports System.Data.SqlClient
Imports LocucionVoz
Imports LocucionVoz.clsNAudio
Imports BotonAyuda
Imports System.Runtime.InteropServices
Partial Public Class frm_imprimiretiquetas
    Inherits System.Windows.Forms.Form

    Private Etiqueta1 As Etiqueta
    ''' <summary>
    ''' Number of labels PageNomrmalC and PageNomrmalD draw, one under another, on their single
    ''' page.
    ''' </summary>
    Private etiquetasCopias As Integer
    ''' <summary>
    ''' Count of labels already printed. It is a field so it survives between PrintPage calls.
    ''' PageNomrmalB starts each page at it, stops on it and sets HasMorePages from it, and
    ''' PageNomrmalC/D use it to find the next grid row. Nothing in these methods resets it to 0.
    ''' </summary>
    Private contador_etiquetas As Integer

    ''' <summary>
    ''' Prints a sheet of labels in rows of ETQ.Columnas columns. Slots before the chosen
    ''' start position are left blank. Each row is drawn as horizontal bands: name, barcode, price,
    ''' then size/colour.
    ''' </summary>
    Private Sub PageNomrmalB(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)
        Dim index As Integer = 0
        Dim topes As Integer = 0
        Dim pvpstopes As Integer = 0
        Dim tallastop As Integer = 0
        Dim cont_total As Integer = 0
        Dim pos_left As Single = 0
        Dim goEtiqueta As Boolean = True
        Dim sigPagin As Boolean = True
        Dim nom_left As Integer
        Dim pos_top As Single

        Dim Is_fuente_a As Single = 8
        ' ant_y is used below as the point size of both barcode fonts.
        Dim ant_y As Single = 17
        Dim empiezaBusqueda As Integer = 1
        ' Val reads the 1-based slot where printing starts on the sheet; slots before it are left
        ' blank, and empty or non-numeric text gives 0.
        empiezaBusqueda = Val(txt_empezar.Text)
        Dim Anchotemp As Integer
        Dim izqper As Integer
        Dim derper As Integer
        Dim altper As Integer
        Dim nom_top As Integer

        ' Every ETQ measurement is scaled by the same factor 3.78 into drawing units; assigning to
        ' Integer rounds, so a value of 5 gives 18.9, stored as 19.
        Anchotemp = ETQ.D * 3.78

        izqper = ETQ.A * 3.78
        derper = ETQ.C * 3.78
        nom_left = ETQ.F * 3.78

        altper = ETQ.B * 3.78
        nom_top = ETQ.E * 3.78
        Dim tem As String
        Dim tem2 As String
        Dim tipo_p As Integer
        Dim cont_col As Integer
        Dim limite_r As Integer
        Dim col_max As Double
        Dim Anchopagina As Integer

        Anchopagina = ETQ.Anchopapel * 3.78
        tipo_p = ETQ.Columnas
        limite_r = (ETQ.Anchopapel - ETQ.A - ((tipo_p - 1) * ETQ.B)) / tipo_p / 2

        ' Column width: with Anchopapel 210, A 5, D 5, B 3 and 3 columns this is (794 − 19 − 19 −
        ' 2×11) / 3 ≈ 244.7, so the wider-font branch is taken; each slot then starts col_max +
        ' altper to the right of the previous one.
        col_max = ((Anchopagina - izqper - Anchotemp - ((tipo_p - 1) * altper)) / tipo_p)

        ' Both branches push the first band down by derper and differ only in the base font size;
        ' columns wider than 300 get derper added a second time.
        If col_max >= 150 Then
            pos_top = pos_top + derper
            Is_fuente_a = TextosOcultos.Obtener(4410)
        ElseIf col_max < 150 Then
            pos_top = pos_top + derper
            Is_fuente_a = TextosOcultos.Obtener(4404)
        End If
        If col_max > 300 Then
            pos_top = pos_top + derper
            limite_r = limite_r - 10
        End If


        Dim Is_Tamfuente As New Font(TextosOcultos.Obtener(21090), Is_fuente_a, FontStyle.Regular)
        ' The size/colour fonts are 2 points smaller than the name font, in the same family.
        Dim Is_Tamfuente_peq As New Font(TextosOcultos.Obtener(21090), Is_fuente_a - 2, FontStyle.Regular)
        Dim Is_Tamfuente_pequeb As New Font(TextosOcultos.Obtener(21090), Is_fuente_a - 2, FontStyle.Bold)
        Dim Is_Tamfuente_P_n As New Font(TextosOcultos.Obtener(21090), Is_fuente_a, FontStyle.Bold)
        Dim Is_Tamfuente_Barras As New Font(TextosOcultos.Obtener(21105), ant_y, FontStyle.Regular)
        Dim Is_Tamfuente_Barrasb As New Font(TextosOcultos.Obtener(21105), ant_y, FontStyle.Bold)
        ' pos_top is the running vertical position of the current band; the first band starts one
        ' line height of the name font below the top margin added above.
        pos_top += Is_Tamfuente.GetHeight(e.Graphics)

        Dim nombre, pvp, codigo, talla_txt, color_txt As String
        nombre = "" : pvp = "" : codigo = "" : talla_txt = "" : color_txt = ""
        Dim asi As Integer = 0
        Dim posrow As Integer = 0
        Dim posi As Integer

        ' With copy counts 2 and 3 and a start of 4, cont_total becomes 5 + 4 − 1 = 8: every slot
        ' from the top of the sheet up to the last label.
        For Each dr As DataGridViewRow In grid_seleccion.Rows
            Dim buscar As Integer
            buscar = dr.Cells(TextosOcultos.Obtener(31528)).Value
            posrow = posrow + buscar

        Next
        cont_total = posrow + empiezaBusqueda - 1
        topes = 0
        pvpstopes = 0
        tallastop = 0
        ' A page starts at the first slot that the pages before it did not print.
        posi = contador_etiquetas

        Dim buclemayor As Double
        Dim c2 As Integer = 0
        buclemayor = 0
        ' At most 20 rows are drawn per page; the loop also stops as soon as the counter reaches
        ' cont_total.
        buclemayor = 20
        While c2 < buclemayor And contador_etiquetas < cont_total
            Dim formato As New StringFormat
            formato.LineAlignment = StringAlignment.Center
            '*********************************** nombres
            pos_left = 0 + izqper
            ' cont_col keeps the row's first slot so that each band below can rewind posi to it
            ' and walk the same tipo_p slots.
            cont_col = posi
            For index = 1 To tipo_p

                If posi < cont_total Then


                    ' asi maps a slot to a row of grid_seleccion_2, which is read as one row per
                    ' label: with a start of 3, slots 0 and 1 give −2 and −1 and stay blank, and
                    ' slot 2 reads row 0.
                    asi = posi - empiezaBusqueda + 1

                    If asi < 0 Then
                        nombre = ""
                    Else
                        nombre = IIf(IsNothing(grid_seleccion_2.Rows(asi).Cells(1).Value), "", grid_seleccion_2.Rows(asi).Cells(1).Value)
                    End If

                    ' pvpstopes is local and restarts at 0 on each page; pos_left only moves when
                    ' a name is actually drawn.
                    If pvpstopes < cont_total Then
                        If ETQ.Nombre Then
                            Dim txt_small As String = nombre
                            If txt_small.Length > 0 Then
                                ' Names longer than 20 characters are cut to their first 20.
                                If txt_small.Length > 20 Then
                                    txt_small = txt_small.Substring(0, 20)
                                End If
                            End If
                            If ETQ.Nombre_negrita Then
                                e.Graphics.DrawString(txt_small, Is_Tamfuente_P_n, Brushes.Black, pos_left, pos_top) 'nombre
                            Else
                                e.Graphics.DrawString(txt_small, Is_Tamfuente, Brushes.Black, pos_left, pos_top) 'nombre
                            End If
                            pos_left = pos_left + col_max + altper
                            pvpstopes = pvpstopes + 1


                        End If
                    End If
                End If
                posi = posi + 1
            Next
            posi = cont_col
            '************************************  codigos
            pos_top = pos_top + 10
            pos_left = izqper
            If ETQ.Codigobarras Then
                For index = 1 To tipo_p

                    If posi < cont_total Then
                        asi = posi - empiezaBusqueda + 1

                        ' Blank leading slots jump to salta with empty text, so pos_left and topes
                        ' still advance by one column.
                        If asi < 0 Then
                            codigo = ""
                            tem2 = ""
                            GoTo salta
                        Else
                            codigo = IIf(IsNothing(grid_seleccion_2.Rows(asi).Cells(0).Value), "", grid_seleccion_2.Rows(asi).Cells(0).Value)
                        End If

                        ' The code is cut to 16 characters before filtering, so the printed
                        ' barcode can end up shorter than 16.
                        If codigo.Length > 16 Then
                            codigo = codigo.Substring(0, 16)
                        End If
                        codigo = Transliterar(codigo)

                        ' Transliterar never keeps '*', so asterisks can only appear at the two
                        ' ends of the barcode text.
                        tem2 = "*" + codigo + "*"
salta:
                        If topes < cont_total Then
                            If ETQ.Codigobarras_negrita Then
                                e.Graphics.DrawString(tem2, Is_Tamfuente_Barrasb, Brushes.Black, pos_left, pos_top)
                            Else
                                e.Graphics.DrawString(tem2, Is_Tamfuente_Barras, Brushes.Black, pos_left, pos_top)
                            End If
                            pos_left = pos_left + col_max + altper
                            topes = topes + 1

                        End If
                    End If

                    posi = posi + 1


                Next
            End If
            posi = cont_col

            '****************************** pvp
            If ant_y = 15 Then
                pos_top = pos_top + 20
                pos_left = 0 + izqper
            Else
                pos_top = pos_top + 25
                pos_left = 0 + izqper
            End If

            ' This band is what advances contador_etiquetas, one per slot below cont_total,
            ' whether or not the slot has a price.
            If ETQ.Pvp Then
                For index = 1 To tipo_p

                    If posi < cont_total Then
                        asi = posi - empiezaBusqueda + 1
                        If asi < 0 Then
                            pvp = ""
                        Else
                            pvp = IIf(IsNothing(grid_seleccion_2.Rows(asi).Cells(4).Value), "", grid_seleccion_2.Rows(asi).Cells(4).Value)
                        End If

                        If contador_etiquetas < cont_total Then
                            If pvp.Length > 0 Then
                                ' A price of 12.5 is drawn with two decimals followed by moneda,
                                ' placed 30 units right of the column start; an empty price draws
                                ' nothing but is still counted.
                                pvp = FormatNumber(pvp, 2) & " " & moneda
                                If ETQ.Pvp_negrita Then
                                    If asi < 0 Then
                                        e.Graphics.DrawString(pvp, Is_Tamfuente_P_n, Brushes.Black, pos_left + 30, pos_top)
                                    Else
                                        e.Graphics.DrawString(pvp, Is_Tamfuente_P_n, Brushes.Black, pos_left + 30, pos_top)
                                    End If
                                Else
                                    If asi < 0 Then
                                        e.Graphics.DrawString(pvp, Is_Tamfuente_P_n, Brushes.Black, pos_left + 30, pos_top)
                                    Else
                                        e.Graphics.DrawString(pvp, Is_Tamfuente, Brushes.Black, pos_left + 30, pos_top)

                                    End If
                                End If
                            End If

                            pos_left = pos_left + col_max + altper
                            contador_etiquetas = contador_etiquetas + 1

                        End If
                    End If

                    posi = posi + 1

                Next

            Else
                ' With prices off, the whole row of tipo_p slots is counted at once.
                contador_etiquetas = contador_etiquetas + tipo_p

            End If
            posi = cont_col

            '************************************** tallas y colores
            pos_top = pos_top + 10
            pos_left = 0 + izqper

            ' The size/colour band is skipped entirely when both fields are off, without touching
            ' the counters.
            If ETQ.Talla Or ETQ.Color Then
                For index = 1 To tipo_p
                    tem = ""
                    If posi < cont_total Then
                        asi = posi - empiezaBusqueda + 1
                        If asi < 0 Then
                            talla_txt = ""
                            color_txt = ""
                        Else
                            talla_txt = IIf(IsNothing(grid_seleccion_2.Rows(asi).Cells(2).Value), "", grid_seleccion_2.Rows(asi).Cells(2).Value)
                            color_txt = IIf(IsNothing(grid_seleccion_2.Rows(asi).Cells(3).Value), "", grid_seleccion_2.Rows(asi).Cells(3).Value)
                        End If

                        If ETQ.Talla Then
                            If asi < 0 Then
                                tem = ""
                            Else
                                If talla_txt.Length > 0 Then
                                    tem = talla_txt
                                End If
                            End If
                        Else
                            tem = ""
                        End If


                        If ETQ.Color Then
                            If asi < 0 Then
                                tem = ""
                            Else
                                If color_txt.Length > 0 Then
                                    ' Colour is appended after the separator text; with size off,
                                    ' tem starts empty and the cell begins with the separator.
                                    tem = tem + TextosOcultos.Obtener(45000) + color_txt
                                End If
                            End If
                        Else
                            tem = tem
                        End If


                        ' tallastop counts size/colour cells drawn on this page and limits them to
                        ' cont_total.
                        If tallastop < cont_total Then
                            If ETQ.Talla_negrita Or ETQ.Color_negrita Then
                                e.Graphics.DrawString(tem, Is_Tamfuente_pequeb, Brushes.Black, pos_left + 30, pos_top)
                            Else
                                e.Graphics.DrawString(tem, Is_Tamfuente_peq, Brushes.Black, pos_left + 30, pos_top)
                            End If
                            pos_left = pos_left + col_max + altper
                            tallastop = tallastop + 1

                        End If


                    End If
                    posi = posi + 1


                Next
            End If

            pos_top = pos_top + 10
            ' posi moves to the first slot of the next row, and c2 counts rows against the
            ' per-page limit.
            posi = cont_col + tipo_p
            index = 1
            c2 = c2 + 1
        End While


        ' contador_etiquetas already points past the last printed slot, so the next PrintPage call
        ' resumes there; with prices off it can step beyond cont_total on the last row, which also
        ' ends the job.
        If contador_etiquetas < cont_total Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
        End If
    End Sub
    ''' <summary>
    ''' Draws etiquetasCopias labels on one page; ant_y is never reset between copies, so each label
    ''' starts where the previous one ended. HasMorePages is left at its default of False, so the
    ''' print job ends with this page.
    ''' </summary>
    Private Sub PageNomrmalC(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)
        Dim asi As Integer = 0

        Dim Is_Tamfuente As New Font(TextosOcultos.Obtener(21090), 10, FontStyle.Regular)
        Dim Is_Tamfuente_Barras As New Font(TextosOcultos.Obtener(21090), 20, FontStyle.Regular)
        Dim Is_Tamfuente_Barrasb As New Font(TextosOcultos.Obtener(21090), 20, FontStyle.Bold)
        Dim Is_Tamfuente_Pvp As New Font(TextosOcultos.Obtener(21090), 30, FontStyle.Bold)
        Dim Is_Tamfuente_peq As New Font(TextosOcultos.Obtener(21090), 10, FontStyle.Regular)
        Dim Is_Tamfuente_pequeb As New Font(TextosOcultos.Obtener(21090), 10, FontStyle.Bold)
        Dim Is_Tamfuente_Barras_mini As New Font(TextosOcultos.Obtener(21105), 20, FontStyle.Regular)
        Dim Is_Tamfuente_Barras_miniB As New Font(TextosOcultos.Obtener(21105), 20, FontStyle.Bold)

        Dim ant_y As Single = 5
        Dim nom_left As Single = 0
        Dim contEtiqueta As Integer = 1
        Dim nom_top As Single = 5

        While contEtiqueta <= etiquetasCopias

            ' Finds the grid_seleccion row whose running copy total first exceeds the counter:
            ' with counts 2 and 3, counter values 0–1 map to row 0 and 2–4 to row 1. If the
            ' counter has passed every count, pos stays 0 and row 0 is printed.
            Dim posrow As Integer = 0
            Dim pos As Integer = 0
            For Each dr As DataGridViewRow In grid_seleccion.Rows
                Dim buscar As Integer
                buscar = dr.Cells(TextosOcultos.Obtener(31528)).Value

                posrow = posrow + buscar
                If posrow > contador_etiquetas Then
                    pos = dr.Index
                    Exit For
                End If


            Next
            Dim pos_grid As Integer = pos

            Dim codigobarras As String = IIf(IsNothing(grid_seleccion.Rows(pos_grid).Cells(0).Value), "", grid_seleccion.Rows(pos_grid).Cells(0).Value)
            Dim nombre As String = IIf(IsNothing(grid_seleccion.Rows(pos_grid).Cells(1).Value), "", grid_seleccion.Rows(pos_grid).Cells(1).Value)
            Dim pvp As String = IIf(IsNothing(grid_seleccion.Rows(pos_grid).Cells(4).Value), "", grid_seleccion.Rows(pos_grid).Cells(4).Value)
            ' An empty price is replaced by the text from TextosOcultos.Obtener(3437) before being
            ' formatted.
            If pvp.Length = 0 Then
                pvp = TextosOcultos.Obtener(3437)
            End If

            pvp = FormatNumber(pvp, 2) & " " & moneda

            If ETQ.Nombre Then
                ' DibujarNombre returns the y just below the last name line it drew, so the price
                ' starts under the name.
                ant_y = DibujarNombre(e.Graphics, nombre, Is_Tamfuente, nom_left, ant_y, 35)
            End If
            If ETQ.Pvp Then
                e.Graphics.DrawString(pvp, Is_Tamfuente_Pvp, Brushes.Black, nom_left + 70, ant_y) 'pvp
                ' Each field moves ant_y down by its own measured height, so disabled fields take
                ' no space.
                ant_y = ant_y + e.Graphics.MeasureString(pvp, Is_Tamfuente_Pvp).Height
            End If

            If ETQ.Codigobarras Then
                codigobarras = Transliterar(codigobarras)
                codigobarras = "*" + codigobarras + "*"
                e.Graphics.DrawString(codigobarras, Is_Tamfuente_Barras_mini, Brushes.Black, nom_left + 70, ant_y)
                ant_y = ant_y + e.Graphics.MeasureString(codigobarras, Is_Tamfuente_Barras_mini).Height
            End If


            ' Only when the barcode is the sole enabled field is an extra caption line drawn under
            ' it.
            If ETQ.Nombre = False And ETQ.Pvp = False And ETQ.Codigobarras Then
                Dim txt As String = TextosOcultos.Obtener(29634)
                e.Graphics.DrawString(txt, Is_Tamfuente, Brushes.Black, 0, ant_y)
                ant_y = ant_y + e.Graphics.MeasureString(txt, Is_Tamfuente).Height
            End If

            nom_left = 0
            contEtiqueta = contEtiqueta + 1
            ' Each copy advances the shared counter, so a later copy in the same loop can fall in
            ' the next grid row.
            contador_etiquetas += 1


        End While


        ' After the last copy, a closing line is drawn in the barcode font 60 units below the
        ' final label.
        e.Graphics.DrawString(TextosOcultos.Obtener(6152), Is_Tamfuente_Barras_mini, Brushes.Black, 0, ant_y + 60)

    End Sub
    ''' <summary>
    ''' Follows the same steps as PageNomrmalC, except that names wrap at 37 characters instead of
    ''' 35.
    ''' </summary>
    Private Sub PageNomrmalD(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)
        Dim asi As Integer = 0
        Dim Is_Tamfuente As New Font(TextosOcultos.Obtener(21090), 10, FontStyle.Regular)
        Dim Is_Tamfuente_Barras As New Font(TextosOcultos.Obtener(21090), 15, FontStyle.Regular)
        Dim Is_Tamfuente_Barrasb As New Font(TextosOcultos.Obtener(21090), 15, FontStyle.Bold)
        Dim Is_Tamfuente_Pvp As New Font(TextosOcultos.Obtener(21090), 30, FontStyle.Bold)
        Dim Is_Tamfuente_peq As New Font(TextosOcultos.Obtener(21090), 10, FontStyle.Regular)
        Dim Is_Tamfuente_pequeb As New Font(TextosOcultos.Obtener(21090), 10, FontStyle.Bold)
        Dim Is_Tamfuente_Barras_mini As New Font(TextosOcultos.Obtener(21105), 20, FontStyle.Regular)
        Dim Is_Tamfuente_Barras_miniB As New Font(TextosOcultos.Obtener(21105), 20, FontStyle.Bold)

        Dim ant_y As Single = 5
        Dim nom_left As Single = 0
        Dim contEtiqueta As Integer = 1
        Dim nom_top As Single = 5

        While contEtiqueta <= etiquetasCopias

            Dim posrow As Integer = 0
            Dim pos As Integer = 0
            For Each dr As DataGridViewRow In grid_seleccion.Rows
                Dim buscar As Integer
                buscar = dr.Cells(TextosOcultos.Obtener(31528)).Value

                posrow = posrow + buscar
                If posrow > contador_etiquetas Then
                    pos = dr.Index
                    Exit For
                End If


            Next
            Dim pos_grid As Integer = pos

            Dim codigobarras As String = IIf(IsNothing(grid_seleccion.Rows(pos_grid).Cells(0).Value), "", grid_seleccion.Rows(pos_grid).Cells(0).Value)
            Dim nombre As String = IIf(IsNothing(grid_seleccion.Rows(pos_grid).Cells(1).Value), "", grid_seleccion.Rows(pos_grid).Cells(1).Value)
            Dim pvp As String = IIf(IsNothing(grid_seleccion.Rows(pos_grid).Cells(4).Value), "", grid_seleccion.Rows(pos_grid).Cells(4).Value)
            If pvp.Length = 0 Then
                pvp = TextosOcultos.Obtener(3437)
            End If

            pvp = FormatNumber(pvp, 2) & " " & moneda

            If ETQ.Nombre Then
                ant_y = DibujarNombre(e.Graphics, nombre, Is_Tamfuente, nom_left, ant_y, 37)
            End If
            If ETQ.Pvp Then
                e.Graphics.DrawString(pvp, Is_Tamfuente_Pvp, Brushes.Black, nom_left + 70, ant_y) 'pvp
                ant_y = ant_y + e.Graphics.MeasureString(pvp, Is_Tamfuente_Pvp).Height
            End If

            If ETQ.Codigobarras Then
                codigobarras = Transliterar(codigobarras)
                codigobarras = "*" + codigobarras + "*"
                e.Graphics.DrawString(codigobarras, Is_Tamfuente_Barras_mini, Brushes.Black, nom_left + 70, ant_y)
                ant_y = ant_y + e.Graphics.MeasureString(codigobarras, Is_Tamfuente_Barras_mini).Height
            End If


            If ETQ.Nombre = False And ETQ.Pvp = False And ETQ.Codigobarras Then
                Dim txt As String = TextosOcultos.Obtener(29634)
                e.Graphics.DrawString(txt, Is_Tamfuente, Brushes.Black, 0, ant_y)
                ant_y = ant_y + e.Graphics.MeasureString(txt, Is_Tamfuente).Height
            End If

            nom_left = 0
            contEtiqueta = contEtiqueta + 1
            contador_etiquetas += 1


        End While


        e.Graphics.DrawString(TextosOcultos.Obtener(6152), Is_Tamfuente_Barras_mini, Brushes.Black, 0, ant_y + 60)

    End Sub

    ''' <summary>
    ''' Greedy word wrap: words are added to the current line while its trimmed length stays within
    ''' limite_caracteres. Only the first two lines are drawn, each one measured line height below
    ''' the previous, and the y below the last drawn line is returned; empty text draws nothing and
    ''' returns posY unchanged.
    ''' </summary>
    Private Function DibujarNombre(ByVal gra As Graphics, ByVal texto As String, ByVal FuenteN As Font, ByVal posX As Single, ByVal posY As Single, ByVal limite_caracteres As Integer) As Single
        Dim palabras() As String = texto.Split(” ”)
        Dim linea As String = ""
        Dim lista_lineas As List(Of String) = New List(Of String)
        For Each palabra In palabras
            If (Not (linea & ” ” & palabra).Trim().Length > limite_caracteres) Then
                linea = linea & ” ” & palabra
            Else
                ' A word longer than the limit is never split and goes on a line of its own; if it
                ' is the first word, an empty entry is added ahead of it and takes one of the two
                ' drawn lines.
                lista_lineas.Add(linea.Trim())
                linea = palabra
            End If
        Next
        ' última línea
        If (Not linea.Trim().Length = 0) Then
            lista_lineas.Add(linea.Trim())
        End If
        Dim contNom As Integer = 0
        For Each linea2 In lista_lineas
            ' Stops after two lines have been drawn; any remaining text is not printed.
            If contNom > 1 Then
                Exit For
            End If
            gra.DrawString(linea2, FuenteN, Brushes.Black, posX, posY) 'nombre
            posY = posY + gra.MeasureString(linea2, FuenteN).Height
            contNom = contNom + 1
        Next

        Return posY

    End Function

    ''' <summary>
    ''' Leaves only what the barcode font draws: capitals, digits, space and - . $ / + %. For
    ''' example "ab-12ñ" gives "AB-12".
    ''' </summary>
    Private Function Transliterar(ByVal codigo As String) As String
        Dim resultado As String = ""
        ' UCase runs first, so lowercase letters are kept as capitals; empty or fully filtered
        ' input returns an empty string, which callers still wrap in asterisks.
        For Each letra As Char In UCase(codigo)
            If "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ -.$/+%".Contains(letra) Then resultado &= letra
        Next
        Return resultado
    End Function
End Class
