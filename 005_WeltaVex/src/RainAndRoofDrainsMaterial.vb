''' <summary>
''' Material counters for rain and roof drains. VDPL75 holds string labels and integer counts that
''' start at empty and zero, and RainAndRoofDrainsMaterial owns one VDPL75 plus dictionaries keyed
''' by rail type or by diameter string. The constructor and clear both end with
''' InitializePipeLengthDictionaries, so after either call the three rail-type dictionaries hold
''' every enum value at 0.0 while the four diameter dictionaries are empty.
''' </summary>
Public Class VDPL75
    Public m_strFamily As String = ""
    Public m_strDiameter As String = ""

    Public m_nVDPL_BITUMEN As Integer = 0
    Public m_nVDPL_VBC75 As Integer = 0
    Public m_nVDPL_DN75 As Integer = 0
    Public m_nVDPL_DN75_PVC As Integer = 0
    Public m_nVDPL_DN75_FPO As Integer = 0

    Public m_nVDHM_HE As Integer = 0
End Class

Public Class RainAndRoofDrainsMaterial
    Public m_pVDPL75 As VDPL75

    ''' <summary>
    ''' Readers can index these three by any eVDSINByDN value without a ContainsKey check, since
    ''' initialisation gives each value an entry.
    ''' </summary>
    Public m_dictRailTypeToPipeLength_for_Concrete As Dictionary(Of RainAndRoofDrainsFixingRules.eVDSINByDN, Double)
    Public m_dictRailTypeToPipeLength_for_Trapezoidal As Dictionary(Of RainAndRoofDrainsFixingRules.eVDSINByDN, Double)
    Public m_dictRailTypeToPipeLength As Dictionary(Of RainAndRoofDrainsFixingRules.eVDSINByDN, Double)
    Public m_dictDiamToPcs_VDEK As Dictionary(Of String, Integer)
    Public m_dictDiamToPcs_VDEM As Dictionary(Of String, Integer)
    Public m_dictDiamToPcs_Welds As Dictionary(Of String, Integer)
    Public m_dictDiamToPcs_Fixes As Dictionary(Of String, Integer)

    Public Sub New()
        m_pVDPL75 = New VDPL75

        m_dictRailTypeToPipeLength_for_Concrete = New Dictionary(Of RainAndRoofDrainsFixingRules.eVDSINByDN, Double)
        m_dictRailTypeToPipeLength_for_Trapezoidal = New Dictionary(Of RainAndRoofDrainsFixingRules.eVDSINByDN, Double)
        m_dictRailTypeToPipeLength = New Dictionary(Of RainAndRoofDrainsFixingRules.eVDSINByDN, Double)
        m_dictDiamToPcs_VDEK = New Dictionary(Of String, Integer)
        m_dictDiamToPcs_VDEM = New Dictionary(Of String, Integer)
        m_dictDiamToPcs_Welds = New Dictionary(Of String, Integer)
        m_dictDiamToPcs_Fixes = New Dictionary(Of String, Integer)

        ' Initialize pipe length dictionaries
        InitializePipeLengthDictionaries()
    End Sub

    ''' <summary>
    ''' Empties the diameter dictionaries and zeroes the rail-type ones, but leaves m_pVDPL75 and
    ''' its counts untouched.
    ''' </summary>
    Public Sub clear()
        m_dictRailTypeToPipeLength_for_Concrete.Clear()
        m_dictRailTypeToPipeLength_for_Trapezoidal.Clear()
        m_dictRailTypeToPipeLength.Clear()
        m_dictDiamToPcs_VDEK.Clear()
        m_dictDiamToPcs_VDEM.Clear()
        m_dictDiamToPcs_Welds.Clear()
        m_dictDiamToPcs_Fixes.Clear()

        ' Reinitialize pipe length dictionaries
        InitializePipeLengthDictionaries()
    End Sub

    Private Sub InitializePipeLengthDictionaries()
        ' Initialize pipe lengths for each enum value
        For Each railType As RainAndRoofDrainsFixingRules.eVDSINByDN In [Enum].GetValues(GetType(RainAndRoofDrainsFixingRules.eVDSINByDN))
            ' Indexer assignment adds or overwrites, so this also works on filled dictionaries,
            ' and enumerating the enum gives a new eVDSINByDN member its 0.0 entry with no edit
            ' here.
            m_dictRailTypeToPipeLength_for_Concrete(railType) = 0.0
            m_dictRailTypeToPipeLength_for_Trapezoidal(railType) = 0.0
            m_dictRailTypeToPipeLength(railType) = 0.0
        Next
    End Sub
End Class
