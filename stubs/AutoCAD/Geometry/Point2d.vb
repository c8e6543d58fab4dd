' Stand-in for the CAD host's 2D point and vector (Autodesk.AutoCAD.Geometry.Point2d, Vector2d):
' coordinates in a plane, as polyline vertices and view centres use them.
Namespace Geometry

    ''' <summary>
    ''' This stub gives only distance, point plus vector and point difference; AutoCAD's Point2d
    ''' also has IsEqualTo, the = operator and TransformBy.
    ''' </summary>
    Public Structure Point2d

        Private m_X As Double
        Private m_Y As Double

        Public Sub New(ByVal x As Double, ByVal y As Double)
            m_X = x
            m_Y = y
        End Sub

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

        Public Function GetDistanceTo(ByVal point As Point2d) As Double
            Return Math.Sqrt((point.m_X - m_X) ^ 2 + (point.m_Y - m_Y) ^ 2)
        End Function

        Public Shared Operator +(ByVal p As Point2d, ByVal v As Vector2d) As Point2d
            Return New Point2d(p.m_X + v.X, p.m_Y + v.Y)
        End Operator

        Public Shared Operator -(ByVal p As Point2d, ByVal q As Point2d) As Vector2d
            Return New Vector2d(p.m_X - q.m_X, p.m_Y - q.m_Y)
        End Operator

        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "({0},{1})", m_X, m_Y)
        End Function

    End Structure

    Public Structure Vector2d

        Private m_X As Double
        Private m_Y As Double

        Public Sub New(ByVal x As Double, ByVal y As Double)
            m_X = x
            m_Y = y
        End Sub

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

        Public Shared Operator /(ByVal v As Vector2d, ByVal d As Double) As Vector2d
            Return New Vector2d(v.m_X / d, v.m_Y / d)
        End Operator

    End Structure

End Namespace
