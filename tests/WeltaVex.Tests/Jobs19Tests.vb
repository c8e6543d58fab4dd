Imports System.Windows.Forms

' J15, J18, J19: pipes with their elbows, a fitting cut into a pipe and one placed free,
' equipment with its post-draw dialog. Each job draws far from the other tests' objects.
Public Class Jobs19Tests

    ''' <summary>The system Ok chooses, the type and elevation Fill gives.</summary>
    Private Shared Sys As String = "Hidegvíz", TypeId As String, Elevation As String

    ''' <summary>
    ''' Clicks OK on the job's dialogs, filling the public connection's pressure; the system Sys (cold
    ''' water) where the form offers it (a fitting placed on a pipe of another system changes the saved choice).
    ''' </summary>
    Private Shared Sub Ok(f As Form)
        If TypeOf f Is WeltaVex.PublicConnectionPDForm Then CType(f, WeltaVex.PublicConnectionPDForm).PressureTextBox.Text = "4"
        If f.GetType() Is GetType(WeltaVex.PipeForm) Then CType(f, WeltaVex.PipeForm).DiameterComboBox.SelectedIndex = CType(f, WeltaVex.PipeForm).DiameterComboBox.FindStringExact("20")
        For Each c As ComboBox In f.Controls.Find("SystemComboBox", True).OfType(Of ComboBox)().Where(Function(x) x.FindStringExact(Sys) >= 0)
            c.SelectedIndex = c.FindStringExact(Sys)
        Next
        Dim ok As Button = f.Controls.Find("OKBtn", True).OfType(Of Button)().FirstOrDefault()
        If ok IsNot Nothing Then ok.PerformClick() Else f.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>Host.Run, also answering a dialog that a dialog opens (the host's timer does not tick inside its own tick).</summary>
    Private Shared Function RunNested(dialog As Action(Of Form), ParamArray lines As String()) As String
        Dim idle As EventHandler = Sub()
                                       For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                           If f.Modal AndAlso f.Tag IsNot "answered" Then f.Tag = "answered" : dialog(f)
                                       Next
                                   End Sub
        AddHandler Application.Idle, idle
        Try
            Return Run(dialog, lines)
        Finally
            RemoveHandler Application.Idle, idle
        End Try
    End Function

    ''' <summary>A control and all the controls in it.</summary>
    Private Shared Function All(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(AddressOf All).Concat({c})
    End Function

    ''' <summary>A project made in the palette ("Új..." and the wizard), as soil pipes and radiators need one.</summary>
    Private Shared Sub NewProject()
        If WeltaVex.ProjectMan.ProjectManager.Instance.Project IsNot Nothing Then Return
        Steps.NewProject("Jobs19", 0, "Földszint")
    End Sub

    ''' <summary>The LIST entries (type, handle, layer, geometry, Xrecords) of the drawing.</summary>
    Private Shared Function Entities() As List(Of String)
        Return Text.RegularExpressions.Regex.Split(Run("LIST"), "\n(?=\w+  handle )").ToList()
    End Function

    ''' <summary>The LIST entry of the object of that class at that position, and its id (the handle's value).</summary>
    Private Shared Function Find(all As List(Of String), cls As String, at As String, Optional ByRef id As String = Nothing) As String
        Dim e As String = all.Single(Function(x) x.Contains("Objects." & cls & ")") AndAlso x.Contains(": (" & at & ","))
        id = Convert.ToInt64(Text.RegularExpressions.Regex.Match(e, "handle (\w+)").Groups(1).Value, 16).ToString()
        Return e
    End Function

    ' J15: a water pipe of three runs; an elbow at each bend, its outgoing leg towards the next
    ' point, so the next run starts beyond the elbow (a turned elbow left it behind).
    <Fact>
    Public Sub J15WaterPipeRunsWithElbowsAtTheBends()
        Run(AddressOf Ok, "HCAD_PIPE", "1", "70000,-70000", "71000,-70000", "71000,-69000", "72000,-69000", "*cancel*")
        Dim mine As List(Of String) = Entities().Where(Function(e) Text.RegularExpressions.Regex.IsMatch(e, "(Position|StartPoint): \(7[012]\d{3}[.\d]*,-(69|70)\d{3}")).ToList()
        Assert.Equal(3, mine.Where(Function(e) e.StartsWith("Line") AndAlso e.Contains("layer _PL_COLD_WATER") AndAlso e.Contains("Objects.WaterPipe")).Count())
        Assert.Equal(2, mine.Where(Function(e) e.Contains("Objects.Elbow") AndAlso e.Contains("PPR-E90-20")).Count())
        Assert.Contains(mine, Function(e) e.Contains("StartPoint: (71000,-69985,") AndAlso e.Contains("EndPoint: (71000,-69015,"))
        Assert.Contains(mine, Function(e) e.Contains("StartPoint: (71015,-69000,") AndAlso e.Contains("EndPoint: (72000,-69000,"))
    End Sub

    ' J16: a plan pipe of two points; a second one started on it with another diameter asks
    ' "Csövet találtam!", and Yes takes the found pipe's type.
    <Fact>
    Public Sub J16PlanPipeStartedOnAnotherTakesItsTypeOnYes()
        Dim asked As Boolean = False, forms As Integer = 0
        Run(AddressOf Ok, "HCAD_PLANPIPE", "1", "100000,-100000", "101000,-100000", "*cancel*")
        Run(Sub(f)
                Dim yes As Button = f.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = "Yes")
                If yes IsNot Nothing Then
                    asked = True
                    yes.PerformClick()
                    Return
                End If
                forms += 1
                If forms = 1 Then CType(f, WeltaVex.PlanPipeForm).DiameterComboBox.SelectedIndex = 1
                Ok(f)
            End Sub, "HCAD_PLANPIPE", "1", "100500,-100000", "100500,-99000", "*cancel*")
        Dim all As List(Of String) = Entities()
        Assert.True(asked)
        Assert.Contains(all, Function(e) e.Contains("StartPoint: (100000,-100000,") AndAlso e.Contains("Objects.PlanPipe") AndAlso e.Contains("_PROP.Diameter: (1 20)"))
        Assert.Contains(all, Function(e) e.Contains("StartPoint: (100500,-100000,") AndAlso e.Contains("Objects.PlanPipe") AndAlso e.Contains("_PROP.Diameter: (1 20)"))
    End Sub

    ' J17: two collinear runs joined into one pipe.
    <Fact>
    Public Sub J17JoinPipesMergesCollinearRuns()
        Run(AddressOf Ok, "HCAD_PIPE", "1", "110000,-110000", "111000,-110000", "*cancel*")
        Run(AddressOf Ok, "HCAD_PIPE", "1", "111000,-110000", "112000,-110000", "*cancel*")
        Run("HCAD_JOINPIPES", "HCAD_CORRECT")
        Dim mine As List(Of String) = Entities().Where(Function(e) e.Contains(",-110000,") AndAlso e.Contains("Objects.WaterPipe")).ToList()
        Assert.Single(mine, Function(e) e.Contains("StartPoint: (110000,-110000,") AndAlso e.Contains("EndPoint: (112000,-110000,"))
        Assert.Single(mine)
    End Sub

    ' J18: a coupling placed on a pipe cuts it and joins both halves; a valve placed free.
    <Fact>
    Public Sub J18CouplingCutsThePipeAndValveStandsFree()
        Run(AddressOf Ok, "HCAD_PIPE", "1", "80000,-80000", "81000,-80000", "*cancel*")
        Run(AddressOf Ok, "HCAD_COUPLING", "1", "80500,-80000", "0", "*cancel*")
        Run(AddressOf Ok, "HCAD_VALVE", "10", "80000,-83000", "0", "*cancel*")
        Dim all As List(Of String) = Entities()
        Dim coupling As String = all.Single(Function(e) e.Contains("Position: (80500,-80000,") AndAlso e.Contains("Objects.Coupling"))
        Dim handle As String = Text.RegularExpressions.Regex.Match(coupling, "handle (\w+)").Groups(1).Value
        Dim id As String = Convert.ToInt64(handle, 16).ToString()
        Assert.Contains(all, Function(e) e.Contains("EndPoint: (80485,-80000,") AndAlso e.Contains("Connected: (1 " & id & ")"))
        Assert.Contains(all, Function(e) e.Contains("StartPoint: (80515,-80000,") AndAlso e.Contains("Connected: (1 " & id & ")"))
        Assert.Contains(all, Function(e) e.Contains("Position: (80000,-83000,") AndAlso e.Contains("Objects.Valve") AndAlso e.Contains("layer _PL_COLD_WATER"))
    End Sub

    ''' <summary>OK on an equipment's dialog with the first fitting of the first kind listed on its first connection.</summary>
    Private Shared Sub WithFitting(f As Form)
        Dim cu As WeltaVex.EquipmentConnUserControl = All(f).OfType(Of WeltaVex.EquipmentConnUserControl)().First()
        cu.ConnectedCheckBox.Checked = True
        cu.KindComboBox.SelectedIndex = 0 : cu.FamilyComboBox.SelectedIndex = 0 : cu.TypeIdComboBox.SelectedIndex = 0 : cu.DirectionComboBox.SelectedIndex = 0
        Ok(f)
    End Sub

    ' J19: a public connection with its pressure, a sanitary fixture with the wall piece listed on its
    ' first connection, a pump, the manifolds and a roof drain.
    <Fact>
    Public Sub J19EquipmentPlacedWithTheirConnections()
        Run(AddressOf Ok, "HCAD_PUBLICCONNECTION", "16", "90000,-90000", "0", "*cancel*")
        Run(AddressOf WithFitting, "HCAD_EQUIPMENT", "11", "93000,-90000", "0", "*cancel*")
        Run(AddressOf Ok, "HCAD_PUMP", "17", "96000,-90000", "0", "*cancel*")
        Run(AddressOf Ok, "HCAD_SANITARYMANIFOLD", "13", "99000,-90000", "0", "*cancel*")
        Run(AddressOf Ok, "HCAD_CENTRALHEATINGMANIFOLD", "13", "102000,-90000", "0", "*cancel*", "HCAD_FLOORHEATINGMANIFOLD", "13", "105000,-90000", "0", "*cancel*")
        Run(AddressOf Ok, "HCAD_ROOFDRAINPC", "15", "108000,-90000", "0", "*cancel*")
        Dim all As List(Of String) = Entities()
        Assert.Contains(all, Function(e) e.Contains("Position: (90000,-90000,") AndAlso e.Contains("Objects.PublicConnection") AndAlso e.Contains("_PROP.Pressure: (40 4)"))
        Dim eq As String = Nothing
        Assert.Contains("Connection._CNT: (90 2)", Find(all, "Equipment", "93000,-90000", eq))
        Assert.Contains("Connection_1_PROP.Connected: (1 " & eq & ")", Find(all, "WallPiece", "93000,-90000"))
        Assert.Contains(all, Function(e) e.Contains("Position: (96000,-90000,") AndAlso e.Contains("Objects.Pump"))
        Assert.Contains(all, Function(e) e.Contains("Position: (99000,-90000,") AndAlso e.Contains("Objects.SanitaryManifold") AndAlso e.Contains("Connection._CNT: (90 5)"))
        Assert.Contains("Connection._CNT: (90 8)", Find(all, "CentralHeatingManifold", "102000,-90000"))
        Assert.Contains("Connection._CNT: (90 6)", Find(all, "FloorHeatingManifold", "105000,-90000"))
        Assert.Contains("Connection._CNT: (90 2)", Find(all, "RoofDrainPC", "108000,-90000"))
    End Sub

    ' J15: a soil pipe (SoilPipeForm, in a project) keeps its gradient; the family's tee, which the
    ' jig looks for at the run's end, is a row of the tee table.
    <Fact>
    Public Sub J15SoilPipeKeepsItsGradient()
        NewProject()
        Run(Sub(f)
                If TypeOf f Is WeltaVex.SoilPipeForm Then CType(f, WeltaVex.SoilPipeForm).GradientTextBox.Text = "2"
                Ok(f)
            End Sub, "HCAD_PIPE", "5", "130000,-130000", "132000,-130000", "*cancel*")
        Dim pipe As String = Find(Entities(), "SoilPipe", "130000,-130000")
        Assert.Contains("layer _PL_SOIL", pipe)
        Assert.Contains("EndPoint: (132000,-130000,", pipe)
        Assert.Contains("_PROP.gradient: (40 2)", pipe)
    End Sub

    ' A family id the catalogue does not hold: HCAD_PIPE opens no dialog and draws nothing.
    <Fact>
    Public Sub PipeOfAnUnknownFamilyIsRefused()
        Dim before As Integer = Entities().Count, shown As Boolean = False
        Run(Sub(f)
                shown = True
                Ok(f)
            End Sub, "HCAD_PIPE", "99")
        Assert.False(shown)
        Assert.Equal(before, Entities().Count)
    End Sub

    ' J18: balancing and pressure valves (StrangValveForm, CPRESS of family 14) and a wall piece the
    ' code draws, each placed free on its own.
    <Fact>
    Public Sub J18FittingsPlacedFree()
        Run(AddressOf Ok, "HCAD_STRANG", "14", "140000,-140000", "0", "*cancel*", "HCAD_CPRESS", "141000,-140000", "0", "*cancel*")
        Run(AddressOf Ok, "HCAD_WALLPIECE", "1", "142000,-140000", "0", "*cancel*")
        Dim all As List(Of String) = Entities()
        Assert.Contains("TypeId: (1 SV-", Find(all, "StrangValve", "140000,-140000"))
        Assert.Contains("TypeId: (1 CP-", Find(all, "CPress", "141000,-140000"))
        Assert.Contains("layer _PL_COLD_WATER", Find(all, "WallPiece", "142000,-140000"))
    End Sub

    ' The connection rules: a tee put on a pipe cuts it, both halves join its run ends and its
    ' branch stays free; an elbow put on the pipe's free end snaps to it with one end and keeps
    ' the other free.
    <Fact>
    Public Sub FittingsCutAPipeOrSnapToItsEndLeavingTheOtherEndsFree()
        Run(AddressOf Ok, "HCAD_PIPE", "1", "150000,-150000", "151000,-150000", "*cancel*")
        Run(AddressOf Ok, "HCAD_TEE", "1", "150500,-150000", "0", "*cancel*")
        Run(Sub(f)
                Dim t As ComboBox = f.Controls.Find("TypeIdComboBox", True).OfType(Of ComboBox)().FirstOrDefault()
                If t IsNot Nothing Then t.SelectedIndex = t.FindStringExact("Könyök 90° 20")
                Ok(f)
            End Sub, "HCAD_ELBOW", "1", "151000,-150000", "0", "0", "*cancel*")
        Dim all As List(Of String) = Entities(), tee As String = Nothing, half As String = Nothing, elbow As String = Nothing
        Dim t0 As String = Find(all, "Tee", "150500,-150000", tee)
        Find(all, "WaterPipe", "150515,-150000", half)
        Dim e As String = Find(all, "Elbow", "151015,-150000", elbow)
        Assert.Contains("Connected: (1 " & tee & ")", Find(all, "WaterPipe", "150000,-150000"))
        Assert.Contains("Connected: (1 " & tee & ")", Find(all, "WaterPipe", "150515,-150000"))
        Assert.Contains("Connection_1_PROP.Connected: (1 0)", t0)
        Assert.Contains("Connection_1_PROP.Connected: (1 " & half & ")", e)
        Assert.Contains("Connection_0_PROP.Connected: (1 0)", e)
    End Sub

    ''' <summary>
    ''' Room 101 with one wall type, a radiator with both valves (of PP-R 20), the sheet FSZ; the
    ''' type and elevation where given; OK on the rest.
    ''' </summary>
    Private Shared Sub Fill(f As Form)
        If TypeOf f Is WeltaVex.RoomForm Then
            Steps.FillRoom(f, "101", "Nappali", "20")
            f.DialogResult = DialogResult.OK
            Return
        ElseIf TypeOf f Is WeltaVex.DrawWallForm Then
            Steps.FillWall(f)
            f.DialogResult = DialogResult.OK
            Return
        ElseIf TypeOf f Is WeltaVex.RadiatorForm Then
            Dim uc As WeltaVex.RadiatorUserControl = CType(f, WeltaVex.RadiatorForm).UC
            uc.ConnectTypeComboBox.SelectedIndex = 0
            uc.Valve1Button.PerformClick()
            uc.Valve2Button.PerformClick()
        ElseIf TypeOf f Is WeltaVex.RadiatorValveForm Then
            Dim v As WeltaVex.RadiatorValveForm = f
            v.TypeIdComboBox.SelectedIndex = Math.Max(0, v.TypeIdComboBox.Items.Cast(Of WeltaVex.ComboItem)().ToList().FindIndex(Function(i) CStr(i.Id).EndsWith("-PPR20")))
        ElseIf TypeOf f Is WeltaVex.NewSheetForm Then
            CType(f, WeltaVex.NewSheetForm).NameTextBox.Text = "FSZ"
        ElseIf TypeId IsNot Nothing Then
            WeltaVex.FormSupport.SetComboValue(f.Controls.Find("TypeIdComboBox", True).OfType(Of ComboBox)().First(), TypeId)
            f.Controls.Find("ElevationTextBox", True).First().Text = Elevation
        End If
        Ok(f)
    End Sub

    ' J20: a radiator in room 101 (type, connection, both valves through RadiatorValveForm), then
    ' HCAD_JOINROOMRADIATOR moves it to another room: the radiator's parent and the rooms' heater lists follow.
    <Fact>
    Public Sub J20RadiatorInARoomThenJoinedToAnother()
        NewProject()
        For Each x As Integer In {160000, 170000}
            Dim c As String() = {x & ",-160000", x + 5000 & ",-160000", x + 5000 & ",-156000", x & ",-156000"}
            RunNested(AddressOf Fill, "HCAD_ROOM", c(0), c(1), c(1), c(2), c(2), c(3), c(3), c(0), x + 2500 & ",-158000")
        Next
        Dim all As List(Of String) = Entities(), a As String = Nothing, b As String = Nothing, rad As String = Nothing
        Find(all, "Room", "160000,-160000", a)
        Find(all, "Room", "170000,-160000", b)
        RunNested(AddressOf Fill, "HCAD_RADIATOR", "12", Hex(CLng(a)), "161000,-159900", "0", "*cancel*")
        Assert.Contains("_PROP.Parent: (1 " & a & ")", Find(Entities(), "Radiator", "161000,-159900", rad))
        Run("HCAD_JOINROOMRADIATOR", Hex(CLng(rad)), Hex(CLng(b)))
        all = Entities()
        Dim radiator As String = Find(all, "Radiator", "161000,-159900")
        Assert.Contains("_PROP.Parent: (1 " & b & ")", radiator)
        Assert.Contains("_PROP.Valve1: (1 TSZ-", radiator)
        Assert.Contains("Heaters_0_PROP.Handle: (1 " & rad & ")", Find(all, "Room", "170000,-160000"))
        Assert.Contains("Heaters._CNT: (90 0)", Find(all, "Room", "160000,-160000"))
    End Sub

    ' J18/J23: a balancing valve SV-20 (its catalogue family 14, zeta 5) in the supply from a boiler (GK-24) to the
    ' radiator of room 101, on the sheet FSZ of the project. The heating calculation adds its loss to the 880 mm run
    ' before it: the radiator's 451 W at 55/45 °C (cp 4182.4, rho 985.73) is 0.010939 l/s, 0.079938 m/s in DN20
    ' (13.2 mm), so 5 * 985.73/2 * 0.079938² = 15.747 Pa beside the run's own 8.362 Pa (13.160 Pa per 1385 mm).
    <Fact>
    Public Sub J18StrangValveKeepsItsFamilyAndZetaForTheHeatingCalculation()
        NewProject()
        Dim start As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Steps.OpenNewSheet(AddressOf Fill)
        Try
            RunNested(AddressOf Fill, "HCAD_ROOM", "0,0", "5000,0", "5000,0", "5000,4000", "5000,4000", "0,4000", "0,4000", "0,0", "2500,2000")
            Dim room As String = Nothing
            Find(Entities(), "Room", "0,0", room)
            RunNested(AddressOf Fill, "HCAD_RADIATOR", "12", Hex(CLng(room)), "1000,200", "0", "*cancel*")
            TypeId = "GK-24" : Elevation = "1400"
            Run(AddressOf Fill, "HCAD_FURNACE", "17", "3000,1000", "0", "*cancel*")
            TypeId = "SV-20" : Elevation = "0"
            Run(AddressOf Fill, "HCAD_STRANG", "14", "2000,1000", "0", "*cancel*")
            ' The pipes end where the radiator's valves put its connections (z 100) and at the valve's ends (45 mm out).
            Sys = "Fűtés előremenő"
            Run(AddressOf Ok, "HCAD_PIPE", "1", "2940,1000,1400", "2940,1000,0", "2045,1000,0", "*cancel*", "HCAD_PIPE", "1", "1955,1000,0", "1450,1000,0", "1450,200,0", "1450,200,100", "*cancel*")
            Sys = "Fűtés visszatérő"
            Run(AddressOf Ok, "HCAD_PIPE", "1", "3060,1000,1400", "3060,1000,-200", "1400,1000,-200", "1400,200,-200", "1400,200,100", "*cancel*")
            Run(AddressOf Ok, "HCAD_CALCHEATING")
            Dim all As List(Of String) = Entities()
            Dim valve As String = Find(all, "StrangValve", "2000,1000")
            Assert.Contains("_PROP.Family: (90 14)", valve)
            Assert.Contains("_PROP.KFactor: (40 5)", valve)
            Dim supply As String = Find(all, "WaterPipe", "2925,1000")
            Assert.Contains("_PROP.Length: (40 880)", supply)
            Assert.Contains("_PROP.p_s: (40 8.3616", supply)
            Assert.Contains("_PROP.p_sum: (40 24.109", supply)
        Finally
            Sys = "Hidegvíz" : TypeId = Nothing
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument = start
        End Try
    End Sub
End Class
