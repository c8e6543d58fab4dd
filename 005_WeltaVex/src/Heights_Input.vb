''' <summary>
''' Confirms the vertical pipe plan before it is drawn; the heights come from the project's floors
''' (SectionPlanGenerator.GetFloorInfo), so nothing is read back from this dialog.
''' </summary>
Public Class Heights_Input
    Private Sub Heights_Input_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Függőleges csőterv"
        InfoLabel.Text = "A függőleges csőterv a projekt szintjeinek magasságaival készül."
        OKButton.Text = "OK"
        CancelBtn.Text = "Mégsem"
    End Sub
End Class
