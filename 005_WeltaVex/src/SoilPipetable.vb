' Mutable per-pipe row whose public fields other code fills and reads; only the defaults shown
' here are set when an instance is created.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports com = WeltaVex.GeneralCommand

Public Class Soilpipetable
    Public preid As Int32
    Public length As Double
    Public diameter As Double
    Public horizontal As Integer
    Public grad As Int32
    Public family As Int32
    ''' <summary>
    ''' Both lists are created for each instance, so a new row starts with its own empty ArrayList
    ''' rather than Nothing.
    ''' </summary>
    Public postpipeids As New ArrayList
    Public postequipmentids As New ArrayList
    Public v_flow As Double
    Public hperd As Double
    Public flow As Double
    Public mindiameter As Double = 0
    Public isstrang As Boolean = False
    Public handle As Handle
    Public psr As PipeSystemReplacer
    Public fix As Boolean
    ''' <summary>
    ''' Starts at -1, while mindiameter starts at 0 and isstrang at False.
    ''' </summary>
    Public flag As Int32 = -1
End Class
