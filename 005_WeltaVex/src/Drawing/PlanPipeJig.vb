' Drives placing a plan pipe segment in two stages: first a start point, then an end point
' rubber-banded from it. The calls must come in this order: SetStart, run the jig, CheckStart,
' SetEnd, run the jig again, then CheckEnd. SetEnd creates the pipe; Sampler then reshapes it on
' every sample, and WorldDraw redraws it by handle. CheckStart may take the family, diameter and
' system from an existing pipe found at the start point. CheckEnd copies the end point into the
' start field, so a following segment can continue from it. Option Compare Text makes the diameter
' string comparison case-insensitive.
Option Compare Text

Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports WeltaVex.Objects
Imports WeltaVex.Drawing


Namespace Drawing
    Public Class PlanPipeJig
        Inherits DrawJig

#Region "Fields"
        ''' <summary>
        ''' Family, diameter and system used to initialize the new pipe; CheckStart can replace them
        ''' with values confirmed in a dialog.
        ''' </summary>
        Dim m_Family As Integer
        Dim m_Diameter As String
        Dim m_System As Integer
        Private m_Start As Point3d
        Private m_End As Point3d
        ''' <summary>
        ''' Selects what Sampler prompts for; until SetEnd is called it holds its default value,
        ''' Start.
        ''' </summary>
        Private m_State As State
        ''' <summary>
        ''' Created only in SetEnd, so WorldDraw draws nothing before it, and CheckEnd needs SetEnd
        ''' to have run first.
        ''' </summary>
        Private m_Pipe As PlanPipe
#End Region

#Region "Ctor"
        Public Sub New(Family As Integer, Diameter As String, Sys As Integer)
            m_Family = Family
            m_Diameter = Diameter
            m_System = Sys

        End Sub
#End Region

#Region "Methods"

        Public Sub SetStart()
            m_State = State.Start
        End Sub
        Public Sub SetEnd()
            m_State = State.End
            ' Setting the end equal to the start gives a zero-length line, so the pipe exists
            ' before the first mouse move.
            m_End = m_Start
            m_Pipe = New PlanPipe
            m_Pipe.Initialize(m_Family, m_Diameter, m_System)
            m_Pipe.CreateLine(m_Start, m_End)
        End Sub
        Public Function CheckStart() As Boolean

            ' Selects LINE entities at the picked start point; only those the cache wraps as
            ' PlanPipe are considered.
            Dim res = Drawing.DrawingManager.Instance.GetSelection(DrawingManager.Instance.Document.Editor, m_Start, New TypedValue() {New TypedValue(DxfCode.Start, "LINE")})
            If res.Status = PromptStatus.OK Then
                Dim selection = res.Value
                For Each selObj As SelectedObject In selection
                    Dim pipe As PlanPipe = TryCast(WrapperCache.Instance.Retrieve(DrawingManager.Instance.Document, selObj.ObjectId, False), PlanPipe)
                    If pipe IsNot Nothing Then
                        ' A prompt appears only when at least one of the three properties differs;
                        ' a fully matching pipe falls through to Return True with the settings
                        ' unchanged.
                        If Not pipe.Family = m_Family Or Not pipe.Diameter = m_Diameter Or Not pipe.System = m_System Then
                            Select Case MsgBox("Csövet találtam! Szeretné használni?", MsgBoxStyle.YesNoCancel)
                                Case MsgBoxResult.Yes
                                    Dim dialog As New PlanPipeForm
                                    dialog.InitFamily(-1)
                                    dialog.Init(pipe.Family, pipe.Diameter, pipe.System)
                                    ' Cancelling the dialog aborts the placement; on OK the jig
                                    ' adopts the confirmed values, which start out as the found
                                    ' pipe's values.
                                    If DialogResult.OK <> VersionShift.ShowModal(dialog, True) Then
                                        Return False
                                    End If
                                    m_Family = dialog.Family
                                    m_Diameter = dialog.Diameter
                                    m_System = dialog.PipeSystem
                                ' No keeps the jig's own settings and lets placement continue.
                                Case MsgBoxResult.No
                                    Return True
                                Case MsgBoxResult.Cancel
                                    Return False
                            End Select
                        End If
                        ' Only the first PlanPipe in the selection is examined.
                        Return True
                    End If
                Next
            End If
            Return True
        End Function
        Public Function CheckEnd() As Boolean
            ' The end point becomes the start of a possible next segment before the selection
            ' below runs.
            m_Start = m_End
            Dim result As Boolean = False
            Dim res = Drawing.DrawingManager.Instance.GetSelection(DrawingManager.Instance.Document.Editor, m_End, New TypedValue() {New TypedValue(DxfCode.Start, "LINE")})
            If res.Status = PromptStatus.OK Then
                Dim selection = res.Value
                For Each selObj As SelectedObject In selection
                    Dim pipe As PlanPipe = TryCast(WrapperCache.Instance.Retrieve(DrawingManager.Instance.Document, selObj.ObjectId, False), PlanPipe)

                    ' The pipe being drawn also lies at its own end point, so it is excluded by
                    ' handle; True means the segment ended on another pipe.
                    If pipe IsNot Nothing AndAlso Not pipe.Handle.Equals(m_Pipe.Handle) Then
                        result = True
                        Exit For
                    End If
                Next
            End If
            ' Runs whether or not a neighbouring pipe was found.
            m_Pipe.Modified(DrawingManager.Instance.Document)
            Return result
        End Function
#End Region

#Region "Overrides"
        Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus
            If m_State = State.Start Then
                Dim opts As New JigPromptPointOptions
                With opts
                    .UserInputControls = UserInputControls.GovernedByOrthoMode Or UserInputControls.Accept3dCoordinates
                    .Message = "Kezdőpozíció: "
                End With
                Dim p As PromptPointResult = prompts.AcquirePoint(opts)
                ' Returning NoChange when the cursor has not moved skips a redraw.
                If m_Start.Equals(p.Value) Then
                    Return SamplerStatus.NoChange
                End If
                m_Start = p.Value
                Return SamplerStatus.OK
            ElseIf m_State = State.End Then
                Dim opts As New JigPromptPointOptions
                With opts
                    .UserInputControls = UserInputControls.GovernedByOrthoMode Or UserInputControls.Accept3dCoordinates
                    .Message = "Végpozíció: "

                    .BasePoint = m_Start
                    .UseBasePoint = True
                End With
                Dim p As PromptPointResult = prompts.AcquirePoint(opts)
                If m_End.Equals(p.Value) Then
                    Return SamplerStatus.NoChange
                End If
                m_End = p.Value

                ' Reshapes the database pipe on each sample, so WorldDraw always shows its current
                ' geometry.
                m_Pipe.Transform(m_Start, m_End)

                Return SamplerStatus.OK
            End If
        End Function

        Protected Overrides Function WorldDraw(draw As WorldDraw) As Boolean
            If (m_Pipe IsNot Nothing) Then
                ' The object is fetched by handle on each redraw and disposed right after drawing.
                Using Draggable As DBObject = WrapperCache.Instance.GetDBObject(DrawingManager.Instance.Document, m_Pipe.Handle)
                    draw.Geometry.Draw(Draggable)
                End Using
            End If
            Return True
        End Function
#End Region


#Region "Enums"
        Private Enum State
            Start
            [End]
        End Enum

#End Region

    End Class

End Namespace
