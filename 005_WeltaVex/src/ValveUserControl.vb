''' <summary>
''' Valve variant of the fitting user control that adds no behavior beyond its base class.
''' </summary>
Public Class ValveUserControl
    Inherits FittingUserControl

    Private Sub MainPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MainPanel.Paint

    End Sub

End Class
