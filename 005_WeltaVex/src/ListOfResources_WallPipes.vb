' Walks a connected pipe network recursively and files each water pipe by family and diameter.
' Warm and cold water pipes go into a slab table; all others go into a wall table. A transfer box
' is crossed through its opposite connection, or it records its manifold distance when it is
' auto-connected. A shared checked-element list stops revisits, and the predecessor argument stops
' the walk from turning back. AddWallPipes then merges per-panel lengths into the wall table and
' passes it to the pipe-list builder to emit report rows.
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports WeltaVex.Objects

Public Class ListOfResources_WallPipes
    ''' <summary>
    ''' nConnectedIndex is the connection index through which psr was reached. prepsr is the element
    ''' the call came from and is never walked into again.
    ''' </summary>
    Public Shared Sub WallPipeCollecting(p_system As PipeSys, psr As PipeSystemReplacer, ByRef p_slabpipes As Hashtable, ByRef p_wallpipes As Hashtable, ByRef p_checkedelements As List(Of PipeSystemReplacer), Optional nConnectedIndex As Integer = 0, Optional prepsr As PipeSystemReplacer = Nothing)

        'p_checkedelements -> volt feldolgozva már
        'prepsr -> ezt nem szabad elérnünk, ez az elozo rendszer
        'p_wallpipes-> ebben adodnak hozza a vezeteshosszak


        If p_checkedelements.Contains(psr) Then
            Return
        End If

        Dim ht As Hashtable = Nothing
        Dim skipPsr As PipeSystemReplacer = Nothing

        If TypeOf psr.PipeSystem Is WaterPipe Then
            Dim p As Pipe = psr.PipeSystem
            If p.System = TemperatureType.WarmWater Or p.System = TemperatureType.ColdWater Then

                ' Both tables are keyed by Family, then Diameter, and the diameter is used as a
                ' string key.
                ht = ListOfResources_UtilityFunc.checkAndCreateHashtable(p_slabpipes, p.Family.ToString, p.Diameter, Nothing)
            Else
                ht = ListOfResources_UtilityFunc.checkAndCreateHashtable(p_wallpipes, p.Family.ToString, p.Diameter, Nothing)
            End If

            ' Marking comes before the length lookup, so any later call with the same element
            ' returns at the top.
            p_checkedelements.Add(psr)

            ' Bucket entries are keyed by the replacer itself. A pipe already present is not
            ' measured again. Otherwise the bucket is passed to getPipeFullLength with a fresh
            ' lengths dictionary, a fresh material object and no document.
            If Not ht.ContainsKey(psr) Then

                Dim dPipeElementsLengths As New Dictionary(Of String, Double)
                Dim rrdMaterials As New RainAndRoofDrainsMaterial
                Dim docRep As DocumentReplacer = Nothing


                ListOfResources_PipeHelpers.getPipeFullLength(docRep, p_system, psr, ht, dPipeElementsLengths, rrdMaterials)

            End If

        End If

        If TypeOf psr.PipeSystem Is TransferBox Then
            Dim tb As TransferBox = psr.PipeSystem
            ' Without auto manifold connection, the walk jumps to the connection opposite the
            ' entry index. That element is stored in skipPsr so the neighbour loop below does not
            ' visit it again through this box.
            If Not tb.AutoManifoldConnection Then

                Dim oppPsr As ConnectionReplacer = Nothing
                tb.GetOppositeConnection(psr.Connections, nConnectedIndex, oppPsr)

                WallPipeCollecting(p_system, oppPsr.Connected, p_slabpipes, p_wallpipes, p_checkedelements, oppPsr.ConnectedIndex, psr)
                skipPsr = oppPsr.Connected
            Else

                If tb.AutoManifoldConnection Then

                    ' With auto manifold connection, the first connected water pipe found gets the
                    ' box's DistanceFromManifold added to the slab table, whatever that pipe's
                    ' system is. For example, boxes at 1.5 and 2.0 feeding the same family and
                    ' diameter give DistFromManifold = 3.5. The GoTo stops after that first pipe.
                    For Each vpsr As ConnectionReplacer In psr.Connections
                        Dim c As WeltaVex.Objects.PipeSystemConnection = vpsr.Connection
                        If c.Connected.Value Then
                            Dim psr2 As WeltaVex.PipeSystemReplacer = vpsr.Connected
                            If TypeOf psr2.PipeSystem Is WaterPipe Then

                                Dim p As Pipe = psr2.PipeSystem

                                ht = ListOfResources_UtilityFunc.checkAndCreateHashtable(p_slabpipes, p.Family.ToString, p.Diameter, Nothing)

                                If Not ht.ContainsKey("DistFromManifold") Then
                                    ht.Add("DistFromManifold", tb.DistanceFromManifold)
                                Else
                                    ht("DistFromManifold") = CDbl(ht("DistFromManifold")) + tb.DistanceFromManifold
                                End If
                                GoTo vissza
                            End If
                        End If
                    Next

                End If

            End If
        End If

