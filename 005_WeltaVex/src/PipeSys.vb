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
End Enum
