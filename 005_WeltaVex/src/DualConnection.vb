''' <summary>
''' Holds two connection points, a direction vector and an array of database handles as plain
''' read-write properties, with no checks or derived values. Setters store what they are given, and
''' the Handles array is kept by reference, so changes a caller makes through that array show up
''' here too.
''' </summary>
Public Class DualConnection
    Private _conn1 As Autodesk.AutoCAD.Geometry.Point3d

    Private _conn2 As Autodesk.AutoCAD.Geometry.Point3d

    Private _dir As Autodesk.AutoCAD.Geometry.Vector3d
    Private _handles() As Autodesk.AutoCAD.DatabaseServices.Handle

    Property Connection1 As Autodesk.AutoCAD.Geometry.Point3d
        Get
            Return _conn1
        End Get
        Set(value As Autodesk.AutoCAD.Geometry.Point3d)
            _conn1 = value
        End Set
    End Property

    Property Connection2 As Autodesk.AutoCAD.Geometry.Point3d
        Get
            Return _conn2
        End Get
        Set(value As Autodesk.AutoCAD.Geometry.Point3d)
            _conn2 = value
        End Set
    End Property

    Property Direction As Autodesk.AutoCAD.Geometry.Vector3d
        Get
            Return _dir
        End Get
        Set(value As Autodesk.AutoCAD.Geometry.Vector3d)
            _dir = value
        End Set
    End Property

    Property [Handles] As Autodesk.AutoCAD.DatabaseServices.Handle()
        Get
            Return _handles
        End Get
        Set(value As Autodesk.AutoCAD.DatabaseServices.Handle())
            _handles = value
        End Set
    End Property

End Class
