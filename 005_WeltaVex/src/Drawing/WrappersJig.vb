' Runs interactive copy, move, rotate and mirror operations as an AutoCAD DrawJig. They work on a
' selection of WeltaVex wrappers plus an optional list of plain entities. Each public operation
' first grows the selection so floor heatings bring their rooms and rooms bring their heaters. It
' then calls Editor.Drag once per picked point, switching m_Mode so Sampler either records a base
' point or applies the transform. Sampler edits the database objects themselves on every cursor
' change, in steps from the last applied point or angle, and WorldDraw redraws them, or a red
' no-entry sign when the placement is refused. Copy and Mirror act on deep clones made by
' CloneObjects, Move and Rotate on the originals, and CheckOuterConnections links free pipe ends
' to pipe ends lying at the same point.
Option Compare Text
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Colors
Imports WeltaVex.Objects

Namespace Drawing
''' <summary>
''' A jig instance keeps its selection and drag state in the fields below, which the operation
''' methods, Sampler and WorldDraw all read and write.
''' </summary>
Public Class WrappersJig
    Inherits DrawJig

#Region "Constants, variables"

    ''' <summary>
    ''' The Start values make Sampler take a single point and record it as m_StartPoint; Move,
    ''' Rotate and Mirror make it apply the transform on each cursor change.
    ''' </summary>
    Public Enum Mode
        StartMove
        Move
        StartRotate
        Rotate
        StartMirror
        Mirror
    End Enum

    ''' <summary>
    ''' Drawing units per screen pixel near the cursor, set in ViewportDraw and multiplied into the
    ''' size of the red sign in WorldDraw; it stays 1 until ViewportDraw runs.
    ''' </summary>
    Dim m_Norm As Double = 1

    ''' <summary>
    ''' Tárolja a műveletben résztvevő wrappereket
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_Wrappers As New Dictionary(Of ObjectId, Wrapper)
    Dim m_Rooms As New List(Of ObjectId)
    ''' <summary>
    ''' Tárolja a műveletben résztvevő wrappereket
    ''' A kulcs a wrapper handle-je
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_HandleWrappers As New Dictionary(Of Handle, Wrapper)
    ''' <summary>
    ''' Tárolja a műveletben résztvevő, nem weltaVex objektumok azonosítóit
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_NonWeltaVexIds As New List(Of ObjectId)
    ''' <summary>
    ''' Handles of the clones of the non-WeltaVex entities, filled by CloneObjects. The mirror
    ''' preview transforms these instead of the source ids.
    ''' </summary>
    Dim m_NewNonWeltaVexIds As New List(Of Handle)
    ''' <summary>
    ''' Tárolja az eredeti és a másolat objektumok azonosítóit
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_IdMapping As IdMapping = Nothing

    ''' <summary>
    ''' Editor reference
    ''' </summary>
    Dim m_Editor As Editor

    ''' <summary>
    ''' Rajzolási mód.
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_Mode As Mode
    ''' <summary>
    ''' Alappont
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_BasePoint As Point3d
    ''' <summary>
    ''' Az első kiírt pont. A mozgatási művelet alapvektorát ez határozza meg.
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_Point As Point3d
    ''' <summary>
    ''' Aktuális pont
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_ActPoint As Point3d

    ''' <summary>
    ''' Az objektum mozgatásának kezdőpontja
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_StartPoint As Point3d
    ''' <summary>
    ''' a forgatás kezdőszöge
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_Angle As Double
    ''' <summary>
    ''' Rajzolható-e az objektum?
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_CanDraw As Boolean = True

#End Region

    ''' <summary>
    ''' A Nothing Wrappers leaves both dictionaries empty. NonWeltaVexObjects may stay Nothing, and
    ''' every use checks for that.
    ''' </summary>
    Public Sub New(ByVal Editor As Editor, ByVal Wrappers As Dictionary(Of ObjectId, Wrapper), Optional ByVal NonWeltaVexObjects As List(Of ObjectId) = Nothing)
        ' Copies the entries into m_Wrappers and m_HandleWrappers, so later changes to the
        ' caller's dictionary do not reach the jig; the non-WeltaVex list, in contrast, is kept as
        ' the same list object.
        FillHandleWrappers(Wrappers)
        m_NonWeltaVexIds = NonWeltaVexObjects

        m_Editor = Editor
    End Sub

