' Groups drawn heating fields into one heating block. The user picks fields one at a time; the
' dialog's Init accepts each one, dry fields get their register index stored, and accepted fields
' are collected. When the dialog is confirmed, CreateBlock places one dual connection per circuit
' and builds an AutoCAD block from the fields and connections. It then links each field to its
' room and attaches a wet or dry group carrying the dialog's settings. HCAD_TESTDIS lists the
' parts of a picked wet group.
Option Strict On
Option Explicit On
Imports Autodesk.AutoCAD.Runtime
Imports WeltaVex.Base
Imports WeltaVex.Objects
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports WeltaVex.Document
Imports System.Windows.Forms

Public Class WallHeating
	<CommandMethod("HCAD_TESTDIS", CommandFlags.Modal)>
	Public Sub TestDis()
		Using doc As WeltaVex.Base.Document = WeltaVex.Base.GetCurrentDocument
			Dim wet As Objects.WetGroup = doc.PromptUser(Of Objects.WetGroup)("Válasszon egy helyiséget")
			Dim parts = doc.GetParts(wet)
			For Each p In parts
				' Writes each part's handle and Comment1 to the command line, each entry ending
				' with a semicolon.
				doc.document.Editor.WriteMessage(String.Format("{0} {1};", p.Handle.ToString(), p.Comment1))
			Next
		End Using

	End Sub

	<CommandMethod("HCAD_WALLHEATING", CommandFlags.Modal)>
	Public Sub DrawField()
		Dim fields As New List(Of DryWetField)
		Dim DryWetField As DryWetField
		Using doc As WeltaVex.Base.Document = WeltaVex.Base.GetCurrentDocument
			DryWetField = doc.PromptUser(Of DryWetField)("Válasszon egy mezőt!")
		End Using
		If DryWetField Is Nothing Then
			Exit Sub
		End If

		Dim form As New WallHeatingForm

		Dim exitLoop As Boolean = False
		While Not exitLoop
			' Only fields that Init accepts are collected; after the first pass, DryWetField is
			' Nothing unless the user picked another with Yes.
			If form.Init(DryWetField) Then
				If TypeOf DryWetField Is DryField AndAlso GetType(DryField).IsAssignableFrom(DryWetField.GetType()) Then
					Using doc As WeltaVex.Base.Document = GetCurrentDocument
						' The form's current register counter becomes this dry field's
						' RegisterIndex and is saved at once.
						CType(DryWetField, DryField).SetValue("RegisterIndex", form.Register_Counter)
						DryWetField.Modified(doc.document)
						doc.Save()
					End Using

				End If
				fields.Add(DryWetField)
			End If
			DryWetField = Nothing

			Dim dresult As DialogResult
			dresult = form.ShowModal(True)
			Select Case dresult
				Case DialogResult.OK
					' A successful block ends the command; on failure, the collected fields have
					' their powers reset to 0 and the dialog is shown again with the same list.
					If CreateBlock(fields, form) Then
						Exit While
					Else
						Using doc As WeltaVex.Base.Document = GetCurrentDocument
							For Each wf As DryWetField In fields
								wf.SetValue("CoolingPower", 0)
								wf.SetValue("HeatingPower", 0)
								WrapperCache.Instance.Modified(doc.document, wf)
							Next
							doc.Save()
						End Using
					End If
				Case DialogResult.Yes
					Using doc As WeltaVex.Base.Document = WeltaVex.Base.GetCurrentDocument
						DryWetField = doc.PromptUser(Of DryWetField)("Válasszon egy mezőt!")
					End Using

				' Any other result leaves the loop, and the form is disposed either way.
				Case Else
					Exit While
			End Select
		End While
		form.Dispose()
	End Sub

	Private Function CreateBlock(objects As List(Of DryWetField), f As WallHeatingForm) As Boolean


		Dim ret As Boolean
		' No fields means no block.
		If objects.Count = 0 Then
			Return False
		End If

		Using doc As WeltaVex.Base.Document = WeltaVex.Base.GetCurrentDocument
			
		' ************************* Add new Box-Connection **************************** 
		Dim connections As New List(Of DualConnection)
		' Places one connection per circuit: with Circuits = 2, two connections are placed and
		' both are later registered with the group.
		For i As Integer = 1 To f.Circuits
			Dim cood As DualConnection = doc.PlaceDualConnection(6, 7, 25, f.PipeDistance, 15)
			If cood Is Nothing Then
				' The connections already placed for the earlier circuits are erased, so the
				' retry does not leave them in the drawing.
				For Each placed As DualConnection In connections
					For Each ph As Handle In placed.Handles
						Dim ent As DBObject = WrapperCache.Instance.GetDBObject(doc.document, ph)
						ent.UpgradeOpen()
						ent.Erase()
					Next
				Next
				ret = False
				Exit Function
			End If
			connections.Add(cood)
		Next


		' Each field writes its state through Modified before the block takes in its handle.
		For Each wf As DryWetField In objects
			wf.Modified(doc.document)
		Next

		' The block holds every field handle plus every handle of every connection; Union drops
		' duplicate handles.
		Dim h As Handle = doc.CreateBlock(objects.Select(Function(x) x.Handle).Union(connections.SelectMany(Function(x) x.Handles)).ToArray)
		Dim p = doc.GetParts(h)
		For Each part In p
			Dim wfpart As DryWetField = TryCast(part, DryWetField)
			If wfpart Is Nothing Then Continue For
			' Each field in the block is registered as a cooler on its room; parts that are not
			' fields, or whose room cannot be retrieved, are skipped.
			Dim r As Room = TryCast(WrapperCache.Instance.Retrieve(doc.document, wfpart.Room, False), Room)
			If r Is Nothing Then Continue For
			r.SetCooler(wfpart)
			WrapperCache.Instance.Modified(doc.document, r)
		Next

		doc.SetLayer(h, 11)

		Dim grp As DryWetGroup
		' The group type follows the exact type of the first field, so a subclass of these four
		' types matches none of them and the method returns False.
		If objects(0).GetType Is GetType(WetWallField) Then
			grp = CreateWet(h, f)
		ElseIf objects(0).GetType Is GetType(WetCeilingField) Then
			grp = CreateWet(h, f)
		ElseIf objects(0).GetType Is GetType(DryWallField) Then
			grp = CreateDry(h, f)
		ElseIf objects(0).GetType Is GetType(DryCeilingField) Then
			grp = CreateDry(h, f)
		Else
			ret = False
			Exit Function
		End If

		For Each cd As DualConnection In connections
			' Every placed connection is attached to the group with the dialog's pipe diameter.
			doc.AddDualConnection(grp, 2, 6, 7, f.Diameter, cd)
		Next

		If grp IsNot Nothing Then
			doc.AddObject(grp)
			doc.Save()
		End If
		ret = True
		End Using
		Return ret
	End Function

	''' <summary>
	''' Copies the dialog's settings onto a dry group tied to the block handle; unlike the wet
	''' group, it stores the register count and dry number and has no circuits.
	''' </summary>
	Private Function CreateDry(h As Autodesk.AutoCAD.DatabaseServices.Handle, f As WallHeatingForm) As DryWetGroup
		Dim g As New DryGroup(h)

		g.SetValue("Cladding", f.Cladding)
		g.SetValue("CoolReturn", f.CoolingReturnTemp)
		g.SetValue("CoolSupply", f.CoolingSupplyTemp)
		g.SetValue("Cooling", f.Function_Cooling)
		g.SetValue("Diameter", f.Diameter)
		g.SetValue("Family", f.Family)
		g.SetValue("FontSize", f.FontSize)
		g.SetValue("HeatReturn", f.HeatingReturnTemp)
		g.SetValue("HeatSupply", f.HeatingSupplyTemp)
		g.SetValue("Heating", f.Function_Heating)
		g.SetValue("ThermalFactor", f.ThermalFactor)
		g.SetValue("HeatingPower", f.HeatingPower)
		g.SetValue("HeatingPowerPArea", f.HeatingPowerPArea)
		g.SetValue("CoolingPower", f.CoolingPower)
		g.SetValue("CoolingPowerPArea", f.CoolingPowerPArea)
		g.SetValue("AvTempHeating", f.AVTemp_Heating)
		g.SetValue("AvTempCooling", f.AVTemp_Cooling)
		g.SetValue("RegisterCount", f.Register_Counter)
		g.SetValue("DryNumber", f.DryNumber)

		Return g
	End Function

	''' <summary>
	''' Builds a wet group with the same settings plus the calculating area, and one circuit object
	''' per circuit row of the dialog.
	''' </summary>
	Private Function CreateWet(h As Autodesk.AutoCAD.DatabaseServices.Handle, f As WallHeatingForm) As DryWetGroup
		Dim g As New WetGroup(h)

		g.SetValue("Cladding", f.Cladding)
		g.SetValue("CoolReturn", f.CoolingReturnTemp)
		g.SetValue("CoolSupply", f.CoolingSupplyTemp)
		g.SetValue("Cooling", f.Function_Cooling)
		g.SetValue("Diameter", f.Diameter)
		g.SetValue("Family", f.Family)
		g.SetValue("FontSize", f.FontSize)
		g.SetValue("HeatReturn", f.HeatingReturnTemp)
		g.SetValue("HeatSupply", f.HeatingSupplyTemp)
		g.SetValue("Heating", f.Function_Heating)
		g.SetValue("ThermalFactor", f.ThermalFactor)
		g.SetValue("HeatingPower", f.HeatingPower)
		g.SetValue("HeatingPowerPArea", f.HeatingPowerPArea)
		g.SetValue("CoolingPower", f.CoolingPower)
		g.SetValue("CoolingPowerPArea", f.CoolingPowerPArea)
		g.SetValue("AvTempHeating", f.AVTemp_Heating)
		g.SetValue("AvTempCooling", f.AVTemp_Cooling)
		g.SetValue("CalcArea", f.Calculating_Area)

		For Each c As WallHeatingForm.Circuit In f.Circuits_Data
			' The group's circuit count is read before AddCircuit and becomes the new circuit's
			' index.
			Dim cod As New Objects.Circuit(g, g.CircuitCount)
			Dim lenght As String = ""
			' Pipe lengths are joined with single spaces, e.g. lengths 12 and 8 give "12 8".
			For i As Integer = 0 To c.PipeLength.Count - 1
				If i > 0 Then lenght += " "
				lenght += c.PipeLength(i).ToString()
			Next
			cod.SetValue("Lengths", lenght)
			cod.SetValue("PipeDist", c.PipeDist)
			cod.SetValue("Register", c.Register)
			cod.SetValue("HPower", c.Power)
			cod.SetValue("CPower", c.CoolingPower)
			g.AddCircuit(cod)
		Next


		Return g
	End Function

End Class
