Option Compare Text

''' <summary>
''' Pump dialog: the equipment dialog, with the pump's connection list, under its own caption.
''' </summary>
Public Class PumpForm
    Inherits EquipmentForm

    Private Sub PumpForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Szivattyú"
    End Sub
End Class
