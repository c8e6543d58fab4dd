' Mutable per-pipe row with many public fields and no methods; other code fills, reads and updates
' it, and only the initializers shown give starting values.
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Public Class pipetable
    Public preid As Int32
    Public length As Double
    Public diameter As Double
    Public horizontal As Integer
    Public horizontalNEW As Integer
    Public family As Int32
    Public temp As Integer = 0
    Public deltaz As Double
    Public deltay As Double
    Public deltax As Double
    ''' <summary>
    ''' Each collection is created for each instance, so a new row starts with its own empty lists
    ''' and hashtables rather than Nothing.
    ''' </summary>
    Public postpipeids As New ArrayList
    Public postfittingids As New ArrayList
    Public postequipmentids As New ArrayList
    Public postequipmentids_full As New ArrayList
    Public floor_height As Double
    Public v_flow As Double
    Public flow As Double
    Public p_s As Double
    Public p_sum As Double
    Public p_losstill As Double
    Public selectablediameters As New ArrayList
    Public selectableparameters As New Hashtable
    Public selectableparameters2 As New Hashtable
    Public processed As Int32 = 0
    Public changed As Int32 = 0
    Public number As Int32
    Public handle As Handle
    Public system As Int32
    Public fix As Boolean
    Public isstrang As Boolean = False
    Public psr As PipeSystemReplacer
    ''' <summary>
    ''' isfirst, tailpipe and isstrang start False, while line starts True.
    ''' </summary>
    Public isfirst As Boolean = False
    Public tailpipe As Boolean = False
    Public sumlength As Double = 0.0
    Public line As Boolean = True
    Public maxdiameter As Double
    Public mindiameter As Double
    Public omaxdiameter As Double
    Public omindiameter As Double
    Public omindiameter_bigDiam As Double = 0.0
    Public maxgreaterdifference As Int32 = 2
    Public maxsmallerdifference As Int32 = 2
    Public kfactor As Double = 0.0
    ''' <summary>
    ''' This is a typed List(Of Int32), unlike the untyped ArrayList fields above, so only integers
    ''' can be added to it.
    ''' </summary>
    Public prefittings As New List(Of Int32)

    Public origdiameter As Double 'In first diameter stays, for output
    Public cut As Int32 = 0 'Cutted branch, not main
    Public cutdiameter As Double
    Public cutlen As Double
    Public cutcouplingpressure As Double
    Public cutflow As Double
    Public cutps As Double
    ''' <summary>
    ''' Starts at -1, the same default as the field of this name in FittingTable.
    ''' </summary>
    Public pcdirectionconnection As Int32 = -1
End Class