vissza:
        ' A manifold ends the walk, and none of its neighbours are followed.
        If TypeOf psr.PipeSystem Is FloorHeatingManifold Then
            Return
        End If

        Try

            ' Only elements with the expected connection count are expanded: 2, 4 or 6 for wet
            ' groups, exactly 2 for everything else. Any other count throws, and the empty Catch
            ' silently ends the walk there. An exception escaping a nested call also lands in that
            ' Catch and skips the remaining neighbours.
            If TypeOf psr.PipeSystem Is WetGroup Then
                If psr.PipeSystem.ConnectionCount <> 2 AndAlso psr.PipeSystem.ConnectionCount <> 4 AndAlso psr.PipeSystem.ConnectionCount <> 6 Then
                    Throw New Exception
                End If
            ElseIf TypeOf psr.PipeSystem Is DryGroup Then
                If psr.PipeSystem.ConnectionCount <> 2 Then
                    Throw New Exception
                End If
            ElseIf psr.PipeSystem.ConnectionCount <> 2 Then
                Throw New Exception
            End If

            For Each vpsr As ConnectionReplacer In psr.Connections
                ' Skips open connections, the element the call came from, and the opposite side
                ' already walked.
                If vpsr.Connected IsNot Nothing AndAlso vpsr.Connected IsNot prepsr AndAlso vpsr.Connected IsNot skipPsr Then
                    WallPipeCollecting(p_system, vpsr.Connected, p_slabpipes, p_wallpipes, p_checkedelements, vpsr.ConnectedIndex, psr)
                End If
            Next

        Catch ex As Exception
        End Try

    End Sub

    Public Shared Sub AddWallheatingLinkPipes(ByRef qt As QueryTable, listOfResourcesDialogResult As ListOfResourcesDialogResult)
    End Sub


    ''' <summary>
    ''' Runs only when wall pipes were collected. It copies each panel's pipe length into
    ''' p_wallpipes(element)(pipe type)("PipeLengthInPanel"), next to the family keys added by
    ''' WallPipeCollecting. That key must not already exist, because Hashtable.Add throws on a
    ''' duplicate, so a second call on the same tables fails.
    ''' </summary>
    Public Shared Sub AddWallPipes(ByRef qt As QueryTable, p_system As PipeSys, p_bCollectPipeInCoil As Boolean, ByRef p_wallpipes As Hashtable, ByRef p_fittings As Dictionary(Of String, Dictionary(Of String, Integer)), ByRef p_fittings_data As Dictionary(Of String, List(Of String)), ByRef p_wallelementpipes As Dictionary(Of String, Dictionary(Of String, Double)))
        If p_wallpipes.Count > 0 Then

            '---- Kezdje egy üres sorral
            qt.BlankRow()

            qt.AddBoldRow(Convert.ToString("Wallheating pipes", Globalization.CultureInfo.CurrentUICulture), vbNullString)

            For Each WallElementName As String In p_wallelementpipes.Keys


                If p_wallpipes.ContainsKey(WallElementName) = False Then
                    p_wallpipes.Add(WallElementName, New Hashtable)
                End If

                For Each strPipeType As String In p_wallelementpipes(WallElementName).Keys

                    If Not DirectCast(p_wallpipes(WallElementName), Hashtable).ContainsKey(strPipeType) Then
                        DirectCast(p_wallpipes(WallElementName), Hashtable).Add(strPipeType, New Hashtable)
                    End If

                    DirectCast(DirectCast(p_wallpipes(WallElementName), Hashtable)(strPipeType), Hashtable).Add("PipeLengthInPanel", p_wallelementpipes(WallElementName)(strPipeType))
                Next
            Next


            If p_wallpipes.Count > 0 Then
                ' The merged table is passed together with the fittings dictionaries; every
                ' trailing optional input is Nothing.
                ListOfResources_MakePipeList.makePipeList(qt, p_system, p_bCollectPipeInCoil, p_wallpipes, False, True, False, True, p_fittings, p_fittings_data, False, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            End If

        End If

    End Sub
End Class
