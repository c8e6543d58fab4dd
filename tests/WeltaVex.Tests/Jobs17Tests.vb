Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application

' J7-J10 and J14: user structures and openings, rooms and their heat demand, room import, surface labels.
Public Class Jobs17Tests

    Private Shared Sub DoubleClick(c As Control)
        GetType(Control).GetMethod("OnMouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0)})
    End Sub

    Private Shared Sub Pick(c As ComboBox, text As String)
        c.SelectedIndex = c.FindStringExact(text)
    End Sub

    Private Shared Sub AddPart(s As StructureUserControl, main As String, group As String, part As String)
        Pick(s.LaminatedMainGroupComboBox, main)
        Pick(s.LaminatedGroupComboBox, group)
        s.PartListView.SelectedItems.Clear()
        s.PartListView.FindItemWithText(part).Selected = True
        DoubleClick(s.PartListView)
    End Sub

    ''' <summary>Host.Run, also answering a dialog that a dialog opens (the host's timer does not tick inside its own tick).</summary>
    Private Shared Function Run(dialog As Action(Of Form), ParamArray lines As String()) As String
        ' A dialog closed and not yet shown again (the wall dialog comes back for every wall) waits.
        Dim answer As Action(Of Form) = Sub(f)
                                            If Not f.Visible Then f.Tag = Nothing : Return
                                            AddHandler f.FormClosed, Sub() f.Tag = Nothing
                                            dialog(f)
                                        End Sub
        Dim idle As EventHandler = Sub()
                                       For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                           If f.Modal AndAlso f.Tag IsNot "answered" Then f.Tag = "answered" : answer(f)
                                       Next
                                   End Sub
        AddHandler Application.Idle, idle
        Try
            Return Host.Run(answer, lines)
        Finally
            RemoveHandler Application.Idle, idle
        End Try
    End Function

    Private Shared Function Run(ParamArray lines As String()) As String
        Return Host.Run(lines)
    End Function

    ''' <summary>A value of the newest room's Xrecords, or its stamp's text and layer.</summary>
    Private Shared Function Room(name As String) As String
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Acad.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim br As BlockReference = Nothing
            For Each id As ObjectId In CType(tr.GetObject(db.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord)
                Dim e = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                If e IsNot Nothing AndAlso Not id.IsErased AndAlso e.Layer = "_PL_ROOM" Then br = e
            Next
            If name = "Stamp" Then
                For Each id As ObjectId In CType(tr.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                    Dim m = TryCast(tr.GetObject(id, OpenMode.ForRead), MText)
                    If m IsNot Nothing Then Return m.Layer & ": " & m.Contents
                Next
            End If
            If name = "Handle" Then Return br.Handle.ToString()
            Dim dict As DBDictionary = tr.GetObject(br.ExtensionDictionary, OpenMode.ForRead)
            Return Convert.ToString(CType(tr.GetObject(dict.GetAt("_PROP." & name), OpenMode.ForRead), Xrecord).Data.Cast(Of TypedValue)().First().Value, Globalization.CultureInfo.InvariantCulture)
        End Using
    End Function

    ''' <summary>
    ''' HCAD_ROOM: room 101 with four outer walls of the stored wall structure, a window on the
    ''' first, facing south-west; the outline 5000 x 4000 drawn wall by wall.
    ''' </summary>
    Private Shared Function DrawRoom(Optional room As Action(Of RoomForm) = Nothing, Optional order As Integer() = Nothing, Optional points As String() = Nothing) As String
        Dim walls As New Queue(Of Integer)(If(order, {0, 1, 2, 3}))
        Return Run(Sub(f)
                       If TypeOf f Is RoomForm Then
                           Dim r As RoomForm = CType(f, RoomForm)
                           r.NameTextBox.Text = "Nappali" : r.NumberTextBox.Text = "101" : r.OuterTemperatureTextBox.Text = "-15"
                           Pick(r.TypeComboBox, "Nappali")
                           ' The form starts from the last room's values: these are set as this room needs them.
                           r.TemperatureTextBox.Text = "20" : r.FloorTemperatureCheckBox.Checked = True : r.RoofTemperatureCheckBox.Checked = True
                           Pick(r.FiltrationComboBox, "Légcsere óránként") : r.FiltrationValueTextBox.Text = "0.5"
                           Pick(r.FloorComboBox, "Talajon fekvő padló 12 cm EPS")
                           Pick(r.RoofComboBox, "Padlásfödém 25 cm kőzetgyapot")
                           r.TabControl.SelectedTab = r.WallsTabPage
                           r.WallAddButton.PerformClick()
                           Pick(r.LaminatedComboBox, "Külső fal 38 N+F + 10 cm EPS")
                           Pick(r.SitingComboBox, "DNy")
                           r.OpeningAddButton.PerformClick()
                           Pick(r.OpeningComboBox, "Ablak 120x150")
                           For i As Integer = 1 To 3 : r.WallAddButton.PerformClick() : Next
                           If room IsNot Nothing Then room(r)
                           r.OkButton.PerformClick()
                           If r.DialogResult <> DialogResult.OK Then r.CancelBtn.PerformClick()
                       ElseIf TypeOf f Is DrawWallForm Then
                           Dim d As DrawWallForm = CType(f, DrawWallForm)
                           Dim w As Integer = If(walls.Count > 0, walls.Dequeue(), -2)
                           If w >= 0 Then d.WallListView.Items(w).Selected = True : d.DrawButton.PerformClick()
                           If w = -2 Then d.CancelBtn.PerformClick()
                       Else
                           f.DialogResult = DialogResult.Cancel
                       End If
                   End Sub, {"HCAD_ROOM"}.Concat(If(points, {"0,0", "5000,0", "5000,0", "5000,4000", "5000,4000", "0,4000", "0,4000", "0,0", "2500,2000"})).ToArray())
    End Function

    ' J7: a wall structure of three layers (one by its thickness, one with a λ typed in) and a
    ' window, kept in the user tables that QUIT writes and the next start reads.
    <Fact>
    Public Sub J7StructureAndOpeningAreKeptForTheNextStart()
        ' The user tables outlive the session: a name of its own.
        Dim name As String = "Teszt fal " & Guid.NewGuid().ToString("N")
        Dim u As String = Nothing
        Run(Sub(f)
                If TypeOf f Is LaminatedForm Then
                    Dim s As StructureUserControl = CType(f, LaminatedForm).StructureUserControl
                    s.NameComboBox.Text = name
                    Pick(s.TypeComboBox, "Külső fal")
                    AddPart(s, "Vakolatok és lapok", "Vakolatok", "Mészcement vakolat")
                    AddPart(s, "Falazóelemek", "Kerámia falazóblokkok", "Üreges kerámia falazóblokk (vastagság szerint)")
                    AddPart(s, "Vakolatok és lapok", "Vakolatok", "Egyéb réteg")
                    u = s.UTextBox.Text
                    s.StoreButton.PerformClick()
                    CType(f, LaminatedForm).CloseButton.PerformClick()
                ElseIf TypeOf f Is ThermalFactInput Then
                    CType(f, ThermalFactInput).TextBox1.Text = "0.5"
                    CType(f, ThermalFactInput).OKButton.PerformClick()
                ElseIf TypeOf f Is NewThickness Then
                    CType(f, NewThickness).TextBox1.Text = "300"
                    CType(f, NewThickness).OKButton.PerformClick()
                ElseIf TypeOf f Is OpeningForm Then
                    Dim o As OpeningForm = CType(f, OpeningForm)
                    o.AddButton.PerformClick()
                    o.NameTextBox.Text = "Teszt ablak" : o.WidthTextBox.Text = "1200" : o.HeightTextBox.Text = "1500" : o.UTextBox.Text = "1.1"
                    Pick(o.OpeningTypeComboBox, "Ablak")
                    o.OKButton.PerformClick()
                Else
                    f.DialogResult = DialogResult.Cancel
                End If
            End Sub, "HCAD_LAMINATED", "HCAD_OPENING")
        ' 1 / (1/24 + 1/8 + 0.015/0.87 + 0.3/(0.540541 * 0.3) + 0.3/0.5)
        Assert.Equal("0.3797", u)
        ' What QUIT writes (FinalizeDocumentManager), then a new start's catalogue load.
        Database.DatabaseManager.Instance.SerializeUserTables()
        Database.DatabaseManager.Close()
        Run("HCAD_LOADDB")
        Dim rows = Function(t As String, f As String) As List(Of String)
                       Dim tb As Database.Table = Database.DatabaseManager.Instance.UserTable(t)
                       Dim l As New List(Of String)
                       tb.First()
                       Do Until tb.Eof
                           l.Add(Convert.ToString(tb.Fields.FieldByName(f).Value, Globalization.CultureInfo.InvariantCulture))
                           tb.Next()
                       Loop
                       Return l
                   End Function
        Assert.Contains(name, rows("laminatedstructures", "name"))
        Assert.Contains("0.3797", rows("laminatedstructures", "u"))
        Assert.Contains("0.5", rows("laminatedstructuresdetails", "thermalfact"))
        Assert.Contains("Teszt ablak", rows("openings", "name"))
    End Sub

    ' J7: a new opening's empty name keeps the focus when the width box is clicked; named, the
    ' focus moves on, and the opening is stored with OK.
    <Fact>
    Public Sub J7EmptyOpeningNameIsRefusedAndTheFormGoesOn()
        Dim focus As New List(Of String)
        Run(Sub(f)
                Dim o As OpeningForm = CType(f, OpeningForm)
                o.AddButton.PerformClick()
                o.NameTextBox.Focus()
                o.WidthTextBox.Focus()
                focus.Add(o.ActiveControl.Name)
                o.NameTextBox.Text = "Bejárati ajtó"
                o.WidthTextBox.Focus()
                focus.Add(o.ActiveControl.Name)
                o.WidthTextBox.Text = "1000" : o.HeightTextBox.Text = "2100" : o.UTextBox.Text = "1.4"
                Pick(o.OpeningTypeComboBox, "Ajtó")
                o.OKButton.PerformClick()
            End Sub, "HCAD_OPENING")
        Assert.Equal({"NameTextBox", "WidthTextBox"}, focus)
        Dim t As Database.Table = Database.DatabaseManager.Instance.UserTable("openings")
        t.Last()
        Assert.Equal("Bejárati ajtó", t.Fields.FieldByName("name").Value)
    End Sub

    ' J8: the room block and its stamp on _PL_ROOM, 20 m², and its heat demand: floor 0.2964 and
    ' ceiling 0.1373 W/m²K x 20 m² x 35 K; walls 0.25 x (48.6 - 1.8) m² x 35 K; the window
    ' 1.1 x 1.8 x 35 plus its edge 5.4 m x 0.15 x 35, less the south-west sun 25 x 1.8; air change
    ' 0.5/h x 54 m³ x 1.2 x 35 / 3.6.
    <Fact>
    Public Sub J8RoomIsDrawnWithItsStampAreaAndHeatDemand()
        Dim text As String = DrawRoom()
        Assert.Equal("20", Room("Area"))
        Assert.Equal("1081", Room("HeatingPower"))
        Assert.Equal("4", Room("Walls._CNT"))
        Assert.StartsWith("_PL_ROOM: 101 Nappali" & vbCrLf & "Hőszükséglet: 1081W", Room("Stamp"))
    End Sub

    ' J8 with the window's Darab typed as 2: both stored and counted, J8's demand plus a second
    ' window (1.1 x 1.8 x 35 + 5.4 x 0.15 x 35 - 25 x 1.8) less its wall (0.25 x 1.8 x 35): 1118 W.
    <Fact>
    Public Sub J8RoomStoresItsWindowCount()
        DrawRoom(Sub(r)
                     r.WallListView.Items(0).Selected = True
                     r.OpeningListView.Items(0).Selected = True
                     r.PieceTextBox.Text = "2"
                 End Sub)
        Assert.Equal("2", Room("Walls_0_PROP.Openings_0_PROP.Piece"))
        Assert.Equal("1118", Room("HeatingPower"))
    End Sub

    ' J9: 22 °C instead of 20: every loss grows by 37/35, the sun gain stays.
    <Fact>
    Public Sub J9EditedTemperatureChangesHeatDemandAndStamp()
        DrawRoom()
        Run(Sub(f)
                Dim r As RoomForm = CType(f, RoomForm)
                r.TemperatureTextBox.Text = "22"
                r.OkButton.PerformClick()
                If r.DialogResult <> DialogResult.OK Then r.CancelBtn.PerformClick()
            End Sub, "HCAD_EDITROOM", Room("Handle"))
        Assert.Equal("1145", Room("HeatingPower"))
        Assert.Contains("Hőszükséglet: 1145W", Room("Stamp"))
        Assert.Contains("Hőmérséklet: 22°C", Room("Stamp"))
    End Sub
    ' The heat-demand rules a room rests on, in a second room: an inner wall (2.2 W/m²K, 10.8 m²)
    ' to an unheated neighbour at 16 °C, a floor over a space at 16 °C, fresh air of 30 m³/h for
    ' each of 2 persons: 23.71 + 96.11 + 315 + 69.3 + 28.35 - 45 + 95.04 + 700.
    <Fact>
    Public Sub HeatDemandCountsInnerWallsFloorTemperatureAndFreshAirPerPerson()
        DrawRoom(Sub(r)
                     Pick(r.LaminatedComboBox, "Belső válaszfal 10 cm")
                     r.FloorTemperatureCheckBox.Checked = False
                     Pick(r.FiltrationComboBox, "Friss levegő személyenként")
                     r.FiltrationPersonTextBox.Text = "2"
                 End Sub)
        Assert.Equal("1283", Room("HeatingPower"))
    End Sub

    ' A wall that meets the outline without closing it is reported; the wall dialog comes back.
    <Fact>
    Public Sub AnOutlineThatDoesNotCloseIsReported()
        Dim text As String = DrawRoom(Nothing, {0, 1}, {"0,0", "5000,0", "0,4000", "5000,0"})
        Assert.Contains("** A szerkesztett vonallánc (fal) nem záródik! **", text)
    End Sub

    ' J14: the room's surface label at the typed text height on _PL_LABEL_SURFACE.
    <Fact>
    Public Sub J14RoomLabelAtTheGivenHeight()
        DrawRoom()
        Dim text As String = Run("HCAD_HCROOMLABEL", Room("Handle"), "150", "6000,2000", "LIST")
        Dim label As String = text.Substring(text.LastIndexOf("MText"))
        Assert.Contains("layer _PL_LABEL_SURFACE", label)
        Assert.Contains("TextHeight: 150", label)
        Assert.Contains("Terület: 20.00m²", label)
    End Sub

    ''' <summary>A project made in the palette ("Új..." and the wizard), as HCAD_ROOMREAD needs one.</summary>
    Private Shared Sub NewProject()
        If ProjectMan.ProjectManager.Instance.Project IsNot Nothing Then Return
        Steps.NewProject("Jobs17", 0, "Földszint")
    End Sub

    ''' <summary>
    ''' HCAD_ROOMREAD: the file opened through the form's file dialog, then the row's button clicked
    ''' (contour: the answer to "Kívánja megadni a helyiség kontúrját?"); the lines answer the drawing.
    ''' </summary>
    Private Shared Sub ReadRooms(file As String, row As Integer, contour As Boolean, shown As List(Of String), ParamArray lines As String())
        Run(Sub(f)
                If TypeOf f Is ReadRoom Then
                    Dim rr As ReadRoom = CType(f, ReadRoom)
                    rr.BeginInvoke(Sub()
                                       rr.Button1.PerformClick()
                                       For Each r As DataGridViewRow In rr.DataGridView1.Rows
                                           shown.Add(String.Join(";", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) Convert.ToString(c.Value))))
                                       Next
                                       GetType(DataGridView).GetMethod("OnCellContentClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(rr.DataGridView1, {New DataGridViewCellEventArgs(10, row)})
                                       rr.DialogResult = DialogResult.Cancel
                                   End Sub)
                ElseIf TypeOf f Is RoomDataCorrect Then
                    Dim c As RoomDataCorrect = CType(f, RoomDataCorrect)
                    shown.Add(c.NumberTextBox.Text & "|" & c.NameTextBox.Text & "|" & c.TypeComboBox.Text & "|" & c.WWTypeLabel.Text)
                    c.FloorTemperatureTextBox.Text = "16"
                    c.OKButton.PerformClick()
                ElseIf f.GetType().Name = "MessageBoxForm" Then
                    shown.Add(Convert.ToString(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                    f.DialogResult = If(contour, DialogResult.Yes, DialogResult.No)
                Else
                    Steps.ChooseFile(f, file)
                    f.Tag = Nothing
                End If
            End Sub, {"HCAD_ROOMREAD"}.Concat(lines).ToArray())
    End Sub

    ' J10: two rooms of a WinWatt32 file in the grid; one placed with its outline, one with the
    ' file's area (RoomDataCorrect filled from the row); "Frissít" takes the file's new values.
    <Fact>
    Public Sub J10RoomsReadFromAWinWatt32FileArePlacedAndUpdated()
        NewProject()
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "jobs17-" & Guid.NewGuid().ToString("N") & ".xml")
        Dim ww As Func(Of String, String, String, String, String) = Function(name, id, area, power) "<WinWatt32Room><ItemHeader><ItemName>" & name & "</ItemName><ItemPath>Földszint</ItemPath><ID>" & id & "</ID></ItemHeader><Area>" & area & "</Area><Height>2.75</Height><Function>Nappali</Function>" &
            "<Heating calc=""yes""><Temp>21</Temp><OutsideTemp>-13</OutsideTemp><Filtration><AirChangeFact>0.6</AirChangeFact></Filtration><Power>" & power & "</Power></Heating><Cooling calc=""yes""><Temp>25</Temp><Loads><Value>800</Value><Value>1200</Value></Loads></Cooling></WinWatt32Room>"
        IO.File.WriteAllText(file, "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf & "<Rooms>" & ww("101 Nappali", "R1", "19.5", "1500") & ww("102.Háló", "R2", "12.5", "900") & "</Rooms>")
        Dim shown As New List(Of String)
        ReadRooms(file, 2, False, shown, "8000,2000")
        Assert.Contains("101 Nappali;19.5;2.75;Nappali;1500;21;1200;25;0.6;-13;Lehelyez", shown)
        Assert.Contains("102|Háló|Nappali|WinWatt típus: Nappali", shown)
        Assert.Equal({"12.5", "102", "Háló", "1", "16", "900"}, {"Area", "RoomNumber", "RoomName", "RoomType", "FloorTemperature", "HeatingPower"}.Select(AddressOf Room))
        ReadRooms(file, 1, True, shown, "0,0", "5000,0", "5000,4000", "0,4000", "0,0", "2500,2000")
        Assert.Equal({"20", "19.5", "101", "4"}, {"Area", "WWArea", "RoomNumber", "WEdges._CNT"}.Select(AddressOf Room))
        IO.File.WriteAllText(file, IO.File.ReadAllText(file).Replace("1500", "1800"))
        shown.Clear()
        ReadRooms(file, 1, True, shown)
        Assert.Contains("101 Nappali;19.5;2.75;Nappali;1800;21;1200;25;0.6;-13;Frissít", shown)
        Assert.Contains("A módosítás megtörtént", shown)
        Assert.Equal("1800", Room("HeatingPower"))
        Assert.Contains("Hőszükséglet: 1800W", Room("Stamp"))
    End Sub
    ' J14: the wet group's label at the typed text height on _PL_LABEL_SURFACE: wall heating of 2
    ' circuits (22 m and 23 m at 75 mm) on a wet wall field of the 20 °C room, 40/35 °C: each
    ' metre gives 0.075 m² x 4.2887 x 17.38^1.0805 (the log mean difference) = 7.035 W.
    <Fact>
    Public Sub J14WetGroupLabelAtTheGivenHeight()
        DrawRoom()
        Dim fields As Integer = 0
        Dim answer As Action(Of Form) = Sub(f)
                                            If TypeOf f Is WallHeatingFieldsDrawing Then
                                                Dim d As WallHeatingFieldsDrawing = CType(f, WallHeatingFieldsDrawing)
                                                fields += 1
                                                If fields = 1 Then d.WetDry = 0 : d.Type = 0 : d.Pos_Bottom = 300 : d.Pos_Top = 2000
                                                d.DialogResult = If(fields = 1, DialogResult.Yes, DialogResult.OK)
                                            ElseIf TypeOf f Is WallHeatingForm Then
                                                Dim w As WallHeatingForm = CType(f, WallHeatingForm)
                                                w.CheckBox_Heating.Checked = True : w.TextBox_Heating_Supply.Text = "40" : w.TextBox_Heating_Return.Text = "35" : w.TextBox_Circ.Text = "2"
                                                f.DialogResult = DialogResult.OK
                                            End If
                                        End Sub
        Run(answer, "HCAD_DRAWFIELD", Room("Handle"), "0,1000", "0,3000")
        Dim text As String = Run("LIST")
        Run(answer, "HCAD_WALLHEATING", text.Substring(text.LastIndexOf("Line  handle ") + 13).Split(" "c)(0), "300", "0,1500", "0", "300", "0,2500", "0")
        text = Run("LIST")
        text = Run("HCAD_HCWETLABEL", text.Substring(text.LastIndexOf("BlockReference  handle ") + 23).Split(" "c)(0), "150", "6000,2000", "LIST")
        Dim label As String = text.Substring(text.LastIndexOf("MText"))
        Assert.Contains("layer _PL_LABEL_SURFACE", label)
        Assert.Contains("TextHeight: 150", label)
        Assert.Contains("Fűtési teljesítmény: 316.58W", label)
        Assert.Contains("Csőosztás: 75/75mm", label)
        Assert.Contains("Terület: 3.38m²", label)
    End Sub
End Class
