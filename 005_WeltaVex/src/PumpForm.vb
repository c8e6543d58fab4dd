Option Compare Text

''' <summary>
''' Pump dialog: the equipment control with the pump's connection list.
''' </summary>
Public Class PumpForm

    Public Overrides ReadOnly Property UserControl As EQFittingBaseUserControl
        Get
            Return UC
        End Get
    End Property

    Private Sub PumpForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Szivattyú"
    End Sub
End Class
