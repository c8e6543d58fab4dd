''' <summary>
''' Asks for a name and a description; the caller sets the caption and the label texts.
''' </summary>
Public Class NameDescForm

    Public ReadOnly Property NameText() As String
        Get
            Return NameTextBox.Text
        End Get
    End Property

    Public ReadOnly Property Description() As String
        Get
            Return DescriptionTextBox.Text
        End Get
    End Property

    Private Sub NameDescForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only OK is checked: the name must not be empty.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            ErrorProvider.Clear()
            If NameTextBox.Text.Equals("") Then
                ErrorProvider.SetError(NameTextBox, "A név után kell érték!")
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub NameDescForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        OKButton.Text = "OK"
        CancelBtn.Text = "Mégsem"
    End Sub
End Class
