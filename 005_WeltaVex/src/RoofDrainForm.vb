' Roof-drain variant of the connection-fittings dialog that labels its own control and prefills
' the elevation with the roof height.
Option Compare Text

Public Class RoofDrainForm
  Inherits EQConnFittingsForm

  Private Sub RoofDrainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Me.Text = "Tetőösszefolyó"
    ' Prefill applies only when the hosted control is a roof-drain control.
    Dim rduc As RoofDrainUserControl = TryCast(UserControl, RoofDrainUserControl)
    If rduc IsNot Nothing Then
      UserControl.ElevationTextBox.Text = CStr(rduc.Roof.RoofHeight)
    End If
		UC.RoofDrainNameLabel.Text = "Név:"
    UC.EmergencyOverFlowLabel.Text = "Vésztúlfolyó rendszer?"
	End Sub
  Public Overrides ReadOnly Property UserControl() As EQFittingBaseUserControl
    Get
      Return UC
    End Get
  End Property
End Class
