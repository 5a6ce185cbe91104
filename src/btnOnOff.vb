''' <summary>
''' Works as a two-button on/off switch: the active side is light green, the other silver, and a
''' checkbox is shown only while on. Button clicks raise CambiaValor only when the state flips,
''' while setting Valor updates the same visuals silently. Turning off also clears the checkbox.
''' </summary>
Public Class btnOnOff
    Dim ColOnON As Color = Color.FromArgb(192, 255, 192)
    Dim ColOnOFF As Color = Color.Silver
    Dim _Estado As Boolean
    Public Event CambiaValor()
    Public Event Centrado_CheckedChanged()
    Private Sub cmdOn_Click(sender As Object, e As EventArgs) Handles cmdOn.Click
        ' Clicking On while already on does nothing.
        If Not _Estado Then
            cmdOn.BackColor = ColOnON
            cmdOff.BackColor = ColOnOFF
            chkCentrado.Visible = True
            _Estado = True
            RaiseEvent CambiaValor()
        End If
    End Sub

    Private Sub cmdOff_Click(sender As Object, e As EventArgs) Handles cmdOff.Click
        If _Estado Then
            cmdOn.BackColor = ColOnOFF
            cmdOff.BackColor = ColOnON
            chkCentrado.Visible = False
            _Estado = False
            ' If the box was checked, this fires Centrado_CheckedChanged before CambiaValor.
            chkCentrado.Checked = False
            RaiseEvent CambiaValor()
        End If
    End Sub

    Public Property Valor() As Boolean
        Get
            Return _Estado
        End Get
        Set(value As Boolean)
            ' Never raises CambiaValor, even when the value changes.
            _Estado = value
            If value Then
                cmdOn.BackColor = ColOnON
                cmdOff.BackColor = ColOnOFF
                chkCentrado.Visible = True
            Else
                cmdOn.BackColor = ColOnOFF
                cmdOff.BackColor = ColOnON
                chkCentrado.Visible = False
                chkCentrado.Checked = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts at -1 and is only stored and returned.
    ''' </summary>
    Dim _Linea As Integer = -1
    Public Property Linea() As Integer
        Get
            Return _Linea
        End Get
        Set(value As Integer)
            _Linea = value
        End Set
    End Property

    Private Sub chkCentrado_CheckedChanged(sender As Object, e As EventArgs) Handles chkCentrado.CheckedChanged
        RaiseEvent Centrado_CheckedChanged()
    End Sub
End Class
