' Part of the tree form that, on load, positions the speech controls next to their text boxes,
' whitens the input fields, maps strTipoArbol to a numeric type in intTipoArbol, then calls
' ArmarConsultas and CargarNodosArbol.
Partial Public Class frmArbol
    Inherits System.Windows.Forms.Form

    Dim strTipoArbol As String
    ''' <summary>
    ''' Numeric tree type, from 1 to 5, chosen in Load from strTipoArbol.
    ''' </summary>
    Private intTipoArbol As Integer

    Private Sub frmArbol_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Right-aligns the reading control with the answer box, 5 pixels above it; e.g. box Left
        ' 10 and Width 300 with control Width 40 gives Left 270.
        LocucionVozTextoLectura.Left = txtRespuestaTexto.Left + txtRespuestaTexto.Width - LocucionVozTextoLectura.Width
        LocucionVozTextoLectura.Top = txtRespuestaTexto.Top - LocucionVozTextoLectura.Height - 5
        LocucionVozMiniTexto1.Left = txtBuscar.Left + txtBuscar.Width + 5
        LocucionVozMiniTexto1.Top = txtBuscar.Top
        lblNoEncontrado.BackColor = Color.Yellow
        txtRespuestaCliente.BackColor = Color.White
        txtBuscar.BackColor = Color.White
        txtRespuestaTexto.BackColor = Color.White
        ' Groups are tested in order, so the first matching group sets the type; 1 is the
        ' fallback.
        If strTipoArbol.ToLower().Contains("") Or strTipoArbol.ToLower().Contains("") Or strTipoArbol.ToLower().Contains("") Then
            intTipoArbol = 2
        ElseIf strTipoArbol.ToLower().Contains("") Or strTipoArbol.ToLower().Contains("") Or strTipoArbol.ToLower().Contains("") Then
            intTipoArbol = 3
        ElseIf strTipoArbol.ToLower().Contains("") Then
            intTipoArbol = 4
        ElseIf strTipoArbol.ToLower().Contains("") Then
            intTipoArbol = 5
        Else
            intTipoArbol = 1
        End If
        ' intTipoArbol is already set when these calls run.
        ArmarConsultas()
        CargarNodosArbol(0, Nothing)
    End Sub
End Class
