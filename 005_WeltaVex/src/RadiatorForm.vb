Option Compare Text

''' <summary>
''' Radiator dialog; its two connections are the valves RadiatorUserControl chooses.
''' </summary>
Public Class RadiatorForm

    Public Overrides ReadOnly Property UserControl As EQFittingBaseUserControl
        Get
            Return UC
        End Get
    End Property

    ''' <summary>
    ''' The connection list follows the chosen valves (RadiatorUserControl calls SetConnected), not
    ''' the radiator type.
    ''' </summary>
    Public Overrides Sub TypeIdChanged(ByVal t As Type, ByVal typeId As String)
    End Sub

    Private Sub RadiatorForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Radiátor"
    End Sub
End Class
