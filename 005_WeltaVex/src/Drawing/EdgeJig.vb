' A drag jig for drawing a closed room outline edge by edge, as lines and three-point arcs, then
' placing a text stamp and a two-stub connector on it and packing the result into a block. The
' caller switches m_State through the Set methods and runs the drag; Sampler reads the cursor for
' the current state and reshapes the live preview in m_Curve, m_Text or the connector entities.
' WorldDraw draws all of them and marks open outline ends with red circles. StoreCurve moves each
' finished curve into m_Curves and m_Edges, CreatePolygon chains them into one closed polyline,
' and the CreateBlock functions add text, polyline, hatch or pipe lines and connector to a block
' placed at m_SaveStart.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Colors
Imports System.Globalization
Imports System.Math
Imports WeltaVex.Objects

Namespace Drawing

    Public Class EdgeJig
        Inherits DrawJig

        ''' <summary>
        ''' Length of each connector stub in drawing units; CONN_RADIUS is the radius of the circle
        ''' at its far end.
        ''' </summary>
        Public Const CONN_DISTANCE As Double = 25
        Public Const CONN_RADIUS As Double = 15

        ''' <summary>
        ''' Chooses which text token, "Serpent" or "Spiral", RollPipes passes in the LISP call.
        ''' </summary>
        Public Enum RollMode
            Spiral
            Serpentine
        End Enum

        ''' <summary>
        ''' Decides which prompt Sampler shows on each drag; the caller sets it through the Set
        ''' methods before each drag.
        ''' </summary>
        Protected Enum State
            Start
            [End]
            Arc
            Stamp
            ConnPoint
            ConnDirection
            IndustSoilHeating_BaseLine
            IndustSoilHeating_BaseLinePoint
            IndustSoilHeating_ConnDirection
        End Enum

        ''' <summary>
        ''' Plain record of one outline edge as kept in m_Edges. Line edges fill StartPoint and
        ''' EndPoint; arc edges fill Center, Radius, StartAngle and EndAngle (from UpdateArc or a
        ''' Room edge).
        ''' </summary>
        Public Structure EdgeStr
            ''' <summary>
            ''' Copied from the new entity right after construction, before it is added to the block
            ''' table.
            ''' </summary>
            Public Handle As Autodesk.AutoCAD.DatabaseServices.Handle
            Public StartPoint As Point3d
            Public EndPoint As Point3d
            Public StartAngle As Double
            Public EndAngle As Double
            Public Center As Point3d
            Public Radius As Double
            Public Arc As Boolean
        End Structure

        ''' <summary>
        ''' Record of the edge being drawn now; StoreCurve appends a copy of it to m_Edges.
        ''' </summary>
        Private m_EdgeStr As EdgeStr
        Private m_Edges As New List(Of EdgeStr)
        ''' <summary>
        ''' Set by the first End step; it decides whether SetEnd chains from the last end and
        ''' whether block origins use m_SaveStart or the text location.
        ''' </summary>
        Private m_HasEnd As Boolean = False
        Private m_Start As Point3d
        ''' <summary>
        ''' Start point of the first edge of the chain; GetClosed compares m_End with it and the
        ''' block functions use it as the insertion point.
        ''' </summary>
        Private m_SaveStart As Point3d
        Private m_End As Point3d
        Protected m_State As State
        Private m_Angle As Double
        ''' <summary>
        ''' Live preview curve; SetEnd and SetArc have already added it to the block table, so
        ''' AbortCurve must erase it.
        ''' </summary>
        Private m_Curve As Curve
        ''' <summary>
        ''' Committed curves in drawing order; CreatePolygon erases them once they are chained into
        ''' m_Poly.
        ''' </summary>
        Private m_Curves As New List(Of Curve)
        Private m_Text As MText
        Private m_Image As RasterImage
        Private m_Poly As Polyline
        Private m_Hatch As Hatch
        ''' <summary>
        ''' Non-database clones of the pipe entities that RollPipes gets back;
        ''' CreateBlockTableRecord adds them to the block.
        ''' </summary>
        Private m_HotLine As DBObject
        Private m_ColdLine As DBObject
        Private m_LineLength As Double
        Private m_System As Integer
        ''' <summary>
        ''' Point the arc passes through between m_Start and m_End, moved by Sampler in Arc state.
        ''' </summary>
        Private m_ThirdPoint As Point3d
        ''' <summary>
        ''' Spacing between the left and right connector stubs, as given to SetConnPoint.
        ''' </summary>
        Private m_d As Double
        Protected m_ConLLine, m_ConRLine As Line
        Protected m_ConLCircle, m_ConRCircle As Circle
        ''' <summary>
        ''' Connection point; it follows the cursor until SetConnDirection snaps it onto m_Poly.
        ''' </summary>
        Protected m_ConPoint As Point3d
        ''' <summary>
        ''' Current rotation of the connector group in radians, measured from the X axis about Z.
        ''' </summary>
        Protected m_ConAngle As Double

        Private m_WW As Integer 'Ha 1, akkor, épület belüli részletrajzként kell megrajzolni.

        ''' <summary>
        ''' s selects the layer of every outline entity; fromww is stored in m_WW, which only
        ''' changes the Start prompt text when it equals 1.
        ''' </summary>
        Public Sub New(s As Integer, Optional fromww As Integer = 0)
            m_System = s
            m_WW = fromww
        End Sub

        ''' <summary>
        ''' Begins a new chain with a fresh line record; Sampler in Start state then sets m_Start
        ''' from the cursor.
        ''' </summary>
        Public Sub SetStart()
            m_State = State.Start
            m_EdgeStr = New EdgeStr
            m_EdgeStr.Arc = False
        End Sub

        ''' <summary>
        ''' Moves m_Start to the last end without creating a curve, so the next edge begins where
        ''' the previous one stopped.
        ''' </summary>
        Public Sub SetContinue()
            m_Start = m_End
        End Sub

        ''' <summary>
        ''' Unlike SetEnd, it never moves m_Start to m_End and does not reset m_EdgeStr, so the new
        ''' line starts at whatever m_Start holds, such as a point picked in Start state. Only the
        ''' first call of a chain records m_SaveStart.
        ''' </summary>
        Public Sub SetEndEx()
            If Not m_HasEnd Then m_SaveStart = m_Start
            _SetEnd()
        End Sub

        ''' <summary>
        ''' Creates a zero-length line at m_Start (m_End is set equal to it), so Sampler in End
        ''' state only has to stretch the end point. The line goes into the block table and is drawn
        ''' at once, so a cancelled drag needs AbortCurve.
        ''' </summary>
        Private Sub _SetEnd()
            m_HasEnd = True
            m_State = State.End
            m_End = m_Start
            m_Curve = New Line
            m_EdgeStr.Handle = m_Curve.Handle
            m_Curve.StartPoint = m_Start
            m_EdgeStr.StartPoint = m_Start
            m_Curve.EndPoint = m_End
            m_EdgeStr.EndPoint = m_End
            DrawingManager.Instance.SetLayer(m_Curve, m_System)
            WeltaVex.Objects.WrapperCache.Instance.AddToBlockTable(DrawingManager.Instance.Document, m_Curve)
            m_Curve.Draw()
            DrawingManager.Instance.UpdateLayer(m_Curve)
        End Sub


        ''' <summary>
        ''' On later edges the new line starts at the previous end with a fresh record; on the first
        ''' edge the chain start is saved for closing and block placement.
        ''' </summary>
        Public Sub SetEnd()
            If (m_HasEnd) Then
                m_Start = m_End
                m_EdgeStr = New EdgeStr
                m_EdgeStr.Arc = False
            Else
                m_SaveStart = m_Start
            End If
            _SetEnd()
        End Sub

        ''' <summary>
        ''' Adds a line from the previous end straight to p without a drag. The line stays in
        ''' m_Curve, so it joins m_Curves only when StoreCurve is called.
        ''' </summary>
        Public Sub CreateLastEnd(p As Point3d, isarc As Boolean)
            m_Start = m_End
            m_EdgeStr = New EdgeStr
            m_EdgeStr.Arc = False
            m_HasEnd = True
            m_End = p
            m_Curve = New Line
            m_EdgeStr.Handle = m_Curve.Handle
            m_Curve.StartPoint = m_Start
            m_EdgeStr.StartPoint = m_Start
            m_Curve.EndPoint = m_End
            m_EdgeStr.EndPoint = m_End
            DrawingManager.Instance.SetLayer(m_Curve, m_System)
            WeltaVex.Objects.WrapperCache.Instance.AddToBlockTable(DrawingManager.Instance.Document, m_Curve)
            m_Curve.Draw()
            DrawingManager.Instance.UpdateLayer(m_Curve)
        End Sub


        ''' <summary>
        ''' Turns the current edge into an arc over the chord m_Start to m_End, so the End drag must
        ''' come first. The new Arc is added to the block table, and Sampler in Arc state then
        ''' reshapes it through m_ThirdPoint.
        ''' </summary>
        Public Sub SetArc()
            m_EdgeStr.Arc = True
            m_State = State.Arc
            m_Curve = New Arc
            m_EdgeStr.Handle = m_Curve.Handle
            DrawingManager.Instance.SetLayer(m_Curve, m_System)
            WeltaVex.Objects.WrapperCache.Instance.AddToBlockTable(DrawingManager.Instance.Document, m_Curve)
            UpdateArc()
        End Sub

        ''' <summary>
        ''' The text starts at the origin, raised by height along Z; Sampler in Stamp state then
        ''' moves its Location with the cursor.
        ''' </summary>
        Public Sub SetStamp(text As String, size As Double, Optional height As Double = 0)
            m_State = State.Stamp
            m_Text = New MText
            m_Text.Location = Point3d.Origin + height * Vector3d.ZAxis
            m_Text.Contents = text
            m_Text.SetDatabaseDefaults()
            m_Text.TextHeight = size
            DrawingManager.Instance.SetLayer(m_Text, m_System)
        End Sub

        ''' <summary>
        ''' Uses systems 6 and 7 for the supply and return stub layers.
        ''' </summary>
        Public Sub SetConnPoint(d As Double)
            SetConnPoint(d, 6, 7)
        End Sub

        ''' <summary>
        ''' Builds the connector around the origin: the left stub at x = -d/2 and the right at x =
        ''' +d/2, each running CONN_DISTANCE down -Y to a circle of CONN_RADIUS. With d = 40 the
        ''' left line runs (-20,0) to (-20,-25) and its circle is centred at (-20,-25) with radius
        ''' 15. UpdateConPoint later shifts the group to m_ConPoint.
        ''' </summary>
        Public Overridable Sub SetConnPoint(d As Double, supplySystem As Integer, returnSystem As Integer)
            m_State = State.ConnPoint
            m_d = d
            m_ConLLine = New Line(New Point3d(-d / 2, 0, 0), New Point3d(-d / 2, -CONN_DISTANCE, 0))
            DrawingManager.Instance.SetLayer(m_ConLLine, supplySystem)

            m_ConLCircle = New Circle(New Point3d(-d / 2, -CONN_DISTANCE, 0), Vector3d.ZAxis, CONN_RADIUS)
            DrawingManager.Instance.SetLayer(m_ConLCircle, supplySystem)

            m_ConRLine = New Line(New Point3d(d / 2, 0, 0), New Point3d(d / 2, -CONN_DISTANCE, 0))
            DrawingManager.Instance.SetLayer(m_ConRLine, returnSystem)

            m_ConRCircle = New Circle(New Point3d(d / 2, -CONN_DISTANCE, 0), Vector3d.ZAxis, CONN_RADIUS)
            DrawingManager.Instance.SetLayer(m_ConRCircle, returnSystem)

        End Sub

        ''' <summary>
        ''' Needs m_Poly from a successful CreatePolygon. It snaps the picked point onto the
        ''' polyline, measured on the extended curve, and rebuilds the connector there unrotated. It
        ''' then reads the tangent at that point, turns it into an angle in [0, 2π) about Z, and
        ''' rotates the group by that angle.
        ''' </summary>
        Public Sub SetConnDirection()
            m_State = State.ConnDirection
            m_ConPoint = m_Poly.GetClosestPointTo(m_ConPoint, True)
            UpdateConPoint()
            Dim v As Vector3d = m_Poly.GetFirstDerivative(m_ConPoint)
            m_ConAngle = Vector3d.XAxis.GetAngleTo(v, Vector3d.ZAxis)
            UpdateConAngle(m_ConAngle)
        End Sub

        ''' <summary>
        ''' Erases the preview curve that SetEnd or SetArc already put into the database; it does
        ''' nothing when there is no preview.
        ''' </summary>
        Public Sub AbortCurve()
            If Not m_Curve Is Nothing Then
                m_Curve.Erase()
                m_Curve = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Commits the preview to m_Edges and m_Curves; m_Curve must not be Nothing. It returns
        ''' True when m_End lies within 0.1 of an endpoint of any earlier curve (the curve just
        ''' added is left out). For example, the fourth side of a square ending on the first corner
        ''' returns True.
        ''' </summary>
        Public Function StoreCurve() As Boolean
            m_Edges.Add(m_EdgeStr)
            m_Curves.Add(m_Curve)
            m_Curve.Draw()
            DrawingManager.Instance.UpdateLayer(m_Curve)
            m_Curve = Nothing

            If m_Curves.Count > 1 Then
                For i As Integer = 0 To m_Curves.Count - 2
                    Dim cr As Curve = m_Curves(i)
                    If m_End.DistanceTo(cr.StartPoint) < 0.1 Then
                        Return True
                    ElseIf m_End.DistanceTo(cr.EndPoint) < 0.1 Then
                        Return True
                    End If
                Next
            End If
            Return False
        End Function

        ''' <summary>
        ''' Only makes the hatch with a pattern scale of 5 × scale and sets its layer; the caller
        ''' adds the boundary and pattern after the hatch is in the block record.
        ''' </summary>
        Public Sub HatchPolygon(scale As Double)
            m_Hatch = New Hatch
            m_Hatch.SetDatabaseDefaults()
            m_Hatch.PatternScale = 5 * scale
            DrawingManager.Instance.SetLayer(m_Hatch, m_System)
        End Sub

        ''' <summary>
        ''' Builds a LISP argument list, calls it synchronously with Application.Invoke and reads
        ''' the reply by position. The list holds the function name, the polyline handle, the layer
        ''' name, the spacing and half the spacing twice, the mode token, fixed tokens and the
        ''' connection point X and Y. It returns silently without a polygon. It throws when the
        ''' reply is Nothing or any item has type code 5014. Items 3 and 4 are read as hex handles
        ''' and item 1 as m_LineLength.
        ''' </summary>
        Public Sub RollPipes(mode As RollMode, distance As Double)
            If m_Poly Is Nothing Then Return
            Dim rbin As New ResultBuffer
            ' Application.Invoke treats the first text item as the name of the LISP function to
            ' run.
            rbin.Add(New TypedValue(LispDataType.Text, "c:PlFloHeat_m"))
            rbin.Add(New TypedValue(LispDataType.Text, m_Poly.Handle.ToString))
            rbin.Add(New TypedValue(LispDataType.Text, DrawingManager.Instance.GetLayer(m_System)))
            rbin.Add(New TypedValue(LispDataType.Double, distance))
            rbin.Add(New TypedValue(LispDataType.Double, distance / 2))
            rbin.Add(New TypedValue(LispDataType.Double, distance / 2))
            Select Case mode
                Case RollMode.Serpentine
                    rbin.Add(New TypedValue(LispDataType.Text, "Serpent"))
                Case RollMode.Spiral
                    rbin.Add(New TypedValue(LispDataType.Text, "Spiral"))
            End Select
            rbin.Add(New TypedValue(LispDataType.Text, "Left"))
            rbin.Add(New TypedValue(LispDataType.Text, "Pick"))
            rbin.Add(New TypedValue(LispDataType.Double, m_ConPoint.X))
            rbin.Add(New TypedValue(LispDataType.Double, m_ConPoint.Y))
            rbin.Add(New TypedValue(LispDataType.Text, "Optimal"))
            rbin.Add(New TypedValue(LispDataType.Double, 0))
            rbin.Add(New TypedValue(LispDataType.Double, 0))
            rbin.Add(New TypedValue(LispDataType.Text, "MM"))
            Dim rp As IntPtr = IntPtr.Zero
            Dim rb As New ResultBuffer
            rb = Autodesk.AutoCAD.ApplicationServices.Core.Application.Invoke(rbin)
            rbin.Dispose()
            If rb Is Nothing Then Throw New Exception("Drawing error: can not start drawing")
            Dim i As Integer = 0
            Dim s As String = ""
            Dim n As Integer
            For Each rv As TypedValue In rb
                n = 0
                If rv.TypeCode = 5014 Then
                    Throw New Exception("Drawing error")
                End If
                Select Case i
                    Case 3
                        ' The handle comes back as a hex string; for example "1A3" parses to 419.
                        Dim hotHandle As New Handle(Long.Parse(rv.Value.ToString, NumberStyles.HexNumber))
                        Dim obj As DBObject = WrapperCache.Instance.GetDBObject(DrawingManager.Instance.Document, hotHandle)
                        Try
                            ' The clone is a copy outside the database that can go into the block
                            ' later; the original needs write access before it can be erased,
                            ' hence UpgradeOpen first.
                            m_HotLine = TryCast(obj.Clone, Entity)
                            obj.UpgradeOpen()
                            obj.Erase()
                        Finally
                            If Not obj Is Nothing Then obj.Dispose()
                        End Try
                    Case 4
                        Dim coldHandle As New Handle(Long.Parse(rv.Value.ToString, NumberStyles.HexNumber))
                        Dim obj As DBObject = WrapperCache.Instance.GetDBObject(DrawingManager.Instance.Document, coldHandle)
                        Try
                            m_ColdLine = TryCast(obj.Clone, Entity)
                            obj.UpgradeOpen()
                            obj.Erase()
                        Finally
                            If Not obj Is Nothing Then obj.Dispose()
                        End Try
                    Case 1
                        m_LineLength = CDbl(rv.Value)
                End Select
                i += 1
            Next
            rb.Dispose()
        End Sub


        ''' <summary>
        ''' m_Text must already be set by SetStamp, because it is used unconditionally. When no End
        ''' step ran, the block origin becomes the text location, even if CreateCurvesFromRoom set
        ''' m_SaveStart.
        ''' </summary>
        Public Function CreateBlockTableRecord(name As String, form As FloorHeatingForm) As BlockReference
            Dim btr As BlockTableRecord
            btr = WrapperCache.Instance.CreateBlockTableRecord(DrawingManager.Instance.Document, name)

            If Not m_HasEnd Then
                m_SaveStart = m_Text.Location
            End If


            ' ByBlock colour lets the block reference's colour govern every entity placed in the
            ' block.
            m_Text.Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)
            WrapperCache.Instance.AddToBlockTableRecord(DrawingManager.Instance.Document, btr, m_Text)

            If Not m_Poly Is Nothing Then
                m_Poly.Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)
                WrapperCache.Instance.AddToBlockTableRecord(DrawingManager.Instance.Document, btr, m_Poly)

                ' Without a form only the polyline goes in. If DisableHatch is set, pipes are
                ' rolled for the METER or PLATE placing mode; any other mode skips RollPipes, so
                ' only lines from an earlier call are added. Otherwise the outline is hatched.
                If Not form Is Nothing Then
                    If form.DisableHatch Then
                        Select Case form.PlacingMode
                            Case PlacingModes.METER
                                RollPipes(RollMode.Serpentine, form.PipeDistanceDbl)
                            Case PlacingModes.PLATE
                                RollPipes(RollMode.Spiral, form.PipeDistanceDbl)
                        End Select
                        If Not m_HotLine Is Nothing Then WrapperCache.Instance.AddToBlockTableRecord(DrawingManager.Instance.Document, btr, TryCast(m_HotLine, Entity))
                        If Not m_ColdLine Is Nothing Then WrapperCache.Instance.AddToBlockTableRecord(DrawingManager.Instance.Document, btr, TryCast(m_ColdLine, Entity))
                    Else
                        HatchPolygon(form.FontSize)
                        If Not m_Hatch Is Nothing Then
                            m_Hatch.Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)
                            WrapperCache.Instance.AddToBlockTableRecord(DrawingManager.Instance.Document, btr, m_Hatch)
                            ' The hatch is already in the block record, and so is m_Poly, which
                            ' gives it a valid ObjectId; the associative boundary loop is built
                            ' from that id before the pattern is set and evaluated.
                            Dim ol As New ObjectIdCollection
                            If Not m_Poly Is Nothing Then ol.Add(m_Poly.ObjectId)
                            m_Hatch.AppendLoop(HatchLoopTypes.Default, ol)
                            m_Hatch.Associative = True
                            m_Hatch.SetHatchPattern(HatchPatternType.PreDefined, "JIS_WOOD")
                            m_Hatch.EvaluateHatch(True)
                        End If
                    End If
                End If
            End If

            ' All four connector entities are created together in SetConnPoint, so checking the
            ' left line is enough.
            If Not m_ConLLine Is Nothing Then
                m_ConLLine.Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)
                WrapperCache.Instance.AddToBlockTableRecord(DrawingManager.Instance.Document, btr, m_ConLLine)
                m_ConLCircle.Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)
                WrapperCache.Instance.AddToBlockTableRecord(DrawingManager.Instance.Document, btr, m_ConLCircle)
                m_ConRLine.Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)
                WrapperCache.Instance.AddToBlockTableRecord(DrawingManager.Instance.Document, btr, m_ConRLine)
                m_ConRCircle.Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)
                WrapperCache.Instance.AddToBlockTableRecord(DrawingManager.Instance.Document, btr, m_ConRCircle)
            End If

            ' The record origin and the insertion point are both m_SaveStart, so entities drawn in
            ' world coordinates appear at the same place inside the reference.
            btr.Origin = m_SaveStart

            CreateBlockTableRecord = WrapperCache.Instance.CreateBlock(DrawingManager.Instance.Document, btr.ObjectId, m_SaveStart)
        End Function

        ''' <summary>
        ''' Same packing as CreateBlockTableRecord but adds no text, connector or pipes. A Nothing
        ''' pattern name means no hatch, and the scale argument 5 gives a pattern scale of 25.
        ''' m_Text must still exist when no End step ran, since its location becomes the origin.
        ''' </summary>
        Public Function CreateCeilingBlockTableRecord(name As String, hatch As String) As BlockReference
            Dim btr As BlockTableRecord
            btr = WrapperCache.Instance.CreateBlockTableRecord(DrawingManager.Instance.Document, name)

            If Not m_HasEnd Then
                m_SaveStart = m_Text.Location
            End If


            If Not m_Poly Is Nothing Then
                m_Poly.Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)
                WrapperCache.Instance.AddToBlockTableRecord(DrawingManager.Instance.Document, btr, m_Poly)

                If Not hatch Is Nothing Then
                    HatchPolygon(5)
                    If Not m_Hatch Is Nothing Then
                        m_Hatch.Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)
                        WrapperCache.Instance.AddToBlockTableRecord(DrawingManager.Instance.Document, btr, m_Hatch)
                        Dim ol As New ObjectIdCollection
                        If Not m_Poly Is Nothing Then ol.Add(m_Poly.ObjectId)
                        m_Hatch.AppendLoop(HatchLoopTypes.Default, ol)
                        m_Hatch.Associative = True
                        m_Hatch.SetHatchPattern(HatchPatternType.PreDefined, hatch)
                        m_Hatch.EvaluateHatch(True)
                    End If
                End If
            End If

            btr.Origin = m_SaveStart

            CreateCeilingBlockTableRecord = WrapperCache.Instance.CreateBlock(DrawingManager.Instance.Document, btr.ObjectId, m_SaveStart)
        End Function

        ReadOnly Property EdgeCount As Integer
            Get
                Return m_Edges.Count
            End Get
        End Property
        ''' <summary>
        ''' Default property, so jig(i) returns a copy of the i-th stored edge record.
        ''' </summary>
        Default ReadOnly Property Edge(index As Integer) As EdgeStr
            Get
                Return m_Edges.Item(index)
            End Get
        End Property

        ''' <summary>
        ''' The live preview, or Nothing after StoreCurve or AbortCurve.
        ''' </summary>
        ReadOnly Property Curve As Curve
            Get
                Return m_Curve
            End Get
        End Property

        ReadOnly Property StartPoint As Point3d
            Get
                Return m_Start
            End Get
        End Property

        ReadOnly Property Polygon As Polyline
            Get
                Return m_Poly
            End Get
        End Property

        ''' <summary>
        ''' Chains m_Curves into one polyline by matching endpoints within 0.1, starting from the
        ''' first curve's start point; m_Curves must not be empty. Each pass attaches one remaining
        ''' curve that touches the current tail p2, flipped when its end is the touching one. If
        ''' curves are left over or the tail does not return to p1, it returns False or throws. On
        ''' success the source curves are erased and the polyline is closed at Z = height.
        ''' </summary>
        Public Function CreatePolygon(Optional ThrowError As Boolean = False, Optional height As Integer = 0) As Boolean
            Dim clist As New List(Of Curve)(m_Curves)
            Dim d As Double
            Dim c As Curve
            ' Points are converted into this plane's 2D coordinates; PlaneToWorld at the end lifts
            ' the finished polyline back onto the plane at Z = height.
            Dim pl As Plane = New Plane(New Point3d(0, 0, height), Vector3d.ZAxis)

            m_Poly = New Polyline

            c = clist.Item(0)
            Dim p1 As Point2d = c.StartPoint.Convert2d(pl)
            Dim p2 As Point2d = c.EndPoint.Convert2d(pl)

            ' The first curve is always taken in its own direction, so its bulge is not negated.
            d = BulgeFromCurve(c, False)
            m_Poly.AddVertexAt(m_Poly.NumberOfVertices, p1, d, 0, 0)
            m_Poly.AddVertexAt(m_Poly.NumberOfVertices, p2, 0, 0, 0)
            clist.Remove(c)

            ' x holds the count before each pass; the loop goes on only while a pass removes a
            ' curve, which ends it on gaps or branches.
            Dim x As Integer = clist.Count + 1
            While clist.Count > 0 And clist.Count < x
                x = clist.Count

                For Each cr As Curve In clist
                    Dim q1 As Point2d = cr.StartPoint.Convert2d(pl)
                    Dim q2 As Point2d = cr.EndPoint.Convert2d(pl)
                    If (q1.GetDistanceTo(p2) < 0.1) Or (q2.GetDistanceTo(p2) < 0.1) Then
                        ' The bulge belongs to the vertex where the segment starts, the current
                        ' tail. A curve met at its end point is walked backwards, so its bulge is
                        ' negated.
                        d = BulgeFromCurve(cr, q2.GetDistanceTo(p2) < 0.1)
                        m_Poly.SetBulgeAt(m_Poly.NumberOfVertices - 1, d)
                        If (cr.StartPoint.Convert2d(pl).GetDistanceTo(p2) < 0.1) Then
                            p2 = cr.EndPoint.Convert2d(pl)
                        Else
                            p2 = cr.StartPoint.Convert2d(pl)
                        End If
                        m_Poly.AddVertexAt(m_Poly.NumberOfVertices, p2, 0, 0, 0)
                        clist.Remove(cr)
                        ' Leaving the For Each at once is required, because removing from clist
                        ' while enumerating it would invalidate the enumerator.
                        Exit For
                    End If
                Next
            End While

            ' If a pass stalled or the tail ended more than 0.1 from the first vertex, the outline
            ' is open and the partial polyline is discarded.
            If (clist.Count >= x) Or (p1.GetDistanceTo(p2) >= 0.1) Then
                m_Poly.Dispose()
                m_Poly = Nothing
                If ThrowError Then
                    Throw New System.Exception("A szerkesztett vonallánc (fal) nem záródik!")
                Else
                    Return False
                End If
            End If

            ' The source curves were added to the block table, so they are erased from the
            ' database once the polyline replaces them.
            For Each cv As Curve In m_Curves
                cv.Erase()
            Next

            m_Curves.Clear()

            ' The last vertex repeats the first, so it is dropped; the bulge of the closing
            ' segment already sits on the vertex before it, and Closed draws that segment back to
            ' vertex 0.
            m_Poly.RemoveVertexAt(m_Poly.NumberOfVertices - 1)
            m_Poly.TransformBy(Matrix3d.PlaneToWorld(pl))
            m_Poly.Closed = True

            DrawingManager.Instance.SetLayer(m_Poly, m_System)

            Return True
        End Function

        ''' <summary>
        ''' Rebuilds m_Curves and m_Edges from a Room, from its WEdges list when FromWWXml is set
        ''' and otherwise from r(i) up to WallCount. Each curve goes into the block table on the
        ''' jig's layer, ready for CreatePolygon. m_HasEnd and m_End are left untouched.
        ''' </summary>
        Public Sub CreateCurvesFromRoom(r As Objects.Room)
            If r.FromWWXml Then
                m_SaveStart = r.WEdges(0).StartPoint
            Else
                m_SaveStart = r(0).StartPoint
            End If
            m_Curves.Clear()
            m_Edges.Clear()
            If r.FromWWXml Then
                For i As Integer = 0 To r.WEdgesCount - 1
                    Dim crv As Curve
                    Dim es As New EdgeStr
                    es.Arc = r.WEdges(i).Arc

                    If r.WEdges(i).Arc Then
                        ' Arcs are rebuilt from centre, radius and angles with a Z normal, so
                        ' their edge records carry no start or end points.
                        crv = New Arc(r.WEdges(i).Center, Vector3d.ZAxis, r.WEdges(i).Radius, r.WEdges(i).StartAngle, r.WEdges(i).EndAngle)
                        es.StartAngle = r.WEdges(i).StartAngle
                        es.EndAngle = r.WEdges(i).EndAngle
                        es.Radius = r.WEdges(i).Radius
                        es.Center = r.WEdges(i).Center
                    Else
                        crv = New Line(r.WEdges(i).StartPoint, r.WEdges(i).EndPoint)
                        es.StartPoint = r.WEdges(i).StartPoint
                        es.EndPoint = r.WEdges(i).EndPoint
                    End If

                    DrawingManager.Instance.SetLayer(crv, m_System)
                    WrapperCache.Instance.AddToBlockTable(DrawingManager.Instance.Document, crv)

                    m_Edges.Add(es)
                    m_Curves.Add(crv)
                Next
            Else
                For i As Integer = 0 To r.WallCount - 1
                    Dim crv As Curve
                    Dim e As Edge = r(i)
                    Dim es As New EdgeStr
                    es.Arc = e.Arc

                    If e.Arc Then
                        crv = New Arc(e.Center, Vector3d.ZAxis, e.Radius, e.StartAngle, e.EndAngle)
                        es.StartAngle = e.StartAngle
                        es.EndAngle = e.EndAngle
                        es.Radius = e.Radius
                        es.Center = e.Center
                    Else
                        crv = New Line(e.StartPoint, e.EndPoint)
                        es.StartPoint = e.StartPoint
                        es.EndPoint = e.EndPoint
                    End If

                    DrawingManager.Instance.SetLayer(crv, m_System)
                    WrapperCache.Instance.AddToBlockTable(DrawingManager.Instance.Document, crv)

                    m_Edges.Add(es)
                    m_Curves.Add(crv)
                Next
            End If
        End Sub

        ''' <summary>
        ''' True only with at least two stored curves and the last end within 0.1 of the chain
        ''' start.
        ''' </summary>
        Public Function GetClosed() As Boolean
            Return (m_Curves.Count > 1) AndAlso (m_SaveStart.DistanceTo(m_End) < 0.1)
        End Function

        ''' <summary>
        ''' A polyline bulge is tan(sweep / 4); lines give 0. 8 * Atan(1) is 2π, and when the start
        ''' angle exceeds the end angle the arc crosses angle zero, so the start is moved back one
        ''' turn. For example, start 3π/2 and end π/2 gives a1 = -π/2, a sweep of π and a bulge of
        ''' tan(π/4) = 1, a half circle. clockwise negates it for arcs walked from end to start.
        ''' </summary>
        Private Function BulgeFromCurve(cv As Curve, clockwise As Boolean) As Double
            Dim d As Double = 0

            Dim arc As Arc = TryCast(cv, Arc)
            If arc Is Nothing Then Return d

            Dim a1 As Double
            If (arc.StartAngle > arc.EndAngle) Then
                a1 = arc.StartAngle - 8 * Atan(1)
            Else
                a1 = arc.StartAngle
            End If

            d = Tan((arc.EndAngle - a1) / 4)

            If clockwise Then d = -d

            Return d
        End Function

        ''' <summary>
        ''' Sets absolute positions from m_ConPoint, which discards any earlier rotation. With
        ''' m_ConPoint (100,50) and m_d = 40 the left line runs (80,50) to (80,25) and its circle is
        ''' centred at (80,25).
        ''' </summary>
        Public Overridable Sub UpdateConPoint()
            m_ConLLine.StartPoint = m_ConPoint + New Vector3d(-m_d / 2, 0, 0)
            m_ConLLine.EndPoint = m_ConPoint + New Vector3d(-m_d / 2, -CONN_DISTANCE, 0)
            m_ConLCircle.Center = m_ConPoint + New Vector3d(-m_d / 2, -CONN_DISTANCE, 0)

            m_ConRLine.StartPoint = m_ConPoint + New Vector3d(m_d / 2, 0, 0)
            m_ConRLine.EndPoint = m_ConPoint + New Vector3d(m_d / 2, -CONN_DISTANCE, 0)
            m_ConRCircle.Center = m_ConPoint + New Vector3d(m_d / 2, -CONN_DISTANCE, 0)
        End Sub

        ''' <summary>
        ''' Rotates the current geometry about m_ConPoint, so rotations add up; callers first undo
        ''' the old angle or start from an unrotated group.
        ''' </summary>
        Public Sub UpdateConAngle(a As Double)
            m_ConLCircle.TransformBy(Matrix3d.Rotation(a, Vector3d.ZAxis, m_ConPoint))
            m_ConLLine.TransformBy(Matrix3d.Rotation(a, Vector3d.ZAxis, m_ConPoint))
            m_ConRCircle.TransformBy(Matrix3d.Rotation(a, Vector3d.ZAxis, m_ConPoint))
            m_ConRLine.TransformBy(Matrix3d.Rotation(a, Vector3d.ZAxis, m_ConPoint))
        End Sub

        ''' <summary>
        ''' Centre of the left circle after any move and rotation; it needs SetConnPoint to have
        ''' run.
        ''' </summary>
        Public ReadOnly Property LeftConnPoint As Point3d
            Get
                Return m_ConLCircle.Center
            End Get
        End Property

        Public ReadOnly Property RightConnPoint As Point3d
            Get
                Return m_ConRCircle.Center
            End Get
        End Property

        ''' <summary>
        ''' Unrotated stubs point along -Y, at angle -π/2, so after rotating by m_ConAngle they
        ''' point at m_ConAngle - π/2. For m_ConAngle = 0 the vector is (0,-1).
        ''' </summary>
        Public ReadOnly Property ConnVector As Vector3d
            Get
                Dim v As Vector3d = New Vector3d(Math.Cos(m_ConAngle - (PI / 2)), Math.Sin(m_ConAngle - (PI / 2)), 0)
                Return v
            End Get
        End Property

        ''' <summary>
        ''' Each state reads one point or angle with Z forced to 0. NoChange is returned when the
        ''' input matches the stored value, which spares a redraw, and OK after an update. States
        ''' without a case fall through to OK.
        ''' </summary>
        Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus
            Select Case m_State
                Case State.Start
                    Dim pp As JigPromptPointOptions = New JigPromptPointOptions()
                    pp.UserInputControls = UserInputControls.Accept3dCoordinates Or UserInputControls.GovernedByOrthoMode
                    pp.Message = "Kezdőpozíció: "
                    If m_WW = 1 Then pp.Message = "Helyiség kontúr rajzolása"
                    Dim res As PromptPointResult = prompts.AcquirePoint(pp)
                    Dim pt As New Point3d(res.Value.X, res.Value.Y, 0)

                    ' Equals compares exactly, so any cursor movement counts as a change.
                    If m_Start.Equals(pt) Then
                        Return SamplerStatus.NoChange
                    Else
                        m_Start = pt
                        m_EdgeStr.StartPoint = m_Start
                    End If


                Case State.End
                    Dim pp As JigPromptPointOptions = New JigPromptPointOptions()
                    pp.UserInputControls = UserInputControls.Accept3dCoordinates Or UserInputControls.GovernedByOrthoMode
                    pp.Message = "Végpozíció: "
                    ' The base point makes the prompt draw a rubber band from the segment start.
                    pp.BasePoint = m_Start
                    pp.UseBasePoint = True
                    Dim res As PromptPointResult = prompts.AcquirePoint(pp)
                    Dim pt As New Point3d(res.Value.X, res.Value.Y, 0)

                    If m_Start.Equals(pt) Then
                        Return SamplerStatus.NoChange
                    ElseIf m_End.Equals(pt) Then
                        Return SamplerStatus.NoChange
                    Else
                        m_End = pt
                        m_Curve.EndPoint = m_End
                        m_EdgeStr.EndPoint = m_End
                    End If

                Case State.Arc
                    Dim pp As JigPromptPointOptions
                    pp = New JigPromptPointOptions()
                    pp.UserInputControls = UserInputControls.Accept3dCoordinates Or UserInputControls.GovernedByOrthoMode
                    pp.Cursor = CursorType.Crosshair
                    pp.Message = "Beillesztési pont megadása: "
                    pp.BasePoint = m_End
                    pp.UseBasePoint = True

                    Dim res As PromptPointResult = prompts.AcquirePoint(pp)
                    Dim pt As New Point3d(res.Value.X, res.Value.Y, 0)

                    If pt.Equals(m_ThirdPoint) Then Return SamplerStatus.NoChange
                    ' A third point on either chord end cannot define a circle, so the drag is
                    ' cancelled.
                    If m_Start.Equals(pt) Then Return SamplerStatus.Cancel
                    If m_End.Equals(pt) Then Return SamplerStatus.Cancel

                    m_ThirdPoint = pt
                    UpdateArc()

                Case State.Stamp
                    Dim pp As JigPromptPointOptions = New JigPromptPointOptions()
                    pp.UserInputControls = UserInputControls.Accept3dCoordinates Or UserInputControls.GovernedByOrthoMode
                    pp.Message = "Pecsét pozíció megadása: "
                    Dim res As PromptPointResult = prompts.AcquirePoint(pp)
                    Dim pt As New Point3d(res.Value.X, res.Value.Y, 0)

                    If m_Text.Location.Equals(pt) Then
                        Return SamplerStatus.NoChange
                    Else
                        m_Text.Location = pt
                    End If

                ' The connector follows the cursor freely here; SetConnDirection snaps it onto the
                ' polyline afterwards.
                Case State.ConnPoint
                    Dim pp As JigPromptPointOptions = New JigPromptPointOptions()
                    pp.UserInputControls = UserInputControls.Accept3dCoordinates Or UserInputControls.GovernedByOrthoMode
                    pp.Message = "Csatlakozási pont megadása: "
                    Dim res As PromptPointResult = prompts.AcquirePoint(pp)
                    Dim pt As New Point3d(res.Value.X, res.Value.Y, 0)

                    If m_ConPoint.Equals(pt) Then
                        Return SamplerStatus.NoChange
                    Else
                        m_ConPoint = pt
                        UpdateConPoint()
                    End If

                Case State.ConnDirection
                    Dim pp As JigPromptAngleOptions = New JigPromptAngleOptions()
                    pp.UserInputControls = UserInputControls.Accept3dCoordinates Or UserInputControls.GovernedByOrthoMode
                    pp.Cursor = CursorType.Invisible
                    pp.DefaultValue = 0
                    pp.Message = "Szög: "
                    pp.BasePoint = m_ConPoint
                    pp.UseBasePoint = True
                    Dim res As PromptDoubleResult = prompts.AcquireAngle(pp)

                    'Ha a csatlakozó vektora a fal felé mutat, akkor leállunk.
                    Dim alpha As Double = m_ConAngle - res.Value
                    ' With both angles in [0, 2π), one added turn brings alpha into [0, 2π).
                    If alpha < 0 Then alpha += PI * 2
                    If (0 <= alpha) And (alpha < PI) Then
                        Return SamplerStatus.NoChange 'Valamiért ez kell... a többi nem stimmel valamiért.
                    Else
                        ' The group is rotated back to unrotated, then to the angle plus π,
                        ' flipping the stubs to the other side of the tangent. For example, with
                        ' m_ConAngle 0 and a cursor at π/2, alpha is 3π/2, so the angle becomes π;
                        ' on the next sample alpha is π/2 and nothing changes. Only these two
                        ' orientations are reachable.
                        UpdateConAngle(-m_ConAngle)
                        m_ConAngle = m_ConAngle + PI
                        If m_ConAngle >= 2 * PI Then
                            m_ConAngle = m_ConAngle - (2 * PI)
                        End If
                        UpdateConAngle(m_ConAngle)
                    End If
            End Select

            Return SamplerStatus.OK
        End Function

        ''' <summary>
        ''' Drawing units per screen pixel, refreshed by ViewportDraw; 5 * m_Norm keeps the red
        ''' markers about 5 pixels wide at any zoom.
        ''' </summary>
        Private m_Norm As Double = 1

        ''' <summary>
        ''' Draws the text, polygon, preview and stored curves. It counts each endpoint, merging
        ''' points within 0.1, and puts a red circle on each point used by only one curve, showing
        ''' open ends of the outline. The function ends without Return, so it yields False, which
        ''' lets ViewportDraw run as well.
        ''' </summary>
        Protected Overrides Function WorldDraw(draw As WorldDraw) As Boolean

            If Not m_Text Is Nothing Then draw.Geometry.Draw(m_Text)
            If Not m_Poly Is Nothing Then draw.Geometry.Draw(m_Poly)
            If Not m_Curve Is Nothing Then draw.Geometry.Draw(m_Curve)

            Dim pts As New Dictionary(Of Point3d, Boolean)
            For Each c As Curve In m_Curves
                draw.Geometry.Draw(c)

                For Each p As Point3d In {c.StartPoint, c.EndPoint}
                    ' Exact keys are found by hash; otherwise a linear scan with the 0.1 tolerance
                    ' marks the matching key, and the new point is stored as matched too.
                    If (pts.ContainsKey(p)) Then
                        pts.Item(p) = True
                    Else
                        Dim f As Boolean = False
                        For Each pk As Point3d In pts.Keys
                            If p.DistanceTo(pk) < 0.1 Then
                                pts.Item(pk) = True
                                f = True
                                Exit For
                            End If
                        Next
                        pts.Add(p, f)
                    End If
                Next
            Next

            For Each pk As Point3d In pts.Keys
                If pts.Item(pk) = False Then
                    Dim myCircle As Circle = New Circle(pk, Vector3d.ZAxis, 5 * m_Norm)
                    myCircle.Color = Color.FromColor(System.Drawing.Color.Red)
                    draw.Geometry.Draw(myCircle)
                End If
            Next

            If Not m_ConLLine Is Nothing Then draw.Geometry.Draw(m_ConLLine)
            If Not m_ConLCircle Is Nothing Then draw.Geometry.Draw(m_ConLCircle)
            If Not m_ConRLine Is Nothing Then draw.Geometry.Draw(m_ConRLine)
            If Not m_ConRCircle Is Nothing Then draw.Geometry.Draw(m_ConRCircle)

        End Function

        ''' <summary>
        ''' Averages the pixels per unit in X and Y; for example 4 and 4 gives m_Norm = 2 / 8 =
        ''' 0.25, so a marker radius of 1.25 units.
        ''' </summary>
        Protected Overrides Sub ViewportDraw(draw As ViewportDraw)
            MyBase.ViewportDraw(draw)
            Dim v1 As Point2d = draw.Viewport.GetNumPixelsInUnitSquare(Point3d.Origin)
            m_Norm = 2 / (v1.X + v1.Y)
        End Sub

        ''' <summary>
        ''' Runs from SetArc and on each Arc-state sample; m_Curve must hold the Arc made by SetArc.
        ''' </summary>
        Private Sub UpdateArc()
            ' No circle passes through three points on one line, so the arc is left as it was
            ' until the middle point moves off the line.
            If New Line3d(m_Start, m_End).IsOn(m_ThirdPoint) Then Return
            Dim oArc As Autodesk.AutoCAD.DatabaseServices.Arc = m_Curve
            Dim oCArc As Autodesk.AutoCAD.Geometry.CircularArc3d = New Autodesk.AutoCAD.Geometry.CircularArc3d(m_Start, m_ThirdPoint, m_End)
            ' Set the Arc entity to the circular arc's center and radius
            oArc.Center = oCArc.Center
            oArc.Radius = oCArc.Radius
            ' Align arc to curve's start and endpoint
            oArc.StartPoint = m_Start
            oArc.EndPoint = m_End
            ' Correct the start point with a displacement matrix
            oArc.TransformBy(Matrix3d.Displacement(oArc.StartPoint.GetVectorTo(m_Start)))
            ' Rotate the arc so that it runs from the start point towards the end point
            oArc.TransformBy( _
                Matrix3d.Rotation( _
                -oArc.StartPoint.GetVectorTo(oArc.EndPoint).GetAngleTo(oArc.StartPoint.GetVectorTo(m_End)), _
                Vector3d.ZAxis, _
                oArc.StartPoint _
                ) _
            )
            ' The final angles, centre and radius are copied into the edge record so the stored
            ' edge matches the drawn arc.
            m_EdgeStr.StartAngle = oArc.StartAngle
            m_EdgeStr.EndAngle = oArc.EndAngle
            m_EdgeStr.Center = oArc.Center
            m_EdgeStr.Radius = oArc.Radius
            m_Curve = oArc
        End Sub

    End Class

End Namespace
