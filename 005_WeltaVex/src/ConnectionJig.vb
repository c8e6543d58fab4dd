' Previews and places a connection symbol for two systems: two parallel legs, each a line ending
' in a circle, with each leg on its own system's layer. SetConnPoint builds the four entities
' around the origin at a given height and puts the jig in point mode, where each sample moves the
' legs so the point between them follows the cursor. SetConnDirection then switches to angle mode,
' where samples rotate the group about that point. The call order is SetConnPoint, a drag,
' SetConnDirection, a second drag, then Persist, which writes the entities to the drawing and
' returns their handles.
Option Compare Text
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports WeltaVex.Drawing
Imports WeltaVex.Objects
Imports System

Public Class ConnectionJig
    Inherits DrawJig

#Region "Constructor"
    Public Sub New(ByVal offset As Double, ByVal radius As Double, ByVal distance As Double)
        _offset = offset
        _radius = radius
        _distance = distance
    End Sub
#End Region

#Region "Implementation"
    ''' <summary>
    ''' Leg geometry: each leg runs _offset long in −Y, the legs sit at ±_distance/2 from the
    ''' connection point, and _radius sizes the end circles.
    ''' </summary>
    Private _offset As Double, _radius As Double, _distance As Double
#End Region

#Region "Public functions"
    'Jig functions
    Public ReadOnly Property Angle As Double
        Get
            Return m_ConAngle
        End Get
    End Property

    Public ReadOnly Property Point As Point3d
        Get
            Return m_ConPoint
        End Get
    End Property

    Public ReadOnly Property ConnectionPoint1 As Point3d
        Get
            Return m_ConLCircle.Center
        End Get
    End Property

    Public ReadOnly Property ConnectionPoint2 As Point3d
        Get
            Return m_ConRCircle.Center
        End Get
    End Property

    ''' <summary>
    ''' Unit vector along the legs. At angle 0 it is (cos(−π/2), sin(−π/2), 0) = (0, −1, 0), the −Y
    ''' direction the legs are built in, and it turns with m_ConAngle.
    ''' </summary>
    Public ReadOnly Property ConnectionVector As Vector3d
        Get
            Dim fva As Vector3d = New Vector3d(Math.Cos(m_ConAngle - Math.PI / 2), Math.Sin(m_ConAngle - Math.PI / 2), 0)
            Return fva
        End Get
    End Property

    ''' <summary>
    ''' Creates the entities as if the connection point were the origin, with the left pair on
    ''' system1's layer and the right pair on system2's; the first point-mode sample then moves them
    ''' to the cursor.
    ''' </summary>
    Public Sub SetConnPoint(ByVal system1 As Integer, ByVal system2 As Integer, ByVal height As Double)
        m_Height = height
        DrawingManager.Instance.StartDrawing()
        m_State = State.ConnPoint
        ' Example: _distance 10, _offset 4 and height 2 give a left line from (−5,0,2) to
        ' (−5,−4,2), with its circle centred at (−5,−4,2).
        m_ConLLine = New Line(New Point3d(-_distance / 2, 0, height), New Point3d(-_distance / 2, -_offset, height))
        DrawingManager.Instance.SetLayer(m_ConLLine, system1)
        m_ConLCircle = New Circle(New Point3d(-_distance / 2, -_offset, height), Autodesk.AutoCAD.Geometry.Vector3d.ZAxis, _radius)
        DrawingManager.Instance.SetLayer(m_ConLCircle, system1)

        m_ConRLine = New Line(New Point3d(_distance / 2, 0, height), New Point3d(_distance / 2, -_offset, height))
        DrawingManager.Instance.SetLayer(m_ConRLine, system2)
        m_ConRCircle = New Circle(New Point3d(_distance / 2, -_offset, height), Autodesk.AutoCAD.Geometry.Vector3d.ZAxis, _radius)
        DrawingManager.Instance.SetLayer(m_ConRCircle, system2)

        DrawingManager.Instance.EndDrawing()
    End Sub

    ''' <summary>
    ''' Resets the stored angle to 0. The following UpdateConAngle call therefore rotates by 0 and
    ''' leaves the entities unchanged.
    ''' </summary>
    Public Sub SetConnDirection()
        m_State = State.ConnDirection
        m_ConAngle = 0
        UpdateConAngle(Me.Angle)
    End Sub

    ''' <summary>
    ''' Adds the four entities through WrapperCache, commits once, and returns the handles in the
    ''' order left line, left circle, right line, right circle. It needs SetConnPoint to have
    ''' created the entities first.
    ''' </summary>
    Public Function Persist(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document) As Handle()
        Dim h As List(Of Handle) = New List(Of Handle)
        h.Add(WrapperCache.Instance.AddToBlockTable(doc, m_ConLLine).Handle)
        h.Add(WrapperCache.Instance.AddToBlockTable(doc, m_ConLCircle).Handle)
        h.Add(WrapperCache.Instance.AddToBlockTable(doc, m_ConRLine).Handle)
        h.Add(WrapperCache.Instance.AddToBlockTable(doc, m_ConRCircle).Handle)
        WrapperCache.Instance.CommitCache(doc)
        Return h.ToArray
    End Function

#End Region

