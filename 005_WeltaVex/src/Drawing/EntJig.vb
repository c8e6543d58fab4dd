Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Drawing

    ''' <summary>
    ''' Drags an entity that starts at the origin: in Point mode to its insertion point, in
    ''' Direction mode around that point to the direction picked from it.
    ''' </summary>
    Public Class EntJig
        Inherits EntityJig

        Public Enum EntJigMode
            Point
            Direction
        End Enum

        ''' <summary>
        ''' Point mode must run before Direction mode, because the rotation pivots on m_Point, which
        ''' stays at the origin until a point has been dragged.
        ''' </summary>
        Private m_Mode As EntJigMode = EntJigMode.Point
        ''' <summary>
        ''' m_Point and m_Angle are where the entity already is; m_NewPoint and m_NewAngle hold the
        ''' latest sample until Update applies it.
        ''' </summary>
        Private m_Point As Point3d = Point3d.Origin
        Private m_NewPoint As Point3d = Point3d.Origin
        Private m_Angle As Double = 0
        Private m_NewAngle As Double = 0

        Public Sub New(ByVal ent As Entity)
            MyBase.New(ent)
        End Sub

        Public Property Mode As EntJigMode
            Get
                Return m_Mode
            End Get
            Set(ByVal value As EntJigMode)
                m_Mode = value
            End Set
        End Property

        ''' <summary>
        ''' The insertion point reached so far.
        ''' </summary>
        Public ReadOnly Property Point As Point3d
            Get
                Return m_Point
            End Get
        End Property

        ''' <summary>
        ''' Exposes the protected jig entity, so callers can reach it after dragging.
        ''' </summary>
        Public Function GetEntity() As Entity
            Return Entity
        End Function

        Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus
            If m_Mode = EntJigMode.Point Then
                Dim opts As New JigPromptPointOptions
                opts.Message = "Beillesztési pont: "
                Dim r As PromptPointResult = prompts.AcquirePoint(opts)
                If r.Status <> PromptStatus.OK Then Return SamplerStatus.Cancel
                ' Returning NoChange for an unchanged sample stops AutoCAD from calling Update and
                ' redrawing.
                If r.Value.Equals(m_Point) Then Return SamplerStatus.NoChange
                m_NewPoint = r.Value
            Else
                Dim opts As New JigPromptAngleOptions
                opts.Message = "Irány: "
                ' The angle is measured from the insertion point, so the rubber band starts there.
                opts.BasePoint = m_Point
                opts.UseBasePoint = True
                Dim r As PromptDoubleResult = prompts.AcquireAngle(opts)
                If r.Status <> PromptStatus.OK Then Return SamplerStatus.Cancel
                If r.Value = m_Angle Then Return SamplerStatus.NoChange
                m_NewAngle = r.Value
            End If
            Return SamplerStatus.OK
        End Function

        Protected Overrides Function Update() As Boolean
            If m_Mode = EntJigMode.Point Then
                ' Moves by the difference only, since earlier updates already moved the entity;
                ' going from (10,0) to (12,3) displaces it by (2,3).
                Entity.TransformBy(Matrix3d.Displacement(m_Point.GetVectorTo(m_NewPoint)))
                m_Point = m_NewPoint
            Else
                ' Rotates by the change of angle about the insertion point, around the Z axis, so
                ' a sample of 45° after 30° turns the entity a further 15°.
                Entity.TransformBy(Matrix3d.Rotation(m_NewAngle - m_Angle, Vector3d.ZAxis, m_Point))
                m_Angle = m_NewAngle
            End If
            Return True
        End Function

    End Class

End Namespace
