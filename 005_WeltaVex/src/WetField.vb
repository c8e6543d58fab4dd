' Abstract wet field that makes each subclass compute its area for a given document. The ceiling
' field measures a polyline, and the wall field multiplies a line's length by its height.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Autocad.ApplicationServices
Imports WeltaVex.Objects
Public MustInherit Class WetField
    Inherits DryWetField

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal handle As Handle)
        MyBase.New(handle)
    End Sub


    <WrapperProperty( _
      Category:="Geometria", _
      Name:="Terület", _
      Description:="Terület", _
      Store:=False)> _
    Default Public MustOverride ReadOnly Property Area(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document) As Double

End Class
