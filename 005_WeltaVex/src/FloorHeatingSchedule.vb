' Runs the floor-heating schedule command as three passes over the project's level sheets. The
' first pass joins pipes on every sheet and saves. The second runs the floor-heating calculation
' through a DocumentReplacer and saves only if it succeeds. The third builds a table of each
' manifold and its circuits and shows it in a modal list form, saving nothing. Each pass locks the
' project and unlocks it in a Finally; on an exception it cancels the sheets and rethrows to the
' outer handler, which reports it.
Option Compare Text
Imports Autodesk.AutoCAD.Runtime
Imports WeltaVex.ProjectMan
Imports WeltaVex.Drawing
Imports WeltaVex.Objects
Public Class FloorHeatingSchedule
	
	<CommandMethod("HCAD_FLOORHEATINGDATASCHEDULE", CommandFlags.Session)> Public Sub FLOORHEATINGDATASCHEDULE()
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		Try
			If Not ProjectManager.Instance.CheckProject Then Exit Sub
			Dim project As Project = ProjectManager.Instance.Project
			
			project.Lock()
			Try
				Dim Sheets As New ProjectManager.LevelSheets(project)
				Sheets.Start()
				Try
					' Pipes are joined on every level sheet and saved before the calculation pass,
					' which opens the sheets again with a new LevelSheets.
					For Each levelname As String In Sheets.Sheets
						Dim s As Autodesk.AutoCAD.ApplicationServices.Document = Sheets(levelname)
						Pipe.JoinPipes(s)
					Next
					
					Sheets.SaveDocuments()
					Sheets.End()
				Catch
					' Cancel drops this pass's sheet changes; the rethrow reaches the outer Catch,
					' and the Finally still unlocks the project.
					Sheets.Cancel()
					Throw
				End Try
			Finally
				project.Unlock()
			End Try
				
			project.Lock()
			Try
				Dim Sheets As New ProjectManager.LevelSheets(project)
				Sheets.Start()
				Try
					Dim docrep As New DocumentReplacer(project, Sheets, True)
					Dim calcfailed As Boolean = False
					Try
						Dim fhcalc As New FloorHeatingCalc()
						Dim err, ch As Integer
						' A result of 0 means some drawing has errors. After docrep is disposed the
						' sheets are ended, so the error markers stay, and Exit Sub still runs the
						' Finally block, so the project is unlocked.
						If fhcalc.FHCalc(docrep, err, ch) = 0 Then
							System.Windows.Forms.MessageBox.Show("Egyes rajzokban hibák vannak", "WeltaVex", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
							calcfailed = True
						End If
					Finally
						docrep.Dispose()
					End Try
					' On a failed calculation the sheets are ended unsaved, and the schedule pass
					' below is never reached.
					If calcfailed Then
						Sheets.End()
						Exit Sub
					End If
					
					Sheets.SaveDocuments()
					Sheets.End()
				Catch
					Sheets.Cancel()
					Throw
				End Try
			Finally
				project.Unlock()
			End Try
			
			
			project.Lock()
			Try
				Dim Sheets As New ProjectManager.LevelSheets(project)
				Sheets.Start()
				Try
					Dim docrep As New DocumentReplacer(project, Sheets, False)
					Try
						' Maps floor handles to floor names for the circuit rows. A valve floor
						' handle missing from this map throws at the lookup, and the outer Catch
						' reports it.
						Dim floors As New Dictionary(Of String, String)
						floors.Clear()
						floors("") = ""
						For floori As Integer = 0 To project.Floors.Count - 1
							Dim flr As Project.Floor = project.Floors(floori)
							floors(flr.Handle) = flr.Name
						Next
						
						' Nineteen title columns. The Replace calls build the shown text, for
						' example "Hossz [mm]" becomes "Hossz [m]" and "Cső hossz:" becomes "Cső
						' hossz [m]".
						Dim qt_fhdevices As New QueryTable()
						qt_fhdevices.Titles = New List(Of TitleElement)
						Dim te As TitleElement
						te = New TitleElement("Padlófűtés osztógyűjtő", 150)
						qt_fhdevices.Titles.Add(te)
						te = New TitleElement("Kör", 60)
						qt_fhdevices.Titles.Add(te)
						te = New TitleElement("Szint", 100)
						qt_fhdevices.Titles.Add(te)
						te = New TitleElement("Helyiség szám", 120)
						qt_fhdevices.Titles.Add(te)
						te = New TitleElement("Helyiség név", 120)
						qt_fhdevices.Titles.Add(te)
						te = New TitleElement("Átmérő [mm]", 100)
						qt_fhdevices.Titles.Add(te)
						te = New TitleElement("Hossz [mm]".Replace("mm", "m"), 100)
						qt_fhdevices.Titles.Add(te)
						te = New TitleElement("Cső hossz:".Replace(":", " [m]"), 100)
						qt_fhdevices.Titles.Add(te)
						te = New TitleElement("Szelep pozíció", 110)
						qt_fhdevices.Titles.Add(te)
						te = New TitleElement("Ellenállás", 120)
						qt_fhdevices.Titles.Add(te)
						te = New TitleElement("Térfogatáram [l/s]", 130)
						qt_fhdevices.Titles.Add(te)
						te = New TitleElement("Fűtési teljesítmény:".Replace(":", "") & " [W]", 150)
						qt_fhdevices.Titles.Add(te)
						te = New TitleElement("Padlófűtési elem " & "Fűtési teljesítmény:".Replace(":", "").ToLower & " [W]", 150)
						qt_fhdevices.Titles.Add(te)
						te = New TitleElement("Csőosztás:".Replace(":", "") & " [mm]", 130)
						qt_fhdevices.Titles.Add(te)
						te = New TitleElement("Padlófűtés előremenő hőm. [°C]", 130)
						qt_fhdevices.Titles.Add(te)
						te = New TitleElement("Padlófűtés visszatérő hőm. [°C]", 130)
						qt_fhdevices.Titles.Add(te)
						te = New TitleElement("Fűtés előremenő hőm. [°C]", 130)
						qt_fhdevices.Titles.Add(te)
						te = New TitleElement("Fűtés visszatérő hőm. [°C]", 130)
						qt_fhdevices.Titles.Add(te)
						te = New TitleElement("Keverőegység", 130)
						qt_fhdevices.Titles.Add(te)
						
						Dim powersum As Double
						Dim flowsum As Double
						Dim resistmax As Double
						' Manifolds whose ValveCount is 0 add only the blank separator row.
						For Each dev As PipeSystemReplacer In docrep.FloorHeatingManifoldList
							Dim fhmanifold As FloorHeatingManifold = TryCast(dev.PipeSystem, FloorHeatingManifold)
							If fhmanifold IsNot Nothing Then
								If fhmanifold.ValveCount > 0 Then
									
									Dim pipediam As String = ""
									Dim iter As Integer = 0
									' Follows each manifold connection through system 2 or 3
									' fittings until it reaches a water pipe. The first such pipe
									' sets pipediam; Continue Do revisits that same pipe, which
									' compares equal, so Exit For ends the whole connection scan.
									' Only connections before the tenth are followed.
									For Each conn As ConnectionReplacer In dev.Connections
										Dim con As ConnectionReplacer = conn
										iter += 1
										Do While iter < 10
											Dim condev As PipeSystemReplacer = con.Connected
											If TypeOf condev.PipeSystem Is WaterPipe Then
												Dim pipesys As WaterPipe = DirectCast(condev.PipeSystem, WaterPipe)
												If pipesys.System = 2 Or pipesys.System = 3 Then
													If pipediam = "" Then
														pipediam = pipesys.Diameter
														Continue Do
													End If
													If DrawingManager.GetDiameterNum(pipediam) < DrawingManager.GetDiameterNum(pipesys.Diameter) Then
														pipediam = pipesys.Diameter
													End If
													Exit For
												Else
													Exit Do
												End If
											ElseIf TypeOf condev.PipeSystem Is Fitting Then
												Dim pipesys As Fitting = DirectCast(condev.PipeSystem, Fitting)
												If pipesys.System = 2 Or pipesys.System = 3 Then
													' Steps to the fitting's opposite end: index 0
													' becomes 1 and 1 becomes 0.
													con = con.Connected.Connections(1 - con.Connection.ConnectedIndex)
												Else
													Exit Do
												End If
											Else
												Exit Do
											End If
										Loop
									Next
									
									powersum = 0
									flowsum = 0
									resistmax = 0
									' Totals every circuit of the manifold, including circuits
									' skipped below for having no floor.
									For k As Integer = 0 To fhmanifold.ValveCount - 1
										Dim valve As ValvePosition = fhmanifold.ValvePosition(k)
										powersum += valve.CirclePower
										flowsum += valve.Flow
										If resistmax < valve.Resistance Then
											resistmax = valve.Resistance
										End If
									Next
									
									Dim mixing As String = "-"
									If fhmanifold.FHMixing > 0 Then
										mixing = "+"
									End If
									' Bold manifold row with 19 cells. Flow is rounded to 4 places
									' and power to 2. The supply temperatures come from the
									' project properties HC_Forw and HC_Bacw, and CDbl throws if
									' these are not numeric.
									qt_fhdevices.AddBoldRow(New String() {fhmanifold.MainTypeId, _
										"", "", "", "", _
										pipediam, "", "", "", "", _
										Math.Round(flowsum, 4).ToString, _
										Math.Round(powersum, 2).ToString, _
										"", "", "", "", _
										CDbl(ProjectManager.Instance.Project.GetProperty("HC_Forw")).ToString, _
										CDbl(ProjectManager.Instance.Project.GetProperty("HC_Bacw")).ToString, _
										mixing _
									}, Nothing, Nothing)
									
									
									For k As Integer = 0 To fhmanifold.ValveCount - 1
										Dim valve As ValvePosition = fhmanifold.ValvePosition(k)
										' Circuits on floor "" or "0" are not listed, but the
										' numbering keeps k + 1, so the shown circuit numbers can
										' skip values.
										If valve.Floor <> "0" AndAlso valve.Floor <> "" Then
											
											' Temperatures such as "55/45" give frtemp "55" and
											' brtemp "45". A missing part leaves its cell empty,
											' because the exception is swallowed.
											Dim frtemp As String = ""
											Try
												frtemp = valve.Temperatures.Split("/")(0)
											Catch ex As Exception
											End Try
											Dim brtemp As String = ""
											Try
												brtemp = valve.Temperatures.Split("/")(1)
											Catch ex As Exception
											End Try
											
											Dim mergerows As New List(Of Integer)
											' For Smaller = 1 the list holds 0 for the first eight
											' columns and 1 for the ninth, the valve position
											' column. Otherwise it stays empty.
											If valve.Smaller = 1 Then
												For mmm1 As Integer = 0 To 7
													mergerows.Add(0)
												Next
												mergerows.Add(1)
											End If
											
											' Circuit row with 16 cells, so the last three columns
											' stay empty. Length is divided by 1000, so 12500
											' shows as 12.5, and resistance gets a " Pa" suffix.
											qt_fhdevices.AddRow(New String() {"", (k + 1).ToString, floors(valve.Floor), valve.RoomNumber, valve.RoomName, _
												valve.Diameter, Math.Round(valve.Length / 1000, 2).ToString(), valve.PLength, Math.Round(valve.ValvePos, 2).ToString, _
												Math.Round(valve.Resistance, 3).ToString & " Pa", Math.Round(valve.Flow, 4).ToString, _
												Math.Round(valve.CirclePower, 2).ToString, Math.Round(valve.Power, 2).ToString, _
												valve.Distance, frtemp, brtemp}, mergerows, Nothing)
										End If
									Next
									
								End If
								qt_fhdevices.BlankRow()
							End If
						Next
						
						' The project name followed by the manifold label is passed as both text
						' arguments of Initialize.
						Dim q As New QueryListForm
						Dim obj As String = project.Name & " - Padlófűtés osztógyűjtő"
						q.Initialize(qt_fhdevices, obj, obj)
						VersionShift.ShowModal(q, True)
					Finally
						docrep.Dispose()
					End Try
					
					' The sheets are ended without saving, because this pass only reads data for
					' the table.
					Sheets.End()
				Catch ex As Exception
					Sheets.Cancel()
					Throw
				End Try
			Finally
				project.Unlock()
			End Try
		Catch ex As Exception
			ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
		End Try
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
	End Sub
	
End Class
