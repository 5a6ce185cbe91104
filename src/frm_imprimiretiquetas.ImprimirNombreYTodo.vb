' Prints labels for the products queued in grid_seleccion and keeps that grid in step with
' grid_seleccion_2, which holds one row per copy. print adds the column-5 quantities into total
' and attaches ImprimirNombre as the PrintPage handler. Each page event carries on from the shared
' counter paso. It maps paso to a product row by running sums, draws the fields that etq switches
' on, and asks for another page until paso reaches total. ImprimirTodo pages the same way but
' stacks centred labels in a single column. The removal handlers locate copies through the same
' running sums of column 5.
Imports System.Drawing.Printing

Partial Public Class frm_imprimiretiquetas
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Copy of total taken in print; it bounds the print loop.
	''' </summary>
	Dim etiquetasimprimir As Integer
	Private columna As Integer
	Private Shared instancia As frm_imprimiretiquetas
	''' <summary>
	''' Sum of the requested copies; the page handlers stop once paso reaches it.
	''' </summary>
	Dim total As Integer
	''' <summary>
	''' Zero-based index of the next copy to print. It is kept across PrintPage events, so each new
	''' page resumes where the last one stopped.
	''' </summary>
	Dim paso As Integer
	''' <summary>
	''' Set to paso after printing, which ends the loop in print.
	''' </summary>
	Dim contador As Integer

	Partial Public Class Etiqueta
		''' <summary>
		''' Label layout settings: for each field (name, size, colour, price, code) whether it is
		''' shown, bold and centred, plus font sizes, order, sheet and label sizes, printer and a
		''' date.
		''' </summary>
		Private cod As String
		Private nombre_etq As String 'nombre de la etiqueta
		Private name As Boolean
		Private name_bold As Boolean
		Private name_center As Boolean
		Private talla_bold As Boolean
		Private talla_center As Boolean
		Private color_bold As Boolean
		Private color_center As Boolean
		Private pvp_bold As Boolean
		Private pvp_center As Boolean
		Private codigo_barras As Boolean
		Private codigo_barras_bold As Boolean
		Private codigo_barras_center As Boolean
		Private _orden As Integer
		Private tamaño_fuente_nombre As Integer
		Private tamaño_fuente_talla As Integer
		Private tamaño_fuente_color As Integer
		Private tamaño_fuente_pvp As Integer
		Private tamaño_fuente_codigobarras As Integer
		Private alto_etiqueta As Integer
		Private ancho_etiqueta As Integer
		Private alto_papel As Integer
		Private ancho_papel As Integer

		''' <summary>
		''' Stores every argument unchanged in its backing field, with no checks on ranges or empty
		''' values.
		''' </summary>
		Public Sub New(ByVal codigo As String, ByVal nombreetiqueta As String, ByVal nombre As Boolean, ByVal nombre_negrita As Boolean, ByVal nombre_centrado As Boolean,
					   ByVal talla As Boolean, ByVal talla_negrita As Boolean, ByVal talla_centrado As Boolean,
					   ByVal color As Boolean, ByVal color_negrita As Boolean, ByVal color_centrado As Boolean,
					   ByVal pvp As Boolean, ByVal pvp_negrita As Boolean, ByVal pvp_centrado As Boolean,
					   ByVal codigobarras As Boolean, ByVal codigobarras_negrita As Boolean, ByVal codigobarras_centrado As Boolean,
					   ByVal orden As Integer, ByVal tamaño_fuente_nombre As Integer, ByVal tamaño_fuente_talla As Integer, ByVal tamaño_fuente_color As Integer, ByVal tamaño_fuente_pvp As Integer, ByVal tamaño_fuente_codigo_barras As Integer,
					   ByVal filas As Integer, ByVal columnas As Integer, ByVal altoetiqueta As Integer, ByVal anchoetiqueta As Integer, ByVal altopapel As Integer, ByVal anchopapel As Integer,
					   ByVal impresora As String, ByVal fecha As DateTime)
			cod = codigo
			nombre_etq = nombreetiqueta
			name = nombre
			name_bold = nombre_negrita
			name_center = nombre_centrado
			_talla = talla
			_Talla_negrita = talla_negrita
			_Talla_centrado = talla_centrado
			_color = color
			_Color_negrita = color_negrita
			_Color_centrado = color_centrado
			_pvp = pvp
			_Pvp_negrita = pvp_negrita
			_Pvp_centrado = pvp_centrado
			_Codigobarras = codigobarras
			_Codigobarras_negrita = codigobarras_negrita
			_Codigobarras_centrado = codigobarras_centrado
			_orden = orden
			' Me. is required here because these parameters share the field names; without it each
			' line would assign the parameter to itself.
			Me.tamaño_fuente_nombre = tamaño_fuente_nombre
			Me.tamaño_fuente_talla = tamaño_fuente_talla
			Me.tamaño_fuente_color = tamaño_fuente_color
			Me.tamaño_fuente_pvp = tamaño_fuente_pvp
			Me.tamaño_fuente_codigobarras = tamaño_fuente_codigo_barras
			_filas = filas
			_columnas = columnas
			_Altoetiqueta = altoetiqueta
			_Anchoetiqueta = anchoetiqueta
			_Altopapel = altopapel
			_Anchopapel = anchopapel
			_impresora = impresora
			_fecha = fecha
		End Sub
		Public Property Codigo() As String
			Get
				Return cod
			End Get
			Set
				cod = Value
			End Set
		End Property
		Public Property Nombreetiqueta() As String
			Get
				Return nombre_etq
			End Get
			Set
				nombre_etq = Value
			End Set
		End Property
		Public Property Nombre() As Boolean
			Get
				Return name
			End Get
			Set
				name = Value
			End Set
		End Property
		Public Property Nombre_negrita() As Boolean
			Get
				Return name_bold
			End Get
			Set
				name_bold = Value
			End Set
		End Property
		Public Property Nombre_centrado() As Boolean
			Get
				Return name_center
			End Get
			Set
				name_center = Value
			End Set
		End Property
	End Class

	''' <summary>
	''' Left-pads with zeros to seven characters. Each pass of the loop, from the current length up
	''' to 6, adds one zero: "123" gets four and becomes "0000123". A code of 7 or more characters
	''' is returned unchanged, and an empty one becomes seven zeros.
	''' </summary>
	Private Function rellenar(ByVal codigo As String) As String
		Dim auxcod As String
		auxcod = codigo
		For i As Integer = Len(codigo) To 6
			auxcod = "0" & auxcod
		Next
		Return auxcod
	End Function

	'Imprimir etiquetas con solo nombre
	Private Sub ImprimirNombre(ByVal sender As Object, ByVal e As PrintPageEventArgs)
		' Grid row that owns the current copy. If the scan matches no row, it keeps its previous
		' value.
		Dim j As Integer = 0
		' Name, price, size and colour use 9-point text; the bracketed code uses 20-point.
		Dim fuente_nombre As New Font("Times New Roman", 9, FontStyle.Regular)
		Dim fuente_nombre_bold As New Font("Times New Roman", 9, FontStyle.Bold)
		Dim fuente_codigob As New Font("Times New Roman", 20, FontStyle.Regular)
		Dim fuente_codigob_bold As New Font("Times New Roman", 20, FontStyle.Bold)

		Dim x As Single = 5
		Dim y As Single = 0
		' One-based position on this page: odd positions go in the left half and even positions in
		' the right half.
		Dim i As Integer = 1

		' Running bottoms of the right and left columns, each starting 5 down. Each measured line
		' height is added to the column it was drawn in, so the next label in that column starts
		' below it.
		Dim separacion_y_derecha As Single = 5
		Dim separacion_y_izquierda As Single = 5
		' Height of the tallest label drawn so far on this page.
		Dim alto As Single = 0
		While (paso < total)
			Dim impresas As Integer = 0
			' Column 5 holds how many copies each row wants. The first row whose running total
			' exceeds paso owns the current label. For example, with counts 2 and 3, paso 0–1
			' picks row 0 and paso 2–4 picks row 1.
			For c As Integer = 0 To grid_seleccion.Rows.Count - 1
				impresas += grid_seleccion.Rows(c).Cells(5).Value ' Obtenemos la suma de las etiquetas que vamos a imprimir
				If impresas > paso Then
					j = c
					Exit For
				End If
			Next
			' Columns 0 to 4 hold code, name, size, colour and price, and an empty cell becomes an
			' empty string.
			Dim codigobarras As String = IIf(IsNothing(grid_seleccion.Rows(j).Cells(0).Value), "", grid_seleccion.Rows(j).Cells(0).Value)
			Dim nombre_etiqueta As String = IIf(IsNothing(grid_seleccion.Rows(j).Cells(1).Value), "", grid_seleccion.Rows(j).Cells(1).Value)
			' Cut to 17 characters so the name fits in a half-width column.
			If nombre_etiqueta.Length > 17 Then
				nombre_etiqueta = nombre_etiqueta.Substring(0, 17)
			End If
			Dim pvp As String = IIf(IsNothing(grid_seleccion.Rows(j).Cells(4).Value), "", grid_seleccion.Rows(j).Cells(4).Value)
			' For example, a cell value of 12,50 becomes "PVP: 12,50€" followed by Moneda.
			pvp = "PVP: " & pvp & "€" & Moneda
			Dim texto_talla As String = IIf(IsNothing(grid_seleccion.Rows(j).Cells(2).Value), "", grid_seleccion.Rows(j).Cells(2).Value)
			Dim texto_color As String = IIf(IsNothing(grid_seleccion.Rows(j).Cells(3).Value), "", grid_seleccion.Rows(j).Cells(3).Value)

			If i Mod 2 = 0 Then ' Si es par
				' PaperSize.Width is in hundredths of an inch, so the right column starts at the
				' middle of the sheet.
				x = e.PageSettings.PaperSize.Width / 2
				y = separacion_y_derecha
			Else ' Etiqueta de la izquierda
				x = 0
				y = separacion_y_izquierda
			End If
			' A label that would run past the bottom of the page goes on the next page.
			If y + alto > e.PageBounds.Height Then Exit While
			' Top of this label, so its full height can be measured at the end.
			Dim arriba As Single = y

			' Each field is drawn only when its flag on etq is set, and y moves down by the
			' field's measured height.
			If (etq.Nombre) Then
				e.Graphics.DrawString(nombre_etiqueta, fuente_nombre, Brushes.Black, x, y)
				y += e.Graphics.MeasureString(nombre_etiqueta, fuente_nombre).Height
				If i Mod 2 = 0 Then
					separacion_y_derecha += e.Graphics.MeasureString(nombre_etiqueta, fuente_nombre).Height
				Else
					separacion_y_izquierda += e.Graphics.MeasureString(nombre_etiqueta, fuente_nombre).Height
				End If
			End If

			If (etq.Pvp) Then
				e.Graphics.DrawString(pvp, fuente_nombre, Brushes.Black, x, y)
				y += e.Graphics.MeasureString(pvp, fuente_nombre).Height
				If i Mod 2 = 0 Then
					separacion_y_derecha += e.Graphics.MeasureString(pvp, fuente_nombre).Height
				Else
					separacion_y_izquierda += e.Graphics.MeasureString(pvp, fuente_nombre).Height
				End If
			End If

			If (etq.Codigobarras) Then
				' For example, "123" is printed as "(0000123)".
				codigobarras = rellenar(codigobarras)
				codigobarras = "(" & codigobarras & ")"
				e.Graphics.DrawString(codigobarras, fuente_codigob, Brushes.Black, x, y)
				y += e.Graphics.MeasureString(codigobarras, fuente_codigob).Height
				If i Mod 2 = 0 Then
					separacion_y_derecha += e.Graphics.MeasureString(codigobarras, fuente_codigob).Height
				Else
					separacion_y_izquierda += e.Graphics.MeasureString(codigobarras, fuente_codigob).Height
				End If
			End If
			' The Talla flag draws the size text. When Color is also set, the colour text shares
			' this line, so the height is added only once, in the Color block.
			If (etq.Talla) Then
				e.Graphics.DrawString(texto_talla, fuente_nombre, Brushes.Black, x, y)
				If (Not etq.Color) Then
					y += e.Graphics.MeasureString(texto_talla, fuente_nombre).Height
					If i Mod 2 = 0 Then
						separacion_y_derecha += e.Graphics.MeasureString(texto_talla, fuente_nombre).Height
					Else
						separacion_y_izquierda += e.Graphics.MeasureString(texto_talla, fuente_nombre).Height
					End If
				End If
			End If
			If (etq.Color) Then
				' The colour text is placed after the measured width of the size text plus 5, so
				' both sit on one line.
				x += e.Graphics.MeasureString(texto_talla, fuente_nombre).Width
				e.Graphics.DrawString(texto_color, fuente_nombre, Brushes.Black, x + 5, y)
				y += e.Graphics.MeasureString(texto_talla, fuente_nombre).Height
				If i Mod 2 = 0 Then
					separacion_y_derecha += e.Graphics.MeasureString(texto_talla, fuente_nombre).Height
				Else
					separacion_y_izquierda += e.Graphics.MeasureString(texto_talla, fuente_nombre).Height
				End If
			End If
			' A blank line that separates this label from the next one in the same column.
			e.Graphics.DrawString(" ", fuente_nombre, Brushes.Black, x, y)
			y += e.Graphics.MeasureString(" ", fuente_nombre).Height
			If i Mod 2 = 0 Then
				separacion_y_derecha += e.Graphics.MeasureString(" ", fuente_nombre).Height
			Else
				separacion_y_izquierda += e.Graphics.MeasureString(" ", fuente_nombre).Height
			End If
			' Tallest label so far, used in the fit check for the next one. Because it starts at
			' 0, the first label on a page is drawn even if it overflows.
			alto = Math.Max(alto, y - arriba)
			x = 0
			i += 1
			paso += 1
		End While
		e.Graphics.DrawString(" ", fuente_nombre, Brushes.Black, 0, separacion_y_izquierda + 50)
		' While copies remain, PrintDocument raises PrintPage again, and the loop resumes at paso
		' with fresh column positions.
		e.HasMorePages = paso < total

	End Sub


	'Imprimir etiquetas con todos los datos menos nombre de etiqueta
	Private Sub ImprimirTodo(ByVal sender As Object, ByVal e As PrintPageEventArgs)
		' Centres each string horizontally on the x it is given.
		Dim centrar_format As New StringFormat()
		centrar_format.Alignment = StringAlignment.Center
		Dim j As Integer = 0
		' Text uses 10-point fonts and the code uses 24-point bold.
		Dim fuente_nombre As New Font("Times New Roman", 10, FontStyle.Regular)
		Dim fuente_nombre_bold As New Font("Times New Roman", 10, FontStyle.Bold)
		Dim fuente_talla As New Font("Times New Roman", 10, FontStyle.Regular)
		Dim fuente_talla_bold As New Font("Times New Roman", 10, FontStyle.Bold)
		Dim fuente_codigob As New Font("Times New Roman", 24, FontStyle.Regular)
		Dim fuente_codigob_bold As New Font("Times New Roman", 24, FontStyle.Bold)

		' One column: each label starts where the previous one ended, 5 from the top on a new
		' page.
		Dim y As Single = 5
		Dim x As Single = 0
		Dim i As Integer = 1

		Dim separacion_y_derecha As Single = 5
		Dim separacion_y_izquierda As Single = 5
		' Height of the tallest label drawn so far on this page.
		Dim alto As Single = 0
		While (paso < total)
			' A label that would run past the bottom of the page goes on the next page.
			If y + alto > e.PageBounds.Height Then Exit While
			' Top of this label, so its full height can be measured at the end.
			Dim arriba As Single = y
			Dim impresas As Integer = 0
			For c As Integer = 0 To grid_seleccion.Rows.Count - 1
				impresas += grid_seleccion.Rows(c).Cells(5).Value ' Obtenemos la suma de las etiquetas que vamos a imprimir
				If impresas > paso Then
					j = c
					Exit For
				End If
			Next
			Dim codigobarras As String = IIf(IsNothing(grid_seleccion.Rows(j).Cells(0).Value), "", grid_seleccion.Rows(j).Cells(0).Value)
			Dim nombre_etiqueta As String = IIf(IsNothing(grid_seleccion.Rows(j).Cells(1).Value), "", grid_seleccion.Rows(j).Cells(1).Value)
			' Cut to 35 characters, since here the name spans the whole printable width.
			If nombre_etiqueta.Length > 35 Then
				nombre_etiqueta = nombre_etiqueta.Substring(0, 35)
			End If
			Dim pvp As String = IIf(IsNothing(grid_seleccion.Rows(j).Cells(4).Value), "", grid_seleccion.Rows(j).Cells(4).Value)
			pvp = "PVP: " & pvp & "€" & Moneda
			Dim texto_talla As String = IIf(IsNothing(grid_seleccion.Rows(j).Cells(2).Value), "", grid_seleccion.Rows(j).Cells(2).Value)
			Dim texto_color As String = IIf(IsNothing(grid_seleccion.Rows(j).Cells(3).Value), "", grid_seleccion.Rows(j).Cells(3).Value)
			'CENTRADO ETIQUETA
			If etq.Nombre Then
				' PrintableArea is in hundredths of an inch, so this centres the name on the page.
				x = e.PageSettings.PrintableArea.Width / 2
				e.Graphics.DrawString(nombre_etiqueta, fuente_nombre, Brushes.Black, x, y, centrar_format)
				y += e.Graphics.MeasureString(nombre_etiqueta, fuente_nombre).Height
				x = 0
			End If

			If (etq.Pvp) Then
				x = e.PageSettings.PrintableArea.Width / 2
				' The price and the code are centred 30 units right of the page middle.
				e.Graphics.DrawString(pvp, fuente_nombre_bold, Brushes.Black, x + 30, y, centrar_format)
				y += e.Graphics.MeasureString(pvp, fuente_nombre_bold).Height
				x = 0
			End If

			If (etq.Codigobarras) Then
				codigobarras = rellenar(codigobarras)
				codigobarras = "(" & codigobarras & ")"
				x = e.PageSettings.PrintableArea.Width / 2
				e.Graphics.DrawString(codigobarras, fuente_codigob_bold, Brushes.Black, x + 30, y, centrar_format)
				y += e.Graphics.MeasureString(codigobarras, fuente_codigob_bold).Height
				x = 0
			End If
			If (etq.Talla) Then
				' Size is centred on the first quarter of the width and colour on the third
				' quarter, so they share one line.
				x = e.PageSettings.PrintableArea.Width / 4

				e.Graphics.DrawString(texto_talla, fuente_talla, Brushes.Black, x + 30, y, centrar_format)
				If Not etq.Color Then
					' The size line adds height only when the size or colour text is non-empty, so
					' empty cells leave no blank line. When Color is set, the height is added
					' once, in the Color block.
					If texto_talla.Length > 0 Or texto_color.Length > 0 Then
						y += e.Graphics.MeasureString(texto_talla, fuente_talla).Height
					End If
				End If
			End If
			If (etq.Color) Then
				x = e.PageSettings.PrintableArea.Width * 0.75
				' The colour is drawn in bold, centred on the third quarter of the width.
				e.Graphics.DrawString(texto_color, fuente_nombre_bold, Brushes.Black, x, y, centrar_format)
				If texto_talla.Length > 0 Or texto_color.Length > 0 Then
					' The line height comes from the size text in the size font, which is the same
					' 10-point size as the colour font.
					y += e.Graphics.MeasureString(texto_talla, fuente_talla).Height
				End If
			End If
			' A blank line that separates this label from the one below.
			e.Graphics.DrawString(" ", fuente_nombre, Brushes.Black, 0, y)
			y += e.Graphics.MeasureString(" ", fuente_nombre).Height
			alto = Math.Max(alto, y - arriba)
			x = 0
			i += 1
			paso += 1
		End While
		e.Graphics.DrawString(" ", fuente_nombre, Brushes.Black, 0, y + 60) 'Salto final
		' While copies remain another page is requested, and it starts again at the top.
		e.HasMorePages = paso < total
	End Sub

	''' <summary>
	''' Adds up the requested copies, sends the job to the printer named in etq, and then closes the
	''' form.
	''' </summary>
	Private Sub print(sender As Object, e As EventArgs)
		' Calcular el numero de etiquetas totales a imprimir
		Dim objetoPrint As New PrintDocument
		' Adds up the copies requested in column 5 over all selected rows.
		For Each fila As DataGridViewRow In grid_seleccion.Rows
			' An empty cell converts to 0; text that is not a number throws InvalidCastException.
			Dim impresas As Integer = fila.Cells(5).Value ' Obtenemos la suma de las etiquetas que vamos a imprimir
			total += impresas
		Next
		etiquetasimprimir = total

		Do While contador < etiquetasimprimir
			objetoPrint.PrinterSettings.PrinterName = etq.Impresora
			AddHandler objetoPrint.PrintPage, AddressOf ImprimirNombre
			objetoPrint.Print()
			_Instance = Nothing
			columna = 0
			Me.Close()
			' One Print sends every label, as ImprimirNombre moves paso past each one it draws.
			contador = paso
		Loop
	End Sub

	Private Sub grid_seleccion_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles grid_seleccion.CellContentClick

	End Sub

	Private Sub cancelar(sender As Object, e As EventArgs) Handles Label3.Click

	End Sub

	''' <summary>
	''' A click on the Borrar column of grid_seleccion_2 removes that single copy; header clicks
	''' carry row index -1 and are ignored.
	''' </summary>
	Private Sub Quitar_Fila(sender As Object, e As DataGridViewCellEventArgs) Handles grid_seleccion_2.CellClick

		If (e.RowIndex > -1) Then
			If e.ColumnIndex = grid_seleccion_2.Columns("Borrar").Index Then
				Quitar_Copia(e.RowIndex)
			End If
		End If
	End Sub

	''' <summary>
	''' A click on the Borrar2 column removes the product and all of its copies.
	''' </summary>
	Private Sub Quitar_Fila2(sender As Object, e As DataGridViewCellEventArgs) Handles grid_seleccion.CellClick
		If e.RowIndex > -1 Then
			If e.ColumnIndex = grid_seleccion.Columns("Borrar2").Index Then
				Quitar_Seleccion(e.RowIndex)
			End If
		End If
	End Sub

	' On the delete column the click that comes first has already removed the row.
	Private Sub Quitar_Fila3(sender As Object, e As DataGridViewCellEventArgs) Handles grid_seleccion.CellDoubleClick
		If e.RowIndex > -1 AndAlso e.ColumnIndex <> grid_seleccion.Columns("Borrar2").Index Then
			Quitar_Seleccion(e.RowIndex)
		End If
	End Sub

	' Removes a queued product and its copies, which follow in grid_seleccion_2 the copies of the rows above it.
	Private Sub Quitar_Seleccion(fila As Integer)
		' The first copy's index equals the sum of the quantities of the rows above. With
		' quantities 2, 3 and 1, removing row 1 gives 2, and index 2 is removed three times,
		' because each removal shifts the next copy into that index.
		Dim primera As Integer = 0
		For r As Integer = 0 To fila - 1
			' Val reads the leading number of the text, or 0 if there is none, and Int drops any
			' fraction.
			primera += Int(Val(grid_seleccion.Rows(r).Cells(5).Value))
		Next
		' The counter is Double because Val returns Double; a quantity of 0 removes no copies.
		For copia As Double = 1 To Val(grid_seleccion.Rows(fila).Cells(5).Value)
			grid_seleccion_2.Rows.RemoveAt(primera)
		Next
		' The product row is removed last, after its quantity has been read.
		grid_seleccion.Rows.RemoveAt(fila)
	End Sub

	Private Sub Quitar_Fila4(sender As Object, e As DataGridViewCellEventArgs) Handles grid_seleccion_2.CellContentDoubleClick
		' A double-click anywhere except Borrar also removes the copy.
		If e.RowIndex > -1 AndAlso e.ColumnIndex <> grid_seleccion_2.Columns("Borrar").Index Then
			Quitar_Copia(e.RowIndex)
		End If
	End Sub

	' Removes one copy and takes it off the quantity of the queued product it belongs to; the product goes with its last copy.
	Private Sub Quitar_Copia(copia As Integer)
		' Finds the product that owns the copy, where hasta is the end of the current row's run of
		' copies. With quantities 2 and 3, copy 3 passes row 0 (hasta 2) and stops at row 1 (hasta
		' 5); copy 1 stops at row 0.
		Dim fila As Integer = 0
		Dim hasta As Integer = Int(Val(grid_seleccion.Rows(0).Cells(5).Value))
		While hasta <= copia
			fila += 1
			hasta += Int(Val(grid_seleccion.Rows(fila).Cells(5).Value))
		End While
		grid_seleccion_2.Rows.RemoveAt(copia)
		' The quantity is one lower, so the running sums still match grid_seleccion_2.
		grid_seleccion.Rows(fila).Cells(5).Value = Int(Val(grid_seleccion.Rows(fila).Cells(5).Value)) - 1
		' Once no copies remain, the product row is removed too.
		If grid_seleccion.Rows(fila).Cells(5).Value = 0 Then grid_seleccion.Rows.RemoveAt(fila)
	End Sub
End Class
