''' <summary>
''' Fitting-form variant for transfer boxes that exposes its UC control as the user control and sets
''' the window title on load.
''' </summary>
Public Class TransferBoxForm
    Inherits EQFittingBaseForm

    Public Overrides ReadOnly Property UserControl As EQFittingBaseUserControl
        Get
            Return Me.UC
        End Get
    End Property

    Private Sub TransferBoxForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "Transfer box"
    End Sub
End Class
