' Computes the hydraulic values for floor-heating circuits and dry/wet groups fed by floor-heating
' manifolds, then sets each manifold's valve positions so that every outlet reaches the pressure
' drop of its worst outlet. The public FHCalc() joins pipes, clears old error marks and passes a
' DocumentReplacer to FHCalc(doc, ...), which runs the stages in a fixed order: numbering, walking
' each manifold's system-6 chains to find its members, collecting each member's pipes, computing
' group flows and pressure drops, then per-pipe values, then per-outlet sums, and finally valves
' and store(). The stages share data only through the instance's dictionaries and lists, which are
' only ever added to. Later stages look elements up with Item, which throws for an element an
' earlier stage did not register. Heating or cooling is decided per manifold by fhm_heatingcount
' and carried in the shared h_or_c flag.
Option Compare Text
Imports System.Math
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports WeltaVex.ProjectMan
Imports WeltaVex.Objects
Imports WeltaVex.Calculations

Public Class FloorHeatingCalc
    ''' <summary>
    ''' Maps each document in which an error was shown to that document's name. Every error path
    ''' adds to it behind a ContainsKey check, so each document appears at most once.
    ''' </summary>
    Dim httemp As New Hashtable

    'Ebben tároljuk az eddig vizsgált pipesystemeket
    Dim checkedelements As New List(Of PipeSystemReplacer)

    'az összes vízvezeték lista
    Dim waterPipeList As New List(Of PipeSystemReplacer)

    'a szelep állások szótárja
    Dim availableValvePositions() As Double = {0.25, 0.5, 1, 1.5, 2, 2.5}

    'Az út minden egyes pipesystemjét tartalmazza, és hozzá a nyomásesést.
    Dim psr_connections As New Dictionary(Of PipeSystemReplacer, Dictionary(Of ConnectionReplacer, Double))

    'Manifoldból kiinduló utak, ellenállás összegűk.
    Dim manifold_connectionindex_resistance As New Dictionary(Of PipeSystemReplacer, _
                                             Dictionary(Of Integer, Double))
    ''' <summary>
    ''' Per manifold and outlet connection index, holds a running total of lengths along that
    ''' outlet's circuit. ListInit seeds it with the first pipe's Length, or 0 for a fitting.
    ''' PressureCollectRecursive then adds each water pipe's Length, and adds floor-heating and
    ''' group lengths multiplied by 1000. The manifold_connectionindex_* tables that follow are
    ''' keyed the same way, and together they supply the columns passed to SetValve.
    ''' </summary>
    Dim manifold_connectionindex_sumpipelength As New Dictionary(Of PipeSystemReplacer, _
                                      Dictionary(Of Integer, Double))

    ''' <summary>
    ''' Text columns start as "" and numeric ones as 0 through ListInit. The loop and branch error
    ''' paths reset every column of the affected outlet to these defaults.
    ''' </summary>
    Dim manifold_connectionindex_diameter As New Dictionary(Of PipeSystemReplacer, _
                                      Dictionary(Of Integer, String))
    ''' <summary>
    ''' Holds the heating element's pipe length as text rounded to two decimals. It differs from
    ''' sumpipelength, which is the scaled total of the whole outlet.
    ''' </summary>
    Dim manifold_connectionindex_PLength As New Dictionary(Of PipeSystemReplacer, _
                                  Dictionary(Of Integer, String))

    ''' <summary>
    ''' For a floor heating this is its property 1. For a group, the names of all its property pairs
    ''' are joined with "; ".
    ''' </summary>
    Dim manifold_connectionindex_roomname As New Dictionary(Of PipeSystemReplacer, _
                                  Dictionary(Of Integer, String))
    ''' <summary>
    ''' For a group, room numbers are joined with "; " in the order of the group's property pairs.
    ''' On an exception only this column is cleared.
    ''' </summary>
    Dim manifold_connectionindex_roomnumber As New Dictionary(Of PipeSystemReplacer, _
                                  Dictionary(Of Integer, String))
    ''' <summary>
    ''' Stores the FloorHandle of the element the outlet feeds.
    ''' </summary>
    Dim manifold_connectionindex_floor As New Dictionary(Of PipeSystemReplacer, _
                                  Dictionary(Of Integer, String))

    ''' <summary>
    ''' Holds the outlet flow. A floor heating gives its CircleFlow; a group circuit gives
    ''' GetValue's mode-dependent total "Flow".
    ''' </summary>
    Dim manifold_connectionindex_flow As New Dictionary(Of PipeSystemReplacer, _
                                  Dictionary(Of Integer, Double))
    ''' <summary>
    ''' A floor heating gives its HeatingPower. A group circuit gives GetPower's heating or cooling
    ''' value, chosen by the manifold mode.
    ''' </summary>
    Dim manifold_connectionindex_power As New Dictionary(Of PipeSystemReplacer, _
                                  Dictionary(Of Integer, Double))

    ''' <summary>
    ''' For a floor heating this is the CirclePower that FHCalc derives from HeatingPower plus a
    ''' per-length addition. For a group it repeats the GetPower value.
    ''' </summary>
    Dim manifold_connectionindex_circlepower As New Dictionary(Of PipeSystemReplacer, _
                                  Dictionary(Of Integer, Double))

    ''' <summary>
    ''' Holds the text of fh.Distance for floor heating, or of GetDistance's integer for a group
    ''' circuit.
    ''' </summary>
    Dim manifold_connectionindex_distance As New Dictionary(Of PipeSystemReplacer, _
                                  Dictionary(Of Integer, String))
    ''' <summary>
    ''' Stored as "supply/return". Group values are rounded to two decimals and use the cooling
    ''' temperatures when the manifold has no heating member.
    ''' </summary>
    Dim manifold_connectionindex_temperatures As New Dictionary(Of PipeSystemReplacer, _
                                      Dictionary(Of Integer, String))

    'Key: Manifold, Value: (fh or dwg, whichcircle), Connection Replacer
    Dim fhm_fhordwg_whichcircle_cr_new As _
        New Dictionary(Of Objects.FloorHeatingManifold, Dictionary(Of Floorheating_Or_DrywetGroup, ConnectionReplacer))

    'Key: Víz-fűtési rendszer Replacer, Value: Fűtés-hűtés csoport
    Dim psr_fhordwg As New Dictionary(Of PipeSystemReplacer, Objects.PipeSystem)

    'Visszatudjuk keresni dwgPS => whichcircle értéképen
    Dim psr_dwg_whichcircle As New Dictionary(Of PipeSystemReplacer, Integer)

    ''' <summary>
    ''' Keyed by the floor heating or group PipeSystem (not its replacer) and by circuit index.
    ''' Holds the summed water pipe Length divided by 1000, as found by PipeElemensCollecting.
    ''' FHCalc reads only circuit 0 of a floor heating.
    ''' </summary>
    Dim fh_pipelength As New Dictionary(Of Objects.PipeSystem, Dictionary(Of Integer, Double))

    ''' <summary>
    ''' SetValue writes here for every element that is not a FloorHeating, keyed by element and
    ''' circuit. A floor heating receives the same values through its own SetValue instead.
    ''' </summary>
    Dim dwg_circle_flow As New Dictionary(Of Objects.PipeSystem, Dictionary(Of Integer, Double))

    ''' <summary>
    ''' Holds the valve position chosen for each group circuit in FHCalc's valve stage. It is filled
    ''' the same way as dwg_circle_flow.
    ''' </summary>
    Dim dwg_circle_valvepositions As New Dictionary(Of Objects.PipeSystem, Dictionary(Of Integer, Double))

    'Az egész dokumentumból összegyüjtött fűtési-hűtési manifoldok, fűtési körök és dry wet groupok gyűjött tárolása.
    Dim doc_fhm_list As New List(Of PipeSystemReplacer)
    ''' <summary>
    ''' Lists the floor heatings reached from manifolds whose collection walk finished without
    ''' error. They are appended without a duplicate check.
    ''' </summary>
    Dim doc_fh_list As New List(Of PipeSystemReplacer)
    ''' <summary>
    ''' Several outlets can reach the same wet group, so a Contains check keeps one entry per group.
    ''' </summary>
    Dim doc_dwg_list As New List(Of PipeSystemReplacer)

    'Key: FH vagy DWG, Value: FHM
    Dim dwgorfh_fhm As New Dictionary(Of Objects.PipeSystem, PipeSystemReplacer)
    ''' <summary>
    ''' Per manifold replacer, counts the heating members found by FHM_FH_DWGCollectRecursive. Every
    ''' floor heating counts, but a group counts only when its Heating flag is set. Above 0 puts
    ''' every member into heating mode in GetCirclePower, GetPower, GetValue("Flow") and
    ''' PipeValuesCalc; 0 means cooling. Example: a cooling-only dry group and one floor heating
    ''' give 1, so the dry group's HeatingPower is used.
    ''' </summary>
    Dim fhm_heatingcount As New Dictionary(Of PipeSystemReplacer, Integer)

    ''' <summary>
    ''' False means heating and True means cooling. GetCirclePower only ever sets it to True, so
    ''' PipeValuesCalc reassigns it from fhm_heatingcount before each pipe's temperature lookups.
    ''' PressureCollectRecursive declares a local of the same name that hides this field.
    ''' </summary>
    Dim h_or_c As Boolean = False

    ''' <summary>
    ''' Öves összefüggéssel visszaadja adott szelep állás és térfogatáram esetén a nyomásesést.
    ''' </summary>
    ''' <param name="valveValue">Szelep állás</param>
    ''' <param name="flowRate">Térfogatáram (m^3/h)</param>
    ''' <returns>Nyomásesés (kPa)</returns>
    Public Shared Function GetPressureDrop(ByVal valveValue As Double, ByVal flowRate As Double) As Double
        ' With every Y equal to 1, the exponent 2 turns the result into (flowRate / X)^2 for the
        ' chosen position.
        Dim powerNumber As Double = 2
        ' Starts larger than any realistic gap, so the first key always wins the first comparison.
        ' If valveValue is more than 1000 away from every key, med stays 0, which is not a key,
        ' and Item then throws.
        Dim difference As Double = 1000
        Dim med As Double = 0
        ' Each key is a valve position, X is the flow divisor and Y the multiplier. Example:
        ' position 2.5 with flowRate 19.005 gives 1 * (19.005 / 38.01)^2 = 0.25.
        Dim valvePositions As New Dictionary(Of Double, PointF)
        valvePositions.Add(0.25, New PointF(10, 1))
        valvePositions.Add(0.5, New PointF(16.5, 1))
        valvePositions.Add(1, New PointF(27.5, 1))
        valvePositions.Add(1.5, New PointF(1000, 1000))
        valvePositions.Add(2, New PointF(35.9, 1))
        valvePositions.Add(2.5, New PointF(38.01, 1))
        'Kiválaszatja a legközelebbi szelep állást
        For Each valvePosition As Double In valvePositions.Keys
            ' The strict less-than keeps the key met first when two keys are equally near. So
            ' 0.75, which lies midway between 0.5 and 1, selects whichever of them is enumerated
            ' first.
            If Abs(valvePosition - valveValue) < difference Then
                difference = Abs(valvePosition - valveValue)
                med = valvePosition
            End If
        Next
        'Visszaadja a nyomásesést
        Return valvePositions.Item(med).Y * (flowRate / valvePositions.Item(med).X) ^ (powerNumber)
    End Function

    ''' <summary>
    ''' Ensures every per-outlet column table has a dictionary for the manifold and an entry for
    ''' connection index ind. PressureCollectRecursive can then read and add to .Item(ind) without a
    ''' KeyNotFoundException. Existing entries are left alone, so only the first call for an index
    ''' sets sumpipelength to val; the other columns start at "" or 0. Resistance and
    ''' psr_connections are not touched here; PressureCollect seeds them itself.
    ''' </summary>
    Private Sub ListInit(ByVal psr As PipeSystemReplacer, ByVal ind As Integer, _
                         ByVal val As Double)


        If Not manifold_connectionindex_sumpipelength.ContainsKey(psr) Then
            manifold_connectionindex_sumpipelength.Add(psr, New Dictionary(Of Integer, Double))
        End If
        If Not manifold_connectionindex_sumpipelength.Item(psr).ContainsKey(ind) Then
            manifold_connectionindex_sumpipelength.Item(psr).Add(ind, val)
        End If

        If Not manifold_connectionindex_diameter.ContainsKey(psr) Then
            manifold_connectionindex_diameter.Add(psr, New Dictionary(Of Integer, String))
        End If
        If Not manifold_connectionindex_diameter.Item(psr).ContainsKey(ind) Then
            manifold_connectionindex_diameter.Item(psr).Add(ind, "")
        End If

        If Not manifold_connectionindex_PLength.ContainsKey(psr) Then
            manifold_connectionindex_PLength.Add(psr, New Dictionary(Of Integer, String))
        End If
        If Not manifold_connectionindex_PLength.Item(psr).ContainsKey(ind) Then
            manifold_connectionindex_PLength.Item(psr).Add(ind, "")
        End If

        If Not manifold_connectionindex_roomname.ContainsKey(psr) Then
            manifold_connectionindex_roomname.Add(psr, New Dictionary(Of Integer, String))
        End If
        If Not manifold_connectionindex_roomname.Item(psr).ContainsKey(ind) Then
            manifold_connectionindex_roomname.Item(psr).Add(ind, "")
        End If

        If Not manifold_connectionindex_roomnumber.ContainsKey(psr) Then
            manifold_connectionindex_roomnumber.Add(psr, New Dictionary(Of Integer, String))
        End If
        If Not manifold_connectionindex_roomnumber.Item(psr).ContainsKey(ind) Then
            manifold_connectionindex_roomnumber.Item(psr).Add(ind, "")
        End If

        If Not manifold_connectionindex_floor.ContainsKey(psr) Then
            manifold_connectionindex_floor.Add(psr, New Dictionary(Of Integer, String))
        End If
        If Not manifold_connectionindex_floor.Item(psr).ContainsKey(ind) Then
            manifold_connectionindex_floor.Item(psr).Add(ind, "")
        End If

        If Not manifold_connectionindex_flow.ContainsKey(psr) Then
            manifold_connectionindex_flow.Add(psr, New Dictionary(Of Integer, Double))
        End If
        If Not manifold_connectionindex_flow.Item(psr).ContainsKey(ind) Then
            manifold_connectionindex_flow.Item(psr).Add(ind, 0)
        End If

        If Not manifold_connectionindex_power.ContainsKey(psr) Then
            manifold_connectionindex_power.Add(psr, New Dictionary(Of Integer, Double))
        End If
        If Not manifold_connectionindex_power.Item(psr).ContainsKey(ind) Then
            manifold_connectionindex_power.Item(psr).Add(ind, 0)
        End If

        If Not manifold_connectionindex_distance.ContainsKey(psr) Then
            manifold_connectionindex_distance.Add(psr, New Dictionary(Of Integer, String))
        End If
        If Not manifold_connectionindex_distance.Item(psr).ContainsKey(ind) Then
            manifold_connectionindex_distance.Item(psr).Add(ind, "")
        End If

        If Not manifold_connectionindex_temperatures.ContainsKey(psr) Then
            manifold_connectionindex_temperatures.Add(psr, New Dictionary(Of Integer, String))
        End If
        If Not manifold_connectionindex_temperatures.Item(psr).ContainsKey(ind) Then
            manifold_connectionindex_temperatures.Item(psr).Add(ind, "")
        End If

        ' The circle power column is created last but is read like the others. A new column needs
        ' an entry here, in both reset blocks of PressureCollectRecursive, and in both SetValve
        ' calls.
        If Not manifold_connectionindex_circlepower.ContainsKey(psr) Then
            manifold_connectionindex_circlepower.Add(psr, New Dictionary(Of Integer, Double))
        End If
        If Not manifold_connectionindex_circlepower.Item(psr).ContainsKey(ind) Then
            manifold_connectionindex_circlepower.Item(psr).Add(ind, 0)
        End If

    End Sub

    ''' <summary>
    ''' Routes a computed value to where it is kept. A FloorHeating stores any param itself. Other
    ''' elements keep only "CircleFlow" and "ValvePosition", in per-circuit dictionaries, and
    ''' silently drop every other param. Option Compare Text makes these param tests
    ''' case-insensitive.
    ''' </summary>
    Private Sub SetValue(ByVal ps As Objects.PipeSystem, ByVal psr As PipeSystemReplacer, _
                         ByVal param As String, ByVal value As Double, Optional ByVal whichcircle As Integer = -1)
        If TypeOf ps Is Objects.FloorHeating Then
            Dim fh = DirectCast(ps, Objects.FloorHeating)
            fh.SetValue(param, value)
        ElseIf param = "CircleFlow" Then
            If Not dwg_circle_flow.ContainsKey(ps) Then
                dwg_circle_flow.Add(ps, New Dictionary(Of Integer, Double))
            End If
            ' A given replacer's registered circuit overrides whichcircle. PipeValuesCalc passes
            ' the pipe's replacer, while FHCalc passes Nothing with an explicit circuit. A
            ' replacer that PipeElemensCollecting never registered makes Item throw.
            If psr IsNot Nothing Then
                whichcircle = psr_dwg_whichcircle.Item(psr)
            End If
            ' Keeps one slot per circuit and overwrites it on later calls. For a circuit made of
            ' several system-6 pipes, the last pipe processed therefore wins.
            If Not dwg_circle_flow.Item(ps).ContainsKey(whichcircle) Then
                dwg_circle_flow.Item(ps).Add(whichcircle, 0)
            End If
            dwg_circle_flow.Item(ps).Item(whichcircle) = value
        ElseIf param = "ValvePosition" Then
            If Not dwg_circle_valvepositions.ContainsKey(ps) Then
                dwg_circle_valvepositions.Add(ps, New Dictionary(Of Integer, Double))
            End If
            If psr IsNot Nothing Then
                whichcircle = psr_dwg_whichcircle.Item(psr)
            End If
            If Not dwg_circle_valvepositions.Item(ps).ContainsKey(whichcircle) Then
                dwg_circle_valvepositions.Item(ps).Add(whichcircle, 0)
            End If
            dwg_circle_valvepositions.Item(ps).Item(whichcircle) = value
        End If
    End Sub

    ''' <summary>
    ''' A floor heating has its own supply temperature; every other element reads the project
    ''' forward value, for cooling or heating by the flag. Only AutoCAD runtime exceptions fall back
    ''' to 0, so a property CDbl cannot convert still throws. A zero supply-return difference makes
    ''' the flow formulas divide by zero, which gives an infinite or NaN Double rather than an
    ''' exception.
    ''' </summary>
    Private Function GetSupplyTemp(ByVal ps As Objects.PipeSystem, _
                                   Optional ByVal cooling As Boolean = False) As Double
        If TypeOf (ps) Is Objects.FloorHeating Then
            Dim fh = DirectCast(ps, Objects.FloorHeating)
            Return fh.SupplyTemp
        Else
            Try
                If cooling Then
                    Return CDbl(ProjectManager.Instance.Project.GetProperty("CC_Forw"))
                Else
                    Return CDbl(ProjectManager.Instance.Project.GetProperty("FH_Forw"))
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Return 0
            End Try
        End If
    End Function
    ''' <summary>
    ''' Mirrors GetSupplyTemp for the return side, with the same 0 fallback. Callers always pair the
    ''' two, so both calls must pass the same cooling flag.
    ''' </summary>
    Private Function GetReturnTemp(ByVal ps As Objects.PipeSystem, _
                                   Optional ByVal cooling As Boolean = False) As Double
        If TypeOf (ps) Is Objects.FloorHeating Then
            Dim fh = DirectCast(ps, Objects.FloorHeating)
            Return fh.ReturnTemp
        Else
            Try
                If cooling Then
                    Return CDbl(ProjectManager.Instance.Project.GetProperty("CC_Bacw"))
                Else
                    Return CDbl(ProjectManager.Instance.Project.GetProperty("FH_Bacw"))
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Return 0
            End Try
        End If
    End Function

    ''' <summary>
    ''' Returns the power used to size one circuit's flow. A floor heating uses CirclePower, which
    ''' FHCalc must already have set. A dry group or one-circuit wet group uses group or
    ''' first-circuit power. A multi-circuit wet group takes its circuit from cindex when psr is
    ''' Nothing, otherwise from psr's registered circuit. The mode follows the manifold's heating
    ''' count, so ps must be in dwgorfh_fhm. Choosing cooling also sets h_or_c.
    ''' </summary>
    Private Function GetCirclePower(ByVal ps As Objects.PipeSystem, ByVal psr As PipeSystemReplacer, _
                             Optional ByVal cindex As Integer = -1) As Double
        If TypeOf ps Is Objects.FloorHeating Then
            Dim fh = DirectCast(ps, Objects.FloorHeating)
            Return fh.CirclePower
        ElseIf TypeOf (ps) Is Objects.DryGroup OrElse _
        (TypeOf ps Is Objects.WetGroup AndAlso DirectCast(ps, Objects.WetGroup).CircuitCount = 1) Then
            If TypeOf ps Is Objects.DryGroup Then
                ' The dry group is read through the DryWetGroup base, the same type whose
                ' HeatingPower and CoolingPower flowCalculation reads.
                Dim dg = DirectCast(ps, Objects.DryWetGroup)

                'ha fűtés
                If fhm_heatingcount.Item(dwgorfh_fhm.Item(ps)) > 0 Then
                    Return dg.HeatingPower
                Else
                    h_or_c = True
                    Return dg.CoolingPower
                End If

            Else
                Dim wg = DirectCast(ps, Objects.WetGroup)

                'ha fűtés
                If fhm_heatingcount.Item(dwgorfh_fhm.Item(ps)) > 0 Then
                    Return wg.Circuits(0).HPower
                Else
                    h_or_c = True
                    Return wg.Circuits(0).CPower
                End If

            End If
        Else
            ' FHCalc's SumPower loop calls with psr Nothing and the stored circuit. PipeValuesCalc
            ' calls with the pipe's replacer.
            If psr Is Nothing Then
                Try
                    Dim wg = DirectCast(ps, Objects.WetGroup)

                    'ha fűtés
                    If fhm_heatingcount.Item(dwgorfh_fhm.Item(ps)) > 0 Then
                        Return wg.Circuits(cindex).HPower
                    Else
                        h_or_c = True
                        Return wg.Circuits(cindex).CPower
                    End If

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                End Try
            Else
                Dim wg = DirectCast(ps, Objects.WetGroup)

                'ha fűtés
                If fhm_heatingcount.Item(dwgorfh_fhm.Item(ps)) > 0 Then
                    Return wg.Circuits(psr_dwg_whichcircle.Item(psr)).HPower
                Else
                    h_or_c = True
                    Return wg.Circuits(psr_dwg_whichcircle.Item(psr)).CPower
                End If

            End If
        End If
        ' Reached only after an AutoCAD runtime exception in the cindex branch. The circuit then
        ' contributes 0 to the manifold's SumPower.
        Return 0
    End Function
    ''' <summary>
    ''' Has the same branch structure as GetCirclePower. It chooses heating or cooling per element
    ''' by comparing that element's own HPressureDrop and CPressureDrop, taking heating only when it
    ''' is strictly larger, instead of using the manifold's heating count. It also sets h_or_c
    ''' whenever cooling is chosen.
    ''' </summary>
    Private Function GetCirclePowerOLD(ByVal ps As Objects.PipeSystem, ByVal psr As PipeSystemReplacer, _
                                Optional ByVal cindex As Integer = -1) As Double
        If TypeOf ps Is Objects.FloorHeating Then
            Dim fh = DirectCast(ps, Objects.FloorHeating)
            Return fh.CirclePower
        ElseIf TypeOf (ps) Is Objects.DryGroup OrElse _
        (TypeOf ps Is Objects.WetGroup AndAlso DirectCast(ps, Objects.WetGroup).CircuitCount = 1) Then
            If TypeOf ps Is Objects.DryGroup Then
                Dim dg = DirectCast(ps, Objects.DryGroup)

                'ha fűtés a "mérvadó"
                If dg.HPressureDrop > dg.CPressureDrop Then
                    Return dg.HeatingPower
                Else
                    h_or_c = True
                    Return dg.CoolingPower
                End If

            Else
                Dim wg = DirectCast(ps, Objects.WetGroup)

                'ha fűtés a "mérvadó"
                If wg.Circuits(0).HPressureDrop > wg.Circuits(0).CPressureDrop Then
                    Return wg.Circuits(0).HPower
                Else
                    h_or_c = True
                    Return wg.Circuits(0).CPower
                End If

            End If
        Else
            If psr Is Nothing Then
                Try
                    Dim wg = DirectCast(ps, Objects.WetGroup)
                    'ha fűtés a "mérvadó"
                    If wg.Circuits(cindex).HPressureDrop > wg.Circuits(cindex).CPressureDrop Then
                        Return wg.Circuits(cindex).HPower
                    Else
                        h_or_c = True
                        Return wg.Circuits(cindex).CPower
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception

                End Try

            Else
                Dim wg = DirectCast(ps, Objects.WetGroup)
                'ha fűtés a "mérvadó"
                If wg.Circuits(psr_dwg_whichcircle.Item(psr)).HPressureDrop > _
                wg.Circuits(psr_dwg_whichcircle.Item(psr)).CPressureDrop Then
                    Return wg.Circuits(psr_dwg_whichcircle.Item(psr)).HPower
                Else
                    h_or_c = True
                    Return wg.Circuits(psr_dwg_whichcircle.Item(psr)).CPower
                End If
            End If
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Returns the power shown in an outlet's power column. A floor heating returns 0, because its
    ''' caller reads HeatingPower directly. Otherwise it returns a dry group's whole-group power, or
    ''' wet group circuit wc's power, heating or cooling by the manifold mode. For a wet group, wc
    ''' must be a valid circuit index.
    ''' </summary>
    Private Function GetPower(ByVal ps As Objects.PipeSystem, _
                              ByVal psr As PipeSystemReplacer, _
                              Optional ByVal wc As Integer = -1) As Double
        If TypeOf ps Is Objects.FloorHeating Then
            Return 0
        ElseIf TypeOf (ps) Is Objects.DryGroup Then
            Dim dg = DirectCast(ps, Objects.DryGroup)
            If fhm_heatingcount.Item(dwgorfh_fhm.Item(ps)) > 0 Then
                Return dg.HeatingPower
            Else
                Return dg.CoolingPower
            End If
        Else
            Dim wg = DirectCast(ps, Objects.WetGroup)
            If fhm_heatingcount.Item(dwgorfh_fhm.Item(ps)) > 0 Then
                Return wg.Circuits(wc).HPower
            Else
                Return wg.Circuits(wc).CPower
            End If
        End If

    End Function

    ''' <summary>
    ''' Reads one named hydraulic value of an element and circuit. For a floor heating, all three
    ''' flow names map to Flow. Any name not handled returns 0, because a VB function that ends
    ''' without Return yields the Double default. Group flows are totals: the stored per-register
    ''' flow times the register count.
    ''' </summary>
    Private Function GetValue(ByVal ps As Objects.PipeSystem, ByVal wc As Integer, _
                              ByVal param As String) As Double
        If TypeOf ps Is Objects.FloorHeating Then
            If param = "Flow" OrElse param = "HFlow" OrElse param = "CFlow" Then
                Dim fh = DirectCast(ps, Objects.FloorHeating)
                Return fh.Flow
            ElseIf param = "PressureDrop" Then
                Dim fh = DirectCast(ps, Objects.FloorHeating)
                Return fh.PressureDrop
            End If
        Else
            If param = "HFlow" Then
                If TypeOf (ps) Is Objects.DryGroup Then
                    Dim dg = DirectCast(ps, Objects.DryGroup)
                    ' Example: HFlow 0.05 per register with RegisterCount 3 returns 0.15.
                    ' pressuredropCalculation divides by RegisterCount again to recover the
                    ' per-register value.
                    Return dg.HFlow * dg.RegisterCount
                Else
                    Dim wg = DirectCast(ps, Objects.WetGroup)
                    Return wg.Circuits(wc).HFlow * wg.Circuits(wc).Register
                End If
            ElseIf param = "CFlow" Then

                If TypeOf (ps) Is Objects.DryGroup Then
                    Dim dg = DirectCast(ps, Objects.DryGroup)
                    Return dg.CFlow * dg.RegisterCount
                Else
                    Dim wg = DirectCast(ps, Objects.WetGroup)
                    Return wg.Circuits(wc).CFlow * wg.Circuits(wc).Register
                End If
            ElseIf param = "Flow" Then
                ' Unlike "HFlow" and "CFlow", "Flow" chooses by manifold mode, so the group must
                ' already be registered in dwgorfh_fhm.
                If TypeOf (ps) Is Objects.DryGroup Then
                    Dim dg = DirectCast(ps, Objects.DryGroup)
                    If fhm_heatingcount.Item(dwgorfh_fhm.Item(ps)) > 0 Then
                        Return dg.HFlow * dg.RegisterCount
                    Else
                        Return dg.CFlow * dg.RegisterCount
                    End If
                Else
                    Dim wg = DirectCast(ps, Objects.WetGroup)
                    If fhm_heatingcount.Item(dwgorfh_fhm.Item(ps)) > 0 Then
                        Return wg.Circuits(wc).HFlow * wg.Circuits(wc).Register
                    Else
                        Return wg.Circuits(wc).CFlow * wg.Circuits(wc).Register
                    End If
                End If
            ElseIf param = "PressureDrop" Then

                ' Does not depend on the manifold mode: it returns the larger of the heating and
                ' cooling drops. Example: HPressureDrop 12 and CPressureDrop 9 give 12.
                If TypeOf (ps) Is Objects.DryGroup Then
                    Dim dg = DirectCast(ps, Objects.DryGroup)
                    If dg.HPressureDrop > dg.CPressureDrop Then
                        Return dg.HPressureDrop
                    Else
                        Return dg.CPressureDrop
                    End If
                Else
                    Dim wg = DirectCast(ps, Objects.WetGroup)
                    If wg.Circuits(wc).HPressureDrop > wg.Circuits(wc).CPressureDrop Then
                        Return wg.Circuits(wc).HPressureDrop
                    Else
                        Return wg.Circuits(wc).CPressureDrop
                    End If
                End If
            ElseIf param = "HPressureDrop" Then

                If TypeOf (ps) Is Objects.DryGroup Then
                    Dim dg = DirectCast(ps, Objects.DryGroup)
                    Return dg.HPressureDrop
                Else
                    Dim wg = DirectCast(ps, Objects.WetGroup)
                    Return wg.Circuits(wc).HPressureDrop
                End If
            ElseIf param = "CPressureDrop" Then

                If TypeOf (ps) Is Objects.DryGroup Then
                    Dim dg = DirectCast(ps, Objects.DryGroup)
                    Return dg.CPressureDrop
                Else
                    Dim wg = DirectCast(ps, Objects.WetGroup)
                    Return wg.Circuits(wc).CPressureDrop
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Supplies the pipe-distance column. A floor heating's Distance is rounded with Math.Round's
    ''' default to-even rule, so 12.5 gives 12. Any dry group gives a fixed 75, and a wet group
    ''' gives its circuit's PipeDist.
    ''' </summary>
    Private Function GetDistance(ByVal ps As Objects.PipeSystem, ByVal wc As Integer) As Integer
        If TypeOf ps Is Objects.FloorHeating Then
            Dim fh = DirectCast(ps, Objects.FloorHeating)
            Return CInt(Math.Round(fh.Distance, 0))
        ElseIf TypeOf (ps) Is Objects.DryGroup Then
            Return 75
        Else
            Dim wg = DirectCast(ps, Objects.WetGroup)
            Return wg.Circuits(wc).PipeDist
        End If
    End Function

    ''' <summary>
    ''' Walks breadth-first from one floor heating or group through the pipes of its circuits. For
    ''' each element reached it records the owner (psr_fhordwg) and the circuit
    ''' (psr_dwg_whichcircle). Water pipes also go into waterPipeList and add to the owner's
    ''' per-circuit length. Manifolds, floor heatings and groups are never entered as neighbours. It
    ''' returns 0 after showing an error at the first unconnected connection, and 1 otherwise.
    ''' Unknown elements are reported without stopping the walk.
    ''' </summary>
    Private Function PipeElemensCollecting(ByVal doc As DocumentReplacer, ByVal fhpsr As PipeSystemReplacer) As Integer
        Dim fhps = fhpsr.PipeSystem
        Dim temppsrlist As New List(Of PipeSystemReplacer)

        ' The start element's connections seed the first round. The circuit is connection index \
        ' 2, so connections 0 and 1 belong to circuit 0 and index 5 to circuit 2. The first
        ' registration of a neighbour wins.
        For Each cr In fhpsr.Connections
            If cr.Connection.Connected.Value = 0 Then
                doc.showError(fhpsr, "Nincs csatlakoztatva egy objektum!")
                Return 0
            Else
                If cr.Connected IsNot Nothing Then
                    temppsrlist.Add(cr.Connected)

                    If Not psr_dwg_whichcircle.ContainsKey(cr.Connected) Then
                        psr_dwg_whichcircle.Add(cr.Connected, cr.Connection.Index \ 2)
                    End If
                End If
            End If
        Next

        ' Each round builds the next frontier from the current one. psr_fhordwg also serves as the
        ' visited set, so an element mapped earlier, even by another owner, is not expanded into
        ' again.
        While temppsrlist.Count > 0
            Dim tempconnectionlist As New List(Of PipeSystemReplacer)
            For Each psr As PipeSystemReplacer In temppsrlist
                ' An element already owned keeps its first owner, and its length is not added a
                ' second time.
                If Not psr_fhordwg.ContainsKey(psr) Then
                    'fh_pipelength
                    If TypeOf psr.PipeSystem Is Objects.WaterPipe Then
                        waterPipeList.Add(psr)

                        ' Pipe Length is divided by 1000 before it is added. Creating the inner
                        ' dictionary also creates this circuit's slot, so the next check only adds
                        ' slots for further circuits.
                        If Not fh_pipelength.ContainsKey(fhps) Then
                            fh_pipelength.Add(fhps, New Dictionary(Of Integer, Double))
                            fh_pipelength.Item(fhps).Add(psr_dwg_whichcircle.Item(psr), 0)
                        End If
                        If Not fh_pipelength.Item(fhps).ContainsKey(psr_dwg_whichcircle.Item(psr)) Then
                            fh_pipelength.Item(fhps).Add(psr_dwg_whichcircle.Item(psr), 0)
                        End If
                        fh_pipelength.Item(fhps).Item(psr_dwg_whichcircle.Item(psr)) = _
                            fh_pipelength.Item(fhps).Item(psr_dwg_whichcircle.Item(psr)) + _
                            DirectCast(psr.PipeSystem, Objects.Pipe).Length / 1000.0

                    End If
                    'a végére
                    psr_fhordwg.Add(psr, fhps)
                End If

                ' Only these kinds pass the walk on. A fitting with more than two connections, or
                ' any other kind, gets the unknown-object error and its neighbours are not
                ' followed.
                If TypeOf (psr.PipeSystem) Is Objects.WaterPipe OrElse _
                    (TypeOf psr.PipeSystem Is Objects.Fitting AndAlso psr.Connections.Count = 2) OrElse _
                    TypeOf (psr.PipeSystem) Is Objects.FloorHeatingManifold OrElse _
                    TypeOf psr.PipeSystem Is Objects.FloorHeating OrElse _
                    TypeOf psr.PipeSystem Is Objects.DryWetGroup Then
                    For Each cr As ConnectionReplacer In psr.Connections
                        If cr.Connection.Connected.Value = 0 Then
                            'itt hiba van....
                            doc.showError(psr, "Nincs csatlakoztatva egy objektum!")
                            Return 0
                        Else
                            ' Each new neighbour inherits the current element's circuit index. Add
                            ' throws if the neighbour already has one, for example when two
                            ' elements of the same round reach the same unowned pipe.
                            If Not TypeOf (cr.Connected.PipeSystem) Is Objects.FloorHeatingManifold AndAlso _
                            Not TypeOf (cr.Connected.PipeSystem) Is Objects.FloorHeating AndAlso _
                            Not TypeOf (cr.Connected.PipeSystem) Is Objects.DryWetGroup AndAlso _
                            Not psr_fhordwg.ContainsKey(cr.Connected) Then

                                tempconnectionlist.Add(cr.Connected)

                                psr_dwg_whichcircle.Add(cr.Connected, psr_dwg_whichcircle.Item(psr))

                            End If
                        End If
                    Next
                Else
                    If Not httemp.ContainsKey(fhpsr.Doc) Then httemp.Add(fhpsr.Doc, fhpsr.Doc.Name)
                    doc.showError(psr, "Ismeretlen objektum!")
                End If
            Next
            ' The loop ends when a round adds nothing. The function still returns 1 even if
            ' unknown elements were reported.
            temppsrlist = tempconnectionlist
        End While
        Return 1
    End Function

    ''' <summary>
    ''' Computes flow, pressure drop and a running number for every water pipe collected by
    ''' PipeElemensCollecting, and stores each pipe. The temperature table uses the supply
    ''' temperature for system-6 pipes and the return temperature for all others, in the heating or
    ''' cooling set chosen by the owning manifold. pNumber is ByRef, so numbering continues from the
    ''' caller's counter. Starting at 0 with three pipes numbers them 1, 2 and 3 and leaves 3.
    ''' </summary>
    Private Sub PipeValuesCalc(ByRef pNumber As Integer)
        Dim fajho As Double
        Dim supposeVelocity As Double
        Dim v_flow As Double
        Dim pressureDrop_s As Double
        Dim pressureDrop_sum As Double
        Dim circlepower As Double
        Dim suruseg As Double

        For Each waterPipe_psr As PipeSystemReplacer In waterPipeList

            'Temperature
            Dim wPipe As Objects.WaterPipe = DirectCast(waterPipe_psr.PipeSystem, Objects.WaterPipe)

            ' Looks up the owner, then the owner's manifold. The owner comes from
            ' PipeElemensCollecting and the manifold from FHM_FH_DWGCollectRecursive. If either is
            ' missing, Item throws and the remaining pipes are not computed.
            If fhm_heatingcount.Item(dwgorfh_fhm(psr_fhordwg(waterPipe_psr))) > 0 Then
                h_or_c = False
            Else
                h_or_c = True
            End If

            Dim Ttable As TemperatureTable
            If wPipe.System = 6 Then
                Ttable = New TemperatureTable(GetSupplyTemp(psr_fhordwg(waterPipe_psr), h_or_c))
            Else
                Ttable = New TemperatureTable(GetReturnTemp(psr_fhordwg(waterPipe_psr), h_or_c))
            End If

            suruseg = Ttable.Suruseg
            fajho = Ttable.Fajho

            'Pipe properties
            circlepower = GetCirclePower(psr_fhordwg(waterPipe_psr), waterPipe_psr)

            ' Computes a heat-balance flow: power × 1000 / (Fajho × |supply − return| × Suruseg).
            ' Example with Fajho 4, Suruseg 1000, temperatures 35/30 and circle power 2: 2000 / (4
            ' × 5 × 1000) = 0.1. The result is stored as Velocity and, for system-6 pipes, as the
            ' owner's CircleFlow for this circuit.
            supposeVelocity = circlepower * 1000 / (fajho * Abs(GetSupplyTemp(psr_fhordwg(waterPipe_psr), h_or_c) - GetReturnTemp(psr_fhordwg(waterPipe_psr), h_or_c)) * suruseg)
            wPipe.SetValue("Velocity", supposeVelocity)

            If wPipe.System = 6 Then
                SetValue(psr_fhordwg(waterPipe_psr), waterPipe_psr, "CircleFlow", supposeVelocity)
            End If

            ' Divides by the inner cross-section, with the diameter divided by 1000 and the area
            ' scaled by 1000. A 16 mm pipe gives 0.016² × π / 4 × 1000 ≈ 0.2011, so 0.1 becomes
            ' about 0.497.
            v_flow = supposeVelocity / (wPipe.InnerDiameter / 1000 * (wPipe.InnerDiameter / 1000) * _
                                        PI / 4 * 1000)
            wPipe.SetValue("v_flow", v_flow)

            ' PipePressureCalc receives the Velocity property just written, so the SetValue above
            ' must stay before this call.
            pressureDrop_s = PipePressureCalc(wPipe.Velocity, wPipe.InnerDiameter, wPipe.Length, Ttable)
            wPipe.SetValue("p_s", pressureDrop_s)

            ' The running sum is reset for each pipe, so p_sum equals p_s. PressureCollect and
            ' PressureCollectRecursive read p_sum as this pipe's contribution.
            pressureDrop_sum = 0
            wPipe.SetValue("p_sum", pressureDrop_s + pressureDrop_sum)

            pNumber = pNumber + 1
            wPipe.SetValue("Number", pNumber)

            ' Water pipes are written back here rather than in FHCalc's final store loops.
            waterPipe_psr.store()

        Next
    End Sub

    'Egy pipesystemhez nyomásesés számolás
    Private Sub pressuredropCalculation(ByVal psr As PipeSystemReplacer)
        ' Computes the heating and cooling pressure drops of one dry or wet group from the flows
        ' flowCalculation set, so that call must come first. Each mode uses a temperature table at
        ' the mean of that mode's project supply and return temperatures. A mode the group does
        ' not use is set to 0. Any exception, including a replacer that is not a group, is shown
        ' in a message box and keeps the values set so far.
        Try
            Dim dwGroup As Objects.DryWetGroup
            Dim pipeSys = psr.PipeSystem
            dwGroup = DirectCast(psr.PipeSystem, Objects.DryWetGroup)
            Dim ttable = New TemperatureTable((GetSupplyTemp(pipeSys) + GetReturnTemp(pipeSys)) / 2)
            Dim ttable_c = New TemperatureTable((GetSupplyTemp(pipeSys, True) + _
            GetReturnTemp(pipeSys, True)) / 2)

            Dim innerdiameter As Double = 0
            ' Looks up two inner diameters for the group's family. The nominal size "10" gives
            ' innerdia, used for the main friction and the velocity. The group's own Diameter
            ' gives innerdia_bind, used for the 3.6-per-register friction term.
            Objects.Pipe.GetInnerOuterDiameters(dwGroup.Family, _
                                                                "10", "waterpipe", innerdiameter)
            Dim innerdiameter_bind As Double = 0
            Objects.Pipe.GetInnerOuterDiameters(dwGroup.Family, _
                                                                dwGroup.Diameter, "waterpipe", innerdiameter_bind)

            If TypeOf dwGroup Is Objects.DryGroup Then
                Dim dg As Objects.DryGroup = DirectCast(dwGroup, Objects.DryGroup)

                If dwGroup.Heating Then
                    Dim pressuredrop_h As Double = 0
                    ' GetValue returns the total group flow, so dividing by RegisterCount gives
                    ' the per-register flow that pressuredrop_calc_direct expects. A RegisterCount
                    ' of 0 makes this an infinite or NaN Double.
                    pressuredrop_h = pressuredrop_calc_direct(GetValue(dwGroup, 0, "HFlow") / dg.RegisterCount, ttable, _
                         pipeSys, innerdiameter, innerdiameter_bind, dg.RegisterCount, _
                         GetPipelength(dwGroup, 0, psr), psr)
                    dg.SetValue("HPressureDrop", pressuredrop_h)
                Else
                    dg.SetValue("HPressureDrop", 0)
                End If

                If dwGroup.Cooling Then
                    Dim pressuredrop_c As Double = 0
                    pressuredrop_c = pressuredrop_calc_direct(GetValue(dwGroup, 0, "CFlow") / dg.RegisterCount, ttable_c, _
                         pipeSys, innerdiameter, innerdiameter_bind, dg.RegisterCount, _
                         GetPipelength(dwGroup, 0, psr), psr)
                    dg.SetValue("CPressureDrop", pressuredrop_c)
                Else
                    dg.SetValue("CPressureDrop", 0)
                End If
            Else
                Dim wg As Objects.WetGroup = DirectCast(dwGroup, Objects.WetGroup)

                ' Computes each wet group circuit separately, with its own Register count and its
                ' own length from GetPipelength.
                For i = 0 To DirectCast(dwGroup, Objects.WetGroup).CircuitCount - 1
                    Dim c As Objects.Circuit = DirectCast(dwGroup, Objects.WetGroup).Circuits(i)

                    If dwGroup.Heating Then
                        Dim pressuredrop_h As Double = 0
                        pressuredrop_h = pressuredrop_calc_direct(GetValue(dwGroup, i, "HFlow") / c.Register, _
                             ttable, pipeSys, innerdiameter, innerdiameter_bind, c.Register, _
                             GetPipelength(dwGroup, i, psr), psr)
                        c.SetValue("HPressureDrop", pressuredrop_h)
                    Else
                        c.SetValue("HPressureDrop", 0)
                    End If

                    If dwGroup.Cooling Then
                        Dim pressuredrop_c As Double = 0
                        pressuredrop_c = pressuredrop_calc_direct(GetValue(dwGroup, i, "CFlow") / c.Register, _
                             ttable_c, pipeSys, innerdiameter, innerdiameter_bind, c.Register, _
                             GetPipelength(dwGroup, i, psr), psr)
                        c.SetValue("CPressureDrop", pressuredrop_c)
                    Else
                        c.SetValue("CPressureDrop", 0)
                    End If

                Next
            End If

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    'DRY GROUPNAK meghivja és berendezi a nyomásesés és csatlakozómérthát...
    Private Function pressuredrop_calc_direct(ByVal flow As Double, ByVal ttable As TemperatureTable, _
        ByVal ps As Objects.PipeSystem, ByVal innerdia As Double, ByVal innerdia_bind As Double, ByVal registercount As Integer, _
        ByVal length As Double, ByVal tpsr As PipeSystemReplacer) As Double
        ' Returns the pressure drop of one register path. It adds a friction part, then fixed
        ' local terms of the form k × v² × Suruseg / 2, then friction over 3.6 per register at the
        ' bind diameter. Dry groups also get a term per extra field in each register. Below the
        ' managedThrough threshold the friction comes from pressureDropCalculation_Flow; otherwise
        ' from PipePressureCalc over length × 1000 / registercount.
        Dim managedThrough As Double
        Dim pressuredrop_t As Double = 0
        Dim velocity As Double

        'Hogy elönézzük 1 méterre mekkora térfogatáram esik?
        managedThrough = flow * 3600 * (ttable.Suruseg / 1000)

        ' Example: flow 0.00002 with Suruseg 1000 gives 0.00002 × 3600 × 1 = 0.072. That is below
        ' 70, so the table path runs and its result is multiplied by length / registercount.
        If managedThrough < 70 Then
            pressuredrop_t = pressureDropCalculation_Flow(managedThrough, _
                                                          (GetSupplyTemp(ps, False) + GetReturnTemp(ps, False)) / 2) * _
                                                          length / registercount
        Else
            pressuredrop_t = PipePressureCalc(flow, innerdia, length * 1000 / registercount, ttable)
        End If

        ' Velocity is computed once from the nominal inner diameter and reused by every local term
        ' below.
        velocity = VelocityCalc(innerdia, flow)
        'ha 2-es vagy nagyobb
        If registercount > 1 Then
            ' The coefficients accumulate with register count, including the 1.2 added after these
            ' checks. One register gives 1.2, two give 3.2 + 1.2 = 4.4, and three give 3.2 + 0.6 +
            ' 1.2 = 5.0, each multiplied by v² × Suruseg / 2.
            pressuredrop_t = pressuredrop_t + 3.2 * velocity * velocity * ttable.Suruseg / 2
        End If
        If registercount > 2 Then
            pressuredrop_t = pressuredrop_t + (2 * (registercount - 2)) * 0.3 * velocity * velocity * ttable.Suruseg / 2
        End If
        'egyenes 3,6-os bindertömlő átszamítása
        pressuredrop_t = pressuredrop_t + 1.2 * velocity * velocity * ttable.Suruseg / 2

        ' Adds friction over a length of 3.6 × registercount at the bind inner diameter, on top of
        ' the main path.
        pressuredrop_t = pressuredrop_t + PipePressureCalc(flow, innerdia_bind, 3.6 * registercount, ttable)

        'Pillangók a keringetőkörökön belül
        'ha dry a fűtés-hűtés
        If TypeOf (ps) Is Objects.DryGroup Then
            Dim dg As Objects.DryGroup = DirectCast(ps, Objects.DryGroup)

            ' GetFieldsByRegisterIdCount takes 1-based register ids, hence i + 1. A register with
            ' n fields adds (n − 1) × 0.6 × v² × Suruseg / 2, so a single-field register adds
            ' nothing.
            For i = 0 To dg.RegisterCount - 1
                pressuredrop_t = pressuredrop_t + ((dg.GetFieldsByRegisterIdCount(tpsr.Doc, i + 1) - 1) * 0.6 * velocity * velocity * ttable.Suruseg / 2)
            Next
        End If

        Return pressuredrop_t
    End Function

    ''' <summary>
    ''' Performs a two-stage linear interpolation over fixed tables. Each flow array is paired with
    ''' the array after it, whose entries are the interpolated values. Flow is located in both
    ''' pairs, giving one value from the i tables and one from the m tables. Those two are then
    ''' interpolated in temperature: 18.5 yields the m-table value and 37.5 the i-table value. End
    ''' segments are extended, so out-of-range inputs extrapolate rather than clamp.
    ''' </summary>
    Private Function pressureDropCalculation_Flow(ByVal flow As Double, ByVal temperature As Double) As Double

        Dim i_flow_table() As Double = {19.3, 23.16, 27.02, 30.88, 33.23, 34.52, 35.77, 37, 38.19, 39.36, _
                                        41.62, 43.8, 45.9, 47.93, 49.9, 51.81, 53.67, 55.49, 57.26, 58.99, _
                                        60.69, 62.34, 63.97, 65.56, 67.13}
        Dim i_temperature_table() As Double = {50, 60, 70, 80, 150, 160, 170, 180, 190, 200, 220, 240, 260, _
                                               280, 300, 320, 340, 360, 380, 400, 420, 440, 460, 480, 500}
        Dim m_flow_table() As Double = {12.69, 14.84, 17.76, 20.3, 22.83, 25.38, 27.9, 30.45, 32.99, 35.52, _
                                        38.06, 40.6, 43.12, 45.67, 48.21, 51.76, 53.43, 55.07, 56.68, 58.25, _
                                        59.79, 61.3, 62.79}
        Dim m_temperatureTable() As Double = {50, 60, 70, 80, 90, 100, 110, 120, 130, 140, 150, 160, 170, 180, _
                                              190, 360, 380, 400, 420, 440, 460, 480, 500}
        ' Defaults to the last segment (index Count − 2), so flows at or above the second-to-last
        ' entry extrapolate along it. The loop finds the first entry above flow and steps back
        ' one. Below the first entry it stops at i = 1 and also gives 0, so the check before it
        ' does not change the result.
        Dim i_index As Integer = i_flow_table.Count - 2
        Dim calc_temp_under As Double
        Dim calc_temp_over As Double
        Dim lower_flow As Double
        Dim higher_flow As Double
        Dim innerlower_value As Double
        Dim innerhigher_value As Double

        If flow < i_flow_table(0) Then
            i_index = 0
        End If

        For i = 1 To i_flow_table.Count - 2
            If flow < i_flow_table(i) Then
                i_index = i - 1
                Exit For
            End If
        Next

        Dim m_index As Integer = m_flow_table.Count - 2
        If flow < m_flow_table(0) Then
            m_index = 0
        Else
            For j = 1 To m_flow_table.Count - 2
                If flow < m_flow_table(j) Then
                    m_index = j - 1
                    Exit For
                End If
            Next
        End If

        lower_flow = i_flow_table(i_index)
        higher_flow = i_flow_table(i_index + 1)
        innerlower_value = i_temperature_table(i_index)
        innerhigher_value = i_temperature_table(i_index + 1)

        ' Worked example for flow 30: the i tables give the segment 27.02–30.88 with values 70–80.
        ' So (30 − 27.02) × 10 / 3.86 + 70 ≈ 77.72.
        calc_temp_under = (flow - lower_flow) * (innerhigher_value - innerlower_value) / _
                          (higher_flow - lower_flow) + innerlower_value

        'Interpoláció másik vizsgállad táblázatból (visszafele)
        lower_flow = m_flow_table(m_index)
        higher_flow = m_flow_table(m_index + 1)
        innerlower_value = m_temperatureTable(m_index)
        innerhigher_value = m_temperatureTable(m_index + 1)

        ' For flow 30 the m tables give the segment 27.9–30.45 with values 110–120. So (30 − 27.9)
        ' × 10 / 2.55 + 110 ≈ 118.24.
        calc_temp_over = (flow - lower_flow) * (innerhigher_value - innerlower_value) / _
                          (higher_flow - lower_flow) + innerlower_value

        'A kiszámolt megközelitő értékeken lineáris interpolációval kiszámoljuk a tényleges nyomásesést
        lower_flow = 18.5
        higher_flow = 37.5
        innerlower_value = calc_temp_over
        innerhigher_value = calc_temp_under

        ' With temperature 28 the result is (28 − 18.5) × (77.72 − 118.24) / 19 + 118.24 ≈ 97.98.
        Return (temperature - lower_flow) * (innerhigher_value - innerlower_value) / _
                              (higher_flow - lower_flow) + innerlower_value
    End Function

    ''' <summary>
    ''' Sets a group's per-register heating and cooling flows from power: power × 1000 / (Fajho ×
    ''' |supply − return| × Suruseg × registers). Each mode uses its own project temperatures and
    ''' table, and a disabled mode gets 0. Example: HeatingPower 2, Fajho 4, temperatures 35/30,
    ''' Suruseg 1000 and 2 registers give 2000 / 40000 = 0.05 per register, which GetValue returns
    ''' as 0.1. Errors, including a non-group replacer, are shown in a message box.
    ''' </summary>
    Private Sub flowCalculation(ByVal psr As PipeSystemReplacer)
        Dim fajho As Double
        Dim suruseg As Double

        Try
            Dim dwGroup As Objects.DryWetGroup
            Dim pipeSys = psr.PipeSystem
            dwGroup = DirectCast(psr.PipeSystem, Objects.DryWetGroup)
            Dim ttable = New TemperatureTable((GetSupplyTemp(pipeSys) + GetReturnTemp(pipeSys)) / 2)
            Dim ttable_c = New TemperatureTable((GetSupplyTemp(pipeSys, True) + _
            GetReturnTemp(pipeSys, True)) / 2)

            suruseg = ttable.Suruseg
            fajho = ttable.Fajho

            If TypeOf dwGroup Is Objects.DryGroup Then
                Dim dg As Objects.DryGroup = DirectCast(dwGroup, Objects.DryGroup)

                If dwGroup.Heating Then
                    dg.SetValue("HFlow", _
                    dwGroup.HeatingPower * 1000 / (fajho * Abs(GetSupplyTemp(pipeSys, False) - GetReturnTemp(pipeSys, False)) * suruseg * dg.RegisterCount))
                Else
                    dg.SetValue("HFlow", 0)
                End If

                If dwGroup.Cooling Then
                    dg.SetValue("CFlow", _
                    dwGroup.CoolingPower * 1000 / (ttable_c.Fajho * Abs(GetSupplyTemp(pipeSys, True) - _
                    GetReturnTemp(pipeSys, True)) * ttable_c.Suruseg * dg.RegisterCount))

                Else
                    dg.SetValue("CFlow", 0)
                End If

            Else
                Dim wg As Objects.WetGroup = DirectCast(dwGroup, Objects.WetGroup)


                ' Each wet group circuit uses its own HPower, CPower and Register count. The
                ' heating fajho and suruseg stay those of the group's heating table.
                For i = 0 To DirectCast(dwGroup, Objects.WetGroup).CircuitCount - 1
                    Dim c As Objects.Circuit = wg.Circuits(i)

                    If dwGroup.Heating Then
                        c.SetValue("HFlow", _
                        c.HPower * 1000 / (fajho * Abs(GetSupplyTemp(pipeSys, False) - GetReturnTemp(pipeSys, False)) * suruseg * c.Register))
                    Else
                        c.SetValue("HFlow", 0)
                    End If

                    If dwGroup.Cooling Then
                        c.SetValue("CFlow", _
                        c.CPower * 1000 / (ttable_c.Fajho * Abs(GetSupplyTemp(pipeSys, True) - _
                        GetReturnTemp(pipeSys, True)) * ttable_c.Suruseg * c.Register))
                    Else
                        c.SetValue("CFlow", 0)
                    End If


                Next
            End If
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the pipework length of one group circuit. A dry group takes PipeLength for the
    ''' replacer's document divided by 1000. A wet group sums Length(j) over its registers into an
    ''' Integer, falling back to Length1 + Length2 + Length3 on an AutoCAD runtime exception.
    ''' PressureCollectRecursive multiplies the result by 1000 for sumpipelength and rounds it for
    ''' the length column.
    ''' </summary>
    Private Function GetPipelength(ByVal dwg As Objects.DryWetGroup, ByVal i As Integer, ByVal tpsr As PipeSystemReplacer) As Double
        If TypeOf dwg Is Objects.DryGroup Then
            Dim dg As Objects.DryGroup = DirectCast(dwg, Objects.DryGroup)
            Return dg.PipeLength(tpsr.Doc) / 1000
        Else
            Dim wg As Objects.WetGroup = DirectCast(dwg, Objects.WetGroup)
            If wg IsNot Nothing Then
                Try
                    Dim lengthresult As Integer = 0
                    For j = 0 To wg.Circuits(i).Register - 1
                        lengthresult = lengthresult + wg.Circuits(i).Length(j)
                    Next
                    Return lengthresult
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Return wg.Circuits(i).Length1 + wg.Circuits(i).Length2 + wg.Circuits(i).Length3
                End Try
            End If
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Records which manifold connection feeds a given floor heating or group circuit, creating the
    ''' manifold's inner dictionary on first use. FHCalc's valve stage enumerates these entries per
    ''' manifold. A key already present, as judged by Floorheating_Or_DrywetGroup's equality, makes
    ''' Dictionary.Add throw.
    ''' </summary>
    Private Sub Add_Fhm_fhordwg_whichcircle_cr(ByVal fhm As Objects.FloorHeatingManifold, _
                                               ByVal fhordwg As Objects.PipeSystem, ByVal whichcircle As Integer, _
                                               ByVal cr As ConnectionReplacer)
        If Not fhm_fhordwg_whichcircle_cr_new.ContainsKey(fhm) Then
            fhm_fhordwg_whichcircle_cr_new.Add(fhm, _
                New Dictionary(Of Floorheating_Or_DrywetGroup, ConnectionReplacer))
        End If

        Dim fordwg_wihchcircle_cr = _
            New Floorheating_Or_DrywetGroup(fhordwg, whichcircle)

        fhm_fhordwg_whichcircle_cr_new(fhm).Add(fordwg_wihchcircle_cr, cr)

    End Sub

    ''' <summary>
    ''' Walks every system-6 water pipe or fitting leaving a manifold until each chain closes,
    ''' collecting members through FHM_FH_DWGCollectRecursive. The heating count starts at 0 here,
    ''' and Add throws if the manifold is collected twice. Connections of other systems are skipped.
    ''' Only a manifold whose every walk succeeds enters doc_fhm_list with its members. On the first
    ''' unconnected connection or failed walk it returns early, and the manifold is left out of all
    ''' later pressure and valve stages.
    ''' </summary>
    Private Sub FH_AND_DWGROUP_COLLECTING_FOR_MANIFOLDS_RECURSIVELY(ByVal doc As DocumentReplacer, _
                                                                    ByVal psr As PipeSystemReplacer)
        Dim fhm As Objects.FloorHeatingManifold = DirectCast(psr.PipeSystem, Objects.FloorHeatingManifold)

        Dim list_fh As New List(Of PipeSystemReplacer)
        Dim list_dwg As New List(Of PipeSystemReplacer)

        fhm_heatingcount.Add(psr, 0)

        For Each cr In psr.Connections
            Dim Connection As PipeSystemConnection = cr.Connection
            Dim handle = Connection.Connected
            If handle.Value = 0 Then
                If Not httemp.ContainsKey(psr.Doc) Then httemp.Add(psr.Doc, psr.Doc.Name)
                doc.showError(psr, fhm.Position, "Nincs csatlakoztatva egy objektum!")
                Exit Sub
            Else
                'Ha vízvezetékkel csatlakozik, akkor csak a 6-os rendszerű vízvezetéket keressük.
                If TypeOf cr.Connected.PipeSystem Is Objects.WaterPipe Then
                    Dim wPipe As Objects.WaterPipe = DirectCast(cr.Connected.PipeSystem, Objects.WaterPipe)

                    If wPipe.System = 6 Then
                        If FHM_FH_DWGCollectRecursive(doc, _
                           psr, cr.Connected, cr.ConnectedIndex, list_fh, list_dwg) = 0 Then
                            Exit Sub
                        End If
                    End If

                ElseIf TypeOf cr.Connected.PipeSystem Is Objects.Fitting Then
                    Dim fit As Objects.Fitting = DirectCast(cr.Connected.PipeSystem, Objects.Fitting)

                    If fit.System = 6 Then
                        If FHM_FH_DWGCollectRecursive(doc, _
                           psr, cr.Connected, cr.ConnectedIndex, list_fh, list_dwg) = 0 Then
                            Exit Sub
                        End If
                    End If
                End If
            End If
        Next

        'Hozzáadjuk listához a manifoldot, amibe kigyüjtitük a Manifoldokat.
        doc_fhm_list.Add(psr)
        ' Floor heatings are appended without a duplicate check. Groups, which several outlets can
        ' reach, are added only once.
        For Each temp_psr As PipeSystemReplacer In list_fh
            doc_fh_list.Add(temp_psr)
        Next
        For Each temp_psr As PipeSystemReplacer In list_dwg
            If Not doc_dwg_list.Contains(temp_psr) Then
                doc_dwg_list.Add(temp_psr)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Follows one chain element by element, leaving each element by the connection opposite its
    ''' entry. It returns 1 at a plug or at the starting manifold, and 0 at a foreign manifold, a
    ''' dead end or an unknown element. Groups and floor heatings met on the way are mapped to the
    ''' manifold in dwgorfh_fhm and counted in fhm_heatingcount. Each step is one nested call, so
    ''' recursion depth equals the chain length.
    ''' </summary>
    Private Function FHM_FH_DWGCollectRecursive(ByVal doc As DocumentReplacer, _
           ByVal psr As PipeSystemReplacer, ByVal checkingpsr As PipeSystemReplacer, _
           ByVal cindex As Integer, _
           ByRef tempfhlist As List(Of PipeSystemReplacer), ByRef tempdwglist As List(Of PipeSystemReplacer)) As Integer

        'Ha IDEGEN manifoldra ér akkor hiba.
        If TypeOf checkingpsr.PipeSystem Is Objects.FloorHeatingManifold Then
            ' A chain that closes on its own manifold is complete. Reaching any other manifold
            ' fails the collection for the starting manifold.
            If Not checkingpsr.Equals(psr) Then
                Return 0
            End If

            Return 1
        End If

        'DT: Dry-wet group vagy kör meghatározása
        Dim newconnectédindex As Integer = -1
        ' A plug ends the chain successfully without following anything further.
        If TypeOf checkingpsr.PipeSystem Is Objects.Plug Then
            Return 1

        ElseIf TypeOf (checkingpsr.PipeSystem) Is Objects.DryWetGroup Then
            ' A group crossed by several circuits is mapped and counted only on its first visit. A
            ' second dwgorfh_fhm.Add for the same group would throw.
            If Not tempdwglist.Contains(checkingpsr) Then
                tempdwglist.Add(checkingpsr)

                dwgorfh_fhm.Add(DirectCast(checkingpsr.PipeSystem, Objects.DryWetGroup), psr)

                If DirectCast(checkingpsr.PipeSystem, Objects.DryWetGroup).Heating Then
                    fhm_heatingcount.Item(psr) = fhm_heatingcount.Item(psr) + 1
                End If
            End If

            ' Wet group circuits occupy connection pairs 2k and 2k + 1, so entering at 2 leaves at
            ' 3. A dry group has only connections 0 and 1, and 1 − cindex swaps them.
            If TypeOf (checkingpsr.PipeSystem) Is Objects.WetGroup Then
                newconnectédindex = cindex + 1
            Else
                newconnectédindex = 1 - cindex
            End If
        End If

        'FH
        If TypeOf checkingpsr.PipeSystem Is Objects.FloorHeating Then
            ' A floor heating is counted as heating unconditionally. It is mapped with Add outside
            ' the Try below, so reaching the same floor heating twice throws.
            tempfhlist.Add(checkingpsr)

            newconnectédindex = 1 - cindex

            dwgorfh_fhm.Add(DirectCast(checkingpsr.PipeSystem, Objects.FloorHeating), psr)

            fhm_heatingcount.Item(psr) = fhm_heatingcount.Item(psr) + 1
        End If

        'Víz vezeték
        If TypeOf checkingpsr.PipeSystem Is Objects.WaterPipe Then
            newconnectédindex = 1 - cindex
        End If

        'Idom... Ha az idomon két bekötés van. (pl.: egyenes idom)
        If TypeOf checkingpsr.PipeSystem Is Objects.Fitting AndAlso checkingpsr.Connections.Count = 2 Then
            ' Only straight, two-connection fittings set an exit index. For any other element the
            ' index stays −1 when it is used for the lookup below.
            newconnectédindex = 1 - cindex
        End If

        Try
            ' A connection with nothing attached reports its point and fails. Otherwise the walk
            ' continues into the neighbour, using the neighbour's own entry index.
            If checkingpsr.Connections.Item(newconnectédindex).Connected Is Nothing Then
                If Not httemp.ContainsKey(checkingpsr.Doc) Then httemp.Add(checkingpsr.Doc, checkingpsr.Doc.Name)
                doc.showError(checkingpsr, checkingpsr.Connections.Item(newconnectédindex).Connection.Point, "Nincs csatlakoztatva egy objektum!")
                Return 0
            Else
                Return FHM_FH_DWGCollectRecursive(doc, psr, checkingpsr.Connections.Item(newconnectédindex).Connected, _
                checkingpsr.Connections.Item(newconnectédindex).ConnectedIndex, tempfhlist, tempdwglist)
            End If
        Catch ex As System.Exception
            If Not httemp.ContainsKey(checkingpsr.Doc) Then httemp.Add(checkingpsr.Doc, checkingpsr.Doc.Name)
            doc.showError(psr, "Ismeretlen objektum!")
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Entry point. It returns 0 when the project check fails or on any exception, which
    ''' ErrorHandler reports; otherwise it returns the document-level overload's result. The project
    ''' stays locked for the whole run and is always unlocked. Two sheet sessions run in order: the
    ''' first joins pipes on every sheet and commits. The second removes old errors, calculates and
    ''' saves, so it already sees the joined pipes. A failure inside either session cancels it and
    ''' is rethrown.
    ''' </summary>
    Public Function FHCalc() As Integer
        Dim pccount As Integer
        Dim actualpc As Integer
        Dim result As Integer = 1
        Try
            If Not ProjectManager.Instance.CheckProject() Then Return 0
            ProjectManager.Instance.Project.Lock()
            Try
                Dim cla As New ProjectMan.ProjectManager.LevelSheets(ProjectMan.ProjectManager.Instance.Project)
                cla.Start()
                Try
                    For Each slev As String In cla.Sheets
                        Objects.Pipe.JoinPipes(cla(slev))
                    Next
                    cla.End()
                Catch
                    cla.Cancel()
                    Throw
                End Try

                cla = New ProjectMan.ProjectManager.LevelSheets(ProjectMan.ProjectManager.Instance.Project)
                cla.Start()
                Try

                    'Régi hibák törlése
                    For Each floor As Project.Floor In ProjectMan.ProjectManager.Instance.Project.Floors
                        For Each sheet As Project.Sheet In ProjectMan.ProjectManager.Instance.Project.Sheets(floor.Handle)
                            ' Error markers from an earlier run are removed as "_HCAD_ERROR"
                            ' entities first, so only this run's errors remain on the sheets.
                            AcadHelper.RemoveEntities(cla(sheet.Handle), "_HCAD_ERROR")
                        Next
                    Next

                    Dim doc As New DocumentReplacer(ProjectMan.ProjectManager.Instance.Project, cla, True)
                    ' Using disposes the DocumentReplacer before SaveDocuments runs.
                    Using doc
                        If FHCalc(doc, pccount, actualpc) = 0 Then
                            result = 0
                        End If
                    End Using

                    'Mentés...
                    cla.SaveDocuments()
                    cla.End()
                Catch
                    cla.Cancel()
                    Throw
                End Try
            Finally
                ProjectMan.ProjectManager.Instance.Project.Unlock()
            End Try
        Catch ex As System.Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
            Return 0
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Runs every stage in dependency order on one document set, then stores the manifolds, floor
    ''' heatings and groups. pccount rises once per manifold found, and actualpc once per manifold
    ''' whose outlets were summed. The function itself returns 1; problems found on the way are
    ''' drawn through doc.showError.
    ''' </summary>
    Public Function FHCalc(ByVal doc As DocumentReplacer, ByRef pccount As Integer, ByRef actualpc As Integer) As Integer
        Dim clmecs As Integer = 0
        Dim counter As Integer
        Dim pccounter As Integer
        pccounter = 0
        counter = 0


        'Fűtési hűtési csoportok számozása
        For Each fhps As PipeSystemReplacer In doc.FloorHeatingList
            ' One counter numbers all kinds in turn: floor heatings, then groups, then manifolds.
            ' Example: 3 floor heatings, 2 groups and 2 manifolds get 1–3, 4–5 and 6–7.
            counter = counter + 1
            fhps.PipeSystem.SetNumber(counter)
        Next

        For Each dwgps As PipeSystemReplacer In doc.DryWetGroupList
            counter = counter + 1
            dwgps.PipeSystem.SetNumber(counter)
        Next

        '----Fűtési hűtési manifoldok begyűjtése.----

        'Minden manifoldot számozunk és begyüjtjük hozzák az összes fhacsoportot.
        For Each fhmps As PipeSystemReplacer In doc.FloorHeatingManifoldList
            ' This collection fills dwgorfh_fhm and fhm_heatingcount, which every later
            ' heating-or-cooling decision reads. It must therefore run before any flow or pressure
            ' calculation.
            pccount = pccount + 1
            counter = counter + 1
            fhmps.PipeSystem.SetNumber(counter)
            'fh_and_dwgroup collecting for the first manifold
            FH_AND_DWGROUP_COLLECTING_FOR_MANIFOLDS_RECURSIVELY(doc, fhmps)
        Next

        '-------Fűtési hűtési csoport elemek számolása-------

        'Összes fhpipesystem-re lefuttatjuk, hogy milyen elemekből áll
        For Each fhpsr As PipeSystemReplacer In doc.FloorHeatingList
            ' The result is ignored. A floor heating whose walk stopped early keeps whatever
            ' lengths were collected before the stop.
            If PipeElemensCollecting(doc, fhpsr) = 0 Then
            End If

            Dim fh As Objects.FloorHeating = CType(fhpsr.PipeSystem, Objects.FloorHeating)
            'teljesítményből kell kiszámolni a vízvezeték méretét
            If fh_pipelength.ContainsKey(fh) Then
                ' Example: HeatingPower 1000, cc_diff 0 and a circuit-0 length of 50 give vh ≈
                ' 1.0957. CirclePower is then ≈ 1095.68 + 15 × 50 = 1845.68. A HeatingPower of 0
                ' makes vh infinite or NaN.
                Dim circlefLow As Double = fh.HeatingPower
                Dim cc_diff As Double = 0.0
                ' cc_diff starts as the first Objects_Properties2 value. It then subtracts either
                ' the second value, when the third Objects_Properties entry is Nothing, "", "0" or
                ' "0.0", or that entry converted to Double. An exception leaves cc_diff at
                ' whatever value it had reached.
                Try
                    cc_diff = doc.Objects_Properties2(fhpsr)(0)
                    If doc.Objects_Properties(fhpsr)(2) Is Nothing OrElse doc.Objects_Properties(fhpsr)(2) = "" OrElse _
                       doc.Objects_Properties(fhpsr)(2) = "0" OrElse doc.Objects_Properties(fhpsr)(2) = "0.0" Then
                        cc_diff = cc_diff - doc.Objects_Properties2(fhpsr)(1)
                    Else
                        cc_diff = cc_diff - CType(doc.Objects_Properties(fhpsr)(2), Double)
                    End If
                Catch ex As System.Exception

                End Try
                'Vesztség hő meghatározása
                Dim vh As Double = 1.0956822763031815 + cc_diff / (circlefLow * 1.490276)
                'CirclePower kísérletileg közelitő, hogy 15 wattot csővenként azaz l hosszt megzorozva
                'és hozzáadva a köröenkénti számításhoz
                fh.SetValue("CirclePower", circlefLow * vh + 15 * fh_pipelength.Item(fh).Item(0))
            End If
        Next

        'Összes dwgps-re lefuttatjuk, hogy milyen elemekből áll
        For Each dwgpsr As PipeSystemReplacer In doc.DryWetGroupList
            ' Groups are walked the same way. Continue For is the loop's last statement, so the
            ' result has no effect.
            If PipeElemensCollecting(doc, dwgpsr) = 0 Then Continue For
        Next


        'Egy FHM alá tartozó összes fh elemenél mehet a PressureDrop
        For Each fhpsr As PipeSystemReplacer In doc_fh_list
            ' Recomputes only floor heatings on manifolds whose collection succeeded.
            If TypeOf fhpsr.PipeSystem Is Objects.FloorHeating Then
                Dim fhps As Objects.FloorHeating = DirectCast(fhpsr.PipeSystem, Objects.FloorHeating)
                fhps.PressureDropCalculation()
            End If
        Next

        'Flow számolás dwgpsre
        For Each dwgpsr As PipeSystemReplacer In doc_dwg_list
            If TypeOf dwgpsr.PipeSystem Is Objects.DryWetGroup Then
                ' flowCalculation must come first, because pressuredropCalculation reads the HFlow
                ' and CFlow it sets.
                flowCalculation(dwgpsr)
                pressuredropCalculation(dwgpsr)
            End If
        Next

        '----------------------------------------
        'Vízvezetékek számolási

        PipeValuesCalc(clmecs)

        'Nyomásesés számolás
        For Each fhm_psr As PipeSystemReplacer In doc_fhm_list
            ' PressureCollect must follow PipeValuesCalc and the group pressure drops, because it
            ' sums each pipe's p_sum and each group's PressureDrop.
            PressureCollect(doc, fhm_psr)
            actualpc = actualpc + 1
        Next

        '-----Szelepállások beállítása-----
        For Each table_manifold_psr As PipeSystemReplacer In psr_connections.Keys
            ' Valve stage. Every valve is re-initialised first. The circuit with the highest
            ' summed drop gets the fully open position, and that total becomes the manifold
            ' Pressure. Each other circuit gets the position whose drop makes up the difference,
            ' limited to 0.25–2.5.
            If TypeOf table_manifold_psr.PipeSystem Is WeltaVex.Objects.FloorHeatingManifold Then
                Dim table_manifold As WeltaVex.Objects.FloorHeatingManifold = _
                    DirectCast(table_manifold_psr.PipeSystem, WeltaVex.Objects.FloorHeatingManifold)

                For j = 0 To table_manifold.ValveCount - 1
                    Dim valve As Objects.ValvePosition = table_manifold.ValvePosition(j)
                    table_manifold.InitValve(valve.Index)
                Next

                'Összeadja az összteljesítményt
                If Not fhm_fhordwg_whichcircle_cr_new.ContainsKey(table_manifold) Then Continue For
                ' ToList copies the keys, so the worst circuit can later be removed from the list
                ' without touching the dictionary.
                Dim fh_or_dwg_index_list As List(Of Floorheating_Or_DrywetGroup) = _
                    fhm_fhordwg_whichcircle_cr_new.Item(table_manifold).Keys.ToList

                ' Skipping an empty list here is what makes reading element 0 below valid.
                If fhm_fhordwg_whichcircle_cr_new.Item(table_manifold).Count = 0 Then Continue For

                'Összteljesítmény számolás:
                Dim sumPower As Double = 0
                For Each fordwg_wihchcircle_cr As Floorheating_Or_DrywetGroup In fh_or_dwg_index_list
                    ' Passing Nothing for psr makes GetCirclePower use the stored whichcircle for
                    ' wet group circuits.
                    sumPower = sumPower + GetCirclePower(fordwg_wihchcircle_cr.ps, Nothing, fordwg_wihchcircle_cr.whichcircle)
                Next

                table_manifold.SetValue("SumPower", sumPower)

                ' CoolingJust is True only when no member of the manifold heats.
                If fhm_heatingcount.Item(table_manifold_psr) > 0 Then
                    table_manifold.SetValue("CoolingJust", False)
                Else
                    table_manifold.SetValue("CoolingJust", True)
                End If

                ' Despite its name, this ends up holding the largest summed drop. It starts at −1
                ' so the first circuit is always taken. A later circuit must be strictly larger to
                ' replace it, so ties keep the earlier one.
                Dim lowestPressureDrop As Double = -1
                Dim lowestPressureFhDwg As Floorheating_Or_DrywetGroup = fh_or_dwg_index_list(0)

                For Each fhDwg As Floorheating_Or_DrywetGroup In fh_or_dwg_index_list
                    If psr_connections.Item(table_manifold_psr).Item(fhm_fhordwg_whichcircle_cr_new.Item(table_manifold).Item(fhDwg)) > lowestPressureDrop _
                    Or lowestPressureDrop < 0 Then
                        lowestPressureDrop = _
                            psr_connections.Item(table_manifold_psr).Item(fhm_fhordwg_whichcircle_cr_new.Item(table_manifold).Item(fhDwg))
                        lowestPressureFhDwg = fhDwg
                    End If
                Next

                ' The worst circuit gets the last listed position, 2.5. Example: Flow 0.0001 gives
                ' 0.36 after × 3600. GetPressureDrop returns (0.36 / 38.01)² ≈ 0.0000897, and ×
                ' 100 adds about 0.009 to its path drop.
                Dim lowestValve As Double = availableValvePositions.Last
                lowestPressureDrop = lowestPressureDrop + GetPressureDrop(lowestValve, GetValue(lowestPressureFhDwg.ps, _
                                                          lowestPressureFhDwg.whichcircle, "Flow") * 3600) * 100

                ' index is the manifold connection feeding this circuit. Every
                ' manifold_connectionindex_* table has an entry for it, because PressureCollect
                ' ran ListInit for that connection.
                Dim index As Integer = _
                    fhm_fhordwg_whichcircle_cr_new.Item(table_manifold).Item(lowestPressureFhDwg).Connection.Index
                SetValue(lowestPressureFhDwg.ps, Nothing, "ValvePosition", lowestValve, lowestPressureFhDwg.whichcircle)

                table_manifold.SetValve(index, _
                    lowestValve, lowestPressureDrop, manifold_connectionindex_sumpipelength.Item(table_manifold_psr)(index), _
                    manifold_connectionindex_diameter.Item(table_manifold_psr)(index), _
                    manifold_connectionindex_PLength.Item(table_manifold_psr)(index), _
                    manifold_connectionindex_roomnumber.Item(table_manifold_psr)(index), _
                    manifold_connectionindex_roomname.Item(table_manifold_psr)(index), _
                    manifold_connectionindex_floor.Item(table_manifold_psr)(index), _
                    manifold_connectionindex_flow.Item(table_manifold_psr)(index), _
                    manifold_connectionindex_power.Item(table_manifold_psr)(index), _
                    manifold_connectionindex_distance.Item(table_manifold_psr)(index), _
                    manifold_connectionindex_temperatures.Item(table_manifold_psr)(index), _
                    manifold_connectionindex_circlepower.Item(table_manifold_psr)(index), 0, False)

                ' The total, including the open valve, is stored as the manifold Pressure and is
                ' the target every other circuit is balanced to.
                table_manifold.SetValue("Pressure", lowestPressureDrop)

                ' After removal, only the circuits whose valves must throttle remain.
                fh_or_dwg_index_list.Remove(lowestPressureFhDwg)

                'A többi beállítása
                For Each fhDwg As Floorheating_Or_DrywetGroup In fh_or_dwg_index_list
                    ' targetPressureDrop is what this circuit's valve must add. our_Smaller_cv is
                    ' the coefficient that gives that drop at this flow, since (Flow × 3600 / cv)²
                    ' × 100 = target.
                    Dim restPressureDrop As Double = _
                        psr_connections.Item(table_manifold_psr).Item(fhm_fhordwg_whichcircle_cr_new.Item(table_manifold).Item(fhDwg))
                    Dim targetPressureDrop As Double = lowestPressureDrop - _
                        psr_connections.Item(table_manifold_psr).Item(fhm_fhordwg_whichcircle_cr_new.Item(table_manifold).Item(fhDwg))
                    ' Example: Flow 0.001 and target 4 give 36 / 2 = 18. A target of 0 makes cv
                    ' infinite and a negative target makes it NaN; both end at position 2.5 below.
                    Dim our_Smaller_cv As Double = (GetValue(fhDwg.ps, fhDwg.whichcircle, "Flow") * 3600 * 10) / Sqrt(targetPressureDrop)
                    Dim nearestValve As Double = 3
                    Dim failure As Integer = 0

                    Try
                        ' Solves cv = −5.2785·x² + 26.442·x + 4.5651 for x; the constants are b²,
                        ' −4a and 2a of that quadratic. Example cv 18: sqrt(699.18 − 283.66) ≈
                        ' 20.38, so x ≈ (−26.442 + 20.38) / −10.557 ≈ 0.574. Math.Sqrt of a
                        ' negative number returns NaN rather than throwing, so a cv above the
                        ' curve's peak of about 37.7 gives NaN, not an exception.
                        nearestValve = (-26.442 + Sqrt(699.179364 + 21.114 * (4.5651 - our_Smaller_cv))) / -10.557
                    Catch ex As System.Exception
                    End Try
                    Try
                        ' When the first root lies above 2.5, the other root of the same quadratic
                        ' is tried.
                        If nearestValve > 2.5 Then
                            nearestValve = (-26.442 - Sqrt(699.179364 + 21.114 * (4.5651 - our_Smaller_cv))) / -10.557
                        End If
                    Catch ex As System.Exception
                    End Try

                    ' NaN or anything above 2.5 becomes 2.5 and keeps the computed cv. Below 0.25
                    ' becomes 0.25 with cv 10.8456, the curve's value at 0.25, and SetValve
                    ' receives failure 1.
                    If nearestValve > 2.5 OrElse Double.IsNaN(nearestValve) Then
                        nearestValve = 2.5
                    ElseIf nearestValve < 0.25 Then
                        nearestValve = 0.25
                        our_Smaller_cv = 10.8456
                        failure = 1
                    End If

                    ' Unless clamped, the added term equals targetPressureDrop, so the circuit
                    ' lands on the worst circuit's total. With Flow 0.001 and cv 18 the term is
                    ' (3.6 / 18)² × 100 = 4. Clamping to 0.25 raises cv, so the circuit then stays
                    ' below the total.
                    restPressureDrop = restPressureDrop + (Pow(GetValue(fhDwg.ps, fhDwg.whichcircle, "Flow") * 3600 / our_Smaller_cv, 2)) * 100

                    Dim valvePos As Double = nearestValve

                    Dim auxindex As Integer = _
                        fhm_fhordwg_whichcircle_cr_new.Item(table_manifold).Item(fhDwg).Connection.Index

                    table_manifold.SetValve(auxindex, _
                        valvePos, restPressureDrop, manifold_connectionindex_sumpipelength.Item(table_manifold_psr)(auxindex), _
                        manifold_connectionindex_diameter.Item(table_manifold_psr)(auxindex), _
                        manifold_connectionindex_PLength.Item(table_manifold_psr)(auxindex), _
                        manifold_connectionindex_roomnumber.Item(table_manifold_psr)(auxindex), _
                        manifold_connectionindex_roomname.Item(table_manifold_psr)(auxindex), _
                        manifold_connectionindex_floor.Item(table_manifold_psr)(auxindex), _
                        manifold_connectionindex_flow.Item(table_manifold_psr)(auxindex), _
                        manifold_connectionindex_power.Item(table_manifold_psr)(auxindex), _
                        manifold_connectionindex_distance.Item(table_manifold_psr)(auxindex), _
                        manifold_connectionindex_temperatures.Item(table_manifold_psr)(auxindex), _
                        manifold_connectionindex_circlepower.Item(table_manifold_psr)(auxindex), failure, False)

                    ' Also records the position on the element. A floor heating stores it itself;
                    ' a group circuit stores it in dwg_circle_valvepositions.
                    SetValue(fhDwg.ps, Nothing, "ValvePosition", valvePos, fhDwg.whichcircle)

                Next
            End If
        Next

        'Storing modified entities
        For Each fhmpsr As PipeSystemReplacer In doc.FloorHeatingManifoldList
            ' Manifolds, floor heatings and groups are stored once, after all their values have
            ' been set.
            fhmpsr.store()
        Next
        For Each fhpsr As PipeSystemReplacer In doc.FloorHeatingList
            fhpsr.store()
        Next
        For Each dwgpsr As PipeSystemReplacer In doc.DryWetGroupList
            dwgpsr.store()
        Next


        Return 1
    End Function

    ''' <summary>
    ''' For each system-6 outlet of one manifold, seeds the outlet's entries and lets
    ''' PressureCollectRecursive sum pressure drops, lengths and room data along its circuit. A
    ''' manifold already in checkedelements is skipped. Marking it first stops the walks from
    ''' re-entering it. The first unconnected connection shows an error and ends the method, so
    ''' later outlets are not summed.
    ''' </summary>
    Public Sub PressureCollect(ByVal doc As DocumentReplacer, ByVal psr As PipeSystemReplacer)
        If checkedelements.Contains(psr) Then
            Exit Sub
        End If

        checkedelements.Add(psr)

        Dim fhm As Objects.FloorHeatingManifold = DirectCast(psr.PipeSystem, Objects.FloorHeatingManifold)

        For Each cr As ConnectionReplacer In psr.Connections

            Dim psConnection As PipeSystemConnection = cr.Connection

            If psConnection.Connected.Value = 0 Then
                If Not httemp.ContainsKey(psr.Doc) Then httemp.Add(psr.Doc, psr.Doc.Name)
                doc.showError(psr, fhm.Position, "Nincs csatlakoztatva egy objektum!")
                Exit Sub
            Else
                'Innentől recurzívan...
                If TypeOf cr.Connected.PipeSystem Is Objects.WaterPipe Then
                    Dim wPipe As Objects.WaterPipe = DirectCast(cr.Connected.PipeSystem, Objects.WaterPipe)

                    If wPipe.System = 6 Then
                        ' A water-pipe outlet starts its sums with that pipe's p_sum and Length,
                        ' and later duplicate seeds are ignored. The pipe is the walk's starting
                        ' element, whose own value is never added again.
                        If Not manifold_connectionindex_resistance.ContainsKey(psr) Then
                            manifold_connectionindex_resistance.Add(psr, _
                                    New Dictionary(Of Integer, Double))
                        End If
                        If Not manifold_connectionindex_resistance.Item(psr). _
                        ContainsKey(cr.Connection.Index) Then
                            manifold_connectionindex_resistance.Item(psr).Add(cr.Connection.Index, _
                                                                              wPipe.p_sum)
                        End If

                        If Not psr_connections.ContainsKey(psr) Then
                            psr_connections.Add(psr, New Dictionary(Of ConnectionReplacer, Double))
                        End If

                        If Not psr_connections.Item(psr).ContainsKey(cr) Then
                            psr_connections.Item(psr).Add(cr, wPipe.p_sum)
                        End If

                        ListInit(psr, cr.Connection.Index, wPipe.Length)

                        PressureCollectRecursive(doc, psr, cr, cr.Connected)
                    End If
                ElseIf TypeOf cr.Connected.PipeSystem Is Objects.Fitting Then
                    Dim fit As Objects.Fitting = DirectCast(cr.Connected.PipeSystem, Objects.Fitting)

                    If fit.System = 6 Then
                        ' A fitting outlet contributes nothing itself, so its sums start at 0.
                        If Not manifold_connectionindex_resistance.ContainsKey(psr) Then
                            manifold_connectionindex_resistance.Add(psr, _
                                                New Dictionary(Of Integer, Double))

                        End If
                        If Not manifold_connectionindex_resistance.Item(psr). _
                        ContainsKey(cr.Connection.Index) Then
                            manifold_connectionindex_resistance.Item(psr).Add(cr.Connection.Index, 0)
                        End If

                        If Not psr_connections.ContainsKey(psr) Then
                            psr_connections.Add(psr, New Dictionary(Of ConnectionReplacer, Double))
                        End If

                        If Not psr_connections.Item(psr).ContainsKey(cr) Then
                            psr_connections.Item(psr).Add(cr, 0)
                        End If

                        ListInit(psr, cr.Connection.Index, 0)

                        PressureCollectRecursive(doc, psr, cr, cr.Connected)
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Walks one outlet's circuit from checkingpsr and adds each element's contribution to outlet
    ''' cr, in the resistance table, psr_connections and the data columns. All walks share
    ''' checkedelements, and only groups may be visited more than once, once per circuit. Meeting a
    ''' visited non-group element is reported as a loop. A non-group element with more than two
    ''' connections is reported as a branch. Either way every column of the outlet is reset and the
    ''' call ends.
    ''' </summary>
    Public Sub PressureCollectRecursive(ByVal doc As DocumentReplacer, _
    ByVal psr As PipeSystemReplacer, ByVal cr As ConnectionReplacer, _
    ByVal checkingpsr As PipeSystemReplacer, Optional ByVal cindex As Integer = -1)
        If checkedelements.Contains(checkingpsr) AndAlso Not TypeOf checkingpsr.PipeSystem Is Objects.DryWetGroup Then
            If Not httemp.ContainsKey(psr.Doc) Then httemp.Add(psr.Doc, psr.Doc.Name)

            Dim cpsc As PipeSystemConnection = cr.Connection
            doc.showError(psr, cpsc.Point, "HIBA! Hurok!")


            ' The reset relies on ListInit having created these entries, which PressureCollect
            ' does before the first call.
            manifold_connectionindex_resistance.Item(psr).Item(cr.Connection.Index) = 0
            psr_connections.Item(psr).Item(cr) = 0
            manifold_connectionindex_sumpipelength.Item(psr).Item(cr.Connection.Index) = 0
            manifold_connectionindex_diameter.Item(psr).Item(cr.Connection.Index) = ""
            manifold_connectionindex_PLength.Item(psr).Item(cr.Connection.Index) = ""
            manifold_connectionindex_roomname.Item(psr).Item(cr.Connection.Index) = ""
            manifold_connectionindex_roomnumber.Item(psr).Item(cr.Connection.Index) = ""
            manifold_connectionindex_floor.Item(psr).Item(cr.Connection.Index) = ""
            manifold_connectionindex_flow.Item(psr).Item(cr.Connection.Index) = 0
            manifold_connectionindex_power.Item(psr).Item(cr.Connection.Index) = 0
            manifold_connectionindex_distance.Item(psr).Item(cr.Connection.Index) = ""
            manifold_connectionindex_temperatures.Item(psr).Item(cr.Connection.Index) = ""
            manifold_connectionindex_circlepower.Item(psr).Item(cr.Connection.Index) = 0

            Exit Sub
        Else
            If Not checkedelements.Contains(checkingpsr) Then checkedelements.Add(checkingpsr)
        End If

        'Ha nem fordul vissza, akkor a körön csak egy elág lehet.
        If Not TypeOf checkingpsr.PipeSystem Is Objects.DryWetGroup AndAlso checkingpsr.Connections.Count > 2 Then

            If Not httemp.ContainsKey(psr.Doc) Then httemp.Add(psr.Doc, psr.Doc.Name)
            Dim cpsc As PipeSystemConnection = cr.Connection
            doc.showError(psr, cpsc.Point, "Elágazás van a hálózatban!")

            manifold_connectionindex_resistance.Item(psr).Item(cr.Connection.Index) = 0
            psr_connections.Item(psr).Item(cr) = 0
            manifold_connectionindex_sumpipelength.Item(psr).Item(cr.Connection.Index) = 0
            manifold_connectionindex_diameter.Item(psr).Item(cr.Connection.Index) = ""
            manifold_connectionindex_PLength.Item(psr).Item(cr.Connection.Index) = ""
            manifold_connectionindex_roomname.Item(psr).Item(cr.Connection.Index) = ""
            manifold_connectionindex_roomnumber.Item(psr).Item(cr.Connection.Index) = ""
            manifold_connectionindex_floor.Item(psr).Item(cr.Connection.Index) = ""
            manifold_connectionindex_flow.Item(psr).Item(cr.Connection.Index) = 0
            manifold_connectionindex_power.Item(psr).Item(cr.Connection.Index) = 0
            manifold_connectionindex_distance.Item(psr).Item(cr.Connection.Index) = ""
            manifold_connectionindex_temperatures.Item(psr).Item(cr.Connection.Index) = ""
            manifold_connectionindex_circlepower.Item(psr).Item(cr.Connection.Index) = 0

            Exit Sub
        End If


        For Each c As ConnectionReplacer In checkingpsr.Connections
            ' Inside a group only the connection right after the entry is followed, so a wet group
            ' entered at 2 is left at 3. Other elements follow all their connections.
            If Not TypeOf checkingpsr.PipeSystem Is Objects.DryWetGroup _
            OrElse c.Connection.Index = cindex + 1 Then
                ' Groups are entered only on even connection indices. A neighbouring group reached
                ' on an odd index is not followed.
                If Not TypeOf c.Connected.PipeSystem Is Objects.DryWetGroup _
                OrElse c.ConnectedIndex Mod 2 <> 1 Then
                    ' Visited elements are not re-entered. This stops the walk from going back
                    ' along the pipe it came from and from returning into the manifold.
                    If Not checkedelements.Contains(c.Connected) OrElse _
                    TypeOf (c.Connected.PipeSystem) Is Objects.DryWetGroup Then
                        Dim cpc As PipeSystemConnection = c.Connection
                        If cpc.Connected.Value = 0 Then
                            If Not httemp.ContainsKey(psr.Doc) Then httemp.Add(psr.Doc, psr.Doc.Name)
                            doc.showError(checkingpsr, "Nincs csatlakoztatva egy objektum!")
                            Exit Sub
                        Else
                            'Innentől recurzívan...
                            'FH
                            If TypeOf c.Connected.PipeSystem Is Objects.Equipment Then
                                ' A floor heating fills the outlet's columns. Room name and number
                                ' come from its properties 1 and 0, or "" on failure. It is mapped
                                ' with circuit 0, and its pressure drop and pipe length × 1000 are
                                ' added to the sums. The walk then continues through it.
                                If TypeOf c.Connected.PipeSystem Is Objects.FloorHeating Then
                                    Dim fh As Objects.FloorHeating = _
                                        DirectCast(c.Connected.PipeSystem, _
                                        Objects.FloorHeating)

                                    'Nyomásesést hozzáadja.
                                    manifold_connectionindex_resistance.Item(psr). _
                                        Item(cr.Connection.Index) = _
                                        manifold_connectionindex_resistance.Item(psr). _
                                        Item(cr.Connection.Index) + _
                                        GetValue(fh, 0, "PressureDrop")


                                    psr_connections.Item(psr).Item(cr) = psr_connections.Item(psr).Item(cr) _
                                        + GetValue(fh, 0, "PressureDrop")

                                    'Pipe length-t hozzáadja
                                    manifold_connectionindex_sumpipelength.Item(psr).Item(cr.Connection.Index) = _
                                        manifold_connectionindex_sumpipelength.Item(psr).Item(cr.Connection.Index) + _
                                        (fh.PipeLength * 1000)
                                    manifold_connectionindex_diameter.Item(psr).Item(cr.Connection.Index) = fh.Diameter
                                    manifold_connectionindex_PLength.Item(psr).Item(cr.Connection.Index) = Math.Round(fh.PipeLength, 2).ToString
                                    Try
                                        manifold_connectionindex_roomname.Item(psr).Item(cr.Connection.Index) = doc.Objects_Properties(c.Connected)(1)
                                    Catch ex As System.Exception
                                        manifold_connectionindex_roomname.Item(psr).Item(cr.Connection.Index) = ""
                                    End Try
                                    Try
                                        manifold_connectionindex_roomnumber.Item(psr).Item(cr.Connection.Index) = doc.Objects_Properties(c.Connected)(0)
                                    Catch ex As System.Exception
                                        manifold_connectionindex_roomnumber.Item(psr).Item(cr.Connection.Index) = ""
                                    End Try
                                    manifold_connectionindex_floor.Item(psr).Item(cr.Connection.Index) = c.Connected.FloorHandle
                                    manifold_connectionindex_flow.Item(psr).Item(cr.Connection.Index) = fh.CircleFlow
                                    manifold_connectionindex_power.Item(psr).Item(cr.Connection.Index) = fh.HeatingPower
                                    manifold_connectionindex_distance.Item(psr).Item(cr.Connection.Index) = fh.Distance.ToString
                                    manifold_connectionindex_temperatures.Item(psr).Item(cr.Connection.Index) = fh.SupplyTemp.ToString + "/" + fh.ReturnTemp.ToString
                                    manifold_connectionindex_circlepower.Item(psr). _
                                            Item(cr.Connection.Index) = fh.CirclePower

                                    If TypeOf psr.PipeSystem Is Objects.FloorHeatingManifold Then
                                        Dim fhm As Objects.FloorHeatingManifold = _
                                        DirectCast(psr.PipeSystem, Objects.FloorHeatingManifold)

                                        Add_Fhm_fhordwg_whichcircle_cr(fhm, fh, 0, cr)
                                    End If


                                    'Fizikailag végig kell menni...
                                    PressureCollectRecursive(doc, psr, cr, c.Connected)
                                ElseIf TypeOf c.Connected.PipeSystem Is _
                                    Objects.FloorHeatingManifold Then
                                    'Ha a körben csak a saját manifold van, akkor azt nem kell figyelembe venni.
                                    If c.Connected.Handle = psr.Handle Then
                                    Else
                                        'Ha nem önmagához kapcsolodik, akkor ezt hibának kell tekinteni.

                                        If Not httemp.ContainsKey(psr.Doc) Then httemp.Add(psr.Doc, psr.Doc.Name)
                                        ' Reaching a manifold other than the one being summed, or
                                        ' equipment that is not a floor heating, ends the walk
                                        ' with an error. Reaching its own manifold ends the walk
                                        ' silently.
                                        doc.showError(psr, cr.Connection.Point, "Nem megfelelő hálózat, idegen berendezés!")
                                        Exit Sub
                                    End If
                                Else
                                    If Not httemp.ContainsKey(psr.Doc) Then httemp.Add(psr.Doc, psr.Doc.Name)
                                    doc.showError(psr, cr.Connection.Point, "Nem megfelelő hálózat, idegen berendezés!")
                                    Exit Sub
                                End If

                                'DT
                            ElseIf TypeOf c.Connected.PipeSystem Is Objects.DryWetGroup Then
                                ' A group contributes the circuit chosen by ConnectedIndex \ 2. It
                                ' adds the larger of its pressure drops, its length × 1000, and
                                ' its flow, power, distance and temperatures for the current
                                ' manifold mode. The walk continues with that entry index.
                                Dim dwGroup As Objects.DryWetGroup = _
                                    DirectCast(c.Connected.PipeSystem, Objects.DryWetGroup)

                                'Nyomásesést hozzáadja.
                                manifold_connectionindex_resistance.Item(psr). _
                                    Item(cr.Connection.Index) = _
                                    manifold_connectionindex_resistance.Item(psr). _
                                    Item(cr.Connection.Index) + GetValue(dwGroup, c.ConnectedIndex \ 2, "PressureDrop")

                                psr_connections.Item(psr).Item(cr) = _
                                    psr_connections.Item(psr).Item(cr) + GetValue(dwGroup, c.ConnectedIndex \ 2, "PressureDrop")


                                'Pipe length-t hozzáadja
                                manifold_connectionindex_sumpipelength.Item(psr).Item(cr.Connection.Index) = _
                                    manifold_connectionindex_sumpipelength.Item(psr).Item(cr.Connection.Index) + _
                                    (GetPipelength(dwGroup, c.ConnectedIndex \ 2, c.Connected) * 1000)
                                manifold_connectionindex_diameter.Item(psr).Item(cr.Connection.Index) = dwGroup.Diameter
                                manifold_connectionindex_PLength.Item(psr).Item(cr.Connection.Index) = Math.Round(GetPipelength(dwGroup, c.ConnectedIndex \ 2, c.Connected), 2).ToString

                                Try
                                    'Ha drygroup split az element akkor nem csak egy érték lesz... kell egy split.

                                    For j = 0 To doc.Objects_Properties(c.Connected).Count - 1 Step 2
                                        ' Properties come as number/name pairs. ["101", "Kitchen",
                                        ' "102", "Hall"] yields "101; 102" and "Kitchen; Hall".
                                        If j > 0 Then
                                            manifold_connectionindex_roomnumber.Item(psr).Item(cr.Connection.Index) = _
                                                manifold_connectionindex_roomnumber.Item(psr).Item(cr.Connection.Index) + "; "
                                            manifold_connectionindex_roomname.Item(psr).Item(cr.Connection.Index) = _
                                                manifold_connectionindex_roomname.Item(psr).Item(cr.Connection.Index) + "; "
                                        End If
                                        manifold_connectionindex_roomnumber.Item(psr).Item(cr.Connection.Index) = _
                                            manifold_connectionindex_roomnumber.Item(psr).Item(cr.Connection.Index) + _
                                            doc.Objects_Properties(c.Connected)(j)
                                        manifold_connectionindex_roomname.Item(psr).Item(cr.Connection.Index) = _
                                            manifold_connectionindex_roomname.Item(psr).Item(cr.Connection.Index) + _
                                                doc.Objects_Properties(c.Connected)(j + 1)
                                    Next
                                Catch ex As System.Exception
                                    manifold_connectionindex_roomnumber.Item(psr).Item(cr.Connection.Index) = ""
                                End Try

                                manifold_connectionindex_floor.Item(psr).Item(cr.Connection.Index) = _
                                    c.Connected.FloorHandle

                                'DRY -> Hozzáadja a flowt-ot
                                manifold_connectionindex_flow.Item(psr).Item(cr.Connection.Index) = _
                                    GetValue(dwGroup, c.ConnectedIndex \ 2, "Flow")

                                manifold_connectionindex_power.Item(psr).Item(cr.Connection.Index) = _
                                    GetPower(dwGroup, Nothing, c.ConnectedIndex \ 2)

                                manifold_connectionindex_distance.Item(psr).Item(cr.Connection.Index) = _
                                    GetDistance(dwGroup, c.ConnectedIndex \ 2).ToString

                                'Temperature...
                                Dim h_or_c As Boolean = False
                                ' Cooling temperatures are shown when the group's manifold has no
                                ' heating member. This assignment changes only the local, not the
                                ' shared field.
                                If fhm_heatingcount.Item(dwgorfh_fhm.Item(c.Connected.PipeSystem)) > 0 Then
                                    h_or_c = False
                                Else
                                    h_or_c = True
                                End If

                                manifold_connectionindex_temperatures.Item(psr).Item(cr.Connection.Index) = _
                                    Math.Round(GetSupplyTemp(dwGroup, h_or_c), 2).ToString + "/" + Math.Round(GetReturnTemp(dwGroup, h_or_c), 2).ToString

                                manifold_connectionindex_circlepower.Item(psr). _
                                    Item(cr.Connection.Index) = GetPower(dwGroup, Nothing, c.ConnectedIndex \ 2)

                                If TypeOf psr.PipeSystem Is Objects.FloorHeatingManifold Then
                                    Dim fhm As Objects.FloorHeatingManifold = _
                                    DirectCast(psr.PipeSystem, Objects.FloorHeatingManifold)

                                    Add_Fhm_fhordwg_whichcircle_cr(fhm, dwGroup, c.ConnectedIndex \ 2, cr)
                                End If

                                PressureCollectRecursive(doc, psr, cr, c.Connected, c.ConnectedIndex)
                            Else
                                'vizvezeték
                                If TypeOf c.Connected.PipeSystem Is Objects.WaterPipe Then
                                    Dim wPipe As Objects.WaterPipe = _
                                        DirectCast(c.Connected.PipeSystem, Objects.WaterPipe)

                                    'Nyomásesést hozzáadja.
                                    manifold_connectionindex_resistance.Item(psr). _
                                        Item(cr.Connection.Index) = _
                                        manifold_connectionindex_resistance.Item(psr). _
                                        Item(cr.Connection.Index) + wPipe.p_sum

                                    psr_connections.Item(psr).Item(cr) = _
                                        psr_connections.Item(psr).Item(cr) + wPipe.p_sum

                                    manifold_connectionindex_sumpipelength.Item(psr).Item(cr.Connection.Index) = _
                                        manifold_connectionindex_sumpipelength.Item(psr).Item(cr.Connection.Index) + _
                                        wPipe.Length
                                End If

                                PressureCollectRecursive(doc, psr, cr, c.Connected)
                            End If
                        End If
                    End If
                End If
            End If
        Next

    End Sub

End Class
