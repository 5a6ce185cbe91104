Public Class ConexionBDTests
    ' A row's values as text, a null as "".
    Private Shared Function Textos(fila As DataRow) As String()
        Return fila.ItemArray.Select(Function(v) v.ToString()).ToArray()
    End Function

    <Fact>
    Public Sub LeeConAmbasConsultas()
        Dim bd As New ConexionBD(BaseDatos.Crear("INSERT INTO Idioma VALUES ('Hola','Hello',TRUE)"))
        Dim lector As DataTableReader = bd.ConsultaBD_DataTableReader("Select Nuevo from Idioma where activo = true")
        Assert.True(lector.Read())
        Assert.Equal("Hello", lector("Nuevo"))
        Assert.Equal(1, bd.ConsultaBD_DataTable("select * from Idioma").Rows.Count)
    End Sub

    ' A failed read with ConsultaBD or ConsultaBD_DataTable raises its error rather than looking like
    ' a read that found nothing.
    <Fact>
    Public Sub UnaSentenciaFallida()
        Dim bd As New ConexionBD(BaseDatos.Crear())
        Assert.Null(bd.ConsultaBD_DataTableReader("select * from no_existe"))
        Assert.ThrowsAny(Of Common.DbException)(Function() bd.ConsultaBD("select * from no_existe"))
        Assert.ThrowsAny(Of Common.DbException)(Function() bd.ConsultaBD_DataTable("select * from no_existe"))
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

    <Fact>
    Public Sub InsertaConLaTienda()
        Dim bd As New ConexionBD(BaseDatos.Crear("CREATE TABLE ventas (codigo INT, disco VARCHAR(10), Tienda VARCHAR(20))"))
        bd.Insert_BD_Local("ventas", "codigo=1;disco=A;", "CENTRO", False)
        Dim fila As DataRow = bd.ConsultaBD_DataTable("select codigo, disco, Tienda from ventas").Rows(0)
        Assert.Equal({"1", "A", "CENTRO"}, Textos(fila))
    End Sub

    ' With Migracion each statement is also added to migracion.sql beside the program.
    <Fact>
    Public Sub LaMigracionSeEscribeJuntoAlPrograma()
        Dim bd As New ConexionBD(BaseDatos.Crear("INSERT INTO colores (codigo) VALUES (1)"))
        Dim fichero As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(ConexionBD).Assembly.Location), "migracion.sql")
        IO.File.Delete(fichero)
        Try
            bd.Delete_BD_Local("colores", "", True, "codigo=1")
            Assert.Equal({"DELETE FROM colores WHERE codigo=1"}, IO.File.ReadAllLines(fichero))
        Finally
            IO.File.Delete(fichero)
        End Try
    End Sub

    ' An incident row holds its code, table, condition, free text and author; a change also holds
    ' each field named in the detail with its old and new value.
    <Fact>
    Public Sub GenerarIncidenciaGrabaSuFila()
        Dim bd As New ConexionBD(BaseDatos.Crear("INSERT INTO colores (codigo, disco, indicecol) VALUES (2, 'A', 3)"))
        bd.GenerarIncidencia("colores", "codigo=2", "", "", "5", 9, "alta")
        ' indicecol, the first field of the detail, is the last pair of the values.
        bd.Update_BD_Local("colores", "disco=C;indicecol=7;", "", False, "codigo=2", True, "6", "indicecol;disco;", "cambio", 9)
        Dim filas As DataRowCollection = bd.ConsultaBD_DataTable("select CODIGO1, DETALLE2, DETALLE3, CAMPO1, DETALLE1_ANTERIOR, DETALLE1_NUEVO, CAMPO2, DETALLE2_ANTERIOR, DETALLE2_NUEVO, TEXTO_LIBRE, CODIGO5 from INCIDENCIAS order by CODIGO1").Rows
        Assert.Equal(2, filas.Count)
        Assert.Equal({"5", "colores", "codigo=2", "", "", "", "", "", "", "alta", "9"}, Textos(filas(0)))
        Assert.Equal({"6", "colores", "codigo=2", "indicecol", "3", "7", "disco", "A", "C", "cambio", "9"}, Textos(filas(1)))
    End Sub

    ' Deletions and changes saved for one code and condition are numbered 1, 2, ... in DETALLE1_ANTERIOR.
    <Fact>
    Public Sub GuardarIncidenciaNumeraPorCondicion()
        Dim bd As New ConexionBD(BaseDatos.Crear())
        bd.GuardarIncidenciaModificacionEliminacion("colores", "codigo=2", "A", "C", "7", 9)
        bd.GuardarIncidenciaModificacionEliminacion("colores", "disco='C'", "A", "C", "7", 9, "uno")
        bd.GuardarIncidenciaModificacionEliminacion("colores", "disco='C'", "C", "D", "7", 9, "dos")
        Dim filas As DataRowCollection = bd.ConsultaBD_DataTable("select DETALLE3, DETALLE1_ANTERIOR, DETALLE2_ANTERIOR, DETALLE2_NUEVO, TEXTO_LIBRE from INCIDENCIAS order by TEXTO_LIBRE").Rows
        Assert.Equal(3, filas.Count)
        Assert.Equal({"codigo=2", "1", "A", "C", ""}, Textos(filas(0)))
        Assert.Equal({"disco=..C..", "2", "C", "D", "dos"}, Textos(filas(1)))
        Assert.Equal({"disco=..C..", "1", "A", "C", "uno"}, Textos(filas(2)))
    End Sub
End Class
