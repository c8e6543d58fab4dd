''' <summary>
''' A user's steps that several job tests take: a file dialog answered, an action in the project
''' manager palette, a new project made through its wizard, a new sheet opened on its first floor,
''' a room's dialogs filled, a material list asked for in bars.
''' </summary>
Public Module Steps

    ''' <summary>The room dialog filled: number, name and temperature as given, -15 °C outside, 2700 mm high, the first floor and roof, one wall of the first wall type and siting.</summary>
    Public Sub FillRoom(ByVal r As WeltaVex.RoomForm, ByVal number As String, ByVal name As String, ByVal temperature As String)
        r.NumberTextBox.Text = number : r.NameTextBox.Text = name : r.TemperatureTextBox.Text = temperature
        r.OuterTemperatureTextBox.Text = "-15" : r.HeightTextBox.Text = "2700"
        r.FloorComboBox.SelectedIndex = 0 : r.RoofComboBox.SelectedIndex = 0
        r.TabControl.SelectedTab = r.WallsTabPage
        r.WallAddButton.PerformClick()
        r.LaminatedComboBox.SelectedIndex = 0 : r.SitingComboBox.SelectedIndex = 0
    End Sub

    ''' <summary>The wall dialog, shown again for each wall, with the first wall type chosen each time.</summary>
    Public Sub FillWall(ByVal w As WeltaVex.DrawWallForm)
        AddHandler w.VisibleChanged, Sub() If Not w.Visible Then w.Tag = Nothing
        w.WallListView.Items(0).Selected = True
    End Sub

    ''' <summary>The material list's dialog set to bars (Szálban), then every dialog answered by answer.</summary>
    Public Function InBars(ByVal answer As Action(Of Form)) As Action(Of Form)
        Return Sub(f)
                   If TypeOf f Is WeltaVex.ListOfResourcesDialog Then CType(f, WeltaVex.ListOfResourcesDialog).PieceRadioButton.Checked = True
                   answer(f)
               End Sub
    End Function

    ''' <summary>A file dialog (f, the form Mono shows for it) answered with a typed file name and its Open or Save button.</summary>
    Public Sub ChooseFile(ByVal f As Form, ByVal file As String)
        Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim dialog As Object = f.GetType().GetField("owner", flags).GetValue(f)
        CType(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(dialog), ComboBox).Text = file
        CType(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(dialog), Button).PerformClick()
    End Sub

    ''' <summary>A user's action in the project manager palette, run when the host next waits at its command line.</summary>
    Public Function Palette(ByVal act As Action(Of WeltaVex.ProjectManUserControl)) As WeltaVex.ProjectManUserControl
        Run()
        Dim all As Func(Of Control, IEnumerable(Of Control)) = Function(c) c.Controls.Cast(Of Control)().SelectMany(Function(x) all(x)).Concat({c})
        Dim pm As WeltaVex.ProjectManUserControl = Application.OpenForms.Cast(Of Form)().SelectMany(all).OfType(Of WeltaVex.ProjectManUserControl)().First()
        pm.BeginInvoke(Sub() act(pm))
        Return pm
    End Function

    ''' <summary>"Új lap" on the project's first floor, its dialog answered by answer, then "Megnyitás" of that sheet.</summary>
    Public Sub OpenNewSheet(ByVal answer As Action(Of Form))
        Palette(Sub(pm)
                    pm.ProjectElementsTreeView.SelectedNode = pm.ProjectElementsTreeView.Nodes(0).Nodes(0).Nodes(0)
                    pm.NewSheetToolStripMenuItem2.PerformClick()
                End Sub)
        Run(answer, "")
        Palette(Sub(pm)
                    pm.ProjectElementsTreeView.SelectedNode = pm.ProjectElementsTreeView.Nodes(0).Nodes(0).Nodes(0).Nodes(0)
                    pm.OpenToolStripMenuItem.PerformClick()
                End Sub)
        Run(answer, "")
    End Sub

    ''' <summary>"Új..." in the palette and the wizard filled in: a project in a new temporary folder with the given floors, each of the given height.</summary>
    Public Function NewProject(ByVal name As String, ByVal height As Integer, ByVal ParamArray floors As String()) As WeltaVex.ProjectManUserControl
        Dim pm As WeltaVex.ProjectManUserControl = Palette(Sub(p)
                                                      p.ComboBox.DroppedDown = True
                                                      p.ComboBox.DroppedDown = False
                                                      p.ComboBox.SelectedIndex = p.ComboBox.Items.Cast(Of Object)().ToList().FindIndex(Function(i) i.ToString().Trim() = "Új...")
                                                  End Sub)
        Run(Sub(f)
                Dim wf As WeltaVex.WizardForm = CType(f, WeltaVex.WizardForm)
                Dim cdp As WeltaVex.ClientDataPage = CType(wf.Pages(0), WeltaVex.ClientDataPage)
                cdp.ProjectName = name : cdp.ProjectPath = IO.Path.Combine(IO.Path.GetTempPath(), name.ToLower() & "-" & Guid.NewGuid().ToString("N"))
                cdp.ClientName = "K" : cdp.Country = 1 : cdp.City = "Budapest" : cdp.Zip = "1111" : cdp.Address = "Fő utca 1"
                Dim sdp As WeltaVex.SiteDataPage = CType(wf.Pages(1), WeltaVex.SiteDataPage)
                sdp.PropertyID = "1" : sdp.Country = 1 : sdp.City = "Budapest" : sdp.Zip = "1111" : sdp.Address = "Fő utca 1"
                For Each floor As String In floors
                    CType(wf.Pages(3), WeltaVex.FloorsPage).AddFloor(floor, height, Nothing)
                Next
                For i As Integer = 1 To 5
                    wf.NextButton.PerformClick()
                Next
            End Sub, "")
        Return pm
    End Function
End Module
