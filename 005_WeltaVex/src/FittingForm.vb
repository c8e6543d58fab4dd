''' <summary>
''' Sets the window caption on load and returns its UC control through the overridden UserControl
''' property as the fitting base control.
''' </summary>
Public Class FittingForm

    Private Sub FittingForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Idom"
    End Sub

    Public Overrides ReadOnly Property UserControl() As WeltaVex.EQFittingBaseUserControl
        Get
            Return Me.UC
        End Get
    End Property
End Class
