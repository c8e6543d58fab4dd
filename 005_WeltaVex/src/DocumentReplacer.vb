' Builds an in-memory graph of a project's drawing objects. Each pipe-system object on a sheet is
' wrapped in a PipeSystemReplacer and linked to its neighbours through ConnectionReplacer entries,
' while rooms, roofs and fixholds get their own replacers. The project constructor walks model
' space of every sheet of every floor through insert and insertPipeSystem, which recurse along
' connections and reuse a replacer already registered under the same sheet handle and object
' handle; it then pairs outer connections across sheets and can splice them out. The pipe
' constructor traces from one pipe in both directions with insertPipeSystemWithConnection and
' rejects the pipe when a trace reaches an outer or public connection. InsertCoupling,
' InsertPipeSystems and the ReplaceWrapper methods patch the shared dictionaries and lists after
' drawing edits, the showError overloads mark a spot on an error layer, and Dispose releases the
' replacers held in the lists.
Option Compare Text

Imports WeltaVex.Base

Public Class DocumentReplacer
    Implements IDisposable


    ''' <summary>
    ''' Supplies the document of each sheet handle. getDocument reads through it, and showError
    ''' opens sheets through it.
    ''' </summary>
    Private LevelSheets As ProjectMan.ProjectManager.LevelSheets
    ''' <summary>
    ''' Every replacer created by insertPipeSystem, outer connections included, in creation order.
    ''' getEntitiesOnLayer returns this same list for an empty layer name, and DisposeLists disposes
    ''' each entry.
    ''' </summary>
    Private PipeSystemList As New List(Of PipeSystemReplacer)
    ''' <summary>
    ''' Replacers grouped by the layer of their drawing entity, filled in insertPipeSystem.
    ''' Dictionary lookups use the default ordinal comparer, so Option Compare Text does not apply
    ''' and layer names match case-sensitively.
    ''' </summary>
    Private PipeSystemsByLayer As New Dictionary(Of String, List(Of PipeSystemReplacer))
    Private RoomList As New List(Of RoomReplacer)
    Private RoofList As New List(Of RoofReplacer)
    Public FixholdList As New List(Of FixholdReplacer)
    Public ReadOnly PublicConnections As New List(Of PipeSystemReplacer)
    ''' <summary>
    ''' Outer-connection replacers keyed by sheet handle, then object handle. They are kept apart
    ''' from PipeSystems, and the project constructor looks up each outer connection's partner here
    ''' through its OuterHandle and ObjectHandle.
    ''' </summary>
    Private OuterConnections As New Dictionary(Of String, Dictionary(Of Autodesk.AutoCAD.DatabaseServices.Handle, PipeSystemReplacer))
    Public ReadOnly StarterConnections As New List(Of PipeSystemReplacer)
    Public ReadOnly OuterConns As New List(Of PipeSystemReplacer)
    ''' <summary>
    ''' The main lookup: sheet handle, then object handle, to the replacer. Its presence check is
    ''' what stops the recursive inserts from visiting an object twice, and it is what
    ''' InsertCoupling and InsertPipeSystems resolve neighbours through.
    ''' </summary>
    Public ReadOnly PipeSystems As New Dictionary(Of String, Dictionary(Of Autodesk.AutoCAD.DatabaseServices.Handle, PipeSystemReplacer))
    Public ReadOnly Rooms As New Dictionary(Of String, Dictionary(Of Autodesk.AutoCAD.DatabaseServices.Handle, RoomReplacer))
    Public ReadOnly Roofs As New Dictionary(Of String, Dictionary(Of Autodesk.AutoCAD.DatabaseServices.Handle, RoofReplacer))
    Public ReadOnly Fixholds As New Dictionary(Of String, Dictionary(Of Autodesk.AutoCAD.DatabaseServices.Handle, FixholdReplacer))
    Public ReadOnly Floors As New List(Of String)
    Public ReadOnly FloorHandlesOfSheets As New Dictionary(Of String, String)
    Public ReadOnly SheetHandlesOfFloors As New Dictionary(Of String, List(Of String))
    Public ReadOnly RadiatorList As New List(Of PipeSystemReplacer)
    Public ReadOnly FurnaceList As New List(Of PipeSystemReplacer)
    Public ReadOnly HotWaterStartPointList As New List(Of PipeSystemReplacer)
    Public ReadOnly FloorHeatingList As New List(Of PipeSystemReplacer)
    Public ReadOnly FloorHeatingManifoldList As New List(Of PipeSystemReplacer)
    Public ReadOnly DryWetGroupList As New List(Of PipeSystemReplacer)
    Public ReadOnly RoofDrainList As New List(Of PipeSystemReplacer)
    Public ReadOnly RoofDrainPublicConnections As New List(Of PipeSystemReplacer)
    'property, filteres...fűtő fő listek
    Public ReadOnly Objects_Properties As New Dictionary(Of PipeSystemReplacer, List(Of String))
    ''' <summary>
    ''' For a DryWetGroup, Objects_Properties holds flat pairs of room number and room name, one
    ''' pair per distinct part room. For a FloorHeating it holds room number, room name and floor
    ''' temperature, while this list holds temperature, then outer temperature. A failed room lookup
    ''' is swallowed, so either list may be shorter than that.
    ''' </summary>
    Public ReadOnly Objects_Properties2 As New Dictionary(Of PipeSystemReplacer, List(Of Double))

    Public Function getDocument(ByVal handle As String) As Autodesk.AutoCAD.ApplicationServices.Document
        Return LevelSheets.Doc(handle)
    End Function

    ''' <summary>
    ''' Tracing constructor. It builds only the network reachable from pipe p within p's system and
    ''' throws unless both directions end without meeting an outer connection or a public equipment
    ''' connection.
    ''' </summary>
    Public Sub New(ByVal pr As ProjectMan.Project, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal p As Objects.Pipe)
        ' The sheets' drawings, as getDocument reads them for every replacer.
        Me.LevelSheets = New ProjectMan.ProjectManager.LevelSheets(pr)

        Dim floorhandle As String = ""
        Dim sheethandle As String = ""
        ' floorhandle and sheethandle come back filled by the project. The constructor refuses a
        ' drawing that cannot be mapped to both a floor and a sheet.
        pr.GetHandlesOfDocument(doc, floorhandle, sheethandle)
        If "" = floorhandle OrElse "" = sheethandle Then Throw New Exception("A rajzhoz nem található szint!")

        Dim i As Integer
        Dim inserted As Boolean = True
        Dim pc As PipeSystemReplacer = Nothing
        ' Pass 0 traces from p's connection 0 and pass 1 from connection 1. Each pass begins with
        ' Initialize, so the collections kept afterwards are those of the last pass run, and
        ' StarterConnections ends with a single entry.
        For i = 0 To 1
            ' Set when the previous pass reached an outer or public connection; the loop stops and
            ' the check after it throws.
            If inserted = False Then Exit For

            Me.Initialize()
            Dim strater As PipeSystemReplacer = New PipeSystemReplacer(floorhandle, sheethandle, p, Me)

            ' The starter is registered before tracing so that a trace which loops back to p hits
            ' the already-registered check in insertPipeSystemWithConnection and stops there.
            If Not PipeSystems.ContainsKey(sheethandle) Then
                PipeSystems.Add(sheethandle, New Dictionary(Of Autodesk.AutoCAD.DatabaseServices.Handle, PipeSystemReplacer))
            End If

            PipeSystems.Item(sheethandle).Add(p.Handle, strater)

            Dim weight As Integer = 0
            ' A trace that stops early leaves pc as it is, so the first trace's neighbour is cleared.
            pc = Nothing
            ' The neighbour's ConnectedIndex is passed as cIndex so the neighbour skips the side
            ' the trace entered through. weight comes back as the number of equipment objects
            ' fully traced beyond this connection.
            inserted = Me.insertPipeSystemWithConnection(floorhandle, sheethandle, p.Connection(i).Connected, p.Connection(i).ConnectedIndex, doc, p.System, pc, weight)

            Dim IsConnected As New ConnectionReplacer(p.Connection(i), pc)
            IsConnected.Weight = weight
            strater.Connections.Add(IsConnected)

            StarterConnections.Add(strater)

        Next

        ' Both traces must return False for construction to succeed; True from either one aborts
        ' here.
        If inserted = True Then Throw New Exception("A kiválasztott cső strang része, így nem használható!")

    End Sub


    ''' <summary>
    ''' Project-wide constructor. It inserts every object in model space of each sheet, links each
    ''' outer connection to its partner, and, when outlinkouters is set, splices the
    ''' outer-connection pairs out of the connection graph.
    ''' </summary>
    Public Sub New(ByVal p As ProjectMan.Project, ByVal ls As ProjectMan.ProjectManager.LevelSheets, ByVal outlinkouters As Boolean)
        Me.LevelSheets = ls
        For Each floor As ProjectMan.Project.Floor In p.Floors
            For Each sheet As ProjectMan.Project.Sheet In p.Sheets(floor.Handle)
                Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = ls.Doc(sheet.Handle)
                Using bt As Autodesk.AutoCAD.DatabaseServices.BlockTable = TryCast(Objects.WrapperCache.Instance.GetDBObject(doc, doc.Database.BlockTableId), Autodesk.AutoCAD.DatabaseServices.BlockTable)
                    Using btr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = TryCast(Objects.WrapperCache.Instance.GetDBObject(doc, bt(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace)), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
                        For Each oid As Autodesk.AutoCAD.DatabaseServices.ObjectId In btr
                            Using obj As Autodesk.AutoCAD.DatabaseServices.DBObject = Objects.WrapperCache.Instance.GetDBObject(doc, oid)
                                ' Objects already reached through an earlier object's connections
                                ' are found by insertPipeSystem's lookup and returned as they are,
                                ' so each model-space object yields at most one replacer per
                                ' sheet.
                                insert(floor.Handle, sheet.Handle, obj.Handle, doc)
                            End Using
                        Next
                    End Using
                End Using
            Next
        Next
        ' Every outer connection must have its partner loaded, keyed by the partner's sheet handle
        ' (OuterHandle) and object handle; one unmatched outer connection aborts the whole
        ' construction with the document name and position.
        For Each ps As PipeSystemReplacer In OuterConns
            Dim oc As Objects.OuterConnection = ps.PipeSystem
            If OuterConnections.ContainsKey(oc.OuterHandle) AndAlso OuterConnections.Item(oc.OuterHandle).ContainsKey(oc.ObjectHandle) Then
                Dim ops As PipeSystemReplacer = OuterConnections.Item(oc.OuterHandle).Item(oc.ObjectHandle)
                Dim nps As New OuterConnectionReplacer(ps, ops)
                ps.OuterConnections.Add(nps)
            Else
                Throw New Exception("Hibás külső kapcsolat! " & _
                    "Doc: " & ps.Doc.Name.ToString & " " & _
                    "Pos: " & oc.Position.X.ToString & " " & _
                    oc.Position.Y.ToString)
            End If

        Next

        ' Splices each outer pair out of the graph. The neighbour of one side is pointed straight
        ' at the neighbour of the other side, with outer set to True. For example, pipe A's
        ' connection 1 meets outer X, whose partner Y meets pipe B's connection 0: afterwards
        ' A.Connections(1) refers to B at index 0 and B.Connections(0) refers to A at index 1.
        If outlinkouters Then
            ' Holds both members of each handled pair, so a pair is processed once even though
            ' each member appears in OuterConns.
            Dim conn As New List(Of PipeSystemReplacer)
            For Each ps As PipeSystemReplacer In OuterConns
                If Not conn.Contains(ps) Then
                    Dim oc As Objects.OuterConnection = ps.PipeSystem
                    If OuterConnections.ContainsKey(oc.OuterHandle) AndAlso OuterConnections.Item(oc.OuterHandle).ContainsKey(oc.ObjectHandle) Then

                        Dim ops As PipeSystemReplacer = OuterConnections.Item(oc.OuterHandle).Item(oc.ObjectHandle)

                        ' Only connection 0 of an outer connection is read, so each outer replacer
                        ' must hold at least one connection entry. When just one side has a
                        ' neighbour, that neighbour's entry pointing back at the outer connection
                        ' is cleared to Nothing with index -1.
                        If ps.Connections(0).Connected IsNot Nothing AndAlso ops.Connections(0).Connected Is Nothing Then
                            Dim [rem] As ConnectionReplacer = ps.Connections(0).Connected.Connections(ps.Connections(0).ConnectedIndex)
                            [rem].Connected = Nothing
                            [rem].ConnectedIndex = -1
                        End If
                        If ps.Connections(0).Connected Is Nothing AndAlso ops.Connections(0).Connected IsNot Nothing Then
                            Dim [rem] As ConnectionReplacer = ops.Connections(0).Connected.Connections(ops.Connections(0).ConnectedIndex)
                            [rem].Connected = Nothing
                            [rem].ConnectedIndex = -1
                        End If

                        If ps.Connections(0).Connected IsNot Nothing AndAlso ops.Connections(0).Connected IsNot Nothing Then

                            Dim [rem] As ConnectionReplacer = ps.Connections(0).Connected.Connections(ps.Connections(0).ConnectedIndex)
                            Dim orem As ConnectionReplacer = ops.Connections(0).Connected.Connections(ops.Connections(0).ConnectedIndex)

                            [rem].Connected = ops.Connections(0).Connected
                            [rem].ConnectedIndex = ops.Connections(0).ConnectedIndex
                            [rem].outer = True

                            orem.Connected = ps.Connections(0).Connected
                            orem.ConnectedIndex = ps.Connections(0).ConnectedIndex
                            orem.outer = True

                        End If

                        conn.Add(ps)
                        conn.Add(ops)
                    Else
                        Throw New Exception("Nem jó külső kapcsolat a rajzok között")
                    End If
                End If

            Next
        End If
    End Sub
    ''' <summary>
    ''' Swaps the drawing object behind psr and re-keys it in PipeSystems under its sheet. The old
    ''' key is removed using psr.PipeSystem before ReplacePipeSystem is called, and the final Add
    ''' throws if the new handle is already registered on that sheet.
    ''' </summary>
    Public Sub ReplaceWrapper(ByVal psr As PipeSystemReplacer, ByVal ps As Objects.PipeSystem)

        If PipeSystems.Item(psr.Handle).ContainsKey(psr.PipeSystem.Handle) Then PipeSystems.Item(psr.Handle).Remove(psr.PipeSystem.Handle)
        psr.ReplacePipeSystem(ps)
        PipeSystems.Item(psr.Handle).Add(ps.Handle, psr)

    End Sub

    ''' <summary>
    ''' Rebinds each connection entry of psr to the connection of ps that has the same Index and
    ''' asks every connected neighbour to Reload.
    ''' </summary>
    Public Sub ReplaceWrapper_Conns(ByVal psr As PipeSystemReplacer, ByVal ps As Objects.PipeSystem)

        For Each conn As ConnectionReplacer In psr.Connections
            conn.Connection = ps.Connection(conn.Connection.Index)
            If conn.Connected IsNot Nothing Then
                conn.Connected.Reload()
            End If
        Next

    End Sub

    ''' <summary>
    ''' Wraps coupling c in a new replacer and links it both ways to each object its connections
    ''' report. The new replacer is reachable only through those neighbours' entries; it is not
    ''' added to PipeSystems or to any list here.
    ''' </summary>
    Public Sub InsertCoupling(ByVal tpsr As PipeSystemReplacer, ByVal c As Objects.Coupling)
        Dim ipsr As New PipeSystemReplacer(tpsr.FloorHandle, tpsr.Handle, c, Me)
        For Each cl As Objects.PipeSystemConnection In c.Get_Conns
            Dim psr As PipeSystemReplacer
            If tpsr.PipeSystem.Handle.Equals(cl.Connected) Then
                psr = tpsr
            Else
                ' A neighbour other than tpsr must already be registered on the same sheet,
                ' otherwise the lookup throws.
                psr = PipeSystems.Item(tpsr.Handle).Item(cl.Connected)
            End If
            psr.Connections.Item(cl.ConnectedIndex).Connected = ipsr
            ' The neighbour's entry is rebound to the neighbour's current drawing connection at
            ' that index, since the coupling changed what that connection points to.
            psr.Connections.Item(cl.ConnectedIndex).Connection = psr.PipeSystem.Connection(cl.ConnectedIndex)
            Dim ic As New ConnectionReplacer(cl, psr)
            ' Insert at cl.Index requires Get_Conns to return connections in ascending index
            ' order, so that no index exceeds the current count.
            ipsr.Connections.Insert(cl.Index, ic)
        Next
    End Sub

    ''' <summary>
    ''' Relinks the graph after psr's drawing object was split into the given pieces. idx is psr's
    ''' end facing the pieces; Index picks the opposite end as 1 when idx is 0, otherwise 0. oc and
    ''' idxoc are the neighbour and its entry on that opposite end, which must be connected, since
    ''' oc is dereferenced below.
    ''' </summary>
    Public Sub InsertPipeSystems(ByVal psr As PipeSystemReplacer, ByVal idx As Integer, ByVal ParamArray pipesystems() As Objects.PipeSystem)
        Dim Index As Integer = 0
        If idx = 0 Then
            Index = 1
        End If
        Dim oc As PipeSystemReplacer = psr.Connections.Item(Index).Connected
        Dim idxoc As Integer = psr.Connections.Item(Index).ConnectedIndex

        Dim nc As New Dictionary(Of Autodesk.AutoCAD.DatabaseServices.Handle, PipeSystemReplacer)
        Dim nps As PipeSystemReplacer

        For Each ps As Objects.PipeSystem In pipesystems
            ' Pieces are inserted without recursion and without a document. Each receives as many
            ' empty connection entries as psr has, filled in by the loop below.
            nps = insertPipeSystem(psr.FloorHandle, psr.Handle, ps, False, Nothing)
            For i As Integer = 0 To psr.Connections.Count - 1
                Dim conn As ConnectionReplacer = New ConnectionReplacer(ps.Connection(i), Nothing)
                nps.Connections.Insert(i, conn)
            Next
            nc.Add(ps.Handle, nps)
        Next

        ' If psr's or oc's drawing connection already reports one of the new pieces, the matching
        ' entry is pointed at that piece's replacer.
        If nc.ContainsKey(psr.Connections.Item(idx).Connection.Connected) Then
            Dim others As PipeSystemReplacer = nc.Item(psr.Connections.Item(idx).Connection.Connected)
            psr.Connections.Item(idx).Connected = others
        End If

        If nc.ContainsKey(oc.Connections.Item(idxoc).Connection.Connected) Then
            Dim others As PipeSystemReplacer = nc.Item(oc.Connections.Item(idxoc).Connection.Connected)
            oc.Connections.Item(idxoc).Connected = others
        End If

        ' Copies each piece's drawing connections into its entries. A handle resolves to another
        ' new piece, to psr (updating psr's idx entry), or to oc (updating oc's idxoc entry), and
        ' each back entry's index is set to the piece's connection index i. Handles matching none
        ' of these leave Connected as it was.
        For Each ps As PipeSystemReplacer In nc.Values
            For i As Integer = 0 To ps.Connections.Count - 1
                Dim conn As ConnectionReplacer = ps.Connections(i)
                conn.Connection = ps.PipeSystem.Connection(i)
                conn.ConnectedIndex = conn.Connection.ConnectedIndex
                If conn.Connection.isConnected Then
                    Dim h As Autodesk.AutoCAD.DatabaseServices.Handle = conn.Connection.Connected
                    If nc.ContainsKey(h) Then
                        Dim tmp As PipeSystemReplacer = nc.Item(h)
                        conn.Connected = tmp
                    ElseIf h.Equals(psr.PipeSystem.Handle) Then
                        conn.Connected = psr
                        psr.Connections.Item(idx).Connected = ps
                        psr.Connections.Item(idx).ConnectedIndex = i
                    ElseIf h.Equals(oc.PipeSystem.Handle) Then
                        conn.Connected = oc
                        oc.Connections.Item(idxoc).Connected = ps
                        oc.Connections.Item(idxoc).ConnectedIndex = i
                    End If
                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' One step of the tracing constructor's depth-first walk, entering object h through its
    ''' connection cIndex. True means the walk reached an outer connection or a public equipment
    ''' connection and is propagated straight up. False means this branch ended: an object that is
    ''' missing or not a pipe system, a pipe or fitting of another system, or an object already
    ''' registered. psr is set only when a new replacer is created.
    ''' </summary>
    Private Function insertPipeSystemWithConnection(ByVal floor_handle As String, ByVal handle As String, ByVal h As Autodesk.AutoCAD.DatabaseServices.Handle, ByVal cIndex As Integer, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal sys As Integer, ByRef psr As PipeSystemReplacer, ByRef weight As Integer) As Boolean
        Dim w As Objects.Wrapper = Objects.WrapperCache.Instance.Retrieve(doc, h, False)

        If w Is Nothing OrElse Not TypeOf w Is Objects.PipeSystem Then
            Return False
        End If
        Dim ps As Objects.PipeSystem = w

        ' Same floor bookkeeping as UpdateFloor, done before the type checks, so objects that end
        ' the branch are still recorded.
        If Not Floors.Contains(floor_handle) Then
            Floors.Add(floor_handle)
        End If
        If SheetHandlesOfFloors.ContainsKey(floor_handle) Then
            SheetHandlesOfFloors.Item(floor_handle).Add(handle)
        Else
            SheetHandlesOfFloors.Item(floor_handle) = New List(Of String)(New String() {handle})
        End If
        FloorHandlesOfSheets.Item(handle) = floor_handle

        If TypeOf ps Is Objects.OuterConnection Then
            Return True
        End If

        ' Equipment entered through a public connection counts as reaching a public connection.
        If TypeOf ps Is Objects.Equipment Then

            Dim equi As Objects.Equipment = ps
            Dim ec As Objects.EquipmentConnection = equi.Connection(cIndex)

            If ec.IsPublicConnection = True Then
                Return True
            End If
        End If

        If TypeOf ps Is Objects.Fitting Then
            Dim f As Objects.Fitting = ps
            If f.System <> sys Then
                Return False
            End If
        End If

        If TypeOf ps Is Objects.Pipe Then
            Dim p As Objects.Pipe = ps
            If p.System <> sys Then
                Return False
            End If
        End If

        If PipeSystems.ContainsKey(handle) AndAlso PipeSystems.Item(handle).ContainsKey(ps.Handle) Then
            Return False
        End If
        psr = New PipeSystemReplacer(floor_handle, handle, ps, Me)
        If Not PipeSystems.ContainsKey(handle) Then
            PipeSystems.Add(handle, New Dictionary(Of Autodesk.AutoCAD.DatabaseServices.Handle, PipeSystemReplacer))
        End If
        PipeSystems.Item(handle).Add(ps.Handle, psr)

        ' psr.Connections receives only the connections other than cIndex, in order, so positions
        ' in that list do not match connection indices. Equipment connections of another system
        ' are skipped entirely.
        For i As Integer = 0 To ps.ConnectionCount - 1
            If i <> cIndex Then
                Dim c As Objects.PipeSystemConnection = ps.Connection(i)
                If TypeOf c Is Objects.EquipmentConnection Then
                    Dim ec As Objects.EquipmentConnection = c
                    If ec.System <> sys Then
                        Continue For
                    End If
                End If
                Dim ppsr As PipeSystemReplacer = Nothing
                ' weight is shared ByRef across the whole walk, so each entry records the count
                ' reached when its branch returned. Example: pipe to radiator R to pipe q to dead
                ' end gives q's branch weight 0, then R adds 1, so the starter's entry gets 1.
                Dim inserted As Boolean = insertPipeSystemWithConnection(floor_handle, handle, c.Connected, c.ConnectedIndex, doc, sys, ppsr, weight)
                If inserted = True Then
                    Return True
                End If

                Dim IsConnected As New ConnectionReplacer(c, ppsr)
                IsConnected.Weight = weight
                psr.Connections.Add(IsConnected)
            End If
        Next
        If TypeOf ps Is Objects.Equipment Then
            weight = weight + 1
        End If

        Return False
    End Function

    ''' <summary>
    ''' Resets what one tracing pass fills. Rooms, roofs, fixholds and their lists are left alone,
    ''' and replacers are dropped without Dispose.
    ''' </summary>
    Private Sub Initialize()

        PipeSystemList.Clear()
        StarterConnections.Clear()
        PublicConnections.Clear()
        OuterConnections.Clear()
        OuterConns.Clear()
        PipeSystems.Clear()
        PipeSystemsByLayer.Clear()
        RadiatorList.Clear()
        FurnaceList.Clear()
        HotWaterStartPointList.Clear()
        FloorHeatingList.Clear()
        FloorHeatingManifoldList.Clear()
        DryWetGroupList.Clear()
        RoofDrainList.Clear()
        RoofDrainPublicConnections.Clear()
        Floors.Clear()
        FloorHandlesOfSheets.Clear()
        SheetHandlesOfFloors.Clear()

        Objects_Properties.Clear()
        Objects_Properties2.Clear()

    End Sub


    ''' <summary>
    ''' Floors stays distinct and a sheet's floor is overwritten on each call. The sheet handle,
    ''' however, is appended on every call without a duplicate check, so a floor's list holds one
    ''' entry per call.
    ''' </summary>
    Private Sub UpdateFloor(ByVal floor_handle As String, ByVal handle As String)
        If Not Me.Floors.Contains(floor_handle) Then
            Me.Floors.Add(floor_handle)
        End If

        If Me.SheetHandlesOfFloors.ContainsKey(floor_handle) = True Then
            Me.SheetHandlesOfFloors.Item(floor_handle).Add(handle)
        Else
            Me.SheetHandlesOfFloors.Item(floor_handle) = New List(Of String)(New String() {handle})
        End If
        Me.FloorHandlesOfSheets.Item(handle) = floor_handle
    End Sub

    ''' <summary>
    ''' Dispatches a model-space object by wrapper type. Only pipe systems return a replacer; rooms,
    ''' roofs, fixholds and anything else return Nothing, which becomes an empty neighbour when
    ''' called from insertPipeSystem.
    ''' </summary>
    Private Function insert(ByVal floor_handle As String, ByVal handle As String, ByVal h As Autodesk.AutoCAD.DatabaseServices.Handle, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document) As PipeSystemReplacer
        Dim wr As Objects.Wrapper = Objects.WrapperCache.Instance.Retrieve(doc, h, False)
        If TypeOf wr Is Objects.Room Then
            Me.insertRoom(floor_handle, handle, wr)
            Return Nothing
        ElseIf TypeOf wr Is Objects.Roof Then
            Me.insertRoof(floor_handle, handle, wr)
            Return Nothing
        ElseIf TypeOf wr Is Objects.FixHold Then
            Me.insertFixhold(floor_handle, handle, wr)
            Return Nothing
        ElseIf TypeOf wr Is Objects.PipeSystem Then
            ' SetNumber(0) runs on every visit, including objects that already have a replacer.
            wr.SetNumber(0)
            Dim psr As PipeSystemReplacer = Me.insertPipeSystem(floor_handle, handle, wr, True, doc)
            Return psr
        End If
        Return Nothing
    End Function

    Private Sub insertRoom(ByVal floor_handle As String, ByVal handle As String, ByVal r As Objects.Room)
        Me.UpdateFloor(floor_handle, handle)
        Dim nrr As New RoomReplacer(floor_handle, handle, r, Me)
        Me.RoomList.Add(nrr)
        If Not Rooms.ContainsKey(handle) Then
            Rooms.Add(handle, New Dictionary(Of Autodesk.AutoCAD.DatabaseServices.Handle, RoomReplacer))
        End If
        Rooms.Item(handle).Add(r.Handle, nrr)

    End Sub

    Private Sub insertRoof(ByVal floor_handle As String, ByVal handle As String, ByVal r As Objects.Roof)
        Me.UpdateFloor(floor_handle, handle)
        Dim nrr As New RoofReplacer(floor_handle, handle, r, Me)
        Me.RoofList.Add(nrr)
        If Not Roofs.ContainsKey(handle) Then
            Roofs.Add(handle, New Dictionary(Of Autodesk.AutoCAD.DatabaseServices.Handle, RoofReplacer))
        End If
        Roofs.Item(handle).Add(r.Handle, nrr)
    End Sub

    Private Sub insertFixhold(ByVal floor_handle As String, ByVal handle As String, ByVal f As Objects.FixHold)
        Me.UpdateFloor(floor_handle, handle)
        Dim nfh As New FixholdReplacer(floor_handle, handle, f, Me)
        Me.FixholdList.Add(nfh)
        If Not Fixholds.ContainsKey(handle) Then
            Fixholds.Add(handle, New Dictionary(Of Autodesk.AutoCAD.DatabaseServices.Handle, FixholdReplacer))
        End If
        Fixholds.Item(handle).Add(f.Handle, nfh)
    End Sub

    ''' <summary>
    ''' Returns the existing replacer for an object already registered on the sheet, before any list
    ''' or recursion is touched. Otherwise it registers a new replacer first, then files it by type
    ''' and layer, and, when recurse is set, inserts each neighbour. Because registration comes
    ''' before recursion, cycles in the connection graph end at the lookup.
    ''' </summary>
    Private Function insertPipeSystem(ByVal floor_handle As String, ByVal handle As String, ByVal ps As Objects.PipeSystem, ByVal recurse As Boolean, Optional ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document = Nothing) As PipeSystemReplacer
        Me.UpdateFloor(floor_handle, handle)
        Dim lay As String
        Dim nps As PipeSystemReplacer = Nothing

        If TypeOf ps Is Objects.OuterConnection Then
            If OuterConnections.ContainsKey(handle) AndAlso _
            OuterConnections.Item(handle).ContainsKey(ps.Handle) Then
                Return OuterConnections.Item(handle).Item(ps.Handle)
            End If
            nps = New PipeSystemReplacer(floor_handle, handle, ps, Me)
            If Not OuterConnections.ContainsKey(handle) Then
                OuterConnections.Add(handle, New Dictionary(Of Autodesk.AutoCAD.DatabaseServices.Handle, PipeSystemReplacer))
            End If

            OuterConnections.Item(handle).Add(ps.Handle, nps)
            OuterConns.Add(nps)

        Else

            If PipeSystems.ContainsKey(handle) AndAlso _
                PipeSystems.Item(handle).ContainsKey(ps.Handle) Then
                Return PipeSystems.Item(handle).Item(ps.Handle)
            End If
            nps = New PipeSystemReplacer(floor_handle, handle, ps, Me)
            If Not PipeSystems.ContainsKey(handle) Then
                PipeSystems.Add(handle, New Dictionary(Of Autodesk.AutoCAD.DatabaseServices.Handle, PipeSystemReplacer))
            End If
            PipeSystems.Item(handle).Add(ps.Handle, nps)

            ' A roof-drain public connection can reach RoofDrainPublicConnections either here, as
            ' a PublicConnection with System 8, or below, as RoofDrainPC equipment.
            If TypeOf ps Is Objects.PublicConnection Then
                Dim gde As Objects.PublicConnection = TryCast(ps, Objects.PublicConnection)
                If gde IsNot Nothing AndAlso gde.System = 8 Then
                    RoofDrainPublicConnections.Add(nps)
                Else
                    PublicConnections.Add(nps)
                End If

                'filters ....fűtőszerelvények
            ElseIf TypeOf ps Is Objects.DryWetGroup Then
                Me.DryWetGroupList.Add(nps)
                If Not Objects_Properties.ContainsKey(nps) Then
                    Objects_Properties.Add(nps, New List(Of String))
                End If
                Try
                    Using d As New Base.Document(doc)
                        ' Each part is read as a DryWetField. A room number already in the list
                        ' skips its pair, and any exception abandons the rest, leaving whatever
                        ' pairs were collected.
                        Dim arr() As Objects.Wrapper = d.GetParts(nps.PipeSystem)
                        For Each wr As Objects.Wrapper In arr

                            If wr IsNot Nothing AndAlso Not Objects_Properties.Item(nps).Contains(DirectCast(wr, DryWetField).RoomNumber(doc)) Then

                                Objects_Properties.Item(nps).Add(DirectCast(wr, DryWetField).RoomNumber(doc))
                                Objects_Properties.Item(nps).Add(DirectCast(wr, DryWetField).RoomName(doc))

                            End If
                        Next
                    End Using
                Catch ex As Exception
                End Try

                ' Globális / Equipment
            ElseIf TypeOf ps Is Objects.Equipment Then
                If TypeOf ps Is Objects.Radiator Then
                    Me.RadiatorList.Add(nps)
                ElseIf TypeOf ps Is Objects.Furnace Then
                    Me.FurnaceList.Add(nps)
                ElseIf TypeOf ps Is Objects.RoofDrain Then
                    Me.RoofDrainList.Add(nps)
                ElseIf TypeOf ps Is Objects.RoofDrainPC Then
                    Me.RoofDrainPublicConnections.Add(nps)
                ElseIf TypeOf ps Is Objects.FloorHeating Then
                    Me.FloorHeatingList.Add(nps)

                    If Not Objects_Properties.ContainsKey(nps) Then
                        Objects_Properties.Add(nps, New List(Of String))
                    End If

                    If Not Objects_Properties2.ContainsKey(nps) Then
                        Objects_Properties2.Add(nps, New List(Of Double))
                    End If

                    Try

                        ' The room is fetched from the equipment's Room handle for each value.
                        ' Values are appended in the order given in the Objects_Properties2
                        ' comment, and a failure stops at the value that failed.
                        Objects_Properties.Item(nps).Add(CType(Objects.WrapperCache.Instance.Retrieve(doc, CType(ps, Objects.Equipment).Room, False), Objects.Room).RoomNumber)
                        Objects_Properties.Item(nps).Add(CType(Objects.WrapperCache.Instance.Retrieve(doc, CType(ps, Objects.Equipment).Room, False), Objects.Room).RoomName)

                        Objects_Properties2.Item(nps).Add(CType(Objects.WrapperCache.Instance.Retrieve(doc, CType(ps, Objects.Equipment).Room, False), Objects.Room).Temperature)
                        Objects_Properties2.Item(nps).Add(CType(Objects.WrapperCache.Instance.Retrieve(doc, CType(ps, Objects.Equipment).Room, False), Objects.Room).OuterTemperature)
                        Objects_Properties.Item(nps).Add(CType(Objects.WrapperCache.Instance.Retrieve(doc, CType(ps, Objects.Equipment).Room, False), Objects.Room).FloorTemperature)


                    Catch ex As Exception

                    End Try

                ElseIf TypeOf ps Is Objects.FloorHeatingManifold Then
                    Me.FloorHeatingManifoldList.Add(nps)
                End If
                ' Checked apart from the subtype chain above, so a water heater is also listed
                ' here. Contains keeps it listed once.
                If TypeOf ps Is Objects.WaterHeater Then
                    If Not Me.HotWaterStartPointList.Contains(nps) Then Me.HotWaterStartPointList.Add(nps)
                End If
            End If
        End If
        Me.PipeSystemList.Add(nps)
        ' The entity is opened only to read its layer and is disposed right after.
        Using ent As Autodesk.AutoCAD.DatabaseServices.Entity = Me.getEntity(nps)
            lay = ent.Layer
        End Using


        If Not PipeSystemsByLayer.ContainsKey(lay) Then
            PipeSystemsByLayer.Add(lay, New List(Of PipeSystemReplacer))
        End If
        PipeSystemsByLayer.Item(lay).Add(nps)

        ' Each connection i gets an entry at position i, so positions match connection indices.
        ' Neighbours are inserted through insert, which returns the existing replacer when one is
        ' registered.
        If recurse Then
            For i As Integer = 0 To nps.PipeSystem.ConnectionCount - 1
                Dim c As Objects.PipeSystemConnection = nps.PipeSystem.Connection(i)
                Dim wr As PipeSystemReplacer = Me.insert(floor_handle, handle, c.Connected, doc)
                Dim IsConnected As New ConnectionReplacer(c, wr)
                nps.Connections.Insert(i, IsConnected)

            Next


        End If
        Return nps
    End Function

    ''' <summary>
    ''' An empty name returns PipeSystemList itself rather than a copy. An unknown layer returns a
    ''' fresh empty list, so changes to it are not kept.
    ''' </summary>
    Public Function getEntitiesOnLayer(ByVal layerName As String) As List(Of PipeSystemReplacer)
        If layerName.Equals("") Then
            Return PipeSystemList
        End If

        If PipeSystemsByLayer.ContainsKey(layerName) Then
            Return PipeSystemsByLayer.Item(layerName)
        End If

        Return New List(Of PipeSystemReplacer)
    End Function

    ''' <summary>
    ''' The caller owns the returned object and must dispose it, as insertPipeSystem does with
    ''' Using.
    ''' </summary>
    Public Function getEntity(ByVal psr As PipeSystemReplacer) As Autodesk.AutoCAD.DatabaseServices.Entity
        Return Objects.WrapperCache.Instance.GetDBObject(psr.Doc, psr.PipeSystem.Handle)
    End Function

    Public Sub sendError(ByVal psr As PipeSystemReplacer, ByVal msg As String)
        showError(psr, msg)
    End Sub

    ''' <summary>
    ''' OpenDocument runs first, and the editor is then taken from whichever document is active. The
    ''' view is zoomed to a 200-unit square around point, and a circle and the message are drawn on
    ''' the error layer, which is created with colour index 1 if missing.
    ''' </summary>
    Public Sub showError(ByVal psr As PipeSystemReplacer, ByVal point As Autodesk.AutoCAD.Geometry.Point3d, ByVal msg As String)

        LevelSheets.OpenDocument(psr.Handle)
        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

        zoomPoint(ed, point, 100)

        Me.createLayer(psr.Doc, "_HCAD_ERROR", 1)
        drawCircle(psr, point, "_HCAD_ERROR")
        drawText(psr, point, "_HCAD_ERROR", msg)
    End Sub

    ''' <summary>
    ''' Marks the midpoint of connections 0 and 1 when there are two or more, e.g. (0,0,0) and
    ''' (200,0,0) give (100,0,0); otherwise it marks connection 0's point. psr needs at least one
    ''' connection entry.
    ''' </summary>
    Public Sub showError(ByVal psr As PipeSystemReplacer, ByVal msg As String)

        LevelSheets.OpenDocument(psr.Handle)
        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

        Dim position As Autodesk.AutoCAD.Geometry.Point3d
        If psr.Connections.Count > 1 Then
            position = psr.Connections.Item(0).Connection.Point + ((psr.Connections.Item(1).Connection.Point - psr.Connections.Item(0).Connection.Point) / 2)
        Else
            position = psr.Connections.Item(0).Connection.Point
        End If
        zoomPoint(ed, position, 100)

        Me.createLayer(psr.Doc, "_HCAD_ERROR", 1)
        drawCircle(psr, position, "_HCAD_ERROR")
        drawText(psr, position, "_HCAD_ERROR", msg)

    End Sub

    Public Sub showError(ByVal psr As PipeSystemReplacer, ByVal point As Autodesk.AutoCAD.Geometry.Point3d)

        LevelSheets.OpenDocument(psr.Handle)

        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

        zoomPoint(ed, point, 100)

        Me.createLayer(psr.Doc, "_HCAD_ERROR", 1)
        drawCircle(psr, point, "_HCAD_ERROR")
    End Sub

    Private Sub drawCircle(ByVal psr As PipeSystemReplacer, ByVal point As Autodesk.AutoCAD.Geometry.Point3d, ByVal layer As String)
        ' Radius 70 around the point, in the XY plane.
        Dim circle As New Autodesk.AutoCAD.DatabaseServices.Circle(point, Autodesk.AutoCAD.Geometry.Vector3d.ZAxis, 70)
        circle.Layer = layer
        Using ms As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = Objects.WrapperCache.Instance.GetDBObject(psr.Doc, _
                                                                                                             psr.Doc.Database.CurrentSpaceId)
            ms.UpgradeOpen()
            Objects.WrapperCache.Instance.AddToBlockTableRecord(psr.Doc, ms, circle)
            circle.Layer = layer
        End Using
    End Sub
    Private Sub drawText(ByVal psr As PipeSystemReplacer, ByVal point As Autodesk.AutoCAD.Geometry.Point3d, ByVal layer As String, ByVal msg As String)
        Dim mtext As New Autodesk.AutoCAD.DatabaseServices.MText With {
            .Contents = msg,
            .TextHeight = 6,
            .Location = New Autodesk.AutoCAD.Geometry.Point3d(point.X - 47, point.Y + 47, point.Z)
        }

        mtext.Layer = layer
        ' Both draw helpers add to the current space of psr's document rather than always to model
        ' space.
        Using ms As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = Objects.WrapperCache.Instance.GetDBObject(psr.Doc, psr.Doc.Database.CurrentSpaceId)
            ms.UpgradeOpen()
            Objects.WrapperCache.Instance.AddToBlockTableRecord(psr.Doc, ms, mtext)
            mtext.Layer = layer
        End Using

    End Sub

    ''' <summary>
    ''' Builds a square view of side 2 * distance centred on point, using X and Y only. With
    ''' distance 100 the view is 200 by 200.
    ''' </summary>
    Shared Sub zoomPoint(ByVal ed As Autodesk.AutoCAD.EditorInput.Editor, ByVal point As Autodesk.AutoCAD.Geometry.Point3d, ByVal distance As Integer)
        Dim c1 As New Autodesk.AutoCAD.Geometry.Point3d(point.X - distance, point.Y - distance, point.Z - distance)
        Dim c2 As New Autodesk.AutoCAD.Geometry.Point3d(point.X + distance, point.Y + distance, point.Z + distance)
        Dim ix1 As New Autodesk.AutoCAD.Geometry.Point2d(c1.X, c1.Y)
        Dim ix2 As New Autodesk.AutoCAD.Geometry.Point2d(c2.X, c2.Y)

        Dim vtr As New Autodesk.AutoCAD.DatabaseServices.ViewTableRecord
        vtr.CenterPoint = ix1 + ((ix2 - ix1) / 2.0)
        vtr.Height = ix2.Y - ix1.Y
        vtr.Width = ix2.X - ix1.X
        ed.SetCurrentView(vtr)
    End Sub

    Private Sub removeLayer(ByVal db As Autodesk.AutoCAD.DatabaseServices.Database, ByVal t As Autodesk.AutoCAD.DatabaseServices.Transaction, ByVal name As String)
        Dim ltr As New Autodesk.AutoCAD.DatabaseServices.LayerTableRecord
        Using lt As Autodesk.AutoCAD.DatabaseServices.LayerTable = t.GetObject(db.LayerTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite, False)
            If lt.Has(name) Then
                lt.RemoveField(name)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Adds the layer through WrapperCache only when no live layer of that name exists; the ACI
    ''' colour is set after the record has been added.
    ''' </summary>
    Private Sub createLayer(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal name As String, ByVal col As Short)
        If Not isLayerExists(doc, name) Then
            Dim ltr As New Autodesk.AutoCAD.DatabaseServices.LayerTableRecord
            ltr.Name = name
            Objects.WrapperCache.Instance.AddToSymbolTable(doc, doc.Database.LayerTableId, ltr)
            ltr.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, col)
        End If
    End Sub

    ''' <summary>
    ''' Names compare case-insensitively through ToUpper, and erased records are ignored. Every
    ''' record is opened in turn until a match is found.
    ''' </summary>
    Public Shared Function isLayerExists(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal name As String) As Boolean
        Using lt As Autodesk.AutoCAD.DatabaseServices.LayerTable = Objects.WrapperCache.Instance.GetDBObject(doc, doc.Database.LayerTableId)
            For Each oid As Autodesk.AutoCAD.DatabaseServices.ObjectId In lt

                Using ltr As Autodesk.AutoCAD.DatabaseServices.LayerTableRecord = Objects.WrapperCache.Instance.GetDBObject(doc, oid)
                    ltr.UpgradeOpen()
                    If ltr.Name.ToUpper = name.ToUpper Then
                        If Not ltr.IsErased Then
                            Return True
                        End If
                    End If
                End Using
            Next
        End Using
        Return False
    End Function

    ''' <summary>
    ''' Disposes replacers through PublicConnections, PipeSystemList, RoomList, RoofList and
    ''' FixholdList; the dictionaries and type lists are only cleared. Public-connection replacers
    ''' are also in PipeSystemList, so Replacer.Dispose has to tolerate a second call.
    ''' </summary>
    Private Sub DisposeLists()
        For Each rep As Replacer In Me.PublicConnections
            rep.Dispose()
        Next
        PublicConnections.Clear()
        PipeSystemsByLayer.Clear()
        OuterConnections.Clear()
        StarterConnections.Clear()
        OuterConns.Clear()
        PipeSystems.Clear()
        Rooms.Clear()
        Roofs.Clear()
        Fixholds.Clear()
        Floors.Clear()
        FloorHandlesOfSheets.Clear()
        SheetHandlesOfFloors.Clear()
        RadiatorList.Clear()
        FurnaceList.Clear()
        HotWaterStartPointList.Clear()
        FloorHeatingList.Clear()
        FloorHeatingManifoldList.Clear()
        DryWetGroupList.Clear()
        RoofDrainList.Clear()
        RoofDrainPublicConnections.Clear()

        For Each rep As Replacer In PipeSystemList
            rep.Dispose()
        Next
        PipeSystemList.Clear()

        For Each rep As Replacer In RoomList
            rep.Dispose()
        Next
        RoomList.Clear()

        For Each rep As Replacer In RoofList
            rep.Dispose()
        Next
        RoofList.Clear()

        For Each rep As Replacer In FixholdList
            rep.Dispose()
        Next
        FixholdList.Clear()

        temp1.Clear()
        temp2.Clear()
    End Sub


    ''' <summary>
    ''' Cleared in DisposeLists; nothing else in this class reads or writes them.
    ''' </summary>
    Public temp1 As New Hashtable
    Public temp2 As New Hashtable

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' DisposeLists runs at most once, whatever disposing is.
        If Not Me.disposedValue Then
            DisposeLists()
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
