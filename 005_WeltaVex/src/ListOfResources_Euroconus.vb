' Adds a Euroconus block that lists, for each family and each diameter key, the looked-up type id,
' the family name, the key and its count.
Option Explicit On
Option Strict On

Public Class ListOfResources_Euroconus
    Public Shared Sub AddEuroconus(ByRef qt As WeltaVex.QueryTable, ByRef p_euroconus_elements As System.Collections.Generic.Dictionary(Of Integer, System.Collections.Generic.Dictionary(Of System.String, Integer)))
        If p_euroconus_elements.Count > 0 Then
            qt.BlankRow()
            qt.AddBoldRow(New String() {"Euroconus", "", "", "", "", "", "", "", ""})
            For Each familyid As Integer In p_euroconus_elements.Keys
                For Each envelopeanddiameter As String In p_euroconus_elements(familyid).Keys
                    ' If GetEuroconus finds no row, the first cell is empty but the row is still
                    ' written.
                    qt.AddRow(New String() {ListOfResources_DatabaseHelpers.GetEuroconus(familyid, envelopeanddiameter), SoilCalc.GetFamilyName(familyid), "", envelopeanddiameter, "", "", "", "", p_euroconus_elements(familyid)(envelopeanddiameter).ToString})
                Next
            Next
        End If
    End Sub
End Class
