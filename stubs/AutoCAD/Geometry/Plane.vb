' Stand-in for the CAD host's infinite plane (Autodesk.AutoCAD.Geometry.Plane): an origin, a unit
' normal and two in-plane unit axes (U, V) that give 2D coordinates in the plane.
Namespace Geometry

    Public Class Plane
        Inherits Surface

        Private m_Origin As Point3d
        Private m_U As Vector3d
        Private m_V As Vector3d
        Private m_Normal As Vector3d

        ''' <summary>
        ''' The plane through origin at right angles to normal. Its U axis follows the arbitrary
        ''' axis rule of drawing files: world Y x normal when the normal is near Z, else world
        ''' Z x normal; so a plane with normal Z has the world X and Y axes.
        ''' </summary>
        Public Sub New(ByVal origin As Point3d, ByVal normal As Vector3d)
            Dim n As Vector3d = normal.GetNormal()
            Dim u As Vector3d
            If Math.Abs(n.X) < 1 / 64 And Math.Abs(n.Y) < 1 / 64 Then
                u = Vector3d.YAxis.CrossProduct(n)
            Else
                u = Vector3d.ZAxis.CrossProduct(n)
            End If
            SetAxes(origin, u.GetNormal(), n)
        End Sub

        ''' <summary>
        ''' The plane through origin spanned by uAxis and vAxis; U runs along uAxis.
        ''' </summary>
        Public Sub New(ByVal origin As Point3d, ByVal uAxis As Vector3d, ByVal vAxis As Vector3d)
            SetAxes(origin, uAxis.GetNormal(), uAxis.CrossProduct(vAxis).GetNormal())
        End Sub

        Private Sub SetAxes(ByVal origin As Point3d, ByVal u As Vector3d, ByVal n As Vector3d)
            m_Origin = origin
            m_Normal = n
            m_U = u
            m_V = n.CrossProduct(u)
        End Sub

        Public ReadOnly Property Normal() As Vector3d
            Get
                Return m_Normal
            End Get
        End Property

        Friend ReadOnly Property Origin() As Point3d
            Get
                Return m_Origin
            End Get
        End Property

        Friend ReadOnly Property UAxis() As Vector3d
            Get
                Return m_U
            End Get
        End Property

        Friend ReadOnly Property VAxis() As Vector3d
            Get
                Return m_V
            End Get
        End Property

        Public Function DistanceTo(ByVal point As Point3d) As Double
            Return Math.Abs(m_Origin.GetVectorTo(point).DotProduct(m_Normal))
        End Function

    End Class

End Namespace
