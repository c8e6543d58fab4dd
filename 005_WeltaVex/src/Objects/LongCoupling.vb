' Reuses Coupling unchanged for connections and pipe-insertion rules. It overrides only the table
' name and the display type name.
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Objects
Public Class LongCoupling
   Inherits Objects.Coupling

#Region " Constructors "
   Public Sub New()
   End Sub
   Public Sub New(ByVal h As Handle)
      MyBase.New(h)
   End Sub

#End Region

#Region " Overridables "
   Public Overrides ReadOnly Property TableName As String
      Get
         Return "LongCoupling"
      End Get
   End Property
   Public Overrides ReadOnly Property NameOfType As String
      Get
         Return "Hosszútok"
      End Get
   End Property
#End Region

End Class
End Namespace
