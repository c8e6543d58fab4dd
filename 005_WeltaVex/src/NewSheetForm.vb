''' <summary>
''' Asks for the name, number, title and description of a new sheet. An empty title becomes the
''' name in Project.AddSheet.
''' </summary>
Public Class NewSheetForm

    Public ReadOnly Property SheetName() As String
        Get
            Return NameTextBox.Text
        End Get
    End Property

    Public ReadOnly Property Number() As String
        Get
            Return NumberTextBox.Text
        End Get
    End Property

    Public ReadOnly Property Title() As String
        Get
            Return TitleTextBox.Text
        End Get
    End Property

    Public ReadOnly Property Description() As String
        Get
            Return DescriptionTextBox.Text
        End Get
    End Property

    Private Sub NewSheetForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only OK is checked: the sheet needs a name.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            ErrorProvider.Clear()
            If NameTextBox.Text.Equals("") Then
                ErrorProvider.SetError(NameTextBox, "A név után kell érték!")
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub NewSheetForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Új lap"
        NameLabel.Text = "Lap neve:"
        NumberLabel.Text = "Szám:"
        TitleLabel.Text = "Cím:"
        DescriptionLabel.Text = "Leírás:"
        OKButton.Text = "OK"
        CancelBtn.Text = "Mégsem"
    End Sub
End Class
