' Catches what a job sends raw to a printer: an "lp" put ahead of CUPS' own in PATH keeps the bytes.
Friend Module ImpresoraCruda
    Friend Function Enviado(accion As Action) As Byte()
        Dim carpeta As String = IO.Path.Combine(IO.Path.GetTempPath(), "lp_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(carpeta)
        IO.File.WriteAllText(IO.Path.Combine(carpeta, "lp"), "#!/bin/sh" & vbLf & "cat > """ & carpeta & "/enviado""" & vbLf)
        Process.Start("chmod", "+x """ & carpeta & "/lp""").WaitForExit()
        Dim ruta As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", carpeta & ":" & ruta)
        Try
            accion()
        Finally
            Environment.SetEnvironmentVariable("PATH", ruta)
        End Try
        Return IO.File.ReadAllBytes(IO.Path.Combine(carpeta, "enviado"))
    End Function
End Module