#Region "Main methods"

    ''' <summary>
    ''' Places any number of copies after one base point: each pass clones the sources afresh, drags
    ''' the clones into place and commits them.
    ''' </summary>
    Public Function Copy() As Boolean
        '-------------------
        'Objektumok előkészítése
        '-------------------
        PrepareWrappers()

        '-------------------
        'Alappont lekérdezése
        '-------------------
        m_Mode = Mode.StartMove
        ' In StartMove, Sampler stores the picked point as m_StartPoint, m_Point and m_ActPoint.
        Dim sts As PromptResult = m_Editor.Drag(Me)
        If sts.Status <> PromptStatus.OK Then Return False
        ' The loop is left only through a drag whose status is not OK, which returns False;
        ' placements committed before that stay in the drawing.
        While True
            '-------------------
            'Példányosítás
            '-------------------
            CloneObjects()

            '-------------------
            'Mozgatási művelet
            '-------------------
            m_Mode = Mode.Move
            ' Sampler now displaces the clones held in m_HandleWrappers, because CloneObjects
            ' rebuilt that dictionary from them.
            sts = m_Editor.Drag(Me)
            If sts.Status <> PromptStatus.OK Then Return False

            ' m_CanDraw holds the verdict for the last sampled point; if a wrapper refused that
            ' step, the clones stayed at the last accepted point, so the operation aborts instead
            ' of storing them there.
            If Not m_CanDraw Then _
                Throw New Exception("Nem lehet mozgatni az objektumokat, mert egy vagy több közülük nem mozgatható az adott pontra!")

            'Objektumok tárolása
            Store()

            '-------------------
            'Összekötések ellenőrzése
            '-------------------
            CheckOuterConnections()

            '-------------------
            'Rajz frissítése
            '-------------------
            DrawingManager.Instance.CommitDrawing()

            ' Each clone comes from the unchanged sources in m_Wrappers and so starts at the
            ' source position; resetting m_Point makes the next displacement measured from the
            ' base point again, e.g. base (0,0) and a copy placed at (10,0) leave m_Point at
            ' (10,0) until here.
            m_Point = m_StartPoint
            m_ActPoint = m_StartPoint

        End While
        Return True
    End Function

    ''' <summary>
    ''' Moves the originals in place; no clones are made, so Sampler falls back to the source
    ''' non-WeltaVex ids.
    ''' </summary>
    Public Function Move() As Boolean
        '-------------------
        'Objektumok előkészítése
        '-------------------
        PrepareWrappers()

        '-------------------
        'Alappont lekérdezése
        '-------------------
        m_Mode = Mode.StartMove
        Dim sts As PromptResult = m_Editor.Drag(Me)
        ' Outside pipe links are cut, on both sides, only after the base point is accepted, so
        ' cancelling the first prompt leaves the drawing untouched.
        If sts.Status <> PromptStatus.OK Then Return False

        '-------------------
        'Összekötések törlése
        '-------------------
        DeleteOuterConnections(True)

        '-------------------
        'Mozgatási művelet
        '-------------------
        m_Mode = Mode.Move
        ' This drag moves the real objects; Store then writes them through the cache and
        ' CheckOuterConnections links free pipe ends at their new position.
        sts = m_Editor.Drag(Me)
        If sts.Status <> PromptStatus.OK Then Return False

        ' Same check as in Copy: a refused last point aborts before anything is stored.
        If Not m_CanDraw Then _
            Throw New Exception("Nem lehet mozgatni az objektumokat, mert egy vagy több közülük nem mozgatható az adott pontra!")

        'Objektumok tárolása
        Store()

        '-------------------
        'Összekötések ellenőrzése
        '-------------------
        CheckOuterConnections()

        Return True
    End Function

    ''' <summary>
    ''' Rotates the originals about a picked center around the current UCS Z axis.
    ''' </summary>
    Public Function Rotate() As Boolean
        '-------------------
        'Objektumok előkészítése
        '-------------------
        PrepareWrappers()

        '-------------------
        'Elforgatás
        '-------------------
        Dim ucs As CoordinateSystem3d = m_Editor.CurrentUserCoordinateSystem.CoordinateSystem3d

        ' Every wrapper must accept rotation about the UCS Z axis before any prompt, so a refusal
        ' throws before anything has changed.
        For Each wrp As Wrapper In m_HandleWrappers.Values
            If Not wrp.CanRotate(ucs.Zaxis) Then _
                Throw New Exception("Nem lehet forgatni az objektumokat, mert egy vagy több közülük nem forgatható ebben a nézetben!!")
        Next

        '-------------------
        'Alappont lekérdezése
        '-------------------
        m_Mode = Mode.StartRotate
        ' StartRotate picks the center into m_StartPoint, which is also the base point of the
        ' angle prompt.
        Dim sts As PromptResult = m_Editor.Drag(Me)
        If sts.Status <> PromptStatus.OK Then Return False

        '-------------------
        'Összekötések törlése
        '-------------------
        DeleteOuterConnections(True)

        '-------------------
        'Forgatási művelet
        '-------------------
        m_Mode = Mode.Rotate
        ' Sampler rotates by the difference from m_Angle on each sample, so the objects end at the
        ' last angle given.
        sts = m_Editor.Drag(Me)
        If sts.Status <> PromptStatus.OK Then Return False

        'Objektumok tárolása
        Store()

        '-------------------
        'Összekötések ellenőrzése
        '-------------------
        CheckOuterConnections()

        Return True
    End Function

    ''' <summary>
    ''' Mirrors clones of the selection about a line through two picked points, then asks whether to
    ''' erase the sources.
    ''' </summary>
    Public Function Mirror() As Boolean
        '-------------------
        'Objektumok előkészítése
        '-------------------
        PrepareWrappers()

        '-------------------
        'Tükrözés
        '-------------------

        For Each wrp As Wrapper In m_HandleWrappers.Values
            ' The gate uses CanRotate about the UCS Z axis, read afresh for each wrapper; the test
            ' against the actual mirror line happens later in Sampler through CanMirror.
            Dim ucs As CoordinateSystem3d = m_Editor.CurrentUserCoordinateSystem.CoordinateSystem3d

            If Not wrp.CanRotate(ucs.Zaxis) Then _
                Throw New Exception("Nem lehet tükrözni az objektumokat, mert egy vagy több közülük nem tükrözhető ebben a nézetben!!")
        Next

        '-------------------
        'Alappont lekérdezése
        '-------------------
        m_Mode = Mode.StartMirror
        ' StartMirror records the first point of the mirror line as m_StartPoint and m_Point.
        Dim sts As PromptResult = m_Editor.Drag(Me)
        ' Outside links are cut on the sources before cloning, so the clones do not carry them;
        ' links between selected pipes survive and CloneObjects remaps them to the clones.
        If sts.Status <> PromptStatus.OK Then Return False

        '-------------------
        'Összekötések törlése
        '-------------------
        DeleteOuterConnections(True)

        '-------------------
        'Példányosítás
        '-------------------
        CloneObjects()

        '-------------------
        'Tükrözési művelet
        '-------------------
        m_Mode = Mode.Mirror

        ' Marks that no mirror has been applied yet, so the first sample does not undo a mirror
        ' about a previous line that never happened.
        m_CanDraw = False

        sts = m_Editor.Drag(Me)
        If sts.Status <> PromptStatus.OK Then Return False

        ' The drag ends refused when the last line had zero length or a clone refused CanMirror;
        ' the clones are then back in source orientation.
        If Not m_CanDraw Then _
            Throw New Exception("Nem lehet tükrözni az objektumokat, mert egy vagy több közülük nem tükrözhető az adott tengelyre!")

        'Objektumok tárolása
        Store()

        '----------------
        'Régiek törlése kérdezés
        '----------------
        EraseSource()

        ' Sources that are kept are linked again, as after a move, to the outside pipes
        ' DeleteOuterConnections cut; erased ones have left m_Wrappers.
        If m_Wrappers.Count > 0 Then
            ' A copy is passed because FillHandleWrappers clears m_Wrappers before iterating its
            ' argument, and passing m_Wrappers itself would empty both dictionaries;
            ' m_HandleWrappers then holds the kept sources instead of the clones.
            FillHandleWrappers(New Dictionary(Of ObjectId, Wrapper)(m_Wrappers))
            CheckOuterConnections()
        End If

        Return True
    End Function

    ''' <summary>
    ''' Asks a required yes/no question; only the Y keyword erases the sources, and any other
    ''' outcome, including a cancelled prompt, keeps them. Mirror does not read the returned result.
    ''' </summary>
    Private Function EraseSource() As PromptResult
        Dim kwOptions As New PromptKeywordOptions("Erase source objects?")

        kwOptions.Keywords.Add("Y", "Igen")
        kwOptions.Keywords.Add("N", "Nem")

        ' With AllowNone False and no arbitrary input, an empty Enter does not answer the prompt;
        ' only a listed keyword does.
        kwOptions.AllowNone = False
        kwOptions.AllowArbitraryInput = False

        Dim res As PromptResult = m_Editor.GetKeywords(kwOptions)
        If res.Status = PromptStatus.OK Then
            If res.StringResult.Equals("Y") Then
                EraseOriginalObjects()
            End If
        End If
        Return res
    End Function

#End Region

#Region "Collecting objects"

    ''' <summary>
    ''' Feltölti a m_Wrappers és a m_HandleWrappers listát a kapott wrapperekkel
    ''' </summary>
    ''' <param name="Wrappers">A kijelölt wrapperek listája</param>
    ''' <remarks></remarks>
    Private Sub FillHandleWrappers(ByVal Wrappers As Dictionary(Of ObjectId, Wrapper))
        ' Both dictionaries are cleared first, so a call replaces the selection rather than adding
        ' to it, and a Nothing argument leaves it empty.
        m_Wrappers.Clear()
        m_HandleWrappers.Clear()

        If Wrappers Is Nothing Then Exit Sub

        For Each id As ObjectId In Wrappers.Keys
            Dim wrp As Wrapper = Wrappers.Item(id)
            ' Dictionary.Add throws on a repeated key, so the handle dictionary expects one handle
            ' per wrapper.
            m_Wrappers.Add(id, wrp)

            'Be kell venni az összes hozzátartozó objektumot
            m_HandleWrappers.Add(wrp.Handle, wrp)
        Next
    End Sub

