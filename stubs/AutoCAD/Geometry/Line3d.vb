' Stand-in for the CAD host's unbounded straight line (Autodesk.AutoCAD.Geometry.Line3d and its base
' LinearEntity3d): a point and a direction, with the on-line, parallel and colinear tests; and for its
' bounded segment (LineSegment3d).
Namespace Geometry

    Public MustInherit Class LinearEntity3d
        Inherits Curve3d

        Protected m_Point As Point3d
        Protected m_Direction As Vector3d

        Public Overridable Function IsOn(ByVal point As Point3d) As Boolean
            Return IsOn(point, Tolerance.Standard)
        End Function

        ''' <summary>
        ''' True when the point lies within EqualPoint of the line.
        ''' </summary>
        Friend Function IsOn(ByVal point As Point3d, ByVal tolerance As Tolerance) As Boolean
            Dim d As Vector3d = m_Point.GetVectorTo(point)
            Return (d - d.DotProduct(m_Direction) * m_Direction).Length <= tolerance.EqualPoint
        End Function

        Public Overridable Function IsParallelTo(ByVal line As LinearEntity3d, ByVal tolerance As Tolerance) As Boolean
            Return m_Direction.IsParallelTo(line.m_Direction, tolerance)
        End Function

        Public Overridable Function IsColinearTo(ByVal line As LinearEntity3d) As Boolean
            Return IsColinearTo(line, Tolerance.Standard)
        End Function

        Public Overridable Function IsColinearTo(ByVal line As LinearEntity3d, ByVal tolerance As Tolerance) As Boolean
            Return IsParallelTo(line, tolerance) AndAlso IsOn(line.m_Point, tolerance)
        End Function

    End Class

    Public Class Line3d
        Inherits LinearEntity3d

        ''' <summary>
        ''' The line through both points.
        ''' </summary>
        Public Sub New(ByVal point1 As Point3d, ByVal point2 As Point3d)
            m_Point = point1
            m_Direction = point1.GetVectorTo(point2).GetNormal()
        End Sub

    End Class

    Public Class LineSegment3d
        Inherits LinearEntity3d

        Private ReadOnly m_Length As Double

        ''' <summary>
        ''' The segment between both points.
        ''' </summary>
        Public Sub New(ByVal point1 As Point3d, ByVal point2 As Point3d)
            m_Point = point1
            m_Direction = point1.GetVectorTo(point2).GetNormal()
            m_Length = point1.DistanceTo(point2)
        End Sub

        ''' <summary>
        ''' True when the point lies on the line between the ends, both within EqualPoint.
        ''' </summary>
        Public Overrides Function IsOn(ByVal point As Point3d) As Boolean
            Dim along As Double = m_Point.GetVectorTo(point).DotProduct(m_Direction)
            Return MyBase.IsOn(point) AndAlso along >= -Tolerance.Standard.EqualPoint AndAlso along <= m_Length + Tolerance.Standard.EqualPoint
        End Function

    End Class

End Namespace
