' Writes the floorheating pipes block, but only when there are pipes. The row building is handed
' to makePipeList, and the caller's fittings, fixes, manifold box and mixing dictionaries are
' passed straight through.
Option Explicit On
Option Strict On

Public Class ListOfResources_Floorheating

    Public Shared Sub AddFloorheatingPipes(ByRef p_qt As WeltaVex.QueryTable, p_system As PipeSys, p_bCollectPipeInCoil As Boolean, p_floorheatingpipes As System.Collections.Hashtable, ByRef p_fittings As System.Collections.Generic.Dictionary(Of System.String, System.Collections.Generic.Dictionary(Of System.String, Integer)), ByRef p_fittings_data As System.Collections.Generic.Dictionary(Of System.String, System.Collections.Generic.List(Of System.String)), ByRef p_floorheatingfixes As System.Collections.Generic.Dictionary(Of System.String, System.Double), ByRef p_floorheatingmanifoldboxes As Dictionary(Of Integer, Integer), ByRef p_floorheatingmanifoldmixings As Dictionary(Of Integer, Integer))
        If p_floorheatingpipes.Count > 0 Then
            p_qt.BlankRow()
            ' Convert.ToString of a String returns the same text, so the culture argument does not
            ' change the heading.
            p_qt.AddBoldRow(Convert.ToString("Floorheating pipes", Globalization.CultureInfo.CurrentUICulture))
            ' Compared with the wet panel call, the boolean arguments here are flipped and the
            ' dictionaries are supplied instead of Nothing.
            ListOfResources_MakePipeList.makePipeList(p_qt, p_system, p_bCollectPipeInCoil, p_floorheatingpipes, True, False, False, True, p_fittings, p_fittings_data, True, p_floorheatingfixes, p_floorheatingmanifoldboxes, p_floorheatingmanifoldmixings, Nothing, Nothing, Nothing)
        End If
    End Sub

End Class
