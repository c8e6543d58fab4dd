' Stand-in for the host's Editor (EditorInput): prompts are answered by lines typed on the
' stand-in's command line (see Host/CommandLine.vb for the grammar), messages go to the console.

Namespace EditorInput

    ''' <summary>
    ''' Answers each prompt from one line read through Host.CommandLine.ReadInput: the Get methods
    ''' loop until the trimmed line parses, or until it is empty and a default or AllowNone applies,
    ''' and Esc or the end of input ends the prompt with Cancel. The pickfirst set, the last jig
    ''' point and angle, the UCS and the stored view are kept between calls. Jigs go through a
    ''' JigPrompts, which records the answer that Drag reads back.
    ''' </summary>
    Public NotInheritable Class Editor

        Private ReadOnly m_Document As ApplicationServices.Document
        Private m_Implied As DatabaseServices.ObjectId() = New DatabaseServices.ObjectId() {}
        ''' <summary>True while a context menu item is clicked: a selection asked then is the right-clicked objects.</summary>
        Friend InContextMenu As Boolean
        ''' <summary>Where the "cursor" is: the last point and angle answered to a jig.</summary>
        Private m_LastPoint As Geometry.Point3d
        Private m_LastAngle As Double
        ''' <summary>The view last set by SetCurrentView (there is no screen to show it on).</summary>
        Friend CurrentView As DatabaseServices.ViewTableRecord

        ''' <summary>Scale of the view: a screen 1000 pixels high showing the current view's height (1000 units at first).</summary>
        Private ReadOnly Property PixelsPerUnit As Double
            Get
                Return If(CurrentView Is Nothing OrElse CurrentView.Height <= 0, 1.0, 1000 / CurrentView.Height)
            End Get
        End Property

        Public Event SelectionAdded As SelectionAddedEventHandler
        ''' <summary>
        ''' This stub never raises SelectionRemoved, and it raises SelectionAdded once per typed
        ''' GetSelection, with the whole set. AutoCAD raises these events as objects are added to or
        ''' removed from a selection in progress.
        ''' </summary>
        Public Event SelectionRemoved As SelectionRemovedEventHandler

        Friend Sub New(document As ApplicationServices.Document)
            m_Document = document
        End Sub

        Public ReadOnly Property Document As ApplicationServices.Document
            Get
                Return m_Document
            End Get
        End Property

        ''' <summary>The UCS: maps UCS coordinates to world coordinates.</summary>
        Public Property CurrentUserCoordinateSystem As Geometry.Matrix3d = Geometry.Matrix3d.Identity

        Public Sub WriteMessage(message As String)
            Console.Write(message)
        End Sub

        ''' <summary>
        ''' Regen and UpdateScreen only pump pending Windows Forms messages in this stub; in AutoCAD
        ''' they regenerate or refresh the drawing's display.
        ''' </summary>
        Public Sub Regen()
            Global.System.Windows.Forms.Application.DoEvents()
        End Sub

        Public Sub UpdateScreen()
            Global.System.Windows.Forms.Application.DoEvents()
        End Sub

        Public Sub SetCurrentView(view As DatabaseServices.ViewTableRecord)
            CurrentView = view
        End Sub

        ''' <summary>The stand-in shows only model space, so there is nothing to switch.</summary>
        Public Sub SwitchToModelSpace()
        End Sub

        ' ---- typed input ----

        ''' <summary>Next typed answer; Nothing for *cancel* (Esc) or the end of input.</summary>
        Private Shared Function Ask(text As String) As String
            Dim line As String = Host.CommandLine.ReadInput(text)
            If line Is Nothing OrElse line.Trim().Equals("*cancel*", StringComparison.OrdinalIgnoreCase) Then Return Nothing
            Return line.Trim()
        End Function

        Private Shared Sub Invalid(what As String)
            Console.WriteLine("Invalid input: " & what & " expected.")
        End Sub

        Private Shared Function TryNumber(text As String, ByRef value As Double) As Boolean
            Return Double.TryParse(text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, value)
        End Function

        ''' <summary>A point typed as x,y or x,y,z.</summary>
        Friend Shared Function TryPoint(text As String, ByRef p As Geometry.Point3d) As Boolean
            Dim parts As String() = text.Split(","c)
            If parts.Length < 2 OrElse parts.Length > 3 Then Return False
            Dim x, y, z As Double
            If Not TryNumber(parts(0), x) OrElse Not TryNumber(parts(1), y) Then Return False
            If parts.Length = 3 AndAlso Not TryNumber(parts(2), z) Then Return False
            p = New Geometry.Point3d(x, y, z)
            Return True
        End Function

        ''' <summary>The entity with the typed hex handle in this document's drawing, if there is one.</summary>
        Friend Function TryEntity(text As String, ByRef id As DatabaseServices.ObjectId) As Boolean
            Dim value As Long
            If Not Long.TryParse(text, Globalization.NumberStyles.HexNumber, Globalization.CultureInfo.InvariantCulture, value) Then Return False
            Try
                id = m_Document.Database.GetObjectId(False, New DatabaseServices.Handle(value), 0)
                If id.IsNull OrElse id.IsErased Then Return False
                Using tr As DatabaseServices.Transaction = m_Document.Database.TransactionManager.StartTransaction()
                    Return TypeOf tr.GetObject(id, DatabaseServices.OpenMode.ForRead) Is DatabaseServices.Entity
                End Using
            Catch ex As System.Exception
                Return False
            End Try
        End Function

        Public Function GetPoint(options As PromptPointOptions) As PromptPointResult
            Do
                Dim line As String = Ask(options.PromptText())
                If line Is Nothing Then Return New PromptPointResult(PromptStatus.Cancel, Nothing)
                Dim p As Geometry.Point3d
                If line = "" Then
                    If options.AllowNone Then Return New PromptPointResult(PromptStatus.None, Nothing)
                ElseIf TryPoint(line, p) Then
                    Return New PromptPointResult(PromptStatus.OK, p)
                ElseIf options.AllowArbitraryInput Then
                    Return New PromptPointResult(PromptStatus.Keyword, Nothing, line)
                End If
                Invalid("a point x,y[,z]")
            Loop
        End Function

        Public Function GetEntity(options As PromptEntityOptions) As PromptEntityResult
            Do
                Dim line As String = Ask(options.PromptText())
                If line Is Nothing Then Return New PromptEntityResult(PromptStatus.Cancel, Nothing)
                Dim id As DatabaseServices.ObjectId
                If line = "" Then
                    If options.AllowNone Then Return New PromptEntityResult(PromptStatus.None, Nothing)
                ElseIf TryEntity(line, id) Then
                    Return New PromptEntityResult(PromptStatus.OK, id)
                End If
                Invalid("the handle of an entity")
            Loop
        End Function

        Public Function GetInteger(message As String) As PromptIntegerResult
            Return GetInteger(New PromptIntegerOptions(message))
        End Function

        Public Function GetInteger(options As PromptIntegerOptions) As PromptIntegerResult
            Do
                Dim line As String = Ask(options.PromptText())
                If line Is Nothing Then Return New PromptIntegerResult(PromptStatus.Cancel, 0)
                Dim value As Integer
                If line = "" Then
                    If options.HasDefault Then Return New PromptIntegerResult(PromptStatus.OK, options.DefaultValue)
                    If options.AllowNone Then Return New PromptIntegerResult(PromptStatus.None, 0)
                ElseIf Integer.TryParse(line, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, value) Then
                    Return New PromptIntegerResult(PromptStatus.OK, value)
                End If
                Invalid("an integer")
            Loop
        End Function

        Public Function GetDouble(options As PromptDoubleOptions) As PromptDoubleResult
            Do
                Dim line As String = Ask(options.PromptText())
                If line Is Nothing Then Return New PromptDoubleResult(PromptStatus.Cancel, 0)
                Dim value As Double
                If line = "" Then
                    If options.HasDefault Then Return New PromptDoubleResult(PromptStatus.OK, options.DefaultValue)
                    If options.AllowNone Then Return New PromptDoubleResult(PromptStatus.None, 0)
                ElseIf TryNumber(line, value) Then
                    Return New PromptDoubleResult(PromptStatus.OK, value)
                End If
                Invalid("a number")
            Loop
        End Function

        Public Function GetKeywords(options As PromptKeywordOptions) As PromptResult
            Do
                Dim line As String = Ask(options.PromptText())
                If line Is Nothing Then Return New PromptResult(PromptStatus.Cancel)
                If line = "" Then
                    If options.AllowNone Then Return New PromptResult(PromptStatus.None)
                ElseIf options.Keywords.Match(line) IsNot Nothing Then
                    Return New PromptResult(PromptStatus.OK, options.Keywords.Match(line))
                ElseIf options.AllowArbitraryInput Then
                    Return New PromptResult(PromptStatus.OK, line)
                End If
                Invalid("one of the keywords")
            Loop
        End Function

        ' ---- selection ----

        Public Function GetSelection() As PromptSelectionResult
            Return GetSelection(New PromptSelectionOptions())
        End Function

        ''' <summary>A selection typed as hex handles separated by spaces; unknown handles are skipped.</summary>
        Public Function GetSelection(options As PromptSelectionOptions) As PromptSelectionResult
            ' The options argument is ignored by this stub, so settings such as AllowSubSelections
            ' change nothing here, unlike AutoCAD, which honours them.
            If InContextMenu AndAlso m_Implied.Length > 0 Then Return New PromptSelectionResult(PromptStatus.OK, New SelectionSet(m_Implied))
            Dim line As String = Ask("Select objects: ")
            If line Is Nothing Then Return New PromptSelectionResult(PromptStatus.Cancel, Nothing)
            Dim ids As New List(Of DatabaseServices.ObjectId)
            For Each h As String In line.Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                Dim id As DatabaseServices.ObjectId
                If TryEntity(h, id) Then
                    If Not ids.Contains(id) Then ids.Add(id)
                Else
                    Console.WriteLine("No entity with handle " & h & ".")
                End If
            Next
            If ids.Count = 0 Then Return New PromptSelectionResult(PromptStatus.Error, Nothing)
            Dim ss As New SelectionSet(ids)
            RaiseEvent SelectionAdded(Me, New SelectionAddedEventArgs(ss))
            Return New PromptSelectionResult(PromptStatus.OK, ss)
        End Function

        ''' <summary>The pickfirst set, as SetImpliedSelection left it.</summary>
        Public Function SelectImplied() As PromptSelectionResult
            If m_Implied.Length = 0 Then Return New PromptSelectionResult(PromptStatus.Error, Nothing)
            Return New PromptSelectionResult(PromptStatus.OK, New SelectionSet(m_Implied))
        End Function

        Public Sub SetImpliedSelection(selectedObjects As DatabaseServices.ObjectId())
            m_Implied = If(selectedObjects, New DatabaseServices.ObjectId() {})
        End Sub

        ''' <summary>
        ''' Entities of the current space that the filter accepts and that cross the window given by
        ''' two corners in the UCS, seen along the UCS Z axis: a line by its own segment, any other
        ''' entity by its extents (and a curve also by its point closest to the window's centre).
        ''' </summary>
        Public Function SelectCrossingWindow(pt1 As Geometry.Point3d, pt2 As Geometry.Point3d, filter As SelectionFilter) As PromptSelectionResult
            ' AutoCAD finds only objects visible in the current view, while this stub tests every
            ' non-erased entity of the current space, whatever CurrentView holds.
            Dim toUcs As Geometry.Matrix3d = CurrentUserCoordinateSystem.Inverse()
            Dim x0 As Double = Math.Min(pt1.X, pt2.X), x1 As Double = Math.Max(pt1.X, pt2.X)
            Dim y0 As Double = Math.Min(pt1.Y, pt2.Y), y1 As Double = Math.Max(pt1.Y, pt2.Y)
            Dim ids As New List(Of DatabaseServices.ObjectId)
            Dim db As DatabaseServices.Database = m_Document.Database
            Using tr As DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
                Dim space As DatabaseServices.BlockTableRecord = tr.GetObject(db.CurrentSpaceId, DatabaseServices.OpenMode.ForRead)
                For Each id As DatabaseServices.ObjectId In space
                    If id.IsErased Then Continue For
                    Dim ent As DatabaseServices.Entity = TryCast(tr.GetObject(id, DatabaseServices.OpenMode.ForRead), DatabaseServices.Entity)
                    If ent Is Nothing OrElse (filter IsNot Nothing AndAlso Not filter.Accepts(ent)) Then Continue For
                    Dim hit As Boolean
                    If TypeOf ent Is DatabaseServices.Line Then
                        Dim ln As DatabaseServices.Line = ent
                        hit = SegmentCrosses(ln.StartPoint.TransformBy(toUcs), ln.EndPoint.TransformBy(toUcs), x0, y0, x1, y1)
                    Else
                        Dim ext As DatabaseServices.Extents3d
                        Try
                            ext = ent.GeometricExtents
                        Catch ex As System.Exception
                            Continue For
                        End Try
                        Dim a As Geometry.Point3d = ext.MinPoint.TransformBy(toUcs), b As Geometry.Point3d = ext.MaxPoint.TransformBy(toUcs)
                        hit = Math.Min(a.X, b.X) <= x1 AndAlso Math.Max(a.X, b.X) >= x0 AndAlso Math.Min(a.Y, b.Y) <= y1 AndAlso Math.Max(a.Y, b.Y) >= y0
                        If hit AndAlso TypeOf ent Is DatabaseServices.Curve Then
                            Dim c As New Geometry.Point3d((x0 + x1) / 2, (y0 + y1) / 2, 0)
                            Dim q As Geometry.Point3d = CType(ent, DatabaseServices.Curve).GetClosestPointTo(c.TransformBy(CurrentUserCoordinateSystem), False).TransformBy(toUcs)
                            hit = q.X >= x0 AndAlso q.X <= x1 AndAlso q.Y >= y0 AndAlso q.Y <= y1
                        End If
                    End If
                    If hit Then ids.Add(id)
                Next
                tr.Commit()
            End Using
            If ids.Count = 0 Then Return New PromptSelectionResult(PromptStatus.Error, Nothing)
            Return New PromptSelectionResult(PromptStatus.OK, New SelectionSet(ids))
        End Function

        ''' <summary>Whether the segment a-b (XY only) meets the rectangle: clipped against its four sides.</summary>
        Private Shared Function SegmentCrosses(a As Geometry.Point3d, b As Geometry.Point3d, x0 As Double, y0 As Double, x1 As Double, y1 As Double) As Boolean
            Dim t0 As Double = 0, t1 As Double = 1
            Dim dx As Double = b.X - a.X, dy As Double = b.Y - a.Y
            Dim p As Double() = {-dx, dx, -dy, dy}
            Dim q As Double() = {a.X - x0, x1 - a.X, a.Y - y0, y1 - a.Y}
            For i As Integer = 0 To 3
                If p(i) = 0 Then
                    If q(i) < 0 Then Return False
                Else
                    Dim t As Double = q(i) / p(i)
                    If p(i) < 0 Then t0 = Math.Max(t0, t) Else t1 = Math.Min(t1, t)
                    If t0 > t1 Then Return False
                End If
            Next
            Return True
        End Function

        ' ---- jigs ----

        ''' <summary>
        ''' One typed answer: the jig's Sampler acquires it, then the jig draws. The result is the
        ''' answer's status (Cancel also when the Sampler cancels).
        ''' </summary>
        Public Function Drag(jig As Jig) As PromptResult
            Dim prompts As New JigPrompts(Me)
            Dim status As SamplerStatus
            If TypeOf jig Is DrawJig Then
                status = CType(jig, DrawJig).RunSampler(prompts)
            Else
                status = CType(jig, EntityJig).RunSampler(prompts)
            End If
            If prompts.Result Is Nothing Then Return New PromptResult(PromptStatus.Error)
            If status = SamplerStatus.Cancel OrElse prompts.Result.Status = PromptStatus.Cancel Then Return New PromptResult(PromptStatus.Cancel)
            If prompts.Result.Status = PromptStatus.OK Then
                If TypeOf jig Is DrawJig Then CType(jig, DrawJig).Draw(PixelsPerUnit) Else CType(jig, EntityJig).Draw()
            End If
            Return New PromptResult(prompts.Result.Status, prompts.Result.StringResult)
        End Function

        ''' <summary>A typed point (UCS coordinates) as a world point; without Accept3dCoordinates it lies on the UCS plane.</summary>
        Friend Function AcquirePoint(options As JigPromptPointOptions) As PromptPointResult
            Do
                Dim line As String = Ask(options.PromptText())
                If line Is Nothing Then Return New PromptPointResult(PromptStatus.Cancel, m_LastPoint)
                If line = "" Then Return New PromptPointResult(PromptStatus.None, m_LastPoint)
                Dim p As Geometry.Point3d
                If TryPoint(line, p) Then
                    ' Only Accept3dCoordinates is honoured here. GovernedByOrthoMode and the
                    ' Cursor setting are ignored, whereas AutoCAD constrains the point to ortho
                    ' mode when that flag is set.
                    If (options.UserInputControls And UserInputControls.Accept3dCoordinates) = 0 Then p = New Geometry.Point3d(p.X, p.Y, 0)
                    m_LastPoint = p.TransformBy(CurrentUserCoordinateSystem)
                    Return New PromptPointResult(PromptStatus.OK, m_LastPoint)
                End If
                Invalid("a point x,y[,z]")
            Loop
        End Function

        ''' <summary>An angle typed in degrees, or as a point seen from the base point; returned in radians, in the UCS.</summary>
        Friend Function AcquireAngle(options As JigPromptAngleOptions) As PromptDoubleResult
            Do
                Dim line As String = Ask(options.PromptText())
                If line Is Nothing Then Return New PromptDoubleResult(PromptStatus.Cancel, m_LastAngle)
                If line = "" Then
                    If Not options.HasDefault Then Return New PromptDoubleResult(PromptStatus.None, m_LastAngle)
                    m_LastAngle = options.DefaultValue
                    Return New PromptDoubleResult(PromptStatus.OK, m_LastAngle)
                End If
                Dim deg As Double, p As Geometry.Point3d
                If TryNumber(line, deg) Then
                    m_LastAngle = deg * Math.PI / 180
                    Return New PromptDoubleResult(PromptStatus.OK, m_LastAngle)
                ElseIf options.UseBasePoint AndAlso TryPoint(line, p) Then
                    Dim b As Geometry.Point3d = options.BasePoint.TransformBy(CurrentUserCoordinateSystem.Inverse())
                    Dim a As Double = Math.Atan2(p.Y - b.Y, p.X - b.X)
                    m_LastAngle = If(a < 0, a + 2 * Math.PI, a)
                    Return New PromptDoubleResult(PromptStatus.OK, m_LastAngle)
                End If
                Invalid("an angle in degrees" & If(options.UseBasePoint, " or a point", ""))
            Loop
        End Function

    End Class

End Namespace
