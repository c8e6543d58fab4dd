Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports WeltaVex.Objects
Imports WeltaVex.ProjectMan

''' <summary>
''' Draws the projected ground plan of each level sheet on its own sheet under the floor's
''' documentation ("Alaprajz - " or, for heating, "Fűtési alaprajz - " with the drawing's name):
''' the pipes of the water systems (cold, hot, circulation) or of the heating (supply, return)
''' seen from above, each on its system layer. Where two pipes cross, the lower one is broken
''' BreakDistance wide around the crossing; risers, which have no length from above, are left out.
''' </summary>
Public Class GroundPlanGenerator

    Public BreakDistance As Double

    Public Sub GroundPlanGenerate(ByVal project As Project, ByVal sheets As ProjectManager.LevelSheets, ByVal system As Integer)
        Dim systems As Integer() = If(system = PipeSys.HS, New Integer() {PipeSys.HS, PipeSys.HR}, New Integer() {PipeSys.Cold, PipeSys.Hot, PipeSys.Circulate})
        For Each h As String In sheets.Sheets
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = sheets(h)
            ' Each pipe as its two end points with their heights.
            Dim pipes As New List(Of Point3d())
            Dim kinds As New List(Of Integer)
            For Each id As ObjectId In AcadHelper.GetEntities(doc, "")
                Dim p As Pipe = TryCast(WrapperCache.Instance.Retrieve(doc, id, False), Pipe)
                If p IsNot Nothing AndAlso systems.Contains(p.System) AndAlso Not p.Arc Then
                    pipes.Add(New Point3d() {p(0).Point, p(1).Point})
                    kinds.Add(p.System)
                End If
            Next

            Dim floor As String = "", sheet As String = ""
            project.GetHandlesOfDocument(doc, floor, sheet)
            Dim name As String = If(system = PipeSys.HS, "Fűtési alaprajz - ", "Alaprajz - ") & IO.Path.GetFileNameWithoutExtension(doc.Database.Filename)
            Dim plan As ACSMCOMPONENTS19Lib.IAcSmSheet = project.CreateOrReplaceSheet(project.GetDocumentationOfFloor(floor), name)
            Dim newDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.Open(plan.GetLayout.GetFileName, False)
            Using newDoc.LockDocument()
                WrapperCache.Instance.StartCache(newDoc)
                Try
                    For i As Integer = 0 To pipes.Count - 1
                        DrawBroken(newDoc, pipes, i, kinds(i))
                    Next
                    WrapperCache.Instance.EndCache(newDoc)
                Catch
                    WrapperCache.Instance.AbortCache(newDoc)
                    Throw
                End Try
            End Using
        Next
        project.RefreshTree()
    End Sub

    ''' <summary>
    ''' Draws pipe i from above, leaving a gap wherever a pipe crosses over it (at the same height
    ''' the later pipe is broken).
    ''' </summary>
    Private Sub DrawBroken(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal pipes As List(Of Point3d()), ByVal i As Integer, ByVal system As Integer)
        Dim a As Point3d = Flat(pipes(i)(0)), b As Point3d = Flat(pipes(i)(1))
        Dim length As Double = a.DistanceTo(b)
        If length < 0.001 Then Return
        Dim gaps As New List(Of Double)
        For j As Integer = 0 To pipes.Count - 1
            If j = i Then Continue For
            Dim c As Point3d = Flat(pipes(j)(0)), d As Point3d = Flat(pipes(j)(1))
            Dim r As Vector3d = a.GetVectorTo(b), s As Vector3d = c.GetVectorTo(d)
            Dim den As Double = r.X * s.Y - r.Y * s.X
            If Math.Abs(den) < 0.000000001 Then Continue For
            Dim ac As Vector3d = a.GetVectorTo(c)
            Dim t As Double = (ac.X * s.Y - ac.Y * s.X) / den, u As Double = (ac.X * r.Y - ac.Y * r.X) / den
            ' Only a crossing inside both pipes counts; pipes meeting at an end are joined.
            If t <= 0.000001 OrElse t >= 0.999999 OrElse u <= 0.000001 OrElse u >= 0.999999 Then Continue For
            Dim zi As Double = pipes(i)(0).Z + t * (pipes(i)(1).Z - pipes(i)(0).Z)
            Dim zj As Double = pipes(j)(0).Z + u * (pipes(j)(1).Z - pipes(j)(0).Z)
            If zi < zj OrElse (zi = zj AndAlso i > j) Then gaps.Add(t * length)
        Next
        gaps.Sort()
        Dim from As Double = 0
        For Each g As Double In gaps.Concat({length + BreakDistance / 2})
            Dim [to] As Double = Math.Min(g - BreakDistance / 2, length)
            If [to] > from Then AcadHelper.AddLine(a + (b - a) * (from / length), a + (b - a) * ([to] / length), system, doc, "")
            from = Math.Max(from, g + BreakDistance / 2)
        Next
    End Sub

    Private Shared Function Flat(ByVal p As Point3d) As Point3d
        Return New Point3d(p.X, p.Y, 0)
    End Function

End Class
