' Holds one diameter, stored as text, with a flag marking it required.
Namespace WaterCalculation
    Public Class Diameters
        Public diameter As String
        ''' <summary>
        ''' Starts False, so a new instance counts as not required until set.
        ''' </summary>
        Public isRequired As Boolean = False
    End Class
End Namespace
