' STAND-IN for Microsoft.Reporting.WinForms (the report viewer and its local report), which no
' registry here serves; a report renderer is not rebuilt. The viewer is a plain control that keeps
' the report's name and data sources that the program hands it.
Namespace Global.Microsoft.Reporting.WinForms

    Public Class ReportDataSource
        Public Property Name As String
        Public Property Value As Object

        Public Sub New(name As String, value As Object)
            Me.Name = name
            Me.Value = value
        End Sub
    End Class

    Public Class LocalReport
        Public Property ReportEmbeddedResource As String
        Public ReadOnly Property DataSources As New List(Of ReportDataSource)
    End Class

    Public Class ReportViewer
        Inherits UserControl
        Public ReadOnly Property LocalReport As New LocalReport

        Public Sub RefreshReport()
            Invalidate()
        End Sub
    End Class

End Namespace
