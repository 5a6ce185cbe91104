Imports System.Drawing.Printing

' The print pages of the print labels window. Each page handler is attached to a PrintDocument as
' Button1_Click attaches it, and printed into a preview in place of the printer.
Public Class ImprimirPaginasTests
    Private Shared ReadOnly Campos As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance

    ' A name cell of grid_seleccion_2 that notes the row of each read: the handlers read the name of
    ' every label they place, so the notes of one page are the labels on it.
    Private Class CeldaLeida
        Inherits DataGridViewTextBoxCell
        Public Shared Lecturas As New List(Of Integer)
        Protected Overrides Function GetValue(rowIndex As Integer) As Object
            Lecturas.Add(rowIndex)
            Return MyBase.GetValue(rowIndex)
        End Function
    End Class

    Private Class Pagina
        Public Imagen As Bitmap
        Public Filas As New List(Of Integer)
    End Class

    Private Shared Function Campo(form As frm_imprimiretiquetas, nombre As String) As Object
        Return GetType(frm_imprimiretiquetas).GetField(nombre, Campos).GetValue(form)
    End Function

    Private Shared Sub Poner(form As frm_imprimiretiquetas, nombre As String, valor As Object)
        GetType(frm_imprimiretiquetas).GetField(nombre, Campos).SetValue(form, valor)
    End Sub

    Private Shared Function Abrir() As frm_imprimiretiquetas
        Dim form = ImprimirEtiquetasTests.Abrir()
        ' The handlers read the quantity column by a hidden name, an empty one here.
        form.cantidad_sel.Name = ""
        form.grid_seleccion_2.Columns(1).CellTemplate = New CeldaLeida
        Return form
    End Function

    Private Shared Sub Cerrar(form As frm_imprimiretiquetas)
        If Not form.IsDisposed Then form.bt_salir_imprimir.PerformClick()
    End Sub

    ' The chosen label: name and price on or off, a top margin in mm, A4 paper, printer "PDF". Its
    ' stored row cannot be read here (its columns have hidden names), so it is put in place as
    ' SELECCIONARETIQUETA would.
    Private Shared Sub Plantilla(form As frm_imprimiretiquetas, columnas As Integer, filas As Integer, pvp As Boolean, Optional margenSuperior As Integer = 0)
        Dim etq As New frm_imprimiretiquetas.Etiqueta("1", "Prueba", True, False, False, False, False, False, False, False, False,
                                                     pvp, False, False, True, False, False, 0, 0, 0, 0, 0, 0,
                                                     filas, columnas, 0, 0, 297, 210, "PDF", Today)
        etq.C = margenSuperior
        Poner(form, "ETQ", etq)
    End Sub

    ' Queues copies of a product as a click on its row and the quantity's confirm do.
    Private Shared Sub Encolar(form As frm_imprimiretiquetas, copias As Integer, codigo As Object, nombre As Object, precio As Object)
        Dim fila As Integer = form.grid_productos.Rows.Add(codigo, nombre, "", "", precio, 1)
        Poner(form, "indiceFila", fila)
        Poner(form, "cantidadetiquetas", CStr(copias))
        form.cargaretiquetasseleccionada()
    End Sub

    Private Shared Function Imprimir(form As frm_imprimiretiquetas, manejador As String) As List(Of Pagina)
        Dim paginas As New List(Of Pagina)
        Dim documento As New PrintDocument
        documento.PrinterSettings.PrinterName = "PDF"
        Dim vista As New PreviewPrintController
        documento.PrintController = vista
        AddHandler documento.PrintPage, Sub(s, e)
                                            paginas.Add(New Pagina)
                                            CeldaLeida.Lecturas = paginas.Last().Filas
                                        End Sub
        AddHandler documento.PrintPage, CType([Delegate].CreateDelegate(GetType(PrintPageEventHandler), form, GetType(frm_imprimiretiquetas).GetMethod(manejador, Campos)), PrintPageEventHandler)
        Try
            documento.Print()
        Finally
            CeldaLeida.Lecturas = New List(Of Integer)
        End Try
        Dim imagenes = vista.GetPreviewPageInfo()
        For p As Integer = 0 To paginas.Count - 1
            paginas(p).Imagen = CType(imagenes(p).Image, Bitmap)
        Next
        Return paginas
    End Function

    ' The first pixel row with ink.
    Private Shared Function PrimeraLinea(imagen As Bitmap) As Integer
        For y As Integer = 0 To imagen.Height - 1
            For x As Integer = 0 To imagen.Width - 1
                Dim c As Color = imagen.GetPixel(x, y)
                If c.A > 0 AndAlso c.R < 128 Then Return y
            Next
        Next
        Return -1
    End Function

    ' A sheet of columnas x filas slots, started at slot 4: the first page takes all it holds and
    ' the second page the ten labels left, with the price row printed or not.
    <Theory>
    <InlineData("ImprimirEtiquetas5x12", 5, 12, True)>
    <InlineData("ImprimirEtiquetas5x12", 5, 12, False)>
    <InlineData("PrintPageHandlerformato", 4, 12, True)>
    <InlineData("PrintPageHandlerformato", 4, 12, False)>
    Public Sub LaHojaSiguienteLlevaLasEtiquetasQueQuedan(manejador As String, columnas As Integer, filas As Integer, pvp As Boolean)
        Dim form = Abrir()
        Try
            Dim enLaPrimera As Integer = columnas * filas - 3
            Plantilla(form, columnas, filas, pvp)
            form.txt_empezar.Text = "4"
            Encolar(form, enLaPrimera + 10 - 1, "8400099", "Gorra", "4.5")
            Encolar(form, 1, "8400077", "Bolso", "20")
            Dim paginas = Imprimir(form, manejador)
            Assert.Equal({Enumerable.Range(0, enLaPrimera).ToArray(), Enumerable.Range(enLaPrimera, 10).ToArray()},
                         paginas.Select(Function(p) p.Filas.Distinct().ToArray()).ToArray())
        Finally
            Cerrar(form)
        End Try
    End Sub

    ' A top margin of 20 mm moves the first row down by 20 x 3.78 drawing units.
    <Theory>
    <InlineData("ImprimirEtiquetas5x12", 5, 12)>
    <InlineData("PrintPageHandlerformato", 4, 12)>
    Public Sub ElMargenSuperiorBajaLaPrimeraFila(manejador As String, columnas As Integer, filas As Integer)
        Dim arriba As New List(Of Integer)
        For Each margen In {0, 20}
            Dim form = Abrir()
            Try
                Plantilla(form, columnas, filas, True, margen)
                form.txt_empezar.Text = "1"
                Encolar(form, 3, "8400099", "Gorra", "4.5")
                arriba.Add(PrimeraLinea(Imprimir(form, manejador).Single().Imagen))
            Finally
                Cerrar(form)
            End Try
        Next
        Assert.InRange(arriba(1) - arriba(0), 75, 77)
    End Sub

    ' An article whose name cell is empty prints with a blank name.
    <Theory>
    <InlineData("ImprimirEtiquetas5x12", 5, 12)>
    <InlineData("PrintPageHandlerformato", 4, 12)>
    Public Sub UnNombreVacioSeImprimeEnBlanco(manejador As String, columnas As Integer, filas As Integer)
        Dim form = Abrir()
        Try
            Plantilla(form, columnas, filas, True)
            form.txt_empezar.Text = "1"
            Encolar(form, 2, "8400099", Nothing, "4.5")
            Assert.Equal({0, 1}, Imprimir(form, manejador).Single().Filas.Distinct())
        Finally
            Cerrar(form)
        End Try
    End Sub

    ' The 4x11 sheet for the report preview: an empty name is a blank text and an empty price a 0.
    <Theory>
    <InlineData(Nothing, "4.5", "", 4.5)>
    <InlineData("Gorra", Nothing, "Gorra", 0)>
    <InlineData("Gorra", "", "Gorra", 0)>
    Public Sub LaHojaDelInformeAceptaNombreYPrecioVacios(nombre As String, precio As String, texto As String, numero As Double)
        Dim form = Abrir()
        Try
            Plantilla(form, 4, 11, True)
            Encolar(form, 1, "8400099", nombre, precio)
            form.ImprimirEtiquetasConFormato(1)
            Dim vista = Application.OpenForms.OfType(Of frmGrafico)().Single()
            Try
                Assert.Equal(texto, vista.tabla.Single().Textos(1))
                Assert.Equal(numero, vista.tabla.Single().Numeros(1))
            Finally
                vista.Close()
            End Try
        Finally
            For Each vista In Application.OpenForms.OfType(Of frmGrafico)().ToList()
                vista.Close()
            Next
            Cerrar(form)
        End Try
    End Sub

    ' The one- and two-column layouts go on to a new page when the page is full, until every label
    ' is printed.
    <Theory>
    <InlineData("ImprimirNombre", 2)>
    <InlineData("ImprimirTodo", 1)>
    Public Sub LasEtiquetasQueNoCabenPasanALaPaginaSiguiente(manejador As String, columnas As Integer)
        Dim form = Abrir()
        Try
            Plantilla(form, columnas, 1, True)
            Encolar(form, 60, "8400099", "Gorra", "4.5")
            ' Button1_Click sets the total of labels before it prints.
            Poner(form, "total", 60)
            Dim paginas = Imprimir(form, manejador)
            Assert.True(paginas.Count > 1, "una sola página")
            Assert.Equal(60, Campo(form, "paso"))
            Dim alto As Integer = paginas(0).Imagen.Height
            ' Nothing is cut at the bottom edge of a full page.
            For y As Integer = alto - 3 To alto - 1
                For x As Integer = 0 To paginas(0).Imagen.Width - 1
                    Assert.True(paginas(0).Imagen.GetPixel(x, y).R >= 128 OrElse paginas(0).Imagen.GetPixel(x, y).A = 0)
                Next
            Next
        Finally
            Cerrar(form)
        End Try
    End Sub

    ' print sends the selection once: each label once, in one job.
    <Fact>
    Public Sub ImprimirSeleccionSacaCadaEtiquetaUnaVez()
        Dim form = Abrir()
        Try
            Plantilla(form, 2, 1, True)
            Encolar(form, 2, "8400099", "Gorra", "4.5")
            Encolar(form, 1, "8400077", "Bolso", "20")
            GetType(frm_imprimiretiquetas).GetMethod("print", Campos).Invoke(form, {Nothing, EventArgs.Empty})
            Assert.Equal(3, Campo(form, "paso"))
            Assert.True(form.IsDisposed)
        Finally
            Cerrar(form)
        End Try
    End Sub

    ' A cut sequence of one code sends that code to the printer.
    <Fact>
    Public Sub CortarTicketEnviaElCodigoDeCorte()
        Dim carpeta As String = IO.Path.Combine(IO.Path.GetTempPath(), "cb_lp_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(carpeta)
        Dim salida As String = IO.Path.Combine(carpeta, "salida")
        ' An lp of its own takes the raw text in place of CUPS.
        IO.File.WriteAllText(IO.Path.Combine(carpeta, "lp"), "#!/bin/sh" & vbLf & "cat > '" & salida & "'" & vbLf)
        Process.Start("chmod", "+x " & IO.Path.Combine(carpeta, "lp")).WaitForExit()
        Dim ruta As String = Environment.GetEnvironmentVariable("PATH")
        Dim form = Abrir()
        Try
            Environment.SetEnvironmentVariable("PATH", carpeta & ":" & ruta)
            form.CortarTicket("PDF", "27", "")
            Assert.Equal(Of Byte)(27, IO.File.ReadAllBytes(salida)(0))
        Finally
            Environment.SetEnvironmentVariable("PATH", ruta)
            Cerrar(form)
            IO.Directory.Delete(carpeta, True)
        End Try
    End Sub
End Class
