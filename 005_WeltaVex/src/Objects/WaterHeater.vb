' Adds nothing to Equipment except overriding TableName to return WaterHeater. Its constructors,
' initialization and drawing all come from the base class.
Imports WeltaVex.Database.Table.Index
Imports WeltaVex.Database
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Objects
Public Class WaterHeater
   Inherits Objects.Equipment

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
         Return "WaterHeater"
      End Get
   End Property

#End Region

End Class
End Namespace
