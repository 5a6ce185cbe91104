Partial Class frmArbol
    Inherits System.Windows.Forms.Form

    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents cmd_Salir As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents fr_SeparacionH1 As System.Windows.Forms.Panel
    Friend WithEvents ImagenTitulo As System.Windows.Forms.Button
    Friend WithEvents lblTitulo As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents lblPregunta As System.Windows.Forms.Label
    Friend WithEvents txtRespuestaTexto As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents trvEnlaces As System.Windows.Forms.TreeView
    Friend WithEvents cmdBuscar As System.Windows.Forms.Button
    Friend WithEvents txtBuscar As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtRespuestaCliente As System.Windows.Forms.TextBox
    Friend WithEvents lblNoEncontrado As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents LocucionVozMiniTexto1 As LocucionVoz.LocucionVozMiniTexto
    Friend WithEvents pgBuscar As System.Windows.Forms.ProgressBar
    Friend WithEvents tmrBarra As System.Windows.Forms.Timer
    Friend WithEvents tmrLectura As System.Windows.Forms.Timer
    Friend WithEvents LocucionVozTextoLectura As LocucionVoz.LocucionVozTexto
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents tmrResalto As System.Windows.Forms.Timer
    Friend WithEvents lblNumVelocidad As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents TrackBar1 As TrackBar
    Friend WithEvents PanelTeclado As Panel
    Friend WithEvents Button24 As Button
    Friend WithEvents Button25 As Button
    Friend WithEvents Button26 As Button
    Friend WithEvents Button27 As Button
    Friend WithEvents Button28 As Button
    Friend WithEvents Button32 As Button
    Friend WithEvents Button33 As Button
    Friend WithEvents Button11 As Button
    Friend WithEvents Button13 As Button
    Friend WithEvents Button10 As Button
    Friend WithEvents Button14 As Button
    Friend WithEvents Button9 As Button
    Friend WithEvents Button15 As Button
    Friend WithEvents Button16 As Button
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ImagenTitulo = New System.Windows.Forms.Button()
        Me.lblTitulo = New System.Windows.Forms.Label()
        Me.cmd_Salir = New System.Windows.Forms.Button()
        Me.fr_SeparacionH1 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtBuscar = New System.Windows.Forms.TextBox()
        Me.LocucionVozMiniTexto1 = New LocucionVoz.LocucionVozMiniTexto()
        Me.cmdBuscar = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnMostrarTeclado = New System.Windows.Forms.Button()
        Me.pgBuscar = New System.Windows.Forms.ProgressBar()
        Me.lblNoEncontrado = New System.Windows.Forms.Label()
        Me.trvEnlaces = New System.Windows.Forms.TreeView()
        Me.PanelTeclado = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.lblPregunta = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TrackBar1 = New System.Windows.Forms.TrackBar()
        Me.lblNumVelocidad = New System.Windows.Forms.Label()
        Me.LocucionVozTextoLectura = New LocucionVoz.LocucionVozTexto()
        Me.txtRespuestaTexto = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtRespuestaCliente = New System.Windows.Forms.TextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.tmrBarra = New System.Windows.Forms.Timer(Me.components)
        Me.tmrLectura = New System.Windows.Forms.Timer(Me.components)
        Me.tmrResalto = New System.Windows.Forms.Timer(Me.components)
        Me.Button7 = New Button() : Me.Button8 = New Button() : Me.Button9 = New Button() : Me.Button10 = New Button()
        Me.Button11 = New Button() : Me.Button12 = New Button() : Me.Button13 = New Button() : Me.Button14 = New Button()
        Me.Button15 = New Button() : Me.Button16 = New Button() : Me.Button17 = New Button() : Me.Button19 = New Button()
        Me.Button20 = New Button() : Me.Button21 = New Button() : Me.Button22 = New Button() : Me.Button23 = New Button()
        Me.Button24 = New Button() : Me.Button25 = New Button() : Me.Button26 = New Button() : Me.Button27 = New Button()
        Me.Button28 = New Button() : Me.Button29 = New Button() : Me.Button30 = New Button() : Me.Button31 = New Button()
        Me.Button32 = New Button() : Me.Button33 = New Button() : Me.Button34 = New Button() : Me.Button35 = New Button()
        Me.Button36 = New Button() : Me.Button37 = New Button()
        Me.SuspendLayout()
        '
        'Panel2: barra de título
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1000, 60)
        Me.Panel2.Controls.AddRange(New Control() {Me.ImagenTitulo, Me.lblTitulo, Me.cmd_Salir})
        Me.ImagenTitulo.Location = New System.Drawing.Point(5, 5)
        Me.ImagenTitulo.Name = "ImagenTitulo"
        Me.ImagenTitulo.Size = New System.Drawing.Size(50, 50)
        Me.lblTitulo.Font = New System.Drawing.Font("Arial", 16.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitulo.Location = New System.Drawing.Point(65, 15)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(600, 30)
        Me.lblTitulo.Text = "MANUAL DE USUARIO"
        Me.cmd_Salir.Location = New System.Drawing.Point(880, 5)
        Me.cmd_Salir.Name = "cmd_Salir"
        Me.cmd_Salir.Size = New System.Drawing.Size(110, 50)
        Me.cmd_Salir.Text = "Salir"
        Me.fr_SeparacionH1.Dock = System.Windows.Forms.DockStyle.Top
        Me.fr_SeparacionH1.Name = "fr_SeparacionH1"
        Me.fr_SeparacionH1.Size = New System.Drawing.Size(1000, 3)
        '
        'Panel1: búsqueda, árbol y teclado a la izquierda; respuesta a la derecha
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Controls.AddRange(New Control() {Me.Label3, Me.Label1, Me.txtBuscar, Me.LocucionVozMiniTexto1, Me.cmdBuscar, Me.Button1, Me.btnMostrarTeclado, Me.pgBuscar, Me.lblNoEncontrado, Me.PanelTeclado, Me.trvEnlaces, Me.Panel3, Me.Button5, Me.Button6, Me.Button18})
        Me.Label3.Location = New System.Drawing.Point(10, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(960, 20)
        Me.Label3.Text = "Escriba lo que busca o elija un tema del árbol para ver su respuesta."
        Me.Label1.Location = New System.Drawing.Point(10, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 20)
        Me.Label1.Text = "Buscar:"
        Me.txtBuscar.Location = New System.Drawing.Point(70, 30)
        Me.txtBuscar.Name = "txtBuscar"
        Me.txtBuscar.Size = New System.Drawing.Size(300, 22)
        Me.LocucionVozMiniTexto1.Name = "LocucionVozMiniTexto1"
        Me.LocucionVozMiniTexto1.Size = New System.Drawing.Size(22, 22)
        Me.cmdBuscar.Location = New System.Drawing.Point(410, 27)
        Me.cmdBuscar.Name = "cmdBuscar"
        Me.cmdBuscar.Size = New System.Drawing.Size(90, 28)
        Me.cmdBuscar.Text = "Buscar"
        Me.Button1.Location = New System.Drawing.Point(505, 27)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(90, 28)
        Me.Button1.Text = "Borrar"
        Me.btnMostrarTeclado.Location = New System.Drawing.Point(600, 27)
        Me.btnMostrarTeclado.Name = "btnMostrarTeclado"
        Me.btnMostrarTeclado.Size = New System.Drawing.Size(130, 28)
        Me.btnMostrarTeclado.Text = "Teclado"
        Me.pgBuscar.Location = New System.Drawing.Point(70, 56)
        Me.pgBuscar.Name = "pgBuscar"
        Me.pgBuscar.Size = New System.Drawing.Size(300, 8)
        Me.pgBuscar.Visible = False
        Me.lblNoEncontrado.Location = New System.Drawing.Point(10, 66)
        Me.lblNoEncontrado.Name = "lblNoEncontrado"
        Me.lblNoEncontrado.Size = New System.Drawing.Size(400, 36)
        Me.lblNoEncontrado.Visible = False
        Me.trvEnlaces.Location = New System.Drawing.Point(10, 105)
        Me.trvEnlaces.Name = "trvEnlaces"
        Me.trvEnlaces.Size = New System.Drawing.Size(400, 460)
        Me.PanelTeclado.Location = New System.Drawing.Point(10, 105)
        Me.PanelTeclado.Name = "PanelTeclado"
        Me.PanelTeclado.Size = New System.Drawing.Size(400, 170)
        Me.PanelTeclado.Visible = False
        Dim teclas() As Button = {Me.Button24, Me.Button25, Me.Button26, Me.Button27, Me.Button28, Me.Button32, Me.Button33, Me.Button11, Me.Button13, Me.Button10, Me.Button14, Me.Button9, Me.Button15, Me.Button16, Me.Button17, Me.Button21, Me.Button22, Me.Button34, Me.Button35, Me.Button36, Me.Button23, Me.Button29, Me.Button30, Me.Button31, Me.Button12, Me.Button8, Me.Button7, Me.Button19, Me.Button20, Me.Button37}
        Dim letras() As String = {"Q", "W", "E", "R", "T", "Y", "U", "I", "O", "P", "A", "S", "D", "F", "G", "H", "J", "K", "L", "Ñ", "Z", "X", "C", "V", "B", "N", "M", "®", "£", "ç"}
        Dim rotulos() As String = {"Borrar", "Espacio", "Buscar"}
        For i As Integer = 0 To teclas.Length - 1
            teclas(i).Tag = letras(i)
            teclas(i).Text = If(i < 27, letras(i), rotulos(i - 27))
            teclas(i).Location = If(i < 27, New System.Drawing.Point(5 + (i Mod 10) * 39, 5 + (i \ 10) * 40), New System.Drawing.Point(5 + (i - 27) * 130, 125))
            teclas(i).Size = If(i < 27, New System.Drawing.Size(37, 37), New System.Drawing.Size(125, 37))
            Me.PanelTeclado.Controls.Add(teclas(i))
        Next
        '
        'Panel3: la pregunta elegida, su lectura y su respuesta
        '
        Me.Panel3.Location = New System.Drawing.Point(420, 66)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(570, 499)
        Me.Panel3.Controls.AddRange(New Control() {Me.lblPregunta, Me.Label2, Me.TrackBar1, Me.lblNumVelocidad, Me.LocucionVozTextoLectura, Me.txtRespuestaTexto, Me.Label14, Me.txtRespuestaCliente, Me.Button2, Me.Button3, Me.Button4})
        Me.lblPregunta.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblPregunta.Location = New System.Drawing.Point(5, 5)
        Me.lblPregunta.Name = "lblPregunta"
        Me.lblPregunta.Size = New System.Drawing.Size(560, 40)
        Me.Label2.Location = New System.Drawing.Point(5, 55)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 20)
        Me.Label2.Text = "Velocidad lectura:"
        Me.TrackBar1.Location = New System.Drawing.Point(125, 48)
        Me.TrackBar1.Minimum = 1
        Me.TrackBar1.Maximum = 200
        Me.TrackBar1.Value = 50
        Me.TrackBar1.TickFrequency = 10
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.Size = New System.Drawing.Size(200, 40)
        Me.lblNumVelocidad.Location = New System.Drawing.Point(330, 55)
        Me.lblNumVelocidad.Name = "lblNumVelocidad"
        Me.lblNumVelocidad.Size = New System.Drawing.Size(40, 20)
        Me.lblNumVelocidad.Text = "50"
        Me.LocucionVozTextoLectura.Name = "LocucionVozTextoLectura"
        Me.LocucionVozTextoLectura.Size = New System.Drawing.Size(22, 22)
        Me.txtRespuestaTexto.Location = New System.Drawing.Point(5, 120)
        Me.txtRespuestaTexto.Multiline = True
        Me.txtRespuestaTexto.ReadOnly = True
        Me.txtRespuestaTexto.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtRespuestaTexto.Name = "txtRespuestaTexto"
        Me.txtRespuestaTexto.Size = New System.Drawing.Size(560, 200)
        Me.Label14.Location = New System.Drawing.Point(5, 330)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(200, 20)
        Me.Label14.Text = "Respuesta:"
        Me.txtRespuestaCliente.Location = New System.Drawing.Point(5, 352)
        Me.txtRespuestaCliente.Multiline = True
        Me.txtRespuestaCliente.ReadOnly = True
        Me.txtRespuestaCliente.Name = "txtRespuestaCliente"
        Me.txtRespuestaCliente.Size = New System.Drawing.Size(560, 90)
        Me.Button2.Location = New System.Drawing.Point(5, 450)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(180, 40)
        Me.Button2.Text = "Abrir en el navegador"
        Me.Button3.Location = New System.Drawing.Point(195, 450)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(120, 40)
        Me.Button3.Text = "Ayuda"
        Me.Button4.Location = New System.Drawing.Point(325, 450)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(40, 40)
        Me.Button5.Location = New System.Drawing.Point(10, 575)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(200, 40)
        Me.Button5.Text = "Web del proveedor"
        Me.Button6.Location = New System.Drawing.Point(220, 575)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(200, 40)
        Me.Button6.Text = "Manuales"
        Me.Button18.Location = New System.Drawing.Point(430, 575)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(200, 40)
        Me.Button18.Text = "Aprendizaje"
        Me.tmrBarra.Interval = 100
        Me.tmrLectura.Interval = 50
        Me.tmrResalto.Interval = 500
        '
        'frmArbol
        '
        Me.ClientSize = New System.Drawing.Size(1000, 690)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.fr_SeparacionH1)
        Me.Controls.Add(Me.Panel2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmArbol"
        Me.Text = "Manual de usuario"
        Me.ResumeLayout(False)
    End Sub

End Class
