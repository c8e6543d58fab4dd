' Returns UC as the base form's UserControl and sets the window caption to the fixed text "Idom"
' when the form loads.
Option Compare Text

Public Class RoofDrainPCForm
    Inherits EQFittingBaseForm

    Public Overrides ReadOnly Property UserControl() As EQFittingBaseUserControl
        Get
            Return UC
        End Get
    End Property

    Private Sub RoofDrainPCForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Text = "Idom"
    End Sub
End Class
