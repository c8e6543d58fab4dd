' For HS systems only, lists each furnace in docr.FurnaceList with its main type id and its used
' pressure rounded to two decimals.
Option Explicit On
Option Strict On

Public Class ListOfResources_Furnance
    Public Shared Sub AddFurnance(p_system As PipeSys, docr As DocumentReplacer, ByRef qt As QueryTable)
        'Smoke/heating gaspipes here HS
        If PipeSys.HS = p_system Then
            If docr.FurnaceList.Count > 0 Then
                qt.AddBoldRow(New String() {"Furnace", "System pressure [Pa]"})
                For Each DSReplacer As PipeSystemReplacer In docr.FurnaceList
                    ' TryCast yields Nothing for entries whose PipeSystem is not a Furnace, and
                    ' those entries are skipped.
                    Dim fur As Objects.Furnace = TryCast(DSReplacer.PipeSystem, Objects.Furnace)

                    If Not fur Is Nothing Then
                        ' ToString uses the current culture, so the decimal separator follows the
                        ' user's settings.
                        qt.AddRow(New String() {fur.MainTypeId, Math.Round(fur.UsedPressure, 2).ToString & " [Pa]"})
                    End If

                Next
            End If
        End If
    End Sub
End Class