#End Region

#Region "Objects cloning"

    ''' <summary>
    ''' Deep-clones the source wrappers and the non-WeltaVex entities into model space. It then
    ''' rebinds every stored handle on the cloned wrappers to the clone set.
    ''' </summary>
    Private Sub CloneObjects()
        ' i is shared by the connection, heater and drain loops below.
        Dim i As Integer

        '------------------
        'Szükséges változók deklarálása
        '------------------

        Dim id As ObjectId
        Dim ids() As ObjectId
        Dim idCo As ObjectIdCollection

        ' Model space is the owner the clones are added to.
        Using bt As BlockTable = TryCast(DrawingManager.Instance.GetDBObject(DrawingManager.Instance.Document.Database.BlockTableId), BlockTable)
            id = bt(BlockTableRecord.ModelSpace)
        End Using

        ' Example: 3 wrappers and 2 other entities size the array to 5 slots, ids(0) to ids(4).
        If m_NonWeltaVexIds IsNot Nothing Then
            ' The array holds the wrapper ids first, then the non-WeltaVex ids starting at index
            ' m_Wrappers.Keys.Count.
            ReDim ids(m_Wrappers.Keys.Count + m_NonWeltaVexIds.Count - 1)
        Else
            ' With no wrappers this is ReDim ids(-1), an empty array.
            ReDim ids(m_Wrappers.Keys.Count - 1)
        End If

        m_Wrappers.Keys.CopyTo(ids, 0)
        If m_NonWeltaVexIds IsNot Nothing Then _
            m_NonWeltaVexIds.CopyTo(ids, m_Wrappers.Keys.Count)

        idCo = New ObjectIdCollection(ids)

        '-------------------
        'Az objektumok klónozása
        '-------------------
        m_IdMapping = New IdMapping
        ' With deferred translation set to False, references inside the clones are translated at
        ' once through m_IdMapping, which then holds each source and clone pair.
        DrawingManager.Instance.Document.Database.DeepCloneObjects(idCo, id, m_IdMapping, False)

        ' kv maps source handles to clone handles; it is the one lookup used to remap every
        ' reference below, and a handle missing from its keys means the referenced object was not
        ' cloned.
        Dim kv As New Dictionary(Of Handle, Handle)

        For Each idPair As IdPair In m_IdMapping
            kv.Add(idPair.Key.Handle, idPair.Value.Handle)
        Next

        m_NewNonWeltaVexIds.Clear()
        If m_NonWeltaVexIds IsNot Nothing Then
            For Each old As ObjectId In m_NonWeltaVexIds
                ' Indexing kv throws if a source entity has no clone in the mapping.
                m_NewNonWeltaVexIds.Add(kv(old.Handle))
            Next
        End If

        '-------------------
        'Az m_HandleWrappers listát a klónozott objektumok alapján feltöltöm
        '-------------------
        m_HandleWrappers.Clear()

        ' Handles of cloned rooms and roofs whose block reference is replaced; those deep-cloned
        ' references are erased at the end.
        Dim roomHandles As New List(Of Handle)
        ' Clone handles of rooms already handled in this loop.
        Dim wrapperHandles As New List(Of Handle)

        ' Entries the cache cannot wrap, such as the cloned non-WeltaVex entities, are skipped;
        ' those are tracked through m_NewNonWeltaVexIds instead.
        For Each h As Handle In kv.Values
            Dim wrp As Wrapper = WrapperCache.Instance.Retrieve(DrawingManager.Instance.Document, h, False)

            ' Every later step and the m_HandleWrappers key read wrp.Handle, so the clone handle
            ' is set before anything else.
            If wrp IsNot Nothing Then
                '1. az új handle-t beállítom
                wrp.SetValue("Handle", h.Value)

                '2. Az összekötéseket ellenőrzöm
                'a. PipeSystem
                Dim pipe As PipeSystem = TryCast(wrp, PipeSystem)
                If pipe IsNot Nothing Then
                    For i = 0 To pipe.ConnectionCount - 1
                        Dim pc As PipeSystemConnection = pipe(i)
                        ' A link to a pipe that was cloned too moves to that pipe's clone; any
                        ' other link is dropped on the clone side only, leaving the outside pipe's
                        ' own connection untouched.
                        If kv.ContainsKey(pc.Connected) Then
                            pc.SetValue("Connected", kv(pc.Connected).Value)
                        Else
                            pc.SimplyDisconnect()
                        End If
                    Next

                End If

                'b. Room
                If TypeOf wrp Is Room Then
                    Dim rm As Room = TryCast(wrp, Room)

                    'Ha van hozzá hivatkozó blokkreferencia, akkor a Room-hoz 
                    '	dinamikus blokk tartozik, ami miatt ellenőrizni kell. 
                    Dim br As BlockReference = TryCast(WrapperCache.Instance.GetDBObject(DrawingManager.Instance.Document, rm.Handle), BlockReference)
                    ' A room drawn as a block reference gets its own copy of the block definition,
                    ' so clone and source no longer share one definition.
                    If br IsNot Nothing Then
                        Dim owner As BlockTableRecord = WrapperCache.Instance.GetBlockTableRecord(DrawingManager.Instance.Document, br.Name)

                        If owner IsNot Nothing Then
                            ' The handle is recorded before SetBlock, so the final loop erases the
                            ' deep-cloned reference and not the new block made by CreateBlock.
                            roomHandles.Add(wrp.Handle)

                            Dim btrClone As BlockTableRecord = DrawingManager.Instance.CopyBlock(owner.ObjectId, DrawingManager.Instance.Document)
                            'Ezt a btrClone-t beillesztem a Room-hoz
                            rm.SetBlock(WrapperCache.Instance.CreateBlock(DrawingManager.Instance.Document, btrClone.ObjectId, rm.Position))

                            WrapperCache.Instance.SetLayer(DrawingManager.Instance.Document, rm.Handle, Drawing.Layer.GroupEnum.Room)
                        End If
                    End If
                    ' Cloned rooms, used by the radiator and floor heating checks below.
                    wrapperHandles.Add(rm.Handle)

                    ' A cloned heater gets its owner field set to this clone room and the entry
                    ' points at the heater clone; an entry whose heater was not cloned is set to
                    ' handle 0.
                    For i = 0 To rm.HeaterCount - 1
                        Dim rh As HeaterItem = rm.Heaters(i)
                        If kv.ContainsKey(rh.Handle) Then
                            Dim htWrp As Wrapper = WrapperCache.Instance.Retrieve(DrawingManager.Instance.Document, kv(rh.Handle), False)
                            If TypeOf htWrp Is Radiator Then
                                DirectCast(htWrp, Radiator).SetValue("Parent", rm.Handle.Value)
                            ElseIf TypeOf htWrp Is FloorHeating Then
                                DirectCast(htWrp, FloorHeating).SetValue("Room", rm.Handle.Value)
                            End If
                            rh.SetValue("Handle", kv(rh.Handle).Value)
                        Else
                            rh.SetValue("Handle", 0)
                        End If
                    Next

                    rm.CheckHeaters()

                End If

                'c. Radiator
                If TypeOf wrp Is Radiator Then
                    ' The Parent link survives only if it already names a clone room handled
                    ' earlier in this loop; a Parent still equal to a source handle, or naming a
                    ' room outside the clones, becomes 0, and a later room sets it again through
                    ' the cache.
                    Dim rad As Radiator = DirectCast(wrp, Radiator)

                    'ha a wrapperhandles-ben nincs benne
                    If Not wrapperHandles.Contains(rad.Parent) OrElse kv.Keys.Contains(rad.Parent) Then
                        rad.SetValue("Parent", 0)
                    End If
                End If

                'd. FloorHeating
                If TypeOf wrp Is FloorHeating Then
                    ' Same rule for the floor heating's Room link.
                    Dim fh As FloorHeating = DirectCast(wrp, FloorHeating)

                    'ha a wrapperhandles-ben nincs benne
                    If Not wrapperHandles.Contains(fh.Room) OrElse kv.Keys.Contains(fh.Room) Then
                        fh.SetValue("Room", 0)
                    End If
                End If

                'e. Roof
                If TypeOf wrp Is Roof Then
                    ' Same block replacement as for rooms, and the roof's handle joins roomHandles
                    ' so its deep-cloned reference is erased too; roofs are not added to
                    ' wrapperHandles.
                    Dim rf As Roof = TryCast(wrp, Roof)

                    'Ha van hozzá hivatkozó blokkreferencia, akkor a Roof-hoz 
                    '	dinamikus blokk tartozik, ami miatt ellenőrizni kell. 
                    Dim br As BlockReference = TryCast(WrapperCache.Instance.GetDBObject(DrawingManager.Instance.Document, rf.Handle), BlockReference)
                    If br IsNot Nothing Then
                        Dim owner As BlockTableRecord = WrapperCache.Instance.GetBlockTableRecord(DrawingManager.Instance.Document, br.Name)

                        If owner IsNot Nothing Then
                            roomHandles.Add(wrp.Handle)

                            Dim btrClone As BlockTableRecord = DrawingManager.Instance.CopyBlock(owner.ObjectId, DrawingManager.Instance.Document)
                            'Ezt a btrClone-t beillesztem a Roof-hoz
                            rf.SetBlock(WrapperCache.Instance.CreateBlock(DrawingManager.Instance.Document, btrClone.ObjectId, rf.Position))

                            WrapperCache.Instance.SetLayer(DrawingManager.Instance.Document, rf.Handle, Drawing.Layer.GroupEnum.Roof)
                        End If
                    End If

                    ' Drain entries point at the drain clones, or at 0 when a drain was not
                    ' cloned.
                    For i = 0 To rf.RoofDrainCount - 1
                        Dim rhd As RoofDrainItem = rf.RoofDrains(i)
                        If kv.ContainsKey(rhd.Handle) Then
                            rhd.SetValue("Handle", kv(rhd.Handle).Value)
                        Else
                            rhd.SetValue("Handle", 0)
                        End If
                    Next
                End If

                'f. RoofDrain
                If TypeOf wrp Is RoofDrain Then
                    Dim rhd As RoofDrain = DirectCast(wrp, RoofDrain)

                    ' A drain's Roof link moves to the roof clone, or to 0 when its roof stayed
                    ' outside the clone set.
                    If kv.ContainsKey(rhd.Roof) Then
                        rhd.SetValue("Roof", kv(rhd.Roof).Value)
                    Else
                        rhd.SetValue("Roof", 0)
                    End If
                End If

                ' Persisted and keyed by its new handle; m_HandleWrappers now holds only clones,
                ' which is what Sampler and WorldDraw transform and draw.
                wrp.Modified(m_Editor.Document)
                m_HandleWrappers.Add(wrp.Handle, wrp)
            End If

        Next

        'Kitörlöm a blokkreferencia eredetieket
        For Each br As Handle In roomHandles
            ' These handles were read as block references above, so the cast holds; Dispose in
            ' Finally closes each one even when Erase throws.
            Dim blr As BlockReference = DirectCast(WrapperCache.Instance.GetDBObject(m_Editor.Document, br), BlockReference)
            Try
                blr.UpgradeOpen()
                blr.Erase()
            Finally
                If blr IsNot Nothing Then blr.Dispose()
            End Try

        Next

    End Sub

    ''' <summary>
    ''' Erases every source wrapper and every source non-WeltaVex entity, then empties m_Wrappers,
    ''' which makes Mirror skip relinking the sources.
    ''' </summary>
    Private Sub EraseOriginalObjects()
        Dim wrp As Wrapper
        Dim id As ObjectId
        For Each wrp In m_Wrappers.Values
            wrp.Erase(DrawingManager.Instance.Document)
        Next

        Dim db As DBObject

        If m_NonWeltaVexIds IsNot Nothing Then
            For Each id In m_NonWeltaVexIds
                db = DrawingManager.Instance.GetDBObject(id)
                db.UpgradeOpen()
                db.Erase()
                db.Dispose()
            Next
        End If

        ' m_NonWeltaVexIds is not cleared here.
        m_Wrappers.Clear()
    End Sub

