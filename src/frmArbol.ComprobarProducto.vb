' Maps the short code held in the form's cDato field to a fixed ten-digit string, which
' ComprobarProducto returns. cDato must be set before the call, and the function reads it without
' changing it.
Partial Public Class frmArbol
    Inherits Form

    Private cDato As String

    Friend Function ComprobarProducto() As String
        Dim Cadena As String

        ' Upper-casing first makes matching case-insensitive, so "da" and "DA" both match. Spaces
        ' are not trimmed, so " d" matches no case.
        Cadena = UCase(cDato)
        ' Codes are matched whole, so "LMA" is its own case rather than a form of "L" or "LM".
        Select Case Cadena
            Case "D" 'DURAZNO
                Cadena = "6419772059"
            Case "R" 'RANCHO
                Cadena = "6411749727"
            Case "DA" 'DATIL
                Cadena = "6413069048"
            Case "H" 'huito
                Cadena = "6428677440"
            Case "U" 'UVA moradas
                Cadena = "6411463308"
            ' "U" and "UV" return the same string, as do "R" and "RO".
            Case "UV" 'UVA moradas
                Cadena = "6411463308"
            Case "S" 'SANDIA
                Cadena = "6418240684"
            Case "RO" 'ROJA
                Cadena = "6411749727"
            Case "M" 'MANGO
                Cadena = "6413212499"
            Case "T" 'TANGELO
                Cadena = "6414401656"
            Case "MA" 'MANZANA
                Cadena = "6414751681"
            Case "P" 'poro poro
                Cadena = "6425356573"
            Case "G" 'granadilla
                Cadena = "6414848079"
            Case "F" 'FRESA
                Cadena = "6413861066"
            Case "C" 'CAQUI
                Cadena = "6412182581"
            Case "GR" 'las grossellas
                Cadena = "6414637601"
            Case "AR" 'ARANDANO
                Cadena = "6437868094"
            Case "CI" 'CIRUELA
                Cadena = "6435764312"
            Case "K" 'KIWI
                Cadena = "6414297003"
            Case "LM" ' LIMON MAYER
                Cadena = "6416168360"
            Case "L" ' LIMON
                Cadena = "6414833372"
            Case "LMA" ' LIMA
                Cadena = "6410204315"
            Case "N" ' NARANJA
                Cadena = "6410661736"
            Case "PA" ' papaya
                Cadena = "6414626093"
            Case "PI" ' piña
                Cadena = "6414839783"
            Case "EM" ' EMPAQUE DE CARTON
                Cadena = "6445204011"
        End Select
        ' An unlisted code falls through unchanged, so the caller gets back the upper-cased input,
        ' e.g. "x" returns "X".
        Return Cadena
    End Function
End Class
