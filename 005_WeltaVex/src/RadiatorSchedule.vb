' Builds a radiator schedule for the whole project and shows it in a modal list form. For each
' heat source it walks the connected pipe network depth first and then lists the radiators and
' floor heating manifolds that walk reached. The walk's findings are held in four parallel lists:
' a document-name-plus-handle key, a pressure drop text, a parent value, and the object itself.
' They must stay index-aligned, because every printed entry is removed at the same index from all
' four. Rooms are grouped by floor and sorted, so reached heaters that sit in rooms are printed
' first with floor and room columns, and whatever no room claimed is printed afterwards without
' them. The project lock, level sheets and document replacer are opened in that order and released
' in reverse, with the sheets cancelled if any step fails.
Option Compare Text

Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports WeltaVex.ProjectMan
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports WeltaVex.Objects

Public Class RadiatorSchedule

    ' Elements already entered by the current pipe network walk.
    Private visitedElements As New HashSet(Of PipeSystemReplacer)

    ''' <summary>
    ''' Registered with the Session flag, so the command runs in the application context rather than
    ''' in a single document's.
    ''' </summary>
    <CommandMethod("HCAD_SCHEDULERADIATORPROP", CommandFlags.Session)> _
    Public Sub SCHEDULERADIATORPROP()

        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Try
            ' Returns at once when the project check fails, before anything is locked or started.
            If ProjectManager.instance.CheckProject = False Then Exit Sub

            Dim project As ProjectMan.Project = ProjectManager.instance.Project
            ' The lock is released in the Finally below, whatever happens inside.
            project.Lock()
            Try
                Dim sheets As New ProjectManager.LevelSheets(project)
                ' Ended after the form closes, or cancelled when any later step throws, after
                ' which the exception goes on to the outer handler.
                sheets.Start()
                Try
                    Using docReplacer As New DocumentReplacer(project, sheets, True)

                        ' Nine column widths, one for each of the nine cells in the header and
                        ' data rows below; the header text is written as an ordinary row in each
                        ' heat source's block.
                        Dim table As New QueryTable
                        table.Titles = New List(Of TitleElement)
                        Dim tel As TitleElement
                        tel = New TitleElement("", 100)
                        table.Titles.Add(tel)
                        tel = New TitleElement("", 200)
                        table.Titles.Add(tel)
                        tel = New TitleElement("", 150)
                        table.Titles.Add(tel)
                        tel = New TitleElement("", 150)
                        table.Titles.Add(tel)
                        tel = New TitleElement("", 150)
                        table.Titles.Add(tel)
                        tel = New TitleElement("", 150)
                        table.Titles.Add(tel)
                        tel = New TitleElement("", 130)
                        table.Titles.Add(tel)
                        tel = New TitleElement("", 130)
                        table.Titles.Add(tel)
                        tel = New TitleElement("", 150)
                        table.Titles.Add(tel)

                        Dim flooDict As New Dictionary(Of String, String)
                        Dim rooomhearterDictbyfloor As New Dictionary(Of String, List(Of RoomReplacer))

                        flooDict.Clear()
                        ' Maps floor handle to floor name and gives every floor an empty room
                        ' list, so floors without rooms still appear as keys.
                        For index = 0 To project.Floors.Count - 1
                            Dim floor As ProjectMan.Project.Floor = project.Floors(index)
                            flooDict(floor.Handle) = floor.Name
                            rooomhearterDictbyfloor(floor.Name) = New List(Of RoomReplacer)
                        Next
                        ' Each room is filed under its floor's name; a room whose FloorHandle is
                        ' not one of the project's floors makes the lookup throw, which ends the
                        ' command through the outer error handler.
                        For Each roomitemdict In docReplacer.Rooms.Values
                            For Each roomitem In roomitemdict.Values
                                rooomhearterDictbyfloor(flooDict(roomitem.FloorHandle)).Add(roomitem)
                            Next
                        Next

                        ' Each heat source gets its own block: two header rows, a column header,
                        ' its heaters and a bold totals row; numbering and sums restart for every
                        ' block.
                        For Each furd As PipeSystemReplacer In docReplacer.FurnaceList

                            table.AddBoldRow(New String() {CType(furd.PipeSystem, Objects.Furnace).TypeId, "Mértékadó kör nyomása:", Math.Round(CType(furd.PipeSystem, Objects.Furnace).UsedPressure, 2).ToString, "Pa"}, Nothing, Nothing)
                            ' The used length is divided by 1000 and rounded to 2 decimals, e.g.
                            ' 25500 prints as 25.5.
                            table.AddRow(New String() {"", "Mértékadó kör hossza:", Math.Round(CType(furd.PipeSystem, Objects.Furnace).UsedLength / 1000, 2).ToString, "m"}, Nothing, Nothing)
                            Dim resultlist As New List(Of String)
                            Dim result2list As New List(Of String)
                            Dim result3list As New List(Of String)
                            Dim radiator5list As New List(Of Objects.PipeSystem)
                            Dim syst As Integer = 0
                            ' The walk's system number is read from the first connected element as
                            ' a fitting, or as a pipe if that cast fails; if it is neither, the
                            ' second cast throws and the command ends with the error message.
                            Try
                                syst = CType(furd.Connections(0).Connected.PipeSystem, Objects.Fitting).System
                            Catch ex As System.Exception
                                syst = CType(furd.Connections(0).Connected.PipeSystem, Objects.Pipe).System
                            End Try
                            visitedElements.Clear()
                            ' Starts at the furnace's first neighbour with the furnace passed as
                            ' the element just left, so the walk does not step back into the
                            ' furnace through that connection.
                            CollectElementsRecursively(furd.Connections(0).Connected, syst, furd, resultlist, result2list, result3list, radiator5list)

                            table.BlankRow()
                            table.AddRow(New String() {"Sorszám:".Replace(":", ""), "Típus:".Replace(":", ""), "Szint", "Helyiség szám", "Helyiség név", "Térfogatáram [l/s]", "Nyomás [Pa]", "Szelep pozíció", "Fűtési teljesítmény:".Replace(":", "") + " [W]"}, Nothing, Nothing)
                            Dim index As Integer = 0
                            Dim sumflow As Double = 0
                            Dim sumhptot As Double = 0
                            For Each flid In rooomhearterDictbyfloor.Keys
                                ' Rooms of one floor are ordered by RoomNumber followed by
                                ' RoomName compared as strings, so "10" sorts before "9".
                                Dim roomorderdict As New SortedDictionary(Of String, RoomReplacer)
                                For Each kr In rooomhearterDictbyfloor(flid)
                                    Dim ii As Integer = 1
                                    ' Add throws on a duplicate key, and the loop then retries
                                    ' with suffix 2, 3 and so on until a free key is found; e.g. a
                                    ' second room "101" + "Office" is stored as "101Office2".
                                    ' Setting ii to 0 ends the loop.
                                    While ii > 0
                                        Try
                                            Dim se As String = ""
                                            If ii > 1 Then se = ii.ToString
                                            roomorderdict.Add(kr.Room.RoomNumber + kr.Room.RoomName + se, kr)
                                            ii = 0
                                        Catch ex As System.Exception
                                            ii = ii + 1
                                        End Try
                                    End While
                                Next
                                For Each krd In roomorderdict
                                    Dim kr As RoomReplacer = krd.Value
                                    For index2 = 0 To kr.Room.HeaterCount - 1
                                        Dim hit = kr.Room.Heaters(index2)
                                        ' A failure for a single heater is listed as its number and
                                        ' the error.
                                        Try
                                            ' Heater handles are resolved through the cache in the
                                            ' room's own document; wrappers that are not radiators
                                            ' are skipped.
                                            Dim wret = WrapperCache.instance.Retrieve(kr.Doc, hit.Handle, False)
                                            If (TypeOf wret Is Objects.Radiator) Then
                                                Dim kaloriferobjekt As Objects.Radiator = wret
                                                ' A heater is listed only if the walk from this heat
                                                ' source reached it. It is matched first by document
                                                ' name plus handle, otherwise by its two pressure
                                                ' drops joined as text with a separator, e.g. 12.5
                                                ' and 3 give "12.5|3".
                                                If resultlist.Contains(kr.Doc.Name + hit.Handle.ToString) OrElse result2list.Contains((kaloriferobjekt.PressureDrop1.ToString + "|" + kaloriferobjekt.PressureDrop2.ToString)) Then
                                                    index = index + 1

                                                    ' The pressure column is the radiator's pressure
                                                    ' plus TP1, TP2, both pressure drops and a fixed
                                                    ' 2000, rounded to 2 decimals; e.g. 100 + 10 + 5 +
                                                    ' 20 + 15 + 2000 gives 2150.
                                                    table.AddRow(New String() {index.ToString, kaloriferobjekt.TypeName, flid, kr.Room.RoomNumber, kr.Room.RoomName _
                                                                            , Math.Round(kaloriferobjekt.Flow, 4).ToString _
                                                                            , Math.Round(kaloriferobjekt.Pressure + kaloriferobjekt.TP1 + kaloriferobjekt.TP2 + kaloriferobjekt.PressureDrop1 + kaloriferobjekt.PressureDrop2 + 2000, 2).ToString _
                                                                            , kaloriferobjekt.ValvePosition, Math.Round(kaloriferobjekt.HeatingPower, 2).ToString}, Nothing, Nothing)
                                                    sumflow = sumflow + kaloriferobjekt.Flow
                                                    sumhptot = sumhptot + kaloriferobjekt.HeatingPower
                                                    Dim inde As Integer
                                                    ' The position is looked up by the same key that
                                                    ' matched; for a match on pressure drop text,
                                                    ' IndexOf takes the first entry with that text.
                                                    If resultlist.Contains(kr.Doc.Name + hit.Handle.ToString) Then
                                                        inde = resultlist.IndexOf(kr.Doc.Name + hit.Handle.ToString)
                                                    Else
                                                        inde = result2list.IndexOf((kaloriferobjekt.PressureDrop1.ToString + "|" + kaloriferobjekt.PressureDrop2.ToString))
                                                    End If
                                                    ' Removing the same index from all four lists keeps
                                                    ' them aligned, and afterwards inde points at the
                                                    ' entry the walk recorded next.
                                                    resultlist.RemoveAt(inde)
                                                    result2list.RemoveAt(inde)
                                                    result3list.RemoveAt(inde)
                                                    radiator5list.RemoveAt(inde)
                                                    ' Entries recorded right after the matched one whose
                                                    ' parent value is "0" (every manifold, and radiators
                                                    ' with a zero parent) are printed directly below it
                                                    ' without room columns. The loop stops at the first
                                                    ' entry with another parent value, or when inde runs
                                                    ' past the end, where Item throws and the empty
                                                    ' Catch ends it.
                                                    Try
                                                        While result3list.Item(inde) = "0"
                                                            index = index + 1
                                                            If TypeOf radiator5list.Item(inde) Is Objects.Radiator Then
                                                                kaloriferobjekt = radiator5list.Item(inde)
                                                                table.AddRow(New String() {index.ToString, kaloriferobjekt.TypeName, flid, "", "",
                                                                            Math.Round(kaloriferobjekt.Flow, 4).ToString _
                                                                            , Math.Round(kaloriferobjekt.Pressure + kaloriferobjekt.TP1 + kaloriferobjekt.TP2 + kaloriferobjekt.PressureDrop1 + kaloriferobjekt.PressureDrop2 + 2000, 2).ToString _
                                                                            , kaloriferobjekt.ValvePosition, Math.Round(kaloriferobjekt.HeatingPower, 2).ToString}, Nothing, Nothing)
                                                                sumflow = sumflow + kaloriferobjekt.Flow
                                                                sumhptot = sumhptot + kaloriferobjekt.HeatingPower
                                                            ElseIf TypeOf radiator5list.Item(inde) Is Objects.FloorHeatingManifold Then
                                                                Dim fhm As Objects.FloorHeatingManifold = radiator5list.Item(inde)
                                                                Dim plu As Double = 0
                                                                ' A manifold's own pressure counts only when
                                                                ' FHMixing is -1; otherwise the column is the two
                                                                ' pressure drops plus 2000, e.g. 300 + 200 + 2000
                                                                ' gives 2500.
                                                                If fhm.FHMixing = -1 Then
                                                                    plu = fhm.Pressure
                                                                End If
                                                                table.AddRow(New String() {index.ToString, fhm.TypeName, "", "", "",
                                                                            Math.Round(fhm.Flow, 4).ToString _
                                                                            , Math.Round(plu + fhm.PressureDrop1 + fhm.PressureDrop2 + 2000, 2).ToString _
                                                                            , "", Math.Round(fhm.HeatingPower, 2).ToString}, Nothing, Nothing)
                                                                sumflow = sumflow + fhm.Flow
                                                                sumhptot = sumhptot + fhm.HeatingPower
                                                            End If
                                                            ' An entry of neither type is still removed, so each
                                                            ' pass shortens the lists and the loop advances.
                                                            resultlist.RemoveAt(inde)
                                                            result2list.RemoveAt(inde)
                                                            result3list.RemoveAt(inde)
                                                            radiator5list.RemoveAt(inde)
                                                        End While
                                                    Catch ex As System.Exception

                                                    End Try

                                                End If
                                            End If
                                        Catch ex As System.Exception
                                            table.AddRow((index2 + 1).ToString & ": " & ex.Message, Nothing)
                                        End Try
                                    Next
                                Next
                            Next
                            ' Whatever the walk recorded but no room heater claimed is printed
                            ' here in walk order, without floor or room columns, always taking
                            ' index 0 until the lists are empty.
                            While radiator5list.Count > 0
                                index = index + 1
                                If TypeOf radiator5list.Item(0) Is Objects.Radiator Then
                                    Dim kaloriferobjekt As Objects.Radiator = radiator5list.Item(0)
                                    table.AddRow(New String() {index.ToString, kaloriferobjekt.TypeName, "", "", "",
                                                    Math.Round(kaloriferobjekt.Flow, 4).ToString _
                                                    , Math.Round(kaloriferobjekt.Pressure + kaloriferobjekt.TP1 + kaloriferobjekt.TP2 + kaloriferobjekt.PressureDrop1 + kaloriferobjekt.PressureDrop2 + 2000, 2).ToString _
                                                    , kaloriferobjekt.ValvePosition, Math.Round(kaloriferobjekt.HeatingPower, 2).ToString}, Nothing, Nothing)
                                    sumflow = sumflow + kaloriferobjekt.Flow
                                    sumhptot = sumhptot + kaloriferobjekt.HeatingPower
                                ElseIf TypeOf radiator5list.Item(0) Is Objects.FloorHeatingManifold Then
                                    Dim fhm As Objects.FloorHeatingManifold = radiator5list.Item(0)
                                    Dim plu As Double = 0
                                    If fhm.FHMixing = -1 Then
                                        plu = fhm.Pressure
                                    End If
                                    table.AddRow(New String() {index.ToString, fhm.TypeName, "", "", "",
                                                Math.Round(fhm.Flow, 4).ToString _
                                                , Math.Round(plu + fhm.PressureDrop1 + fhm.PressureDrop2 + 2000, 2).ToString _
                                                , "", Math.Round(fhm.HeatingPower, 2).ToString}, Nothing, Nothing)
                                    sumflow = sumflow + fhm.Flow
                                    sumhptot = sumhptot + fhm.HeatingPower
                                End If
                                resultlist.RemoveAt(0)
                                result2list.RemoveAt(0)
                                result3list.RemoveAt(0)
                                radiator5list.RemoveAt(0)
                            End While
                            ' Totals sit under the flow and heating power columns and include the
                            ' room rows, the chained rows and the leftover rows of this heat
                            ' source.
                            table.AddBoldRow(New String() {"", "", "", "", "", Math.Round(sumflow, 4).ToString, "", "", Math.Round(sumhptot, 2).ToString}, Nothing, Nothing)

                        Next '  Kaloriferum keresése

                        Dim form As New QueryListForm
                        Dim name As String = project.Name + " - Radiátor"
                        form.Initialize(table, name, name)

                        ' The form is modal, so the document replacer and the sheets stay open
                        ' until the user closes it.
                        VersionShift.ShowModal(form, True)

                    End Using
                    ' Reached only after the Using block has disposed the document replacer.
                    sheets.[End]()
                Catch exc As System.Exception
                    sheets.Cancel()
                    Throw
                End Try
            Finally
                project.Unlock()
            End Try
        Catch ex As System.Exception
            ' Any exception, including one rethrown after the sheets were cancelled, ends up here
            ' and is shown to the user; by then the Finally has already unlocked the project.
            ErrorHandler.instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try

        Windows.Forms.Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Depth-first walk from startpoint that appends each radiator or floor heating manifold found
    ''' on a connection to the four parallel lists, in discovery order, without walking on past
    ''' them. It crosses other elements only when they are not Equipment (EQFitting excepted) and,
    ''' for water pipes, only when their System equals system. prepsr is the element the walk came
    ''' from and is not re-entered through this connection; visitedElements guards against cycles.
    ''' </summary>
    Private Sub CollectElementsRecursively(ByVal startpoint As PipeSystemReplacer, ByVal system As Integer, ByVal prepsr As PipeSystemReplacer, ByRef resultlist As List(Of String), ByRef result2list As List(Of String), ByRef result3list As List(Of String), ByRef radiator4list As List(Of Objects.PipeSystem))
        ' HashSet.Add returns False for an element already in the set, which ends this branch.
        If Not visitedElements.Add(startpoint) Then Exit Sub
        For Each cr As ConnectionReplacer In startpoint.Connections
            If cr.Connected IsNot Nothing Then
                ' Connections whose stored connected value is 0 are ignored, as is the neighbour
                ' the walk just came from.
                If cr.Connection.Connected.Value <> 0 AndAlso Not cr.Connected.Equals(prepsr) Then
                    If TypeOf cr.Connected.PipeSystem Is Objects.Radiator Then
                        resultlist.Add(cr.Connected.Doc.Name + cr.Connected.PipeSystem.Handle.ToString)
                        result2list.Add(CType(cr.Connected.PipeSystem, Objects.Radiator).PressureDrop1.ToString + "|" + CType(cr.Connected.PipeSystem, Objects.Radiator).PressureDrop2.ToString)
                        ' The parent value is kept as text; entries holding "0" are the ones
                        ' printed in a chain under the entry recorded before them.
                        result3list.Add(CType(cr.Connected.PipeSystem, Objects.Radiator).Parent.Value.ToString)
                        radiator4list.Add(TryCast(cr.Connected.PipeSystem, Objects.Radiator))
                    ElseIf TypeOf cr.Connected.PipeSystem Is Objects.FloorHeatingManifold Then
                        resultlist.Add(cr.Connected.Doc.Name + cr.Connected.PipeSystem.Handle.ToString)
                        result2list.Add(CType(cr.Connected.PipeSystem, Objects.FloorHeatingManifold).PressureDrop1.ToString + "|" + CType(cr.Connected.PipeSystem, Objects.FloorHeatingManifold).PressureDrop2.ToString)
                        ' Manifolds always get "0", so they are treated as chained to the entry
                        ' recorded before them.
                        result3list.Add("0")
                        radiator4list.Add(TryCast(cr.Connected.PipeSystem, Objects.FloorHeatingManifold))
                    ElseIf TypeOf cr.Connected.PipeSystem IsNot Objects.Equipment OrElse TypeOf cr.Connected.PipeSystem Is Objects.EQFitting Then
                        If Not TypeOf cr.Connected.PipeSystem Is Objects.FloorHeatingManifold Then
                            ' Elements other than water pipes are crossed; a water pipe only when
                            ' it belongs to the walk's system, so branches of other systems end
                            ' here.
                            If Not TypeOf cr.Connected.PipeSystem Is Objects.WaterPipe OrElse (TypeOf cr.Connected.PipeSystem Is Objects.WaterPipe AndAlso (CType(cr.Connected.PipeSystem, Objects.WaterPipe).System = system)) Then
                                CollectElementsRecursively(cr.Connected, system, startpoint, resultlist, result2list, result3list, radiator4list)
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Sub
End Class
