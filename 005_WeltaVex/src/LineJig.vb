' A rubber-band jig for picking two points. In the first state Sampler stores the cursor as
' StartPoint and WorldDraw draws nothing. Once GetEnd switches the state, Sampler stores EndPoint
' and WorldDraw shows a line from the start to it. Calls run one drag, then GetEnd, then another
' drag, since the state never returns to StartPoint.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class LineJig
    Inherits DrawJig

    Public Enum LineJigState
        StartPoint
        EndPoint
    End Enum

    Private _startPoint As Point3d

    Private _endPoint As Point3d

    ''' <summary>
    ''' Defaults to StartPoint, the enum's first value, so a new jig asks for the start point first.
    ''' </summary>
    Private state As LineJigState


    Public Property StartPoint As Point3d
        Set(value As Point3d)
            _startPoint = value
        End Set
        Get
            Return _StartPoint
        End Get
    End Property

    Public Property EndPoint As Point3d
        Set(value As Point3d)
            _endPoint = value
        End Set
        Get
            Return _endPoint
        End Get
    End Property

    Public Sub GetEnd()
        ' Switches Sampler and WorldDraw to the end-point stage; it belongs after the start point
        ' has been dragged.
        state = LineJigState.EndPoint
    End Sub

    Protected Overrides Function Sampler(ByVal prompts As Autodesk.AutoCAD.EditorInput.JigPrompts) As Autodesk.AutoCAD.EditorInput.SamplerStatus

        Select Case state
            Case LineJigState.StartPoint
                ' kezdőpont kérése
                Dim jigOpts As JigPromptPointOptions _
                  = New JigPromptPointOptions()
                jigOpts.UserInputControls = _
                  (UserInputControls.GovernedByOrthoMode Or _
                  UserInputControls.Accept3dCoordinates)
                jigOpts.Cursor = CursorType.NoSpecial
                jigOpts.Message = _
                  "Válasszon beillesztési pontot!"
                Dim res As PromptPointResult = _
                  prompts.AcquirePoint(jigOpts)
                ' The start is stored on every sample, and OK is returned even when the point has
                ' not moved.
                StartPoint = res.Value
            Case LineJigState.EndPoint
                ' végpont kérése
                Dim jigOpts As JigPromptPointOptions _
                  = New JigPromptPointOptions()
                jigOpts.UserInputControls = _
    (UserInputControls.GovernedByOrthoMode Or _
                  UserInputControls.Accept3dCoordinates)
                jigOpts.Message = _
                  "Válasszon beillesztési pontot!"

                Dim res As PromptPointResult = _
                   prompts.AcquirePoint(jigOpts)

                EndPoint = res.Value

                ' An end point within 0.0001 of the start counts as no change, so no zero-length
                ' line is previewed.
                If EndPoint.DistanceTo(StartPoint) < 0.0001 Then
                    Return SamplerStatus.NoChange
                End If
        End Select

        ' Mindig visszatérhetünk OK értékkel
        Return SamplerStatus.OK

    End Function


    Protected Overrides Function WorldDraw(ByVal draw As Autodesk.AutoCAD.GraphicsInterface.WorldDraw) As Boolean

        Select Case state
            Case LineJigState.StartPoint
                Return True
            Case LineJigState.EndPoint
                ' Before GetEnd nothing is drawn and True is returned; afterwards the line is
                ' drawn and WorldLine's result is returned.
                Return draw.Geometry.WorldLine(_startPoint, EndPoint)
        End Select
    End Function

End Class
