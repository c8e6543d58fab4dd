' Helpers that gather pipe-network items, pick a diameter and tally lengths and material for a
' resource list. Items are PipeSystemReplacer nodes linked through their Connections, and each
' walk passes the item it came from so that it does not step straight back. getPipeFullLength sums
' a run of connected pipes and, for rain drains, passes the raw total to CollectRainDrainMaterial,
' which adds to the shared RainAndRoofDrainsMaterial counters. CouplingToLongPipe and AddPipes
' fill the caller's fitting dictionaries and query table in place. Option Compare Text makes the
' string tests here ignore case.
Option Compare Text

Imports System

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports WeltaVex.ApplicationSpecific.Data
Imports WeltaVex.Objects


Public Class ListOfResources_PipeHelpers

    ''' <summary>
    ''' Depth-first walk that adds every reachable item to psrlist. Only the item just came from
    ''' (prepsr), empty ends and items already in psrlist are skipped.
    ''' </summary>
    Public Shared Sub MakePsrListRecursively(psr As PipeSystemReplacer, psrlist As Generic.List(Of PipeSystemReplacer), Optional prepsr As PipeSystemReplacer = Nothing)
        ' The item is added before its neighbours are visited, so the Contains test stops a cycle
        ' from being walked again. The list is filled in visit order, starting with psr.
        psrlist.Add(psr)
        Dim connr As ConnectionReplacer
        For Each connr In psr.Connections
            If connr.Connected IsNot Nothing AndAlso Not connr.Connected Is prepsr AndAlso Not psrlist.Contains(connr.Connected) Then
                MakePsrListRecursively(connr.Connected, psrlist, psr)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Getting the first connected pipe diameter
    ''' </summary>
    ''' <param name="psr">PipeSystemReplacer</param>
    ''' <param name="prepsr">PipeSystemReplacer</param>
    Public Shared Function GetFirstConnectedPipeDiameter(psr As PipeSystemReplacer, Optional prepsr As PipeSystemReplacer = Nothing) As String
        If psr Is Nothing Then Return ""
        If TypeOf (psr.PipeSystem) Is WaterPipe Then Return CType(psr.PipeSystem, WaterPipe).Diameter

        Dim connr As ConnectionReplacer
        For Each connr In psr.Connections
            ' Only the first connection that is not prepsr is followed and its result is returned
            ' at once, so any other branches are never tried. If that connection is empty, the
            ' recursive call gets Nothing and returns "". For example, in pipe-elbow-pipe,
            ' starting at the elbow gives the first pipe's diameter.
            If Not connr.Connected Is prepsr Then
                Return GetFirstConnectedPipeDiameter(connr.Connected, psr)
            End If
        Next
        Return ""

    End Function


    ''' <summary>
    ''' Unlike GetFirstConnectedPipeDiameter, this tries every onward branch and keeps the first
    ''' non-empty result. The search passes only through items that are not floor heating manifolds
    ''' and have exactly two connections. Any other non-water-pipe item ends that branch with "".
    ''' </summary>
    Public Shared Function FirstPipeDiameter(psr As PipeSystemReplacer, Optional prepsr As PipeSystemReplacer = Nothing) As String
        If psr Is Nothing Then Return ""
        If TypeOf (psr.PipeSystem) Is WaterPipe Then Return CType(psr.PipeSystem, WaterPipe).Diameter
        If Not TypeOf (psr.PipeSystem) Is FloorHeatingManifold AndAlso psr.PipeSystem.ConnectionCount = 2 Then
            Dim connr As ConnectionReplacer
            For Each connr In psr.Connections
                If Not connr.Connected Is Nothing AndAlso Not connr.Connected Is prepsr Then
                    Dim d As String = FirstPipeDiameter(connr.Connected, psr)
                    ' An empty result means that branch found no water pipe, so the loop goes on
                    ' to the next connection.
                    If d <> "" Then Return d
                End If
            Next
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Only a Pipe with UseCoupling set gets a coupling. Both ends are looked up with the pipe's
    ''' own Connectivity0 and Diameter, so the fitting joins two equal pipe ends. If GetFitCouplings
    ''' leaves the type id empty, nothing is recorded.
    ''' </summary>
    Public Shared Sub CouplingToLongPipe(ByRef p_fittings As Generic.Dictionary(Of String, Generic.Dictionary(Of String, Integer)), ByRef p_fittings_data As Generic.Dictionary(Of String, Generic.List(Of String)), psr As PipeSystemReplacer)
        Dim p_PipeSystem As PipeSystem
        If TypeOf (psr.PipeSystem) Is Pipe Then
            p_PipeSystem = CType(psr.PipeSystem, Pipe)
            If CType(p_PipeSystem, Pipe).UseCoupling Then
                Dim p_fittingtypeid As String = String.Empty, p_prod_group As String = ""
                Calculations.GetFitCouplings(CType(p_PipeSystem, Pipe).Connectivity0, CType(p_PipeSystem, Pipe).Connectivity0, CType(p_PipeSystem, Pipe).Diameter, CType(p_PipeSystem, Pipe).Diameter, p_PipeSystem.Family, p_fittingtypeid, p_prod_group)
                If p_fittingtypeid <> "" Then
                    ' The description row is stored once per fitting type id as seven strings:
                    ' family name, type name, diameter twice, then three empty strings. Counting
                    ' each use is left to FittingListManage under the "Coupling" key.
                    If Not p_fittings_data.ContainsKey(p_fittingtypeid) Then
                        p_fittings_data.Add(p_fittingtypeid, New Generic.List(Of String))
                        p_fittings_data(p_fittingtypeid).Add(SoilCalc.GetFamilyName(p_PipeSystem.Family))
                        p_fittings_data(p_fittingtypeid).Add(Database.DatabaseManager.Instance.GetTypeNameById(p_fittingtypeid))
                        p_fittings_data(p_fittingtypeid).Add(CType(p_PipeSystem, Pipe).Diameter)
                        p_fittings_data(p_fittingtypeid).Add(CType(p_PipeSystem, Pipe).Diameter)
                        p_fittings_data(p_fittingtypeid).Add("")
                        p_fittings_data(p_fittingtypeid).Add("")
                        p_fittings_data(p_fittingtypeid).Add("")
                    End If
                    ListOfResources_FittingsHelper.FittingListManage(p_fittings, "Coupling", p_fittingtypeid)
                End If
            End If
        End If
    End Sub

    Public Shared Sub getPipeFullLength(ByRef p_doc As DocumentReplacer, ByVal p_system As PipeSys, ByVal ps As PipeSystemReplacer, ByRef ht2 As Hashtable, _
                                     ByRef p_RainAndRoofDrainsPipeslist As Generic.Dictionary(Of String, Double), _
                                     ByRef p_RainAndRoofDrainsMaterial As RainAndRoofDrainsMaterial)
        Dim l As Double = 0
        Dim PipeLengthResult As Double

        ' An explicit stack walks the run without recursion. ht2 doubles as the visited set: each
        ' pipe is stored with 0 when it is popped, and the walk moves only through neighbours that
        ' are Pipe objects and not yet in ht2.
        Dim psrStack As New Stack
        psrStack.Push(ps)
        Do Until psrStack.Count = 0
            Dim PipePSR As PipeSystemReplacer = psrStack.Pop
            Dim PipeLine As WeltaVex.Objects.Pipe = CType(PipePSR.PipeSystem, WeltaVex.Objects.Pipe)
            l += PipeLine.Length
            ' Hashtable.Add throws if the key already exists, so ps must not already be in ht2
            ' when this is called.
            ht2.Add(PipePSR, 0)
            Dim fc As ConnectionReplacer
            For Each fc In PipePSR.Connections
                If fc.Connected IsNot Nothing AndAlso TypeOf fc.Connected.PipeSystem Is WeltaVex.Objects.Pipe AndAlso Not ht2.ContainsKey(fc.Connected) Then
                    Dim PipeReplacer As PipeSystemReplacer = fc.Connected
                    psrStack.Push(PipeReplacer)
                End If
            Next
        Loop
        ' Dividing by 1000 gives the run length in metres. Only the starting item holds this total
        ' in ht2; every other pipe in the run keeps 0, so the run is counted once.
        PipeLengthResult = l / 1000
        ht2(ps) = PipeLengthResult
        'Material counting for rain and roof drains.
        If p_system = PipeSys.RainDrain Then
            Dim WasteWaterPipe As WeltaVex.Objects.Pipe = CType(ps.PipeSystem, WeltaVex.Objects.Pipe)
            'Pipes by Diameter
            If Not p_RainAndRoofDrainsPipeslist.ContainsKey(WasteWaterPipe.Diameter) Then p_RainAndRoofDrainsPipeslist.Add(WasteWaterPipe.Diameter, 0)
            ' This per-diameter total gets the raw summed length, not the metre value stored in
            ' ht2.
            p_RainAndRoofDrainsPipeslist(WasteWaterPipe.Diameter) += l
            Using p_PipeEntity As Entity = p_doc.getEntity(ps)
                ' The starting pipe is cast to VacuumPipe to read FixingMode, so for rain drains
                ' ps must hold a VacuumPipe or the cast throws. The entity is disposed when the
                ' Using block ends.
                CollectRainDrainMaterial(p_system, l, WasteWaterPipe.Diameter, CType(WasteWaterPipe, WeltaVex.Objects.VacuumPipe).FixingMode, p_PipeEntity, p_RainAndRoofDrainsMaterial)
            End Using
        End If ' p_system = PipeSys.RainDrain
    End Sub

    '------------------------------------------------------------------ -
    'Name:   CollectRainDrainMaterial
    'Module: Rules 
    'Date : 03.08.2020
    'Description: Vertikalis csővezetékek rögzítésének meghatározása. A vertikális csőveztések közül csak kettő rögzítésére vonatkomznak az itt tárolt szabvány előírások:
    '             VDEL: Regular duty for high wall loads - Heavy duty. : Megnövelt mértékű rögzítés pl O-nyíláshoz vagy toiletteknél ahol nagy terhelésre számítnak, ezért
    '             itt kicsit kevesebbszer kellnek kötelezően alkalmazni rögzítő elemeket
    '             VDEM: Regular duty - Egyszerű vagy standard mértékű rögzítés. Egyemeletes épületnél 2m max 2 emeletnél 3 méterenként kell rögzítőt elhelyezni


    Public Shared Sub CollectRainDrainMaterial(ByVal p_System As PipeSys, ByVal p_PipeLength As Double, _
                                               ByVal p_PipeDiameter As String, _
                                               ByVal p_FixingMode As Integer, ByRef p_PipeEntity As Autodesk.AutoCAD.DatabaseServices.Entity, _
                                               ByRef p_RainAndRoofDrainsMaterial As RainAndRoofDrainsMaterial)
        If Not p_System = PipeSys.RainDrain Then Exit Sub
        ' p_PipeLength arrives in the drawing's length unit. The weld and rail rules use this
        ' metre value, while the support count below divides the raw length.
        Dim VDMEPipeUnitLength As Double = p_PipeLength / 1000 ' We are counting with meters in conditions
        Dim InInt As Double

        If Not p_RainAndRoofDrainsMaterial.m_dictDiamToPcs_Welds.ContainsKey(p_PipeDiameter) Then p_RainAndRoofDrainsMaterial.m_dictDiamToPcs_Welds.Add(p_PipeDiameter, 0)
        ' Welds are added only when the run is longer than one unit length, and whole units are
        ' counted. For example, with a unit length of 5 and a 12 m run, Floor(12/5) = 2 welds are
        ' added.
        If VDMEPipeUnitLength > RainAndRoofDrainsFixingRules.m_nVDPipeUnitLength Then p_RainAndRoofDrainsMaterial.m_dictDiamToPcs_Welds(p_PipeDiameter) += CInt(Math.Floor(VDMEPipeUnitLength / RainAndRoofDrainsFixingRules.m_nVDPipeUnitLength))

        If TypeOf p_PipeEntity Is Line Then
            ' The diameter string must convert to an integer that is a key of the support-distance
            ' table, or Item throws. For example, a length of 4500 and a distance of 1000 adds
            ' Floor(4.5) = 4 supports.
            Dim m_nVDEM As Integer = RainAndRoofDrainsFixingRules.m_dictSimpleSupportDistByDiam.Item(CInt(p_PipeDiameter))
            If Not p_RainAndRoofDrainsMaterial.m_dictDiamToPcs_VDEM.ContainsKey(p_PipeDiameter) Then p_RainAndRoofDrainsMaterial.m_dictDiamToPcs_VDEM.Add(p_PipeDiameter, 0)
            p_RainAndRoofDrainsMaterial.m_dictDiamToPcs_VDEM(p_PipeDiameter) += CInt(Math.Floor(p_PipeLength / m_nVDEM))
            ' Rails are counted only for a Line that PipeIsHorizontal reports as horizontal
            ' (result 1), and only when the run is longer than 0.5 m.
            If WeltaVex.WaterCalculation.Collect.PipeIsHorizontal(CType(p_PipeEntity, Autodesk.AutoCAD.DatabaseServices.Line), 46) = 1 Then
                InInt = WeltaVex.Drawing.DrawingManager.GetDiameterNum(CStr(p_PipeDiameter))
                If VDMEPipeUnitLength > 0.5 Then
                    ' The numeric diameter picks the rail band. Below 65 uses the DN40–DN63 rail,
                    ' below 95 uses DN75–DN90, and anything larger uses DN110–DN315. The metres
                    ' always go to the general total. FixingMode 0 also adds them to the
                    ' trapezoidal total and 1 to the concrete total; any other mode adds to
                    ' neither.
                    If InInt < 65 Then
                        p_RainAndRoofDrainsMaterial.m_dictRailTypeToPipeLength(RainAndRoofDrainsFixingRules.eVDSINByDN.eVDSIN2830T_DN40_DN63) += VDMEPipeUnitLength
                        If p_FixingMode = 0 Then
                            p_RainAndRoofDrainsMaterial.m_dictRailTypeToPipeLength_for_Trapezoidal(RainAndRoofDrainsFixingRules.eVDSINByDN.eVDSIN2830T_DN40_DN63) += VDMEPipeUnitLength
                        ElseIf p_FixingMode = 1 Then
                            p_RainAndRoofDrainsMaterial.m_dictRailTypeToPipeLength_for_Concrete(RainAndRoofDrainsFixingRules.eVDSINByDN.eVDSIN2830T_DN40_DN63) += VDMEPipeUnitLength
                        End If
                    ElseIf InInt < 95 Then
                        p_RainAndRoofDrainsMaterial.m_dictRailTypeToPipeLength(RainAndRoofDrainsFixingRules.eVDSINByDN.eVDSIN3840T_DN75_DN90) += VDMEPipeUnitLength
                        If p_FixingMode = 0 Then
                            p_RainAndRoofDrainsMaterial.m_dictRailTypeToPipeLength_for_Trapezoidal(RainAndRoofDrainsFixingRules.eVDSINByDN.eVDSIN3840T_DN75_DN90) += VDMEPipeUnitLength
                        ElseIf p_FixingMode = 1 Then
                            p_RainAndRoofDrainsMaterial.m_dictRailTypeToPipeLength_for_Concrete(RainAndRoofDrainsFixingRules.eVDSINByDN.eVDSIN3840T_DN75_DN90) += VDMEPipeUnitLength
                        End If
                    Else
                        p_RainAndRoofDrainsMaterial.m_dictRailTypeToPipeLength(RainAndRoofDrainsFixingRules.eVDSINByDN.eVDSIN3840T_DN110_DN315) += VDMEPipeUnitLength
                        If p_FixingMode = 0 Then
                            p_RainAndRoofDrainsMaterial.m_dictRailTypeToPipeLength_for_Trapezoidal(RainAndRoofDrainsFixingRules.eVDSINByDN.eVDSIN3840T_DN110_DN315) += VDMEPipeUnitLength
                        ElseIf p_FixingMode = 1 Then
                            p_RainAndRoofDrainsMaterial.m_dictRailTypeToPipeLength_for_Concrete(RainAndRoofDrainsFixingRules.eVDSINByDN.eVDSIN3840T_DN110_DN315) += VDMEPipeUnitLength
                        End If
                    End If ' InInt < 65
                End If ' VDMEPipeUnitLength > 0.5
            End If 'horizontal line!
        End If
    End Sub


    Public Shared Sub AddPipes(ByRef qt As QueryTable, ByVal p_system As PipeSys, ByVal p_bCollectPipeInCoil As Boolean, ByRef pipes As Hashtable, ByRef p_fittings As Generic.Dictionary(Of String, Generic.Dictionary(Of String, Integer)), ByRef p_fittings_data As Generic.Dictionary(Of String, Generic.List(Of String)), _
                               ByRef p_RainAndRoofDrainsPipeslist As Generic.Dictionary(Of String, Double), ByRef p_RainAndRoofDrainsPipeslistInfo As SortedDictionary(Of Double, String()), _
                               ByRef p_RainAndRoofDrainsMaterial As RainAndRoofDrainsMaterial)
        ' With no pipes, no heading or rows are written. Otherwise a blank row and a bold "Pipes"
        ' heading come before makePipeList, which gets this call's fixed flag values and passes
        ' the caller's fitting and rain-drain collections through.
        If pipes.Count > 0 Then
            qt.BlankRow()
            qt.AddBoldRow(Convert.ToString("Pipes", System.Globalization.CultureInfo.CurrentUICulture), Nothing)
            ListOfResources_MakePipeList.makePipeList(qt, _
                        p_system, _
                        p_bCollectPipeInCoil, _
                        pipes, _
                        False, _
                        False, _
                        False, _
                        True, _
                        p_fittings, _
                        p_fittings_data, _
                        False, _
                        Nothing, _
                        Nothing, _
                        Nothing, _
                        p_RainAndRoofDrainsPipeslist, _
                        p_RainAndRoofDrainsPipeslistInfo, _
                        p_RainAndRoofDrainsMaterial)
        End If
    End Sub

End Class 'ListOfResources_PipeHelpers
