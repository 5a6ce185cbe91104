Imports Mono.Data.Sqlite

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' A temporary shop database made from the schema of src/BBDD, opened as the program opens it.
Friend Module BaseDatos
    Friend Function Crear(ParamArray datos() As String) As Object
        Return CrearDesde("tienda.sql", datos)
    End Function

    ' The same from another schema file of src/BBDD, such as ayuda.sql.
    Friend Function CrearDesde(archivo As String, ParamArray datos() As String) As Object
        Dim ruta As String = IO.Path.Combine(IO.Path.GetTempPath(), "cb_" & Guid.NewGuid().ToString("N") & ".mdb")
        Dim esquema As String = IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BBDD", archivo))
        Using sqlite As New SqliteConnection("Data Source=" & ruta)
            sqlite.Open()
            Using cmd As New SqliteCommand(esquema & String.Join(";", datos), sqlite)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        ' System.Data.OleDb is named by both System.Data and the program: reach the program's own.
        Dim tipo As Type = GetType(ConexionBD).Assembly.GetType("System.Data.OleDb.OleDbConnection")
        Dim conexion As Object = Activator.CreateInstance(tipo, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & ruta.Replace("/", "\"))
        conexion.Open()
        Return conexion
    End Function
End Module
