' Drags a set of existing drawing objects with the cursor, transforming the database entities
' themselves rather than copies. m_p records where the objects were last moved to and starts at
' the origin, so the objects are expected to sit relative to the origin when the drag begins. Each
' sample moves them by the offset from m_p to the cursor, and WorldDraw reopens and draws them.
Option Compare Text
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports System

Namespace Drawing
Public Class ObjectsJig
    Inherits DrawJig
    Private m_p As Point3d
    Private m_Objs As List(Of ObjectId)

    Public Sub New(ByVal objs As List(Of ObjectId))
        m_Objs = objs
    End Sub

    Protected Overloads Overrides Function Sampler(ByVal prompts As JigPrompts) _
                                      As SamplerStatus

        ' Get the insertion point
        Dim ppr As PromptPointResult
        Dim ppo As JigPromptPointOptions =
            New JigPromptPointOptions()

        ' Set prompt, input controls and cursor
        ppo.UserInputControls =
            (UserInputControls.Accept3dCoordinates Or
             UserInputControls.GovernedByOrthoMode)

        ppo.Cursor = CursorType.Crosshair
        ppo.Message = "Kérem adja meg a beillesztési pontot:"
        ppr = prompts.AcquirePoint(ppo)

        If ppr.Status = PromptStatus.OK Then

            ' Example: with m_p at (0,0,0), a pick at (5,2,0) displaces every object by (5,2,0). A
            ' following pick at (6,2,0) then moves them only by (1,0,0).
            If m_p.Equals(ppr.Value) Then
                Return SamplerStatus.NoChange
            Else
                ' Move the objects to the new point.
                Dim id As ObjectId
                Dim ent As Entity
                For Each id In m_Objs
                    ent = DrawingManager.Instance.GetDBObject(id)
                    ' Each entity is upgraded to write before the transform and is disposed in
                    ' Finally, even if the transform throws.
                    Try
                        ent.UpgradeOpen()
                        ent.TransformBy(Matrix3d.Displacement(m_p.GetVectorTo(ppr.Value)))
                    Finally
                        If ent IsNot Nothing Then
                            ent.Dispose()
                        End If
                    End Try
                Next
                m_p = ppr.Value

                Return SamplerStatus.OK
            End If
        Else
            ' Any prompt status other than OK, such as the user cancelling, ends the drag.
            Return SamplerStatus.Cancel
        End If
    End Function

    Protected Overrides Function WorldDraw(ByVal draw As WorldDraw) As Boolean
        Dim id As ObjectId
        Dim ent As Entity
        For Each id In m_Objs
            ent = DrawingManager.Instance.GetDBObject(id)
            Try
                draw.Geometry.Draw(ent)
            Finally
                If ent IsNot Nothing Then
                    ent.Dispose()
                End If
            End Try
        Next
        Return True
    End Function
End Class
End Namespace
