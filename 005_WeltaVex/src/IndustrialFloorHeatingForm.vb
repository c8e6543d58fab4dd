''' <summary>
''' Lets the user pick one of three industrial floor heating family types from a combo box and
''' remembers the last confirmed pick in a shared field across form instances. Initialize fills the
''' combo and preselects the stored pick, so it is called before showing. Closing with OK copies the
''' combo value into the shared field, and SelectedFamilyType returns it only after an OK result.
''' </summary>
Public Class IndustrialFloorHeatingForm
    ''' <summary>
    ''' Shared, so the pick lives for the whole process; the first Initialize preselects
    ''' Industrial_Wet.
    ''' </summary>
    Private Shared m_Save_IndustrialFloorHeating_FamilyType As FloorHeatingForm.eFloorHeatingType = FloorHeatingForm.eFloorHeatingType.Industrial_Wet

    Public ReadOnly Property IndustrialFloorHeating_FamilyType As FloorHeatingForm.eFloorHeatingType
        Get
            Return FormSupport.GetComboValue(ComboBox_IndustrialFloorHeating_FamilyType)
        End Get
    End Property

    Public ReadOnly Property SelectedFamilyType As FloorHeatingForm.eFloorHeatingType
        Get
            ' Checks the result, not the combo, so a cancelled dialog gives Invalid while the
            ' earlier pick stays stored.
            If Me.DialogResult <> Windows.Forms.DialogResult.OK Then
                Return FloorHeatingForm.eFloorHeatingType.Invalid
            End If
            Return m_Save_IndustrialFloorHeating_FamilyType
        End Get
    End Property

    ''' <summary>
    ''' Each call adds the three items again, so a second call on one instance duplicates them.
    ''' </summary>
    Public Sub Initialize()

        Text = "Industrial FloorHeating"

        Dim CmbItem As Object

        CmbItem = New ComboItem(FloorHeatingForm.eFloorHeatingType.Industrial_Wet, "Wet type industrial floorheating")
        ComboBox_IndustrialFloorHeating_FamilyType.Items.Add(CmbItem)

        CmbItem = New ComboItem(FloorHeatingForm.eFloorHeatingType.Industrial_Dry, "Dry type industrial floorheating")
        ComboBox_IndustrialFloorHeating_FamilyType.Items.Add(CmbItem)

        CmbItem = New ComboItem(FloorHeatingForm.eFloorHeatingType.Industrial_Soil, "Soil heating system")
        ComboBox_IndustrialFloorHeating_FamilyType.Items.Add(CmbItem)

        FormSupport.SetComboValue(ComboBox_IndustrialFloorHeating_FamilyType, m_Save_IndustrialFloorHeating_FamilyType)

        Label_IndustrialFloorHeating_FamilyType.Text = "Industrial floorheating families"

    End Sub
    Private Sub IndustrialFloorHeatingForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
    Private Sub IndustrailFloorHeatingForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        If Me.DialogResult <> Windows.Forms.DialogResult.OK Then
            ' Any close other than OK, including the title bar close box, keeps the stored choice;
            ' SelectedFamilyType then returns Invalid.
        Else
            ' The combo is read only here, on OK.
            m_Save_IndustrialFloorHeating_FamilyType = Me.IndustrialFloorHeating_FamilyType
        End If

    End Sub
End Class
