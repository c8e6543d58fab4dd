Imports System.Windows.Forms
Imports WeltaVex

' J23-J29 in a project "Jobs21" whose floor sheet holds a cold-water run: a 3 m DN25 pipe with a
' public connection (4 bar) at one end and an end point at the other, placed after the pipe. The
' other systems' networks are drawn by their tests beside it and erased after them.
Public Class Jobs21Tests

    ''' <summary>The dialogs the commands opened: type, title, and the rows of a list window.</summary>
    Private Shared ReadOnly Shown As New List(Of String)
    Private Shared m_Ready As Boolean
    ''' <summary>What the next dialogs are given: type, elevation, system, diameter, the label options ticked, the file a list is saved to.</summary>
    Private Shared TypeId As String, Elevation As String = "0", Sys As Integer, Dn As String, Ticks As String() = {}, SaveAs As String

    Private Shared Sub Answer(f As Form)
        Dim rows As IEnumerable(Of String) = f.Controls.Find("ListView", True).OfType(Of ListView)().SelectMany(Function(lv) lv.Items.Cast(Of ListViewItem)()).Select(Function(i) String.Join(";", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text)))
        Shown.Add(f.GetType().Name & "|" & f.Text & "|" & String.Join(vbLf, rows) & Convert.ToString(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f)))
        Select Case f.GetType().Name
            Case "RoomForm"
                Steps.FillRoom(f, "101", "Nappali", "20")
            Case "QueryListForm"
                If SaveAs IsNot Nothing Then
                    f.BeginInvoke(Sub()
                                      CType(f, QueryListForm).SaveBtn.PerformClick()
                                      CType(f, QueryListForm).CloseBtn.PerformClick()
                                  End Sub)
                    Return
                End If
            Case "DialogForm" ' the save dialog
                f.Controls.OfType(Of ComboBox)().Single(Function(c) c.Text.StartsWith("Jobs21")).Text = SaveAs
                f.Controls.OfType(Of Button)().Single(Function(c) c.Text = "Save").PerformClick()
                Return
            Case "LabelDialog"
                For Each n As String In Ticks
                    CType(f.Controls.Find(n, True)(0), CheckBox).Checked = True
                Next
            Case "RadiatorForm"
                Dim u As RadiatorUserControl = CType(f, RadiatorForm).UC
                u.ConnectTypeComboBox.SelectedIndex = 0 : u.ElevationTextBox.Text = "150"
                ' The valve dialogs open after this answer returns, so the host's timer answers them too.
                f.BeginInvoke(Sub()
                                  u.Valve1Button.PerformClick() : u.Valve2Button.PerformClick()
                                  CType(f, RadiatorForm).OKBtn.PerformClick()
                              End Sub)
                Return
            Case "RadiatorValveForm"
                Dim v As RadiatorValveForm = CType(f, RadiatorValveForm)
                For Each c As ComboBox In {v.ManufacturerComboBox, v.GroupComboBox, v.TypeIdComboBox}
                    If c.SelectedIndex = -1 AndAlso c.Items.Count > 0 Then c.SelectedIndex = 0
                Next
                v.TypeIdComboBox.SelectedIndex = Math.Max(0, v.TypeIdComboBox.Items.Cast(Of ComboItem)().ToList().FindIndex(Function(i) CStr(i.Id).EndsWith("-PPR20")))
            Case "DrawWallForm"
                Steps.FillWall(f)
            Case "EquipmentForm", "FittingForm"
                Dim ids As ComboBox = CType(f.Controls.Find("TypeIdComboBox", True)(0), ComboBox)
                If TypeId Is Nothing Then ids.SelectedIndex = 2 Else FormSupport.SetComboValue(ids, TypeId)
                f.Controls.Find("ElevationTextBox", True)(0).Text = Elevation
                For Each c As ComboBox In f.Controls.Find("SystemComboBox", True)
                    FormSupport.SetComboValue(c, Sys)
                Next
            Case "PipeForm", "SoilPipeForm"
                Dim dns As ComboBox = CType(f.Controls.Find("DiameterComboBox", True)(0), ComboBox)
                dns.SelectedIndex = If(Dn Is Nothing, 1, dns.Items.Cast(Of ComboItem)().ToList().FindIndex(Function(i) CStr(i.Id) = Dn))
                FormSupport.SetComboValue(CType(f, PipeForm).SystemComboBox, Sys)
                If TypeOf f Is SoilPipeForm Then
                    CType(f, SoilPipeForm).GradientTextBox.Text = "2"
                    CType(f, PipeForm).ElbowComboBox.SelectedIndex = CType(f, PipeForm).ElbowComboBox.Items.Cast(Of ComboItem)().ToList().FindIndex(Function(i) CStr(i.Id) = "HT-E45-" & Dn)
                End If
            Case "PublicConnectionPDForm", "EndPointPDForm"
                If TypeOf f Is PublicConnectionPDForm Then f.Controls.Find("PressureTextBox", True)(0).Text = "4" Else f.Controls.Find("EquivalenceTextBox", True)(0).Text = "1" : f.Controls.Find("EquivalenceWTextbox", True)(0).Text = "1"
                FormSupport.SetComboValue(CType(f.Controls.Find("SystemComboBox", True)(0), ComboBox), Sys)
                Dim dns As ComboBox = CType(f.Controls.Find("DiameterComboBox", True)(0), ComboBox)
                dns.SelectedIndex = If(Dn Is Nothing, If(TypeOf f Is PublicConnectionPDForm, 5, dns.SelectedIndex), dns.Items.Cast(Of ComboItem)().ToList().FindIndex(Function(i) CStr(i.Id) = Dn))
            Case "NewSheetForm" : CType(f, NewSheetForm).NameTextBox.Text = "FSZ" : CType(f, NewSheetForm).NumberTextBox.Text = "1"
        End Select
        Dim ok As Button = {"OKBtn", "OKButton", "btnOk"}.SelectMany(Function(n) f.Controls.Find(n, True)).OfType(Of Button)().FirstOrDefault()
        If ok IsNot Nothing Then ok.PerformClick() Else f.AcceptButton?.PerformClick()
        If f.Visible Then f.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>The project (Új... in the palette), a sheet on its floor (Új lap, then Megnyitás), then the run drawn on it.</summary>
    Private Shared Sub Ready()
        If m_Ready Then Return
        m_Ready = True
        Steps.NewProject("Jobs21", 0, "Földszint")
        Steps.OpenNewSheet(AddressOf Answer)
        Run(AddressOf Answer, "HCAD_PUBLICCONNECTION", "16", "0,0", "180", "*cancel*", "HCAD_ENDPOINT", "16", "3000,0", "0", "*cancel*", "HCAD_PIPE", "1", "0,0", "3000,0", "*cancel*")
    End Sub

    ''' <summary>The entities LIST shows on a layer, each as its LIST text.</summary>
    Private Shared Function OnLayer(layer As String) As List(Of String)
        Dim blocks As New List(Of String)
        For Each l As String In Run("LIST").Split(New Char() {ChrW(10)})
            If l.Length > 0 AndAlso Not l.StartsWith(" ") Then blocks.Add("")
            If blocks.Count > 0 Then blocks(blocks.Count - 1) &= l & vbLf
        Next
        Return blocks.Where(Function(b) b.Contains("layer " & layer & vbLf)).ToList()
    End Function

    Private Shared Function Dialogs(command As String) As List(Of String)
        Ready()
        Shown.Clear()
        Run(AddressOf Answer, command)
        Return Shown.ToList()
    End Function

    ''' <summary>The entities of the active drawing, read through the host API.</summary>
    Private Shared Function Entities() As List(Of Autodesk.AutoCAD.DatabaseServices.Entity)
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
            Dim space As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = tr.GetObject(db.CurrentSpaceId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            Return space.Cast(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)().Where(Function(id) Not id.IsErased).Select(Function(id) CType(tr.GetObject(id, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)).ToList()
        End Using
    End Function

    ''' <summary>Runs a test's steps on the network they draw, then erases all they added (through the host API), so the others see the first run alone.</summary>
    Private Shared Sub WithNetwork(steps As Action)
        Ready()
        Dim before As List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId) = Entities().Select(Function(e) e.ObjectId).ToList()
        Try
            steps()
        Finally
            TypeId = Nothing : Elevation = "0" : Sys = 0 : Dn = Nothing : Ticks = {}
            Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
                For Each e As Autodesk.AutoCAD.DatabaseServices.Entity In Entities().Where(Function(x) Not before.Contains(x.ObjectId))
                    tr.GetObject(e.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite).Erase()
                Next
                tr.Commit()
            End Using
        End Try
    End Sub

    ''' <summary>The typed lines with the given type id, elevation and system for the dialogs they open.</summary>
    Private Shared Sub Draw(id As String, z As String, system As Integer, ParamArray lines As String())
        TypeId = id : Elevation = z : Sys = system
        Run(AddressOf Answer, lines)
    End Sub

    ' J23 hot water: a public connection feeds a water heater's cold inlet (WH-200 at z 200), whose hot outlet
    ' (z 1200, its start: 10000 Pa below the inlet) feeds an end point at z 1500. The cold run first: 3018 mm of
    ' DN25 at 15 °C lose 2308.78 Pa (2295.01 per 3 m), so the inlet keeps 400000 - 2308.78 Pa; the hot run at
    ' 60 °C (rho 983.24, mu 0.000469, lambda 0.01987 after five Colebrook passes) loses 1426.83 Pa over 2834 mm.
    <Fact>
    Public Sub J23HotWaterCalculationStartsAtTheWaterHeater()
        WithNetwork(Sub()
                        Draw("KC-25", "0", 0, "HCAD_PUBLICCONNECTION", "16", "20000,-10000", "180", "*cancel*")
                        Draw("WH-200", "0", 0, "HCAD_WATERHEATER", "17", "23000,-10000", "0", "*cancel*")
                        Draw("VP-25", "1500", 1, "HCAD_ENDPOINT", "16", "26000,-10000", "0", "*cancel*")
                        Draw(Nothing, "0", 0, "HCAD_PIPE", "1", "20000,-10000", "22850,-10000", "22850,-10000,200", "*cancel*")
                        Draw(Nothing, "0", 1, "HCAD_PIPE", "1", "23150,-10000,1200", "23150,-10000,1500", "26000,-10000,1500")
                        Run(AddressOf Answer, "HCAD_CALCCWATER")
                        Assert.Contains("MessageBoxForm|WeltaVex|Talált: 1 hálózat. Ellenőrizve: 1." & vbLf & " Nem találtam hibát.", Dialogs("HCAD_CALCHWATER"))
                        Dim heater As String = OnLayer("0").Single(Function(b) b.Contains("WH_LI_200"))
                        Assert.Contains("Connection_0_PROP.Pressure: (40 397691.22", heater)
                        Dim pipe As String = OnLayer("_PL_HOT_WATER").Single(Function(b) b.Contains("_PROP.Length: (40 2834)"))
                        Assert.Contains("_PROP.p_s: (40 1426.83", pipe)
                        Assert.Contains("_PROP.v_flow: (40 0.92495", pipe)
                    End Sub)
    End Sub

    ''' <summary>A public connection's DN25 run to a water heater, whose DN25 hot run feeds an end point through a 25 tee; the tee's branch returns in DN25 to a 25x20 reducer on a DN20 stub at the heater's circulation inlet.</summary>
    Private Shared Sub CirculationNetwork()
        Draw("KC-25", "0", 0, "HCAD_PUBLICCONNECTION", "16", "20000,-20000", "180", "*cancel*")
        Draw("WH-200", "0", 0, "HCAD_WATERHEATER", "17", "23000,-20000", "0", "*cancel*")
        Draw("VP-25", "1500", 1, "HCAD_ENDPOINT", "16", "26000,-20000", "0", "*cancel*")
        Draw(Nothing, "0", 0, "HCAD_PIPE", "1", "20000,-20000", "22850,-20000", "22850,-20000,200", "*cancel*")
        Draw(Nothing, "0", 1, "HCAD_PIPE", "1", "23150,-20000,1200", "23150,-20000,1500", "26000,-20000,1500")
        Draw("PPR-T90-25", "1500", 1, "HCAD_TEE", "1", "25000,-20000,1500", "90", "*cancel*")
        Dn = "20"
        Draw(Nothing, "0", 4, "HCAD_PIPE", "1", "23000,-19750,900", "23000,-19500,900", "*cancel*")
        Draw("PPR-KS-25x20", "900", 4, "HCAD_COUPLING", "1", "23000,-19500,900", "90", "*cancel*")
        Dn = "25"
        Draw(Nothing, "0", 4, "HCAD_PIPE", "1", "23000,-19469,900", "23000,-19000,900", "23000,-19000,2000", "25000,-19000,2000", "25000,-20000,2000", "25000,-20000,1516")
    End Sub

    ' J23 circulation: the cold and hot runs pass; the flow is the heat lost over the circulation's 5175 mm (250, 453,
    ' 1068, 1968, 968 and 468 mm between its fittings), 5175*11/(4184.4*2*1000) kg/s at 60 °C, as *1000/972 = 0.0069980
    ' l/s, 0.051 m/s in DN20 (13.2 mm), so it is all sized to DN20: the tee's branch takes a 25x20 reducer, the one at
    ' the inlet goes. The 468 mm run on it (lambda 0.04352 after five Colebrook passes) loses 1.9837 Pa, 2.7772 with 40 %.
    <Fact>
    Public Sub J23CirculationCalculationSizesTheReturnToTheWaterHeater()
        WithNetwork(Sub()
                        CirculationNetwork()
                        For Each c As String In {"HCAD_CALCCWATER", "HCAD_CALCHWATER", "HCAD_CALCCIRC"}
                            Assert.Contains(Dialogs(c), Function(d) d.StartsWith("MessageBoxForm|WeltaVex|Talált: ") AndAlso d.EndsWith(vbLf & " Nem találtam hibát."))
                        Next
                        Dim reducer As String = OnLayer("_PL_CIRCULATION").Single(Function(b) b.Contains("_PROP.TypeId: (1 PPR-SZ-25x20)"))
                        Dim linked As String = "Connected: (1 " & Convert.ToInt64(reducer.Split(New String() {"handle "}, StringSplitOptions.None)(1).Split(" "c)(0), 16) & ")"
                        Assert.Contains("Connection_1_PROP." & linked, OnLayer("_PL_HOT_WATER").Single(Function(b) b.Contains("(1 PPR-T90-25)")))
                        Dim pipe As String = OnLayer("_PL_CIRCULATION").Single(Function(b) b.StartsWith("Line ") AndAlso b.Contains(linked))
                        Assert.Contains("_PROP.Diameter: (1 20)", pipe)
                        Assert.Contains("_PROP.Velocity: (40 0.0069979", pipe)
                        Assert.Contains("_PROP.p_s: (40 1.9837", pipe)
                        Assert.Contains("_PROP.p_sum: (40 2.7772", pipe)
                    End Sub)
    End Sub

    ''' <summary>A WC's soil outlet falling through two 45° bends of HT-110 at 2 % to a sewer connection.</summary>
    Private Shared Sub SoilNetwork()
        Dn = "110"
        Draw("KCS-110", "-700", 5, "HCAD_PUBLICCONNECTION", "16", "20000,-30000", "180", "*cancel*")
        Draw("WC-1", "0", 5, "HCAD_EQUIPMENT", "11", "23000,-30200", "0", "*cancel*")
        Draw(Nothing, "0", 5, "HCAD_PIPE", "5", "23000,-30000,0", "22700,-30000,-500", "20000,-30000,-700")
    End Sub

    ''' <summary>A boiler's supply and return in PP-R 20 to the radiator in room 101.</summary>
    Private Shared Sub HeatingNetwork()
        RoomWithRadiator()
        Draw("GK-24", "1400", 0, "HCAD_FURNACE", "17", "43000,-49000", "0", "*cancel*")
        Dn = "20"
        ' The pipes end where the radiator's valves put its connections.
        Dim z As String = OnLayer("0").Last(Function(b) b.Contains("Objects.Radiator")).Split(New String() {"Connection_0_PROP.Point.z: (40 "}, StringSplitOptions.None)(1).Split(")"c)(0)
        Draw(Nothing, "0", 2, "HCAD_PIPE", "1", "42940,-49000,1400", "42940,-49000,0", "41450,-49000,0", "41450,-49800,0", "41450,-49800," & z)
        Draw(Nothing, "0", 3, "HCAD_PIPE", "1", "43060,-49000,1400", "43060,-49000,-200", "41400,-49000,-200", "41400,-49800,-200", "41400,-49800," & z)
    End Sub

    ''' <summary>Room 101 (5 x 4 m) with a radiator as its dialog offers it (R22 300x1000 with its valves).</summary>
    Private Shared Sub RoomWithRadiator()
        Run(AddressOf Answer, "HCAD_ROOM", "40000,-50000", "45000,-50000", "45000,-50000", "45000,-46000", "45000,-46000", "40000,-46000", "40000,-46000", "40000,-50000", "42500,-48000")
        Run(AddressOf Answer, "HCAD_RADIATOR", "12", Entities().Last(Function(e) e.Layer = "_PL_ROOM").Handle.ToString(), "41000,-49800", "0", "*cancel*")
    End Sub

    ' J23 soil: a WC's soil outlet falls through two 45° bends of HT-110 (104.6 mm, 2 %) to a sewer connection. The
    ' flow is K * sqrt(sum of DU) = 0.5 (a dwelling) * sqrt(0.25) = 0.25 l/s; the pipe full carries 3.439 l/s at
    ' 0.4005 m/s, so q/Q = 0.0727 reads the chart's row 0.07: fill h/d 0.175, velocity 0.525 * 0.4005 = 0.2103 m/s.
    <Fact>
    Public Sub J23SoilCalculationGivesTheFillOfTheRunToTheSewer()
        WithNetwork(Sub()
                        SoilNetwork()
                        Assert.Contains("MessageBoxForm|WeltaVex|Talált: 1 hálózat. Ellenőrizve: 1." & vbLf & " Nem találtam hibát.", Dialogs("HCAD_CALCSOWATER"))
                        Dim pipe As String = OnLayer("_PL_SOIL").Single(Function(b) b.Contains("EndPoint: (20000,-30000,-700)"))
                        Assert.Contains("_PROP.gradient: (40 2)", pipe)
                        Assert.Contains("_PROP.Velocity: (40 0.25)", pipe)
                        Assert.Contains("_PROP.hperd: (40 0.175)", pipe)
                        Assert.Contains("_PROP.v_flow: (40 0.2102", pipe)
                    End Sub)
    End Sub

    ' J23 heating: a boiler feeds the radiator in room 101 (R22 300x1000 with PP-R 20 valves) and takes its return. Its
    ' 451 W at 55/45 °C (supply: cp 4182.4, rho 985.73) is 451/(4182.4*10*985.73/1000) = 0.010939 l/s; the thermostatic
    ' valve fully open (N, Kv 0.9) takes (0.010939*3.6/0.9)^2 bar = 191.47 Pa, the lockshield (Kv 1.8) 47.50 Pa. The
    ' boiler's 1385 mm supply drop of DN20 (mu 0.000506, lambda 0.03982 after five Colebrook passes) loses 13.160 Pa.
    <Fact>
    Public Sub J23HeatingCalculationSetsTheRadiatorValves()
        WithNetwork(Sub()
                        HeatingNetwork()
                        Assert.Contains("MessageBoxForm|WeltaVex|Talált: 2 hálózat. Ellenőrizve: 2." & vbLf & " Nem találtam hibát.", Dialogs("HCAD_CALCHEATING"))
                        Dim radiator As String = OnLayer("0").Single(Function(b) b.Contains("WeltaVex.Objects.Radiator"))
                        Assert.Contains("_PROP.Flow1: (40 0.010939", radiator)
                        Assert.Contains("_PROP.TP1: (40 191.47", radiator)
                        Assert.Contains("_PROP.TP2: (40 47.49", radiator)
                        Assert.Contains("_PROP.ValvePosition: (1 N)", radiator)
                        Assert.Contains("_PROP.p_s: (40 13.160", OnLayer("_PL_HEATINGSUPPLY").Single(Function(l) l.Contains("_PROP.Length: (40 1385)")))
                    End Sub)
    End Sub

    ' J23 checks: without a design velocity for heating the command stops, listing what is missing; an open end of a
    ' cold-water pipe from a public connection is circled on _HCAD_ERROR and its drawing named.
    <Fact>
    Public Sub J23ChecksReportMissingParametersAndMarkOpenEnds()
        WithNetwork(Sub()
                        Dim prj As ProjectMan.Project = ProjectMan.ProjectManager.Instance.Project
                        Dim v As Object = prj.GetProperty("HeatingCalcVelocity")
                        prj.SetProperty("HeatingCalcVelocity", 0)
                        Try
                            Assert.Equal({"MessageBoxForm|WeltaVex|Hiányzó paraméterek. Kérem, adja meg a Projektmenedzserben:" & vbCrLf & "Méretezési sebesség " & vbCrLf}, Dialogs("HCAD_CALCHEATING"))
                        Finally
                            prj.SetProperty("HeatingCalcVelocity", v)
                        End Try
                        Draw("KC-25", "0", 0, "HCAD_PUBLICCONNECTION", "16", "20000,-40000", "180", "*cancel*")
                        Draw(Nothing, "0", 0, "HCAD_PIPE", "1", "20000,-40000", "22000,-40000", "*cancel*")
                        Assert.Contains(Dialogs("HCAD_CALCCWATER"), Function(d) d.StartsWith("MessageBoxForm|Ellenőrzés hiba|Objektumok csatlakozás nélkül. Kérem ellenőrizze:" & vbLf) AndAlso d.EndsWith("FSZ.dwg"))
                        Assert.Contains("Center: (22000,-40000,0)", OnLayer("_HCAD_ERROR").First())
                    End Sub)
    End Sub

    ' J23: the run sized from the end point's one fixture unit: flow 0.2*(1*1.002)^(1/2.2) = 0.2002 l/s
    ' (stored as Velocity), 0.2002e-3/(pi/4*0.0166^2) = 0.925 m/s in DN25 (v_flow), below 1.0 m/s so DN25 stays;
    ' loss over 3 m at 15 °C (rho 999.13, mu 0.00114, lambda 0.02971 after five Colebrook passes) 2295.01 Pa.
    <Fact>
    Public Sub J23ColdWaterCalculationSizesTheRun()
        Dim d As List(Of String) = Dialogs("HCAD_CALCCWATER")
        Assert.Contains("MessageBoxForm|WeltaVex|Talált: 1 hálózat. Ellenőrizve: 1." & vbLf & " Nem találtam hibát.", d)
        Dim pipe As String = OnLayer("_PL_COLD_WATER").Single(Function(b) b.StartsWith("Line "))
        Assert.Contains("_PROP.Diameter: (1 25)", pipe)
        Assert.Contains("_PROP.Velocity: (40 0.20018", pipe)
        Assert.Contains("_PROP.v_flow: (40 0.92495", pipe)
        Assert.Contains("_PROP.p_s: (40 2295.00", pipe)
        Assert.Empty(OnLayer("_HCAD_ERROR"))
    End Sub

    ' J24: LabelDialog, then one label of the 3 m run on _PL_LABEL_CW with its diameter.
    <Fact>
    Public Sub J24ColdWaterLabelsTheRunOnItsLabelLayer()
        Dim d As List(Of String) = Dialogs("HCAD_LABELC")
        Assert.StartsWith("LabelDialog|", d(0))
        Assert.Single(OnLayer("_PL_LABEL_CW"), Function(m) m.Contains("Contents: %%C25mm"))
    End Sub

    ' J24 soil: with gradient and fill ticked in LabelDialog, each soil run of 500 mm or more (the 587 mm bend run and the
    ' 2440 mm run to the sewer, not the 140 mm drop) gets its diameter, family, gradient and fill on _PL_LABEL_SO.
    <Fact>
    Public Sub J24SoilLabelsShowGradientAndFill()
        WithNetwork(Sub()
                        SoilNetwork()
                        Run(AddressOf Answer, "HCAD_CALCSOWATER")
                        Ticks = {"cbAngle", "cbFill"}
                        Run(AddressOf Answer, "HCAD_LABELSO")
                        Dim labels As String() = Entities().OfType(Of Autodesk.AutoCAD.DatabaseServices.MText)().Where(Function(m) m.Layer = "_PL_LABEL_SO").Select(Function(m) m.Contents).ToArray()
                        Assert.Equal(2, labels.Length)
                        Assert.All(labels, Sub(l) Assert.Equal(String.Join(vbLf, "%%C110mm", "HT-PP lefolyócső", "2%%d%%d/%%d", "h/d=0.18"), l))
                    End Sub)
    End Sub

    ' J26 radiators: the label 300 mm left of and 150 mm behind the radiator names its type, height x length and power.
    <Fact>
    Public Sub J26RadiatorLabelsNameTypeSizeAndPower()
        WithNetwork(Sub()
                        RoomWithRadiator()
                        Run("HCAD_LABELRADIATOR")
                        Dim label As Autodesk.AutoCAD.DatabaseServices.MText = Entities().OfType(Of Autodesk.AutoCAD.DatabaseServices.MText)().Single(Function(m) m.Layer = "_PL_LABEL_RADIATOR")
                        Assert.Equal("R22-300-1000" & vbLf & "300x1000" & vbLf & "450 W", label.Contents)
                        Assert.Equal(New Autodesk.AutoCAD.Geometry.Point3d(40700, -49650, 150), label.Location)
                    End Sub)
    End Sub

    ' J24 heating: supply and return runs (systems 2 and 3) of 500 mm or more are labelled on _PL_LABEL_HE after sizing.
    <Fact>
    Public Sub J24HeatingLabelsTheSupplyAndReturnRuns()
        WithNetwork(Sub()
                        HeatingNetwork()
                        Run(AddressOf Answer, "HCAD_CALCHEATING")
                        Run(AddressOf Answer, "HCAD_LABELHEATING")
                        Dim labels As List(Of Autodesk.AutoCAD.DatabaseServices.MText) = Entities().OfType(Of Autodesk.AutoCAD.DatabaseServices.MText)().Where(Function(m) m.Layer = "_PL_LABEL_HE").ToList()
                        Assert.Equal(6, labels.Count)
                        Assert.All(labels, Sub(l) Assert.StartsWith("%%C20mm", l.Contents))
                        Assert.Contains(labels, Function(l) l.Location.Z < -100)
                    End Sub)
    End Sub

    ' J24 hot water: the hot runs and, under the same command, the circulation's runs of 500 mm or more are labelled on
    ' _PL_LABEL_HW: 1818 and 984 mm of hot, 1068, 1968 and 968 mm of circulation (not the 284, 250, 453 and 468 mm runs).
    <Fact>
    Public Sub J24HotWaterLabelsTheHotAndCirculationRuns()
        WithNetwork(Sub()
                        CirculationNetwork()
                        Run(AddressOf Answer, "HCAD_LABELH")
                        Dim labels As List(Of Autodesk.AutoCAD.DatabaseServices.MText) = Entities().OfType(Of Autodesk.AutoCAD.DatabaseServices.MText)().Where(Function(m) m.Layer = "_PL_LABEL_HW").ToList()
                        Assert.Equal(5, labels.Count)
                        Assert.Contains(labels, Function(l) l.Location.DistanceTo(New Autodesk.AutoCAD.Geometry.Point3d(24000, -19000, 2000)) < 0.001 AndAlso l.Contents = "%%C25mm" & vbLf & "PP-R vízcső PN20")
                    End Sub)
    End Sub

    ' J25: the pipe picked, LabelDialog, then the label where it is placed.
    <Fact>
    Public Sub J25QueryLabelsThePickedPipe()
        Ready()
        Dim pipe As String = OnLayer("_PL_COLD_WATER").First(Function(b) b.StartsWith("Line ")).Split(New String() {"handle "}, StringSplitOptions.None)(1).Split(" "c)(0)
        Run(AddressOf Answer, "HCAD_QUERY", pipe, "1500,500")
        Assert.Contains(OnLayer("_PL_ANNOTAT_CW"), Function(m) m.Contains("Contents: %%C25mm"))
    End Sub

    ' J26: the public connection's annotation (table TypeIdAnnotation) at its insertion point on _PL_LABEL_EN; a run
    ' without that table says so and leaves no session open, so a later command's cancel (HCAD_MOVE with nothing
    ' chosen) keeps the label.
    <Fact>
    Public Sub J26EquipmentLabelsAnnotateTheirTypes()
        Ready()
        Dim tables As Database.DatabaseManager.TableCollection = Database.DatabaseManager.Instance.Tables
        Dim annotation As Database.Table = tables("TypeIdAnnotation")
        tables.Remove(annotation)
        Shown.Clear()
        Run(AddressOf Answer, "HCAD_LABELEQUIPMENT")
        tables.Add(annotation)
        Assert.Contains(Shown, Function(s) s.Contains("tábla (TypeIdAnnotation) nem létezik"))
        Run("HCAD_LABELEQUIPMENT", "HCAD_MOVE", "")
        Dim label As String = OnLayer("_PL_LABEL_EN").Single()
        Assert.Contains("Contents: Közműcsatlakozás 25", label)
        Assert.Contains("Location: (0,0,0)", label)
    End Sub

    ' J27: ListOfResourcesDialog, then the list window "<project>_anyaglista_hideg" with the 3 m of DN25 pipe.
    <Fact>
    Public Sub J27ColdWaterMaterialListShowsThePipe()
        Dim d As List(Of String) = Dialogs("HCAD_MATERIALC")
        Assert.StartsWith("ListOfResourcesDialog|", d(0))
        Dim list As String = d.Single(Function(f) f.StartsWith("QueryListForm|Jobs21_anyaglista_hideg|"))
        Assert.True(list.Contains("PPR-25-4M"), list)
    End Sub

    ' J27 saved: Mentés in the list window writes the list, one row a line, to the file named in the save dialog; the
    ' 3 m of PPR-25, sold in 4 m bars only, is one bar whatever the dialog's choice.
    <Fact>
    Public Sub J27MaterialListIsSavedToTheFileNamed()
        Ready()
        SaveAs = IO.Path.Combine(IO.Path.GetTempPath(), "jobs21-" & Guid.NewGuid().ToString("N") & ".csv")
        Try
            Run(AddressOf Answer, "HCAD_MATERIALC")
            Assert.Contains("PPR-25-4M;PP-R vízcső PN20;PPR-25-4M;25;;;4 (Szál);3;1", IO.File.ReadAllLines(SaveAs))
        Finally
            SaveAs = Nothing
        End Try
    End Sub

    ' J28 and J29: the room and radiator schedules open their list windows for the project.
    <Fact>
    Public Sub J28J29SchedulesOpenTheirListWindows()
        Assert.StartsWith("QueryListForm|Jobs21 - Helyiségek|", Dialogs("HCAD_ROOMDATALIST").Single())
        Assert.StartsWith("QueryListForm|Jobs21 - Radiátor|", Dialogs("HCAD_SCHEDULERADIATORPROP").Single())
    End Sub

    ' J27 bars or coils: 6460 mm of ML 16 (sold in 5 m bars and 200 m coils) in coils (the dialog's default) is
    ' Floor(6.46/200) = 0 whole coils and a rest, so 1 coil for 6.46 m; in bars (Szálban) it is cut into a 5 m bar and
    ' a bar for the 1.46 m left: 2 bars, 10 m of bar, and a press coupling where they join.
    <Fact>
    Public Sub J27MaterialListGivesBarsOrCoilsAsChosen()
        WithNetwork(Sub()
                        Dn = "16"
                        Run(AddressOf Answer, "HCAD_PIPE", "3", "0,-60000", "6460,-60000", "*cancel*")
                        Assert.Contains("ML-16-TEK;Ötrétegű PE-Xc/Al/PE cső;ML-16-TEK;16;;;200 (Tekercs);6.46;1", Dialogs("HCAD_MATERIALC").Last())
                        Shown.Clear()
                        Run(Steps.InBars(AddressOf Answer), "HCAD_MATERIALC")
                        Assert.Contains("ML-16-5M;Ötrétegű PE-Xc/Al/PE cső;ML-16-5M;16;;;5 (Szál);10;2", Shown.Last())
                        Assert.Contains("ML-K-16;Ötrétegű PE-Xc/Al/PE cső;Préskarmantyú 16;16;16;;;;1", Shown.Last())
                    End Sub)
    End Sub

    ' J28: two rooms drawn as RoomWithRadiator draws one (101 Nappali, 5 x 4 m), the second keyed apart from the first
    ' of the same number and name: HCAD_ROOMDATALIST and HCAD_ROOMSCHEDULE give a row for each, HCAD_ROOMFULLSCHEDULE
    ' the properties of each (Sorszám 101).
    <Fact>
    Public Sub J28SchedulesListBothRoomsOfTheProject()
        WithNetwork(Sub()
                        For Each x As Integer In {40000, 50000}
                            Run(AddressOf Answer, "HCAD_ROOM", x & ",-50000", x + 5000 & ",-50000", x + 5000 & ",-50000", x + 5000 & ",-46000", x + 5000 & ",-46000", x & ",-46000", x & ",-46000", x & ",-50000", x + 2500 & ",-48000")
                        Next
                        For Each c As String() In {({"HCAD_ROOMDATALIST", "101;Nappali;"}), ({"HCAD_ROOMSCHEDULE", "101;Nappali;"}), ({"HCAD_ROOMFULLSCHEDULE", "Sorszám;101"})}
                            Dim rows As String() = Dialogs(c(0)).Single().Split(ChrW(10))
                            Assert.StartsWith("QueryListForm|Jobs21 - Helyiségek|", rows(0))
                            Assert.Equal(2, rows.Count(Function(r) r.StartsWith(c(1))))
                        Next
                    End Sub)
    End Sub
End Class
