' WallPiece is an elbow drawn with the elbow's own block contents plus a wall-mount mark. The mark
' is a circle of radius 15 around Position, lying in the plane perpendicular to connection 1. A
' line joins Position to the connection 1 point. The "WallPiece" table supplies its data.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry

Namespace Objects
'***************************************************************************************************************************************
'*** Falikorong
'****************************************************************************
Public Class WallPiece
    Inherits Elbow

#Region "Construction"

    Public Sub New()
    End Sub

    Public Sub New(ByVal h As Handle)
        MyBase.New(h)
    End Sub

#End Region

#Region "Overrides"

    Public Overrides ReadOnly Property TableName As String
        Get
            Return "WallPiece"
        End Get
    End Property

    Public Overrides ReadOnly Property NameOfType As String
        Get
            Return "Falikorong"
        End Get
    End Property

    Protected Overrides Sub CreateBTRInside(ByVal btr As BlockTableRecord, _
                                            ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        ' The base elbow geometry is drawn first, and this method only adds to the same block
        ' definition.
        MyBase.CreateBTRInside(btr, doc)

        ' Using connection 1's direction as the normal places the circle flat against the plane
        ' perpendicular to that connection; the radius is 15 drawing units.
        Dim fl As New Circle(Position, _
                            m_Connections(1).Vector, _
                            15)
        fl.Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)

        ' The line links the circle's centre to the connection 1 point, so the mark stays attached
        ' to that end.
        Dim line As New Line(Position, _
                             m_Connections(1).Point)

        line.Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)

        WrapperCache.Instance.AddToBlockTableRecord(doc, btr, fl)
        WrapperCache.Instance.AddToBlockTableRecord(doc, btr, line)
    End Sub

#End Region

End Class
End Namespace
