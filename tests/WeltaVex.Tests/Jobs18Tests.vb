Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices

' Issue 18: floor heating, its manifold and schedule, wall and ceiling heating and cooling.
Public Class Jobs18Tests

    Private Shared walls As Integer
    Private Shared spacing As Integer
    Private Shared fields As Integer
    Private Shared chosen As Integer()

    ' The dialogs as a user fills them: room 101 with one wall type drawn four times; floor
    ' heating laid by the metre (serpentine pipes) at the spacing asked for, 45/35 °C; a wet wall
    ' field from 300 to 2000 mm, then a dry ceiling panel, then Befejez; wall heating 40/35 °C in
    ' 2 circuits.
    Private Shared Sub Answer(f As Form)
        If TypeOf f Is WeltaVex.RoomForm Then
            Dim r As WeltaVex.RoomForm = f
            r.NumberTextBox.Text = "101"
            r.NameTextBox.Text = "Nappali"
            r.TemperatureTextBox.Text = "20"
            r.OuterTemperatureTextBox.Text = "-15"
            r.HeightTextBox.Text = "2700"
            r.FloorComboBox.SelectedIndex = 0
            r.RoofComboBox.SelectedIndex = 0
            r.TabControl.SelectedTab = r.WallsTabPage
            r.WallAddButton.PerformClick()
            r.LaminatedComboBox.SelectedIndex = 0
            r.SitingComboBox.SelectedIndex = 0
            walls = 0
        ElseIf TypeOf f Is WeltaVex.DrawWallForm Then
            Dim w As WeltaVex.DrawWallForm = f
            AddHandler w.VisibleChanged, Sub() If Not w.Visible Then w.Tag = Nothing
            w.WallListView.Items(0).Selected = True
        ElseIf TypeOf f Is WeltaVex.FloorHeatingForm Then
            Dim h As WeltaVex.FloorHeatingForm = f
            h.PipeDistance = spacing
            h.SupplyTemp = 45
            h.ReturnTemp = 35
            h.PlacingMode = 1
            h.UseWhole = True
            h.DisableHatchCheckBox.Checked = True
        ElseIf TypeOf f Is WeltaVex.WallHeatingFieldsDrawing Then
            Dim d As WeltaVex.WallHeatingFieldsDrawing = f
            AddHandler d.VisibleChanged, Sub() If Not d.Visible Then d.Tag = Nothing
            fields += 1
            If fields = 1 Then
                d.WetDry = 0 : d.Type = 0 : d.Pos_Bottom = 300 : d.Pos_Top = 2000
                d.DialogResult = DialogResult.Yes : Return
            ElseIf fields = 2 Then
                d.WetDry = 1 : d.Type = 1
                d.DialogResult = DialogResult.Yes : Return
            End If
        ElseIf TypeOf f Is WeltaVex.WallHeatingForm Then
            Dim w As WeltaVex.WallHeatingForm = f
            w.CheckBox_Heating.Checked = True
            w.TextBox_Heating_Supply.Text = "40"
            w.TextBox_Heating_Return.Text = "35"
            w.TextBox_Circ.Text = "2"
        ElseIf TypeOf f Is WeltaVex.FloorHeatingManifoldForm Then
            Dim m As WeltaVex.FloorHeatingManifoldForm = f
            m.MixingComboBox.SelectedIndex = 1
            m.BoxComboBox.SelectedIndex = 1
            chosen = {m.Mixing, m.Box}
        End If
        f.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>The handle of the last block reference on the layer in the active drawing.</summary>
    Private Shared Function Last(layer As String, Optional kind As String = "BlockReference") As String
        Dim db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim h As String = Nothing
        Using tr = db.TransactionManager.StartTransaction()
            For Each id As ObjectId In CType(tr.GetObject(db.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord)
                Dim e = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                If e IsNot Nothing AndAlso Not id.IsErased AndAlso e.Layer = layer AndAlso e.GetType().Name = kind Then h = e.Handle.ToString()
            Next
        End Using
        Return h
    End Function

    ''' <summary>An Xrecord value the plug-in stored on the entity, and the type names in its block.</summary>
    Private Shared Function Prop(handle As String, name As String, Optional ByRef parts As List(Of String) = Nothing) As Object
        Dim db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using tr = db.TransactionManager.StartTransaction()
            Dim br As BlockReference = tr.GetObject(db.GetObjectId(False, New Handle(Convert.ToInt64(handle, 16)), 0), OpenMode.ForRead)
            parts = New List(Of String)
            For Each id As ObjectId In CType(tr.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                parts.Add(tr.GetObject(id, OpenMode.ForRead).GetType().Name)
            Next
            Dim d As DBDictionary = tr.GetObject(br.ExtensionDictionary, OpenMode.ForRead)
            If Not d.Contains("_PROP." & name) Then Return Nothing
            Dim xr As Xrecord = tr.GetObject(d.GetAt("_PROP." & name), OpenMode.ForRead)
            Return xr.Data.Cast(Of TypedValue)().First().Value
        End Using
    End Function

    Private Shared Function DrawRoom() As String
        Run(AddressOf Answer, "HCAD_ROOM", "0,0", "5000,0", "5000,0", "5000,4000", "5000,4000", "0,4000", "0,4000", "0,0", "2500,2000")
        Return Last("_PL_ROOM")
    End Function

    ' J11: the field over the whole room at 150 mm, pipes laid by the LISP function; then the
    ' spacing edited to 100 mm: length and power follow.
    <Fact>
    Public Sub FloorHeatingInARoomThenItsSpacingEdited()
        Dim room As String = DrawRoom()
        spacing = 3
        Run(AddressOf Answer, "HCAD_FLOORHEATING", room, "2500,0", "0", "2500,1000")
        Dim fh As String = Last("_PL_FLOORHEATING")
        Dim parts As List(Of String) = Nothing
        Assert.Equal(Convert.ToInt64(room, 16).ToString(), Prop(fh, "Room", parts))
        Assert.Equal(3, parts.Where(Function(p) p = "Polyline").Count())
        Assert.Equal(20.0, Prop(fh, "Area"))
        Assert.Equal(133.0, Prop(fh, "PipeLength"))
        ' The heat output rule worked by hand: 20 m², 150 mm, 16 mm, 45/35 °C in a 20 °C room.
        Assert.Equal(1639.0, Prop(fh, "HeatingPower"))
        Assert.True(Prop(fh, "PressureDrop") > 0)
        spacing = 2
        Run(AddressOf Answer, "HCAD_EDITFLOORHEATING", fh)
        Assert.Equal(200.0, Prop(fh, "PipeLength"))
        Assert.Equal(1849.0, Prop(fh, "HeatingPower"))
    End Sub

    ' J12 (the manifold's own part): the floor-heating manifold of family 13 placed, then its mixing
    ' unit and box chosen in the collector dialog and stored.
    <Fact>
    Public Sub FloorHeatingManifoldPlacedAndItsMixingAndBoxSet()
        Run(AddressOf Answer, "HCAD_FLOORHEATINGMANIFOLD", "13", "6000,2000", "0", "*cancel*")
        Dim m As String = Last("0")
        Assert.Equal("PFO-2", Prop(m, "TypeId"))
        Assert.Equal(6, Prop(m, "Connection._CNT"))
        Run(AddressOf Answer, "HCAD_SHOWFLOORHEATINGMANIFOLDCOLLECTOR", m)
        Assert.Equal(chosen, {CInt(Prop(m, "FHMixing")), CInt(Prop(m, "FHMBox"))})
        Assert.DoesNotContain(-1, chosen)
    End Sub

    ' J13: a wet wall field and a dry ceiling panel in the room; wall heating on the wet field in
    ' 2 circuits: one group block on _PL_SURFACEHC holding the field, with a supply and a return
    ' connection (systems 6, 7) per circuit.
    <Fact>
    Public Sub WallAndCeilingFieldsThenWallHeatingInTwoCircuits()
        Dim room As String = DrawRoom()
        fields = 0
        Run(AddressOf Answer, "HCAD_DRAWFIELD", room, "0,1000", "0,3000", "2500,2000", "0")
        Dim wet As String = Last("_PL_SURFACEHC", "Line")
        Dim dry As String = Last("_PL_SURFACEHC")
        Assert.Equal(Convert.ToInt64(room, 16).ToString(), Prop(dry, "Room"))
        Assert.Equal("DP-CEIL-1200", Prop(dry, "TypeId"))
        Run(AddressOf Answer, "HCAD_WALLHEATING", wet, "300", "0,1500", "0", "300", "0,2500", "0")
        Dim grp As String = Last("_PL_SURFACEHC")
        Dim parts As List(Of String) = Nothing
        Assert.Equal(2, Prop(grp, "Circuits._CNT", parts))
        Assert.Equal(4, Prop(grp, "Connection._CNT"))
        Assert.Equal({6, 7, 6, 7}, Enumerable.Range(0, 4).Select(Function(i) CInt(Prop(grp, "Connection_" & i & "_PROP.System"))))
        Assert.Contains("Line", parts)
    End Sub
End Class
