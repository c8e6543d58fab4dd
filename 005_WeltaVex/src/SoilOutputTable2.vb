' Second plain per-pipe result record with an Int32 pipe id and Double fields; it has no methods,
' so its callers assign every value.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Public Class SoilOutputTable2
    Public pipeid As Int32
    Public v_abs As Double 'abszolut sebesség
    Public v As Double 'átlagsebesség
    Public vnom_vabs As Double

    Public elect As Double

    Public hperd As Double

    Public vpervt As Double
    Public h As Double
    Public veffective As Double

End Class
