' A connection on a fitting that stores an angle and a distance, which its creator assigns through
' the properties without any validation, alongside what PipeSystemConnection holds.
Namespace Objects
Public Class FittingConnection
	Inherits PipeSystemConnection

    Private m_Angle As Double
    Private m_Distance As Double

    Public Sub New(ByVal aOwner As Wrapper, ByVal aIndex As Integer)
        MyBase.New(aOwner, aIndex)
    End Sub

    Public Property Angle() As Double
        Get
            Return m_Angle
        End Get
        Set(ByVal value As Double)
            m_Angle = value
        End Set
    End Property

    Public Property Distance() As Double
        Get
            Return m_Distance
        End Get
        Set(ByVal value As Double)
            m_Distance = value
        End Set
    End Property
End Class
End Namespace
