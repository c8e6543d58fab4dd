Imports System.Windows.Forms
Imports WeltaVex
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Class Jobs22Tests

    Private Shared Sub Ok(f As Form)
        If f.AcceptButton IsNot Nothing Then f.AcceptButton.PerformClick()
        If f.Visible Then f.DialogResult = DialogResult.OK
    End Sub

    Private Shared Project As ProjectMan.Project
    Private Shared Palette As ProjectManUserControl

    ''' <summary>"Új..." in the project manager palette, the wizard filled in: floors Földszint and Emelet, each 3000 high.</summary>
    Private Shared Function NewProject() As ProjectMan.Project
        Palette = Steps.NewProject("Demo", 3000, "Földszint", "Emelet")
        Return Palette.ActiveProject
    End Function

    ''' <summary>The model space's entities of the active drawing, read through the host API.</summary>
    Private Shared Function Entities(Optional name As String = Nothing) As List(Of Entity)
        Run()
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = If(name Is Nothing, Acad.DocumentManager.MdiActiveDocument, Acad.DocumentManager.Cast(Of Autodesk.AutoCAD.ApplicationServices.Document)().Single(Function(d) d.Name.EndsWith(name))).Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim space As BlockTableRecord = tr.GetObject(db.CurrentSpaceId, OpenMode.ForRead)
            Return space.Cast(Of ObjectId)().Where(Function(id) Not id.IsErased).Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), Entity)).ToList()
        End Using
    End Function

    ' J35: a pipe run with an elbow; the connections' vectors and indexes, circles at a connection and its partner;
    ' HCAD_TESTBLOCK groups the two pipes into a block that keeps their data.
    <Fact>
    Public Sub J35ConnectionsOfAnElbowAreDrawnAndCheckedWithTheirPartner()
        Run()
        Dim start As Autodesk.AutoCAD.ApplicationServices.Document = Acad.DocumentManager.MdiActiveDocument
        UpperSheet()
        Dim before As List(Of Entity) = Entities()
        Run(AddressOf Ok, "HCAD_PIPE", "1", "100000,0", "103000,0", "103000,2000", "")
        Dim elbow As Entity = Entities().First(Function(e) TypeOf e Is BlockReference AndAlso Not before.Any(Function(b) b.Handle = e.Handle))
        before = Entities()
        Run("HCAD_DRAWCONNECTION", elbow.Handle.ToString(), "HCAD_CHECKCONNECTION", elbow.Handle.ToString(), "0")
        Dim added As List(Of Entity) = Entities().Where(Function(e) Not before.Any(Function(b) b.Handle = e.Handle)).ToList()
        Assert.Equal({"0", "1"}, added.OfType(Of DBText)().Select(Function(t) t.TextString).ToArray())
        Assert.Equal(2, added.OfType(Of Line)().Count())
        Dim circles As Circle() = added.OfType(Of Circle)().ToArray()
        Assert.Equal(2, circles.Length)
        Assert.Equal(20.0, circles(0).Radius)
        Assert.True(circles(0).Center.DistanceTo(circles(1).Center) < 0.001)
        Dim pipes As Entity() = before.OfType(Of Line)().Where(Function(l) l.StartPoint.X >= 100000).ToArray()
        Run("HCAD_TESTBLOCK", pipes(0).Handle.ToString(), pipes(1).Handle.ToString())
        Dim block As BlockReference = Entities().OfType(Of BlockReference)().Last()
        Assert.StartsWith("PLBlock_", block.Name)
        Assert.DoesNotContain(Entities(), Function(e) e.Handle = pipes(0).Handle)
        Using tr As Transaction = block.Database.TransactionManager.StartTransaction()
            Dim parts As Entity() = CType(tr.GetObject(block.BlockTableRecord, OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId)().Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), Entity)).ToArray()
            Assert.Equal(2, parts.Count(Function(e) Not e.ExtensionDictionary.IsNull))
        End Using
        Acad.DocumentManager.MdiActiveDocument = start
    End Sub

    ' J34: a roof drain, its rain-drainage pipe down 2900 mm and on along 25000 mm: holders at both ends of the
    ' straight down pipe (the open run gets none); then one placed by hand.
    <Fact>
    Public Sub J34PipeHoldersOnTheStraightRunsFromARoofDrain()
        Run()
        Dim start As Autodesk.AutoCAD.ApplicationServices.Document = Acad.DocumentManager.MdiActiveDocument
        UpperSheet()
        Dim before As List(Of Entity) = Entities()
        Run(AddressOf Ok, "HCAD_ROOFDRAINPC", "15", "200000,0", "0", "*cancel*", "HCAD_PIPE", "6", "200000,0,-100", "200000,0,-3000", "225000,0,-3000", "")
        before = Entities()
        Run("HCAD_GENERATEFIXHOLD", "HCAD_FIXHOLD", "212000,0")
        Dim holders As List(Of BlockReference) = Entities().Where(Function(e) Not before.Any(Function(b) b.Handle = e.Handle)).Cast(Of BlockReference)().ToList()
        Assert.Equal({"iso_fixhold", "iso_fixhold", "iso_fixhold"}, holders.Select(Function(h) h.Name).ToArray())
        Assert.Equal({New Point3d(200000, 0, -100), New Point3d(200000, 0, -2940), New Point3d(212000, 0, 0)}, holders.Select(Function(h) h.Position).ToArray())
        Acad.DocumentManager.MdiActiveDocument = start
    End Sub

    ''' <summary>
    ''' The dialogs of a room 101 with one wall type, a wet wall field from 300 to 2000 mm (then Befejez) and
    ''' wall heating 40/35 °C in 2 circuits, as Jobs18Tests fills them.
    ''' </summary>
    Private Shared Sub Heating(f As Form)
        If TypeOf f Is RoomForm Then
            Steps.FillRoom(f, "101", "Fürdő", "24")
        ElseIf TypeOf f Is DrawWallForm Then
            Steps.FillWall(f)
        ElseIf TypeOf f Is WallHeatingFieldsDrawing Then
            Dim d As WallHeatingFieldsDrawing = f
            AddHandler d.VisibleChanged, Sub() If Not d.Visible Then d.Tag = Nothing
            FieldDialogs += 1
            If FieldDialogs = 1 Then
                d.WetDry = 0 : d.Type = 0 : d.Pos_Bottom = 300 : d.Pos_Top = 2000
                d.DialogResult = DialogResult.Yes : Return
            End If
        ElseIf TypeOf f Is WallHeatingForm Then
            Dim w As WallHeatingForm = f
            w.CheckBox_Heating.Checked = True : w.TextBox_Heating_Supply.Text = "40" : w.TextBox_Heating_Return.Text = "35" : w.TextBox_Circ.Text = "2"
        End If
        f.DialogResult = DialogResult.OK
    End Sub

    Private Shared FieldDialogs As Integer

    ' J35 HCAD_TESTDIS: a room with wall heating on its wet wall field; the wet group picked, its part (the field)
    ' is listed with its handle and comment.
    <Fact>
    Public Sub J35TestDisListsThePartsOfAWallHeatingGroup()
        Run()
        Dim start As Autodesk.AutoCAD.ApplicationServices.Document = Acad.DocumentManager.MdiActiveDocument
        UpperSheet()
        Run(AddressOf Heating, "HCAD_ROOM", "300000,0", "305000,0", "305000,0", "305000,4000", "305000,4000", "300000,4000", "300000,4000", "300000,0", "302500,2000")
        Dim room As Entity = Entities().Last(Function(e) e.Layer = "_PL_ROOM" AndAlso TypeOf e Is BlockReference)
        Run(AddressOf Heating, "HCAD_DRAWFIELD", room.Handle.ToString(), "300000,1000", "300000,3000")
        Dim field As Entity = Entities().Last(Function(e) e.Layer = "_PL_SURFACEHC")
        Run(AddressOf Heating, "HCAD_WALLHEATING", field.Handle.ToString(), "300", "300000,1500", "0", "300", "300000,2500", "0")
        Dim group As BlockReference = Entities().OfType(Of BlockReference)().Last(Function(e) e.Layer = "_PL_SURFACEHC")
        Dim out As String = Run("HCAD_TESTDIS", group.Handle.ToString())
        Using tr As Transaction = group.Database.TransactionManager.StartTransaction()
            Dim parts As Entity() = CType(tr.GetObject(group.BlockTableRecord, OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId)().Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), Entity)).Where(Function(e) Not e.ExtensionDictionary.IsNull).ToArray()
            Assert.Equal({"Line"}, parts.Select(Function(e) e.GetType().Name).ToArray())
            Assert.Contains(parts(0).Handle.ToString() & " ;", out)
        End Using
        Acad.DocumentManager.MdiActiveDocument = start
    End Sub

    ''' <summary>A click on the palette's tree menu item while the host waits at its command line.</summary>
    Private Shared Sub Click(node As TreeNode, item As ToolStripMenuItem, Optional dialog As Action(Of Form) = Nothing)
        Palette.BeginInvoke(Sub()
                                Palette.ProjectElementsTreeView.SelectedNode = node
                                item.PerformClick()
                            End Sub)
        Run(dialog, "")
    End Sub

    Private Shared Sheet As Autodesk.AutoCAD.ApplicationServices.Document

    ''' <summary>
    ''' The project's floor Földszint with a new sheet FSZ (the tree's "Új lap", then "Megnyitás"), holding two
    ''' crossing cold-water pipes, the upper at 500. Returns to the drawing the session was in.
    ''' </summary>
    Private Shared Function FloorSheet() As Autodesk.AutoCAD.ApplicationServices.Document
        If Sheet IsNot Nothing Then Return Sheet
        Run()
        Dim start As Autodesk.AutoCAD.ApplicationServices.Document = Acad.DocumentManager.MdiActiveDocument
        Sheet = OpenNewSheet(0, "FSZ")
        Dim elevation As String = "0"
        Dim pipe As Action(Of Form) = Sub(f)
                                          CType(f, PipeForm).ElevationTextBox.Text = elevation
                                          FormSupport.SetComboValue(CType(f, PipeForm).SystemComboBox, 0)
                                          Ok(f)
                                      End Sub
        Run(pipe, "HCAD_PIPE", "1", "0,0", "4000,0", "")
        elevation = "500"
        Run(pipe, "HCAD_PIPE", "1", "2000,-2000", "2000,2000", "")
        Acad.DocumentManager.MdiActiveDocument = start
        Return Sheet
    End Function

    Private Shared Upper As Autodesk.AutoCAD.ApplicationServices.Document

    ''' <summary>A sheet EM of the floor Emelet, made active, for the networks of J34 and J35.</summary>
    Private Shared Sub UpperSheet()
        Run()
        If Upper Is Nothing Then Upper = OpenNewSheet(1, "EM")
        Acad.DocumentManager.MdiActiveDocument = Upper
    End Sub

    ''' <summary>The project's floor with a new sheet (the tree's "Új lap"), opened ("Megnyitás").</summary>
    Private Shared Function OpenNewSheet(index As Integer, name As String) As Autodesk.AutoCAD.ApplicationServices.Document
        If Project Is Nothing Then Project = NewProject()
        Dim floor As TreeNode = Palette.ProjectElementsTreeView.Nodes(0).Nodes(0).Nodes(index)
        Click(floor, Palette.NewSheetToolStripMenuItem2, Sub(f)
                                                             CType(f, NewSheetForm).NameTextBox.Text = name
                                                             CType(f, NewSheetForm).NumberTextBox.Text = "1"
                                                             CType(f, NewSheetForm).OKButton.PerformClick()
                                                         End Sub)
        Click(floor.Nodes(0), Palette.OpenToolStripMenuItem)
        Return Acad.DocumentManager.MdiActiveDocument
    End Function

    ' J31: the ground plan sheets of the floor sheet, for water and for heating: the lower pipe broken 150 wide
    ' at the crossing; no heating pipes. Both stay under the floor's documentation when the project is edited.
    <Fact>
    Public Sub J31GroundPlanBreaksTheLowerPipeAtACrossing()
        FloorSheet()
        Dim start As Autodesk.AutoCAD.ApplicationServices.Document = Acad.DocumentManager.MdiActiveDocument
        Dim plan As Action(Of Form) = Sub(f)
                                          CType(f, GroundPlan).NumericUpDown1.Value = 150
                                          CType(f, GroundPlan).OkButton.PerformClick()
                                      End Sub
        Run(plan, "HCAD_GROUNDPLAN")
        Assert.Equal({"(0,0,0)-(1925,0,0)", "(2075,0,0)-(4000,0,0)", "(2000,-2000,0)-(2000,2000,0)"}, Entities("Alaprajz - FSZ.dwg").OfType(Of Line)().Where(Function(l) l.Layer = "_PL_COLD_WATER").Select(Function(l) l.StartPoint.ToString() & "-" & l.EndPoint.ToString()).ToArray())
        Run(plan, "HCAD_GROUNDPLAN_HEATING")
        Assert.Empty(Entities("Fűtési alaprajz - FSZ.dwg"))
        Acad.DocumentManager.MdiActiveDocument = start
        Click(Palette.ProjectElementsTreeView.Nodes(0), Palette.EditToolStripMenuItem, Sub(f)
                                                                                          For i As Integer = 1 To 5
                                                                                              CType(f, WizardForm).NextButton.PerformClick()
                                                                                          Next
                                                                                      End Sub)
        Dim docs As TreeNode = Palette.ProjectElementsTreeView.Nodes(0).Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Dokumentáció")
        Dim floor As TreeNode = docs.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Földszint")
        Assert.Subset(New HashSet(Of String)(floor.Nodes.Cast(Of TreeNode)().Select(Function(s) s.Text)), New HashSet(Of String) From {"Alaprajz - FSZ", "Fűtési alaprajz - FSZ"})
    End Sub

    ''' <summary>OK on a placing job's dialogs: a public connection, an end point and pipes at elevation 0, cold water.</summary>
    Private Shared Sub Place(f As Form)
        Messages.Add(Convert.ToString(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f)))
        Select Case f.GetType().Name
            Case "EquipmentForm" : CType(f.Controls.Find("TypeIdComboBox", True)(0), ComboBox).SelectedIndex = 2 : f.Controls.Find("ElevationTextBox", True)(0).Text = "0"
            Case "PipeForm" : CType(f, PipeForm).ElevationTextBox.Text = "0" : FormSupport.SetComboValue(CType(f, PipeForm).SystemComboBox, 0)
            Case "PublicConnectionPDForm" : CType(f, PublicConnectionPDForm).PressureTextBox.Text = "4"
            Case "EndPointPDForm" : CType(f, EndPointPDForm).EquivalenceTextBox.Text = "1" : CType(f, EndPointPDForm).EquivalenceWTextbox.Text = "1"
        End Select
        For Each d As ComboBox In f.Controls.Find("DiameterComboBox", True)
            d.SelectedIndex = d.Items.Cast(Of Object)().ToList().FindIndex(Function(i) i.ToString() = "25")
        Next
        Dim b As Button = {"OKBtn", "OKButton", "btnOk"}.SelectMany(Function(n) f.Controls.Find(n, True)).OfType(Of Button)().FirstOrDefault()
        If b IsNot Nothing Then b.PerformClick() Else Ok(f)
        If f.Visible Then f.DialogResult = DialogResult.OK
    End Sub

    Private Shared ReadOnly Messages As New List(Of String)

    ' J32: a riser between the floors (HCAD_CONNECTFLOORS, 0-3000 on each floor's sheet) fed from a public connection on
    ' the ground floor: the vertical pipe plan draws it numbered H1 from below the ground floor to 700 above it,
    ' with the floor lines; a pipe from a public connection to an end point: its diagram (the end point's block,
    ' its drop and the collector) placed at a picked point, in the sheet's drawing opened anew; the riser's feed pipe
    ' has no diagram (both its ends lead to a public or outer connection).
    <Fact>
    Public Sub J32SectionPlanDrawsTheRiserAndFloorLinesAndAPipesDiagram()
        Run()
        Dim start As Autodesk.AutoCAD.ApplicationServices.Document = Acad.DocumentManager.MdiActiveDocument
        FloorSheet()
        UpperSheet()
        Acad.DocumentManager.MdiActiveDocument = Sheet
        Run(Sub(f)
                Dim lh As LevelHeights = CType(f, LevelHeights)
                lh.FamilyComboBox.SelectedIndex = lh.FamilyComboBox.Items.Cast(Of ComboItem)().ToList().FindIndex(Function(i) CInt(i.Id) = 1)
                lh.DiameterComboBox.SelectedIndex = lh.DiameterComboBox.Items.Cast(Of Object)().ToList().FindIndex(Function(i) i.ToString() = "25")
                FormSupport.SetComboValue(lh.SystemComboBox, 0)
                lh.DataGridView1.Rows(1).Cells(1).Value = "0" : lh.DataGridView1.Rows(1).Cells(2).Value = "3000"
                lh.DataGridView1.Rows(3).Cells(1).Value = "0" : lh.DataGridView1.Rows(3).Cells(2).Value = "3000"
                lh.OKBtn.PerformClick()
            End Sub, "HCAD_CONNECTFLOORS", "8000,3000")
        Acad.DocumentManager.MdiActiveDocument = Sheet
        Run(AddressOf Place, "HCAD_PUBLICCONNECTION", "16", "12000,3000", "0", "*cancel*", "HCAD_PIPE", "1", "8000,3000", "12000,3000")
        Run(AddressOf Place, "HCAD_PUBLICCONNECTION", "16", "20000,0", "180", "*cancel*", "HCAD_ENDPOINT", "16", "23000,0", "0", "*cancel*", "HCAD_PIPE", "1", "20000,0", "23000,0")
        Run(AddressOf Place, "HCAD_SECTIONPLAN")
        Assert.EndsWith("Függőleges csőterv.dwg", Acad.DocumentManager.MdiActiveDocument.Name)
        Dim plan As List(Of Entity) = Entities()
        Dim floors As Double() = plan.OfType(Of Line)().Where(Function(l) l.Layer = "fuggcsoterv" AndAlso l.StartPoint.X = -2000 AndAlso l.EndPoint.Y = l.StartPoint.Y).Select(Function(l) l.StartPoint.Y).Distinct().ToArray()
        Assert.Equal({0.0, 3000.0, 6000.0}, floors)
        Dim riser As Circle = plan.OfType(Of Circle)().Single(Function(c) c.Radius = 100)
        Assert.Equal("(150,4000,0)", riser.Center.ToString())
        Assert.Contains("(150,-300,0)-(150,3700,0)", plan.OfType(Of Line)().Select(Function(l) l.StartPoint.ToString() & "-" & l.EndPoint.ToString()))
        Assert.Equal({"1", "H"}, plan.OfType(Of DBText)().Where(Function(t) t.Position.DistanceTo(riser.Center) < 150).Select(Function(t) t.TextString).ToArray())
        Acad.DocumentManager.MdiActiveDocument = Sheet
        Run(AddressOf Place, "HCAD_SECTIONPLANPIPE", Entities().OfType(Of Line)().Single(Function(l) l.EndPoint.X = 12000).Handle.ToString())
        Assert.Equal("Exception: A kiválasztott cső strang része, így nem használható!", Messages.Last())
        Dim pipe As Line = Entities().OfType(Of Line)().Single(Function(l) l.StartPoint.X = 20000)
        Run(AddressOf Place, "HCAD_SECTIONPLANPIPE", pipe.Handle.ToString(), "50000,0")
        Dim diagram As List(Of Entity) = Entities("Függőleges csőterv.dwg")
        Assert.Equal({"VP_LI_32 (50125,0,0)"}, diagram.OfType(Of BlockReference)().Select(Function(b) b.Name & " " & b.Position.ToString()).ToArray())
        Assert.Equal({"(50125,-250,0)", "(50175,-300,0)", "(50575,-300,0)", "(50675,-400,0)"}, diagram.OfType(Of Line)().Select(Function(l) l.EndPoint.ToString()).ToArray())
        Acad.DocumentManager.MdiActiveDocument = start
    End Sub

    ' J33: a roof drain R1 on the floor sheet with its rain-drainage run: the isometric sheet "Izometria - FSZ - R1"
    ' holds its network; the ground variant a sheet of its own.
    <Fact>
    Public Sub J33IsometricSheetOfARoofDrainsNetwork()
        Run()
        Dim start As Autodesk.AutoCAD.ApplicationServices.Document = Acad.DocumentManager.MdiActiveDocument
        Acad.DocumentManager.MdiActiveDocument = FloorSheet()
        Run(Sub(f)
                CType(f, RoofDrainPCForm).UC.NameTextBox.Text = "R1"
                Ok(f)
            End Sub, "HCAD_ROOFDRAINPC", "15", "50000,0", "0", "*cancel*")
        Run(AddressOf Ok, "HCAD_PIPE", "6", "50000,0,-100", "50000,0,-3000", "60000,0,-3000", "")
        Run(AddressOf Ok, "HCAD_ISOMETRIC")
        Dim iso As List(Of Entity) = Entities("Izometria - FSZ - R1.dwg")
        Assert.Equal({"BlockReference", "Line", "Line"}, iso.Select(Function(e) e.GetType().Name).ToArray())
        Assert.NotEqual(0.0, CType(iso(1), Line).StartPoint.Z)
        Acad.DocumentManager.MdiActiveDocument = Sheet
        Run(AddressOf Ok, "HCAD_ISOMETRICGROUND")
        Assert.Equal({"(60000,0,-3000)", "(50000,0,-2940)"}, Entities("Izometria - FSZ - R1 - vetített alaprajz.dwg").OfType(Of Line)().Select(Function(l) l.EndPoint.ToString()).ToArray())
        Acad.DocumentManager.MdiActiveDocument = start
    End Sub

    ' J33's dialog: the unit typed as 250 (500 where 250 is stored already), then the "> 3 m" box emptied by its
    ' menu's Delete (the focus stays in the unit box, so the emptied box's own Validating never runs): OK keeps
    ' the dialog open with the mark on that box and stores nothing; with 3 in it again, OK stores the unit.
    <Fact>
    Public Sub J33IsometricDialogKeepsABoxEmptiedWithoutItsFocusOnOk()
        FloorSheet()
        Dim unit As Func(Of Object) = Function() WeltaVex.Database.UserSettings.Get("UnitTextBox", IsometricPlanForm.Table)
        Dim seen As New List(Of Object)
        Dim typed As String = Nothing
        Run(Sub(f)
                Dim d As IsometricPlanForm = f
                typed = If(d.UnitTextBox.Text = "250", "500", "250")
                seen.Add(unit())
                d.UnitTextBox.Select() : d.UnitTextBox.Text = typed
                d.VertGT3TextBox.Text = ""
                d.OKBtn.PerformClick()
                seen.AddRange({unit(), d.Visible, d.ErrorProvider.GetError(d.VertGT3TextBox)})
                d.VertGT3TextBox.Text = "3"
                d.OKBtn.PerformClick()
            End Sub, "HCAD_ISOMETRIC")
        Assert.Equal({seen(0), seen(0), True, "Hiányzó adat!"}, seen)
        Assert.Equal(CInt(typed), unit())
    End Sub
End Class
