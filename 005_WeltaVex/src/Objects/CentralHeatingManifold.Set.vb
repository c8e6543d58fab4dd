' Gives CentralHeatingManifold Init and SetValue overrides that only forward to EQFitting, so
' loading and setting values work exactly as in the base class.
Namespace Objects
Partial Public Class CentralHeatingManifold
    Inherits EQFitting

#Region " Public methods "
#End Region

#Region " Protected methods "
    Protected Overrides Sub Init(ByVal ds As Database.Table.Index.IndexDataSet)
        MyBase.Init(ds)
    End Sub

    Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
        MyBase.SetValue(name, value)

    End Sub
#End Region

End Class
End Namespace
