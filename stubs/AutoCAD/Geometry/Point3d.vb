' Stand-in for the CAD host's 3D point (Autodesk.AutoCAD.Geometry.Point3d): world coordinates with
' distances, vectors between points, transforms and projection into a plane.
Namespace Geometry

    ''' <summary>
    ''' This stub gives only the members listed here; AutoCAD's Point3d also has IsEqualTo, the =
    ''' operator and GetAsVector.
    ''' </summary>
    Public Structure Point3d

        Private m_X As Double
        Private m_Y As Double
        Private m_Z As Double

        Public Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double)
            m_X = x
            m_Y = y
            m_Z = z
        End Sub

        Public Sub New(ByVal xyz As Double())
            Me.New(xyz(0), xyz(1), xyz(2))
        End Sub

        Public Shared ReadOnly Property Origin() As Point3d
            Get
                Return New Point3d(0, 0, 0)
            End Get
        End Property

        Public ReadOnly Property X() As Double
            Get
                Return m_X
            End Get
        End Property

        Public ReadOnly Property Y() As Double
            Get
                Return m_Y
            End Get
        End Property

        Public ReadOnly Property Z() As Double
            Get
                Return m_Z
            End Get
        End Property

        Public Function DistanceTo(ByVal point As Point3d) As Double
            Return GetVectorTo(point).Length
        End Function

        Public Function GetVectorTo(ByVal point As Point3d) As Vector3d
            Return New Vector3d(point.m_X - m_X, point.m_Y - m_Y, point.m_Z - m_Z)
        End Function

        Public Function TransformBy(ByVal leftSide As Matrix3d) As Point3d
            Return New Point3d(leftSide(0, 0) * m_X + leftSide(0, 1) * m_Y + leftSide(0, 2) * m_Z + leftSide(0, 3),
                               leftSide(1, 0) * m_X + leftSide(1, 1) * m_Y + leftSide(1, 2) * m_Z + leftSide(1, 3),
                               leftSide(2, 0) * m_X + leftSide(2, 1) * m_Y + leftSide(2, 2) * m_Z + leftSide(2, 3))
        End Function

        ''' <summary>
        ''' The point's coordinates along the plane's own axes (the point is projected onto the
        ''' plane).
        ''' </summary>
        Public Function Convert2d(ByVal plane As Plane) As Point2d
            Dim d As Vector3d = plane.Origin.GetVectorTo(Me)
            Return New Point2d(d.DotProduct(plane.UAxis), d.DotProduct(plane.VAxis))
        End Function

        Public Shared Operator +(ByVal p As Point3d, ByVal v As Vector3d) As Point3d
            Return New Point3d(p.m_X + v.X, p.m_Y + v.Y, p.m_Z + v.Z)
        End Operator

        Public Shared Operator -(ByVal p As Point3d, ByVal v As Vector3d) As Point3d
            Return New Point3d(p.m_X - v.X, p.m_Y - v.Y, p.m_Z - v.Z)
        End Operator

        Public Shared Operator -(ByVal p As Point3d, ByVal q As Point3d) As Vector3d
            Return q.GetVectorTo(p)
        End Operator

        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "({0},{1},{2})", m_X, m_Y, m_Z)
        End Function

    End Structure

End Namespace
