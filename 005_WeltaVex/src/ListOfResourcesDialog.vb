''' <summary>
''' Asks how the material list counts the pipes: in coils or in straight pieces.
''' </summary>
Public Class ListOfResourcesDialog

    Public Function getListOfResourcesDialogResult() As ListOfResourcesDialogResult
        Dim r As New ListOfResourcesDialogResult
        r.Coil = CoilRadioButton.Checked
        r.Piece = PieceRadioButton.Checked
        Return r
    End Function

    Private Sub ListOfResourcesDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Anyaglista"
        PipeGroupBox.Text = "Csövek listázása"
        CoilRadioButton.Text = "Tekercsben"
        PieceRadioButton.Text = "Szálban"
        OKButton.Text = "OK"
        CancelBtn.Text = "Mégsem"
    End Sub
End Class

''' <summary>
''' The settings of one material list.
''' </summary>
Public Class ListOfResourcesDialogResult
    Public Coil As Boolean
    Public Piece As Boolean
End Class
