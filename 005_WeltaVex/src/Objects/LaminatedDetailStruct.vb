' Plain record of public fields ID, Thickness, lambda, num and name, filled by callers.
Option Compare Text

Namespace Objects
Public Class LaminatedDetailStruct

    Public ID As Int32
    Public Thickness As Double
    Public lambda As Double
    Public num As Int32
    Public name As String

    Public Sub New()

    End Sub


End Class
End Namespace
