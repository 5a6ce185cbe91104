''' <summary>
''' Values that the whole program shares.
''' </summary>
Public Module Globales
    ''' <summary>The system database (table RDO), after Application.StartupPath.</summary>
    Public Const CSISTEMA06 As String = "\Sistema06.mdb"

    ' The folio sheet design (frmDiseñoFolio): the design being shown (0 = a new one) and its printer.
    Public gNumEtiq As Long
    Public gNumEtiqTexto As String
    Public gEtiqcodigo As Long
    Public gAncho As Integer
    Public gEtiqImpres As String = ""

    ' Saving a folio sheet design: table Tbl_Posiciones_Impresion_Etiqueta and its row in codigos_barras,
    ' which the gondola editor writes and renames with the same two statements.
    Public Const STABLAPosicon_Impresion_Etiqueta As String = "Tbl_Posiciones_Impresion_Etiqueta"
    ' The highest id among the designs and the main window's list, so that the new id is free in both.
    Public Const sSelectFolioPosiciones03 As String = "SELECT MAX(id) AS col_n_id_posicion_etiqueta FROM (SELECT col_n_id_posicion_etiqueta AS id FROM Tbl_Posiciones_Impresion_Etiqueta UNION ALL SELECT ID_CODIGO_BARRAS FROM codigos_barras) AS ids"
    Public Const sSelectFolioPosiciones03New As String = "SELECT * FROM Tbl_Posiciones_Impresion_Etiqueta"
    Public Const sGrabaNuevaImpEtiqueta As String = "INSERT INTO codigos_barras (ID_CODIGO_BARRAS, NOMBRE_CODIGO_BARRAS, FECHA_CREACION_ETIQUETA, tipo_etiqueta_HIJO) VALUES (?, ?, ?, ?)"
    Public Const sRenombraEtiqueta As String = "UPDATE codigos_barras SET NOMBRE_CODIGO_BARRAS = ? WHERE ID_CODIGO_BARRAS = ?"
    Public Const sGrabandoReg As String = "Grabando"
    Public Const sModReg As String = "Modificando"
    Public Const sNombreEtiqueta As String = "Falta introducir nombre de la etiqueta"
    Public Const sNulabtest As String = ""
    Public Const bSi As Boolean = True
    ' The on/off texts of the col_s_ columns, read back as 1 = on.
    Public Const sSQLTRUE As String = "1"
    Public Const sSQLFALSE As String = "0"
    Public Const sAlgoImage24 As String = "24"
    Public Const sAnchoImage24 As String = "24"
    Public Const sPath As String = ""
End Module

''' <summary>Language names with which callers open the windows.</summary>
Public Class Idioma
    ''' <summary>The language the windows are designed in: no translation is needed for it.</summary>
    Public Const CASTELLANO As String = "Español"
End Class

''' <summary>The central users' workgroup files, which ConexionBD also looks for in a connection string.</summary>
Public Class f_Oracle_Centrales_Electricas
    Public Const usuario_central As String = "sscf.mdw"
    Public Const usuario_replica_central As String = "sgtbt.mdw"
End Class
