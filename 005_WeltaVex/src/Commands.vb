' Registers AutoCAD commands that produce plan drawings from the current project. Each command
' checks the project, holds the project lock for the whole run and releases it in a Finally block,
' and reports any exception through ErrorHandler instead of letting it reach AutoCAD. The ground
' plan and section plan commands wrap generation in a LevelSheets session, which is ended on
' success and cancelled on failure. The single-pipe section command instead brackets each drawing
' with WrapperCache start and end (or abort) calls, and lets the user drag the generated objects
' into place.
Imports System.Math
Imports WeltaVex.Drawing
Imports WeltaVex.ProjectMan
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports GrEx = Autodesk.AutoCAD.GraphicsInterface

Imports System.Runtime.InteropServices
Imports WeltaVex.Objects.WrapperCache
Imports WeltaVex.Database.DatabaseManager

Imports Atts = Autodesk.AutoCAD.Internal.Utils

Imports WeltaVex.Objects
Imports Autodesk.AutoCAD.Runtime
Imports WeltaVex.Drawing.BlockWeltaVex

Public Class Commands
    ''' <summary>
    ''' Both ground plan commands go through GroundPlans and differ only in the integer handed to
    ''' GroundPlanGenerate: 0 here, 2 for the heating variant.
    ''' </summary>
    <CommandMethod("HCAD_GROUNDPLAN", CommandFlags.Session)> _
    Public Sub GroundPlan()
        Me.GroundPlans(0)
    End Sub
    <CommandMethod("HCAD_GROUNDPLAN_HEATING", CommandFlags.Session)> _
    Public Sub GroundPlan_Heating()
        Me.GroundPlans(2)
    End Sub
    <CommandMethod("HCAD_SECTIONPLAN", CommandFlags.Session)> _
    Public Sub SectionPlan()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Try
            If Not ProjectManager.Instance.CheckProject Then Exit Sub
            Dim myProject = ProjectManager.Instance.Project
            myProject.Lock()
            Try
                Dim sheets As New ProjectManager.LevelSheets(myProject)
                sheets.Start()
                Try
                    ' The replacer is disposed when this Using block ends, so sheets.End runs only
                    ' after generation and disposal have both succeeded.
                    Using docr As New DocumentReplacer(myProject, sheets, False)
                        Dim sc As New SectionPlanGenerator

                        Dim myPipes As List(Of ObjectId) = sc.GenerateSectionPlan(myProject, docr)
                    End Using
                    sheets.End()

                    Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
                    ' A failure to switch to model space or refresh the screen is ignored and does
                    ' not cancel the sheets that were already ended.
                    Try
                        ed.Document.Editor.SwitchToModelSpace()
                        ed.Document.Editor.UpdateScreen()
                    Catch ex As System.Exception
                    End Try


                Catch ex As System.Exception
                    sheets.Cancel()
                    Throw
                End Try
            Finally
                myProject.Unlock()
            End Try
        Catch ex As System.Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    <CommandMethod("HCAD_SECTIONPLANPIPE", CommandFlags.Session)> _
    Public Sub SectionPlanPipe()

        If Not ProjectManager.Instance.CheckProject Then Exit Sub
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Try
            Dim myProject As New ProjectMan.Project
            myProject = ProjectManager.Instance.Project
            myProject.Lock()
            Try
                Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
                Dim optPipes As New PromptEntityOptions("Kérem válasszon egy csövet!")
                Dim resPipes As PromptEntityResult = ed.GetEntity(optPipes)
                ' Cancelling the pick exits here, and the Finally still unlocks the project.
                If resPipes.Status <> PromptStatus.OK Then Exit Sub

                Dim oldDwg As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                ' The source drawing's cache must be running before Retrieve. It is ended after
                ' the replacer is disposed, or aborted and rethrown on any failure.
                WeltaVex.Objects.WrapperCache.Instance.StartCache(oldDwg)
                Try
                    Dim psr As WeltaVex.Objects.Wrapper = WeltaVex.Objects.WrapperCache.Instance.Retrieve(oldDwg, resPipes.ObjectId, False)
                    ' Only a Pipe wrapper is accepted; any other selection, or an entity without a
                    ' wrapper, ends the command through the error message.
                    If psr Is Nothing OrElse Not TypeOf psr Is WeltaVex.Objects.Pipe Then
                        Throw New System.Exception("Nem megfelelő objektum!")
                    End If
                    Dim sctPipe As WeltaVex.Objects.Pipe = psr


                    Using docr As New DocumentReplacer(myProject, oldDwg, sctPipe)

                        Dim newDwg As Autodesk.AutoCAD.ApplicationServices.Document = SectionPlanGenerator.CreateAndOpenDrawing(myProject, False)

                        ' Session commands run outside any document's context, so the new drawing
                        ' is locked explicitly while its own cache, generation and placement run.
                        Using lckDwg As DocumentLock = newDwg.LockDocument
                            WeltaVex.Objects.WrapperCache.Instance.StartCache(newDwg)
                            Try

                                Dim sc As New SectionPlanGenerator

                                Dim myPipes As List(Of ObjectId) = sc.GenerateSectionPlanPipe(myProject, docr, newDwg)

                                DrawingManager.Instance.StartDrawing()
                                Try
                                    ' A non-empty result is handed to ObjectsJig so the user can
                                    ' drag the generated objects into place. An empty or Nothing
                                    ' list skips placement but still ends the drawing.
                                    If myPipes IsNot Nothing AndAlso myPipes.Count > 0 Then
                                        Dim tIds(myPipes.Count - 1) As ObjectId
                                        myPipes.CopyTo(tIds)

                                        Dim pPoints As Editor = DrawingManager.Instance.Document.Editor
                                        Dim jig1 As New ObjectsJig(myPipes)
                                        Dim dres As PromptResult = pPoints.Drag(jig1)

                                    End If
                                    DrawingManager.Instance.EndDrawing()
                                Catch
                                    DrawingManager.Instance.CancelDrawing()
                                End Try
                                WrapperCache.Instance.EndCache(newDwg)
                            Catch ex As System.Exception
                                WrapperCache.Instance.AbortCache(newDwg)
                                Throw
                            End Try
                        End Using

                    End Using
                    WrapperCache.Instance.EndCache(oldDwg)
                Catch ex As System.Exception
                    WrapperCache.Instance.AbortCache(oldDwg)
                    Throw
                End Try

            Finally
                myProject.Unlock()
            End Try
        Catch ex As System.Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' The options dialog comes first; cancelling it returns before the project is checked or
    ''' locked. The dialog's BreakDistance is copied to the generator before generation starts.
    ''' </summary>
    Private Sub GroundPlans(ByVal system__1 As Integer)
        Dim gr As New GroundPlanGenerator

        Dim groundp As New GroundPlan

        If (groundp.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            gr.BreakDistance = groundp.BreakDistance

            ' The previous cursor is saved and restored, rather than reset to the default.
            Dim oldcursor As System.Windows.Forms.Cursor = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            Try
                If Not ProjectManager.Instance.CheckProject Then Return
                Dim myProject = ProjectManager.Instance.Project
                myProject.Lock()
                Try
                    Dim sheets As New ProjectManager.LevelSheets(myProject)
                    sheets.Start()
                    Try
                        gr.GroundPlanGenerate(myProject, sheets, system__1)

                        sheets.End()
                    Catch ex As System.Exception
                        sheets.Cancel()
                        Throw
                    End Try
                Finally
                    myProject.Unlock()
                End Try
            Catch ex As System.Exception
                ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
            End Try
            System.Windows.Forms.Cursor.Current = oldcursor
        End If
    End Sub

End Class
