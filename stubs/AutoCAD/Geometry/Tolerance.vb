' Stand-in for the CAD host's geometry tolerance (Autodesk.AutoCAD.Geometry.Tolerance): how far apart
' two vectors (EqualVector) or two points (EqualPoint) may be and still count as equal.
Namespace Geometry

    Public Structure Tolerance

        Private m_EqualVector As Double
        Private m_EqualPoint As Double

        ''' <summary>
        ''' The tolerance used by the calls that take none.
        ''' </summary>
        Friend Shared ReadOnly Standard As New Tolerance(0.0000000001, 0.0000000001)

        Public Sub New(ByVal equalVector As Double, ByVal equalPoint As Double)
            m_EqualVector = equalVector
            m_EqualPoint = equalPoint
        End Sub

        Public ReadOnly Property EqualVector() As Double
            Get
                Return m_EqualVector
            End Get
        End Property

        Public ReadOnly Property EqualPoint() As Double
            Get
                Return m_EqualPoint
            End Get
        End Property

    End Structure

End Namespace
