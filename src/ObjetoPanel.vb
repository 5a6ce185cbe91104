''' <summary>
''' A composite control that shows either a button or a picture over the same area, with a label for
''' a caption, and exposes the inner controls' looks through forwarding properties. The constructor
''' overlays the button on the picture box. MostrarBoton and MostrarImagen keep exactly one of the
''' two visible, and they fall back to the button whenever no image is loaded. VisibleLabel resizes
''' both to fill the height the label frees or uses. A click on either inner control raises
''' ClickBoton, and mouse movement over the button raises MouseMouveBoton. Both events pass the
''' panel along so handlers can read Valor.
''' </summary>
Public Class ObjetoPanel
    ''' <summary>
    ''' Backing field for Valor, a caller-supplied payload that the panel itself never reads.
    ''' </summary>
    Dim varValor As Object = Nothing
    Public Sub New()
        InitializeComponent()
        ' The button is placed at the top-left and sized to the picture box as it is at
        ' construction, so the two overlap and only visibility decides which one shows.
        cmdBoton.Top = 0
        cmdBoton.Left = 0
        cmdBoton.Height = picImagen.Height
        cmdBoton.Width = picImagen.Width
        ' Tags start as empty strings rather than Nothing.
        cmdBoton.Tag = ""
        lblTexto.Tag = ""
        picImagen.Tag = ""
    End Sub
#Region "Propiedades"
    Public Property Valor As Object
        Get
            Valor = varValor
        End Get
        Set(ByVal value As Object)
            varValor = value
        End Set
    End Property

    Public Property MostrarBoton As Boolean
        Get
            MostrarBoton = cmdBoton.Visible
        End Get
        Set(ByVal value As Boolean)
            ' Without an image the requested value is ignored and the button is forced visible.
            ' The rule is checked only here, so set ImagenPictureBox before this flag.
            If picImagen.Image Is Nothing Then
                cmdBoton.Visible = True
                picImagen.Visible = False
            Else
                ' The button and the picture are always opposite, so exactly one shows.
                cmdBoton.Visible = value
                picImagen.Visible = Not value
            End If
        End Set
    End Property
    Public Property MostrarImagen As Boolean
        Get
            MostrarImagen = picImagen.Visible
        End Get
        Set(ByVal value As Boolean)
            ' The same rule mirrored: MostrarImagen = True with no image still leaves the button
            ' showing, and the getter then returns False.
            If picImagen.Image Is Nothing Then
                cmdBoton.Visible = True
                picImagen.Visible = False
            Else
                cmdBoton.Visible = Not value
                picImagen.Visible = value
            End If
        End Set
    End Property
    Public Property ImagenPictureBox As Image
        Get
            ImagenPictureBox = picImagen.Image
        End Get
        Set(ByVal value As Image)
            ' Assigning an image does not change which control is visible. Set MostrarImagen or
            ' MostrarBoton afterwards.
            picImagen.Image = value
        End Set
    End Property
    Public Property ColorPictureBox As Color
        Get
            ColorPictureBox = picImagen.BackColor
        End Get
        Set(ByVal value As Color)
            picImagen.BackColor = value
        End Set
    End Property
    Public Property ImagenBoton As Image
        Get
            ImagenBoton = cmdBoton.Image
        End Get
        Set(ByVal value As Image)
            cmdBoton.Image = value
        End Set
    End Property
    Public Property ColorBoton As Color
        Get
            ColorBoton = cmdBoton.BackColor
        End Get
        Set(ByVal value As Color)
            cmdBoton.BackColor = value
        End Set
    End Property
    Public Property ColorMarcoBoton As Color
        Get
            ColorMarcoBoton = cmdBoton.FlatAppearance.BorderColor
        End Get
        Set(ByVal value As Color)
            cmdBoton.FlatAppearance.BorderColor = value
        End Set
    End Property
    Public Property TextoBoton As String
        Get
            TextoBoton = cmdBoton.Text
        End Get
        Set(ByVal value As String)
            cmdBoton.Text = value
        End Set
    End Property
    Public Property FuenteTextoBoton As Font
        Get
            FuenteTextoBoton = cmdBoton.Font
        End Get
        Set(ByVal value As Font)
            cmdBoton.Font = value
        End Set
    End Property
    Public Property ColorLetraBoton As Color
        Get
            ColorLetraBoton = cmdBoton.ForeColor
        End Get
        Set(ByVal value As Color)
            cmdBoton.ForeColor = value
        End Set
    End Property
    Public Property ModoTamañoImagenPictureBox As PictureBoxSizeMode
        Get
            ModoTamañoImagenPictureBox = picImagen.SizeMode
        End Get
        Set(ByVal value As PictureBoxSizeMode)
            picImagen.SizeMode = value
        End Set
    End Property
    Public Property FuenteLabel As Font
        Get
            FuenteLabel = lblTexto.Font
        End Get
        Set(ByVal value As Font)
            lblTexto.Font = value
        End Set
    End Property
    Public Property TextoLabel As String
        Get
            TextoLabel = lblTexto.Text
        End Get
        Set(ByVal value As String)
            lblTexto.Text = value
        End Set
    End Property
    Public Property ColorLetraLabel As Color
        Get
            ColorLetraLabel = lblTexto.ForeColor
        End Get
        Set(ByVal value As Color)
            lblTexto.ForeColor = value
        End Set
    End Property
    Public Property ColorFondoLabel As Color
        Get
            ColorFondoLabel = lblTexto.BackColor
        End Get
        Set(ByVal value As Color)
            lblTexto.BackColor = value
        End Set
    End Property
    Public Property AlineacionTextoLabel As ContentAlignment
        Get
            AlineacionTextoLabel = lblTexto.TextAlign
        End Get
        Set(ByVal value As ContentAlignment)
            lblTexto.TextAlign = value
        End Set
    End Property
    Public Property VisibleLabel As Boolean
        Get
            VisibleLabel = lblTexto.Visible
        End Get
        Set(ByVal value As Boolean)
            lblTexto.Visible = value
            ' Heights are computed from the panel's height at the moment this is set. For example,
            ' with a 100-pixel panel and a 20-pixel label, showing the label gives 80 and hiding
            ' it gives 100.
            If value = False Then
                picImagen.Height = Me.Height
                cmdBoton.Height = Me.Height
            Else
                picImagen.Height = Me.Height - lblTexto.Height
                cmdBoton.Height = Me.Height - lblTexto.Height
            End If
        End Set
    End Property
#End Region

#Region "Eventos"
    ''' <summary>
    ''' sender is the inner control that was clicked, either the button or the picture box, and
    ''' contenedor is this panel.
    ''' </summary>
    Public Event ClickBoton(ByVal sender As Object, contenedor As ObjetoPanel)
    ''' <summary>
    ''' Raised only for movement over the button, not over the picture box.
    ''' </summary>
    Public Event MouseMouveBoton(ByVal sender As Object, contenedor As ObjetoPanel)
    Private Sub cmdBoton_Click(sender As Object, e As EventArgs) Handles cmdBoton.Click
        RaiseEvent ClickBoton(sender, Me)
    End Sub

    ''' <summary>
    ''' Clicking the image raises the same event as the button, so handlers work whichever of the
    ''' two is showing.
    ''' </summary>
    Private Sub picImagen_Click(sender As Object, e As EventArgs) Handles picImagen.Click
        RaiseEvent ClickBoton(sender, Me)
    End Sub
    Private Sub cmdBoton_MouseMove(sender As Object, e As MouseEventArgs) Handles cmdBoton.MouseMove
        RaiseEvent MouseMouveBoton(sender, Me)
    End Sub

#End Region

End Class
