Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Drawing

    ''' <summary>
    ''' The LISP function c:PlFloHeat_m that EdgeJig.RollPipes calls through Application.Invoke: it
    ''' lays the supply and return pipe of a floor heating field inside its polygon, d apart, and
    ''' adds them to model space as two polylines on the given layer.
    ''' Serpentine: runs parallel to the polygon edge of the connection point, d apart, taken in
    ''' pairs as a two-lane band that snakes across the field (at each turn the lower lane goes
    ''' round the upper one), supply out on one lane and back on the other, joined at the far end.
    ''' Spiral: rings offset inward from the polygon, d apart, the supply spiralling in on every
    ''' second ring and the return out on the rings between, joined in the middle. The lines start
    ''' and end at the connector ends, d/2 either side of the connection point along the edge, and
    ''' do not cross each other. The polygon is taken by its vertices (arc edges as chords); the runs cross the field
    ''' from its first to its last edge, so a field that is not convex is covered as its outline
    ''' allows.
    ''' </summary>
    Public Class FloorHeatingPipeLayer

        ''' <summary>
        ''' Arguments in RollPipes' order: polygon handle (hex), layer, spacing, wall distance of
        ''' the first and of the last run, "Serpent" or "Spiral", then "Left", "Pick", connection
        ''' x and y, "Optimal", 0, 0, "MM" (the only choices this layer has). The answer: the
        ''' polygon handle, the pipe length (both lines), the spacing, the hex handles of the
        ''' supply and the return line; a single void value (5014) when the field is too small
        ''' for two runs.
        ''' </summary>
        <LispFunction("c:PlFloHeat_m")> _
        Public Function PlFloHeat(ByVal args As ResultBuffer) As ResultBuffer
            Dim a As TypedValue() = args.Cast(Of TypedValue)().ToArray()
            Dim d As Double = CDbl(a(2).Value), w As Double = CDbl(a(3).Value)
            Dim c As New Point3d(CDbl(a(8).Value), CDbl(a(9).Value), 0)
            Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim poly As Polyline = tr.GetObject(db.GetObjectId(False, New Handle(Convert.ToInt64(CStr(a(0).Value), 16)), 0), OpenMode.ForRead)
                Dim pts As New List(Of Point3d)
                For i As Integer = 0 To poly.NumberOfVertices - 1
                    pts.Add(New Point3d(poly.GetPoint3dAt(i).X, poly.GetPoint3dAt(i).Y, 0))
                Next
                ' The edge nearest the connection point is the last one, from vertex n-1 to 0.
                Dim n As Integer = pts.Count
                Dim nearest As Integer = Enumerable.Range(0, n).OrderBy(Function(i) New Line(pts(i), pts((i + 1) Mod n)).GetClosestPointTo(c, False).DistanceTo(c)).First()
                pts = pts.Skip(nearest + 1).Concat(pts.Take(nearest + 1)).ToList()
                Dim t As Vector3d = pts(n - 1).GetVectorTo(pts(0)).GetNormal()
                Dim lanes As List(Of Point3d)() = If(CStr(a(5).Value) = "Spiral", Spiral(pts, c, t, d, w), Serpentine(pts, c, t, d, w))
                If lanes Is Nothing Then
                    tr.Abort()
                    Return New ResultBuffer(New TypedValue(5014, Nothing))
                End If
                ' The supply ends where the return starts; the return runs back to the connection.
                Dim supply As List(Of Point3d) = {c - t * d / 2}.Concat(lanes(0)).Concat({lanes(1).Last()}).ToList()
                Dim ret As List(Of Point3d) = Enumerable.Reverse(lanes(1)).Concat({c + t * d / 2}).ToList()
                Dim length As Double = 0
                Dim ms As BlockTableRecord = tr.GetObject(CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim names As New List(Of String)
                For Each line As List(Of Point3d) In {supply, ret}
                    Dim pl As New Polyline()
                    For i As Integer = 0 To line.Count - 1
                        pl.AddVertexAt(i, New Point2d(line(i).X, line(i).Y), 0, 0, 0)
                        If i > 0 Then length += line(i - 1).DistanceTo(line(i))
                    Next
                    pl.Layer = CStr(a(1).Value)
                    ms.AppendEntity(pl)
                    tr.AddNewlyCreatedDBObject(pl, True)
                    names.Add(pl.Handle.ToString())
                Next
                tr.Commit()
                Return New ResultBuffer(a(0), New TypedValue(LispDataType.Double, length), New TypedValue(LispDataType.Double, d),
                                        New TypedValue(LispDataType.Text, names(0)), New TypedValue(LispDataType.Text, names(1)))
            End Using
        End Function

        ''' <summary>
        ''' The two lanes of the band, each from the connection to the far end; Nothing when
        ''' fewer than two runs fit. The band starts at the end on the return's side of the
        ''' connection: the supply reaches its first run 3w/4 from the wall, the return leaves its
        ''' run round the end of the supply's and runs w/4 from the wall, so the two never cross.
        ''' </summary>
        Private Shared Function Serpentine(ByVal pts As List(Of Point3d), ByVal c As Point3d, ByVal t As Vector3d, ByVal d As Double, ByVal w As Double) As List(Of Point3d)()
            ' Local frame: u along the connection edge, v into the field.
            Dim v As Vector3d = Inwards(pts, c, t)
            Dim uv As List(Of Point2d) = pts.Select(Function(p) New Point2d(c.GetVectorTo(p).DotProduct(t), c.GetVectorTo(p).DotProduct(v))).ToList()
            Dim vMin As Double = uv.Min(Function(p) p.Y), vMax As Double = uv.Max(Function(p) p.Y)
            Dim runs As New List(Of Double)
            While vMin + w + runs.Count * d <= vMax - w
                runs.Add(vMin + w + runs.Count * d)
            End While
            Dim bands As Integer = runs.Count \ 2
            If bands = 0 Then Return Nothing
            ' Where each run enters and leaves the field, w from its outline.
            Dim ends As New List(Of Double())
            For Each y As Double In runs
                Dim xs As New List(Of Double)
                For i As Integer = 0 To uv.Count - 1
                    Dim p As Point2d = uv(i), q As Point2d = uv((i + 1) Mod uv.Count)
                    If (p.Y <= y) <> (q.Y <= y) Then xs.Add(p.X + (y - p.Y) * (q.X - p.X) / (q.Y - p.Y))
                Next
                ends.Add(New Double() {xs.Min() + w, xs.Max() - w})
            Next
            Dim x0 As Double = Math.Min(ends(0)(1), ends(1)(1))
            Dim lanes(1) As List(Of Point3d)
            For lane As Integer = 0 To 1
                Dim path As New List(Of Point2d)
                If lane = 0 Then
                    path.AddRange({New Point2d(-d / 2, 3 * w / 4), New Point2d(x0, 3 * w / 4)})
                Else
                    path.AddRange({New Point2d(d / 2, w / 4), New Point2d(x0 + w / 2, w / 4), New Point2d(x0 + w / 2, runs(1))})
                End If
                Dim run As Integer = lane
                path.Add(New Point2d(x0, runs(run)))
                For band As Integer = 0 To bands - 1
                    Dim lower As Boolean = run = 2 * band
                    Dim right As Boolean = band Mod 2 = 1
                    Dim side As IEnumerable(Of Double()) = ends.Skip(2 * band).Take(If(band = bands - 1, 2, 4))
                    Dim x As Double = If(right, side.Min(Function(e) e(1)), side.Max(Function(e) e(0)))
                    ' At a turn the lower lane goes round: it turns d further out than the upper one.
                    If band < bands - 1 AndAlso Not lower Then x += If(right, -d, d)
                    path.Add(New Point2d(x, runs(run)))
                    If band = bands - 1 Then Exit For
                    run = If(lower, run + 3, run + 1)
                    path.Add(New Point2d(x, runs(run)))
                Next
                lanes(lane) = path.Select(Function(p) c + t * p.X + v * p.Y).ToList()
            Next
            Return lanes
        End Function

        ''' <summary>
        ''' The rings w, w+d, w+2d... inside the polygon: the supply lane through the even rings
        ''' inwards, the return lane through the odd ones; Nothing when fewer than two rings fit.
        ''' Each ring is walked from the corner at the start of the connection edge round to that
        ''' edge again, along it to where the lane's next ring starts and on into that ring, so a
        ''' lane passes the other lane's ring through its opening. From the connection both lanes
        ''' run along the wall (the supply w/4, the return 3w/4 from it) to their first ring.
        ''' </summary>
        Private Shared Function Spiral(ByVal pts As List(Of Point3d), ByVal c As Point3d, ByVal t As Vector3d, ByVal d As Double, ByVal w As Double) As List(Of Point3d)()
            Dim rings As New List(Of List(Of Point3d))
            Do
                Dim ring As List(Of Point3d) = Offset(pts, w + rings.Count * d)
                If ring Is Nothing Then Exit Do
                ' From the corner at the start of the connection edge (the last vertex) backwards.
                ring.Reverse()
                rings.Add(ring)
            Loop
            If rings.Count < 2 Then Return Nothing
            ' An odd ring left over in the middle has no partner to join, so it is left out.
            Dim count As Integer = rings.Count - rings.Count Mod 2
            Dim v As Vector3d = Inwards(pts, c, t)
            Dim lanes(1) As List(Of Point3d)
            For lane As Integer = 0 To 1
                Dim along As Double = w / 4 + lane * w / 2
                lanes(lane) = New List(Of Point3d) From {c + t * ((lane - 0.5) * d) + v * along, c + t * c.GetVectorTo(rings(lane)(0)).DotProduct(t) + v * along}
                For r As Integer = lane To count - 1 Step 2
                    lanes(lane).AddRange(rings(r))
                    If r + 2 < count Then
                        ' Along the ring's last edge to where the next ring starts.
                        Dim e As Vector3d = rings(r).Last().GetVectorTo(rings(r)(0)).GetNormal()
                        lanes(lane).Add(rings(r).Last() + e * rings(r).Last().GetVectorTo(rings(r + 2)(0)).DotProduct(e))
                    End If
                Next
            Next
            Return lanes
        End Function

        ''' <summary>
        ''' The normal of the connection edge t that points into the polygon (towards its centre).
        ''' </summary>
        Private Shared Function Inwards(ByVal pts As List(Of Point3d), ByVal c As Point3d, ByVal t As Vector3d) As Vector3d
            Dim v As Vector3d = Vector3d.ZAxis.CrossProduct(t)
            Dim centre As New Point3d(pts.Average(Function(p) p.X), pts.Average(Function(p) p.Y), 0)
            Return If(c.GetVectorTo(centre).DotProduct(v) < 0, -v, v)
        End Function

        ''' <summary>
        ''' The polygon with every edge moved dist inwards; Nothing once an edge would turn over
        ''' or vanish.
        ''' </summary>
        Private Shared Function Offset(ByVal pts As List(Of Point3d), ByVal dist As Double) As List(Of Point3d)
            Dim n As Integer = pts.Count
            Dim area As Double = 0
            For i As Integer = 0 To n - 1
                area += pts(i).X * pts((i + 1) Mod n).Y - pts((i + 1) Mod n).X * pts(i).Y
            Next
            ' Inwards is left of each edge on a counter-clockwise outline.
            Dim side As Double = If(area > 0, 1, -1)
            Dim result As New List(Of Point3d)
            For i As Integer = 0 To n - 1
                Dim p0 As Point3d = pts((i + n - 1) Mod n), p1 As Point3d = pts(i), p2 As Point3d = pts((i + 1) Mod n)
                Dim e1 As Vector3d = p0.GetVectorTo(p1).GetNormal(), e2 As Vector3d = p1.GetVectorTo(p2).GetNormal()
                Dim n1 As Vector3d = Vector3d.ZAxis.CrossProduct(e1) * side, n2 As Vector3d = Vector3d.ZAxis.CrossProduct(e2) * side
                ' The corner moves along the bisector, dist from both edges.
                Dim bis As Vector3d = n1 + n2
                Dim cosHalf As Double = bis.Length / 2
                result.Add(If(cosHalf < 0.000001, p1 + n2 * dist, p1 + bis.GetNormal() * (dist / cosHalf)))
            Next
            For i As Integer = 0 To n - 1
                Dim before As Vector3d = pts(i).GetVectorTo(pts((i + 1) Mod n))
                If result(i).GetVectorTo(result((i + 1) Mod n)).DotProduct(before) <= 0.001 * before.Length Then Return Nothing
            Next
            Return result
        End Function

    End Class

End Namespace
