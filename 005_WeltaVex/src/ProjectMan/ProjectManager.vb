' Keeps one ProjectManager that hosts the project palette and builds vertical pipe runs across
' floor drawings. ConnectFloors reads level data from a modal dialog and opens or reuses one
' drawing per level through the nested LevelSheets class. Between Start and End (or Cancel) it
' creates a pipe and outer-connection objects on each level and cross-links them by handle.
' LevelSheets holds a document and, after Start, a lock for each sheet handle; Free releases them,
' so Start must be paired with End or Cancel. The active project comes from the palette control,
' so Project stays Nothing until Show has run.
Option Compare Text

Namespace ProjectMan
Public NotInheritable Class ProjectManager
    Private pManagerPalette As Autodesk.AutoCAD.Windows.PaletteSet
    Private pManager As ProjectManUserControl

    ''' <summary>
    ''' Reads the active project from the palette control; it is Nothing until Show has created that
    ''' control, so CheckProject fails before the palette is first opened.
    ''' </summary>
    Public ReadOnly Property Project As ProjectMan.Project
        Get
            If Not pManager Is Nothing Then
                Return pManager.ActiveProject
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Maps sheet handles to open documents for one multi-drawing edit: the constructor opens the
    ''' drawings, Start locks each one and starts its wrapper cache, and End or Cancel closes the
    ''' caches and releases the locks through Free.
    ''' </summary>
    Public Class LevelSheets
        Private m_Docs As Dictionary(Of String, Autodesk.AutoCAD.ApplicationServices.Document) = New Dictionary(Of String, Autodesk.AutoCAD.ApplicationServices.Document)
        Private m_Locks As Dictionary(Of String, Autodesk.AutoCAD.ApplicationServices.DocumentLock) = New Dictionary(Of String, Autodesk.AutoCAD.ApplicationServices.DocumentLock)
        ''' <summary>
        ''' Handles kept in insertion order; Free does not empty this list, so Sheets still lists
        ''' them after End or Cancel.
        ''' </summary>
        Private m_SheetHandles As New List(Of String)

        Public ReadOnly Property Sheets As List(Of String)
            Get
                Return m_SheetHandles
            End Get
        End Property
        ''' <summary>
        ''' Counts documents, not handles: after End or Cancel this is 0 while Sheets keeps its
        ''' entries.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return m_Docs.Count
            End Get
        End Property

        ''' <summary>
        ''' Prefers an open, undisposed, writable document whose database filename exactly equals
        ''' the stored one, so a document reopened after InsertSheet is used; otherwise returns the
        ''' stored document. An unknown handle, or any handle after Free, throws
        ''' KeyNotFoundException at the first lookup.
        ''' </summary>
        Default Public ReadOnly Property Doc(ByVal handle As String) As Autodesk.AutoCAD.ApplicationServices.Document
            Get
                Dim filename As String = m_Docs(handle).Database.Filename
                For Each d As Autodesk.AutoCAD.ApplicationServices.Document In Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
                    ' ha van ilyen filenevű már nyitott doksi, és lehet módosítani, akkor azzal leszünk jók
                    If (Not CType(d, Autodesk.AutoCAD.Runtime.DisposableWrapper).IsDisposed AndAlso d.Database.Filename.Equals(filename) AndAlso Not d.IsReadOnly) Then
                        Return d
                    End If
                Next
                Return m_Docs(handle)
            End Get
        End Property

        ''' <summary>
        ''' The document OpenDocument last made active, so repeated calls for the same sheet skip
        ''' the switch; Free resets it.
        ''' </summary>
        Private m_LastSelectedDoc As Autodesk.AutoCAD.ApplicationServices.Document = Nothing

        ''' <summary>
        ''' A Nothing project leaves the object empty. Otherwise every sheet of every floor is
        ''' opened in floor order, and each handle is recorded in Sheets even when InsertSheet finds
        ''' no component and adds no document.
        ''' </summary>
        Public Sub New(ByVal p As Project)
            If (p Is Nothing) Then Exit Sub

            ''Insert all sheets
            For Each f In p.Floors
                For Each s In p.Sheets(f.Handle)
                    InsertSheet(p, s.Handle)
                    m_SheetHandles.Add(s.Handle)
                Next
            Next
        End Sub
        ''' <summary>
        ''' Opens only the drawings named by the levels' dwghandle values, in list order. A handle
        ''' repeated across levels makes Dictionary.Add in InsertSheet throw.
        ''' </summary>
        Public Sub New(ByVal p As Project, ByVal levels As List(Of LevelHeightValue))
            If (p Is Nothing) Then Exit Sub
            For Each l In levels
                InsertSheet(p, l.dwghandle)
                m_SheetHandles.Add(l.dwghandle)
            Next

        End Sub

        ' atomic start:
        ' csak írjon keresztül, ne legyen egyenkénti UNDO bejegy
        Public Sub Start()

            ' Each lock is stored under the same handle as its document so Free can dispose it;
            ' calling Start again before Free throws on the duplicate m_Locks key.
            For Each d As String In m_Docs.Keys
                Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = m_Docs(d)
                m_Locks.Add(d, doc.LockDocument)
                WeltaVex.Objects.WrapperCache.Instance.StartCache(doc)
            Next

        End Sub
        ''' <summary>
        ''' ConnectFloors calls this when any step between Start and End throws: every cache is
        ''' aborted first, then Free releases the locks.
        ''' </summary>
        Public Sub Cancel()

            For Each doc As Autodesk.AutoCAD.ApplicationServices.Document In m_Docs.Values
                WeltaVex.Objects.WrapperCache.Instance.AbortCache(doc)
            Next
            Free()

        End Sub
        ''' <summary>
        ''' Each cache is ended while its document is still locked; only then are the locks released
        ''' and the screen refreshed.
        ''' </summary>
        Public Sub [End]()
            For Each doc As Autodesk.AutoCAD.ApplicationServices.Document In m_Docs.Values
                WeltaVex.Objects.WrapperCache.Instance.EndCache(doc)
            Next
            Free()
            Autodesk.AutoCAD.ApplicationServices.Core.Application.UpdateScreen()
        End Sub

        ''' <summary>
        ''' Makes the sheet's document the active MDI document and returns it; the switch is skipped
        ''' when the same document was chosen last time. An unknown handle throws
        ''' KeyNotFoundException.
        ''' </summary>
        Public Function OpenDocument(ByVal h As String) As Autodesk.AutoCAD.ApplicationServices.Document
            Dim d As Autodesk.AutoCAD.ApplicationServices.Document = m_Docs(h)
            If (m_LastSelectedDoc Is Nothing) OrElse (m_LastSelectedDoc <> d) Then
                If (Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument <> d) Then
                    ' ez csak akkor próbálkozzon, ha az aktív doc nem történetesen az a -> mert pont ez okozza a bugot
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument = d
                End If
                m_LastSelectedDoc = d
            End If
            Return d
        End Function
        Public Sub SaveDocuments()
        End Sub
        ''' <summary>
        ''' A handle with no matching component adds nothing. Otherwise it reuses an open,
        ''' undisposed, writable document whose full path, normalised through FileInfo, equals the
        ''' sheet layout's file; if none matches, it opens that file writable (False is the
        ''' read-only flag). It throws if still no document exists, and Dictionary.Add throws on a
        ''' handle already present.
        ''' </summary>
        Private Sub InsertSheet(p As Project, h As String)
            Dim s As ACSMCOMPONENTS19Lib.AcSmSheet
            s = p.GetComponentByHandle(h)
            If (Not s Is Nothing) Then
                Dim newdoc As Autodesk.AutoCAD.ApplicationServices.Document = Nothing
                For Each d As Autodesk.AutoCAD.ApplicationServices.Document In Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
                    If Not CType(d, Autodesk.AutoCAD.Runtime.DisposableWrapper).IsDisposed AndAlso Not d.IsReadOnly AndAlso _
                                            My.Computer.FileSystem.GetFileInfo(d.Database.Filename).FullName.Equals(My.Computer.FileSystem.GetFileInfo(s.GetLayout().GetFileName).FullName) Then
                        newdoc = d
                        Exit For
                    End If
                Next
                If newdoc Is Nothing Then newdoc = Autodesk.AutoCAD.ApplicationServices.DocumentCollectionExtension.Open(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager, s.GetLayout().GetFileName(), False)

                If Not newdoc Is Nothing Then
                    m_Docs.Add(h, newdoc)
                Else
                    Throw New Exception("bizonylat nincs meg, meg se lehet nyitni")
                End If
            End If
        End Sub
        ''' <summary>
        ''' Releases locks from the last enumerated key until the map is empty, disposing each
        ''' non-Nothing lock, then forgets all documents. If Start was never called, only the
        ''' documents are cleared.
        ''' </summary>
        Private Sub Free()
            While m_Locks.Count > 0
                Dim key As String = m_Locks.Keys.ElementAtOrDefault(m_Locks.Count - 1)
                Dim value As Autodesk.AutoCAD.ApplicationServices.DocumentLock = m_Locks(key)
                m_Locks(key) = Nothing
                If (Not value Is Nothing) Then value.Dispose()
                m_Locks.Remove(key)
            End While
            m_Docs.Clear()
            m_LastSelectedDoc = Nothing
        End Sub
    End Class

    ''' <summary>
    ''' Builds one vertical run at a single picked X,Y: level 0 gets a pipe and an upward
    ''' connection, each middle level gets a pipe, a downward connection and a new upward one, and
    ''' the last level gets a pipe and a downward connection. Each cross-level pair stores the
    ''' other's drawing handle (OuterHandle) and object handle (ObjectHandle). Three levels give 3
    ''' pipes and 4 connections.
    ''' </summary>
    Public Sub ConnectFloors()
        ' legyen aktiv projectünk
        If Not Me.CheckProject() Then Exit Sub

        Dim IBasePoints As New LevelHeights
        If System.Windows.Forms.DialogResult.OK = VersionShift.ShowModal(IBasePoints, True) Then
            Dim Levels As List(Of LevelHeightValue) = IBasePoints.Levels

            ' Fewer than two levels leave nothing to connect; returning here comes before
            ' Project.Lock, so there is nothing to unlock.
            If (Levels.Count < 2) Then Exit Sub
            Project.Lock()
            Try
                ' megnyitom a bizonylatokat
                Dim LevelSheets As New LevelSheets(Instance.Project, Levels)
                ' dwg randomsheet
                Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = LevelSheets.Doc(Levels(0).dwghandle)
                If doc Is Nothing Then Exit Sub

                ' The point prompt runs on whichever document is active, which need not be doc.
                Dim ed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

                Dim PtOpts As Autodesk.AutoCAD.EditorInput.PromptPointOptions = New Autodesk.AutoCAD.EditorInput.PromptPointOptions(vbNewLine & "Kérem a beillesztési pontot: ")
                Dim PtRes As Autodesk.AutoCAD.EditorInput.PromptPointResult = ed.GetPoint(PtOpts)
                ' Cancelling the prompt returns before Start, so no document is locked; the
                ' Finally still unlocks the project.
                If PtRes.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Exit Sub

                Dim x As Double = PtRes.Value.X
                Dim y As Double = PtRes.Value.Y


                Dim tmpOC As WeltaVex.Objects.OuterConnection
                Dim tmpOC2 As WeltaVex.Objects.OuterConnection
                Dim tmpPipe As WeltaVex.Objects.Pipe
                ' From here every document is locked; the inner Catch cancels and rethrows on any
                ' failure, and End runs only on success.
                LevelSheets.Start()
                Try

                    ' create object
                    ' első pipe létrehozása
                    tmpPipe = CreatePipe(Levels(0), IBasePoints.PipeSystem, IBasePoints.Diameter, IBasePoints.Family, x, y, LevelSheets.Doc(Levels(0).dwghandle))
                    ' Upward connection (isUp True) at the top of level 0, carrying the pipe's
                    ' Connectivity0 value.
                    tmpOC = CreateOuterConnection(Levels(0), IBasePoints.PipeSystem, IBasePoints.Diameter, tmpPipe.Connectivity0, x, y, True, LevelSheets.Doc(Levels(0).dwghandle))

                    ' As oc0 the connection is tied to pipe item 1; the first level has no
                    ' downward link.
                    LinkPipe(tmpPipe, tmpOC, Nothing)
                    tmpPipe.Modified(LevelSheets.Doc(Levels(0).dwghandle))

                    ' Middle levels only; with exactly two levels the loop body never runs.
                    For i As Integer = 1 To Levels.Count - 2
                        ' pipe létrehása
                        tmpPipe = CreatePipe(Levels(i), IBasePoints.PipeSystem, IBasePoints.Diameter, IBasePoints.Family, x, y, LevelSheets.Doc(Levels(i).dwghandle))
                        tmpOC2 = CreateOuterConnection(Levels(i), IBasePoints.PipeSystem, IBasePoints.Diameter, tmpPipe.Connectivity0, x, y, False, LevelSheets.Doc(Levels(i).dwghandle))

                        ' csatlakozás a byFloor-ra
                        tmpOC.SetValue("OuterHandle", Levels(i).dwghandle)
                        tmpOC.SetValue("ObjectHandle", tmpOC2.Handle.Value)

                        ' az előző outer cs modification
                        tmpOC.Modified(LevelSheets.Doc(Levels(i - 1).dwghandle))

                        ' onnan vissza LEVEL-re
                        tmpOC2.SetValue("OuterHandle", Levels(i - 1).dwghandle)
                        tmpOC2.SetValue("ObjectHandle", tmpOC.Handle.Value)

                        ' The new upward connection replaces tmpOC, so the next level or the last
                        ' level links to this one.
                        tmpOC = CreateOuterConnection(Levels(i), IBasePoints.PipeSystem, IBasePoints.Diameter, tmpPipe.Connectivity0, x, y, True, LevelSheets.Doc(Levels(i).dwghandle))
                        LinkPipe(tmpPipe, tmpOC, tmpOC2)
                        tmpPipe.Modified(LevelSheets.Doc(Levels(i).dwghandle))
                        tmpOC2.Modified(LevelSheets.Doc(Levels(i).dwghandle))
                    Next

                    ' utolso
                    tmpPipe = CreatePipe(Levels(Levels.Count - 1), IBasePoints.PipeSystem, IBasePoints.Diameter, IBasePoints.Family, x, y, LevelSheets.Doc(Levels(Levels.Count - 1).dwghandle))
                    tmpOC2 = CreateOuterConnection(Levels(Levels.Count - 1), IBasePoints.PipeSystem, IBasePoints.Diameter, tmpPipe.Connectivity0, x, y, False, LevelSheets.Doc(Levels(Levels.Count - 1).dwghandle))

                    ' utolsó link az előzőhöz
                    tmpOC.SetValue("OuterHandle", Levels(Levels.Count - 1).dwghandle)
                    tmpOC.SetValue("ObjectHandle", tmpOC2.Handle.Value)

                    ' tmpOC belongs to the second-to-last level, so it is saved in that drawing;
                    ' with two levels this is level 0.
                    tmpOC.Modified(LevelSheets.Doc(Levels(Levels.Count - 2).dwghandle))

                    tmpOC2.SetValue("OuterHandle", Levels(Levels.Count - 2).dwghandle)
                    tmpOC2.SetValue("ObjectHandle", tmpOC.Handle.Value)

                    LinkPipe(tmpPipe, Nothing, tmpOC2)

                    tmpPipe.Modified(LevelSheets.Doc(Levels(Levels.Count - 1).dwghandle))
                    tmpOC2.Modified(LevelSheets.Doc(Levels(Levels.Count - 1).dwghandle))


                Catch ex As Exception
                    ' Aborts the caches and releases the locks, then rethrows; the outer Finally
                    ' still unlocks the project.
                    LevelSheets.Cancel()
                    Throw
                End Try

                LevelSheets.End()
            Finally
                Me.Project.Unlock()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The concrete pipe class is chosen by name: Pipe.GetTable(Family) must name a class in
    ''' WeltaVex.Objects that derives from Pipe, or TryCast yields Nothing and Initialize throws.
    ''' The line runs vertically at (x,y) from StartH to EndH, and the diameter is lowercased.
    ''' </summary>
    Private Function CreatePipe(level As LevelHeightValue, System As Integer, Diameter As String, Family As Integer, x As Double, y As Double, doc As Autodesk.AutoCAD.ApplicationServices.Document) As WeltaVex.Objects.Pipe
        ' Pipes
        Dim P As WeltaVex.Objects.Pipe = TryCast(Activator.CreateInstance(Type.GetType("WeltaVex.Objects." & WeltaVex.Objects.Pipe.GetTable(Family))), WeltaVex.Objects.Pipe)
        P.Initialize(Family, Diameter.ToLower(), System)
        P.CreateLine(New Autodesk.AutoCAD.Geometry.Point3d(x, y, level.StartH), New Autodesk.AutoCAD.Geometry.Point3d(x, y, level.EndH), doc)
        Return P
    End Function
    ''' <summary>
    ''' Created at the origin and tagged with system, diameter and connectivity, then turned a
    ''' quarter turn about Y around its position (+90° up, -90° down) and moved by (x,y,EndH) or
    ''' (x,y,StartH). That displacement lands on the target point only because the object starts at
    ''' the origin.
    ''' </summary>
    Private Function CreateOuterConnection(level As LevelHeightValue, System As Integer, Diameter As String, Connectivity As Integer, x As Double, y As Double, isUp As Boolean, doc As Autodesk.AutoCAD.ApplicationServices.Document) As WeltaVex.Objects.OuterConnection
        ' OuterConnection
        Dim O As WeltaVex.Objects.OuterConnection = New WeltaVex.Objects.OuterConnection
        O.Initialize("OuterConnection")
        O.CreateObject(Autodesk.AutoCAD.Geometry.Point3d.Origin, doc, "0")
        O.SetValue("System", System)
        O.SetValue("Diameter", Diameter)
        O.SetValue("Connectivity", Connectivity)
        O.Modified(doc)
        If (isUp) Then
            O.Rotate(Math.PI / 2, Autodesk.AutoCAD.Geometry.Vector3d.YAxis, O.Position, doc)
            O.Displace(New Autodesk.AutoCAD.Geometry.Vector3d(x, y, level.EndH), doc)
        Else
            O.Rotate(-Math.PI / 2, Autodesk.AutoCAD.Geometry.Vector3d.YAxis, O.Position, doc)
            O.Displace(New Autodesk.AutoCAD.Geometry.Vector3d(x, y, level.StartH), doc)
        End If
        O.UpdateSystem(doc)

        Return O
    End Function
    ''' <summary>
    ''' Writes each link in both directions as handle plus index: oc1 is tied to pipe item 0 and oc0
    ''' to pipe item 1, and each connection's item 0 records which pipe item it meets (0 or 1) while
    ''' the pipe side records 0.
    ''' </summary>
    Private Sub LinkPipe(p As objects.Pipe, oc0 As objects.OuterConnection, oc1 As objects.OuterConnection)
        ' csatlkoztatás, ONE IS SHOULD BE NOTHING
        If Not oc1 Is Nothing Then
            oc1(0).SetValue("Connected", p.Handle.Value)
            oc1(0).SetValue("ConnectedIndex", 0)
            p(0).SetValue("Connected", oc1.Handle.Value)
            p(0).SetValue("ConnectedIndex", 0)
        End If
        If Not oc0 Is Nothing Then
            oc0(0).SetValue("Connected", p.Handle.Value)
            oc0(0).SetValue("ConnectedIndex", 1)
            p(1).SetValue("Connected", oc0.Handle.Value)
            p(1).SetValue("ConnectedIndex", 0)
        End If
    End Sub

    ''' <summary>
    ''' Shows a message and returns False when there is no active project, including when the
    ''' palette has never been shown.
    ''' </summary>
    Public Function CheckProject() As Boolean
        If Instance.Project Is Nothing Then
            MsgBox("Kérem, hozzon létre vagy töltsön be egy projektet!")
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' The palette and its control are built only on the first call; later calls reuse them and
    ''' only make the palette visible.
    ''' </summary>
    Public Sub Show()
        If pManagerPalette = Nothing Then
            pManagerPalette = New Autodesk.AutoCAD.Windows.PaletteSet("HCAD_PROJECTMAN", Guid.NewGuid())
            pManager = New ProjectManUserControl()
            pManagerPalette.Style = Autodesk.AutoCAD.Windows.PaletteSetStyles.ShowPropertiesMenu Or
             Autodesk.AutoCAD.Windows.PaletteSetStyles.NameEditable Or
             Autodesk.AutoCAD.Windows.PaletteSetStyles.ShowAutoHideButton Or
             Autodesk.AutoCAD.Windows.PaletteSetStyles.ShowCloseButton Or
             Autodesk.AutoCAD.Windows.PaletteSetStyles.UsePaletteNameAsTitleForSingle
            pManagerPalette.MinimumSize = New System.Drawing.Size(300, 500)
            pManagerPalette.Add("Projekt kezelő", pManager)
            pManagerPalette.KeepFocus = True
        End If
        pManagerPalette.Visible = True
    End Sub
    ''' <summary>
    ''' Passes the control's current project back to SetActiveProject; does nothing while the
    ''' palette is hidden or not yet built.
    ''' </summary>
    Friend Sub RefreshTree()
        If Not pManager Is Nothing AndAlso Not pManagerPalette Is Nothing AndAlso pManagerPalette.Visible Then
            Me.pManager.SetActiveProject(pManager.ActiveProject)
        End If
    End Sub
    Public Shared Sub Close()
        ' Uses m_Instance rather than Instance, so closing never creates the singleton.
        If Not m_Instance Is Nothing Then m_Instance.CloseInstance()
    End Sub
    ''' <summary>
    ''' Acts only once the palette control exists.
    ''' </summary>
    Private Sub CloseInstance()
        If Not pManager Is Nothing Then
            pManager.CloseAll()
        End If
    End Sub
    ''' <summary>
    ''' Private, so Instance is the only way to obtain the object.
    ''' </summary>
    Private Sub New()

    End Sub
    Private Shared m_Instance As ProjectManager = Nothing
    ''' <summary>
    ''' Created lazily on first access and then reused for the rest of the session.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As ProjectManager
        Get
            If (m_Instance Is Nothing) Then
                m_Instance = New ProjectManager()
            End If
            Return m_Instance
        End Get
    End Property
End Class

End Namespace
