' Asks the user to pick the label text position. It returns True and writes the point into
' labelPlace only when the prompt ends with OK; otherwise it returns False and leaves labelPlace
' unchanged.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.Windows.Forms
Imports WeltaVex.Objects

Namespace WaterCalculation

Partial Class Query

    Public Shared Function getLabelsBasePoint(ByVal ed As Editor, ByRef labelPlace As Point3d) As Boolean
        Dim peo As PromptPointOptions
        Dim per As PromptPointResult
        peo = New PromptPointOptions("Jelzésszöveg helye: ")
        peo.AllowArbitraryInput = False
        per = ed.GetPoint(peo)
        If per.Status <> PromptStatus.OK Then

            Return False
        End If
        labelPlace = per.Value

        Return True
    End Function



End Class
End Namespace
