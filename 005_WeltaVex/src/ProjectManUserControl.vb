' Manages sheet-set projects inside the drawing editor: it keeps the list of projects the user has
' opened, shows the active one as a tree of subsets and sheets, and runs creation, editing,
' renaming and removal from context menus. m_OpenedProjects and m_ActiveProject are the shared
' state. The combo box rebuilds its items from that list and from a recent-files log each time it
' drops down, and picking an item opens or activates a project. SetActiveProject clears the tree
' and rebuilds it by walking the sheet set recursively, tagging every node with a type and a
' component handle that the handlers later resolve back through the project. Option Compare Text
' makes every = string test in this file case-insensitive, while String.Equals calls stay
' case-sensitive.
Option Compare Text

Imports ACSMCOMPONENTS19Lib
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Xml.Serialization.XmlSerializer
Imports System.IO

Public Class ProjectManUserControl
#Region " WeltaVexTreeNode class "
    ''' <summary>
    ''' Tree node that carries the data the handlers need. Type picks the context menu, icon and
    ''' details text. ComponentHandle is the string handle passed to GetComponentByHandle or
    ''' SelectSubSet. The root node built in SetActiveProject never gets a handle, so it stays
    ''' Nothing; NewSubset and the remove handlers rely on that to recognise the sheet-set level.
    ''' </summary>
    Friend Class WeltaVexTreeNode
        Inherits TreeNode

        Sub New(ByVal Text As String)
            MyBase.New(Text)
        End Sub

        Public Type As WeltaVexTreeNodeType
        ''' <summary>
        ''' Set from GetObjectId.GetHandle for every subset and sheet node, and left unset on the
        ''' root.
        ''' </summary>
        Public ComponentHandle As String
    End Class
#End Region

