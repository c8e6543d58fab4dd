' Dialog for one integer distance: Load seeds the spin box from shared bDistance, BreakDistance
' reads the box live, and closing writes it back so the next instance reopens with the last value.
Option Compare Text
Public Class GroundPlan

    ''' <summary>
    ''' Shared by all instances; starts at 150.
    ''' </summary>
    Public Shared bDistance As Integer = 150
    Public ReadOnly Property BreakDistance As Integer
        Get
            Return CInt(Me.NumericUpDown1.Value)
        End Get
    End Property


    Private Sub GroundPlan_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.OkButton.Text = "OK"
        Me.CancelButton.Text = "Mégsem"
        Me.GroundPlanTxt.Text = "Törési távolság [mm]"
        Me.NumericUpDown1.Value = bDistance

    End Sub

    Private Sub NumericUpDown1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        bDistance = CInt(Me.NumericUpDown1.Value)

    End Sub


    Private Sub GroundPlan_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Runs on every close, OK or Cancel alike, so a cancelled value is kept too.
        bDistance = CInt(Me.NumericUpDown1.Value)
    End Sub
End Class
