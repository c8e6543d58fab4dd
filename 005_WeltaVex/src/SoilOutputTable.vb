' Plain per-pipe record of result values held in public fields; it has no behaviour, so callers
' set and read every field directly.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Public Class SoilOutputTable
    Public pipeid As Integer
    Public vertical_pipeid As Integer
    Public uniquevalues As Double
    Public v As Double 'átlagsebesség
    Public hperd As Double
    Public vnom As Double 'névleges sebesség
    Public grad As Integer
    Public d As Double 'belső átmérő
    Public vt As Double
End Class
