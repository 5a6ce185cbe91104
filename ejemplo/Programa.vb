Imports System.Data.OleDb

' A caller's example: opens the shop database \BBDD\<name>.mdb and shows, through its Instance, the
' window named first on the command line. Run by ejemplo/abrir.sh, which makes the databases.
'   Ejemplo.exe frmMenuAyuda|frmArbol|frmAsistente|frmImprimirProductos [name] [product code]
Module Programa
    Sub Main(args() As String)
        Dim nombre As String = If(args.Length > 1, args(1), "tienda")
        Dim conexion As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=\BBDD\" & nombre & ".mdb")
        conexion.Open()
        Dim tamaño As New Redimensionar(conexion, "HD", "PRO")
        Select Case If(args.Length > 0, args(0), "")
            Case "frmMenuAyuda"
                Application.Run(frmMenuAyuda.Instance(conexion, "HD", "PRO", tamaño, Idioma.CASTELLANO))
            Case "frmArbol"
                Application.Run(frmArbol.Instance(conexion, "HD", "PRO", tamaño, Idioma.CASTELLANO))
            Case "frmAsistente"
                ' The assistant asks the stand-in server on this machine.
                Using servidor As New ServidorAsistente()
                    Global.CodigoBarras.My.Settings.DireccionAsistente = servidor.Direccion
                    Application.Run(frmAsistente.Instance(conexion, "HD", "PRO", tamaño, Idioma.CASTELLANO))
                End Using
            Case "frmImprimirProductos"
                Application.Run(frmImprimirProductos.Instance(conexion, "HD", "PRO", tamaño, "es-ES", New Point(100, 100), New Size(350, 330), Val(args(2))))
            Case Else
                Console.WriteLine("Ventana: frmMenuAyuda, frmArbol, frmAsistente o frmImprimirProductos")
        End Select
        conexion.Close()
    End Sub
End Module
