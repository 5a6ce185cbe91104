''' <summary>
''' Touch panel: shows the ObjetoPanel items given to MostrarLista in NumFilasPanelInterno x
''' NumColumnasPanelInterno cells, one page at a time; its arrows turn the pages.
''' </summary>
Public Class PanelTactil
    Inherits UserControl

    ''' <summary>
    ''' Rows and columns start at 1, and a value of zero or less counts as 1 in PorPagina and
    ''' Colocar. Changing either one lays nothing out again until the next MostrarLista, page turn
    ''' or resize.
    ''' </summary>
    Public Property NumFilasPanelInterno As Integer = 1
    Public Property NumColumnasPanelInterno As Integer = 1
    Public Property ColorActivado As Boolean
    Public Property ColorVisible As Boolean
    Public Property MovimientoActivado As Boolean
    Public Property MovimientoVisible As Boolean

    Private ReadOnly interior As New Panel With {.Dock = DockStyle.Fill}
    Private ReadOnly flechaIzq As New Button With {.Text = "<", .Dock = DockStyle.Left, .Width = 30}
    Private ReadOnly flechaDer As New Button With {.Text = ">", .Dock = DockStyle.Right, .Width = 30}
    ''' <summary>
    ''' Each item must be a Control, because Colocar casts it to one to place it in a cell.
    ''' </summary>
    Private elementos As New List(Of Object)
    Private pagina As Integer

    Public Sub New()
        Controls.Add(interior)
        Controls.Add(flechaIzq)
        Controls.Add(flechaDer)
        AddHandler flechaIzq.Click, Sub() Paginar(-1)
        AddHandler flechaDer.Click, Sub() Paginar(1)
        ' Cell sizes come from the inner panel's client size, so any resize lays out the current
        ' page again.
        AddHandler interior.Resize, Sub() Colocar()
    End Sub

    Public Property ColorFondoPanel As Color
        Get
            Return interior.BackColor
        End Get
        Set(value As Color)
            interior.BackColor = value
        End Set
    End Property

    Public Property FlechaIzqVisible As Boolean
        Get
            Return flechaIzq.Visible
        End Get
        Set(value As Boolean)
            flechaIzq.Visible = value
        End Set
    End Property

    Public Property FlechaDerVisible As Boolean
        Get
            Return flechaDer.Visible
        End Get
        Set(value As Boolean)
            flechaDer.Visible = value
        End Set
    End Property

    ''' <summary>Replaces the items shown and goes back to the first page.</summary>
    Public Sub MostrarLista(ByVal lista As List(Of Object))
        ' The list is copied, so later changes to the caller's list do not show until MostrarLista
        ' is called again.
        elementos = New List(Of Object)(lista)
        pagina = 0
        Colocar()
    End Sub

    Private ReadOnly Property PorPagina As Integer
        Get
            ' For example, 2 rows and 3 columns give 6 items per page.
            Return Math.Max(1, NumFilasPanelInterno * NumColumnasPanelInterno)
        End Get
    End Property

    Private Sub Paginar(ByVal paso As Integer)
        Dim nueva As Integer = pagina + paso
        ' A page is accepted only if its first item exists. With 7 items and 6 per page, page 1
        ' starts at item 6, which is below 7, so it is shown. Page 2 would start at item 12, so
        ' that turn is ignored.
        If nueva >= 0 AndAlso nueva * PorPagina < elementos.Count Then
            pagina = nueva
            Colocar()
        End If
    End Sub

    Private Sub Colocar()
        ' Clear detaches the previous page's controls without disposing them, so they can be shown
        ' again when that page returns.
        interior.Controls.Clear()
        Dim columnas As Integer = Math.Max(1, NumColumnasPanelInterno)
        ' Integer division leaves the remainder empty. A width of 100 with 3 columns gives cells
        ' 33 wide, and 1 pixel stays unused.
        Dim ancho As Integer = interior.ClientSize.Width \ columnas
        Dim alto As Integer = interior.ClientSize.Height \ Math.Max(1, NumFilasPanelInterno)
        For i As Integer = 0 To PorPagina - 1
            Dim n As Integer = pagina * PorPagina + i
            If n >= elementos.Count Then Exit For
            Dim celda As Control = CType(elementos(n), Control)
            ' Cells fill row by row. With 3 columns, i = 4 lands in column 1 of row 1.
            celda.SetBounds((i Mod columnas) * ancho, (i \ columnas) * alto, ancho, alto)
            interior.Controls.Add(celda)
        Next
    End Sub

End Class
