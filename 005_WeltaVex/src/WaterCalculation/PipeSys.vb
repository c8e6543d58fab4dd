Namespace WaterCalculation
    ''' <summary>
    ''' Explicit numbers, not in listed order. Integer System values are compared against them.
    ''' </summary>
    Public Enum PipeSys
        Cold = 0
        HS = 2
        HR = 3
        Hot = 1
        Circulate = 4
        Soil = 5
        FS = 6
        FR = 7
        RainDrain = 8
    End Enum
End Namespace
