' Equipment dialog that exposes UC as its user control and sets its title on load.
Option Compare Text
Public Class EquipmentForm
    Public Overrides ReadOnly Property UserControl As EQFittingBaseUserControl
        Get
            Return UC
        End Get
    End Property

	Private Sub EquipmentForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
		Me.Text = "Berendezés"
	End Sub
End Class
