' Mutable per-pipe row with public fields only; processed and changed start at 0, postpipeids
' starts as its own empty list, and every other field keeps its type default until a caller sets
' it.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Public Class circpipetable
    Public preid As Int32
    Public length As Double
    Public diameter As Double
    Public y0 As Double
    Public grad As Double
    Public family As Int32
    Public branchlength As Double
    Public v_flow As Double
    Public flow As Double
    Public p_s As Double
    Public p_sum As Double
    Public p_losstill As Double
    Public postpipeids As New ArrayList
    Public processed As Int32 = 0
    Public changed As Int32 = 0
    Public handle As Handle
    Public fix As Boolean
    Public psr As PipeSystemReplacer
End Class
