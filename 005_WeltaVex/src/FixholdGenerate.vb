' Places FixHold blocks on pipe runs, either one at a time through an interactive command or
' automatically for all runs that start at roof drains. Generate indexes every model-space wrapper
' by handle. CalculateRecursion then walks the connection graph from each drain, carrying the
' start point of the current straight and the fix points collected on it. When the direction
' changes or equipment is reached, DrawSection places the blocks for that straight. Both commands
' run inside StartDrawing/EndDrawing and cancel the drawing session on any failure.
Imports WeltaVex.Objects
Imports WeltaVex.Drawing
Imports WeltaVex.Base
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class FixholdGenerate
        ''' <summary>
        ''' Used only by the parallel test that decides whether the walk stays on the same straight.
        ''' </summary>
        Private Shared T As New Tolerance(0.01, 0.01)
    <Autodesk.AutoCAD.Runtime.CommandMethod("HCAD_FIXHOLD", Autodesk.AutoCAD.Runtime.CommandFlags.Redraw)> _
    Public Shared Sub HCAD_FixHold()
        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        ' EndDrawing is reached only when sign creation succeeds; any exception cancels the
        ' session and is then shown in a message box.
        Try
            DrawingManager.Instance.StartDrawing()
            Try
                Sign.CreateSign(Of FixHold)(ed)
                DrawingManager.Instance.EndDrawing()
            Catch
                DrawingManager.Instance.CancelDrawing()
                Throw
            End Try
        Catch ex As System.Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    <Autodesk.AutoCAD.Runtime.CommandMethod("HCAD_GENERATEFIXHOLD", Autodesk.AutoCAD.Runtime.CommandFlags.Redraw)> _
    Public Shared Sub HCAD_GenerateFixHold()
        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        ' A loop found during generation arrives here as an ApplicationException, cancels the
        ' session and is reported to the user.
        Try
            DrawingManager.Instance.StartDrawing()
            Try
                Generate(DrawingManager.Instance.Document)
                DrawingManager.Instance.EndDrawing()
            Catch
                DrawingManager.Instance.CancelDrawing()
                Throw
            End Try

        Catch ex As System.Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Public Shared Sub Generate(doc As Autodesk.AutoCAD.ApplicationServices.Document)
        If doc Is Nothing Then Exit Sub
        Dim m_Wrappers As New Dictionary(Of Handle, Wrapper)
        Dim m_roofdrains As New List(Of Handle)
        Dim m_Processed As New List(Of Handle)

        Using bt As BlockTable = WrapperCache.Instance.GetDBObject(doc, doc.Database.BlockTableId)
            Using btr As BlockTableRecord = WrapperCache.Instance.GetDBObject(doc, bt(BlockTableRecord.ModelSpace))
                For Each id As ObjectId In btr
                    If Not id.IsValid Then Continue For
                    If id.IsErased Then Continue For
                    Dim w As Wrapper = WrapperCache.Instance.Retrieve(doc, id, False)
                    If w IsNot Nothing Then
                        m_Wrappers.Add(w.Handle, w)
                        If TypeOf w Is RoofDrainPC Then
                            m_roofdrains.Add(w.Handle)
                        End If
                    End If
                Next
            End Using
        End Using
        ' Every roof drain starts a walk from its connection 0. m_Processed is shared by all
        ' drains, so a drain already reached by an earlier drain's walk is skipped.
        For Each roofHandle As Handle In m_roofdrains
            If m_Processed.Contains(roofHandle) Then Continue For
            ' The walk starts at the drain's connection 0, which is also the start point of the
            ' first straight, with an empty fix point list.
            Dim roofconn As PipeSystemConnection = DirectCast(m_Wrappers(roofHandle), RoofDrainPC)(0)
            CalculateRecursion(doc, roofconn, roofconn.Point, New List(Of Point3d), m_Processed, m_Wrappers)
        Next
    End Sub

    Private Shared Sub DrawSection(doc As Autodesk.AutoCAD.ApplicationServices.Document, startPoint As Point3d, endPoint As Point3d, fixPoints As List(Of Point3d))
        Dim vect As Vector3d = startPoint.GetVectorTo(endPoint)
        Dim length As Double = vect.Length
        ' A straight shorter than 2000 drawing units gets no blocks at all, and its tee fix points
        ' are dropped too.
        If length < 2000.0 Then Exit Sub
        FixHold.CreateBlock(doc, startPoint, vect, 0.0)
        FixHold.CreateBlock(doc, endPoint, vect, 0.0)
        ' The caller's list is extended in place, so the start point, the tee points and the end
        ' point form consecutive segments.
        fixPoints.Insert(0, startPoint)
        fixPoints.Add(endPoint)
        For i As Integer = 1 To fixPoints.Count - 1
            Dim sectionLength As Double = fixPoints(i - 1).GetVectorTo(fixPoints(i)).Length
            ' Each segment gets floor(length/10000) evenly spaced inner blocks. A 25000 segment
            ' gets 2 blocks, at 1/3 and 2/3 of its length (about 8333 apart); a 9999 segment gets
            ' none.
            Dim numBlocks As Integer = CInt(Math.Floor(sectionLength / 10000.0))
            vect = fixPoints(i - 1).GetVectorTo(fixPoints(i))
            For j As Integer = 0 To numBlocks - 1
                FixHold.CreateBlock(doc, fixPoints(i - 1) + (vect * ((j + 1) / (numBlocks + 1))), vect, 0.0)
            Next
        Next
    End Sub

    Private Shared Sub CalculateRecursion(doc As Autodesk.AutoCAD.ApplicationServices.Document, lastConnection As PipeSystemConnection, beginPoint As Point3d, fixPoints As List(Of Point3d), ByRef m_Processed As List(Of Handle), ByRef m_Wrappers As Dictionary(Of Handle, Wrapper))
        ' An unconnected end closes the branch without placing any blocks for the straight that
        ' led to it.
        If Not lastConnection.isConnected Then Exit Sub
        Dim current As PipeSystem = DirectCast(m_Wrappers(lastConnection.Connected), PipeSystem)
        Dim ix As Integer = lastConnection.ConnectedIndex
        ' Reaching an element a second time, from this walk or an earlier drain's walk, aborts the
        ' whole run with an ApplicationException.
        If m_Processed.Contains(current.Handle) Then
            Throw New ApplicationException("VAN KÖR!")
        Else
            m_Processed.Add(current.Handle)
        End If
        If TypeOf current Is Tee Then
            Dim teeFitting As Tee = TryCast(current, Tee)
            ' A tee always gets a block at its connection 2 point, pointing from the tee position
            ' toward that point. The point also becomes an intermediate fix point of the running
            ' straight.
            FixHold.CreateBlock(doc, teeFitting(2).Point, teeFitting.Position.GetVectorTo(teeFitting(2).Point), 0.0)
            fixPoints.Add(teeFitting(2).Point)
        End If
        For ic As Integer = 0 To current.ConnectionCount - 1
            If ic <> ix Then
                Dim baseVector As Vector3d = beginPoint.GetVectorTo(lastConnection.Point)
                ' A parallel continuation keeps the same start point and fix points. Otherwise the
                ' straight ends here (tees entered along the main excepted) and a new one starts at this element's entry
                ' point.
                If baseVector.IsParallelTo(current(ix).Point.GetVectorTo(current(ic).Point), T) Then
                    CalculateRecursion(doc, current(ic), beginPoint, fixPoints, m_Processed, m_Wrappers)
                Else
                    ' For a tee, the old straight is drawn only when the walk enters at connection
                    ' 2 and leaves at 0; other non-parallel tee exits start a new straight without
                    ' drawing the old one.
                    If Not TypeOf current Is Tee OrElse (ix = 2 AndAlso ic = 0) Then
                        DrawSection(doc, beginPoint, lastConnection.Point, fixPoints)
                    End If
                    CalculateRecursion(doc, current(ic), current(ix).Point, New List(Of Point3d), m_Processed, m_Wrappers)
                End If
            End If
        Next
        ' Equipment ends the straight, so its entry point becomes the end of the section.
        If TypeOf current Is Equipment Then
            DrawSection(doc, beginPoint, lastConnection.Point, fixPoints)
        End If
    End Sub
End Class
