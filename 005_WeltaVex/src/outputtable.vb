' Plain per-pipe result row of public fields; nothing here computes or checks values, so
' p_s_plus_p_a holds only what the caller stores.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Public Class OutputTable
    Public pipeid As Int32
    Public length As Double
    Public uniqevalues As Double
    Public V As Double
    Public D As Double
    Public vflow As Double
    Public p_commas As Double
    Public p_s As Double
    Public kfactor As Double
    Public p_a As Double
    Public p_s_plus_p_a As Double

End Class
