' Stand-in for the CAD host's bases of geometric objects (Autodesk.AutoCAD.Geometry.Entity3d,
' Curve3d, Surface); they carry no members of their own here.
Namespace Geometry

    Public MustInherit Class Entity3d
    End Class

    Public MustInherit Class Curve3d
        Inherits Entity3d
    End Class

    Public MustInherit Class Surface
        Inherits Entity3d
    End Class

End Namespace
