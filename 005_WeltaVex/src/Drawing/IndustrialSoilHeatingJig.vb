' Drives the interactive placement of an industrial soil heating layout on the polygon of edges
' held by EdgeJig. The user first picks a point on one edge, then drags a base line parallel to
' that edge, and the result becomes a dynamic block insertion. A State value set by the setter
' methods tells Sampler which prompt to issue on each drag; Sampler stores the picked point,
' UpdateBaseLine moves the preview line, and WorldDraw draws it with an optional block.
' IndustrialFloorHeating_Soil_SelectBaseLineAndDistance must run first, because the reference edge
' index and the base line it leaves are read by the distance, length, rotation and naming helpers
' that IndustrialFloorHeating_Soil_PlaceDynamicBlock calls. Several choices depend on
' IsPolygonClockwise and on whether the connection point equals the base line start or end.
Imports System.Math
Imports WeltaVex.Objects
Imports System.Collections.Generic
Imports WeltaVex.Generic
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports WeltaVex.Base
Imports System.Windows.Forms

Namespace Drawing
    ''' <summary>
    ''' Adds to the edge jig a base line parallel to one reference edge, a two-pipe connection
    ''' marker, and the geometry tests (point in polygon, winding, rectangularity) that pick the
    ''' block variant and its rotation.
    ''' </summary>
    Public Class IndustrialSoilHeatingJig
        Inherits EdgeJig

        ''' <summary>
        ''' Index of the edge the base line is measured from. It stays -1 until SetBaseLine runs,
        ''' and every Edge(...) lookup on it in the length, distance and update helpers assumes it
        ''' has been set.
        ''' </summary>
        Private m_IndustrailSoilHeating_BaseLineRefEdgeIndex As Integer = -1
        ''' <summary>
        ''' Preview base line. SetBaseLine adds it to the block table and UpdateBaseLine moves it;
        ''' the connection point is compared with its end points.
        ''' </summary>
        Private m_IndustrailSoilHeating_BaseLine As Line = Nothing
        ''' <summary>
        ''' Point picked in the first drag, flattened to Z = 0. The selection loop accepts it only
        ''' when it lies on one of the edges.
        ''' </summary>
        Private m_IndustrialSoilHeating_BaseLineRefPoint As Point3d = New Point3d
        ''' <summary>
        ''' Point picked in the second drag, flattened to Z = 0. Through IsBaseLineInPolygon it
        ''' decides whether the inside or the outside block variant is used.
        ''' </summary>
        Private m_IndustrialSoilHeating_BaseLinePoint As Point3d = New Point3d
        ''' <summary>
        ''' Distance in drawing units by which the base line overhangs its reference edge at each
        ''' end, so the line is the edge length plus twice this value.
        ''' </summary>
        Private m_IndustrialSoilHeating_BaseLineExtension As Double = 710
        Private m_IndustrailSoilHeating_Block As DBObject = Nothing
        ''' <summary>
        ''' Upper bound for the base line offset when the picked point is outside the polygon. The
        ''' selection function sets it and UpdateBaseLine reads it.
        ''' </summary>
        Private m_IndustrialSoilHeating_dBaseLineLimitDist_Max As Double
        ''' <summary>
        ''' Spacing between the supply and return markers. SetConnPoint stores it; UpdateConPoint
        ''' and SetConnPoint_IndustrialSoil reuse it.
        ''' </summary>
        Private m_dPipeDistance As Double


        Public Sub New(ByVal s As Integer, Optional ByVal fromww As Integer = 0)
            MyBase.New(s, fromww)
        End Sub

        ''' <summary>
        ''' Draws whatever the base jig draws, then the base line and block preview when they exist,
        ''' and returns True in every case.
        ''' </summary>
        Protected Overrides Function WorldDraw(draw As Autodesk.AutoCAD.GraphicsInterface.WorldDraw) As Boolean
            MyBase.WorldDraw(draw)

            If m_IndustrailSoilHeating_BaseLine IsNot Nothing Then
                draw.Geometry.Draw(m_IndustrailSoilHeating_BaseLine)
            End If

            If m_IndustrailSoilHeating_Block IsNot Nothing Then
                draw.Geometry.Draw(m_IndustrailSoilHeating_Block)
            End If

            Return True
        End Function

        ''' <summary>
        ''' Switches the jig to the base line distance prompt and builds a fresh line lying on the
        ''' chosen edge, stretched by the extension at both ends. Example: an edge from (0,0) to
        ''' (1000,0) gives a line from (-710,0) to (1710,0). The line goes on layer 7 and is added
        ''' to the document through WrapperCache.
        ''' </summary>
        Public Overloads Sub SetBaseLine(ByVal p_nIndex As Integer)
            m_State = State.IndustSoilHeating_BaseLine

            Dim ed = Me.Edge(p_nIndex)

            m_IndustrailSoilHeating_BaseLineRefEdgeIndex = p_nIndex

            'Set base point
            Dim vStartPoint = ed.StartPoint
            Dim vEndPoint = ed.EndPoint

            Dim vBaseLine = vStartPoint.GetVectorTo(vEndPoint)
            ' The line of a rejected attempt is erased before its replacement is added.
            If Me.m_IndustrailSoilHeating_BaseLine IsNot Nothing Then Me.m_IndustrailSoilHeating_BaseLine.Erase()
            ' This vector points along the edge, not across it, and its length is the extension.
            ' Subtracting it from the start and adding it to the end lengthens the line.
            Dim vPerpBaseLine = (vBaseLine / vBaseLine.Length) * m_IndustrialSoilHeating_BaseLineExtension

            Me.m_IndustrailSoilHeating_BaseLine = New Line(New Point3d(ed.StartPoint.X - vPerpBaseLine.X,
                                                                           ed.StartPoint.Y - vPerpBaseLine.Y,
                                                                           ed.StartPoint.Z - vPerpBaseLine.Z),
                                                               New Point3d(ed.EndPoint.X + vPerpBaseLine.X,
                                                                           ed.EndPoint.Y + vPerpBaseLine.Y,
                                                                           ed.EndPoint.Z + vPerpBaseLine.Z))

            DrawingManager.Instance.SetLayer(m_IndustrailSoilHeating_BaseLine, 7)

            WrapperCache.Instance.AddToBlockTable(DrawingManager.Instance.Document, m_IndustrailSoilHeating_BaseLine)
            DrawingManager.Instance.UpdateLayer(m_IndustrailSoilHeating_BaseLine)


        End Sub
        ''' <summary>
        ''' Only switches the prompt state; Sampler captures the point itself during the next drag.
        ''' </summary>
        Public Overloads Sub SetBaseLinePoint()
            m_State = State.IndustSoilHeating_BaseLinePoint
        End Sub
        Public Function GetBaseLineRefPoint() As Point3d
            Return Me.m_IndustrialSoilHeating_BaseLineRefPoint
        End Function
        Public Function GetBaseLinePoint() As Point3d
            Return Me.m_IndustrialSoilHeating_BaseLinePoint
        End Function
        Public Function GetBaseLine() As Line
            Return Me.m_IndustrailSoilHeating_BaseLine
        End Function
        ''' <summary>
        ''' Accepts the connection point only when it is within 0.1 units of either base line end;
        ''' otherwise returns False.
        ''' </summary>
        Public Function IndustrialSoilHeating_IsValidConnectionPoint() As Boolean
            If Me.m_IndustrailSoilHeating_BaseLine.StartPoint.DistanceTo(Me.m_ConPoint) < 0.1 Then
                Return True
            End If

            If Me.m_IndustrailSoilHeating_BaseLine.EndPoint.DistanceTo(Me.m_ConPoint) < 0.1 Then
                Return True
            End If

            Return False
        End Function
        ''' <summary>
        ''' Turns the connection marker so it points along the base line, away from the end the
        ''' connection point sits on. GetAngleTo returns only an unsigned angle from 0 to π, so the
        ''' sign of the rotation is unknown and the loop finds it by trial. If the connection point
        ''' equals neither end, nothing is rotated.
        ''' </summary>
        Public Overloads Sub SetConnDirection_IndustrialSoil()

            'Rotation angle
            Dim vBlocksToConnect As Vector3d = Me.m_ConLLine.EndPoint.GetVectorTo(Me.m_ConLLine.StartPoint)
            ' The left marker line starts at the connection point, so its end-to-start vector is
            ' the marker's current pointing direction.
            vBlocksToConnect = vBlocksToConnect.GetNormal()
            Dim vRefBaseLineNormal As Vector3d = New Vector3d()

            ' The reference direction runs from the end that holds the connection point toward the
            ' other end. Example: with the point at StartPoint of a line from (0,0) to (5000,0),
            ' the direction is (1,0).
            If Me.m_ConPoint.Equals(Me.m_IndustrailSoilHeating_BaseLine.StartPoint) Then
                vRefBaseLineNormal = Me.m_IndustrailSoilHeating_BaseLine.StartPoint.GetVectorTo(Me.m_IndustrailSoilHeating_BaseLine.EndPoint)
            ElseIf Me.m_ConPoint.Equals(Me.m_IndustrailSoilHeating_BaseLine.EndPoint) Then
                vRefBaseLineNormal = Me.m_IndustrailSoilHeating_BaseLine.EndPoint.GetVectorTo(Me.m_IndustrailSoilHeating_BaseLine.StartPoint)
            Else
                Return
            End If

            vRefBaseLineNormal = vRefBaseLineNormal.GetNormal()
            Me.m_ConAngle = vRefBaseLineNormal.GetAngleTo(vBlocksToConnect)

            Dim bEqual As Boolean = False
            ' The loop ends only when both directions are codirectional. On a miss the rotation
            ' is undone and the negated angle is applied instead.
            While Not bEqual
                Me.UpdateConAngle(Me.m_ConAngle)

                vBlocksToConnect = Me.m_ConLLine.EndPoint.GetVectorTo(Me.m_ConLLine.StartPoint)
                vBlocksToConnect = vBlocksToConnect.GetNormal()

                bEqual = vRefBaseLineNormal.IsCodirectionalTo(vBlocksToConnect)
                If Not bEqual Then
                    Me.UpdateConAngle(-Me.m_ConAngle)
                    Me.m_ConAngle = -Me.m_ConAngle
                End If

            End While

        End Sub
        ''' <summary>
        ''' Moves the whole supply/return pair one pipe distance toward negative world X in two
        ''' cases: a clockwise polygon with the connection not at the base line start, or a
        ''' counter-clockwise one with it at the start. Example: pipe distance 250 and connection X
        ''' = 1000 move the left marker from 1000 to 750 and the right one from 1250 to 1000, so the
        ''' right marker sits on the connection point. The shift is along world X whatever rotation
        ''' was applied before.
        ''' </summary>
        Public Overloads Sub SetConnPoint_IndustrialSoil()

            Dim vDist As Vector3d = New Vector3d(-Me.m_dPipeDistance, 0, 0)

            If IsPolygonClockwise() Then
                If Not Me.m_ConPoint.Equals(Me.m_IndustrailSoilHeating_BaseLine.StartPoint) Then
                    Me.m_ConLLine.StartPoint += vDist
                    Me.m_ConLLine.EndPoint += vDist
                    Me.m_ConLCircle.Center += vDist

                    Me.m_ConRLine.StartPoint += vDist
                    Me.m_ConRLine.EndPoint += vDist
                    Me.m_ConRCircle.Center += vDist

                End If
            Else
                If Me.m_ConPoint.Equals(Me.m_IndustrailSoilHeating_BaseLine.StartPoint) = True Then
                    Me.m_ConLLine.StartPoint += vDist
                    Me.m_ConLLine.EndPoint += vDist
                    Me.m_ConLCircle.Center += vDist

                    Me.m_ConRLine.StartPoint += vDist
                    Me.m_ConRLine.EndPoint += vDist
                    Me.m_ConRCircle.Center += vDist

                End If
            End If

        End Sub
        ''' <summary>
        ''' WorldDraw draws the stored object on each preview refresh.
        ''' </summary>
        Public Sub SetSoilHeatingBlock(ByRef p_SoilHeatingBlock As DBObject)
            Me.m_IndustrailSoilHeating_Block = p_SoilHeatingBlock
        End Sub
        ''' <summary>
        ''' Recomputes the preview base line from the cursor during the second drag. The offset is
        ''' the perpendicular distance from the point to the reference edge's line. If that offset
        ''' is under 5 units or beyond the allowed range, the method returns and the line keeps its
        ''' last accepted position.
        ''' </summary>
        Private Sub UpdateBaseLine(ByVal p_vNewPoint As Point3d)
            Dim bIsPointInside As Boolean
            Dim dAngle As Double
            Dim dDist As Double
            Dim dDistLimit As Double
            Dim dLength As Double
            Dim dLineLength As Double
            Dim dPerpSign As Integer = 1

            ' The sign picks the side of the edge the line moves to: -1 for inside points and +1
            ' for outside ones, both reversed when the polygon is counter-clockwise.
            bIsPointInside = Me.IsPointInPolygon(p_vNewPoint, Me.GetStraightLineEdgeList)
            If bIsPointInside Then
                dPerpSign = -1
            End If

            If Not Me.IsPolygonClockwise Then
                dPerpSign *= -1
            End If

            Dim edRef = Edge(Me.m_IndustrailSoilHeating_BaseLineRefEdgeIndex)

            Dim vRef As New Vector3d
            vRef = edRef.StartPoint.GetVectorTo(p_vNewPoint)

            Dim vRefBaseLineNormal As New Vector3d
            vRefBaseLineNormal = edRef.StartPoint.GetVectorTo(edRef.EndPoint)
            vRefBaseLineNormal = vRefBaseLineNormal.GetNormal

            ' dDist is the component of vRef along the edge and dAngle the unsigned angle between
            ' them, so Tan(dAngle) * dDist equals |vRef|·sin(dAngle), the perpendicular distance.
            ' Example: edge (0,0)-(10000,0) and cursor (300,2000) give dDist = 300, Tan = 2000/300
            ' and dLength = 2000. Past 90° both factors are negative, so the product stays
            ' non-negative.
            dDist = vRefBaseLineNormal.DotProduct(vRef)
            dAngle = vRefBaseLineNormal.GetAngleTo(vRef)

            dLength = Tan(dAngle) * dDist
            dLineLength = 5

            ' Offsets below the 5-unit minimum are ignored, not clamped.
            If dLength < dLineLength Then Return

            ' Inside the polygon the offset may not exceed the neighbouring edge length minus 5.
            ' The neighbour is the next edge, or the previous one when the reference is the last
            ' edge, the same choice CalcExpansionLength makes. Example: a 6000-long neighbour
            ' allows offsets up to 5995.
            If bIsPointInside Then
                Dim ed As New EdgeStr

                If Me.m_IndustrailSoilHeating_BaseLineRefEdgeIndex = Me.EdgeCount - 1 Then
                    ed = Edge(Me.m_IndustrailSoilHeating_BaseLineRefEdgeIndex - 1)
                Else
                    ed = Edge(Me.m_IndustrailSoilHeating_BaseLineRefEdgeIndex + 1)
                End If

                Dim dEdgeLength As Double
                dEdgeLength = ed.StartPoint.GetVectorTo(ed.EndPoint).Length

                If dLength > dEdgeLength - dLineLength Then Return

            Else

                ' Outside the polygon only the caller-supplied maximum limits the offset.
                If dLength > Me.m_IndustrialSoilHeating_dBaseLineLimitDist_Max Then
                    Return
                End If

            End If

            Dim v As New Vector3d
            Dim vNormal As New Vector3d
            v = edRef.StartPoint.GetVectorTo(edRef.EndPoint)
            vNormal = v.GetNormal * Me.m_IndustrialSoilHeating_BaseLineExtension
            ' Both ends move by the same perpendicular offset and then outward by the extension,
            ' so the line stays parallel to the edge and 1420 units longer than it.
            Me.m_IndustrailSoilHeating_BaseLine.StartPoint = edRef.StartPoint + (dPerpSign * vRefBaseLineNormal.GetPerpendicularVector * dLength) - (vRefBaseLineNormal * Me.m_IndustrialSoilHeating_BaseLineExtension)
            Me.m_IndustrailSoilHeating_BaseLine.EndPoint = edRef.EndPoint + (dPerpSign * vRefBaseLineNormal.GetPerpendicularVector * dLength) + (vRefBaseLineNormal * Me.m_IndustrialSoilHeating_BaseLineExtension)

        End Sub
        ''' <summary>
        ''' Builds the marker at the origin: a 150-long downward supply line ending in a radius-75
        ''' circle, and the same shape one pipe distance to the right for return, each on the layer
        ''' given by its index. Example: pipe distance 250 gives lines at X = 0 and X = 250, both
        ''' ending at Y = -150. UpdateConPoint later moves the shapes to the real connection point.
        ''' </summary>
        Public Overrides Sub SetConnPoint(ByVal p_dPipeDistance As Double, ByVal p_nFloorHeatingSystem_Supply As Integer, ByVal p_nFloorHeatingSystem_Return As Integer)
            Me.m_State = State.ConnPoint
            Me.m_dPipeDistance = p_dPipeDistance

            'Create left line
            Me.m_ConLLine = New Line(New Point3d(0, 0, 0), New Point3d(0, -150, 0))
            DrawingManager.Instance.SetLayer(Me.m_ConLLine, p_nFloorHeatingSystem_Supply)
            'Create left circle
            Me.m_ConLCircle = New Circle(New Point3d(0, -150, 0), Vector3d.ZAxis, 75)
            DrawingManager.Instance.SetLayer(Me.m_ConLCircle, p_nFloorHeatingSystem_Supply)

            'Create right line
            Me.m_ConRLine = New Line(New Point3d(p_dPipeDistance, 0, 0), New Point3d(p_dPipeDistance, -150, 0))
            DrawingManager.Instance.SetLayer(Me.m_ConRLine, p_nFloorHeatingSystem_Return)
            'Create right circle
            Me.m_ConRCircle = New Circle(New Point3d(p_dPipeDistance, -150, 0), Vector3d.ZAxis, 75)
            DrawingManager.Instance.SetLayer(Me.m_ConRCircle, p_nFloorHeatingSystem_Return)

        End Sub
        ''' <summary>
        ''' Rebuilds all four shapes from m_ConPoint with fixed offsets. Any rotation from
        ''' UpdateConAngle or shift from SetConnPoint_IndustrialSoil is replaced by the unrotated
        ''' layout.
        ''' </summary>
        Public Overrides Sub UpdateConPoint()
            'Left line
            Me.m_ConLLine.StartPoint = Me.m_ConPoint + New Vector3d(0, 0, 0)
            Me.m_ConLLine.EndPoint = Me.m_ConPoint + New Vector3d(0, -150, 0)
            'Left circle
            Me.m_ConLCircle.Center = Me.m_ConPoint + New Vector3d(0, -150, 0)

            'Right line
            Me.m_ConRLine.StartPoint = Me.m_ConPoint + New Vector3d(Me.m_dPipeDistance, 0, 0)
            Me.m_ConRLine.EndPoint = Me.m_ConPoint + New Vector3d(Me.m_dPipeDistance, -150, 0)
            'Right circle
            Me.m_ConRCircle.Center = Me.m_ConPoint + New Vector3d(Me.m_dPipeDistance, -150, 0)
        End Sub
        ''' <summary>
        ''' Feeds one cursor sample to the active prompt. The base Sampler runs first and its status
        ''' is discarded, so the state cases below decide the result; unlisted states return OK
        ''' without prompting.
        ''' </summary>
        Protected Overrides Function Sampler(ByVal prompts As Autodesk.AutoCAD.EditorInput.JigPrompts) As Autodesk.AutoCAD.EditorInput.SamplerStatus
            MyBase.Sampler(prompts)

            Select Case Me.m_State
                'Select connection directions
                Case State.IndustSoilHeating_BaseLinePoint
                    Dim PointFromJig As Autodesk.AutoCAD.EditorInput.PromptPointResult
                    Dim jigOpts As New Autodesk.AutoCAD.EditorInput.JigPromptPointOptions()
                    jigOpts.UserInputControls = Autodesk.AutoCAD.EditorInput.UserInputControls.GovernedByOrthoMode Or Autodesk.AutoCAD.EditorInput.UserInputControls.Accept3dCoordinates
                    jigOpts.Message = "Select base line"
                    PointFromJig = prompts.AcquirePoint(jigOpts)

                    ' Z is forced to 0 so the point can be tested against edges in the XY plane.
                    ' Returning NoChange for a repeated point avoids a redraw.
                    Dim newPoint = New Point3d(PointFromJig.Value.X, PointFromJig.Value.Y, 0)

                    If Me.m_IndustrialSoilHeating_BaseLineRefPoint.Equals(newPoint) Then
                        Return Autodesk.AutoCAD.EditorInput.SamplerStatus.NoChange
                    Else
                        Me.m_IndustrialSoilHeating_BaseLineRefPoint = newPoint
                    End If

                    Return Autodesk.AutoCAD.EditorInput.SamplerStatus.OK

                Case State.IndustSoilHeating_BaseLine
                    Dim PointFromJig As Autodesk.AutoCAD.EditorInput.PromptPointResult
                    Dim jigOpts As New Autodesk.AutoCAD.EditorInput.JigPromptPointOptions()
                    jigOpts.UserInputControls = Autodesk.AutoCAD.EditorInput.UserInputControls.GovernedByOrthoMode Or Autodesk.AutoCAD.EditorInput.UserInputControls.Accept3dCoordinates
                    jigOpts.Message = "Set base line distance"
                    PointFromJig = prompts.AcquirePoint(jigOpts)

                    ' Every sample is stored and passed to UpdateBaseLine, even when the line does
                    ' not move. After the drag, GetBaseLinePoint therefore holds the final cursor
                    ' point, not the point of the last accepted line.
                    Dim newPoint = New Point3d(PointFromJig.Value.X, PointFromJig.Value.Y, 0)
                    Me.m_IndustrialSoilHeating_BaseLinePoint = newPoint
                    Me.UpdateBaseLine(newPoint)

                    Return Autodesk.AutoCAD.EditorInput.SamplerStatus.OK

                ' Angle prompt anchored at the connection point. The marker is rotated by the
                ' difference from the stored angle, so successive samples reach the absolute angle
                ' entered. Example: stored 0.3 and new 0.5 rotate by 0.2 and store 0.5.
                Case State.IndustSoilHeating_ConnDirection
                    Dim Ang As Autodesk.AutoCAD.EditorInput.PromptDoubleResult
                    Dim jigOpts As New Autodesk.AutoCAD.EditorInput.JigPromptAngleOptions()

                    jigOpts.UserInputControls = Autodesk.AutoCAD.EditorInput.UserInputControls.GovernedByOrthoMode Or Autodesk.AutoCAD.EditorInput.UserInputControls.Accept3dCoordinates
                    jigOpts.Cursor = Autodesk.AutoCAD.EditorInput.CursorType.Invisible

                    jigOpts.DefaultValue = 0
                    jigOpts.Message = "Enter angle: "
                    jigOpts.BasePoint = Me.m_ConPoint
                    jigOpts.UseBasePoint = True
                    Ang = prompts.AcquireAngle(jigOpts)
                    If Me.m_ConAngle.Equals(Ang.Value) = True Then Return Autodesk.AutoCAD.EditorInput.SamplerStatus.NoChange
                    Me.UpdateConAngle(Ang.Value - Me.m_ConAngle)
                    Me.m_ConAngle = Ang.Value

                    Return Autodesk.AutoCAD.EditorInput.SamplerStatus.OK

                Case Else
                    Return Autodesk.AutoCAD.EditorInput.SamplerStatus.OK
            End Select
        End Function
        ''' <summary>
        ''' Runs the two-stage pick and returns False as soon as either drag ends with a status
        ''' other than OK, and True once both stages succeed. The outer loop repeats the first pick
        ''' until the point lies on an edge. The inner loop repeats the second until the point is
        ''' off every edge, the line is not colinear with the reference edge and its distance
        ''' exceeds the minimum.
        ''' </summary>
        Public Function IndustrialFloorHeating_Soil_SelectBaseLineAndDistance(ByRef p_doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal p_dBaseLineLimitDist_Min As Double, ByVal p_dBaseLineLimitDist_Max As Double) As Boolean
            Dim bEqual As Boolean = False

            Dim pPrRes As Autodesk.AutoCAD.EditorInput.PromptResult = Nothing

            Me.m_IndustrialSoilHeating_dBaseLineLimitDist_Max = p_dBaseLineLimitDist_Max

            While Not bEqual
                Me.SetBaseLinePoint()

                pPrRes = p_doc.Editor.Drag(Me)

                If pPrRes.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                    Return False
                End If

                For nRefBaseLineIndex As Integer = 0 To Me.EdgeCount - 1
                    Dim Fr = Me.Edge(nRefBaseLineIndex)
                    Dim tempLine = New LineSegment3d(Fr.StartPoint, Fr.EndPoint)

                    ' The first edge containing the point becomes the reference, and Exit For
                    ' stops the search, so a point on a shared corner takes the lower index.
                    If tempLine.IsOn(m_IndustrialSoilHeating_BaseLineRefPoint) = True Then

                        bEqual = True

                        Dim cs As CoordinateSystem3d
                        Dim mTemp As Matrix3d
                        Dim csCurrent As Matrix3d

                        Dim vBaseStartPoint As New Vector3d
                        Dim vPerpBase As New Vector3d

                        mTemp = New Matrix3d()
                        vBaseStartPoint = New Vector3d()
                        vPerpBase = New Vector3d()

                        mTemp = Matrix3d.Identity
                        vBaseStartPoint = Fr.EndPoint - Fr.StartPoint
                        vPerpBase = vBaseStartPoint.GetPerpendicularVector

                        cs = mTemp.CoordinateSystem3d
                        ' The UCS gets its origin at the edge start, its X axis along the edge and
                        ' its Y axis across it, so ortho mode in the second drag works along or
                        ' across the edge.
                        mTemp = Matrix3d.AlignCoordinateSystem(cs.Origin, mTemp.CoordinateSystem3d.Xaxis, mTemp.CoordinateSystem3d.Yaxis, mTemp.CoordinateSystem3d.Zaxis,
                                                                Fr.StartPoint, vBaseStartPoint, vPerpBase, mTemp.CoordinateSystem3d.Zaxis)

                        ' The user's UCS is saved here and restored on both the cancel path and
                        ' the success path.
                        csCurrent = p_doc.Editor.CurrentUserCoordinateSystem
                        p_doc.Editor.CurrentUserCoordinateSystem = mTemp

                        'Second pass - find the second point of base line
                        Dim bBasePassBaseLineIsOk As Boolean = False

                        While Not bBasePassBaseLineIsOk

                            ' This puts the base line back on the reference edge before each
                            ' attempt, so a rejected attempt does not keep the last offset. Each
                            ' call replaces the line of the attempt before in the drawing.
                            SetBaseLine(nRefBaseLineIndex)

                            pPrRes = p_doc.Editor.Drag(Me)
                            If pPrRes.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                                p_doc.Editor.CurrentUserCoordinateSystem = csCurrent
                                Return False
                            End If

                            'Check if base line is inside the edge
                            Dim bIsOnEdge As Boolean = False

                            For nBasePassIndex As Integer = 0 To Me.EdgeCount - 1
                                Dim FrTemp = Me.Edge(nBasePassIndex)
                                Dim tempLineBase = New LineSegment3d(FrTemp.StartPoint, FrTemp.EndPoint)

                                ' A point lying on any edge is rejected, not only one on the
                                ' reference edge.
                                If tempLineBase.IsOn(GetBaseLinePoint()) = True Then
                                    bIsOnEdge = True
                                    Exit For
                                End If
                            Next

                            If bIsOnEdge Then
                                Continue While
                            End If

                            'Check if distance is not 0
                            Dim lBaseLine = Me.GetBaseLine()
                            Dim vBaseLine = New Line3d(lBaseLine.StartPoint, lBaseLine.EndPoint)

                            ' A colinear line was never moved off the edge, for example when every
                            ' sample fell below the 5-unit minimum, so the pick is repeated.
                            If tempLine.IsColinearTo(vBaseLine) Then
                                Continue While
                            End If

                            'Check if distance is > then minimal value
                            Dim distance = CalcBaseLineDistance()

                            ' The distance is measured from the line as UpdateBaseLine left it. A
                            ' value equal to the minimum is also rejected.
                            If distance <= p_dBaseLineLimitDist_Min Then
                                Continue While
                            End If

                            Dim isPointInside = Me.IsPointInPolygon(Me.GetBaseLinePoint, Me.GetStraightLineEdgeList)

                            If Not isPointInside Then
                                distance = System.Math.Min(distance, p_dBaseLineLimitDist_Max)
                            End If

                            bBasePassBaseLineIsOk = True
                        End While

                        p_doc.Editor.CurrentUserCoordinateSystem = csCurrent
                        Exit For
                    End If
                Next

            End While

            Return True
        End Function
        ''' <summary>
        ''' Turns the selected base line into a dynamic block. The name encodes inside/outside, a
        ''' side letter and the pipe distance, and per-pipe-distance constants are subtracted from
        ''' the measured lengths to get the custom properties. The empty handle is returned if any
        ''' property is not positive, if AutoCAD throws, or if the handle value is 0; only a real
        ''' handle is recorded on the floor heating object.
        ''' </summary>
        Public Function IndustrialFloorHeating_Soil_PlaceDynamicBlock(ByRef p_Doc As WeltaVex.Base.Document, ByRef p_FloorHeating As FloorHeating_Industrial_Soil) As Handle
            Dim bIsInPolygon As Boolean
            Dim bIsPolygonClockwise As Boolean
            Dim bIsConnPointAtStartPoint As Boolean

            Dim dBaseLineDistance As Double
            Dim dBaseLineLength As Double
            Dim dBaseLineStrechDistance As Double
            Dim dBaseLineStrechLength As Double
            Dim dExpansionLineLength As Double
            Dim dBlockRotationAngle As Double
            Dim dExpandBlockDistance As Double
            Dim dExpandBlockDistanceFromRotation As Double

            Dim sBlockParametersLine As String
            Dim sBlockParameters As String

            Dim col As Autodesk.AutoCAD.DatabaseServices.DBObjectCollection

            Dim params As Autodesk.AutoCAD.DatabaseServices.ResultBuffer

            ' The average of the edge start points, passed to the placement call along with the
            ' rotation angle.
            Dim pCenterPoint As Point3d = Me.CalcCenterPointOfPolygon()

            bIsInPolygon = Me.IsBaseLineInPolygon

            dBaseLineDistance = Me.CalcBaseLineDistance()
            dBaseLineLength = Me.CalcBaseLineLength()
            dExpansionLineLength = Me.CalcExpansionLength()

            bIsPolygonClockwise = Me.IsPolygonClockwise()
            bIsConnPointAtStartPoint = Me.IsConnPointAtBaseLineStartPoint()

            dBlockRotationAngle = Me.CalcBlockRotationAngle()

            Dim hBlock As Handle = Nothing
            Dim sInsName As String = "indu_soil_fh_"

            Dim vPoint As Point3d = Nothing
            If bIsInPolygon Then
                sInsName += "In_"
            Else
                sInsName += "Out_"
            End If

            ' Example: base line point inside a clockwise polygon, connection at the base line
            ' start and pipe distance 250 give "indu_soil_fh_In_R_250", inserted at (length/2,
            ' -expansion/2, 0). The side letter and the sign of the X insertion offset always
            ' change together.
            If bIsPolygonClockwise Then
                If bIsConnPointAtStartPoint Then
                    sInsName += "R_"
                    vPoint = New Point3d(dBaseLineLength / 2, -dExpansionLineLength / 2, 0)
                Else
                    sInsName += "L_"
                    vPoint = New Point3d(-dBaseLineLength / 2, -dExpansionLineLength / 2, 0)
                End If
            Else
                If bIsConnPointAtStartPoint Then
                    sInsName += "L_"
                    vPoint = New Point3d(-dBaseLineLength / 2, -dExpansionLineLength / 2, 0)
                Else
                    sInsName += "R_"
                    vPoint = New Point3d(dBaseLineLength / 2, -dExpansionLineLength / 2, 0)
                End If
            End If

            sInsName &= p_FloorHeating.PipeDistance.ToString
            sBlockParameters = "indu_soil_fh_def_par"

            dBaseLineStrechLength = 0
            dBaseLineStrechDistance = 0
            dExpandBlockDistanceFromRotation = 0

            ' Only pipe distances 200, 250 and 300 have constants; any other value leaves the
            ' stretch length and the rotation offset at 0. The stretch distance is -496 inside the
            ' polygon and 0 outside.
            If bIsInPolygon Then
                dBaseLineStrechDistance = -496

                If p_FloorHeating.PipeDistance = 200 Then
                    dBaseLineStrechLength = 3600
                    dExpandBlockDistanceFromRotation = 3730
                ElseIf p_FloorHeating.PipeDistance = 250 Then
                    dBaseLineStrechLength = 4500
                    dExpandBlockDistanceFromRotation = 4662
                ElseIf p_FloorHeating.PipeDistance = 300 Then
                    dBaseLineStrechLength = 5400
                    dExpandBlockDistanceFromRotation = 5595
                End If
            Else
                If p_FloorHeating.PipeDistance = 200 Then
                    dBaseLineStrechLength = 14800
                ElseIf p_FloorHeating.PipeDistance = 250 Then
                    dBaseLineStrechLength = 18500
                ElseIf p_FloorHeating.PipeDistance = 300 Then
                    dBaseLineStrechLength = 22200
                End If
            End If

            Dim dicCustomProperties As Dictionary(Of String, Double)
            dicCustomProperties = New Dictionary(Of String, Double)

            ' Example inside the polygon with pipe distance 250, base line distance 3000, edge
            ' length 12000 and expansion 8000: Expansion_length = 3338, Base_line_distance = 3496,
            ' Strech_length = 7250, Strech_distance = 7500.
            dicCustomProperties.Add("Expansion_length", dExpansionLineLength - dExpandBlockDistanceFromRotation)
            dicCustomProperties.Add("Base_line_distance", dBaseLineDistance - dBaseLineStrechDistance)
            dicCustomProperties.Add("Strech_length", dBaseLineLength - dBaseLineStrechLength - p_FloorHeating.PipeDistance)
            dicCustomProperties.Add("Strech_distance", dBaseLineLength - dBaseLineStrechLength)

            Dim mat_pos As New Matrix3d
            Dim mat_rot As New Matrix3d

            mat_pos = Matrix3d.Identity
            mat_rot = Matrix3d.Identity

            mat_pos = Matrix3d.Displacement(mat_pos.CoordinateSystem3d.Origin.GetVectorTo(vPoint))

            ' The first property that is not strictly positive shows an error and returns the
            ' still-empty handle before anything is placed.
            For Each keyValue In dicCustomProperties
                If keyValue.Value <= 0 Then
                    MessageBox.Show("Invalid length of base line pipe! Increase the length of base line pipe!", "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return hBlock
                End If
            Next

            ' Only AutoCAD runtime exceptions are caught and reported; other exception types reach
            ' the caller.
            Try
                hBlock = p_Doc.PlaceDynamicBlockByTypeAndParams(sInsName, 0.0, mat_pos, mat_rot, sBlockParameters, dicCustomProperties, False, pCenterPoint, False, dBlockRotationAngle, "0")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                MessageBox.Show(ex.Message, "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return hBlock
            End Try

            If hBlock.Value = 0 Then
                Return hBlock
            End If

            ' Because mat_rot is the identity, this records origin (0,0,0), the Z axis and angle
            ' 0. The real rotation went to the placement call as dBlockRotationAngle.
            p_FloorHeating.SetIndustrialSoilBlock(hBlock, mat_rot.CoordinateSystem3d.Origin, mat_rot.CoordinateSystem3d.Zaxis, Matrix3d.Identity.CoordinateSystem3d.Xaxis.GetAngleTo(mat_rot.CoordinateSystem3d.Xaxis))

            Return hBlock
        End Function
        ''' <summary>
        ''' Ray-casting test. Vertices are shifted so the tested point becomes the origin. Each
        ''' consecutive pair, wrapping last to first, whose Y values straddle 0 crosses the X axis
        ''' at r, and crossings with r &gt; 0 lie on the ray toward +X. An odd count means inside;
        ''' an empty edge list gives False.
        ''' </summary>
        Private Function IsPointInPolygon(ByVal p_pPoint As Point3d, ByRef p_Edges As List(Of Line)) As Boolean
            Dim vVectors As New List(Of Vector3d)
            Dim nIntersections As Integer = 0

            ' Shared end points of adjacent edges collapse in the set, so each vertex appears
            ' once.
            Dim pPointsOfPolygon As New HashSet(Of Point3d)

            If p_Edges.Count = 0 Then Return False

            'Create vector between polygon point and point that must be checked
            For i As Integer = 0 To p_Edges.Count - 1
                pPointsOfPolygon.Add(p_Edges(i).StartPoint)
                pPointsOfPolygon.Add(p_Edges(i).EndPoint)
            Next

            For i As Integer = 0 To pPointsOfPolygon.Count - 1
                vVectors.Add(pPointsOfPolygon(i) - p_pPoint)
            Next

            'Count crossings of the ray from the point
            For i As Integer = 0 To vVectors.Count - 1
                Dim v1 As Vector3d = vVectors(i)
                Dim v2 As Vector3d = vVectors((i + 1) Mod vVectors.Count)

                ' The strict/non-strict pairing counts a vertex lying exactly on the ray once.
                ' Example: for the square (0,0)-(10,10) and point (5,5), the right side crosses at
                ' r = 5 and counts while the left side crosses at r = -5 and does not, so the
                ' count is 1 and the point is inside.
                If v1.Y > 0 And v2.Y <= 0 Or v2.Y > 0 And v1.Y <= 0 Then
                    Dim r As Double = (v2.X * v1.Y - v1.X * v2.Y) / (v1.Y - v2.Y)

                    If r > 0 Then

                        nIntersections += 1
                    End If

                End If
            Next

            Return nIntersections Mod 2 = 1
        End Function
        ''' <summary>
        ''' Tests each consecutive edge pair, wrapping last to first, for a turn within π/36 rad
        ''' (5°) of a right angle, and requires exactly four such turns. Any other edge count fails
        ''' even when every corner is square. A failure shows a message box before returning False.
        ''' </summary>
        Public Function CheckPolygonIsRectangular() As Boolean
            Dim dDeviationAngle As Double = 0.08726646259971647

            Dim e1 As Line
            Dim e2 As Line
            Dim nRightAngles As Integer = 0
            Dim ed As EdgeStr = Nothing
            For cnt As Integer = 0 To Me.EdgeCount - 1

                ed = Me.Edge(cnt)
                e1 = New Line(ed.StartPoint, ed.EndPoint)

                ed = Me.Edge((cnt + 1) Mod Me.EdgeCount)
                e2 = New Line(ed.StartPoint, ed.EndPoint)

                Dim v1 As New Vector3d
                Dim v2 As New Vector3d

                v1 = e1.StartPoint.GetVectorTo(e1.EndPoint)
                v2 = e2.StartPoint.GetVectorTo(e2.EndPoint)

                Dim dAngle As Double = v1.GetAngleTo(v2)

                If Abs(Abs(dAngle) - PI / 2) > dDeviationAngle Then
                    MessageBox.Show("Invalid geometry! The geometry is not rectangle!", "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If

                If Abs(Abs(dAngle) - PI / 2) < dDeviationAngle Then
                    nRightAngles += 1
                End If


            Next

            If Not nRightAngles = 4 Then
                MessageBox.Show("Invalid geometry! The geometry is not rectangle!", "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

            Return True

        End Function
        ''' <summary>
        ''' If the connection point equals neither end, no Return runs and VB returns the Boolean
        ''' default False, the same as for the end point.
        ''' </summary>
        Public Function IsConnPointAtBaseLineStartPoint() As Boolean
            If Me.m_ConPoint.Equals(Me.m_IndustrailSoilHeating_BaseLine.StartPoint) Then
                Return True
            ElseIf Me.m_ConPoint.Equals(Me.m_IndustrailSoilHeating_BaseLine.EndPoint) Then
                Return False
            End If
        End Function
        ''' <summary>
        ''' Derives the block rotation by adding π/2 to m_ConAngle or subtracting it. The block
        ''' direction is -X or +X by the same rules as the name letter (R pairs with -X), and it is
        ''' compared with the direction from the connection end along the base line: acute
        ''' subtracts, obtuse adds. Example: block (1,0) and line direction (1,0) give angle 0 and
        ''' m_ConAngle - π/2. If the connection point equals neither end, 0 is returned.
        ''' </summary>
        Public Function CalcBlockRotationAngle() As Double
            Dim dAngle As Double

            Dim vBlockDirectionVector = New Vector3d
            If Me.IsPolygonClockwise Then
                If Me.m_ConPoint.Equals(Me.m_IndustrailSoilHeating_BaseLine.StartPoint) Then
                    vBlockDirectionVector = New Vector3d(-1, 0, 0)
                Else
                    vBlockDirectionVector = New Vector3d(1, 0, 0)
                End If
            Else
                If Me.m_ConPoint.Equals(Me.m_IndustrailSoilHeating_BaseLine.StartPoint) Then
                    vBlockDirectionVector = New Vector3d(1, 0, 0)
                Else
                    vBlockDirectionVector = New Vector3d(-1, 0, 0)
                End If
            End If


            Dim normal As Vector3d = New Vector3d()
            If Me.m_ConPoint.Equals(Me.m_IndustrailSoilHeating_BaseLine.StartPoint) Then
                normal = Me.m_IndustrailSoilHeating_BaseLine.StartPoint.GetVectorTo(Me.m_IndustrailSoilHeating_BaseLine.EndPoint)
            ElseIf Me.m_ConPoint.Equals(Me.m_IndustrailSoilHeating_BaseLine.EndPoint) Then
                normal = Me.m_IndustrailSoilHeating_BaseLine.EndPoint.GetVectorTo(Me.m_IndustrailSoilHeating_BaseLine.StartPoint)
            Else
                Return 0
            End If

            normal = normal.GetNormal()
            dAngle = normal.GetAngleTo(vBlockDirectionVector)

            ' At a right angle the acute/obtuse test cannot decide. A -X block direction with the
            ' line along ±Y subtracts π/2; every other right-angle case adds it.
            If IsEqual(dAngle, PI / 2, 0.01) Then
                If IsEqual(vBlockDirectionVector.X, -1, 0.01) And IsEqual(normal.Y, 1, 0.01) Or IsEqual(vBlockDirectionVector.X, -1, 0.01) And IsEqual(normal.Y, -1, 0.01) Then
                    Return Me.m_ConAngle - PI / 2
                Else
                    Return Me.m_ConAngle + PI / 2
                End If
            Else
                If dAngle < PI / 2 Then
                    Return Me.m_ConAngle - PI / 2
                Else
                    Return Me.m_ConAngle + PI / 2
                End If
            End If
        End Function
        ''' <summary>
        ''' Inclusive test: a lies within [b - eps, b + eps].
        ''' </summary>
        Public Function IsEqual(ByVal a As Double, ByVal b As Double, Optional eps As Double = 1.0E-02) As Boolean
            Return b - eps <= a And a <= b + eps
        End Function
        ''' <summary>
        ''' Sums (x2 - x1)(y2 + y1) over the chained edges, which equals minus twice the signed
        ''' area, so a positive sum means clockwise. Example: the counter-clockwise square (0,0),
        ''' (10,0), (10,10), (0,10) sums to -200 and gives False; a degenerate zero sum also gives
        ''' False.
        ''' </summary>
        Public Function IsPolygonClockwise() As Boolean
            Dim ed As EdgeStr = Nothing

            Dim dSum As Double = 0

            For cnt As Integer = 0 To Me.EdgeCount - 1

                ed = Me.Edge(cnt)
                dSum += (ed.EndPoint.X - ed.StartPoint.X) * (ed.EndPoint.Y + ed.StartPoint.Y)

            Next

            If dSum > 0 Then
                Return True
            End If

            Return False
        End Function
        ''' <summary>
        ''' Length of the reference edge itself, without the two extensions the drawn base line
        ''' carries.
        ''' </summary>
        Public Function CalcBaseLineLength() As Double
            Dim ed = Me.Edge(Me.m_IndustrailSoilHeating_BaseLineRefEdgeIndex)

            Dim dLength As Double
            dLength = ed.StartPoint.GetVectorTo(ed.EndPoint).Length()

            Return dLength
        End Function
        ''' <summary>
        ''' Length of the neighbouring edge: the next one, or the previous one when the reference is
        ''' the last edge. In a rectangle this side is perpendicular to the base line.
        ''' </summary>
        Public Function CalcExpansionLength() As Double
            Dim ed As EdgeStr = Nothing
            If Me.m_IndustrailSoilHeating_BaseLineRefEdgeIndex = Me.EdgeCount - 1 Then
                ed = Me.Edge(Me.m_IndustrailSoilHeating_BaseLineRefEdgeIndex - 1)
            Else
                ed = Me.Edge(Me.m_IndustrailSoilHeating_BaseLineRefEdgeIndex + 1)
            End If

            Dim dLength As Double
            dLength = ed.StartPoint.GetVectorTo(ed.EndPoint).Length()

            Return dLength
        End Function
        ''' <summary>
        ''' Only end points are copied, so every edge counts as a straight segment in the polygon
        ''' test.
        ''' </summary>
        Private Function GetStraightLineEdgeList() As List(Of Line)
            Dim lines As New List(Of Line)
            For i As Integer = 0 To Me.EdgeCount - 1
                lines.Add(New Line(Me.Edge(i).StartPoint, Me.Edge(i).EndPoint))
            Next
            Return lines
        End Function
        ''' <summary>
        ''' Tests the point picked in the second drag, not the line itself.
        ''' </summary>
        Public Function IsBaseLineInPolygon() As Boolean
            Return Me.IsPointInPolygon(Me.m_IndustrialSoilHeating_BaseLinePoint, Me.GetStraightLineEdgeList)
        End Function
        ''' <summary>
        ''' A plain average of the edge start points, not an area centroid. With no edges, both sums
        ''' are divided by 0 and become NaN.
        ''' </summary>
        Public Function CalcCenterPointOfPolygon() As Point3d
            Dim dSumX As Double = 0
            Dim dSumY As Double = 0

            For nIndex As Integer = 0 To Me.EdgeCount - 1
                Dim ed As EdgeStr = Me.Edge(nIndex)
                dSumX += ed.StartPoint.X
                dSumY += ed.StartPoint.Y
            Next

            dSumX /= Me.EdgeCount
            dSumY /= Me.EdgeCount

            Dim centerPoint As Point3d = New Point3d(dSumX, dSumY, 0)

            Return centerPoint
        End Function
        Public Function CalcBaseLineDistance() As Double
            Dim dDistance As Double
            Dim dAngle As Double
            Dim dLength As Double
            Dim ed As EdgeStr = Me.Edge(Me.m_IndustrailSoilHeating_BaseLineRefEdgeIndex)
            Dim vBase As Vector3d = ed.StartPoint.GetVectorTo(Me.m_IndustrailSoilHeating_BaseLine.GetPointAtParameter(0.5))
            Dim vBaseNormal As Vector3d = ed.StartPoint.GetVectorTo(ed.EndPoint)

            vBaseNormal = vBaseNormal.GetNormal()

            dLength = vBaseNormal.DotProduct(vBase)
            dAngle = vBaseNormal.GetAngleTo(vBase)
            dDistance = Tan(dAngle) * dLength

            Return dDistance
        End Function

    End Class
End Namespace
