' Provides the AutoCAD commands that place heating fields into a room. HCAD_DRAWFIELD asks for a
' room, then keeps showing a dialog whose wet/dry and wall/ceiling choices pick one of four
' drawing routines. Each routine draws or places geometry, wraps its handle in a field object,
' attaches it to the room, marks it on layer 11 and saves before the dialog reappears. Dry panels
' take diameter, area and pipe length from the drypanel table and their name from the namelang
' table.
Imports Autodesk.AutoCAD.Runtime
Imports WeltaVex.Document
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports WeltaVex.Objects
Imports WeltaVex.Drawing
Imports WeltaVex.Base
Imports Autodesk.AutoCAD.Geometry
Imports WeltaVex.Database
Imports WeltaVex.Logging
Imports System.Windows.Forms

Public Class DrawField
	<CommandMethod("HCAD_TESTBLOCK", CommandFlags.Modal)>
	Public Sub TestBlock()

		Using doc As WeltaVex.Base.Document = WeltaVex.Base.GetCurrentDocument
			' Both selections are made before either is checked, so a cancelled first pick still
			' prompts for the second.
			Dim obj1 As Objects.Wrapper = doc.PromptUser(Of Objects.Wrapper)("Select object")
			Dim obj2 As Objects.Wrapper = doc.PromptUser(Of Objects.Wrapper)("Select 2nd object")
			If obj1 Is Nothing OrElse obj2 Is Nothing Then Exit Sub
			doc.CreateBlock({obj1.Handle, obj2.Handle})
		End Using
	End Sub

	<CommandMethod("HCAD_DRAWFIELD", CommandFlags.Modal)>
	Public Sub ar()
		Dim room As Objects.Room = Nothing
		Using doc As WeltaVex.Base.Document = Base.GetCurrentDocument

			' The document is released right after the pick, and each drawing routine opens its
			' own.
			room = doc.PromptUser(Of Objects.Room)("Válasszon egy helyiséget")
		End Using

		If room Is Nothing Then Exit Sub

		Dim form As WallHeatingFieldsDrawing

		form = New WallHeatingFieldsDrawing
		form.Init()
		Dim dr As DialogResult = form.ShowModal(True)
		' Yes draws another field; any other result ends the command.
		Do While dr = DialogResult.Yes
			Dim dfd As DryWetField
			' WetDry and Type pick the routine: 0/0 wet wall, 0/1 wet ceiling, 1/0 dry wall, 1/1
			' dry ceiling; any other pair ends the command without drawing.
			If form.WetDry = 0 AndAlso form.Type = 0 Then
				dfd = DrawWetWall(form.Pos_Bottom, form.Pos_Top, room)
			ElseIf form.WetDry = 0 AndAlso form.Type = 1 Then
				dfd = DrawWetCeiling(room, form.IsHatch)
			ElseIf form.WetDry = 1 AndAlso form.Type = 0 Then
				dfd = DrawDryWall(room, form)
			ElseIf form.WetDry = 1 AndAlso form.Type = 1 Then
				dfd = DrawDryCeiling(room, form)
			Else
				Exit Sub
			End If

			' The result is Nothing when drawing was cancelled, and it is still handed to the
			' form.
			form.LastDrawn(dfd)
			dr = form.ShowModal(True)
		Loop
	End Sub

	''' <summary>
	''' Returns the hun column of the first namelang record whose type and typeid match; a missing
	''' table gives an empty string, while a missing column or no match returns Nothing.
	''' </summary>
	Private Function GetNameByTypeId(typeId As String, namelangtype As String) As String
		Dim ret As String
		Dim table As Database.Table = DatabaseManager.Instance("namelang")
		If table IsNot Nothing Then
			If table.Fields.FieldByName("HUN".ToLower()) IsNot Nothing Then
				Dim index As Database.Table.Index = table.GetIndex("type_typeid", "type", "typeid")
				index.SetFilter(namelangtype, typeId)
				If index.FilterDataSet.RecordCount > 0 Then
					index.FilterDataSet.First()
					Dim langField As Database.Field = index.FilterDataSet.Fields.FieldByName("HUN".ToLower())
					If langField IsNot Nothing AndAlso langField.Value IsNot Nothing Then
						Return langField.Value.ToString()
					End If
				End If
			End If
		Else
			Return String.Empty
		End If
		Return ret
	End Function

	Private Function DrawDryWall(room As Objects.Room, form As WallHeatingFieldsDrawing) As DryWallField
		Using doc As WeltaVex.Base.Document = Base.GetCurrentDocument
			Dim wf As DryWallField

			' Rotating by π/2 about the X axis turns the block's Y direction into Z, so a wall
			' panel stands upright; a zero handle means nothing was placed.
			Dim h As Handle = doc.PlaceBlock(form.PanelType, 0, Matrix3d.Rotation(Math.PI * 0.5, Vector3d.XAxis, New Point3d(0, 0, 0)), "0")
			If h.Value = 0 Then
				Return Nothing
			End If

			wf = New DryWallField(h)

			wf.SetValue("TypeId", form.PanelType)
			Dim panelTypeId As String = form.PanelType
			Dim Table As Database.Table = DatabaseManager.Instance("drypanel")
			Dim index As Database.Table.Index = Table.GetIndex("typeid", "typeid")
			index.SetFilter(panelTypeId)
			' Without a matching drypanel record, the field keeps only its TypeId.
			If index.FilterDataSet.RecordCount > 0 Then
				wf.SetValue("Name", GetNameByTypeId(form.PanelType, "DryPanel"))
				wf.SetValue("Diameter", CStr(index.FilterDataSet.Fields.FieldByName("diameter").Value))
				wf.SetValue("Area", CDbl(index.FilterDataSet.Fields.FieldByName("area").Value))
				wf.SetValue("PipeLength", CInt(index.FilterDataSet.Fields.FieldByName("length").Value))

			End If
			wf.AddToRoom(room)
			' Layer 11 is recorded in the wrapper cache before the change is marked and saved.
			WrapperCache.Instance.SetLayer(doc.document, wf.Handle, 11)
			WrapperCache.Instance.Modified(doc.document, wf)
			doc.Save()

			Return wf
		End Using
	End Function

	Private Function DrawDryCeiling(room As Objects.Room, form As WallHeatingFieldsDrawing) As DryCeilingField
		Using doc As WeltaVex.Base.Document = Base.GetCurrentDocument
		' Ceiling panels are placed flat, with no rotation.
		Dim h As Handle = doc.PlaceBlock(form.PanelType, 0, Matrix3d.Identity, "0")
		Dim wf As New DryCeilingField(h)
		If h.Value = 0 Then
			Return Nothing
		End If
		wf.SetValue("TypeId", form.PanelType)
			Dim panelTypeId As String = form.PanelType
			Dim Table As Database.Table = DatabaseManager.Instance("drypanel")
			Dim index As Database.Table.Index = Table.GetIndex("typeid", "typeid")
			index.SetFilter(panelTypeId)
			If index.FilterDataSet.RecordCount > 0 Then
				wf.SetValue("Name", GetNameByTypeId(form.PanelType, "DryPanel"))
				wf.SetValue("Diameter", CStr(index.FilterDataSet.Fields.FieldByName("diameter").Value))
				wf.SetValue("Area", CDbl(index.FilterDataSet.Fields.FieldByName("area").Value))
				wf.SetValue("PipeLength", CInt(index.FilterDataSet.Fields.FieldByName("length").Value))

			End If
		wf.AddToRoom(room)
		WrapperCache.Instance.SetLayer(doc.document, wf.Handle, 11)
		WrapperCache.Instance.Modified(doc.document, wf)
		doc.Save()
		Return wf

		End Using
	End Function

	Private Function DrawWetWall(bottom As Integer, top As Integer, room As Objects.Room) As WetWallField
		Using doc As WeltaVex.Base.Document = Base.GetCurrentDocument
			' The layer that was current is kept so it can be restored after the line is drawn.
			Dim layer As ObjectId = doc.SetLayer(doc.GetLayer(11))
			Dim h As Handle = doc.DrawLine()
			If h.Value = 0 Then
				' DrawLine aborted the cache, so the layer is put back on the database itself.
				doc.document.Database.Clayer = layer
				Return Nothing
			End If
			' Restores the user's layer, then moves only the new line onto layer 11.
			doc.SetLayer(layer)
			doc.SetLayer(h, 11)

			Dim wf As New WetWallField(h)
			wf.Bottom = bottom
			wf.Top = top
			wf.AddToRoom(room)
			WrapperCache.Instance.SetLayer(doc.document, wf.Handle, 11)
			WrapperCache.Instance.Modified(doc.document, wf)
			doc.Save()
			Return wf
		End Using
	End Function

	Private Function DrawWetCeiling(room As Objects.Room, hatched As Boolean) As WetCeilingField
		Using doc As WeltaVex.Base.Document = GetCurrentDocument
			Dim layer As ObjectId = doc.SetLayer(doc.GetLayer(11))
			Dim h As Handle
			With DrawingManager.instance
				' Draws the ceiling heating shape for the room, hatched when requested.
				h = .DrawCeilingHeating(room, hatched)
			End With
			If h.Value = 0 Then
				' The drawing was cancelled with its cache, so the layer is put back on the database.
				doc.document.Database.Clayer = layer
				Return Nothing
			End If
			doc.SetLayer(layer)
			doc.SetLayer(h, 11)
			Dim wf As New WetCeilingField(h)
			wf.AddToRoom(room)
			WrapperCache.Instance.Modified(doc.document, wf)
			doc.Save()
			Return wf
		End Using
	End Function

End Class