#End Region

#Region "Connections check"
    ''' <summary>
    ''' For each free end of a selected pipe, it looks up all pipe connections at the same position
    ''' and connects to each one owned by another pipe that passes CanConnect. Both pipes are then
    ''' marked modified so the cache writes them.
    ''' </summary>
    Private Sub CheckOuterConnections()
        Dim lpPipe As New List(Of PipeSystem)
        Dim bcanDo As Boolean
        For Each wrp As Wrapper In m_HandleWrappers.Values
            Dim pipe As PipeSystem = TryCast(wrp, PipeSystem)
            ' bcanDo is reset per wrapper and set only inside the pipe branch, so pipe is never
            ' Nothing when Modified is called below.
            bcanDo = False
            If Not pipe Is Nothing Then
                For i = 0 To pipe.ConnectionCount - 1
                    Dim pc As PipeSystemConnection = pipe(i)
                    If Not pc.isConnected Then
                        Dim pclist As List(Of PipeSystemConnection) = DrawingManager.Instance.GetPipeSystemConnectionsAt(pc.Point)
                        For Each x As PipeSystemConnection In pclist
                            ' Owner handles are compared so a pipe never connects to its own ends.
                            If x.Owner.Handle <> pc.Owner.Handle AndAlso x.CanConnect(pipe, pc, False, False) Then
                                x.Connect(pc)
                                bcanDo = True
                                ' The other pipe is fetched from the cache by its owner handle and
                                ' marked modified right away.
                                DirectCast(WrapperCache.Instance.Retrieve(m_Editor.Document, x.Owner.Handle, False), PipeSystem).Modified(m_Editor.Document)
                            End If
                        Next
                    End If
                Next
            End If
            If bcanDo Then _
                pipe.Modified(m_Editor.Document)
        Next
    End Sub

    ''' <summary>
    ''' Drops every pipe link whose other end is outside the selection; with withClear the far
    ''' pipe's matching end, found by ConnectedIndex, is cleared too, so neither side keeps the
    ''' link. Links between two selected pipes stay, and each caller here passes True.
    ''' </summary>
    Private Sub DeleteOuterConnections(ByVal withClear As Boolean)
        For Each wrp As Wrapper In m_HandleWrappers.Values
            Dim pipe As PipeSystem = TryCast(wrp, PipeSystem)

            If Not pipe Is Nothing Then
                For i = 0 To pipe.ConnectionCount - 1
                    Dim pc As PipeSystemConnection = pipe(i)
                    If Not m_HandleWrappers.ContainsKey(pc.Connected) Then
                        If withClear Then
                            Dim wrp2 As PipeSystem = TryCast(WrapperCache.Instance.Retrieve(DrawingManager.Instance.Document, pc.Connected, False), PipeSystem)

                            ' A far end the cache cannot return as a pipe is skipped, and only the
                            ' near end is cleared.
                            If wrp2 IsNot Nothing Then
                                Dim pc2 As PipeSystemConnection = wrp2(pc.ConnectedIndex)
                                pc2.SimplyDisconnect()
                                wrp2.Modified(DrawingManager.Instance.Document)
                            End If
                        End If
                        pc.SimplyDisconnect()
                    End If
                Next
            End If
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Hands each wrapper in m_HandleWrappers, the clones after CloneObjects and the sources
    ''' otherwise, to the cache's Modified.
    ''' </summary>
    Private Sub Store()
        For Each wrp As Wrapper In m_HandleWrappers.Values
            WrapperCache.Instance.Modified(DrawingManager.Instance.Document, wrp)
        Next
    End Sub

    ''' <summary>
    ''' Grows the selection to a closed set: a floor heating pulls in its room and a room pulls in
    ''' all its heaters, repeated until a pass finds nothing new. Example: a selected floor heating
    ''' adds its room in pass one, that room's radiators in pass two, and pass three finds nothing
    ''' and ends the loop.
    ''' </summary>
    Private Sub PrepareWrappers()
        Dim [Continue] As Boolean = True
        While [Continue]

            'Ebben gyűjtöm ki a nem hozzáadottakat
            Dim lp As New List(Of Wrapper)

            For Each wrp As Wrapper In m_HandleWrappers.Values
                Dim fh As FloorHeating = TryCast(wrp, FloorHeating)
                If fh IsNot Nothing Then
                    'Ha a Room nincs benne
                    If Not m_HandleWrappers.ContainsKey(fh.Room) Then
                        Dim w As Wrapper = WrapperCache.Instance.Retrieve(DrawingManager.Instance.Document, fh.Room, False)
                        'hozzáadom a listához
                        If w IsNot Nothing Then _
                            lp.Add(w)
                    End If
                Else
                    'Ha Room
                    'minden benne lévő radiátor bekerül a Jig-be
                    Dim rm As Room = TryCast(wrp, Room)
                    If rm IsNot Nothing Then
                        For i = 0 To rm.HeaterCount - 1
                            Dim htr As HeaterItem = rm.Heaters(i)
                            'Ha nincs köztük, hozzáadom
                            If Not m_HandleWrappers.ContainsKey(htr.Handle) Then
                                Dim w As Wrapper = WrapperCache.Instance.Retrieve(DrawingManager.Instance.Document, htr.Handle, False)
                                'hozzáadom a listához
                                If w IsNot Nothing Then _
                                    lp.Add(w)
                            End If
                        Next
                    End If
                End If
            Next

            ' lp holds only wrappers missing at the start of this pass, so each non-empty pass
            ' adds at least one handle, duplicates in lp are filtered below, and the loop ends
            ' once the set stops growing.
            [Continue] = lp.Count > 0

            For Each lpw As Wrapper In lp
                If Not m_HandleWrappers.ContainsKey(lpw.Handle) Then
                    ' The ObjectId is rebuilt from the handle so m_Wrappers, which CloneObjects
                    ' clones from, also gains the added objects.
                    m_Wrappers.Add(DrawingManager.Instance.Document.Database.GetObjectId(False, lpw.Handle, 0), lpw)
                    m_HandleWrappers.Add(lpw.Handle, lpw)
                End If
            Next

        End While

        ' Fails only when there is neither a wrapper nor a plain entity to work on.
        If m_HandleWrappers.Count = 0 Then
            If m_NonWeltaVexIds Is Nothing OrElse m_NonWeltaVexIds.Count = 0 Then
                Throw New Exception("Nincs objektum kiválasztva a művelethez!")
            End If
        End If

    End Sub

