Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application

' Issue 18: floor heating, its manifold and schedule, wall and ceiling heating and cooling.
Public Class Jobs18Tests

    Private Shared walls As Integer
    Private Shared spacing As Integer
    Private Shared fields As Integer
    Private Shared chosen As Integer()
    Private Shared number As String = "101"
    Private Shared placing As Integer = 1
    ''' <summary>The system and diameter chosen in PipeForm, the file "Mentés" saves to.</summary>
    Private Shared pipe As String()
    Private Shared saveTo As String
    ''' <summary>The texts of the message boxes and the rows of the list windows shown.</summary>
    Private Shared ReadOnly Shown As New List(Of String)
    Private Shared Sheet As Autodesk.AutoCAD.ApplicationServices.Document
    Private Shared circuits As String = "2"
    ''' <summary>The sheet's wet and dry wall-heating groups and the manifold they hang on.</summary>
    Private Shared wetGroup, dryGroup, wallManifold As String

    ' The dialogs as a user fills them: room 101 with one wall type drawn four times; floor
    ' heating laid by the metre (serpentine pipes) or on system plates (spiral) at the spacing
    ' asked for, 45/35 °C; a wet wall field from 300 to 2000 mm, then a dry ceiling panel, then
    ' Befejez; wall heating 40/35 °C in 2 circuits (1 on the sheet), Ø16 hoses; the project Jobs18
    ' with its floor and sheet; a pipe of the system and diameter asked for; message boxes and
    ' lists read and closed.
    Private Shared Sub Answer(f As Form)
        Dim rows As IEnumerable(Of String) = f.Controls.Find("ListView", True).OfType(Of ListView)().SelectMany(Function(lv) lv.Items.Cast(Of ListViewItem)()).Select(Function(i) String.Join(";", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text)))
        Shown.Add(String.Join(vbLf, rows) & Convert.ToString(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f)))
        If TypeOf f Is WeltaVex.RoomForm Then
            Steps.FillRoom(f, number, "Nappali", "20")
            walls = 0
        ElseIf TypeOf f Is WeltaVex.DrawWallForm Then
            Steps.FillWall(f)
        ElseIf TypeOf f Is WeltaVex.FloorHeatingForm Then
            Dim h As WeltaVex.FloorHeatingForm = f
            h.PipeDistance = spacing
            h.SupplyTemp = 45
            h.ReturnTemp = 35
            h.PlacingMode = placing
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
            w.TextBox_Circ.Text = circuits
            w.Diameter = "16"
        ElseIf TypeOf f Is WeltaVex.FloorHeatingManifoldForm AndAlso saveTo IsNot Nothing Then
            Dim m As WeltaVex.FloorHeatingManifoldForm = f
            m.BeginInvoke(Sub()
                              m.FileButton.PerformClick()
                              m.DialogResult = DialogResult.OK
                          End Sub)
            Return
        ElseIf f.GetType().Name = "DialogForm" Then
            Steps.ChooseFile(f, saveTo)
            Return
        ElseIf TypeOf f Is WeltaVex.NewSheetForm Then
            CType(f, WeltaVex.NewSheetForm).NameTextBox.Text = "FSZ" : CType(f, WeltaVex.NewSheetForm).NumberTextBox.Text = "1"
        ElseIf TypeOf f Is WeltaVex.PipeForm Then
            Dim p As WeltaVex.PipeForm = f
            p.SystemComboBox.SelectedIndex = p.SystemComboBox.Items.Cast(Of WeltaVex.ComboItem)().ToList().FindIndex(Function(i) i.Id.ToString() = pipe(0))
            p.DiameterComboBox.SelectedIndex = p.DiameterComboBox.Items.Cast(Of WeltaVex.ComboItem)().ToList().FindIndex(Function(i) i.Id.ToString() = pipe(1))
            p.OKBtn.PerformClick()
            Return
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

    ''' <summary>The room 5000 x 4000 from (x, 0), its number as asked.</summary>
    Private Shared Function DrawRoom(Optional x As Integer = 0) As String
        Dim p As Func(Of Integer, Integer, String) = Function(dx, y) x + dx & "," & y
        Run(AddressOf Answer, "HCAD_ROOM", p(0, 0), p(5000, 0), p(5000, 0), p(5000, 4000), p(5000, 4000), p(0, 4000), p(0, 4000), p(0, 0), p(2500, 2000))
        Return Last("_PL_ROOM")
    End Function

    ''' <summary>A floor-heating pipe (family 3, 16 mm) of the system from a manifold outlet down to
    ''' depth z, along x to the connector, along y to yl, up to its height h and into the connector
    ''' at y (a field's at 0 and -25).</summary>
    Private Shared Sub Circuit(system As String, outlet As String, z As Integer, x As String, yl As Integer, Optional h As Integer = 0, Optional y As Integer = -25)
        pipe = {system, "16"}
        Dim o As String() = outlet.Split(","c)
        Run(AddressOf Answer, "HCAD_PIPE", "3", outlet & ",-40", outlet & "," & z, x & "," & o(1) & "," & z, x & "," & yl & "," & z, x & "," & yl & "," & h, x & "," & y & "," & h)
    End Sub

    ''' <summary>The manifold's main ports at (26000, y) and (26000, y - 100) fed by the heating supply and return.</summary>
    Private Shared Sub Feed(y As Integer)
        pipe = {"2", "25"}
        Run(AddressOf Answer, "HCAD_PIPE", "1", "25400," & y, "26000," & y)
        pipe = {"3", "25"}
        Run(AddressOf Answer, "HCAD_PIPE", "1", "25400," & y - 100, "26000," & y - 100)
    End Sub

    ''' <summary>
    ''' Runs the action on the sheet of the project Jobs18 (Új... in the palette, Új lap on its
    ''' floor, Megnyitás), then returns to the drawing it started in. The sheet, made once, holds
    ''' rooms 101 and 102 with floor heating and between them a PFO-2 manifold joined to each field
    ''' by a supply (system 6) and a return (system 7) pipe, its main ports fed by the heating
    ''' supply and return (systems 2 and 3). Room 102 also holds a wet wall field and a dry ceiling
    ''' panel, a wall-heating group of one circuit on each, joined the same way to a second PFO-2.
    ''' </summary>
    Private Shared Sub OnSheet(act As Action)
        Run()
        Dim start As Autodesk.AutoCAD.ApplicationServices.Document = Acad.DocumentManager.MdiActiveDocument
        If Sheet Is Nothing Then
            Steps.NewProject("Jobs18", 0, "Földszint")
            Steps.OpenNewSheet(AddressOf Answer)
            Sheet = Acad.DocumentManager.MdiActiveDocument
            spacing = 3 : placing = 1
            For Each room As Integer In {20000, 27000}
                number = If(room = 20000, "101", "102")
                Run(AddressOf Answer, "HCAD_FLOORHEATING", DrawRoom(room), room + 2500 & ",0", "0", room + 2500 & ",1000")
            Next
            number = "101"
            fields = 0 : circuits = "1"
            Run(AddressOf Answer, "HCAD_DRAWFIELD", Last("_PL_ROOM"), "27000,1000", "27000,3000", "29500,2000", "0")
            Dim dry As String = Last("_PL_SURFACEHC")
            Run(AddressOf Answer, "HCAD_WALLHEATING", Last("_PL_SURFACEHC", "Line"), "300", "27000,1500", "0")
            wetGroup = Last("_PL_SURFACEHC")
            Run(AddressOf Answer, "HCAD_WALLHEATING", dry, "300", "28000,2000", "0")
            dryGroup = Last("_PL_SURFACEHC")
            circuits = "2"
            Run(AddressOf Answer, "HCAD_FLOORHEATINGMANIFOLD", "13", "26000,3500", "0", "*cancel*")
            wallManifold = Last("0")
            Circuit("6", "26050,3500", -1200, "26962.5", 1000, 300, 1475)
            Circuit("7", "26050,3400", -1400, "27037.5", 900, 300, 1475)
            Circuit("6", "26100,3500", -1600, "27962.5", 1500, 300, 1975)
            Circuit("7", "26100,3400", -1800, "28037.5", 1400, 300, 1975)
            Feed(3500)
            Run(AddressOf Answer, "HCAD_FLOORHEATINGMANIFOLD", "13", "26000,2000", "0", "*cancel*")
            Circuit("6", "26050,2000", -600, 22425, -500)
            Circuit("7", "26050,1900", -400, 22575, -400)
            Circuit("6", "26100,2000", -800, 29425, -700)
            Circuit("7", "26100,1900", -1000, 29575, -400)
            Feed(2000)
        End If
        Acad.DocumentManager.MdiActiveDocument = Sheet
        Try
            act()
        Finally
            Acad.DocumentManager.MdiActiveDocument = start
        End Try
    End Sub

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
        ' The pressure drop worked by hand: flow 1639 W / (4178.6 J/kgK * 10 K * 992.24 kg/m³) =
        ' 0.039530 l/s through 12 mm over 133 m at 40 °C, lambda 0.031341 after five Colebrook
        ' passes: 133 * 8 * 992.24 * (0.039530e-3)² * 0.031341 / (pi² * 0.012^5) = 21053.46 Pa.
        Assert.Equal(21053.46, Math.Round(CDbl(Prop(fh, "PressureDrop")), 2))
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

    ' J13: a wet wall field and a dry ceiling panel in the room; wall heating, first on a wet field
    ' too small for it (a message, then Hozzáadás picks the other), on the wet field in
    ' 2 circuits, the second connection's placing first cancelled (the dialog again, and the first
    ' circuit's connection taken away): one group block on _PL_SURFACEHC holding the field, with a
    ' supply and a return connection (systems 6, 7) per circuit, none left beside it. On the sheet,
    ' floor-heating pipes from a manifold's outlets end joined at the wet and the dry group's
    ' connectors.
    <Fact>
    Public Sub WallAndCeilingFieldsThenWallHeatingInTwoCircuits()
        Dim room As String = DrawRoom()
        fields = 0
        Run(AddressOf Answer, "HCAD_DRAWFIELD", room, "0,1000", "0,3000", "2500,2000", "0")
        Dim wet As String = Last("_PL_SURFACEHC", "Line")
        Dim dry As String = Last("_PL_SURFACEHC")
        Assert.Equal(Convert.ToInt64(room, 16).ToString(), Prop(dry, "Room"))
        Assert.Equal("DP-CEIL-1200", Prop(dry, "TypeId"))
        ' A wet field of 50 mm; the dialog's next show ends the drawing (Answer's last case).
        fields = 0
        Run(Sub(f)
                Answer(f)
                If fields = 1 Then fields = 2
            End Sub, "HCAD_DRAWFIELD", room, "0,3100", "0,3150")
        Dim small As String = Last("_PL_SURFACEHC", "Line")
        Dim connectionCircles As Func(Of Integer) = Function() Text.RegularExpressions.Regex.Matches(Run("LIST"), "^Circle  handle [^\n]*\n(    (?!Radius)[^\n]*\n)*    Radius: 15\n", Text.RegularExpressions.RegexOptions.Multiline).Count
        Dim circles As Integer = connectionCircles()
        Dim shown As Integer = 0
        Run(Sub(f)
                If TypeOf f Is WeltaVex.WallHeatingForm Then shown += 1
                If shown <> 1 Then Answer(f) : Return
                AddHandler f.VisibleChanged, Sub() If Not f.Visible Then f.Tag = Nothing
                f.DialogResult = DialogResult.Yes
            End Sub, "HCAD_WALLHEATING", small, wet, "300", "0,1800", "0", "*cancel*", "300", "0,1500", "0", "300", "0,2500", "0")
        Assert.Equal(3, shown)
        Assert.Equal(circles, connectionCircles())
        Dim grp As String = Last("_PL_SURFACEHC")
        Dim parts As List(Of String) = Nothing
        Assert.Equal(2, Prop(grp, "Circuits._CNT", parts))
        Assert.Equal(4, Prop(grp, "Connection._CNT"))
        Assert.Equal({6, 7, 6, 7}, Enumerable.Range(0, 4).Select(Function(i) CInt(Prop(grp, "Connection_" & i & "_PROP.System"))))
        Assert.Contains("Line", parts)
        OnSheet(Sub()
                    For Each h As String In {wetGroup, dryGroup, wallManifold}
                        Assert.DoesNotContain("0", Enumerable.Range(0, CInt(Prop(h, "Connection._CNT"))).Select(Function(i) CStr(Prop(h, "Connection_" & i & "_PROP.Connected"))))
                    Next
                End Sub)
    End Sub

    ' J13: a wet wall field from 1800 up to 200 is refused on Lehelyez (the mark on the bottom, the
    ' dialog stays open); 300 to 2000 is then drawn; Befejez ends.
    <Fact>
    Public Sub WetWallFieldWithItsBottomOverItsTopIsRefused()
        Dim room As String = DrawRoom()
        Dim shown As New List(Of String)
        Run(Sub(f)
                Dim d As WeltaVex.WallHeatingFieldsDrawing = f
                AddHandler d.VisibleChanged, Sub() If Not d.Visible Then d.Tag = Nothing
                If shown.Count > 0 Then d.Button_End.PerformClick() : Return
                d.ComboBox_System.SelectedIndex = 0 : d.ComboBox_Type.SelectedIndex = 0
                d.TextBox_PosB.Text = "1800" : d.TextBox_PosT.Text = "200"
                d.Button_Draw.PerformClick()
                shown.Add(d.DialogResult.ToString() & " " & d.ErrorProvider.GetError(d.TextBox_PosB))
                d.TextBox_PosB.Text = "300" : d.TextBox_PosT.Text = "2000"
                d.Button_Draw.PerformClick()
            End Sub, "HCAD_DRAWFIELD", room, "0,1000", "0,3000")
        Assert.Equal({"None Az alsó pozíciónak kisebbnek kell lennie a felső pozíciónál!"}, shown)
        Dim text As String = Run("LIST")
        Dim field As String = text.Substring(text.LastIndexOf("Line  handle " & Last("_PL_SURFACEHC", "Line")))
        Assert.Contains("_PROP.Room: (1 " & Convert.ToInt64(room, 16) & ")", field)
        Assert.Contains("_PROP.Bottom: (90 300)", field)
    End Sub

    ' J13/J14: the room keeps the wet field of its wall-heating group as surface heating, so the room
    ' label drawn afterwards shows the group's power: 2 circuits of 22 m and 23 m at 75 mm, 7.035 W a
    ' metre at 40/35 °C in the 20 °C room (as the wet group's label in Jobs17), 316.58 W.
    <Fact>
    Public Sub RoomLabelShowsTheWallHeatingGroupsPower()
        Dim room As String = DrawRoom()
        fields = 0
        Run(AddressOf Answer, "HCAD_DRAWFIELD", room, "0,1000", "0,3000", "2500,2000", "0")
        Run(AddressOf Answer, "HCAD_WALLHEATING", Last("_PL_SURFACEHC", "Line"), "300", "0,1500", "0", "300", "0,2500", "0")
        Dim power As String = CDbl(Prop(Last("_PL_SURFACEHC"), "HeatingPower")).ToString("F2")
        Dim text As String = Run("HCAD_HCROOMLABEL", room, "150", "6000,2000", "LIST")
        Assert.Equal("316.58", power)
        Assert.Contains("Fűtési teljesítmény: " & power & "W", text.Substring(text.LastIndexOf("MText")))
    End Sub

    ' J11 laid on system plates: the LISP function's spiral, rings 75, 225, 375... mm from the
    ' walls, the supply inwards on the even ones, the return out on the odd ones, joined in the
    ' middle; the length still follows the area and the spacing.
    <Fact>
    Public Sub FloorHeatingLaidAsASpiral()
        Dim room As String = DrawRoom()
        spacing = 3 : placing = 2
        Run(AddressOf Answer, "HCAD_FLOORHEATING", room, "2500,0", "0", "2500,1000")
        placing = 1
        Dim fh As String = Last("_PL_FLOORHEATING")
        Dim db = Acad.DocumentManager.MdiActiveDocument.Database
        Using tr = db.TransactionManager.StartTransaction()
            Dim br As BlockReference = tr.GetObject(db.GetObjectId(False, New Handle(Convert.ToInt64(fh, 16)), 0), OpenMode.ForRead)
            Dim lines As List(Of List(Of String)) = CType(tr.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId)().Select(Function(id) TryCast(tr.GetObject(id, OpenMode.ForRead), Polyline)).Where(Function(l) l IsNot Nothing).Select(Function(l) Enumerable.Range(0, l.NumberOfVertices).Select(Function(k) l.GetPoint3dAt(k).ToString()).ToList()).ToList()
            Assert.Equal(3, lines.Count)
            Assert.Equal({"(75,75,0)", "(75,3925,0)", "(4925,3925,0)", "(4925,75,0)"}, lines(1).Skip(3).Take(4))
            Assert.Equal({"(225,3775,0)", "(225,225,0)"}, lines(2).Skip(lines(2).Count - 5).Take(2))
            Assert.Equal(lines(1).Last(), lines(2).First())
        End Using
        Assert.Equal(133.0, Prop(fh, "PipeLength"))
    End Sub

    ' J12 (joined and saved): the manifold's outlets joined by pipes on systems 6 and 7 to the two
    ' fields and its main ports to the heating supply and return; the collector dialog, after the
    ' project-wide calculation, lists a valve position per circuit and "Mentés" saves the list.
    <Fact>
    Public Sub FloorHeatingManifoldJoinedAndItsListSaved()
        Dim list As String() = Nothing
        OnSheet(Sub()
                    Dim m As String = Last("0")
                    Assert.Equal({6, 7, 6, 7}, Enumerable.Range(2, 4).Select(Function(i) CInt(Prop(m, "Connection_" & i & "_PROP.System"))))
                    Assert.DoesNotContain("0", Enumerable.Range(0, 6).Select(Function(i) CStr(Prop(m, "Connection_" & i & "_PROP.Connected"))))
                    saveTo = IO.Path.Combine(IO.Path.GetTempPath(), "jobs18-" & Guid.NewGuid().ToString("N") & ".csv")
                    Run(AddressOf Answer, "HCAD_EDITFLOORHEATINGMANIFOLDCOLLECTOR", m)
                    list = IO.File.ReadAllLines(saveTo)
                    saveTo = Nothing
                End Sub)
        Assert.Contains("Típuskód:;PFO-2", list)
        Assert.StartsWith("1. Kör;", list(list.Length - 2))
        Assert.Matches("^2\. Kör;.* Pa;2\.5$", list.Last())
    End Sub

    ' J30: the calculation finds the manifolds' networks without error; the schedule lists each
    ' manifold, then one row per circuit: room, length, the field's 133 m, valve position, pressure
    ' drop, flow and power. Lengths worked by hand: 133 m plus the pipes' straight runs (14.67 m
    ' and 16.37 m) less 8 bends of 128 mm radius, each 2 * 128 - pi/2 * 128 = 54.9 mm shorter.
    ' The longer circuit is the reference with its valve open (2.5), the other is throttled to the
    ' same pressure drop; the flow carries the circuit's power at 45 °C (4179.5 J/kgK, 990.25
    ' kg/m³) and 10 K. The wall-heating manifold lists the wet circuit (registers of 22 and 23 m)
    ' and the dry panel (9.6 m). The dry group's loss worked by hand: 60.75 W at the project's
    ' 45/35 °C is 0.0014652 l/s, 5.2338 kg/h; the register curve at 40 °C gives 13.3274 Pa/m over
    ' 9.6 m, 127.94 Pa, plus 1.2 * rho * v² / 2 at 0.034068 m/s in the 7.4 mm register tube,
    ' 0.69 Pa, plus the Ø16 hose's 0.002 Pa: 128.64 Pa. The heating material list then holds the
    ' floor and wall pipes, rails, Euroconus and couplings by their catalogue codes, though the
    ' cold-water list ran first: that one, in bars, lists the press coupling of 6460 mm of ML 16
    ' and none of the heating items. The heating list in bars gives the 40 m of ML 16 feeds as 8 bars of 5 m.
    <Fact>
    Public Sub FloorHeatingCalculatedAndScheduledPerCircuit()
        Dim drops As Double() = Nothing
        Dim water As String = Nothing
        Dim bars As String = Nothing
        OnSheet(Sub()
                    pipe = {"0", "16"}
                    Run(AddressOf Answer, "HCAD_PIPE", "3", "20000,-60000", "26460,-60000")
                    Shown.Clear()
                    Run(Steps.InBars(AddressOf Answer), "HCAD_MATERIALC")
                    water = Shown.Last()
                    Shown.Clear()
                    Run(AddressOf Answer, "HCAD_CALCFLOORHEATING", "HCAD_FLOORHEATINGDATASCHEDULE", "HCAD_MATERIALHEATING")
                    drops = {Prop(dryGroup, "HPressureDrop"), Prop(wetGroup, "Circuits_0_PROP.HPressureDrop")}
                    Run(Steps.InBars(AddressOf Answer), "HCAD_MATERIALHEATING")
                    bars = Shown.Last()
                    Shown.RemoveRange(Shown.Count - 2, 2)
                End Sub)
        Assert.Equal("Talált: 2 hálózat. Ellenőrizve: 2." & vbLf & " Nem találtam hibát.", Shown(0))
        Dim manifolds As String() = Shown(1).Split({vbLf & vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Dim wall As String() = manifolds.Single(Function(m) Not m.Contains(";101;")).Split(ChrW(10))
        Assert.Equal({"1;102;45", "2;102;9.6"}, wall.Skip(1).Where(Function(r) r <> "").Select(Function(r) r.Split(";"c)).Select(Function(r) String.Join(";", r(1), r(3), r(7))))
        Assert.Equal(128.64, Math.Round(drops(0), 2))
        Assert.True(drops(1) > 0 AndAlso drops(1) < Double.MaxValue, drops(1).ToString())
        Dim list As String = Shown.Last()
        Assert.DoesNotContain("Adatbázis hiba", list)
        Assert.All({"ML-16-FH-TEK;Ötrétegű PE-Xc/Al/PE cső;", "WH-16-TEK;Falfűtés cső;", "WH-10-TEK;Falfűtés cső;", vbLf & "WH-SIN;", vbLf & "EK-16;", vbLf & "WH-KS-16x10;"}, Sub(r) Assert.Contains(r, list))
        Assert.Contains(vbLf & "ML-K-16;", water)
        Assert.All({"EK-16", "WH-"}, Sub(r) Assert.DoesNotContain(r, water))
        Assert.Contains(vbLf & "ML-16-5M;Ötrétegű PE-Xc/Al/PE cső;ML-16-5M;16;;;5 (Szál);40;8" & vbLf, bars)
        Dim rows As String() = manifolds.Single(Function(m) m.Contains(";101;")).Split(ChrW(10))
        Assert.StartsWith("PFO-2;", rows(0))
        Dim c As List(Of String()) = rows.Skip(1).Where(Function(r) r <> "").Select(Function(r) r.Split(";"c)).ToList()
        Assert.Equal({"1;101;147.23;133", "2;102;148.93;133"}, c.Select(Function(r) String.Join(";", r(1), r(3), r(6), r(7))))
        Assert.True(CDbl(c(0)(8)) < 2.5 AndAlso c(1)(8) = "2.5")
        Assert.Equal(c(0)(9), c(1)(9))
        Assert.All(c, Sub(r) Assert.Equal(Math.Round(CDbl(r(11)) * 1000 / (4179.5 * 10 * 990.25), 4), CDbl(r(10))))
    End Sub
End Class
