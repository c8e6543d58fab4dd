' Stand-in for the host's drawing entities with their geometry: Entity (colour, layer, linetype,
' line weight, transform, extents), Curve (end points, closest point, derivative, area), Line,
' Circle, Arc, Polyline (2D vertices with bulges), Polyline3d, MText, DBText, Hatch,
' AlignedDimension and BlockReference (an insert of a block definition), plus the image classes
' the plug-in names. Arcs and bulges run counter-clockwise about the normal; angles are measured in
' the plane's own axes, whose X axis follows the arbitrary axis rule of drawing files.
Namespace DatabaseServices

    Public MustInherit Class Entity
        Inherits DBObject

        ''' <summary>
        ''' Setting a layer name that the database's layer table does not hold is simply stored in
        ''' this stub, where AutoCAD refuses a layer name it cannot find.
        ''' </summary>
        Private m_Color As Colors.Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByLayer, 256)
        Private m_Layer As String = "0"
        Private m_Linetype As String = "ByLayer"
        Private m_LinetypeScale As Double = 1
        Private m_LineWeight As LineWeight = LineWeight.ByLayer

        Public Property Color As Colors.Color
            Get
                Return m_Color
            End Get
            Set(value As Colors.Color)
                m_Color = value
            End Set
        End Property

        Public Property Layer As String
            Get
                Return m_Layer
            End Get
            Set(value As String)
                m_Layer = value
            End Set
        End Property

        ''' <summary>The record of the entity's layer in its database (or the working one).</summary>
        Friend ReadOnly Property LayerId As ObjectId
            Get
                Dim db = If(m_Db, DatabaseServices.Database.WorkingDatabase)
                If db Is Nothing OrElse db.m_LayerTable.IsNull Then Return ObjectId.Null
                Dim table = DirectCast(db.m_LayerTable.Obj, LayerTable)
                Return If(table.Has(m_Layer), table(m_Layer), ObjectId.Null)
            End Get
        End Property

        ''' <summary>
        ''' The allowHidden argument is ignored in this stub and only the record's name is kept,
        ''' while in AutoCAD it decides whether a hidden layer may be assigned.
        ''' </summary>
        Public Sub SetLayerId(newValue As ObjectId, allowHidden As Boolean)
            m_Layer = DirectCast(newValue.Obj, LayerTableRecord).Name
        End Sub

        Public Property Linetype As String
            Get
                Return m_Linetype
            End Get
            Set(value As String)
                m_Linetype = value
            End Set
        End Property

        Public Property LinetypeScale As Double
            Get
                Return m_LinetypeScale
            End Get
            Set(value As Double)
                m_LinetypeScale = value
            End Set
        End Property

        Public Property LineWeight As LineWeight
            Get
                Return m_LineWeight
            End Get
            Set(value As LineWeight)
                m_LineWeight = value
            End Set
        End Property

        ''' <summary>Current layer of the entity's (or the working) database; colour, linetype and weight by layer.</summary>
        Public Sub SetDatabaseDefaults()
            Dim db = If(m_Db, DatabaseServices.Database.WorkingDatabase)
            If db IsNot Nothing AndAlso db.m_Clayer.IsValid Then m_Layer = DirectCast(db.m_Clayer.Obj, LayerTableRecord).Name
            m_Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByLayer, 256)
            m_Linetype = "ByLayer"
            m_LinetypeScale = 1
            m_LineWeight = LineWeight.ByLayer
        End Sub

        Public Overridable Sub TransformBy(transform As Geometry.Matrix3d)
            Remember()
            Me.Transform(transform)
        End Sub

        Public ReadOnly Property GeometricExtents As Extents3d
            Get
                Return Extents3d.Around(ExtentPoints())
            End Get
        End Property

        ''' <summary>Shows the entity again on the screen; the stand-in has none, so there is nothing to do.</summary>
        Public Sub Draw()
        End Sub

        Friend MustOverride Sub Transform(m As Geometry.Matrix3d)

        ''' <summary>Points whose bounding box is the entity's extents.</summary>
        Friend MustOverride Function ExtentPoints() As List(Of Geometry.Point3d)

        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Put("color", m_Color)
            r.Put("layer", m_Layer)
            r.Put("linetype", m_Linetype)
            r.Put("ltscale", m_LinetypeScale)
            r.Put("lineweight", CInt(m_LineWeight))
        End Sub

        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            m_Color = r.Color("color")
            m_Layer = r.Text("layer")
            m_Linetype = r.Text("linetype")
            m_LinetypeScale = r.Number("ltscale")
            m_LineWeight = CType(CInt(r.Number("lineweight")), LineWeight)
        End Sub
    End Class

    Public MustInherit Class Curve
        Inherits Entity

        Public MustOverride Property StartPoint As Geometry.Point3d
        Public MustOverride Property EndPoint As Geometry.Point3d

        Public Overridable ReadOnly Property Area As Double
            Get
                Return 0
            End Get
        End Property

        Public Overridable Property Closed As Boolean
            Get
                Return False
            End Get
            Set(value As Boolean)
                Throw New Runtime.Exception(Runtime.ErrorStatus.NotApplicable)
            End Set
        End Property

        Public MustOverride Function GetClosestPointTo(givenPoint As Geometry.Point3d, extend As Boolean) As Geometry.Point3d

        ''' <summary>The point of the curve nearest to the line through givenPoint along direction.</summary>
        Public Overridable Function GetClosestPointTo(givenPoint As Geometry.Point3d, direction As Geometry.Vector3d, extend As Boolean) As Geometry.Point3d
            Throw New Runtime.Exception(Runtime.ErrorStatus.NotApplicable)
        End Function

        Public Overridable Function GetPointAtParameter(value As Double) As Geometry.Point3d
            Throw New Runtime.Exception(Runtime.ErrorStatus.NotApplicable)
        End Function

        ''' <summary>The tangent at the point of the curve nearest to point.</summary>
        Public Overridable Function GetFirstDerivative(point As Geometry.Point3d) As Geometry.Vector3d
            Throw New Runtime.Exception(Runtime.ErrorStatus.NotApplicable)
        End Function

        ''' <summary>Points along the curve, arcs in steps of at most 10 degrees.</summary>
        Friend MustOverride Function Sample() As List(Of Geometry.Point3d)
    End Class

    Public Class Line
        Inherits Curve

        Private m_Start, m_End As Geometry.Point3d

        Public Sub New()
        End Sub

        Public Sub New(pointer1 As Geometry.Point3d, pointer2 As Geometry.Point3d)
            m_Start = pointer1
            m_End = pointer2
        End Sub

        Public Overrides Property StartPoint As Geometry.Point3d
            Get
                Return m_Start
            End Get
            Set(value As Geometry.Point3d)
                m_Start = value
            End Set
        End Property

        Public Overrides Property EndPoint As Geometry.Point3d
            Get
                Return m_End
            End Get
            Set(value As Geometry.Point3d)
                m_End = value
            End Set
        End Property

        Public ReadOnly Property Length As Double
            Get
                Return m_Start.DistanceTo(m_End)
            End Get
        End Property

        Public Overrides Function GetClosestPointTo(givenPoint As Geometry.Point3d, extend As Boolean) As Geometry.Point3d
            Return CurveMath.OnSegment(givenPoint, m_Start, m_End, extend)
        End Function

        Public Overrides Function GetClosestPointTo(givenPoint As Geometry.Point3d, direction As Geometry.Vector3d, extend As Boolean) As Geometry.Point3d
            ' Closest points of two lines: this one (start + t u) and the one through givenPoint along direction.
            Dim u = m_Start.GetVectorTo(m_End), d = direction, w = givenPoint.GetVectorTo(m_Start)
            Dim a = u.DotProduct(u), b = u.DotProduct(d), c = d.DotProduct(d)
            Dim denominator = a * c - b * b
            If Math.Abs(denominator) < 0.000000000001 * a * c Then Return GetClosestPointTo(givenPoint, extend)
            Dim t = (b * d.DotProduct(w) - c * u.DotProduct(w)) / denominator
            If Not extend Then t = Math.Max(0, Math.Min(1, t))
            Return m_Start + u * t
        End Function

        ''' <summary>The parameter is the distance from the start point.</summary>
        Public Overrides Function GetPointAtParameter(value As Double) As Geometry.Point3d
            Return m_Start + m_Start.GetVectorTo(m_End).GetNormal() * value
        End Function

        Public Overrides Function GetFirstDerivative(point As Geometry.Point3d) As Geometry.Vector3d
            Return m_Start.GetVectorTo(m_End)
        End Function

        Friend Overrides Function Sample() As List(Of Geometry.Point3d)
            Return New List(Of Geometry.Point3d) From {m_Start, m_End}
        End Function

        Friend Overrides Sub Transform(m As Geometry.Matrix3d)
            m_Start = m_Start.TransformBy(m)
            m_End = m_End.TransformBy(m)
        End Sub

        Friend Overrides Function ExtentPoints() As List(Of Geometry.Point3d)
            Return Sample()
        End Function

        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Put("start", m_Start)
            r.Put("end", m_End)
        End Sub

        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            m_Start = r.Point("start")
            m_End = r.Point("end")
        End Sub
    End Class

    Public Class Circle
        Inherits Curve

        Private m_Center As Geometry.Point3d
        Private m_Normal As Geometry.Vector3d = Geometry.Vector3d.ZAxis
        Private m_Radius As Double

        Public Sub New()
        End Sub

        Public Sub New(center As Geometry.Point3d, normal As Geometry.Vector3d, radius As Double)
            m_Center = center
            m_Normal = normal.GetNormal()
            m_Radius = radius
        End Sub

        Public Property Center As Geometry.Point3d
            Get
                Return m_Center
            End Get
            Set(value As Geometry.Point3d)
                m_Center = value
            End Set
        End Property

        ''' <summary>
        ''' Read-only in this stub, unlike AutoCAD's Circle, whose Normal can be set.
        ''' </summary>
        Public ReadOnly Property Normal As Geometry.Vector3d
            Get
                Return m_Normal
            End Get
        End Property

        ''' <summary>
        ''' Read-only in this stub, unlike AutoCAD's Circle, whose Radius can be set.
        ''' </summary>
        Public ReadOnly Property Radius As Double
            Get
                Return m_Radius
            End Get
        End Property

        Public Overrides Property StartPoint As Geometry.Point3d
            Get
                Return CurveMath.OnCircle(m_Center, m_Normal, m_Radius, 0)
            End Get
            Set(value As Geometry.Point3d)
                Throw New Runtime.Exception(Runtime.ErrorStatus.NotApplicable)
            End Set
        End Property

        Public Overrides Property EndPoint As Geometry.Point3d
            Get
                Return StartPoint
            End Get
            Set(value As Geometry.Point3d)
                Throw New Runtime.Exception(Runtime.ErrorStatus.NotApplicable)
            End Set
        End Property

        Public Overrides ReadOnly Property Area As Double
            Get
                Return Math.PI * m_Radius * m_Radius
            End Get
        End Property

        Public Overrides Property Closed As Boolean
            Get
                Return True
            End Get
            Set(value As Boolean)
                Throw New Runtime.Exception(Runtime.ErrorStatus.NotApplicable)
            End Set
        End Property

        Public Overrides Function GetClosestPointTo(givenPoint As Geometry.Point3d, extend As Boolean) As Geometry.Point3d
            Return CurveMath.OnArc(givenPoint, m_Center, m_Normal, m_Radius, 0, 2 * Math.PI)
        End Function

        Friend Overrides Function Sample() As List(Of Geometry.Point3d)
            Return CurveMath.SampleArc(m_Center, m_Normal, m_Radius, 0, 2 * Math.PI)
        End Function

        Friend Overrides Sub Transform(m As Geometry.Matrix3d)
            ' A non-uniform scaling is not refused here: the radius takes the scale of the X axis
            ' alone. AutoCAD refuses to scale a circle or arc non-uniformly.
            m_Radius *= CurveMath.ScaleOf(m)
            m_Center = m_Center.TransformBy(m)
            m_Normal = m_Normal.TransformBy(m).GetNormal()
        End Sub

        Friend Overrides Function ExtentPoints() As List(Of Geometry.Point3d)
            Return CurveMath.ArcExtremes(m_Center, m_Normal, m_Radius, 0, 2 * Math.PI)
        End Function

        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Put("center", m_Center)
            r.Put("normal", m_Normal)
            r.Put("radius", m_Radius)
        End Sub

        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            m_Center = r.Point("center")
            m_Normal = r.Vector("normal")
            m_Radius = r.Number("radius")
        End Sub
    End Class

    Public Class Arc
        Inherits Curve

        Private m_Center As Geometry.Point3d
        Private m_Normal As Geometry.Vector3d = Geometry.Vector3d.ZAxis
        Private m_Radius, m_StartAngle, m_EndAngle As Double

        Public Sub New()
        End Sub

        Public Sub New(center As Geometry.Point3d, radius As Double, startAngle As Double, endAngle As Double)
            Me.New(center, Geometry.Vector3d.ZAxis, radius, startAngle, endAngle)
        End Sub

        Public Sub New(center As Geometry.Point3d, normal As Geometry.Vector3d, radius As Double, startAngle As Double, endAngle As Double)
            m_Center = center
            m_Normal = normal.GetNormal()
            m_Radius = radius
            m_StartAngle = CurveMath.Angle(startAngle)
            m_EndAngle = CurveMath.Angle(endAngle)
        End Sub

        Public Property Center As Geometry.Point3d
            Get
                Return m_Center
            End Get
            Set(value As Geometry.Point3d)
                m_Center = value
            End Set
        End Property

        ''' <summary>
        ''' Read-only in this stub, unlike AutoCAD's Arc, whose Normal can be set.
        ''' </summary>
        Public ReadOnly Property Normal As Geometry.Vector3d
            Get
                Return m_Normal
            End Get
        End Property

        Public Property Radius As Double
            Get
                Return m_Radius
            End Get
            Set(value As Double)
                m_Radius = value
            End Set
        End Property

        ''' <summary>In radians, 0 to 2π.</summary>
        Public Property StartAngle As Double
            Get
                Return m_StartAngle
            End Get
            Set(value As Double)
                m_StartAngle = CurveMath.Angle(value)
            End Set
        End Property

        Public Property EndAngle As Double
            Get
                Return m_EndAngle
            End Get
            Set(value As Double)
                m_EndAngle = CurveMath.Angle(value)
            End Set
        End Property

        Private ReadOnly Property Sweep As Double
            Get
                Return CurveMath.Angle(m_EndAngle - m_StartAngle)
            End Get
        End Property

        ''' <summary>Setting an end point turns that end of the arc towards the point.</summary>
        Public Overrides Property StartPoint As Geometry.Point3d
            Get
                Return CurveMath.OnCircle(m_Center, m_Normal, m_Radius, m_StartAngle)
            End Get
            Set(value As Geometry.Point3d)
                m_StartAngle = CurveMath.AngleOf(m_Center, m_Normal, value)
            End Set
        End Property

        Public Overrides Property EndPoint As Geometry.Point3d
            Get
                Return CurveMath.OnCircle(m_Center, m_Normal, m_Radius, m_EndAngle)
            End Get
            Set(value As Geometry.Point3d)
                m_EndAngle = CurveMath.AngleOf(m_Center, m_Normal, value)
            End Set
        End Property

        ''' <summary>The segment between the arc and its chord.</summary>
        Public Overrides ReadOnly Property Area As Double
            Get
                Return m_Radius * m_Radius / 2 * (Sweep - Math.Sin(Sweep))
            End Get
        End Property

        Public Overrides Function GetClosestPointTo(givenPoint As Geometry.Point3d, extend As Boolean) As Geometry.Point3d
            If extend Then Return CurveMath.OnArc(givenPoint, m_Center, m_Normal, m_Radius, 0, 2 * Math.PI)
            Return CurveMath.OnArc(givenPoint, m_Center, m_Normal, m_Radius, m_StartAngle, Sweep)
        End Function

        Public Overrides Function GetFirstDerivative(point As Geometry.Point3d) As Geometry.Vector3d
            Return m_Normal.CrossProduct(m_Center.GetVectorTo(GetClosestPointTo(point, False)))
        End Function

        Friend Overrides Function Sample() As List(Of Geometry.Point3d)
            Return CurveMath.SampleArc(m_Center, m_Normal, m_Radius, m_StartAngle, Sweep)
        End Function

        ''' <summary>A mirroring keeps the normal and swaps the ends, so the arc still runs counter-clockwise.</summary>
        Friend Overrides Sub Transform(m As Geometry.Matrix3d)
            Dim sweep = Me.Sweep
            Dim first = If(CurveMath.IsMirror(m), EndPoint, StartPoint).TransformBy(m)
            m_Radius *= CurveMath.ScaleOf(m)
            m_Center = m_Center.TransformBy(m)
            m_Normal = m_Normal.TransformBy(m).GetNormal()
            m_StartAngle = CurveMath.AngleOf(m_Center, m_Normal, first)
            m_EndAngle = CurveMath.Angle(m_StartAngle + sweep)
        End Sub

        Friend Overrides Function ExtentPoints() As List(Of Geometry.Point3d)
            Return CurveMath.ArcExtremes(m_Center, m_Normal, m_Radius, m_StartAngle, Sweep)
        End Function

        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Put("center", m_Center)
            r.Put("normal", m_Normal)
            r.Put("radius", m_Radius)
            r.Put("startangle", m_StartAngle)
            r.Put("endangle", m_EndAngle)
        End Sub

        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            m_Center = r.Point("center")
            m_Normal = r.Vector("normal")
            m_Radius = r.Number("radius")
            m_StartAngle = r.Number("startangle")
            m_EndAngle = r.Number("endangle")
        End Sub
    End Class

    ''' <summary>A 2D polyline: vertices (x, y in its plane, with the bulge of the segment that starts there).</summary>
    Public Class Polyline
        Inherits Curve

        ' Each vertex: x, y, bulge, start width, end width.
        Private m_Vertices As New List(Of Double())
        Private m_Closed As Boolean
        Private m_Elevation As Double
        Private m_Normal As Geometry.Vector3d = Geometry.Vector3d.ZAxis

        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return m_Vertices.Count
            End Get
        End Property

        Public Sub AddVertexAt(index As Integer, pt As Geometry.Point2d, bulge As Double, startWidth As Double, endWidth As Double)
            m_Vertices.Insert(index, New Double() {pt.X, pt.Y, bulge, startWidth, endWidth})
        End Sub

        Public Sub RemoveVertexAt(index As Integer)
            m_Vertices.RemoveAt(index)
        End Sub

        Public Sub SetBulgeAt(index As Integer, bulge As Double)
            m_Vertices(index)(2) = bulge
        End Sub

        Public Overrides Property Closed As Boolean
            Get
                Return m_Closed
            End Get
            Set(value As Boolean)
                m_Closed = value
            End Set
        End Property

        Private ReadOnly Property Plane As Geometry.Plane
            Get
                Return New Geometry.Plane(Geometry.Point3d.Origin, m_Normal)
            End Get
        End Property

        Public Function GetPoint3dAt(index As Integer) As Geometry.Point3d
            Return PointAt(index)
        End Function

        Private Function PointAt(index As Integer) As Geometry.Point3d
            Dim p = Plane, v = m_Vertices(index)
            Return Geometry.Point3d.Origin + p.UAxis * v(0) + p.VAxis * v(1) + m_Normal * m_Elevation
        End Function

        Private Sub MoveVertex(index As Integer, value As Geometry.Point3d)
            Dim p = Plane, w = Geometry.Point3d.Origin.GetVectorTo(value)
            m_Vertices(index)(0) = w.DotProduct(p.UAxis)
            m_Vertices(index)(1) = w.DotProduct(p.VAxis)
        End Sub

        Public Overrides Property StartPoint As Geometry.Point3d
            Get
                Return PointAt(0)
            End Get
            Set(value As Geometry.Point3d)
                MoveVertex(0, value)
            End Set
        End Property

        Public Overrides Property EndPoint As Geometry.Point3d
            Get
                Return PointAt(If(m_Closed, 0, m_Vertices.Count - 1))
            End Get
            Set(value As Geometry.Point3d)
                MoveVertex(If(m_Closed, 0, m_Vertices.Count - 1), value)
            End Set
        End Property

        ''' <summary>The segments in order: straight, or arcs from the bulges (a closed polyline has one more).</summary>
        Private Function Segments() As List(Of CurveMath.Segment)
            Dim result As New List(Of CurveMath.Segment)
            Dim count = If(m_Closed, m_Vertices.Count, m_Vertices.Count - 1)
            For i = 0 To count - 1
                Dim j = (i + 1) Mod m_Vertices.Count
                result.Add(CurveMath.Segment.Make(PointAt(i), PointAt(j), m_Vertices(i)(2), m_Normal))
            Next
            Return result
        End Function

        ''' <summary>Enclosed area, taking the polyline as closed: the vertex polygon plus the bulge segments.</summary>
        Public Overrides ReadOnly Property Area As Double
            Get
                Dim sum = 0.0
                For i = 0 To m_Vertices.Count - 1
                    Dim a = m_Vertices(i), b = m_Vertices((i + 1) Mod m_Vertices.Count)
                    sum += (a(0) * b(1) - b(0) * a(1)) / 2
                    If i < m_Vertices.Count - 1 OrElse m_Closed Then
                        Dim s = CurveMath.Segment.Make(PointAt(i), PointAt((i + 1) Mod m_Vertices.Count), a(2), m_Normal)
                        If s.IsArc Then sum += Math.Sign(s.Sweep) * s.Radius * s.Radius / 2 * (Math.Abs(s.Sweep) - Math.Sin(Math.Abs(s.Sweep)))
                    End If
                Next
                Return Math.Abs(sum)
            End Get
        End Property

        ''' <summary>
        ''' The extend argument is ignored in this stub, so the point always lies on the polyline
        ''' itself. In AutoCAD, extend lets the point fall on the curve's extension beyond its ends.
        ''' </summary>
        Public Overrides Function GetClosestPointTo(givenPoint As Geometry.Point3d, extend As Boolean) As Geometry.Point3d
            Return Nearest(givenPoint).Closest(givenPoint)
        End Function

        Public Overrides Function GetFirstDerivative(point As Geometry.Point3d) As Geometry.Vector3d
            Return Nearest(point).Tangent(point)
        End Function

        Private Function Nearest(p As Geometry.Point3d) As CurveMath.Segment
            Return Segments().OrderBy(Function(s) s.Closest(p).DistanceTo(p)).First()
        End Function

        Friend Overrides Function Sample() As List(Of Geometry.Point3d)
            Dim result As New List(Of Geometry.Point3d)
            If m_Vertices.Count > 0 Then result.Add(PointAt(0))
            For Each s In Segments()
                result.AddRange(s.Sample().Skip(1))
            Next
            Return result
        End Function

        ''' <summary>Vertices move with the transform; a mirroring reverses the bulges.</summary>
        Friend Overrides Sub Transform(m As Geometry.Matrix3d)
            Dim points = Enumerable.Range(0, m_Vertices.Count).Select(Function(i) PointAt(i).TransformBy(m)).ToList()
            Dim mirror = CurveMath.IsMirror(m)
            m_Normal = m_Normal.TransformBy(m).GetNormal()
            For i = 0 To points.Count - 1
                MoveVertex(i, points(i))
                If mirror Then m_Vertices(i)(2) = -m_Vertices(i)(2)
            Next
            If points.Count > 0 Then m_Elevation = Geometry.Point3d.Origin.GetVectorTo(points(0)).DotProduct(m_Normal)
        End Sub

        Friend Overrides Function ExtentPoints() As List(Of Geometry.Point3d)
            Dim result As New List(Of Geometry.Point3d)
            If m_Vertices.Count > 0 Then result.Add(PointAt(0))
            For Each s In Segments()
                result.AddRange(s.Extremes())
            Next
            Return result
        End Function

        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Put("closed", m_Closed)
            r.Put("elevation", m_Elevation)
            r.Put("normal", m_Normal)
            For Each v In m_Vertices
                r.Put("vertex", CType(v.Clone(), Double()))
            Next
        End Sub

        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            m_Closed = r.Flag("closed")
            m_Elevation = r.Number("elevation")
            m_Normal = r.Vector("normal")
            m_Vertices = r.All("vertex").Select(Function(v) CType(DwgRecord.Nums(v).Clone(), Double())).ToList()
        End Sub
    End Class

    ''' <summary>A polyline of straight segments through 3D points.</summary>
    Public Class Polyline3d
        Inherits Curve

        Private m_Points As New List(Of Geometry.Point3d)
        Private m_Closed As Boolean

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The type argument is ignored, so even a spline-fit type gives straight segments through
        ''' the given points in this stub.
        ''' </summary>
        Public Sub New(type As Poly3dType, vertices As Geometry.Point3dCollection, closed As Boolean)
            m_Points.AddRange(vertices)
            m_Closed = closed
        End Sub

        Public Overrides Property StartPoint As Geometry.Point3d
            Get
                Return m_Points(0)
            End Get
            Set(value As Geometry.Point3d)
                m_Points(0) = value
            End Set
        End Property

        Public Overrides Property EndPoint As Geometry.Point3d
            Get
                Return m_Points(If(m_Closed, 0, m_Points.Count - 1))
            End Get
            Set(value As Geometry.Point3d)
                m_Points(If(m_Closed, 0, m_Points.Count - 1)) = value
            End Set
        End Property

        Public Overrides Property Closed As Boolean
            Get
                Return m_Closed
            End Get
            Set(value As Boolean)
                m_Closed = value
            End Set
        End Property

        ''' <summary>The area of the polygon (taken as closed), by the cross products of its edges.</summary>
        Public Overrides ReadOnly Property Area As Double
            Get
                Dim sum As New Geometry.Vector3d()
                For i = 0 To m_Points.Count - 1
                    Dim a = Geometry.Point3d.Origin.GetVectorTo(m_Points(i))
                    sum = sum + a.CrossProduct(Geometry.Point3d.Origin.GetVectorTo(m_Points((i + 1) Mod m_Points.Count)))
                Next
                Return sum.Length / 2
            End Get
        End Property

        ''' <summary>
        ''' The extend argument is ignored in this stub, and each segment is clamped to its ends. In
        ''' AutoCAD, extend lets the point fall beyond the curve's ends.
        ''' </summary>
        Public Overrides Function GetClosestPointTo(givenPoint As Geometry.Point3d, extend As Boolean) As Geometry.Point3d
            Dim pts = Sample()
            Return Enumerable.Range(0, pts.Count - 1).Select(Function(i) CurveMath.OnSegment(givenPoint, pts(i), pts(i + 1), False)).
                OrderBy(Function(p) p.DistanceTo(givenPoint)).First()
        End Function

        Friend Overrides Function Sample() As List(Of Geometry.Point3d)
            Dim result As New List(Of Geometry.Point3d)(m_Points)
            If m_Closed AndAlso m_Points.Count > 0 Then result.Add(m_Points(0))
            Return result
        End Function

        Friend Overrides Sub Transform(m As Geometry.Matrix3d)
            m_Points = m_Points.Select(Function(p) p.TransformBy(m)).ToList()
        End Sub

        Friend Overrides Function ExtentPoints() As List(Of Geometry.Point3d)
            Return New List(Of Geometry.Point3d)(m_Points)
        End Function

        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Put("closed", m_Closed)
            For Each p In m_Points
                r.Put("point", p)
            Next
        End Sub

        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            m_Closed = r.Flag("closed")
            m_Points = r.All("point").Select(Function(v) New Geometry.Point3d(DwgRecord.Nums(v))).ToList()
        End Sub
    End Class

    ''' <summary>
    ''' Multi-line text hanging from its location (top left). Its extents take each character as
    ''' 0.6 of the text height wide and lines 5/3 of the height apart.
    ''' </summary>
    Public Class MText
        Inherits Entity

        Private m_Location As Geometry.Point3d
        Private m_Contents As String = ""
        Private m_TextHeight As Double = 2.5

        Public Property Location As Geometry.Point3d
            Get
                Return m_Location
            End Get
            Set(value As Geometry.Point3d)
                m_Location = value
            End Set
        End Property

        Public Property Contents As String
            Get
                Return m_Contents
            End Get
            Set(value As String)
                m_Contents = value
            End Set
        End Property

        Public Property TextHeight As Double
            Get
                Return m_TextHeight
            End Get
            Set(value As Double)
                m_TextHeight = value
            End Set
        End Property

        Friend Overrides Sub Transform(m As Geometry.Matrix3d)
            m_TextHeight *= CurveMath.ScaleOf(m)
            m_Location = m_Location.TransformBy(m)
        End Sub

        Friend Overrides Function ExtentPoints() As List(Of Geometry.Point3d)
            Dim lines = m_Contents.Split(New String() {"\P", vbCrLf, vbLf}, StringSplitOptions.None)
            Dim width = lines.Max(Function(l) l.Length) * 0.6 * m_TextHeight
            Dim depth = (lines.Length * 5 / 3 - 2 / 3) * m_TextHeight
            Return New List(Of Geometry.Point3d) From {m_Location, m_Location + New Geometry.Vector3d(width, -depth, 0)}
        End Function

        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Put("location", m_Location)
            r.Put("contents", m_Contents)
            r.Put("height", m_TextHeight)
        End Sub

        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            m_Location = r.Point("location")
            m_Contents = r.Text("contents")
            m_TextHeight = r.Number("height")
        End Sub
    End Class

    ''' <summary>A single line of text standing on its position (bottom left); characters 0.6 of the height wide.</summary>
    Public Class DBText
        Inherits Entity

        Private m_Position As Geometry.Point3d
        Private m_Height As Double = 2.5
        Private m_Text As String = ""

        Public Property Position As Geometry.Point3d
            Get
                Return m_Position
            End Get
            Set(value As Geometry.Point3d)
                m_Position = value
            End Set
        End Property

        Public Property Height As Double
            Get
                Return m_Height
            End Get
            Set(value As Double)
                m_Height = value
            End Set
        End Property

        Public Property TextString As String
            Get
                Return m_Text
            End Get
            Set(value As String)
                m_Text = value
            End Set
        End Property

        Friend Overrides Sub Transform(m As Geometry.Matrix3d)
            m_Height *= CurveMath.ScaleOf(m)
            m_Position = m_Position.TransformBy(m)
        End Sub

        Friend Overrides Function ExtentPoints() As List(Of Geometry.Point3d)
            Return New List(Of Geometry.Point3d) From {m_Position, m_Position + New Geometry.Vector3d(m_Text.Length * 0.6 * m_Height, m_Height, 0)}
        End Function

        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Put("position", m_Position)
            r.Put("height", m_Height)
            r.Put("text", m_Text)
        End Sub

        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            m_Position = r.Point("position")
            m_Height = r.Number("height")
            m_Text = r.Text("text")
        End Sub
    End Class

    ''' <summary>
    ''' A hatch: its pattern and its boundary loops, taken over as points from the boundary curves
    ''' when the loop is appended. The stand-in does not fill the pattern in.
    ''' </summary>
    Public Class Hatch
        Inherits Entity

        Private m_PatternScale As Double = 1
        Private m_PatternName As String = ""
        Private m_Associative As Boolean
        Private m_Loops As New List(Of Geometry.Point3d())

        Public Property PatternScale As Double
            Get
                Return m_PatternScale
            End Get
            Set(value As Double)
                m_PatternScale = value
            End Set
        End Property

        Public Property Associative As Boolean
            Get
                Return m_Associative
            End Get
            Set(value As Boolean)
                m_Associative = value
            End Set
        End Property

        ''' <summary>
        ''' The patternType argument is ignored in this stub and only the name is kept, while
        ''' AutoCAD uses it to tell predefined, user-defined and custom patterns apart.
        ''' </summary>
        Public Sub SetHatchPattern(patternType As HatchPatternType, patternName As String)
            m_PatternName = patternName
        End Sub

        ''' <summary>
        ''' The loopType argument is ignored, and only points sampled from the boundary curves are
        ''' kept, not their ids. A later change to those curves therefore never reaches the hatch
        ''' here, whereas in AutoCAD an associative hatch follows its boundary objects.
        ''' </summary>
        Public Sub AppendLoop(loopType As HatchLoopTypes, dbObjIds As ObjectIdCollection)
            Dim points As New List(Of Geometry.Point3d)
            For Each rid In dbObjIds
                points.AddRange(DirectCast(rid.Obj, Curve).Sample())
            Next
            m_Loops.Add(points.ToArray())
        End Sub

        ''' <summary>Works out the pattern lines for display; without a display there are none to keep.</summary>
        Public Sub EvaluateHatch(underEstimateNumLines As Boolean)
        End Sub

        Friend Overrides Sub Transform(m As Geometry.Matrix3d)
            m_Loops = m_Loops.Select(Function(l) l.Select(Function(p) p.TransformBy(m)).ToArray()).ToList()
        End Sub

        Friend Overrides Function ExtentPoints() As List(Of Geometry.Point3d)
            Return m_Loops.SelectMany(Function(l) l).ToList()
        End Function

        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Put("pattern", m_PatternName)
            r.Put("patternscale", m_PatternScale)
            r.Put("associative", m_Associative)
            For Each l In m_Loops
                r.Put("loop", l.SelectMany(Function(p) New Double() {p.X, p.Y, p.Z}).ToArray())
            Next
        End Sub

        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            m_PatternName = r.Text("pattern")
            m_PatternScale = r.Number("patternscale")
            m_Associative = r.Flag("associative")
            m_Loops = r.All("loop").Select(Function(v)
                                               Dim n = DwgRecord.Nums(v)
                                               Return Enumerable.Range(0, n.Length \ 3).Select(Function(i) New Geometry.Point3d(n(3 * i), n(3 * i + 1), n(3 * i + 2))).ToArray()
                                           End Function).ToList()
        End Sub
    End Class

    Public MustInherit Class Dimension
        Inherits Entity
    End Class

    ''' <summary>
    ''' A dimension of the distance between two points, its dimension line parallel to them through
    ''' DimLinePoint.
    ''' </summary>
    Public Class AlignedDimension
        Inherits Dimension

        Private m_X1, m_X2, m_DimLine As Geometry.Point3d

        Public Property XLine1Point As Geometry.Point3d
            Get
                Return m_X1
            End Get
            Set(value As Geometry.Point3d)
                m_X1 = value
            End Set
        End Property

        Public Property XLine2Point As Geometry.Point3d
            Get
                Return m_X2
            End Get
            Set(value As Geometry.Point3d)
                m_X2 = value
            End Set
        End Property

        Public Property DimLinePoint As Geometry.Point3d
            Get
                Return m_DimLine
            End Get
            Set(value As Geometry.Point3d)
                m_DimLine = value
            End Set
        End Property

        ''' <summary>The ends of the dimension line: the two points moved onto the line through DimLinePoint.</summary>
        Private Function DimensionLine() As Geometry.Point3d()
            Dim offset = m_X1.GetVectorTo(m_DimLine) - m_X1.GetVectorTo(CurveMath.OnSegment(m_DimLine, m_X1, m_X2, True))
            Return New Geometry.Point3d() {m_X1 + offset, m_X2 + offset}
        End Function

        Friend Overrides Sub Transform(m As Geometry.Matrix3d)
            m_X1 = m_X1.TransformBy(m)
            m_X2 = m_X2.TransformBy(m)
            m_DimLine = m_DimLine.TransformBy(m)
        End Sub

        Friend Overrides Function ExtentPoints() As List(Of Geometry.Point3d)
            Return New List(Of Geometry.Point3d)(DimensionLine()) From {m_X1, m_X2}
        End Function

        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Put("xline1", m_X1)
            r.Put("xline2", m_X2)
            r.Put("dimline", m_DimLine)
        End Sub

        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            m_X1 = r.Point("xline1")
            m_X2 = r.Point("xline2")
            m_DimLine = r.Point("dimline")
        End Sub
    End Class

    ''' <summary>
    ''' An insert of a block definition: the block's contents placed so that its origin lies at
    ''' Position, turned by Rotation about Normal and scaled alike in all directions.
    ''' </summary>
    Public Class BlockReference
        Inherits Entity

        Private m_Position As Geometry.Point3d
        Private m_Rotation As Double
        Private m_Normal As Geometry.Vector3d = Geometry.Vector3d.ZAxis
        Private m_Scale As Double = 1
        Private m_Block As ObjectId

        Public Sub New()
        End Sub

        Public Sub New(position As Geometry.Point3d, blockTableRecord As ObjectId)
            m_Position = position
            m_Block = blockTableRecord
        End Sub

        Public Property Position As Geometry.Point3d
            Get
                Return m_Position
            End Get
            Set(value As Geometry.Point3d)
                m_Position = value
            End Set
        End Property

        ''' <summary>
        ''' Read-only in this stub, unlike AutoCAD's BlockReference, whose Rotation can be set.
        ''' </summary>
        Public ReadOnly Property Rotation As Double
            Get
                Return m_Rotation
            End Get
        End Property

        ''' <summary>
        ''' Read-only in this stub, unlike AutoCAD's BlockReference, whose Normal can be set.
        ''' </summary>
        Public ReadOnly Property Normal As Geometry.Vector3d
            Get
                Return m_Normal
            End Get
        End Property

        Public ReadOnly Property BlockTableRecord As ObjectId
            Get
                Return m_Block
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return DirectCast(m_Block.Obj, DatabaseServices.BlockTableRecord).Name
            End Get
        End Property

        ''' <summary>Takes the block's coordinates (about its origin) to the drawing's.</summary>
        Public ReadOnly Property BlockTransform As Geometry.Matrix3d
            Get
                Dim plane As New Geometry.Plane(Geometry.Point3d.Origin, m_Normal)
                Dim x = plane.UAxis.RotateBy(m_Rotation, m_Normal)
                Dim origin = DirectCast(m_Block.Obj, DatabaseServices.BlockTableRecord).Origin
                Return Geometry.Matrix3d.AlignCoordinateSystem(origin, Geometry.Vector3d.XAxis, Geometry.Vector3d.YAxis, Geometry.Vector3d.ZAxis,
                                                               m_Position, x, m_Normal.CrossProduct(x), m_Normal) * Geometry.Matrix3d.Scaling(m_Scale, origin)
            End Get
        End Property

        ''' <summary>The block's entities, copied and placed as this reference shows them.</summary>
        Private Function PlacedEntities() As List(Of Entity)
            Dim m = BlockTransform
            Dim result As New List(Of Entity)
            For Each e In DirectCast(m_Block.Obj, DatabaseServices.BlockTableRecord).Entities()
                Dim copy = DirectCast(e.Clone(), Entity)
                copy.Transform(m)
                result.Add(copy)
            Next
            Return result
        End Function

        ''' <summary>The new X and Y axes of the block give the normal and rotation (a mirroring turns the normal over).</summary>
        Friend Overrides Sub Transform(m As Geometry.Matrix3d)
            Dim t = BlockTransform.CoordinateSystem3d
            Dim x = t.Xaxis.TransformBy(m).GetNormal(), y = t.Yaxis.TransformBy(m).GetNormal()
            m_Position = m_Position.TransformBy(m)
            m_Scale *= CurveMath.ScaleOf(m)
            m_Normal = x.CrossProduct(y).GetNormal()
            m_Rotation = CurveMath.AngleOf(Geometry.Point3d.Origin, m_Normal, Geometry.Point3d.Origin + x)
        End Sub

        Friend Overrides Function ExtentPoints() As List(Of Geometry.Point3d)
            Return PlacedEntities().SelectMany(Function(e) e.ExtentPoints()).ToList()
        End Function

        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Put("block", m_Block)
            r.Put("position", m_Position)
            r.Put("rotation", m_Rotation)
            r.Put("normal", m_Normal)
            r.Put("scale", m_Scale)
        End Sub

        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            m_Scale = r.Number("scale")
            m_Block = r.Id("block")
            m_Position = r.Point("position")
            m_Rotation = r.Number("rotation")
            m_Normal = r.Vector("normal")
        End Sub
    End Class

    Public MustInherit Class Image
        Inherits Entity
    End Class

    Public MustInherit Class RasterImage
        Inherits Image
    End Class

    ''' <summary>Plane and arc arithmetic shared by the curves.</summary>
    Friend NotInheritable Class CurveMath

        ''' <summary>The angle brought into 0 to 2π.</summary>
        Friend Shared Function Angle(a As Double) As Double
            a = a Mod (2 * Math.PI)
            Return If(a < 0, a + 2 * Math.PI, a)
        End Function

        Friend Shared Function OnCircle(center As Geometry.Point3d, normal As Geometry.Vector3d, radius As Double, a As Double) As Geometry.Point3d
            Dim p As New Geometry.Plane(Geometry.Point3d.Origin, normal)
            Return center + p.UAxis * (radius * Math.Cos(a)) + p.VAxis * (radius * Math.Sin(a))
        End Function

        ''' <summary>The angle of the point about center, in the plane's own axes.</summary>
        Friend Shared Function AngleOf(center As Geometry.Point3d, normal As Geometry.Vector3d, point As Geometry.Point3d) As Double
            Dim p As New Geometry.Plane(Geometry.Point3d.Origin, normal)
            Dim v = center.GetVectorTo(point)
            Return Angle(Math.Atan2(v.DotProduct(p.VAxis), v.DotProduct(p.UAxis)))
        End Function

        Friend Shared Function IsMirror(m As Geometry.Matrix3d) As Boolean
            Dim x = Geometry.Vector3d.XAxis.TransformBy(m), y = Geometry.Vector3d.YAxis.TransformBy(m), z = Geometry.Vector3d.ZAxis.TransformBy(m)
            Return x.CrossProduct(y).DotProduct(z) < 0
        End Function

        ''' <summary>The (uniform) scale of the transform.</summary>
        Friend Shared Function ScaleOf(m As Geometry.Matrix3d) As Double
            Return Geometry.Vector3d.XAxis.TransformBy(m).Length
        End Function

        Friend Shared Function OnSegment(p As Geometry.Point3d, a As Geometry.Point3d, b As Geometry.Point3d, extend As Boolean) As Geometry.Point3d
            Dim u = a.GetVectorTo(b)
            Dim l = u.DotProduct(u)
            If l = 0 Then Return a
            Dim t = a.GetVectorTo(p).DotProduct(u) / l
            If Not extend Then t = Math.Max(0, Math.Min(1, t))
            Return a + u * t
        End Function

        ''' <summary>Nearest point of the arc from start (angle) over sweep (counter-clockwise).</summary>
        Friend Shared Function OnArc(p As Geometry.Point3d, center As Geometry.Point3d, normal As Geometry.Vector3d, radius As Double, start As Double, sweep As Double) As Geometry.Point3d
            Dim a = AngleOf(center, normal, p)
            If Angle(a - start) <= sweep Then Return OnCircle(center, normal, radius, a)
            Dim s = OnCircle(center, normal, radius, start), e = OnCircle(center, normal, radius, start + sweep)
            Return If(s.DistanceTo(p) <= e.DistanceTo(p), s, e)
        End Function

        Friend Shared Function SampleArc(center As Geometry.Point3d, normal As Geometry.Vector3d, radius As Double, start As Double, sweep As Double) As List(Of Geometry.Point3d)
            Dim n = Math.Max(1, CInt(Math.Ceiling(Math.Abs(sweep) / (Math.PI / 18))))
            Return Enumerable.Range(0, n + 1).Select(Function(i) OnCircle(center, normal, radius, start + sweep * i / n)).ToList()
        End Function

        ''' <summary>The ends of the arc and its points farthest along each world axis.</summary>
        Friend Shared Function ArcExtremes(center As Geometry.Point3d, normal As Geometry.Vector3d, radius As Double, start As Double, sweep As Double) As List(Of Geometry.Point3d)
            Dim p As New Geometry.Plane(Geometry.Point3d.Origin, normal)
            Dim result As New List(Of Geometry.Point3d) From {OnCircle(center, normal, radius, start), OnCircle(center, normal, radius, start + sweep)}
            Dim u = p.UAxis, v = p.VAxis
            For Each a In {Math.Atan2(v.X, u.X), Math.Atan2(v.Y, u.Y), Math.Atan2(v.Z, u.Z)}
                For Each b In {a, a + Math.PI}
                    If Angle(b - start) <= sweep Then result.Add(OnCircle(center, normal, radius, b))
                Next
            Next
            Return result
        End Function

        ''' <summary>A polyline segment: straight, or an arc (signed sweep, positive counter-clockwise).</summary>
        Friend Structure Segment
            Friend A, B, Center As Geometry.Point3d
            Friend Normal As Geometry.Vector3d
            Friend IsArc As Boolean
            Friend Radius, Start, Sweep As Double

            Friend Shared Function Make(a As Geometry.Point3d, b As Geometry.Point3d, bulge As Double, normal As Geometry.Vector3d) As Segment
                Dim s As New Segment With {.A = a, .B = b, .Normal = normal, .IsArc = bulge <> 0 AndAlso a.DistanceTo(b) > 0}
                If Not s.IsArc Then Return s
                Dim chord = a.GetVectorTo(b), d = chord.Length
                s.Sweep = 4 * Math.Atan(bulge)
                s.Radius = Math.Abs(d / (2 * Math.Sin(s.Sweep / 2)))
                Dim middle = a + chord / 2
                s.Center = middle + normal.CrossProduct(chord).GetNormal() * (d / 2 / Math.Tan(s.Sweep / 2))
                s.Start = AngleOf(s.Center, normal, a)
                Return s
            End Function

            ''' <summary>Start angle and sweep running counter-clockwise.</summary>
            Private Sub Forward(ByRef first As Double, ByRef sweep As Double)
                first = If(Me.Sweep < 0, Start + Me.Sweep, Start)
                sweep = Math.Abs(Me.Sweep)
            End Sub

            Friend Function Closest(p As Geometry.Point3d) As Geometry.Point3d
                If Not IsArc Then Return OnSegment(p, A, B, False)
                Dim first, sweep As Double
                Forward(first, sweep)
                Return OnArc(p, Center, Normal, Radius, first, sweep)
            End Function

            Friend Function Tangent(p As Geometry.Point3d) As Geometry.Vector3d
                If Not IsArc Then Return A.GetVectorTo(B)
                Return Normal.CrossProduct(Center.GetVectorTo(Closest(p))) * Sweep
            End Function

            Friend Function Sample() As List(Of Geometry.Point3d)
                If Not IsArc Then Return New List(Of Geometry.Point3d) From {A, B}
                Return SampleArc(Center, Normal, Radius, Start, Sweep)
            End Function

            Friend Function Extremes() As List(Of Geometry.Point3d)
                If Not IsArc Then Return New List(Of Geometry.Point3d) From {A, B}
                Dim first, sweep As Double
                Forward(first, sweep)
                Return ArcExtremes(Center, Normal, Radius, first, sweep)
            End Function
        End Structure
    End Class

End Namespace
