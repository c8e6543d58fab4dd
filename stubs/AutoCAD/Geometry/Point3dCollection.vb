' Stand-in for the CAD host's point list (Autodesk.AutoCAD.Geometry.Point3dCollection): points in
' order, added one by one and walked with For Each.
Namespace Geometry

    Public Class Point3dCollection
        Implements IEnumerable(Of Point3d)

        Private ReadOnly m_Points As New List(Of Point3d)

        ''' <summary>
        ''' Appends the point and returns its index.
        ''' </summary>
        Public Function Add(ByVal value As Point3d) As Integer
            m_Points.Add(value)
            Return m_Points.Count - 1
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Return m_Points.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Point3d
            Get
                Return m_Points(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of Point3d) Implements IEnumerable(Of Point3d).GetEnumerator
            Return m_Points.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Points.GetEnumerator()
        End Function

    End Class

End Namespace
