' A dry field bound to a drawing handle, adding nothing to DryField.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class DryCeilingField
  Inherits DryField

  Public Sub New(ByVal handle As Handle)
    MyBase.New(handle)
  End Sub

End Class
