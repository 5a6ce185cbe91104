Imports Microsoft.Reporting.WinForms

''' <summary>
''' Preview window: shows the report named in ReportViewer1.LocalReport over the sheets in tabla.
''' </summary>
Public Class frmGrafico
    Inherits Form

    Public tabla As List(Of DatosListados)
    Friend WithEvents ReportViewer1 As New ReportViewer With {.Dock = DockStyle.Fill}

    Public Sub New()
        Text = "Vista previa"
        Size = New Size(800, 600)
        Controls.Add(ReportViewer1)
    End Sub

    Private Sub frmGrafico_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ReportViewer1.LocalReport.DataSources.Add(New ReportDataSource("DatosListados", tabla))
        ReportViewer1.RefreshReport()
    End Sub
End Class
