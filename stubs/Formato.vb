' STAND-IN for one member of Visual Basic's run-time library that fails under Mono:
' Microsoft.VisualBasic.Strings.Format. Mono's version gives back the style itself for a text that
' holds a date (Format("2026-12-01", "yyyy-MM-dd") = "yyyy-MM-dd"), where Visual Basic formats the
' date. A text that reads as a date is formatted as that date; anything else is handed on.
Public Module Formato
    Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
        If TypeOf Expression Is String AndAlso IsDate(Expression) Then Return CDate(Expression).ToString(Style)
        Return Microsoft.VisualBasic.Strings.Format(Expression, Style)
    End Function
End Module
