''' <summary>
''' Dialog that, when closed with OK, stays open while the name box is empty and flags it through
''' the error provider; on load it sets the button captions.
''' </summary>
Public Class RenameForm

    Private Sub RenameForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            ' Clearing first removes an earlier error mark once the name has been filled in.
            ErrorProvider.Clear()
            ' Only an exactly empty string is rejected, so a name made only of spaces passes.
            If NameTextBox.Text.Equals("") Then
                ErrorProvider.SetError(NameTextBox, "A név után kell érték!")
                ' Cancelling the close keeps the dialog open for correction.
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub RenameForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        OKButton.Text = "OK"
        CancelBtn.Text = "Mégsem"
    End Sub
End Class
