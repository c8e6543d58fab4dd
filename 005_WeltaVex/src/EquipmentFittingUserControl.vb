''' <summary>
''' Overrides EQFittingType so this control always reports the EquipmentFitting kind.
''' </summary>
Public Class EquipmentFittingUserControl
    Public Overrides ReadOnly Property EQFittingType() As EQFittingType
        Get
            Return Global.WeltaVex.EQFittingType.EquipmentFitting
        End Get
    End Property
End Class
