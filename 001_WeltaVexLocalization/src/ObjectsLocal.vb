''' <summary>
''' Holds the texts of three property dialogs, each in its own nested class with a Title constant.
''' Because the member name is shared, callers must qualify it, as in
''' ObjectsLocal.EndPointPDFormLocal.Title. The first class pairs each of its three labels with a
''' must-have-value message.
''' </summary>
Public Class ObjectsLocal
  Public Class PCEPPDFormLocal
    'title
    Public Const Title As String = "Public Connection Options"
    'labels
    Public Const SystemLabel As String = "System"
    Public Const ConnectivityLabel As String = "Connectivity"
    Public Const DiameterLabel As String = "Diameter"
    'error messages
    Public Const EmptySystem As String = "System must have value!"
    Public Const EmptyConnectivity As String = "Connectivity must have value!"
    Public Const EmptyDiameter As String = "Diameter must have value!"


  End Class

  Public Class EndPointPDFormLocal
    Public Const Title As String = "End point"
    'labels
    Public Const Equivalence As String = "Stuck equivalence"
  End Class
  Public Class PublicConnectionPDFormLocal
    Public Const Title As String = "Public connection"
    'labels
    Public Const PressureLabel As String = "Pressure [bar]"
  End Class
End Class
