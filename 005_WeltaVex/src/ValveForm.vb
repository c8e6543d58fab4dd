''' <summary>
''' Valve dialog that returns its UC control as the fitting control and sets the caption on load.
''' </summary>
Public Class ValveForm
    Inherits EQFittingBaseForm

    Public Overrides ReadOnly Property UserControl() As EQFittingBaseUserControl
        Get
            Return UC
        End Get
    End Property

    Private Sub ValveForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Text = "Szelep"
    End Sub
End Class
