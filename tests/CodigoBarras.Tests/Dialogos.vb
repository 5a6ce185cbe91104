' Answers the dialogs that a job shows while it runs: the first button whose text or name holds
' the given word is clicked in each new modal window. Returns the windows answered.
Friend Module Dialogos
    Friend Function Responder(boton As String, accion As Action) As List(Of Form)
        Dim respondidas As New List(Of Form)
        Dim alAbrir As EventHandler =
            Sub(s, e)
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If f.Modal AndAlso Not respondidas.Contains(f) Then
                        respondidas.Add(f)
                        Botones(f).First(Function(b) (b.Text & b.Name).ToLower().Contains(boton.ToLower())).PerformClick()
                    End If
                Next
            End Sub
        AddHandler Application.Idle, alAbrir
        Try
            accion()
        Finally
            RemoveHandler Application.Idle, alAbrir
        End Try
        Return respondidas
    End Function

    Private Function Botones(c As Control) As IEnumerable(Of Button)
        Return c.Controls.OfType(Of Button).Concat(c.Controls.Cast(Of Control).SelectMany(Function(h) Botones(h)))
    End Function
End Module

' Closes a window with its close box while it is shown as the main window shows it (ShowDialog).
Friend Module Cruz
    Friend Sub CerrarConLaCruz(form As Form)
        Dim reloj As New Timer With {.Interval = 50}
        AddHandler reloj.Tick, Sub()
                                   reloj.Stop()
                                   form.Close()
                               End Sub
        reloj.Start()
        form.ShowDialog()
        reloj.Dispose()
    End Sub
End Module
