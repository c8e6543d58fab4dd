' Singleton service that runs interactive drawing and editing in the active AutoCAD document: pipe
' runs, fittings, equipment, rooms, roofs, and floor and ceiling heating. It also makes the
' geometric edits that keep pipe connections consistent when a pipe is cut or a fitting is
' swapped. Commands work inside a drawing session: StartDrawing locks the document and opens the
' wrapper cache, CommitDrawing flushes it mid-command, and EndDrawing or CancelDrawing closes it.
' Helpers that call CheckDrawing must therefore run inside such a session. Interactive commands
' show a modal form, then drive jigs through Editor.Drag and treat any non-OK prompt status as a
' cancel. Links between objects are stored on both ends as a handle plus a connection index, and
' Option Compare Text makes the file's = and <> string tests case-insensitive.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports WeltaVex.Revit
Imports System.Windows.Forms


Namespace Drawing
    ''' <summary>
    ''' One instance per process is reached through Instance, and its only instance state is the
    ''' document lock in m_Loc, whose presence marks an open drawing session. The shared members
    ''' that rewrite connections take the document as an argument and do not check for a session
    ''' themselves.
    ''' </summary>
    Public NotInheritable Class DrawingManager

        ''' <summary>
        ''' Result of the geometric CutPipe overload. Success is True only when a coupling was
        ''' placed; then Pipe is the newly created piece and Coupling is the part between it and the
        ''' shortened original. On failure Pipe and Coupling stay Nothing.
        ''' </summary>
        Public Structure CutPipeRetValue
            Public Success As Boolean
            Public Pipe As WeltaVex.Objects.Pipe
            Public Coupling As WeltaVex.Objects.Coupling
        End Structure


        ''' <summary>
        ''' Length tolerance used to build the shared Tolerance and to test pipe direction
        ''' components for zero in InsertToPipe.
        ''' </summary>
        Public Const DELTA As Double = 1.0E-07
        Public Const DISTANCEDELTA As Double = 0.5

        ''' <summary>
        ''' Shared geometry tolerance, with equal-point and equal-vector limits both DELTA.
        ''' IsIntersect, the codirection check in InnerReplaceFittings and the zero-length test in
        ''' InnerSmartResize all use it, so changing this shared field changes all of them.
        ''' </summary>
        Public Shared Tolerance As New Tolerance(DELTA, DELTA)

        ''' <summary>
        ''' Puts a reducing coupling at end idx of straight pipe p when the neighbour on that end
        ''' has a different diameter. It returns False when p is an arc, no coupling row fits or p
        ''' is too short. It returns True otherwise, including when there is no neighbour or the
        ''' diameters match. Only the coupling case sets cpl, so callers test cpl rather than the
        ''' return value.
        ''' </summary>
        Public Shared Function InsertCoupling(ByVal p As Objects.Pipe, ByVal idx As Integer, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByRef cpl As Objects.Coupling) As Boolean
            If p.Arc Then Return False
            ' The neighbour is looked up through the wrapper cache from the handle stored on p's
            ' connection. If that is not a pipe system, nothing changes and the result is True.
            Dim ps As Objects.PipeSystem = TryCast(Objects.WrapperCache.Instance.Retrieve(doc, p(idx).Connected, False), Objects.PipeSystem)
            If ps IsNot Nothing Then
                ' p0 is p's connection at idx; p1 is the neighbour's connection that p0 points to
                ' through ConnectedIndex.
                Dim p0 As Objects.PipeSystemConnection = p(idx)

                If p0 IsNot Nothing Then
                    Dim p1 As Objects.PipeSystemConnection = ps(p0.ConnectedIndex)
                    If p1 IsNot Nothing Then
                        ' A coupling is only needed between different diameters; equal diameters
                        ' leave cpl untouched and return True.
                        If Not p1.Diameter.Equals(p0.Diameter) Then
                            Dim tbl As Database.Table = WeltaVex.Database.DatabaseManager.Instance("coupling")
                            If tbl Is Nothing Then
                                Return False
                            End If
                            ' The first search is limited to p's family. The index key order
                            ' family, diameter0, diameter1 matches the three SetFilter arguments
                            ' below.
                            Dim idx1 As Database.Table.Index = tbl.GetIndex("family_diameter0_diameter1", "family", "diameter0", "diameter1")
                            If idx1 Is Nothing Then
                                Return False
                            End If
                            Dim initial As Boolean = False
                            Dim flip As Boolean = False
                            ' Both orders are tried because a row describes a coupling from
                            ' diameter0 to diameter1. The first pass looks for a row running from
                            ' p0 to p1, the second for one running from p1 to p0.
                            For Each Pin As Objects.PipeSystemConnection() In {New Objects.PipeSystemConnection() {p0, p1}, New Objects.PipeSystemConnection() {p1, p0}}
                                idx1.SetFilter(CType(p, Objects.PipeSystem).Family, Pin(0).Diameter, Pin(1).Diameter)
                                idx1.FilterDataSet.First()
                                While Not idx1.FilterDataSet.Eof()
                                    ' A row fits when connectivity0 suits the first connection's
                                    ' type and connectivity1 suits the second's. A row with no
                                    ' connectivity1 uses connectivity0 for both sides.
                                    Dim con0 As Integer = CInt(idx1.FilterDataSet.Fields.FieldByName("connectivity0").Value)
                                    Dim con1 As Integer
                                    If Not idx1.FilterDataSet.Fields.FieldByName("connectivity1").Value Is Nothing Then
                                        con1 = CInt(idx1.FilterDataSet.Fields.FieldByName("connectivity1").Value)
                                    Else
                                        con1 = con0
                                    End If
                                    If Objects.PipeSystemConnection.ConnectionTypeFits(Pin(0).ConnectionType, con0) And Objects.PipeSystemConnection.ConnectionTypeFits(con1, Pin(1).ConnectionType) Then
                                        ' Exit For leaves both the While and the For before flip
                                        ' is toggled and before the cursor moves. So flip is False
                                        ' when the row was found in the p0 to p1 order and True in
                                        ' the p1 to p0 order. The cursor also stays on the
                                        ' matching row, which is read for typeid below.
                                        initial = True
                                        Exit For
                                    Else
                                        idx1.FilterDataSet.Next()
                                    End If
                                End While
                                ' Reached only when this order had no fitting row; after two
                                ' misses flip is back to False.
                                flip = Not flip
                            Next
                            ' The fallback ignores the family and matches on the two diameters
                            ' only, with the same two orders and the same fit test.
                            If Not initial Then
                                flip = False
                                idx1 = tbl.GetIndex("diameter0_diameter1", "diameter0", "diameter1")
                                If idx1 Is Nothing Then
                                    Return False
                                End If
                                For Each Pin As Objects.PipeSystemConnection() In {New Objects.PipeSystemConnection() {p0, p1}, New Objects.PipeSystemConnection() {p1, p0}}
                                    idx1.SetFilter(Pin(0).Diameter, Pin(1).Diameter)
                                    idx1.FilterDataSet.First()
                                    While Not idx1.FilterDataSet.Eof()
                                        Dim con0 As Integer = CInt(idx1.FilterDataSet.Fields.FieldByName("connectivity0").Value)
                                        Dim con1 As Integer
                                        If Not idx1.FilterDataSet.Fields.FieldByName("connectivity1").Value Is Nothing Then
                                            con1 = CInt(idx1.FilterDataSet.Fields.FieldByName("connectivity1").Value)
                                        Else
                                            con1 = con0
                                        End If
                                        If Objects.PipeSystemConnection.ConnectionTypeFits(Pin(0).ConnectionType, con0) And Objects.PipeSystemConnection.ConnectionTypeFits(con1, Pin(1).ConnectionType) Then
                                            initial = True
                                            Exit For
                                        Else
                                            idx1.FilterDataSet.Next()
                                        End If
                                    End While
                                    flip = Not flip
                                Next
                            End If

                            If Not initial Then
                                Return False
                            End If

                            ' idx1 is still positioned on the matching row, so typeid comes from
                            ' it. Any step that moved that cursor between the search and this read
                            ' would pick a different coupling.
                            cpl = New Objects.Coupling
                            cpl.Initialize(idx1.FilterDataSet.Fields.FieldByName("typeid").Value.ToString())
                            ' The coupling takes p's system so it belongs with the pipes it joins.
                            cpl.SetSystem(p.System)

                            ' The coupling replaces a stretch of p as long as its two lengths
                            ' together. For example, Length0 30 and Length1 20 need p to be at
                            ' least 50 long; otherwise False is returned before anything has been
                            ' moved or linked.
                            If p.Length < cpl.Length0 + cpl.Length1 Then
                                Return False
                            End If

                            ' p is shortened at the coupling end by Length0 + Length1, moving that
                            ' end back along its connection vector while the other end stays. With
                            ' the numbers above, the end moves 50.
                            If idx = 0 Then
                                p.Transform(p(0).Point - (cpl.Length0 + cpl.Length1) * p(0).Vector, p(1).Point, doc)
                            Else
                                p.Transform(p(0).Point, p(1).Point - (cpl.Length0 + cpl.Length1) * p(1).Vector, doc)
                            End If

                            ' Unflipped, coupling connection 0 faces p, connection 1 faces the
                            ' neighbour, and the insertion point is Length0 along p0's vector from
                            ' p0's point. Flipped, the roles and the offset length swap. Each link
                            ' is written on both ends as handle plus index.
                            If Not flip Then
                                cpl.CreateObject(p0.Point + cpl.Length0 * p0.Vector, doc, "0")

                                p0.SetValue("Connected", cpl.Handle.Value)
                                p0.SetValue("ConnectedIndex", 0)

                                cpl(0).SetValue("Connected", p0.Owner.Handle.Value)
                                cpl(0).SetValue("ConnectedIndex", p0.Index)

                                p1.SetValue("Connected", cpl.Handle.Value)
                                p1.SetValue("ConnectedIndex", 1)
                                cpl(1).SetValue("Connected", p1.Owner.Handle.Value)
                                cpl(1).SetValue("ConnectedIndex", p1.Index)
                            Else
                                cpl.CreateObject(p0.Point + cpl.Length1 * p0.Vector, doc, "0")

                                p0.SetValue("Connected", cpl.Handle.Value)
                                p0.SetValue("ConnectedIndex", 1)
                                cpl(1).SetValue("Connected", p0.Owner.Handle.Value)
                                cpl(1).SetValue("ConnectedIndex", p0.Index)

                                p1.SetValue("Connected", cpl.Handle.Value)
                                p1.SetValue("ConnectedIndex", 0)
                                cpl(0).SetValue("Connected", p1.Owner.Handle.Value)
                                cpl(0).SetValue("ConnectedIndex", p1.Index)
                            End If

                            ' The coupling side that faces the neighbour is turned to point along
                            ' p0's vector. There is no turn when it is already codirectional. When
                            ' it is exactly opposite, the cross product would be zero, so it gets
                            ' a half turn about Y. Otherwise it turns by the signed angle about
                            ' their cross product.
                            Dim VecP0 As Vector3d = p0.Vector
                            Dim VecCPL_0 As Vector3d
                            If Not flip Then
                                VecCPL_0 = cpl(1).Vector
                            Else
                                VecCPL_0 = cpl(0).Vector
                            End If
                            If Not VecCPL_0.IsCodirectionalTo(VecP0) Then
                                If Not VecCPL_0.IsParallelTo(VecP0) Then
                                    Dim axis As Vector3d = VecCPL_0.CrossProduct(VecP0)
                                    Dim angle As Double = VecCPL_0.GetAngleTo(VecP0, axis)
                                    cpl.Rotate(angle, axis, cpl.Position, doc)
                                Else
                                    cpl.Rotate(Math.PI, Vector3d.YAxis, cpl.Position, doc)
                                End If
                            End If

                            ' The coupling, p and the neighbour are all marked modified so the
                            ' cache writes back both the new geometry and the new links.
                            Objects.WrapperCache.Instance.Modified(doc, cpl)
                            p.Modified(doc)
                            ps.Modified(doc)
                        End If
                    End If
                End If
            End If
            Return True
        End Function

        ''' <summary>
        ''' Swaps one fitting for a new one of the same class and type typeid, keeping its position,
        ''' orientation and links. Only the first element of each list argument is used. The result
        ''' is a one-item list, or Nothing when the old fitting is missing, its class cannot be
        ''' instantiated or a connected pipe is too short.
        ''' </summary>
        Public Shared Function ReplaceFitting(ByVal li_f As List(Of Objects.Fitting), ByVal li_TypeId As List(Of String), ByVal li_doc As List(Of Autodesk.AutoCAD.ApplicationServices.Document)) As List(Of Objects.Fitting)
            Dim oldFit As Objects.Fitting = li_f(0)
            Dim typeid As String = li_TypeId(0)
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = li_doc(0)
            If oldFit Is Nothing Then Return Nothing
            ' The new fitting is built with Activator from the old fitting's runtime class, which
            ' needs a public parameterless constructor.
            Dim newFit As Objects.Fitting = TryCast(Activator.CreateInstance(oldFit.GetType()), Objects.Fitting)
            If newFit Is Nothing Then Return Nothing

            newFit.Initialize(typeid)
            newFit.SetValue("System", oldFit.System)

            ' This check runs before anything is created, so a failure leaves the drawing
            ' untouched. A pipe must absorb the growth at its connection: old length 40 and new 55
            ' need the pipe to be at least 15 long. A negative difference always passes, and
            ' non-pipe neighbours are not checked.
            For i As Integer = 0 To oldFit.ConnectionCount - 1 Step 1
                Dim con As Objects.PipeSystemConnection = oldFit(i)
                If con.isConnected Then
                    Dim p As Objects.Pipe = TryCast(Objects.WrapperCache.Instance.Retrieve(doc, con.Connected, False), Objects.Pipe)
                    If p IsNot Nothing Then
                        If p.Length < (newFit.Length(i) - oldFit.Length(i)) Then
                            Return Nothing
                        End If
                    End If
                End If
            Next

            ' The new fitting is first turned so its normal matches the old one, with a half turn
            ' about Y when they are opposite. It is then rotated about that normal by the
            ' difference in Rotation, so both end up in the same orientation.
            newFit.CreateObject(oldFit.Position, doc, "0")
            If Not newFit.Normal.IsCodirectionalTo(oldFit.Normal) Then
                If Not newFit.Normal.IsParallelTo(oldFit.Normal) Then
                    Dim axis As Vector3d = newFit.Normal.CrossProduct(oldFit.Normal)
                    Dim angle As Double = newFit.Normal.GetAngleTo(oldFit.Normal, axis)
                    newFit.Rotate(angle, axis, newFit.Position, doc)
                Else
                    newFit.Rotate(Math.PI, Vector3d.YAxis, newFit.Position, doc)
                End If
            End If
            If Not newFit.Rotation = oldFit.Rotation Then
                newFit.Rotate(oldFit.Rotation - newFit.Rotation, newFit.Normal, newFit.Position, doc)
            End If

            ' For each linked neighbour, the new fitting's connection i takes over the old link
            ' and the neighbour's connection is pointed at the new handle. The neighbour's
            ' ConnectedIndex is left as it was, which stays correct because the new fitting uses
            ' the same index i.
            For i As Integer = 0 To oldFit.ConnectionCount - 1 Step 1
                Dim con As Objects.PipeSystemConnection = oldFit(i)
                If con.isConnected Then
                    Dim ps As Objects.PipeSystem = TryCast(Objects.WrapperCache.Instance.Retrieve(doc, con.Connected, False), Objects.PipeSystem)
                    If ps IsNot Nothing Then
                        ' Only pipes are resized. A pipe's touching end moves back along its end
                        ' vector by the length difference, e.g. by 15 in the example above. Other
                        ' pipe systems are relinked without moving.
                        If ps.GetType() Is GetType(Objects.Pipe) OrElse ps.GetType().IsSubclassOf(GetType(Objects.Pipe)) Then
                            Dim p As Objects.Pipe = TryCast(ps, Objects.Pipe)
                            If con.ConnectedIndex = 0 Then
                                p.Transform(p(0).Point - (newFit.Length(i) - oldFit.Length(i)) * p(0).Vector, p(1).Point, doc)
                            Else
                                p.Transform(p(0).Point, p(1).Point - (newFit.Length(i) - oldFit.Length(i)) * p(1).Vector, doc)
                            End If
                        End If
                        Dim pc As Objects.PipeSystemConnection = newFit(i)
                        pc.SetValue("Connected", con.Connected.Value)
                        pc.SetValue("ConnectedIndex", con.ConnectedIndex)
                        ps(con.ConnectedIndex).SetValue("Connected", pc.Owner.Handle.Value)
                        ' The old connection is cleared before the erase so the old fitting no
                        ' longer refers to the neighbour.
                        con.SetValue("Connected", Nothing)
                        con.SetValue("ConnectedIndex", -1)
                        ps.Modified(doc)
                    End If
                End If
            Next
            oldFit.Erase(doc)

            Objects.WrapperCache.Instance.Modified(doc, newFit)
            Dim ret As New List(Of Objects.Fitting)
            ret.Add(newFit)
            Return ret
        End Function


        ''' <summary>
        ''' Makes a new block table record with the same name through the wrapper cache and copies
        ''' the record's own properties. It then copies each Line, MText and Polyline inside; any
        ''' other entity kind is skipped. The old record is read through GetDBObject, which calls
        ''' CheckDrawing, so a drawing session must be open.
        ''' </summary>
        Public Function CopyBlock(ByVal objID As ObjectId, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document) As BlockTableRecord
            Objects.WrapperCache.Instance.StartCache(doc)
            Dim NewBlock As BlockTableRecord
            Dim NewEntity As Entity
            Dim OldBlock As BlockTableRecord
            Dim OldEntity As Entity
            Dim objID1 As ObjectId
            ' The copy work is bracketed by its own StartCache and EndCache on the passed
            ' document.
            OldBlock = DirectCast(Instance.GetDBObject(objID), BlockTableRecord)
            NewBlock = Objects.WrapperCache.Instance.CreateBlockTableRecord(doc, OldBlock.Name)
            NewBlock.CopyFrom(OldBlock)

            For Each objID1 In OldBlock
                OldEntity = TryCast(Objects.WrapperCache.Instance.GetDBObject(doc, objID1), Entity)
                NewEntity = Nothing
                If TypeOf OldEntity Is Line Then
                    NewEntity = New Line
                ElseIf TypeOf OldEntity Is MText Then
                    NewEntity = New MText
                ElseIf TypeOf OldEntity Is Polyline Then
                    NewEntity = New Polyline
                End If

                If NewEntity IsNot Nothing Then
                    NewEntity.CopyFrom(OldEntity)
                    ' After CopyFrom the copy still names the source owner, so the owner is reset
                    ' before the entity is added to the new record.
                    NewEntity.OwnerId = ObjectId.Null
                    Objects.WrapperCache.Instance.AddToBlockTableRecord(doc, NewBlock, NewEntity)
                End If
            Next

            Objects.WrapperCache.Instance.EndCache(doc)

            Return NewBlock
        End Function

        ''' <summary>
        ''' Replaces fittings, connections should be set with the new fitting in the same order as in oldFittings!
        ''' </summary>
        ''' <param name="oldFittings">Fittings to replace</param>
        ''' <param name="replaceTo">New fitting types in the same order as they are in oldFittings</param>
        ''' <param name="document">Document</param>
        ''' <returns>The new Fittings</returns>
        ''' <remarks></remarks>
        Public Shared Function InnerReplaceFittings(ByVal oldFittings As List(Of Objects.Fitting), ByVal replaceTo As List(Of String), ByVal document As Autodesk.AutoCAD.ApplicationServices.Document, ByRef success As List(Of Boolean)) As List(Of Objects.Fitting)

            ' Each old fitting maps to the new fitting and success flag at the same list index,
            ' found with IndexOf, so the list must not hold the same fitting twice. old_new
            ' collects connections that link two fittings of the set, old_MovePts the ones facing
            ' outside, and oldMoveLines one line per outside connection in the same order. freeCon
            ' is the first outside connection that ends on equipment.
            Dim newFittings As New List(Of Objects.Fitting)
            Dim old_new As New Dictionary(Of Objects.Fitting, List(Of Objects.PipeSystemConnection))
            Dim old_MovePts As New Dictionary(Of Objects.Fitting, List(Of Objects.PipeSystemConnection))
            Dim moveNew As New Dictionary(Of Objects.Fitting, Point3d)
            Dim movePts As New List(Of Point3d)
            Dim oldMoveLines As New List(Of Line)

            Dim freeCon As Objects.PipeSystemConnection = Nothing

            ' success is reset to one True per fitting; every later step only turns entries to
            ' False.
            If success Is Nothing Then
                success = New List(Of Boolean)
            End If
            success.Clear()

            For i As Integer = 1 To oldFittings.Count Step 1
                success.Add(True)
            Next

            ' Each new fitting is built at the old position and given the old orientation, normal
            ' first and then rotation about it, before any link is made. The method returns
            ' Nothing as soon as one class cannot be instantiated.
            For Each oldFit As Objects.Fitting In oldFittings
                Dim newFit As Objects.Fitting = TryCast(Activator.CreateInstance(oldFit.GetType()), Objects.Fitting)
                If newFit Is Nothing Then
                    Return Nothing
                End If

                newFit.Initialize(replaceTo(oldFittings.IndexOf(oldFit)))
                newFit.SetValue("System", oldFit.System)
                newFittings.Add(newFit)
                old_new.Add(oldFit, New List(Of Objects.PipeSystemConnection))
                old_MovePts.Add(oldFit, New List(Of Objects.PipeSystemConnection))


                newFit.CreateObject(oldFit.Position, document, "0")
                If Not newFit.Normal.IsCodirectionalTo(oldFit.Normal) Then
                    If Not newFit.Normal.IsParallelTo(oldFit.Normal) Then
                        Dim axis As Vector3d = newFit.Normal.CrossProduct(oldFit.Normal)
                        Dim angle As Double = newFit.Normal.GetAngleTo(oldFit.Normal, axis)
                        newFit.Rotate(angle, axis, newFit.Position, document)
                    Else
                        newFit.Rotate(Math.PI, Vector3d.YAxis, newFit.Position, document)
                    End If
                End If
                If Not newFit.Rotation = oldFit.Rotation Then
                    newFit.Rotate(oldFit.Rotation - newFit.Rotation, newFit.Normal, newFit.Position, document)
                End If
                newFit.Modified(document)

                For i As Integer = 0 To oldFit.ConnectionCount - 1 Step 1
                    ' A connection whose neighbour is another fitting in the set is internal.
                    ' Every other connection, including an unconnected one, is external, and a
                    ' line from its point along its vector records the track its new counterpart
                    ' must end up on.
                    If oldFittings.Where(Function(e) e.Handle = oldFit(i).Connected).Count > 0 Then
                        old_new(oldFit).Add(oldFit(i))
                    Else
                        oldMoveLines.Add(New Line(oldFit(i).Point, oldFit(i).Point + oldFit(i).Vector))
                        old_MovePts(oldFit).Add(oldFit(i))

                        ' Only one equipment link can be restored by the SmartMove at the end; a
                        ' second one marks its fitting as failed.
                        Dim eq As Objects.Equipment = TryCast(Objects.WrapperCache.Instance.Retrieve(document, oldFit(i).Connected, False), Objects.Equipment)
                        If eq IsNot Nothing Then
                            If freeCon Is Nothing Then
                                freeCon = oldFit(i)
                            Else
                                success(oldFittings.IndexOf(oldFit)) = False
                            End If
                        End If

                    End If
                Next
            Next

            ' For each internal link, the partner's new fitting is moved so its matching
            ' connection lands on this new fitting's connection, then the two are connected. Each
            ' link is seen from both sides, so the second visit finds the points already together.
            ' In a chain A-B-C, handling A moves B onto A, and handling B moves C onto B.
            For Each oldFit As Objects.Fitting In old_new.Keys
                For Each con As Objects.PipeSystemConnection In old_new(oldFit)
                    Dim oldFit_Con As Objects.Fitting = oldFittings.First(Function(x) x.Handle = con.Connected)
                    Dim newFit_OldCon As Objects.Fitting = newFittings(oldFittings.IndexOf(oldFit_Con))
                    Dim newFit_conCon As Objects.Fitting = newFittings(oldFittings.IndexOf(oldFit))

                    newFit_OldCon.Displace(newFit_OldCon(con.ConnectedIndex).Point.GetVectorTo(newFit_conCon(con.Index).Point), document)
                    newFit_OldCon(con.ConnectedIndex).Connect(newFit_conCon(con.Index))
                    newFit_OldCon.Modified(document)
                Next
            Next

            ' movePts is filled in the same fitting and connection order as oldMoveLines, so entry
            ' k of each belongs to the same external connection. InnerSmartResize pairs them by
            ' index.
            For Each oldFit As Objects.Fitting In old_MovePts.Keys
                For Each oldCon As Objects.PipeSystemConnection In old_MovePts(oldFit)
                    movePts.Add(newFittings(oldFittings.IndexOf(oldFit))(oldCon.Index).Point)
                Next
            Next

            ' One shared translation is sought that puts every external connection of the new
            ' group on its recorded line. If none exists, the fallback uses the vector that brings
            ' the first new fitting's first external connection onto the old point. It then marks
            ' every fitting except the first as failed.
            Dim Move As Vector3d
            Try
                Move = Instance.InnerSmartResize(movePts, oldMoveLines)
            Catch ex As Exception
                'sajnos a régi csatlakozás nem jó, ki kell találni egy spec. eltoló vektort és azzal toljuk el az új idomokat
                Dim pc = old_MovePts(oldFittings(0))(0)
                Dim pt = newFittings(0)(pc.Index).Point
                Move = pt.GetVectorTo(pc.Point)

                For i As Integer = 1 To success.Count - 1 Step 1
                    success(i) = False
                Next
            End Try

            ' The same vector moves all new fittings, which keeps the internal links made above
            ' together.
            For Each f As Objects.Fitting In newFittings
                f.Displace(Move, document)
                f.Modified(document)
            Next

            ' External pipes are stretched or shrunk so their touching end meets the new
            ' connection. The equipment link held in freeCon is skipped here and handled last, and
            ' other equipment neighbours are not reconnected in this loop.
            Dim freeConnected As Boolean = False
            For Each oldFit As Objects.Fitting In old_MovePts.Keys
                For Each oldCon As Objects.PipeSystemConnection In old_MovePts(oldFit)
                    If oldCon.isConnected Then
                        If freeCon Is Nothing OrElse Not freeCon.Owner.Handle = oldCon.Owner.Handle OrElse Not freeCon.Connected = oldCon.Connected Then

                            Dim newFitCon As Objects.PipeSystemConnection = newFittings(oldFittings.IndexOf(oldFit))(oldCon.Index)


                            Dim Obj As Objects.Wrapper = Objects.WrapperCache.Instance.Retrieve(document, oldCon.Connected, False)
                            Dim OldCon_Pipe As Objects.Pipe = TryCast(Obj, Objects.Pipe)
                            Dim OldCon_Equip As Objects.Equipment = TryCast(Obj, Objects.Equipment)

                            If OldCon_Pipe IsNot Nothing Then

                                ' The pipe keeps its far end. The vector from the new connection
                                ' point to that far end must be codirectional, within Tolerance,
                                ' with the far end's own vector, so the new point lies on the
                                ' pipe's line on the pipe's side. Otherwise the fitting is marked
                                ' failed and the pipe is not moved.
                                Dim OldConVec As Vector3d = newFitCon.Point.GetVectorTo(OldCon_Pipe(1 - oldCon.ConnectedIndex).Point)
                                If Not OldConVec.IsCodirectionalTo(OldCon_Pipe(1 - oldCon.ConnectedIndex).Vector, Tolerance) Then
                                    success(oldFittings.IndexOf(oldCon.Owner)) = False
                                Else

                                    Dim s, e As Point3d
                                    s = OldCon_Pipe(0).Point
                                    e = OldCon_Pipe(1).Point
                                    ' Only the end that was linked, the one at ConnectedIndex, is
                                    ' replaced by the new connection point.
                                    If oldCon.ConnectedIndex = 0 Then
                                        s = newFitCon.Point
                                    Else
                                        e = newFitCon.Point
                                    End If

                                    OldCon_Pipe.Transform(s, e, document)
                                End If

                                ' The link is written even when the pipe was not moved, so the
                                ' failure shows only through success.
                                newFittings(oldFittings.IndexOf(oldCon.Owner))(oldCon.Index).Connect(OldCon_Pipe(oldCon.ConnectedIndex))
                                newFittings(oldFittings.IndexOf(oldCon.Owner)).Modified(document)
                                OldCon_Pipe.Modified(document)
                            End If

                        End If
                    End If
                Next
            Next

            'Ha van lecsapolt eszközhöz idom
            If freeCon IsNot Nothing Then
                ' The equipment link is restored by moving all new fittings together with
                ' SmartMove so the kept connection meets the equipment's connection point. A
                ' refused move marks that fitting failed, but the link is written either way.
                Dim nfc As Objects.PipeSystemConnection = newFittings(oldFittings.IndexOf(freeCon.Owner))(freeCon.Index)
                Dim oldeq As Objects.Equipment = Objects.WrapperCache.Instance.Retrieve(document, freeCon.Connected, False)

                Dim objs As New List(Of Objects.Wrapper)
                For Each f As Objects.Fitting In newFittings
                    objs.Add(Objects.WrapperCache.Instance.Retrieve(document, f.Handle, False))
                Next

                Dim Mover As New SmartMove(document, objs, -1)


                If Not Mover.Displace(nfc.Point.GetVectorTo(oldeq(freeCon.ConnectedIndex).Point)) Then
                    success(oldFittings.IndexOf(freeCon.Owner)) = False
                End If

                newFittings(oldFittings.IndexOf(freeCon.Owner))(freeCon.Index).Connect(oldeq(freeCon.ConnectedIndex))
                newFittings(oldFittings.IndexOf(freeCon.Owner)).Modified(document)
                oldeq.Modified(document)
            End If

            ' Old fittings are removed without touching connections, since the links rewritten
            ' above now belong to the new fittings.
            For Each oldFit As Objects.Fitting In oldFittings
                oldFit.EraseWithoutConnections(document)
            Next
            Return newFittings
        End Function

        ''' <summary>
        ''' Cuts the pipe held by psr and, on success, hands the coupling and the new piece to the
        ''' DocumentReplacer to insert at idx. Returns the new piece, or Nothing when psr holds no
        ''' pipe or the cut was rolled back.
        ''' </summary>
        Public Shared Function CutPipe(ByVal doc As DocumentReplacer, ByVal psr As PipeSystemReplacer, ByVal idx As Integer, ByVal length As Double, ByVal diameter As String) As Objects.Pipe
            Dim p As Objects.Pipe = TryCast(psr.PipeSystem, Objects.Pipe)
            If p Is Nothing Then Return Nothing
            Dim cutResult As CutPipeRetValue = CutPipe(p, idx, length, diameter, psr.Doc)
            If cutResult.Success Then
                doc.InsertPipeSystems(psr, idx, cutResult.Coupling, cutResult.Pipe)
            End If
            Return cutResult.Pipe
        End Function

        ''' <summary>
        ''' p keeps end idx and is trimmed to the given length. A new pipe of the same class and the
        ''' new diameter takes the rest and the neighbour at the far end. A coupling is then
        ''' inserted between the two. Because InsertCoupling only builds a coupling between
        ''' different diameters, a cut to the same diameter is always undone.
        ''' </summary>
        Public Shared Function CutPipe(ByVal p As Objects.Pipe, ByVal idx As Integer, ByVal length As Double, ByVal diameter As String, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document) As CutPipeRetValue
            ' flip is the index of p's end that faces the new piece, the opposite of idx, and it
            ' is where InsertCoupling works.
            Dim flip As Integer = 0
            If idx = 0 Then
                flip = 1
            End If
            Dim retval As New CutPipeRetValue
            retval.Success = False

            Dim s As Point3d = p(0).Point
            Dim e1 As Point3d = p(1).Point
            Dim p1 As Objects.Pipe = CType(Activator.CreateInstance(p.GetType()), Objects.Pipe)
            ' p1 copies p's data and then receives the new diameter on the pipe and on both of its
            ' ends.
            p1.InitializeByPipe(p)
            p1.SetValue("Diameter", diameter)
            p1(0).SetValue("Diameter", diameter)
            p1(1).SetValue("Diameter", diameter)
            Dim ps As Objects.PipeSystem
            Dim pc As Objects.PipeSystemConnection
            ' With idx 0, the cut point lies length back from s along end 0's vector. p1 runs from
            ' the cut point to e1, and p is trimmed to run from s to the cut point.
            If idx = 0 Then
                p1.CreateLine(s - length * p(0).Vector, e1, doc)

                p.Transform(s, s - length * p(0).Vector, doc)

                ' p1 takes over p's old neighbour on the far end, and p's far end now points at
                ' p1. When that end is not connected to a pipe system, ps and pc stay Nothing.
                p1(1).SetValue("Connected", p(1).Connected.Value)
                p1(1).SetValue("ConnectedIndex", p(1).ConnectedIndex)
                p1(0).SetValue("Connected", p.Handle.Value)
                p1(0).SetValue("ConnectedIndex", 1)

                p(1).SetValue("Connected", p1.Handle.Value)
                p(1).SetValue("ConnectedIndex", 0)
                ps = TryCast(Objects.WrapperCache.Instance.Retrieve(doc, p1(1).Connected, False), Objects.PipeSystem)
                If ps IsNot Nothing Then
                    pc = ps(p1(1).ConnectedIndex)
                    pc.SetValue("Connected", p1.Handle.Value)
                    pc.SetValue("ConnectedIndex", 1)
                End If
            Else
                ' Mirror of the branch above for idx 1. p keeps e1, the cut point lies length back
                ' from e1 along end 1's vector, and p1 takes over p's old end 0 neighbour.
                p1.CreateLine(s, e1 - length * p(1).Vector, doc)
                p.Transform(e1 - length * p(1).Vector, e1, doc)

                p1(0).SetValue("Connected", p(0).Connected.Value)
                p1(0).SetValue("ConnectedIndex", p(0).ConnectedIndex)
                p1(1).SetValue("Connected", p.Handle.Value)
                p1(1).SetValue("ConnectedIndex", 0)

                p(0).SetValue("Connected", p1.Handle.Value)
                p(0).SetValue("ConnectedIndex", 1)
                ps = TryCast(Objects.WrapperCache.Instance.Retrieve(doc, p1(0).Connected, False), Objects.PipeSystem)
                If ps IsNot Nothing Then
                    pc = ps(p1(0).ConnectedIndex)
                    pc.SetValue("Connected", p1.Handle.Value)
                    pc.SetValue("ConnectedIndex", 0)
                End If

            End If
            p1.Modified(doc)

            'Try create coupling

            Dim cpl As Objects.Coupling = Nothing
            ' Only cpl is tested afterwards; the Boolean result is ignored because it is also True
            ' when no coupling was made.
            InsertCoupling(p, flip, doc, cpl)

            If Not cpl Is Nothing Then
                If ps IsNot Nothing Then ps.Modified(doc)
                p.Modified(doc)
                p1.Modified(doc)
                cpl.Modified(doc)

                retval.Success = True
                retval.Pipe = p1
                retval.Coupling = cpl

                Return retval
            Else
                ' Rollback: p regains its original ends, and its far end takes back the neighbour
                ' recorded on p1. The neighbour's connection is pointed back at p, p1 is erased,
                ' and Success stays False.
                p.Transform(s, e1, doc)
                If idx = 0 Then
                    p(1).SetValue("Connected", p1(1).Connected.Value)
                    p(1).SetValue("ConnectedIndex", p1(1).ConnectedIndex)
                    If pc IsNot Nothing Then
                        pc.SetValue("Connected", p.Handle.Value)
                        pc.SetValue("ConnectedIndex", 1)
                    End If
                Else
                    p(0).SetValue("Connected", p1(0).Connected.Value)
                    p(0).SetValue("ConnectedIndex", p1(0).ConnectedIndex)
                    If pc IsNot Nothing Then
                        pc.SetValue("Connected", p.Handle.Value)
                        pc.SetValue("ConnectedIndex", 0)
                    End If
                End If
                p1.EraseOnly(doc)

                Return retval
            End If

        End Function

        ''' <summary>
        ''' Converts a diameter label to millimetres. Without an inch mark (Chr 34), the text is
        ''' read as a plain number by CDbl in the current culture. A whole-inch label such as 2"
        ''' gives 2 × 25.4 = 50.8. A fraction such as 3/4" divides character 0 by character 2,
        ''' giving 0.75 × 25.4 = 19.05. When character 2 is not a digit, the catch path divides the
        ''' first two characters by character 3.
        ''' </summary>
        Public Shared Function GetDiameterNum(ByVal d As String) As Double

            If Not d.Contains(Chr(34)) Then
                Return CDbl(d)
            End If
            If Not d.Contains("/") Then
                Return CInt(d.Remove(d.IndexOf(Chr(34)))) * 25.4
            End If
            Dim retVal As Double
            Try
                retVal = 25.4 * ((CInt(d.Chars(0).ToString) / CInt(d.Chars(2).ToString)))
            Catch ex As Exception
                retVal = 25.4 * ((CInt(d.Chars(0).ToString & d.Chars(1).ToString) / CInt(d.Chars(3).ToString)))
            End Try

            Return retVal
        End Function

        ''' <summary>
        ''' Interactive pipe run. After the form, a loop draws one segment per pass with a fresh
        ''' PipeJig, and each finished segment is flushed with CommitDrawing. So Esc or an invalid
        ''' segment cancels only the segment in progress, while earlier segments stay. The UCS is
        ''' reset to world first, and a non-zero form elevation raises it for the duration of the
        ''' run.
        ''' </summary>
        Public Sub DrawPipe(ByVal family As Integer)
            Dim Form As PipeForm
            Dim gradient As Double = 0

            Dim table As String = Objects.Pipe.GetTable(family)
            If table.Equals("") Then Exit Sub

            ' Soil and vacuum pipe tables get the form with gradient and fix-hold settings.
            ' String.Equals is a method call, so this test stays case-sensitive despite Option
            ' Compare Text.
            If table.Equals("SoilPipe") Or table.Equals("VacuumPipe") Then
                Form = New SoilPipeForm
            Else
                Form = New PipeForm
            End If
            Form.InitFamily(family)
            If Not DialogResult.OK = VersionShift.ShowModal(Form, True) Then
                Exit Sub
            End If

            If Form.GetType Is GetType(SoilPipeForm) Then
                gradient = CType(Form, SoilPipeForm).Gradient
            End If

            StartDrawing()
            Dim startError As Boolean
            ' The inner Finally lowers the UCS by the same elevation even when Exit Sub leaves
            ' from inside the loop, undoing SetElevation.
            Try
                ResetElevation()
                ' A missing or zero elevation leaves the UCS at world.
                Dim elev As Object = Form.Elevation
                If Not elev Is Nothing AndAlso CDbl(elev) <> 0 Then
                    SetElevation(CDbl(elev))
                End If

                Try
                    Dim start As Objects.PipeSystemConnection = Nothing
                    Dim j As PipeJig = Nothing
                    Do
                        Dim FixHold As Integer = 0
                        If Form.GetType Is GetType(SoilPipeForm) Then
                            FixHold = DirectCast(Form, SoilPipeForm).FixHold
                        End If


                        ' From the second segment on, family, diameter, system, flexibility,
                        ' fixing and elbow come from the previous jig, so changes made while
                        ' dragging carry into the next segment. The remaining settings are read
                        ' from the form again.
                        If j Is Nothing Then
                            j = New PipeJig(Document.Editor, Form.Family, Form.Diameter, Form.PipeSystem, Form.Table, Form.isFlexible, Form.isFixed, Form.Elbow, Form.Tee, gradient, Form.isDouble, Form.DualDrawing, Form.DualSystem, Form.DualX, Form.DualY, Form.DualZ, FixHold)
                        Else
                            j = New PipeJig(Document.Editor, j.Family, j.Diameter, j.System, Form.Table, j.IsFlexible, j.IsFixed, j.Elbow, Form.Tee, gradient, Form.isDouble, Form.DualDrawing, Form.DualSystem, Form.DualX, Form.DualY, Form.DualZ, FixHold)
                        End If


                        ' Only the first segment asks for a start point; later segments start from
                        ' the previous segment's end connection.
                        If start Is Nothing Then
                            j.SetStart()
                            Dim pr As PromptResult = Document.Editor.Drag(j)
                            If Not pr.Status = PromptStatus.OK Then
                                CancelDrawing()
                                Exit Sub
                            Else
                                start = j.GetStartConnection(startError)
                                If startError Then
                                    MsgBox("A cső nem indulhat a kapcsolatból!")
                                    CancelDrawing()
                                    Exit Sub
                                End If
                                ' The chosen values go into PipeForm's shared per-family settings,
                                ' which the next pipe dialog reads. The diameter and system keys
                                ' are created on first use.
                                If Not PipeForm.SaveDiameter.ContainsKey(j.Family) Then
                                    PipeForm.SaveDiameter.Add(j.Family, Nothing)
                                End If
                                PipeForm.SaveDiameter(j.Family) = j.Diameter
                                If Not PipeForm.SaveSystem.ContainsKey(j.Family) Then
                                    PipeForm.SaveSystem.Add(j.Family, 0)
                                End If
                                PipeForm.SaveSystem(j.Family) = j.System

                                PipeForm.SaveDiameter(j.Family) = j.Diameter
                                PipeForm.SaveElbow(j.Family) = j.Elbow
                                PipeForm.SaveFamily = j.Family
                                PipeForm.SaveFlex(j.Family) = j.IsFlexible
                                PipeForm.SaveFixed(j.Family) = j.IsFixed
                                PipeForm.SaveSystem(j.Family) = j.System
                            End If
                        End If

                        ' A non-OK status or a jig marked invalid cancels the session, discarding
                        ' only what was not yet committed.
                        j.SetEnd(start)
                        Dim p As PromptResult = Document.Editor.Drag(j)
                        If Not p.Status = PromptStatus.OK Or j.Invalid Then
                            CancelDrawing()
                            Exit Sub
                        End If

                        j.Store()

                        ' When the jig reports the run finished, the loop exits without
                        ' CommitDrawing, and EndDrawing closes the session with this last segment.
                        If j.EndDraw() Then
                            Exit Do
                        End If
                        CommitDrawing()
                        ' The end connection of the stored segment becomes the start of the next
                        ' one.
                        start = j.GetEndConnection()
                    Loop
                    EndDrawing()
                Finally
                    If elev IsNot Nothing AndAlso CDbl(elev) <> 0 Then
                        SetElevation(-1 * CDbl(elev))
                    End If
                End Try
            Catch ex As Exception
                CancelDrawing()
                ErrorHandler.Instance.ErrorMessage(ex, vbOKOnly)
            End Try
        End Sub

        ''' <summary>
        ''' Plan-view pipe run that reuses one jig for the whole run. A start rejected by CheckStart
        ''' cancels, and CheckEnd returning True ends the run. Every other segment is committed, so
        ''' Esc cancels only the segment being dragged.
        ''' </summary>
        Public Sub DrawPlanPipe(ByVal family As Integer)
            Dim Form As New PlanPipeForm
            Form.InitFamily(family)
            If Not DialogResult.OK = VersionShift.ShowModal(Form, True) Then
                Exit Sub
            End If

            StartDrawing()

            Try


                Dim j As New PlanPipeJig(Form.Family, Form.Diameter, Form.PipeSystem)
                j.SetStart()
                Dim pr As PromptResult = Document.Editor.Drag(j)
                If Not pr.Status = PromptStatus.OK Then
                    CancelDrawing()
                    Exit Sub
                Else
                    If Not j.CheckStart() Then
                        CancelDrawing()
                        Exit Sub
                    End If
                End If

                Do
                    j.SetEnd()
                    pr = Document.Editor.Drag(j)
                    If Not pr.Status = PromptStatus.OK Then
                        CancelDrawing()
                        Exit Sub
                    End If
                    If j.CheckEnd() Then
                        Exit Do
                    End If
                    CommitDrawing()
                Loop

                EndDrawing()
            Catch ex As Exception
                CancelDrawing()
                ErrorHandler.Instance.ErrorMessage(ex, vbOKOnly)
            End Try

        End Sub

        ''' <summary>
        ''' The room is corrected in a short cache bracket of its own, outside the drawing session
        ''' that DrawEquipmentOrFitting opens later, and then handed to the radiator control.
        ''' </summary>
        Public Sub DrawRadiator(ByVal family As Integer, ByVal r As Objects.Room)
            Dim form As RadiatorForm = New RadiatorForm
            Dim ctrl As RadiatorUserControl = CType(form.UserControl, RadiatorUserControl)
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Instance.Document

            Objects.WrapperCache.Instance.StartCache(doc)
            Try
                r.Correct(doc)
            Finally
                Objects.WrapperCache.Instance.EndCache(doc)
            End Try
            ctrl.Room = r

            Me.DrawEquipmentOrFitting(form, GetType(Objects.Radiator), family)
        End Sub


        ''' <summary>
        ''' Roof drains go through the shared equipment and fitting flow with family 12 and the roof
        ''' attached to the control.
        ''' </summary>
        Public Sub DrawRoofDrain(ByVal r As Objects.Roof)
            Dim roofdrainform As RoofDrainForm = New RoofDrainForm
            Dim roofdrain As RoofDrainUserControl = CType(roofdrainform.UserControl, RoofDrainUserControl)
            roofdrain.Roof = r

            Me.DrawEquipmentOrFitting(roofdrainform, GetType(Objects.RoofDrain), 12)

        End Sub

        ''' <summary>
        ''' ftype must derive from EQFittingBaseForm. The base class itself is rejected because
        ''' IsSubclassOf excludes it.
        ''' </summary>
        Public Sub DrawEQFitting(ByVal ftype As Type, ByVal Type As Type, ByVal family As Integer)
            If Not ftype.IsSubclassOf(GetType(EQFittingBaseForm)) Then
                Throw New Exception("wrong form class")
            End If

            Dim form As EQFittingBaseForm = CType(Activator.CreateInstance(ftype), EQFittingBaseForm)
            Me.DrawEquipmentOrFitting(form, Type, family)
        End Sub


        ''' <summary>
        ''' Places a fitting that is already built, in one drawing session. If connections lie under
        ''' the picked point, the fitting snaps to them; otherwise an insertable fitting may be cut
        ''' into a pipe there; otherwise it is placed free with an angle drag. Returns True only
        ''' when the fitting is stored and any post-drawing dialog returned OK. Every cancel or
        ''' error cancels the session and returns False.
        ''' </summary>
        Public Function PlaceFitting(ByVal fitting As WeltaVex.Objects.Fitting, ByVal height As Double) As Boolean


            StartDrawing()

            Try
                ResetElevation()

                Dim j As EQFittingJig


                j = New EQFittingJig(EQFittingJig.DrawType.Fitting, fitting)


                Dim isPipe As Boolean = False
                Dim isPoint As Boolean = True

                'Start drawing
                j.SetDrawPoint()
                Dim p1 As PromptResult = Document.Editor.Drag(j)
                If Not p1.Status = PromptStatus.OK Then
                    CancelDrawing()
                    Return False
                Else
                    ' Connections are looked up in a one-unit window around the picked position.
                    ' Each one that accepts the fitting is handled in turn, so more than one can
                    ' be connected in this pass.
                    Dim connections As List(Of Objects.PipeSystemConnection) = Me.GetConnectionsUnder(j.Object.Position)
                    If connections.Count > 0 Then
                        Dim isConnected As Boolean = False

                        For Each c As Objects.PipeSystemConnection In connections


                            If CanInsertToConnection(CType(j.Object, Objects.Fitting), c) Then
                                'JÓ HELY

                                Dim syst As Integer = GetSystemOfConnection(c)
                                ' The fitting takes the system of the connection it joins, and its
                                ' layer and the saved default system follow.
                                If syst <> CType(j.Object, Objects.Fitting).System Then
                                    j.Object.SetValue("System", syst)
                                    Me.UpdateLayer(CType(j.Object, Objects.Fitting))
                                    FittingUserControl.SaveSystem = syst
                                End If

                                j.ResetTransformations()

                                ' ConnDatas lists the possible placements on this connection. An
                                ' empty list cancels the whole placement, and a single entry is
                                ' applied at once.
                                j.SetDrawConnectionPlainAngle(c)
                                If j.ConnDatas.Count = 0 Then
                                    'nincs eredmény
                                    Me.CancelDrawing()
                                    Return False
                                Else
                                    If j.ConnDatas.Count = 1 Then
                                        'egy eredmény
                                        j.ApplyConnData(j.ConnDatas(0))
                                    Else
                                        ' Two placements whose angles differ by exactly π, with
                                        ' equal distances, count as one, and the first is used
                                        ' without asking. Any other set is offered to the user
                                        ' through another drag. Both comparisons are exact Double
                                        ' equality.
                                        If j.ConnDatas.Count = 2 Then
                                            If (j.ConnDatas(0).Angle = j.ConnDatas(1).Angle + Math.PI OrElse j.ConnDatas(0).Angle = j.ConnDatas(1).Angle - Math.PI) Then
                                                If j.ConnDatas(0).Distance = j.ConnDatas(1).Distance Then
                                                    'ugyanaz van
                                                    j.ApplyConnData(j.ConnDatas(0))
                                                    GoTo connectjump
                                                End If
                                            End If
                                        End If
                                        'kell választani

                                        p1 = Document.Editor.Drag(j)
                                        If Not p1.Status = PromptStatus.OK Then
                                            CancelDrawing()
                                            Return False
                                        End If
