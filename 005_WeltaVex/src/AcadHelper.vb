Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports WeltaVex.Objects

''' <summary>
''' Drawing helpers of the plans, labels and lists, built on the wrapper cache. Each call runs in
''' its own level of the document's cache (StartCache/EndCache), so it works inside an open cache
''' and commits by itself outside one. A system number gives the entity its layer through
''' WrapperCache.GetLayer; on a named layer the entity takes that system layer's colour and
''' linetype instead.
''' </summary>
Public NotInheritable Class AcadHelper

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The model space entities on the layer (names compare case-insensitively); an empty layer
    ''' name gives all of them.
    ''' </summary>
    Public Shared Function GetEntities(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal layer As String) As ObjectIdCollection
        Dim result As New ObjectIdCollection
        WrapperCache.Instance.StartCache(doc)
        Dim bt As BlockTable = WrapperCache.Instance.GetDBObject(doc, doc.Database.BlockTableId)
        Dim btr As BlockTableRecord = WrapperCache.Instance.GetDBObject(doc, bt(BlockTableRecord.ModelSpace))
        For Each id As ObjectId In btr
            If id.IsErased Then Continue For
            Dim ent As Entity = TryCast(WrapperCache.Instance.GetDBObject(doc, id), Entity)
            If ent IsNot Nothing AndAlso (layer = "" OrElse ent.Layer = layer) Then result.Add(id)
        Next
        WrapperCache.Instance.EndCache(doc)
        Return result
    End Function

    ''' <summary>
    ''' Erases the model space entities on the layer, for example the labels of an earlier run.
    ''' </summary>
    Public Shared Sub RemoveEntities(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal layer As String)
        WrapperCache.Instance.StartCache(doc)
        For Each id As ObjectId In GetEntities(doc, layer)
            Dim ent As DBObject = WrapperCache.Instance.GetDBObject(doc, id)
            ent.UpgradeOpen()
            ent.Erase()
        Next
        WrapperCache.Instance.EndCache(doc)
    End Sub

    ''' <summary>
    ''' Adds the entity to model space on the layer (kept as it is when the name is empty).
    ''' </summary>
    Public Shared Function AddNewEntityToDoc(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal ent As Entity, ByVal layer As String) As ObjectId
        WrapperCache.Instance.StartCache(doc)
        Dim id As ObjectId = WrapperCache.Instance.AddToBlockTable(doc, ent)
        If layer <> "" Then ent.Layer = layer
        WrapperCache.Instance.EndCache(doc)
        Return id
    End Function

    Public Shared Function AddLine(ByVal p1 As Point3d, ByVal p2 As Point3d, ByVal system As Integer, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal layer As String) As ObjectId
        Return AddBySystem(doc, New Line(p1, p2), system, layer)
    End Function

    Public Shared Function AddCircle(ByVal center As Point3d, ByVal radius As Double, ByVal system As Integer, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal layer As String) As ObjectId
        Return AddBySystem(doc, New Circle(center, Vector3d.ZAxis, radius), system, layer)
    End Function

    ''' <summary>
    ''' A single line of text standing on the point.
    ''' </summary>
    Public Shared Function AddText(ByVal position As Point3d, ByVal text As String, ByVal height As Double, ByVal system As Integer, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal layer As String) As ObjectId
        Dim t As New DBText()
        t.SetDatabaseDefaults()
        t.Position = position
        t.Height = height
        t.TextString = text
        Return AddBySystem(doc, t, system, layer)
    End Function

    ''' <summary>
    ''' Draws a plan pipe from p1 to p2 of the family and diameter on the system, and stores its
    ''' wrapper (the given one, or a new PlanPipe).
    ''' </summary>
    Public Shared Function AddPipe(ByVal p1 As Point3d, ByVal p2 As Point3d, ByVal system As Integer, ByVal diameter As String, ByVal family As Integer, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal layer As String, Optional ByVal pipe As PlanPipe = Nothing) As ObjectId
        If pipe Is Nothing Then pipe = New PlanPipe
        WrapperCache.Instance.StartCache(doc)
        pipe.Initialize(family, diameter, system)
        pipe.CreateLine(p1, p2, doc)
        Dim ln As Entity = WrapperCache.Instance.GetDBObject(doc, pipe.Handle)
        ln.UpgradeOpen()
        Style(doc, ln, system, layer)
        pipe.Modified(doc)
        WrapperCache.Instance.EndCache(doc)
        Return ln.ObjectId
    End Function

    ''' <summary>
    ''' The id of the block definition of that name, copied from the template when the drawing
    ''' lacks it, with the extents of its entities; the null id when the template has none either.
    ''' </summary>
    Public Shared Function CloneBlockFromTemplate(ByVal name As String, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByRef ext As Extents3d) As ObjectId
        WrapperCache.Instance.StartCache(doc)
        Dim btr As BlockTableRecord = WrapperCache.Instance.GetBlockTableRecord(doc, name)
        If btr Is Nothing OrElse btr.IsErased Then
            WrapperCache.Instance.CloneBlockFromTemplate(doc, name)
            btr = WrapperCache.Instance.GetBlockTableRecord(doc, name)
        End If
        Dim result As ObjectId = ObjectId.Null
        If btr IsNot Nothing Then
            result = btr.ObjectId
            Dim min As New Point3d(Double.MaxValue, Double.MaxValue, Double.MaxValue)
            Dim max As New Point3d(Double.MinValue, Double.MinValue, Double.MinValue)
            For Each id As ObjectId In btr
                Dim e As Extents3d = CType(WrapperCache.Instance.GetDBObject(doc, id), Entity).GeometricExtents
                min = New Point3d(Math.Min(min.X, e.MinPoint.X), Math.Min(min.Y, e.MinPoint.Y), Math.Min(min.Z, e.MinPoint.Z))
                max = New Point3d(Math.Max(max.X, e.MaxPoint.X), Math.Max(max.Y, e.MaxPoint.Y), Math.Max(max.Z, e.MaxPoint.Z))
            Next
            ' An empty block has no extents and is taken as a point at its base.
            If min.X > max.X Then min = Point3d.Origin : max = Point3d.Origin
            ext = New Extents3d(min, max)
        End If
        WrapperCache.Instance.EndCache(doc)
        Return result
    End Function

    ''' <summary>
    ''' Inserts the block definition at the point on the layer.
    ''' </summary>
    Public Shared Function AddNewBlock(ByVal blockId As ObjectId, ByVal p As Point3d, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal layer As String) As ObjectId
        WrapperCache.Instance.StartCache(doc)
        Dim br As BlockReference = WrapperCache.Instance.CreateBlock(doc, blockId, p)
        If layer <> "" Then br.Layer = layer
        WrapperCache.Instance.EndCache(doc)
        Return br.ObjectId
    End Function

    ''' <summary>
    ''' Writes the text of a pipe or roof drain label on the layer (created when missing). With a
    ''' place the text stands there and a leader runs to it from the nearest point of the
    ''' entity; without one (Nothing, the origin) it stands at the middle of the entity.
    ''' diameter tells that the text starts with the diameter line.
    ''' </summary>
    Public Shared Sub CreateLabel(ByVal layer As String, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal id As ObjectId, ByVal text As String, ByVal place As Point3d, ByVal textSize As Integer, ByVal diameter As Boolean)
        WrapperCache.Instance.StartCache(doc)
        WrapperCache.Instance.CreateLayer(doc, layer, System.Drawing.Color.White)
        Dim ent As Entity = WrapperCache.Instance.GetDBObject(doc, id)
        Dim t As New MText()
        t.SetDatabaseDefaults()
        t.Contents = text
        t.TextHeight = textSize
        If place.Equals(Point3d.Origin) Then
            Dim e As Extents3d = ent.GeometricExtents
            t.Location = e.MinPoint + (e.MinPoint.GetVectorTo(e.MaxPoint) / 2)
        Else
            t.Location = place
            Dim c As Curve = TryCast(ent, Curve)
            If c IsNot Nothing Then AddNewEntityToDoc(doc, New Line(c.GetClosestPointTo(place, False), place), layer)
        End If
        AddNewEntityToDoc(doc, t, layer)
        WrapperCache.Instance.EndCache(doc)
    End Sub

    Private Shared Function AddBySystem(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal ent As Entity, ByVal system As Integer, ByVal layer As String) As ObjectId
        WrapperCache.Instance.StartCache(doc)
        Dim id As ObjectId = WrapperCache.Instance.AddToBlockTable(doc, ent)
        Style(doc, ent, system, layer)
        WrapperCache.Instance.EndCache(doc)
        Return id
    End Function

    ''' <summary>
    ''' Puts the entity on the system's layer, or on the named layer with the system layer's colour
    ''' and linetype.
    ''' </summary>
    Private Shared Sub Style(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal ent As Entity, ByVal system As Integer, ByVal layer As String)
        Dim systemLayer As String = WrapperCache.Instance.GetLayer(doc, system)
        If layer = "" Then
            ent.Layer = systemLayer
            Return
        End If
        ent.Layer = layer
        Dim lt As LayerTable = WrapperCache.Instance.GetDBObject(doc, doc.Database.LayerTableId)
        Dim ltr As LayerTableRecord = WrapperCache.Instance.GetDBObject(doc, lt(systemLayer))
        ' A layer's colour is kept by index; the entity gets that index itself (an RGB colour as it is).
        If ltr.Color.ColorMethod = Autodesk.AutoCAD.Colors.ColorMethod.ByColor Then
            ent.Color = ltr.Color
        Else
            ent.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, ltr.Color.ColorIndex)
        End If
        If Not ltr.LinetypeObjectId.IsNull Then ent.Linetype = CType(WrapperCache.Instance.GetDBObject(doc, ltr.LinetypeObjectId), LinetypeTableRecord).Name
    End Sub

End Class
