' Holds a PipeSystem reference together with an integer index, both set once by the constructor.
Option Compare Text

Imports WeltaVex.Objects

Public Class Floorheating_Or_DrywetGroup
    Public ps As PipeSystem
    Public whichcircle As Integer
    Public Sub New(ByVal fhordwg As PipeSystem, ByVal i As Integer)
        ps = fhordwg
        whichcircle = i
    End Sub
End Class