connectjump:
                                    End If


                                    ' After connecting, a last drag sets the rotation about the
                                    ' connection.
                                    j.Connect()
                                    j.SetDrawConnectionAngle(Nothing)

                                    p1 = Document.Editor.Drag(j)
                                    If Not p1.Status = PromptStatus.OK Then
                                        CancelDrawing()
                                        Return False
                                    End If

                                    isConnected = True

                                End If

                            End If

                        Next

                        If Not isConnected Then
                            MsgBox("Az idom nem helyezhető a kapcsolatra!")
                            CancelDrawing()
                            Return False
                        End If

                        isPipe = True
                        isPoint = False

                    End If

                    Dim insetable As Objects.Insertable = TryCast(j.Object, Objects.Insertable)

                    ' Pipe insertion is tried only when no connection took the fitting and the
                    ' fitting allows insertion.
                    If Not isPipe AndAlso Not insetable Is Nothing AndAlso insetable.CanInsertToPipe Then

                        Dim pipes As List(Of Objects.Pipe) = Me.GetPipesUnder(Document, j.Object.Position)
                        If pipes.Count > 0 Then

                            Dim isPoint2 As Boolean = False
                            'ellenőrzés


                            For Each p As Objects.Pipe In pipes
                                Dim f As Objects.Fitting = TryCast(j.Object, Objects.Fitting)
                                ' InsertToPipe splits the pipe around the fitting. An asymmetric
                                ' fitting needs one more drag to choose which way it faces, and
                                ' then a drag sets the angle around the insert connection.
                                If CanInsertToPipe(f, p) Then
                                    'csőre kell szúrni
                                    j.ResetTransformations()
                                    InsertToPipe(f, p)
                                    If Not insetable.InsertToPipeSymmetric Then
                                        j.SetDrawInsertableDirection()
                                        p1 = Document.Editor.Drag(j)
                                        If Not p1.Status = PromptStatus.OK Then
                                            CancelDrawing()
                                            Return False
                                        End If
                                    End If
                                    j.SetDrawConnectionAngle(f(insetable.InsertToPipeConnection))

                                    p1 = Document.Editor.Drag(j)
                                    If Not p1.Status = PromptStatus.OK Then
                                        CancelDrawing()
                                        Return False
                                    End If

                                    FittingUserControl.SaveSystem = p.System

                                    isPoint2 = True
                                End If
                            Next

                            If Not isPoint2 Then
                                'hiba
                                MsgBox("Az idom nem helyezhető a csőre!")
                                CancelDrawing()
                                Return False
                            End If


                            isPoint = False
                        End If
                    End If
                End If

                'End drawing
                If isPoint Then

                    ' Free placement: height is passed to the jig for the angle step.
                    j.SetDrawAngle(height)
                    p1 = Document.Editor.Drag(j)
                    If Not p1.Status = PromptStatus.OK Then
                        CancelDrawing()
                        Return False
                    End If
                End If

                ' Store writes the jig's object. If the object has a post-drawing dialog, it must
                ' end with OK, or the whole placement is cancelled.
                j.Store()

                If Not j.Object Is Nothing Then
                    Dim pDI As PostDrawingIntf = j.Object.PostDraving
                    If Not pDI Is Nothing Then
                        If Not DialogResult.OK = pDI.Run(j.Object) Then
                            CancelDrawing()
                            Return False
                        End If
                    End If
                End If

                EndDrawing()
                Return True
            Catch ex As Exception
                CancelDrawing()
                ErrorHandler.Instance.ErrorMessage(ex, vbOKOnly)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Places equipment with fittings already attached to chosen connections, followed by a
        ''' point drag and an angle drag. The result and cancel rules are the same as in
        ''' PlaceFitting.
        ''' </summary>
        Public Function PlaceEquipment(ByVal equipment As Objects.Equipment, ByVal height As Double, ByVal attachments() As EquipmentAttachment) As Boolean

            StartDrawing()

            Try
                ResetElevation()

                Dim j As New EQFittingJig(EQFittingJig.DrawType.Equipment, equipment)

                ' Each attachment builds a fitting of the given class and type at the equipment
                ' connection's point and in its system. A fitting with no possible placement is
                ' erased; otherwise the first placement is used. The fitting turns by the
                ' direction's base angle (Left 0, Up π/2, Right π, Down 3π/2) plus π when the
                ' placement angle lies in (0, π]. For example, Up with angle π/2 gives 3π/2.
                For Each a As EquipmentAttachment In attachments
                    Dim ceq As Objects.EquipmentConnection = CType(j.Object(a.ConnectionId), Objects.EquipmentConnection)

                    Dim fitting As Objects.Fitting = CType(Activator.CreateInstance(a.Type), Objects.Fitting)

                    fitting.Initialize(a.TypeId)
                    fitting.SetSystem(ceq.System)

                    fitting.CreateObject(ceq.Point)
                    Dim fp As FittingPlacer = New FittingPlacer(fitting, j.Object(a.ConnectionId))
                    If fp.ConnDatas.Count = 0 Then
                        fitting.Erase(Document)
                    Else
                        fp.ToConnection(0)
                        Dim rot As Double = 0
                        If 0 < fp.ConnData.Angle And fp.ConnData.Angle <= Math.PI Then
                            rot = Math.PI
                        End If
                        Select Case a.Direction
                            Case EquipmentAttachment.FittingDirection.Right
                                fp.Rotate(Math.PI + rot)
                            Case EquipmentAttachment.FittingDirection.Down
                                fp.Rotate(3 * Math.PI / 2 + rot)
                            Case EquipmentAttachment.FittingDirection.Left
                                fp.Rotate(0 + rot)
                            Case EquipmentAttachment.FittingDirection.Up
                                fp.Rotate(Math.PI / 2 + rot)
                        End Select
                        fp.Connect()
                        Objects.WrapperCache.Instance.Modified(Document, fitting)

                        j.AddConnected(fitting)

                    End If

                Next

                ' Always True here, because equipment has no connection or pipe snapping step.
                Dim isPoint As Boolean = True
                'Start drawing
                j.SetDrawPoint()
                Dim p1 As PromptResult = Document.Editor.Drag(j)
                If Not p1.Status = PromptStatus.OK Then
                    CancelDrawing()
                    Return False
                End If

                'End drawing
                If isPoint Then

                    j.SetDrawAngle(height)
                    p1 = Document.Editor.Drag(j)
                    If Not p1.Status = PromptStatus.OK Then
                        CancelDrawing()
                        Return False
                    End If
                End If

                j.Store()
                If Not j.Object Is Nothing Then
                    Dim pDI As PostDrawingIntf = j.Object.PostDraving
                    If Not pDI Is Nothing Then
                        If Not DialogResult.OK = pDI.Run(j.Object) Then
                            CancelDrawing()
                            Return False
                        End If
                    End If
                End If

                EndDrawing()
                Return True
            Catch ex As Exception
                CancelDrawing()
                ErrorHandler.Instance.ErrorMessage(ex, vbOKOnly)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Repeated placement driven by one EQFitting form. Each loop pass opens its own drawing
        ''' session and places one new object created by the control. A failed snap or insert
        ''' cancels that attempt and starts the next. Esc at the point drag ends the command; Esc at
        ''' the angle step, a refused post-drawing dialog or any exception cancels and ends.
        ''' </summary>
        Private Sub DrawEquipmentOrFitting(ByVal form As EQFittingBaseForm, ByVal Type As Type, ByVal family As Integer)
            Dim drawtype As EQFittingJig.DrawType = EQFittingJig.DrawType.Equipment
            Dim fittingType As EQFittingType

            Dim EQFitting As EQFittingBaseUserControl = form.UserControl
            EQFitting.InitFamily(family)
            fittingType = EQFitting.EQFittingType

            ' Only a control reporting the Fitting kind switches the jig to fitting mode; the
            ' Equipment and Radiator kinds are drawn as equipment.
            If fittingType = EQFittingType.Fitting Then
                drawtype = EQFittingJig.DrawType.Fitting
            End If
            EQFitting.Initialize(form, Type)

            If Not DialogResult.OK = VersionShift.ShowModal(form, True) Then
                Exit Sub
            End If

            Do

                StartDrawing()
                Try
                    ResetElevation()

                    ' Each pass creates a fresh object at the origin, and the jig moves it to the
                    ' picked point.
                    Dim j As New EQFittingJig(drawtype, EQFitting.CreateObject(Instance.Document, New Point3d(0, 0, 0)))

                    'Ha be van pipálva a csatlakoztatás
                    If EQFittingType.Equipment = fittingType Or EQFittingType.Radiator = fittingType Then
                        ' For equipment and radiators the form is cast to EQConnFittingsForm.
                        ' Control i describes the fitting for connection i of the new object, and
                        ' only checked controls attach a fitting, built and turned as in
                        ' PlaceEquipment.
                        Dim f2 As EQConnFittingsForm = CType(form, EQConnFittingsForm)
                        Dim c As EQConnFittingsUserControl = f2.ConnUserControl

                        For i As Integer = 0 To c.ControlCount - 1 Step 1
                            Dim con As EquipmentConnUserControl = c(i)
                            If con.Connected Then
                                'ELVILEG LEKAPCSOLT
                                Dim ceq As Objects.EquipmentConnection = CType(j.Object(i), Objects.EquipmentConnection)

                                Dim fitting As Objects.Fitting = CType(Activator.CreateInstance(con.Kind), Objects.Fitting)

                                fitting.Initialize(con.TypeId)
                                fitting.SetSystem(ceq.System)

                                fitting.CreateObject(ceq.Point)
                                Dim fp As FittingPlacer = New FittingPlacer(fitting, j.Object(i))
                                If fp.ConnDatas.Count = 0 Then
                                    fitting.Erase(Document)
                                Else
                                    fp.ToConnection(0)
                                    Dim rot As Double = 0
                                    If 0 < fp.ConnData.Angle And fp.ConnData.Angle <= Math.PI Then
                                        rot = Math.PI
                                    End If
                                    Select Case con.Direction
                                        Case EquipmentConnUserControl.FittingDirection.Right
                                            fp.Rotate(Math.PI + rot)
                                        Case EquipmentConnUserControl.FittingDirection.Down
                                            fp.Rotate(3 * Math.PI / 2 + rot)
                                        Case EquipmentConnUserControl.FittingDirection.Left
                                            fp.Rotate(0 + rot)
                                        Case EquipmentConnUserControl.FittingDirection.Up
                                            fp.Rotate(Math.PI / 2 + rot)
                                    End Select
                                    fp.Connect()
                                    Objects.WrapperCache.Instance.Modified(Document, fitting)

                                    j.AddConnected(fitting)

                                End If
                            End If

                        Next

                    End If

                    Dim isPipe As Boolean = False
                    Dim isPoint As Boolean = True

                    'Start drawing
                    j.SetDrawPoint()
                    Dim p1 As PromptResult = Document.Editor.Drag(j)
                    If Not p1.Status = PromptStatus.OK Then
                        CancelDrawing()
                        Exit Sub
                    Else
                        ' Snapping and pipe insertion apply only to fittings; equipment goes
                        ' straight to the angle step. The steps match PlaceFitting, except that a
                        ' failure continues the loop instead of returning.
                        If EQFittingType.Fitting = fittingType Then
                            If Not isPipe Then
                                Dim connections As List(Of Objects.PipeSystemConnection) = Me.GetConnectionsUnder(j.Object.Position)
                                If connections.Count > 0 Then
                                    Dim isConnected As Boolean = False

                                    For Each c As Objects.PipeSystemConnection In connections


                                        If CanInsertToConnection(CType(j.Object, Objects.Fitting), c) Then
                                            'JÓ HELY

                                            Dim syst As Integer = GetSystemOfConnection(c)
                                            If syst <> CType(j.Object, Objects.Fitting).System Then
                                                j.Object.SetValue("System", syst)
                                                Me.UpdateLayer(CType(j.Object, Objects.Fitting))
                                                FittingUserControl.SaveSystem = syst
                                            End If

                                            j.ResetTransformations()

                                            j.SetDrawConnectionPlainAngle(c)
                                            If j.ConnDatas.Count = 0 Then
                                                'nincs eredmény
                                                Me.CancelDrawing()
                                                Exit Sub
                                            Else
                                                If j.ConnDatas.Count = 1 Then
                                                    'egy eredmény
                                                    j.ApplyConnData(j.ConnDatas(0))
                                                Else
                                                    If j.ConnDatas.Count = 2 Then
                                                        If (j.ConnDatas(0).Angle = j.ConnDatas(1).Angle + Math.PI OrElse j.ConnDatas(0).Angle = j.ConnDatas(1).Angle - Math.PI) Then
                                                            If j.ConnDatas(0).Distance = j.ConnDatas(1).Distance Then
                                                                'ugyanaz van
                                                                j.ApplyConnData(j.ConnDatas(0))
                                                                GoTo connectjump
                                                            End If
                                                        End If
                                                    End If
                                                    'kell választani

                                                    p1 = Document.Editor.Drag(j)
                                                    If Not p1.Status = PromptStatus.OK Then
                                                        CancelDrawing()
                                                        Exit Sub
                                                    End If
connectjump:
                                                End If


                                                j.Connect()
                                                j.SetDrawConnectionAngle(Nothing)

                                                p1 = Document.Editor.Drag(j)
                                                If Not p1.Status = PromptStatus.OK Then
                                                    CancelDrawing()
                                                    Exit Sub
                                                End If

                                                isConnected = True

                                            End If

                                        End If

                                    Next

                                    If Not isConnected Then
                                        MsgBox("Az idom nem helyezhető a kapcsolatra!")
                                        ' The attempt is abandoned, the session opened for it is
                                        ' cancelled, and the loop starts the next placement.
                                        CancelDrawing()
                                        Continue Do
                                    End If

                                    isPipe = True
                                    isPoint = False

                                End If
                            End If


                            Dim insetable As Objects.Insertable = TryCast(j.Object, Objects.Insertable)

                            If Not isPipe AndAlso Not insetable Is Nothing AndAlso insetable.CanInsertToPipe Then

                                Dim pipes As List(Of Objects.Pipe) = Me.GetPipesUnder(Document, j.Object.Position)
                                If pipes.Count > 0 Then

                                    Dim isPoint2 As Boolean = False
                                    'ellenőrzés


                                    For Each p As Objects.Pipe In pipes
                                        Dim f As Objects.Fitting = TryCast(j.Object, Objects.Fitting)
                                        If CanInsertToPipe(f, p) Then
                                            'csőre kell szúrni
                                            j.ResetTransformations()
                                            InsertToPipe(f, p)
                                            If Not insetable.InsertToPipeSymmetric Then
                                                j.SetDrawInsertableDirection()
                                                p1 = Document.Editor.Drag(j)
                                                If Not p1.Status = PromptStatus.OK Then
                                                    CancelDrawing()
                                                    Exit Sub
                                                End If
                                            End If
                                            j.SetDrawConnectionAngle(f(insetable.InsertToPipeConnection))

                                            p1 = Document.Editor.Drag(j)
                                            If Not p1.Status = PromptStatus.OK Then
                                                CancelDrawing()
                                                Exit Sub
                                            End If

                                            FittingUserControl.SaveSystem = p.System

                                            isPoint2 = True

                                        End If

                                    Next

                                    If Not isPoint2 Then
                                        'hiba
                                        MsgBox("Az idom nem helyezhető a csőre!")
                                        CancelDrawing()
                                        ' As with a failed connection above, the attempt is
                                        ' cancelled and the next placement starts.
                                        Continue Do
                                    End If


                                    isPoint = False


                                End If
                            End If

                        End If
                    End If

                    'End drawing
                    If isPoint Then

                        ' The height for the angle step comes from the control's elevation.
                        j.SetDrawAngle(EQFitting.Elevation)
                        p1 = Document.Editor.Drag(j)
                        If Not p1.Status = PromptStatus.OK Then
                            CancelDrawing()
                            ' Exit Do after a cancel ends the command without showing the form
                            ' again.
                            Exit Do
                        End If
                    End If

                    ' The control gets the object before Store writes it.
                    EQFitting.BeforeCommit(j.Object)

                    j.Store()

                    If Not j.Object Is Nothing Then
                        Dim pDI As PostDrawingIntf = j.Object.PostDraving
                        If Not pDI Is Nothing Then
                            If Not DialogResult.OK = pDI.Run(j.Object) Then
                                CancelDrawing()
                                Exit Do
                            End If
                        End If
                    End If

                    EndDrawing()
                Catch ex As Exception
                    CancelDrawing()
                    ErrorHandler.Instance.ErrorMessage(ex, vbOKOnly)
                    Exit Do
                End Try

            Loop
        End Sub
        ''' <summary>
        ''' Shows the dialog only; its result is not used and nothing is drawn here.
        ''' </summary>
        Public Sub DefineLaminatedStructures()
            Dim Form As LaminatedForm = New LaminatedForm
            VersionShift.ShowModal(Form, True)
        End Sub
        ''' <summary>
        ''' Shows the dialog only; its result is not used and nothing is drawn here.
        ''' </summary>
        Public Sub DefineOpenings()
            Dim Form As OpeningForm = New OpeningForm
            VersionShift.ShowModal(Form, True)
        End Sub
        ''' <summary>
        ''' Creates a room from one imported grid row. Unless areaseld is set, the user draws wall
        ''' curves, each continuing from the last, until they close. Row cells then fill the room
        ''' data, with defaults for empty or unparsable cells, and the stamp is dragged into place.
        ''' On success succ becomes 1 and the row turns light green; an Esc while drawing throws
        ''' into the outer Catch, which cancels.
        ''' </summary>
        Public Sub DrawRoomWW_NotPoly(ByVal id As String, ByVal path As String, ByVal row As System.Windows.Forms.DataGridViewRow, ByVal areaseld As Boolean, ByVal roomnumber As String, ByVal roomname As String, ByVal roomtype As Integer, ByVal floortemp As String, ByRef succ As Integer)
            StartDrawing()
            Try
                Dim roomnum As Integer
                Dim area As Double
                Dim roomheight As Integer = 2700
                Dim heatingpower As Integer
                Dim temperature As Integer
                Dim heatload As Integer
                Dim filtrationvalue As Double


                Dim j As EdgeJig = New EdgeJig(102, 1)
                roomnum = 0
                Dim pr As PromptResult
                Dim r As Objects.Room
                Dim ClosingFail As Boolean = False

                'kirajzolás
                If areaseld = False Then
                    While ClosingFail = False

                        ' cancelled and stored are reset for every wall.
                        Dim cancelled As Boolean = False
                        Dim stored As Boolean = False
                        If stored = False Then
                            roomnum = roomnum + 1
                            j.SetStart()
                            ' Only the first wall asks for a start point; later walls continue
                            ' from the end of the previous one.
                            If roomnum = 1 Then
                                pr = Document.Editor.Drag(j)

                                If Not pr.Status = PromptStatus.OK Then
                                    cancelled = True
                                End If
                            Else
                                j.SetContinue()
                            End If
                            If cancelled = False Then
                                j.SetEndEx()
                                pr = Document.Editor.Drag(j)

                                If Not pr.Status = PromptStatus.OK Then
                                    cancelled = True
                                End If
                            End If

                            If cancelled = True Then
                                ' AbortCurve discards the wall being dragged before the exception
                                ' below ends the command.
                                j.AbortCurve()
                            Else
                                stored = j.StoreCurve()
                            End If
                        End If

                        If cancelled = True Then
                            Throw New Exception("Rajzolás megszakítva")
                        End If

                        ' CreatePolygon returning True means the outline closed and ends the loop.
                        ' False, or an exception, shows the not-closed alert and another wall is
                        ' drawn.
                        If cancelled = False And stored = True Then
                            ClosingFail = False
                            Try
                                ClosingFail = j.CreatePolygon(False, 0)
                            Catch ex As Exception

                            End Try
                            If ClosingFail = False Then
                                Autodesk.AutoCAD.ApplicationServices.Core.Application.ShowAlertDialog("A szerkesztett vonallánc (fal) nem záródik!")
                            End If
                        End If
                    End While
                End If

                'befoglaló készítése
                r = New Objects.Room() 'létrehozzuk a szobát

                area = 0

                ' An empty area cell is written back as "0" in the grid itself, because the stamp
                ' later calls ToString on this cell.
                If row.Cells(1).Value Is Nothing Then
                    row.Cells(1).Value = "0"
                End If
                ' The typed area is kept as WWArea. When the outline was drawn, Area is replaced
                ' by the polygon area converted from mm² to m² and rounded to one decimal, e.g.
                ' 12,345,678 mm² gives 12.3.
                Try
                    area = CDbl(row.Cells(1).Value.ToString)
                    r.SetValue("WWArea", area) 'eredeti beadott terület.
                Catch ex As Exception

                End Try

                If Not areaseld Then
                    area = Math.Round(j.Polygon.Area() / 1000000.0, 1) 'számított terület
                End If
                r.SetValue("Area", area)

                r.SetValue("SunHeatingPower_Value", 0)
                r.SetValue("SunHeatingPower", False)

                ' The cells below are read with CInt or CDbl in the current culture, and any
                ' failure keeps the default. The defaults are heating power 0, temperature 20 (a
                ' "0" cell also keeps 20), heat load 0, cooling temperature 26, filtration 0 and
                ' outer temperature 0.
                heatingpower = 0
                If Not row.Cells(4).Value Is Nothing Then
                    If row.Cells(4).Value.ToString <> "" Then
                        Try
                            heatingpower = CInt(row.Cells(4).Value)
                        Catch ex As Exception

                        End Try

                    End If
                End If

                r.SetValue("HeatingPower", heatingpower)


                temperature = 20
                If Not row.Cells(5).Value Is Nothing Then
                    If row.Cells(5).Value.ToString <> "" Then
                        If row.Cells(5).Value.ToString <> "0" Then
                            Try
                                temperature = CInt(row.Cells(5).Value)
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                End If

                r.SetValue("Temperature", temperature)


                r.SetValue("RoomType", roomtype)

                If Not row.Cells(3).Value Is Nothing Then
                    If row.Cells(3).Value.ToString <> "" Then
                        r.SetValue("WWRoomType", row.Cells(3).Value.ToString)
                    End If
                End If


                heatload = 0
                If Not row.Cells(6).Value Is Nothing Then
                    If row.Cells(6).Value.ToString <> "" Then
                        Try
                            heatload = CInt(row.Cells(6).Value)
                        Catch ex As Exception

                        End Try
                    End If
                End If
                r.SetValue("HeatLoad", heatload)

                ' heatload is reused as a scratch variable for the cooling temperature and later
                ' the outer temperature.
                heatload = 26
                If Not row.Cells(7).Value Is Nothing Then
                    If row.Cells(7).Value.ToString <> "" Then
                        Try
                            heatload = CInt(row.Cells(7).Value)
                        Catch ex As Exception

                        End Try
                    End If
                End If
                r.SetValue("CoolingTemp", heatload)


                filtrationvalue = 0
                If Not row.Cells(8).Value Is Nothing Then
                    If row.Cells(8).Value.ToString <> "" Then
                        Try
                            filtrationvalue = CDbl(row.Cells(8).Value)
                        Catch ex As Exception

                        End Try
                    End If
                End If
                r.SetValue("FiltrationValue", filtrationvalue)

                heatload = 0
                If Not row.Cells(9).Value Is Nothing Then
                    If row.Cells(9).Value.ToString <> "" Then
                        Try
                            heatload = CInt(row.Cells(9).Value)
                        Catch ex As Exception

                        End Try
                    End If
                End If
                r.SetValue("OuterTemperature", heatload) 'beadott külső hőmérséklet

                ' Room height is entered in metres and stored in millimetres, e.g. 2.75 gives
                ' 2750; the default is 2700.
                roomheight = 2700
                If Not row.Cells(2).Value Is Nothing Then
                    If row.Cells(2).Value.ToString <> "" Then
                        Try
                            roomheight = CInt(CDbl(row.Cells(2).Value) * 1000)
                        Catch ex As Exception

                        End Try
                    End If
                End If
                r.SetValue("RoomHeight", roomheight)


                r.SetValue("WWSourceFile", path)
                r.SetValue("WWSourceItemID", id)
                ' An empty room number is stored, and stamped, as 0.
                If roomnumber = "" Then
                    roomnumber = "0"
                End If
                r.SetValue("RoomNumber", roomnumber)


                r.SetValue("RoomName", roomname)
                r.SetValue("FloorName", "")
                r.SetValue("FloorU", 0)
                r.SetValue("FloorTemperature", floortemp)
                r.SetValue("RoofName", "")
                r.SetValue("RoofU", 0)
                r.SetValue("RoofTemperature", "")
                ' WWGrArea records whether Area came from a drawn outline rather than the typed
                ' value.
                r.SetValue("WWGrArea", Not areaseld)


                'menti a falakat
                If areaseld = False Then
                    r.UpdateWallsWW(j)
                End If

                'befoglaló
                j.SetStamp(Me.RoomStampText(Nothing, r, roomnumber & " " & roomname, CStr(temperature), row.Cells(1).Value.ToString), 125, 0)


                ' The stamp shows the typed area in parentheses after the room area, with text
                ' height 125, and this drag places it.
                pr = Document.Editor.Drag(j)
                If Not pr.Status = PromptStatus.OK Then
                    CancelDrawing()
                    Exit Sub
                End If

                ' The jig's outline and stamp become a block named room, and the room goes on
                ' layer 102.
                r.SetBlock(j.CreateBlockTableRecord("room", Nothing))
                Objects.WrapperCache.Instance.Modified(Instance.Document, r)
                SetLayer(r, 102)


                EndDrawing()
                succ = 1
                row.DefaultCellStyle.BackColor = System.Drawing.Color.LightGreen

            Catch ex As Exception
                CancelDrawing()
                ErrorHandler.Instance.ErrorMessage(ex, vbOKOnly)
            End Try
        End Sub

        ''' <summary>
        ''' Updates the room whose WWSourceItemID matches id from a grid row. succ doubles as the
        ''' found flag, so it must not arrive as 1, and it leaves as 1 only when the room was found
        ''' and updated. Unlike the draw path, only non-empty cells that parse overwrite room
        ''' values. Area and calculated power are not recomputed, and the stamp is rewritten at the
        ''' end.
        ''' </summary>
        Public Sub EditRoomWW(ByVal id As String, ByVal path As String, ByVal row As System.Windows.Forms.DataGridViewRow, ByVal areaseld As Boolean, ByRef succ As Integer)
            StartDrawing()
            Try
                Dim roomheight As Integer = 2700
                Dim heatingpower As Integer
                Dim temperature As Integer
                Dim heatload As Integer
                Dim r As Objects.Room
                Dim area As Double
                Dim stamp As Autodesk.AutoCAD.DatabaseServices.MText
                Dim aktid As ObjectId
                Dim aktor As WeltaVex.Objects.Wrapper
                Dim allobj As ObjectIdCollection
                allobj = WeltaVex.AcadHelper.GetEntities(Document, "") 'kijelölt elemek

                ' Every entity returned by GetEntities gets its own cache bracket inside the
                ' drawing session. The id test uses = on strings, so it ignores case under Option
                ' Compare Text.
                For Each o As ObjectId In allobj
                    aktid = o
                    Objects.WrapperCache.Instance.StartCache(Document)
                    aktor = Objects.WrapperCache.Instance.Retrieve(Instance.Document, aktid, False)
                    If aktor IsNot Nothing Then
                        If aktor.GetType Is GetType(Objects.Room) Then
                            r = CType(aktor, Objects.Room)
                            If Not r Is Nothing Then
                                If r.WWSourceItemID = id Then
                                    succ = 1
                                    ' The bracket is closed here because Exit For skips the
                                    ' closing call after the If.
                                    Objects.WrapperCache.Instance.EndCache(Document)
                                    Exit For
                                End If
                            End If

                        End If
                    End If
                    Objects.WrapperCache.Instance.EndCache(Document)
                Next

                ' succ is reset so it ends as 1 only after the update below completes.
                If succ = 1 Then
                    succ = 0


                    'területszámítás workaroundal
                    area = 0
                    If row.Cells(1).Value Is Nothing Then
                        row.Cells(1).Value = "0"
                    End If
                    Try
                        area = CDbl(row.Cells(1).Value.ToString)
                        r.SetValue("WWArea", area) 'eredeti beadott terület.
                    Catch ex As Exception

                    End Try

                    'ez meghagyható kézzel
                    If row.Cells(3).Value IsNot Nothing Then
                        If row.Cells(3).Value.ToString <> "" Then
                            r.SetValue("WWRoomType", row.Cells(3).Value.ToString)
                        End If
                    End If

                    'ezek felül kell, hogy irják
                    heatingpower = 0
                    If row.Cells(4).Value IsNot Nothing Then
                        If row.Cells(4).Value.ToString <> "" Then
                            Try
                                heatingpower = CInt(row.Cells(4).Value)
                                r.SetValue("HeatingPower", heatingpower)
                            Catch ex As Exception

                            End Try
                        End If
                    End If

                    temperature = 20
                    If row.Cells(5).Value IsNot Nothing Then
                        If row.Cells(5).Value.ToString <> "" Then
                            Try
                                temperature = CInt(row.Cells(5).Value)
                                r.SetValue("Temperature", temperature)
                            Catch ex As Exception

                            End Try
                        End If
                    End If

                    heatload = 0
                    If row.Cells(6).Value IsNot Nothing Then
                        If row.Cells(6).Value.ToString <> "" Then
                            Try
                                heatload = CInt(row.Cells(6).Value)
                                r.SetValue("HeatLoad", heatload)
                            Catch ex As Exception

                            End Try
                        End If
                    End If

                    If row.Cells(7).Value IsNot Nothing Then
                        If row.Cells(7).Value.ToString <> "" Then
                            Try
                                heatload = CInt(row.Cells(7).Value)
                                r.SetValue("CoolingTemp", heatload)
                            Catch ex As Exception

                            End Try
                        End If
                    End If

                    If row.Cells(8).Value IsNot Nothing Then
                        If row.Cells(8).Value.ToString <> "" Then
                            Try
                                r.SetValue("FiltrationValue", CDbl(row.Cells(8).Value))
                            Catch ex As Exception

                            End Try
                        End If
                    End If

                    If row.Cells(9).Value IsNot Nothing Then
                        If row.Cells(9).Value.ToString <> "" Then
                            Try
                                r.SetValue("OuterTemperature", CDbl(row.Cells(9).Value)) 'beadott külső hőmérséklet
                            Catch ex As Exception

                            End Try
                        End If
                    End If

                    roomheight = 2700
                    If row.Cells(2).Value IsNot Nothing Then
                        If row.Cells(2).Value.ToString <> "" Then
                            Try
                                roomheight = CInt(CDbl(row.Cells(2).Value) * 1000)
                                r.SetValue("RoomHeight", roomheight)
                            Catch ex As Exception

                            End Try
                        End If
                    End If

                    r.Modified(Document)

                    ' The stamp is opened for write and its text is rebuilt from the room, with
                    ' the stored typed area in parentheses.
                    stamp = GetStamp(r)
                    stamp.UpgradeOpen()
                    Dim trstring As String = ""
                    stamp.Contents = RoomStampText(Nothing, r, r.RoomNumber & " " & r.RoomName, r.Temperature.ToString, r.WWArea.ToString)
                    stamp.Draw()

                    succ = 1
                End If

                EndDrawing()
            Catch ex As Exception
                CancelDrawing()
                ErrorHandler.Instance.ErrorMessage(ex, vbOKOnly)
            End Try
        End Sub


        ''' <summary>
        ''' Room drawing loop: each pass shows the room form, then a wall form before every wall.
        ''' Retry cancels the session and restarts from the room form, and Cancel ends the command.
        ''' Each drawn wall adds the form's wall description to Walls in the same order as the
        ''' stored curves, which UpdateWalls pairs up. An exception cancels and re-shows the room
        ''' form; success leaves after one room.
        ''' </summary>
        Public Sub DrawRoom()
            Dim form As RoomForm = New RoomForm
            form.Initialize()
            Do
                If Not DialogResult.OK = VersionShift.ShowModal(form, True) Then
                    Exit Sub
                End If

                StartDrawing()

                Try
                    Dim area As Double 'terület

                    Dim j As EdgeJig = New EdgeJig(102, 0)

                    Dim pr As PromptResult

                    Dim ClosingFail As Boolean = False

                    'kirajzolás

                    Dim retry As Boolean = False

                    Dim wallform As DrawWallForm = New DrawWallForm
                    Dim Walls As List(Of RoomForm.WallStr) = New List(Of RoomForm.WallStr)
                    wallform.Initialize(form)
                    While ClosingFail = False
                        Select Case VersionShift.ShowModal(wallform, True)
                            Case DialogResult.Retry
                                retry = True
                                CancelDrawing()
                                Exit While
                            Case DialogResult.Cancel
                                CancelDrawing()
                                Exit Sub
                            Case Else

                        End Select

                        Dim cancelled As Boolean = False
                        ' When the wall form reports the outline ended, no wall is drawn and the
                        ' closing check runs at once.
                        Dim stored As Boolean = wallform.Ended
                        If stored = False Then
                            ' Each wall asks for its own start and end point, plus an arc drag
                            ' when the wall form asks for one. Esc at any of these discards only
                            ' that wall, and the wall form is shown again.
                            j.SetStart()

                            pr = Document.Editor.Drag(j)


                            If Not pr.Status = PromptStatus.OK Then
                                cancelled = True
                            End If
                            If cancelled = False Then
                                j.SetEndEx()
                                pr = Document.Editor.Drag(j)

                                If Not pr.Status = PromptStatus.OK Then
                                    cancelled = True
                                End If
                            End If
                            If cancelled = False Then
                                If wallform.Arc Then
                                    j.SetArc()
                                    pr = Document.Editor.Drag(j)
                                    If Not pr.Status = PromptStatus.OK Then
                                        cancelled = True
                                    End If
                                End If
                            End If

                            If cancelled = True Then
                                j.AbortCurve()
                            Else
                                ' The wall description is added alongside StoreCurve, so Walls and
                                ' the jig's curves keep the same count.
                                Walls.Add(form(wallform.Wall))
                                stored = j.StoreCurve()
                            End If

                        End If

                        If cancelled = False And stored = True Then
                            ClosingFail = False
                            Try
                                ClosingFail = j.CreatePolygon(False, 0)
                            Catch ex As Exception

                            End Try

                            ' A failed closing resets Ended so the next wall-form pass keeps
                            ' drawing walls.
                            If ClosingFail = False Then
                                Autodesk.AutoCAD.ApplicationServices.Core.Application.ShowAlertDialog("A szerkesztett vonallánc (fal) nem záródik!")
                                wallform.Ended = False
                            End If
                        End If
                    End While

                    If retry Then
                        Continue Do
                    End If


                    'befoglaló készítése
                    area = Math.Round(j.Polygon.Area() / 1000000.0, 1) 'számított terület


                    Dim r As Objects.Room 'létrehozzuk a szobát
                    r = New Objects.Room()

                    r.Initialize(form)
                    r.SetValue("Area", area)

                    'ha vannak fal objektumok, annak megfelelő falakat összekapcsolja a Room struktúra falaival!!!

                    r.UpdateWalls(form, Walls, j)
                    Dim sunpower_value As Double = 0
                    ' Heating power is calculated after the walls are linked to the room. It is
                    ' stored together with the value left in sunpower_value.
                    Dim heatingpower As Double = r.CalculatePower(sunpower_value)
                    r.SetValue("SunHeatingPower_Value", sunpower_value)
                    r.SetValue("HeatingPower", heatingpower) 'számított
                    j.SetStamp(Me.RoomStampText(form, r, "", "", ""), form.FontSize, 0)

                    pr = Document.Editor.Drag(j)
                    If Not pr.Status = PromptStatus.OK Then
                        CancelDrawing()
                        Exit Sub
                    End If

                    r.SetBlock(j.CreateBlockTableRecord("room", Nothing))
                    Objects.WrapperCache.Instance.Modified(Instance.Document, r)
                    SetLayer(r, 102)


                    EndDrawing()

                    Exit Do 'kellett volna egy folyamatos rajzoláshoz; ha exit do, akkor használhatjuk közben az autocad funkcióit, ha Do-ban vagyunk akkor működik az UNDO funkció

                Catch ex As Exception
                    CancelDrawing()
                    ErrorHandler.Instance.ErrorMessage(ex, vbOKOnly)
                    Continue Do
                End Try

            Loop
        End Sub

        ''' <summary>
        ''' Works in two sessions. The first corrects the room and reads it, with its stamp height,
        ''' into the form. The second runs after OK: it re-retrieves the room by id, applies the
        ''' form, recalculates power and rewrites the stamp. An error in the second phase re-shows
        ''' the same form with the user's values still in it.
        ''' </summary>
        Public Sub EditRoom(ByVal Id As ObjectId)
            Dim form As RoomForm = New RoomForm


            StartDrawing()

            Try
                Dim r As Objects.Room = TryCast(Objects.WrapperCache.Instance.Retrieve(Instance.Document, Id, False), Objects.Room)
                If r Is Nothing Then
                    CancelDrawing()
                    Exit Sub
                End If
                r.Correct(Instance.Document)

                ' The form is initialized with the room, then the assignments below copy the
                ' stored values into its fields.
                form.Initialize(r)
                form.RoomName = r.RoomName
                form.Number = r.RoomNumber

                form.RoomType = r.RoomType
                form.Temperature = r.Temperature
                form.HeatLoad = r.HeatLoad
                form.CoolingTemp = r.CoolingTemp
                form.OuterTemperature = r.OuterTemperature
                form.RoomHeight = r.RoomHeight
                form.TimeFactor = r.TimeFactor
                form.OtherPower = r.OtherPower

                form.SunHeatingPower = r.SunHeatingPower
                form.FloorTemperature = r.FloorTemperature
                form.FloorName = r.FloorName
                form.FloorU = r.FloorU
                form.RoofTemperature = r.RoofTemperature
                form.RoofName = r.RoofName
                form.RoofU = r.RoofU
                form.Filtration = r.Filtration
                form.FiltrationValue = r.FiltrationValue
                form.FiltrationPerson = r.FiltrationPerson

                form.FontSize = GetStamp(r).TextHeight

                EndDrawing()
            Catch ex As Exception
                CancelDrawing()
                ErrorHandler.Instance.ErrorMessage(ex, vbOKOnly)
                Exit Sub
            End Try

            Do
                If Not DialogResult.OK = VersionShift.ShowModal(form, True) Then
                    Exit Sub
                End If


                StartDrawing()

                Try

                    ' The room is fetched again because the first session's cache was closed by
                    ' EndDrawing.
                    Dim r As Objects.Room = TryCast(Objects.WrapperCache.Instance.Retrieve(Instance.Document, Id, False), Objects.Room)
                    If r Is Nothing Then
                        CancelDrawing()
                        Exit Sub
                    End If

                    r.Initialize(form)

                    r.UpdateWalls(form)
                    Dim sunpower_value As Double = 0
                    Dim heatingpower As Double = r.CalculatePower(sunpower_value)
                    r.SetValue("SunHeatingPower_Value", sunpower_value)
                    r.SetValue("HeatingPower", heatingpower) 'számított


                    r.Modified(Document)
                    Dim stamp As MText = GetStamp(r)
                    stamp.UpgradeOpen()
                    stamp.TextHeight = form.FontSize
                    Dim trstring As String = ""
                    ' Rooms imported from XML keep showing their typed area in parentheses on the
                    ' stamp.
                    If r.FromWWXml Then
                        trstring = r.WWArea.ToString
                    End If

                    stamp.Contents = RoomStampText(form, r, "", "", trstring)
                    stamp.Draw()
                    EndDrawing()
                    Exit Do 'kellett volna egy folyamatos rajzoláshoz; ha exit do, akkor használhatjuk közben az autocad funkcióit, ha Do-ban vagyunk akkor működik az UNDO funkció
                Catch ex As Exception
                    CancelDrawing()
                    ErrorHandler.Instance.ErrorMessage(ex, vbOKOnly)
                    Continue Do
                End Try
            Loop
        End Sub

        ''' <summary>
        ''' A fictive roof skips drawing and keeps the area typed in the form. Otherwise the outline
        ''' is drawn segment by segment until closed, built at the roof height, and measured in m²
        ''' to one decimal. Esc at the start point ends through Exit Do, later Esc exits directly,
        ''' and an exception re-shows the form.
        ''' </summary>
        Public Sub DrawRoof()
            Dim form As RoofForm = New RoofForm

            form.Initialize()
            Do

                If Not DialogResult.OK = VersionShift.ShowModal(form, True) Then
                    Exit Sub
                End If

                StartDrawing()
                Try
                    Dim area As Double 'terület

                    Dim j As EdgeJig = New EdgeJig(201, 0)

                    area = form.Area

                    Dim pr As PromptResult

                    If Not form.Fictive Then
                        j.SetStart()
                        pr = Document.Editor.Drag(j)
                        If Not pr.Status = PromptStatus.OK Then
                            CancelDrawing()
                            Exit Do
                        End If

                        Dim closed As Boolean = False
                        Dim c As Point3d = j.StartPoint
                        Do
                            j.SetEnd()
                            pr = Document.Editor.Drag(j)
                            If Not pr.Status = PromptStatus.OK Then
                                CancelDrawing()
                                Exit Sub
                            Else
                                j.StoreCurve()
                            End If

                            closed = j.GetClosed()
                        Loop While Not closed
                        ' The polygon, and later the stamp, are both placed at the form's roof
                        ' height.
                        j.CreatePolygon(False, form.RoofHeight)

                        area = Math.Round(j.Polygon.Area() / 1000000.0, 1) 'számított terület
                    End If

                    Dim r As Objects.Roof
                    r = New Objects.Roof()
                    r.Initialize(form)
                    r.SetValue("Area", area)
                    r.SetValue("WaterQty", form.WaterQty)


                    j.SetStamp(Me.RoofStampText(form, r), form.FontSize, form.RoofHeight)


                    pr = Document.Editor.Drag(j)
                    If Not pr.Status = PromptStatus.OK Then
                        CancelDrawing()
                        Exit Sub
                    End If

                    ' Block named roof, on layer 201.
                    r.SetBlock(j.CreateBlockTableRecord("roof", Nothing))
                    Objects.WrapperCache.Instance.Modified(Instance.Document, r)
                    SetLayer(r, 201)

                    EndDrawing()
                    Exit Do 'kellett volna egy folyamatos rajzoláshoz; ha exit do, akkor használhatjuk közben az autocad funkcióit, ha Do-ban vagyunk akkor működik az UNDO funkció

                Catch ex As Exception
                    CancelDrawing()
                    ErrorHandler.Instance.ErrorMessage(ex, vbOKOnly)
                    Continue Do
                End Try

            Loop
        End Sub

        ''' <summary>
        ''' Same two-session pattern as EditRoom but without a retry loop; an error in either phase
        ''' ends the command.
        ''' </summary>
        Public Sub EditRoof(ByVal Id As ObjectId)
            Dim form As RoofForm = New RoofForm

            StartDrawing()
            Try
                Dim r As Objects.Roof = TryCast(Objects.WrapperCache.Instance.Retrieve(Instance.Document, Id, False), Objects.Roof)
                If r Is Nothing Then
                    CancelDrawing()
                    Exit Sub
                End If

                form.Initialize(r)
                form.RoofGrad = r.RoofGrad
                form.RoofGradRad = r.RoofGradRad
                form.RoofHeight = r.RoofHeight
                form.RoofType = r.RoofType
                form.Runoff = r.Runoff
                form.RoofPlusRain = r.RoofPlusRain
                ' The stamp height is rounded to Integer for this form.
                form.FontSize = CInt(GetStamp(r).TextHeight)
                EndDrawing()
            Catch ex As Exception
                CancelDrawing()
                ErrorHandler.Instance.ErrorMessage(ex, vbOKOnly)
                Exit Sub
            End Try

            If Not DialogResult.OK = VersionShift.ShowModal(form, True) Then
                Exit Sub
            End If


            StartDrawing()

            Try

                Dim r As Objects.Roof = TryCast(Objects.WrapperCache.Instance.Retrieve(Instance.Document, Id, False), Objects.Roof)
                If r Is Nothing Then
                    CancelDrawing()
                    Exit Sub
                End If

                r.Initialize(form)
                r.Modified(Document)
                Dim stamp As MText = GetStamp(r)
                stamp.UpgradeOpen()
                stamp.TextHeight = form.FontSize
                stamp.Contents = RoofStampText(form, r)
                stamp.Draw()
                EndDrawing()
            Catch ex As Exception
                CancelDrawing()
                ErrorHandler.Instance.ErrorMessage(ex, vbOKOnly)

            End Try

        End Sub

        ''' <summary>
        ''' Finds the block reference whose handle is the wrapper's handle. It then returns, opened
        ''' for read, the first MText in that block that is not erased, so callers must call
        ''' UpgradeOpen before changing it. Throws when no such text exists, and needs an open
        ''' drawing session because it goes through Trans.
        ''' </summary>
        Private Function GetStamp(ByVal w As Objects.Wrapper) As MText
            Dim stampid As ObjectId = Me.Document.Database.GetObjectId(False, w.Handle, 0)
            Using br As BlockReference = TryCast(Trans.GetObject(stampid, OpenMode.ForRead, False), BlockReference)
                Using btr As BlockTableRecord = TryCast(Trans.GetObject(br.BlockTableRecord, OpenMode.ForRead, False), BlockTableRecord)
                    Dim ret As MText = Nothing
                    If Not btr Is Nothing Then
                        For Each id As ObjectId In btr
                            ret = TryCast(Trans.GetObject(id, OpenMode.ForRead), MText)
                            If Not ret Is Nothing AndAlso Not ret.IsErased Then Exit For
                        Next
                    End If

                    If ret Is Nothing Then
                        Throw New Exception("Block is not valid!")
                    End If
                    Return ret
                End Using
            End Using
        End Function

        ''' <summary>
        ''' With a form, the name and temperature come from the form and the passed ones are
        ''' ignored; power, load and area always come from the room. A non-empty areastring follows
        ''' the room area in parentheses. For example, Area 12.3 with areastring 12.5 shows 12.3
        ''' (12.5).
        ''' </summary>
        Private Function RoomStampText(ByVal form As RoomForm, ByVal room As Objects.Room, Optional ByVal namestring As String = "", Optional ByVal temperaturestring As String = "", Optional ByVal areastring As String = "") As String
            Dim roomtemp As Double
            If Not form Is Nothing Then
                namestring = form.Number & " " & form.RoomName
                roomtemp = form.Temperature 'hőmérséklet a formról
                temperaturestring = roomtemp.ToString
            End If

            If Not areastring = "" Then areastring = " (" & areastring & ")"


            Return namestring & vbNewLine & "Hőszükséglet: " & room.HeatingPower.ToString & "W" & vbNewLine & "Hőterhelés " & room.HeatLoad.ToString & "W" & vbNewLine & "Hőmérséklet: " & temperaturestring & "°C" & vbNewLine & "Terület: " & room.Area.ToString & areastring & "m²"
        End Function

        ''' <summary>
        ''' The water quantity line replaces the area line whenever the roof has a water quantity.
        ''' </summary>
        Private Function RoofStampText(ByVal form As RoofForm, ByVal roof As Objects.Roof) As String

            If roof.HasWaterQty Then
                Return "Vízmennyiség: " & roof.RoofWaterQty.ToString & "l/s"
            End If

            Return "Terület: " & roof.Area.ToString & "m²"
        End Function

        ''' <summary>
        ''' Draws a heating zone for room r. Its outline comes from the room when UseWhole is set,
        ''' or is drawn, with an optional arc on each segment. The connection point, direction and
        ''' stamp are then dragged in that order, and the zone is linked to the room both ways.
        ''' Errors re-show the form; success or Esc ends.
        ''' </summary>
        Public Sub DrawFloorHeating(ByVal r As Objects.Room)
            Dim form As FloorHeatingForm = New FloorHeatingForm
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Instance.Document

            Objects.WrapperCache.Instance.StartCache(doc)
            Try
                r.Correct(doc)
            Finally
                Objects.WrapperCache.Instance.EndCache(doc)
            End Try

            form.Initialize(r)
            Do
                If Not DialogResult.OK = VersionShift.ShowModal(form, True) Then
                    Exit Sub
                End If

                StartDrawing()
                Try
                    Dim j As EdgeJig = New EdgeJig(101, 0)

                    If Not form.UseWhole Then
                        j.SetStart()
                        Dim pr As PromptResult = Document.Editor.Drag(j)
                        If Not pr.Status = PromptStatus.OK Then
                            CancelDrawing()
                            Exit Sub
                        Else


                            Dim closed As Boolean = False
                            Dim c As Point3d = j.StartPoint
                            Do
                                j.SetEnd()
                                pr = Document.Editor.Drag(j)
                                If Not pr.Status = PromptStatus.OK Then
                                    CancelDrawing()
                                    Exit Sub
                                Else
                                    If form.Arc Then
                                        j.SetArc()
                                        pr = Document.Editor.Drag(j)
                                        If Not pr.Status = PromptStatus.OK Then
                                            CancelDrawing()
                                            Exit Sub
                                        End If
                                    End If
                                    j.StoreCurve()
                                End If

                                closed = j.GetClosed()
                            Loop While Not closed
                        End If
                    Else
                        ' UseWhole builds the outline from the room's own curves instead of asking
                        ' for points.
                        j.CreateCurvesFromRoom(r)
                    End If


                    Dim fh As Objects.FloorHeating = New Objects.FloorHeating()
                    fh.InitializeByForm(form)
                    fh.SetValue("Room", r.Handle.Value)

                    ' The connection point drag is given the pipe spacing taken from the form.
                    j.SetConnPoint(fh.Distance)
                    Dim pr1 As PromptResult = Document.Editor.Drag(j)
                    If Not pr1.Status = PromptStatus.OK Then
                        CancelDrawing()
                        Exit Sub
                    End If

                    j.CreatePolygon(False, 0)

                    fh.UpdateEdges(form, j)


                    ' The area, in m² rounded to one decimal from the polygon in mm², is set
                    ' before heating power and pressure drop are worked out.
                    fh.SetValue("Area", Math.Round(j.Polygon.Area() / 1000000.0, 1))

                    fh.UpdateHeatingPower()
                    fh.PressureDropCalculation()

                    j.SetConnDirection()
                    pr1 = Document.Editor.Drag(j)
                    If Not pr1.Status = PromptStatus.OK Then
                        CancelDrawing()
                        Exit Sub
                    End If

                    ' The zone takes the picked connection point and direction from the jig.
                    fh.InitByJig(j)

                    Dim stampstr As String = FloorHeatingStampText(form, fh)
                    j.SetStamp(stampstr, form.FontSize, 0)

                    pr1 = Document.Editor.Drag(j)
                    If Not pr1.Status = PromptStatus.OK Then
                        CancelDrawing()
                        Exit Sub
                    End If

                    fh.SetBlock(j.CreateBlockTableRecord("floorheating", form))
                    ' The room records the zone as its heater, and the zone stores the room's
                    ' handle, set above.
                    r.SetHeater(fh)

                    r.Modified(Document)
                    fh.Modified(Document)

                    SetLayer(fh, 101)

                    EndDrawing()

                Catch ex As Exception
                    CancelDrawing()
                    ErrorHandler.Instance.ErrorMessage(ex, vbOKOnly)

                    Continue Do
                End Try

                Exit Do
            Loop
        End Sub

        ''' <summary>
        ''' Draws a closed outline and makes a ceiling block from it, with the ZIGZAG pattern when
        ''' hatched. Returns the block reference's handle, or a zero handle when no block was made
        ''' or an error occurred. An Esc leaves through Exit Function, which returns the default
        ''' Handle.
        ''' </summary>
        Public Function DrawCeilingHeating(ByVal r As Objects.Room, ByVal hatched As Boolean) As Handle
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Instance.Document
            Dim block As BlockReference = Nothing

            Objects.WrapperCache.Instance.StartCache(doc)

            Try
                r.Correct(doc)
            Finally
                Objects.WrapperCache.Instance.EndCache(doc)
            End Try

            StartDrawing()
            Try
                Dim j As EdgeJig = New EdgeJig(101, 0)

                j.SetStart()
                Dim pr As PromptResult = Document.Editor.Drag(j)
                If Not pr.Status = PromptStatus.OK Then
                    CancelDrawing()
                    Exit Function
                End If

                Dim closed As Boolean = False
                Dim c As Point3d = j.StartPoint
                Do
                    j.SetEnd()
                    pr = Document.Editor.Drag(j)
                    If Not pr.Status = PromptStatus.OK Then
                        CancelDrawing()
                        Exit Function
                    Else
                        j.StoreCurve()
                    End If

                    closed = j.GetClosed()
                Loop While Not closed

                j.CreatePolygon(False, 0)

                ' Only one of the two pattern arguments is passed: the pattern name when hatched,
                ' otherwise Nothing.
                block = j.CreateCeilingBlockTableRecord("ceilingheatingcooling", If(hatched, "ZIGZAG", Nothing))
                EndDrawing()

            Catch ex As Exception
                CancelDrawing()
                ErrorHandler.Instance.ErrorMessage(ex, vbOKOnly)
            End Try

            If block Is Nothing Then
                Return New Handle(0)
            Else
                Return block.Handle
            End If
        End Function

        ''' <summary>
        ''' Two sessions as in EditRoom. The form is filled only when the zone's room still exists.
        ''' After OK the zone is re-read, updated from the form, and its power and pressure drop
        ''' recomputed, and the stamp text and height are rewritten.
        ''' </summary>
        Public Sub EditFloorHeating(ByVal Id As ObjectId)
            Dim form As FloorHeatingForm = New FloorHeatingForm

            StartDrawing()
            Try
                Dim fh As Objects.FloorHeating = TryCast(Objects.WrapperCache.Instance.Retrieve(Instance.Document, Id, False), Objects.FloorHeating)
                If fh Is Nothing Then
                    CancelDrawing()
                    Exit Sub
                End If
                ' The zone refers to its room by handle, stored when it was drawn.
                Dim room As Objects.Room = TryCast(Objects.WrapperCache.Instance.Retrieve(Me.Document, fh.Room, False), Objects.Room)
                If room IsNot Nothing Then
                    form.Initialize(room, fh)
                    form.FontSize = GetStamp(fh).TextHeight
                End If

                EndDrawing()
            Catch ex As Exception
                CancelDrawing()
                ErrorHandler.Instance.ErrorMessage(ex, vbOKOnly)
                Exit Sub
            End Try

            If Not DialogResult.OK = VersionShift.ShowModal(form, True) Then
                Exit Sub
            End If

            StartDrawing()

            Try
                Dim fh As Objects.FloorHeating = TryCast(Objects.WrapperCache.Instance.Retrieve(Instance.Document, Id, False), Objects.FloorHeating)
                If fh Is Nothing Then
                    CancelDrawing()
                    Exit Sub
                End If
                fh.InitializeByForm(form)
                fh.UpdateHeatingPower()
                fh.PressureDropCalculation()

                fh.Modified(Document)
                Dim stamp As MText = GetStamp(fh)
                stamp.UpgradeOpen()
                stamp.TextHeight = form.FontSize

                stamp.Contents = FloorHeatingStampText(form, fh)


                EndDrawing()
            Catch ex As Exception
                CancelDrawing()
                ErrorHandler.Instance.ErrorMessage(ex, vbOKOnly)
            End Try

        End Sub

        Private Function FloorHeatingStampText(ByVal form As FloorHeatingForm, ByVal fh As Objects.FloorHeating) As String
            Return "Fűtési teljesítmény: " & fh.HeatingPower.ToString & "W" & vbNewLine & "Terület: " & fh.Area.ToString & "m²" & vbNewLine & "Csőosztás: " & fh.Distance.ToString & "mm" & vbNewLine & "Átmérő: " & fh.Diameter.ToString & "mm" & vbNewLine & "Fektetési mód: " & form.PlacingModeName & vbNewLine & "Hossz: " & fh.PipeLength.ToString & "m"
        End Function

        ''' <summary>
        ''' Keeps one drawing session open across the modal dialog. A missing manifold or a
        ''' dismissed dialog ends the session without changes, and OK stores the mixing and box
        ''' choices.
        ''' </summary>
        Public Sub ShowFloorHeatingManifoldCollector(ByVal Id As ObjectId)
            Dim form As FloorHeatingManifoldForm = New FloorHeatingManifoldForm
            form.onlyshow = False
            StartDrawing()
            Try
                Dim fh As Objects.FloorHeatingManifold = TryCast(Objects.WrapperCache.Instance.Retrieve(Instance.Document, Id, False), Objects.FloorHeatingManifold)
                If fh Is Nothing Then
                    EndDrawing()
                    Exit Sub
                End If
                form.Initialize(fh)

                If Not DialogResult.OK = VersionShift.ShowModal(form, True) Then
                    EndDrawing()
                    Exit Sub
                End If

                fh.SetValue("FHMixing", form.Mixing)
                fh.SetValue("FHMBox", form.Box)

                fh.Modified(Document)
                EndDrawing()
            Catch ex As Exception
                CancelDrawing()
                ErrorHandler.Instance.ErrorMessage(ex, vbOKOnly)
            End Try
        End Sub

        ''' <summary>
        ''' Same flow as ShowFloorHeatingManifoldCollector, except that onlyshow is not set on the
        ''' form.
        ''' </summary>
        Public Sub AddItemsToFloorHeatingManifoldCollector(ByVal Id As ObjectId)
            Dim form As FloorHeatingManifoldForm = New FloorHeatingManifoldForm
            StartDrawing()
            Try
                Dim fh As Objects.FloorHeatingManifold = TryCast(Objects.WrapperCache.Instance.Retrieve(Instance.Document, Id, False), Objects.FloorHeatingManifold)
                If fh Is Nothing Then
                    EndDrawing()
                    Exit Sub
                End If
                form.Initialize(fh)

                If Not DialogResult.OK = VersionShift.ShowModal(form, True) Then
                    EndDrawing()
                    Exit Sub
                End If


                fh.SetValue("FHMixing", form.Mixing)
                fh.SetValue("FHMBox", form.Box)

                fh.Modified(Document)
                EndDrawing()
            Catch ex As Exception
                CancelDrawing()
                ErrorHandler.Instance.ErrorMessage(ex, vbOKOnly)
            End Try
        End Sub

        ''' <summary>
        ''' The calculation setup runs first, and a result of 0 stops before the manifold dialog
        ''' opens.
        ''' </summary>
        Public Sub EditFloorHeatingManifoldCollector(ByVal Id As ObjectId)
            Dim setup As FloorHeatingCalc = New FloorHeatingCalc
            If setup.FHCalc() = 0 Then
                Exit Sub
            End If
            ShowFloorHeatingManifoldCollector(Id)
        End Sub

        ''' <summary>
        ''' Calculates a move vector so that [points] lies under [lines]
        ''' </summary>
        ''' <param name="points">Points that should be moved</param>
        ''' <param name="lines">Lines they should be moved under</param>
        ''' <returns>The vector with wich the points should be moved</returns>
        ''' <remarks></remarks>
        Public Function InnerSmartResize(ByVal points As List(Of Point3d), ByVal lines As List(Of Line)) As Vector3d
            ' First, every point is shifted so points(0) sits on lines(0), extended. Then lines(0)
            ' is shifted through each later point i, and point i moves along that shifted line to
            ' where it crosses lines(i), which keeps points(0) on lines(0). Only the first
            ' crossing changes Move; after it, a crossing at zero distance throws. Parallel
            ' separate lines throw, and colinear ones are skipped. Example: points (0,0) and
            ' (10,0), vertical x=2 and horizontal y=3 give Move (2,3).
            Dim poz As Boolean
            Try
                Dim sub_ret As Integer
                Dim ct As Integer = points.Count
                Dim Move As Vector3d = GetVector(points(0), lines(0))
                ' The list is copied so the caller's points are not changed.
                points = New List(Of Point3d)(points)
                For k As Integer = 0 To points.Count - 1 Step 1
                    points(k) = points(k) + Move
                Next
                poz = False
                Dim i As Integer = 1
                Do
                    Dim Moves As Vector3d = points(0).GetVectorTo(points(i))
                    Dim LineA As Line = New Line(lines(0).StartPoint + Moves, lines(0).EndPoint + Moves)
                    sub_ret = IsIntersect(LineA, lines(i))
                    If sub_ret = 1 Then
                        Dim KivonVect As Vector3d = points(i).GetVectorTo(IntersectPoint(LineA, lines(i)))
                        If KivonVect.IsZeroLength(Tolerance) And poz Then
                            Throw New Exception
                        End If
                        If Not poz Then
                            poz = True
                            Move += KivonVect
                            For k As Integer = 0 To points.Count - 1 Step 1
                                points(k) = points(k) + KivonVect
                            Next
                        End If
                    ElseIf sub_ret = 0 Then
                        Throw New Exception
                    End If
                    i += 1
                Loop While i < ct
                Return Move
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Vector from point to its closest point on the line, extended beyond its ends.
        ''' </summary>
        Private Function GetVector(ByVal point As Point3d, ByVal line As Line) As Vector3d
            Return point.GetVectorTo(line.GetClosestPointTo(point, True))
        End Function

        ''' <summary>
        ''' Returns 1 for non-parallel lines, 0 for parallel separate lines and -1 for colinear
        ''' ones. Non-parallel lines that do not meet in 3D still count as 1.
        ''' </summary>
        Private Function IsIntersect(ByVal line1 As Line, ByVal line2 As Line) As Integer
            'ha metszik egymást akkor igaz, ellenkező esetben hamis értékkel tér vissza. Párhuzamos vonalak esetén a kolineáris állapotot vizsgálja.
            Dim geoline1 As Line3d = New Line3d(line1.StartPoint, line1.EndPoint)
            Dim geoline2 As Line3d = New Line3d(line2.StartPoint, line2.EndPoint)

            If geoline1.IsParallelTo(geoline2, Tolerance) Then
                If geoline1.IsColinearTo(geoline2, Tolerance) Then
                    Return -1
                Else
                    Return 0
                End If
            Else
                Return 1
            End If
        End Function

        ''' <summary>
        ''' Projects line2's start along line2's direction onto line1, extended; for crossing lines
        ''' in one plane that point is where they cross.
        ''' </summary>
        Private Function IntersectPoint(ByVal line1 As Line, ByVal line2 As Line) As Point3d
            'két vonal metszéspontjával tér vissza
            Return line1.GetClosestPointTo(line2.StartPoint, line2.StartPoint.GetVectorTo(line2.EndPoint), True)
        End Function

        ''' <summary>
        ''' Pre-multiplying the UCS matrix by its own inverse gives the identity, so the current UCS
        ''' becomes the world system.
        ''' </summary>
        Private Sub ResetElevation()
            Dim ed As Editor = Document.Editor
            ed.CurrentUserCoordinateSystem = ed.CurrentUserCoordinateSystem.PreMultiplyBy(ed.CurrentUserCoordinateSystem.Inverse)
        End Sub

        ''' <summary>
        ''' Moves the UCS origin by elev along the UCS Z axis and keeps the axes; calling it again
        ''' with -elev moves it back. Errors are written to the command line instead of thrown.
        ''' </summary>
        Private Sub SetElevation(ByVal elev As Double)
            Dim ed As Editor = Document.Editor
            Dim cs As CoordinateSystem3d = Document.Editor.CurrentUserCoordinateSystem.CoordinateSystem3d
            Try
                Dim pt As Point3d = cs.Origin + (cs.Zaxis * elev)
                cs = New CoordinateSystem3d(pt, cs.Xaxis, cs.Yaxis)

                Dim c As Matrix3d = ed.CurrentUserCoordinateSystem
                ed.CurrentUserCoordinateSystem = c.PreMultiplyBy(Matrix3d.AlignCoordinateSystem(c.CoordinateSystem3d.Origin, c.CoordinateSystem3d.Xaxis, c.CoordinateSystem3d.Yaxis, c.CoordinateSystem3d.Zaxis, cs.Origin, cs.Xaxis, cs.Yaxis, cs.Zaxis))
            Catch ex As System.Exception
                ed.WriteMessage(ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Crossing-window selection filtered by tvs. p is converted into UCS coordinates, and the
        ''' corners are half a unit either side along the current UCS X and Y axes.
        ''' </summary>
        Public Function GetSelection(ByVal ed As Editor, ByVal p As Point3d, ByVal tvs As TypedValue()) As PromptSelectionResult
            Dim filter As SelectionFilter = New SelectionFilter(tvs)
            Dim cs As CoordinateSystem3d = ed.CurrentUserCoordinateSystem.CoordinateSystem3d
            p = p.TransformBy(Document.Editor.CurrentUserCoordinateSystem.Inverse)
            Return ed.SelectCrossingWindow(p - 0.5 * cs.Xaxis - 0.5 * cs.Yaxis, p + 0.5 * cs.Xaxis + 0.5 * cs.Yaxis, filter)
        End Function

        ''' <summary>
        ''' Same window built with doc's editor; both corners also share the same half-unit offset
        ''' along Z.
        ''' </summary>
        Public Function GetSelection3D(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal p As Point3d, ByVal tvs As TypedValue()) As PromptSelectionResult
            Dim filter As SelectionFilter = New SelectionFilter(tvs)
            Dim cs As CoordinateSystem3d = doc.Editor.CurrentUserCoordinateSystem.CoordinateSystem3d
            p = p.TransformBy(doc.Editor.CurrentUserCoordinateSystem.Inverse)
            Return doc.Editor.SelectCrossingWindow(p - 0.5 * cs.Xaxis - 0.5 * cs.Yaxis - 0.5 * cs.Zaxis, p + 0.5 * cs.Xaxis + 0.5 * cs.Yaxis - 0.5 * cs.Zaxis, filter)
        End Function

        ''' <summary>
        ''' Active-document form of the overload below, guarded by a session check.
        ''' </summary>
        Public Function GetPipesUnder(ByVal p As Point3d) As List(Of Objects.Pipe)
            CheckDrawing()
            Return Me.GetPipesUnder(Document, p)
        End Function

        ''' <summary>
        ''' Only LINE entities are selected, and only those whose wrapper is a pipe are returned, so
        ''' arc pipes are not found here.
        ''' </summary>
        Public Function GetPipesUnder(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal p As Point3d) As List(Of Objects.Pipe)
            Dim ret As List(Of Objects.Pipe) = New List(Of Objects.Pipe)

            Dim pr As PromptSelectionResult = GetSelection3D(doc, p, New TypedValue() {New TypedValue(0, "LINE")})
            If pr.Status = PromptStatus.OK Then
                Dim objs As SelectionSet = pr.Value
                For Each so As SelectedObject In objs
                    Dim PS As Objects.Pipe = TryCast(Objects.WrapperCache.Instance.Retrieve(doc, so.ObjectId, False), Objects.Pipe)
                    If Not PS Is Nothing Then
                        ret.Add(PS)
                    End If
                Next
            End If
            Return ret
        End Function


        ''' <summary>
        ''' A fitting can be cut into pipe p when its insert connection exists and runs straight
        ''' through from connection 0 (Angle 180) with the same diameter. p's end 0 must also accept
        ''' connection 0. The fitting's position must be farther than the longer of the two
        ''' connection distances from both pipe ends; e.g. distances 25 and 30 with the fitting 28
        ''' from an end are rejected.
        ''' </summary>
        Public Function CanInsertToPipe(ByVal f As Objects.Fitting, ByVal p As Objects.Pipe) As Boolean
            If f Is Nothing OrElse p Is Nothing Then
                Return False
            End If
            Dim insetable As Objects.Insertable = CType(f, Objects.Insertable)
            If insetable Is Nothing OrElse Not insetable.CanInsertToPipe OrElse insetable.InsertToPipeConnection >= f.ConnectionCount Then
                Return False
            End If

            Dim f_con0 As Objects.FittingConnection = f(0)
            Dim f_con1 As Objects.FittingConnection = f(insetable.InsertToPipeConnection)

            If f_con1.Angle <> 180 OrElse Not f_con0.Diameter = f_con1.Diameter Then
                Return False
            End If

            If Not p(0).CanConnect(f, f_con0, True, False) Then
                Return False
            End If
            Dim max As Double = Math.Max(f_con0.Distance, f_con1.Distance)
            If Math.Min(f.Position.DistanceTo(p(0).Point), f.Position.DistanceTo(p(1).Point)) <= max Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Cuts pipe p around fitting f. Two new pipes of p's class copy its data: the first runs
        ''' from p's start to the insert connection, the second from connection 0 to p's end. f is
        ''' rotated onto the pipe direction, and p's outer neighbours move to the matching new pipe
        ''' ends. Then p is erased and f is linked between the two pieces; an open session is
        ''' required.
        ''' </summary>
        Public Sub InsertToPipe(ByVal f As Objects.Fitting, ByVal p As Objects.Pipe)
            CheckDrawing()
            If f Is Nothing Then Exit Sub
            If p Is Nothing Then Exit Sub

            If Not p Is Nothing Then
                f.SetValue("System", p.System)
                UpdateLayer(f)
            End If
            Dim insetable As Objects.Insertable = CType(f, Objects.Insertable)
            If Not insetable Is Nothing Then
                If Not insetable.CanInsertToPipe Then
                    Exit Sub
                End If

                Dim f_con0 As Objects.FittingConnection = f(0)
                Dim f_con1 As Objects.FittingConnection = f(insetable.InsertToPipeConnection)

                Dim np(1) As Objects.Pipe

                np(0) = CType(Activator.CreateInstance(p.GetType()), Objects.Pipe)
                np(0).InitializeByPipe(p)
                ' Each piece stops at the fitting's connection distance from the fitting position,
                ' measured along p's end vectors.
                np(0).CreateLine(p(0).Point, f.Position + f_con1.Distance * p(0).Vector)

                np(1) = CType(Activator.CreateInstance(p.GetType()), Objects.Pipe)
                np(1).InitializeByPipe(p)
                np(1).CreateLine(f.Position + f_con0.Distance * p(1).Vector, p(1).Point)

                ' A direction whose X and Y both round to zero at DELTA steps counts as vertical
                ' and needs a single turn about Y. Otherwise the fitting turns about Z to the plan
                ' direction, then tilts by the slope angle about the horizontal axis perpendicular
                ' to it.
                Dim v As Vector3d = p(1).Vector
                If Math.Round(v.X / DELTA, 0) = 0 And Math.Round(v.Y / DELTA, 0) = 0 Then
                    Dim afirst As Double = v.GetAngleTo(Vector3d.ZAxis, Vector3d.YAxis)
                    f.Rotate(-afirst + 3 * Math.PI / 2, Vector3d.YAxis, f.Position)
                Else
                    Dim projvector As New Vector3d(v.X, v.Y, 0)
                    Dim afirst As Double = projvector.GetAngleTo(Vector3d.XAxis, Vector3d.ZAxis)
                    f.Rotate(-afirst, Vector3d.ZAxis, f.Position)


                    Dim rotaxis As New Vector3d(-v.Y, v.X, 0)
                    Dim ang As Double = projvector.GetAngleTo(v, rotaxis)

                    f.Rotate(ang, rotaxis, f.Position)
                End If

                ' The neighbour at p's end i now links to end i of the new pipe i, with both sides
                ' written. A stored index outside the neighbour's connection count is ignored.
                For Each i As Integer In New Integer() {0, 1}
                    If p(i).isConnected Then
                        Dim ps As Objects.PipeSystem = TryCast(Objects.WrapperCache.Instance.Retrieve(Document, p(i).Connected, False), Objects.PipeSystem)
                        If Not ps Is Nothing Then
                            If ps.ConnectionCount > p(i).ConnectedIndex Then
                                Dim psc As Objects.PipeSystemConnection = ps(p(i).ConnectedIndex)
                                psc.SetValue("Connected", np(i).Handle.Value)
                                psc.SetValue("ConnectedIndex", i)
                                np(i)(i).SetValue("Connected", ps.Handle.Value)
                                np(i)(i).SetValue("ConnectedIndex", psc.Index)
                                psc.Owner.Modified(Document)
                            End If
                        End If
                    End If
                Next
                ' p is erased without touching connections after its neighbours were moved off it.
                ' The insert connection is then linked to the first piece's end 1, and connection
                ' 0 to the second piece's end 0.
                p.EraseWithoutConnections(Document)

                CType(f_con1, Objects.PipeSystemConnection).SetValue("Connected", np(0)(1).Owner.Handle.Value)
                CType(f_con1, Objects.PipeSystemConnection).SetValue("ConnectedIndex", np(0)(1).Index)
                np(0)(1).SetValue("Connected", f_con1.Owner.Handle.Value)
                np(0)(1).SetValue("ConnectedIndex", f_con1.Index)

                CType(f_con0, Objects.PipeSystemConnection).SetValue("Connected", np(1)(0).Owner.Handle.Value)
                CType(f_con0, Objects.PipeSystemConnection).SetValue("ConnectedIndex", np(1)(0).Index)
                np(1)(0).SetValue("Connected", f_con0.Owner.Handle.Value)
                np(1)(0).SetValue("ConnectedIndex", f_con0.Index)


                f.Modified(Document)
                np(0).Modified(Document)
                np(1).Modified(Document)

            End If

        End Sub

        ''' <summary>
        ''' Swaps the pipes on connection 0 and the insert connection of an inserted fitting, so the
        ''' fitting faces the other way. Each pipe's touching end moves by the difference of the two
        ''' connection distances. For distances 20 and 30, the pipe on connection 0 moves back 10
        ''' along its end vector and the other pipe moves forward 10. A side with no pipe leaves the
        ''' opposite connection unlinked, with 0 and -1.
        ''' </summary>
        Public Sub AlternateConnections(ByVal f As Objects.Fitting)
            CheckDrawing()
            Dim insetable As Objects.Insertable = TryCast(f, Objects.Insertable)
            ' Nothing is done unless the fitting is insertable and at least one of the two
            ' connections is linked.
            If insetable Is Nothing OrElse Not (f(0).isConnected Or f(insetable.InsertToPipeConnection).isConnected) Then
                Exit Sub
            End If
            Dim f_con0 As Objects.FittingConnection = f(0)
            Dim f_con1 As Objects.FittingConnection = f(insetable.InsertToPipeConnection)
            Dim p0 As Objects.Pipe = CType(Objects.WrapperCache.Instance.Retrieve(Document, f(0).Connected, False), Objects.Pipe)
            Dim pcon0 As Objects.PipeSystemConnection = Nothing
            If Not p0 Is Nothing Then
                pcon0 = p0(f(0).ConnectedIndex)
            End If
            Dim p1 As Objects.Pipe = CType(Objects.WrapperCache.Instance.Retrieve(Document, f(insetable.InsertToPipeConnection).Connected, False), Objects.Pipe)
            Dim pcon1 As Objects.PipeSystemConnection = Nothing
            If Not p1 Is Nothing Then
                pcon1 = p1(f(insetable.InsertToPipeConnection).ConnectedIndex)
            End If
            If Not pcon0 Is Nothing Then
                If pcon0.Index = 0 Then
                    p0.Transform(pcon0.Point - (f_con1.Distance - f_con0.Distance) * pcon0.Vector, p0(1).Point)
                Else
                    p0.Transform(p0(0).Point, pcon0.Point - (f_con1.Distance - f_con0.Distance) * pcon0.Vector)
                End If

                f(insetable.InsertToPipeConnection).SetValue("Connected", pcon0.Owner.Handle.Value)
                f(insetable.InsertToPipeConnection).SetValue("ConnectedIndex", pcon0.Index)
                f(insetable.InsertToPipeConnection).SetValue("Point", pcon0.Point)
                ' The pipe still points at the same fitting, so only its index changes.
                pcon0.SetValue("ConnectedIndex", insetable.InsertToPipeConnection)
                p0.Modified(Document)


            Else
                f(insetable.InsertToPipeConnection).SetValue("Connected", 0)
                f(insetable.InsertToPipeConnection).SetValue("ConnectedIndex", -1)
            End If

            If Not pcon1 Is Nothing Then
                If pcon1.Index = 0 Then
                    p1.Transform(pcon1.Point - (f_con0.Distance - f_con1.Distance) * pcon1.Vector, p1(1).Point)
                Else
                    p1.Transform(p1(0).Point, pcon1.Point - (f_con0.Distance - f_con1.Distance) * pcon1.Vector)
                End If

                f(0).SetValue("Connected", pcon1.Owner.Handle.Value)
                f(0).SetValue("ConnectedIndex", pcon1.Index)
                f(0).SetValue("Point", pcon1.Point)
                pcon1.SetValue("ConnectedIndex", 0)
                p1.Modified(Document)

            Else
                f(0).SetValue("Connected", 0)
                f(0).SetValue("ConnectedIndex", -1)
            End If

        End Sub

        ''' <summary>
        ''' Looks at block inserts, lines and arcs in a one-unit window around p. Each one that
        ''' wraps a pipe system is corrected first, then asked for its connection at p, and matches
        ''' are returned in selection order.
        ''' </summary>
        Public Function GetConnectionsUnder(ByVal p As Point3d) As List(Of Objects.PipeSystemConnection)
            CheckDrawing()
            Dim ret As List(Of Objects.PipeSystemConnection) = New List(Of Objects.PipeSystemConnection)

            Dim pr As PromptSelectionResult =
                GetSelection(Document.Editor, p,
                             New Autodesk.AutoCAD.DatabaseServices.TypedValue() {
                                New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Operator, "<or"),
                                New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Start, "INSERT"),
                                New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Start, "LINE"),
                                New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Start, "ARC"),
                                New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Operator, "or>")})
            If pr.Status = PromptStatus.OK Then
                Dim objs As SelectionSet = pr.Value
                For Each so As SelectedObject In objs
                    Dim ps As Objects.PipeSystem = TryCast(Objects.WrapperCache.Instance.Retrieve(Document, so.ObjectId, False), Objects.PipeSystem)
                    If Not ps Is Nothing Then
                        ps.Correct(Document)
                        Dim c As Objects.PipeSystemConnection = ps.GetConnectionAtPoint(p)

                        If Not c Is Nothing Then
                            ret.Add(c)
                        End If
                    End If
                Next
            End If
            Return ret
        End Function

        ''' <summary>
        ''' Returns the owner's family when the owner's type derives from PipeSystem; otherwise
        ''' returns -1.
        ''' </summary>
        Public Function GetFamilyOfConnection(ByVal c As Objects.PipeSystemConnection) As Integer

            If Not c.Owner Is Nothing And c.Owner.GetType.IsSubclassOf(GetType(Objects.PipeSystem)) Then
                Return CType(c.Owner, Objects.PipeSystem).Family
            End If

            Return -1
        End Function

        ''' <summary>
        ''' An equipment connection carries its own system. Otherwise the owner's system is used
        ''' when the owner derives from Pipe or Fitting. IsSubclassOf excludes the class itself, so
        ''' an owner of exactly those types falls through to -1.
        ''' </summary>
        Public Function GetSystemOfConnection(ByVal c As Objects.PipeSystemConnection) As Integer

            If c.GetType() Is GetType(Objects.EquipmentConnection) Or c.GetType().IsSubclassOf(GetType(Objects.EquipmentConnection)) Then
                Return CType(c, Objects.EquipmentConnection).System

            End If

            If c.Owner.GetType.IsSubclassOf(GetType(Objects.Pipe)) Then
                Return CType(c.Owner, Objects.Pipe).System
            End If

            If c.Owner.GetType.IsSubclassOf(GetType(Objects.Fitting)) Then
                Return CType(c.Owner, Objects.Fitting).System
            End If

            Return -1
        End Function

        ''' <summary>
        ''' True when some connection of f can join c and c's system is either f's system or one
        ''' allowed for f's type. The allowed list is loaded once, on the first system that differs,
        ''' from the fitting table row with f's TypeId and the matching rows of the
        ''' "&lt;table&gt;.system" table. It is then reused for the remaining connections, and a
        ''' missing table, index or row gives False.
        ''' </summary>
        Public Function CanInsertToConnection(ByVal f As Objects.Fitting, ByVal c As Objects.PipeSystemConnection) As Boolean
            CheckDrawing()
            'lekérdezzük a rendszert
            If Not f Is Nothing AndAlso Not c Is Nothing Then
                Dim rs As Database.Table.Index = Nothing
                For Each i As Integer In Enumerable.Range(0, f.ConnectionCount)
                    If c.CanConnect(f, CType(f(i), Objects.PipeSystemConnection), False, True) Then
                        Dim s As Integer = Me.GetSystemOfConnection(c)
                        If s = f.System Then
                            Return True
                        End If
                        If rs Is Nothing Then
                            Dim rst As Database.Table = WeltaVex.Database.DatabaseManager.Instance(f.TableName.ToLower())
                            If rst Is Nothing Then
                                Return False
                            End If
                            rs = rst.GetIndex("typeid", "typeid")
                            If rs Is Nothing Then
                                Return False
                            End If
                            rs.SetFilter(f.TypeId)

                            If (rs.FilterDataSet.RecordCount = 0) Then
                                Return False
                            End If

                            rs.FilterDataSet.First()

                            Dim syst As Database.Table = WeltaVex.Database.DatabaseManager.Instance(f.TableName.ToLower() & ".system")
                            If syst Is Nothing Then
                                Return False
                            End If

                            rs = syst.GetIndex("rec_no", "rec_no")
                            If rs Is Nothing Then
                                Return False
                            End If
                            rs.SetFilter(rst.Fields.RecordID)

                        End If

                        ' Each allowed row's id field is compared with c's system; the first match
                        ' returns True.
                        If Not rs Is Nothing Then
                            rs.FilterDataSet.First()
                            While Not rs.FilterDataSet.Eof()
                                If s.Equals(rs.FilterDataSet.Fields.FieldByName("id").Value) Then
                                    Return True
                                Else
                                    rs.FilterDataSet.Next()
                                End If
                            End While
                        End If
                    End If
                Next
            End If

            Return False
        End Function

        ''' <summary>
        ''' Same search as GetConnectionsUnder.
        ''' </summary>
        Public Function GetPipeSystemConnectionsAt(ByVal p As Point3d) As List(Of Objects.PipeSystemConnection)
            CheckDrawing()
            Dim ret As List(Of Objects.PipeSystemConnection) = New List(Of Objects.PipeSystemConnection)

            Dim pr As PromptSelectionResult = GetSelection(Document.Editor, p, New Autodesk.AutoCAD.DatabaseServices.TypedValue() {New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Operator, "<or"), New TypedValue(DxfCode.Start, "INSERT"),
                                              New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Start, "LINE"), New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Start, "ARC"), New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Operator, "or>")})
            If pr.Status = PromptStatus.OK Then
                Dim objs As SelectionSet = pr.Value
                For Each so As SelectedObject In objs
                    Dim ps As Objects.PipeSystem = TryCast(Objects.WrapperCache.Instance.Retrieve(Document, so.ObjectId, False), Objects.PipeSystem)
                    If Not ps Is Nothing Then
                        ps.Correct(Document)
                        Dim c As Objects.PipeSystemConnection = ps.GetConnectionAtPoint(p)

                        If Not c Is Nothing Then
                            ret.Add(c)
                        End If
                    End If
                Next
            End If
            Return ret
        End Function

        ''' <summary>
        ''' Like GetPipeSystemConnectionsAt, but with CanConnect set only connections that accept o
        ''' are kept. For a pipe, the end chosen by first (0 or 1) is tested; for anything else each
        ''' of its connections is tested. So c can be added once per connection that accepts it.
        ''' </summary>
        Public Function GetPipeSystemConnections(ByVal p As Point3d, ByVal o As Objects.PipeSystem, ByVal first As Boolean, ByVal CanConnect As Boolean) As List(Of Objects.PipeSystemConnection)
            CheckDrawing()
            Dim ret As List(Of Objects.PipeSystemConnection) = New List(Of Objects.PipeSystemConnection)

            Dim pr As PromptSelectionResult =
                GetSelection(Document.Editor, p,
                             New Autodesk.AutoCAD.DatabaseServices.TypedValue() {
                                New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Operator, "<or"),
                                New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Start, "INSERT"),
                                New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Start, "LINE"),
                                New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Start, "ARC"),
                                New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Operator, "or>")})

            If pr.Status = PromptStatus.OK Then
                Dim objs As SelectionSet = pr.Value
                For Each so As SelectedObject In objs
                    Dim ps As Objects.PipeSystem = TryCast(Objects.WrapperCache.Instance.Retrieve(Document, so.ObjectId, False), Objects.PipeSystem)
                    If Not ps Is Nothing Then
                        ps.Correct(Document)
                        Dim c As Objects.PipeSystemConnection = ps.GetConnectionAtPoint(p)

                        If Not c Is Nothing Then

                            If Not CanConnect Then
                                ret.Add(c)
                            Else

                                If o.GetType.IsSubclassOf(GetType(Objects.Pipe)) Or o.GetType() Is GetType(Objects.Pipe) Then
                                    If first Then
                                        If c.CanConnect(o, o(0), False, False) Then
                                            ret.Add(c)
                                        End If
                                    Else
                                        If c.CanConnect(o, o(1), False, False) Then
                                            ret.Add(c)
                                        End If
                                    End If
                                Else
                                    For i As Integer = 0 To o.ConnectionCount - 1 Step 1
                                        If c.CanConnect(o, o(i), False, False) Then
                                            ret.Add(c)
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            Return ret
        End Function

        ''' <summary>
        ''' Puts the fitting on the layer of its system.
        ''' </summary>
        Public Sub UpdateLayer(ByVal f As Objects.Fitting)
            CheckDrawing()
            Objects.WrapperCache.Instance.SetLayer(Document, f.Handle, f.System)
        End Sub

        Public Function GetLayer(ByVal s As Integer) As String
            CheckDrawing()
            Return Objects.WrapperCache.Instance.GetLayer(Document, s)
        End Function

        ''' <summary>
        ''' Puts the wrapped object on the layer of system s; the Entity overload below does the
        ''' same for a raw entity.
        ''' </summary>
        Public Sub SetLayer(ByVal w As Objects.Wrapper, ByVal s As Integer)
            CheckDrawing()
            Objects.WrapperCache.Instance.SetLayer(Document, w.Handle, s)
        End Sub

        Public Sub SetLayer(ByVal ent As Entity, ByVal s As Integer)
            CheckDrawing()
            Objects.WrapperCache.Instance.SetLayer(Document, ent, s)
        End Sub

        Public Sub UpdateLayer(ByVal ent As Entity)
            CheckDrawing()
            Objects.WrapperCache.Instance.UpdateLayer(Document, ent)
        End Sub

        ''' <summary>
        ''' Always the active MDI document at the moment of the call, so switching documents
        ''' mid-command changes what the helpers work on.
        ''' </summary>
        Public ReadOnly Property Document As Autodesk.AutoCAD.ApplicationServices.Document
            Get
                Return Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            End Get
        End Property

        ''' <summary>
        ''' The cache's transaction for the active document, usable only inside a drawing session.
        ''' </summary>
        Friend ReadOnly Property Trans As Transaction
            Get
                CheckDrawing()
                Return Objects.WrapperCache.Instance.GetTransaction(Document)
            End Get
        End Property

        Public Function GetDBObject(ByVal h As Handle) As DBObject
            CheckDrawing()
            Return Objects.WrapperCache.Instance.GetDBObject(Document, h)
        End Function

        Public Function GetDBObject(ByVal id As ObjectId) As DBObject
            CheckDrawing()
            Return Objects.WrapperCache.Instance.GetDBObject(Document, id)
        End Function

        ''' <summary>
        ''' True when there is an active document; it does not check for a session.
        ''' </summary>
        Public Function CanDrawing() As Boolean
            Return Not Document Is Nothing
        End Function

        ''' <summary>
        ''' Opens a drawing session: regenerates, locks the document and starts the wrapper cache.
        ''' The lock in m_Loc is what CheckDrawing and IsDrawing test. Every path that opens a
        ''' session has to reach EndDrawing or CancelDrawing so the lock is released.
        ''' </summary>
        Public Sub StartDrawing()
            CheckDocument()
            Document.Editor.Regen()
            m_Loc = Document.LockDocument()
            Objects.WrapperCache.Instance.StartCache(Document)
        End Sub

        ''' <summary>
        ''' Ends the cache first, then releases the lock and regenerates so the changes show.
        ''' </summary>
        Public Sub EndDrawing()
            CheckDrawing()
            Objects.WrapperCache.Instance.EndCache(Document)
            If Not m_Loc Is Nothing Then
                m_Loc.Dispose()
                m_Loc = Nothing
            End If
            Document.Editor.Regen()
        End Sub

        ''' <summary>
        ''' Aborts the cache and releases the lock without a session check, so Catch blocks can call
        ''' it whatever state the session is in.
        ''' </summary>
        Public Sub CancelDrawing()
            Objects.WrapperCache.Instance.AbortCache(Document)
            If Not m_Loc Is Nothing Then
                m_Loc.Dispose()
                m_Loc = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Ends the cache and starts a new one while keeping the lock. Objects stored before this
        ''' call survive a later CancelDrawing.
        ''' </summary>
        Public Sub CommitDrawing()
            CheckDrawing()
            Objects.WrapperCache.Instance.EndCache(Document)
            Objects.WrapperCache.Instance.StartCache(Document)
            Document.Editor.Regen()
        End Sub

        ''' <summary>
        ''' A session is open exactly while the lock is held.
        ''' </summary>
        Public Function IsDrawing() As Boolean
            Return Not m_Loc Is Nothing
        End Function

        Public Sub CheckDocument()
            If Document Is Nothing Then
                Throw New Exception("Nincs aktív dokumentum!")
            End If
        End Sub

        ''' <summary>
        ''' Requires both an active document and an open session; every helper that touches the
        ''' database through the cache calls it first.
        ''' </summary>
        Public Sub CheckDrawing()
            CheckDocument()
            If m_Loc Is Nothing Then
                Throw New Exception("A dokumentum nem írható!")
            End If
        End Sub

        ''' <summary>
        ''' Releases a held lock on the single instance, if that instance exists.
        ''' </summary>
        Public Shared Sub Close()
            If Not m_Instance Is Nothing Then
                m_Instance.CloseInstance()
            End If
        End Sub

        Private Sub CloseInstance()
            If Not m_Loc Is Nothing Then
                m_Loc.Dispose()
                m_Loc = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Created on first use; the private constructor makes this the only way to get the object.
        ''' </summary>
        Public Shared ReadOnly Property Instance As DrawingManager
            Get
                If m_Instance Is Nothing Then
                    m_Instance = New DrawingManager
                End If
                Return m_Instance
            End Get
        End Property


        ''' <summary>
        ''' Scans the roomtype table linearly, comparing the localized name with actualroomtype;
        ''' Option Compare Text makes the match case-insensitive. Returns that row's id, or -1 when
        ''' the table is missing or no name matches.
        ''' </summary>
        Public Shared Function RoomTypeFromDatabase(ByVal actualroomtype As String) As Integer ' alakítsa át a Dem táblából szedett stringet hozzá tartozó intre
            Dim RoomTypeTable As Database.Table = WeltaVex.Database.DatabaseManager.Instance("roomtype")
            Dim idx As Integer = -1
            If (RoomTypeTable IsNot Nothing) Then
                RoomTypeTable.First()
                While (Not RoomTypeTable.Eof)
                    If (actualroomtype = RoomTypeTable.Fields.FieldByNameLang("name").Value.ToString) Then
                        idx = CInt(RoomTypeTable.Fields.FieldByName("id").Value)
                        Exit While
                    End If
                    RoomTypeTable.Next()
                End While

            End If
            Return idx
        End Function
        Private Shared m_Instance As DrawingManager

        ''' <summary>
        ''' Document lock for the open drawing session, Nothing when no session is open.
        ''' </summary>
        Private m_Loc As Autodesk.AutoCAD.ApplicationServices.DocumentLock

        ''' <summary>
        ''' Private so that Instance is the only source of the object.
        ''' </summary>
        Private Sub New()

        End Sub

    End Class


End Namespace
