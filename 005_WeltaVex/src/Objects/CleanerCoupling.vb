' Binds the Coupling behaviour, including its second connection and pipe-insertion flags, to the
' CleanerCoupling table, while keeping the same display type name that Coupling itself returns.
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Objects
Public Class CleanerCoupling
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
         Return "CleanerCoupling"
      End Get
   End Property
   Public Overrides ReadOnly Property NameOfType As String
      Get
         Return "Toldó"
      End Get
   End Property
#End Region

End Class
End Namespace
