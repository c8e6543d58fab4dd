Option Compare Text

Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Runtime
Imports WeltaVex.Objects
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.EditorInput
Imports WeltaVex.Drawing
Imports Autodesk.AutoCAD.Geometry
Imports WeltaVex.UI
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices

Namespace Base

	''' <summary>
	''' Represents an AutoCAD document.
	''' </summary>
	Public Class Document
		Implements IDisposable

		''' <summary>
		''' Every cache call in this class is keyed by this document, so all wrappers and
		''' transactions it hands out belong to this drawing.
		''' </summary>
		Friend ReadOnly document As Autodesk.AutoCAD.ApplicationServices.Document
		Private wrappers As Wrapper() = Nothing
		''' <summary>
		''' Shared by all instances, so the height last entered in any drawing becomes the default
		''' for the next dual connection.
		''' </summary>
		Private Shared lastHeight As Double = 0.0

#Region " Constructor "

		Public Sub New(ByVal document As Autodesk.AutoCAD.ApplicationServices.Document)
			Me.document = document
			' The cache is opened here and closed in Dispose; methods below assume it is open
			' unless they reopen it themselves.
			WrapperCache.Instance.StartCache(document)
		End Sub

#End Region

#Region " Methods "

		Public Sub Save()
			WrapperCache.Instance.CommitCache(document)
		End Sub

		Public Sub Revert()
			WrapperCache.Instance.AbortCache(document)
		End Sub

		''' <summary>
		''' Switches on the layer.
		''' </summary>
		''' <param name="layerName">
		''' The name of the layer to be shown.
		''' </param>
		Public Sub ShowLayer(layerName As String)
			Using layers = CType(WrapperCache.Instance.GetDBObject(document, _
				document.Database.LayerTableId), LayerTable)
				For Each ltId In layers
					Using ltr = CType(WrapperCache.Instance.GetDBObject(document, ltId), _
						LayerTableRecord)
						ltr.UpgradeOpen()
						If ltr.Name.ToUpper() = layerName.ToUpper() AndAlso _
							Not (ltr.IsErased) Then
							ltr.IsOff = False
							ltr.IsHidden = False
							WrapperCache.Instance.CommitCache(document)
						End If
					End Using
				Next
			End Using
		End Sub

		''' <summary>
		''' Checks if the drawing has the given layer.
		''' </summary>
		''' <param name="layerName">
		''' The name of the layer.
		''' </param>
		Public Function HasLayer(layerName As String) As Boolean
			Using layers = CType(WrapperCache.Instance.GetDBObject(document, _
				document.Database.LayerTableId), LayerTable)
				For Each ltId In layers
					Using ltr = CType(WrapperCache.Instance.GetDBObject(document, ltId), _
						LayerTableRecord)
						ltr.UpgradeOpen()
						If ltr.Name.ToUpper() = layerName.ToUpper() AndAlso _
							Not (ltr.IsErased) Then
							Return True
						End If
					End Using
				Next
			End Using
			Return False
		End Function

		''' <summary>
		''' Creates a new layer.
		''' </summary>
		''' <param name="layerName">
		''' The name of the new layer.
		''' </param>
		''' <param name="color">
		''' The color of the new layer.
		''' </param>
		Public Sub CreateLayer(layerName As String, color As System.Drawing.Color)
			WrapperCache.Instance.CreateLayer(document, layerName, color)
		End Sub

		''' <summary>
		''' Returns an array containing all the objects from the document
		''' </summary>
		Public Function GetObjects() As Wrapper()
			' The array is built once per instance; later calls return that same array even after
			' objects are added or placed.
			If wrappers IsNot Nothing Then
				Return wrappers
			End If

			Dim objects = AcadHelper.GetEntities(document, String.Empty)
			Dim results = New List(Of Wrapper)()
			Dim w As Wrapper
			For Each id As Global.Autodesk.AutoCAD.DatabaseServices.ObjectId In objects
				w = WrapperCache.Instance.Retrieve(document, id, False)
				If w IsNot Nothing Then
					w.Owner = Me
					results.Add(w)
				End If
			Next

			wrappers = results.ToArray()
			Return wrappers
		End Function

		''' <summary>
		''' Returns an array containing objects of the given type
		''' </summary>
		Public Function GetObjects(Of T As Wrapper)() As T()
			' Keeps only the wrappers castable to T, in the order of GetObjects().
			Return (From p In GetObjects() Select x = TryCast(p, T) Where x IsNot Nothing).ToArray()
		End Function

		''' <summary>
		''' Registers the given object to the documents objects. Only for objects not yet placed.
		''' </summary>
		''' <param name="obj">
		''' The object to be registered
		''' </param>
		Public Sub AddObject(Of T As Wrapper)(obj As T)
			WrapperCache.Instance.Modified(document, obj)
		End Sub

		''' <summary>
		''' Executes the user prompt to select an object on the screen.
		''' </summary>
		''' <param name="message">
		''' The prompt message.
		''' </param>
		''' <remarks>
		''' The objects are linked to the document when selected and required to keep modifications over the document session.
		''' </remarks>
		Public Function PromptUser(Of T As Wrapper)(message As String) As T
			Dim ed = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
			Dim options As New PromptEntityOptions(message)
			While True

				' The cache is ended before the editor waits for a pick and started again only
				' after a successful one; on cancel the method returns Nothing with the cache
				' still ended.
				WrapperCache.Instance.EndCache(document)

				Dim result As PromptEntityResult = ed.GetEntity(options)
				If PromptStatus.OK <> result.Status Then
					Return Nothing
				End If

				WrapperCache.Instance.StartCache(document)

				' Picks that yield no wrapper or a wrapper of another type are ignored and the
				' prompt repeats until a match or a cancel.
				Dim picked As Wrapper = WrapperCache.Instance.Retrieve(document, result.ObjectId, False)
				If picked IsNot Nothing Then

					Dim retVal As T = TryCast(picked, T)
					If retVal IsNot Nothing Then
						retVal.Owner = Me
						Return retVal
					End If
				End If

			End While
		End Function

		''' <summary>
		''' Enters a loop where the user can place a particular fitting.
		''' </summary>
		''' <param name="obj">
		''' The object to be placed
		''' </param>
		Public Function PlaceObject(Of T As Fitting)(ByRef obj As T, height As Double) As Boolean
			Dim result = DrawingManager.Instance.PlaceFitting(obj, height)
			If result Then
				' Owner is set only when placement succeeded.
				obj.Owner = Me
			End If
			Return result
		End Function

		Public Function PlaceObject(Of T As Equipment)(ByRef obj As T, height As Double, ParamArray attachments As EquipmentAttachment()) As Boolean
			Dim result = DrawingManager.Instance.PlaceEquipment(obj, height, attachments)
			If result Then
				obj.Owner = Me
			End If
			Return result
		End Function

		''' <summary>
		''' A fresh object is created for every round; the loop ends on the first placement that
		''' returns False, so the last created object is never placed.
		''' </summary>
		Public Sub PlaceObjects(Of T As Fitting)(creator As Func(Of T), height As Double)
			Dim [loop] As Boolean = True
			While [loop]
				[loop] = PlaceObject(creator.Invoke(), height)
			End While
		End Sub

		Public Sub PlaceObjects(Of T As Equipment)(creator As Func(Of T), height As Double, ParamArray attachments As EquipmentAttachment())
			Dim [loop] As Boolean = True
			While [loop]
				[loop] = PlaceObject(creator.Invoke(), height, attachments)
			End While
		End Sub

		''' <summary>
		''' Returns the objects in a block.
		''' </summary>
		''' <param name="h">
		''' The handle of the block.
		''' </param>
		Public Function GetParts(h As Handle) As Wrapper()

			Dim trans As Transaction = WrapperCache.Instance.GetTransaction(document)

			' A handle that is not a block reference gives an empty array; entities without a
			' wrapper are dropped from the result.
			Dim br = TryCast(WrapperCache.Instance.GetDBObject(document, h), _
				BlockReference)
			If br Is Nothing Then
				Return New Wrapper() {}
			End If

			Dim blockrec = DirectCast(trans.GetObject(br.BlockTableRecord, OpenMode.ForRead), _
				BlockTableRecord)

			Dim results = New List(Of Wrapper)()

			For Each bt In blockrec
				results.Add(WrapperCache.Instance.Retrieve(document, bt, False))
			Next

			Return (From p In results Where p IsNot Nothing).ToArray()
		End Function

		''' <summary>
		''' Returns the objects in the block described by a wrapper.
		''' </summary>
		''' <param name="w">
		''' A wrapper object describing the block.
		''' </param>
		Public Function GetParts(w As Wrapper) As Wrapper()
			Return GetParts(w.Handle)
		End Function

		''' <summary>
		''' Returns the name of the layer for the given system
		''' </summary>
		Public Function GetLayer(system As Integer) As String
			Return WrapperCache.Instance.GetLayer(document, system)
		End Function

		''' <summary>
		''' Returns the previous current layer so the caller can restore it with SetLayer(ObjectId);
		''' if the name is not in the table, the current layer is unchanged and a null ObjectId is
		''' returned.
		''' </summary>
		Friend Function SetLayer(layerName As String) As ObjectId
			Dim db As Autodesk.AutoCAD.DatabaseServices.Database = document.Database
			Dim trans As Transaction = WrapperCache.Instance.GetTransaction(document)
			Dim ltTable As LayerTable = CType(trans.GetObject(db.LayerTableId, _
				OpenMode.ForRead), LayerTable)
			If ltTable.Has(layerName) Then
				Dim oldlayer As ObjectId = db.Clayer
				db.Clayer = ltTable(layerName)
				WrapperCache.Instance.CommitCache(document)
				Return oldlayer
			End If

			Return Nothing
		End Function

		Friend Sub SetLayer(objectId As ObjectId)
			Dim db As Autodesk.AutoCAD.DatabaseServices.Database = document.Database
			Dim trans As Transaction = WrapperCache.Instance.GetTransaction(document)
			Dim ltTable As LayerTable = CType(trans.GetObject(db.LayerTableId, _
				OpenMode.ForRead), LayerTable)
			' Ids not in the layer table are ignored and nothing is committed.
			If ltTable.Has(objectId) Then
				db.Clayer = objectId
				WrapperCache.Instance.CommitCache(document)
			End If
		End Sub

		Friend Function DrawLine() As Handle
			Dim lineEntity As Line
			Dim drag As New LineJig()
			' The first drag takes the start point and GetEnd switches the jig to the end point;
			' cancelling either drag aborts the cache and returns Handle(0) as the nothing-drawn
			' marker.
			If document.Editor.Drag(drag).Status <> PromptStatus.OK Then
				WrapperCache.Instance.AbortCache(document)
				Return New Handle(0)
			End If

			drag.GetEnd()

			If document.Editor.Drag(drag).Status <> PromptStatus.OK Then
				WrapperCache.Instance.AbortCache(document)
				Return New Handle(0)
			End If

			lineEntity = New Line(drag.StartPoint, drag.EndPoint)

			Dim result As Handle = WrapperCache.Instance.AddToBlockTable(document, lineEntity).Handle
			WrapperCache.Instance.CommitCache(document)
			Return result
		End Function

		Friend Function DrawPolygon() As Handle
			Dim polygon As Polyline3d

			Dim drag As New PolygonJig(0)
			Dim res = False
			' Each drag offers one more vertex until AcceptPoint reports completion; only Cancel
			' aborts, other statuses just go on to AcceptPoint.
			While Not (res)
				Dim r As PromptResult = document.Editor.Drag(drag)
				If PromptStatus.Cancel = r.Status Then
					WrapperCache.Instance.AbortCache(document)
					Return New Handle(0)
				End If

				res = drag.AcceptPoint()
			End While

			' The True argument closes the polyline back to its first vertex.
			polygon = New Polyline3d(Poly3dType.SimplePoly, drag.Points, True)
			Dim result As Handle = WrapperCache.Instance.AddToBlockTable(document, polygon).Handle
			WrapperCache.Instance.CommitCache(document)
			Return result
		End Function

		Friend Function PlaceDualConnection(system1 As Integer, system2 As Integer, offset As Double, distance As Double, radius As Double) As DualConnection
			Dim drag As ConnectionJig
			Dim result As PromptResult
			Dim optHeight As New PromptDoubleOptions("Beillesztési magasság:")
			optHeight.DefaultValue = lastHeight
			Dim resHeight As PromptDoubleResult = document.Editor.GetDouble(optHeight)
			If PromptStatus.OK <> resHeight.Status Then
				Return Nothing
			End If

			' Stored before the drags, so the height is remembered even if the placement is then
			' cancelled.
			lastHeight = resHeight.Value

			drag = New ConnectionJig(offset, radius, distance)
			drag.SetConnPoint(system1, system2, resHeight.Value)
			result = document.Editor.Drag(drag)
			If result.Status <> PromptStatus.OK Then
				Return Nothing
			End If

			' The second drag sets the direction; both connection points share this single vector.
			drag.SetConnDirection()
			result = document.Editor.Drag(drag)
			If result.Status <> PromptStatus.OK Then
				Return Nothing
			End If

			Dim connection As New DualConnection
			connection.Connection1 = drag.ConnectionPoint1
			connection.Connection2 = drag.ConnectionPoint2
			connection.Direction = drag.ConnectionVector
			' Geometry is persisted only after both drags succeed, so a cancel leaves nothing in
			' the drawing.
			connection.Handles = drag.Persist(document)

			Return connection
		End Function

		Friend Sub AddDualConnection(obj As Objects.PipeSystem, connectivity As Integer, system1 As Integer, system2 As Integer,
									diameter As String, connection As DualConnection)

			' Both ends get the same connectivity, diameter and direction, each on its own system.
			obj.AddConnection(connectivity, system1, diameter, connection.Connection1, connection.Direction)
			obj.AddConnection(connectivity, system2, diameter, connection.Connection2, connection.Direction)
			WrapperCache.Instance.Modified(document, obj)
		End Sub

		Public Function PlaceBlock(name As String, elevation As Double, transformation As Matrix3d, Optional layer As String = "0") As Handle
			' The block is inserted at the origin and transformed before the jig starts, so the
			' drag preview shows the transformed geometry; a cancel aborts the cache, dropping the
			' new reference.
			Dim blockHandle As Handle = Me.CreateBlock(name, layer)

			Transform(blockHandle, transformation)

			Dim drag As New PlaceRotateJig(blockHandle, document)

			Dim result As PromptResult = document.Editor.Drag(drag)
			If result.Status <> PromptStatus.OK Then
				WrapperCache.Instance.AbortCache(document)
				Return New Handle(0)
			End If

			' The second drag sets the rotation, using the given elevation.
			drag.SetDrawAngle(elevation)
			result = document.Editor.Drag(drag)
			If result.Status <> PromptStatus.OK Then
				WrapperCache.Instance.AbortCache(document)
				Return New Handle(0)
			End If

			WrapperCache.Instance.CommitCache(document)

			Return blockHandle
		End Function

		''' <summary>
		''' Places a block at a given point and angle instead of asking for them: position and rotation
		''' place the block about its base point, angle turns it about Z, and it lands on basePoint at
		''' the given elevation. askPoint and askAngle let the user drag the point or the angle instead,
		''' as in PlaceBlock. parameterSet and properties name the block's dynamic parameters, which the
		''' host surface used here does not reach, so the reference keeps its definition's geometry.
		''' </summary>
		Public Function PlaceDynamicBlockByTypeAndParams(name As String, elevation As Double, position As Matrix3d, rotation As Matrix3d, parameterSet As String, properties As Dictionary(Of String, Double),
														 askPoint As Boolean, basePoint As Point3d, askAngle As Boolean, angle As Double, Optional layer As String = "0") As Handle
			Dim blockHandle As Handle = Me.CreateBlock(name, layer)
			Transform(blockHandle, rotation * position)

			Dim drag As New PlaceRotateJig(blockHandle, document)
			If askAngle Then
				drag.SetDrawAngle(elevation)
				If document.Editor.Drag(drag).Status <> PromptStatus.OK Then
					WrapperCache.Instance.AbortCache(document)
					Return New Handle(0)
				End If
			Else
				Transform(blockHandle, Matrix3d.Displacement(elevation * Vector3d.ZAxis) * Matrix3d.Rotation(angle, Vector3d.ZAxis, Point3d.Origin))
			End If

			If askPoint Then
				drag.SetDrawPoint()
				If document.Editor.Drag(drag).Status <> PromptStatus.OK Then
					WrapperCache.Instance.AbortCache(document)
					Return New Handle(0)
				End If
			Else
				Transform(blockHandle, Matrix3d.Displacement(Point3d.Origin.GetVectorTo(basePoint)))
			End If

			WrapperCache.Instance.CommitCache(document)

			Return blockHandle
		End Function

		Public Function PlaceText(text As String, textSize As Integer, layer As String) As Handle
			Dim textHandle As Handle = Me.CreateLabel(text, textSize, layer)
			Dim drag As New PlaceRotateJig(textHandle, document)
			Dim result As PromptResult = document.Editor.Drag(drag)
			If result.Status <> PromptStatus.OK Then
				WrapperCache.Instance.AbortCache(document)
				Return New Handle(0)
			End If

			WrapperCache.Instance.CommitCache(document)

			Return textHandle
		End Function

		''' <summary>
		''' Transforms the element
		''' </summary>
		Private Sub Transform(entityHandle As Handle, transformation As Matrix3d)
			Dim trans As Transaction = WrapperCache.Instance.GetTransaction(document)
			Dim db As Autodesk.AutoCAD.DatabaseServices.Database = document.Database
			Dim element As Entity = CType(trans.GetObject(db.GetObjectId(False, entityHandle, _
				0), OpenMode.ForWrite), Entity)
			element.TransformBy(transformation)
			' Failures while switching to model space or refreshing are swallowed; the transform
			' itself stays.
			Try
				document.Editor.SwitchToModelSpace()
				document.Editor.UpdateScreen()
			Catch ex As System.Exception
			End Try

		End Sub

		''' <summary>
		''' Sets the layer of the given entity.
		''' </summary>
		''' <param name="handle">
		''' The handle of the entity.
		''' </param>
		''' <param name="system">
		''' The system for the layer.
		''' </param>
		Public Sub SetLayer(handle As Handle, system As Integer)
			WrapperCache.Instance.SetLayer(document, handle, system)
			WrapperCache.Instance.CommitCache(document)
		End Sub

		''' <summary>
		''' Creates an AutoCAD label.
		''' </summary>
		Private Function CreateLabel(text As String, textSize As Integer, layer As String) As Handle
			Dim t As New MText()
			t.SetDatabaseDefaults()
			t.Layer = layer
			t.Contents = text
			t.TextHeight = textSize

			Return WrapperCache.Instance.AddToBlockTable(document, t).Handle
		End Function

		''' <summary>
		''' Calls the native AutoCAD function to create a block.
		''' </summary>
		''' <param name="name">
		''' The name of the block.
		''' </param>
		Private Function CreateBlock(name As String, Optional layer As String = "0") As Handle
			Dim blkRec As BlockTableRecord = WrapperCache.Instance.GetBlockTableRecord(document, name)
			' A missing or erased definition is cloned from the template; if the cache is then
			' closed, it is reopened so the following lookup and insertion have a transaction.
			If blkRec Is Nothing OrElse blkRec.IsErased Then

				WrapperCache.Instance.CloneBlockFromTemplate(document, name)

				If Not (WrapperCache.Instance.isCached(document)) Then
					WrapperCache.Instance.StartCache(document)
				End If

				blkRec = WrapperCache.Instance.GetBlockTableRecord(document, name)
			End If

			If blkRec Is Nothing Then
				Throw New System.Exception("Blokktábla rekord nem elérhető!")
			End If

			Dim result As Handle
			Using blkRec

				' The reference is inserted at the origin; callers move it afterwards.
				Using br = WrapperCache.Instance.CreateBlock(document, blkRec.ObjectId, Point3d.Origin)
					br.Layer = layer

					result = br.Handle
				End Using
			End Using

			Return result
		End Function

		''' <summary>
		''' Creates a virtual block.
		''' </summary>
		''' <param name="handle">
		''' An array containing the elements to be put into the block.
		''' </param>
		Friend Function CreateBlock(ByRef handle As Handle()) As Handle
			Dim trans As Transaction = WrapperCache.Instance.GetTransaction(document)
			Dim db As Autodesk.AutoCAD.DatabaseServices.Database = document.Database

			Dim btId As ObjectId
			Dim blkNo As Integer

			Dim bt As BlockTable = DirectCast(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)

			blkNo = 0
			' Takes the first free PLBlock_n name, for example PLBlock_2 when PLBlock_0 and
			' PLBlock_1 exist.
			While bt.Has(String.Format("PLBlock_{0}", blkNo))
				blkNo += 1
			End While

			bt.UpgradeOpen()

			Dim btr As New BlockTableRecord

			btr.Name = String.Format("PLBlock_{0}", blkNo)
			btId = bt.Add(btr)
			trans.AddNewlyCreatedDBObject(btr, True)

			Dim objs = (From h In handle Select trans.GetObject(db.GetObjectId(False, h, 0), OpenMode.ForWrite)).ToArray()

			' The bounds start at opposite infinities so the first entity sets both; at least one
			' handle is needed, otherwise the centre is not a number.
			Dim min = New Point3d(Double.PositiveInfinity, Double.PositiveInfinity, Double.PositiveInfinity)
			Dim max = New Point3d(Double.NegativeInfinity, Double.NegativeInfinity, Double.NegativeInfinity)

			Dim ent1 As Entity
			Dim match As Point3d
			For Each obj As DBObject In objs
				ent1 = CType(obj, Entity)
				match = ent1.GeometricExtents.MinPoint
				If match.X < min.X Then
					min = New Point3d(ent1.GeometricExtents.MinPoint.X, min.Y, min.Z)
				End If

				If ent1.GeometricExtents.MinPoint.Y < min.Y Then
					min = New Point3d(min.X, ent1.GeometricExtents.MinPoint.Y, min.Z)
				End If

				If ent1.GeometricExtents.MinPoint.Z < min.Z Then
					min = New Point3d(min.X, min.Y, ent1.GeometricExtents.MinPoint.Z)
				End If

				If ent1.GeometricExtents.MaxPoint.X > max.X Then
					max = New Point3d(ent1.GeometricExtents.MaxPoint.X, max.Y, max.Z)
				End If

				If ent1.GeometricExtents.MaxPoint.Y > max.Y Then
					max = New Point3d(max.X, ent1.GeometricExtents.MaxPoint.Y, max.Z)
				End If

				If ent1.GeometricExtents.MaxPoint.Z > max.Z Then
					max = New Point3d(max.X, max.Y, ent1.GeometricExtents.MaxPoint.Z)
				End If
			Next

			' The centre of the combined extents, for example min (0,0,0) and max (10,4,2) give
			' (5,2,1).
			Dim center As Point3d = New Point3d((max.X + min.X) / 2, (max.Y + min.Y) / 2,
											   (max.Z + min.Z) / 2)

			Dim ent2 As Entity
			For Each obj As DBObject In objs
				ent2 = CType(obj, Entity)
				' The entities are moved so the centre lies on the origin, making it the base
				' point of the definition; the reference inserted at the centre puts them back in
				' place.
				ent2.TransformBy(Matrix3d.Displacement(Point3d.Origin - center))
			Next

			Dim space As BlockTableRecord = DirectCast(trans.GetObject(bt(BlockTableRecord.ModelSpace),
																	  OpenMode.ForWrite), BlockTableRecord)

			Dim block As BlockReference = New BlockReference(center, btId)

			space.AppendEntity(block)
			trans.AddNewlyCreatedDBObject(block, True)

			Dim idCol As ObjectIdCollection = New ObjectIdCollection(
				(From h In handle Select db.GetObjectId(False, h, 0)).ToArray)
			Dim map As IdMapping = New IdMapping()
			' The moved entities are copied into the new definition; the map pairs each original
			' id with its clone.
			db.DeepCloneObjects(idCol, btId, map, False)

			Dim w As Wrapper
			' Wrappers of the originals are pointed at the clone handles so they follow the
			' elements into the block.
			For Each pair As IdPair In map
				w = WrapperCache.Instance.Retrieve(document, pair.Key, False)
				If w IsNot Nothing Then
					w.SetValue("Handle", pair.Value.Handle)
					w.Modified(document)
				End If
			Next

			Dim enti As Entity
			' The originals are erased after cloning, leaving only the block reference in model
			' space.
			For Each objId As DBObject In objs
				enti = CType(objId, Entity)
				enti.Erase()
			Next

			WrapperCache.Instance.CommitCache(document)

			Try
				document.Editor.SwitchToModelSpace()
				document.Editor.UpdateScreen()
			Catch ex As System.Exception
			End Try

			Return block.Handle
		End Function

		Protected Function GetObject(handle As Handle) As Wrapper
			Return WrapperCache.Instance.Retrieve(document, handle, False)
		End Function

#End Region

#Region " Dispose "

		''' <summary>
		''' Releases resources when document closes.
		''' </summary>
		Public Sub Dispose() Implements System.IDisposable.Dispose
			Me.Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub

		Public Overridable Sub Dispose(ByVal disposing As Boolean)
			' The cache is ended only on explicit disposal; there is no finalizer path.
			If disposing Then
				WrapperCache.Instance.EndCache(document)
			End If
		End Sub

#End Region

	End Class

End Namespace
