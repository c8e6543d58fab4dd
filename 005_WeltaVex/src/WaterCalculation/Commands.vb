' Registers AutoCAD commands that check and size pipe networks, place labels, run a query and list
' materials, each for one PipeSys system. Every public command passes a fixed PipeSys value to a
' shared routine (calc, collectmaterial, Label or Query) and sends any exception to ErrorHandler
' instead of letting it reach AutoCAD. calc checks the project parameters the system needs, then
' makes two passes over the level sheets while the project is locked: one joins pipes and one
' checks and sizes the network, with the results shown in message boxes. collectmaterial makes a
' single locked pass that runs ListOfResources. Both open a LevelSheets set with Start, close it
' with End on success and call Cancel before rethrowing on failure. Option Compare Text makes the
' file's string comparisons case-insensitive.
Option Compare Text

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports WeltaVex.AcadHelper
Imports WeltaVex.Objects
Imports WeltaVex.ProjectMan
Imports WeltaVex.BaseLib


Namespace WaterCalculation

    ''' <summary>
    ''' Has no state, so each command call works only on the active document and the ProjectManager
    ''' singleton.
    ''' </summary>
    Public Class Commands

        ''' <summary>
        ''' CommandFlags.Session runs the command in the application context rather than inside one
        ''' document's command context, which matters because calc opens and saves several
        ''' level-sheet documents.
        ''' </summary>
        <CommandMethod("HCAD_CALCCWATER", CommandFlags.Session)>
        Public Sub CalcColdWater()
            Try
                calc(PipeSys.Cold)
            Catch et As System.Exception
                ErrorHandler.Instance.ErrorMessage(et)
            End Try
        End Sub

        <CommandMethod("HCAD_CALCHWATER", CommandFlags.Session)>
        Public Sub CalcHotWater()
            Try
                calc(PipeSys.Hot)
            Catch et As System.Exception
                ErrorHandler.Instance.ErrorMessage(et)
            End Try
        End Sub

        <CommandMethod("HCAD_CALCSOWATER", CommandFlags.Session)>
        Public Sub CalcHsoWater()
            Try
                calc(PipeSys.Soil)
            Catch et As System.Exception
                ErrorHandler.Instance.ErrorMessage(et)
            End Try
        End Sub

        <CommandMethod("HCAD_CALCCIRC", CommandFlags.Session)>
        Public Sub CalcCirc()
            Try
                calc(PipeSys.Circulate)
            Catch et As System.Exception
                ErrorHandler.Instance.ErrorMessage(et)
            End Try
        End Sub

        <CommandMethod("HCAD_CALCHEATING", CommandFlags.Session)>
        Public Sub CalcHeating()
            Try
                calc(PipeSys.HS)
            Catch et As System.Exception
                ErrorHandler.Instance.ErrorMessage(et)
            End Try

        End Sub

        <CommandMethod("HCAD_CALCFLOORHEATING", CommandFlags.Session)>
        Public Sub CalcFloorHeating()
            Try
                calc(PipeSys.FS)
            Catch ex As System.Exception
                ErrorHandler.Instance.ErrorMessage(ex)
            End Try
        End Sub

        ''' <summary>
        ''' The label commands have no Session flag, so they run in the active document's context
        ''' and hand that document straight to Label.createLabel.
        ''' </summary>
        <CommandMethod("HCAD_LABELC")>
        Public Sub LabelCold()
            Try
                Dim lbl As New Label

                Dim ac As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
                lbl.createLabel(PipeSys.Cold, ac)

            Catch et As System.Exception
                ErrorHandler.Instance.ErrorMessage(et)
            End Try
        End Sub

        <CommandMethod("HCAD_LABELH")>
        Public Sub LabelHot()
            Try
                Dim lbl As New Label

                Dim ac As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
                lbl.createLabel(PipeSys.Hot, ac)

            Catch et As System.Exception
                ErrorHandler.Instance.ErrorMessage(et)
            End Try
        End Sub

        <CommandMethod("HCAD_LABELSO")>
        Public Sub LabelSo()
            Try
                Dim lbl As New Label
                Dim ac As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
                lbl.createLabel(PipeSys.Soil, ac)
            Catch et As System.Exception
                ErrorHandler.Instance.ErrorMessage(et)
            End Try
        End Sub

        <CommandMethod("HCAD_LABELHEATING")>
        Public Sub LabelHe()
            Try
                Dim lbl As New Label
                Dim ac As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
                lbl.createLabel(PipeSys.HS, ac)
            Catch et As System.Exception
                ErrorHandler.Instance.ErrorMessage(et)
            End Try
        End Sub



        <CommandMethod("HCAD_QUERY")>
        Public Sub Query()
            Try
                Dim q As New Query
                Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
                ' The document lock is taken before the cache starts, and the Using block releases
                ' it after the cache has been ended or aborted.
                Dim l As DocumentLock = acDoc.LockDocument()
                Using l
                    ' Each StartCache is paired with exactly one EndCache on success or one
                    ' AbortCache on failure, so the cache is never left open for this document.
                    WrapperCache.Instance.StartCache(acDoc)
                    Try
                        q.executeQuery(acDoc)
                        WrapperCache.Instance.EndCache(acDoc)
                    Catch
                        ' The cache is aborted and the exception rethrown, so the outer handler
                        ' still reports the error.
                        WrapperCache.Instance.AbortCache(acDoc)
                        Throw
                    End Try
                End Using
            Catch et As System.Exception
                ErrorHandler.Instance.ErrorMessage(et)
            End Try
        End Sub

        ''' <summary>
        ''' All four material commands differ only in the PipeSys value they pass to
        ''' collectmaterial.
        ''' </summary>
        <CommandMethod("HCAD_MATERIALC", CommandFlags.Session)>
        Public Sub ListOfResourcesC()
            Try
                collectmaterial(PipeSys.Cold)
            Catch et As System.Exception
                ErrorHandler.Instance.ErrorMessage(et)
            End Try
        End Sub

        <CommandMethod("HCAD_MATERIALH", CommandFlags.Session)>
        Public Sub ListOfResourcesH()
            Try
                collectmaterial(PipeSys.Hot)
            Catch et As System.Exception
                ErrorHandler.Instance.ErrorMessage(et)
            End Try
        End Sub

        <CommandMethod("HCAD_MATERIALSO", CommandFlags.Session)>
        Public Sub ListOfResourcesSO()
            Try
                collectmaterial(PipeSys.Soil)
            Catch et As System.Exception
                ErrorHandler.Instance.ErrorMessage(et)
            End Try
        End Sub

        <CommandMethod("HCAD_MATERIALHEATING", CommandFlags.Session)>
        Public Sub ListOfResourcesHeating()
            Try
                collectmaterial(PipeSys.HS)
            Catch et As System.Exception
                ErrorHandler.Instance.ErrorMessage(et)
            End Try
        End Sub

        ''' <summary>
        ''' mode is 0 for every command in this file. A nonzero mode skips the RainDrain
        ''' confirmation and the final summary box, and it is forwarded to Check.checkObjects.
        ''' </summary>
        Private Sub calc(system__1 As PipeSys, Optional mode As Integer = 0)
            Try
                ' If there is no valid project the routine returns before anything is locked or
                ' shown.
                If Not ProjectManager.Instance.CheckProject Then Return

                Dim s As String = ""

                ' Collects one line for each missing or zero parameter. For example, heating with
                ' HC_Forw = 0 and HeatingCalcVelocity = 0 gives two lines, and the routine stops
                ' before locking the project. Systems with no Case here, such as Soil and FS, skip
                ' this check.
                Select Case system__1

                    Case PipeSys.HS
                        If CDbl(ProjectManager.Instance.Project.GetProperty("HC_Forw")) < 0.001 Then
                            ' The colon is stripped, so each parameter label appears bare on its
                            ' own line of the error message.
                            s = s & Replace("Előremenő víz hőmérséklete: ", ":", "") & vbCrLf
                        End If

                        If CDbl(ProjectManager.Instance.Project.GetProperty("HC_Bacw")) < 0.001 Then
                            s = s & Replace("Visszatérő víz hőmérséklete: ", ":", "") & vbCrLf
                        End If

                        If CDbl(ProjectManager.Instance.Project.GetProperty("HeatingCalcVelocity")) < 0.001 Then
                            s = s & Replace("Méretezési sebesség: ", ":", "") & vbCrLf
                        End If

                        If CDbl(ProjectManager.Instance.Project.GetProperty("HeatingStrangVelocity")) < 0.001 Then
                            s = s & Replace("Strang sebesség:", ":", "") & vbCrLf
                        End If

                    Case PipeSys.Cold, PipeSys.Hot

                        If CDbl(ProjectManager.Instance.Project.GetProperty("WaterCalcVelocity")) < 0.001 Then
                            s = s & Replace("Méretezési sebesség: ", ":", "") & vbCrLf
                        End If

                        If CDbl(ProjectManager.Instance.Project.GetProperty("WaterStrangVelocity")) < 0.001 Then
                            s = s & Replace("Strang sebesség:", ":", "") & vbCrLf
                        End If

                    Case PipeSys.Circulate

                        ' A missing property is caught by the OrElse before CInt runs, so the
                        ' conversion is never applied to Nothing.
                        If (ProjectManager.Instance.Project.GetProperty("HWTemperature") Is Nothing) OrElse
                            CInt(ProjectManager.Instance.Project.GetProperty("HWTemperature")) < 0.9 Then

                            s = s & Replace("HMV hőmérséklet:", ":", "") & vbCrLf
                        End If
                    Case PipeSys.RainDrain
                        If (ProjectManager.Instance.Project.GetProperty("RainStrength") Is Nothing) OrElse
                            CInt(ProjectManager.Instance.Project.GetProperty("RainStrength")) < 0.9 Then

                            s = s & Replace("Esőintenzitás", ":", "") & vbCrLf
                        End If

                        If (ProjectManager.Instance.Project.GetProperty("RainWaterTemperature") Is Nothing) OrElse
                            CInt(ProjectManager.Instance.Project.GetProperty("RainWaterTemperature")) < 0.1 Then

                            s = s & Replace("Esővíz hőmérséklet", ":", "") & vbCrLf
                        End If
                End Select

                ' If any parameter is missing, the user is told to set it in the project manager
                ' and nothing is changed.
                If s <> "" Then
                    MessageBox.Show("Hiányzó paraméterek. Kérem, adja meg a Projektmenedzserben:" & vbCrLf & s, "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End If

                ' Only RainDrain asks for confirmation before its network is resized, and only
                ' when mode is 0. Any answer other than Yes returns before the project is locked.
                If system__1 = PipeSys.RainDrain AndAlso mode = 0 Then

                    If MessageBox.Show("Ez a művelet át fogja méretezni a kiválasztott hálózatot. Biztosan folytatja?",
                        "WeltaVex", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then

                        Return
                    End If
                End If

                ' First pass: the project is locked for the pipe-joining pass and unlocked in the
                ' Finally, even if the pass fails.
                ProjectManager.Instance.Project.Lock()

                Try
                    ' LevelSheets gives the pass access to the project's sheet documents by
                    ' handle. Start must be called before indexing it, and End or Cancel closes
                    ' it.
                    Dim levelSheet As New ProjectManager.LevelSheets(ProjectManager.Instance.Project)
                    levelSheet.Start()

                    Try
                        ' Pipe.JoinPipes runs on every sheet, and the joined documents are saved
                        ' before End. The checking pass therefore opens sheets that already hold
                        ' the joined pipes.
                        For Each Id As String In levelSheet.Sheets
                            Pipe.JoinPipes(levelSheet(Id))
                        Next

                        ' SaveDocuments is called before End, so the joins are written out. On any
                        ' exception, Cancel runs instead and the error propagates.
                        levelSheet.SaveDocuments()
                        levelSheet.End()
                    Catch
                        levelSheet.Cancel()
                        Throw
                    End Try
                Finally
                    ' The lock is released between the two passes, and the second pass takes a new
                    ' lock and opens a new LevelSheets.
                    ProjectManager.Instance.Project.Unlock()
                End Try

                ProjectManager.Instance.Project.Lock()
                Try
                    Dim levelSheet As New ProjectManager.LevelSheets(ProjectManager.Instance.Project)
                    levelSheet.Start()
                    Try

                        ' Every sheet of every floor is stripped of entities matching
                        ' "_HCAD_ERROR" before the check, so the check starts from sheets without
                        ' those entities.
                        For Each floor As Project.Floor In ProjectManager.Instance.Project.Floors
                            For Each sh As Project.Sheet In ProjectManager.Instance.Project.Sheets(floor.Handle)
                                AcadHelper.RemoveEntities(levelSheet(sh.Handle), "_HCAD_ERROR")
                            Next
                        Next

                        ' Cursor.Current is set here and reset in the outer Finally. The early
                        ' returns for missing parameters and a declined confirmation happen before
                        ' this and never change the cursor.
                        Using replacer As New DocumentReplacer(ProjectManager.Instance.Project, levelSheet, True)
                            Cursor.Current = Cursors.WaitCursor
                            Dim objectCount As Integer = 0
                            Dim sheetcount As Integer = 0


                            Dim ObjectsToviewCount As Integer = 0
                            Dim CheckBefore As Integer = 0

                            Dim checker As New Check
                            Dim noConnect As String = ""
                            Dim nosize As Integer = 0
                            Dim errorSheetList As String = ""

                            ' Floor heating uses FloorHeatingCalc, and its return value becomes
                            ' CheckBefore. Every other system goes through Check.checkObjects,
                            ' which fills the counters, the no-connection text and the error sheet
                            ' list through its ByRef arguments.
                            If system__1 = PipeSys.FS Then
                                Dim fs As New FloorHeatingCalc
                                CheckBefore = fs.FHCalc(replacer, objectCount, sheetcount)

                            Else

                                checker.checkObjects(ProjectManager.Instance.Project, system__1, replacer, objectCount, ObjectsToviewCount,
                                                    sheetcount, noConnect, CheckBefore, nosize, errorSheetList, mode)
                            End If


                            ' For floor heating, CheckBefore = 1 means no errors were found. Any
                            ' other value gives the error version of the same count summary.
                            If system__1 = PipeSys.FS Then
                                If CheckBefore = 1 Then
                                    MessageBox.Show(String.Format("Talált: {0} hálózat. Ellenőrizve: {1}.", objectCount.ToString, sheetcount.ToString) _
                                                    & vbLf & " Nem találtam hibát.", "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Else
                                    MessageBox.Show(String.Format("Talált: {0} hálózat. Ellenőrizve: {1}.", objectCount.ToString, sheetcount.ToString) _
                                                    & vbLf & " Egyes rajzokban hibák vannak", "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)

                                End If

                            Else
                                ' nosize > 0 always produces an error box listing errorSheetList.
                                ' The counts are added only when every found network was checked
                                ' (ObjectsToviewCount = objectCount) and CheckBefore is 0.
                                If nosize > 0 Then
                                    Dim sts As String = ""
                                    If ObjectsToviewCount <> objectCount Or CheckBefore <> 0 Then
                                        sts = "Egyes rajzokban hibák vannak: " & vbLf & errorSheetList
                                    Else
                                        sts = String.Format("Talált: {0} hálózat. Ellenőrizve: {1}.", objectCount.ToString, sheetcount.ToString) _
                                            & vbLf & " Egyes rajzokban hibák vannak: " & vbLf & errorSheetList
                                    End If
                                    MessageBox.Show(sts, "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)

                                End If
                                ' The summary is shown only when at least one sheet was checked
                                ' and mode is 0. When nosize > 0 and the counts differ, the user
                                ' gets both this box and the one above.
                                If sheetcount > 0 And mode < 1 Then
                                    ' Example: objectCount 3, ObjectsToviewCount 3, CheckBefore 0,
                                    ' nosize 0 gives only the "no errors" box. If
                                    ' ObjectsToviewCount were 2, the error box would be shown
                                    ' instead.
                                    If ObjectsToviewCount = objectCount And CheckBefore = 0 Then
                                        If nosize = 0 Then
                                            MessageBox.Show(String.Format("Talált: {0} hálózat. Ellenőrizve: {1}.", objectCount.ToString, sheetcount.ToString) _
                                                            & vbLf & " Nem találtam hibát.", "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        End If
                                    Else
                                        ' The sheets whose fittings could not be resized and whose
                                        ' connections were removed go at the front of the error
                                        ' summary.
                                        If noConnect <> "" Then
                                            noConnect = "Az idomok átméretezése nem megoldható. Kapcsolatok megszüntetve: " & noConnect & vbLf & vbLf
                                        End If
                                        MessageBox.Show(String.Format(noConnect & "Talált: {0} hálózat. Ellenőrizve: {1}.", objectCount.ToString, sheetcount.ToString) _
                                                            & vbLf & " Egyes rajzokban hibák vannak", "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)

                                    End If
                                End If

                            End If

                        End Using

                        ' These results are saved only after the DocumentReplacer has been
                        ' disposed, and only when no exception occurred.
                        levelSheet.SaveDocuments()
                        levelSheet.End()
                    Catch
                        levelSheet.Cancel()
                        Throw
                    End Try
                Finally
                    ProjectManager.Instance.Project.Unlock()
                    ' The cursor is reset whether the check succeeded or failed, after the project
                    ' has been unlocked.
                    Cursor.Current = Cursors.Default
                End Try

            Catch et As System.Exception
                ErrorHandler.Instance.ErrorMessage(et)
            End Try
        End Sub

        ''' <summary>
        ''' Runs ListOfResources for one system in a single locked pass over the level sheets.
        ''' Unlike calc, it calls End without SaveDocuments.
        ''' </summary>
        Private Sub collectmaterial(ByVal system__1 As PipeSys)
            ' The wait cursor is set before the project check, and the cursor is reset both in the
            ' inner Finally and after the outer Try.
            Cursor.Current = Cursors.WaitCursor
            Try
                If Not ProjectManager.Instance.CheckProject Then Return

                ' The lock is released in the Finally below, whether the material list succeeds or
                ' fails.
                ProjectManager.Instance.Project.Lock()

                Try
                    Dim levelSheet As New WeltaVex.ProjectMan.ProjectManager.LevelSheets(WeltaVex.ProjectMan.ProjectManager.Instance.Project)
                    levelSheet.Start()


                    Try

                        ' The DocumentReplacer is disposed before levelSheet.End runs, matching
                        ' the order used in calc.
                        Using replacer As New DocumentReplacer(WeltaVex.ProjectMan.ProjectManager.Instance.Project, levelSheet, True)

                            Dim ls As New ListOfResources
                            ls.execute(system__1, replacer)
                        End Using

                        ' End is reached only if ListOfResources.execute finished. A failure calls
                        ' Cancel and is rethrown to the outer handler.
                        levelSheet.[End]()
                    Catch ex As System.Exception
                        levelSheet.Cancel()
                        Throw
                    End Try
                Finally
                    WeltaVex.ProjectMan.ProjectManager.Instance.Project.Unlock()
                    Cursor.Current = Cursors.Default
                End Try
            Catch e As System.Exception
                ' Errors from the material list are reported with the Critical style, while calc
                ' uses the handler's default style.
                ErrorHandler.Instance.ErrorMessage(e, MsgBoxStyle.Critical)
            End Try
            Cursor.Current = Cursors.Default
        End Sub


    End Class

End Namespace
