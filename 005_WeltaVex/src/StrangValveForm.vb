' Valve dialog that exposes its UC control through the UserControl override and sets the window
' caption to "Szelep" when it loads.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Public Class StrangValveForm
    Inherits EQConnFittingsForm

    Private Shared saveSystem As Integer = 2

    Public Overrides ReadOnly Property UserControl() As EQFittingBaseUserControl
        Get
            Return UC
        End Get
    End Property

    Private Sub EquipmentForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Text = "Szelep"
    End Sub

End Class
