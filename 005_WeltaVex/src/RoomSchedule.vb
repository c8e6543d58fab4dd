' Builds three room reports for the open project in a QueryTable and shows each in a modal
' QueryListForm: a heating data sheet with building totals and per-room wall, opening and heater
' losses, a dump of each room's categorised properties, and a short room list with heaters. Every
' command runs the same sequence: check the project, lock it, start a LevelSheets blocker, open a
' DocumentReplacer, map floor handles to floor names, group the rooms by floor name and sort each
' floor's rooms by number plus name. On failure the blocker is cancelled, the project is unlocked
' in Finally, and ErrorHandler shows the error. Option Compare Text makes the = and <> string
' tests in this file case-insensitive.
Option Compare Text
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports WeltaVex.ProjectMan
Imports WeltaVex.Objects
Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' Holds only command handlers with no shared fields, so each call rebuilds its table from the
''' project and the DocumentReplacer.
''' </summary>
Public Class RoomSchedule
	Inherits System.Object

	''' <summary>
	''' Session flag runs the command in the application context rather than inside one document's
	''' command context.
	''' </summary>
	<Autodesk.AutoCAD.Runtime.CommandMethod("HCAD_ROOMDATALIST", CommandFlags.Session)> _
	Public Sub ROOMDATALIST()
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		Try
			' When CheckProject fails the command leaves before any lock or blocker is taken.
			If Not ProjectManager.Instance.CheckProject Then Exit Sub
			Dim _Project As Project = ProjectManager.Instance.Project
			' Paired with the Unlock in the Finally below, so the project is released on success,
			' on failure and after the blocker is cancelled.
			_Project.Lock()
			Try
				Dim documentBlocker As New ProjectManager.LevelSheets(_Project)
				' End is reached only after the Using block has disposed the DocumentReplacer; any
				' exception calls Cancel instead and is rethrown to the outer handler.
				documentBlocker.Start()
				Try
					Using dr As New DocumentReplacer(_Project, documentBlocker, False)
						Dim table As New QueryTable
						' Seven untitled columns; the widest rows (the wall and heater rows) fill
						' all seven, and shorter rows use the leftmost columns.
						table.Titles = New List(Of TitleElement)
						Dim title As New TitleElement("", 190.0)
						table.Titles.Add(title)
						title = New TitleElement("", 170.0)
						table.Titles.Add(title)
						title = New TitleElement("", 150.0)
						table.Titles.Add(title)
						title = New TitleElement("", 150.0)
						table.Titles.Add(title)
						title = New TitleElement("", 150.0)
						table.Titles.Add(title)
						title = New TitleElement("", 150.0)
						table.Titles.Add(title)
						title = New TitleElement("", 150.0)
						table.Titles.Add(title)
						table.AddBoldRow(New String() {"Projekt neve: ", _Project.Name}, Nothing, Nothing)
						table.AddRow(New String() {"Cím: ", ProjectManUserControl.GetAddress("Site", _Project)}, Nothing, Nothing)
						table.BlankRow()
						table.AddRow(New String() {"Épület típusa: ", FormSupport.GetValueOfDomain("buildingtype", _Project.GetProperty("BuildingType"), "", "")}, Nothing, Nothing)
						table.BlankRow()
						table.AddBoldRow(New String() {"Geometria"}, Nothing, Nothing)
						' num2 sums every floor's height in mm, and num11 sums every room's
						' HeatingPower in W.
						Dim num2 As Double = 0
						Dim num11 As Double = 0

						Dim ht As String
						Dim dic As New Dictionary(Of String, Double)
						Dim fdic As New Dictionary(Of String, String)
						Dim floord As New Dictionary(Of String, List(Of RoomReplacer))
						fdic.Clear()
						' fdic maps floor handle to name and floord gives each name an empty room
						' list; dic.Add throws if two floors share a name, which ends the command
						' in the error message.
						For i3 = 0 To _Project.Floors.Count - 1
							Dim f As Project.Floor = _Project.Floors(i3)
							num2 += f.Height
							fdic(f.Handle) = f.Name
							floord(f.Name) = New List(Of RoomReplacer)
							dic.Add(f.Name, f.Height)
						Next
						' A room whose FloorHandle is not among the project's floors raises
						' KeyNotFoundException here, which cancels the blocker and aborts the
						' report.
						For Each dic2 As Dictionary(Of Handle, RoomReplacer) In dr.Rooms.Values

							For Each rp2 As RoomReplacer In dic2.Values
								'LÉTEZŐ HELYISÉG hözzáfűzése:
								floord.Item(fdic(rp2.FloorHandle)).Add(rp2)
								num11 += rp2.Room.HeatingPower
							Next
						Next
						Dim szobaalapterulet As Double = 0
						Dim szobamagassag As Double = 0
						Dim osszterulet2 As Double = 0
						Dim szoba_3 As Double = 0
						Dim szoba_4 As Double = 0
						Dim szoba_5 As Double = 0
						Dim szoba_6 As Double = 0
						Dim darab As Integer = 0
						Dim temp As Double = 0
						' Areas are in m² and floor heights in mm, so Area * height / 1000 is a
						' volume in m³; szoba_4, szoba_5 and szoba_6 weight inside temperature,
						' outside temperature and computed filtration by that volume.
						For Each k As String In floord.Keys
							Dim alapt As Double = 0
							For Each repl As RoomReplacer In floord.Item(k)
								alapt += repl.Room.Area
								osszterulet2 += repl.Room.Area
								szoba_3 += (repl.Room.Area * dic.Item(k) / 1000.0)
								szoba_4 += (repl.Room.Area * dic.Item(k) / 1000.0 * repl.Room.Temperature)
								szoba_5 += (repl.Room.Area * dic.Item(k) / 1000.0 * repl.Room.OuterTemperature)
								szoba_6 += (repl.Room.Area * dic.Item(k) / 1000.0 * repl.Room.Filtration_Calculated)

								darab += 1
								temp += repl.Room.Temperature
							Next
							' Keeps the single floor with the largest room area; a tie keeps the
							' earlier one. Floors of 80 m² at 2800 mm and 100 m² at 3000 mm give
							' 100 m² and 300 m³.
							If alapt > szobaalapterulet Then
								szobaalapterulet = alapt
								szobamagassag = dic.Item(k)
							End If
						Next

						' Alapterület and the volume on the next row describe that largest floor
						' only, while the level height row sums all floors.
						table.AddRow(New String() {"Alapterület:", szobaalapterulet.ToString, "m²"}, Nothing, Nothing)
						table.AddRow(New String() {"Hasznos belső térfogat:", (szobaalapterulet * szobamagassag / 1000.0).ToString, "m³"}, Nothing, Nothing)
						table.AddRow(New String() {"Szintek magassága:", (num2 / 1000.0).ToString, "m"}, Nothing, Nothing)
						table.BlankRow()

						table.AddBoldRow(New String() {"Hőtechnikai jellemzők", ""}, Nothing, Nothing)


						table.AddRow(New String() {"Összes hőszükséglet:", Math.Round(num11, 2).ToString, "W"}, Nothing, Nothing)
						' All three ratios are Double divisions, so a project with no rooms prints
						' NaN instead of throwing.
						table.AddRow(New String() {"Fajlagos hőszükséglet:", Math.Round(num11 / osszterulet2, 2).ToString, "W/m²"}, Nothing, Nothing)
						table.AddRow(New String() {"Fajlagos hőszükséglet:", Math.Round(num11 / szoba_3, 2).ToString, "W/m³"}, Nothing, Nothing)

						table.AddRow(New String() {"Átlagos belső hőmérséklet:", Math.Round(temp / darab, 2).ToString, "°C"}, Nothing, Nothing)
						' Printed from the project property as text; the volume weighting above
						' uses each room's own OuterTemperature instead.
						table.AddRow(New String() {"Külső téli méretezési hőmérséklet:", _Project.GetPropertyStr("WinterTemperature"), "°C"}, Nothing, Nothing)


						' Heat loss per kelvin of volume-weighted temperature difference: 6000 W
						' over 300 m³ at 20 °C inside and -15 °C outside gives 6000 / (300 * 35),
						' about 0.57.
						Dim Hveszteg As Double = num11 / (szoba_4 - szoba_5)
						' Volume-weighted mean of the rooms' Filtration_Calculated values.
						Dim L_Levegocsere As Double = szoba_6 / szoba_3
						Dim Q_fut As Double = 72.0 * szoba_3 * (Hveszteg + 0.35 * L_Levegocsere) * 0.9 - 4.4 * num11
						' The fourth cell repeats the formula with each input rounded to two
						' places, so it can differ slightly from the unrounded Q_fut.
						table.AddRow(New String() {"Fűtés éves nettó hőenergia igény (QF):", Math.Round(Q_fut, 2).ToString, "kWh/a", "72 * " & Math.Round(szoba_3, 2).ToString & " * ( " & Math.Round(Hveszteg, 2).ToString & " + 0.35 * " & Math.Round(L_Levegocsere, 2).ToString & " ) * 0.9 - 4.4 * " & Math.Round(num11, 2).ToString}, Nothing, Nothing)


						table.BlankRow()

						' Second pass over the same floor groups prints a room table and then
						' per-room detail blocks for each floor.
						For Each k As String In floord.Keys
							table.AddBoldRow(New String() {k.ToUpper}, Nothing, Nothing)

							Dim RadiatorDict As New SortedDictionary(Of String, RoomReplacer)
							For Each rep As RoomReplacer In floord.Item(k)
								Dim i As Integer = 1
								' Add throws on a duplicate key, and the retry appends 2, 3 and so
								' on; two rooms "101" "Kitchen" become keys "101Kitchen" and
								' "101Kitchen2". The sorted keys order rooms as strings, so "10…"
								' comes before "2…".
								Do While i > 0
									Try
										ht = ""
										If i > 1 Then ht = i.ToString
										RadiatorDict.Add(rep.Room.RoomNumber & rep.Room.RoomName & ht, rep)
										i = 0
									Catch caex As System.Exception
										i += 1
									End Try
								Loop

							Next

							' Floor totals of heating power, area and volume, printed in bold
							' beneath their columns.
							Dim num4 As Double = 0
							Dim num5 As Double = 0
							Dim num6 As Double = 0
							table.AddRow(New String() {"Helyiség szám", "Helyiség név", "Hőmérséklet (°C)", "Terület (m²)", "Térfogat (m³)", "Hőszükséglet [W]"}, Nothing, Nothing)

							For Each itempair As KeyValuePair(Of String, RoomReplacer) In RadiatorDict
								Dim repl As RoomReplacer = itempair.Value
								' Uses the room's own RoomHeight in mm, unlike the building volume
								' above, which used the floor height.
								Dim thistg As Double = repl.Room.Area * repl.Room.RoomHeight / 1000.0
								table.AddRow(New String() {repl.Room.RoomNumber, repl.Room.RoomName, repl.Room.Temperature.ToString, repl.Room.Area.ToString, thistg.ToString, repl.Room.HeatingPower.ToString}, Nothing, Nothing)
								num4 += repl.Room.HeatingPower
								num5 += repl.Room.Area
								num6 += thistg
							Next
							table.AddBoldRow(New String() {"", "", "", Math.Round(num5, 2).ToString, Math.Round(num6, 2).ToString, Math.Round(num4, 2).ToString}, Nothing, Nothing)
							table.BlankRow()
							For Each itempair As KeyValuePair(Of String, RoomReplacer) In RadiatorDict

								Dim repl As RoomReplacer = itempair.Value
								table.AddBoldRow(New String() {repl.Room.RoomNumber & " - " & repl.Room.RoomName}, Nothing, Nothing)
								Dim thistg As Double = repl.Room.Area * repl.Room.RoomHeight / 1000.0
								' Drops the trailing four characters of the column title so the
								' unit appears only in the third cell.
								table.AddRow(New String() {("Hőmérséklet (°C)".Substring(0, "Hőmérséklet (°C)".Length - 4)) & ":", repl.Room.Temperature.ToString, "°C"}, Nothing, Nothing)
								' RoomHeight is stored in mm and shown in metres.
								table.AddRow(New String() {"Magasság:", Math.Round(repl.Room.RoomHeight / 1000.0, 2).ToString, "mm".Substring(1)}, Nothing, Nothing)
								table.AddRow(New String() {"Terület (m²):", Math.Round(repl.Room.Area, 2).ToString(), "m²"}, Nothing, Nothing)
								table.AddRow(New String() {"Térfogat (m³):", Math.Round(thistg, 2).ToString, "m³"}, Nothing, Nothing)
								table.AddRow(New String() {"Hőszükséglet:", Math.Round(repl.Room.HeatingPower, 2).ToString, "W"}, Nothing, Nothing)

								table.AddRow(New String() {"Légcsere:".ToUpper}, Nothing, Nothing)
								table.AddRow(New String() {"Típus:", FormSupport.GetValueOfDomain("RoomFiltration", repl.Room.Filtration, "", "")}, Nothing, Nothing)
								table.AddRow(New String() {"Érték", repl.Room.FiltrationValue_Display}, Nothing, Nothing)
								table.AddRow(New String() {"", Math.Round(repl.Room.Filtration_HeatingPower, 2).ToString, "W"}, Nothing, Nothing)

								' Opening rows are collected here and printed after the wall
								' table, keyed by a running number that counts across every wall
								' of the room.
								Dim nyilaszarosorok As New SortedDictionary(Of Integer, String())
								Dim sorszam As Integer = 0
								Dim nyilaszarosszeshoveszteseg As Double = 0
								Dim teljeshoveszteg As Double = 0

								table.AddRow(New String() {"Réteges szerkezetek".ToUpper & ":"}, Nothing, Nothing)
								table.AddRow(New String() {"Sorszám:".Replace(":", ""), "Név:".Replace(":", ""), "Tájolás".Replace(":", ""), "Hossz [m]", "Terület (m²)", "U:".Replace(":", "") & " [W/m²K]", "Hőveszteség [W]"}, Nothing, Nothing)

								Dim kulsohom As Double = 0
								Dim i2 As Integer
								' Wall surface starts gross, Length times RoomHeight in mm² / 1e6
								' = m², and each opening's area is subtracted below.
								For i2 = 0 To repl.Room.WallCount - 1
									Dim w As Wall = repl.Room(i2)
									Dim szelfelulet As Double = w.Length * repl.Room.RoomHeight / 1000000.0
									kulsohom = repl.Room.OuterTemperature
									' An inner wall defaults to the room's own temperature, giving
									' zero temperature difference and no loss unless a
									' neighbouring temperature is set.
									If w.Inner Then
										kulsohom = repl.Room.Temperature
										If w.BesideTemperature <> "" And w.BesideTemperature <> "-" Then
											' CDbl parses with the current culture; non-numeric
											' text throws outside the heater Try and aborts the
											' whole report.
											kulsohom = CDbl(w.BesideTemperature)
										End If
									End If


									For i3 As Integer = 0 To w.OpeningCount - 1
										Dim nyilaszaro As Opening = w(i3)
										' Each of the opening's Piece units gets its own numbered
										' row, loss and area deduction.
										For j As Integer = 1 To nyilaszaro.Piece
											sorszam += 1
											'Alaphőveszteség
											Dim hoveszteg As Double = (repl.Room.Temperature - kulsohom) * nyilaszaro.U * (nyilaszaro.Height * nyilaszaro.Width) / 1000000.0
											'Csak külső falnál
											If Not w.Inner Then
												' Outer-wall openings add 0.15 W/mK along the
												' perimeter: 1200 by 1500 mm, U 1.1, 20 °C inside
												' and -15 °C outside gives 35 * 1.1 * 1.8 = 69.3 W
												' plus 5.4 * 0.15 * 35 = 28.35 W.
												hoveszteg += (2 * nyilaszaro.Height + 2 * nyilaszaro.Width) / 1000.0 * 0.15 * (repl.Room.Temperature - kulsohom)
											End If
											'Kombinált csökkentés
											If repl.Room.SunHeatingPower Then hoveszteg -= Calculations.GetSitingSunValue(w.Siting) * (nyilaszaro.Height * nyilaszaro.Width) / 1000000.0
											nyilaszarosszeshoveszteseg += hoveszteg
											' Cells are number, type, width, height, U and loss,
											' matching the opening header printed later.
											nyilaszarosorok.Add(sorszam, New String() {sorszam.ToString, nyilaszaro.OpeningType, Math.Round(nyilaszaro.Width / 1000.0, 2).ToString, Math.Round(nyilaszaro.Height / 1000.0, 2).ToString, Math.Round(nyilaszaro.U, 2).ToString, Math.Round(hoveszteg, 2).ToString})
											' Leaves szelfelulet as the net wall area, which is
											' both shown in the wall row and used for its loss.
											szelfelulet -= nyilaszaro.Height * nyilaszaro.Width / 1000000.0
										Next
									Next
									Dim nyilaszaroalvvelithoveszteg As Double = 0
									' With FloorLevel_ set, the strip FloorLevel mm high along the
									' wall loses against a fixed 10 °C and the rest against
									' kulsohom; 500 mm on a 4000 mm wall gives a 2 m² strip.
									If w.FloorLevel_ Then
										'Részt a padlószint mínusz alatt van:
										Dim reszt_padlo_szint As Double = w.FloorLevel * w.Length / 1000000.0
										nyilaszaroalvvelithoveszteg += (repl.Room.Temperature - 10.0) * w.LaminatedU * reszt_padlo_szint
										nyilaszaroalvvelithoveszteg += (repl.Room.Temperature - kulsohom) * w.LaminatedU * (szelfelulet - reszt_padlo_szint)
									Else
										nyilaszaroalvvelithoveszteg += (repl.Room.Temperature - kulsohom) * w.LaminatedU * szelfelulet
									End If
									' teljeshoveszteg collects wall, floor and roof losses only;
									' opening losses stay in their own total.
									teljeshoveszteg += nyilaszaroalvvelithoveszteg

									table.AddRow(New String() {(i2 + 1).ToString, w.LaminatedName, FormSupport.GetValueOfDomain("siting", w.Siting, "", ""), Math.Round(w.Length / 1000.0, 2).ToString, Math.Round(szelfelulet, 2).ToString, Math.Round(w.LaminatedU, 2).ToString, Math.Round(nyilaszaroalvvelithoveszteg, 2).ToString}, Nothing, Nothing)

								Next

								' Rooms from FromWWXml get no floor or roof rows and add nothing
								' for them.
								If Not repl.Room.FromWWXml Then
									' An empty FloorTemperature falls back to the outer
									' temperature, otherwise the text is converted with CDbl.
									If repl.Room.FloorTemperature = "" Then
										kulsohom = repl.Room.OuterTemperature
									Else
										kulsohom = CDbl(repl.Room.FloorTemperature)
									End If

									' After the For loop i2 equals WallCount, so with three walls
									' the floor row is numbered 4 and the roof row 5.
									table.AddRow(New String() {(i2 + 1).ToString, repl.Room.FloorName, "", "", Math.Round(repl.Room.Area, 2).ToString, Math.Round(repl.Room.FloorU, 2).ToString, Math.Round(repl.Room.FloorU * repl.Room.Area * (repl.Room.Temperature - kulsohom), 2).ToString}, Nothing, Nothing)
									teljeshoveszteg += repl.Room.FloorU * repl.Room.Area * (repl.Room.Temperature - kulsohom)

									If repl.Room.RoofTemperature = "" Then
										kulsohom = repl.Room.OuterTemperature
									Else
										kulsohom = CDbl(repl.Room.RoofTemperature)
									End If
									table.AddRow(New String() {(i2 + 2).ToString, repl.Room.RoofName, "", "", Math.Round(repl.Room.Area, 2).ToString, Math.Round(repl.Room.RoofU, 2).ToString, Math.Round(repl.Room.RoofU * repl.Room.Area * (repl.Room.Temperature - kulsohom), 2).ToString}, Nothing, Nothing)
									teljeshoveszteg += repl.Room.RoofU * repl.Room.Area * (repl.Room.Temperature - kulsohom)

								End If
								' Bold sum of wall, floor and roof losses placed under the loss
								' column.
								table.AddBoldRow(New String() {"", "", "", "", "", "", Math.Round(teljeshoveszteg, 2).ToString}, Nothing, Nothing)

								table.AddRow(New String() {"Nyílászárók".ToUpper & ":"}, Nothing, Nothing)
								table.AddRow(New String() {"Sorszám:".Replace(":", ""), "Név:".Replace(":", ""), "Szélesség [m]", "Magasság [m]", "U:".Replace(":", "") & " [W/m²K]", "Hőveszteség [W]"}, Nothing, Nothing)
								' Keys run without gaps from 1 to sorszam, so every lookup here
								' finds a row; a room without openings prints none.
								For i2 = 1 To sorszam
									table.AddRow(nyilaszarosorok(i2), Nothing, Nothing)
								Next

								' Bold sum of every opening piece's loss, kept apart from the
								' structure total above.
								table.AddBoldRow(New String() {"", "", "", "", "", Math.Round(nyilaszarosszeshoveszteseg, 2).ToString}, Nothing, Nothing)
								table.AddRow("Fűtőelemek".ToUpper & ":", Nothing)

								table.AddRow(New String() {"Sorszám:".Replace(":", ""), "Típus:".Replace(":", ""), "Padlófűtési kör hossza [m]", "Padlófűtési cső átmérője [mm]", "Előremenő víz hőmérséklete:".Replace(":", "") & " [°C]", "Visszatérő víz hőmérséklete:".Replace(":", "") & " [°C]", "Fűtési teljesítmény:".Replace(":", "") & " [W]"}, Nothing, Nothing)

								Dim radszallitasa2 As Double = 0
								Dim futheldarab As Integer = 0
								' futheldarab ends equal to HeaterCount, counting heaters whose
								' row failed or whose type matched neither branch.
								For i2 = 0 To repl.Room.HeaterCount - 1
									futheldarab += 1
									Dim fw As HeaterItem = repl.Room.Heaters(i2)
									' An exception here prints the heater's number and the error
									' in place of its row. The room and the rest of the schedule
									' still print.
									Try

										' Objects that are neither Radiator nor FloorHeating
										' produce no row and add no power.
										Dim w2 As Object = WrapperCache.Instance.Retrieve(repl.Doc, fw.Handle, False)
										If TypeOf (w2) Is Radiator Then
											Dim rad As Radiator = CType(w2, Radiator)
											' Radiators have no temperatures of their own.
											' Forward and return water temperatures come from
											' the project properties, converted with CDbl.
											table.AddRow(New String() {(i2 + 1).ToString, rad.TypeName, "", "", CDbl(ProjectManager.Instance.Project.GetProperty("HC_Forw")).ToString, CDbl(ProjectManager.Instance.Project.GetProperty("HC_Bacw")).ToString, Math.Round(rad.HeatingPower, 2).ToString}, Nothing, Nothing)
											radszallitasa2 += rad.HeatingPower
										ElseIf TypeOf (w2) Is FloorHeating Then
											Dim fl As FloorHeating = CType(w2, FloorHeating)
											table.AddRow(New String() {(i2 + 1).ToString, "", Math.Round(fl.PipeLength, 2).ToString, fl.Diameter, fl.SupplyTemp.ToString, fl.ReturnTemp.ToString, Math.Round(fl.HeatingPower, 2).ToString}, Nothing, Nothing)
											radszallitasa2 += fl.HeatingPower

										End If
									Catch ex As Exception
										table.AddRow((i2 + 1).ToString & ": " & ex.Message, Nothing)
									End Try
								Next
								' A sum row is added only with two or more heaters, since a single
								' heater's own row already shows the total.
								If futheldarab > 1 Then table.AddRow(New String() {"", "", "", "", "", "", Math.Round(radszallitasa2, 2).ToString}, Nothing, Nothing)

								table.BlankRow()
							Next
							table.BlankRow()
						Next
						' The form is shown inside the Using block, so the DocumentReplacer stays
						' alive until the dialog closes.
						Dim lf As New QueryListForm
						Dim title2 As String = _Project.Name & " - Helyiségek"
						lf.Initialize(table, title2, title2)
						VersionShift.ShowModal(lf, True)
					End Using
					documentBlocker.End()
				Catch ex As Exception
					' Cancel replaces End on any failure, and rethrowing lets the Finally unlock
					' the project before the message is shown.
					documentBlocker.Cancel()
					Throw
				End Try
			Finally
				_Project.Unlock()
			End Try
		Catch ex As Exception
			' Outer handler for every failure in the command, including KeyNotFound and CDbl
			' errors from room data.
			ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
		End Try
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
	End Sub

	''' <summary>
	''' Property listing of every room, grouped by floor, read through reflection from each room
	''' object's attributed properties.
	''' </summary>
	<Autodesk.AutoCAD.Runtime.CommandMethod("HCAD_ROOMFULLSCHEDULE", CommandFlags.Session)> _
	Public Sub ROOMFULLSCHEDULE()
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		Try
			If Not ProjectManager.Instance.CheckProject Then Exit Sub
			Dim _Project As Project = ProjectManager.Instance.Project
			_Project.Lock()
			Try
				Dim documentBlocker As New ProjectManager.LevelSheets(_Project)
				documentBlocker.Start()
				Try
					Using dr As New DocumentReplacer(_Project, documentBlocker, False)
						Dim table As New QueryTable
						table.Titles = New List(Of TitleElement)
						' Two columns: the property's display name and its value.
						Dim title As New TitleElement("Tulajdonság", 250.0)
						table.Titles.Add(title)
						title = New TitleElement("Érték", 400.0)
						table.Titles.Add(title)
						table.BlankRow()
						table.AddRow(New String() {"Ügyfél neve: ", _Project.GetPropertyStr("ClientName")}, Nothing, Nothing)
						table.AddRow(New String() {"Ügyfél címe: ", ProjectManUserControl.GetAddress("Client", _Project)}, Nothing, Nothing)
						table.BlankRow()
						table.AddRow(New String() {"Magasság: ", _Project.GetPropertyStr("Elevation")}, Nothing, Nothing)
						table.AddRow(New String() {"Külső téli méretezési hőmérséklet (°C)", _Project.GetPropertyStr("WinterTemperature")}, Nothing, Nothing)

						Dim num11 As Double = 0
						Dim fdic As New Dictionary(Of String, String)
						Dim floord As New Dictionary(Of String, List(Of RoomReplacer))
						fdic.Clear()
						For i3 = 0 To _Project.Floors.Count - 1
							Dim f As Project.Floor = _Project.Floors(i3)
							fdic(f.Handle) = f.Name
							floord(f.Name) = New List(Of RoomReplacer)
						Next
						For Each dic2 As Dictionary(Of Handle, RoomReplacer) In dr.Rooms.Values

							For Each rp2 As RoomReplacer In dic2.Values
								'LÉTEZŐ HELYISÉG hözzáfűzése:
								floord.Item(fdic(rp2.FloorHandle)).Add(rp2)
								' Finds HeatingPower by reflection; Option Compare Text matches
								' any property of that name regardless of case, and each match
								' adds to num11.
								Dim proptype As System.Reflection.PropertyInfo() = rp2.Room.GetType.GetProperties()
								For Each prop As System.Reflection.PropertyInfo In proptype

									If prop.Name.ToString = "HeatingPower" Then
										num11 += Convert.ToDouble(prop.GetValue(rp2.Room, Nothing))
									End If
								Next
							Next
						Next
						' Printed unrounded, unlike the other reports' two-place totals.
						table.AddRow(New String() {"Összes hőszükséglet: (W)", num11.ToString}, Nothing, Nothing)

						table.BlankRow()
						table.BlankRow()
						For Each it As String In floord.Keys
							table.AddBoldRow(New String() {it}, Nothing, Nothing)
							table.BlankRow()
							table.BlankRow()

							Dim RadiatorDict As New SortedDictionary(Of String, RoomReplacer)
							' Same duplicate-key retry as the data list, so rooms sharing number
							' and name are all kept with numeric suffixes.
							For Each rep As RoomReplacer In floord.Item(it)
								Dim i As Integer = 1
								Dim hst As String
								Do While i > 0
									Try
										hst = ""
										If i > 1 Then hst = i.ToString
										RadiatorDict.Add(rep.Room.RoomNumber & rep.Room.RoomName & hst, rep)
										i = 0
									Catch caex As System.Exception
										i += 1
									End Try
								Loop

							Next
							For Each itempair As KeyValuePair(Of String, RoomReplacer) In RadiatorDict
								Dim rep As RoomReplacer = itempair.Value

								' Per-room buckets for the three shown categories; properties of
								' any other category are left out.
								Dim dic As New Dictionary(Of String, List(Of System.Reflection.PropertyInfo))
								Dim proptype As System.Reflection.PropertyInfo() = rep.Room.GetType.GetProperties()
								dic.Add("Helyiség", New List(Of System.Reflection.PropertyInfo))
								dic.Add("Fizikai", New List(Of System.Reflection.PropertyInfo))
								dic.Add("Megjegyzések", New List(Of System.Reflection.PropertyInfo))

								For Each prop As System.Reflection.PropertyInfo In proptype
									Try
										' Only the first custom attribute is read; a property with
										' none, or whose first is not a WrapperPropertyAttribute,
										' throws and is skipped by the empty catch.
										Dim cvt As Objects.WrapperPropertyAttribute = prop.GetCustomAttributes(False).GetValue(0)
										If cvt.Category = "Megjegyzések" OrElse cvt.Category = "Fizikai" OrElse cvt.Category = "Helyiség" Then
											dic.Item(cvt.Category).Add(prop)
										End If
									Catch ex As System.Exception

									End Try
								Next

								' Each category's properties print as name-value rows, followed by
								' a blank row, even for an empty category.
								For Each colitems As List(Of System.Reflection.PropertyInfo) In dic.Values
									For Each prop As System.Reflection.PropertyInfo In colitems
										Try
											Dim propatr As Objects.WrapperPropertyAttribute = prop.GetCustomAttributes(False).GetValue(0)
											' Built before the type check, so a property whose
											' value is Nothing throws on ToString and is skipped
											' entirely.
											Dim str As String() = New String() {propatr.Name.ToString, prop.GetValue(rep.Room, Nothing).ToString}
											If propatr.Category = "Megjegyzések" OrElse propatr.Category = "Fizikai" OrElse propatr.Category = "Helyiség" Then
												' String array values print their name on one row
												' and each element on its own row in the value
												' column.
												If prop.PropertyType.Name.ToString = "String[]" Then
													table.AddRow(propatr.Name.ToString, Nothing)
													For Each cell As String In CType(prop.GetValue(rep.Room, Nothing), String())
														table.AddRow(New String() {"", cell}, Nothing, Nothing)
													Next
												Else
													table.AddRow(str, Nothing, Nothing)
												End If
											End If
										Catch ex As System.Exception
										End Try
									Next
									table.BlankRow()
								Next


							Next
							table.BlankRow()
							table.BlankRow()
						Next

						Dim lf As New QueryListForm
						Dim title2 As String = _Project.Name & " - Helyiségek"
						lf.Initialize(table, title2, title2)
						VersionShift.ShowModal(lf, True)
					End Using
					documentBlocker.End()
				Catch ex As System.Exception
					documentBlocker.Cancel()
					Throw
				End Try
			Finally
				_Project.Unlock()
			End Try
		Catch ex As System.Exception
			ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
		End Try
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
	End Sub

	''' <summary>
	''' Compact room list per floor: one row per room with type, area, volume, heating power and
	''' temperature, then one text line per heater.
	''' </summary>
	<Autodesk.AutoCAD.Runtime.CommandMethod("HCAD_ROOMSCHEDULE", CommandFlags.Session)> _
	Public Sub ROOMSCHEDULE()
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		Try
			If Not ProjectManager.Instance.CheckProject Then Exit Sub
			Dim _Project As Project = ProjectManager.Instance.Project
			_Project.Lock()
			Try
				Dim documentBlocker As New ProjectManager.LevelSheets(_Project)
				documentBlocker.Start()
				Try
					Using dr As New DocumentReplacer(_Project, documentBlocker, False)
						Dim table As New QueryTable
						table.Titles = New List(Of TitleElement)
						Dim title As New TitleElement("", 150.0)
						table.Titles.Add(title)
						title = New TitleElement("", 150.0)
						table.Titles.Add(title)
						title = New TitleElement("", 100.0)
						table.Titles.Add(title)
						title = New TitleElement("", 100.0)
						table.Titles.Add(title)
						title = New TitleElement("", 100.0)
						table.Titles.Add(title)
						title = New TitleElement("", 100.0)
						table.Titles.Add(title)
						title = New TitleElement("", 150.0)
						table.Titles.Add(title)
						table.AddBoldRow(New String() {"Projekt neve: ", _Project.Name}, Nothing, Nothing)
						table.BlankRow()
						table.AddRow(New String() {"Ügyfél neve: ", _Project.GetPropertyStr("ClientName")}, Nothing, Nothing)
						table.AddRow(New String() {"Ügyfél címe: ", ProjectManUserControl.GetAddress("Client", _Project)}, Nothing, Nothing)
						table.BlankRow()
						table.AddRow(New String() {"Magasság: ", _Project.GetPropertyStr("Elevation")}, Nothing, Nothing)
						table.AddRow(New String() {"Külső téli méretezési hőmérséklet (°C)", _Project.GetPropertyStr("WinterTemperature")}, Nothing, Nothing)

						Dim num11 As Double = 0
						Dim fdic As New Dictionary(Of String, String)
						Dim floord As New Dictionary(Of String, List(Of RoomReplacer))
						fdic.Clear()
						For i3 = 0 To _Project.Floors.Count - 1
							Dim f As Project.Floor = _Project.Floors(i3)
							fdic(f.Handle) = f.Name
							floord(f.Name) = New List(Of RoomReplacer)
						Next
						For Each dic2 As Dictionary(Of Handle, RoomReplacer) In dr.Rooms.Values

							For Each rp2 As RoomReplacer In dic2.Values
								'LÉTEZŐ HELYISÉG hözzáfűzése:
								floord.Item(fdic(rp2.FloorHandle)).Add(rp2)
								Dim proptype As System.Reflection.PropertyInfo() = rp2.Room.GetType.GetProperties()
								For Each prop As System.Reflection.PropertyInfo In proptype

									If prop.Name.ToString = "HeatingPower" Then
										num11 += Convert.ToDouble(prop.GetValue(rp2.Room, Nothing))
									End If
								Next
							Next
						Next
						table.AddRow(New String() {"Összes hőszükséglet: (W)", num11.ToString}, Nothing, Nothing)

						table.BlankRow()
						table.BlankRow()
						' Column header printed once above all floors rather than per floor.
						table.AddBoldRow(New String() {"Szám", "Megnevezés", "Rendeltetés", "Terület (m²)", "Térfogat (m³)", "Hőszükséglet (W)", "Hőmérséklet (°C)"}, Nothing, Nothing)
						table.BlankRow()
						' One RoomForm instance serves only as a lookup for RoomTypeByID across
						' all rooms and is never shown.
						Dim roomform As New RoomForm
						For Each it As String In floord.Keys
							table.AddBoldRow(New String() {it}, Nothing, Nothing)
							table.BlankRow()
							table.BlankRow()

							Dim RadiatorDict As New SortedDictionary(Of String, RoomReplacer)
							For Each rep As RoomReplacer In floord.Item(it)
								Dim i As Integer = 1
								Dim hst As String
								Do While i > 0
									Try
										hst = ""
										If i > 1 Then hst = i.ToString
										RadiatorDict.Add(rep.Room.RoomNumber & rep.Room.RoomName & hst, rep)
										i = 0
									Catch caex As System.Exception
										i += 1
									End Try
								Loop

							Next
							For Each itempair As KeyValuePair(Of String, RoomReplacer) In RadiatorDict
								Dim rep As RoomReplacer = itempair.Value
								' Volume in m³ from area in m² and RoomHeight in mm.
								Dim thistg As Double = rep.Room.Area * rep.Room.RoomHeight / 1000.0

								Dim kodszam As String = ""
								' FromWWXml rooms carry their type text directly, while others
								' translate their RoomType ID through the form.
								If rep.Room.FromWWXml Then
									kodszam = rep.Room.WWRoomType
								Else
									kodszam = roomform.RoomTypeByID(rep.Room.RoomType)

								End If
								table.AddRow(New String() {rep.Room.RoomNumber, rep.Room.RoomName, kodszam, rep.Room.Area.ToString, thistg.ToString, rep.Room.HeatingPower.ToString, rep.Room.Temperature.ToString}, Nothing, Nothing)
								table.AddRow("Fűtőelemek:", Nothing)
								' Heaters print as single-cell text lines under the room row
								' instead of table columns.
								For i2 As Integer = 0 To rep.Room.HeaterCount - 1
									Dim fw As HeaterItem = rep.Room.Heaters(i2)
									Try

										Dim w2 As Object = WrapperCache.Instance.Retrieve(rep.Doc, fw.Handle, False)
										If TypeOf (w2) Is Radiator Then
											Dim rad As Radiator = CType(w2, Radiator)
											' The & operator formats HeatingPower with the current
											' culture and no rounding.
											table.AddRow(rad.TypeName & ", " & rad.HeatingPower & " W", Nothing)
										ElseIf TypeOf (w2) Is FloorHeating Then
											Dim fl As FloorHeating = CType(w2, FloorHeating)
											table.AddRow(fl.Diameter & " mm, " & fl.PipeLength & " m, " & fl.HeatingPower & " W", Nothing)

										End If
									Catch ex As Exception
										' A failing heater prints its 1-based number and the error
										' message, and the remaining heaters and rooms still
										' print.
										table.AddRow((i2 + 1).ToString & ": " & ex.Message, Nothing)

									End Try
								Next

								table.BlankRow()
							Next
							table.BlankRow()
							table.BlankRow()
						Next
						Dim lf As New QueryListForm
						Dim title2 As String = _Project.Name & " - Helyiségek"
						lf.Initialize(table, title2, title2)
						VersionShift.ShowModal(lf, True)
					End Using
					documentBlocker.End()
				Catch ex As Exception
					documentBlocker.Cancel()
					Throw
				End Try
			Finally
				_Project.Unlock()
			End Try
		Catch ex As Exception
			ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
		End Try
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
	End Sub
End Class
