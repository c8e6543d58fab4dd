' Asks for one thickness value. OK closes with DialogResult.OK only when CheckFloat accepts the
' text; otherwise it shows a message and refocuses the box.
Option Compare Text

Public Class NewThickness
    Private Sub Button1_Click(sender As Object, e As System.EventArgs) Handles OKButton.Click
        If Not CheckFloat(TextBox1.Text, False) Then
            MsgBox("Kérem, adjon meg egy számot!")
            TextBox1.Focus()
        Else
            DialogResult = DialogResult.OK
            Close()
        End If
    End Sub
    Private Sub NewThickness_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Vastagság"
        Label1.Text = "Kérem, adjon meg egy értéket!"
        TextBox1.Focus()
        OKButton.Text = "OK"
    End Sub

    Private Sub NewThickness_Activated(sender As Object, e As System.EventArgs) Handles MyBase.Activated
        ' Focus set during Load may not take effect before the form is shown, so it is set again
        ' each time the form is activated.
        TextBox1.Focus()
    End Sub
End Class
