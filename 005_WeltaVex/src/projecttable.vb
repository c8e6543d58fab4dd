' Plain record of five public Double fields with no defaults or logic; callers assign every value.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Public Class ProjectTable
    Public k As Double
    Public a As Double
    Public mainpressure As Double
    Public otherpressures As Double
    Public p_working As Double
End Class
