Imports System.Data.OleDb

''' <summary>
''' Scales a form and its controls from the size they were designed at to the size given.
''' </summary>
Public Class Redimensionar

    Public Sub New(ByVal conexion As OleDbConnection, ByVal disco As String, ByVal proc As String)
    End Sub

    ''' <summary>
    ''' ancho and alto are the form's designed size, anchoPantalla and altoPantalla the size it must
    ''' take. With enPantalla the size given is the screen's working area and the form is placed on it;
    ''' otherwise the caller places the form.
    ''' </summary>
    Public Sub CambiarTamaño(ByVal form As Form, ByVal ancho As Integer, ByVal alto As Integer,
                             ByVal anchoPantalla As Integer, ByVal altoPantalla As Integer, ByVal enPantalla As Boolean)
        If ancho <= 0 OrElse alto <= 0 OrElse anchoPantalla <= 0 OrElse altoPantalla <= 0 Then Exit Sub
        form.Scale(New SizeF(CSng(anchoPantalla / ancho), CSng(altoPantalla / alto)))
        form.Size = New Size(anchoPantalla, altoPantalla)
        If enPantalla Then
            form.StartPosition = FormStartPosition.Manual
            form.Location = Screen.PrimaryScreen.WorkingArea.Location
        End If
    End Sub

End Class
