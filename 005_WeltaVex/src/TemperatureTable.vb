''' <summary>
''' Looks up fluid property values by temperature from fixed parallel lists. The constructor snaps
''' the given temperature to the nearest tabulated entry once, and each property then reads that
''' same index from its own list. The index is private and never changes, so another temperature
''' needs a new instance.
''' </summary>
Public Class TemperatureTable
    Sub New(ByVal temp As Double)

        ' VB runs the field initializers before this body, so temperatureList is already filled
        ' here. The strict less-than keeps the lower entry on a tie: 32.5 is 2.5 from both 30 and
        ' 35, so it stays at index 29 (30). Inputs below 1 snap to index 0 and inputs above 90
        ' snap to index 41.
        Dim diff As Double = Math.Abs(temp - temperatureList(0))
        Dim indexCurrent As Integer = 0
        For i As Integer = 1 To temperatureList.Length - 1
            If Math.Abs(temp - temperatureList(i)) < diff Then
                diff = Math.Abs(temp - temperatureList(i))
                indexCurrent = i
            End If
        Next
        Me.temperatureIndex = indexCurrent

    End Sub

    Private temperatureIndex As Integer

    ''' <summary>
    ''' 42 entries, spaced by 1 up to 30 and by 5 after that; every value list below has 42 entries
    ''' in the same order, so one index lines them up.
    ''' </summary>
    Private temperatureList() As Double = {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24, 25, 26, 27, 28, 29, 30, _
                                                                35, 40, 45, 50, 55, 60, 65, 70, 75, 80, 85, 90}

    Private surusegList() As Double = {999.87, 999.93, 999.99, 1000, 999.99, 999.97, 999.93, 999.88, 999.81, 999.73, 999.63, 999.52, 999.4, 999.27, 999.13, _
                                           999.13, 998.8, 998.62, 998.43, 998.23, 998.02, 997.8, 997.57, 997.32, 997.07, 996.81, 996.54, 996.26, 995.97, 995.67, _
                                           994.06, 992.24, 990.25, 988.07, 985.73, 983.24, 980.59, 977.81, 974.89, 971.83, 968.65, 965.34}

    Private feluletifesz() As Double = {75.49, 75.34, 75.04, 74.89, 74.75, 74.6, 74.45, 74.3, 74.15, 74.01, 73.86, 73.71, 73.56, 73.41, 73.26, _
                                    73.12, 72.97, 72.82, 72.67, 72.53, 72.38, 72.23, 72.08, 71.93, 71.78, 71.63, 71.48, 71.33, 71.18, 71.03, _
                                    70.29, 69.54, 68.6, 67.8, 66.9, 66, 65.1, 64.2, 63.3, 62.3, 0, 0}

    Private dinList() As Double = {0.001792, 0.001731, 0.001619, 0.001567, 0.001519, 0.001473, 0.001428, 0.001386, 0.001346, 0.001308, 0.001271, 0.001236, _
                                  0.001203, 0.001171, 0.00114, 0.001111, 0.001083, 0.001056, 0.00103, 0.001005, 0.000981, 0.000958, 0.000936, 0.000914, _
                                  0.000894, 0.000874, 0.000855, 0.000836, 0.000818, 0.000801, 0.000723, 0.000656, 0.000599, 0.000549, 0.000506, _
                                  0.000469, 0.000436, 0.000406, 0.00038, 0.000357, 0.000336, 0.000317}


    Private fajhoList() As Double = {4.2141, 4.2107, 4.2077, 4.2048, 4.2022, 4.1999, 4.1977, 4.1957, 4.1939, 4.1922, 4.1907, 4.1893, 4.188, 4.1869, 4.1858, _
                                      4.1849, 4.184, 4.1832, 4.1825, 4.1819, 4.1813, 4.1808, 4.1804, 4.18, 4.1796, 4.1793, 4.179, 4.1788, 4.1786, 4.1785, _
                                      4.1782, 4.1786, 4.1795, 4.1807, 4.1824, 4.1844, 4.1868, 4.1896, 4.1928, 4.1964, 4.2005, 4.2051}

    Public ReadOnly Property Suruseg() As Double
        Get
            Return Me.surusegList(temperatureIndex)
        End Get
    End Property

    Public ReadOnly Property DinamikaiViszkozitas() As Double
        Get
            Return Me.dinList(temperatureIndex)
        End Get
    End Property

    Public ReadOnly Property KinematikaiViszkozitas() As Double
        Get
            ' Computed from the other two lists rather than stored: at 20 the index is 19, giving
            ' 0.001005 / 998.23, about 1.007E-6.
            Return Me.DinamikaiViszkozitas / Me.Suruseg
        End Get
    End Property

    Public ReadOnly Property Fajho() As Double
        Get
            ' The stored entry is scaled by 1000: at 20 the entry 4.1819 returns 4181.9.
            Return Me.fajhoList(temperatureIndex) * 1000
        End Get
    End Property

End Class
