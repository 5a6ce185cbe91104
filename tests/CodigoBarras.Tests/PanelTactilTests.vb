''' <summary>
''' Checks how PanelTactil pages its tiles. At 2 rows by 4 columns a page holds 8 tiles, so 10 tiles
''' fill one page and leave 9 and 10 for the next, and a new list starts again on its first page.
''' </summary>
Public Class PanelTactilTests
    <Fact>
    Public Sub MuestraUnaPaginaPasaConLasFlechasYSustituyeLaLista()
        Dim panel As New PanelTactil With {.NumFilasPanelInterno = 2, .NumColumnasPanelInterno = 4, .Size = New Size(400, 100)}
        Dim tiles As List(Of Object) = Enumerable.Range(1, 10).Select(Function(i) CObj(New ObjetoPanel With {.TextoBoton = CStr(i)})).ToList()
        panel.MostrarLista(tiles)
        Dim interior As Control = panel.Controls(0)
        Dim flechas = panel.Controls.OfType(Of Button)().ToList()
        Assert.Equal(8, interior.Controls.Count)
        flechas.Single(Function(b) b.Text = ">").PerformClick()
        Assert.Equal({"9", "10"}, interior.Controls.Cast(Of ObjetoPanel).Select(Function(t) t.TextoBoton))
        flechas.Single(Function(b) b.Text = ">").PerformClick()
        ' There are still two controls after the second >, so pressing past the last page keeps
        ' that page rather than emptying it or wrapping round.
        Assert.Equal(2, interior.Controls.Count)
        panel.MostrarLista(tiles.Take(3).ToList())
        Assert.Equal({"1", "2", "3"}, interior.Controls.Cast(Of ObjetoPanel).Select(Function(t) t.TextoBoton))
    End Sub
End Class
