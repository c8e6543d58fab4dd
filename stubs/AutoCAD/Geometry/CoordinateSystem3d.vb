' Stand-in for the CAD host's coordinate system value (Autodesk.AutoCAD.Geometry.CoordinateSystem3d):
' an origin with X, Y and Z axes, as a UCS matrix gives it.
Namespace Geometry

    Public Structure CoordinateSystem3d

        Private m_Origin As Point3d
        Private m_X As Vector3d
        Private m_Y As Vector3d
        Private m_Z As Vector3d

        ''' <summary>
        ''' Z is the right-handed normal of X and Y.
        ''' </summary>
        Public Sub New(ByVal origin As Point3d, ByVal xAxis As Vector3d, ByVal yAxis As Vector3d)
            Me.New(origin, xAxis, yAxis, xAxis.CrossProduct(yAxis).GetNormal())
        End Sub

        Friend Sub New(ByVal origin As Point3d, ByVal xAxis As Vector3d, ByVal yAxis As Vector3d, ByVal zAxis As Vector3d)
            m_Origin = origin
            m_X = xAxis
            m_Y = yAxis
            m_Z = zAxis
        End Sub

        Public ReadOnly Property Origin() As Point3d
            Get
                Return m_Origin
            End Get
        End Property

        Public ReadOnly Property Xaxis() As Vector3d
            Get
                Return m_X
            End Get
        End Property

        Public ReadOnly Property Yaxis() As Vector3d
            Get
                Return m_Y
            End Get
        End Property

        Public ReadOnly Property Zaxis() As Vector3d
            Get
                Return m_Z
            End Get
        End Property

    End Structure

End Namespace
