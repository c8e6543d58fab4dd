' Plain row of public fields with no behaviour; every value, including the PipeSystemReplacer
' reference, is assigned by callers.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports com = WeltaVex.GeneralCommand

Public Class EquipmentTable
    Public prepipeid As Int32
    Public uniquevalue As Double
    Public heatingpressureforw As Double
    Public heatingpressurebacw As Double
    Public flow As Double
    Public psr As PipeSystemReplacer
End Class
