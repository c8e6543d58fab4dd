Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors

Namespace Objects

Partial Public NotInheritable Class WrapperCache

    Partial Private Class WrapperCacheObject

        ''' <summary>
        ''' Maps a system code to its layer name and creates the layer on first use. Existing names
        ''' are compared ignoring case. Unknown system codes map to layer "0".
        ''' </summary>
        Public Function GetLayer(ByVal sys As Integer) As String
            Dim lay As String = ""

            Select Case sys
                Case WrapperCache.ROOM_SYSTEM
                    lay = "_PL_ROOM"
                Case WrapperCache.FLOOR_SYSTEM
                    lay = "_PL_FLOORHEATING"
                Case WrapperCache.COLD_WATER_SYSTEM
                    lay = "_PL_COLD_WATER"
                Case WrapperCache.HOT_WATER_SYSTEM
                    lay = "_PL_HOT_WATER"
                Case WrapperCache.HEATING_SUPPLY_SYSTEM
                    lay = "_PL_HEATINGSUPPLY"
                Case WrapperCache.HEATING_RETURN_SYSTEM
                    lay = "_PL_HEATINGRETURN"
                Case WrapperCache.CIRCULATION_SYSTEM
                    lay = "_PL_CIRCULATION"
                Case WrapperCache.SOIL_SYSTEM
                    lay = "_PL_SOIL"
                Case WrapperCache.FLOOR_HEATING_SUPPLY_SYSTEM
                    lay = "_PL_FLOORHEATINGSUPPLY"
                Case WrapperCache.FLOOR_HEATING_RETURN_SYSTEM
                    lay = "_PL_FLOORHEATINGRETURN"
                Case WrapperCache.ROOF_SYSTEM
                    lay = "_PL_ROOF"
                Case WrapperCache.RAINDRAINAGE_SYSTEM
                    lay = "_PL_RAINDRAINAGE"
                Case WrapperCache.SEWAGE_SYSTEM
                    lay = "_PL_SEWAGE"
                Case WrapperCache.HEATINGCOOLING
                    lay = "_PL_SURFACEHC"
                Case WrapperCache.COOLSUPPLY
                    lay = "_PL_COOLINGSUPPLY"
                Case WrapperCache.COOLRETURN
                    lay = "_PL_COOLINGRETURN"
                Case Else
                    lay = "0"
            End Select

            ' The layer table is opened through the shared Transaction in read mode; it is
            ' switched to write mode further down only when the scan finds no match and a record
            ' must be added.
            Dim layerTable As LayerTable = CType(Transaction.GetObject(Database.LayerTableId, OpenMode.ForRead), LayerTable)
            Using layerTable
                For Each layerId As ObjectId In layerTable
                    ' Invalid or erased ids are skipped before opening, and the record itself is
                    ' checked for erasure again below, so a deleted layer with the same name never
                    ' counts as a match.
                    If layerId.IsValid And Not layerId.IsErased Then
                        Dim layerTableRecord As LayerTableRecord = CType(Transaction.GetObject(layerId, OpenMode.ForRead), LayerTableRecord)
                        Using layerTableRecord
                            If Not layerTableRecord.IsErased Then
                                ' Because the match ignores case, a drawing that already holds
                                ' "_Pl_Soil" satisfies SOIL_SYSTEM, and the method returns
                                ' "_PL_SOIL" from the mapping, not the spelling stored in the
                                ' drawing. Layer "0" is present in every AutoCAD drawing, so the
                                ' Case Else name is found here and nothing is created for it.
                                If (String.Equals(layerTableRecord.Name, lay, System.StringComparison.OrdinalIgnoreCase)) Then
                                    layerTableRecord.Dispose()
                                    ' Returning from inside both Using blocks still disposes the
                                    ' layer table on the way out.
                                    Return lay
                                End If
                            End If
                        End Using
                    End If
                Next

                'creating layer if not exists yet
                Dim temp As New LayerTableRecord
                ' New layers get a 0.35 mm lineweight plus a colour and linetype per system.
                ' Systems not listed in the Select below keep the record's defaults.
                temp.Name = lay
                temp.LineWeight = LineWeight.LineWeight035

                ' A new system constant needs a case in both Select blocks of this method.
                Select Case sys
                    ' Each branch sets an ACI colour index and a linetype id resolved through
                    ' GetLineType, which may load the linetype into the drawing as a side effect.
                    ' Several systems share the same colour and linetype, for example ROOM_SYSTEM
                    ' and HEATING_SUPPLY_SYSTEM are both ACI 6 Continuous, so only the layer name
                    ' tells them apart.
                    Case WrapperCache.ROOM_SYSTEM
                        temp.Color = Color.FromColorIndex(ColorMethod.ByAci, 6)
                        temp.LinetypeObjectId = GetLineType("Continuous")
                    Case WrapperCache.FLOOR_SYSTEM
                        temp.Color = Color.FromColorIndex(ColorMethod.ByAci, 4)
                        temp.LinetypeObjectId = GetLineType("Continuous")
                    Case WrapperCache.COLD_WATER_SYSTEM
                        temp.Color = Color.FromColorIndex(ColorMethod.ByAci, 5)
                        temp.LinetypeObjectId = GetLineType("Continuous")
                    Case WrapperCache.HOT_WATER_SYSTEM
                        temp.Color = Color.FromColorIndex(ColorMethod.ByAci, 1)
                        temp.LinetypeObjectId = GetLineType("ACAD_ISO02W100")
                    Case WrapperCache.HEATING_SUPPLY_SYSTEM
                        temp.Color = Color.FromColorIndex(ColorMethod.ByAci, 6)
                        temp.LinetypeObjectId = GetLineType("Continuous")
                    Case WrapperCache.HEATING_RETURN_SYSTEM
                        temp.Color = Color.FromColorIndex(ColorMethod.ByAci, 5)
                        temp.LinetypeObjectId = GetLineType("HC_CENTER")
                    Case WrapperCache.CIRCULATION_SYSTEM
                        temp.Color = Color.FromColorIndex(ColorMethod.ByAci, 2)
                        temp.LinetypeObjectId = GetLineType("ACAD_ISO11W100")
                    Case WrapperCache.SOIL_SYSTEM
                        temp.Color = Color.FromColorIndex(ColorMethod.ByAci, 3)
                        temp.LinetypeObjectId = GetLineType("ACAD_ISO11W100")
                    Case WrapperCache.FLOOR_HEATING_SUPPLY_SYSTEM
                        temp.Color = Color.FromColorIndex(ColorMethod.ByAci, 6)
                        temp.LinetypeObjectId = GetLineType("Continuous")
                    Case WrapperCache.FLOOR_HEATING_RETURN_SYSTEM
                        temp.Color = Color.FromColorIndex(ColorMethod.ByAci, 4)
                        temp.LinetypeObjectId = GetLineType("ACAD_ISO02W100")
                    Case WrapperCache.ROOF_SYSTEM
                        temp.Color = Color.FromColorIndex(ColorMethod.ByAci, 6)
                        temp.LinetypeObjectId = GetLineType("ACAD_ISO11W100")
                    Case WrapperCache.RAINDRAINAGE_SYSTEM
                        temp.Color = Color.FromColorIndex(ColorMethod.ByAci, 5)
                        temp.LinetypeObjectId = GetLineType("Continuous")
                    Case WrapperCache.SEWAGE_SYSTEM
                        temp.Color = Color.FromColorIndex(ColorMethod.ByAci, 3)
                        temp.LinetypeObjectId = GetLineType("ACAD_ISO11W100")
                    Case WrapperCache.HEATINGCOOLING
                        temp.Color = Color.FromColorIndex(ColorMethod.ByAci, 3)
                        temp.LinetypeObjectId = GetLineType("HC_ZIGZAG")
                    Case WrapperCache.COOLRETURN
                        temp.Color = Color.FromColorIndex(ColorMethod.ByAci, 6)
                        temp.LinetypeObjectId = GetLineType("Continuous")
                    Case WrapperCache.COOLSUPPLY
                        ' COOLSUPPLY is the one branch that uses a true RGB colour instead of an
                        ' ACI index.
                        temp.Color = Color.FromRgb(255, 153, 0)
                        temp.LinetypeObjectId = GetLineType("Continuous")
                End Select
                ' Adding a record needs the table open for write; the table was opened read-only
                ' for the scan, so it is upgraded here rather than reopened.
                layerTable.UpgradeOpen()
                ' Add gives the record its ObjectId in this database and must come before
                ' AddNewlyCreatedDBObject.
                layerTable.Add(temp)
                ' Registering the new record with the transaction ties it to the commit:
                ' committing keeps the layer and aborting drops it along with the other work in
                ' the same transaction.
                Transaction.AddNewlyCreatedDBObject(temp, True)
            End Using
            ' The same mapped name comes back whether the layer was found or just created, so
            ' callers can assign it to entities directly.
            Return (lay)
        End Function

        ''' <summary>
        ''' Looks in the drawing first, then loads the name from acadiso.lin, acad.lin and
        ''' weltavex.lin beside this assembly, in that order. If no file defines it, the drawing's
        ''' Continuous linetype is returned.
        ''' </summary>
        Private Function GetLineType(ByVal name As String) As ObjectId
            ' Although named layerTable, this variable holds the linetype table.
            Dim layerTable As LinetypeTable = CType(Transaction.GetObject(Database.LinetypeTableId, OpenMode.ForRead), LinetypeTable)
            Using layerTable
                For Each layerId As ObjectId In layerTable
                    Dim layerTableRecord As LinetypeTableRecord = CType(Transaction.GetObject(layerId, OpenMode.ForRead), LinetypeTableRecord)
                    Using layerTableRecord
                        If Not layerTableRecord.IsErased Then
                            ' This comparison is case-sensitive, unlike the layer lookup above; a
                            ' drawing holding "continuous" would not match "Continuous" and would
                            ' fall through to loading from files.
                            If (layerTableRecord.Name.Equals(name)) Then
                                ' The id is returned while the table is still open; the Using
                                ' blocks dispose both objects on exit.
                                Return layerId
                            End If
                        End If
                    End Using
                Next
                ' Each failed load is ignored and falls through to the next file.
                Try
                    ' The first two files are given as bare names, so AutoCAD resolves their
                    ' location itself. If the file loads but does not define the name, the indexer
                    ' on the next line throws and the Catch moves on to the next file.
                    Database.LoadLineTypeFile(name, "acadiso.lin")
                    Return layerTable(name)
                Catch
                End Try
                Try
                    Database.LoadLineTypeFile(name, "acad.lin")
                    Return layerTable(name)
                Catch
                End Try
                Try
                    ' The project's own file is looked up in the directory that contains this
                    ' assembly, so it has to be deployed next to the DLL for HC_CENTER or
                    ' HC_ZIGZAG to resolve if the standard files lack them.
                    Database.LoadLineTypeFile(name, System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Me.GetType().Assembly.Location), "weltavex.lin"))
                    Return layerTable(name)
                Catch
                End Try
            End Using
            ' Reached only when the drawing and all three files fail to supply the name; the layer
            ' is then created with a Continuous line and no error surfaces to the caller.
            Return Database.ContinuousLinetype
        End Function

    End Class

End Class

End Namespace
