' Builds a vertical pipe section drawing from a project's per-floor plan graphs.
' GenerateSectionPlan recreates and opens the section sheet drawing, indexes floors and wrappers,
' and walks risers from public connections, hot water outlets and furnaces into _wr_outer_conns
' and _maky_equipments. It then draws each floor's risers and equipment side by side and adds the
' floor lines. GenerateSectionPlanPipe walks from the starter connections, orders the reached
' equipment by branch counter and pipe length in _eq_sequence, and draws it in one row joined by
' collector pipes. path_outerconns, _wr_outer_conns, _maky_equipments, _eq_sequence and the
' _element_ tables are never cleared, so they keep their contents across runs on one instance.
Option Compare Text
Imports WeltaVex.Database
Imports WeltaVex.ProjectMan
Imports WeltaVex.Objects
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Geometry
Imports ACSMCOMPONENTS19Lib
Public Class SectionPlanGenerator
    ''' <summary>
    ''' _floor_handles maps a floor handle to its index in p_project.Floors, and _floor_heights
    ''' holds each floor's Height at the same index. GetFloorInfo rebuilds both, and the other
    ''' methods turn floor handles into indices through them, dropping objects on floors that are
    ''' not listed.
    ''' </summary>
    Private _floor_handles As New Dictionary(Of String, Integer)
    Private _floor_heights As New List(Of Double)

    ''' <summary>
    ''' Root sets for the riser walk: _public_conns holds wrappers whose object is a
    ''' PublicConnection, _public_conns_hot holds equipment with a public hot water connection,
    ''' _public_conns_heating holds furnaces, and _public_conns_starter holds the starter
    ''' connections used by the section-pipe mode.
    ''' </summary>
    Private _public_conns As New List(Of PipeSystemReplacer)
    Private _public_conns_hot As New List(Of PipeSystemReplacer)
    Private _public_conns_heating As New List(Of PipeSystemReplacer)
    Private _public_conns_starter As New List(Of PipeSystemReplacer)
    ''' <summary>
    ''' _equipments and _outer_conns key equipment and outer connection wrappers by WeltaVexID, and
    ''' InsertBlocks draws only entries found in one of them. _maky_equipments collects equipment
    ''' reached by either walker; ordinary equipment is drawn only if it is listed there.
    ''' </summary>
    Private _equipments As New Dictionary(Of WeltaVexID, PipeSystemReplacer)
    Private _maky_equipments As New List(Of PipeSystemReplacer)
    Private _outer_conns As New Dictionary(Of WeltaVexID, PipeSystemReplacer)

    ''' <summary>
    ''' _wrapper_floors and _floor_wrappers index the same ids by floor in both directions.
    ''' _maky_floor_wrappers holds a DL per wrapper on each floor whose d is the plan position X+Y,
    ''' and InsertBlocks sorts these to lay items out left to right.
    ''' </summary>
    Private _wrapper_floors As New Dictionary(Of WeltaVexID, Integer)
    Private _floor_wrappers As New Dictionary(Of Integer, List(Of WeltaVexID))
    Private _maky_floor_wrappers As New Dictionary(Of Integer, List(Of DL))
    Private _maky_floor_equipments As New Dictionary(Of Integer, List(Of DL))
    ''' <summary>
    ''' SortFloorWrappers orders ids by the first value in each _weights list.
    ''' </summary>
    Private _weights As New Dictionary(Of WeltaVexID, List(Of Integer))
    Private _inv_weights As New Dictionary(Of Integer, WeltaVexID)
    ''' <summary>
    ''' One OuterConnInfo per riser, keyed on the outer connection wrapper that WalkPreOrderStrang
    ''' chose as its end. InsertBlocks reads and updates it, and the strang numbering follows its
    ''' ocs links.
    ''' </summary>
    Private _wr_outer_conns As New Dictionary(Of PipeSystemReplacer, OuterConnInfo)
    Public Class PrevStackItem
        Public PipeSystemReplacer As PipeSystemReplacer
        Public Prev As PipeSystemReplacer
    End Class
    ''' <summary>
    ''' Visited set shared by WalkPreOrderStrang and WalkPreOrderEqSequence. A node added during one
    ''' root's walk is skipped by every later root, so each element is walked at most once.
    ''' </summary>
    Private path_outerconns As List(Of PipeSystemReplacer) = New List(Of PipeSystemReplacer)
    ''' <summary>
    ''' Maps a branch counter value to the equipment filed under it, keyed by accumulated pipe
    ''' length. The nested SortedDictionary makes InsertBlocks1 read groups by ascending counter
    ''' and, within a group, by ascending length.
    ''' </summary>
    Private _eq_sequence As New SortedDictionary(Of Integer, SortedDictionary(Of Double, PipeSystemReplacer))
    Private _switch_eq_counts As New Dictionary(Of PipeSystemReplacer, SortedDictionary(Of Integer, PipeSystemReplacer))
    ''' <summary>
    ''' Per element next to a branching fitting, how many equipment the pre pass reached after it.
    ''' _element_lengths holds lengths of pipes reached after a branch. _element_lastpipe and
    ''' _element_lastswitchpipe give, per equipment, the last pipe before it and the pipe that
    ''' entered the last branch before it.
    ''' </summary>
    Private _element_eq_counts As New Dictionary(Of PipeSystemReplacer, Integer)
    Private _element_lengths As New Dictionary(Of PipeSystemReplacer, Double)
    Private _element_lastpipe As New Dictionary(Of PipeSystemReplacer, PipeSystemReplacer)
    Private _element_lastswitchpipe As New Dictionary(Of PipeSystemReplacer, PipeSystemReplacer)
    ''' <summary>
    ''' Visited set of WalkPreOrderEqSequence_Pre; unlike path_outerconns it is cleared for each
    ''' starter.
    ''' </summary>
    Private _pre_visited As New List(Of PipeSystemReplacer)
#Region "Section Plan pipes"

    ''' <summary>
    ''' Draws into the document passed in; unlike GenerateSectionPlan it starts no WrapperCache
    ''' session and takes no document lock here. Any exception is shown in a message box and the
    ''' result is Nothing. On success the list holds the ids of every block and pipe added.
    ''' </summary>
    Public Function GenerateSectionPlanPipe(ByVal p_project As Project, ByVal p_doc As DocumentReplacer, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document) As List(Of ObjectId)
        Dim result As List(Of ObjectId)

        ' Stays -1 until a starter is seen, then ends up as the System of the last starter;
        ' InsertBlocks1 draws connection pipes only in that system.
        Dim netsystem As Integer = -1

        result = Nothing
        Try
            p_project.RefreshTree()
            GetFloorInfo(p_project)

            _public_conns_starter.Clear()
            For Each conn As PipeSystemReplacer In p_doc.StarterConnections
                _public_conns_starter.Add(conn)
                ' Assigning PipeSystem to a Pipe variable raises an exception when a starter's
                ' object is not a Pipe, which ends the whole run in the catch below.
                Dim ocp As WeltaVex.Objects.Pipe = conn.PipeSystem
                netsystem = ocp.System
            Next
            ' Must run after the starters are copied: it fills _eq_sequence, _element_lastpipe and
            ' _element_lastswitchpipe, which InsertBlocks1 reads.
            WalkPreOrderEqSequence()
            Dim layer As String = "fuggcsoterv"
            ' The layer is created before drawing because every entity below is placed on it.
            WrapperCache.Instance.CreateLayer(doc, layer, System.Drawing.Color.White)
            result = New List(Of ObjectId)

            ' The returned width is ignored here; ids is filled in place.
            InsertBlocks1(doc, layer, result, netsystem)
        Catch ex As Exception
            Dim msg As String = ex.Message
            MessageBox.Show(msg)
            result = Nothing
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns Nothing when the height dialog is cancelled or anything fails, and failures show an
    ''' error box. The order of steps matters. Floor indices must exist before GetPipeGraph maps
    ''' wrappers to floors, and the riser walk needs the graph. InsertBlocks needs the walk's riser
    ''' and equipment tables, and AddFloorLines needs the drawing width that InsertBlocks returns.
    ''' </summary>
    Public Function GenerateSectionPlan(ByVal p_project As Project, ByVal p_doc As DocumentReplacer) As List(Of ObjectId)
        Dim heights As Heights_Input = HeightInput()
        If heights Is Nothing Then
            Return Nothing
        End If
        ' The dialog only gates the run: it is disposed as soon as OK is confirmed, and none of
        ' its values are read here.
        heights.Dispose()
        Try
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document
            Dim result As List(Of ObjectId) = Nothing
            ' Recreate is True, so any existing section sheet is removed and a fresh one is added
            ' before its drawing is opened.
            doc = CreateAndOpenDrawing(p_project, True)
            Cursor.Current = Cursors.WaitCursor
            ' All drawing happens under the document lock. StartCache pairs with EndCache on
            ' success and with AbortCache on failure. The inner catch rethrows, so the outer catch
            ' still reports the error and Nothing is returned.
            Using doc.LockDocument()
                WrapperCache.Instance.StartCache(doc)
                Try
                    p_project.RefreshTree()
                    GetFloorInfo(p_project)
                    GetPipeGraph(p_doc)
                    WalkPreOrderStrang()
                    Cursor.Current = Cursors.WaitCursor
                    Dim layer As String = "fuggcsoterv"
                    WrapperCache.Instance.CreateLayer(doc, layer, System.Drawing.Color.White)
                    result = New List(Of ObjectId)
                    ' drawing_width is the widest floor's layout width and sizes the floor lines.
                    ' The floor line entities are not added to result.
                    Dim drawing_width As Double = InsertBlocks(doc, layer, result)
                    AddFloorLines(doc, drawing_width, layer)
                    WrapperCache.Instance.EndCache(doc)
                Catch ex As Exception
                    WrapperCache.Instance.AbortCache(doc)
                    Throw
                End Try
                Return result
            End Using
        Catch ex As Exception
            Dim msg As String = ex.Message
            MessageBox.Show(msg, "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' When the user confirms, returns the dialog still open for the caller to dispose; otherwise
    ''' disposes it and returns Nothing.
    ''' </summary>
    Private Function HeightInput() As Heights_Input
        Dim dlg As Heights_Input = New Heights_Input
        dlg.StartPosition = FormStartPosition.CenterParent
        If DialogResult.OK = VersionShift.ShowModal(dlg, True) Then
            Return dlg
        End If
        dlg.Dispose()
        Return Nothing
    End Function

    ''' <summary>
    ''' Finds the sheet subset through the project's DocHandle property and looks for sheets with
    ''' the section sheet name; Option Compare Text makes this name test case-insensitive. Matching
    ''' drawings already open are closed without saving. With Recreate the sheet is removed and a
    ''' new one added; otherwise the existing sheet is reused. The layout file is then opened with
    ''' the read-only flag False and returned.
    ''' </summary>
    Public Shared Function CreateAndOpenDrawing(ByVal p_project As Project, ByVal Recreate As Boolean) As Autodesk.AutoCAD.ApplicationServices.Document
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetAssembly(GetType(SectionPlanGenerator))
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document
        Dim filename As String
        Dim sheet As IAcSmSheet
        Dim subset As IAcSmSubset = p_project.SelectSubSet(p_project.GetProperty("DocHandle").ToString(), Nothing)
        Dim comp As IAcSmComponent
        Dim comp_enum As IAcSmEnumComponent = subset.GetSheetEnumerator()
        comp = comp_enum.Next()
        sheet = Nothing
        doc = Nothing
        While comp IsNot Nothing
            If comp.GetName() = "Függőleges csőterv" Then
                For Each open_doc As Autodesk.AutoCAD.ApplicationServices.Document In Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
                    ' String.Contains is an ordinal, case-sensitive test that Option Compare Text
                    ' does not change, unlike the sheet name comparison above. Errors while
                    ' closing are ignored.
                    If open_doc.Name.Contains("Függőleges csőterv.dwg") Then
                        Try
                            open_doc.CloseAndDiscard()
                        Catch ex As Exception

                        End Try
                    End If
                Next
                If Recreate Then
                    subset.RemoveSheet(comp)
                Else
                    sheet = comp
                End If
            End If
            comp = comp_enum.Next()
        End While
        ' Nothing here both when no matching sheet existed and when Recreate removed it, so a new
        ' sheet is added in either case.
        If sheet Is Nothing Then
            sheet = p_project.AddSheet("Függőleges csőterv", "Függőleges csőterv", "Függőleges csőterv", "", subset, "", "")
        End If
        filename = sheet.GetLayout().GetFileName()
        doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.Open(filename, False)
        Return doc
    End Function

    ''' <summary>
    ''' Returns one inner list per floor in p_project.Floors order, each holding the documents of
    ''' that floor's sheets in sheet order.
    ''' </summary>
    Private Function GetFloorDocs(ByVal p_project As Project) As List(Of List(Of Autodesk.AutoCAD.ApplicationServices.Document))
        Dim result As New List(Of List(Of Autodesk.AutoCAD.ApplicationServices.Document))
        For Each floor As Project.Floor In p_project.Floors
            Dim sheets As List(Of Project.Sheet) = p_project.Sheets(floor.Handle)
            Dim docs As New List(Of Autodesk.AutoCAD.ApplicationServices.Document)
            For Each sheet As Project.Sheet In sheets
                docs.Add(p_project.GetDocumentOfSheet(sheet.Handle))
            Next
            result.Add(docs)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Floor i of p_project.Floors gets index i and its height at _floor_heights(i). If a floor
    ''' handle appears twice, the later index wins, while both heights stay in the list.
    ''' </summary>
    Private Sub GetFloorInfo(ByVal p_project As Project)
        _floor_handles.Clear()
        _floor_heights.Clear()
        For i As Integer = 0 To p_project.Floors.Count - 1
            Dim floor As Project.Floor = p_project.Floors(i)
            _floor_handles(floor.Handle) = i
            _floor_heights.Add(floor.Height)
        Next
    End Sub

    ''' <summary>
    ''' Sorts every wrapper of every known floor into the tables above. Only the first sheet of each
    ''' floor is read. Floors with no sheet mapping back to them, or missing from _floor_handles,
    ''' are skipped. Every wrapper, pipes included, also gets a DL whose d is its X+Y position, or 0
    ''' when it is neither a public connection nor equipment.
    ''' </summary>
    Private Sub GetPipeGraph(ByVal p_doc As DocumentReplacer)
        _public_conns.Clear()
        _equipments.Clear()
        _outer_conns.Clear()
        _wrapper_floors.Clear()
        _floor_wrappers.Clear()
        _maky_floor_wrappers.Clear()
        _public_conns_hot.Clear()
        _public_conns_heating.Clear()
        For Each floor_handle As String In p_doc.SheetHandlesOfFloors.Keys
            ' At least one sheet must name this floor as its floor, or the floor is skipped.
            If Not p_doc.FloorHandlesOfSheets.ContainsValue(floor_handle) Then Continue For
            Dim sheet_handle As String = p_doc.SheetHandlesOfFloors(floor_handle)(0)
            If Not _floor_handles.ContainsKey(floor_handle) Then Continue For
            Dim floor_index As Integer = _floor_handles(floor_handle)
            Dim wrappers As Dictionary(Of Handle, PipeSystemReplacer) = p_doc.PipeSystems(sheet_handle)
            For Each obj_handle As Handle In wrappers.Keys
                Dim wr As PipeSystemReplacer = wrappers(obj_handle)
                ' The id combines floor, sheet and object handle, so the same object handle on two
                ' sheets gives two ids.
                Dim id As WeltaVexID = New WeltaVexID(floor_handle, sheet_handle, obj_handle)
                _wrapper_floors(id) = floor_index
                If _floor_wrappers.ContainsKey(floor_index) Then
                    _floor_wrappers(floor_index).Add(id)
                Else
                    _floor_wrappers(floor_index) = New List(Of WeltaVexID)({id})
                End If
                Dim dl_d As Double = 0
                ' PublicConnection is tested before Equipment, so a public connection never lands
                ' in _equipments.
                If TypeOf (wr.PipeSystem) Is PublicConnection Then
                    _public_conns.Add(wr)
                    Dim pc As Equipment = wr.PipeSystem
                    ' X+Y is a single left-to-right sort key. For example, an item at (100, 250)
                    ' gets 350 and one at (300, 0) gets 300, so the second is placed first.
                    dl_d = pc.Position.X + pc.Position.Y
                ElseIf TypeOf (wr.PipeSystem) Is Equipment Then
                    If TypeOf (wr.PipeSystem) Is Furnace Then
                        _public_conns_heating.Add(wr)
                    End If
                    _equipments(id) = wr
                    Dim eq As Equipment = wr.PipeSystem
                    dl_d = eq.Position.X + eq.Position.Y
                    For Each conn As ConnectionReplacer In wr.Connections
                        If TypeOf (conn.Connection) Is EquipmentConnection Then
                            Dim eq_conn As EquipmentConnection = conn.Connection
                            ' Thanks to the Contains check, an equipment with several public hot
                            ' water connections is still listed once.
                            If eq_conn.IsPublicConnection AndAlso eq_conn.System = PipeSys.Hot_Water AndAlso Not _public_conns_hot.Contains(wr) Then
                                _public_conns_hot.Add(wr)
                            End If
                        End If
                    Next
                End If
                If _maky_floor_wrappers.ContainsKey(floor_index) Then
                    _maky_floor_wrappers(floor_index).Add(New DL(dl_d, id))
                Else
                    _maky_floor_wrappers(floor_index) = New List(Of DL)
                    _maky_floor_wrappers(floor_index).Add(New DL(dl_d, id))
                End If
            Next
        Next
        ' Outer connections are registered in _outer_conns even on unknown floors, so
        ' WalkPreOrderStrang can still find them as partners. Only those on known floors join the
        ' floor lists and get a DL. Their id puts the wrapper's own Handle in the sheet slot.
        For Each oc_wr As PipeSystemReplacer In p_doc.OuterConns
            Dim id As WeltaVexID = New WeltaVexID(oc_wr.FloorHandle, oc_wr.Handle, oc_wr.PipeSystem.Handle)
            _outer_conns(id) = oc_wr
            If Not _floor_handles.ContainsKey(oc_wr.FloorHandle) Then Continue For
            Dim floor_index As Integer = _floor_handles(oc_wr.FloorHandle)
            _wrapper_floors(id) = floor_index
            If _floor_wrappers.ContainsKey(floor_index) Then
                _floor_wrappers(floor_index).Add(id)
            Else
                _floor_wrappers(floor_index) = New List(Of WeltaVexID)({id})
            End If
            Dim oc As Equipment = oc_wr.PipeSystem
            Dim dl_d As Double = oc.Position.X + oc.Position.Y
            If _maky_floor_wrappers.ContainsKey(floor_index) Then
                _maky_floor_wrappers(floor_index).Add(New DL(dl_d, id))
            Else
                _maky_floor_wrappers(floor_index) = New List(Of DL)
                _maky_floor_wrappers(floor_index).Add(New DL(dl_d, id))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reorders each floor's id list by the first entry of the id's _weights list, ascending. Ids
    ''' without weights, or with an empty list, drop out of the list. When two ids share a first
    ''' weight, only the later one is kept because its SortedDictionary slot is overwritten. For
    ''' example, weights A=5, B=2, C=5 leave the list as B, C.
    ''' </summary>
    Private Sub SortFloorWrappers()
        For Each floor As Integer In _floor_wrappers.Keys
            Dim wrappers As List(Of WeltaVexID) = _floor_wrappers(floor)
            Dim sorted As New SortedDictionary(Of Integer, WeltaVexID)
            For Each id As WeltaVexID In wrappers
                If Not _weights.ContainsKey(id) Then Continue For
                If _weights(id).Count > 0 Then
                    sorted(_weights(id)(0)) = id
                End If
            Next
            wrappers.Clear()
            For Each weight As Integer In sorted.Keys
                wrappers.Add(sorted(weight))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Lays out _eq_sequence's equipment left to right in one row, by ascending branch counter and
    ''' then by length, adding 200 units after each counter group. prevY is never changed, so every
    ''' block sits at y 0 and the collector runs at y -300. prev and prev_x remember the last
    ''' equipment that reached a connection and where its drop ended, so each later one can be
    ''' joined to it.
    ''' </summary>
    Private Function InsertBlocks1(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal p_layer As String, ByRef ids As List(Of ObjectId), ByVal netsystem As Integer) As Double
        Dim d_width As Double
        Dim width_in_floors As New Dictionary(Of Integer, Double)
        ' distance is the gap added to each block's width, and also half the slot of a public
        ' connection symbol.
        Dim distance As Double = 150
        d_width = 0
        Dim prevY As Double = 0
        Dim prev_x As Double = 0
        Dim prev As PipeSystemReplacer = Nothing

        For Each item As Integer In _eq_sequence.Keys
            For Each item1 As PipeSystemReplacer In _eq_sequence(item).Values
                Dim p_eq As Equipment = item1.PipeSystem
                If TypeOf (p_eq) Is WeltaVex.Objects.PublicConnection Then
                    ' Named y but used as the symbol's X. A public connection takes a 300-unit
                    ' slot with its symbol centred 150 into it: from d_width 550 the symbol stands
                    ' at 700 and d_width becomes 850.
                    Dim y As Double = d_width + distance
                    d_width += 2 * distance
                    Dim system As Integer = -1
                    Dim ocp As WeltaVex.Objects.PublicConnection = p_eq
                    Dim conns As List(Of WeltaVex.Objects.PipeSystemConnection) = ocp.Get_Conns
                    ' The system is read from the first connection only when it is connected.
                    ' Otherwise it stays -1 and no symbol is drawn.
                    If (conns.Count > 0) Then
                        If conns(0).isConnected Then
                            Dim eq_conn As WeltaVex.Objects.EquipmentConnection = conns(0)
                            system = eq_conn.System
                        End If
                    End If
                    If system >= 0 Then
                        ' Five short pipe segments meet at (x, -5): a stem down to -30, two
                        ' 25-unit horizontal arms, and two diagonals to (x±18, -23).
                        Dim p1 As Point3d = New Point3d(y, prevY - 5, 0)
                        Dim p2 As Point3d = New Point3d(y, prevY - 30, 0)

                        ids.Add(AcadHelper.AddPipe(p1, p2, system, "", 0, doc, p_layer))
                        p1 = New Point3d(y - 25, prevY - 5, 0)
                        p2 = New Point3d(y, prevY - 5, 0)
                        ids.Add(AcadHelper.AddPipe(p1, p2, system, "", 0, doc, p_layer))
                        p1 = New Point3d(y + 25, prevY - 5, 0)
                        p2 = New Point3d(y, prevY - 5, 0)
                        ids.Add(AcadHelper.AddPipe(p1, p2, system, "", 0, doc, p_layer))

                        p1 = New Point3d(y + 18, prevY - 23, 0)
                        p2 = New Point3d(y, prevY - 5, 0)
                        ids.Add(AcadHelper.AddPipe(p1, p2, system, "", 0, doc, p_layer))
                        p1 = New Point3d(y - 18, prevY - 23, 0)
                        p2 = New Point3d(y, prevY - 5, 0)
                        ids.Add(AcadHelper.AddPipe(p1, p2, system, "", 0, doc, p_layer))

                    End If
                Else
                    Dim ext As Extents3d
                    ' The block definition is copied from the template by the equipment's TypeId,
                    ' and ext receives its extents. An invalid id skips the equipment without
                    ' advancing d_width.
                    Dim block_record_id As ObjectId = AcadHelper.CloneBlockFromTemplate(WrapperCache.ConvertToSystemString(p_eq.TypeId), doc, ext)
                    If block_record_id.IsValid Then
                        ' GetBlockPlaceX returns the slot centre and advances d_width. A block 400
                        ' wide at d_width 0 is placed at 275, and d_width becomes 550.
                        Dim px As Double = GetBlockPlaceX(d_width, ext, distance, False)
                        Dim p As Point3d = New Point3d(px, prevY, 0)
                        Dim prev_p As Point3d = p

                        Dim forid As ObjectId = AcadHelper.AddNewBlock(block_record_id, p, doc, p_layer)
                        Using ent As DBObject = WrapperCache.Instance.GetDBObject(doc, forid)
                            Dim wr As PlanNonPipe = New PlanNonPipe(ent.Handle)
                            wr.Initialize(p_eq)
                            wr.Modified(doc)
                        End Using

                        ids.Add(forid)
                        ' Connection pipes are drawn only when netsystem is neither heating feed
                        ' nor heating return; heating equipment is placed without pipes.
                        If netsystem <> PipeSys.Heating_Feed AndAlso netsystem <> PipeSys.Heating_Return Then
                            ' Each connection must be an EquipmentConnection for this assignment;
                            ' only those in netsystem get pipes.
                            For Each conn As WeltaVex.Objects.PipeSystemConnection In p_eq.Get_Conns
                                Dim eq_conn As WeltaVex.Objects.EquipmentConnection = conn
                                If eq_conn.System = netsystem Then
                                    Dim c_p As Point3d = eq_conn.GetPlanPoint()
                                    ' The connection's plan point is an offset from the block
                                    ' insertion point, so p1 is the connection in drawing
                                    ' coordinates. p2 is the point straight below it on the
                                    ' collector line at y -300.
                                    Dim p1 As Point3d = New Point3d(prev_p.X + c_p.X, prev_p.Y + c_p.Y, 0)
                                    Dim p2 As Point3d = New Point3d(p1.X, prevY - 300, 0)
                                    Dim pipesystem As String = ""
                                    Dim diameter As Integer = 0
                                    ' Sizes come from the last pipe before this equipment, as
                                    ' recorded by the pre pass: the string takes the pipe's
                                    ' Diameter and the integer its Family. Without such a pipe the
                                    ' string stays empty and no drop is drawn.
                                    If _element_lastpipe.ContainsKey(item1) Then
                                        Dim lastpipe As WeltaVex.Objects.Pipe = _element_lastpipe(item1).PipeSystem
                                        pipesystem = lastpipe.Diameter
                                        diameter = lastpipe.Family
                                    End If
                                    If pipesystem <> "" Then
                                        ' A sewage connection, or the first equipment to reach a
                                        ' connection, drops to y -250 and then runs diagonally 50
                                        ' units right to the collector, so its drop ends 50 right
                                        ' of the connection. Others drop straight to -300.
                                        If eq_conn.System = PipeSys.Sewage OrElse prev Is Nothing Then
                                            p2 = New Point3d(p1.X, prevY - 250, 0)
                                            ids.Add(AcadHelper.AddPipe(p1, p2, eq_conn.System, pipesystem, diameter, doc, p_layer))
                                            p1 = New Point3d(p2.X, prevY - 250, 0)
                                            p2 = New Point3d(p2.X + 50, prevY - 300, 0)
                                            ids.Add(AcadHelper.AddPipe(p1, p2, eq_conn.System, pipesystem, diameter, doc, p_layer))
                                        Else
                                            ids.Add(AcadHelper.AddPipe(p1, p2, eq_conn.System, pipesystem, diameter, doc, p_layer))
                                        End If
                                    End If
                                    ' From the second such equipment on, a horizontal pipe at y
                                    ' -300 joins the previous drop end to this one. It is sized
                                    ' from the pipe that entered the last branch before this
                                    ' equipment, and skipped when that pipe has no Diameter.
                                    If prev IsNot Nothing Then
                                        pipesystem = ""
                                        If _element_lastswitchpipe.ContainsKey(item1) Then
                                            Dim switchpipe As WeltaVex.Objects.Pipe = _element_lastswitchpipe(item1).PipeSystem
                                            pipesystem = switchpipe.Diameter
                                            diameter = switchpipe.Family
                                        End If
                                        If pipesystem <> "" Then
                                            p2 = New Point3d(p2.X, prevY - 300, 0)
                                            p1 = New Point3d(prev_x, prevY - 300, 0)
                                            ids.Add(AcadHelper.AddPipe(p1, p2, eq_conn.System, pipesystem, diameter, doc, p_layer))
                                        End If
                                    End If
                                    ' prev and prev_x advance after every connection in netsystem,
                                    ' even when no pipe was drawn for it, so a later collector can
                                    ' start at an equipment that has no drop.
                                    prev = item1
                                    prev_x = p2.X
                                End If
                            Next
                        End If
                    End If
                End If
            Next
            ' Spacing between counter groups, added even when a group drew nothing.
            d_width += 200
        Next

        ' After the last equipment the starter pipe is drawn. It is a 400-unit horizontal from the
        ' last drop end plus a diagonal from (+300, -200) to (+500, -400) that passes through the
        ' horizontal's end. It reads _public_conns_starter(0), so a starter must be present.
        ' Heating starters and starters without a Diameter are skipped.
        If prev IsNot Nothing Then
            Dim pipesystem As String = ""
            Dim diameter As Integer = 0
            Dim starter As WeltaVex.Objects.Pipe = _public_conns_starter(0).PipeSystem
            pipesystem = starter.Diameter
            diameter = starter.Family
            If starter.System <> PipeSys.Heating_Feed AndAlso starter.System <> PipeSys.Heating_Return AndAlso pipesystem <> "" Then
                Dim p2 As Point3d = New Point3d(prev_x + 400, prevY - 300, 0)
                Dim p1 As Point3d = New Point3d(prev_x, prevY - 300, 0)
                ids.Add(AcadHelper.AddPipe(p1, p2, starter.System, pipesystem, diameter, doc, p_layer))
                p1 = New Point3d(prev_x + 300, prevY - 200, 0)
                p2 = New Point3d(prev_x + 500, prevY - 400, 0)
                ids.Add(AcadHelper.AddPipe(p1, p2, starter.System, pipesystem, diameter, doc, p_layer))
            End If
        End If

        Dim dwidth As Double = 0
        For Each item As Integer In width_in_floors.Keys
            If width_in_floors(item) > dwidth Then dwidth = width_in_floors(item)
        Next
        Return dwidth
    End Function
    ''' <summary>
    ''' Draws each floor in its own band: equipment and risers go left to right by their X+Y key,
    ''' risers of one stack keep the same x across floors, and each stack top gets a label such as
    ''' Fe3 that is also written to its pipes. Returns the widest floor's width. Needs GetPipeGraph
    ''' and WalkPreOrderStrang to have filled the tables first.
    ''' </summary>
    Private Function InsertBlocks(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal p_layer As String, ByRef ids As List(Of ObjectId)) As Double
        Dim width_in_floors As New Dictionary(Of Integer, Double)
        Dim width_in_floors_left As New Dictionary(Of Integer, Double)
        Dim width_in_floors_right As New Dictionary(Of Integer, Double)

        ' Builds each floor's band from cumulative heights: width_in_floors_right holds the
        ' floor's bottom and width_in_floors_left its top. With heights 3000 and 2800, floor 0
        ' spans 0 to 3000 and floor 1 spans 3000 to 5800.
        Dim height_in_floors As Double = 0
        Dim floor_index As Integer
        For floor_index = 0 To _floor_heights.Count - 1
            width_in_floors_right(floor_index) = height_in_floors
            height_in_floors += _floor_heights(floor_index)
            width_in_floors_left(floor_index) = height_in_floors
        Next
        Dim distance As Double = 150
        ' fixedxs collects riser x positions drawn on the floor just processed, and each floor
        ' starts from a copy so blocks avoid those positions. drawn_conns lists every riser drawn
        ' so far on any floor.
        Dim fixedxs As New List(Of Double)
        Dim drawn_conns As New List(Of PipeSystemReplacer)
        ' strang_j counts labelled risers per system index 0 to 5, and strangchars gives each
        ' index its label prefix. The label code below reads both with the indexer, so it needs a
        ' system value from 0 to 5.
        Dim strang_j As New Dictionary(Of Integer, Integer)
        Dim j As Integer
        For j = 0 To 5
            strang_j(j) = 0
        Next
        Dim strangchars As New Dictionary(Of Integer, String)
        strangchars(0) = "H"
        strangchars(1) = "M"
        strangchars(2) = "Fe"
        strangchars(3) = "Fv"
        strangchars(4) = "Ci"
        strangchars(5) = "Sz"

        ' Floors are taken in _floor_wrappers enumeration order, not sorted by index, and fixedxs
        ' carries over from one visited floor to the next. A floor beyond _floor_heights keeps a
        ' band of 0 to 0.
        For Each floor As Integer In _floor_wrappers.Keys

            ' acutalwidth is this floor's running x cursor, and each drawn item advances it.
            Dim acutalwidth As Double = 0

            Dim floor_y As Double = 0
            Dim floor_y1 As Double = 0
            If width_in_floors_right.ContainsKey(floor) Then
                floor_y = width_in_floors_right(floor)
            End If
            If width_in_floors_left.ContainsKey(floor) Then
                floor_y1 = width_in_floors_left(floor)
            End If

            ' Sorting by d orders this floor's items by plan X+Y, which becomes the drawing's
            ' left-to-right order.
            Dim dl_list As List(Of DL) = _maky_floor_wrappers(floor)
            dl_list.Sort(AddressOf DL.compare)
            ' Risers already pinned to a stack (prefixedx 1) add their fixed x up front, so blocks
            ' sorted before them still avoid them.
            Dim fixedx As List(Of Double) = New List(Of Double)(fixedxs)
            Dim act_DL As DL
            For Each act_DL In dl_list
                If _outer_conns.ContainsKey(act_DL.id) Then
                    If _wr_outer_conns.ContainsKey(_outer_conns(act_DL.id)) Then
                        If _wr_outer_conns(_outer_conns(act_DL.id)).prefixedx = 1 Then
                            fixedx.Add(_wr_outer_conns(_outer_conns(act_DL.id)).fixedx)
                        End If
                    End If

                End If
            Next
            ' Cleared only after the copy, so it now collects this floor's riser positions for the
            ' next floor.
            fixedxs.Clear()
            Dim key As WeltaVexID
            For Each act_DL In dl_list

                key = act_DL.id
                ' Pipes and other non-equipment wrappers also have DL entries and are skipped
                ' here.
                If Not _equipments.ContainsKey(key) AndAlso Not _outer_conns.ContainsKey(key) Then
                    Continue For
                End If
                Dim eq_wr As PipeSystemReplacer = Nothing
                If _equipments.ContainsKey(key) Then
                    eq_wr = _equipments(key)
                Else
                    If _outer_conns.ContainsKey(key) Then
                        eq_wr = _outer_conns(key)
                    Else
                        Continue For
                    End If
                End If
                ' Ordinary equipment is drawn only when a walk reached it; outer and public
                ' connections pass this test.
                If Not TypeOf (eq_wr.PipeSystem) Is OuterConnection AndAlso Not TypeOf (eq_wr.PipeSystem) Is PublicConnection AndAlso Not _maky_equipments.Contains(eq_wr) Then
                    Continue For
                End If
                Dim eq As Equipment = eq_wr.PipeSystem
                If TypeOf (eq) Is OuterConnection Then
                    ' With zero extra width no fixed x can lie strictly between width and width,
                    ' so this returns acutalwidth unchanged.
                    acutalwidth = CalcPlusWidth(fixedx, acutalwidth, 0)
                    Dim oc As OuterConnection = eq
                    ' The upper end of a pair whose partner is on a lower floor is skipped. The
                    ' riser is drawn once, from the end where WalkPreOrderStrang stored its info.
                    If IsDownConnection(eq_wr, floor) Then
                        Continue For
                    End If

                    Dim conns As List(Of WeltaVex.Objects.PipeSystemConnection) = oc.Get_Conns
                    If conns.Count = 0 Then Continue For
                    If Not conns(0).isConnected Then Continue For
                    Dim system As Integer = CType(conns(0), EquipmentConnection).System
                    If system = -1 Then Continue For
                    ' Risers the walk never recorded are not drawn.
                    If Not _wr_outer_conns.ContainsKey(eq_wr) Then Continue For
                    ' A new riser takes the next 300-unit slot, centred 150 into it; at cursor 900
                    ' it stands at 1050 and the cursor becomes 1200. A pinned riser reuses its
                    ' stack's x and leaves the cursor alone.
                    Dim xx As Double = acutalwidth + distance
                    If _wr_outer_conns.ContainsKey(eq_wr) Then
                        If _wr_outer_conns(eq_wr).prefixedx = 1 Then
                            xx = _wr_outer_conns(eq_wr).fixedx
                        Else
                            acutalwidth += 2 * distance
                        End If
                    Else
                        acutalwidth += 2 * distance
                    End If

                    Dim y As Double = 0

                    ' Every outer connection that gets this far was recorded by WalkPreOrderStrang
                    ' (checked above), so the riser info is read without a key check.
                    If _wr_outer_conns(eq_wr).prefixedx = 1 Then
                        ' A pinned riser starts 70 below this floor's bottom, which is where the
                        ' riser drawn on the floor below ended (70 below that floor's top). A new
                        ' riser starts 300 below the floor bottom.
                        y = floor_y - 70
                    Else
                        y = floor_y - 300
                    End If

                    ' By default the riser ends 70 below this floor's top, where a pinned riser on
                    ' the next floor will start.
                    Dim p1 As Point3d = New Point3d(xx, y, 0)
                    Dim p2 As Point3d = New Point3d(xx, floor_y1 - 70, 0)

                    Dim strang_level_need_height As Boolean
                    If _wr_outer_conns.ContainsKey(eq_wr) Then
                        ' The riser gets its head only when every riser linked through ocs is
                        ' already drawn, meaning this is the last piece of its stack. With no
                        ' links All returns True, so a lone riser always gets a head.
                        strang_level_need_height = _wr_outer_conns(eq_wr).ocs.All(Function(wrr As PipeSystemReplacer) drawn_conns.Contains(wrr))

                    Else
                        strang_level_need_height = True
                    End If
                    If strang_level_need_height Then
                        ' The head height is the strang plug's Z from the walk, or 700 when that
                        ' is below 20, including the default 0. The 60-unit tick is drawn only
                        ' when the recorded height is over 1. Plug Z 0 gives a head at top+700
                        ' without a tick; Z 900 gives a tick and a head at top+900.
                        Dim plugheight As Double = _wr_outer_conns(eq_wr).plugheight
                        If plugheight < 20 Then
                            plugheight = 700
                        End If
                        If _wr_outer_conns(eq_wr).plugheight > 1 Then
                            ids.Add(AcadHelper.AddLine(New Point3d(xx - 30, floor_y1 + plugheight, 0), New Point3d(xx + 30, floor_y1 + plugheight, 0), system, doc, p_layer))
                        End If

                        p2 = New Point3d(xx, floor_y1 + plugheight, 0)
                        ' A circle of radius 100 is centred 300 above the riser end, with the
                        ' running number to its right and the prefix to its left. Three systems
                        ' get 10 extra units of spacing.
                        Dim p3 As Point3d = New Point3d(xx, p2.Y + 300, 0)

                        ids.Add(AcadHelper.AddCircle(p3, 100, system, doc, p_layer))

                        ' The counter is per system and runs across all floors, so numbers follow
                        ' the order in which stack tops are drawn.
                        strang_j(system) += 1
                        Dim addx As Double = 0
                        If system = PipeSys.Heating_Feed OrElse system = PipeSys.Heating_Return OrElse system = PipeSys.Hot_Water_Circ Then
                            addx = 10
                        End If
                        p3 = New Point3d(xx + 30 + addx, p3.Y + 25, 0)
                        ids.Add(AcadHelper.AddText(p3, strang_j(system).ToString(), 50, system, doc, ""))
                        p3 = New Point3d(xx - 50 - addx, p3.Y, 0)
                        ids.Add(AcadHelper.AddText(p3, strangchars(system), 50, system, doc, ""))
                        ' The label, for example strangchars(2) & 3 giving Fe3, is written to the
                        ' pipes next to this riser and, through ocs, to those next to linked
                        ' risers.
                        SetStrangNumber(strangchars(system) & strang_j(system).ToString(), eq_wr)
                    End If

                    Dim pipesystem As String = ""
                    Dim diameter As Integer = 0
                    Try
                        ' Errors here are swallowed, and the riser is then drawn with an empty
                        ' pipe system string and 0.
                        GetEqPipeAttributes(system, eq_wr, pipesystem, diameter)
                    Catch ex As Exception

                    End Try

                    ' The PlanPipe passed to AddPipe is stored in pp. SetStrangNumberPlanPipe
                    ' reads pp for this riser and each linked one, so pp must be set before that
                    ' call.
                    Dim plan_pipe As PlanPipe = New PlanPipe
                    ids.Add(AcadHelper.AddPipe(p1, p2, system, pipesystem, diameter, doc, p_layer, plan_pipe))
                    _wr_outer_conns(eq_wr).pp = plan_pipe

                    If strang_level_need_height Then
                        SetStrangNumberPlanPipe(strangchars(system) & strang_j(system).ToString(), eq_wr, doc)
                    End If
                    ' Recorded so the next visited floor keeps blocks off this x, and marked as
                    ' drawn for the head test of linked risers.
                    fixedxs.Add(xx)
                    drawn_conns.Add(eq_wr)

                    ' True only for a new riser that starts 300 below the floor, whose start gets
                    ' a radius-30 circle. Pinned risers start at -70 and continue the one below.
                    If y < floor_y - 200 Then
                        ids.Add(AcadHelper.AddCircle(p1, 30, system, doc, p_layer))
                    End If

                    If _wr_outer_conns.ContainsKey(eq_wr) Then

                        ' Linked risers whose X+Y lies strictly within 3 units of this one are
                        ' pinned to this x: 1200 pins a linked 1202 but not 1203. Their own floor
                        ' then draws them at xx.
                        For Each wrr As PipeSystemReplacer In _wr_outer_conns(eq_wr).ocs.Where(Function(oc_wr As PipeSystemReplacer) _wr_outer_conns.ContainsKey(oc_wr))
                            Dim oci As OuterConnInfo = _wr_outer_conns(wrr)
                            If oci.x < _wr_outer_conns(eq_wr).x + 3 AndAlso oci.x > _wr_outer_conns(eq_wr).x - 3 Then
                                oci.prefixedx = 1
                                oci.fixedx = xx
                            End If
                        Next
                    End If
                ElseIf TypeOf (eq) Is PublicConnection Then
                    acutalwidth = CalcPlusWidth(fixedx, acutalwidth, 0)
                    Dim xx As Double = acutalwidth + distance
                    acutalwidth += 2 * distance
                    Dim system As Integer = -1
                    Dim ocp As PublicConnection = eq
                    Dim conns As List(Of WeltaVex.Objects.PipeSystemConnection) = ocp.Get_Conns
                    If conns.Count > 0 Then
                        If conns(0).isConnected Then
                            Dim eq_conn As EquipmentConnection = conns(0)
                            system = eq_conn.System
                        End If
                    End If
                    ' Same five-segment symbol as in InsertBlocks1, hanging just below this
                    ' floor's bottom.
                    If system >= 0 Then
                        Dim p1 As Point3d = New Point3d(xx, floor_y - 5, 0)
                        Dim p2 As Point3d = New Point3d(xx, floor_y - 30, 0)
                        ids.Add(AcadHelper.AddPipe(p1, p2, system, "", 0, doc, p_layer))
                        p1 = New Point3d(xx - 25, floor_y - 5, 0)
                        p2 = New Point3d(xx, floor_y - 5, 0)
                        ids.Add(AcadHelper.AddPipe(p1, p2, system, "", 0, doc, p_layer))
                        p1 = New Point3d(xx + 25, floor_y - 5, 0)
                        p2 = New Point3d(xx, floor_y - 5, 0)
                        ids.Add(AcadHelper.AddPipe(p1, p2, system, "", 0, doc, p_layer))
                        p1 = New Point3d(xx + 18, floor_y - 23, 0)
                        p2 = New Point3d(xx, floor_y - 5, 0)
                        ids.Add(AcadHelper.AddPipe(p1, p2, system, "", 0, doc, p_layer))
                        p1 = New Point3d(xx - 18, floor_y - 23, 0)
                        p2 = New Point3d(xx, floor_y - 5, 0)
                        ids.Add(AcadHelper.AddPipe(p1, p2, system, "", 0, doc, p_layer))
                    End If
                Else
                    Dim ext As Extents3d
                    Dim block_record_id As ObjectId
                    ' Radiators share the RADIATOR template; other equipment uses its TypeId.
                    If TypeOf (eq) Is Radiator Then
                        block_record_id = AcadHelper.CloneBlockFromTemplate(WrapperCache.ConvertToSystemString("RADIATOR"), doc, ext)
                    Else
                        block_record_id = AcadHelper.CloneBlockFromTemplate(WrapperCache.ConvertToSystemString(eq.TypeId), doc, ext)
                    End If
                    If block_record_id.IsValid Then
                        ' The cursor is first pushed past any fixed riser x that the block's width
                        ' would straddle. GetBlockPlaceX then centres the block in its slot and
                        ' advances the cursor.
                        acutalwidth = CalcPlusWidth(fixedx, acutalwidth, ext.MaxPoint.X - ext.MinPoint.X)
                        Dim px As Double = GetBlockPlaceX(acutalwidth, ext, distance, False)
                        Dim p As Point3d = New Point3d(px, floor_y, 0)
                        Dim prev_p As Point3d = p
                        Dim forid As ObjectId = AcadHelper.AddNewBlock(block_record_id, p, doc, p_layer)
                        Using ent As DBObject = WrapperCache.Instance.GetDBObject(doc, forid)
                            Dim wr As PlanNonPipe = New PlanNonPipe(ent.Handle)
                            wr.Initialize(eq)
                            wr.Modified(doc)
                        End Using
                        ids.Add(forid)
                        If TypeOf (eq) Is Radiator Then
                            Dim rad As Radiator = eq
                            ' Two labels sit above the block's extents: the heating power with a W
                            ' unit 100 above the top, and the type name 60 higher.
                            Dim text_p As Point3d = New Point3d(p.X + ext.MinPoint.X, p.Y + ext.MaxPoint.Y + 100, 0)
                            ids.Add(AcadHelper.AddText(text_p, rad.HeatingPower.ToString() & " W", 40, PipeSys.Cold, doc, p_layer))
                            ids.Add(AcadHelper.AddText(New Point3d(text_p.X, text_p.Y + 60, 0), rad.TypeName.ToString(), 40, PipeSys.Cold, doc, p_layer))
                        End If
                        ' Each connection drops from its plan point to 150 below the floor bottom
                        ' and ends in a radius-20 circle, drawn only when a pipe size was found.
                        For Each conn As WeltaVex.Objects.PipeSystemConnection In eq.Get_Conns
                            Dim eq_conn As EquipmentConnection = conn
                            Dim c_p As Point3d = eq_conn.GetPlanPoint()
                            Dim p1 As Point3d = New Point3d(prev_p.X + c_p.X, prev_p.Y + c_p.Y, 0)
                            Dim p2 As Point3d = New Point3d(p1.X, floor_y - 150, 0)
                            Dim pipesystem As String = ""
                            Dim diameter As Integer = 0
                            Try
                                GetEqPipeAttributes(eq_conn.System, eq_wr, pipesystem, diameter)
                            Catch ex As Exception

                            End Try
                            If pipesystem <> "" Then
                                ids.Add(AcadHelper.AddPipe(p1, p2, eq_conn.System, pipesystem, diameter, doc, p_layer))
                                ids.Add(AcadHelper.AddCircle(p2, 20, eq_conn.System, doc, p_layer))
                            End If
                        Next
                    End If
                End If

            Next
            ' Each floor's final cursor is its width; the largest over all floors is returned.
            width_in_floors(floor) = acutalwidth
        Next

        Dim dwidth As Double = 0
        For Each item As Integer In width_in_floors.Keys
            If width_in_floors(item) > dwidth Then dwidth = width_in_floors(item)
        Next
        Return dwidth
    End Function

    ''' <summary>
    ''' Finds the size of the pipe leaving eq_wr in the given system by walking out from each
    ''' matching connection; d gets the pipe's Diameter and f its Family. The last pipe found wins.
    ''' When none is found, d and f keep the caller's values. Each connection must be an
    ''' EquipmentConnection, and exceptions are left to the caller's catch.
    ''' </summary>
    Private Sub GetEqPipeAttributes(ByVal system As Integer, ByVal eq_wr As PipeSystemReplacer, ByRef d As String, ByRef f As Integer)
        For Each conn As ConnectionReplacer In eq_wr.Connections
            Dim eq_conn As WeltaVex.Objects.EquipmentConnection = conn.Connection

            If eq_conn.System = system Then
                Dim wrlist As List(Of PipeSystemReplacer) = New List(Of PipeSystemReplacer)
                GetEqPipeAttributesRec(conn.Connected, wrlist, d, f)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Passes through fittings with fewer than three connections until it reaches a pipe, and stops
    ''' at pipes, branches and anything else. wrlist keeps the walk from turning back. At a two-way
    ''' fitting both sides are explored, so the side reached last sets d and f.
    ''' </summary>
    Private Sub GetEqPipeAttributesRec(ByVal root As PipeSystemReplacer, ByRef wrlist As List(Of PipeSystemReplacer), ByRef d As String, ByRef f As Integer)
        wrlist.Add(root)
        If TypeOf (root.PipeSystem) Is WeltaVex.Objects.Pipe Then
            Dim pipe As WeltaVex.Objects.Pipe = root.PipeSystem
            d = pipe.Diameter
            f = pipe.Family
        ElseIf TypeOf (root.PipeSystem) Is WeltaVex.Objects.Fitting OrElse TypeOf (root.PipeSystem) Is WeltaVex.Objects.EQFitting Then
            If root.Connections.Count < 3 Then
                For Each conn As ConnectionReplacer In root.Connections
                    If wrlist.Contains(conn.Connected) Then Continue For
                    If conn.Connected Is Nothing Then Continue For
                    GetEqPipeAttributesRec(conn.Connected, wrlist, d, f)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the label to the PlanPipe of this riser and of every riser reachable through ocs,
    ''' calling Modified for each. ocs links run both ways, so path stops the walk from going back.
    ''' </summary>
    Private Sub SetStrangNumberPlanPipe(ByVal s As String, ByVal eq_wr As PipeSystemReplacer, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        Dim path As List(Of PipeSystemReplacer) = New List(Of PipeSystemReplacer)
        SetStrangNumberPlanPipe_Rec(s, eq_wr, path, doc)
    End Sub
    Private Sub SetStrangNumberPlanPipe_Rec(ByVal s As String, ByVal eq_wr As PipeSystemReplacer, ByRef path As List(Of PipeSystemReplacer), ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        If path.Contains(eq_wr) Then Exit Sub
        path.Add(eq_wr)
        _wr_outer_conns(eq_wr).pp.SetValue("StrangNumber", s)
        _wr_outer_conns(eq_wr).pp.Modified(doc)
        For Each wrr As PipeSystemReplacer In _wr_outer_conns(eq_wr).ocs
            If _wr_outer_conns.ContainsKey(wrr) Then
                SetStrangNumberPlanPipe_Rec(s, wrr, path, doc)
            End If

        Next
    End Sub
    ''' <summary>
    ''' Sets StrangNumber on every pipe directly connected to this outer connection, and to each one
    ''' reachable through ocs, and stores each pipe. A linked wrapper without an OuterConnInfo still
    ''' has its pipes set, but the walk goes no further from it.
    ''' </summary>
    Private Sub SetStrangNumber(ByVal s As String, ByVal eq_wr As PipeSystemReplacer)
        Dim path As List(Of PipeSystemReplacer) = New List(Of PipeSystemReplacer)
        SetStrangNumber_Rec(s, eq_wr, path)
    End Sub
    Private Sub SetStrangNumber_Rec(ByVal s As String, ByVal eq_wr As PipeSystemReplacer, ByRef path As List(Of PipeSystemReplacer))
        If path.Contains(eq_wr) Then Exit Sub
        path.Add(eq_wr)
        For Each conn As ConnectionReplacer In eq_wr.Connections
            If conn.Connected Is Nothing Then Continue For
            If TypeOf (conn.Connected.PipeSystem) Is WeltaVex.Objects.Pipe Then
                Dim p As WeltaVex.Objects.Pipe = conn.Connected.PipeSystem
                p.SetValue("StrangNumber", s)
                conn.Connected.store()
            End If
        Next
        If _wr_outer_conns.ContainsKey(eq_wr) Then
            For Each wrr As PipeSystemReplacer In _wr_outer_conns(eq_wr).ocs
                SetStrangNumber_Rec(s, wrr, path)
            Next
        End If

    End Sub

