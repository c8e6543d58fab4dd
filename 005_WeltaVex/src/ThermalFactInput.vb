Option Compare Text

''' <summary>
''' Asks for the thermal conductivity of a layer whose material has no table value: the number
''' dialog of NewThickness with its own texts; the caller reads TextBox1.
''' </summary>
Public Class ThermalFactInput
    Inherits NewThickness

    Private Sub ThermalFactInput_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Hővezetési tényező"
        Label1.Text = "Kérem, adja meg a hővezetési tényezőt!"
        Label2.Text = "W/mK"
        Me.ClientSize = New System.Drawing.Size(237, 162)
    End Sub
End Class
