Option Compare Text

Imports Autodesk.AutoCAD.Geometry
Imports WeltaVex.Objects

Namespace Drawings
Partial Public Class IsometricPlan

    ''' <summary>
    ''' Moves the fitting to the view image of its displaced position, as equipment is moved. A
    ''' fitting has no length of its own to stretch, so the walk leaves it through every
    ''' connection with no displacement beyond the one it arrived with (zero vectors).
    ''' </summary>
    Private Function RecalculateFitting(ByVal fitting As Fitting, ByVal fromConnectionId As Integer, ByVal displace As Vector3d, ByVal suppressVertVert As Boolean, ByVal plusLength As Double) As Vector3d()
        Dim result(fitting.ConnectionCount - 1) As Vector3d
        fitting.Displace(fitting.Position.GetVectorTo((fitting.Position + displace).TransformBy(m_Matrix)), NewDocument)
        fitting.Modified(NewDocument)
        m_Wrappers(fitting.Handle) = fitting
        Return result
    End Function

End Class
End Namespace
