' Stand-in for the CAD host's circular arc (Autodesk.AutoCAD.Geometry.CircularArc3d): the arc through
' three points, giving its centre and radius.
Namespace Geometry

    Public Class CircularArc3d
        Inherits Curve3d

        Private m_Center As Point3d
        Private m_Radius As Double

        ''' <summary>
        ''' The arc from startPoint through pointOnArc to endPoint. Its centre is the circumcentre
        ''' of the three points: with a = start - end and b = on - end, centre = end +
        ''' ((|a|^2 b - |b|^2 a) x (a x b)) / (2 |a x b|^2).
        ''' </summary>
        Public Sub New(ByVal startPoint As Point3d, ByVal pointOnArc As Point3d, ByVal endPoint As Point3d)
            Dim a As Vector3d = startPoint - endPoint
            Dim b As Vector3d = pointOnArc - endPoint
            Dim axb As Vector3d = a.CrossProduct(b)
            Dim w As Vector3d = (a.DotProduct(a) * b - b.DotProduct(b) * a).CrossProduct(axb)
            m_Center = endPoint + w / (2 * axb.DotProduct(axb))
            m_Radius = m_Center.DistanceTo(startPoint)
        End Sub

        Public ReadOnly Property Center() As Point3d
            Get
                Return m_Center
            End Get
        End Property

        Public ReadOnly Property Radius() As Double
            Get
                Return m_Radius
            End Get
        End Property

    End Class

End Namespace
