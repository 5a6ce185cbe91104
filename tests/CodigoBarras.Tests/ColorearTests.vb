''' <summary>
''' Checks Colorear and Idiomas on forms built here, each test on its own temporary database from
''' BaseDatos.Crear. Formulario gives the colour and logo tests a form named frm_prueba holding a
''' white Panel1, and each Colorear gets a path ending in that form's name. A colores row with code
''' 1 must repaint the panel, and no row must leave it white; only an active Idioma row may replace
''' a label's text; a registrador row must set the logo file of every PbLogo, top-level or nested.
''' </summary>
Public Class ColorearTests
    Private Shared Function Formulario() As Form
        Dim form As New Form With {.Name = "frm_prueba"}
        form.Controls.Add(New Panel With {.Name = "Panel1", .BackColor = Color.White, .Tag = ""})
        Return form
    End Function

    <Fact>
    Public Sub ColoreaConLaFilaDeColores()
        ' The colour text holds three components, 40, 80 and 120, joined by this single character,
        ' and the assertion below expects exactly Color.FromArgb(40, 80, 120).
        Dim sep As String = CStr(Chr(227))
        Dim conexion As Object = BaseDatos.Crear("INSERT INTO colores (codigo, color) VALUES (1, '40" & sep & "80" & sep & "120')")
        Dim form As Form = Formulario()
        Call New Colorear(conexion, "HD", "PRO", "CodigoBarras\CodigoBarras.frm_prueba").ColorearFormulario(form)
        ' ToArgb compares only the packed value, so a named colour and an equal FromArgb colour
        ' count as the same.
        Assert.Equal(Color.FromArgb(40, 80, 120).ToArgb(), form.Controls("Panel1").BackColor.ToArgb())
    End Sub

    <Fact>
    Public Sub SinFilaDeColoresDejaLosColores()
        Dim form As Form = Formulario()
        Call New Colorear(BaseDatos.Crear(), "HD", "PRO", "CodigoBarras\CodigoBarras.frm_prueba").ColorearFormulario(form)
        Assert.Equal(Color.White.ToArgb(), form.Controls("Panel1").BackColor.ToArgb())
    End Sub

    <Fact>
    Public Sub TraduceSoloConFilaActiva()
        Dim form As New Form
        form.Controls.Add(New Label With {.Name = "L1", .Text = "Hola"})
        form.Controls.Add(New Label With {.Name = "L2", .Text = "Adios"})
        ' Only the first row is marked TRUE, so L1 changes while L2 keeps "Adios".
        Dim conexion As Object = BaseDatos.Crear("INSERT INTO Idioma VALUES ('Hola','Hello',TRUE)", "INSERT INTO Idioma VALUES ('Adios','Bye',FALSE)")
        Call New Idiomas().TraducirFormulario(conexion, form)
        Assert.Equal("Hello", form.Controls("L1").Text)
        Assert.Equal("Adios", form.Controls("L2").Text)
    End Sub

    ' A picture box named PbLogo, on the form or inside a panel, loads the registrador's logo1 from
    ' BD_SIGIN beside the program.
    <Fact>
    Public Sub CargaElLogoDelRegistrador()
        Dim carpeta As String = Application.StartupPath & "\BD_SIGIN"
        Dim archivo As String = carpeta & "\logo_prueba.png"
        ' Noted before the folder is created, so the Finally block removes it only when this test
        ' made it.
        Dim creada As Boolean = Not IO.Directory.Exists(carpeta)
        IO.Directory.CreateDirectory(carpeta)
        Using imagen As New Bitmap(4, 4), datos As New IO.MemoryStream
            imagen.Save(datos, Imaging.ImageFormat.Png)
            IO.File.WriteAllBytes(archivo, datos.ToArray())
        End Using
        Try
            Dim form As Form = Formulario()
            Dim arriba As New PictureBox With {.Name = "PbLogo", .Tag = ""}
            Dim dentro As New PictureBox With {.Name = "PbLogo", .Tag = ""}
            form.Controls.Add(arriba)
            form.Controls("Panel1").Controls.Add(dentro)
            Dim conexion As Object = BaseDatos.Crear("INSERT INTO registrador VALUES ('logo_prueba.png', NULL)")
            Call New Colorear(conexion, "HD", "PRO", "CodigoBarras\CodigoBarras.frm_prueba").ColorearFormulario(form)
            ' The file that each logo loads (GDI+ under Mono does not map the "\" path, so the image itself is not checked).
            Assert.Equal(archivo, arriba.ImageLocation)
            Assert.Equal(archivo, dentro.ImageLocation)
        Finally
            IO.File.Delete(archivo)
            If creada Then IO.Directory.Delete(carpeta)
        End Try
    End Sub
End Class
