' Equipment user control whose type-change handler adds no behaviour.
Option Compare Text
Public Class EquipmentUserControl

	Private Sub TypeIdComboBox_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles TypeIdComboBox.SelectedIndexChanged

	End Sub
End Class
