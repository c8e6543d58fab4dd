''' <summary>
''' The values are implicit, 0 to 8 in order, so inserting a member shifts every later value.
''' </summary>
Public Enum PipeSys
    Cold
    Hot
    HS
    HR
    Circulate
    Soil
    FS
    FR
    RainDrain
    ' Names used by the section plan for the same systems
    Hot_Water = Hot
    Hot_Water_Circ = Circulate
    Heating_Feed = HS
    Heating_Return = HR
    Sewage = Soil
End Enum
