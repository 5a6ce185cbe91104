''' <summary>
''' Values that the whole program shares.
''' </summary>
Public Module Globales
    ''' <summary>The system database (table RDO), after Application.StartupPath.</summary>
    Public Const CSISTEMA06 As String = "\Sistema06.mdb"
End Module
