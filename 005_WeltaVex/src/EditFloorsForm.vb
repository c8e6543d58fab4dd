Option Compare Text
Public Class EditFloorsForm

    Private Sub EditFloorsForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Szintek szerkesztése"

        Me.OKButton.Text = "OK"
        Me.CancelBtn.Text = "Mégsem"

    End Sub

    Private Sub EditFloorsForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Runs on every close; when closing with OK, the dialog stays open until OnPageNext returns
        ' True.
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            e.Cancel = Not Me.FloorsPage.OnPageNext()
        End If
    End Sub

End Class
