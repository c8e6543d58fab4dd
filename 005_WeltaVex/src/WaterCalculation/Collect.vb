' Walks the drawing's pipe network for one chosen PipeSys, starting from its source equipment, and
' numbers every pipe, fitting and piece of equipment it passes. It fills per-branch hashtables and
' hands them to WaterCalc, SoilCalc, HeatingCalc or VacuumCalc and then to WriteDb.writeHash.
' collectItems is the entry point: it calls GetFloorInfo, then checkPublicConnection to find the
' sources, then collecting once per first element leading away from a source. Circulate runs go
' through collectCirculate and checkOneCirculate instead. The instance fields below are shared by
' these methods and keep their contents between calls on the same instance. Option Compare Text
' makes every string = and <> comparison in this file case-insensitive.
Option Compare Text

Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports WeltaVex.Objects
Imports WeltaVex.ProjectMan
Imports WeltaVex.Drawing



Namespace WaterCalculation
''' <summary>
''' The fields are instance state written by checkPublicConnection, collecting and collectItems in
''' turn, so the order collectItems calls them in matters: source lookup first, then traversal, then
''' calculation and writing.
''' </summary>
Friend Class Collect

	''' <summary>
	''' Hot-water start points added by checkPublicConnection. collecting checks membership in this
	''' list to give such start equipment the summed NFactorW of everything downstream instead of
	''' its own factor. The list is also passed to WriteDb.writeHash.
	''' </summary>
	Dim hotpubconns As New ArrayList

	''' <summary>
	''' x is the 3D length of the line and y its height difference, so Asin(y / x) is the pipe's
	''' inclination from the horizontal plane. Example: (0,0,0) to (3,0,4) gives x = 5, y = 4 and
	''' Asin(0.8) ≈ 53.1°, which is not below 45°, so the result is 0. A drop that rounds to 0
	''' returns 1 before the division, which also covers a zero-length line. Math.Round uses
	''' banker's rounding, so any drop up to 0.5 counts as horizontal.
	''' </summary>
	Public Shared Function PipeIsHorizontal(ByVal line As Line, Optional ByVal borderangle As Double = 45) As Integer
		Dim y As Double
		Dim x As Double
		x = line.StartPoint.DistanceTo(line.EndPoint)
		y = Math.Abs(line.StartPoint.Z - line.EndPoint.Z)
		If Math.Round(y) = 0 Then Return 1
		If Math.Asin(y / x) < Math.PI * borderangle / 180 Then
			Return 1
		Else
			Return 0
		End If
	End Function

	''' <summary>
	''' What PipeIsHorizontal returns.
	''' </summary>
	Public Enum LineOrientation
		Vertical = 0
		Horizontal = 1
	End Enum

	''' <summary>
	''' Radiators and floor heating manifolds for the current branch. checkPublicConnection seeds it
	''' from doc.RadiatorList, collecting appends what it reaches, and collectItems passes it to
	''' RecalculateRadiatorPowers and writeHash before clearing it for the next branch.
	''' </summary>
	Private radiatorlist As New List(Of PipeSystemReplacer)

	''' <summary>
	''' Maps a floor handle to the floor's index in prj.Floors. A handle that is not present makes
	''' the dictionary lookups in collectItems and collecting throw KeyNotFoundException.
	''' </summary>
	Private _floor_handles As New Dictionary(Of String, Integer)
	''' <summary>
	''' Cumulative heights: entry i is the sum of the heights of floors 0 to i. Example: floors of
	''' 3.0 and 2.8 give [3.0, 5.8].
	''' </summary>
	Private _floor_heights As New List(Of Double)

	''' <summary>
	''' Rebuilds both floor lookups from scratch on every collectItems call, so data left from an
	''' earlier project does not survive.
	''' </summary>
	Private Sub GetFloorInfo(ByVal p_project As ProjectMan.Project)
		_floor_handles.Clear()
		_floor_heights.Clear()

		Dim current_floor_height As Double = 0.0
		For i As Integer = 0 To p_project.Floors.Count - 1
			Dim floor As ProjectMan.Project.Floor = p_project.Floors(i)
			_floor_handles(floor.Handle) = i
			current_floor_height += floor.Height
			_floor_heights.Add(current_floor_height)
		Next
	End Sub




	''' <summary>
	''' Rain-drain selection state. selectedraindrainitem is the element the user picked when
	''' several rain networks exist. collecting sets foundraindrainitem once its walk meets that
	''' element's handle. firstfoundraindrainitem marks that the first network containing it has
	''' already been kept.
	''' </summary>
	Private selectedraindrainitem As Wrapper = Nothing
	Private foundraindrainitem As Boolean = False
	Private firstfoundraindrainitem As Boolean = False

	''' <summary>
	''' Entry point. pccount counts the first elements found leading away from sources, and actualpc
	''' counts the branches processed. retval and docnames are passed through to writeHash, and the
	''' volthiba arguments go to the calculation classes. mode only reaches VacuumCalcMain. Returns
	''' False on any reported error. Returns True on success, and also when the rain-drain selection
	''' is cancelled or invalid.
	''' </summary>
	Public Function collectItems(ByVal prj As ProjectMan.Project, ByVal doc As DocumentReplacer, ByVal system As PipeSys, ByRef pccount As Integer, ByRef retval As Integer, ByRef actualpc As Integer, ByRef docnames As String, ByRef volthiba As Integer, ByRef volthiba_nemleallas As Integer, ByRef docnames_nemleallas As String, Optional ByVal mode As Integer = 0) As Boolean
		Dim i As Integer

		'új táblázathoz
		Dim uj_fittingTbl As System.Collections.Hashtable
		Dim uj_fittingList As List(Of PipeSystemReplacer)
		Dim uj_eqfittingList As List(Of PipeSystemReplacer)
		Dim uj_equipmentTbl As System.Collections.Hashtable

		Dim uj_hash_projectdata As System.Collections.Hashtable

		' Must run before any branch is processed, because both the loop below and collecting look
		' up floor heights by handle.
		GetFloorInfo(prj)

		Cursor.Current = Cursors.WaitCursor

		' Circulate runs never reach the dictionaries below. collectCirculate starts from the Hot
		' sources and follows its own traversal.
		If system = PipeSys.Circulate Then
			Return collectCirculate(doc, pccount, retval, actualpc, docnames)
		End If

		' Each dictionary is keyed by the first element of a branch, normally the first pipe after
		' a source. hash_ppsr holds the element directly before it (the source or a fitting in
		' between), conn_ppsr the source itself, hash_pressure the starting pressure and hash_syst
		' the system used for that branch. Dictionary.Add throws ArgumentException if the same
		' element is registered as a branch start twice.
		Dim hash_ppsr As Dictionary(Of PipeSystemReplacer, PipeSystemReplacer)
		Dim conn_ppsr As Dictionary(Of PipeSystemReplacer, PipeSystemReplacer)
		Dim hash_pressure As Dictionary(Of PipeSystemReplacer, Double)

		Dim hash_syst As Dictionary(Of PipeSystemReplacer, PipeSys)
		Dim pcpsr As PipeSystemReplacer
		Dim pcs As PipeSystemReplacer()
		Dim pcconn As WeltaVex.Objects.PublicConnection
		Dim pc_eq_conn As WeltaVex.Objects.EquipmentConnection
		Dim pc_furn_conn As WeltaVex.Objects.EquipmentConnection
		Dim actualprevie As PrevStackItem
		Dim uj_stackitems As Stack
		Dim uj_actualpsr As PipeSystemReplacer
		Dim uj_po As PrevStackItem
		Dim pcanyag_szivattyu As Integer
		Dim newsecPipe As PrevStackItem
		Dim connectpsr As ConnectionReplacer
		Dim pressure As Double

		' The sources list decides everything that follows. An empty list stops the run with a
		' message worded for Hot, HS or any other system.
		pcs = checkPublicConnection(doc, system)
		If pcs.Length = 0 Then
			If system = PipeSys.HS Then
				MessageBox.Show("HIBA! Nincs fűtési kezdőpont (kazán)!", "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
			ElseIf system = PipeSys.Hot Then
				MessageBox.Show("HIBA! Nincs melegvizes kezdőpont (közműcsatlakozás vagy vízmelegítő)!", "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Else
				MessageBox.Show("HIBA! Nincs Közműcsatlakozás!", "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
			End If
			Return False
		End If


		'esővizes rendszernél választani kell, hogy melyik esővizes hálózat legyen kiszámítva, ha több esővizes hálózat van rajzon
		If system = PipeSys.RainDrain Then
			' With only one rain source there is nothing to choose, and selectedraindrainitem is
			' left as it was.
			If pcs.Length > 1 Then
				'Select Dobozból megkérem a felhasználótól, hogy válassz eg esővizes hálózatot, amit majd kiszámolunk

				Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
				Dim selopt As New PromptEntityOptions("Kérem, válasszon egy esővizes hálózatot a hálózat bármely elemére kattintva!")
				Dim selres As PromptEntityResult = ed.GetEntity(selopt)

				Select Case selres.Status
					Case PromptStatus.OK
						selectedraindrainitem = WrapperCache.Instance.Retrieve(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument, selres.ObjectId, False)

						' The pick counts as a rain element only when the pipe, fitting or public
						' connection has System 8, or, for other equipment, when any of its
						' connections has System 8.
						Dim is_raindrain_selected As Boolean = False
						If Not selectedraindrainitem Is Nothing Then
							If TypeOf (selectedraindrainitem) Is Pipe Then
								If CType(selectedraindrainitem, Pipe).System = 8 Then
									is_raindrain_selected = True
								End If
							ElseIf TypeOf (selectedraindrainitem) Is Fitting Then
								If CType(selectedraindrainitem, Fitting).System = 8 Then
									is_raindrain_selected = True
								End If
							ElseIf TypeOf (selectedraindrainitem) Is Equipment Then
								If TypeOf (selectedraindrainitem) Is PublicConnection Then
									If CType(selectedraindrainitem, PublicConnection).System = 8 Then
										is_raindrain_selected = True
									End If
								Else
									For i = 0 To CType(selectedraindrainitem, PipeSystem).ConnectionCount - 1
										If CType(CType(selectedraindrainitem, PipeSystem).Connection(i), EquipmentConnection).System = 8 Then
											is_raindrain_selected = True
										End If
									Next
								End If
							End If

							If Not is_raindrain_selected Then
								ed.WriteMessage(vbNewLine & "A kiválasztott elem nem esővizes hálózat része!")
							End If
						Else
							ed.WriteMessage(vbNewLine & "Nincs kiválasztott esővizes elem!")
						End If

						' Cancelling the prompt or picking an unsuitable element ends the run with
						' True, so nothing is calculated or written.
						If Not is_raindrain_selected Then
							Return True
						End If

					Case Else
						Return True
				End Select
			End If
		End If


		hash_ppsr = New Dictionary(Of PipeSystemReplacer, PipeSystemReplacer)
		conn_ppsr = New Dictionary(Of PipeSystemReplacer, PipeSystemReplacer)

		hash_pressure = New Dictionary(Of PipeSystemReplacer, Double)
		hash_syst = New Dictionary(Of PipeSystemReplacer, PipeSys)

		' Sources fall into three kinds: public connections, furnaces, and other equipment
		' (hot-water start points, roof drains and the like). Each kind registers its branch
		' starts differently.
		For Each pcpsr In pcs
			' Reset for each furnace so the pairing check below compares only that furnace's own
			' two connections.
			pcanyag_szivattyu = 0

			For Each connectpsr In pcpsr.Connections
				' For a public connection, each connection of the requested system must be
				' connected. Its neighbour becomes a branch start. The pressure is stored
				' multiplied by 100000 and divided again when rainTable.p_working is set, so a
				' Pressure of 3 gives p_working 3.
				If TypeOf pcpsr.PipeSystem Is PublicConnection Then
					If TypeOf connectpsr.Connection Is EquipmentConnection Then
						If CType(connectpsr.Connection, EquipmentConnection).System = CType(system, Integer) Then
							If connectpsr.Connection.Connected.Value = 0 Then
								doc.showError(pcpsr, "Nincs csatlakoztatva egy objektum!")
								Return False
							Else
								pccount = pccount + 1
								hash_ppsr.Add(connectpsr.Connected, pcpsr)
								conn_ppsr.Add(connectpsr.Connected, pcpsr)
								pcconn = CType(pcpsr.PipeSystem, PublicConnection)
								hash_pressure.Add(connectpsr.Connected, pcconn.Pressure * 100000)
								hash_syst.Add(connectpsr.Connected, system)
							End If
						End If
					End If
				ElseIf TypeOf pcpsr.PipeSystem Is Furnace Then
					' A furnace needs exactly two connections. The count check sits inside the
					' per-connection loop, so it is repeated but always gives the same answer.
					If pcpsr.Connections.Count <> 2 Then
						MessageBox.Show("Hiba! Nem megfelelő kazán kapcsolatok!", "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
						doc.sendError(pcpsr, "Hiba! Nem megfelelő kazán kapcsolatok!")
						Return False
					End If

					If TypeOf connectpsr.Connection Is EquipmentConnection Then
						pc_furn_conn = CType(connectpsr.Connection, EquipmentConnection)
						' Both furnace connections must carry System 2 or 3, and together they
						' must form the pair 2 and 3 in either order. The first value seen is kept
						' in pcanyag_szivattyu to check the second.
						If pc_furn_conn.System <> 2 AndAlso pc_furn_conn.System <> 3 Then
							MessageBox.Show("Hiba! Nem megfelelő kazán kapcsolatok!", "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
							doc.sendError(pcpsr, "Hiba! Nem megfelelő kazán kapcsolatok!")
							Return False
						End If
						If pcanyag_szivattyu = 0 Then
							pcanyag_szivattyu = pc_furn_conn.System
						ElseIf (pcanyag_szivattyu = 2 AndAlso pc_furn_conn.System <> 3) OrElse (pcanyag_szivattyu = 3 AndAlso pc_furn_conn.System <> 2) Then
							MessageBox.Show("Hiba! Nem megfelelő kazán kapcsolatok!", "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
							doc.sendError(pcpsr, "Hiba! Nem megfelelő kazán kapcsolatok!")
							Return False
						End If
						If connectpsr.Connection.Connected.Value = 0 Then
							doc.showError(pcpsr, "Nincs csatlakoztatva egy objektum!")
							Return False
						Else
							pc_eq_conn = CType(connectpsr.Connection, EquipmentConnection)
							pressure = pc_eq_conn.Pressure
							' If the furnace touches a WaterPipe directly, that pipe is the branch
							' start. Otherwise a depth-first walk through fittings finds every
							' WaterPipe behind them. hash_syst receives the connection's own
							' System (2 or 3), not the requested system.
							If (TypeOf connectpsr.Connected.PipeSystem Is WaterPipe) Then
								pccount = pccount + 1
								hash_ppsr.Add(connectpsr.Connected, pcpsr)
								conn_ppsr.Add(connectpsr.Connected, pcpsr)
								hash_pressure.Add(connectpsr.Connected, pressure)
								hash_syst.Add(connectpsr.Connected, pc_eq_conn.System)
							Else
								uj_stackitems = New Stack
								actualprevie = New PrevStackItem
								actualprevie.PipeSystemReplacer = connectpsr.Connected
								actualprevie.Prev = pcpsr
								uj_stackitems.Push(actualprevie)
								Do While uj_stackitems.Count > 0
									uj_po = CType(uj_stackitems.Pop, PrevStackItem)
									uj_actualpsr = uj_po.PipeSystemReplacer
									' Each WaterPipe found ends the walk along that path and
									' becomes a branch start whose predecessor is the fitting it
									' was reached from. Elements that are neither pipes nor
									' fittings are dropped without being expanded.
									If (TypeOf uj_actualpsr.PipeSystem Is WaterPipe) Then
										pccount = pccount + 1
										hash_ppsr.Add(uj_actualpsr, uj_po.Prev)
										conn_ppsr.Add(uj_actualpsr, pcpsr)
										hash_pressure.Add(uj_actualpsr, pressure)
										hash_syst.Add(uj_actualpsr, pc_eq_conn.System)
									ElseIf (TypeOf uj_actualpsr.PipeSystem Is Fitting) Then
										For Each connectpsr2 As ConnectionReplacer In uj_actualpsr.Connections
											If connectpsr2.Connection.Connected.Value = 0 Then 'no conn
												doc.showError(uj_actualpsr, "Nincs csatlakoztatva egy objektum!")
												Return False
											End If
											' Skipping the connection back to the element just
											' left keeps the walk moving away from the furnace.
											If connectpsr2.Connected Is uj_po.Prev Then
												Continue For
											Else
												newsecPipe = New PrevStackItem
												newsecPipe.PipeSystemReplacer = connectpsr2.Connected
												newsecPipe.Prev = uj_actualpsr
												uj_stackitems.Push(newsecPipe)
											End If
										Next
									End If
								Loop
							End If
						End If
					End If
				Else
					' For other equipment only connections that match the requested system and are
					' flagged IsPublicConnection start branches. The connection's own Pressure is
					' later subtracted from the base pressure.
					If TypeOf connectpsr.Connection Is EquipmentConnection Then
						pc_eq_conn = CType(connectpsr.Connection, EquipmentConnection)
						If pc_eq_conn.System = CType(system, Integer) Then
							If pc_eq_conn.IsPublicConnection Then
								pressure = pc_eq_conn.Pressure
								If connectpsr.Connection.Connected.Value = 0 Then 'no conn
									doc.showError(pcpsr, "Nincs csatlakoztatva egy objektum!")
									Return False
								Else
									If TypeOf connectpsr.Connected.PipeSystem Is Pipe Then
										pccount = pccount + 1
										' Outside RainDrain, PressureBaseConnection must point at
										' another connection of the same equipment; -1 is
										' rejected.
										If system <> PipeSys.RainDrain AndAlso pc_eq_conn.PressureBaseConnection = -1 Then
											MessageBox.Show("HIBA! Nem megfelelő a melegvíz kezdőberendezése!", "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
											doc.sendError(pcpsr, "HIBA! Nem megfelelő a melegvíz kezdőberendezése!")
											Return False
										End If

										hash_ppsr.Add(connectpsr.Connected, pcpsr)
										conn_ppsr.Add(connectpsr.Connected, pcpsr)
										hash_syst.Add(connectpsr.Connected, system)

										If system <> PipeSys.RainDrain Then
											' The starting pressure is the base connection's
											' Pressure minus this connection's Pressure. Example:
											' base 400000 and own 150000 store 250000, so
											' p_working becomes 2.5. A base Pressure of 0 is
											' rejected with a message asking for the cold-water
											' calculation to be run first. RainDrain branches
											' start at 0.
											pc_eq_conn = pcpsr.Connections(pc_eq_conn.PressureBaseConnection).Connection
											If pc_eq_conn.Pressure = 0 Then
												MessageBox.Show("HIBA! Először a hidegvíz számítást kell futtatni!", "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
												Return False
											Else
												hash_pressure.Add(connectpsr.Connected, CType(pc_eq_conn.Pressure - pressure, Double))
											End If
										Else
											hash_pressure.Add(connectpsr.Connected, 0.0)
										End If
									Else
										uj_stackitems = New Stack
										actualprevie = New PrevStackItem
										actualprevie.PipeSystemReplacer = connectpsr.Connected
										actualprevie.Prev = pcpsr
										uj_stackitems.Push(actualprevie)
										Do While uj_stackitems.Count > 0
											uj_po = CType(uj_stackitems.Pop, PrevStackItem)
											uj_actualpsr = uj_po.PipeSystemReplacer

											' Same fitting walk as for furnaces, but it stops at
											' any Pipe rather than only WaterPipe.
											If TypeOf uj_actualpsr.PipeSystem Is Pipe Then
												pccount = pccount + 1
												If system <> PipeSys.RainDrain AndAlso pc_eq_conn.PressureBaseConnection = -1 Then
													MessageBox.Show("HIBA! Nem megfelelő a melegvíz kezdőberendezése!", "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
													doc.sendError(pcpsr, "HIBA! Nem megfelelő a melegvíz kezdőberendezése!")
													Return False
												End If

												hash_ppsr.Add(uj_actualpsr, uj_po.Prev)
												conn_ppsr.Add(uj_actualpsr, pcpsr)
												hash_syst.Add(uj_actualpsr, system)

												If system <> PipeSys.RainDrain Then
													' The base connection is read into pc_furn_conn, not
													' pc_eq_conn. That way pc_eq_conn still holds the
													' source's own connection when the walk reaches
													' another pipe and repeats the
													' PressureBaseConnection check.
													pc_furn_conn = pcpsr.Connections(pc_eq_conn.PressureBaseConnection).Connection
													If pc_furn_conn.Pressure = 0 Then
														MessageBox.Show("HIBA! Először a hidegvíz számítást kell futtatni!", "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
														Return False
													Else
														hash_pressure.Add(uj_actualpsr, CType(pc_furn_conn.Pressure - pressure, Double))
													End If
												Else
													hash_pressure.Add(uj_actualpsr, 0.0)
												End If
											ElseIf TypeOf uj_actualpsr.PipeSystem Is Fitting Then
												For Each connectpsr2 As ConnectionReplacer In uj_actualpsr.Connections
													If connectpsr2.Connection.Connected.Value = 0 Then 'no conn
														doc.showError(uj_actualpsr, "Nincs csatlakoztatva egy objektum!")
														Return False
													End If

													If connectpsr2.Connected Is uj_po.Prev Then
														Continue For
													Else
														newsecPipe = New PrevStackItem
														newsecPipe.PipeSystemReplacer = connectpsr2.Connected
														newsecPipe.Prev = uj_actualpsr
														uj_stackitems.Push(newsecPipe)
													End If
												Next
											End If
										Loop
									End If
								End If
							End If
						End If
					End If
				End If
			Next
		Next

		' These counters start at 0 and are not reset between branches, so numbering continues
		' across every branch of one run. collecting receives them ByRef. VB is case-insensitive,
		' so pipenumber and pipeNumber inside collecting are the same variable.
		Dim uj_psr As PipeSystemReplacer
		Dim fittingnumber As Integer
		Dim equipmentnumber As Integer
		Dim pipenumber As Integer
		Dim floor_height As Double

		For Each uj_psr In conn_ppsr.Keys
			actualpc += 1
			' Cumulative height of the floor the branch start lies on. collecting subtracts it
			' from each pipe's floor height, so a start on floor 0 (3.0) and a pipe on floor 1
			' (5.8) give 2.8.
			floor_height = _floor_heights(_floor_handles(uj_psr.FloorHandle))

			' Fresh tables for every branch, so each calculation sees only the elements of its own
			' branch.
			uj_hash_projectdata = New Hashtable
			uj_fittingList = New List(Of PipeSystemReplacer)
			uj_eqfittingList = New List(Of PipeSystemReplacer)
			uj_fittingTbl = New Hashtable
			uj_equipmentTbl = New Hashtable

			' When a fitting sits between the source and the first pipe, that fitting is numbered
			' first. It enters the fitting table with no preceding pipe and a zero k-factor.
			If TypeOf (hash_ppsr(uj_psr).PipeSystem) Is Fitting Then
				fittingnumber = fittingnumber + 1
				Dim pc_fitting As Fitting = CType((hash_ppsr(uj_psr).PipeSystem), Fitting)
				pc_fitting.SetNumber(fittingnumber)
				hash_ppsr(uj_psr).store()
				uj_fittingList.Add(hash_ppsr(uj_psr))

				Select Case system
					Case PipeSys.Cold, PipeSys.Hot, PipeSys.HS, PipeSys.HR, PipeSys.RainDrain
						Dim rabfitt As New FittingTable
						rabfitt.prepipeid = 0
						rabfitt.kfactor = 0
						rabfitt.family = pc_fitting.Family
						rabfitt.id = pc_fitting.TypeId & " - " & pc_fitting.NameOfType
						rabfitt.number = fittingnumber
						uj_fittingTbl.Add(fittingnumber, rabfitt)
				End Select
			End If

			' For HS and HR, the radiators gathered by the previous pass are recalculated before
			' the list is emptied. On the first branch these come from doc.RadiatorList. After
			' that they come from the previous collecting call.
			Select Case system
				Case PipeSys.HS, PipeSys.HR
					Radiator.RecalculateRadiatorPowers(radiatorlist)
			End Select
			radiatorlist.Clear()


			' collecting returns False after it has already shown or sent its own error, so the
			' run simply stops.
			Dim founddrtable2 As Boolean = collecting(doc, uj_psr, hash_ppsr(uj_psr), uj_hash_projectdata, uj_fittingTbl, uj_fittingList, uj_eqfittingList, uj_equipmentTbl, hash_syst(uj_psr), pipenumber, fittingnumber, equipmentnumber, floor_height)

			If founddrtable2 = False Then
				Return False
			End If

			'esővízgyűjtő összekötött rendszerénél ha nem a a kiválasztottat tesszük hozzá, akkor törölni kell az eddigieket!
			If system = PipeSys.RainDrain Then
				If pcs.Length > 1 Then
					'ha nem a kiválasztott esővíz a gyűjtőrendszer, vagy ha az, és most az első gyüjtőrendszert vizsgáljuk, akkor törölni kell a korábbi hash tábla elemeit!
					If Not foundraindrainitem OrElse firstfoundraindrainitem Then
						'nem ezt tesszük hozzá, ezért törölni kell a már hozzáadott elemeket

						uj_hash_projectdata.Clear()
					End If

					If foundraindrainitem Then
						pccount = 1
						firstfoundraindrainitem = True
					End If
				End If
			End If


			' Passed empty. Any old pressures the calculators need are supplied by them.
			Dim hash_oldpressures As New Hashtable()

			Dim rainTable As New ProjectTable


			Dim pubConn As PipeSystemReplacer = conn_ppsr(uj_psr)
			rainTable.otherpressures = 0.5
			' Converts the stored starting pressure back by dividing by 100000.
			rainTable.p_working = hash_pressure(uj_psr) / 100000
			' Branches that collected no pipes, including rain networks emptied above, are neither
			' calculated nor written.
			If uj_hash_projectdata.Count > 0 Then
				Dim wp_er As String = "" : Dim errnum As Integer = 1 : Dim ret2 As Object = Nothing

				Select Case system
					Case PipeSys.Cold
						Dim cold As New WaterCalc
						errnum = cold.WaterCalcMain(True, wp_er, hash_oldpressures, uj_hash_projectdata, uj_fittingTbl, uj_equipmentTbl, rainTable, doc, volthiba_nemleallas, docnames_nemleallas)
					Case PipeSys.Hot
						Dim hot As New WaterCalc
						errnum = hot.WaterCalcMain(False, wp_er, hash_oldpressures, uj_hash_projectdata, uj_fittingTbl, uj_equipmentTbl, rainTable, doc, volthiba_nemleallas, docnames_nemleallas)
					Case PipeSys.Soil
						Dim soil As New SoilCalc
						errnum = soil.SoilCalcMain(wp_er, uj_hash_projectdata, uj_equipmentTbl, doc, volthiba_nemleallas, docnames_nemleallas)

					Case PipeSys.HS, PipeSys.HR
						Dim heat As New HeatingCalc
						errnum = heat.HeatingCalcMain(True, wp_er, hash_oldpressures, uj_hash_projectdata, uj_fittingTbl, uj_equipmentTbl, rainTable, actualpc, doc, volthiba)

					Case PipeSys.RainDrain
						Dim vacuum As New VacuumCalc

						Dim roof_drain_v_flow_limit As Double = 0.0
						Dim my_pc_ppsr_top_height As Double = 0.0
						Dim my_pc_ppsr_height As Double = 0.0
						Dim my_pc_ppsr_depth As Integer = 0

						' A RoofDrainPC source supplies its velocity limit, top Z, height and a
						' depth of 1, or 2 when MainTypeId matches the second type name
						' (case-insensitively). Any other rain source only supplies its Z
						' position, and the rest stay 0.
						If TypeOf (pubConn.PipeSystem) Is WeltaVex.Objects.RoofDrainPC Then

							Dim my_pc_ppsr As WeltaVex.Objects.RoofDrainPC = CType(pubConn.PipeSystem, WeltaVex.Objects.RoofDrainPC)

							If Not my_pc_ppsr Is Nothing Then
								roof_drain_v_flow_limit = my_pc_ppsr.MaxVelocity
								my_pc_ppsr_top_height = my_pc_ppsr.Position.Z
								my_pc_ppsr_height = my_pc_ppsr.Height
								my_pc_ppsr_depth = 1

								If my_pc_ppsr.MainTypeId = "RoofDrainPC_szennyviz" Then
									my_pc_ppsr_depth = 2
								End If
							End If
						Else
							Dim my_pc_ppsr As WeltaVex.Objects.Equipment = CType(pubConn.PipeSystem, WeltaVex.Objects.Equipment)

							If Not my_pc_ppsr Is Nothing Then
								my_pc_ppsr_top_height = my_pc_ppsr.Position.Z
							End If
						End If

						errnum = vacuum.VacuumCalcMain(wp_er, hash_oldpressures, uj_hash_projectdata, uj_fittingTbl, uj_equipmentTbl, rainTable, doc, mode, volthiba_nemleallas, docnames_nemleallas, roof_drain_v_flow_limit, my_pc_ppsr_top_height, my_pc_ppsr_height, my_pc_ppsr_depth)

				End Select

				' errnum 1 means success. Any other result stops the run only for the two listed
				' messages or for RainDrain. Other systems fall through and still write their
				' results.
				If errnum <> 1 Then

					If wp_er = "A felhasználó által megszakítva" Or wp_er = "Adatbázis hiba" Then
						MessageBox.Show(wp_er, "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
						Return False
					End If
					If system = PipeSys.RainDrain Then
						MessageBox.Show(wp_er, "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
						Return False
					End If
				End If

				' Writing is skipped only when the calculator returns that one marker string in
				' wp_er. The source from conn_ppsr is passed along with the tables.
				If wp_er <> "malvin_node_kurvinyek" Then WriteDb.writeHash(doc, uj_hash_projectdata, uj_fittingTbl, uj_fittingList, uj_eqfittingList, hash_syst(uj_psr), retval, hotpubconns, rainTable.p_working, uj_equipmentTbl, Me.radiatorlist, docnames, conn_ppsr(uj_psr), Nothing)
			End If
		Next

		Cursor.Current = Cursors.Default

		Return True
	End Function

	''' <summary>
	''' Returns the sources for one system. A public connection is included once if any of its
	''' equipment connections has that System. Furnaces are added for HS and roof-drain public
	''' connections for RainDrain, without a duplicate check. As side effects, every call appends
	''' doc.RadiatorList to radiatorlist and the hot-water start points to hotpubconns. Those start
	''' points join the result only for Hot.
	''' </summary>
	Private Function checkPublicConnection(ByVal doc As DocumentReplacer, ByVal system As PipeSys) As PipeSystemReplacer()
		Dim retarr As New List(Of PipeSystemReplacer)
		Dim pubConn As PipeSystemReplacer
		Dim connectpsr As ConnectionReplacer
		Dim pcconn As EquipmentConnection
		For Each pubConn In doc.PublicConnections
			For Each connectpsr In pubConn.Connections
				If TypeOf connectpsr.Connection Is EquipmentConnection Then
					pcconn = CType(connectpsr.Connection, EquipmentConnection)
					If pcconn.System = system Then
						If Not retarr.Contains(pubConn) Then
							retarr.Add(pubConn)
						End If
					End If
				End If
			Next
		Next

		Dim rPsr, poi, uhwspsr As PipeSystemReplacer
		For Each rPsr In doc.RadiatorList
			radiatorlist.Add(rPsr)
		Next

		If system = PipeSys.HS Then
			For Each poi In doc.FurnaceList
				retarr.Add(poi)
			Next
		ElseIf system = PipeSys.RainDrain Then
			For Each poi In doc.RoofDrainPublicConnections
				retarr.Add(poi)
			Next
		End If


		For Each uhwspsr In doc.HotWaterStartPointList
			hotpubconns.Add(uhwspsr)
			If system = PipeSys.Hot Then
				If Not retarr.Contains(uhwspsr) Then
					retarr.Add(uhwspsr)
				End If
			End If
		Next

		Return retarr.ToArray
	End Function

	''' <summary>
	''' Depth-first walk from firstelement that numbers elements and fills pipeTbl, fittingTbl and
	''' equipmentTbl. uj_checklist holds elements already processed and is seeded with the source,
	''' so the connection back to it is never followed. Each StackItem carries the number of the
	''' last pipe passed (0 before any), the fitting numbers passed since then, the neighbour's
	''' connection index and the outer flag. After the walk, pipe entries are linked to their
	''' successors and their isstrang flags are propagated.
	''' </summary>
	Private Function collecting(ByVal doc As DocumentReplacer, ByVal firstelement As PipeSystemReplacer, ByVal pubConn As PipeSystemReplacer, ByRef pipeTbl As System.Collections.Hashtable, ByRef fittingTbl As System.Collections.Hashtable, ByRef fittingList As List(Of PipeSystemReplacer), ByRef eqfittingList As List(Of PipeSystemReplacer), ByRef equipmentTbl As System.Collections.Hashtable, ByVal system As PipeSys, ByRef pipeNumber As Integer, ByRef fittingNumber As Integer, ByRef equipmentNumber As Integer, ByVal pcheight As Double) As Boolean
		Dim stackitems As New Stack
		Dim actualpsr As PipeSystemReplacer
		Dim actualprevie As StackItem
		Dim uj_checklist As ArrayList
		uj_checklist = New ArrayList
		actualprevie = New StackItem

		actualprevie.PipeSystemReplacer = firstelement
		actualprevie.PrevPipeNumber = 0


		If system = PipeSys.RainDrain Then
			Try
				' Handles are compared as strings. Any exception is swallowed, so a failed
				' comparison leaves foundraindrainitem unchanged.
				If pubConn.PipeSystem.Handle.Value <> 0 AndAlso Not selectedraindrainitem Is Nothing Then
					If selectedraindrainitem.Handle.Value <> 0 Then
						If pubConn.PipeSystem.Handle.ToString = selectedraindrainitem.Handle.ToString Then
							foundraindrainitem = True
						End If

					End If
				End If
			Catch ex As System.Exception
			End Try
		End If

		' beállítom a kiindulási elem 
		uj_checklist.Add(pubConn)

		' ha a tovább bejárandó all cso/fitting és a kezdeti szomszédos elem is a listában is szerepel akkor beállítom, hogy melyik ágon jött be az elem
		If TypeOf firstelement.PipeSystem Is Pipe Or (TypeOf firstelement.PipeSystem Is Fitting And firstelement.Connections.Count = 2) Then
			If uj_checklist.Contains(firstelement.Connections.Item(0).Connected) Then
				actualprevie.pcdirectionconnection = 0
			Else
				actualprevie.pcdirectionconnection = 1
			End If
		End If

		stackitems.Push(actualprevie)

		Do While stackitems.Count > 0
			actualprevie = CType(stackitems.Pop, StackItem)
			actualpsr = actualprevie.PipeSystemReplacer

			If system = PipeSys.RainDrain Then
				Try
					If actualpsr.PipeSystem.Handle.Value <> 0 AndAlso Not selectedraindrainitem Is Nothing Then
						If selectedraindrainitem.Handle.Value <> 0 Then
							If actualpsr.PipeSystem.Handle.ToString = selectedraindrainitem.Handle.ToString Then
								foundraindrainitem = True
							End If
						End If
					End If
				Catch ex As System.Exception
				End Try
			End If


			' An element is added to uj_checklist only after it is popped, but neighbours are
			' filtered only when pushed. In a tree each element is pushed once by its single
			' upstream neighbour. Reaching an element a second time therefore means the network is
			' closed, and the walk fails. The message shows the document name after its last
			' backslash, e.g. "folder\plan.dwg" becomes "plan.dwg".
			If uj_checklist.Contains(actualpsr) Then
				' HURK
				Dim wp_error As String = ""
				Dim connname2 As String = actualpsr.Doc.Name.ToString()
				If connname2.Contains("\") Then
					connname2 = connname2.Substring(connname2.LastIndexOf("\") + 1)
				End If
				wp_error = wp_error & Chr(10) & connname2
				MessageBox.Show("HIBA! Hurok!" & Chr(10) & connname2, "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
				doc.sendError(actualpsr, "HIBA! Hurok!")

				Return False
			Else
				' Every equipment gets the next equipment number and is stored. An EQFitting other
				' than a floor heating manifold is then renumbered with the fitting counter, and
				' it is this second number that ends up in the fitting table.
				If TypeOf actualpsr.PipeSystem Is Equipment Then
					Dim pc_eq As Equipment = CType(actualprevie.PipeSystemReplacer.PipeSystem, Equipment)
					equipmentnumber = equipmentnumber + 1
					pc_eq.SetNumber(equipmentnumber)
					actualpsr.store()
					eqfittingList.Add(actualpsr)

					If TypeOf actualpsr.PipeSystem Is EQFitting And Not TypeOf actualpsr.PipeSystem Is FloorHeatingManifold Then
						fittingnumber = fittingnumber + 1
						pc_eq.SetNumber(fittingnumber)

						actualpsr.store()

						Select Case system
							Case PipeSys.Cold, PipeSys.Hot, PipeSys.HS, PipeSys.HR, PipeSys.RainDrain
								Dim rabfitt As New FittingTable

								rabfitt.prepipeid = actualprevie.PrevPipeNumber
								rabfitt.kfactor = CType(pc_eq, EQFitting).KFactor
								rabfitt.family = pc_eq.Family
								rabfitt.id = pc_eq.TypeId & " - " & pc_eq.NameOfType
								rabfitt.number = fittingnumber
								rabfitt.psr = actualpsr
								rabfitt.pcdirectionconnection = actualprevie.pcdirectionconnection

								fittingTbl.Add(fittingnumber, rabfitt)

						End Select
					Else
						' Each equipment row gets uniquevalue from its type. A hot-water start
						' gets the downstream NFactorW sum, a RoofDrain its rain flow, other Cold,
						' Hot and RainDrain equipment NFactorW, and remaining systems NFactor. A
						' manifold gets SumPower and a Radiator HeatingPower.
						Select Case system
							Case PipeSys.Cold, PipeSys.Hot, PipeSys.HS, PipeSys.HR, PipeSys.Soil, PipeSys.RainDrain
								Dim raboutlet As New EquipmentTable
								raboutlet.prepipeid = actualprevie.PrevPipeNumber

								If Not TypeOf pc_eq Is Radiator Then
									If system = PipeSys.Cold Or system = PipeSys.Hot Or system = PipeSys.RainDrain Then
										If hotpubconns.Contains(actualpsr) Then ' kazán, vagy melegvíz kezdőelem
											raboutlet.uniquevalue = CType(HotSourceNFactorSum(actualpsr), Double)
										ElseIf system = PipeSys.RainDrain Then
											Dim rdpc As RoofDrain = Nothing
											rdpc = TryCast(pc_eq, RoofDrain)
											If Not rdpc Is Nothing Then

												If rdpc.RoofObject Is Nothing Then 'tetőn kívül volt
													rdpc.RainFlow = 0.0#
												Else
													' Rain flow is the roof's value divided by its real
													' drain count. Example: 30 over 2 drains gives 15,
													' which is accepted; 60 over 3 gives 20, which
													' exceeds 17.4 and stops the walk.
													rdpc.RainFlow = rdpc.RoofObject.VeloWithEmergency(rdpc.EmergencyOverFlow) / rdpc.RoofObject.RoofDrainsRealCount(rdpc.EmergencyOverFlow)
												End If

												If rdpc.RainFlow > 17.4 Then
													doc.showError(actualpsr, "Túlfolyás, maximális tárfogatáram 17.4 l/s!")
													Return False
												End If
												raboutlet.uniquevalue = rdpc.RainFlow
												actualpsr.store()
											End If
										Else
											raboutlet.uniquevalue = pc_eq.NFactorW
										End If
									Else
										raboutlet.uniquevalue = pc_eq.NFactor
									End If

									If TypeOf pc_eq Is FloorHeatingManifold Then
										Dim my_floor_m As FloorHeatingManifold = CType(pc_eq, FloorHeatingManifold)
										' A manifold with SumPower or Pressure below 0.1 triggers
										' a full FloorHeatingCalc first. A result of 0 from FHCalc
										' fails the walk.
										If my_floor_m.SumPower < 0.1 OrElse my_floor_m.Pressure < 0.1 Then
											' van olyan padlósík kollektor, amelyiknek nincs teljesítménye recumputeolva, ebben az esetben számolunk, hogy válaszoljon a powerre
											Dim fhc As New FloorHeatingCalc : Dim re, rc As Integer
											If fhc.FHCalc(doc, re, rc) = 0 Then Return False
										End If

										raboutlet.uniquevalue = my_floor_m.SumPower
										radiatorlist.Add(actualpsr)
									End If
								Else
									raboutlet.uniquevalue = CType(pc_eq, Radiator).HeatingPower
									radiatorlist.Add(actualpsr)
								End If
								raboutlet.psr = actualpsr
								equipmentTbl.Add(equipmentnumber, raboutlet)

								' In HS and HR only radiators and manifolds stay in the equipment
								' table. Other equipment is removed and its number handed back, so
								' the next radiator or manifold takes it.
								If (system = PipeSys.HS Or system = PipeSys.HR) Then
									If Not TypeOf pc_eq Is Radiator AndAlso Not TypeOf pc_eq Is FloorHeatingManifold Then
										equipmentTbl.Remove(equipmentnumber)
										equipmentnumber -= 1
									End If
								End If
						End Select
					End If

					' vizsgálom, hogy az elem melyik ágákon tud tovább haladni
					For Each connectpsr As ConnectionReplacer In actualpsr.Connections
						' Equipment is left only through connections of the same system. Every
						' connection is cast to EquipmentConnection, which throws if one is not.
						' PrevPipeNumber passes through unchanged, and passing an EQFitting
						' appends its own fitting number to prefittings.
						If CType(connectpsr.Connection, EquipmentConnection).System = system Then
							If connectpsr.Connection.Connected.Value = 0 Then 'no conn
								doc.showError(actualpsr, "Nincs csatlakoztatva egy objektum!")
								Return False
							Else
								If uj_checklist.Count = 0 OrElse Not uj_checklist.Contains(connectpsr.Connected) Then
									Dim uj_stackitem As New StackItem
									uj_stackitem.PipeSystemReplacer = connectpsr.Connected
									uj_stackitem.PrevPipeNumber = actualprevie.PrevPipeNumber
									uj_stackitem.pcdirectionconnection = connectpsr.ConnectedIndex
									If TypeOf actualpsr.PipeSystem Is EQFitting Then
										For Each poid As Integer In actualprevie.prefittings
											uj_stackitem.prefittings.Add(poid)
										Next
										uj_stackitem.prefittings.Add(fittingnumber)
									Else
										uj_stackitem.prefittings.Clear()
									End If
									' isouter is not inherited. It is True only when the
									' connection just followed is marked outer.
									If connectpsr.outer Then
										uj_stackitem.isouter = True
									End If
									stackitems.Push(uj_stackitem)
								End If
							End If
						End If
					Next
				Else
					If TypeOf actualpsr.PipeSystem Is Fitting Then
						Dim pcfitting = CType(actualpsr.PipeSystem, Fitting)
						' Continue Do skips the rest of the loop body, including the uj_checklist
						' add, so a fitting of another system is not marked processed and can be
						' met again without a loop error.
						If pcfitting.System <> system Then Continue Do

						' A Plug is numbered with the equipment counter but listed in fittingList.
						' For every system except RainDrain it becomes an equipment row with value
						' 0.
						If TypeOf actualpsr.PipeSystem Is Plug Then
							equipmentnumber = equipmentnumber + 1
							pcfitting.SetNumber(equipmentnumber)
							actualpsr.store()
							fittingList.Add(actualpsr)
							Select Case system
								Case PipeSys.Cold, PipeSys.Hot, PipeSys.HS, PipeSys.HR, PipeSys.Soil
									Dim raboutlet As New EquipmentTable
									raboutlet.prepipeid = actualprevie.PrevPipeNumber
									raboutlet.uniquevalue = 0
									raboutlet.psr = actualpsr
									equipmentTbl.Add(equipmentnumber, raboutlet)
							End Select
						Else
							fittingList.Add(actualpsr)
							fittingnumber = fittingnumber + 1
							pcfitting.SetNumber(fittingnumber)

							actualpsr.store()

							Select Case system
								Case PipeSys.Cold, PipeSys.Hot, PipeSys.HS, PipeSys.HR, PipeSys.RainDrain
									Dim rabfitt As New FittingTable
									rabfitt.prepipeid = actualprevie.PrevPipeNumber
									rabfitt.kfactor = CType(pcfitting.KFactor, Double)
									rabfitt.family = pcfitting.Family
									rabfitt.id = CType(actualpsr.PipeSystem, Fitting).TypeId & " - " & CType(actualpsr.PipeSystem, Fitting).NameOfType
									rabfitt.number = fittingnumber
									rabfitt.psr = actualpsr
									rabfitt.pcdirectionconnection = actualprevie.pcdirectionconnection
									fittingTbl.Add(fittingnumber, rabfitt)
							End Select
						End If

					ElseIf TypeOf actualpsr.PipeSystem Is Pipe Then
						Dim pcpipe = CType(actualpsr.PipeSystem, Pipe)
						' Pipes of another system are skipped the same way as fittings, without
						' being marked processed.
						If pcpipe.System <> system Then Continue Do

						pipenumber = pipenumber + 1
						pcpipe.SetNumber(pipenumber)

						actualpsr.store()

						Select Case system
							Case PipeSys.Cold, PipeSys.Hot, PipeSys.HS, PipeSys.HR, PipeSys.RainDrain
								Dim rabpipe As New pipetable
								rabpipe.system = system
								rabpipe.preid = actualprevie.PrevPipeNumber
								rabpipe.length = pcpipe.Length
								rabpipe.diameter = DrawingManager.GetDiameterNum(pcpipe.Diameter)
								rabpipe.family = pcpipe.Family
								rabpipe.number = pipenumber
								rabpipe.fix = pcpipe.Fixed
								rabpipe.isstrang = actualprevie.isouter
								rabpipe.psr = actualprevie.PipeSystemReplacer

								' Height of the pipe's floor relative to the floor of the branch
								' start.
								rabpipe.floor_height = _floor_heights(_floor_handles(actualpsr.FloorHandle)) - pcheight

								Dim ent As Entity = doc.getEntity(actualpsr)
								Try
									' Only Line and Arc entities set the geometry fields. A Line
									' is tested against 46° for RainDrain and 45° otherwise. An
									' Arc is always treated as not horizontal and flagged as not a
									' line. The entity is disposed in Finally even if a cast
									' fails.
									If TypeOf ent Is Line Then
										If system = PipeSys.RainDrain Then
											rabpipe.horizontal = PipeIsHorizontal(CType(ent, Line), 46)
										Else
											rabpipe.horizontal = PipeIsHorizontal(CType(ent, Line))
										End If
										Dim uj_line As Line = CType(ent, Line)
										rabpipe.deltaz = Math.Abs(uj_line.StartPoint.Z - uj_line.EndPoint.Z)
										rabpipe.deltax = Math.Abs(uj_line.StartPoint.X - uj_line.EndPoint.X)
										rabpipe.deltay = Math.Abs(uj_line.StartPoint.Y - uj_line.EndPoint.Y)
									ElseIf TypeOf ent Is Arc Then
										Dim uj_arc As Arc = CType(ent, Arc)
										rabpipe.deltaz = Math.Abs(uj_arc.StartPoint.Z - uj_arc.EndPoint.Z)
										rabpipe.horizontal = 0
										rabpipe.line = False
									End If
								Finally
									If Not ent Is Nothing Then ent.Dispose()
								End Try

								For Each prepok As Integer In actualprevie.prefittings
									rabpipe.prefittings.Add(prepok)
								Next
								rabpipe.pcdirectionconnection = actualprevie.pcdirectionconnection
								pipeTbl.Add(pipenumber, rabpipe)
							Case PipeSys.Soil
								Dim sb As SoilPipe = CType(actualpsr.PipeSystem, SoilPipe)
								Dim rabpipe As New Soilpipetable
								rabpipe.preid = actualprevie.PrevPipeNumber
								rabpipe.length = CType(sb.Length, Double)
								rabpipe.diameter = DrawingManager.GetDiameterNum(sb.Diameter)
								' Convert.ToInt32 rounds the gradient to the nearest integer, with
								' halves going to the even neighbour.
								rabpipe.grad = Convert.ToInt32(sb.gradient)
								rabpipe.fix = sb.Fixed
								rabpipe.family = CType(actualpsr.PipeSystem, Objects.PipeSystem).Family

								' megadja vagy sem, hogy vízszintest vagy állót, iránytól függetlenül kiértékelem bármelyikre
								Dim ent As Entity = doc.getEntity(actualpsr)
								Try
									If TypeOf ent Is Line Then
										rabpipe.horizontal = PipeIsHorizontal(CType(ent, Line))
									End If
								Finally
									If Not ent Is Nothing Then ent.Dispose()
								End Try

								' Soil pipes take the outer flag only when they are not
								' horizontal.
								If rabpipe.horizontal = 0 Then
									rabpipe.isstrang = actualprevie.isouter
								End If
								rabpipe.v_flow = sb.v_flow
								rabpipe.hperd = sb.hperd
								rabpipe.psr = actualpsr
								pipeTbl.Add(pipenumber, rabpipe)

						End Select
					End If


					' Pipes and fittings push every connected neighbour not yet processed,
					' whatever its system. Elements of other systems are filtered when they are
					' popped. After a fitting, the last pipe number is inherited and the fitting's
					' number is appended. After a pipe, its own number becomes the predecessor and
					' the prefittings list starts empty.
					For Each connectpsr As ConnectionReplacer In actualpsr.Connections
						If connectpsr.Connection.Connected.Value = 0 Then 'no conn
							doc.showError(actualpsr, "Nincs csatlakoztatva egy objektum!")
							Return False
						Else
							If uj_checklist.Count = 0 OrElse Not uj_checklist.Contains(connectpsr.Connected) Then
								Dim uj_stackitem As New StackItem
								uj_stackitem.PipeSystemReplacer = connectpsr.Connected
								If TypeOf actualpsr.PipeSystem Is Fitting Then
									uj_stackitem.PrevPipeNumber = actualprevie.PrevPipeNumber
									For Each ppok As Integer In actualprevie.prefittings
										uj_stackitem.prefittings.Add(ppok)
									Next
									uj_stackitem.prefittings.Add(fittingnumber)
								Else
									uj_stackitem.PrevPipeNumber = pipeNumber
									uj_stackitem.prefittings.Clear()
								End If

								uj_stackitem.pcdirectionconnection = connectpsr.ConnectedIndex

								If connectpsr.outer Then
									uj_stackitem.isouter = True
								End If
								stackitems.Push(uj_stackitem)
							End If
						End If
					Next
				End If
			End If

			' Marking the element only after its neighbours are pushed is what the loop check
			' above relies on. DoEvents lets the window process pending messages during long
			' walks.
			uj_checklist.Add(actualpsr)
			Global.System.Windows.Forms.Application.DoEvents()
		Loop
		'KIESŐ RÉSZ HOZZÁADVA

		If system = PipeSys.Cold Or system = PipeSys.Hot Or system = PipeSys.HR Or system = PipeSys.HS _
		   Or system = PipeSys.RainDrain Then
			' Number of the pipe whose preid is 0, the one nearest the source. If several pipes
			' have preid 0, the last one enumerated wins.
			Dim garipsor As Integer = -1
			For Each uj_key As Object In pipeTbl.Keys
				Dim prevcsokey As New pipetable
				Dim postcsokey As New pipetable

				prevcsokey = CType(pipeTbl(uj_key), pipetable)

				' Each pipe registers itself in its predecessor's postpipeids, turning the preid
				' links into a downward tree.
				If prevcsokey.preid > 0 Then
					postcsokey = CType(pipeTbl(prevcsokey.preid), pipetable)
					postcsokey.postpipeids.Add(CInt(uj_key))
				Else
					garipsor = CType(uj_key, Integer)
				End If

				' ha a vizsgált cső a kimenő ágak egyike, akkor az ellentett irányba tartva keresem a csöveket. 


				If prevcsokey.isstrang = True Then
					Do While prevcsokey.preid > 0
						prevcsokey.isstrang = True
						prevcsokey = CType(pipeTbl(prevcsokey.preid), pipetable)
					Loop
					prevcsokey.isstrang = True
				End If
			Next

			' If the root is not flagged, the root and the single-successor chain below it are
			' flagged until a pipe with zero or several successors is reached. Example: 1 → 2 → 3
			' with 3 branching to 4 and 5 flags 1, 2 and 3.
			If Not garipsor = -1 Then
				Dim genug As New pipetable
				genug = CType(pipeTbl(garipsor), pipetable)
				If genug.isstrang = False Then
					genug.isstrang = True
					Do Until genug.postpipeids.Count <> 1
						genug = CType(pipeTbl(genug.postpipeids(0)), pipetable)
						genug.isstrang = True
					Loop
					genug.isstrang = True
				End If
			End If
		End If


		Return True
	End Function

	''' <summary>
	''' Follows a run of consecutive pipes from psr, giving each the same number and adding up their
	''' lengths. At each pipe it takes the first connection that does not lead back to prevpsr. It
	''' stops when that neighbour is not a Pipe. Example: pipes of 2, 3 and 1.5 followed by a
	''' fitting return 6.5, and all three carry number.
	''' </summary>
	Private Function examinePipes(ByVal psr As PipeSystemReplacer, ByVal number As Integer, ByVal prevpsr As PipeSystemReplacer) As Double
		Dim go As Boolean
		Dim connectionpsr As ConnectionReplacer
		examinePipes = 0.0#
		Dim pcp As pipe
		go = True
		While go
			pcp = CType(psr.PipeSystem, pipe)
			pcp.SetNumber(number)
			psr.store()
			examinePipes = examinePipes + pcp.Length
			For Each connectionpsr In psr.Connections
				If Not connectionpsr.Connected Is prevpsr Then
					If TypeOf connectionpsr.Connected.PipeSystem Is Pipe Then
						prevpsr = psr
						psr = connectionpsr.Connected
					Else
						go = False
					End If
					Exit For
				End If
			Next
		End While
	End Function

	''' <summary>
	''' Depth-first sum of NFactorW over every non-EQFitting equipment reachable from psr, including
	''' psr itself. Through equipment only Hot-system connections are followed; through pipes and
	''' fittings every connection is followed. The done list stops elements that were already popped
	''' from being pushed again.
	''' </summary>
	Private Function HotSourceNFactorSum(ByVal psr As PipeSystemReplacer) As Double
		HotSourceNFactorSum = 0
		Dim todos As New Stack
		Dim done As New ArrayList
		todos.Push(psr)

		While todos.Count > 0
			Dim todo As PipeSystemReplacer = CType(todos.Pop(), PipeSystemReplacer)

			If TypeOf todo.PipeSystem Is Equipment Then
				If Not TypeOf todo.PipeSystem Is EQFitting Then
					Dim eq As Equipment = CType(todo.PipeSystem, Equipment)
					HotSourceNFactorSum += eq.NFactorW
				End If

				For Each conn As ConnectionReplacer In todo.Connections
					If CType(conn.Connection, EquipmentConnection).System = CType(PipeSys.Hot, Integer) Then
						If Not conn.Connected Is Nothing AndAlso Not done.Contains(conn.Connected) Then
							todos.Push(conn.Connected)
						End If
					End If
				Next
			Else
				For Each conn As ConnectionReplacer In todo.Connections
					If Not done.Contains(conn.Connected) Then
						If Not conn.Connected Is Nothing Then
							todos.Push(conn.Connected)
						End If
					End If
				Next
			End If

			done.Add(todo)
		End While
	End Function

	''' <summary>
	''' Finds where the circulation network starts. From each Hot source, the source's Circulate
	''' connections are recorded at distance 0, and a walk over the Hot network adds pipe lengths,
	''' rounded to integers, as it goes. Every circulate WaterPipe it touches is recorded at the
	''' distance reached so far. The nearest recorded element is then handed to checkOneCirculate
	''' together with every element the walk visited.
	''' </summary>
	Private Function collectCirculate(ByVal doc As DocumentReplacer, ByRef pccount As Integer, ByRef retval As Integer, ByRef actualpc As Integer, ByRef docnames As String) As Boolean
		Dim stackitems As New Stack
		Dim sortedSysTable As New SortedDictionary(Of Double, PipeSystemReplacer)
		Dim listOfIgnorings As ArrayList
		Dim actualpsr As PipeSystemReplacer
		Dim actualelem As StackItem
		Dim actualprevpnum As Integer
		Dim pccirc As PipeSystemReplacer()
		Dim pcpsr As PipeSystemReplacer
		Dim connectpsr As ConnectionReplacer

		listOfIgnorings = New ArrayList

		Dim pipeNumber As Integer = 0

		pccirc = checkPublicConnection(doc, PipeSys.Hot)

		If pccirc.Length = 0 Then
			System.Windows.Forms.MessageBox.Show("Hiba! Nem találom a cirkulációs rendszer elemeit!", "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Return False
		End If

		For Each pcpsr In pccirc
			' Cleared for each source, so only the last source's candidates remain when the loop
			' ends.
			sortedSysTable.Clear()
			For Each connectpsr In pcpsr.Connections
				If TypeOf connectpsr.Connection Is EquipmentConnection Then
					If CType(connectpsr.Connection, EquipmentConnection).System = PipeSys.Circulate Or CType(connectpsr.Connection, EquipmentConnection).System = PipeSys.Hot Then
						If CType(connectpsr.Connection, EquipmentConnection).System = PipeSys.Circulate Then
							If connectpsr.Connection.Connected.Value <> 0 AndAlso Not connectpsr.Connected Is Nothing Then
								Try
									' SortedDictionary.Add throws on a duplicate key, so a second
									' candidate at the same distance is stored 0.01 further on.
									sortedSysTable.Add(0, connectpsr.Connected)
								Catch ex As ArgumentException
									sortedSysTable.Add(0.01, connectpsr.Connected)
								End Try
							End If
						Else
							If connectpsr.Connection.Connected.Value = 0 Then
								doc.showError(pcpsr, "Nincs csatlakoztatva egy objektum!")
								Return False
							Else
								Dim newstackitem As New StackItem
								newstackitem.PipeSystemReplacer = connectpsr.Connected
								' pcdirectionconnection is reused here to carry the accumulated
								' distance, not a connection index.
								newstackitem.pcdirectionconnection = 0
								stackitems.Push(newstackitem)
							End If
						End If
					End If
				End If
			Next
			' listOfIgnorings is kept across all sources, so an element reached from two sources
			' is reported as a loop.
			listOfIgnorings.Add(pcpsr)

			Do While stackitems.Count > 0
				actualelem = CType(stackitems.Pop, StackItem)
				actualpsr = actualelem.PipeSystemReplacer
				actualprevpnum = actualelem.pcdirectionconnection

				If listOfIgnorings.Contains(actualpsr) Then
					doc.sendError(actualpsr, "HIBA! Hurok!")
					Return False
				Else
					If TypeOf actualpsr.PipeSystem Is Equipment Then
						For Each connectpsr In actualpsr.Connections
							If (CType(connectpsr.Connection, EquipmentConnection).System = PipeSys.Hot) Then
								If listOfIgnorings.Count = 0 OrElse Not listOfIgnorings.Contains(connectpsr.Connected) Then
									If connectpsr.Connection.Connected.Value = 0 Then 'no conn
										doc.showError(actualpsr, "Nincs csatlakoztatva egy objektum!")
										Return False
									Else
										Dim newstackitem As New StackItem
										newstackitem.PipeSystemReplacer = connectpsr.Connected
										newstackitem.pcdirectionconnection = actualprevpnum
										stackitems.Push(newstackitem)
									End If
								End If
							End If
						Next
					Else
						If TypeOf actualpsr.PipeSystem Is WaterPipe Then
							' CType to Integer rounds each length before adding. Example: lengths
							' 3.4 and 2.6 add 3 + 3 = 6.
							actualprevpnum = actualprevpnum + CType(CType(actualpsr.PipeSystem, WaterPipe).Length, Integer)
						End If
						For Each connectpsr In actualpsr.Connections
							If listOfIgnorings.Count = 0 OrElse Not listOfIgnorings.Contains(connectpsr.Connected) Then
								If connectpsr.Connection.Connected.Value = 0 Then 'no conn
									doc.showError(actualpsr, "Nincs csatlakoztatva egy objektum!")
									Return False
								Else
									' A circulate WaterPipe is recorded as a candidate and not
									' walked further. Every other neighbour is pushed with the
									' current distance.
									If TypeOf connectpsr.Connected.PipeSystem Is WaterPipe AndAlso CType(connectpsr.Connected.PipeSystem, WaterPipe).System = CInt(PipeSys.Circulate) Then
										Try
											sortedSysTable.Add(actualprevpnum, connectpsr.Connected)
										Catch ex As ArgumentException
											sortedSysTable.Add(CInt(actualprevpnum) + 0.01, connectpsr.Connected)
										End Try
									Else
										Dim newstackitem As New StackItem
										newstackitem.PipeSystemReplacer = connectpsr.Connected
										newstackitem.pcdirectionconnection = actualprevpnum
										stackitems.Push(newstackitem)
									End If
								End If
							End If
						Next
					End If
				End If
				listOfIgnorings.Add(actualpsr)
			Loop
		Next

		Dim uj_firstpsr As PipeSystemReplacer
		If sortedSysTable.Count > 0 Then
			' Values(0) of the sorted dictionary is the candidate with the smallest distance.
			uj_firstpsr = sortedSysTable.Values(0)
			If checkOneCirculate(doc, pipeNumber, uj_firstpsr, listOfIgnorings, pccount, retval, actualpc, docnames) = False Then Return False
		Else
			System.Windows.Forms.MessageBox.Show("Hiba! Nem találom a cirkulációs rendszer elemeit!", "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Return False
		End If

		Return True
	End Function

	''' <summary>
	''' Walks the circulation network from wppsr, numbering each circulate WaterPipe and building
	''' one circpipetable row per pipe. Fittings are gathered into uj_conn_list and EQFittings into
	''' uj_eq_list. path arrives holding the Hot network visited by collectCirculate, so neighbours
	''' already in it are not entered, except couplings. The tables then go to CircCalcMain and, on
	''' success, to writeHash. A calculation error is sent to wppsr, but the function still returns
	''' True.
	''' </summary>
	Private Function checkOneCirculate(ByVal doc As DocumentReplacer, ByRef pipeNumber As Integer, ByVal wppsr As PipeSystemReplacer, ByRef path As ArrayList, ByRef pccount As Integer, ByRef retval As Integer, ByRef actualpc As Integer, ByRef docnames As String) As Boolean
		Dim uj_conn_list As New List(Of PipeSystemReplacer)
		Dim uj_eq_list As New List(Of PipeSystemReplacer)
		Dim listOfIgnorings As New List(Of PipeSystemReplacer)

		If TypeOf wppsr.PipeSystem Is Fitting Then
			uj_conn_list.Add(wppsr)
		End If

		Dim actualpsr As PipeSystemReplacer
		Dim actualIdPrev As StackItem
		Dim pipetbl As Hashtable
		Dim stackitems As Stack
		Dim uj_stackitem As StackItem
		Dim connectpsr As ConnectionReplacer

		' Each call counts as one source and one processed network.
		pccount = pccount + 1
		actualpc = actualpc + 1

		pipetbl = New Hashtable
		stackitems = New Stack()
		uj_stackitem = New StackItem
		uj_stackitem.PipeSystemReplacer = wppsr
		uj_stackitem.PrevPipeNumber = 0
		stackitems.Push(uj_stackitem)

		Do While stackitems.Count > 0
			actualIdPrev = CType(stackitems.Pop, StackItem)
			actualpsr = actualIdPrev.PipeSystemReplacer

			If listOfIgnorings.Contains(actualpsr) Then
				doc.sendError(actualpsr, "HIBA! Hurok!")
				Return False
			Else
				' Unlike collecting, the element is marked before it is examined, so skipped pipes
				' of other systems are also treated as visited.
				listOfIgnorings.Add(actualpsr)
				If TypeOf actualpsr.PipeSystem Is Equipment Then
					For Each connectpsr In actualpsr.Connections
						If CType(connectpsr.Connection, EquipmentConnection).System = PipeSys.Circulate Then
							' Equipment with a Circulate connection joins path, and the neighbour
							' on that connection is pushed with the inherited pipe number.
							path.Add(actualpsr)

							If path.Count = 0 OrElse Not path.Contains(connectpsr.Connected) Then
								Dim wpi As New StackItem
								wpi.PipeSystemReplacer = connectpsr.Connected
								wpi.PrevPipeNumber = actualIdPrev.PrevPipeNumber
								stackitems.Push(wpi)
							End If
						End If

						If TypeOf actualpsr.PipeSystem Is EQFitting Then
							If Not uj_eq_list.Contains(actualpsr) Then
								uj_eq_list.Add(actualpsr)
							End If
						End If
					Next
				ElseIf TypeOf actualpsr.PipeSystem Is Fitting Then
					If Not uj_conn_list.Contains(actualpsr) Then
						uj_conn_list.Add(actualpsr)
					End If
					' Circulate fittings and couplings jump to folytat, expanding their neighbours
					' without creating a pipe row. Other fittings are recorded but not expanded.
					If CType(actualpsr.PipeSystem, Fitting).System = PipeSys.Circulate OrElse TypeOf actualpsr.PipeSystem Is Coupling Then
						GoTo folytat
					End If
				ElseIf TypeOf actualpsr.PipeSystem Is WaterPipe Then

					Dim actualwppipe As WaterPipe = CType(actualpsr.PipeSystem, WaterPipe)
					If actualwppipe.System <> PipeSys.Circulate Then Continue Do

					pipeNumber = pipeNumber + 1
					actualwppipe.SetNumber(pipeNumber)
					actualpsr.store()

					Dim rabpipe As New circpipetable
					rabpipe.preid = actualIdPrev.PrevPipeNumber
					rabpipe.length = CType(actualwppipe.Length, Double)
					rabpipe.diameter = DrawingManager.GetDiameterNum(actualwppipe.Diameter)
					rabpipe.family = CType(actualwppipe, Objects.PipeSystem).Family
					rabpipe.psr = actualpsr
					pipetbl.Add(pipeNumber, rabpipe)
folytat:
					' Every neighbour that is a Fitting or EQFitting is recorded before the
					' visited checks, so fittings bordering the network are listed even if they
					' are never entered.
					For Each connectpsr In actualpsr.Connections
						If connectpsr.Connection.Connected.Value = 0 Then 'no conn
							doc.showError(actualpsr, "Nincs csatlakoztatva egy objektum!")
							Return False
						Else
							If TypeOf connectpsr.Connected.PipeSystem Is Fitting Then
								If Not uj_conn_list.Contains(connectpsr.Connected) Then
									uj_conn_list.Add(connectpsr.Connected)
								End If
							End If
							If TypeOf connectpsr.Connected.PipeSystem Is EQFitting Then
								If Not uj_eq_list.Contains(connectpsr.Connected) Then
									uj_eq_list.Add(connectpsr.Connected)
								End If
							End If
							If Not path.Contains(connectpsr.Connected) OrElse TypeOf connectpsr.Connected.PipeSystem Is Coupling Then
								If Not listOfIgnorings.Contains(connectpsr.Connected) Then
									Dim wpi As New StackItem
									wpi.PipeSystemReplacer = connectpsr.Connected
									' A pipe passes its own number to its neighbours as their
									' predecessor. A fitting or coupling passes on the number it
									' inherited.
									If TypeOf actualpsr.PipeSystem Is WaterPipe Then
										wpi.PrevPipeNumber = pipeNumber
									Else
										wpi.PrevPipeNumber = actualIdPrev.PrevPipeNumber
									End If
									stackitems.Push(wpi)
								End If
							End If
						End If
					Next
				End If
			End If
		Loop

		Dim wpcc As New CircCalc
		Dim wp_er As String = ""
		Dim ret As Integer

		ret = wpcc.CircCalcMain(wp_er, pipetbl)

		' Only a result of 1 writes the table. Any other result reports wp_er on the starting
		' element.
		If ret <> CInt(1) Then
			doc.sendError(wppsr, "HIBA történt az ellenőrzés során: " & wp_er & " ")
		Else
			WriteDb.writeHash(doc, pipetbl, Nothing, uj_conn_list, uj_eq_list, PipeSys.Circulate, retval, Nothing, 0, Nothing, Nothing, docnames, Nothing, Nothing)
		End If

		Return True
	End Function
End Class
End Namespace
