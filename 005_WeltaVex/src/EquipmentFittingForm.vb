''' <summary>
''' Sets the window caption when the form loads and returns its UC control through the overridden
''' UserControl property, typed as the shared fitting base control.
''' </summary>
Public Class EquipmentFittingForm

    Private Sub EquipmentFittingForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Berendezés"
    End Sub

    Public Overrides ReadOnly Property UserControl() As EQFittingBaseUserControl
        Get
            Return Me.UC
        End Get
    End Property

    Private Sub UC_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles UC.Load

    End Sub
End Class
