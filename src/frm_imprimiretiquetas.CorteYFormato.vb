' Prints product labels for the rows chosen in the form's grids, in two ways: a PrintPage handler
' that draws each page with GDI+ text, and a routine that fills a DatosListados object with a
' fixed number of label slots and opens a report viewer form on it. Both take copy counts from
' grid_seleccion and share indice0_original as the running count of label positions already used,
' so each later page or call continues where the last one stopped. The report routine also keeps
' registro_intervalo and num_veces_restar so that a row's copies can be split across calls. A
' separate pair of methods reads a cut sequence and a port from the database and sends the cut
' codes straight to a printer. Layout comes from the ETQ settings: the column count, scaled
' spacings, and flags that choose which lines each label shows and whether they are bold.
Imports System.Drawing.Printing

Partial Public Class frm_imprimiretiquetas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Text quoted into the lookup query by ComprobarComandosTicket, with each single quote doubled
    ''' so it stays inside one SQL string literal.
    ''' </summary>
    Private cadenaConexionOrigen As String
    Private ConsultaGeneral As ConexionBD
    Private datosEtiqueta As frm_imprimiretiquetas.Etiqueta
    ''' <summary>
    ''' Running count of label positions already used, read and advanced by both printing paths;
    ''' nothing here sets it back to zero, so a second job continues from the old count unless it is
    ''' set back first.
    ''' </summary>
    Private indice0_original As Integer
    ''' <summary>
    ''' Index of the grid_seleccion row the report routine is taking labels from; it persists
    ''' between calls so the next sheet resumes on the same row.
    ''' </summary>
    Private registro_intervalo As Integer
    ''' <summary>
    ''' Copies of the current grid_seleccion row already placed on earlier report sheets; subtracted
    ''' from the row's count so a row split across sheets is not repeated.
    ''' </summary>
    Private num_veces_restar As Integer

    ''' <summary>
    ''' Only the first row of the result is read; DB nulls become empty strings, and if no row comes
    ''' back, secuenciaCorte and puerto keep their previous values.
    ''' </summary>
    Private Sub ComprobarComandosTicket()

        Dim tabla_Datos As System.Data.DataTableReader
        tabla_Datos = C_ConexionBD.ConsultaBD_DataTableReader("" + Replace(Me.cadenaConexionOrigen, "'", "''") + "")

        If tabla_Datos.Read Then
            Me.secuenciaCorte = IIf(IsDBNull(tabla_Datos.Item("")), "", tabla_Datos.Item(""))
            Me.puerto = IIf(IsDBNull(tabla_Datos.Item("")), "", tabla_Datos.Item(""))
        End If
    End Sub

    ''' <summary>
    ''' Takes at most five parts of the sequence, each a number written as text; parts past the
    ''' fifth are dropped, and missing ones keep their initial value and are still converted and
    ''' sent.
    ''' </summary>
    Public Sub CortarTicket(impresora As String, secuencia As String, puerto As String)

        Dim i1 As String = ""
        Dim i2 As String = ""
        Dim i3 As String = ""
        Dim i4 As String = ""
        Dim i5 As String = ""

        'Primero dividimos la secuencia de corte con codigo ascii que hemos obtenido de la base de datos
        'Si hay 1 dato o mas expresamos a i1 su valor

        If UBound(Split(secuencia, "")) >= 0 Then
            i1 = Split(secuencia, "")(0)
        End If
        'Si hay 2 datos o mas expresamos a i2 su valor

        If UBound(Split(secuencia, "")) >= 1 Then
            i2 = Split(secuencia, "")(1)
        End If
        'Si hay 3 datos o mas expresamos a i3 su valor

        If UBound(Split(secuencia, "")) >= 2 Then
            i3 = Split(secuencia, "")(2)
        End If
        'Si hay 4 datos o mas expresamos a i4 su valor

        If UBound(Split(secuencia, "")) >= 3 Then
            i4 = Split(secuencia, "")(3)
        End If
        'Si hay 5 datos o mas expresamos a i5 su valor

        If UBound(Split(secuencia, "")) >= 4 Then
            i5 = Split(secuencia, "")(4)
        End If
        'ENVIAMOS EL CODIGO/S PARA CORTAR EL TICKET

        Dim resultado = RawPrinterHelper.SendStringToPrinter(impresora, Chr(Val(i1)) + Chr(Val(i2)) + Chr(Val(i3)) + Chr(Val(i4)) + Chr(Val(i5)))

    End Sub


    ''' <summary>
    ''' Draws one page of up to 12 label rows, each row made of up to four text lines across
    ''' iEtiquetasorizonal columns, taking the data from grid_seleccion_2 and setting HasMorePages
    ''' while indice0_original is below the total.
    ''' </summary>
    Private Sub PrintPageHandlerformato(ByVal sender As Object, ByVal e As PrintPageEventArgs)

        'Variables para controlar los registros que llevamos mostrados
        Dim i_numer_etiquetas_H As Integer = 0
        Dim iBarraCodigos As Integer = 0
        Dim iBarridoNombre As Integer = 0
        Dim ibarraTallaColor As Integer = 0

        Dim TallaColor As String
        Dim total_seleccionados As Integer = 0

        Dim x0_desplazado As Single = 0

        Dim tipoImpresora As Boolean
        Dim atras As Boolean

        tipoImpresora = True
        atras = True

        Dim y0_desplazado As Single
        Dim tamano_texto As Single = 10
        Dim tamano_barras As Single = 25
        Dim deQue_Registro As Integer = 1

        ' Sheet position where printing starts, counted from 1; earlier positions are left blank.
        ' For example, a start of 5 on the first page gives indiceFila -4 to -1 for positions 0 to
        ' 3, so grid row 0 lands on position 4.
        deQue_Registro = Val(Me.txt_empezar.Text)

        'Definimos la estructura general de la etiqueta
        Dim x_desplazado0 As Integer
        ' Every ETQ distance is multiplied by the same factor 3.78 and stored as an Integer, so
        ' results are rounded, e.g. 10 gives 38.
        x_desplazado0 = Me.ETQ.D * 3.78

        Dim margen_izquierdo As Integer
        Dim margen_superior As Integer
        Dim Centrado_Color, separacion_columnas As Integer

        Dim separacion As Integer

        margen_izquierdo = Me.ETQ.A * 3.78
        margen_superior = Me.ETQ.C * 3.78

        Centrado_Color = Me.ETQ.F * 3.78
        separacion_columnas = Me.ETQ.B * 3.78

        separacion = Me.ETQ.E * 3.78
        Dim anchoPapel As Integer

        anchoPapel = Me.ETQ.Anchopapel * 3.78

        Dim op As String

        'Cuantas etiquetas hay por cada fila
        Dim iEtiquetasorizonal As Integer
        iEtiquetasorizonal = Me.ETQ.Columnas

        Dim margen_centrar As Integer
        margen_centrar = ((Me.ETQ.Anchopapel - Me.ETQ.A) - ((iEtiquetasorizonal - 1) * Me.ETQ.B)) / iEtiquetasorizonal / 2

        'ancho disponible para cada etiqueta
        Dim anchoB As Double

        ' Width per label. Example: paper 200 (756), margin 10 (38), offset 0, three columns with
        ' spacing 3 (11): (756 - 38 - 0 - 22) / 3 = 232; each column then starts anchoB +
        ' separacion_columnas to the right of the previous one.
        anchoB = (anchoPapel - margen_izquierdo - x_desplazado0 - ((iEtiquetasorizonal - 1) * separacion_columnas)) / iEtiquetasorizonal

        ' Text and barcode sizes follow anchoB: below 150 gives 9 and 15, from 150 to 300 gives 10
        ' and 25, above 300 gives 13 and 20, and above 300 the top margin is added a second time.
        If anchoB >= 150 Then
            y0_desplazado = (y0_desplazado + margen_superior)
            tamano_texto = "10"
        ElseIf anchoB < 150 Then
            y0_desplazado = (y0_desplazado + margen_superior)
            tamano_texto = "9"
            tamano_barras = "15"
        End If

        If anchoB > 300 Then
            y0_desplazado = (y0_desplazado + margen_superior)
            tamano_texto = "13"
            tamano_barras = "20"

            margen_centrar = margen_centrar - 10

        End If

        ' Fonts 0 and 2 (regular and bold, text size) serve the name and price, fonts 1 and 3 are
        ' two points smaller for size and colour, and the two talla fonts use the barcode size for
        ' the barcode line.
        Dim miFuente0 As New System.Drawing.Font("Courier New", tamano_texto, FontStyle.Regular)
        Dim miFuente1 As New System.Drawing.Font("Courier New", tamano_texto - 2, FontStyle.Regular)
        Dim miFuente3 As New System.Drawing.Font("Courier New", tamano_texto - 2, FontStyle.Bold)
        Dim miFuente2 As New System.Drawing.Font("Courier New", tamano_texto, FontStyle.Bold)

        Dim miFuentetalla0 As New System.Drawing.Font("Courier New", tamano_barras, FontStyle.Regular)
        Dim miFuentetalla As New System.Drawing.Font("Courier New", tamano_barras, FontStyle.Bold)

        ' The first row starts one text line below the top margin added above.
        y0_desplazado += miFuente0.GetHeight(e.Graphics)

        Dim nombre_art As String = ""
        Dim cod_barras As String = ""
        Dim pvp As String = ""
        Dim tallaArt As String = ""
        Dim colorArt As String = ""

        Dim indiceFila As Integer = 0
        Dim iTerminarFor As Integer = 0

        Dim posRegistro, posInicioFila, iBarridoEtiquetas As Integer
        Dim regnumber As Double

        'PASO 1: Rescatamos el numero de registros que vamos a analizar

        For Each fila As DataGridViewRow In Me.grid_seleccion.Rows
            ' Each row's copy count is added up, so a row with count 3 fills three consecutive
            ' positions.
            iTerminarFor = iTerminarFor + CInt(fila.Cells("").Value)
        Next

        ' Last position plus one, counting the leading blanks. Example: counts 3 and 2 with a
        ' start of 5 give 5 + 5 - 1 = 9, positions 0 to 8.
        total_seleccionados = iTerminarFor + deQue_Registro - 1

        iBarraCodigos = 0
        iBarridoNombre = 0
        ibarraTallaColor = 0
        ' A page starts at the first position that the pages before it did not print.
        posRegistro = Me.indice0_original
        iBarridoEtiquetas = 0
        regnumber = 0

        ' A page holds at most 12 label rows, whatever ETQ.Filas says.
        regnumber = 12

        While iBarridoEtiquetas < regnumber And Me.indice0_original < total_seleccionados

            Dim formatoNombre As New System.Drawing.StringFormat()
            formatoNombre.LineAlignment = StringAlignment.Center

            'Primero la fila de nombres
            x0_desplazado = 0 + margen_izquierdo

            ' Each of the four line passes rewinds posRegistro to this value, so all lines of a
            ' label row read the same grid rows.
            posInicioFila = posRegistro

            For i_numer_etiquetas_H = 1 To iEtiquetasorizonal
                If posRegistro < total_seleccionados Then

                    indiceFila = posRegistro - deQue_Registro + 1

                    If indiceFila < 0 Then
                        nombre_art = ""
                    Else
                        nombre_art = CStr(IIf(IsNothing(Me.grid_seleccion_2.Rows(indiceFila).Cells(1).Value), "", Me.grid_seleccion_2.Rows(indiceFila).Cells(1).Value))
                    End If

                    ' iBarridoNombre, iBarraCodigos and ibarraTallaColor count what was drawn on
                    ' this page only, since they are reset at the start of each call.
                    If iBarridoNombre < total_seleccionados Then

                        If Me.ETQ.Nombre = True Then

                            Dim nombreColocar As String = nombre_art

                            If nombreColocar.Length > 0 Then
                                If nombreColocar.Length > 20 Then
                                    nombreColocar = nombreColocar.Substring(0, 20)
                                End If
                            End If

                            If Me.ETQ.Nombre_negrita = True Then
                                e.Graphics.DrawString(nombreColocar, miFuente2, Brushes.Black, x0_desplazado, y0_desplazado)
                            Else
                                e.Graphics.DrawString(nombreColocar, miFuente0, Brushes.Black, x0_desplazado, y0_desplazado)
                            End If

                            ' The column only advances when a name is drawn, so with ETQ.Nombre
                            ' off, x stays at the margin for this pass.
                            x0_desplazado = x0_desplazado + anchoB + separacion_columnas

                            iBarridoNombre = iBarridoNombre + 1

                        End If
                    End If
                End If

                posRegistro = posRegistro + 1
            Next

            posRegistro = posInicioFila

            ' Fixed vertical steps between lines: 20 after names, 35 or 40 after barcodes (35 when
            ' the barcode size is 15), 15 after prices and 20 after size and colour.
            y0_desplazado = y0_desplazado + 20
            x0_desplazado = margen_izquierdo

            'Fila de codigos de barras
            If Me.ETQ.Codigobarras = True Then

                For i_numer_etiquetas_H = 1 To iEtiquetasorizonal
                    If posRegistro < total_seleccionados Then

                        indiceFila = posRegistro - deQue_Registro + 1

                        ' Blank positions still draw an empty string and advance x, which keeps
                        ' the later columns in their place.
                        If indiceFila < 0 Then
                            cod_barras = ""
                            op = ""
                        Else

                            cod_barras = CStr(IIf(IsNothing(Me.grid_seleccion_2.Rows(indiceFila).Cells(0).Value), "", Me.grid_seleccion_2.Rows(indiceFila).Cells(0).Value))

                            If cod_barras.Length > 16 Then
                                cod_barras = cod_barras.Substring(0, 16)
                            End If

                            cod_barras = Transliterar(cod_barras)

                            ' The barcode text is cut to 16 characters, passed through
                            ' Transliterar and wrapped in character 181 on both sides.
                            op = Chr(181) + cod_barras + Chr(181)
                        End If

                        If iBarraCodigos < total_seleccionados Then

                            If Me.ETQ.Codigobarras_negrita = True Then
                                e.Graphics.DrawString(op, miFuentetalla, Brushes.Black, x0_desplazado, y0_desplazado)
                            Else
                                e.Graphics.DrawString(op, miFuentetalla0, Brushes.Black, x0_desplazado, y0_desplazado)
                            End If

                            x0_desplazado = x0_desplazado + anchoB + separacion_columnas

                            iBarraCodigos = iBarraCodigos + 1

                        End If
                    End If

                    posRegistro = posRegistro + 1
                Next

            End If

            posRegistro = posInicioFila

            If tamano_barras = 15 Then

                y0_desplazado = y0_desplazado + 35
                x0_desplazado = 0 + margen_izquierdo
            Else
                y0_desplazado = y0_desplazado + 40

                x0_desplazado = 0 + margen_izquierdo
            End If

            If Me.ETQ.Pvp = True Then

                For i_numer_etiquetas_H = 1 To iEtiquetasorizonal
                    If posRegistro < total_seleccionados Then

                        indiceFila = posRegistro - deQue_Registro + 1

                        If indiceFila < 0 Then
                            pvp = ""
                        Else
                            pvp = CStr(IIf(IsNothing(Me.grid_seleccion_2.Rows(indiceFila).Cells(4).Value), "", Me.grid_seleccion_2.Rows(indiceFila).Cells(4).Value))
                        End If

                        ' The price pass is where indice0_original advances, once per position up
                        ' to the total, so it decides paging and where the next page begins.
                        If Me.indice0_original < total_seleccionados Then

                            If pvp.Length > 0 Then

                                ' The price is shown with two decimals followed by moneda, 50
                                ' units right of the column start; an empty price draws nothing,
                                ' but x and the counter still advance.
                                pvp = FormatNumber(pvp, 2) + " " + Me.moneda

                                If Me.ETQ.Pvp_negrita = True Then

                                    If indiceFila < 0 Then
                                        e.Graphics.DrawString(pvp, miFuente2, Brushes.Black, x0_desplazado + 50, y0_desplazado)
                                    Else
                                        e.Graphics.DrawString(pvp, miFuente2, Brushes.Black, x0_desplazado + 50, y0_desplazado)
                                    End If
                                Else

                                    If indiceFila < 0 Then
                                        e.Graphics.DrawString(pvp, miFuente2, Brushes.Black, x0_desplazado + 50, y0_desplazado)
                                    Else
                                        e.Graphics.DrawString(pvp, miFuente0, Brushes.Black, x0_desplazado + 50, y0_desplazado)
                                    End If
                                End If
                            End If

                            x0_desplazado = x0_desplazado + anchoB + separacion_columnas

                            Me.indice0_original = Me.indice0_original + 1
                        End If
                    End If

                    posRegistro = posRegistro + 1
                Next

            Else
                ' With the price row hidden, the counter moves on by the whole row of labels.
                Me.indice0_original = Me.indice0_original + iEtiquetasorizonal
            End If

            posRegistro = posInicioFila

            y0_desplazado = y0_desplazado + 15
            x0_desplazado = 0 + margen_izquierdo

            'Sacamos del grid la información de Color y talla
            If Me.ETQ.Talla = True Or Me.ETQ.Color = True Then

                For i_numer_etiquetas_H = 1 To iEtiquetasorizonal
                    TallaColor = ""

                    If posRegistro < total_seleccionados Then

                        indiceFila = posRegistro - deQue_Registro + 1

                        If indiceFila < 0 Then
                            tallaArt = ""
                            colorArt = ""
                        Else
                            tallaArt = CStr(IIf(IsNothing(Me.grid_seleccion_2.Rows(indiceFila).Cells(2).Value), "", Me.grid_seleccion_2.Rows(indiceFila).Cells(2).Value))
                            colorArt = CStr(IIf(IsNothing(Me.grid_seleccion_2.Rows(indiceFila).Cells(3).Value), "", Me.grid_seleccion_2.Rows(indiceFila).Cells(3).Value))
                        End If

                        If Me.ETQ.Talla = True Then

                            If indiceFila < 0 Then
                                TallaColor = ""
                            Else
                                If tallaArt.Length > 0 Then TallaColor = tallaArt
                            End If
                        Else
                            TallaColor = ""
                        End If

                        If Me.ETQ.Color = True Then
                            If indiceFila < 0 Then
                                TallaColor = ""
                            Else
                                If colorArt.Length > 0 Then TallaColor = TallaColor + "  " + colorArt
                            End If
                        Else
                            TallaColor = TallaColor
                        End If

                        If ibarraTallaColor < total_seleccionados Then

                            If Me.ETQ.Talla_negrita = True Or Me.ETQ.Color_negrita = True Then
                                e.Graphics.DrawString(TallaColor, miFuente3, Brushes.Black, x0_desplazado + 40, y0_desplazado)
                            Else
                                e.Graphics.DrawString(TallaColor, miFuente1, Brushes.Black, x0_desplazado + 40, y0_desplazado)
                            End If
                            x0_desplazado = x0_desplazado + anchoB + separacion_columnas
                            ibarraTallaColor = ibarraTallaColor + 1
                        End If
                    End If

                    posRegistro = posRegistro + 1
                Next
            End If

            y0_desplazado = (y0_desplazado + 20)
            ' The next label row begins one full row of columns after this one, whatever each pass
            ' drew.
            posRegistro = posInicioFila + iEtiquetasorizonal
            i_numer_etiquetas_H = 1

            iBarridoEtiquetas = iBarridoEtiquetas + 1
        End While

        ' Another page is requested while any position is left, so the handler runs again and
        ' resumes at indice0_original.
        If Me.indice0_original < total_seleccionados Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
        End If
    End Sub

    ''' <summary>
    ''' Fills one DatosListados with registroModelo slots: the first comenzarPor - 1 are blank, the
    ''' rest take copies of grid_seleccion rows from registro_intervalo onward; it then advances
    ''' indice0_original and opens the preview.
    ''' </summary>
    Public Sub ImprimirEtiquetasConFormato(ByVal comenzarPor As Integer)
        Dim listadoDatos As New List(Of DatosListados)

        Dim pvp As Double = 0
        Dim cod_art As String = ""
        Dim op As String = ""
        Dim nombre_art As String = ""
        Dim tallaArt As String = ""
        Dim colorArt As String = ""

        Dim comenzar As Integer = 1

        comenzar = comenzarPor

        Dim registroGridSuma As Integer = 0

        For Each fila As DataGridViewRow In Me.grid_seleccion.Rows
            registroGridSuma = registroGridSuma + CInt(fila.Cells("").Value)
        Next

        Dim numerodeRegistros As Integer = registroGridSuma + comenzar - 1

        Dim registroModelo As Integer = 0

        ' Slot count per sheet for the three known layouts; any other ETQ shape leaves
        ' registroModelo at 0, so the loop adds nothing and no preview is opened.
        If Me.ETQ.Columnas = 4 And Me.ETQ.Filas = 11 Then
            registroModelo = 44
        ElseIf Me.ETQ.Columnas = 3 And Me.ETQ.Filas = 11 Then
            registroModelo = 33
        ElseIf Me.ETQ.Columnas = 3 And Me.ETQ.Filas = 9 Then
            registroModelo = 27
        End If

        'Creamos el objeto listado para añadir los datos y llamar al reports
        Dim datosAImprimir As New DatosListados
        Dim registro As Integer = 1
        Dim y As Integer

        Do While registro <= registroModelo
            ' A slot is blank when it comes before the start position or when registro_intervalo
            ' has passed the last grid row.
            If comenzar > registro Or Me.registro_intervalo > Me.grid_seleccion.Rows.Count - 1 Then

                datosAImprimir.texto(registro, "")
                datosAImprimir.codigo(registro, "")
                datosAImprimir.numero(registro, 0)

                registro = registro + 1
            Else

                y = 1
                ' Copies still owed for this row: its count minus those placed on earlier sheets.
                ' Example: count 5 with 3 already placed leaves 2.
                Dim veces_etiqueta As Integer = Me.grid_seleccion.Rows(Me.registro_intervalo).Cells("").Value

                If Me.num_veces_restar > 0 Then
                    veces_etiqueta = veces_etiqueta - Me.num_veces_restar
                End If

                Do Until y > veces_etiqueta

                    nombre_art = CStr(IIf(IsNothing(Me.grid_seleccion.Rows(Me.registro_intervalo).Cells(1).Value), "", Me.grid_seleccion.Rows(Me.registro_intervalo).Cells(1).Value))

                    Dim nombreColocar As String = nombre_art

                    If nombreColocar.Length > 0 Then
                        If nombreColocar.Length > 20 Then
                            nombreColocar = nombreColocar.Substring(0, 20)
                        End If
                    End If

                    cod_art = CStr(IIf(IsNothing(Me.grid_seleccion.Rows(Me.registro_intervalo).Cells(0).Value), "", Me.grid_seleccion.Rows(Me.registro_intervalo).Cells(0).Value))

                    If cod_art.Length > 16 Then cod_art = cod_art.Substring(0, 16)

                    cod_art = Transliterar(cod_art)

                    op = Chr(181) + cod_art + Chr(181)

                    ' An empty price cell gives 0; any other must hold a number, since CDbl converts it.
                    pvp = CDbl(IIf(CStr(Me.grid_seleccion.Rows(Me.registro_intervalo).Cells(4).Value) = "", 0, Me.grid_seleccion.Rows(Me.registro_intervalo).Cells(4).Value))

                    'cargamos en el objeto listado los datos y lo añadimos a la lista
                    datosAImprimir.texto(registro, nombreColocar)
                    datosAImprimir.codigo(registro, op)
                    datosAImprimir.numero(registro, pvp)

                    Dim tallaColor As String = ""

                    If Me.ETQ.Talla = True Then

                        tallaArt = CStr(IIf(IsNothing(Me.grid_seleccion.Rows(Me.registro_intervalo).Cells(2).Value), "", Me.grid_seleccion.Rows(Me.registro_intervalo).Cells(2).Value))

                        If tallaArt.Length > 0 Then
                            If tallaArt.Length > 10 Then
                                tallaArt = tallaArt.Substring(0, 10)
                            End If
                            ' Size and colour are each cut to 10 characters and labelled "Talla: "
                            ' and "Col: ", joined by two spaces when a size was read.
                            tallaColor = "Talla: " + tallaArt
                        End If

                    End If

                    If Me.ETQ.Color = True Then

                        If tallaArt.Length > 0 Then
                            tallaColor = tallaColor + "  "
                        End If

                        colorArt = CStr(IIf(IsNothing(Me.grid_seleccion.Rows(Me.registro_intervalo).Cells(3).Value), "", Me.grid_seleccion.Rows(Me.registro_intervalo).Cells(3).Value))

                        If colorArt.Length > 0 Then
                            If colorArt.Length > 10 Then
                                colorArt = colorArt.Substring(0, 10)
                            End If
                            tallaColor = tallaColor + "Col: " + colorArt
                        End If

                    End If

                    If tallaColor.Length > 0 Then
                        ' TallaColor is only set for a slot when there is text for it.
                        datosAImprimir.TallaColor(registro, tallaColor)

                    End If

                    y = y + 1
                    registro = registro + 1
                    'Aumento de registros
                    If registro > registroModelo Then
                        Exit Do
                    End If
                Loop
                ' y - 1 is the number of copies placed in this pass. Example: 5 copies with 3
                ' slots left places 3 and stores 3, and the next call places the other 2.
                Me.num_veces_restar = Me.num_veces_restar + (y - 1)

                ' Once every copy of the row is placed, the count resets and the row index
                ' advances, but only when the grid has more than one row; filling stops once
                ' indice0_original plus this pass reaches the total of all counts.
                If Me.num_veces_restar >= Me.grid_seleccion.Rows(Me.registro_intervalo).Cells("").Value Then
                    If Me.grid_seleccion.Rows.Count > 1 Then
                        Me.registro_intervalo = Me.registro_intervalo + 1
                    End If
                    Me.num_veces_restar = 0
                    If (Me.indice0_original + y - 1) >= registroGridSuma Then
                        Exit Do
                    End If
                End If
            End If
        Loop

        listadoDatos.Add(datosAImprimir)

        'Incremento del indice general
        If comenzarPor > 1 Then
            ' Counts only the slots after the leading blanks. Example: 33 slots starting at 5 adds
            ' 29, and a start of 1 adds all 33.
            Me.indice0_original = Me.indice0_original + (registroModelo - comenzarPor + 1)
        Else
            Me.indice0_original = Me.indice0_original + registroModelo
        End If

        'Llamamos al reports
        If Me.ETQ.Talla = True Or Me.ETQ.Color = True Then
            If Me.ETQ.Columnas = 4 And Me.ETQ.Filas = 11 Then
                mostrarVistaPrecia("", listadoDatos)
            ElseIf Me.ETQ.Columnas = 3 And Me.ETQ.Filas = 11 Then
                mostrarVistaPrecia("", listadoDatos)
            ElseIf Me.ETQ.Columnas = 3 And Me.ETQ.Filas = 9 Then
                mostrarVistaPrecia("", listadoDatos)
            End If
        Else
            If Me.ETQ.Columnas = 4 And Me.ETQ.Filas = 11 Then
                mostrarVistaPrecia("", listadoDatos)
            ElseIf Me.ETQ.Columnas = 3 And Me.ETQ.Filas = 11 Then
                mostrarVistaPrecia("", listadoDatos)
            ElseIf Me.ETQ.Columnas = 3 And Me.ETQ.Filas = 9 Then
                mostrarVistaPrecia("", listadoDatos)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens a new frmGrafico for each call, hands it the list through tabla and the report name as
    ''' an embedded resource, and shows it without blocking, so the caller goes on at once.
    ''' </summary>
    Private Sub mostrarVistaPrecia(ficheroCrystal As String, datos As List(Of DatosListados))
        Dim f As New frmGrafico()
        f.tabla = datos
        f.ReportViewer1.LocalReport.ReportEmbeddedResource = ficheroCrystal
        f.Show()
    End Sub

End Class
