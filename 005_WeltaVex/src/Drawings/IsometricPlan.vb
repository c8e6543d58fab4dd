' Builds isometric drawings, or in ground mode a projected ground plan, of the pipe networks fed
' by each RoofDrainPC in the current project drawing. Generate shows the settings form and calls
' InnerGenerate. For each RoofDrainPC, InnerGenerate makes a project sheet and clones the drains,
' the fixholds, and the pipes and fittings whose System is 8 into that sheet's drawing. It then
' rewires the clones' connection handles and walks the network from the RoofDrainPC with
' ModifyRecursion. The walk rescales each straight pipe by a length band value from the form,
' carries the length change as a displacement to everything downstream, moves elements through
' m_Matrix and re-seats fixholds at their recorded fraction along their pipe. Handle-keyed lists
' and dictionaries record what was copied and what the walk reached, and RemoveUnprocessed erases
' the rest; in ground mode all strands share one sheet and one set of this state.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports WeltaVex.Objects
Imports WeltaVex.ProjectMan
Imports Autodesk.AutoCAD.Runtime
Imports System.Windows.Forms

Namespace Drawings
Partial Public Class IsometricPlan
    ''' <summary>
    ''' Shared tolerance of 1e-10 for point and vector tests; the horizontal checks compare Z
    ''' differences against its EqualPoint, so a pipe whose ends differ in Z by more than 1e-10 is
    ''' treated as vertical.
    ''' </summary>
    Protected T As Tolerance
    Dim m_Project As WeltaVex.ProjectMan.Project
    Dim m_Editor As Editor
    ''' <summary>
    ''' Applied to every moved point: identity in ground mode, otherwise the isometric transform
    ''' built in the constructor.
    ''' </summary>
    Dim m_Matrix As Matrix3d
    Dim m_Document As Autodesk.AutoCAD.ApplicationServices.Document
    ''' <summary>
    ''' True for the projected ground plan, where only one sheet is made and the per-sheet state
    ''' below is shared by all RoofDrainPCs.
    ''' </summary>
    Dim m_Ground As Boolean
    ''' <summary>
    ''' Handles the walk reached or already dealt with (start points, placed or erased fixholds);
    ''' ModifyRecursion raises an exception on meeting one again, and RemoveUnprocessed erases
    ''' copied pipes, equipment and fixholds missing from it.
    ''' </summary>
    Dim m_PipeSystemProcessed As List(Of Handle)
    ''' <summary>
    ''' Wrappers of every wrapped entity in the sheet drawing's model space, keyed by their handles
    ''' in that drawing; filled by CorrectHandles and written back after each pipe change.
    ''' </summary>
    Dim m_Wrappers As Dictionary(Of Handle, Wrapper)
    ''' <summary>
    ''' Straight VacuumPipes only; arc VacuumPipes are listed in m_Fittings instead.
    ''' </summary>
    Dim m_Pipes As List(Of Handle)
    Dim m_Fittings As List(Of Handle)
    Dim m_Equipments As List(Of Handle)
    Dim m_RoofDrainPCs As List(Of Handle)
    Dim m_FixHolds As List(Of Handle)
    Dim m_FittingsToDelete As List(Of Fitting)
    Dim Form As IsometricPlanForm
    Dim NewDocument As Autodesk.AutoCAD.ApplicationServices.Document
    ''' <summary>
    ''' Form.Unit divided by 1000; RedimensionPipe multiplies the chosen band value by it to get a
    ''' pipe's scale factor, e.g. a Unit of 500 gives 0.5.
    ''' </summary>
    Dim Mult As Double
    Dim m_PipePipes As Dictionary(Of Handle, List(Of Handle))
    Dim m_FixHoldPipes As Dictionary(Of Handle, Handle)
    ''' <summary>
    ''' Per parent pipe handle, its fixhold handles; index i here matches index i in
    ''' m_FixHoldPositions for the same pipe, since both are appended together.
    ''' </summary>
    Dim m_PipeFixHolds As Dictionary(Of Handle, List(Of Handle))
    ''' <summary>
    ''' Per parent pipe handle, each fixhold's distance from the pipe's connection 0 point divided
    ''' by the pipe's end-to-end distance, measured before any transform.
    ''' </summary>
    Dim m_FixHoldPositions As Dictionary(Of Handle, List(Of Double))

    ''' <summary>
    ''' Stores the editor, its document and the mode, and builds the tolerance and m_Matrix that
    ''' every geometric test and move in the walk relies on.
    ''' </summary>
    Public Sub New(ByVal editor As Editor, ByVal ground As Boolean)
        m_Editor = editor
        m_Document = editor.Document
        m_Ground = ground
        T = New Tolerance(0.0000000001, 0.0000000001)
        ' The projected ground plan keeps plan positions. The isometric view turns the network so
        ' that, seen from above, X and Y run at 30 degrees and Z runs up the sheet, at true length.
        m_Matrix = Matrix3d.Identity
        If Not ground Then
            ' Scaling by sqrt(1.5) gives each axis unit length when seen from above: X (1,0,0)
            ' maps to about (0.866, 0.5, -0.707), Y to (-0.866, 0.5, -0.707) and Z to (0, 1,
            ' 0.707), so a 1000 long run along any axis shows 1000 long on the sheet.
            m_Matrix = Matrix3d.Scaling(Math.Sqrt(1.5), Point3d.Origin) * Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis, Point3d.Origin,
                New Vector3d(Math.Sqrt(0.5), 1 / Math.Sqrt(6), -1 / Math.Sqrt(3)), New Vector3d(-Math.Sqrt(0.5), 1 / Math.Sqrt(6), -1 / Math.Sqrt(3)), New Vector3d(0, 2 / Math.Sqrt(6), 1 / Math.Sqrt(3)))
        End If
    End Sub

    ''' <summary>
    ''' Does nothing without an editor, a document or an open project. The project stays locked
    ''' while the form is shown and the drawings are built; the Finally blocks unlock it, dispose
    ''' the form and restore the cursor even when the dialog is cancelled or generation throws, but
    ''' the project tree is refreshed only after a completed run.
    ''' </summary>
    Public Sub Generate()
        If m_Editor Is Nothing Then Exit Sub
        If m_Document Is Nothing Then Exit Sub
        'Ha nincs egyelre projekt nem folytatjuk.
        If Not ProjectManager.Instance.CheckProject Then Exit Sub
        Dim c As Cursor = Cursor.Current
        Try
            'Legyen ora kurzor
            Cursor.Current = Cursors.WaitCursor
            'Lekerdezzuk a projektet
            m_Project = ProjectManager.Instance.Project
            m_Project.Lock()
            Try
                Form = New IsometricPlanForm
                If Not m_Ground Then
                    ' The form's values (band lengths, Unit, BlockMult, HoriHori) are read
                    ' throughout the walk, so the form stays alive until InnerGenerate returns.
                    Form.Initialize()

                Else
                    Form.InitializeNoTransform()
                End If
                If Form.ShowDialog <> DialogResult.OK Then
                    Exit Sub
                End If
                Mult = Form.Unit / 1000
                InnerGenerate()
                'Vegul frissitjuk a ProjectTree-t
                m_Project.RefreshTree()
            Finally
                m_Project.Unlock()
                If Not Form Is Nothing Then Form.Dispose()
            End Try

        Finally
            'Visszaallitjuk az alapertelmezett kurzor kepet.
            Cursor.Current = c
        End Try
    End Sub

    ''' <summary>
    ''' Returns name itself if unused, otherwise the first of name1, name2 and so on not yet in
    ''' used, and adds the returned name to used. Example: with "A" and "A1" taken, "A" yields "A2".
    ''' List.Contains compares case-sensitively, so "a" and "A" count as different.
    ''' </summary>
    Protected Function MakeUniqueName(ByVal name As String, ByRef used As List(Of String)) As String
        'Ha a paramaterben kapott nev nincs a name-ek kozott, akkor azt hozzaadjuk
        'es visszaadjuk magat a name-t.
        If Not used.Contains(name) Then
            used.Add(name)
            Return name
        End If
        Dim n As Integer = 1
        'Addig noveljuk amig nem lesz benne az a szam.
        While used.Contains(name & n.ToString)
            n = n + 1
        End While
        'Ha benne van a hozzaadjuk.
        used.Add(name & n.ToString)
        'Es visszaadjuk a nevvel ujra.
        Return name & n.ToString
    End Function

    ''' <summary>
    ''' Keeps a cache session open on the source drawing around the whole loop; any exception aborts
    ''' it and is rethrown. For each RoofDrainPC the copy branch runs on every pass in isometric
    ''' mode, but only on the first pass in ground mode, so later ground-mode strands are walked
    ''' inside the drawing and state made by the first.
    ''' </summary>
    Protected Sub InnerGenerate()
        Try
            WrapperCache.Instance.StartCache(m_Document)
            'beszerezzuk az osszes RoofDrainPC handle-jet
            Dim RoofDrainPCs As List(Of ObjectId) = CollectRoofDrainPC(m_Document)
            Dim sheetNames As List(Of String) = New List(Of String)
            ' Becomes True after the first copy is prepared; in ground mode it stops later passes
            ' from making more sheets.
            Dim copyok As Boolean = False
            ' Kept across passes so that in ground mode later RoofDrainPC ids are looked up in the
            ' first copy's mapping.
            Dim mapping As IdMapping = Nothing
            'Csak azokra csinaljuk meg kulon sheetben, ahol a a strangkod ki volt toltve.
            For Each rdpcid As ObjectId In RoofDrainPCs
                If Not copyok OrElse Not m_Ground Then
                    'Beszerezzuk a dokumentum projektbeli adatait
                    Dim filecode As String = ""
                    Dim floorcode As String = ""
                    ' Fills filecode and floorcode from the project; an empty value means the
                    ' drawing is not found in the project and generation stops with an exception.
                    m_Project.GetHandlesOfDocument(m_Document, filecode, floorcode)

                    'Ha nem talalta a rajzot az baj.
                    If filecode.Equals("") OrElse floorcode.Equals("") Then
                        Throw New System.Exception("Az aktuális dokumentum nem része a projectnek!")
                    End If

                    'Lekerdezzuk az emeletet
                    Dim fld As ACSMCOMPONENTS19Lib.IAcSmSubset = m_Project.GetDocumentationOfFloor(filecode)

                    Dim rdpc As RoofDrainPC = WrapperCache.Instance.Retrieve(m_Document, rdpcid, False)
                    ' The sheet name joins the source file name and the strand name;
                    ' MakeUniqueName appends a number when two RoofDrainPCs give the same name, so
                    ' CreateOrReplaceSheet does not replace a sheet made earlier in this run.
                    Dim sheetname As String = "Izometria - " + System.IO.Path.GetFileNameWithoutExtension(m_Document.Database.Filename) + " - " + rdpc.StrangName
                    If m_Ground Then sheetname += " - vetített alaprajz"
                    sheetname = MakeUniqueName(sheetname, sheetNames)

                    'Sheet letrehozasa
                    Dim sheet As ACSMCOMPONENTS19Lib.IAcSmSheet = m_Project.CreateOrReplaceSheet(fld, sheetname)

                    'megnyitjuk
                    NewDocument = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.Open(sheet.GetLayout.GetFileName, False)

                    ' All per-sheet state is reset before the copy, because CorrectHandles and
                    ' CollectFixholds fill it afresh for the new drawing.
                    m_PipeSystemProcessed = New List(Of Handle)
                    m_Wrappers = New Dictionary(Of Handle, Wrapper)
                    m_Pipes = New List(Of Handle)
                    m_Fittings = New List(Of Handle)
                    m_Equipments = New List(Of Handle)
                    m_RoofDrainPCs = New List(Of Handle)
                    m_FixHolds = New List(Of Handle)
                    m_FittingsToDelete = New List(Of Fitting)
                    m_PipePipes = New Dictionary(Of Handle, List(Of Handle))
                    m_FixHoldPipes = New Dictionary(Of Handle, Handle)
                    m_PipeFixHolds = New Dictionary(Of Handle, List(Of Handle))
                    m_FixHoldPositions = New Dictionary(Of Handle, List(Of Double))

                    'Atrakjuk a dokumentumba a cso es fitting entitiket
                    mapping = CopyDatabase(NewDocument)
                End If
                'Ha letrejott a maslat.
                If Not mapping Is Nothing Then
                    ' A failure inside aborts the sheet drawing's cache and rethrows to the outer
                    ' handler, which then aborts the source drawing's cache as well.
                    Using NewDocument.LockDocument()
                        Try
                            If Not copyok OrElse Not m_Ground Then
                                ' The sheet cache must be open before CorrectHandles reads the
                                ' clones, and handles must be rewired before CollectFixholds asks
                                ' a fixhold for its parent pipe.
                                WrapperCache.Instance.StartCache(NewDocument)
                                'Kicsereli a handle-okat az atmasolt rajzban
                                CorrectHandles(NewDocument, mapping)
                                CreateLayer(NewDocument)
                                'Legyujti az atmasolt rajzban a fixholdokat.
                                CollectFixholds()
                                copyok = True
                            End If
                            ' mapping(rdpcid).Value is this RoofDrainPC's clone in the sheet
                            ' drawing, where the walk starts.
                            ModifyDrawing(mapping(rdpcid).Value)
                            ' In isometric mode each sheet is finished now; in ground mode erasing
                            ' and closing the cache wait until every strand is walked, so elements
                            ' reached from any strand survive.
                            If Not m_Ground Then
                                RemoveUnprocessed()
                                WrapperCache.Instance.EndCache(NewDocument)
                            End If
                        Catch ex As System.Exception
                            WrapperCache.Instance.AbortCache(NewDocument)
                            Throw
                        End Try
                    End Using
                End If
            Next
            ' copyok is True only if a copy was prepared, so NewDocument is set when this runs.
            If m_Ground AndAlso copyok Then
                Using NewDocument.LockDocument()
                    RemoveUnprocessed()
                    Try
                        ' Unlike the per-sheet path, a failure to end the cache here is absorbed
                        ' after aborting it rather than rethrown.
                        WrapperCache.Instance.EndCache(NewDocument)
                    Catch
                        WrapperCache.Instance.AbortCache(NewDocument)
                    End Try
                End Using
            End If
            WrapperCache.Instance.EndCache(m_Document)
        Catch ex As System.Exception
            WrapperCache.Instance.AbortCache(m_Document)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Erases from the sheet drawing every copied pipe, fixhold and equipment the walk never
    ''' reached, then every entry in m_Fittings whether reached or not, which includes arc
    ''' VacuumPipes. Pipes, equipment and fittings come from m_Wrappers, while fixholds are fetched
    ''' again through the cache.
    ''' </summary>
    Private Sub RemoveUnprocessed()

        For Each pipeid As Handle In m_Pipes
            If Not m_PipeSystemProcessed.Contains(pipeid) Then
                Dim pipe As Pipe = m_Wrappers(pipeid)
                pipe.EraseOnly(NewDocument)
            End If
        Next

        For Each fixholdid As Handle In m_FixHolds
            If Not m_PipeSystemProcessed.Contains(fixholdid) Then
                Dim fixhold As FixHold = WrapperCache.Instance.Retrieve(NewDocument, fixholdid, False)
                fixhold.EraseOnly(NewDocument)
            End If
        Next

        For Each equipmentid As Handle In m_Equipments
            If Not m_PipeSystemProcessed.Contains(equipmentid) Then
                Dim equipment As Equipment = m_Wrappers(equipmentid)
                equipment.EraseOnly(NewDocument)
            End If
        Next

        For Each fittingid As Handle In m_Fittings
            Dim fitting As Fitting = m_Wrappers(fittingid)
            fitting.EraseOnly(NewDocument)
        Next
    End Sub

    ''' <summary>
    ''' Scans doc's model space under its own cache session, skipping invalid and erased ids and
    ''' entities with no wrapper, and returns the RoofDrainPC ids in model space order; an empty
    ''' list means InnerGenerate makes no sheet.
    ''' </summary>
    Private Function CollectRoofDrainPC(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document) As List(Of ObjectId)
        Dim Ids As New List(Of ObjectId)
        Try
            WrapperCache.Instance.StartCache(doc)
            Using tbl As BlockTable = TryCast(WrapperCache.Instance.GetDBObject(doc, doc.Database.BlockTableId), BlockTable)
                Using MSR As BlockTableRecord = TryCast(WrapperCache.Instance.GetDBObject(doc, tbl(BlockTableRecord.ModelSpace)), BlockTableRecord)
                    For Each id As ObjectId In MSR
                        If Not id.IsValid Then
                            Continue For
                        End If
                        If id.IsErased Then
                            Continue For
                        End If
                        Dim w As Wrapper = WrapperCache.Instance.Retrieve(doc, id, False)
                        If Not w Is Nothing Then
                            If TypeOf w Is RoofDrainPC Then
                                Ids.Add(id)
                            End If
                        End If
                    Next
                End Using
            End Using
            WrapperCache.Instance.EndCache(doc)
        Catch
            WrapperCache.Instance.AbortCache(doc)
            Throw
        End Try

        Return Ids
    End Function

    ''' <summary>
    ''' Collects from the source model space every RoofDrain, RoofDrainPC and FixHold plus fittings
    ''' and pipes whose System is 8, then clones them in one WblockCloneObjects call into newdoc's
    ''' model space. The returned IdMapping pairs each source id with its clone; Nothing is returned
    ''' when nothing qualified, and InnerGenerate then skips the walk for that pass.
    ''' </summary>
    Private Function CopyDatabase(ByVal newdoc As Autodesk.AutoCAD.ApplicationServices.Document) As IdMapping
        Dim Ids2Copy As New ObjectIdCollection
        WrapperCache.Instance.StartCache(m_Document)
        Try
            Using tbl As BlockTable = TryCast(WrapperCache.Instance.GetDBObject(m_Document, m_Document.Database.BlockTableId), BlockTable)
                Using MSR As BlockTableRecord = TryCast(WrapperCache.Instance.GetDBObject(m_Document, tbl(BlockTableRecord.ModelSpace)), BlockTableRecord)
                    'Az elemek kigyujtese amiket at kell masololni.
                    For Each id As ObjectId In MSR
                        If Not id.IsValid Then
                            Continue For
                        End If
                        If id.IsErased Then
                            Continue For
                        End If
                        Dim w As Wrapper = WrapperCache.Instance.Retrieve(m_Document, id, False)
                        If Not w Is Nothing Then
                            If TypeOf w Is RoofDrain Or TypeOf w Is RoofDrainPC Then
                                Ids2Copy.Add(id)
                            ElseIf TypeOf w Is Fitting AndAlso CType(w, Fitting).System = 8 Then
                                Ids2Copy.Add(id)
                            ElseIf TypeOf w Is Pipe AndAlso CType(w, Pipe).System = 8 Then
                                Ids2Copy.Add(id)
                            ElseIf TypeOf w Is FixHold Then
                                Ids2Copy.Add(id)
                            End If
                        End If
                    Next
                End Using
            End Using
            WrapperCache.Instance.EndCache(m_Document)
        Catch
            WrapperCache.Instance.AbortCache(m_Document)
            Throw
        End Try

        'Atmasoljuk az elemeket az uj documentumba
        Dim mapping As IdMapping = Nothing
        ' The collecting cache is closed before cloning, which runs in its own transaction on the
        ' locked target drawing.
        If Not Ids2Copy.Count <= 0 Then
            Using newdoc.LockDocument()
                Using t As Transaction = newdoc.TransactionManager.StartTransaction
                    Using blocktbl As BlockTable = t.GetObject(newdoc.Database.BlockTableId, OpenMode.ForRead)
                        mapping = New IdMapping()
                        ' With Replace, records already present in the target with the same name,
                        ' such as block definitions, are replaced by the source's versions.
                        m_Document.Database.WblockCloneObjects(Ids2Copy, blocktbl(BlockTableRecord.ModelSpace), mapping, DuplicateRecordCloning.Replace, False)
                    End Using
                    t.Commit()
                End Using
            End Using
        End If
        Return mapping
    End Function

    ''' <summary>
    ''' The clones' connections still name source handles. First a source-to-clone handle table is
    ''' built from the mapping, keeping only the first pair per source handle; then every wrapped
    ''' entity in the sheet's model space is registered and sorted into the type lists, and each
    ''' PipeSystem's connections are rewritten through the table.
    ''' </summary>
    Private Sub CorrectHandles(ByVal newdoc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal mapping As IdMapping)
        'Ugyanazt csinjuk mint a DeepClone-nal de ezen ki is szedjuk mindezt
        Dim processed As New Dictionary(Of Handle, Handle)
        Dim e As IEnumerator = mapping.GetEnumerator
        Dim ip As IdPair
        While e.MoveNext
            ip = e.Current
            If Not processed.ContainsKey(ip.Key.Handle) Then
                processed.Add(ip.Key.Handle, ip.Value.Handle)
            End If
        End While
        Using tbl As BlockTable = CType(WrapperCache.Instance.GetDBObject(newdoc, newdoc.Database.BlockTableId), BlockTable)
            Using MSR As BlockTableRecord = CType(WrapperCache.Instance.GetDBObject(newdoc, tbl(BlockTableRecord.ModelSpace)), BlockTableRecord)
                For Each id As ObjectId In MSR
                    If Not id.IsValid Then
                        Continue For
                    End If
                    If id.IsErased Then
                        Continue For
                    End If
                    Dim w As Wrapper = WrapperCache.Instance.Retrieve(newdoc, id, False)
                    If Not w Is Nothing Then
                        'Csak azok a dolgok lesznek meg benne masolva, amiket kell
                        m_Wrappers.Add(w.Handle, w)
                        ' VacuumPipe is tested before Fitting, so an arc VacuumPipe is treated as
                        ' a fitting and is erased by RemoveUnprocessed like one.
                        If TypeOf w Is VacuumPipe Then
                            Dim pipe As Pipe = TryCast(w, VacuumPipe)
                            If pipe.Arc Then
                                m_Fittings.Add(pipe.Handle)
                            Else
                                m_Pipes.Add(pipe.Handle)
                            End If
                        ElseIf TypeOf w Is Fitting Then
                            m_Fittings.Add(w.Handle)
                        ElseIf TypeOf w Is Equipment Then
                            m_Equipments.Add(w.Handle)
                            ' A RoofDrainPC is recorded both as equipment and as a strand start.
                            If TypeOf w Is RoofDrainPC Then
                                m_RoofDrainPCs.Add(w.Handle)
                            End If
                        ElseIf TypeOf w Is FixHold Then
                            m_FixHolds.Add(w.Handle)

                        End If
                        Dim ps As PipeSystem = TryCast(w, PipeSystem)
                        If ps Is Nothing Then Continue For
                        Dim conns As List(Of PipeSystemConnection) = ps.Get_Conns
                        For Each conn As PipeSystemConnection In conns
                            ' Modified is called after each connection is rewritten, so an element
                            ' with three connections is marked three times.
                            conn.CorrectHandlesAfterCopy(newdoc, processed)
                            ps.Modified(newdoc)
                        Next
                    End If
                Next
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Runs after CorrectHandles, since ParentPipe reads the rewired connections. For each fixhold
    ''' with a parent pipe it records the fixhold and its fraction along that pipe in the
    ''' untransformed geometry, for PlaceFixholdOnPipe to use after the pipe moves; a fixhold
    ''' without one is erased at once and marked processed so RemoveUnprocessed skips it.
    ''' </summary>
    Private Sub CollectFixholds()
        For Each fixholdhandle As Handle In m_FixHolds

            'atalakitjuk a fixholdot blockreferencera
            Dim fixhold As BlockReference = WrapperCache.Instance.GetDBObject(NewDocument, fixholdhandle)

            'collectelni kell a fixholdhoz tartozo csoket es a parameterukben hogy hanyadik reszt zarja.
            'megnezzuk a fixhold melyik pipehoz tartozik.
            Dim fh As FixHold = m_Wrappers(fixholdhandle)
            Dim parentpipe As Pipe = fh.ParentPipe(NewDocument)

            If Not parentpipe Is Nothing Then
                Dim parentpipehandle As Handle = parentpipe.Handle
                'ha meg nincs a csohoz tartozo fixold lista populate-eljuk
                If Not m_PipeFixHolds.ContainsKey(parentpipehandle) Then
                    m_PipeFixHolds.Add(parentpipehandle, New List(Of Handle))
                    m_FixHoldPositions.Add(parentpipehandle, New List(Of Double))
                End If

                'Kiszamoljuk, hogy a cso hanyad resz pozicojaban van.

                'hozzaadjuk a fixholdokat a csohoz tartozo fixhold listahoz
                'es hozzaadjuk a fixhold hard pointjat a listahoz
                m_PipeFixHolds(parentpipehandle).Add(fixholdhandle)
                ' Example: a pipe from (0,0,0) to (1000,0,0) with a fixhold inserted at (250,0,0)
                ' records 0.25.
                m_FixHoldPositions(parentpipehandle).Add(parentpipe(0).Point.DistanceTo(fixhold.Position) / parentpipe(0).Point.DistanceTo(parentpipe(1).Point))
            Else
                'ha nincs parent pipeja akkor egyszeruen neki van fixholdja es azt kiszedjuk a drawingbol.
                m_PipeSystemProcessed.Add(fixholdhandle)
                CType(m_Wrappers(fixholdhandle), FixHold).EraseOnly(NewDocument)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Re-seats each fixhold recorded for pipe p at its stored fraction between the pipe's current
    ''' connection points, then scales it by Form.BlockMult about that point; it must run after the
    ''' pipe is transformed. Example: fraction 0.25 on a pipe now running from (0,0,0) to (400,0,0)
    ''' puts the fixhold at (100,0,0).
    ''' </summary>
    Private Sub PlaceFixholdOnPipe(ByVal p As Handle)
        Dim pipe As Pipe = m_Wrappers(p)
        If m_PipeFixHolds.ContainsKey(p) Then
            For i As Integer = 0 To m_PipeFixHolds(p).Count - 1
                'Megkeressuk a fixholdot es elhelyezzzuk a pipe-hoz valo szint arannyal.
                'Ident ekkor hozzaadjuk az id-t a processed-hez, mert azt akkor is el kell tuntetni,
                'ha nincs hozzakapcsolva csohoz.
                m_PipeSystemProcessed.Add(m_PipeFixHolds(p)(i))
                Dim fh As BlockReference = WrapperCache.Instance.GetDBObject(NewDocument, m_PipeFixHolds(p)(i))
                Try
                    fh.UpgradeOpen()
                    fh.Position = pipe(0).Point + (pipe(0).Point.GetVectorTo(pipe(1).Point) * m_FixHoldPositions(p)(i))
                    fh.TransformBy(Matrix3d.Scaling(Form.BlockMult, fh.Position))
                Finally
                    fh.Dispose()
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Places the fixholds of every pipe that has any, in dictionary key order, each through
    ''' PlaceFixholdOnPipe.
    ''' </summary>
    Private Sub PlaceFixholds()
        For Each p As Handle In m_PipeFixHolds.Keys
            PlaceFixholdOnPipe(p)
        Next
    End Sub

    ''' <summary>
    ''' Marks the cloned RoofDrainPC processed, displaces it so its connection 0 point lands where
    ''' m_Matrix sends it, and walks from that connection with zero displacement and direction,
    ''' suppressVertVert False and plusLength 0; only connection 0 of the start element is followed.
    ''' </summary>
    Private Sub ModifyDrawing(ByVal startPointId As ObjectId)
        ' Legyunk a drawingbol a startpoint 
        Dim startPoint As RoofDrainPC = WrapperCache.Instance.Retrieve(NewDocument, startPointId, False)

        'Feldoglozzuk hogy ezeneu irjuk

        m_PipeSystemProcessed.Add(startPoint.Handle)

        'Elmozgatajuk a pont az orijos al.
        startPoint.Displace(startPoint(0).Point.GetVectorTo(startPoint(0).Point.TransformBy(m_Matrix)), NewDocument)

        'Vegigmegyunk rajta korirekt stype-al

        ModifyRecursion(startPoint(0), New Vector3d(0, 0, 0), New Vector3d(0, 0, 0), False, 0)

    End Sub

    Private Function IsHorizontalPipe(ByVal pipe As Pipe) As Boolean
        ' Example: ends at Z 0 and Z 0.01 make a vertical pipe, so a slightly sloped run uses the
        ' vertical length bands.
        Return Math.Abs(pipe(0).Point.GetVectorTo(pipe(1).Point).Z) < T.EqualPoint
    End Function

    ''' <summary>
    ''' Picks a form value by orientation and by length (vertical: above 3000 or not; horizontal:
    ''' above 3000, above 1500, above 700, else, upper bounds inclusive), held as an Integer. It
    ''' returns the change to add to the far end so the drawn vector becomes that value times Mult
    ''' times the current vector.
    ''' </summary>
    Private Function RedimensionPipe(ByVal p As Pipe, ByVal fromConnectionId As Integer) As Vector3d
        Dim type As Integer
        If Not IsHorizontalPipe(p) Then
            If p.Length > 3000 Then
                type = Form.VertGT3
            Else
                type = Form.Vert3LTE
            End If
        Else
            If p.Length > 3000 Then
                type = Form.HorizGT3
            ElseIf p.Length > 1500 Then
                type = Form.HorizGT15LTE3
            ElseIf p.Length > 700 Then
                type = Form.HorizGT07LTE15
            Else
                type = Form.HorizLTE07
            End If
        End If

        ' Example: a 2000 long horizontal pipe along X entered at connection 0, with band value 1
        ' and Mult 0.5, gives (0.5 - 1) times (2000,0,0) = (-1000,0,0), halving it.
        Dim newlength As Vector3d = ((type * Mult) - 1) * (p(fromConnectionId).Point.GetVectorTo(p(1 - fromConnectionId).Point))
        Return newlength
    End Function

    ''' <summary>
    ''' Both displacements are added in untransformed space before the points go through m_Matrix:
    ''' the entry end moves by initialDisplace, the far end by initialDisplace plus endDisplace.
    ''' Example: entry (0,0,0), far end (2000,0,0), initialDisplace (100,0,0), endDisplace
    ''' (-1000,0,0) give (100,0,0) and (1100,0,0) before the matrix.
    ''' </summary>
    Private Sub TransformPipe(ByRef p As Pipe, ByVal fromConnectionId As Integer, ByVal initialDisplace As Vector3d, ByVal endDisplace As Vector3d)
        Dim p0 As Point3d = p(fromConnectionId).Point + initialDisplace
        Dim p1 As Point3d = p(1 - fromConnectionId).Point + (initialDisplace + endDisplace)
        Dim spoint As Point3d = p0.TransformBy(m_Matrix)
        Dim epoint As Point3d = p1.TransformBy(m_Matrix)
        ' Pipe.Transform takes connection 0's point first, so the order is swapped when the walk
        ' entered at connection 1.
        If fromConnectionId = 0 Then
            p.Transform(spoint, epoint, NewDocument)
        Else
            p.Transform(epoint, spoint, NewDocument)
        End If
    End Sub

    ''' <summary>
    ''' Resizes and moves one straight pipe and adds its length change to displace, which is ByRef
    ''' so the caller carries the change to every element beyond this pipe.
    ''' </summary>
    Private Sub RecalculatePipe(ByRef pipe As Handle, ByVal fromConnectionId As Integer, ByRef displace As Vector3d)
        'Kiszamoljuk, hogy az uj transzformacionak megfelelo hosszto csonkito.
        Dim p As Pipe = TryCast(m_Wrappers(pipe), Pipe)
        'Srujtsuk az aktualis huzat hosszat.
        Dim prevlength As Double = p.Length

        Dim newlength As Vector3d = RedimensionPipe(p, fromConnectionId)
        'Kiszamoljuk a uj kezdo/vegpontjat a pipenak
        TransformPipe(p, fromConnectionId, displace, newlength)
        'Modositjuk az elmozditast
        displace += newlength

        ' Writes the length read before the transform back as the "Length" value, so the value
        ' keeps the pre-transform length while the drawn geometry is rescaled.
        p.SetValue("Length", prevlength)

        p.Modified(NewDocument)
        m_Wrappers(p.Handle) = p
    End Sub

    Private Function CheckHorizontal(ByVal p1 As Point3d, ByVal p2 As Point3d) As Boolean
        ' Same level test as IsHorizontalPipe, for any two points.
        Return Math.Abs(p1.GetVectorTo(p2).Z) < T.EqualPoint
    End Function

    ''' <summary>
    ''' Only when the form's HoriHori option is on, draws a line between the two connection points,
    ''' each shifted by displace and mapped through m_Matrix, on the _ISOMETRIC layer that
    ''' CreateLayer makes.
    ''' </summary>
    Private Sub CheckVertVert(ByVal conn1 As PipeSystemConnection, ByVal conn2 As PipeSystemConnection, ByVal displace As Vector3d)
        'hogyhorizontalishozza kell adni valamit az elmozditasahoz.
        If Form.HoriHori Then
            Dim l As Line
            Dim p0 As Point3d = conn1.Point + displace
            l = New Line(p0.TransformBy(m_Matrix), (conn2.Point + displace).TransformBy(m_Matrix))
            WrapperCache.Instance.AddToBlockTable(NewDocument, l)
            l.UpgradeOpen()
            l.Layer = "_ISOMETRIC"
        End If
    End Sub

    Private Function IsAngle135(ByVal v1 As Vector3d, ByVal v2 As Vector3d) As Boolean
        ' True within 0.1 radian of 2.3561, about 135 degrees. Example: (1,0,0) and (-1,1,0) are
        ' 2.356 apart and pass; opposite vectors are about 3.142 apart and fail.
        Return Math.Abs(v1.GetAngleTo(v2) - 2.3561) < 0.1
    End Function

    ''' <summary>
    ''' Looks one step ahead: True when conn is connected, the element it joins is a fitting with
    ''' two connections, and the arm of conn's owner fitting at fromConnectionId is perpendicular to
    ''' the joined fitting's far arm, each arm measured from its fitting's position. An AutoCAD
    ''' exception from the geometry calls gives False.
    ''' </summary>
    Private Function Peek(ByVal conn As PipeSystemConnection, ByVal fromConnectionId As Integer) As Boolean
        'Ha a kovetkezo osszekotese vagy a mostani r nincs vegigmegy az egyeb opcion HORIHORI,VERTVERT setampcode

        If Not conn.isConnected Then Return False
        Dim f As Fitting = TryCast(conn.Owner, Fitting)

        '2 esete kozott kell kivalsztanyai meg egyebb tipusu elembol is allhat.
        Dim f2 As Fitting = TryCast(WrapperCache.Instance.Retrieve(NewDocument, conn.Connected, False), Fitting)
        If Not f2 Is Nothing Then
            If f2.ConnectionCount = 2 Then
                Try

                    ' For a two-connection fitting 1 - ConnectedIndex is the far arm: 0 gives 1
                    ' and 1 gives 0.
                    Return f.Position.GetVectorTo(f(fromConnectionId).Point).IsPerpendicularTo(f2.Position.GetVectorTo(f2(1 - conn.ConnectedIndex).Point), T)

                Catch ex As Autodesk.AutoCAD.Runtime.Exception

                    Return False
                End Try

            End If
        End If

        Return False

    End Function

    ''' <summary>
    ''' Depth-first walk into the element joined by lastElement. An unconnected connection or a
    ''' non-PipeSystem ends the branch, and reaching an already processed element raises an
    ''' exception reporting a loop in the drawing. Each element is moved by its kind, then every
    ''' connection other than the entry is followed with the updated displacement; recursion depth
    ''' grows with branch length.
    ''' </summary>
    Private Sub ModifyRecursion(ByVal lastElement As PipeSystemConnection, ByVal initialDisplace As Vector3d, ByVal lastDirection As Vector3d, ByVal suppressVertVert As Boolean, ByVal plusLength As Double)
        '         Beszerezzuk a soron kovetkezo elemet

        If Not lastElement.isConnected Then Return

        Dim connectionid As Integer = lastElement.ConnectedIndex
        Dim elementHandle As Handle = lastElement.Connected
        Dim elem As PipeSystem = TryCast(m_Wrappers(elementHandle), PipeSystem)
        If elem Is Nothing Then Return
        If m_PipeSystemProcessed.Contains(elementHandle) Then
            Throw New ApplicationException("VAN KÖR A RAJZBAN!")
        End If
        m_PipeSystemProcessed.Add(elementHandle)

        If m_Pipes.Contains(elementHandle) Then
            ' plusLength restarts at each straight pipe and is otherwise passed unchanged to
            ' RecalculateFitting and down the branch.
            plusLength = 0
            'ha cso hidegvizcso.
            RecalculatePipe(elementHandle, connectionid, initialDisplace)
            Dim pipe As VacuumPipe = CType(m_Wrappers(elementHandle), VacuumPipe)
            'Minden cso kotott fixholdot elhelyezzuk az adott helyen.
            PlaceFixholdOnPipe(elementHandle)

            ' elem(connectionid) is the pipe's entry connection, so this handle is the element the
            ' walk came from.
            Dim otherFittingHandle As Handle = elem(connectionid).Connected
            Dim otherFitting As VacuumPipe = TryCast(m_Wrappers(otherFittingHandle), VacuumPipe)
            If Not otherFitting Is Nothing Then
                'check parallelity
                If pipe(0).Point.GetVectorTo(pipe(1).Point).IsParallelTo(otherFitting(0).Point.GetVectorTo(otherFitting(1).Point), T) Then
                    ' When the previous element is a parallel VacuumPipe the two are merged into
                    ' this pipe, spanning from the previous pipe's far end to this pipe's far end.
                    ' The points are ordered so the entry side stays on the previous pipe's side.
                    Dim index As Integer = 1 - connectionid
                    Dim otherindex As Integer = 1 - elem(connectionid).ConnectedIndex
                    'Forget displace, just merge

                    Dim startpoint, endpoint As Point3d
                    If index = 1 Then
                        startpoint = otherFitting(otherindex).Point
                        endpoint = pipe(index).Point
                    Else
                        startpoint = pipe(index).Point
                        endpoint = otherFitting(otherindex).Point
                    End If
                    ' The merged Length value is the sum of both Length values, e.g. 1200 and 800
                    ' give 2000, whatever the drawn distance.
                    Dim newlength As Double = pipe.Length + otherFitting.Length
                    pipe.Transform(startpoint, endpoint, NewDocument)
                    pipe.SetValue("Length", newlength)
                    pipe.Modified(NewDocument)
                    m_Wrappers(pipe.Handle) = pipe
                    ' The previous pipe is erased and dropped from m_Pipes and the processed list,
                    ' so RemoveUnprocessed does not visit it; fixholds already placed on it stay
                    ' where they were put.
                    otherFitting.EraseOnly(NewDocument)
                    m_Pipes.Remove(otherFitting.Handle)
                    m_PipeSystemProcessed.Remove(otherFitting.Handle)
                End If
            End If
            'Frissitjuk az m_Wrappers-t.
            m_Wrappers(pipe.Handle) = pipe

        End If ' Pipe vilagssag end 

        Dim b_fitting As Boolean = False
        ' One displacement per connection, all zero unless the element is a fitting; entry i feeds
        ' the branch leaving connection i.
        Dim displaceFitting(elem.ConnectionCount - 1) As Vector3d

        If m_Fittings.Contains(elementHandle) Then
            Dim fitting As Fitting = CType(m_Wrappers(elementHandle), Fitting)
            b_fitting = True
            ' RecalculateFitting returns the extra displacement for each of the fitting's
            ' connections.
            displaceFitting = RecalculateFitting(fitting, connectionid, initialDisplace, suppressVertVert, plusLength)

        End If

        If m_Equipments.Contains(elementHandle) Then
            Dim equipment As Equipment = CType(m_Wrappers(elementHandle), Equipment)
            ' The equipment is moved so its position lands at (position + initialDisplace) mapped
            ' through m_Matrix.
            equipment.Displace(equipment.Position.GetVectorTo((equipment.Position + initialDisplace).TransformBy(m_Matrix)), NewDocument)
            equipment.Modified(NewDocument)
        End If

        ''Ha az elemen,csak leernk origenek . Ez azonos iranyt jelenthet, mert korirekt rendszer van.
        For i As Integer = 0 To elem.ConnectionCount - 1
            If Not i = connectionid Then
                'Klasszikus v vektor sz
                Dim v3d As Vector3d = (elem(connectionid).Point).GetVectorTo(elem(i).Point)
                'Ugye displace az elmozditassal kell hogy toljuk mint ilyet, ha v.z<t.equalpoint
                'BOrzalmas tahokodas

                Dim d3d As New Vector3d(0, 0, 0)
                If b_fitting Then d3d = displaceFitting(i)
                'Ha nullavektot adunk at kanyar helyett akkor a vegen meg meg hossure kanyar' 
                If v3d.IsZeroLength(T) Then
                    v3d = lastDirection
                End If
                ' The branch direction runs from the entry point to connection i, and
                ' lastDirection is passed when they coincide. suppressVertVert stays True only
                ' while it was True and either the element lacks three connections or this is
                ' connection 1.
                ModifyRecursion(elem(i), initialDisplace + d3d, v3d, suppressVertVert AndAlso (elem.ConnectionCount <> 3 OrElse i = 1), plusLength)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Creates the white _ISOMETRIC layer used by CheckVertVert and CreateBlock; InnerGenerate
    ''' calls it once per sheet drawing.
    ''' </summary>
    Private Sub CreateLayer(ByVal newdoc As Autodesk.AutoCAD.ApplicationServices.Document)
        Dim layname As String = "_ISOMETRIC"
        WrapperCache.Instance.CreateLayer(newdoc, layname, System.Drawing.Color.White)
    End Sub

    ''' <summary>
    ''' Looks for the block first in doc through the cache, then in Template\Template2.dwg beside
    ''' the application under the name from ConvertToSystemString. It measures a temporary reference
    ''' at the origin and returns the X span of its extents times Form.BlockMult; e.g. X from -5 to
    ''' 15 with BlockMult 0.5 gives 10. A missing block or an AutoCAD exception gives -1.
    ''' </summary>
    Public Function GetBlockHeight(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal name As String) As Double
        Dim result As Double = -1

        Try
            Using symdb As New Autodesk.AutoCAD.DatabaseServices.Database(False, True)
                symdb.ReadDwgFile(System.IO.Path.Combine(My.Application.Info.DirectoryPath, "Template\Template2.dwg"), System.IO.FileShare.Read, False, String.Empty)

                Dim btr As BlockTableRecord = WrapperCache.Instance.GetBlockTableRecord(doc, name)
                If btr Is Nothing Then
                    Using t As Transaction = symdb.TransactionManager.StartTransaction
                        Using tbl As BlockTable = t.GetObject(symdb.BlockTableId, OpenMode.ForRead)
                            name = WrapperCache.ConvertToSystemString(name)
                            If tbl.Has(name) Then
                                btr = t.GetObject(tbl(name), OpenMode.ForRead)
                            End If
                        End Using
                        t.Commit()
                    End Using
                End If
                If btr Is Nothing Then
                    Return -1
                End If
                Dim p As New Point3d(0, 0, 0)
                Dim block As New BlockReference(p, btr.Id)
                p = block.GeometricExtents.MaxPoint
                result = (p.X - block.GeometricExtents.MinPoint.X) * Form.BlockMult
                btr.Dispose()
                block.Dispose()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            result = -1
        End Try

        Return result
    End Function
    'Megjegyzés: másolatot készít.
    Public Function CreateBlock(ByVal newdoc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal name As String, ByVal scale As Double, ByVal p As Point3d, ByVal v As Vector3d) As BlockReference
        ' Moves the insertion point scale units along v before inserting: p (0,0,0), v (3,4,0) and
        ' scale 2 give (1.2,1.6,0). The definition comes from newdoc or, failing that, is cloned
        ' in from the template; the reference goes on the _ISOMETRIC layer and is scaled about p.
        p = p.TransformBy(Matrix3d.Displacement(scale * v / v.Length))
        Dim b As BlockReference = Nothing

        Try
            Using symdb As New Autodesk.AutoCAD.DatabaseServices.Database(False, True)
                symdb.ReadDwgFile(System.IO.Path.Combine(My.Application.Info.DirectoryPath, "Template\Template2.dwg"), System.IO.FileShare.Read, False, String.Empty)

                Dim btr As BlockTableRecord = WrapperCache.Instance.GetBlockTableRecord(newdoc, name)
                If btr Is Nothing Then
                    Using t As Transaction = symdb.TransactionManager.StartTransaction
                        Using tbl As BlockTable = t.GetObject(symdb.BlockTableId, OpenMode.ForRead)
                            name = WrapperCache.ConvertToSystemString(name)
                            If tbl.Has(name) Then
                                Dim id As ObjectId = tbl(name)
                                Dim objids As New ObjectIdCollection(New ObjectId() {id})
                                Dim idmap As New IdMapping()
                                ' The definition is cloned into newdoc's block table, and the
                                ' clone is found through idmap.
                                symdb.WblockCloneObjects(objids, newdoc.Database.BlockTableId, idmap, DuplicateRecordCloning.Replace, False)
                                btr = TryCast(WrapperCache.Instance.GetDBObject(newdoc, idmap(id).Value), BlockTableRecord)
                            End If
                        End Using
                        t.Commit()
                    End Using
                End If
                If Not btr Is Nothing Then
                    b = WrapperCache.Instance.CreateBlock(newdoc, btr.ObjectId, p)
                    If Not b Is Nothing Then
                        If Not b.IsWriteEnabled Then b.UpgradeOpen()
                        b.Layer = "_ISOMETRIC"
                        If scale <> 1 Then
                            b.TransformBy(Matrix3d.Scaling(scale, p))
                        End If
                        ' Turns the block so its X axis points along v: for v (0,1,0) the angle
                        ' from v to X about Z is 270 degrees, and rotating by its negative is a
                        ' quarter turn counterclockwise.
                        b.TransformBy(Matrix3d.Rotation(-v.GetAngleTo(Vector3d.XAxis, Vector3d.ZAxis), Vector3d.ZAxis, p))
                    End If
                    btr.Dispose()
                End If
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' A missing definition or an AutoCAD exception returns Nothing, which callers must
            ' expect.
            b = Nothing
        End Try

        Return b
    End Function

End Class
End Namespace