#Region " Fields "
    ''' <summary>
    ''' Every project opened or created through this control. Projects are added by EditProject,
    ''' OpenProject and the Recent combo case, and removed by CloseAll and the Close menu item.
    ''' </summary>
    Dim m_OpenedProjects As New List(Of ProjectMan.Project)
    ''' <summary>
    ''' Nothing when no project is shown. It changes only through SetActiveProject and CloseAll, and
    ''' most handlers dereference it without a null check.
    ''' </summary>
    Dim m_ActiveProject As ProjectMan.Project = Nothing

    ''' <summary>
    ''' Stored as ComboItem.Id and dispatched on in ComboBox_SelectedIndexChanged. Separator items
    ''' are also selectable, so that handler has a case for them.
    ''' </summary>
    Private Enum ComboItemType
        Opened
        [New]
        Open
        Recent
        Separator
    End Enum

    ''' <summary>
    ''' Assigned in InsertTreeNodes from the subset custom properties. Icon indexes follow the type:
    ''' SheetSet 0, FloorSubSet 1, AllFloorsSubSet and AllDocsSubSet 2, SubSet 3, Sheet 4. Code that
    ''' creates nodes elsewhere must keep the same mapping.
    ''' </summary>
    Public Enum WeltaVexTreeNodeType
        SheetSet
        AllFloorsSubSet
        AllDocsSubSet
        FloorSubSet
        SubSet
        Sheet
    End Enum

#End Region

#Region " Props "
    ''' <summary>
    ''' Returns the live list object rather than a copy, so anything a caller adds or removes
    ''' changes what the combo box lists.
    ''' </summary>
    Public ReadOnly Property OpenedProjects() As List(Of ProjectMan.Project)
        Get
            Return Me.m_OpenedProjects
        End Get
    End Property

    Public ReadOnly Property ActiveProject() As ProjectMan.Project
        Get
            Return Me.m_ActiveProject
        End Get
    End Property
#End Region

#Region "Recent list "
    ''' <summary>
    ''' Rebuilt by getRecent on every dropdown. It holds only paths whose files existed when the log
    ''' was read.
    ''' </summary>
    Private m_Recents() As String

    ''' <summary>
    ''' Reads the recent-files log in two passes: the first counts the lines naming files that still
    ''' exist, and the second copies them into an array of exactly that size. Example: for a log of
    ''' three lines where the second file was deleted, valid is 2, ReDim(1) gives two slots, and
    ''' they receive lines one and three. With no log file, or no surviving paths, m_Recents becomes
    ''' an empty array, because ReDim to -1 gives length zero.
    ''' </summary>
    Private Sub getRecent()
        ' saveRecent builds the same path, so both must change together.
        Dim filename As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal) & System.IO.Path.DirectorySeparatorChar & "WeltaVex_recent.log"

        Dim lines() As String = New String(-1) {}
        Dim returnValues() As String = New String(-1) {}
        If System.IO.File.Exists(filename) Then
            lines = System.IO.File.ReadAllLines(filename)
            Dim valid As Integer = 0
            For index As Integer = 0 To lines.Length - 1
                If System.IO.File.Exists(lines(index)) Then
                    valid += 1
                End If
            Next

            ReDim returnValues(valid - 1)
            valid = 0
            For index As Integer = 0 To lines.Length - 1
                If System.IO.File.Exists(lines(index)) Then
                    returnValues(valid) = lines(index)
                    valid += 1
                End If
            Next
        End If

        Me.m_Recents = returnValues
    End Sub

    ''' <summary>
    ''' Moves newItem to the top of the log, dropping any earlier line equal to it. The
    ''' String.Equals test is ordinal and case-sensitive, so the same path written in a different
    ''' case is kept as a separate entry.
    ''' </summary>
    Private Sub saveRecent(ByVal newItem As String)
        Dim filename As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal) & System.IO.Path.DirectorySeparatorChar & "WeltaVex_recent.log"

        If System.IO.File.Exists(filename) Then
            Dim maxCount As Integer = 5
            Dim newValues As New System.Collections.Generic.List(Of String)
            Dim oldValues() As String = System.IO.File.ReadAllLines(filename)

            Dim index As Integer
            ' The loop reads indexes 0 through Min(Length - 1, 5), so at most the first six lines
            ' are looked at. Example: a log of eight lines reads indexes 0 to 5.
            For index = 0 To System.Math.Min(oldValues.Length - 1, maxCount)
                If Not oldValues(index).Equals(newItem) Then
                    newValues.Add(oldValues(index))
                End If
            Next

            ' When exactly five old lines survive, the fifth is dropped before the insert.
            ' Example: with log A,B,C,D,E and new item F, A to E are kept, E is removed, and the
            ' file becomes F,A,B,C,D.
            If newValues.Count = 5 Then
                newValues.RemoveAt(4)
            End If
            newValues.Insert(0, newItem)

            ' Deleting first and then calling AppendText rewrites the file from scratch instead of
            ' adding to it.
            System.IO.File.Delete(filename)
            Dim sw As System.IO.StreamWriter = System.IO.File.AppendText(filename)
            For Each s As String In newValues
                sw.WriteLine(s)
            Next
            sw.Close()
        Else
            ' On first creation the path is written without a line terminator; ReadAllLines still
            ' returns it as one line, and the next save rewrites the file line by line.
            Dim sw As System.IO.StreamWriter = System.IO.File.AppendText(filename)
            sw.Write(newItem)
            sw.Close()
        End If
    End Sub
#End Region

#Region " Read and/or create project "

    ''' <summary>
    ''' Closes all opened projects
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CloseAll()
        ' Clears the active project first and then closes every opened project. The tree and combo
        ' box are not touched here, so a caller that wants an empty view must also call
        ' SetActiveProject(Nothing).
        Me.m_ActiveProject = Nothing
        For Each p As ProjectMan.Project In Me.m_OpenedProjects
            p.CloseProject()
        Next
        Me.m_OpenedProjects.Clear()
    End Sub

    ''' <summary>
    ''' Returns the Database of a document already open in the editor when its full path matches
    ''' filename. GetFileInfo(...).FullName normalises both sides, so relative and absolute
    ''' spellings of the same path match. Otherwise it reads the DWG into a new side database that
    ''' has no document attached.
    ''' </summary>
    Private Function GetDatabaseFromFile(ByVal filename As String) As Autodesk.AutoCAD.DatabaseServices.Database
        Dim Database As Autodesk.AutoCAD.DatabaseServices.Database
        For Each doc As Autodesk.AutoCAD.ApplicationServices.Document In Core.Application.DocumentManager
            ' Documents with no file name or an empty one are unsaved drawings. They are skipped
            ' so that GetFileInfo, which throws on an empty path, is never called for them.
            If doc.Database.Filename IsNot Nothing Then
                If doc.Database.Filename.Equals("") Then
                    Continue For
                End If
                If My.Computer.FileSystem.GetFileInfo(doc.Database.Filename).FullName.Equals(My.Computer.FileSystem.GetFileInfo(filename).FullName) Then
                    Return doc.Database
                End If
            End If
        Next

        ' Database(False, True) creates an empty database with no default drawing contents, ready
        ' for ReadDwgFile to fill.
        Database = New Autodesk.AutoCAD.DatabaseServices.Database(False, True)
        ' FileShare.Read lets other processes keep reading the file while it is loaded. False
        ' disallows code-page conversion, and the password is empty.
        Database.ReadDwgFile(filename, System.IO.FileShare.Read, False, "")
        Return Database
    End Function

    ''' <summary>
    ''' Makes p the active project and rebuilds the combo box, tree and details from it. Passing the
    ''' project that is already active is the way to refresh the view after edits; EditFloors and
    ''' the Separator combo case do this. Passing Nothing clears all three controls.
    ''' </summary>
    Public Sub SetActiveProject(ByVal p As ProjectMan.Project)
        ' Leaves the controls untouched only when there was no project and none is being set. Any
        ' other call clears and rebuilds them.
        If Me.m_ActiveProject Is Nothing And p Is Nothing Then
            Exit Sub
        End If
        Me.m_ActiveProject = p

        ' Clearing the items makes the combo box raise SelectedIndexChanged with SelectedItem
        ' Nothing, which the handler ignores through its outer null test.
        Me.ComboBox.Items.Clear()
        Me.ProjectElementsTreeView.Nodes.Clear()
        Me.DetailsTextBox.Clear()

        If Me.m_ActiveProject Is Nothing Then
            Exit Sub
        End If

        ' The project name is inserted as a plain String, not a ComboItem. Selecting it raises
        ' SelectedIndexChanged, and the handler exits early on the type check, so this step cannot
        ' reopen or re-run anything.
        Me.ComboBox.Items.Insert(0, p.Name)
        Me.ComboBox.SelectedIndex = 0

        Dim node As New WeltaVexTreeNode(Me.m_ActiveProject.Name)
        node.Type = WeltaVexTreeNodeType.SheetSet
        node.ImageIndex = 0
        node.SelectedImageIndex = 0
        Me.ProjectElementsTreeView.Nodes.Add(node)
        Me.ProjectElementsTreeView.TopNode = node
        node.ContextMenuStrip = Me.RootContextMenuStrip

        ' Fills the tree with the whole sheet set hierarchy beneath the root. Selecting the root
        ' afterwards raises AfterSelect, which writes the project details.
        Me.InsertTreeNodes(Me.m_ActiveProject.SheetSet.GetSheetEnumerator, node)
        node.ExpandAll()
        Me.ProjectElementsTreeView.SelectedNode = node
    End Sub

    ''' <summary>
    ''' Consumes the enumerator by calling Next until it returns Nothing. Sheets become leaf nodes.
    ''' Subsets get a type from their custom properties and then recurse into their own enumerator,
    ''' so nesting depth follows the sheet set. Components whose type name is neither AcSmSheet nor
    ''' AcSmSubset are skipped. The type-name tests use =, so they are case-insensitive under Option
    ''' Compare Text.
    ''' </summary>
    Private Sub InsertTreeNodes(ByRef ssNodes As ACSMCOMPONENTS19Lib.IAcSmEnumComponent, ByRef parentnode As WeltaVexTreeNode)
        Dim ssNode As IAcSmComponent = ssNodes.Next

        Do While Not ssNode Is Nothing
            If ssNode.GetTypeName = "AcSmSheet" Then
                Dim node As New WeltaVexTreeNode(ssNode.GetName)
                node.Type = WeltaVexTreeNodeType.Sheet
                node.ComponentHandle = ssNode.GetObjectId.GetHandle
                node.ImageIndex = 4
                node.SelectedImageIndex = 4
                node.ContextMenuStrip = Me.SheetContextMenuStrip
                parentnode.Nodes.Add(node)
            ElseIf ssNode.GetTypeName = "AcSmSubset" Then
                Dim node As New WeltaVexTreeNode(ssNode.GetName)
                ' AllFloors is tested before AllDocs, so a subset with both flags becomes
                ' AllFloorsSubSet. The Floor flag is read only when neither of them is set.
                Dim AllFLoors As Boolean = CBool(Me.m_ActiveProject.GetCustomProperty("AllFloors", ssNode))
                Dim AllDocs As Boolean = CBool(Me.m_ActiveProject.GetCustomProperty("AllDocs", ssNode))
                If AllFLoors Then
                    node.Type = WeltaVexTreeNodeType.AllFloorsSubSet
                    node.ContextMenuStrip = Me.AllFloorsContextMenuStrip
                    node.ImageIndex = 2
                    node.SelectedImageIndex = 2
                ElseIf AllDocs Then
                    node.Type = WeltaVexTreeNodeType.AllDocsSubSet
                    node.ContextMenuStrip = Me.AllDocsContextMenuStrip
                    node.ImageIndex = 2
                    node.SelectedImageIndex = 2
                Else
                    Dim floor As Boolean = CBool(Me.m_ActiveProject.GetCustomProperty("Floor", ssNode))
                    If floor Then
                        node.Type = WeltaVexTreeNodeType.FloorSubSet
                        ' A floor subset whose parent's displayed text is "Dokumentáció" gets the
                        ' AllDocs menu instead of the floor menu. This name matches the
                        ' documentation subset that EditProject creates. The test uses the node
                        ' text, so renaming that subset changes which menu its floor children get.
                        If parentnode.Text = "Dokumentáció" Then
                            node.ContextMenuStrip = Me.AllDocsContextMenuStrip
                        Else
                            node.ContextMenuStrip = Me.FloorContextMenuStrip
                        End If
                        node.ImageIndex = 1
                        node.SelectedImageIndex = 1
                    Else
                        node.Type = WeltaVexTreeNodeType.SubSet
                        node.ContextMenuStrip = Me.SubsetContextMenuStrip
                        node.ImageIndex = 3
                        node.SelectedImageIndex = 3
                    End If
                End If

                node.ComponentHandle = ssNode.GetObjectId.GetHandle
                parentnode.Nodes.Add(node)

                ' Implicit narrowing from IAcSmComponent, relying on the type-name check above to
                ' know that the component is a subset.
                Dim ss As AcSmSubset = ssNode
                Me.InsertTreeNodes(ss.GetSheetEnumerator(), node)
            End If
            ssNode = ssNodes.Next
        Loop
    End Sub
#End Region

#Region " UserControl events "
    ''' <summary>
    ''' Sets the captions of the group boxes and menu items at run time, replacing whatever text the
    ''' designer assigned.
    ''' </summary>
    Private Sub ProjectManUserControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.ProjectElementsGroupBox.Text = "Projekt elemek"
        Me.DetailsGroupBox.Text = "Részletek"

        Me.ConnectFloorsToolStripMenuItem.Text = "Szintek összekötése"

        Me.OpenToolStripMenuItem.Text = "Megnyitás"
        Me.OpenReadonlyToolStripMenuItem.Text = "Megnyitás csak olvasásra"
        Me.RenameToolStripMenuItem.Text = "Átnevezés"
        Me.RemoveToolStripMenuItem.Text = "Eltávolítás"

        Me.CloseToolStripMenuItem.Text = "Bezárás"
        Me.EditToolStripMenuItem.Text = "Szerkesztés"
        Me.TransformToolStripMenuItem.Text = "Átalakítás"
        Me.NewSubsetToolStripMenuItem.Text = "Új alkészlet"
        Me.NewSheetToolStripMenuItem.Text = "Új lap"
        Me.AddSheetToolStripMenuItem.Text = "Lap hozzáadása"

        Me.NewSubsetToolStripMenuItem1.Text = "Új alkészlet"
        Me.NewSheetToolStripMenuItem1.Text = "Új lap"
        Me.AddSheetToolStripMenuItem1.Text = "Lap hozzáadása"
        Me.RenameToolStripMenuItem1.Text = "Átnevezés"
        Me.RemoveToolStripMenuItem1.Text = "Eltávolítás"

        Me.EditFloorsToolStripMenuItem.Text = "Szintek szerkesztése"
        Me.NewSheetToolStripMenuItem2.Text = "Új lap"
        Me.AddSheetToolStripMenuItem2.Text = "Lap hozzáadása"
    End Sub

    ''' <summary>
    ''' Rebuilds the dropdown every time it opens. Open projects come first, with the active one
    ''' marked by "* " and the others padded with two spaces so the names line up. A separator
    ''' follows when any project is open, then the New and Open commands, then the recent files.
    ''' Each project item keeps its Project in Tag, and each recent item keeps its full path in Tag.
    ''' </summary>
    Private Sub ComboBox_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox.DropDown
        Me.ComboBox.Items.Clear()

        If Me.OpenedProjects.Count > 0 Then
            Dim newItem As ComboItem
            For Each p As ProjectMan.Project In Me.OpenedProjects
                If p.Equals(Me.ActiveProject) Then
                    newItem = New ComboItem(ComboItemType.Opened, "* " & p.Name)
                Else
                    newItem = New ComboItem(ComboItemType.Opened, "  " & p.Name)
                End If
                newItem.Tag = p
                Me.ComboBox.Items.Add(newItem)
            Next
            Me.ComboBox.Items.Add(New ComboItem(ComboItemType.Separator, "_________________________"))
        End If

        Me.ComboBox.Items.Add(New ComboItem(ComboItemType.New, "Új..."))
        Me.ComboBox.Items.Add(New ComboItem(ComboItemType.Open, "Megnyitás..."))
        ' Re-reads the log on every dropdown, so files deleted since the last read disappear from
        ' the list.
        Me.getRecent()
        If Me.m_Recents.Length > 0 Then
            Me.ComboBox.Items.Add(New ComboItem(ComboItemType.Separator, "_________________________"))
            For i As Integer = 0 To Me.m_Recents.Length - 1
                ' Only the file name is shown; the full path travels in Tag for the Recent case in
                ' SelectedIndexChanged.
                Dim newItem As New ComboItem(ComboItemType.Recent, getRecentItemName(Me.m_Recents(i)))
                newItem.Tag = Me.m_Recents(i)
                Me.ComboBox.Items.Add(newItem)
                ' The exit at i = 5 caps the list at six recent entries, indexes 0 to 5.
                If i = 5 Then Exit For
            Next
        End If

    End Sub

    ''' <summary>
    ''' Returns the last path segment, including the extension, for display.
    ''' </summary>
    Private Function getRecentItemName(ByVal s As String) As String
        Return System.IO.Path.GetFileName(s)
    End Function

    ''' <summary>
    ''' Runs the project wizard. With p = Nothing it creates a new project from default values;
    ''' otherwise it edits p with the pages pre-filled from it. The pages share references, so the
    ''' site page and the confirm page read the client page, and the confirm page also reads the
    ''' others. On OK it writes the pages into the project, makes sure the floor and documentation
    ''' subsets exist, updates both from the floor list, and rebuilds the view.
    ''' </summary>
    Private Sub EditProject(ByVal p As ProjectMan.Project)
        Dim wf As New WizardForm
        Dim cdp As New ClientDataPage
        Dim sdp As New SiteDataPage
        Dim ddp As New DisciplineDataPage
        Dim vp As New VacuumPage
        Dim fp As New FloorsPage
        Dim cp As New ConfirmPage

        If p IsNot Nothing Then
            ' The project location is fixed once the project exists, so the path button is
            ' disabled and the path check is turned off.
            cdp.ProjectPathButton.Enabled = False
            cdp.ProjectName = p.SheetSet.GetName
            cdp.CheckPath = False
            cdp.Read(p)
            sdp.Read(p)
            ddp.Read(p)
            fp.Read(p)
        Else
            ' New-project defaults. The details view prints the velocities in m/s and the
            ' temperatures in °C.
            ddp.HeatingCalcVelocity = 1.0
            ddp.WaterCalcVelocity = 1.0
            ddp.WaterStrangVelocity = 2.0
            ddp.HeatingStrangVelocity = 2.0
            ddp.WinterTemperature = -15

            ddp.HC_Forw = 55
            ddp.HC_Bacw = 45
            ddp.FH_Forw = 45
            ddp.FH_Bacw = 35
            ddp.CC_Forw = 15
            ddp.CC_Bacw = 20
        End If

        sdp.ClientData = cdp
        cp.ClientData = cdp
        cp.SiteData = sdp
        cp.DisciplineData = ddp
        cp.Floors = fp

        wf.Pages.Add(cdp)
        wf.Pages.Add(sdp)
        wf.Pages.Add(ddp)
        wf.Pages.Add(fp)
        wf.Pages.Add(cp)

        ' Pages are shown in the order they were added: client, site, discipline, floors, confirm.
        If System.Windows.Forms.DialogResult.OK = VersionShift.ShowModal(wf, True) Then
            ' A new project must be created before the pages can write into it. Only new projects
            ' are added to the opened list and the recent log here.
            If p Is Nothing Then
                p = New ProjectMan.Project
                p.NewProject(cdp.ProjectName, cdp.ProjectPath, cdp.Description)
                Me.OpenedProjects.Add(p)
                Me.saveRecent(p.FileName)
            Else
                ' Name and description changes are wrapped in Lock/Unlock. Finally makes sure
                ' Unlock runs even if SetName or SetDesc throws.
                p.Lock()
                Try
                    p.SheetSet.SetName(cdp.ProjectName)
                    p.SheetSet.SetDesc(cdp.Description)
                Finally
                    p.Unlock()
                End Try
            End If
            ' This flag decides whether AfterSelect shows the full details and whether the root
            ' menu enables Edit or Transform. Running the wizard therefore turns a plain sheet set
            ' into a flagged one.
            p.SetProperty("WeltaVexProject", True)
            cdp.Write(p)
            sdp.Write(p)
            ddp.Write(p)

            ' The floor subset's handle is stored as a project property. The subset is created
            ' only when the property is missing or empty, which normally means the first run, and
            ' later runs reuse it. Example: on the first wizard run fh is empty, the "Szintek"
            ' subset is added and its handle saved; on later runs SelectSubSet finds it through
            ' that handle.
            Dim fh As String = CStr(p.GetProperty("FloorHandle"))
            Dim FloorSet As IAcSmSubset
            If fh Is Nothing OrElse fh.Equals("") Then
                FloorSet = p.AddSubSet("Szintek", "Szintek a PlanPipe projektben", Nothing)
                p.SetProperty("FloorHandle", FloorSet.GetObjectId.GetHandle)
            Else
                FloorSet = p.SelectSubSet(fh, Nothing)
            End If
            Dim floors As List(Of ProjectMan.Project.Floor) = fp.Floors
            p.UpdateFloors(FloorSet, floors)

            ' The documentation subset follows the same create-once pattern, using the DocHandle
            ' property.
            Dim dh As String = CStr(p.GetProperty("DocHandle"))
            Dim DocSet As IAcSmSubset
            If dh Is Nothing OrElse dh.Equals("") Then
                DocSet = p.AddSubSet("Dokumentáció", "Dokumentáció", Nothing)
                p.SetProperty("DocHandle", DocSet.GetObjectId.GetHandle)
            Else
                DocSet = p.SelectSubSet(dh, Nothing)
            End If
            ' UpdateDocs receives the same floor list that was just passed to UpdateFloors.
            p.UpdateDocs(DocSet, floors)

            ' Rebuilds the tree so that new or renamed subsets and sheets appear.
            Me.SetActiveProject(p)
        End If
    End Sub

    ''' <summary>
    ''' Asks for a .dst file. If a project already open matches the file (CheckIsFilename), that
    ''' project is only activated and the recent log is left as it is. Otherwise the project is
    ''' opened, added to the list, activated, and then recorded in the recent log.
    ''' </summary>
    Private Sub OpenProject()
        Me.OpenDialog.DefaultExt = "dst"
        Me.OpenDialog.Filter = "Lapkészlet|*.dst"
        Me.OpenDialog.Title = "Válasszon projektet"
        Me.OpenDialog.FileName = ""

        If DialogResult.OK = Me.OpenDialog.ShowDialog Then
            If Not Me.OpenDialog.FileName.Equals("") Then
                For Each p As ProjectMan.Project In Me.m_OpenedProjects
                    If p.CheckIsFilename(Me.OpenDialog.FileName) Then
                        Me.SetActiveProject(p)
                        Exit Sub
                    End If
                Next

                Dim open As ProjectMan.Project = New ProjectMan.Project
                open.OpenProject(Me.OpenDialog.FileName)
                Me.OpenedProjects.Add(open)
                Me.SetActiveProject(open)
                Me.saveRecent(Me.OpenDialog.FileName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks for a name and description and creates a subset under node. The root node has no
    ''' handle, so the subset goes directly into the sheet set. Otherwise the handle must resolve to
    ''' a subset; if it resolves to anything else, TryCast gives Nothing and nothing is created. The
    ''' new node is always a plain SubSet, whatever kind of subset its parent is.
    ''' </summary>
    Private Sub NewSubset(ByVal node As WeltaVexTreeNode)
        Dim nd As New NameDescForm
        nd.Text = "Új halmaz"
        nd.NameLabel.Text = "Halmaz neve"
        nd.DescriptionLabel.Text = "Leírás"

        If System.Windows.Forms.DialogResult.OK = VersionShift.ShowModal(nd, True) Then
            Me.m_ActiveProject.Lock()
            Try
                Dim [set] As IAcSmSubset = Nothing
                If node.ComponentHandle Is Nothing OrElse node.ComponentHandle.Equals("") Then
                    [set] = Me.m_ActiveProject.SheetSet.CreateSubset(nd.NameText, nd.Description)
                Else
                    Dim ss As ACSMCOMPONENTS19Lib.AcSmSubset = TryCast(Me.m_ActiveProject.GetComponentByHandle(node.ComponentHandle), ACSMCOMPONENTS19Lib.AcSmSubset)
                    If ss IsNot Nothing Then
                        [set] = ss.CreateSubset(nd.NameText, nd.Description)
                    End If
                End If

                If [set] IsNot Nothing Then
                    Dim newNode As New WeltaVexTreeNode(nd.NameText)
                    newNode.Type = WeltaVexTreeNodeType.SubSet
                    newNode.ContextMenuStrip = Me.SubsetContextMenuStrip
                    newNode.ComponentHandle = [set].GetObjectId.GetHandle
                    newNode.ImageIndex = 3
                    newNode.SelectedImageIndex = 3
                    node.Nodes.Add(newNode)
                    Me.ProjectElementsTreeView.SelectedNode = newNode
                End If
            Finally
                ' Unlock runs even when creation throws, so the project is never left locked by
                ' this method.
                Me.m_ActiveProject.Unlock()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Copies an existing drawing into the project as a new sheet of the subset behind node. The
    ''' source DWG is loaded first, then the sheet data is asked for, the sheet is added, and the
    ''' loaded database is saved to the layout file path of the new sheet. Exceptions from any step
    ''' are reported through ErrorHandler rather than passed to the menu handler.
    ''' </summary>
    Private Sub AddSheet(ByVal node As WeltaVexTreeNode)
        Try
            Dim selNode As WeltaVexTreeNode = TryCast(Me.ProjectElementsTreeView.SelectedNode, WeltaVexTreeNode)
            ' Stops quietly when nothing is selected in the tree. The subset used later still
            ' comes from the node parameter.
            If selNode Is Nothing Then Exit Sub

            Me.OpenDialog.DefaultExt = "dwg"
            Me.OpenDialog.Filter = "Rajz|*.dwg"
            Me.OpenDialog.Title = "Válasszon rajzot"
            Me.OpenDialog.FileName = ""

            If DialogResult.OK = Me.OpenDialog.ShowDialog Then
                If Not Me.OpenDialog.FileName.Equals("") Then
                    ' Loads the chosen drawing, or reuses its database if the drawing is already
                    ' open in the editor.
                    Dim DB As Autodesk.AutoCAD.DatabaseServices.Database = GetDatabaseFromFile(Me.OpenDialog.FileName)

                    Try
                        Dim sheetForm As New NewSheetForm
                        If System.Windows.Forms.DialogResult.OK = VersionShift.ShowModal(sheetForm, True) Then
                            Dim [set] As IAcSmSubset = Me.m_ActiveProject.SelectSubSet(node.ComponentHandle, Nothing)
                            Dim sh As IAcSmSheet = Me.m_ActiveProject.AddSheet(sheetForm.SheetName, sheetForm.Description, sheetForm.Title, sheetForm.Number, [set], "", "")
                            Me.m_ActiveProject.Lock()
                            Try
                                ' Writes the source drawing to the path that the sheet set
                                ' assigned to the new sheet's layout, in the AC1027 file format.
                                DB.SaveAs(sh.GetLayout.GetFileName, DwgVersion.AC1027)
                            Finally
                                Me.m_ActiveProject.Unlock()
                            End Try

                            Dim newNode As New WeltaVexTreeNode(sh.GetName)
                            newNode.Type = WeltaVexTreeNodeType.Sheet
                            newNode.ContextMenuStrip = Me.SheetContextMenuStrip
                            newNode.ComponentHandle = sh.GetObjectId.GetHandle
                            newNode.ImageIndex = 4
                            newNode.SelectedImageIndex = 4
                            node.Nodes.Add(newNode)
                            Me.ProjectElementsTreeView.SelectedNode = newNode
                        End If
                    Finally
                        ' Runs whether the sheet dialog was accepted, cancelled or failed.
                        DB.Dispose()
                    End Try

                End If
            End If
        Catch ex As Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    ''' <summary>
    ''' Adds an empty sheet to the subset behind node and a matching tree node, without copying any
    ''' drawing. This method has no Try; exceptions reach the Catch of the menu handler that called
    ''' it.
    ''' </summary>
    Private Sub NewSheet(ByVal node As WeltaVexTreeNode)
        Dim sheetForm As NewSheetForm = New NewSheetForm()
        If System.Windows.Forms.DialogResult.OK = VersionShift.ShowModal(sheetForm, True) Then
            Dim [set] As IAcSmSubset = Me.m_ActiveProject.SelectSubSet(node.ComponentHandle, Nothing)
            Dim st As IAcSmSheet = Me.m_ActiveProject.AddSheet(sheetForm.SheetName, sheetForm.Description, sheetForm.Title, sheetForm.Number, [set], "", "")

            Dim newNode As WeltaVexTreeNode = New WeltaVexTreeNode(st.GetName)
            newNode.Type = WeltaVexTreeNodeType.Sheet
            newNode.ContextMenuStrip = Me.SheetContextMenuStrip
            newNode.ComponentHandle = st.GetObjectId.GetHandle
            newNode.ImageIndex = 4
            newNode.SelectedImageIndex = 4
            node.Nodes.Add(newNode)
            Me.ProjectElementsTreeView.SelectedNode = newNode
        End If
    End Sub

    ''' <summary>
    ''' Dispatches the command chosen in the dropdown. Selections that are Nothing or not ComboItem,
    ''' such as the plain name string that SetActiveProject inserts, are ignored. This keeps the
    ''' handler from re-running while SetActiveProject clears and refills the items.
    ''' </summary>
    Private Sub ComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox.SelectedIndexChanged
        If Me.ComboBox.SelectedItem IsNot Nothing Then
            If Not Me.ComboBox.SelectedItem.GetType Is GetType(ComboItem) Then
                Exit Sub
            End If
            Try
                Dim item As ComboItem = CType(Me.ComboBox.SelectedItem, ComboItem)
                ' Id is converted to Integer and compared with the enum values.
                Select Case CInt(item.Id)
                    Case ComboItemType.Opened
                        If item.Tag.GetType Is GetType(ProjectMan.Project) Then
                            Me.SetActiveProject(CType(item.Tag, ProjectMan.Project))
                        End If
                    Case ComboItemType.New
                        Me.EditProject(Nothing)
                    Case ComboItemType.Open
                        Me.OpenProject()
                    ' A recent file that is already open is activated and moved to the top of the
                    ' log. A file that is not open yet is opened, added and activated without a
                    ' log update.
                    Case ComboItemType.Recent
                        Dim filename As String = CStr(item.Tag)
                        For Each p As ProjectMan.Project In Me.m_OpenedProjects
                            If p.CheckIsFilename(filename) Then
                                Me.SetActiveProject(p)
                                Me.saveRecent(p.FileName)
                                Exit Sub
                            End If
                        Next
                        Dim newProject As ProjectMan.Project = New ProjectMan.Project
                        newProject.OpenProject(filename)
                        Me.OpenedProjects.Add(newProject)
                        Me.SetActiveProject(newProject)
                    ' Picking a separator re-activates the current project. That rebuilds the item
                    ' list to hold only the project name, so the separator does not stay selected.
                    Case ComboItemType.Separator
                        Me.SetActiveProject(Me.ActiveProject)
                End Select
            Catch ex As Exception
                ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
            Finally
                ' Whatever was picked, the box then shows the active project's name, or nothing
                ' when no project is active, rather than the command text.
                If Not Me.m_ActiveProject Is Nothing Then
                    Me.ComboBox.Text = Me.m_ActiveProject.Name
                Else
                    Me.ComboBox.Text = ""
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Builds "country, zip city, street" from four properties that share the name prefix. Example:
    ''' name "Site" reads SiteCountry, SiteZip, SiteCity and SiteAddress. The country is stored as
    ''' an integer code and is turned into text through the "countries" domain.
    ''' </summary>
    Public Shared Function GetAddress(ByVal name As String, ByVal prj As ProjectMan.Project) As String
        Return FormSupport.GetValueOfDomain("countries", CInt(prj.GetProperty(name & "Country")), "", "") & _
            ", " & prj.GetPropertyStr(name & "Zip") & " " & prj.GetPropertyStr(name & "City") & _
            ", " & prj.GetPropertyStr(name & "Address")
    End Function

    ''' <summary>
    ''' Rewrites the details box for the selected node's type. AllDocsSubSet has no case, so its
    ''' details stay empty. Any exception, including one from reading a missing sheet file, is
    ''' reported through ErrorHandler, leaving the text written so far.
    ''' </summary>
    Private Sub ProjectElementsTreeView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles ProjectElementsTreeView.AfterSelect
        Try
            Dim selNode As WeltaVexTreeNode = TryCast(Me.ProjectElementsTreeView.SelectedNode, WeltaVexTreeNode)
            Me.DetailsTextBox.Clear()
            If selNode IsNot Nothing Then
                Select Case selNode.Type
                    Case WeltaVexTreeNodeType.SheetSet
                        ' Project data is listed only for sheet sets carrying the WeltaVexProject
                        ' flag.
                        If Not CBool(Me.m_ActiveProject.GetProperty("WeltaVexProject")) Then
                            Me.DetailsTextBox.AppendText("Ez nem PlanPipe project!" & vbCrLf & vbCrLf)
                        Else
                            Me.DetailsTextBox.AppendText("Projekt neve:  " & Me.m_ActiveProject.Name & vbCrLf)
                            Me.DetailsTextBox.AppendText(vbCrLf)
                            Me.DetailsTextBox.AppendText("Ügyfél neve:  " & Me.m_ActiveProject.GetPropertyStr("ClientName") & vbCrLf)
                            Me.DetailsTextBox.AppendText("Ügyfél címe:  " & ProjectManUserControl.GetAddress("Client", Me.m_ActiveProject) & vbCrLf)
                            Me.DetailsTextBox.AppendText(vbCrLf)
                            Me.DetailsTextBox.AppendText("Ingatlan:  " & Me.m_ActiveProject.GetPropertyStr("PropertyID") & vbCrLf)
                            Me.DetailsTextBox.AppendText("Ügyfél címe:  " & ProjectManUserControl.GetAddress("Site", Me.m_ActiveProject) & vbCrLf)
                            Me.DetailsTextBox.AppendText(vbCrLf)
                            Me.DetailsTextBox.AppendText("Épület típusa:  " & FormSupport.GetValueOfDomain("buildingtype", Me.m_ActiveProject.GetProperty("BuildingType"), "", "") & vbCrLf)
                            Me.DetailsTextBox.AppendText("Napi vízfogyasztás (l/fő): " & Me.m_ActiveProject.GetPropertyStr("WaterConsumption") & vbCrLf)
                            Me.DetailsTextBox.AppendText("Födém vastagsága:  " & Me.m_ActiveProject.GetPropertyStr("Slab_thickness") & vbCrLf)
                            Me.DetailsTextBox.AppendText("Belmagasság:  " & Me.m_ActiveProject.GetPropertyStr("Ceiling_height") & vbCrLf)
                            Me.DetailsTextBox.AppendText(vbCrLf)
                            Me.DetailsTextBox.AppendText("Szélességi koordináta:  " & Me.m_ActiveProject.GetPropertyStr("Latitude") & vbCrLf)
                            Me.DetailsTextBox.AppendText("Hosszúsági koordináta:  " & Me.m_ActiveProject.GetPropertyStr("Longitude") & vbCrLf)
                            Me.DetailsTextBox.AppendText("Tájolás:  " & Me.m_ActiveProject.GetPropertyStr("NorthAngle") & vbCrLf)
                            Me.DetailsTextBox.AppendText("Magasság:  " & Me.m_ActiveProject.GetPropertyStr("Elevation") & vbCrLf)
                            Me.DetailsTextBox.AppendText(vbCrLf)
                            Me.DetailsTextBox.AppendText("Külső téli méretezési hőmérséklet: " & Me.m_ActiveProject.GetPropertyStr("WinterTemperature") & "°C" & vbCrLf)
                            Me.DetailsTextBox.AppendText(String.Format("HMV hőmérséklet: {0} °C", Me.m_ActiveProject.GetProperty("HWTemperature")) & vbCrLf)
                            Me.DetailsTextBox.AppendText("Méretezési sebesség:  " & Me.m_ActiveProject.GetPropertyStr("WaterCalcVelocity") & " m/s" & vbCrLf)
                            Me.DetailsTextBox.AppendText("Strang sebesség: " & Me.m_ActiveProject.GetPropertyStr("WaterStrangVelocity") & " m/s" & vbCrLf)
                            Me.DetailsTextBox.AppendText(vbCrLf)
                            Me.DetailsTextBox.AppendText("Fűtési hálózat paraméterei:" & vbCrLf)
                            Me.DetailsTextBox.AppendText("Előremenő víz hőmérséklete:  " & Me.m_ActiveProject.GetPropertyStr("HC_Forw") & "°C" & vbCrLf)
                            Me.DetailsTextBox.AppendText("Visszatérő víz hőmérséklete:  " & Me.m_ActiveProject.GetPropertyStr("HC_Bacw") & "°C" & vbCrLf)
                            Me.DetailsTextBox.AppendText("Méretezési sebesség:  " & Me.m_ActiveProject.GetPropertyStr("HeatingCalcVelocity") & " m/s" & vbCrLf)
                            Me.DetailsTextBox.AppendText("Strang sebesség: " & Me.m_ActiveProject.GetPropertyStr("HeatingStrangVelocity") & " m/s" & vbCrLf)
                            Me.DetailsTextBox.AppendText(vbCrLf)
                            Me.DetailsTextBox.AppendText("Padlófűtés:" & vbCrLf)
                            Me.DetailsTextBox.AppendText("Előremenő víz hőmérséklete: " & Me.m_ActiveProject.GetPropertyStr("FH_Forw") & "°C" & vbCrLf)
                            Me.DetailsTextBox.AppendText("Visszatérő víz hőmérséklete: " & Me.m_ActiveProject.GetPropertyStr("FH_Bacw") & "°C" & vbCrLf)
                            Me.DetailsTextBox.AppendText(vbCrLf)
                            Me.DetailsTextBox.AppendText("Hűtés:" & vbCrLf)
                            Me.DetailsTextBox.AppendText("Előremenő víz hőmérséklete: " & Me.m_ActiveProject.GetPropertyStr("CC_Forw") & "°C" & vbCrLf)
                            Me.DetailsTextBox.AppendText("Visszatérő víz hőmérséklete: " & Me.m_ActiveProject.GetPropertyStr("CC_Bacw") & "°C" & vbCrLf)
                            Me.DetailsTextBox.AppendText("Hűtőközeg: " & Me.m_ActiveProject.GetPropertyStr("FluidType") & vbCrLf)
                            Me.DetailsTextBox.AppendText(vbCrLf)
                            ' The description's bare line feeds are turned into CR LF so that the
                            ' multiline TextBox breaks the lines.
                            Me.DetailsTextBox.AppendText("Leírás: " & vbCrLf & Replace(Me.m_ActiveProject.Desc, vbLf, vbCrLf) & vbCrLf)
                        End If
                    Case WeltaVexTreeNodeType.AllFloorsSubSet
                        Me.DetailsTextBox.AppendText(selNode.Text & ":" & vbCrLf)
                        Me.DetailsTextBox.AppendText(vbCrLf)
                        ' Lists the floors from the project itself, not from the child nodes of
                        ' the tree.
                        Dim floors As List(Of ProjectMan.Project.Floor) = Me.m_ActiveProject.Floors
                        For Each floor As ProjectMan.Project.Floor In floors
                            Me.DetailsTextBox.AppendText(floor.Name & vbCrLf)
                        Next
                    Case WeltaVexTreeNodeType.FloorSubSet
                        Me.DetailsTextBox.AppendText(selNode.Text & ":" & vbCrLf)
                        Me.DetailsTextBox.AppendText(vbCrLf)
                        Dim subset As IAcSmSubset = Me.m_ActiveProject.SelectSubSet(selNode.ComponentHandle, Nothing)
                        If subset IsNot Nothing Then
                            ' Height is read as a custom property of the floor subset and
                            ' converted with CInt; a value that is not numeric throws and ends up
                            ' in the Catch below.
                            Dim height As Integer = CInt(Me.m_ActiveProject.GetCustomProperty("Height", subset))
                            Me.DetailsTextBox.AppendText(String.Format("Magasság: {0} mm" & vbCrLf, height))
                        End If
                    Case WeltaVexTreeNodeType.SubSet
                        Me.DetailsTextBox.AppendText(selNode.Text & vbCrLf)
                    Case WeltaVexTreeNodeType.Sheet
                        Dim sheet As AcSmSheet = TryCast(Me.m_ActiveProject.GetComponentByHandle(selNode.ComponentHandle), AcSmSheet)
                        If sheet IsNot Nothing Then
                            Me.DetailsTextBox.AppendText("Lap: " & sheet.GetName & vbCrLf)
                            Me.DetailsTextBox.AppendText("Leírás: " & Replace(sheet.GetDesc, vbLf, vbCrLf) & vbCrLf)

                            Me.DetailsTextBox.AppendText(vbCrLf)
                            Dim filename As String = sheet.GetLayout.GetFileName
                            Me.DetailsTextBox.AppendText("Fájlnév: " & System.IO.Path.GetFileName(filename) & vbCrLf)
                            Me.DetailsTextBox.AppendText("Elérési útvonal: " & System.IO.Path.GetDirectoryName(filename) & vbCrLf)
                            ' FileInfo supplies the size and last write time from the file system.
                            ' Author and LastSavedBy come from the drawing's own summary info,
                            ' which needs the database loaded below.
                            Dim f As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(sheet.GetLayout.GetFileName)
                            Me.DetailsTextBox.AppendText(String.Format("File mérete: {0} bájt", f.Length.ToString) & vbCrLf)

                            Me.DetailsTextBox.AppendText(vbCrLf)
                            Me.DetailsTextBox.AppendText("Utolsó mentés: " & CStr(f.LastWriteTime) & vbCrLf)

                            ' Reuses the database of an open document when the sheet file is
                            ' already open in the editor.
                            Dim db As Autodesk.AutoCAD.DatabaseServices.Database = GetDatabaseFromFile(sheet.GetLayout.GetFileName)
                            Try
                                Me.DetailsTextBox.AppendText("Szerző: " & db.SummaryInfo.Author & vbCrLf)
                                Me.DetailsTextBox.AppendText("Utoljára szerkesztette: " & db.SummaryInfo.LastSavedBy & vbCrLf)
                            Finally
                                db.Dispose()
                            End Try

                        End If
                End Select
            End If
            ' Moves the caret to the start and scrolls there, so long details are shown from the
            ' top.
            Me.DetailsTextBox.SelectionStart = 0
            Me.DetailsTextBox.ScrollToCaret()
        Catch ex As Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    ''' <summary>
    ''' Collects layout file names into list. A childless node whose component is a sheet adds its
    ''' own file and stops there.
    ''' </summary>
    Private Sub populateProjectSheetNamesFromTree(ByRef node As WeltaVexTreeNode, ByRef list As ArrayList)
        If node Is Nothing Then Exit Sub

        If node.Nodes.Count = 0 Then
            Dim cp As ACSMCOMPONENTS19Lib.IAcSmComponent = Me.m_ActiveProject.GetComponentByHandle(node.ComponentHandle)
            If cp.GetTypeName = "AcSmSheet" Then
                list.Add(CType(cp, IAcSmSheet).GetLayout.GetFileName)
                Exit Sub
            End If
        End If

        Dim sheet As ACSMCOMPONENTS19Lib.IAcSmComponent
        For Each cn As WeltaVexTreeNode In node.Nodes
            sheet = Me.m_ActiveProject.GetComponentByHandle(node.ComponentHandle)
            If sheet.GetTypeName = "AcSmSheet" Then
                list.Add(CType(sheet, IAcSmSheet).GetLayout.GetFileName)
            Else
                populateProjectSheetNamesFromTree(cn, list)
            End If

        Next
    End Sub

    Private Sub PublishToDwf(ByVal node As WeltaVexTreeNode)
        If node Is Nothing Then Exit Sub

        Dim files As New ArrayList
        Try
            populateProjectSheetNamesFromTree(node, files)
        Catch
        End Try
    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        Try
            Dim selNode As WeltaVexTreeNode = TryCast(Me.ProjectElementsTreeView.SelectedNode, WeltaVexTreeNode)
            ' Opens the sheet's layout file as a normal document. The read-only variant below
            ' differs only in passing True.
            Dim sheet As IAcSmSheet = TryCast(Me.m_ActiveProject.GetComponentByHandle(selNode.ComponentHandle), IAcSmSheet)
            If sheet IsNot Nothing Then
                Core.Application.DocumentManager.Open(sheet.GetLayout.GetFileName, False)
            End If
        Catch ex As Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Private Sub OpenReadonlyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenReadonlyToolStripMenuItem.Click
        Try
            Dim selNode As WeltaVexTreeNode = TryCast(Me.ProjectElementsTreeView.SelectedNode, WeltaVexTreeNode)
            Dim sheet As IAcSmSheet = TryCast(Me.m_ActiveProject.GetComponentByHandle(selNode.ComponentHandle), IAcSmSheet)
            If sheet IsNot Nothing Then
                Core.Application.DocumentManager.Open(sheet.GetLayout.GetFileName, True)
            End If
        Catch ex As Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Private Sub RenameToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenameToolStripMenuItem.Click
        Try
            Dim selNode As WeltaVexTreeNode = TryCast(Me.ProjectElementsTreeView.SelectedNode, WeltaVexTreeNode)
            ' The project stays locked while the rename dialog is open. Finally unlocks it whether
            ' the user confirms, cancels or an exception occurs.
            Me.m_ActiveProject.Lock()
            Try
                Dim sheet As AcSmSheet = TryCast(Me.m_ActiveProject.GetComponentByHandle(selNode.ComponentHandle), AcSmSheet)
                Dim originalName As String = sheet.GetName
                Dim rnf As New RenameForm
                rnf.Text = "Lap átnevezése"
                rnf.NameLabel.Text = "Lap neve"
                rnf.NameTextBox.Text = originalName

                If System.Windows.Forms.DialogResult.OK = VersionShift.ShowModal(rnf, True) Then
                    sheet.SetName(rnf.NameTextBox.Text)
                    ' The node text is read back from the sheet rather than taken from the text
                    ' box, so the tree shows the name the sheet actually stored.
                    selNode.Text = sheet.GetName
                End If
            Finally
                Me.m_ActiveProject.Unlock()
            End Try
        Catch ex As Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Private Sub RemoveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveToolStripMenuItem.Click
        Try
            Dim selNode As WeltaVexTreeNode = TryCast(Me.ProjectElementsTreeView.SelectedNode, WeltaVexTreeNode)
            ' The root node has no parent, so selecting it ends the handler before any prompt.
            Dim pNode As WeltaVexTreeNode = TryCast(Me.ProjectElementsTreeView.SelectedNode.Parent, WeltaVexTreeNode)
            If pNode Is Nothing Then Exit Sub

            Dim msg As String = "Biztos abban, hogy eltávolítja a lapot?"
            If Windows.Forms.DialogResult.Yes = MessageBox.Show(msg, "", MessageBoxButtons.YesNo) Then
                Me.m_ActiveProject.Lock()
                Try
                    Dim sheet As AcSmSheet = TryCast(Me.m_ActiveProject.GetComponentByHandle(selNode.ComponentHandle), AcSmSheet)
                    Dim subset As AcSmSubset = TryCast(Me.m_ActiveProject.GetComponentByHandle(pNode.ComponentHandle), AcSmSubset)
                    ' When the parent node resolves to a subset, the sheet is removed from that
                    ' subset. Otherwise the parent is the root, whose handle is Nothing, and the
                    ' sheet is removed from the sheet set itself. The tree node is removed in both
                    ' branches.
                    If subset IsNot Nothing And sheet IsNot Nothing Then
                        subset.RemoveSheet(sheet)
                        pNode.Nodes.Remove(selNode)
                    Else
                        Me.m_ActiveProject.SheetSet.RemoveSheet(sheet)
                        pNode.Nodes.Remove(selNode)
                    End If
                Finally
                    Me.m_ActiveProject.Unlock()
                End Try
            End If
        Catch ex As Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Private Sub ToDWFToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim selNode As WeltaVexTreeNode = TryCast(Me.ProjectElementsTreeView.SelectedNode, WeltaVexTreeNode)
            Me.PublishToDwf(selNode)
        Catch ex As Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    ''' <summary>
    ''' Edit is enabled only for projects carrying the WeltaVexProject flag and Transform only for
    ''' those without it. Both run the same wizard, which sets the flag.
    ''' </summary>
    Private Sub RootContextMenuStrip_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RootContextMenuStrip.Opening
        Try
            Dim b As Boolean = CBool(Me.m_ActiveProject.GetProperty("WeltaVexProject"))
            Me.EditToolStripMenuItem.Enabled = b
            Me.TransformToolStripMenuItem.Enabled = Not b
        Catch ex As Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub


    Private Sub CloseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseToolStripMenuItem.Click
        Try
            ' The project is removed from the list while m_ActiveProject still refers to it.
            ' SetActiveProject(Nothing) must come after the Remove, because it clears that field
            ' along with the controls.
            Me.m_ActiveProject.CloseProject()
            Me.m_OpenedProjects.Remove(Me.m_ActiveProject)
            Me.SetActiveProject(Nothing)
        Catch ex As Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    ''' <summary>
    ''' Edit and Transform are handled the same way; the only difference between them is which one
    ''' the root menu enables.
    ''' </summary>
    Private Sub EditToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem.Click
        Try
            Me.EditProject(Me.m_ActiveProject)
        Catch ex As Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Private Sub TransformToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TransformToolStripMenuItem.Click
        Try
            Me.EditProject(Me.m_ActiveProject)
        Catch ex As Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub
    Private Sub NewSubsetToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewSubsetToolStripMenuItem.Click
        Try
            Dim selNode As WeltaVexTreeNode = TryCast(Me.ProjectElementsTreeView.SelectedNode, WeltaVexTreeNode)
            Me.NewSubset(selNode)
        Catch ex As Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Private Sub NewSheetToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewSheetToolStripMenuItem.Click
        Try
            Dim selNode As WeltaVexTreeNode = TryCast(Me.ProjectElementsTreeView.SelectedNode, WeltaVexTreeNode)
            Me.NewSheet(selNode)
        Catch ex As Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Private Sub AddSheetToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddSheetToolStripMenuItem.Click
        Try
            Dim selNode As WeltaVexTreeNode = TryCast(Me.ProjectElementsTreeView.SelectedNode, WeltaVexTreeNode)
            Me.AddSheet(selNode)
        Catch ex As Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Private Sub NewSubsetToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewSubsetToolStripMenuItem1.Click
        Try
            Dim selNode As WeltaVexTreeNode = TryCast(Me.ProjectElementsTreeView.SelectedNode, WeltaVexTreeNode)
            Me.NewSubset(selNode)
        Catch ex As Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Private Sub NewSheetToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewSheetToolStripMenuItem1.Click
        Try
            Dim selNode As WeltaVexTreeNode = TryCast(Me.ProjectElementsTreeView.SelectedNode, WeltaVexTreeNode)
            Me.NewSheet(selNode)
        Catch ex As Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Private Sub AddSheetToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddSheetToolStripMenuItem1.Click
        Try
            Dim selNode As WeltaVexTreeNode = TryCast(Me.ProjectElementsTreeView.SelectedNode, WeltaVexTreeNode)
            Me.AddSheet(selNode)
        Catch ex As Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    ''' <summary>
    ''' Renames the subset behind the selected node. The tree shows the text box value as typed,
    ''' unlike the sheet rename, which reads the name back from the sheet.
    ''' </summary>
    Private Sub RenameToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenameToolStripMenuItem1.Click
        Try
            Dim selNode As WeltaVexTreeNode = TryCast(Me.ProjectElementsTreeView.SelectedNode, WeltaVexTreeNode)
            Me.m_ActiveProject.Lock()
            Try
                Dim subset As AcSmSubset = TryCast(Me.m_ActiveProject.GetComponentByHandle(selNode.ComponentHandle), AcSmSubset)
                Dim originalName As String = subset.GetName
                Dim rnf As New RenameForm
                rnf.Text = "Halmaz átnevezése"
                rnf.NameLabel.Text = "Halmaz neve"
                rnf.NameTextBox.Text = originalName

                If System.Windows.Forms.DialogResult.OK = VersionShift.ShowModal(rnf, True) Then
                    subset.SetName(rnf.NameTextBox.Text)
                    selNode.Text = rnf.NameTextBox.Text
                End If
            Finally
                Me.m_ActiveProject.Unlock()
            End Try
        Catch ex As Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Private Sub RemoveToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveToolStripMenuItem1.Click
        Try
            Dim selNode As WeltaVexTreeNode = TryCast(Me.ProjectElementsTreeView.SelectedNode, WeltaVexTreeNode)
            ' The parent's handle decides where the subset is removed from. If it resolves to a
            ' subset, the removal happens there; if the parent is the root with no handle, it
            ' happens at the sheet-set level. The tree node is removed only when the selected
            ' subset itself resolves.
            Dim pNode As WeltaVexTreeNode = TryCast(Me.ProjectElementsTreeView.SelectedNode.Parent, WeltaVexTreeNode)
            Dim msg As String = "Biztos abban, hogy eltávolítja a halmazt?"

            If Windows.Forms.DialogResult.Yes = MessageBox.Show(msg, "", MessageBoxButtons.YesNo) Then
                Me.m_ActiveProject.Lock()
                Try
                    Dim subset As AcSmSubset = TryCast(Me.m_ActiveProject.GetComponentByHandle(selNode.ComponentHandle), AcSmSubset)
                    Dim psub As AcSmSubset = TryCast(Me.m_ActiveProject.GetComponentByHandle(pNode.ComponentHandle), AcSmSubset)
                    If subset IsNot Nothing Then
                        If psub Is Nothing Then
                            Me.m_ActiveProject.SheetSet.RemoveSubset(subset)
                        Else
                            psub.RemoveSubset(subset)
                        End If
                        pNode.Nodes.Remove(selNode)
                    End If
                Finally
                    Me.m_ActiveProject.Unlock()
                End Try
            End If
        Catch ex As Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the current floors into the editor, giving it each floor's name, height and handle. On
    ''' OK it applies the edited list to the floor subset found through the stored FloorHandle
    ''' property and then rebuilds the tree. Unlike EditProject, this path does not call UpdateDocs.
    ''' </summary>
    Private Sub EditFloorsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditFloorsToolStripMenuItem.Click
        Try
            Dim selNode As WeltaVexTreeNode = TryCast(Me.ProjectElementsTreeView.SelectedNode, WeltaVexTreeNode)
            Dim efp As New EditFloorsForm
            Dim originalList As List(Of ProjectMan.Project.Floor) = Me.m_ActiveProject.Floors
            For Each f As ProjectMan.Project.Floor In originalList
                efp.FloorsPage.AddFloor(f.Name, f.Height, f.Handle)
            Next
            If System.Windows.Forms.DialogResult.OK = VersionShift.ShowModal(efp, True) Then
                Dim fh As String = CStr(Me.m_ActiveProject.GetProperty("FloorHandle"))
                Dim floorSet As IAcSmSubset = Me.m_ActiveProject.SelectSubSet(fh, Nothing)
                Dim fl As List(Of ProjectMan.Project.Floor) = efp.FloorsPage.Floors
                Me.m_ActiveProject.UpdateFloors(floorSet, fl)
                Me.SetActiveProject(Me.m_ActiveProject)
            End If
        Catch ex As Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Private Sub NewSheetToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewSheetToolStripMenuItem2.Click
        Try
            Dim selNode As WeltaVexTreeNode = TryCast(Me.ProjectElementsTreeView.SelectedNode, WeltaVexTreeNode)
            Me.NewSheet(selNode)
        Catch ex As Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Private Sub AddSheetToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddSheetToolStripMenuItem2.Click
        Try
            Dim selNode As WeltaVexTreeNode = TryCast(Me.ProjectElementsTreeView.SelectedNode, WeltaVexTreeNode)
            Me.AddSheet(selNode)
        Catch ex As Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub


    ''' <summary>
    ''' Double-clicking a sheet opens its layout for editing; double-clicks on other node types do
    ''' nothing.
    ''' </summary>
    Private Sub ProjectElementsTreeView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProjectElementsTreeView.DoubleClick
        Try
            Dim selNode As WeltaVexTreeNode = TryCast(Me.ProjectElementsTreeView.SelectedNode, WeltaVexTreeNode)

            If selNode.Type = WeltaVexTreeNodeType.Sheet Then
                Dim sheet As IAcSmSheet = TryCast(Me.m_ActiveProject.GetComponentByHandle(selNode.ComponentHandle), IAcSmSheet)
                If sheet IsNot Nothing Then
                    Core.Application.DocumentManager.Open(sheet.GetLayout.GetFileName, False)
                End If
            End If
        Catch ex As Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    ''' <summary>
    ''' A right-click selects the node under the cursor before the context menu opens, because the
    ''' menu handlers act on SelectedNode, not on the node that was clicked. Clicking empty space
    ''' gives Nothing and clears the selection. Changing the selection also raises AfterSelect, so
    ''' the details follow the right-clicked node.
    ''' </summary>
    Private Sub ProjectElementsTreeView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ProjectElementsTreeView.MouseDown
        If MouseButtons.Right = e.Button Then
            Dim node As TreeNode = Me.ProjectElementsTreeView.GetNodeAt(e.X, e.Y)
            Me.ProjectElementsTreeView.SelectedNode = node
        End If
    End Sub

    ''' <summary>
    ''' Delegates to the shared ProjectManager instance and does not use the tree selection.
    ''' </summary>
    Private Sub ConnectFloorsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConnectFloorsToolStripMenuItem.Click
        Try
            ProjectMan.ProjectManager.Instance.ConnectFloors()
        Catch ex As Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Private Sub ProjectElementsGroupBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProjectElementsGroupBox.Enter

    End Sub
#End Region

End Class
