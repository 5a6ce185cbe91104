''' <summary>
''' Values that the whole program shares.
''' </summary>
Public Module Globales
    ''' <summary>The system database (table RDO), after Application.StartupPath.</summary>
    Public Const CSISTEMA06 As String = "\Sistema06.mdb"
End Module

''' <summary>Language names with which callers open the windows.</summary>
Public Class Idioma
    ''' <summary>The language the windows are designed in: no translation is needed for it.</summary>
    Public Const CASTELLANO As String = "Español"
End Class
