' Prints product labels for the selected grid rows on the printer held in ETQ. The layout is
' chosen from the mode string in nombrecortado and from ETQ's column and row counts. Button1_Click
' checks its inputs and adds up the quantity column of grid_seleccion. It then either calls
' ImprimirEtiquetasConFormato in a loop or builds a PrintDocument and attaches one PrintPage
' handler. ImprimirEtiquetas5x12 fills a page slot by slot, reading each label's name, code, size,
' colour and price from grid_seleccion_2. The form fields indice0_original, total, secuenciaCorte
' and columna carry state between the click handler and the page handlers, and indice0_original
' keeps its count across pages.
Imports System.Drawing.Printing

Partial Public Class frm_imprimiretiquetas
    Inherits System.Windows.Forms.Form

#Disable Warning CC0021 ' Avoid overloading
    ''' <summary>
    ''' Checks that something is selected, a printer is set and idImpresora is
    ''' non-zero, then prints in the mode held by nombrecortado. The
    ''' PrintDocument branches close the form afterwards; the 4x11, 3x11 and 3x9 loop leaves it
    ''' open.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        ' Either grid having rows passes this check, and `Or` evaluates both counts.
        If grid_seleccion.Rows.Count > 0 Or grid_seleccion_2.Rows.Count > 0 Then
            If IsNothing(ETQ) = False Then
                If ETQ.Impresora.Length > 0 Then
                    ' Val returns 0 for text that does not begin with a number, so a blank or
                    ' non-numeric idImpresora also stops here before anything is printed.
                    If Val(idImpresora) = 0 Then

                        Dim o As MsgBoxResult = MsgBox(TextosOcultos.Obtener(44836), MsgBoxStyle.OkOnly)
                        Exit Sub
                    End If
                    ' Each mode branch compares nombrecortado with a string from TextosOcultos,
                    ' and any value that matches none of them falls through to the final Else
                    ' branch.
                    If nombrecortado = TextosOcultos.Obtener(9011) Then
                        If IsNothing(ETQ) = False Then
                            ' `And` binds tighter than `Or`, so this reads as three column-by-row
                            ' pairs: 4x11, 3x11 and 3x9.
                            If ETQ.Columnas = 4 And ETQ.Filas = 11 Or ETQ.Columnas = 3 And ETQ.Filas = 11 Or ETQ.Columnas = 3 And ETQ.Filas = 9 Then
                                Dim total_albaran As Integer
                                Dim prueba As Integer
                                registro_intervalo = 0
                                indice0_original = 0
                                num_veces_restar = 0
                                total_albaran = 0
                                ' total_albaran is the number of label slots to fill, for example
                                ' selected rows with quantities 3 and 5 give 8.
                                For Each fila As DataGridViewRow In grid_seleccion.Rows
                                    prueba = CType(fila.Cells(TextosOcultos.Obtener(31528)).Value, Integer)
                                    total_albaran = total_albaran + prueba
                                Next

                                Dim i As Integer = 1
                                Dim contador As Integer = 1

                                ' The loop exits only when indice0_original
                                ' reaches total_albaran. Nothing here raises it, so each
                                ' ImprimirEtiquetasConFormato call has to advance it.
                                While indice0_original < total_albaran

                                    ' Only the first pass starts at the slot typed in txt_empezar,
                                    ' and every later pass starts its sheet at slot 1.
                                    If contador = 1 Then
                                        i = Val(txt_empezar.Text)
                                    Else
                                        i = 1
                                    End If

                                    ImprimirEtiquetasConFormato(i)

                                    contador += 1
                                End While
                            Else

                                Dim documento = New PrintDocument
                                documento.PrinterSettings.PrinterName = ETQ.Impresora

                                ' If none of the three column-by-row pairs match, no PrintPage
                                ' handler is attached before Print is called.
                                If ETQ.Columnas = 4 And ETQ.Filas = 12 Then
                                    AddHandler documento.PrintPage, AddressOf PrintPageHandlerformato
                                ElseIf ETQ.Columnas = 5 And ETQ.Filas = 12 Then
                                    AddHandler documento.PrintPage, AddressOf ImprimirEtiquetas5x12
                                ElseIf ETQ.Columnas = 6 And ETQ.Filas = 20 Then
                                    '///AQUI ES DE OTRA IMPRESORA CON OTRAS MILIMETROS
                                    AddHandler documento.PrintPage, AddressOf PageNomrmalB

                                End If
                                documento.Print()
                                ' _Instance and columna are cleared before the form closes so that
                                ' they do not carry over into a later use of the form.
                                _Instance = Nothing
                                columna = 0
                                Me.Close()

                            End If
                        Else
                            Dim o As MsgBoxResult = MsgBox(TextosOcultos.Obtener(29471), MsgBoxStyle.Information, TextosOcultos.Obtener(20903))
                        End If

                    ElseIf nombrecortado = TextosOcultos.Obtener(9031) Then 'TICKET
                        ' total is a form field that is added to here without being reset first,
                        ' so it includes whatever value it held before this click.
                        For Each fila As DataGridViewRow In grid_seleccion.Rows
                            Dim prueba As Integer = CType(fila.Cells(TextosOcultos.Obtener(31528)).Value, Integer)
                            total = total + prueba
                        Next
                        ' The cut sequence is sent by CortarTicket only after Print has returned,
                        ' so it follows the printed ticket.
                        secuenciaCorte = TextosOcultos.Obtener(29329)
                        Dim documento = New PrintDocument
                        documento.PrinterSettings.PrinterName = ETQ.Impresora

                        AddHandler documento.PrintPage, AddressOf PageNomrmalC


                        documento.Print()

                        If secuenciaCorte.Length > 0 Then
                            CortarTicket(ETQ.Impresora, secuenciaCorte, "")
                        End If

                        _Instance = Nothing
                        columna = 0
                        Me.Close()
                    ElseIf nombrecortado = TextosOcultos.Obtener(26525) Then ' Precio por referencia
                        ' This branch works the same way as the ticket branch but draws its pages
                        ' with PageNomrmalD.
                        For Each fila As DataGridViewRow In grid_seleccion.Rows
                            Dim prueba As Integer = CType(fila.Cells(TextosOcultos.Obtener(31528)).Value, Integer)
                            total = total + prueba
                        Next
                        secuenciaCorte = TextosOcultos.Obtener(29329)
                        Dim documento = New PrintDocument
                        documento.PrinterSettings.PrinterName = ETQ.Impresora

                        AddHandler documento.PrintPage, AddressOf PageNomrmalD


                        documento.Print()

                        If secuenciaCorte.Length > 0 Then
                            CortarTicket(ETQ.Impresora, secuenciaCorte, "")
                        End If

                        _Instance = Nothing
                        columna = 0
                        Me.Close()
                    Else
                        Dim documento = New PrintDocument

                        For Each fila As DataGridViewRow In grid_seleccion.Rows
                            Dim prueba As Integer = CType(fila.Cells(TextosOcultos.Obtener(31528)).Value, Integer)
                            total = total + prueba
                        Next
                        ' etiquetasimprimir is total halved and rounded up: a total of 7 gives
                        ' 3.5, which has a non-zero fraction, so the result is 7 \ 2 + 1 = 4,
                        ' while a total of 8 gives 4 directly.
                        etiquetasimprimir = total

                        Dim ent As Double = etiquetasimprimir / 2
                        ' The test is for a non-zero fraction rather than a positive one because
                        ' CInt rounds 3.5 to 4, which makes the difference -0.5.
                        If (ent - CInt(ent)) <> 0 Then
                            etiquetasimprimir = total \ 2
                            etiquetasimprimir += 1
                        Else
                            etiquetasimprimir = CInt(total / 2)
                        End If

                        ' secuenciaCorte is set only in the mode that matches
                        ' TextosOcultos.Obtener(4383), and the other modes in this branch keep
                        ' whatever value it already held.
                        If nombrecortado.Length > 0 Then
                            If nombrecortado = TextosOcultos.Obtener(4383) Then
                                secuenciaCorte = TextosOcultos.Obtener(29329)
                            End If
                        End If
                        documento.PrinterSettings.PrinterName = ETQ.Impresora

                        ' Two-column layouts are drawn by ImprimirNombre, and any other column
                        ' count is drawn by ImprimirTodo.
                        If ETQ.Columnas = 2 Then

                            AddHandler documento.PrintPage, AddressOf ImprimirNombre

                        Else

                            AddHandler documento.PrintPage, AddressOf ImprimirTodo
                        End If

                        documento.Print()
                        If nombrecortado.Length > 0 Then
                            If nombrecortado = TextosOcultos.Obtener(4383) Then
                                If secuenciaCorte.Length > 0 Then
                                    CortarTicket(ETQ.Impresora, secuenciaCorte, "")
                                End If

                            End If
                        End If


                        _Instance = Nothing
                        columna = 0
                        Me.Close()
                    End If
                Else
                    Dim o As MsgBoxResult = MsgBox(TextosOcultos.Obtener(29350), MsgBoxStyle.Information, TextosOcultos.Obtener(20903))
                End If
            Else
                Dim o As MsgBoxResult = MsgBox(TextosOcultos.Obtener(29471), MsgBoxStyle.Information, TextosOcultos.Obtener(20903))
            End If
        Else
            Dim o As MsgBoxResult = MsgBox(TextosOcultos.Obtener(44919), MsgBoxStyle.Information, TextosOcultos.Obtener(20903))
        End If
    End Sub
#Enable Warning CC0021 ' Avoid overloading

    ''' <summary>
    ''' Draws one page of the slot grid, where each slot number maps to a row of grid_seleccion_2.
    ''' Slots before the start position typed by the user are left blank but still counted. Each
    ''' page row is drawn as up to four text lines (name, barcode, price, size and colour) across
    ''' every column.
    ''' </summary>
    Private Sub ImprimirEtiquetas5x12(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Dim v_p_e As Integer
        Dim v_p_a As Integer
        Dim v_p_j As Integer
        Dim h_etiqueta As Integer
        Dim ancho_papel As Integer
        Dim col As Integer = 0
        Dim cont_codigo As Integer = 0
        Dim cont_nombre As Integer = 0
        Dim cont_talla As Integer = 0
        Dim talla_color_lineas As String
        Dim pos_inicial As Integer = 0
        Dim px As Single = 0
        Dim th As Integer
        Dim pat As Boolean = True
        Dim nored As Boolean = True
        Dim py As Single
        Dim nombre_lineas As String
        Dim EnEtiquetas As Integer
        Dim tamano_letra_cd_ref As Single = 22.0
        Dim pos_inicial_ini As Integer
        Dim c_barras As String
        pos_inicial_ini = 1
        'el pos_inicial_ini toma valor aqui
        pos_inicial_ini = Val(txt_empezar.Text)
        ' Each ETQ millimetre measure is converted with the same 3.78 factor, and because the
        ' results are stored in Integer variables they are rounded.
        v_p_e = ETQ.D * 3.78 'espacio etiquetas
        v_p_a = ETQ.A * 3.78 'margen izquierdo
        v_p_j = ETQ.C * 3.78 'margen superior
        th = ETQ.F * 3.78 ' alto etiqueta
        h_etiqueta = ETQ.B * 3.78
        EnEtiquetas = ETQ.E * 3.78 'modificación de ancho de etiqueta en mm
        ancho_papel = ETQ.Anchopapel * 3.78
        'esto sirve para llamar y que salga como en la configuracion de impresion
        Dim col_num = ETQ.Columnas
        Dim b_izq = ETQ.Anchopapel - ETQ.A - ((col_num - 1) * ETQ.B)
        Dim f As Integer = ((b_izq / col_num) / 2)
        ' The label width is the paper width, less the left margin, the spacing and the (col_num −
        ' 1) gaps, divided by the column count. For example, Anchopapel 200, A 10, D 0 and B 2
        ' with 5 columns give (756 − 38 − 0 − 4×8) / 5 = 137.2.
        Dim ancho_etiqueta As Double = (ancho_papel - v_p_a - v_p_e - ((col_num - 1) * h_etiqueta)) / col_num
        ' Both branches add the top margin, so it is added once at any width, and widths over 300
        ' add it a second time.
        If ancho_etiqueta >= 150 Then
            py += v_p_j
        Else
            If ancho_etiqueta < 150 Then
                py += v_p_j 'tengo que elegir 2 el cero da un milimetro y el 3.78 da un cm apenas
            End If
        End If
        If ancho_etiqueta > 300 Then
            py += v_p_j
            f -= 10
        End If

        Dim fuente As Font
        Dim fuente_VS As Font
        Dim fuente_VSn As Font
        Dim fuente_n As Font
        Dim fuente_ref As Font
        Dim fuente_refn As Font
        Dim tamano_letra As Single = 8.0
        ' Name, size and colour use this font family at 8 and 6 points, in regular and bold, while
        ' the barcode uses its own family at 22 points.
        fuente = New Font(TextosOcultos.Obtener(21090), tamano_letra, FontStyle.Regular)
        fuente_VS = New Font(TextosOcultos.Obtener(21090), tamano_letra - 2.0F, FontStyle.Regular) 'mas pequeña las letras
        fuente_VSn = New Font(TextosOcultos.Obtener(21090), tamano_letra - 2.0F, FontStyle.Bold)
        fuente_n = New Font(TextosOcultos.Obtener(21090), tamano_letra, FontStyle.Bold)
        fuente_ref = New Font(TextosOcultos.Obtener(21105), tamano_letra_cd_ref, FontStyle.Regular) 'codigo barras pag 5
        fuente_refn = New Font(TextosOcultos.Obtener(21105), tamano_letra_cd_ref, FontStyle.Bold)
        ' The first row starts one text line below the top margin added above.
        py += fuente.GetHeight(e.Graphics)
        Dim nombre_unidad_embalaje As String = ""
        Dim n_codigobarras As String = ""
        Dim n_pvp As String = ""
        Dim n_talla As String = ""
        Dim n_color As String = ""
        Dim fila_datagrid As Integer = 0
        Dim Tproductos As Integer = 0
        Dim posicion As Integer
        Dim ix As Integer
        Dim lin_num As Integer
        Dim total_filas As Double
        ' Tproductos is the total quantity across the selected rows, which is the number of labels
        ' holding data.
        For Each fila As DataGridViewRow In grid_seleccion.Rows
            Dim prueba As Integer = CType(fila.Cells(TextosOcultos.Obtener(31528)).Value, Integer)
            Tproductos += prueba
        Next

        'se le agrega la posicion inical que se callco el rraton
        pos_inicial = Tproductos + pos_inicial_ini - 1

        cont_codigo = 0
        cont_nombre = 0
        cont_talla = 0

        ' A page starts at the first slot that the pages before it did not print.
        posicion = indice0_original
        lin_num = 0
        total_filas = 0
        total_filas = ETQ.Filas
        ' Each pass draws one row of labels, and it stops after ETQ.Filas rows or once every slot
        ' up to pos_inicial has been counted.
        While lin_num < total_filas And indice0_original < pos_inicial
            Dim c_trabajar_linea As StringFormat = New StringFormat()
            c_trabajar_linea.LineAlignment = StringAlignment.Center
            px = 0 + v_p_a
            ix = posicion
            For col = 1 To col_num
                ' A slot past the last one skips drawing, but posicion still advances so the
                ' columns stay in step.
                If posicion >= pos_inicial Then
                    GoTo sigue_nombre
                End If
                ' With a start of 3, slot 0 maps to −2 and slot 2 maps to grid_seleccion_2 row 0,
                ' so grid_seleccion_2 needs one row for each label.
                fila_datagrid = posicion - pos_inicial_ini + 1


                If fila_datagrid < 0 Then
                    nombre_unidad_embalaje = ""
                Else

                    ' IIf evaluates both of its arguments, so the cell is always read, and an
                    ' empty (Nothing) value becomes "".
                    nombre_unidad_embalaje = IIf(IsNothing(grid_seleccion_2.Rows(fila_datagrid).Cells(1).Value), "", grid_seleccion_2.Rows(fila_datagrid).Cells(1).Value)

                End If
                If cont_nombre < pos_inicial Then
                    If ETQ.Nombre Then
                        nombre_lineas = nombre_unidad_embalaje
                        If nombre_lineas.Length > 0 Then
                            ' Names longer than 20 characters are cut to their first 20.
                            If nombre_lineas.Length > 20 Then
                                nombre_lineas = nombre_lineas.Substring(0, 20)
                            End If
                        End If
                        If ETQ.Nombre_negrita Then
                            e.Graphics.DrawString(nombre_lineas, fuente_n, Brushes.Black, px, py)
                        Else
                            e.Graphics.DrawString(nombre_lineas, fuente, Brushes.Black, px, py)
                        End If
                        px = px + ancho_etiqueta + h_etiqueta
                        cont_nombre += 1
                    End If
                End If

sigue_nombre:
                posicion += 1
            Next col
            ' Every line of the row restarts at slot ix and at the left margin, and the barcode
            ' line sits 20 below the names.
            posicion = ix
            py += 20
            px = v_p_a
            'IMPRIME EL CODIGO DE BARRAS '
            If ETQ.Codigobarras Then

                For col = 1 To col_num
                    If posicion >= pos_inicial Then
                        GoTo sigue_codigo
                    End If
                    'este for es para recorrerse a lo alto para imprimir el contenido del codigo barras
                    fila_datagrid = posicion - pos_inicial_ini + 1
                    If fila_datagrid < 0 Then
                        n_codigobarras = ""
                        c_barras = ""
                    Else

                        n_codigobarras = IIf(IsNothing(grid_seleccion_2.Rows(fila_datagrid).Cells(0).Value), "", grid_seleccion_2.Rows(fila_datagrid).Cells(0).Value)

                        'maximon de 16 caracteres
                        If n_codigobarras.Length > 16 Then
                            n_codigobarras = n_codigobarras.Substring(0, 16)
                        End If
                        ' Truncation to 16 characters runs before
                        ' Transliterar, so the cap applies to the raw code,
                        ' not to its result.
                        n_codigobarras = Transliterar(n_codigobarras)
                        ' The code is wrapped in the same delimiter string on both sides before it
                        ' is drawn in the barcode font.
                        c_barras = TextosOcultos.Obtener(29631) & n_codigobarras & TextosOcultos.Obtener(29631)

                    End If
                    If cont_codigo < pos_inicial Then
                        If ETQ.Codigobarras_negrita Then
                            e.Graphics.DrawString(c_barras, fuente_refn, Brushes.Black, px, py)
                        Else
                            e.Graphics.DrawString(c_barras, fuente_ref, Brushes.Black, px, py)
                        End If
                        px = px + ancho_etiqueta + h_etiqueta
                        cont_codigo += 1

                    End If
sigue_codigo:
                    posicion += 1
                Next col
            End If
            posicion = ix
            ' tamano_letra_cd_ref is fixed at 22 in this method, so the price line is always
            ' placed 40 lower.
            If tamano_letra_cd_ref = 15 Then
                py += 35
                px = 0 + v_p_a
            Else
                py += 40
                px = 0 + v_p_a
            End If
            'IMPRIME EL PRECIO '
            If ETQ.Pvp Then

                For col = 1 To col_num
                    If posicion >= pos_inicial Then
                        GoTo sigue_pvp
                    End If
                    fila_datagrid = posicion - pos_inicial_ini + 1
                    If fila_datagrid < 0 Then
                        n_pvp = ""
                    Else

                        n_pvp = IIf(IsNothing(grid_seleccion_2.Rows(fila_datagrid).Cells(4).Value), "", grid_seleccion_2.Rows(fila_datagrid).Cells(4).Value)

                    End If
                    ' This check is what ends the price line: once indice0_original reaches
                    ' pos_inicial, the remaining columns draw nothing.
                    If Not indice0_original < pos_inicial Then GoTo sigue_pvp

                    If n_pvp.Length > 0 Then
                        ' The price is shown with 2 decimals and followed by Moneda, so for
                        ' example 12.5 becomes 12.50 followed by the currency, with separators
                        ' taken from the current culture.
                        n_pvp = FormatNumber(n_pvp, 2) & " " & Moneda

                        If ETQ.Pvp_negrita Then

                            If fila_datagrid < 0 Then
                                e.Graphics.DrawString(n_pvp, fuente_n, Brushes.Black, px + 50, py)
                            Else

                                e.Graphics.DrawString(n_pvp, fuente_n, Brushes.Black, px + 50, py)
                            End If

                        Else

                            If fila_datagrid < 0 Then
                                e.Graphics.DrawString(n_pvp, fuente_n, Brushes.Black, px + 50, py)
                            Else

                                e.Graphics.DrawString(n_pvp, fuente, Brushes.Black, px + 50, py)
                            End If
                        End If
                    End If

                    px = px + ancho_etiqueta + h_etiqueta

                    ' Blank leading slots, which have a negative fila_datagrid, also reach this
                    ' line, so they count as consumed just like the slots that hold data.
                    indice0_original += 1


sigue_pvp:
                    posicion += 1
                Next col

            Else

                ' Without the price row the whole row of slots is counted at once.
                indice0_original += col_num

            End If

            posicion = ix
            'IMPRIME EL COLOR y LA TALLA '
            py += 20
            px = 0 + v_p_a
            ' Size and colour are joined with " · ", so M and Red give "M · Red". With size turned
            ' off the text begins with the separator, and a blank slot clears both parts.
            If ETQ.Talla Or ETQ.Color Then

                For col = 1 To col_num
                    talla_color_lineas = ""
                    If posicion >= pos_inicial Then
                        GoTo sigue_talla
                    End If

                    fila_datagrid = posicion - pos_inicial_ini + 1
                    If fila_datagrid < 0 Then
                        n_talla = ""
                        n_color = ""
                    Else

                        n_talla = IIf(IsNothing(grid_seleccion_2.Rows(fila_datagrid).Cells(2).Value), "", grid_seleccion_2.Rows(fila_datagrid).Cells(2).Value)
                        n_color = IIf(IsNothing(grid_seleccion_2.Rows(fila_datagrid).Cells(3).Value), "", grid_seleccion_2.Rows(fila_datagrid).Cells(3).Value)

                    End If

                    If ETQ.Talla Then
                        If fila_datagrid < 0 Then
                            talla_color_lineas = ""
                        Else
                            If n_talla.Length > 0 Then

                                talla_color_lineas = n_talla
                            End If
                        End If
                    Else
                        talla_color_lineas = ""
                    End If

                    If ETQ.Color Then
                        If fila_datagrid < 0 Then
                            talla_color_lineas = ""
                        Else
                            If n_color.Length > 0 Then
                                talla_color_lineas = talla_color_lineas & " · " & n_color
                            End If
                        End If
                    Else
                        talla_color_lineas = talla_color_lineas
                    End If


                    ' Once cont_talla reaches pos_inicial, the remaining size and colour columns
                    ' are skipped without moving px.
                    If Not cont_talla < pos_inicial Then GoTo sigue_talla

                    If ETQ.Talla_negrita Or ETQ.Color_negrita Then
                        e.Graphics.DrawString(talla_color_lineas, fuente_VSn, Brushes.Black, px + 40, py)
                    Else
                        e.Graphics.DrawString(talla_color_lineas, fuente_VS, Brushes.Black, px + 40, py)
                    End If

                    px = px + ancho_etiqueta + h_etiqueta 'siguiente columnna 
                    cont_talla = cont_talla + 1
sigue_talla:
                    posicion += 1
                Next col
            End If

            ' The next row of labels begins one top margin lower, and at the slot just after this
            ' row's last column.
            py += v_p_j 'siguiente fila
            posicion = ix + col_num
            col = 1
            lin_num += 1
        End While
        ' indice0_original is a field, so its count carries across PrintPage
        ' calls. Print keeps calling this handler while HasMorePages is True.
        If indice0_original < pos_inicial Then
            e.HasMorePages = True

        Else
            e.HasMorePages = False

        End If

    End Sub

End Class
