' Keeps a running total of a piece count and a length. The constructor sets the starting values,
' and each Append call adds to both through the public properties, which callers can also set
' directly.
Option Compare Text

Namespace WaterCalculation

Class SumPiecesAndSumLength

    Private sp As Integer

    Private sl As Double

    Public Sub New(ByVal pieces As Integer, ByVal length As Double)
        SumPieces = pieces
        SumLength = length
    End Sub

    Public Sub Append(ByVal pieces As Integer, ByVal length As Double)
        SumPieces += pieces
        SumLength += length
    End Sub

    Public Property SumPieces() As Integer
        Get
            Return Me.sp
        End Get
        Set(ByVal Value As Integer)
            Me.sp = Value
        End Set
    End Property

    Public Property SumLength() As Double
        Get
            Return Me.sl
        End Get
        Set(ByVal Value As Double)
            Me.sl = Value
        End Set
    End Property
End Class
End Namespace
