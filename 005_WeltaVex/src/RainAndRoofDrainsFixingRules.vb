''' <summary>
''' Shared constants for fixing rain and roof drain pipes. The dictionary maps a pipe diameter to a
''' support distance that grows with diameter (110 gives 1100) and stays at 2000 from 200 up to 315,
''' the enum groups diameters into three rail types, and the remaining fields hold per-type fix
''' distances, unit lengths and a diameter threshold.
''' </summary>
Public Class RainAndRoofDrainsFixingRules
    Public Enum eVDSINByDN
        eVDSIN2830T_DN40_DN63
        eVDSIN3840T_DN75_DN90
        eVDSIN3840T_DN110_DN315
    End Enum

    Public Shared ReadOnly m_dictSimpleSupportDistByDiam As New Dictionary(Of Integer, Integer) From {
            {40, 800},
            {50, 800},
            {56, 800},
            {63, 800},
            {75, 800},
            {90, 900},
            {110, 1100},
            {125, 1250},
            {160, 1600},
            {200, 2000},
            {250, 2000},
            {315, 2000}
        }

    Public Shared ReadOnly m_nFixDist_VDSIN2830T_DN40_DN63 As Integer = 3
    Public Shared ReadOnly m_nFixDist_VDSIN3840T_DN75_DN90 As Integer = 3
    Public Shared ReadOnly m_nFixDist_VDSIN3840T_DN110_DN315 As Integer = 2
    Public Shared ReadOnly m_nUnitLengthOfRail As Integer = 4  '4m unit lengths
    Public Shared ReadOnly m_nStartDiamForDoubleVDEM As Integer = 250
    Public Shared ReadOnly m_nVDPipeUnitLength As Integer = 5  '5m unit lengths

End Class
