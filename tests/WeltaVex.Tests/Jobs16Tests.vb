Imports System.Windows.Forms
Imports Doc = Autodesk.AutoCAD.ApplicationServices.Document
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices

' J5 and J6: the project manager palette (HCAD_PROJECTMAN, opened by the start) with its combo and
' tree menus, and HCAD_CONNECTFLOORS.
Public Class Jobs16Tests

    ''' <summary>The palette's control, shown by the start's queued HCAD_PROJECTMAN.</summary>
    Private Shared Function Palette() As ProjectManUserControl
        ' Run with no lines makes sure the host is started; the palette already exists from the
        ' start.
        Run()
        ' Flattens a control tree: the lambda calls itself through the variable, listing each
        ' control's descendants and then the control itself.
        Dim all As Func(Of Control, IEnumerable(Of Control)) = Function(c) c.Controls.Cast(Of Control)().SelectMany(Function(x) all(x)).Concat({c})
        Return Application.OpenForms.Cast(Of Form)().SelectMany(all).OfType(Of ProjectManUserControl)().First()
    End Function

    ''' <summary>A user's click in the palette while the host waits at its command line.</summary>
    Private Shared Function Click(dialog As Action(Of Form), act As Action) As String
        ' The act is queued on the palette's thread. Run with an empty line keeps the host at its
        ' command line, where the act runs and any dialog it opens gets the given answer.
        Palette().BeginInvoke(act)
        Return Run(dialog, "")
    End Function

    ''' <summary>Drops the palette's combo down (which fills it) and picks the item of that text.</summary>
    Private Shared Sub Pick(dialog As Action(Of Form), text As String)
        Dim pm As ProjectManUserControl = Palette()
        Click(dialog, Sub()
                          ' OnDropDown is protected, so it is reached by reflection; it raises the
                          ' DropDown event that fills the combo's items.
                          GetType(ComboBox).GetMethod("OnDropDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(pm.ComboBox, {EventArgs.Empty})
                          ' Items are matched on their trimmed text. With no match FindIndex gives
                          ' -1, and that index leaves nothing selected.
                          pm.ComboBox.SelectedIndex = pm.ComboBox.Items.Cast(Of Object)().ToList().FindIndex(Function(i) i.ToString().Trim() = text)
                      End Sub)
    End Sub

    ''' <summary>Selects the tree node by its path of texts under the project and clicks the menu item.</summary>
    Private Shared Sub Menu(item As ToolStripMenuItem, dialog As Action(Of Form), ParamArray path As String())
        Dim pm As ProjectManUserControl = Palette()
        Click(dialog, Sub()
                          ' Nodes(0) is the project's root node. Each text of the path picks the
                          ' first child of that text, and First throws if there is none.
                          Dim n As TreeNode = pm.ProjectElementsTreeView.Nodes(0)
                          For Each t As String In path
                              n = n.Nodes.Cast(Of TreeNode)().First(Function(c) c.Text = t)
                          Next
                          pm.ProjectElementsTreeView.SelectedNode = n
                          item.PerformClick()
                      End Sub)
    End Sub

    ''' <summary>The open file dialog answered with a typed file name and Open (its form is the same at the next opening).</summary>
    Private Shared Sub ChooseFile(f As Form, file As String)
        ' Host.Run answers a form only while its Tag is not "answered". The file dialog's form is
        ' reused at the next opening, so the Tag is reset here for it to be answered again.
        Steps.ChooseFile(f, file)
        f.Tag = Nothing
    End Sub

    ''' <summary>"Új..." and the five pages filled in: client, site (the folder typed with the given ending), the discipline defaults, floors Földszint 0 and Emelet 3000.</summary>
    Private Shared Function NewProject(name As String, Optional refused As List(Of String) = Nothing, Optional ending As String = "") As String
        ' A new temporary folder for each call keeps projects of the same name apart.
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "jobs16-" & Guid.NewGuid().ToString("N"))
        Pick(Sub(f)
                 Dim wf As WizardForm = CType(f, WizardForm)
                 Dim cdp As ClientDataPage = CType(wf.Pages(0), ClientDataPage)
                 cdp.ProjectName = name : cdp.ProjectPath = dir & ending : cdp.ClientName = "Kiss Béla" : cdp.Country = 1 : cdp.City = "Budapest" : cdp.Zip = "1111"
                 ' This Next comes before the address is filled, so the first page is refused; the
                 ' caption shown at that moment is recorded for J5.
                 wf.NextButton.PerformClick()
                 If refused IsNot Nothing Then refused.Add(wf.Text)
                 cdp.Address = "Fő utca 1"
                 Dim sdp As SiteDataPage = CType(wf.Pages(1), SiteDataPage)
                 sdp.PropertyID = "123/4" : sdp.Country = 1 : sdp.City = "Budapest" : sdp.Zip = "1111" : sdp.Address = "Fő utca 1"
                 ' Floors are added straight onto the fourth page (index 3) before the pages are
                 ' walked.
                 CType(wf.Pages(3), FloorsPage).AddFloor("Földszint", 0, Nothing)
                 CType(wf.Pages(3), FloorsPage).AddFloor("Emelet", 3000, Nothing)
                 ' Five clicks of Next carry the wizard from the first page to the end.
                 For i As Integer = 1 To 5
                     wf.NextButton.PerformClick()
                 Next
             End Sub, "Új...")
        ' The returned path uses backslashes; callers replace them with "/" wherever the file
        ' system or a path opened through a dialog is compared.
        Return dir & "\" & name & "\" & name & ".dst"
    End Function

    Private Shared Sub CloseProject()
        ' An empty path selects the project's root node before Close is clicked; no dialog is
        ' expected.
        Menu(Palette().CloseToolStripMenuItem, Nothing)
    End Sub

    <Fact>
    Public Sub J5NewProjectWizardWritesTheSheetSetWithItsFloors()
        Dim refused As New List(Of String)
        Dim dst As String = NewProject("Demo", refused)
        ' The first, refused Next left the wizard on the client data page, whose caption is
        ' "Projektnév és ügyfél adatok".
        Assert.Equal("Projektnév és ügyfél adatok", refused(0))
        Dim pm As ProjectManUserControl = Palette()
        ' The wizard's project is the active one, under the backslash path built from the typed
        ' folder.
        Assert.Equal(dst, pm.ActiveProject.FileName)
        Dim root As TreeNode = pm.ProjectElementsTreeView.Nodes(0)
        ' The tree holds Szintek with the two floors in the order added, followed by Dokumentáció.
        Assert.Equal({"Szintek", "Földszint", "Emelet", "Dokumentáció"}, {root.Nodes(0), root.Nodes(0).Nodes(0), root.Nodes(0).Nodes(1), root.Nodes(1)}.Select(Function(n) n.Text).ToArray())
        Dim p As New ProjectMan.Project
        ' A separate Project object opens the file from disk, so these checks see what was
        ' written, not the palette's copy.
        p.OpenProject(dst)
        Assert.True(CBool(p.GetProperty("WeltaVexProject")))
        ' The client name and site city come from the wizard; "Balti tenger" and "55" are defaults
        ' that the wizard's middle pages left untouched.
        Assert.Equal({"Kiss Béla", "Budapest", "Balti tenger", "55"}, {p.GetPropertyStr("ClientName"), p.GetPropertyStr("SiteCity"), p.GetPropertyStr("Above"), p.GetPropertyStr("HC_Forw")})
        ' Each floor is written as its name and height, for example "Emelet:3000".
        Assert.Equal({"Földszint:0", "Emelet:3000"}, p.Floors.Select(Function(fl) fl.Name & ":" & fl.Height).ToArray())
        p.CloseProject()
        ' The first line of the recent-projects log in the Personal folder is the project just
        ' created.
        Assert.Equal(dst, IO.File.ReadAllLines(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "WeltaVex_recent.log"))(0))
        CloseProject()
        ' A folder typed with a closing backslash: the sheet set is still the project folder's Demo.dst.
        dst = NewProject("Demo", Nothing, "\")
        ' The file is checked under its forward-slash form, and the path is passed as the failure
        ' message.
        Assert.True(IO.File.Exists(dst.Replace("\", "/")), dst)
        CloseProject()
    End Sub

    <Fact>
    Public Sub J5OpenAProjectByTheFileDialogAndTheRecentListAndCloseIt()
        Dim dst As String = NewProject("Nyitott")
        Dim pm As ProjectManUserControl = Palette()
        CloseProject()
        ' Closing leaves no active project, while the palette control itself stays.
        Assert.Null(pm.ActiveProject)
        ' The file dialog is answered with the forward-slash path of the closed project.
        Pick(Sub(f) ChooseFile(f, dst.Replace("\", "/")), "Megnyitás...")
        ' The reopened project has its name and both floors.
        Assert.Equal({"Nyitott", "Földszint", "Emelet"}, {pm.ActiveProject.Name}.Concat(pm.ActiveProject.Floors.Select(Function(fl) fl.Name)).ToArray())
        CloseProject()
        ' The combo lists the recent project under its file name, so picking it reopens the
        ' project with no dialog.
        Pick(Nothing, "Nyitott.dst")
        ' Opened this way, the file name is the forward-slash form that the dialog was given.
        Assert.Equal(dst.Replace("\", "/"), pm.ActiveProject.FileName)
        CloseProject()
        ' After the last close, no project is held as opened.
        Assert.Empty(pm.OpenedProjects)
    End Sub

    <Fact>
    Public Sub J5TreeMenusMakeSubsetsAndSheetsRenameRemoveOpenAndEditTheProject()
        Dim dst As String = NewProject("Fak")
        Dim pm As ProjectManUserControl = Palette()
        Dim folder As String = IO.Path.GetDirectoryName(dst.Replace("\", "/"))
        ' The active document is kept, because opening sheets makes other documents active.
        Dim prev As Doc = AcApp.DocumentManager.MdiActiveDocument
        ' One answer for every dialog the menus may open. In a single-line If, all statements
        ' joined by ":" belong to its Then; message boxes get Yes, and the drawing chooser gets
        ' FSZ.dwg.
        Dim answer As Func(Of String, Action(Of Form)) = Function(text) Sub(f)
                                                                              If TypeOf f Is NameDescForm Then CType(f, NameDescForm).NameTextBox.Text = text : CType(f, NameDescForm).OKButton.PerformClick()
                                                                              If TypeOf f Is NewSheetForm Then CType(f, NewSheetForm).NameTextBox.Text = text : CType(f, NewSheetForm).OKButton.PerformClick()
                                                                              If TypeOf f Is RenameForm Then CType(f, RenameForm).NameTextBox.Text = text : CType(f, RenameForm).OKButton.PerformClick()
                                                                              If f.GetType().Name = "MessageBoxForm" Then f.DialogResult = DialogResult.Yes
                                                                              If f.Text = "Válasszon rajzot" Then ChooseFile(f, IO.Path.Combine(folder, "FSZ.dwg"))
                                                                          End Sub
        ' An empty path selects the root, so the new subset Részletek is made directly under the
        ' project.
        Menu(pm.NewSubsetToolStripMenuItem, answer("Részletek"))
        Menu(pm.NewSheetToolStripMenuItem2, answer("FSZ"), "Szintek", "Földszint")
        Menu(pm.AddSheetToolStripMenuItem2, answer("EM"), "Szintek", "Emelet")
        ' Both sheets have their drawing in the project folder.
        Assert.True(IO.File.Exists(IO.Path.Combine(folder, "FSZ.dwg")) AndAlso IO.File.Exists(IO.Path.Combine(folder, "EM.dwg")))
        ' The sheet FSZ is renamed FSZ-1.
        Menu(pm.RenameToolStripMenuItem, answer("FSZ-1"), "Szintek", "Földszint", "FSZ")
        Menu(pm.OpenToolStripMenuItem, Nothing, "Szintek", "Földszint", "FSZ-1")
        ' The renamed sheet still opens its FSZ.dwg: only the sheet's name changed, not its file.
        Assert.EndsWith("FSZ.dwg", AcApp.DocumentManager.MdiActiveDocument.Name)
        Menu(pm.OpenReadonlyToolStripMenuItem, Nothing, "Szintek", "Emelet", "EM")
        Assert.True(AcApp.DocumentManager.MdiActiveDocument.IsReadOnly)
        ' The earlier document is made active again before the tree is used further.
        AcApp.DocumentManager.MdiActiveDocument = prev
        ' Removing the sheet EM is confirmed with Yes in the message box.
        Menu(pm.RemoveToolStripMenuItem, answer(Nothing), "Szintek", "Emelet", "EM")
        Dim read As New List(Of String)
        ' The project wizard opens with the stored client name, which is recorded, and the
        ' description is changed before the five Next clicks save it.
        Menu(pm.EditToolStripMenuItem, Sub(f)
                                           Dim wf As WizardForm = CType(f, WizardForm)
                                           read.Add(CType(wf.Pages(0), ClientDataPage).ClientName)
                                           CType(wf.Pages(0), ClientDataPage).Description = "Átírt"
                                           For i As Integer = 1 To 5
                                               wf.NextButton.PerformClick()
                                           Next
                                       End Sub)
        ' The floor editor opened on Szintek gets a third floor, Tető, at height 6000.
        Menu(pm.EditFloorsToolStripMenuItem, Sub(f)
                                                 CType(f, EditFloorsForm).FloorsPage.AddFloor("Tető", 6000, Nothing)
                                                 CType(f, EditFloorsForm).OKButton.PerformClick()
                                             End Sub, "Szintek")
        ' The edit wizard showed the client name entered at creation.
        Assert.Equal({"Kiss Béla"}, read)
        ' The root's children now end with the new subset Részletek, after Szintek and
        ' Dokumentáció.
        Assert.Equal({"Fak", "Szintek", "Dokumentáció", "Részletek"}, {pm.ProjectElementsTreeView.Nodes(0)}.Concat(pm.ProjectElementsTreeView.Nodes(0).Nodes.Cast(Of TreeNode)()).Select(Function(n) n.Text).ToArray())
        CloseProject()
        Dim p As New ProjectMan.Project
        p.OpenProject(dst)
        Assert.Equal("Átírt", p.Desc)
        ' Each floor with its sheet names: Földszint has FSZ-1, Emelet has none after the removal,
        ' and the new Tető has none.
        Assert.Equal({"Földszint:FSZ-1", "Emelet:", "Tető:"}, p.Floors.Select(Function(fl) fl.Name & ":" & String.Join(",", p.Sheets(fl.Handle).Select(Function(sh) sh.Name))).ToArray())
        p.CloseProject()
    End Sub

    ''' <summary>The drawing's objects of that class (their _CLASSNAME Xrecord), each with its handle and Xrecord values.</summary>
    Private Shared Function Drawn(doc As Doc, cls As String) As List(Of Dictionary(Of String, String))
        ' Lists the plug-in objects of one class in a drawing, each as a map from Xrecord key to
        ' its values.
        Dim ret As New List(Of Dictionary(Of String, String))
        ' Reads the current space of the given document inside a transaction of its own.
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            For Each id As ObjectId In CType(tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord)
                Dim ent As Entity = tr.GetObject(id, OpenMode.ForRead)
                ' Entities without an extension dictionary carry no Xrecords and are skipped.
                If ent.ExtensionDictionary.IsNull Then Continue For
                ' Handle.Value is a Long, so the handle is stored in decimal, not in the hex form
                ' of Handle.ToString().
                Dim values As New Dictionary(Of String, String) From {{"Handle", ent.Handle.Value.ToString()}}
                For Each e As DictionaryEntry In CType(tr.GetObject(ent.ExtensionDictionary, OpenMode.ForRead), DBDictionary)
                    Dim xr As Xrecord = TryCast(tr.GetObject(CType(e.Value, ObjectId), OpenMode.ForRead), Xrecord)
                    ' An Xrecord's typed values are joined with spaces using the invariant
                    ' culture, so 2000 and 3000.5 read the same on any locale; entries that are
                    ' not Xrecords, or are empty, are left out.
                    If xr IsNot Nothing AndAlso xr.Data IsNot Nothing Then values(e.Key.ToString()) = String.Join(" ", xr.Data.Cast(Of TypedValue)().Select(Function(tv) Convert.ToString(tv.Value, Globalization.CultureInfo.InvariantCulture)))
                Next
                ' Only entities whose _CLASSNAME Xrecord equals the requested class name are
                ' returned.
                If values.ContainsKey("_CLASSNAME") AndAlso values("_CLASSNAME") = cls Then ret.Add(values)
            Next
            ' The transaction only read, so committing it changes nothing in the drawing.
            tr.Commit()
        End Using
        Return ret
    End Function

    <Fact>
    Public Sub J6ConnectFloorsDrawsTheRiserAndALinkedOuterConnectionPairOnEachFloorsSheet()
        NewProject("Felszallo")
        Dim pm As ProjectManUserControl = Palette()
        ' A dialog answer that names the new sheet and confirms it.
        Dim sheet As Func(Of String, Action(Of Form)) = Function(name) Sub(f)
                                                                            CType(f, NewSheetForm).NameTextBox.Text = name
                                                                            CType(f, NewSheetForm).OKButton.PerformClick()
                                                                        End Sub
        ' One new sheet per floor, so each floor's drawing can receive its part of the riser.
        Menu(pm.NewSheetToolStripMenuItem2, sheet("FSZ"), "Szintek", "Földszint")
        Menu(pm.NewSheetToolStripMenuItem2, sheet("EM"), "Szintek", "Emelet")
        ' The handle of each floor's first sheet, in floor order: index 0 is the ground floor,
        ' index 1 the upper one.
        Dim sheets As String() = pm.ActiveProject.Floors.Select(Function(fl) pm.ActiveProject.Sheets(fl.Handle)(0).Handle).ToArray()
        Dim prev As Doc = AcApp.DocumentManager.MdiActiveDocument
        ' The level heights dialog takes catalogue family 1, diameter 25 and the first system;
        ' rows 1 and 3 get their heights, 0 to 3000 and 3000 to 6000. The riser's point is
        ' 2000,2000.
        Run(Sub(f)
                Dim lh As LevelHeights = CType(f, LevelHeights)
                lh.FamilyComboBox.SelectedIndex = lh.FamilyComboBox.Items.Cast(Of ComboItem)().ToList().FindIndex(Function(i) CInt(i.Id) = 1)
                lh.DiameterComboBox.SelectedIndex = lh.DiameterComboBox.Items.Cast(Of Object)().ToList().FindIndex(Function(i) i.ToString() = "25")
                lh.SystemComboBox.SelectedIndex = 0
                lh.DataGridView1.Rows(1).Cells(1).Value = "0" : lh.DataGridView1.Rows(1).Cells(2).Value = "3000"
                lh.DataGridView1.Rows(3).Cells(1).Value = "3000" : lh.DataGridView1.Rows(3).Cells(2).Value = "6000"
                lh.OKBtn.PerformClick()
            End Sub, "HCAD_CONNECTFLOORS", "2000,2000")
        ' The command opened the floor drawings, so the earlier document is made active again.
        AcApp.DocumentManager.MdiActiveDocument = prev
        Dim docs As List(Of Doc) = AcApp.DocumentManager.Cast(Of Doc)().ToList()
        ' The last open document whose name ends in the project folder and file name, so an
        ' earlier document of the same name is not picked.
        Dim floor As Func(Of String, Doc) = Function(file) docs.Last(Function(d) d.Name.EndsWith(IO.Path.Combine("Felszallo", file)))
        ' Each floor's drawing must hold exactly one water pipe.
        Dim pipes = {"FSZ.dwg", "EM.dwg"}.Select(Function(file) Drawn(floor(file), "WeltaVex.Objects.WaterPipe").Single()).ToArray()
        Dim ocs = {"FSZ.dwg", "EM.dwg"}.Select(Function(file) Drawn(floor(file), "WeltaVex.Objects.OuterConnection").Single()).ToArray()
        ' The pipes' end points, given as x and z: the ground floor runs from 2000 0 to 2000 3000
        ' and the upper floor from 2000 3000 to 2000 6000, x being the picked 2000.
        Assert.Equal({"2000 0", "2000 3000", "2000 3000", "2000 6000"}, pipes.SelectMany(Function(p) {p("_PROP.Connection_0_PROP.Point.x") & " " & p("_PROP.Connection_0_PROP.Point.z"), p("_PROP.Connection_1_PROP.Point.x") & " " & p("_PROP.Connection_1_PROP.Point.z")}).ToArray())
        ' The ground pipe's end connection and the upper pipe's start connection are each linked
        ' to the outer connection in their own drawing.
        Assert.Equal({ocs(0)("Handle"), ocs(1)("Handle")}, {pipes(0)("_PROP.Connection_1_PROP.Connected"), pipes(1)("_PROP.Connection_0_PROP.Connected")})
        ' The outer connections form a pair: each one's OuterHandle is the other floor's sheet and
        ' its ObjectHandle is its own handle.
        Assert.Equal({sheets(1), ocs(1)("Handle"), sheets(0), ocs(0)("Handle")}, {ocs(0)("_PROP.OuterHandle"), ocs(0)("_PROP.ObjectHandle"), ocs(1)("_PROP.OuterHandle"), ocs(1)("_PROP.ObjectHandle")})
        ' The project is closed so that the tests after this one start with no project open.
        CloseProject()
    End Sub
End Class
