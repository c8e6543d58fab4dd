Imports System.Windows.Forms

' J15, J18, J19: pipes with their elbows, a fitting cut into a pipe and one placed free,
' equipment with its post-draw dialog. Each job draws far from the other tests' objects.
Public Class Jobs19Tests

    ''' <summary>Clicks OK on the job's dialogs, filling the public connection's pressure.</summary>
    Private Shared Sub Ok(f As Form)
        If TypeOf f Is WeltaVex.PublicConnectionPDForm Then CType(f, WeltaVex.PublicConnectionPDForm).PressureTextBox.Text = "4"
        CType(f.Controls.Find("OKBtn", True)(0), Button).PerformClick()
    End Sub

    ''' <summary>The LIST entries (type, handle, layer, geometry, Xrecords) of the drawing.</summary>
    Private Shared Function Entities() As List(Of String)
        Return Text.RegularExpressions.Regex.Split(Run("LIST"), "\n(?=\w+  handle )").ToList()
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

    ' J19: a public connection with its pressure, a sanitary fixture, a pump and a manifold.
    <Fact>
    Public Sub J19EquipmentPlacedWithTheirConnections()
        Run(AddressOf Ok, "HCAD_PUBLICCONNECTION", "16", "90000,-90000", "0", "*cancel*")
        Run(AddressOf Ok, "HCAD_EQUIPMENT", "11", "93000,-90000", "0", "*cancel*")
        Run(AddressOf Ok, "HCAD_PUMP", "17", "96000,-90000", "0", "*cancel*")
        Run(AddressOf Ok, "HCAD_SANITARYMANIFOLD", "13", "99000,-90000", "0", "*cancel*")
        Dim all As List(Of String) = Entities()
        Assert.Contains(all, Function(e) e.Contains("Position: (90000,-90000,") AndAlso e.Contains("Objects.PublicConnection") AndAlso e.Contains("_PROP.Pressure: (40 4)"))
        Assert.Contains(all, Function(e) e.Contains("Position: (93000,-90000,") AndAlso e.Contains("Objects.Equipment") AndAlso e.Contains("Connection._CNT: (90 2)"))
        Assert.Contains(all, Function(e) e.Contains("Position: (96000,-90000,") AndAlso e.Contains("Objects.Pump"))
        Assert.Contains(all, Function(e) e.Contains("Position: (99000,-90000,") AndAlso e.Contains("Objects.SanitaryManifold") AndAlso e.Contains("Connection._CNT: (90 5)"))
    End Sub
End Class
