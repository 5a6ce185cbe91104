Public Class ConexionBDTests
    <Fact>
    Public Sub LeeConAmbasConsultas()
        Dim bd As New ConexionBD(BaseDatos.Crear("INSERT INTO Idioma VALUES ('Hola','Hello',TRUE)"))
        Dim lector As DataTableReader = bd.ConsultaBD_DataTableReader("Select Nuevo from Idioma where activo = true")
        Assert.True(lector.Read())
        Assert.Equal("Hello", lector("Nuevo"))
        Assert.Equal(1, bd.ConsultaBD_DataTable("select * from Idioma").Rows.Count)
    End Sub

    <Fact>
    Public Sub UnaSentenciaFallidaDaNothingYCero()
        Dim bd As New ConexionBD(BaseDatos.Crear())
        Assert.Null(bd.ConsultaBD_DataTableReader("select * from no_existe"))
        Assert.Equal(0, bd.ConsultaBD_DataTable("select * from no_existe").Rows.Count)
        Assert.Equal(0, bd.GrabacionBD("insert into no_existe values (1)"))
    End Sub

    <Fact>
    Public Sub GrabaInsertaActualizaYBorra()
        Dim bd As New ConexionBD(BaseDatos.Crear())
        Assert.Equal(1, bd.GrabacionBD("INSERT INTO colores (codigo, disco) VALUES (1, 'A')"))
        ' Insert_BD_Local types each value from the table's columns: numbers bare, text quoted.
        bd.Insert_BD_Local("colores", "codigo=2;disco=B;indicecol=3;", "", False)
        bd.Update_BD_Local("colores", "disco=C;indicecol=7;", "", False, "codigo=2")
        Dim tabla As DataTable = bd.ConsultaBD_DataTable("select codigo, disco, indicecol from colores order by codigo")
        Assert.Equal(2, tabla.Rows.Count)
        Assert.Equal("A", tabla.Rows(0)("disco"))
        Assert.Equal("C", tabla.Rows(1)("disco"))
        Assert.Equal(7, CInt(tabla.Rows(1)("indicecol")))
        bd.Delete_BD_Local("colores", "", False, "codigo=1")
        Assert.Equal(2, CInt(bd.ConsultaBD_DataTable("select codigo from colores").Rows(0)("codigo")))
    End Sub
End Class
