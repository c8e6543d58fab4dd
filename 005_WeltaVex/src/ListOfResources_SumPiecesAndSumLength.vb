''' <summary>
''' Running total of a piece count and a length: the constructor sets both, and Append adds to each,
''' so Append(2, 1.5) on a total of (3, 4.0) leaves (5, 5.5). Both properties stay publicly settable
''' as well.
''' </summary>
Public Class ListOfResources_SumPiecesAndSumLength

    Public Sub New(sumPieces__1 As Integer, sumLength__2 As Double)
        Me.SumPieces = sumPieces__1
        Me.SumLength = sumLength__2
    End Sub

    Public Sub Append(sumPieces__1 As Integer, sumLength__2 As Double)
        Me.SumPieces = Me.SumPieces + sumPieces__1
        Me.SumLength = Me.SumLength + sumLength__2
    End Sub

    Public Property SumPieces() As Integer
        Get
            Return m_SumPieces
        End Get
        Set
            m_SumPieces = Value
        End Set
    End Property
    Private m_SumPieces As Integer

    Public Property SumLength() As Double
        Get
            Return m_SumLength
        End Get
        Set
            m_SumLength = Value
        End Set
    End Property
    Private m_SumLength As Double

End Class
