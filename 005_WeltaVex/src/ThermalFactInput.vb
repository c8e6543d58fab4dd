Option Compare Text

''' <summary>
''' Asks for the thermal conductivity of a layer whose material has no table value; the caller
''' reads TextBox1.
''' </summary>
Public Class ThermalFactInput
    Private Sub OKButton_Click(sender As Object, e As System.EventArgs) Handles OKButton.Click
        ' Invalid text keeps the dialog open.
        If Not CheckFloat(TextBox1.Text, False) Then
            MsgBox("Kérem, adjon meg egy számot!")
            TextBox1.Focus()
        Else
            DialogResult = DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub ThermalFactInput_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Hővezetési tényező"
        Label1.Text = "Kérem, adja meg a hővezetési tényezőt!"
        OKButton.Text = "OK"
        TextBox1.Focus()
    End Sub

    Private Sub ThermalFactInput_Activated(sender As Object, e As System.EventArgs) Handles MyBase.Activated
        TextBox1.Focus()
    End Sub
End Class
