' STAND-IN for RawPrinterHelper, the Windows spooler call that sends raw bytes to a printer. Here
' the raw text goes to CUPS: lp -d <printer> -o raw.
Public Class RawPrinterHelper

    Public Shared Function SendStringToPrinter(ByVal szPrinterName As String, ByVal szString As String) As Boolean
        Try
            Dim inicio As New ProcessStartInfo("lp", "-d """ & szPrinterName & """ -o raw") With {
                .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}
            Using lp As Process = Process.Start(inicio)
                Dim bytes() As Byte = Text.Encoding.GetEncoding(28591).GetBytes(szString)
                lp.StandardInput.BaseStream.Write(bytes, 0, bytes.Length)
                lp.StandardInput.Close()
                lp.WaitForExit()
                Return lp.ExitCode = 0
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
