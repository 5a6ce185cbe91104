' Translates the captions of a form by looking up each control's Text, or each grid column's
' header, in the Idioma table and swapping in the active translation when one exists. The public
' entry points set up the shared ConexionBD helper, then walk the control tree depth-first,
' translating children before their parent. Buscar decides what to translate for each control, and
' BuscarIdioma runs the lookup.
Imports System.Data.OleDb
Imports System.Windows.Forms
Public Class Idiomas
    Private ConBD As ConexionBD
    Private ConexBD As OleDbConnection

    Public Sub TraducirFormulario(ByVal Conexion As OleDbConnection, ByRef form As Form)
        ConexBD = Conexion
        ConBD = New ConexionBD(Conexion)
        For Each c As Control In form.Controls
            ' An error while translating a control or its subtree is skipped, and the loop carries
            ' on with the next control.
            On Error Resume Next
            If c.HasChildren Then
                formControlsForm(c)
            End If
            Buscar(c)
            On Error GoTo 0
        Next
    End Sub
    Private Sub formControlsForm(ByRef c As Control)
        For Each c1 As Control In c.Controls
            On Error Resume Next
            If c1.HasChildren Then
                formControlsForm(c1)
            End If
            Buscar(c1)
            On Error GoTo 0
        Next
    End Sub

    ''' <summary>
    ''' Only the children of the given control are translated, not its own Text, and ConexBD is left
    ''' as it was.
    ''' </summary>
    Public Sub TraducirPrincipalWindows8(ByVal Conexion As OleDbConnection, ByRef form As Control)
        ConBD = New ConexionBD(Conexion)
        formControlsForm(form)
    End Sub


    Private Sub Buscar(ByVal c As Control)
        ' These named controls keep their text untouched.
        If c.Name = "txtFuncion1" Or
            c.Name = "txtFuncion2" Or
            c.Name = "txtFuncion3" Or
            c.Name = "txtFuncion4" Or
            c.Name = "txtFuncion5" Or
            c.Name = "txtFuncion6" Or
            c.Name = "txtFuncion7" Or
            c.Name = "txtFuncion8" Or
            c.Name = "txtFuncion9" Or
            c.Name = "TextTotal" Then
        ElseIf TypeOf c Is DataGridView Then
            Dim grid As DataGridView = CType(c, DataGridView)
            For Each ct As DataGridViewColumn In grid.Columns
                If ct.HeaderText.Length > 0 Then
                    ct.HeaderText = BuscarIdioma(ct.HeaderText)
                End If
            Next
        Else
            If c.Text.Length > 0 Then
                c.Text = BuscarIdioma(c.Text)
            End If
        End If
    End Sub
    Private Function BuscarIdioma(ByVal texto As String) As String
        Dim txtNuevo As String = texto
        ' Single quotes are doubled, so O'Brien is sent as 'O''Brien' inside the SQL literal. With
        ' no matching active row, the original text is returned unchanged.
        Dim dtReader As DataTableReader = ConBD.ConsultaBD_DataTableReader("Select Nuevo from Idioma where Buscar='" & Replace(texto, "'", "''") & "' AND activo = true")
        If dtReader.Read Then
            txtNuevo = CStr(dtReader("Nuevo"))
        End If
        dtReader.Close()
        Return txtNuevo
    End Function
End Class
