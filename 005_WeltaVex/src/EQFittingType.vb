''' <summary>
''' Kinds of equipment or fitting item, numbered from zero.
''' </summary>
Public Enum EQFittingType
    Equipment = 0
    Fitting = 1
    EquipmentFitting = 2
    Radiator = 3
    RoofDrainPC = 4
End Enum
