' Stand-in for the CAD host's 3D transform (Autodesk.AutoCAD.Geometry.Matrix3d): a 4x4 affine matrix
' applied to column vectors (point' = M * point), with the transforms the plug-in builds:
' displacement, rotation (radians, right-handed about the axis), mirroring in a plane, uniform
' scaling, coordinate-system alignment and plane-to-world, plus inverse and products.
Namespace Geometry

    Public Structure Matrix3d

        ' Row-major elements; Nothing (a matrix that was never set) counts as the identity.
        Private m_E As Double()

        Private Sub New(ByVal e As Double())
            m_E = e
        End Sub

        ''' <summary>
        ''' Element at row, column (0 to 3 each).
        ''' </summary>
        Friend Default ReadOnly Property Item(ByVal row As Integer, ByVal column As Integer) As Double
            Get
                If m_E Is Nothing Then Return If(row = column, 1.0, 0.0)
                Return m_E(row * 4 + column)
            End Get
        End Property

        ''' <summary>
        ''' The matrix whose columns are the three axes and the origin.
        ''' </summary>
        Private Shared Function FromAxes(ByVal origin As Point3d, ByVal x As Vector3d, ByVal y As Vector3d, ByVal z As Vector3d) As Matrix3d
            Return New Matrix3d(New Double() {x.X, y.X, z.X, origin.X,
                                              x.Y, y.Y, z.Y, origin.Y,
                                              x.Z, y.Z, z.Z, origin.Z,
                                              0, 0, 0, 1})
        End Function

        Public Shared ReadOnly Property Identity() As Matrix3d
            Get
                Return FromAxes(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis)
            End Get
        End Property

        Public Shared Function Displacement(ByVal vector As Vector3d) As Matrix3d
            Return FromAxes(Point3d.Origin + vector, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis)
        End Function

        ''' <summary>
        ''' Turns by angle about the line through center along axis, counter-clockwise when looking
        ''' down the axis.
        ''' </summary>
        Public Shared Function Rotation(ByVal angle As Double, ByVal axis As Vector3d, ByVal center As Point3d) As Matrix3d
            Dim u As Vector3d = axis.GetNormal()
            Dim c As Double = Math.Cos(angle)
            Dim s As Double = Math.Sin(angle)
            ' Each column is the image of a world axis e: e*c + (u x e)*s + u*(u.e)*(1-c).
            Dim cols(2) As Vector3d
            Dim axes As Vector3d() = {Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis}
            For i As Integer = 0 To 2
                cols(i) = c * axes(i) + s * u.CrossProduct(axes(i)) + ((1 - c) * u.DotProduct(axes(i))) * u
            Next
            Return AboutPoint(cols(0), cols(1), cols(2), center)
        End Function

        ''' <summary>
        ''' Uniform scaling by factor with center staying in place.
        ''' </summary>
        Public Shared Function Scaling(ByVal scaleAll As Double, ByVal center As Point3d) As Matrix3d
            Return AboutPoint(scaleAll * Vector3d.XAxis, scaleAll * Vector3d.YAxis, scaleAll * Vector3d.ZAxis, center)
        End Function

        ''' <summary>
        ''' Reflection in the plane.
        ''' </summary>
        Public Shared Function Mirroring(ByVal plane As Plane) As Matrix3d
            Dim n As Vector3d = plane.Normal
            Dim cols(2) As Vector3d
            Dim axes As Vector3d() = {Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis}
            For i As Integer = 0 To 2
                cols(i) = axes(i) - (2 * n.DotProduct(axes(i))) * n
            Next
            Return AboutPoint(cols(0), cols(1), cols(2), plane.Origin)
        End Function

        ''' <summary>
        ''' The linear map given by the column images, applied so that center stays fixed.
        ''' </summary>
        Private Shared Function AboutPoint(ByVal x As Vector3d, ByVal y As Vector3d, ByVal z As Vector3d, ByVal center As Point3d) As Matrix3d
            Dim c As Vector3d = Point3d.Origin.GetVectorTo(center)
            Dim moved As Vector3d = c.X * x + c.Y * y + c.Z * z
            Return FromAxes(center - moved, x, y, z)
        End Function

        ''' <summary>
        ''' Takes the coordinate system (fromOrigin, fromX, fromY, fromZ) onto (toOrigin, toX, toY,
        ''' toZ): a point with given coordinates in the first gets the same coordinates in the
        ''' second. The axes are taken as directions (unit length).
        ''' </summary>
        Public Shared Function AlignCoordinateSystem(ByVal fromOrigin As Point3d, ByVal fromXAxis As Vector3d, ByVal fromYAxis As Vector3d, ByVal fromZAxis As Vector3d,
                                                     ByVal toOrigin As Point3d, ByVal toXAxis As Vector3d, ByVal toYAxis As Vector3d, ByVal toZAxis As Vector3d) As Matrix3d
            Dim source As Matrix3d = FromAxes(fromOrigin, fromXAxis.GetNormal(), fromYAxis.GetNormal(), fromZAxis.GetNormal())
            Dim target As Matrix3d = FromAxes(toOrigin, toXAxis.GetNormal(), toYAxis.GetNormal(), toZAxis.GetNormal())
            Return target * source.Inverse()
        End Function

        ''' <summary>
        ''' Takes plane coordinates (along the plane's axes and normal) to world coordinates.
        ''' </summary>
        Public Shared Function PlaneToWorld(ByVal plane As Plane) As Matrix3d
            Return FromAxes(plane.Origin, plane.UAxis, plane.VAxis, plane.Normal)
        End Function

        ''' <summary>
        ''' The origin and axes this matrix takes the world system to.
        ''' </summary>
        Public ReadOnly Property CoordinateSystem3d() As CoordinateSystem3d
            Get
                Return New CoordinateSystem3d(New Point3d(Me(0, 3), Me(1, 3), Me(2, 3)),
                                              New Vector3d(Me(0, 0), Me(1, 0), Me(2, 0)),
                                              New Vector3d(Me(0, 1), Me(1, 1), Me(2, 1)),
                                              New Vector3d(Me(0, 2), Me(1, 2), Me(2, 2)))
            End Get
        End Property

        ''' <summary>
        ''' leftSide * this: this transform first, then leftSide.
        ''' </summary>
        Public Function PreMultiplyBy(ByVal leftSide As Matrix3d) As Matrix3d
            Return leftSide * Me
        End Function

        ''' <summary>
        ''' Gauss-Jordan elimination with partial pivoting.
        ''' </summary>
        Public Function Inverse() As Matrix3d
            Dim a(3, 7) As Double
            For r As Integer = 0 To 3
                For c As Integer = 0 To 3
                    a(r, c) = Me(r, c)
                Next
                a(r, 4 + r) = 1
            Next
            For c As Integer = 0 To 3
                Dim p As Integer = c
                For r As Integer = c + 1 To 3
                    If Math.Abs(a(r, c)) > Math.Abs(a(p, c)) Then p = r
                Next
                For k As Integer = 0 To 7
                    Dim t As Double = a(c, k) : a(c, k) = a(p, k) : a(p, k) = t
                Next
                Dim d As Double = a(c, c)
                For k As Integer = 0 To 7
                    a(c, k) /= d
                Next
                For r As Integer = 0 To 3
                    If r <> c Then
                        Dim f As Double = a(r, c)
                        For k As Integer = 0 To 7
                            a(r, k) -= f * a(c, k)
                        Next
                    End If
                Next
            Next
            Dim e(15) As Double
            For r As Integer = 0 To 3
                For c As Integer = 0 To 3
                    e(r * 4 + c) = a(r, 4 + c)
                Next
            Next
            Return New Matrix3d(e)
        End Function

        Public Shared Operator *(ByVal a As Matrix3d, ByVal b As Matrix3d) As Matrix3d
            Dim e(15) As Double
            For r As Integer = 0 To 3
                For c As Integer = 0 To 3
                    Dim s As Double = 0
                    For k As Integer = 0 To 3
                        s += a(r, k) * b(k, c)
                    Next
                    e(r * 4 + c) = s
                Next
            Next
            Return New Matrix3d(e)
        End Operator

    End Structure

End Namespace
