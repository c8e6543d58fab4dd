' Moves a group of wrapped drawing objects by a vector and carries the move along connected pipe
' systems. The constructor widens the input set with the drain and heater wrappers linked to roofs
' and rooms. Displace then uses the recursive SetWiden to sort reachable objects into a rigid-move
' list and a list of straight pipes that may stretch instead. A loop promotes pipes to rigid moves
' when they cannot stretch, checks that every rigid item can move, and then applies the moves and
' stretches.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Public Class SmartMove

    Private m_Wrappers As List(Of WeltaVex.Objects.Wrapper)
    Private m_Document As Autodesk.AutoCAD.ApplicationServices.Document
    ''' <summary>
    ''' m_Steps limits how many extra rigid pipe-system moves SetWiden may make; a negative value
    ''' turns the counting off.
    ''' </summary>
    Private m_Steps As Integer
    Private m_CurrentStep As Integer

    Public Sub New(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal wrappers As List(Of WeltaVex.Objects.Wrapper), ByVal steps As Integer)

        Me.m_Document = doc
        Me.m_Wrappers = New List(Of WeltaVex.Objects.Wrapper)
        Me.m_Steps = steps

        'az osztok helyeinek korrekciojahoz: van-e roof/room a kompoziciobol
        'hozza kell adni az osszes hozzakapcsolt level		
        Dim lights As New List(Of WeltaVex.Objects.Wrapper)
        For Each w As WeltaVex.Objects.Wrapper In wrappers
            Me.m_Wrappers.Add(w)
            Dim r As WeltaVex.Objects.Roof = TryCast(w, WeltaVex.Objects.Roof)
            If r IsNot Nothing Then
                ' Handles with value 0 are skipped, and any other handle is looked up through
                ' WrapperCache; a wrapper that cannot be found is ignored.
                For i As Integer = 0 To r.RoofDrainCount - 1
                    Dim rdi As WeltaVex.Objects.RoofDrainItem = r.RoofDrains(i)
                    If rdi.Handle.Value <> 0 Then
                        Dim ww As WeltaVex.Objects.Wrapper = WeltaVex.Objects.WrapperCache.Instance.Retrieve(doc, rdi.Handle, False)
                        If ww IsNot Nothing Then
                            If Not Me.m_Wrappers.Contains(ww) Then
                                lights.Add(ww)
                            End If
                        End If
                    End If
                Next
            End If

            Dim room As WeltaVex.Objects.Room = TryCast(w, WeltaVex.Objects.Room)
            If room IsNot Nothing Then
                For i As Integer = 0 To room.HeaterCount - 1
                    Dim rh As WeltaVex.Objects.HeaterItem = room.Heaters(i)
                    If rh.Handle.Value <> 0 Then
                        Dim ww As WeltaVex.Objects.Wrapper = WeltaVex.Objects.WrapperCache.Instance.Retrieve(doc, rh.Handle, False)
                        If ww IsNot Nothing Then
                            If Not Me.m_Wrappers.Contains(ww) Then
                                lights.Add(ww)
                            End If
                        End If
                    End If
                Next
            End If

        Next
        ' Linked wrappers are collected separately and appended after the loop; the duplicate
        ' check only looks at wrappers added before the check.
        For Each w As WeltaVex.Objects.Wrapper In lights
            Me.m_Wrappers.Add(w)
        Next
    End Sub

	''' <summary>
	''' Returns False if the step limit is exceeded or any rigid item refuses the move, and in those
	''' cases nothing is displaced. Straight pipes that qualify are stretched rather than moved.
	''' </summary>
	Public Function Displace(ByVal displaceBy As Autodesk.AutoCAD.Geometry.Vector3d) As Boolean

        'nezzuk meg a csovezeteket
        Dim disp As New List(Of Handle)
        Dim neww As New List(Of WeltaVex.Objects.Wrapper)
        Dim d As New List(Of WeltaVex.Objects.Wrapper)
        Dim p As New List(Of WeltaVex.Objects.Wrapper)

        ' With steps set to 2 and three wrappers, the counter starts at -3, so the fifth counted
        ' move brings it to 2 and the sixth, reaching 3, exceeds the limit.
        Me.m_CurrentStep = -Me.m_Wrappers.Count
        For Each w As WeltaVex.Objects.Wrapper In Me.m_Wrappers
            ' Here d collects items to move rigidly, p collects stretch candidates, and disp
            ' collects the handles of every visited wrapper.
            Me.SetWiden(displaceBy, w, d, p, neww, disp)
        Next
        Dim more As Boolean = True
        While more
            more = False
            Dim pp As WeltaVex.Objects.Pipe = Nothing
            For Each w As WeltaVex.Objects.Wrapper In p
                pp = TryCast(w, WeltaVex.Objects.Pipe)
				' A pipe that has no visited neighbour at either end (unconnected ends count the
				' same) has nothing to stretch against, so it is promoted to a rigid move.
				If (Not disp.Contains(pp(0).Connected) Or pp(0).Connected.Value = 0) And (Not disp.Contains(pp(1).Connected) Or pp(1).Connected.Value = 0) Then
					more = True '<- ketvegu elem koze esik, mindegy
                Else
					If disp.Contains(pp(0).Connected) Then
						' Not binds tighter than And here. If the end's vector is not
						' codirectional with the move and the pipe is 0.3 long against a 0.28
						' move, then 0.02 < 0.05 and the pipe is promoted rather than shrunk to
						' almost nothing.
						more = Not pp(0).Vector.IsCodirectionalTo(displaceBy) And pp.Length - displaceBy.Length < 0.05
					Else
						more = Not pp(1).Vector.IsCodirectionalTo(displaceBy) And pp.Length - displaceBy.Length < 0.05
					End If
                End If
                If more Then
                    Exit For
                End If
            Next
            If more Then
                ' A promoted pipe moves rigidly, so its neighbours are walked as well, which can
                ' add new candidates; the loop repeats until one full pass promotes nothing.
                p.Remove(pp)
                d.Add(pp)
                For i As Integer = 0 To pp.ConnectionCount - 1
                    Dim cc As WeltaVex.Objects.PipeSystemConnection = pp(i)
                    Dim ww As WeltaVex.Objects.Wrapper = WeltaVex.Objects.WrapperCache.Instance.Retrieve(Me.m_Document, cc.Connected, False)
                    If ww IsNot Nothing Then
                        Me.SetWiden(displaceBy, ww, d, p, neww, disp)
                        If Me.m_CurrentStep > Me.m_Steps Then
                            Return False
                        End If
                    End If
                Next
            End If
        End While

        ' This check applies even if no counting took place; with steps -1 and an empty wrapper
        ' list, the counter is 0 and the call returns False.
        If Me.m_CurrentStep > Me.m_Steps Then
            Return False
        End If

        For Each w As WeltaVex.Objects.Wrapper In neww
            Me.m_Wrappers.Add(w)
        Next

        ' Every rigid item is checked before any of them is changed, so a refusal leaves the
        ' drawing untouched.
        For Each w As WeltaVex.Objects.Wrapper In d
            If Not w.CanDisplace(displaceBy) Then
                Return False
            End If
        Next

        For Each w As WeltaVex.Objects.Wrapper In d
            w.Displace(displaceBy, Me.m_Document)
            w.Modified(Me.m_Document)
        Next
        For Each w As WeltaVex.Objects.Wrapper In p
            Dim pp As WeltaVex.Objects.Pipe = TryCast(w, WeltaVex.Objects.Pipe)
			' A pipe with no moved neighbour, or with moved neighbours at both ends, moves whole.
			' Otherwise only the end at the moved neighbour shifts and the pipe stretches.
			If ((Not disp.Contains(pp(0).Connected) Or pp(0).Connected.Value = 0) And (Not disp.Contains(pp(1).Connected) Or pp(1).Connected.Value = 0)) Or (disp.Contains(pp(0).Connected) And disp.Contains(pp(1).Connected)) Then
				pp.Displace(displaceBy, Me.m_Document)
			Else
				If disp.Contains(pp(0).Connected) Then
					pp.Transform(pp(0).Point + displaceBy, pp(1).Point, Me.m_Document)
				Else
					pp.Transform(pp(0).Point, pp(1).Point + displaceBy, Me.m_Document)
				End If
			End If
            pp.Modified(Me.m_Document)
        Next

        Return True

    End Function

    ''' <summary>
    ''' Recursively sorts w and whatever can be reached from it. Objects that are not pipe systems
    ''' move rigidly and are not followed further, straight pipes lying along the move become
    ''' stretch candidates, and any other pipe system moves rigidly and spreads the walk through its
    ''' connections.
    ''' </summary>
    Private Sub SetWiden(ByVal v As Vector3d, ByVal w As WeltaVex.Objects.Wrapper, ByRef disp As List(Of WeltaVex.Objects.Wrapper), ByRef pipes As List(Of WeltaVex.Objects.Wrapper), ByRef neww As List(Of WeltaVex.Objects.Wrapper), ByRef hs As List(Of Handle))
        ' Returning early for items already sorted stops endless recursion around closed loops of
        ' connected parts.
        If disp.Contains(w) Then
            Return
        End If
        If pipes.Contains(w) Then
            Return
        End If
        ' The handle is recorded for stretch candidates as well, so Displace treats a neighbouring
        ' candidate as visited.
        hs.Add(w.Handle)
        If Not Me.m_Wrappers.Contains(w) Then
            If Not neww.Contains(w) Then
                neww.Add(w)
            End If
        End If

        If Not TypeOf w Is WeltaVex.Objects.PipeSystem Then
            disp.Add(w)
            Return
        End If

		If TypeOf w Is WeltaVex.Objects.Pipe Then
			Dim p As WeltaVex.Objects.Pipe = TryCast(w, WeltaVex.Objects.Pipe)
            If Not p.Arc Then
                ' Only non-arc pipes whose end vector at either end is parallel to the move can
                ' stretch along it; arcs and crossing pipes must move whole.
                If p(0).Vector.IsParallelTo(v) Or p(1).Vector.IsParallelTo(v) Then
                    pipes.Add(p)
                    Return
                End If
            End If
        End If

        disp.Add(w)
        ' Once the limit is passed the walk stops here, and the caller sees the counter and
        ' returns False.
        If Me.m_Steps >= 0 Then
            Me.m_CurrentStep += 1
        End If
        If Me.m_CurrentStep > Me.m_Steps Then
            Return
        End If

        Dim ps As WeltaVex.Objects.PipeSystem = TryCast(w, WeltaVex.Objects.PipeSystem)
        For c As Integer = 0 To ps.ConnectionCount - 1
            Dim ww As WeltaVex.Objects.Wrapper = WeltaVex.Objects.WrapperCache.Instance.Retrieve(Me.m_Document, ps(c).Connected, False)
            If ww IsNot Nothing Then
                Me.SetWiden(v, ww, disp, pipes, neww, hs)
            End If
        Next

        Return

    End Sub

End Class
