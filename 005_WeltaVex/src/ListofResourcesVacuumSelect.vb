''' <summary>
''' Chooses the roof-drain strangs (public connections of the rain drainage) the material list
''' covers, and whether each gets its own list. The caller sets rdpc_count and docr before
''' showing it; RDCheckboxesList then holds one box per public connection, in the same order.
''' </summary>
Public Class ListofResourcesVacuumSelect

    Public rdpc_count As Integer
    Public docr As DocumentReplacer
    Public RDCheckboxesList As New List(Of CheckBox)

    Private Sub ListofResourcesVacuumSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Strangok"
        RDCheckBox.Text = "Strangonként külön lista"
        RadioButton1.Text = "Minden strang"
        RadioButton3.Text = "Kiválasztott strangok:"
        OKButton.Text = "OK"
        CancelBtn.Text = "Mégsem"
        For i As Integer = 0 To rdpc_count - 1
            Dim rdpc As Objects.RoofDrainPC = TryCast(docr.RoofDrainPublicConnections(i).PipeSystem, Objects.RoofDrainPC)
            Dim cb As New CheckBox
            cb.AutoSize = True
            cb.Text = (i + 1).ToString & ". " & If(rdpc Is Nothing OrElse rdpc.StrangName = "", "<Nincs név>", rdpc.StrangName)
            cb.Enabled = RadioButton3.Checked
            StrangPanel.Controls.Add(cb)
            RDCheckboxesList.Add(cb)
        Next
    End Sub

    Private Sub RadioButton3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        For Each cb As CheckBox In RDCheckboxesList
            cb.Enabled = RadioButton3.Checked
        Next
    End Sub
End Class
