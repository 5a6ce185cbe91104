''' <summary>
''' Checks on what is typed into text boxes.
''' </summary>
Public Class Comprobaciones

    ''' <summary>
    ''' Lets digits and control keys (such as Backspace) through; any other key is blanked, so the
    ''' caller's KeyPressEventArgs.KeyChar (passed ByRef) types nothing.
    ''' </summary>
    Public Sub textoSoloNumeros(ByRef tecla As Char)
        If (tecla < "0"c Or tecla > "9"c) And Not Char.IsControl(tecla) Then
            tecla = Chr(0)
        End If
    End Sub

End Class
