' Moves an existing entity, found by handle, with the cursor and then rotates it about the world Z
' axis through the placed point. Both stages change the database entity step by step: Sampler
' applies only the displacement or angle change since the previous sample. For this reason the
' stored point and angle must stay in step with the entity. SetDrawAngle switches from placing to
' rotating, and can first lift the entity to an elevation. While rotating, WorldDraw adds red,
' green and blue axis lines for a block reference, sized from a screen-scale factor that
' ViewportDraw recomputes.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Geometry
Imports WeltaVex.Objects
Imports Autodesk.AutoCAD.Colors

Public Class PlaceRotateJig
    Inherits DrawJig

    Private _doc As Autodesk.AutoCAD.ApplicationServices.Document
    ''' <summary>
    ''' Drawing units per screen pixel at the placement point, so the helper axes keep a constant
    ''' length on screen.
    ''' </summary>
    Private m_Norm As Double

    Private m_Handle As Handle
    ''' <summary>
    ''' Not assigned in the constructor, so it starts as Mode.Point, the enum's zero value.
    ''' </summary>
    Dim m_Mode As Mode

    Private m_Point As Point3d
    Private m_Angle As Double

    Public Sub New(ByVal handle As Handle, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        m_Handle = handle
        _doc = doc
    End Sub


#Region "Properties"
    Public ReadOnly Property DrawMode As Mode
        Get
            Return m_Mode
        End Get
    End Property
#End Region

#Region "Methods"

    Public Sub SetDrawPoint()
        m_Mode = Mode.Point
    End Sub

    ''' <summary>
    ''' An elevation of 0 skips the move. Otherwise the displacement has only a Z component, equal
    ''' to elevation minus the current Z: with m_Point at Z 0 and elevation 3, the entity moves up 3
    ''' units.
    ''' </summary>
    Public Sub SetDrawAngle(elevation As Double)
        If Not elevation = 0 Then
            Dim v As Vector3d = m_Point.GetVectorTo(New Point3d(m_Point.X, m_Point.Y, elevation))
            Using P As Entity = TryCast(WrapperCache.Instance.GetDBObject(_doc, m_Handle), Entity)
                P.TransformBy(Matrix3d.Displacement(v))
            End Using
        End If
        m_Mode = Mode.Angle
    End Sub
#End Region

#Region "Overrides"


    Protected Overrides Sub ViewportDraw(ByVal draw As ViewportDraw)
        MyBase.ViewportDraw(draw)
        ' Pixels per drawing unit in X and Y; averaging and inverting gives units per pixel, for
        ' example 4 and 4 pixels give 2 / 8 = 0.25.
        Dim px = draw.Viewport.GetNumPixelsInUnitSquare(m_Point)
        m_Norm = 2 / (px.X + px.Y)
    End Sub


    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus
        If DrawMode = Mode.Point Then
            Dim opts = New JigPromptPointOptions
            With opts
                .UserInputControls = UserInputControls.GovernedByOrthoMode Or UserInputControls.Accept3dCoordinates
                .Cursor = CursorType.Crosshair
                .Message = "Pozíció: "
            End With
            Dim res = prompts.AcquirePoint(opts)
            If m_Point.Equals(res.Value) Then
                Return SamplerStatus.NoChange
            Else
                ' Moves by the difference from the last sampled point, because the entity was
                ' already moved there on the previous sample.
                Dim v = m_Point.GetVectorTo(res.Value)
                m_Point = res.Value
                Using P As Entity = TryCast(WrapperCache.Instance.GetDBObject(_doc, m_Handle), Entity)
                    P.TransformBy(Matrix3d.Displacement(v))
                End Using
                Return SamplerStatus.OK
            End If
        ElseIf DrawMode = Mode.Angle Then
            Dim opts = New JigPromptAngleOptions
            With opts
                .UserInputControls = UserInputControls.GovernedByOrthoMode Or UserInputControls.Accept3dCoordinates
                .Cursor = CursorType.Invisible
                ' m_Angle also starts at 0, so the first rotation is measured from the entity's
                ' orientation when rotating began.
                .DefaultValue = 0
                .Message = "Szög: "
                .BasePoint = m_Point
                .UseBasePoint = True
            End With
            Dim res = prompts.AcquireAngle(opts)
            If m_Angle.Equals(res.Value) Then
                Return SamplerStatus.NoChange
            Else
                Using P As Entity = TryCast(WrapperCache.Instance.GetDBObject(_doc, m_Handle), Entity)
                    ' Rotates only by the change: going from 30 to 45 degrees applies 15 degrees
                    ' about the vertical line through m_Point.
                    P.TransformBy(Matrix3d.Rotation(res.Value - m_Angle, New Vector3d(0, 0, 1), m_Point))
                End Using
                m_Angle = res.Value
                Return SamplerStatus.OK
            End If
        End If
    End Function


    Protected Overrides Function WorldDraw(ByVal draw As WorldDraw) As Boolean
        Using Draggable As Drawable = WrapperCache.Instance.GetDBObject(_doc, m_Handle)
            draw.Geometry.Draw(Draggable)
            Dim blk As BlockReference = TryCast(Draggable, BlockReference)
            ' Axes appear only in the angle stage and only for block references.
            If blk IsNot Nothing AndAlso Not m_Mode = Mode.Point Then
                CreateSupportAxis(draw, Color.FromColor(System.Drawing.Color.Red), Vector3d.XAxis, blk)
                CreateSupportAxis(draw, Color.FromColor(System.Drawing.Color.Green), Vector3d.YAxis, blk)
                CreateSupportAxis(draw, Color.FromColor(System.Drawing.Color.Blue), Vector3d.ZAxis, blk)

            End If
        End Using
    End Function

    Private Sub CreateSupportAxis(draw As WorldDraw, c As Color, v As Vector3d, blk As BlockReference)
        ' Runs from -10 to +50 pixels along the axis in block space; with m_Norm 0.25 that is -2.5
        ' to 12.5 units, before BlockTransform moves, rotates and scales it onto the block.
        Using l As New Line(Point3d.Origin - 10 * m_Norm * v, Point3d.Origin + 50 * m_Norm * v)
            l.Color = c
            l.LineWeight = LineWeight.LineWeight200
            l.TransformBy(blk.BlockTransform)
            draw.Geometry.Draw(l)
        End Using
    End Sub

#End Region

#Region "Enums"

    Public Enum Mode
        Point
        Angle
    End Enum

#End Region


End Class