#Region "Private functions"
    ''' <summary>
    ''' Recomputes every vertex from the connection point instead of moving by a delta. Point has Z
    ''' 0, so m_Height alone sets the elevation. The positions come out unrotated, so angle mode has
    ''' to follow point mode for m_ConAngle to match the geometry.
    ''' </summary>
    Private Sub UpdateConPoint()
        With m_ConLLine
            .StartPoint = Point + New Vector3d(-_distance / 2, 0, m_Height)
            .EndPoint = Point + New Vector3d(-_distance / 2, -_offset, m_Height)
        End With
        With m_ConLCircle
            .Center = Point + New Vector3d(-_distance / 2, -_offset, m_Height)
        End With

        With m_ConRLine
            .StartPoint = Point + New Vector3d(_distance / 2, 0, m_Height)
            .EndPoint = Point + New Vector3d(_distance / 2, -_offset, m_Height)
        End With
        With m_ConRCircle
            .Center = Point + New Vector3d(_distance / 2, -_offset, m_Height)
        End With
    End Sub

    ''' <summary>
    ''' Rotates all four entities about the connection point around Z by a relative angle.
    ''' TransformBy changes the current geometry, so callers pass the change since the last
    ''' rotation, not the absolute angle.
    ''' </summary>
    Private Sub UpdateConAngle(a As Double)
        m_ConLCircle.TransformBy(Autodesk.AutoCAD.Geometry.Matrix3d.Rotation(a, Autodesk.AutoCAD.Geometry.Vector3d.ZAxis, Point))
        m_ConLLine.TransformBy(Autodesk.AutoCAD.Geometry.Matrix3d.Rotation(a, Autodesk.AutoCAD.Geometry.Vector3d.ZAxis, Point))
        m_ConRCircle.TransformBy(Autodesk.AutoCAD.Geometry.Matrix3d.Rotation(a, Autodesk.AutoCAD.Geometry.Vector3d.ZAxis, Point))
        m_ConRLine.TransformBy(Autodesk.AutoCAD.Geometry.Matrix3d.Rotation(a, Autodesk.AutoCAD.Geometry.Vector3d.ZAxis, Point))
    End Sub

#End Region

#Region "Fields for assessories"
    Private m_ConLLine As Autodesk.AutoCAD.DatabaseServices.Line
    Private m_ConLCircle As Autodesk.AutoCAD.DatabaseServices.Circle
    Private m_ConRLine As Autodesk.AutoCAD.DatabaseServices.Line
    Private m_ConRCircle As Autodesk.AutoCAD.DatabaseServices.Circle

    Private m_State As State

    Private Enum State
        ConnPoint
        ConnDirection
    End Enum

    Private m_ConPoint As Point3d
    Private m_ConAngle As Double
    Private m_Height As Double
#End Region

#Region "Inherited functions"
    Protected Overloads Overrides Function Sampler(ByVal prompts As Autodesk.AutoCAD.EditorInput.JigPrompts) As Autodesk.AutoCAD.EditorInput.SamplerStatus
        Select Case m_State
            Case State.ConnPoint
                Dim pResult As PromptPointResult
                Dim pOptions As JigPromptPointOptions = New JigPromptPointOptions()

                pOptions.UserInputControls = (UserInputControls.Accept3dCoordinates Or UserInputControls.GovernedByOrthoMode)
                pOptions.Message = "Csatlakozási pont megadása: "
                pResult = prompts.AcquirePoint(pOptions)

                ' Dropping the picked Z keeps the connection point at Z 0, so that the later
                ' m_Height offsets are not added to a picked elevation.
                Dim newS As New Point3d(pResult.Value.X, pResult.Value.Y, 0)
                If Me.Point.Equals(newS) Then Return SamplerStatus.NoChange

                m_ConPoint = newS
                UpdateConPoint()
            Case State.ConnDirection
                Dim pResult As PromptDoubleResult
                Dim jppo As JigPromptAngleOptions = New JigPromptAngleOptions()
                jppo.UserInputControls = (UserInputControls.Accept3dCoordinates Or UserInputControls.GovernedByOrthoMode)
                jppo.DefaultValue = 0
                jppo.Message = "Szög: "
                jppo.BasePoint = Me.Point : jppo.UseBasePoint = True
                pResult = prompts.AcquireAngle(jppo)

                ' The rotation is applied as a difference. If the previous sample gave 0.5 rad and
                ' the cursor now gives 0.8 rad, the entities turn by 0.3 rad and m_ConAngle
                ' becomes 0.8.
                Dim DeltaAngle As Double = pResult.Value - Me.Angle
                UpdateConAngle(DeltaAngle)
                m_ConAngle = pResult.Value
        End Select

        Return SamplerStatus.OK
    End Function

    ''' <summary>
    ''' Draws whichever entities exist. Before SetConnPoint all four are Nothing, so nothing is
    ''' drawn.
    ''' </summary>
    Protected Overrides Function WorldDraw(ByVal draw As WorldDraw) As Boolean
        If m_ConLLine IsNot Nothing Then
            draw.Geometry.Draw(m_ConLLine)
        End If
        If m_ConLCircle IsNot Nothing Then
            draw.Geometry.Draw(m_ConLCircle)
        End If

        If m_ConRLine IsNot Nothing Then
            draw.Geometry.Draw(m_ConRLine)
        End If
        If m_ConRCircle IsNot Nothing Then
            draw.Geometry.Draw(m_ConRCircle)
        End If
        Return True
    End Function

#End Region

End Class
