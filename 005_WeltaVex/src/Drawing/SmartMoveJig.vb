' Interactively moves a set of wrapped drawing objects with a two-stage drag and then applies the
' move through SmartMove. Move runs the steps in order: Prepare builds the mover, doStartPoint and
' doMove each run a drag with the jig in a different Mode, and Displace applies the vector from
' the base point to the final point. Sampler and WorldDraw share m_Point and m_LastPoint, so the
' preview shows the current offset. Once the move is done, CheckOuterConnections links moved
' pipe-system ends to matching connections found at their new positions.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Drawing
Public Class SmartMoveJig
    Inherits DrawJig

	''' <summary>
	''' Built again by Prepare on every Move call, so each move starts from the wrapper set given to
	''' the constructor.
	''' </summary>
	Private smartMover As SmartMove

	Public Enum Mode
		StartPoint
		Move
	End Enum

	Private m_Mode As Mode
	Private m_WrappersParameter As Dictionary(Of ObjectId, WeltaVex.Objects.Wrapper)
	Private m_Editor As Autodesk.AutoCAD.EditorInput.Editor
	''' <summary>
	''' m_Point is the latest sampled cursor point; m_LastPoint is the base point, and the
	''' difference between them is both the preview offset and the final move vector.
	''' </summary>
	Private m_Point As Point3d
	Private m_LastPoint As Point3d

	Private m_Wrappers As List(Of WeltaVex.Objects.Wrapper)

	Public Sub New(ByVal Wrappers As Dictionary(Of Autodesk.AutoCAD.DatabaseServices.ObjectId, WeltaVex.Objects.Wrapper), ByVal Editor As Autodesk.AutoCAD.EditorInput.Editor)
		Me.m_WrappersParameter = Wrappers
		Me.m_Editor = Editor

		' Flat copy of the dictionary's values, which WorldDraw walks on every redraw.
		Me.m_Wrappers = New List(Of WeltaVex.Objects.Wrapper)(Wrappers.Values)

	End Sub

	''' <summary>
	''' Returns False as soon as either drag is cancelled or fails, and in that case nothing is
	''' displaced.
	''' </summary>
	Public Function Move() As Boolean
		Prepare()
		If Not doStartPoint() Then
			Return False
		End If

		If Not doMove() Then
			Return False
		End If

		Displace()

		Return True

	End Function

	Protected Overrides Function Sampler(prompts As Autodesk.AutoCAD.EditorInput.JigPrompts) As Autodesk.AutoCAD.EditorInput.SamplerStatus
		Select Case Me.m_Mode
			Case Mode.StartPoint
				Dim o As New JigPromptPointOptions()
				o.UserInputControls = UserInputControls.Accept3dCoordinates Or UserInputControls.GovernedByOrthoMode
				o.Message = "Mozgatás alappontjának megadása: "
				Dim r As PromptPointResult = prompts.AcquirePoint(o)
				' Reporting NoChange when the cursor has not moved stops a needless redraw.
				If Me.m_Point.Equals(r.Value) Then
					Return SamplerStatus.NoChange
				End If
				' Setting both points while the base point is picked keeps the preview offset at
				' zero, so the objects stay in place until the second stage.
				Me.m_Point = r.Value
				Me.m_LastPoint = Me.m_Point
				Return SamplerStatus.OK
			Case Mode.Move
				Dim o As New JigPromptPointOptions()
				o.UserInputControls = UserInputControls.Accept3dCoordinates Or UserInputControls.GovernedByOrthoMode
				o.Message = "Beillesztési pont megadása: "
				Dim r As PromptPointResult = prompts.AcquirePoint(o)
				If Me.m_Point.Equals(r.Value) Then
					Return SamplerStatus.NoChange
				End If
				' Only m_Point changes now, so WorldDraw draws the objects shifted by the distance
				' from the base point.
				Me.m_Point = r.Value
				Return SamplerStatus.OK
			Case Else
				Return SamplerStatus.Cancel
		End Select
	End Function

	Protected Overrides Function WorldDraw(ByVal draw As Autodesk.AutoCAD.GraphicsInterface.WorldDraw) As Boolean
		' Every object is drawn under one displacement transform, so the database objects are
		' never changed during the preview; PopModelTransform must balance this push.
		draw.Geometry.PushModelTransform(Matrix3d.Displacement(Me.m_LastPoint.GetVectorTo(Me.m_Point)))
		For Each w As WeltaVex.Objects.Wrapper In Me.m_Wrappers

			' Each redraw resolves the wrapper's handle to an ObjectId again and opens the object,
			' and the Using block disposes it after it is drawn.
			Dim id As ObjectId = DrawingManager.Instance.Document.Database.GetObjectId(False, w.Handle, 0)
			Using obj As DBObject = DrawingManager.Instance.GetDBObject(id)
				If Not obj.IsErased Then
					draw.Geometry.Draw(obj)
				End If
			End Using

		Next
		draw.Geometry.PopModelTransform()
		Return True
	End Function

    Private Sub Prepare()
        ' Passing steps -1 means SmartMove never counts rigid moves, so its step limit does not
        ' cut the spread short.
        Me.smartMover = New SmartMove(Me.m_Editor.Document, Me.m_WrappersParameter.Values.ToList, -1)
    End Sub

    Private Function doStartPoint() As Boolean
        Me.m_Mode = Mode.StartPoint
        Dim res As PromptResult = Me.m_Editor.Drag(Me)

        If res.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            Return False
        End If

        Return True

    End Function

    Private Function doMove() As Boolean
        Me.m_Mode = Mode.Move
        Dim res As PromptResult = Me.m_Editor.Drag(Me)

        If res.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Only the wrappers passed to the constructor are checked. For each unconnected end, the first
    ''' connection at the same point that accepts it is joined, and the other candidates are
    ''' ignored.
    ''' </summary>
    Private Sub CheckOuterConnections()
        For Each w As WeltaVex.Objects.Wrapper In Me.m_WrappersParameter.Values
            Dim ps As WeltaVex.Objects.PipeSystem = TryCast(w, WeltaVex.Objects.PipeSystem)
            If ps IsNot Nothing Then
                For i As Integer = 0 To ps.ConnectionCount - 1
                    Dim cc As WeltaVex.Objects.PipeSystemConnection = ps(i)
                    If Not cc.isConnected Then
                        Dim oths As List(Of WeltaVex.Objects.PipeSystemConnection) = DrawingManager.Instance.GetPipeSystemConnectionsAt(cc.Point)
                        For Each o As WeltaVex.Objects.PipeSystemConnection In oths
                            If o.CanConnect(ps, cc, False, False) Then
                                o.Connect(cc)
                                Exit For
                            End If
                        Next
                    End If
                Next
            End If
        Next
    End Sub

    Private Sub Displace()

		' The vector is taken before m_LastPoint is overwritten; with base (0,0,0) and final point
		' (5,2,0), the move is (5,2,0).
		Dim v As Vector3d = Me.m_LastPoint.GetVectorTo(Me.m_Point)
		Me.m_LastPoint = Me.m_Point
		Me.smartMover.Displace(v)
        CheckOuterConnections()

    End Sub

End Class
End Namespace
