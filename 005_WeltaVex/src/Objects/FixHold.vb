' Wraps a block-reference sign that marks a fixed hold on vacuum pipes, and reads its physical
' state from the pipes found under its insertion point. FixingMode and IsValid both open the
' wrapper cache, read the block position, ask DrawingManager for the pipes there and close the
' cache before looking at the results. CreateByEditor turns an interactively placed sign to follow
' the pipe under it, or asks the user for a direction when there is none. CreateBlock places a
' generated sign from a point, a direction and an offset, and ParentPipe searches model space
' directly instead of using the pipe lookup.
Option Compare Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports WeltaVex.Drawing

Namespace Objects

    Public Class FixHold
        Inherits Sign

        ''' <summary>
        ''' A new sign stores its type id and display name through SetValue, so they are kept with
        ''' its other stored values.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            SetValue("TypeId", "iso_fixhold")
            SetValue("Name", "Fix csőmegfogás")
        End Sub

        ''' <summary>
        ''' Wraps an already existing block reference identified by its handle.
        ''' </summary>
        Public Sub New(ByVal h As Autodesk.AutoCAD.DatabaseServices.Handle)
            MyBase.New(h)
        End Sub

        <WrapperProperty(Category:="Fizikai", Name:="Rögzítési mód", Description:="Rögzítési mód", Domain:="FixHold", Store:=False)> _
        Public ReadOnly Property FixingMode() As Integer
            Get
                ' The cache is closed before the loop, so after EndCache only the pipe list is
                ' used, not the block reference.
                WrapperCache.Instance.StartCache(DrawingManager.Instance.Document)
                Dim bref As BlockReference = WrapperCache.Instance.GetDBObject(DrawingManager.Instance.Document, m_Handle)
                Dim x As List(Of Pipe) = DrawingManager.Instance.GetPipesUnder(DrawingManager.Instance.Document, bref.Position)
                WrapperCache.Instance.EndCache(DrawingManager.Instance.Document)

                ' The first vacuum pipe in the returned order decides the mode and other pipe
                ' kinds are skipped; -1 means no vacuum pipe lies under the sign.
                For Each p As Pipe In x
                    Dim vp As VacuumPipe = TryCast(p, VacuumPipe)
                    If Not vp Is Nothing Then
                        Return vp.FixingMode
                    End If
                Next
                Return -1
            End Get
        End Property

        <WrapperProperty(Category:="Egyéb", Name:="Kapcsolódás", Description:="Kapcsolódó elemek", Store:=False)> _
        Public ReadOnly Property IsValid() As Boolean
            Get
                WrapperCache.Instance.StartCache(DrawingManager.Instance.Document)
                Dim bref As BlockReference = WrapperCache.Instance.GetDBObject(DrawingManager.Instance.Document, m_Handle)
                Dim x As List(Of Pipe) = DrawingManager.Instance.GetPipesUnder(DrawingManager.Instance.Document, bref.Position)
                WrapperCache.Instance.EndCache(DrawingManager.Instance.Document)

                ' Only vacuum pipes are counted: exactly one gives True, while none or two meeting
                ' at the same point (a count of 0 or 2) give False.
                Dim iCount As Integer = 0
                For Each p As Pipe In x
                    Dim vp As VacuumPipe = TryCast(p, VacuumPipe)
                    If Not vp Is Nothing Then
                        iCount += 1
                    End If
                Next
                If iCount = 1 Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        Protected Overrides Function CreateByEditor(ByVal e As Editor, ByVal ent As Autodesk.AutoCAD.DatabaseServices.Entity) As EntJig
            Dim RetVal As EntJig = MyBase.CreateByEditor(e, ent)
            If Not RetVal Is Nothing Then
                ' The first pipe under the jig point is taken as the main pipe, and any further
                ' pipes there are ignored.
                Dim p() As Pipe = DrawingManager.Instance.GetPipesUnder(e.Document, RetVal.Point).ToArray
                If p.Length > 0 Then
                    Dim mainpipe As Pipe = p(0)
                    ' The pipe direction runs from the point of its item 0 to that of item 1, and
                    ' the sign is rotated about the UCS Z axis through the jig point by the angle
                    ' from that direction to the UCS X axis.
                    Dim pVx As Vector3d = mainpipe(0).Point.GetVectorTo(mainpipe(1).Point)
                    Dim rVx As Vector3d = e.CurrentUserCoordinateSystem.CoordinateSystem3d.Xaxis
                    Dim cAngle As Double
                    With e.CurrentUserCoordinateSystem
                        cAngle = pVx.GetAngleTo(rVx, .CoordinateSystem3d.Zaxis)
                        RetVal.GetEntity.TransformBy( _
                            Matrix3d.Rotation(cAngle, .CoordinateSystem3d.Zaxis, RetVal.Point))
                    End With

                Else
                    ' With no pipe under the point the user drags a direction; any status other
                    ' than OK, such as a cancel, returns Nothing so no sign is created.
                    RetVal.Mode = EntJig.EntJigMode.Direction
                    Dim x2 As PromptResult = e.Drag(RetVal)
                    If x2.Status <> PromptStatus.OK Then
                        Return Nothing
                    End If
                End If
            End If
            Return RetVal
        End Function

        ''' <summary>
        ''' Returns the first vacuum pipe in model-space order whose line, not extended, comes
        ''' within 5 drawing units of the sign's position, or Nothing when none does.
        ''' </summary>
        Public Function ParentPipe(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document) As VacuumPipe
            Dim pos As Point3d = _
                DirectCast(WrapperCache.Instance.GetDBObject(doc, m_Handle),  _
                BlockReference).Position

            Using bt As BlockTable = TryCast( _
                    WrapperCache.Instance.GetDBObject(doc, doc.Database.BlockTableId),  _
            BlockTable)
                Using btr As BlockTableRecord = TryCast(WrapperCache.Instance.GetDBObject( _
                    doc, bt.Item(BlockTableRecord.ModelSpace)), BlockTableRecord)
                    For Each oId As ObjectId In btr
                        Using DBObject As DBObject = WrapperCache.Instance.GetDBObject(doc, oId)
                            Dim w As Wrapper = WrapperCache.Instance.Retrieve(doc, oId, False)
                            If TypeOf (w) Is VacuumPipe Then
                                Dim Line As Line = TryCast(DBObject, Line)
                                If Line.GetClosestPointTo(pos, False).DistanceTo(pos) < 5 Then
                                    Return TryCast(w, VacuumPipe)
                                End If

                            End If
                        End Using
                    Next
                End Using
            End Using
            Return Nothing
        End Function

        Public Shared Sub CreateBlock(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, _
                          ByVal p As Autodesk.AutoCAD.Geometry.Point3d, ByVal v As Autodesk.AutoCAD.Geometry.Vector3d, _
                          ByVal push As Double)
            ' Builds a generated sign: the entity is moved from the origin to the offset point,
            ' then turned about the world Z axis through that point.
            Dim result As New FixHold()

            Using ent As Entity = result.CreateEntity(doc)
                Try
                    ' The point is pushed by push units along the unit direction; for v = (3,4,0)
                    ' and push = 10, v/|v| = (0.6,0.8,0) and p moves by (6,8,0).
                    p = p.TransformBy(Matrix3d.Displacement(push * v / v.Length))
                    ent.TransformBy(Matrix3d.Displacement(p - Point3d.Origin))
                    ' The angle is measured from v to the world X axis about Z, the same
                    ' convention CreateByEditor uses with the UCS axes.
                    Dim a As Double = v.GetAngleTo(Vector3d.XAxis, Vector3d.ZAxis)
                    ent.TransformBy(Matrix3d.Rotation(a, Vector3d.ZAxis, p))
                    result.m_Handle = ent.Handle
                    result.SetValue("Generated", True)

                    result.Modified(doc)
                Catch ex As Exception
                    ent.Erase()
                    Throw
                End Try

            End Using
        End Sub

        ''' <summary>
        ''' Holds only the document given to its constructor and exposes it through the private doc
        ''' property.
        ''' </summary>
        Private Class GenerateFixHold
            Private m_Doc As Autodesk.AutoCAD.ApplicationServices.Document
            Public Sub New(ByVal Document As Autodesk.AutoCAD.ApplicationServices.Document)
                m_Doc = Document
            End Sub

            Private ReadOnly Property doc() As Autodesk.AutoCAD.ApplicationServices.Document
                Get
                    Return m_Doc
                End Get
            End Property

        End Class

    End Class
End Namespace
