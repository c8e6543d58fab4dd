' Stand-in for the host's jigs (EditorInput): Editor.Drag hands each typed point or angle to the
' jig's Sampler through JigPrompts, then lets the jig draw.

Namespace EditorInput

    ''' <summary>
    ''' JigPrompts forwards each point or angle request to the Editor and keeps the last result for
    ''' Drag. After an OK answer, a DrawJig draws at the current view's scale, and an EntityJig
    ''' draws its entity only when Update returns True.
    ''' </summary>
    Public Enum SamplerStatus
        OK
        NoChange
        Cancel
    End Enum

    Public Enum CursorType
        NoSpecial
        Crosshair
        CrosshairNoRotate
        Invisible
    End Enum

    <Flags>
    Public Enum UserInputControls
        GovernedByOrthoMode = 1
        Accept3dCoordinates = &H80
    End Enum

    Public Class JigPromptOptions
        Inherits PromptOptions

        Public Property UserInputControls As UserInputControls
        Public Property Cursor As CursorType

        Public Sub New()
            MyBase.New("")
        End Sub
    End Class

    Public Class JigPromptGeometryOptions
        Inherits JigPromptOptions

        Public Property BasePoint As Geometry.Point3d
        Public Property UseBasePoint As Boolean
    End Class

    Public Class JigPromptPointOptions
        Inherits JigPromptGeometryOptions
    End Class

    Public Class JigPromptAngleOptions
        Inherits JigPromptGeometryOptions

        Private m_Default As Double
        Friend HasDefault As Boolean

        ''' <summary>Setting a default makes Enter answer with it (radians).</summary>
        Public Property DefaultValue As Double
            Get
                Return m_Default
            End Get
            Set(value As Double)
                m_Default = value
                HasDefault = True
            End Set
        End Property
    End Class

    ''' <summary>What a jig's Sampler asks for; each call reads one typed answer.</summary>
    Public Class JigPrompts
        Private ReadOnly m_Editor As Editor
        ''' <summary>The last answer, which is what Drag returns.</summary>
        Friend Result As PromptResult

        Friend Sub New(editor As Editor)
            m_Editor = editor
        End Sub

        Public Function AcquirePoint(options As JigPromptPointOptions) As PromptPointResult
            Dim r As PromptPointResult = m_Editor.AcquirePoint(options)
            Result = r
            Return r
        End Function

        Public Function AcquireAngle(options As JigPromptAngleOptions) As PromptDoubleResult
            Dim r As PromptDoubleResult = m_Editor.AcquireAngle(options)
            Result = r
            Return r
        End Function
    End Class

    Public MustInherit Class Jig
    End Class

    Public MustInherit Class DrawJig
        Inherits Jig

        Protected MustOverride Function Sampler(prompts As JigPrompts) As SamplerStatus

        Protected Overridable Function WorldDraw(draw As GraphicsInterface.WorldDraw) As Boolean
            Return True
        End Function

        Protected Overridable Sub ViewportDraw(draw As GraphicsInterface.ViewportDraw)
        End Sub

        Friend Function RunSampler(prompts As JigPrompts) As SamplerStatus
            Return Sampler(prompts)
        End Function

        ''' <summary>World drawing first; where it returns False the viewport drawing follows.</summary>
        Friend Sub Draw(pixelsPerUnit As Double)
            If Not WorldDraw(New GraphicsInterface.WorldDraw()) Then ViewportDraw(New GraphicsInterface.ViewportDraw(New GraphicsInterface.Viewport(pixelsPerUnit)))
        End Sub
    End Class

    Public MustInherit Class EntityJig
        Inherits Jig

        Private ReadOnly m_Entity As DatabaseServices.Entity

        Protected Sub New(entity As DatabaseServices.Entity)
            m_Entity = entity
        End Sub

        Protected ReadOnly Property Entity As DatabaseServices.Entity
            Get
                Return m_Entity
            End Get
        End Property

        Protected MustOverride Function Sampler(prompts As JigPrompts) As SamplerStatus
        Protected MustOverride Function Update() As Boolean

        Friend Function RunSampler(prompts As JigPrompts) As SamplerStatus
            Return Sampler(prompts)
        End Function

        Friend Sub Draw()
            If Not Update() Then Return
            Dim wd As New GraphicsInterface.WorldDraw()
            wd.Geometry.Draw(m_Entity)
        End Sub
    End Class

End Namespace
