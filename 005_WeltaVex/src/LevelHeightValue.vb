''' <summary>
''' One filled sheet row of LevelHeights: the drawing's handle and its connection's start and end
''' height.
''' </summary>
Public Class LevelHeightValue
    Public dwghandle As String
    Public StartH As Double
    Public EndH As Double
End Class
