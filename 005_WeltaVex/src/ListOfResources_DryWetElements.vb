' Writes the surface heating/cooling section into the query table. A common heading is written
' once if there are dry or wet elements, followed by dry panel counts, wet panel rows, and then a
' pipe list built from the single total wet pipe length. A fastening count derived from
' p_wetfastenings closes the section.
Option Explicit On
Option Strict On

Public Class ListOfResources_DryWetElements
    Public Shared Sub AddDryWetElements(ByRef qt As WeltaVex.QueryTable, p_system As PipeSys, p_bCollectPipeInCoil As Boolean, ByRef p_dryelements As System.Collections.Generic.Dictionary(Of System.String, Integer), ByRef p_wetelements1 As System.Collections.Generic.List(Of String()), p_wetelements2 As Double, p_wetfastenings As Double)
        If p_dryelements.Count > 0 OrElse p_wetelements1.Count > 0 Then
            qt.BlankRow()
            qt.AddBoldRow("Surface heating/cooling items")
        End If
        If p_dryelements.Count > 0 Then
            qt.BlankRow()
            qt.AddBoldRow("Dry panels")
            For Each ds As String In p_dryelements.Keys
                ' The count goes in the ninth column, index 8, the same column used for counts in
                ' the other sections.
                qt.AddRow(New String() {ds, "", "", "", "", "", "", "", p_dryelements(ds).ToString})
            Next
        End If
        If p_wetelements1.Count > 0 Then
            qt.BlankRow()
            ' The Replace calls turn "Pipe length:" into "Pipe length [mm]" and "Pipe length" for
            ' the two headers.
            qt.AddBoldRow(New String() {"Wet panels", "Pipe length:".Replace(":", " [mm]"), "Registers", "Pipe length:".Replace(":", "")})
            For i As Integer = 0 To p_wetelements1.Count - 1 Step 1
                ' Only the last wet panel row is padded to nine cells, putting the "[m]" unit in
                ' the count column.
                If i = p_wetelements1.Count - 1 Then
                    qt.AddRow(New String() {p_wetelements1.Item(i)(0), p_wetelements1.Item(i)(1), p_wetelements1.Item(i)(2), p_wetelements1.Item(i)(3), "", "", "", "", "[m]"})
                Else
                    qt.AddRow(New String() {p_wetelements1.Item(i)(0), p_wetelements1.Item(i)(1), p_wetelements1.Item(i)(2), p_wetelements1.Item(i)(3)})
                End If
            Next

            ' Wraps the one total length in nested Hashtables, key 0 then "10" then "x", as the
            ' pipe table argument to makePipeList.
            Dim wetelements2 As Hashtable = New Hashtable()
            wetelements2.Add(0, New Hashtable)
            DirectCast(wetelements2.Item(0), Hashtable).Add("10", New Hashtable)
            DirectCast(DirectCast(wetelements2.Item(0), Hashtable).Item("10"), Hashtable).Add("x", p_wetelements2)
            ' wetelements2 is a hashtable containing pipe length for all system wet panel. Although the dialog asks for the length of the wet panel pipe length for any system containing wet panel
            ListOfResources_MakePipeList.makePipeList(qt, p_system, p_bCollectPipeInCoil, wetelements2, False, True, False, False, Nothing, Nothing, False, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End If
        If p_wetfastenings > 0.0 Then
            qt.BlankRow()
            qt.AddBoldRow(New String() {"Fastenings", "", "", "", "", "", "", "", "Piece"})
            ' The piece count is the fastening amount divided by 2000 and rounded up; for example,
            ' 4500 gives 2.25 and so 3 pieces.
            qt.AddRow(New String() {ListOfResources_UtilityFunc.ModifyTypeIDByLang(ListOfResources_DatabaseHelpers.GetFastening(0)), "", "", "", "", "", "", "", CInt(Math.Ceiling(p_wetfastenings / 2000.0)).ToString})
        End If
    End Sub
End Class
