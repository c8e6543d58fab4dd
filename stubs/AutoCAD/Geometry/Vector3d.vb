' Stand-in for the CAD host's 3D vector (Autodesk.AutoCAD.Geometry.Vector3d): directions and
' offsets with their arithmetic, angles (radians, counter-clockwise about a reference axis),
' rotation, transforms and the parallel/perpendicular tests within a tolerance.
Namespace Geometry

    Public Structure Vector3d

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

        Public Shared ReadOnly Property XAxis() As Vector3d
            Get
                Return New Vector3d(1, 0, 0)
            End Get
        End Property

        Public Shared ReadOnly Property YAxis() As Vector3d
            Get
                Return New Vector3d(0, 1, 0)
            End Get
        End Property

        Public Shared ReadOnly Property ZAxis() As Vector3d
            Get
                Return New Vector3d(0, 0, 1)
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

        Public ReadOnly Property Length() As Double
            Get
                Return Math.Sqrt(m_X * m_X + m_Y * m_Y + m_Z * m_Z)
            End Get
        End Property

        ''' <summary>
        ''' The unit vector of this direction; a zero vector stays zero.
        ''' </summary>
        Public Function GetNormal() As Vector3d
            Dim l As Double = Length
            If l = 0 Then Return Me
            Return Me / l
        End Function

        Public Function DotProduct(ByVal v As Vector3d) As Double
            Return m_X * v.m_X + m_Y * v.m_Y + m_Z * v.m_Z
        End Function

        Public Function CrossProduct(ByVal v As Vector3d) As Vector3d
            Return New Vector3d(m_Y * v.m_Z - m_Z * v.m_Y, m_Z * v.m_X - m_X * v.m_Z, m_X * v.m_Y - m_Y * v.m_X)
        End Function

        ''' <summary>
        ''' The angle between the two directions, 0 to pi.
        ''' </summary>
        Public Function GetAngleTo(ByVal v As Vector3d) As Double
            Return Math.Atan2(CrossProduct(v).Length, DotProduct(v))
        End Function

        ''' <summary>
        ''' The angle that turns this vector onto v counter-clockwise when looking down the
        ''' reference axis, 0 to 2*pi.
        ''' </summary>
        Public Function GetAngleTo(ByVal v As Vector3d, ByVal referenceVector As Vector3d) As Double
            Dim a As Double = GetAngleTo(v)
            If CrossProduct(v).DotProduct(referenceVector) < 0 Then a = 2 * Math.PI - a
            Return a
        End Function

        ''' <summary>
        ''' A unit vector at right angles to this one: in the XY plane, turned a quarter
        ''' counter-clockwise; for a vector along Z, the X axis.
        ''' </summary>
        Public Function GetPerpendicularVector() As Vector3d
            If m_X = 0 And m_Y = 0 Then Return XAxis
            Return New Vector3d(-m_Y, m_X, 0).GetNormal()
        End Function

        ''' <summary>
        ''' This vector turned by angle (radians, right-handed) about axis.
        ''' </summary>
        Public Function RotateBy(ByVal angle As Double, ByVal axis As Vector3d) As Vector3d
            Return TransformBy(Matrix3d.Rotation(angle, axis, Point3d.Origin))
        End Function

        ''' <summary>
        ''' The vector under the matrix's linear part (translation does not move a vector).
        ''' </summary>
        Public Function TransformBy(ByVal leftSide As Matrix3d) As Vector3d
            Return New Vector3d(leftSide(0, 0) * m_X + leftSide(0, 1) * m_Y + leftSide(0, 2) * m_Z,
                                leftSide(1, 0) * m_X + leftSide(1, 1) * m_Y + leftSide(1, 2) * m_Z,
                                leftSide(2, 0) * m_X + leftSide(2, 1) * m_Y + leftSide(2, 2) * m_Z)
        End Function

        ''' <summary>
        ''' The vector projected onto the plane whose normal is planeNormal.
        ''' </summary>
        Public Function OrthoProjectTo(ByVal planeNormal As Vector3d) As Vector3d
            Dim n As Vector3d = planeNormal.GetNormal()
            Return Me - DotProduct(n) * n
        End Function

        Public Function IsZeroLength() As Boolean
            Return IsZeroLength(Tolerance.Standard)
        End Function

        Public Function IsZeroLength(ByVal tolerance As Tolerance) As Boolean
            Return Length <= tolerance.EqualVector
        End Function

        Public Function IsParallelTo(ByVal v As Vector3d) As Boolean
            Return IsParallelTo(v, Tolerance.Standard)
        End Function

        Public Function IsParallelTo(ByVal v As Vector3d, ByVal tolerance As Tolerance) As Boolean
            Return GetNormal().CrossProduct(v.GetNormal()).Length <= tolerance.EqualVector
        End Function

        Public Function IsCodirectionalTo(ByVal v As Vector3d) As Boolean
            Return IsCodirectionalTo(v, Tolerance.Standard)
        End Function

        Public Function IsCodirectionalTo(ByVal v As Vector3d, ByVal tolerance As Tolerance) As Boolean
            Return (GetNormal() - v.GetNormal()).Length <= tolerance.EqualVector
        End Function

        Public Function IsPerpendicularTo(ByVal v As Vector3d) As Boolean
            Return IsPerpendicularTo(v, Tolerance.Standard)
        End Function

        Public Function IsPerpendicularTo(ByVal v As Vector3d, ByVal tolerance As Tolerance) As Boolean
            Return Math.Abs(GetNormal().DotProduct(v.GetNormal())) <= tolerance.EqualVector
        End Function

        Public Shared Operator +(ByVal a As Vector3d, ByVal b As Vector3d) As Vector3d
            Return New Vector3d(a.m_X + b.m_X, a.m_Y + b.m_Y, a.m_Z + b.m_Z)
        End Operator

        Public Shared Operator -(ByVal a As Vector3d, ByVal b As Vector3d) As Vector3d
            Return New Vector3d(a.m_X - b.m_X, a.m_Y - b.m_Y, a.m_Z - b.m_Z)
        End Operator

        Public Shared Operator -(ByVal a As Vector3d) As Vector3d
            Return New Vector3d(-a.m_X, -a.m_Y, -a.m_Z)
        End Operator

        Public Shared Operator *(ByVal d As Double, ByVal v As Vector3d) As Vector3d
            Return New Vector3d(d * v.m_X, d * v.m_Y, d * v.m_Z)
        End Operator

        Public Shared Operator *(ByVal v As Vector3d, ByVal d As Double) As Vector3d
            Return d * v
        End Operator

        Public Shared Operator /(ByVal v As Vector3d, ByVal d As Double) As Vector3d
            Return New Vector3d(v.m_X / d, v.m_Y / d, v.m_Z / d)
        End Operator

        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "({0},{1},{2})", m_X, m_Y, m_Z)
        End Function

    End Structure

End Namespace