#Region "Jig specific functions"

    ''' <summary>
    ''' Called by the drag for each input and returns NoChange when the cursor is at m_Point, which
    ''' skips the redraw. In the transform modes it edits the database objects directly, so the
    ''' preview and the stored result are the same objects.
    ''' </summary>
    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus
        Dim pr As PromptPointResult
        Select Case m_Mode
            Case Mode.StartMove, Mode.StartRotate, Mode.StartMirror
                Dim jpo As New JigPromptPointOptions
                jpo.UserInputControls = UserInputControls.GovernedByOrthoMode Or _
                UserInputControls.Accept3dCoordinates

                Select Case m_Mode
                    Case Mode.StartMirror
                        jpo.Message = "Specify first point of mirror line: "
                    Case Mode.StartMove
                        jpo.Message = "Mozgatás alappontjának megadása: "
                    Case Mode.StartRotate
                        jpo.Message = "Forgatás középpontjának megadása: "
                End Select
                pr = prompts.AcquirePoint(jpo)


                ' m_Point is the previous pick, or the origin before any, so a sample equal to it
                ' is ignored.
                If m_Point.Equals(pr.Value) Then _
                    Return SamplerStatus.NoChange

                ' All three points start at the pick: m_StartPoint fixes the base, m_Point is the
                ' last applied position and m_ActPoint the cursor.
                m_Point = pr.Value
                m_ActPoint = pr.Value
                m_StartPoint = m_Point

            Case Mode.Move
                Dim jpo As New JigPromptPointOptions
                jpo.UserInputControls = UserInputControls.GovernedByOrthoMode Or _
                    UserInputControls.Accept3dCoordinates
                jpo.Message = "Beillesztési pont megadása: "

                pr = prompts.AcquirePoint(jpo)
                If m_Point.Equals(pr.Value) Then _
                Return SamplerStatus.NoChange

                ' The vector runs from the last applied position, not from the base, so objects
                ' move in steps. Example: base (0,0) and cursor (10,0) move them by (10,0); a next
                ' cursor at (15,5) moves them by (5,5).
                Dim mtr As Vector3d = m_Point.GetVectorTo(pr.Value)

                m_CanDraw = True
                ' Every wrapper must accept the step; one refusal keeps all of them in place and
                ' leaves m_Point unchanged, so the next sample is measured from the last accepted
                ' position.
                For Each wrp As Wrapper In m_HandleWrappers.Values
                    m_CanDraw = m_CanDraw AndAlso wrp.CanDisplace(mtr)
                Next

                If m_CanDraw Then
                    For Each wrp As Wrapper In m_HandleWrappers.Values
                        wrp.Displace(mtr, DrawingManager.Instance.Document, False)
                    Next
                    Dim db As DBObject
                    If m_NonWeltaVexIds IsNot Nothing Then
                        ' These are the clones when CloneObjects has run; in Move the list is
                        ' empty, so the source entities are displaced instead.
                        Dim hs As New List(Of Handle)(m_NewNonWeltaVexIds)
                        If hs.Count = 0 Then
                            For Each id As ObjectId In m_NonWeltaVexIds
                                hs.Add(id.Handle)
                            Next
                        End If
                        For Each h As Handle In hs
                            db = DrawingManager.Instance.GetDBObject(h)
                            Try
                                db.UpgradeOpen()
                                Dim ent As Entity = db
                                ent.TransformBy(Matrix3d.Displacement(mtr))
                            Finally
                                If db IsNot Nothing Then db.Dispose()
                            End Try
                        Next
                    End If

                    m_Point = pr.Value
                End If

                ' The cursor is tracked even on a refused step, so the red sign follows it.
                m_ActPoint = pr.Value

            Case Mode.Rotate
                Dim jpr As New JigPromptAngleOptions()

                jpr.UserInputControls = UserInputControls.GovernedByOrthoMode Or _
                    UserInputControls.Accept3dCoordinates
                jpr.Cursor = CursorType.Invisible
                jpr.DefaultValue = 0.0
                jpr.Message = "Forgatás szögének megadása: "
                ' The angle is measured at the center picked in StartRotate.
                jpr.BasePoint = m_StartPoint
                jpr.UseBasePoint = True

                Dim psr As PromptDoubleResult = prompts.AcquireAngle(jpr)

                ' AcquireAngle gives the total angle in radians, and only the change since m_Angle
                ' is applied. Example: m_Angle 0.5 and a new value 0.8 rotate everything by 0.3
                ' about m_StartPoint.
                If m_Angle.Equals(psr.Value) Then _
                Return SamplerStatus.NoChange

                Dim ucs As CoordinateSystem3d = m_Editor.CurrentUserCoordinateSystem.CoordinateSystem3d

                For Each wrp As Wrapper In m_HandleWrappers.Values
                    wrp.Rotate(psr.Value - m_Angle, ucs.Zaxis, m_StartPoint, DrawingManager.Instance.Document)
                Next

                Dim db As DBObject
                If m_NonWeltaVexIds IsNot Nothing Then
                    ' The source ids are rotated, which fits Rotate, since it never clones.
                    For Each id As ObjectId In m_NonWeltaVexIds
                        db = DrawingManager.Instance.GetDBObject(id)
                        Try
                            db.UpgradeOpen()
                            Dim ent As Entity = db
                            ent.TransformBy(Matrix3d.Rotation(psr.Value - m_Angle, ucs.Zaxis, m_StartPoint))
                        Finally
                            If db IsNot Nothing Then db.Dispose()
                        End Try
                    Next
                End If

                ' Stored only after the rotation, so the next delta starts from what was applied.
                m_Angle = psr.Value

            Case Mode.Mirror

                Dim jpo As New JigPromptPointOptions
                jpo.UserInputControls = UserInputControls.GovernedByOrthoMode Or _
                    UserInputControls.Accept3dCoordinates

                jpo.Message = "Specify second point of mirror line: "
                pr = prompts.AcquirePoint(jpo)

                If m_Point.Equals(pr.Value) Then _
                    Return SamplerStatus.NoChange

                Dim tmpLine As New Line3d(m_StartPoint, pr.Value)

                'Külön eltárolom az előző rajzolhatósági állapotot
                Dim bPrevCanDraw As Boolean = m_CanDraw

                ' A zero-length line cannot define a mirror plane, so it is refused before any
                ' CanMirror check.
                m_CanDraw = m_StartPoint.GetVectorTo(pr.Value).Length > 0
                If m_CanDraw Then
                    ' The plane contains the mirror line and the UCS Z axis, so mirroring in it
                    ' reflects across the line within the UCS XY plane.
                    Dim tmpMirr As New Plane(m_StartPoint, m_StartPoint.GetVectorTo(pr.Value), m_Editor.CurrentUserCoordinateSystem.CoordinateSystem3d.Zaxis)
                    For Each wrp As Wrapper In m_HandleWrappers.Values
                        m_CanDraw = m_CanDraw AndAlso _
                            wrp.CanMirror(tmpMirr)
                    Next
                End If

                If m_CanDraw Then
                    Dim tmpMirr As New Plane(m_StartPoint, m_StartPoint.GetVectorTo(pr.Value), m_Editor.CurrentUserCoordinateSystem.CoordinateSystem3d.Zaxis)
                    ' A mirror is its own inverse: applying the plane through the last accepted
                    ' second point first returns the objects to source orientation, then the new
                    ' plane is applied, so each sample stands on its own.
                    Dim tmpMirr2 As New Plane(m_StartPoint, m_StartPoint.GetVectorTo(m_Point), m_Editor.CurrentUserCoordinateSystem.CoordinateSystem3d.Zaxis)

                    For Each wrp As Wrapper In m_HandleWrappers.Values
                        ' The undo runs only when the previous sample had actually mirrored.
                        If bPrevCanDraw Then wrp.Mirror(tmpMirr2, DrawingManager.Instance.Document)
                        wrp.Mirror(tmpMirr, DrawingManager.Instance.Document)
                    Next
                    Dim db As DBObject
                    If m_NonWeltaVexIds IsNot Nothing Then
                        For Each id As Handle In m_NewNonWeltaVexIds
                            db = DrawingManager.Instance.GetDBObject(id)
                            Try
                                db.UpgradeOpen()
                                Dim ent As Entity = db
                                If bPrevCanDraw Then ent.TransformBy(Matrix3d.Mirroring(tmpMirr2))
                                ent.TransformBy(Matrix3d.Mirroring(tmpMirr))
                            Finally
                                If db IsNot Nothing Then db.Dispose()
                            End Try
                        Next
                    End If
                    ' The accepted second point is kept for the next undo.
                    m_Point = pr.Value
                Else             'Ismét visszatükrözöm őket
                    ' On a refused line the last mirror is undone, so the clones return to their
                    ' cloned orientation.
                    If bPrevCanDraw Then
                        Dim tmpMirr2 As New Plane(m_StartPoint, m_StartPoint.GetVectorTo(m_Point), m_Editor.CurrentUserCoordinateSystem.CoordinateSystem3d.Zaxis)
                        For Each wrp As Wrapper In m_HandleWrappers.Values
                            wrp.Mirror(tmpMirr2, DrawingManager.Instance.Document)
                        Next
                        Dim db As DBObject
                        If m_NonWeltaVexIds IsNot Nothing Then
                            For Each id As Handle In m_NewNonWeltaVexIds
                                db = DrawingManager.Instance.GetDBObject(id)
                                Try
                                    db.UpgradeOpen()
                                    Dim ent As Entity = db
                                    ent.TransformBy(Matrix3d.Mirroring(tmpMirr2))
                                Finally
                                    If db IsNot Nothing Then db.Dispose()
                                End Try
                            Next
                        End If
                    End If
                    ' With m_Point back at the first point and m_CanDraw False, the next sample
                    ' undoes nothing.
                    m_Point = m_StartPoint
                End If

                m_ActPoint = pr.Value

            Case Else
                ' A mode outside the enum cancels the drag.
                Return SamplerStatus.Cancel
        End Select

        ' OK is returned even after a refused step, so the drag goes on and WorldDraw shows the
        ' red sign.
        Return SamplerStatus.OK
    End Function

    ''' <summary>
    ''' GetNumPixelsInUnitSquare gives pixels per drawing unit in X and Y at the cursor, and m_Norm
    ''' is the inverse of their mean. Example: 4 and 4 pixels give 0.25, so the sign's 5 * m_Norm
    ''' circle has a 1.25 unit, about 5 pixel, radius.
    ''' </summary>
    Protected Overrides Sub ViewportDraw(ByVal draw As ViewportDraw)
        MyBase.ViewportDraw(draw)
        Dim vs As Point2d = draw.Viewport.GetNumPixelsInUnitSquare(m_ActPoint)
        m_Norm = 2 / (vs.X + vs.Y)
    End Sub

    Protected Overrides Function WorldDraw(ByVal draw As WorldDraw) As Boolean

        If Not m_CanDraw Then
            '-------------------
            '1. Tiltó jel rajzolása pirossal
            '-------------------
            Dim ucs As CoordinateSystem3d = m_Editor.CurrentUserCoordinateSystem.CoordinateSystem3d

            ' Each diagonal reaches 10 * m_Norm along both UCS X and Y from the cursor, so the
            ' sign keeps about the same screen size at any zoom.
            Using l1 As New Line(m_ActPoint + 10 * m_Norm * (-ucs.Xaxis - ucs.Yaxis), m_ActPoint + 10 * m_Norm * (ucs.Xaxis + ucs.Yaxis))
                l1.Color = Color.FromColor(System.Drawing.Color.Red)
                l1.LineWeight = LineWeight.LineWeight200
                draw.Geometry.Draw(l1)
            End Using

            Using l1 As New Line(m_ActPoint + 10 * m_Norm * (-ucs.Xaxis + ucs.Yaxis), m_ActPoint + 10 * m_Norm * (ucs.Xaxis - ucs.Yaxis))
                l1.Color = Color.FromColor(System.Drawing.Color.Red)
                l1.LineWeight = LineWeight.LineWeight200
                draw.Geometry.Draw(l1)
            End Using

            Using c As New Circle(m_ActPoint, ucs.Zaxis, 5 * m_Norm)
                c.Color = Color.FromColor(System.Drawing.Color.Red)
                c.LineWeight = LineWeight.LineWeight200
                draw.Geometry.Draw(c)
            End Using
        Else
            '-------------------
            '2. Jelzővonal rajzolása
            '-------------------
            If m_Mode = Mode.Move Or m_Mode = Mode.Mirror Then
                ' Move and Mirror show a line from the base or first mirror point to the last
                ' accepted point.
                Using ln As New Line(m_StartPoint, m_Point)
                    draw.Geometry.Draw(ln)
                End Using
            End If

            '-------------------
            '3. Rajzdarabok rajzolása
            '-------------------

            Dim db As DBObject
            For Each wrp As Wrapper In m_HandleWrappers.Values
                ' Wrappers are drawn through their handles, so after CloneObjects the clones are
                ' drawn rather than the sources.
                Dim id As ObjectId = DrawingManager.Instance.Document.Database.GetObjectId(False, wrp.Handle, 0)
                db = DrawingManager.Instance.GetDBObject(id)
                Try
                    ' Erased objects are skipped.
                    If Not db.IsErased Then _
                        draw.Geometry.Draw(db)
                Finally
                    If db IsNot Nothing Then db.Dispose()
                End Try
            Next

            If m_NonWeltaVexIds IsNot Nothing Then
                ' Only clone handles are drawn here; before CloneObjects this list is empty, so
                ' the jig draws no plain entities in Move or Rotate.
                For Each id As Handle In m_NewNonWeltaVexIds
                    db = DrawingManager.Instance.GetDBObject(id)
                    Try
                        If Not db.IsErased Then _
                            draw.Geometry.Draw(db)
                    Finally
                        If db IsNot Nothing Then db.Dispose()
                    End Try
                Next
            End If


        End If
        Return True
    End Function

#End Region

End Class
End Namespace
