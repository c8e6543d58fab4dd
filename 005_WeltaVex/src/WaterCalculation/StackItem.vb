' Plain holders with public fields, each carrying a PipeSystemReplacer. StackItem adds integer and
' flag state and an integer list that starts empty. PrevStackItem adds a second replacer named
' Prev.
Imports WeltaVex.Objects

Namespace WaterCalculation
Public Class StackItem
    Public PipeSystemReplacer As PipeSystemReplacer
    Public PrevPipeNumber As Integer
    Public isouter As Boolean = False
    Public prefittings As New List(Of Integer)
    Public pcdirectionconnection As Integer
End Class

Public Class PrevStackItem
    Public PipeSystemReplacer As PipeSystemReplacer
    Public Prev As PipeSystemReplacer

End Class

Public Class PathItem
    Public PipeSystemReplacer As PipeSystemReplacer
End Class
End Namespace