#Region "pipes floor+height"
    ''' <summary>
    ''' Moves the cursor right until no fixed x lies strictly inside (width, width + pluswidth).
    ''' When one does, width becomes that x plus half the extra width, and the scan restarts.
    ''' Example: width 1000, pluswidth 400, fixed 1200: 1000 &lt; 1200 &lt; 1400, so width becomes
    ''' 1400, nothing else overlaps, and 1400 is returned.
    ''' </summary>
    Private Function CalcPlusWidth(ByVal fixedxs As List(Of Double), ByVal width As Double, ByVal pluswidth As Double) As Double

        Dim nochange As Integer = 1
        While nochange = 1
            nochange = 0

            For Each fixedx As Double In fixedxs
                If width < fixedx AndAlso width + pluswidth > fixedx Then
                    width += (fixedx - width) + pluswidth / 2
                    nochange = 1
                    Exit For
                End If
            Next
        End While
        Return width
    End Function

    ''' <summary>
    ''' True only when the wrapper has exactly one outer-connection link, the linked end is on a
    ''' known floor, and that floor's index is below p_floor_index. A link from floor 2 to floor 1
    ''' is down; a link to floor 3 is not.
    ''' </summary>
    Private Function IsDownConnection(ByVal p_oc As PipeSystemReplacer, ByVal p_floor_index As Integer) As Boolean
        If p_oc.OuterConnections.Count <> 1 Then
            Return False
        End If
        Dim oc_conn As OuterConnectionReplacer = p_oc.OuterConnections(0)
        If Not _floor_handles.ContainsKey(oc_conn.Connected.FloorHandle) Then
            Return False
        End If
        Return _floor_handles(oc_conn.Connected.FloorHandle) < p_floor_index
    End Function

    ''' <summary>
    ''' Gives a block a slot of its extents width plus p_distance, returns the slot's left edge or
    ''' centre, and advances p_width by the slot width. A block with no positive width gets 0 and
    ''' leaves p_width unchanged.
    ''' </summary>
    Private Function GetBlockPlaceX(ByRef p_width As Double, ByVal p_ext As Extents3d, ByVal p_distance As Double, ByVal p_place_left As Boolean) As Double
        If p_ext.MaxPoint.X - p_ext.MinPoint.X <= 0 Then
            Return 0
        End If
        Dim width As Double = p_ext.MaxPoint.X - p_ext.MinPoint.X + p_distance
        Dim result As Double = 0
        If p_place_left Then
            result = p_width
        Else
            result = p_width + width / 2
        End If
        p_width += width
        Return result
    End Function

    ''' <summary>
    ''' Starts riser walks from three root sets. Each public connection whose first connection is
    ''' connected is walked in its system. Each hot water public connection of an equipment is
    ''' walked from the element it connects to. Every equipment connection of each furnace is walked
    ''' in that connection's system. Because path_outerconns is shared, an element reached from an
    ''' earlier root is not walked again.
    ''' </summary>
    Private Sub WalkPreOrderStrang()
        For Each conn_wr As PipeSystemReplacer In _public_conns
            Dim p_conn As WeltaVex.Objects.PublicConnection = conn_wr.PipeSystem
            Dim conns As List(Of WeltaVex.Objects.PipeSystemConnection) = p_conn.Get_Conns
            Dim system As Integer = -1
            If conns.Count > 0 Then
                If conns(0).isConnected Then
                    Dim eq_conn As WeltaVex.Objects.EquipmentConnection = conns(0)
                    system = eq_conn.System
                End If
            End If
            If system > -1 Then
                WalkPreOrderStrang(conn_wr, conn_wr, Nothing, system)
            End If
        Next
        For Each conn_wr As PipeSystemReplacer In _public_conns_hot
            Dim eq As WeltaVex.Objects.Equipment = conn_wr.PipeSystem
            Dim conns As List(Of WeltaVex.Objects.PipeSystemConnection) = eq.Get_Conns
            For Each conn As ConnectionReplacer In conn_wr.Connections
                If TypeOf (conn.Connection) Is WeltaVex.Objects.EquipmentConnection Then
                    Dim eq_conn As WeltaVex.Objects.EquipmentConnection = conn.Connection
                    If eq_conn.IsPublicConnection AndAlso eq_conn.System = PipeSys.Hot_Water Then
                        WalkPreOrderStrang(conn_wr, conn.Connected, Nothing, PipeSys.Hot_Water)
                    End If
                End If
            Next
        Next
        For Each conn_wr As PipeSystemReplacer In _public_conns_heating
            Dim eq As WeltaVex.Objects.Equipment = conn_wr.PipeSystem
            Dim conns As List(Of WeltaVex.Objects.PipeSystemConnection) = eq.Get_Conns
            For Each conn As ConnectionReplacer In conn_wr.Connections
                If TypeOf (conn.Connection) Is WeltaVex.Objects.EquipmentConnection Then
                    Dim eq_conn As WeltaVex.Objects.EquipmentConnection = conn.Connection
                    WalkPreOrderStrang(conn_wr, conn.Connected, Nothing, eq_conn.System)
                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' Follows pipes and fittings of the same system, switching from hot water to circulation.
    ''' lastouterconn is the riser being followed, and a strang plug on the way stores its Z as that
    ''' riser's plugheight. An outer connection records a riser and continues from its partner.
    ''' Equipment is added to _maky_equipments and walked through.
    ''' </summary>
    Private Sub WalkPreOrderStrang(ByVal p_root As PipeSystemReplacer, ByVal root As PipeSystemReplacer, _
                               ByVal lastouterconn As PipeSystemReplacer, ByVal system As Integer)
        If path_outerconns.Contains(root) Then Exit Sub
        path_outerconns.Add(root)

        For Each conn As ConnectionReplacer In root.Connections

            If conn.Connected Is Nothing Then Continue For
            If path_outerconns.Contains(conn.Connected) Then Continue For

            If TypeOf (conn.Connected.PipeSystem) Is WeltaVex.Objects.Pipe OrElse TypeOf (conn.Connected.PipeSystem) Is WeltaVex.Objects.Fitting Then
                Dim eq_system As Integer = -1
                If TypeOf (conn.Connected.PipeSystem) Is Fitting Then
                    Dim f As Fitting = conn.Connected.PipeSystem
                    eq_system = f.System
                    If TypeOf (f) Is WeltaVex.Objects.Plug Then
                        If lastouterconn IsNot Nothing Then
                            Dim pl As Plug = f
                            If pl.IsStrangPlug Then
                                ' lastouterconn already has an info entry here, since the outer
                                ' connection branch below creates it before passing it on.
                                _wr_outer_conns(lastouterconn).plugheight = f.Position.Z
                            End If
                        End If
                    End If
                Else
                    Dim pipe As WeltaVex.Objects.Pipe = conn.Connected.PipeSystem
                    eq_system = pipe.System
                End If

                If eq_system = system Then
                    WalkPreOrderStrang(p_root, conn.Connected, lastouterconn, system)
                ElseIf system = PipeSys.Hot_Water AndAlso eq_system = PipeSys.Hot_Water_Circ Then
                    ' The circulation walk starts with no current riser, so its plugs are not
                    ' recorded and its first riser is not linked back.
                    WalkPreOrderStrang(p_root, conn.Connected, Nothing, eq_system)
                End If
            ElseIf TypeOf (conn.Connected.PipeSystem) Is OuterConnection Then
                ' upoc is 1 or 2 once set, so eq_system above 0 means the walk came from a
                ' recorded riser.
                Dim eq_system As Integer = 0
                If lastouterconn IsNot Nothing Then
                    eq_system = _wr_outer_conns(lastouterconn).upoc
                End If

                Dim upconn As OuterConnection = CType(conn.Connected.PipeSystem, OuterConnection)
                Dim downconn As PipeSystemReplacer = Nothing

                ' The partner is the outer connection whose ObjectHandle is this one's Handle and
                ' whose Handle is this one's ObjectHandle. The search covers all outer
                ' connections, including those on unknown floors.
                For Each item1 As WeltaVexID In _outer_conns.Keys
                    Dim wr_oc As PipeSystemReplacer = _outer_conns(item1)
                    Dim oc2 As OuterConnection = wr_oc.PipeSystem
                    If oc2.ObjectHandle = upconn.Handle AndAlso upconn.ObjectHandle = oc2.Handle Then
                        downconn = wr_oc
                        Exit For
                    End If
                Next
                If Not downconn Is Nothing AndAlso _floor_handles.ContainsKey(conn.Connected.FloorHandle) Then
                    Dim oc_info As OuterConnInfo = New OuterConnInfo
                    Dim act_conn As PipeSystemReplacer = Nothing
                    ' When this end's partner lies on a lower floor, the info is stored on the
                    ' partner with upoc 2; otherwise it is stored on this end with upoc 1. The key
                    ' is therefore never the upper end that InsertBlocks skips.
                    If IsDownConnection(conn.Connected, _floor_handles(conn.Connected.FloorHandle)) Then
                        oc_info.upoc = 2
                        act_conn = downconn

                    Else
                        act_conn = conn.Connected
                        oc_info.upoc = 1
                    End If

                    oc_info.floor = _floor_handles(act_conn.FloorHandle)
                    Dim eq As Equipment = act_conn.PipeSystem
                    ' x is the plan X+Y of that end, which InsertBlocks compares within 3 units to
                    ' pin stacked risers.
                    oc_info.x = eq.Position.X + eq.Position.Y

                    ' Risers on different floors reached one after another are linked both ways
                    ' through ocs. The new riser's list is fresh, and the earlier riser gets the
                    ' new one once.
                    If eq_system > 0 AndAlso oc_info.floor <> _wr_outer_conns(lastouterconn).floor Then
                        oc_info.ocs.Add(lastouterconn)
                        If Not _wr_outer_conns(lastouterconn).ocs.Contains(act_conn) Then
                            _wr_outer_conns(lastouterconn).ocs.Add(act_conn)
                        End If
                    End If

                    ' Overwrites any earlier info recorded for this end.
                    _wr_outer_conns(act_conn) = oc_info
                    WalkPreOrderStrang(p_root, downconn, act_conn, system)
                End If


            ElseIf TypeOf (conn.Connected.PipeSystem) Is Equipment Then
                ' eq_system is set to system, so the walk always continues through equipment in
                ' the current system; the same equipment may be added more than once.
                Dim eq_system As Integer = system
                _maky_equipments.Add(conn.Connected)
                If eq_system = system Then
                    WalkPreOrderStrang(p_root, conn.Connected, lastouterconn, system)
                ElseIf system = PipeSys.Hot_Water AndAlso eq_system = PipeSys.Hot_Water_Circ Then
                    WalkPreOrderStrang(p_root, conn.Connected, Nothing, eq_system)
                End If

            End If
        Next
    End Sub
#End Region
    ''' <summary>
    ''' For each starter that is a pipe or fitting, runs the pre pass and then the ordering pass in
    ''' the starter's system; other starters are skipped. The counter and length restart at 0 per
    ''' starter, but all starters add to the same _eq_sequence.
    ''' </summary>
    Private Sub WalkPreOrderEqSequence()

        For Each starter As PipeSystemReplacer In _public_conns_starter

            Dim netsystem As Integer
            If TypeOf (starter.PipeSystem) Is WeltaVex.Objects.Pipe Then
                Dim p As WeltaVex.Objects.Pipe = starter.PipeSystem
                netsystem = p.System
            ElseIf TypeOf (starter.PipeSystem) Is WeltaVex.Objects.Fitting Then
                Dim p As WeltaVex.Objects.Fitting = starter.PipeSystem
                netsystem = p.System
            Else
                Continue For
            End If
            Dim elagazas_db As Integer = 0
            Dim dist As Double = 0


            Dim path As New List(Of PipeSystemReplacer)

            _pre_visited.Clear()
            WalkPreOrderEqSequence_Pre(starter, netsystem, path, Nothing, starter, starter)
            WalkPreOrderEqSequence(starter, netsystem, elagazas_db, dist)
        Next
    End Sub
    ''' <summary>
    ''' Counts, for elements next to branching fittings, how many equipment the walk reaches after
    ''' them. It also records, per equipment, the last pipe before it and the pipe that entered the
    ''' last branch. _path is one list shared by the whole walk and only grows, so each equipment
    ''' adds 1 to every neighbour added earlier on any branch. lastpipe, lastadded and
    ''' lastswitchpipe change inside the loop, so later neighbours see earlier values.
    ''' </summary>
    Private Sub WalkPreOrderEqSequence_Pre(ByVal root As PipeSystemReplacer, ByVal system As Integer, ByVal _path As List(Of PipeSystemReplacer), _
                                           ByVal lastadded As PipeSystemReplacer, ByVal lastpipe As PipeSystemReplacer, ByVal lastswitchpipe As PipeSystemReplacer)
        If _pre_visited.Contains(root) Then Exit Sub
        _pre_visited.Add(root)
        Dim entrypipe As PipeSystemReplacer = lastpipe
        For Each conn As ConnectionReplacer In root.Connections
            ' At a fitting with more than one connection, each neighbour joins _path and the pipe
            ' the walk entered by becomes the last switch pipe. The last pipe is reset, so the
            ' next pipe found starts a new run.
            If TypeOf (root.PipeSystem) Is Fitting OrElse TypeOf (root.PipeSystem) Is EQFitting Then
                If root.Connections.Count > 1 Then
                    _path.Add(conn.Connected)
                    lastadded = conn.Connected
                    If Not entrypipe Is Nothing Then
                        lastswitchpipe = entrypipe
                    End If
                    lastpipe = Nothing
                End If
            End If

            If conn.Connected Is Nothing Then Continue For

            If TypeOf (conn.Connected.PipeSystem) Is Pipe OrElse TypeOf (conn.Connected.PipeSystem) Is Fitting Then
                Dim eq_system As Integer = -1
                If TypeOf (conn.Connected.PipeSystem) Is Fitting Then

                    Dim f As Fitting = conn.Connected.PipeSystem
                    eq_system = f.System
                Else
                    Dim p As Pipe = conn.Connected.PipeSystem
                    eq_system = p.System
                    ' Lengths are kept only for pipes met after the first branch, and only the
                    ' first time; ElementLength gives 0 for the rest.
                    If Not lastadded Is Nothing Then
                        If Not _element_lengths.ContainsKey(conn.Connected) Then
                            _element_lengths(conn.Connected) = p.Length
                        End If

                    End If

                    lastpipe = conn.Connected
                End If
                If eq_system = system Then
                    WalkPreOrderEqSequence_Pre(conn.Connected, system, _path, lastadded, lastpipe, lastswitchpipe)
                ElseIf system = PipeSys.Hot_Water AndAlso eq_system = PipeSys.Hot_Water_Circ Then
                    WalkPreOrderEqSequence_Pre(conn.Connected, eq_system, _path, lastadded, lastpipe, lastswitchpipe)
                End If
            Else
                ' Anything that is neither pipe nor fitting ends this path. EQFittings are walked
                ' into with no last pipe. Equipment records its pipes and raises the counts
                ' without being walked into.
                Dim eq_system As Integer = system
                If TypeOf (conn.Connected.PipeSystem) Is EQFitting Then
                    If eq_system = system Then
                        WalkPreOrderEqSequence_Pre(conn.Connected, system, _path, lastadded, Nothing, lastswitchpipe)
                    End If
                Else
                    If Not lastpipe Is Nothing Then
                        _element_lastpipe(conn.Connected) = lastpipe
                    End If
                    ' Before any branch this is the starter itself, which the first call passes as
                    ' both last pipe and last switch pipe.
                    _element_lastswitchpipe(conn.Connected) = lastswitchpipe

                    For Each wr As PipeSystemReplacer In _path
                        If wr Is Nothing Then Continue For
                        If Not _element_eq_counts.ContainsKey(wr) Then
                            _element_eq_counts.Add(wr, 0)
                        End If
                        _element_eq_counts(wr) += 1

                    Next

                End If
            End If

        Next
    End Sub
    ''' <summary>
    ''' Walks the net again, choosing at each branch the order in which neighbours are entered, and
    ''' files each equipment under the current counter and accumulated length. elagazas_db is ByRef,
    ''' so it counts branches and equipment passed anywhere in the walk, not only on the current
    ''' path. length is ByVal but grows inside the loop, so later neighbours inherit lengths added
    ''' for earlier ones.
    ''' </summary>
    Private Sub WalkPreOrderEqSequence(ByVal root As PipeSystemReplacer, ByVal system As Integer, ByRef elagazas_db As Integer, _
                                       ByVal length As Double)
        If path_outerconns.Contains(root) Then Exit Sub
        path_outerconns.Add(root)
        Dim p As New List(Of PipeSystemReplacer)
        Dim lookat As SortedDictionary(Of Integer, PipeSystemReplacer) = New SortedDictionary(Of Integer, PipeSystemReplacer)
        If TypeOf (root.PipeSystem) Is Fitting OrElse TypeOf (root.PipeSystem) Is WeltaVex.Objects.EQFitting Then
            If root.Connections.Count > 1 Then


                ' Every non-Nothing neighbour gets a count entry, so the lookups below cannot
                ' miss.
                For Each conn As ConnectionReplacer In root.Connections
                    If conn.Connected IsNot Nothing AndAlso Not _element_eq_counts.ContainsKey(conn.Connected) Then
                        _element_eq_counts.Add(conn.Connected, 0)
                    End If
                Next
                Dim i As Integer = 0
                ' Makes the neighbours' counts distinct so they can key lookat. While some count i
                ' occurs twice, counts above i rise by 1. Among those equal to i, the first is
                ' compared with each later one, and the longer one (or the later one on equal
                ' length) rises. A=2 (500), B=2 (300), C=3: A becomes 3 and C 4, so the entry
                ' order is B, A, C.
                While i <> -1
                    i = -1
                    lookat.Clear()
                    For Each conn As ConnectionReplacer In root.Connections
                        ' Neighbours without an entry from WalkPreOrderEqSequence_Pre were given 0
                        ' above.
                        If conn.Connected Is Nothing Then Continue For
                        If lookat.ContainsKey(_element_eq_counts(conn.Connected)) Then
                            i = _element_eq_counts(conn.Connected)
                            Exit For
                        End If
                        lookat.Add(_element_eq_counts(conn.Connected), conn.Connected)
                    Next
                    If i > -1 Then
                        Dim path As PipeSystemReplacer = Nothing
                        For Each conn As ConnectionReplacer In root.Connections
                            If conn.Connected Is Nothing Then Continue For
                            If _element_eq_counts(conn.Connected) > i Then
                                _element_eq_counts(conn.Connected) += 1
                            ElseIf _element_eq_counts(conn.Connected) = i Then
                                If Not path Is Nothing Then
                                    ' A tied neighbour without a length recorded by the pre pass,
                                    ' which records lengths only for pipes reached after a branch,
                                    ' counts as 0.
                                    If ElementLength(path) > ElementLength(conn.Connected) Then
                                        _element_eq_counts(path) += 1
                                    Else
                                        _element_eq_counts(conn.Connected) += 1
                                    End If
                                Else
                                    path = conn.Connected
                                End If
                            End If
                        Next
                    End If

                End While
            Else
                ' A fitting with one connection is entered through it directly; with none, nothing
                ' is entered.
                For Each conn As ConnectionReplacer In root.Connections
                    lookat.Add(0, conn.Connected)
                Next

            End If
        Else
            ' Other elements enter their neighbours in connection order.
            Dim i As Integer = 0
            For Each conn As ConnectionReplacer In root.Connections
                lookat.Add(i, conn.Connected)
                i += 1
            Next
        End If
        For Each item As KeyValuePair(Of Integer, PipeSystemReplacer) In lookat
            Dim act_conn As PipeSystemReplacer = item.Value

            If act_conn Is Nothing Then Continue For
            If path_outerconns.Contains(act_conn) Then Continue For

            If TypeOf (act_conn.PipeSystem) Is Pipe OrElse TypeOf (act_conn.PipeSystem) Is Fitting Then

                Dim eq_system As Integer = -1
                If TypeOf (act_conn.PipeSystem) Is Fitting Then
                    Dim f As Fitting = act_conn.PipeSystem
                    eq_system = f.System
                    ' A fitting with more than one connection counts as a branch before it is
                    ' entered.
                    If act_conn.Connections.Count > 1 Then
                        elagazas_db += 1
                    End If

                Else
                    Dim p2 As Pipe = act_conn.PipeSystem
                    eq_system = p2.System
                    ' Adds to the running length even when the pipe's system does not match and
                    ' the pipe is not entered.
                    length += p2.Length
                End If
                If eq_system = system Then

                    WalkPreOrderEqSequence(act_conn, system, elagazas_db, length)

                ElseIf system = PipeSys.Hot_Water AndAlso eq_system = PipeSys.Hot_Water_Circ Then
                    WalkPreOrderEqSequence(act_conn, eq_system, elagazas_db, length)
                End If
            Else
                Dim eq_system As Integer = system
                ' An equipment is filed under the current counter and the length so far. A length
                ' already taken in that group gets 0.001 added once, so a second 3500 becomes
                ' 3500.001.
                If Not _eq_sequence.ContainsKey(elagazas_db) Then
                    _eq_sequence(elagazas_db) = New SortedDictionary(Of Double, PipeSystemReplacer)
                End If
                If _eq_sequence(elagazas_db).ContainsKey(length) Then
                    length += 0.001
                End If
                _eq_sequence(elagazas_db).Add(length, act_conn)
                _maky_equipments.Add(act_conn)
                ' The counter rises after each equipment, so equipment met later falls into a
                ' later InsertBlocks1 group even without a branch in between.
                elagazas_db += 1

                If eq_system = system Then

                    WalkPreOrderEqSequence(act_conn, system, elagazas_db, length)


                ElseIf system = PipeSys.Hot_Water AndAlso eq_system = PipeSys.Hot_Water_Circ Then
                    WalkPreOrderEqSequence(act_conn, eq_system, elagazas_db, length)
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Returns the length recorded by the pre pass, or 0 for elements it did not record.
    ''' </summary>
    Private Function ElementLength(ByVal wr As PipeSystemReplacer) As Double
        If _element_lengths.ContainsKey(wr) Then
            Return _element_lengths(wr)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Draws horizontal level lines across the drawing width, with 2000 units of margin on each
    ''' side, starting at ground level 0 with a height marker. Each floor gets a top line with
    ''' marker and dimension, a slab line when Slab_thickness is set, and a yellow ceiling line when
    ''' Ceiling_height is set. Both properties go through Convert.ToInt32, so they must convert to
    ''' integers.
    ''' </summary>
    Private Sub AddFloorLines(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal p_drawing_width As Double, ByVal p_layer As String)
        Dim p1 As Point3d = New Point3d(-2000, 0, 0)
        Dim p2 As Point3d = New Point3d(p_drawing_width + 2000, 0, 0)
        Dim ln As Line = New Line(p1, p2)
        AcadHelper.AddNewEntityToDoc(doc, ln, p_layer)
        AddHeightMarker(ln.StartPoint, doc, p_layer)
        If ProjectManager.Instance.Project.GetProperty("Slab_thickness") IsNot Nothing Then

            ' The ground slab line lies one slab thickness below 0; a thickness of 300 puts it at
            ' -300.
            p2 = New Point3d(-2000, -Convert.ToInt32(ProjectManager.Instance.Project.GetProperty("Slab_thickness")), 0)
            p1 = New Point3d(p_drawing_width + 2000, -Convert.ToInt32(ProjectManager.Instance.Project.GetProperty("Slab_thickness")), 0)
            ln = New Line(p2, p1)
            AcadHelper.AddNewEntityToDoc(doc, ln, p_layer)
        End If
        Dim acutal_height As Double = 0
        ' acutal_height is the current floor's bottom. With heights 3000 and 2800 and slab 300,
        ' this draws top lines at 3000 and 5800 and slab lines at 2700 and 5500.
        For Each h As Double In _floor_heights
            p2 = New Point3d(-2000, acutal_height + h, 0)
            p1 = New Point3d(p_drawing_width + 2000, acutal_height + h, 0)
            ln = New Line(p2, p1)
            AcadHelper.AddNewEntityToDoc(doc, ln, p_layer)
            AddHeightMarker(ln.StartPoint, doc, p_layer)
            Dim dim1 As AlignedDimension = New AlignedDimension()
            dim1.SetDatabaseDefaults()
            dim1.XLine1Point = New Point3d(-2000, acutal_height, 0)
            dim1.XLine2Point = New Point3d(-2000, acutal_height + h, 0)
            ' Dimension lines stand left of the margin, floor heights at x -2500 and slab
            ' dimensions at -2250, so the two do not overlap.
            dim1.DimLinePoint = New Point3d(-2500, 0, 0)
            AcadHelper.AddNewEntityToDoc(doc, dim1, p_layer)
            If ProjectManager.Instance.Project.GetProperty("Slab_thickness") IsNot Nothing Then
                p2 = New Point3d(-2000, acutal_height + h - Convert.ToInt32(ProjectManager.Instance.Project.GetProperty("Slab_thickness")), 0)
                p1 = New Point3d(p_drawing_width + 2000, acutal_height + h - Convert.ToInt32(ProjectManager.Instance.Project.GetProperty("Slab_thickness")), 0)
                ln = New Line(p2, p1)
                AcadHelper.AddNewEntityToDoc(doc, ln, p_layer)
                Dim dim2 As AlignedDimension = New AlignedDimension()
                dim2.SetDatabaseDefaults()
                dim2.XLine1Point = New Point3d(-2000, acutal_height, 0)
                dim2.XLine2Point = New Point3d(-2000, acutal_height + h - Convert.ToInt32(ProjectManager.Instance.Project.GetProperty("Slab_thickness")), 0)
                dim2.DimLinePoint = New Point3d(-2250, 0, 0)
                AcadHelper.AddNewEntityToDoc(doc, dim2, p_layer)
            End If

            ' The ceiling line is measured from the floor's bottom, so Ceiling_height 2600 on a
            ' floor starting at 3000 gives a line at 5600.
            If ProjectManager.Instance.Project.GetProperty("Ceiling_height") IsNot Nothing Then
                p2 = New Point3d(-2000, acutal_height + Convert.ToInt32(ProjectManager.Instance.Project.GetProperty("Ceiling_height")), 0)
                p1 = New Point3d(p_drawing_width + 2000, acutal_height + Convert.ToInt32(ProjectManager.Instance.Project.GetProperty("Ceiling_height")), 0)
                ln = New Line(p2, p1)
                ln.Color = Autodesk.AutoCAD.Colors.Color.FromColor(System.Drawing.Color.Yellow)
                ln.LineWeight = LineWeight.LineWeight009
                AcadHelper.AddNewEntityToDoc(doc, ln, p_layer)
                AddHeightMarker_Ceiling(ln.StartPoint, doc, p_layer)
            End If
            acutal_height += h

        Next

        ' The dashed verticals reach 500 units (left) and 1000 units (right) beyond ground level 0
        ' and the top line.
        p2 = New Point3d(-2000, -500, 0)
        p1 = New Point3d(-2000, acutal_height + 500, 0)
        ln = New Line(p2, p1)
        ln.Linetype = "DASHED"
        AcadHelper.AddNewEntityToDoc(doc, ln, p_layer)
        p2 = New Point3d(p_drawing_width + 2000, -1000, 0)
        p1 = New Point3d(p_drawing_width + 2000, acutal_height + 1000, 0)
        ln = New Line(p2, p1)
        ln.Linetype = "DASHED"
        AcadHelper.AddNewEntityToDoc(doc, ln, p_layer)

    End Sub

    ''' <summary>
    ''' Draws a level mark at sp: a 150-unit vertical at sp.X+60, a short diagonal, a horizontal 30
    ''' above, and a + sign with the level sp.Y/1000 rounded to two decimals. A level of 5800 is
    ''' shown as 5.8, formatted with the current culture.
    ''' </summary>
    Private Sub AddHeightMarker(ByVal sp As Point3d, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal p_layer As String)
        Dim ln As Line
        Dim p2 As Point3d = New Point3d(sp.X + 60, sp.Y, sp.Z)
        Dim ep2 As Point3d = New Point3d(sp.X + 60, sp.Y + 150, sp.Z)
        ln = New Line(p2, ep2)
        AcadHelper.AddNewEntityToDoc(doc, ln, p_layer)
        ep2 = New Point3d(sp.X + 60, sp.Y, sp.Z)
        p2 = New Point3d(sp.X + 30, sp.Y + 30, sp.Z)
        ln = New Line(ep2, p2)
        AcadHelper.AddNewEntityToDoc(doc, ln, p_layer)
        ep2 = New Point3d(sp.X + 190, sp.Y + 30, sp.Z)
        p2 = New Point3d(sp.X + 30, sp.Y + 30, sp.Z)
        ln = New Line(ep2, p2)
        AcadHelper.AddNewEntityToDoc(doc, ln, p_layer)
        p2 = New Point3d(sp.X + 80, sp.Y + 110, sp.Z)
        AcadHelper.AddText(p2, "+", 50, PipeSys.HR, doc, p_layer)
        p2 = New Point3d(sp.X + 130, sp.Y + 110, sp.Z)
        AcadHelper.AddText(p2, Math.Round(sp.Y / 1000, 2).ToString, 50, PipeSys.HR, doc, p_layer)
    End Sub

    ''' <summary>
    ''' Same mark as AddHeightMarker but drawn below sp, with the text 60 below the level, for
    ''' ceiling lines.
    ''' </summary>
    Private Sub AddHeightMarker_Ceiling(ByVal sp As Point3d, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal p_layer As String)
        Dim ln As Line
        Dim p2 As Point3d = New Point3d(sp.X + 60, sp.Y, sp.Z)
        Dim ep2 As Point3d = New Point3d(sp.X + 60, sp.Y - 150, sp.Z)
        ln = New Line(p2, ep2)
        AcadHelper.AddNewEntityToDoc(doc, ln, p_layer)
        ep2 = New Point3d(sp.X + 60, sp.Y, sp.Z)
        p2 = New Point3d(sp.X + 30, sp.Y - 30, sp.Z)
        ln = New Line(ep2, p2)
        AcadHelper.AddNewEntityToDoc(doc, ln, p_layer)
        ep2 = New Point3d(sp.X + 190, sp.Y - 30, sp.Z)
        p2 = New Point3d(sp.X + 30, sp.Y - 30, sp.Z)
        ln = New Line(ep2, p2)
        AcadHelper.AddNewEntityToDoc(doc, ln, p_layer)
        p2 = New Point3d(sp.X + 80, sp.Y - 60, sp.Z)
        AcadHelper.AddText(p2, "+", 50, PipeSys.HR, doc, p_layer)
        p2 = New Point3d(sp.X + 130, sp.Y - 60, sp.Z)
        AcadHelper.AddText(p2, Math.Round(sp.Y / 1000, 2).ToString, 50, PipeSys.HR, doc, p_layer)
    End Sub

    ''' <summary>
    ''' Looks up the radiator table by typeid and returns the name field of the first match. No
    ''' match, or any error, gives an empty string.
    ''' </summary>
    Private Function GetRadiatorName(ByVal tid As String) As String
        Dim name As String = ""
        Try


            Dim t1 As Database.Table = DatabaseManager.Instance("radiator")
            Dim idx As Database.Table.Index = t1.GetIndex("typeid", "typeid")
            idx.SetFilter(tid)
            If idx.FilterDataSet.RecordCount > 0 Then
                idx.FilterDataSet.First()
                name = idx.FilterDataSet.Fields("name").Value.ToString
            End If
        Catch ex As Exception

        End Try
        Return name
    End Function
#End Region

    ''' <summary>
    ''' A layout item: d is the sort key (plan X+Y) and id is the wrapper's WeltaVexID. compare
    ''' orders items ascending by d for List.Sort.
    ''' </summary>
    Private Class DL
        Public d As Double
        Public id As WeltaVexID
        Public x As New Dictionary(Of Integer, Double)
        Public z As New Dictionary(Of Integer, Double)
        Public wr As New Dictionary(Of Integer, List(Of PipeSystemReplacer))
        Public pid As New Dictionary(Of Integer, List(Of WeltaVexID))
        Public strang As Integer = 0
        Public processed As Integer = 0
        Public strangx As Double = 0
        Public upordownstrang As Integer = 0
        Public stranglevel As Integer = 0

        Public Sub New(ByVal _d As Double, ByVal _id As WeltaVexID)
            d = _d
            id = _id
        End Sub

        Public Shared Function compare(ByVal dl1 As DL, ByVal dl2 As DL) As Integer
            Return dl1.d.CompareTo(dl2.d)
        End Function
    End Class

    ''' <summary>
    ''' Per-riser data built by WalkPreOrderStrang: the floor index, plan X+Y in x, ocs linking
    ''' risers reached in sequence on other floors, upoc 1 or 2 for which end carries it, and
    ''' plugheight. InsertBlocks sets prefixedx to 1 with fixedx to pin a linked riser's x, and sets
    ''' pp to the drawn riser pipe.
    ''' </summary>
    Private Class OuterConnInfo
        Public floor As Integer
        Public x As Double
        Public equipments As New Dictionary(Of Integer, List(Of PipeSystemReplacer))
        Public ocs As New List(Of PipeSystemReplacer)
        Public fixedx As Double
        Public prefixedx As Integer = 0
        Public upoc As Integer = 0
        Public pp As PlanPipe
        Public plugheight As Double = 0
    End Class

    ''' <summary>
    ''' Identifies a wrapper by floor, sheet and object handle. It defines no equality of its own,
    ''' so dictionary keys use ValueType.Equals and match only when all three fields are equal.
    ''' </summary>
    Private Structure WeltaVexID
        Implements IComparable(Of WeltaVexID)

        Public ReadOnly FloorHandle As String
        Public ReadOnly SheetHandle As String
        Public ReadOnly ObjectHandle As Handle

        Public Sub New(ByVal p_floor_handle As String, ByVal p_sheet_handle As String, ByVal p_obj_handle As Handle)
            FloorHandle = p_floor_handle
            SheetHandle = p_sheet_handle
            ObjectHandle = p_obj_handle
        End Sub

        ''' <summary>
        ''' Orders by floor handle, then sheet handle, then the object handle's string form.
        ''' String.CompareTo is culture-sensitive and is not affected by Option Compare Text.
        ''' </summary>
        Public Function CompareTo(ByVal other As WeltaVexID) As Integer Implements IComparable(Of WeltaVexID).CompareTo
            Dim result As Integer = FloorHandle.CompareTo(other.FloorHandle)
            If result = 0 Then
                result = SheetHandle.CompareTo(other.SheetHandle)
            End If
            If result = 0 Then
                result = ObjectHandle.ToString().CompareTo(other.ObjectHandle.ToString())
            End If
            Return result
        End Function
    End Structure

End Class
