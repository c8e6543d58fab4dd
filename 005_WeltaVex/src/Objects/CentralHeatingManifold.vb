' Holds the CentralHeatingManifold constructors, which pass straight to EQFitting, and the fixed
' TableName string that this class reports in place of the base value.
Namespace Objects
Partial Public Class CentralHeatingManifold
    Inherits EQFitting

#Region " Constructors "

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal h As Autodesk.AutoCAD.DatabaseServices.Handle)
        MyBase.New(h)
    End Sub

#End Region

#Region " Public properties "

    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "CentralHeatingManifold"
        End Get
    End Property


#End Region

End Class
End Namespace
