' Sizes and checks the diameters of a vacuum drainage network whose pipes form a tree from roof
' drains down to an outlet pipe (preid 0), held in hashtables of pipetable, FittingTable and
' EquipmentTable keyed by element number. VacuumCalcMain prepares the tree (flows, elbow pairs,
' tail pipes, column lengths), then OneBranchCalculate walks each drain's branch from its end pipe
' to the outlet, choosing diameters by velocity bands and summing friction and fitting losses. In
' mode 0, SetMinDiam and CheckAll then set pressure-based limits, and MaxLengthBranchCalculate
' resizes branch by branch so losses approach the available static head; PipeDiameterChanged,
' PipeDiameterChanged_Down and the two MinMaxDiamChanged routines carry every size change to
' neighbouring pipes' min and max limits. In mode 1 the same branch walk fills a QueryTable shown
' in a dialog that can be rerun, and WriteError collects one message per element. Option Compare
' Text makes the = and <> string tests here case-insensitive.
Option Compare Text

Imports Autodesk.AutoCAD.Geometry
Imports WeltaVex.Objects

Public Class VacuumCalc
    ''' <summary>
    ''' VacuumCalcMain checks this after MaxLengthBranchCalculate; OneBranchCalculate declares its
    ''' own local retval, so its assignments stay local and do not reach this field.
    ''' </summary>
    Dim retval As Integer
    ''' <summary>
    ''' Result table for display mode; ShowCalcResultInit replaces it, and each branch adds a group
    ''' of sub-rows keyed by qtcounter as text.
    ''' </summary>
    Dim qt As New QueryTable
    Dim qtcounter As Integer
    ''' <summary>
    ''' Working copies of the caller's error flag and comma-separated document-name list; WriteError
    ''' updates them, and VacuumCalcMain copies them back only on its normal end.
    ''' </summary>
    Dim volthiba_nl As Integer
    Dim docnames_nl As String
    Dim docr As DocumentReplacer
    ''' <summary>
    ''' One remaining pressure per OneBranchCalculate call, appended in call order; after
    ''' ShowCalcResultInit clears it, its indexes match the rd_qt_rows keys, which ShowCalcResult
    ''' relies on to find the branches with the largest and smallest remainder.
    ''' </summary>
    Dim pressureremainders As New List(Of Double)
    Dim pipetables As New Hashtable
    Dim fittingtables As New Hashtable
    Dim equipmenttables As New Hashtable
    ''' <summary>
    ''' Per pipe number, the running sum of uniquevalue of every equipment whose path to the outlet
    ''' passes through that pipe; each pass copies it into the pipe's v_flow.
    ''' </summary>
    Dim pipetables_equipmentunique As New Hashtable
    ''' <summary>
    ''' Total pipe length from each roof drain's own pipe down to the outlet, shown in the summary
    ''' row divided by 1000.
    ''' </summary>
    Dim roofDrainlengths As New Dictionary(Of PipeSystemReplacer, Double)
    ''' <summary>
    ''' Inlet loss worked out by OneBranchCalculate at each roof drain; MaxLengthBranchCalculate
    ''' adds it to a branch's friction sum and subtracts it from that branch's available pressure.
    ''' </summary>
    Dim roofDrainpressures As New Dictionary(Of PipeSystemReplacer, Double)
    ''' <summary>
    ''' Drains ordered by the summed friction of their path; equal sums are nudged by 0.01 so each
    ''' drain keeps its own key, and the branches are later handled from the largest key down.
    ''' </summary>
    Dim pressure_on_branches As New SortedDictionary(Of Double, PipeSystemReplacer)
    Dim roofDrainhash As New Dictionary(Of PipeSystemReplacer, Integer)
    ''' <summary>
    ''' Maps the number of a roof drain's own pipe to that drain; OneBranchCalculate looks up its
    ''' start pipe here, so every end pipe it is started from needs a drain.
    ''' </summary>
    Dim Pipe_RoofDrainhash As New Dictionary(Of Integer, PipeSystemReplacer)
    ''' <summary>
    ''' Elements already reported by WriteError, so each element shows only its first message.
    ''' </summary>
    Dim failedpsrs As New List(Of PipeSystemReplacer)
    ''' <summary>
    ''' p_sum captured when a pipe is first frozen during balancing; PressureCalcOnBranchTillFirst
    ''' adds this stored value for frozen pipes instead of their current one.
    ''' </summary>
    Dim processed_pressures As New Dictionary(Of Integer, Double)
    Dim outputtables As New Hashtable
    Dim temperature As Double
    Dim ttable As TemperatureTable
    Dim pipepressures40 As New Dictionary(Of Integer, Double)
    ''' <summary>
    ''' A vertical pipe whose own length and column length are both under this value is sized as
    ''' horizontal (horizontalNEW = 1); a project VerticalBorder above 1 replaces the default.
    ''' </summary>
    Dim verticalborder As Integer = 1500
    ''' <summary>
    ''' Shared cursor for OneBranchCalculate and MaxLengthBranchCalculate; each walk overwrites it.
    ''' </summary>
    Dim pipetemp As New pipetable
    ''' <summary>
    ''' Per family, per nominal diameter, a list whose first item is the inner diameter passed to
    ''' VelocityCalc and PipePressureCalc; GetDiameters_ElseParams fills it once per family.
    ''' </summary>
    Dim family_diameter_innerdiameter_else As New Dictionary(Of Integer, Dictionary(Of Double, List(Of Double)))
    ''' <summary>
    ''' Per family, the list of available diameters; every size step in this class moves one index
    ''' in this list, and the stepping treats the list as running from small to large.
    ''' </summary>
    Dim family_diameter As New Dictionary(Of Integer, List(Of Double))

    Dim teecurves As New Dictionary(Of Integer, List(Of Integer))
    Dim maxfirstfittingpressure As Double = 0
    ''' <summary>
    ''' Stack-mode settings: when isstack is above 0, maxvelocity comes from the caller, connheight
    ''' is kept, and zcoord becomes the caller's z minus connheight, the level that drain heights
    ''' are measured from; otherwise maxvelocity is 2.5 and zcoord keeps its current value.
    ''' </summary>
    Dim maxvelocity As Double
    Dim zcoord As Double = 0
    Dim connheight As Double = 0
    Dim isstack As Integer
    ''' <summary>
    ''' Topmost pipe of a long vertical run found by walking up from the outlet pipe, or -1 when
    ''' none was found; MaxLengthBranchCalculate treats the column below it separately.
    ''' </summary>
    Dim downpipeindex As Integer = -1
    ''' <summary>
    ''' Number of the pipe with preid 0; MaxLengthBranchCalculate moves it to the pipe just above
    ''' downpipeindex when a down pipe exists, and branch sums stop at this pipe.
    ''' </summary>
    Dim firstpipeindex As Integer = -1
    ''' <summary>
    ''' Stays 0 until the mode-0 limit pass ends; only after that do MinMaxDiamChanged calls go on
    ''' to PipeDiameterChanged, and it also selects which message WriteError receives there.
    ''' </summary>
    Dim optimized As Integer = 0

    ''' <summary>
    ''' One summary row per branch, keyed by qtcounter; column 9 holds the branch status text that
    ''' ShowCalcResult flags.
    ''' </summary>
    Dim rd_qt_rows As New Dictionary(Of Integer, String())
    ''' <summary>
    ''' Exit loss with factor 1 at the outlet pipe's velocity; ParameterCalc refreshes it for the
    ''' outlet pipe, and each branch's available pressure has it subtracted.
    ''' </summary>
    Dim outlet_resistance As Double = 0

    ''' <summary>
    ''' Pressure allowed for a pipe: 45000 above diameter 190, else 80000, in the units the table
    ''' divides by 100 to show mbar, so 80000 displays as 800. It bounds a pipe's own friction p_s
    ''' and the cumulative depression checks.
    ''' </summary>
    Private Function PressureLimit(ByVal diameter As Double) As Double
        If diameter > 190 Then
            Return 45000
        Else
            Return 80000
        End If
    End Function

    ''' <summary>
    ''' Local loss of one fitting or a group: kfactor times ttable.Suruseg times the square of the
    ''' velocity over 2. The flow argument receives velocities from VelocityCalc; kfactor 0.5 and
    ''' velocity 2 give Suruseg times 1.
    ''' </summary>
    Public Function FittingPressureCalc(ByVal flow As Double, ByVal kfactor As Double) As Double

        Return kfactor * ttable.Suruseg * flow * flow / 2
    End Function

    ''' <summary>
    ''' Runs one whole calculation over the caller's tables, which become the class fields. Mode 0
    ''' sizes and balances diameters; mode 1 shows the result dialog. Returns 0 when a family's data
    ''' cannot be read, a non-coupling follows a drain, a stack outlet pipe is not horizontal, or a
    ''' branch fails; otherwise 1. returnstring holds the failure text on the normal end whatever
    ''' the result, so callers go by the return value.
    ''' </summary>
    Public Function VacuumCalcMain(ByRef returnstring As String, ByRef outputt As Hashtable, ByRef pipet As Hashtable, ByRef fittingt As Hashtable, ByRef equipmentt As Hashtable, ByVal projectd As ProjectTable, ByVal doc As DocumentReplacer, ByVal mode As Integer, ByRef volthiba_nemleallas As Integer, ByRef docnames_nemleallas As String, Optional ByVal _maxvelocity As Double = 0, Optional ByVal _zcoord As Double = 0, Optional ByVal _connheight As Double = 0, Optional ByVal _isstack As Integer = 0) As Integer
        ' Preset text; the early returns below either leave it or replace it with their own
        ' message.
        returnstring = "A méretezés nem elvégezhető, részletek a rajzban"
        retval = 1
        volthiba_nl = volthiba_nemleallas
        docnames_nl = docnames_nemleallas

        ' Outside stack mode the velocity cap stays 2.5, and OneBranchCalculate still applies it
        ' to the outlet pipe's display flag.
        maxvelocity = 2.5
        isstack = _isstack
        If isstack > 0 Then
            maxvelocity = _maxvelocity
            zcoord = _zcoord - _connheight
            connheight = _connheight
        End If

        docr = doc

        outputtables = outputt
        pipetables = pipet
        fittingtables = fittingt
        equipmenttables = equipmentt

        Dim etable As EquipmentTable

        Dim ftable As FittingTable

        Dim ptable As New pipetable
        Dim pipetablecounter As Integer

        Dim branchretval As Integer

        ' Per-run maps are emptied here before the walks below add to them.
        roofDrainlengths.Clear()
        roofDrainpressures.Clear()
        roofDrainhash.Clear()
        Pipe_RoofDrainhash.Clear()
        pressure_on_branches.Clear()

        ' A project VerticalBorder of 1 or less, or none at all, keeps the current
        ' horizontal-treatment limit.
        If ProjectMan.ProjectManager.Instance.Project.GetProperty("VerticalBorder") IsNot Nothing Then
            If CInt(ProjectMan.ProjectManager.Instance.Project.GetProperty("VerticalBorder")) > 1 Then
                verticalborder = CInt(ProjectMan.ProjectManager.Instance.Project.GetProperty("VerticalBorder"))
            End If
        End If

        ' Temperature table built from the project's RainWaterTemperature; its Suruseg factor
        ' enters every pressure term computed here.
        ttable = New TemperatureTable(CInt(ProjectMan.ProjectManager.Instance.Project.GetProperty("RainWaterTemperature")))

        ' FIRST SECTION: PROCESS PIPES
        ' Get firstpipeindex and the down pipe index (vertical run longer than the limit)
        Dim pipetableenum As IEnumerator = pipetables.Keys.GetEnumerator
        While pipetableenum.MoveNext
            ' Per-run pipe reset: origdiameter keeps the drawn size, which
            ' PressureCalcOnBranchTillFirst compares against, and processed = 0 unfreezes the pipe
            ' for sizing.
            ptable = CType(pipetables.Item(pipetableenum.Current), pipetable)
            ptable.origdiameter = ptable.diameter
            ptable.processed = 0

            Try
                ' Diameter data is read once per family; the table name comes from the pipe object
                ' when it is a Pipe, else the vacuumpipe default, and any exception ends the run
                ' with 0 and a database error text.
                If Not family_diameter_innerdiameter_else.ContainsKey(ptable.family) Then
                    Dim pipeobj As Pipe = TryCast(ptable.psr.PipeSystem, Pipe)
                    Dim tablename As String = "vacuumpipe"
                    If pipeobj IsNot Nothing Then
                        tablename = pipeobj.TableName
                    End If
                    Calculations.GetDiameters_ElseParams(ptable.family, tablename, family_diameter, family_diameter_innerdiameter_else, False, False)
                End If
            Catch ex As Exception
                returnstring = "Adatbázis hiba"
                Return 0
            End Try

            ' Each pipe's flow sum starts at 0 here; section three adds each equipment's
            ' uniquevalue to it.
            pipetables_equipmentunique.Add(CInt(pipetableenum.Current), 0.0)
            ' The pipe with no predecessor becomes firstpipeindex; in stack mode it must be
            ' horizontal, or the run stops with 0 after marking it.
            If ptable.preid = 0 Then
                If isstack = 1 AndAlso ptable.horizontal = 0 Then
                    doc.showError(ptable.psr, "A kifolyócsőnek vízszintesnek kell lennie!")
                    Return 0
                End If
                firstpipeindex = ptable.number
                Dim temppipetable As New pipetable
                temppipetable = CType(pipetables.Item(ptable.number), pipetable)
                ' Walks up from the outlet through single-successor pipes, summing vertical
                ' lengths; when a horizontal pipe follows a vertical run longer than 1500,
                ' downpipeindex becomes that horizontal pipe's preid, the top of the run. Example:
                ' outlet 1, vertical 2 (1000) and 3 (800), then horizontal 4 with one successor:
                ' at 4 the sum is 1800, so downpipeindex = 3.
                Dim templenght As Double = 0
                While (temppipetable.postpipeids.Count = 1)
                    If temppipetable.horizontal = 1 Then
                        If templenght > 1500 Then
                            downpipeindex = temppipetable.preid
                        End If
                        templenght = 0
                    Else
                        templenght += temppipetable.length
                    End If
                    temppipetable = CType(pipetables.Item(temppipetable.postpipeids.Item(0)), pipetable)
                End While
                ' The loop stops before handling the first pipe with zero or several successors,
                ' so that pipe is tested here against 1900 instead: in the example above, if pipe
                ' 4 branched, 1800 would not exceed 1900 and no down pipe would be set.
                If firstpipeindex <> temppipetable.number Then
                    If (temppipetable.horizontal = 1) Then
                        If templenght > 1900 Then
                            downpipeindex = temppipetable.preid
                        End If
                    End If
                End If
            End If
        End While

        ' SECOND SECTION: PROCESS FITTINGS
        ' set parent pipe id, and find the elbow pairs
        ftable = New FittingTable
        Dim fittingcounter As IEnumerator = fittingtables.Keys.GetEnumerator
        While fittingcounter.MoveNext
            ftable = CType(fittingtables.Item(fittingcounter.Current), FittingTable)
            If ftable.prepipeid > 0 Then
                ' Registers each fitting on the pipe it follows (its prepipeid); sorting keeps
                ' postfittingids in number order, which the FittF counting in OneBranchCalculate
                ' follows.
                CType(pipetables.Item(ftable.prepipeid), pipetable).postfittingids.Add(CInt(fittingcounter.Current))
                CType(pipetables.Item(ftable.prepipeid), pipetable).postfittingids.Sort()
            End If
            ' Pairs two touching elbows of family 12 whose end diameters are all equal, but only
            ' when this elbow also touches a vacuum pipe directly or through a coupling; both
            ' record each other's number as partnerelbow. When several matching elbows touch, the
            ' last one seen becomes the partner.
            If ftable.partnerelbow = 0 AndAlso ftable.family = 12 AndAlso TypeOf (ftable.psr.PipeSystem) Is Elbow Then
                Dim thiselbow As Elbow = DirectCast(ftable.psr.PipeSystem, Elbow)
                If thiselbow.Diameter0 = thiselbow.Diameter1 Then
                    Dim isthereelbow As Integer = 0
                    Dim isthervpipe As Integer = 0
                    Dim pernum As Integer = 0
                    For Each conn As ConnectionReplacer In ftable.psr.Connections
                        If TypeOf (conn.Connected.PipeSystem) Is Elbow Then
                            Dim tempelbow As Elbow = DirectCast(conn.Connected.PipeSystem, Elbow)
                            If tempelbow.Diameter1 = tempelbow.Diameter0 AndAlso tempelbow.Diameter0 = thiselbow.Diameter0 Then
                                isthereelbow = 1
                                pernum = tempelbow.Number
                            End If
                        ElseIf TypeOf (conn.Connected.PipeSystem) Is VacuumPipe Or (TypeOf (conn.Connected.PipeSystem) Is Coupling AndAlso TypeOf (conn.Connected.Connections(1 - conn.Connection.ConnectedIndex).Connected.PipeSystem) Is VacuumPipe) Then
                            isthervpipe = 1
                        End If
                    Next
                    If isthereelbow + isthervpipe = 2 Then
                        ftable.partnerelbow = pernum
                        Dim fittingtable2 As FittingTable = CType(fittingtables.Item(pernum), FittingTable)
                        fittingtable2.partnerelbow = ftable.number
                        ' In display mode the pair's required diameter is the elbow's own, which
                        ' OneBranchCalculate then uses for the fitting velocity and shows in the
                        ' diameter column.
                        If mode = 1 Then
                            'Szinező => mód
                            ftable.reqdiameter = thiselbow.Diameter0
                            fittingtable2.reqdiameter = thiselbow.Diameter0
                        End If
                    End If
                End If
            End If
        End While

        ' THIRD SECTION: EQUIPMENT CALC
        ' Values are added to pipetables in the equipment tree
        ' Lengths of roofdrain branches are calculated
        ' Fittings in same equipment tree get the flow too

        etable = New EquipmentTable
        Dim equipmentcounter As IEnumerator = equipmenttables.Keys.GetEnumerator
        While equipmentcounter.MoveNext
            ' Each equipment is walked from its own pipe down to the outlet, so every pipe it
            ' passes collects its uniquevalue.
            etable = CType(equipmenttables.Item(equipmentcounter.Current), EquipmentTable)
            Dim tempindexes As New List(Of Integer)
            Dim temppipetable As New pipetable
            temppipetable = CType(pipetables.Item(etable.prepipeid), pipetable)

            temppipetable.postequipmentids.Add(CInt(equipmentcounter.Current))
            ' A roof drain marks its pipe as a head pipe (isfirst) and is indexed by that pipe
            ' number; only couplings may follow a drain's pipe, any other fitting stops the run
            ' with 0.
            If TypeOf (etable.psr.PipeSystem) Is RoofDrain Then
                temppipetable.isfirst = True
                Pipe_RoofDrainhash.Add(etable.prepipeid, etable.psr)

                For Each tempint As Integer In CType(pipetables.Item(etable.prepipeid), pipetable).postfittingids
                    ftable = CType(fittingtables.Item(tempint), FittingTable)
                    If Not TypeOf (ftable.psr.PipeSystem) Is Coupling Then
                        doc.showError(ftable.psr, "Összefolyó és cső között csak toldó tipusú idom lehet!")
                        Return 0
                    End If
                Next
            End If

            pipetablecounter = etable.prepipeid
            Dim rooflength As Double = 0
            Dim retvinter As Integer = 0

            Dim tailpipelength As Double = 0
            Dim tailpipeindexes As New List(Of Integer)
            While pipetablecounter > 0
                tempindexes.Add(pipetablecounter)
                ' After all equipment is walked, each pipe's v_flow is the total uniquevalue of
                ' every equipment above it: two drains of 3 and 5 sharing a pipe leave 8 there.
                pipetables_equipmentunique(pipetablecounter) = CDbl(pipetables_equipmentunique(pipetablecounter)) + etable.uniquevalue

                ptable = CType(pipetables.Item(pipetablecounter), pipetable)
                ptable.v_flow = CDbl(pipetables_equipmentunique(pipetablecounter))
                rooflength += ptable.length
                ' Fittings right after a head pipe take that pipe's current flow.
                If ptable.isfirst Then
                    For Each intfitt As Integer In ptable.postfittingids
                        CType(fittingtables.Item(intfitt), FittingTable).v_flow = ptable.v_flow
                    Next
                End If


                ' Fittings listed before this pipe get the equipment's flow added; a tee also
                ' keeps a per-branch split keyed by the arriving pipe, read later as
                ' v_flow_onbranches(prevpipe.number).
                For Each tempint As Integer In ptable.prefittings
                    ftable = CType(fittingtables.Item(tempint), FittingTable)
                    ftable.v_flow += etable.uniquevalue
                    If TypeOf (ftable.psr.PipeSystem) Is Tee Then
                        If ftable.v_flow_onbranches Is Nothing Then
                            ftable.v_flow_onbranches = New Dictionary(Of Integer, Double)
                        End If
                        If Not ftable.v_flow_onbranches.ContainsKey(pipetablecounter) Then
                            ftable.v_flow_onbranches.Add(pipetablecounter, 0.0)
                        End If
                        ftable.v_flow_onbranches.Item(pipetablecounter) += etable.uniquevalue
                    End If
                Next

                ' From a drain's pipe downward, pipes count as its tail while they are straight
                ' (line) and followed only by couplings; the first pipe that fails either test
                ' sets retvinter to 1, which ends the tail for this drain.
                If TypeOf (etable.psr.PipeSystem) Is RoofDrain And retvinter = 0 Then
                    If ptable.line = False Then
                        retvinter = 1
                    End If
                    For Each tempint As Integer In ptable.postfittingids
                        ftable = CType(fittingtables.Item(tempint), FittingTable)
                        If Not TypeOf (ftable.psr.PipeSystem) Is Coupling Then
                            retvinter = 1
                        End If
                    Next
                    If retvinter = 0 Then
                        ptable.tailpipe = True
                        tailpipelength += ptable.length
                        tailpipeindexes.Add(pipetablecounter)
                    End If

                End If
                pipetablecounter = ptable.preid
            End While
            ' Every tail pipe of a drain gets the whole tail's length as sumlength, which
            ' OneBranchCalculate compares with 2000 to pick the 1.5 velocity bound; SumLengthCalc
            ' later overwrites this on vertical tail pipes with their column length.
            If TypeOf (etable.psr.PipeSystem) Is RoofDrain Then
                roofDrainlengths.Add(etable.psr, rooflength)
                roofDrainpressures.Add(etable.psr, 0.0)
                roofDrainhash.Add(etable.psr, DirectCast(equipmentcounter.Current, Integer))
                For Each pipeind As Integer In tailpipeindexes
                    ptable = CType(pipetables.Item(pipeind), pipetable)
                    ptable.sumlength = tailpipelength
                Next
            End If

        End While

        ' FOURTH SECTION: search an end pipe as start point of the calculation
        Dim currstartpoint As Integer = 0
        Dim NoOneBranchCalculate As Integer = 0
        Dim start_pipetable_perator As IEnumerator = pipetables.Keys.GetEnumerator
        While start_pipetable_perator.MoveNext And NoOneBranchCalculate = 0
            ptable = CType(pipetables.Item(start_pipetable_perator.Current), pipetable)
            If ptable.postpipeids.Count = 0 Then
                currstartpoint = CInt(start_pipetable_perator.Current)
                NoOneBranchCalculate = 1
            End If
        End While
        pipetablecounter = currstartpoint

        ' Column lengths of the vertical runs
        SumLengthCalc(firstpipeindex)

        ' Display mode needs a fresh table and an empty remainder list before branch rows are
        ' added, so row keys and pressureremainders indexes both start at 0.
        If mode = 1 Then
            'Szinező => mód
            ShowCalcResultInit()
        End If
        ' Calculates every branch from its end pipe (no successors) down to the outlet and stops
        ' at the first that returns 0. In mode 0 the first branch to reach a pipe also chooses its
        ' diameter and marks it processed, so later branches reuse sizes of shared pipes.
        Dim oneless_retval As Integer = 1
        start_pipetable_perator = pipetables.Keys.GetEnumerator
        While oneless_retval = 1 AndAlso start_pipetable_perator.MoveNext
            ptable = CType(pipetables.Item(start_pipetable_perator.Current), pipetable)
            If ptable.postpipeids.Count = 0 Then
                oneless_retval = OneBranchCalculate(CInt(start_pipetable_perator.Current), mode)
            End If
        End While

        ' After the first sizing pass, limits are rebuilt from the outlet upward: processed flags
        ' are cleared, SetMinDiam sets pressure-based minimums, and CheckAll pushes them up while
        ' optimized is still 0, so MinMaxDiamChanged adjusts each pipe without recursing on its
        ' own.
        If mode = 0 Then
            'Optimalizálási futás utáni futások
            If firstpipeindex > 0 Then
                For Each pipeindex As Integer In pipetables.Keys
                    CType(pipetables.Item(pipeindex), pipetable).processed = 0
                Next
                SetMinDiam(firstpipeindex)
                CheckAll(firstpipeindex)
                ' From here on, every MinMaxDiamChanged adjustment also propagates through
                ' PipeDiameterChanged.
                optimized = 1
            End If
        End If

        If oneless_retval = 1 Then
            If mode = 1 Then
                'Szinező => mód
                Dim opentag As String = ""
                ' Dialog loop: any answer other than Cancel or Retry recalculates all branches in
                ' mode 2 (no resizing, no rows) and leaves with 1; Retry clears the table and
                ' recalculates with rows, then shows the dialog again; Cancel returns 1 at once
                ' with its own returnstring. opentag carries the expanded branch from one dialog
                ' to the next.
                Dim calcresult As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.None
                While mode = 1
                    mode = 2
                    calcresult = ShowCalcResult(opentag)
                    If calcresult = Windows.Forms.DialogResult.Cancel Then
                        returnstring = "malvin_node_kurvinyek"
                        Return 1
                    End If

                    If calcresult = Windows.Forms.DialogResult.Retry Then
                        ShowCalcResultInit()
                        mode = 1
                    End If

                    start_pipetable_perator = pipetables.Keys.GetEnumerator
                    While start_pipetable_perator.MoveNext
                        ptable = CType(pipetables.Item(start_pipetable_perator.Current), pipetable)
                        If ptable.postpipeids.Count = 0 Then
                            branchretval = OneBranchCalculate(CInt(start_pipetable_perator.Current), mode)
                        End If
                    End While

                    qt.BranchOpen(opentag)
                End While
                Return 1
            Else
                ' Balancing against available pressure runs in every mode except display once all
                ' branches succeeded.
                MaxLengthBranchCalculate()
                If retval = 0 Then
                    oneless_retval = 0
                End If
            End If
        End If
        ' Error flag and document names reach the caller only here; the returns above leave the
        ' caller's values as they were.
        volthiba_nemleallas = volthiba_nl
        docnames_nemleallas = docnames_nl
        returnstring = "A méretezés nem elvégezhető, részletek a rajzban"
        Return oneless_retval
    End Function

    ''' <summary>
    ''' Starts an empty result table with 15 sized columns and the two header rows, and clears
    ''' rd_qt_rows and pressureremainders so branch keys and remainder indexes restart together at
    ''' 0.
    ''' </summary>
    Private Sub ShowCalcResultInit()
        qt = New QueryTable
        qtcounter = 0

        Dim columnsizes As New List(Of Integer)

        columnsizes.Add(140)
        columnsizes.Add(70)
        columnsizes.Add(120)
        columnsizes.Add(130)

        columnsizes.Add(120)
        columnsizes.Add(140)

        columnsizes.Add(130)
        columnsizes.Add(120)

        columnsizes.Add(150)
        columnsizes.Add(120)

        columnsizes.Add(120)
        columnsizes.Add(130)
        columnsizes.Add(130)

        columnsizes.Add(130)

        columnsizes.Add(30)

        qt.Titles = New List(Of TitleElement)
        ' Titles carry no text, only widths, so the 15 widths must line up with the 15 cells (0 to
        ' 14) the branch rows use.
        For i As Integer = 0 To 14
            Dim title As TitleElement = New TitleElement("", columnsizes.Item(i))
            qt.Titles.Add(title)
        Next

        qt.BlankRow()
        'Szinezo
        qt.AddBoldRow({"Fej - Típus", "Név", "Térfogatáram", "Hossz kifolyóig", "Magasság [m]", "Rendelkezésre álló", "Aknaveszteség", "Nyomásesés", "Maradék nyomás", "(összefolyónál)", "Depresszió ellenőrzés"}, Nothing, Nothing)
        qt.AddRow({"", "", "[l/s]", "[m]", "[m]", "[mbar]", "[mbar]", "[mbar]", "[mbar]"}, Nothing, Nothing)

        rd_qt_rows.Clear()

        pressureremainders.Clear()
    End Sub

    ''' <summary>
    ''' Adds the per-branch summary rows with highlight flags and a closing row with the largest
    ''' remainder difference, then shows the modal list form and returns its dialog result; opentag
    ''' goes in and comes back with the form's value.
    ''' </summary>
    Private Function ShowCalcResult(ByRef opentag As String) As System.Windows.Forms.DialogResult
        Dim showNecessary As List(Of Integer)

        Dim finalresult As System.Windows.Forms.DialogResult
        ' The two MaxOfAList calls supply the values used as the largest and smallest remaining
        ' pressure across branches.
        Dim maxpressureremainder As Double = Calculations.MaxOfAList(pressureremainders, True)
        Dim differencepressureremainder As Double
        Dim minpressureremainder As Double = Calculations.MaxOfAList(pressureremainders, False)
        differencepressureremainder = maxpressureremainder - minpressureremainder

        ' Flag list by column index, where 0 leaves a cell plain and the other values select a
        ' highlight.
        showNecessary = New List(Of Integer)

        For i As Integer = 0 To 10
            showNecessary.Add(0)
        Next

        ' Index 8 is set only when branches differ by more than 10000 (100 mbar as displayed): 2
        ' on the branch holding the largest remainder, 3 on the one holding the smallest, 1 on the
        ' rest.
        For Each pkey As Integer In rd_qt_rows.Keys
            If differencepressureremainder > 10000 Then
                ' Branch keys equal remainder indexes because both restart at 0 together; IndexOf
                ' returns the first branch holding that exact value.
                If pkey = pressureremainders.IndexOf(maxpressureremainder) Then
                    showNecessary(8) = 2
                ElseIf pkey = pressureremainders.IndexOf(minpressureremainder) Then
                    showNecessary(8) = 3
                Else
                    showNecessary(8) = 1
                End If
            End If

            ' Any status other than OK flags column 9.
            If rd_qt_rows.Item(pkey)(9) <> "OK" Then
                showNecessary(9) = 1
            Else
                showNecessary(9) = 0
            End If

            showNecessary(10) = 1

            qt.AddRow(rd_qt_rows.Item(pkey), showNecessary, pkey.ToString)
        Next

        qt.BlankRow()
        ' Shown in mbar by dividing by 100, so a difference of 12345 reads 123.45 mbar.
        qt.AddBoldRow({"Legnagyobb eltérés:", "", "", "", "", "", "", "", Math.Round(differencepressureremainder / 100, 2) & " mbar"}, Nothing, Nothing)


        Dim listform As New QueryListForm
        ' The form gets the live pipe and fitting tables with modifiable set; the recalculation
        ' that follows any answer except Cancel reads those same tables.
        listform.modifiable = True
        listform.pipes = pipetables
        listform.fittings = fittingtables
        listform.opentag = opentag
        listform.Initialize(qt, "", "")
        finalresult = VersionShift.ShowModal(listform, True)
        opentag = listform.opentag

        Return finalresult
    End Function

    ''' <summary>
    ''' Walks one branch from the end pipe pipecounter down through preid links to the outlet. cumul
    ''' starts with the drain's inlet loss and gains each pipe's friction, the losses of the
    ''' fittings between pipes and finally the exit loss; the remainder is the drain's static head
    ''' above zcoord minus cumul and the connheight head. Mode 0 also picks each unvisited pipe's
    ''' diameter, mode 1 adds detail and summary rows. Returns 0 on a diameter data error, else 1.
    ''' </summary>
    Private Function OneBranchCalculate(ByVal pipecounter As Integer, Optional ByVal mode As Integer = 0) As Integer

        Dim partQT As New List(Of String())

        Dim returnedrows As List(Of List(Of Integer))


        Dim pressureremainder As Double
        Dim i As Integer

        Dim firstpipecounter As Integer
        Dim goodforheight As Integer
        ' Holds the pipe handled in the previous step, on the head side, and starts at -1; it
        ' hides the field of the same name inside this method.
        Dim retval As Integer
        Dim cumul As Double
        Dim deltaz As Double

        '' returnedrows  - ahol a megjelenítési jelzők vannak tárolva

        returnedrows = New List(Of List(Of Integer))

        deltaz = 0
        firstpipecounter = pipecounter
        cumul = 0

        pipetemp = CType(pipetables.Item(pipecounter), pipetable)
        ' The drain on the start pipe; its Z gives the static head, and its RainFlow and connector
        ' 0 give the inlet loss.
        Dim alert As WeltaVex.Objects.RoofDrain = CType(Pipe_RoofDrainhash.Item(firstpipecounter).PipeSystem, WeltaVex.Objects.RoofDrain)
        Dim delta_tailpipelength As Double
        delta_tailpipelength = 1.5
        ' Inlet loss with factor 1.5 at the velocity of RainFlow through the inner diameter of the
        ' drain's connector 0, looked up in the start pipe's family table; it is stored per drain
        ' for MaxLengthBranchCalculate.
        cumul = delta_tailpipelength * ttable.Suruseg * Calculations.VelocityCalc(family_diameter_innerdiameter_else(pipetemp.family)(alert(0).DiameterNum)(0), alert.RainFlow) ^ 2 / 2

        roofDrainpressures(Pipe_RoofDrainhash.Item(firstpipecounter)) = cumul
        ' Display mode opens this branch's sub-row group under key qtcounter with a blank row, the
        ' column header and the drain row, whose last cell shows the drain's height above zcoord
        ' in metres.
        If mode = 1 Then
            qt.AddSubRow({""}, qtcounter.ToString, Nothing)
            qt.AddBoldSubRow({"Cső / Idom", "Típus", "Térfogatáram [l/s]", "Csőhossz [m]", "Magasság [m] [m]", "Átmérő [mm]", "Sebesség [m/s]", "Nyomásesés [mbar]", _
                              "KFactor számolási".Substring(0, 7), "Aktuális nyomás (fejtől)", "Magasságkülönbség [m]", "Magasságkülönbség [m] (aknától)", "Elhasznált nyomás", "Nyomáskülönbség"}, qtcounter.ToString, Nothing)
            qt.AddSubRow({roofDrainhash.Item(Pipe_RoofDrainhash.Item(firstpipecounter)) & " - " & alert.MainTypeId,
                          alert.RoofDrainName, _
                          Math.Round(alert.RainFlow, 2), _
                          "", _
                          "", _
                          alert(0).Diameter, _
                          Math.Round(Calculations.VelocityCalc(family_diameter_innerdiameter_else(pipetemp.family)(alert(0).DiameterNum)(0), alert.RainFlow), 2), _
                          Math.Round(cumul / 100, 2), _
                          "1", _
                          "", _
                          "0", _
                          Math.Round((alert.Position.Z - zcoord) / 1000, 2)}, qtcounter.ToString, Nothing)
        End If

        Dim stringtoadd As String
        retval = -1
        While pipecounter > 0
            pipetemp = CType(pipetables.Item(pipecounter), pipetable)
            If pipetemp.processed = 0 Then
                ' The horizontal treatment is fixed on a pipe's first visit: horizontal pipes
                ' count, and so do vertical pipes shorter than verticalborder both alone and as a
                ' column. A 1200 vertical pipe in a 1400 column counts as horizontal with the
                ' default 1500.
                If pipetemp.horizontal = 1 OrElse (pipetemp.length < verticalborder AndAlso pipetemp.sumlength < verticalborder) Then
                    pipetemp.horizontalNEW = 1
                Else
                    pipetemp.horizontalNEW = 0
                End If
            End If

            ' islower is the velocity the chosen diameter is moved toward, and isupper the lowest
            ' velocity the largest allowed diameter may give. A tail shorter than 2000 uses
            ' isupper 1.5; other non-head pipes treated as horizontal use 0.7, and those pipes
            ' also get islower 1.0.
            Dim islower As Double = 2.2
            Dim isupper As Double = 2

            If pipetemp.tailpipe And pipetemp.sumlength < 2000 Then
                isupper = 1.5
            Else
                If Not pipetemp.isfirst AndAlso pipetemp.horizontalNEW = 1 Then
                    isupper = 0.7
                End If
            End If

            If Not pipetemp.isfirst AndAlso pipetemp.horizontalNEW = 1 Then
                islower = 1.0
            End If

            ' Mode 0, first visit only: set the allowed size steps between this pipe and the next
            ' pipe toward the heads, then its max, min and chosen diameter. maxgreaterdifference
            ' is how many steps this pipe may be larger than that next pipe, maxsmallerdifference
            ' how many smaller; PipeDiameterChanged and PipeDiameterChanged_Down enforce both.
            If mode = 0 AndAlso pipetemp.processed = 0 Then
                Dim nextpipedi As Integer = -1
                Dim nextpipetb As Integer = -1
                Dim nextj As Integer = -1
                If pipetemp.postpipeids.Count = 1 Then
                    Dim nextpipetable As pipetable = CType(pipetables.Item(pipetemp.postpipeids.Item(0)), pipetable)
                    nextj = family_diameter(pipetemp.family).IndexOf(nextpipetable.diameter)
                    nextpipetb = nextpipetable.horizontalNEW
                    nextpipedi = nextpipetable.horizontal
                    ' Horizontal into a vertical next pipe: this pipe may not be smaller than it,
                    ' and may be 2 steps larger, or practically any amount (30) when the next pipe
                    ' is not treated as horizontal; the next pipe's horizontalNEW is already set
                    ' because the walk visited it first.
                    If pipetemp.horizontal = 1 And nextpipedi = 0 Then
                        pipetemp.maxsmallerdifference = 0
                        If nextpipetb = 1 Then
                            pipetemp.maxgreaterdifference = 2
                        Else
                            pipetemp.maxgreaterdifference = 30
                        End If
                    End If

                    ' Vertical into horizontal: this pipe may not be larger than the next; it may
                    ' be any amount smaller when not treated as horizontal, and not smaller either
                    ' when it is.
                    If pipetemp.horizontal = 0 And nextpipedi = 1 Then
                        pipetemp.maxgreaterdifference = 0
                        If pipetemp.horizontalNEW = 0 Then
                            pipetemp.maxsmallerdifference = 30
                        Else
                            pipetemp.maxsmallerdifference = 0
                        End If
                    End If

                    ' Two vertical pipes: no growth toward the outlet; two horizontal ones: no
                    ' shrinking toward the outlet. Limits not assigned here keep whatever the
                    ' pipetable already held.
                    If pipetemp.horizontal = 0 And nextpipedi = 0 Then
                        pipetemp.maxgreaterdifference = 0
                    End If

                    If pipetemp.horizontal = 1 And nextpipedi = 1 Then
                        pipetemp.maxsmallerdifference = 0
                    End If
                End If
                ' Stack vertical pipe leading to the outlet
                If pipetemp.preid = 0 AndAlso isstack = 1 Then
                    pipetemp.maxsmallerdifference = 0
                    pipetemp.maxgreaterdifference = 30
                End If

                ' A family with no diameters, or a pipe size missing from its family list, marks
                ' the pipe and ends the branch with 0.
                If family_diameter(pipetemp.family).Count < 1 Then
                    docr.showError(pipetemp.psr, "Adatbázis hiba: a csőcsaládhoz nem tartozik adatbázisadat!")
                    Return 0
                Else


                    If family_diameter(pipetemp.family).Count = 1 AndAlso family_diameter(pipetemp.family)(0) <> pipetemp.diameter OrElse Not family_diameter(pipetemp.family).Contains(pipetemp.diameter) Then
                        docr.showError(pipetemp.psr, "Adatbázis hiba: a cső nem található az adatbázisban!")
                        Return 0
                    End If


                    Dim thisj As Integer = 0
                    ' Steps up from the smallest size while the velocity stays above isupper, then
                    ' keeps the last size still at or above it. With sizes 50, 63, 75 giving 3.1,
                    ' 2.2, 1.6 and isupper 2, the loop stops at 75, so maxdiameter is 63. If even
                    ' the smallest size is under isupper, it is used and an error is reported.
                    Dim flow As Double = Calculations.VelocityCalc(family_diameter_innerdiameter_else(pipetemp.family)(family_diameter(pipetemp.family)(thisj))(0), pipetemp.v_flow)
                    ' Legnagyobb megengedett átmérő
                    Do While thisj < family_diameter(pipetemp.family).Count - 1 And flow > isupper
                        thisj += 1
                        flow = Calculations.VelocityCalc(family_diameter_innerdiameter_else(pipetemp.family)((family_diameter(pipetemp.family)(thisj)))(0), pipetemp.v_flow)
                    Loop

                    If thisj > 0 Then
                        If flow < isupper Then
                            pipetemp.maxdiameter = family_diameter(pipetemp.family)(thisj - 1)
                        Else
                            pipetemp.maxdiameter = family_diameter(pipetemp.family)(thisj)
                        End If
                    ElseIf flow < isupper Then
                        WriteError(pipetemp.psr, "A csőben a sebesség mindig a minimum alatt van, a legkisebb átmérő esetén is!")
                        pipetemp.maxdiameter = family_diameter(pipetemp.family)(0)
                    Else
                        pipetemp.maxdiameter = family_diameter(pipetemp.family)(0)
                    End If
                    ' Legkisebb megengedett átmérő
                    pipetemp.mindiameter = family_diameter(pipetemp.family)(0)
                    ' stack vertikális csőre a maximális sebesség adja a legkisebb átmérőt
                    If pipetemp.preid = 0 AndAlso isstack = 1 AndAlso maxvelocity > 0.1 Then
                        thisj = family_diameter(pipetemp.family).Count - 1
                        flow = Calculations.VelocityCalc(family_diameter_innerdiameter_else(pipetemp.family)((family_diameter(pipetemp.family)(thisj)))(0), pipetemp.v_flow)
                        Do While thisj > 0 And flow < maxvelocity
                            thisj = thisj - 1
                            flow = Calculations.VelocityCalc(family_diameter_innerdiameter_else(pipetemp.family)((family_diameter(pipetemp.family)(thisj)))(0), pipetemp.v_flow)
                        Loop
                        If thisj < family_diameter(pipetemp.family).Count - 1 Then
                            If flow > maxvelocity Then
                                pipetemp.mindiameter = family_diameter(pipetemp.family)(thisj + 1)
                            End If
                        Else
                            If flow > maxvelocity Then
                                WriteError(pipetemp.psr, "A csőben a sebesség mindig meghaladja a maximális sebességet!")
                                pipetemp.mindiameter = family_diameter(pipetemp.family)(thisj)
                            Else
                                pipetemp.mindiameter = family_diameter(pipetemp.family)(thisj)
                            End If
                        End If
                        If pipetemp.mindiameter > pipetemp.maxdiameter Then
                            WriteError(pipetemp.psr, "A csőben a sebesség mindig a minimális alatt vagy a maximális felett van!")
                        End If
                    End If
                    ' Only pipes whose fix flag is clear are resized; a fixed pipe above its
                    ' maximum is only reported.
                    If Not pipetemp.fix Then
                        '' Lábcső: legfeljebb 75-ös átmérő
                        If pipetemp.tailpipe AndAlso pipetemp.maxdiameter > 75 Then
                            pipetemp.maxdiameter = 75
                        End If
                        ' After the tail cap, the current diameter is pulled down to maxdiameter.
                        If pipetemp.diameter > pipetemp.maxdiameter Then
                            pipetemp.diameter = pipetemp.maxdiameter
                        End If
                        If pipetemp.tailpipe AndAlso pipetemp.diameter > 75 Then
                            For Each tempdi As Double In family_diameter(pipetemp.family)
                                If tempdi < 76 Then
                                    pipetemp.diameter = tempdi
                                    pipetemp.maxdiameter = tempdi
                                Else
                                    Exit For
                                End If
                            Next
                            pipetemp.p_s = Calculations.PipePressureCalc(pipetemp.v_flow, family_diameter_innerdiameter_else(pipetemp.family)(pipetemp.diameter)(0), pipetemp.length, ttable)
                            If pipetemp.p_s > PressureLimit(pipetemp.diameter) Then
                                WriteError(pipetemp.psr, "Túl nagy nyomás, az átmérő tovább nem növelhető")
                            End If
                        End If

                        ' Moves the size toward islower: below it, step down until the velocity
                        ' reaches it or the smallest size or mindiameter is hit; otherwise step up
                        ' while above it and under the top size and maxdiameter, and step back
                        ' once if the last step fell below islower. With islower 2.2, 63 giving
                        ' 2.8 and 75 giving 2.0, it goes to 75 and back to 63.
                        Dim cvar As Integer = 0
                        pipetemp.flow = Calculations.VelocityCalc(family_diameter_innerdiameter_else(pipetemp.family)(pipetemp.diameter)(0), pipetemp.v_flow)
                        While pipetemp.flow < islower AndAlso pipetemp.diameter > family_diameter(pipetemp.family)(0) AndAlso pipetemp.diameter > pipetemp.mindiameter
                            pipetemp.diameter = family_diameter(pipetemp.family)(family_diameter(pipetemp.family).IndexOf(pipetemp.diameter) - 1)
                            pipetemp.flow = Calculations.VelocityCalc(family_diameter_innerdiameter_else(pipetemp.family)(pipetemp.diameter)(0), pipetemp.v_flow)
                            cvar = 1
                        End While
                        If cvar = 0 Then
                            While pipetemp.flow > islower AndAlso pipetemp.diameter < family_diameter(pipetemp.family)(family_diameter(pipetemp.family).Count - 1) AndAlso pipetemp.diameter < pipetemp.maxdiameter
                                pipetemp.diameter = family_diameter(pipetemp.family)(family_diameter(pipetemp.family).IndexOf(pipetemp.diameter) + 1)
                                pipetemp.flow = Calculations.VelocityCalc(family_diameter_innerdiameter_else(pipetemp.family)(pipetemp.diameter)(0), pipetemp.v_flow)
                                cvar = 1
                            End While
                            If cvar = 1 Then
                                If pipetemp.flow < islower Then
                                    pipetemp.diameter = family_diameter(pipetemp.family)(family_diameter(pipetemp.family).IndexOf(pipetemp.diameter) - 1)
                                    pipetemp.flow = Calculations.VelocityCalc(family_diameter_innerdiameter_else(pipetemp.family)(pipetemp.diameter)(0), pipetemp.v_flow)
                                End If
                            End If
                        End If
                    ElseIf pipetemp.diameter > pipetemp.maxdiameter Then
                        WriteError(pipetemp.psr, "A csőben a sebesség a minimum alatt van, a cső mérete pedig nem változtatható!")
                    End If
                End If
            End If

            ' Velocity and friction are recomputed on every visit, including already-processed
            ' pipes and the display modes, so the sums below always use the current diameter.
            pipetemp.flow = Calculations.VelocityCalc(family_diameter_innerdiameter_else(pipetemp.family)(pipetemp.diameter)(0), pipetemp.v_flow)
            pipetemp.p_s = Calculations.PipePressureCalc(pipetemp.v_flow, family_diameter_innerdiameter_else(pipetemp.family)(pipetemp.diameter)(0), pipetemp.length, ttable)

            'Idomok depresszioja
            Dim prevpipe As pipetable = Nothing
            ' prevpipe is the pipe handled just before, on the head side. The fittings counted for
            ' this step are those in this pipe's postfittingids that are also in prevpipe's
            ' prefittings, the fittings between the two; at the branch's first pipe prevpipe is
            ' Nothing, and all its following fittings count.
            If (retval > -1) Then
                prevpipe = CType(pipetables.Item(retval), pipetable)
            End If
            Dim to_fitting_pressurediffezrence_calculation As Integer = 0

            ' Flags whether a tee lies between the two pipes, which decides below which pipe's
            ' kfactor each fitting factor is added to.
            For l As Integer = 0 To pipetemp.postfittingids.Count - 1
                If Not (prevpipe Is Nothing) AndAlso (prevpipe.prefittings.Contains(CInt(pipetemp.postfittingids(l)))) AndAlso TypeOf (CType(fittingtables.Item(pipetemp.postfittingids(l)), FittingTable).psr.PipeSystem) Is Tee Then
                    to_fitting_pressurediffezrence_calculation = 1
                End If

            Next

            'Idomok számítása és a színezés sorainak feltöltése
            Dim thisrow As List(Of String())
            thisrow = New List(Of String())
            pipetemp.kfactor = 0
            Dim FittingTabletemp As FittingTable
            FittingTabletemp = New FittingTable
            Dim FittJ As Double = 0
            Dim FittP As Double = 0
            Dim FittF As Integer = 0
            ' FittF numbers fittings from the tee on: 0 before it, 1 at the tee, then 2 and more,
            ' and the increment happens for every listed fitting, even those not between the two
            ' pipes.
            For l As Integer = 0 To pipetemp.postfittingids.Count - 1
                If FittF > 0 Then
                    FittF += 1
                End If
                Dim relvals As Boolean = False
                Dim ftjval As Double = 0
                If prevpipe Is Nothing OrElse (prevpipe.prefittings.Contains(CInt(pipetemp.postfittingids(l)))) Then

                    FittingTabletemp = CType(fittingtables.Item(pipetemp.postfittingids(l)), FittingTable)
                    ftjval = FittingTabletemp.kfactor

                    'Coupling: the kfactor depends on the direction of the diameter change
                    'Elbow: 0.25 in an elbow pair, else 0.3
                    'Tee: 0.3, or the curve factor on the branch

                    If TypeOf (FittingTabletemp.psr.PipeSystem) Is Coupling AndAlso FittingTabletemp.kfactor <> 1 Then
                        ' Narrowing is judged from the connector diameter at pcdirectionconnection
                        ' against the other end, or, without that connector, from prevpipe being
                        ' missing or wider than this pipe; 0.6 for narrowing, 0.3 for widening, 0
                        ' when narrower holds neither. A narrower value already stored on the
                        ' fitting stays when no test applies.
                        If FittingTabletemp.pcdirectionconnection > -1 Then
                            If FittingTabletemp.psr.PipeSystem(FittingTabletemp.pcdirectionconnection).DiameterNum < FittingTabletemp.psr.PipeSystem(1 - FittingTabletemp.pcdirectionconnection).DiameterNum Then
                                FittingTabletemp.narrower = 1
                            ElseIf FittingTabletemp.psr.PipeSystem(FittingTabletemp.pcdirectionconnection).DiameterNum > FittingTabletemp.psr.PipeSystem(1 - FittingTabletemp.pcdirectionconnection).DiameterNum Then
                                FittingTabletemp.narrower = 0
                            End If
                        ElseIf prevpipe Is Nothing OrElse prevpipe.diameter > pipetemp.diameter Then
                            FittingTabletemp.narrower = 1
                        End If
                        If FittingTabletemp.narrower = 1 Then
                            FittingTabletemp.kfactor = 0.6
                        ElseIf FittingTabletemp.narrower = 0 Then
                            FittingTabletemp.kfactor = 0.3
                        Else
                            FittingTabletemp.kfactor = 0
                        End If
                        ftjval = FittingTabletemp.kfactor
                    ElseIf TypeOf (FittingTabletemp.psr.PipeSystem) Is Elbow Then
                        If FittingTabletemp.partnerelbow > 0 Then
                            FittingTabletemp.kfactor = 0.25
                        Else
                            FittingTabletemp.kfactor = 0.3
                        End If
                    ElseIf TypeOf (FittingTabletemp.psr.PipeSystem) Is Tee Then
                        FittF = 1
                        Dim Pipetemp2 As pipetable = Nothing

                        ' The other pipe after the tee
                        Try
                            If (CInt(pipetemp.postpipeids(0)) = prevpipe.number) Then
                                Pipetemp2 = CType(pipetables.Item(pipetemp.postpipeids(1)), pipetable)
                            Else
                                Pipetemp2 = CType(pipetables.Item(pipetemp.postpipeids(0)), pipetable)
                            End If
                        Catch ex As Exception
                        End Try

                        ' Check connection
                        Dim isconnect As Integer = 1
                        ' Follows the tee's connector 1 through non-pipe elements to the first
                        ' Pipe; if that pipe is prevpipe, the walk came in through connector 1,
                        ' and kvalue below becomes kfactorcurve (0.6) instead of kfactor.
                        Dim conn As ConnectionReplacer = FittingTabletemp.psr.Connections(1)
                        While Not TypeOf (conn.Connected.PipeSystem) Is Pipe
                            conn = conn.Connected.Connections(1 - conn.ConnectedIndex)
                        End While

                        If Not prevpipe Is Nothing AndAlso conn.Connected.PipeSystem.Number <> prevpipe.number Then
                            isconnect = 0
                        End If


                        If isconnect = 1 Then
                            relvals = True
                            If prevpipe Is Nothing Then
                                FittingTabletemp.kfactor = 0.3
                            Else
                                ' teecurves records, per pipe, the branch pipes that entered its
                                ' tee through connector 1.
                                If Not teecurves.ContainsKey(pipecounter) Then
                                    teecurves.Add(pipecounter, New List(Of Integer))
                                End If
                                teecurves(pipecounter).Add(retval)
                                FittingTabletemp.kfactorcurve = 0.6
                                If mode = 1 Then
                                    Dim qv As Double
                                    Dim ai As Double

                                    qv = prevpipe.v_flow / pipetemp.v_flow
                                    ai = (family_diameter_innerdiameter_else(pipetemp.family)(pipetemp.diameter)(0) / family_diameter_innerdiameter_else(prevpipe.family)(prevpipe.diameter)(0)) ^ 2

                                    Dim sss As Double = 0.6

                                    If (1 / ai) <= 0.35 Then
                                        sss = 1
                                    ElseIf qv <= 0.4 Then
                                        sss = 0.9 * (1 - qv)
                                    Else
                                        sss = 0.55
                                    End If

                                    ftjval = sss * (1 + (qv * ai) ^ 2 - 2 * (1 - qv) ^ 2 - 1.414 * ai * qv ^ 2) / ((qv * ai) ^ 2)
                                End If
                            End If
                        Else
                            If Pipetemp2 Is Nothing Then

                                FittingTabletemp.kfactor = 0.3

                            Else
                                FittingTabletemp.kfactor = 0.3

                                If mode = 1 Then
                                    Dim new_a_q As Double = Pipetemp2.v_flow / pipetemp.v_flow

                                    Dim pipetemp_ak As Double = (family_diameter_innerdiameter_else(pipetemp.family)(pipetemp.diameter)(0) / family_diameter_innerdiameter_else(Pipetemp2.family)(Pipetemp2.diameter)(0)) ^ 2
                                    ftjval = (1 - (1 - new_a_q) ^ 2 - 1.414 * pipetemp_ak * new_a_q ^ 2) / ((1 - new_a_q) ^ 2)
                                End If

                            End If
                        End If

                    End If
                    ' kvalue is the factor used for this fitting's own loss, for FittJ and for the
                    ' tee's share on prevpipe.
                    Dim kvalue As Double = FittingTabletemp.kfactor
                    If relvals Then
                        kvalue = FittingTabletemp.kfactorcurve
                    End If

                    'Sum of fitting resistance factors
                    FittJ += kvalue

                    'Pressure effect of the fittings
                    If Not (TypeOf (FittingTabletemp.psr.PipeSystem) Is Coupling) Then
                        ' Non-coupling factors are stored for later ParameterCalc use. With no tee
                        ' between the pipes they go to prevpipe. With a tee, fittings listed
                        ' before it and the tee itself go to this pipe, whose kfactor was reset
                        ' earlier in this step; the tee's kvalue also goes to prevpipe, and
                        ' fittings after the tee go to prevpipe.
                        If to_fitting_pressurediffezrence_calculation = 0 Then
                            If Not prevpipe Is Nothing Then
                                prevpipe.kfactor += FittingTabletemp.kfactor
                            End If
                        ElseIf FittF < 2 Then
                            pipetemp.kfactor += FittingTabletemp.kfactor
                            If FittF = 1 Then
                                If Not prevpipe Is Nothing Then
                                    prevpipe.kfactor += kvalue
                                End If
                            End If
                        Else
                            If Not prevpipe Is Nothing Then
                                prevpipe.kfactor += FittingTabletemp.kfactor
                            End If
                        End If
                    End If

                    'Used diameter of fitting
                    Dim usedd As Double = pipetemp.diameter
                    ' Velocity diameter: a paired elbow uses reqdiameter when set, else its
                    ' Diameter0; a coupling or other fitting uses its connector at
                    ' pcdirectionconnection when known. A tee uses the flow of prevpipe's side,
                    ' with connector 1 on the branch path and connector 2 minus
                    ' pcdirectionconnection on the through path. Otherwise the pipe's own size is
                    ' used.
                    Dim reqdiameter As String = ""
                    Dim invflow As Double = FittingTabletemp.v_flow
                    If FittingTabletemp.partnerelbow > 0 Then
                        reqdiameter = CType(FittingTabletemp.psr.PipeSystem, Elbow).Diameter0
                        If Not FittingTabletemp.reqdiameter = "" Then
                            reqdiameter = FittingTabletemp.reqdiameter
                        End If
                        usedd = CDbl(reqdiameter)
                    ElseIf TypeOf (FittingTabletemp.psr.PipeSystem) Is Coupling Then
                        If FittingTabletemp.pcdirectionconnection > -1 Then
                            usedd = FittingTabletemp.psr.PipeSystem(FittingTabletemp.pcdirectionconnection).DiameterNum
                        End If
                    ElseIf TypeOf (FittingTabletemp.psr.PipeSystem) Is Tee Then
                        If Not prevpipe Is Nothing Then
                            invflow = FittingTabletemp.v_flow_onbranches(prevpipe.number)
                            If (relvals) Then
                                usedd = FittingTabletemp.psr.PipeSystem(1).DiameterNum
                            Else
                                usedd = FittingTabletemp.psr.PipeSystem(2 - FittingTabletemp.pcdirectionconnection).DiameterNum
                            End If


                        End If
                    Else
                        If FittingTabletemp.pcdirectionconnection > -1 Then
                            usedd = FittingTabletemp.psr.PipeSystem(FittingTabletemp.pcdirectionconnection).DiameterNum
                        End If
                    End If

                    'Pressure drop on fitting
                    Dim fittingflow As Double = Calculations.VelocityCalc(family_diameter_innerdiameter_else(pipetemp.family)(usedd)(0), invflow)

                    ' The fitting velocity comes from this pipe's family table, so usedd must be a
                    ' size of that family. FittP sums each fitting's loss at its own velocity and
                    ' feeds cumul, whereas FittJ is applied at the pipe velocity for p_sum.
                    FittP += kvalue * ttable.Suruseg * fittingflow * fittingflow / 2


                    ' Rows are inserted at the front, so fitting rows appear in reverse
                    ' postfittingids order ahead of the pipe row; the fitting id is split at " - "
                    ' and needs at least two parts.
                    If mode = 1 Then
                        'Szinező => mód
                        thisrow.Insert(0,
                        {CStr(FittingTabletemp.number) & " - " & SoilCalc.GetFamilyName(FittingTabletemp.family) & " - " &
                            FittingTabletemp.id.Split(New String() {" - "}, StringSplitOptions.None)(0), FittingTabletemp.id.Split(New String() {" - "}, StringSplitOptions.None)(1),
                        Math.Round(invflow, 2), "",
                        "", reqdiameter, Math.Round(fittingflow, 2),
                        Math.Round(kvalue * ttable.Suruseg * fittingflow * fittingflow / 200, 2), Math.Round(kvalue, 2), ""})
                    End If
                End If
            Next
            ' Fitting rows get empty flag lists, one each, keeping returnedrows aligned with
            ' partQT by index.
            For Each a As String() In thisrow
                partQT.Add(a)
                returnedrows.Add(New List(Of Integer))
            Next

            Dim p_fitt As Double
            ' p_sum is friction plus FittJ at the pipe velocity, which can differ from p_s plus
            ' FittP used in cumul; PressureCalcOnBranchTillFirst reads it until ParameterCalc
            ' recomputes it from kfactor.
            p_fitt = FittingPressureCalc(pipetemp.flow, FittJ)
            pipetemp.p_sum = pipetemp.p_s + p_fitt
            If pipetemp.isfirst AndAlso p_fitt > maxfirstfittingpressure Then
                maxfirstfittingpressure = p_fitt
            End If

            Dim semicumul As Double
            semicumul = cumul
            ' cumul now holds every loss from the drain through this pipe and its fittings; for a
            ' vertical pipe, pdeltamcumul leaves out this pipe's own friction.
            cumul = cumul + pipetemp.p_s + FittP
            Dim pdeltamcumul As Double = cumul


            If pipetemp.horizontal = 0 Then
                pdeltamcumul = pdeltamcumul - pipetemp.p_s
            End If
            ' deltaz is the drain's Z minus the Z of the pipe end used for the checks: for a
            ' vertical pipe the end opposite pcdirectionconnection, for a horizontal pipe the
            ' pcdirectionconnection end. Heights are divided by 1000 wherever metres are shown.
            deltaz = alert.Position.Z - pipetemp.psr.Connections(1 - pipetemp.pcdirectionconnection).Connection.Point.Z
            If pipetemp.horizontal = 1 Then
                deltaz = alert.Position.Z - pipetemp.psr.Connections(pipetemp.pcdirectionconnection).Connection.Point.Z
            End If

            If mode = 1 Then
                ' Pipe row flags: indexes 0 to 6 start at 0, index 7 marks friction over
                ' PressureLimit, index 6 marks velocity (1 under isupper, or above maxvelocity on
                ' the outlet pipe; 2 between isupper and islower), index 8 stays 0, and index 9
                ' marks depression over the limit.
                Dim pipe_tableswh As List(Of Integer) = New List(Of Integer)
                For ind_1 As Integer = 0 To 6
                    pipe_tableswh.Add(0)
                Next
                If (pipetemp.p_s > PressureLimit(pipetemp.diameter)) Then
                    pipe_tableswh.Add(1)
                Else
                    pipe_tableswh.Add(0)
                End If
                If pipetemp.flow < isupper Then
                    pipe_tableswh(6) = 1
                ElseIf pipetemp.flow < islower Then
                    pipe_tableswh(6) = 2
                End If

                If pipetemp.preid = 0 AndAlso maxvelocity > 0.1 Then
                    If pipetemp.flow > maxvelocity Then
                        pipe_tableswh(6) = 1
                    End If
                End If

                pipe_tableswh.Add(0)
                ' Depression here is the losses so far minus the static head
                ' Suruseg·9.81·deltaz/1000; losses of 60000 against a head term of 10000 give
                ' 50000, which stays unflagged under 80000.
                If (pdeltamcumul - ttable.Suruseg * 9.81 * deltaz / 1000 > PressureLimit(pipetemp.diameter)) Then
                    pipe_tableswh.Add(1)
                Else
                    pipe_tableswh.Add(0)
                End If


                ' Height of the same pipe end above zcoord; the per-row difference check below
                ' reads it back from column 11.
                Dim pconn_cumul As Double = pipetemp.psr.Connections(1 - pipetemp.pcdirectionconnection).Connection.Point.Z - zcoord
                If pipetemp.horizontal = 1 Then
                    pconn_cumul = pipetemp.psr.Connections(pipetemp.pcdirectionconnection).Connection.Point.Z - zcoord
                End If

                ' Column 9 shows head minus losses, column 12 the losses up to this point; columns
                ' 13 and 14 stay empty until the final pass below fills them.
                partQT.Add(
                        {CStr(pipetemp.number) & " - " & SoilCalc.GetFamilyName(pipetemp.family), "",
                         Math.Round(pipetemp.v_flow, 2), Math.Round(pipetemp.length / 1000, 2), Math.Round(pipetemp.deltaz / 1000, 2),
                         Math.Round(pipetemp.diameter, 2), Math.Round(pipetemp.flow, 2), Math.Round(pipetemp.p_s / 100, 2),
                         "",
                         Math.Round((ttable.Suruseg * 9.81 * deltaz / 1000 - pdeltamcumul) / 100, 2), Math.Round(deltaz / 1000, 2), Math.Round(pconn_cumul / 1000, 2), Math.Round(pdeltamcumul / 100, 2), "", ""})

                returnedrows.Add(pipe_tableswh)
            End If
            ' Marks the pipe as visited, so when another branch reaches it, mode 0 sizing and the
            ' horizontal classification are skipped.
            pipetemp.processed = 1
            retval = pipecounter
            pipecounter = pipetemp.preid
            ' At the outlet, the exit loss (factor 1 at the outlet velocity) is added to cumul and
            ' an outlet row is appended.
            If pipecounter = 0 Then

                returnedrows.Add(New List(Of Integer))
                Dim NegyzetesKifolyo_p_sum As Double
                NegyzetesKifolyo_p_sum = ttable.Suruseg * pipetemp.flow * pipetemp.flow / 2

                cumul = cumul + NegyzetesKifolyo_p_sum
                partQT.Add({"Kifolyó", "", Math.Round(pipetemp.v_flow, 2), "", "", "",
                            Math.Round(pipetemp.flow, 2),
                Math.Round(NegyzetesKifolyo_p_sum / 100, 2), "1",
                Math.Round((ttable.Suruseg * 9.81 * deltaz / 1000 - cumul) / 100, 2), Math.Round(deltaz / 1000, 2), "0", Math.Round(cumul / 100, 2), "", ""})

            End If
        End While

        ' Remainder of the branch: a head term Suruseg·9.81·(Z − zcoord)/1000 of 90000, cumul of
        ' 70000 and a connheight term of 5000 leave 15000, shown as 150 mbar.
        pressureremainder = ttable.Suruseg * 9.81 * (alert.Position.Z - zcoord) / 1000 - cumul - ttable.Suruseg * 9.81 * connheight / 1000
        If mode = 1 Then
            'Szinező => mód
            Dim justtest As String = "OK"
            Dim actstr As String = ""
            For Each rowtobeadded As String() In partQT
                Dim showNecessary As List(Of Integer)
                showNecessary = returnedrows(partQT.IndexOf(rowtobeadded))

                ' Only rows with a length (pipe rows) are checked: total losses minus losses up to
                ' this pipe minus the head of its end above zcoord, rebuilt from the rounded
                ' columns 12 and 11. Below minus the PressureLimit of column 5, the appended flags
                ' fill indexes 10 to 14, lighting 13 and 14, column 14 gets "!" and the status
                ' changes.
                If rowtobeadded(3) <> "" Then
                    Dim actualdifference As Double = cumul - CDbl(rowtobeadded(12)) * 100 - ttable.Suruseg * 9.81 * CDbl(rowtobeadded(11))
                    rowtobeadded(13) = Math.Round(actualdifference / 100, 2)
                    If actualdifference < PressureLimit(CDbl(rowtobeadded(5))) * -1 Then
                        showNecessary.Add(0)
                        showNecessary.Add(0)
                        showNecessary.Add(0)
                        showNecessary.Add(1)

                        justtest = "Túl nagy depresszió!"
                        rowtobeadded(14) = "!"
                        showNecessary.Add(1)
                    End If
                End If
                qt.AddSubRow(rowtobeadded, qtcounter.ToString, showNecessary)
            Next

            ' A negative remainder replaces the status text, even after a depression warning.
            If pressureremainder < 0 Then
                justtest = "Nagy rendszerellenállás!"
            End If

            ' Summary row prefixed with X; qtcounter then advances, so the next branch gets the
            ' next key.
            rd_qt_rows.Add(qtcounter, {"X " & roofDrainhash.Item(Pipe_RoofDrainhash.Item(firstpipecounter)) & " - " & alert.MainTypeId,
                          alert.RoofDrainName, _
                          Math.Round(alert.RainFlow, 2), _
                          Math.Round(roofDrainlengths(Pipe_RoofDrainhash.Item(firstpipecounter)) / 1000, 2), _
                          Math.Round((alert.Position.Z - zcoord) / 1000, 2), _
                          Math.Round(ttable.Suruseg * 9.81 * (alert.Position.Z - zcoord) / 100000, 2),
                          Math.Round((ttable.Suruseg * 9.81 * connheight) / 100000, 2),
                          Math.Round(cumul / 100, 2),
                          Math.Round(pressureremainder / 100, 2),
                          justtest, actstr})

            qtcounter += 1
        End If

        ' Appended in every mode, while only ShowCalcResultInit clears it.
        pressureremainders.Add(pressureremainder)
        Return 1

    End Function

    ''' <summary>
    ''' Balances diameters against available pressure. Branches are ordered by summed friction; when
    ''' a down pipe exists, its column is settled first so the pressure at its foot stays within
    ''' 80000. Then each branch, largest sum first, has unfrozen pipes between its drain and
    ''' firstpipeindex shrunk or enlarged until its losses approach the pressure left for it.
    ''' Finished pipes are frozen with their p_sum stored, so later branches sharing them treat them
    ''' as given.
    ''' </summary>
    Private Sub MaxLengthBranchCalculate()
        ' Fills the dictionary of summed pressure - roof drain pairs
        For Each pipeindex As Integer In Pipe_RoofDrainhash.Keys
            pipetemp = CType(pipetables.Item(pipeindex), pipetable)
            Dim summpressure As Double = 0

            ' Sums pipe friction p_s only, not fitting losses, from the drain's pipe to the
            ' outlet, then adds the drain's inlet loss.
            While Not pipetemp Is Nothing
                summpressure += pipetemp.p_s
                If pipetemp.preid <> 0 Then
                    pipetemp = CType(pipetables.Item(pipetemp.preid), pipetable)
                Else
                    pipetemp = Nothing
                End If
            End While
            summpressure += roofDrainpressures(Pipe_RoofDrainhash.Item(pipeindex))

            Dim intvar As Integer = 0
            ' SortedDictionary.Add throws on an existing key, so an equal sum is raised by 0.01
            ' until it is unique: two branches at 5000 become 5000 and 5000.01.
            While intvar = 0
                Try
                    pressure_on_branches.Add(summpressure, Pipe_RoofDrainhash.Item(pipeindex))
                    intvar = 1
                Catch ex As Exception
                    summpressure += 0.01
                End Try
            End While

        Next

        If Pipe_RoofDrainhash.Count > 0 Then
            Dim koncreteroof As Double
            Dim deltaz2 As Double
            Dim etable As EquipmentTable
            Dim deltaz As Double
            Dim maxlengthbapipe As PipeSystemReplacer
            Dim prepressure As Double

            ' The drain with the largest sum sets koncreteroof, its static head above zcoord minus
            ' the connheight head, which is the starting available pressure for every branch.
            maxlengthbapipe = pressure_on_branches.Item(pressure_on_branches.Keys.Max)
            prepressure = roofDrainpressures(maxlengthbapipe)

            etable = CType(equipmenttables.Item(roofDrainhash.Item(maxlengthbapipe)), EquipmentTable)
            Dim pt As New pipetable
            pt = CType(pipetables.Item(etable.prepipeid), pipetable)

            Dim alert As WeltaVex.Objects.RoofDrain
            alert = CType(maxlengthbapipe.PipeSystem, WeltaVex.Objects.RoofDrain)
            koncreteroof = ttable.Suruseg * 9.81 * (alert.Position.Z - zcoord) / 1000 - ttable.Suruseg * 9.81 * connheight / 1000

            pt = CType(pipetables.Item(firstpipeindex), pipetable)
            ' deltaz is the Z of the outlet pipe at its pcdirectionconnection end.
            deltaz = pt.psr.Connections(pt.pcdirectionconnection).Connection.Point.Z

            'reset values
            Dim elementdeltaz As Double = 0
            Dim retvalpipe As Double = 0
            deltaz2 = 0

            ' Each pass resets the limits of the pipe above the down pipe from the down pipe's
            ' size, walks down to the outlet keeping each pipe within its allowed steps of the
            ' pipe just handled, and sums p_sum. If the head from the down pipe's far end to the
            ' outlet minus those losses exceeds 80000, the down pipe shrinks one size to add loss
            ' and the pass repeats; at its minimum an error ends the loop.
            If downpipeindex > -1 Then
                Dim retvar As Integer = 0
                Do While retvar = 0
                    elementdeltaz = 0
                    retvalpipe = 0
                    pt = CType(pipetables.Item(downpipeindex), pipetable)
                    deltaz2 = pt.psr.Connections(1 - pt.pcdirectionconnection).Connection.Point.Z
                    Dim origrlp As Double = pt.diameter
                    If pt.postpipeids.Count = 1 Then
                        Dim nextpipetable As pipetable = CType(pipetables.Item(pt.postpipeids.Item(0)), pipetable)
                        If family_diameter(nextpipetable.family).IndexOf(origrlp) + pt.maxsmallerdifference > family_diameter(nextpipetable.family).Count - 1 Then
                            nextpipetable.maxdiameter = family_diameter(nextpipetable.family)(family_diameter(nextpipetable.family).Count - 1)
                        Else
                            nextpipetable.maxdiameter = family_diameter(nextpipetable.family)(family_diameter(nextpipetable.family).IndexOf(origrlp) + pt.maxsmallerdifference)
                        End If

                        If family_diameter(nextpipetable.family).IndexOf(origrlp) - pt.maxgreaterdifference < 0 Then
                            nextpipetable.mindiameter = family_diameter(nextpipetable.family)(0)
                        Else
                            nextpipetable.mindiameter = family_diameter(nextpipetable.family)(family_diameter(nextpipetable.family).IndexOf(origrlp) - pt.maxgreaterdifference)
                        End If
                    End If
                    While pt.preid > 0
                        elementdeltaz += pt.length
                        pt.p_s = Calculations.PipePressureCalc(pt.v_flow, family_diameter_innerdiameter_else(pt.family)(pt.diameter)(0), pt.length, ttable)
                        pt.flow = Calculations.VelocityCalc(family_diameter_innerdiameter_else(pt.family)(pt.diameter)(0), pt.v_flow)
                        pt.p_sum = pt.p_s + FittingPressureCalc(pt.flow, pt.kfactor)
                        retvalpipe = retvalpipe + pt.p_sum
                        pt = CType(pipetables.Item(pt.preid), pipetable)
                        ' Each pipe toward the outlet is kept at most maxgreaterdifference steps
                        ' above and maxsmallerdifference steps below the pipe just handled, and
                        ' origrlp then follows its new size.
                        If family_diameter(pt.family).IndexOf(origrlp) + pt.maxgreaterdifference <= family_diameter(pt.family).Count - 1 AndAlso pt.diameter > family_diameter(pt.family)(family_diameter(pt.family).IndexOf(origrlp) + pt.maxgreaterdifference) Then
                            pt.diameter = family_diameter(pt.family)(family_diameter(pt.family).IndexOf(origrlp) + pt.maxgreaterdifference)
                            If pt.diameter < pt.mindiameter Then
                                WriteError(pt.psr, "A fej felé eső cső miatt le kellene csökkenteni az átmérőt, de tovább nem lehet!")
                            End If
                        ElseIf family_diameter(pt.family).IndexOf(origrlp) - pt.maxsmallerdifference >= 0 AndAlso pt.diameter < family_diameter(pt.family)(family_diameter(pt.family).IndexOf(origrlp) - pt.maxsmallerdifference) Then
                            pt.diameter = family_diameter(pt.family)(family_diameter(pt.family).IndexOf(origrlp) - pt.maxsmallerdifference)
                            If pt.diameter > pt.maxdiameter Then
                                WriteError(pt.psr, "A fej felé eső cső miatt meg kellene növelni az átmérőt, de tovább nem lehet!")
                            End If
                        End If
                        origrlp = pt.diameter
                    End While
                    elementdeltaz += pt.length
                    pt.p_s = Calculations.PipePressureCalc(pt.v_flow, family_diameter_innerdiameter_else(pt.family)(pt.diameter)(0), pt.length, ttable)
                    pt.flow = Calculations.VelocityCalc(family_diameter_innerdiameter_else(pt.family)(pt.diameter)(0), pt.v_flow)
                    pt.p_sum = pt.p_s + FittingPressureCalc(pt.flow, pt.kfactor)
                    retvalpipe = retvalpipe + pt.p_sum

                    ' outlet_resistance comes from the outlet velocity; pt is the outlet pipe in
                    ' both cases.
                    outlet_resistance = FittingPressureCalc(pt.flow, 1)

                    ' A head term of 120000 with losses of 30000 leaves 90000, over 80000, so the
                    ' down pipe shrinks one size.
                    If ttable.Suruseg * 9.81 * (deltaz2 - deltaz) / 1000 - retvalpipe > 80000 Then
                        pt = CType(pipetables.Item(downpipeindex), pipetable)
                        If pt.diameter > pt.mindiameter Then
                            pt.diameter = family_diameter(pt.family)(family_diameter(pt.family).IndexOf(pt.diameter) - 1)
                        Else
                            WriteError(pt.psr, "A kritikus ponton túl nagy a nyomás!")
                            retvar = 1
                        End If
                    Else
                        retvar = 1
                    End If
                Loop
            Else
                outlet_resistance = FittingPressureCalc(pt.flow, 1)
            End If

            ' Losses below the down pipe, 0 without one, are taken off the available pressure.
            koncreteroof -= retvalpipe

            ' Branch work now ends at the pipe just above the down pipe, and every pipe below it
            ' to the outlet is marked processed so branch resizing leaves it alone.
            If downpipeindex > -1 Then
                firstpipeindex = CInt(CType(pipetables.Item(downpipeindex), pipetable).postpipeids(0))
            End If

            pt = CType(pipetables.Item(firstpipeindex), pipetable)
            If pt.preid > 0 Then
                While pt.number > 0
                    pt = CType(pipetables.Item(pt.preid), pipetable)
                    pt.processed = 1
                    If pt.preid = 0 Then Exit While
                End While
            End If
            pt = CType(pipetables.Item(firstpipeindex), pipetable)

            ' With a down pipe, its diameter is pushed into the limits of the pipe above it.
            If pt.preid = downpipeindex Then
                PipeDiameterChanged(downpipeindex)
            End If

            ' Branches in descending summed friction; deltaz2 is reused here as the pressure
            ' available to this branch: koncreteroof minus its drain's inlet loss and
            ' outlet_resistance.
            For Each pkey As Double In pressure_on_branches.Keys.Reverse
                maxlengthbapipe = pressure_on_branches.Item(pkey)
                etable = CType(equipmenttables.Item(roofDrainhash.Item(maxlengthbapipe)), EquipmentTable)
                deltaz2 = koncreteroof - roofDrainpressures(maxlengthbapipe) - outlet_resistance
                retvalpipe = 0.0
                Dim testdictionary As New Dictionary(Of Integer, Double)

                pt = CType(pipetables.Item(etable.prepipeid), pipetable)

                Dim preprocessdone As Integer = 0

                ' Collects the branch's pipes from the drain's pipe down to firstpipeindex with
                ' their sizes; if the outlet comes first, a message is shown and balancing goes on
                ' with the pipes collected so far.
                While preprocessdone = 0
                    testdictionary.Add(pt.number, pt.diameter)
                    If pt.number = firstpipeindex Then
                        preprocessdone = 1
                    Else
                        If pt.preid > 0 Then
                            pt = CType(pipetables.Item(pt.preid), pipetable)
                        Else
                            System.Windows.Forms.MessageBox.Show("Hiba! Valószínüleg elágazás van kritikus pontban. Ilyen hálózat nem hozható létre!", "WeltaVex", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand)
                            Exit While
                        End If
                    End If
                End While

                pt = CType(pipetables(etable.prepipeid), pipetable)
                ' Losses up to firstpipeindex, with frozen pipes adding their stored pressure.
                retvalpipe = PressureCalcOnBranchTillFirst(pt.number, firstpipeindex)
                ' While losses fall short, search from the firstpipeindex end toward the drain for
                ' the first unfrozen pipe that can shrink; pipes passed over are frozen, and their
                ' limits pushed upward. A shrink that overshoots the available pressure is undone
                ' from the snapshot, and that pipe is frozen instead; a shrink that stays under is
                ' kept, and the search repeats.
                While retvalpipe < deltaz2
                    Dim secondcycleitem As Integer = 0
                    For ind_i As Integer = testdictionary.Count - 1 To 0 Step -1
                        pt = CType(pipetables.Item(testdictionary.Keys(ind_i)), pipetable)
                        If pt.processed = 0 AndAlso CanBeSmaller(pt) Then
                            secondcycleitem = pt.number
                            Exit For
                        Else
                            pt.processed = 1
                            If Not processed_pressures.ContainsKey(pt.number) Then
                                processed_pressures.Add(pt.number, pt.p_sum)
                            End If
                            PipeDiameterChanged(pt.number, testdictionary)
                        End If
                    Next
                    If secondcycleitem > 0 Then

                        ' Snapshot of each branch pipe's diameter, min and max for UndoAll.
                        Dim iches_obere_illek As New Dictionary(Of Integer, Double)
                        Dim iches_unterer_illek As New Dictionary(Of Integer, Double)
                        Dim iches_origobere_illek As New Dictionary(Of Integer, Double)

                        For index As Integer = 0 To testdictionary.Count - 1
                            iches_obere_illek.Add(testdictionary.Keys(index), testdictionary.Item(testdictionary.Keys(index)))
                            iches_unterer_illek.Add(testdictionary.Keys(index), CType(pipetables.Item(testdictionary.Keys(index)), pipetable).mindiameter)
                            iches_origobere_illek.Add(testdictionary.Keys(index), CType(pipetables.Item(testdictionary.Keys(index)), pipetable).maxdiameter)
                        Next
                        PipeDiameterMinus(pt.number, testdictionary)
                        pt = CType(pipetables.Item(etable.prepipeid), pipetable)

                        retvalpipe = PressureCalcOnBranchTillFirst(pt.number, firstpipeindex)

                        If retvalpipe > deltaz2 Then
                            UndoAll(iches_obere_illek, iches_unterer_illek, iches_origobere_illek, testdictionary)
                            retvalpipe = PressureCalcOnBranchTillFirst(pt.number, firstpipeindex)
                            pt = CType(pipetables.Item(secondcycleitem), pipetable)
                            pt.processed = 1
                            If Not processed_pressures.ContainsKey(pt.number) Then
                                processed_pressures.Add(pt.number, pt.p_sum)
                            End If
                            PipeDiameterChanged(pt.number, testdictionary)
                        End If
                    Else
                        Exit While
                    End If
                End While
                ' While losses exceed the available pressure, search from the drain end for the
                ' first unfrozen pipe that can grow; passed pipes are frozen, and their limits
                ' pushed toward the outlet. When growing brings losses under the available
                ' pressure, that pipe is frozen and the loop ends; when growing fails, the pipe is
                ' frozen and the search continues.
                While retvalpipe > deltaz2
                    Dim firstcycleitem As Integer = 0
                    For ind_i2 As Integer = 0 To testdictionary.Count - 1
                        pt = CType(pipetables.Item(testdictionary.Keys(ind_i2)), pipetable)
                        If pt.processed = 0 AndAlso CanBeBigger(pt) Then
                            firstcycleitem = pt.number
                            Exit For
                        Else
                            pt.processed = 1
                            If Not processed_pressures.ContainsKey(pt.number) Then
                                processed_pressures.Add(pt.number, pt.p_sum)
                            End If
                            PipeDiameterChanged_Down(pt.number, testdictionary)
                        End If
                    Next
                    If firstcycleitem > 0 Then
                        Dim orig_kritikus_pipenumber As Integer = pt.number
                        If PipeDiameterPlus(pt.number, testdictionary) Then
                            pt = CType(pipetables.Item(etable.prepipeid), pipetable)
                            retvalpipe = PressureCalcOnBranchTillFirst(pt.number, firstpipeindex)
                            If retvalpipe < deltaz2 Then
                                pt = CType(pipetables.Item(orig_kritikus_pipenumber), pipetable)
                                pt.processed = 1
                                Exit While
                            End If
                        Else
                            pt.processed = 1
                        End If
                    Else
                        Exit While
                    End If
                End While

                ' Finally every pipe of the branch is frozen, from the firstpipeindex end toward
                ' the drain, its p_sum stored once and its limits pushed to the pipes above.
                For ind_i As Integer = testdictionary.Count - 1 To 0 Step -1
                    pt = CType(pipetables.Item(testdictionary.Keys(ind_i)), pipetable)
                    pt.processed = 1
                    If Not processed_pressures.ContainsKey(pt.number) Then
                        processed_pressures.Add(pt.number, pt.p_sum)
                    End If
                    PipeDiameterChanged(pt.number, testdictionary)
                Next
            Next

        End If
    End Sub

    Private Sub KFactorCalc(ByVal pc As Integer)

        Dim pt As pipetable = CType(pipetables.Item(pc), pipetable)
        Dim fittingcounter As Integer
        Dim FittingTabletemp As FittingTable
        Dim tempkfactor As Double
        tempkfactor = 0
        For fittingcounter = 0 To pt.postfittingids.Count - 1
            FittingTabletemp = CType(fittingtables.Item(pipetemp.postfittingids(fittingcounter)), FittingTable)
            tempkfactor += FittingTabletemp.kfactor
        Next
        pt.kfactor = tempkfactor
    End Sub

    ''' <summary>
    ''' Recomputes velocity, friction and p_sum (friction plus kfactor at the pipe velocity) for the
    ''' current diameter, and for the outlet pipe also outlet_resistance; every size change made
    ''' during balancing passes through here.
    ''' </summary>
    Private Sub ParameterCalc(ByRef pt_ As pipetable)
        pt_.flow = Calculations.VelocityCalc(family_diameter_innerdiameter_else(pt_.family)(pt_.diameter)(0), pt_.v_flow)
        pt_.p_s = Calculations.PipePressureCalc(pt_.v_flow, family_diameter_innerdiameter_else(pt_.family)(pt_.diameter)(0), pt_.length, ttable)
        pt_.p_sum = pt_.p_s + FittingPressureCalc(pt_.flow, pt_.kfactor)
        If pt_.preid = 0 Then
            outlet_resistance = FittingPressureCalc(pt_.flow, 1)
        End If
    End Sub


    ''' <summary>
    ''' Sums losses from ptnum toward the outlet, stopping after firstpipeindex or at the outlet. A
    ''' frozen pipe with a stored value adds that stored p_sum; any other pipe adds its current
    ''' p_sum, plus a 0.4-factor loss at its velocity when it is a head pipe reduced below its drawn
    ''' size. The firstpipeindex parameter hides the field.
    ''' </summary>
    Private Function PressureCalcOnBranchTillFirst(ByVal ptnum As Integer, ByVal firstpipeindex As Integer) As Double
        Dim pt As pipetable = CType(pipetables.Item(ptnum), pipetable)
        Dim retvalvariable As Double = 0
        Dim rvv As Integer = 0

        'Pressure loss from the pipe to the first pipe

        While rvv = 0
            If pt.processed = 1 AndAlso processed_pressures.ContainsKey(pt.number) Then
                retvalvariable += processed_pressures.Item(pt.number)
            Else
                Dim l_dp As Double = 0
                If pt.isfirst AndAlso pt.diameter < pt.origdiameter Then
                    l_dp = FittingPressureCalc(pt.flow, 0.4)
                End If
                retvalvariable += pt.p_sum + l_dp
            End If
            If pt.number = firstpipeindex Then
                rvv = 1
            Else
                If pt.preid > 0 Then
                    pt = CType(pipetables.Item(pt.preid), pipetable)
                Else
                    Exit While
                End If
            End If

        End While
        Return retvalvariable
    End Function

    ''' <summary>
    ''' Restores each pipe whose diameter differs from the snapshot (diameter, mindiameter and
    ''' maxdiameter), recomputes it and updates the branch map; pipes with an unchanged diameter
    ''' keep their current limits even if propagation moved them.
    ''' </summary>
    Private Sub UndoAll(ByVal index_diameter As Dictionary(Of Integer, Double), ByVal index_mindiameter As Dictionary(Of Integer, Double), ByVal index_maxdiameter As Dictionary(Of Integer, Double), ByRef index_diameter_actual As Dictionary(Of Integer, Double))
        Dim pt As pipetable
        Dim ind As Integer
        For Each ind In index_diameter.Keys
            pt = CType(pipetables.Item(ind), pipetable)
            If pt.diameter <> index_diameter(ind) Then
                pt.diameter = index_diameter(ind)
                index_diameter_actual(ind) = pt.diameter
                pt.mindiameter = index_mindiameter(ind)
                pt.maxdiameter = index_maxdiameter(ind)
                ParameterCalc(pt)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Below 210, one step down; CanBeSmaller has already ensured a smaller size exists. From 210
    ''' up, it keeps stepping (at most 40) until a size is above 190 and no less than omindiameter,
    ''' mindiameter and omindiameter_bigDiam, or under 210 and no less than mindiameter. With sizes
    ''' 160, 200, 250, 315, a pipe at 315, mindiameter 160 and omindiameter_bigDiam 1000, 250 fails
    ''' and 200 passes. The result is recomputed, recorded and pushed upward.
    ''' </summary>
    Private Sub PipeDiameterMinus(ByVal pindex As Integer, ByRef index_diameter As Dictionary(Of Integer, Double))

        Dim pt As pipetable = CType(pipetables.Item(pindex), pipetable)

        If pt.diameter < 210 Then
            pt.diameter = family_diameter(pt.family)(family_diameter(pt.family).IndexOf(pt.diameter) - 1)
        Else
            Try
                Dim mcv As Integer = 0
                While mcv < 40
                    pt.diameter = family_diameter(pt.family)(family_diameter(pt.family).IndexOf(pt.diameter) - 1)
                    ' Running off the list or more than 35 failed steps reports an error, but the
                    ' last size reached is kept.
                    If pt.diameter > 190 AndAlso pt.diameter >= pt.omindiameter AndAlso pt.diameter >= pt.mindiameter AndAlso pt.diameter >= pt.omindiameter_bigDiam Then Exit While
                    If pt.diameter < 210 AndAlso pt.diameter >= pt.mindiameter Then Exit While
                    mcv += 1
                End While
                If mcv > 35 Then WriteError(pt.psr, "Nyomásprobléma!!!")
            Catch ex As Exception
                WriteError(pt.psr, "Nyomásprobléma!!!")
            End Try
        End If
        ParameterCalc(pt)
        index_diameter.Item(pt.number) = pt.diameter
        PipeDiameterChanged(pt.number, index_diameter)
    End Sub

    ''' <summary>
    ''' Below 150, one step up; from 150 up, it keeps stepping (at most 20) until a size is at least
    ''' omindiameter_bigDiam and at most maxdiameter. With sizes 160, 200, 250, a pipe at 160,
    ''' omindiameter_bigDiam 250 and max 250, 200 fails and 250 passes. More than 15 failed steps or
    ''' running off the list restores the size and returns False; success is pushed up (when there
    ''' are successors) and down.
    ''' </summary>
    Private Function PipeDiameterPlus(ByVal pindex As Integer, ByRef index_diameter As Dictionary(Of Integer, Double)) As Boolean

        Dim pt As pipetable = CType(pipetables.Item(pindex), pipetable)
        Dim MCV As Integer
        If pt.diameter < 150 Then
            pt.diameter = family_diameter(pt.family)(family_diameter(pt.family).IndexOf(pt.diameter) + 1)
        Else
            MCV = 0
            Dim origd As Double = pt.diameter
            Try
                While MCV < 20
                    pt.diameter = family_diameter(pt.family)(family_diameter(pt.family).IndexOf(pt.diameter) + 1)
                    If pt.diameter >= pt.omindiameter_bigDiam AndAlso pt.diameter <= pt.maxdiameter Then
                        Exit While
                    End If
                    MCV += 1
                End While
                If MCV > 15 Then
                    pt.diameter = origd
                    Return False
                End If
            Catch ex As Exception
                pt.diameter = origd
                Return False
            End Try
        End If

        ParameterCalc(pt)
        index_diameter.Item(pt.number) = pt.diameter
        If pt.postpipeids.Count > 0 Then
            PipeDiameterChanged(pt.number, index_diameter)
        End If
        'Down:
        PipeDiameterChanged_Down(pt.number, index_diameter)
        Return True

    End Function

    ''' <summary>
    ''' Applies this pipe's current size to the successors' limits, and reports mismatches only when
    ''' this pipe is already frozen (finalized). With several successors, only a horizontal pipe
    ''' acts: each successor's maximum is capped at this size, or relaxed back when no cap is
    ''' needed. With one successor, its min and max become this pipe's index minus
    ''' maxgreaterdifference and plus maxsmallerdifference, kept within its omindiameter and
    ''' omaxdiameter. Changed limits go on to MinMaxDiamChanged unless the successor is frozen and
    ''' out of range.
    ''' </summary>
    Private Sub PipeDiameterChanged(ByVal pindex As Integer, Optional ByRef index_diameter As Dictionary(Of Integer, Double) = Nothing)
        ' Limits of the following pipes (towards the heads) follow the diameter of this pipe
        Dim realpt As pipetable = CType(pipetables.Item(pindex), pipetable)
        Dim origdiameter As Double = realpt.diameter
        Dim finalized As Integer = 0
        If realpt.processed = 1 Then
            finalized = 1
        End If
        If realpt.postpipeids.Count > 1 Then
            If realpt.horizontal = 1 Then
                For Each ptnumber As Integer In realpt.postpipeids
                    realpt = CType(pipetables.Item(ptnumber), pipetable)

                    If realpt.mindiameter > origdiameter OrElse realpt.diameter > origdiameter Then
                        If finalized = 1 Then WriteError(realpt.psr, "Nem illeszkedik a kifolyó felé eső cső átmérőjéhez, de az átmérője tovább nem csökkenthető!")
                    End If
                    ' A pipe at 110 caps a successor whose max is 125 at 110; when this pipe is
                    ' frozen and 110 is at least the successor's omindiameter, omaxdiameter also
                    ' becomes 110, so the later relaxing step cannot go past it.
                    If realpt.maxdiameter > origdiameter Then
                        realpt.maxdiameter = origdiameter
                        If finalized = 1 AndAlso origdiameter >= realpt.omindiameter Then
                            realpt.omaxdiameter = origdiameter
                        End If
                        If realpt.maxdiameter < realpt.mindiameter Then
                            realpt.maxdiameter = realpt.mindiameter
                            If finalized = 1 Then WriteError(realpt.psr, "Nem illeszkedik a kifolyó felé eső cső átmérőjéhez, de az átmérője tovább nem növelhető!")
                        End If
                        If realpt.processed = 1 Then
                            If realpt.diameter > realpt.maxdiameter OrElse realpt.diameter < realpt.mindiameter Then
                                If finalized = 1 Then
                                    WriteError(realpt.psr, "Nem illeszkedik a kifolyó felé eső cső átmérőjéhez, de az átmérője nem változtatható!")
                                End If
                                Continue For
                            End If
                        End If
                        MinMaxDiamChanged(realpt.number, index_diameter, finalized)
                    Else
                        ' No cap needed: the maximum returns to omaxdiameter, but never above this
                        ' pipe's size.
                        If realpt.omaxdiameter > origdiameter Then
                            realpt.maxdiameter = origdiameter
                        Else
                            realpt.maxdiameter = realpt.omaxdiameter
                        End If
                    End If
                Next
            End If

        ElseIf realpt.postpipeids.Count = 1 Then
            Dim awaitingpipetable As pipetable = CType(pipetables.Item(realpt.postpipeids(0)), pipetable)
            'Minimum
            Dim actualdiameter As Integer = family_diameter(awaitingpipetable.family).IndexOf(awaitingpipetable.mindiameter)
            Dim origdiameter1 As Integer = family_diameter(awaitingpipetable.family).IndexOf(awaitingpipetable.omindiameter)
            Dim actrealptdiameter As Integer = family_diameter(realpt.family).IndexOf(realpt.diameter)
            Dim refleshneeded As Integer = 0
            ' With sizes 50, 63, 75, 90, 110, this pipe at 90 (index 3), maxgreaterdifference 2
            ' and maxsmallerdifference 0, the successor gets min 63 and max 90, provided its
            ' omindiameter is at most 63 and its omaxdiameter above 90. Indexes come from this
            ' pipe's family list and are applied to the successor's list.
            If actrealptdiameter - realpt.maxgreaterdifference > -1 Then
                If origdiameter1 <= actrealptdiameter - realpt.maxgreaterdifference Then
                    awaitingpipetable.mindiameter = family_diameter(awaitingpipetable.family)(actrealptdiameter - realpt.maxgreaterdifference)
                    actualdiameter = family_diameter(awaitingpipetable.family).IndexOf(awaitingpipetable.mindiameter)
                    ' When this pipe is frozen, the new minimum also becomes the successor's
                    ' omindiameter, but never above its omaxdiameter.
                    If realpt.processed = 1 Then
                        If awaitingpipetable.mindiameter <= awaitingpipetable.omaxdiameter Then
                            awaitingpipetable.omindiameter = awaitingpipetable.mindiameter
                        Else
                            awaitingpipetable.omindiameter = awaitingpipetable.omaxdiameter
                        End If
                    End If
                    refleshneeded = 1
                End If
            ElseIf awaitingpipetable.mindiameter <> awaitingpipetable.omindiameter Then
                awaitingpipetable.mindiameter = awaitingpipetable.omindiameter
                actualdiameter = family_diameter(awaitingpipetable.family).IndexOf(awaitingpipetable.mindiameter)
                refleshneeded = 1
            End If
            If finalized = 1 AndAlso actrealptdiameter + realpt.maxsmallerdifference < actualdiameter Then
                WriteError(awaitingpipetable.psr, "Nem illeszkedik a kifolyó felé eső cső átmérőjéhez, de az átmérője tovább nem csökkenthető!")
            End If

            'Maximum
            actualdiameter = family_diameter(awaitingpipetable.family).IndexOf(awaitingpipetable.maxdiameter)
            Dim origdiameter2 As Integer = family_diameter(awaitingpipetable.family).IndexOf(awaitingpipetable.omaxdiameter)
            If actrealptdiameter + realpt.maxsmallerdifference < origdiameter2 Then
                awaitingpipetable.maxdiameter = family_diameter(awaitingpipetable.family)(actrealptdiameter + realpt.maxsmallerdifference)
                actualdiameter = family_diameter(awaitingpipetable.family).IndexOf(awaitingpipetable.maxdiameter)
                ' Likewise a frozen pipe writes the new maximum into omaxdiameter, never below
                ' omindiameter.
                If realpt.processed = 1 Then
                    If awaitingpipetable.maxdiameter >= awaitingpipetable.omindiameter Then
                        awaitingpipetable.omaxdiameter = awaitingpipetable.maxdiameter
                    Else
                        awaitingpipetable.omaxdiameter = awaitingpipetable.omindiameter
                    End If
                End If
                refleshneeded = 1
            ElseIf awaitingpipetable.maxdiameter <> awaitingpipetable.omaxdiameter Then
                awaitingpipetable.maxdiameter = awaitingpipetable.omaxdiameter
                actualdiameter = family_diameter(awaitingpipetable.family).IndexOf(awaitingpipetable.maxdiameter)
                refleshneeded = 1
            End If
            If finalized = 1 Then
                If actrealptdiameter - realpt.maxgreaterdifference > actualdiameter Then
                    WriteError(awaitingpipetable.psr, "Nem illeszkedik a kifolyó felé eső cső átmérőjéhez, de az átmérője tovább nem növelhető!")
                End If
            End If
            ' Crossed limits: max is set to min, with min first lowered to omaxdiameter when above
            ' it, and the successor is refreshed.
            If awaitingpipetable.maxdiameter < awaitingpipetable.mindiameter Then
                If awaitingpipetable.mindiameter > awaitingpipetable.omaxdiameter Then
                    awaitingpipetable.mindiameter = awaitingpipetable.omaxdiameter
                End If
                awaitingpipetable.maxdiameter = awaitingpipetable.mindiameter
                If finalized = 1 Then WriteError(awaitingpipetable.psr, "Nem illeszkedik a kifolyó felé eső cső átmérőjéhez, de az átmérője nem változtatható!")
                refleshneeded = 1
            End If

            If refleshneeded = 1 Then
                If awaitingpipetable.processed = 1 Then
                    If awaitingpipetable.diameter > awaitingpipetable.maxdiameter OrElse awaitingpipetable.diameter < awaitingpipetable.mindiameter Then
                        If finalized = 1 Then
                            WriteError(awaitingpipetable.psr, "Nem illeszkedik a kifolyó felé eső cső átmérőjéhez, de az átmérője nem változtatható!")
                        End If
                        Exit Sub
                    End If
                End If
                MinMaxDiamChanged(awaitingpipetable.number, index_diameter, finalized)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Applies this pipe's size to the pipe below it (its preid; for the outlet pipe, itself). At a
    ''' junction, the lower pipe's minimum rises to at least this size, so the outlet side is never
    ''' narrower than a head-side branch. With one successor, the lower pipe's min and max are kept
    ''' within maxsmallerdifference below and maxgreaterdifference above the successor's size index.
    ''' Changes continue downward unless the lower pipe is frozen and out of range, and errors are
    ''' reported whether or not anything is frozen.
    ''' </summary>
    Private Sub PipeDiameterChanged_Down(ByVal pindex As Integer, Optional ByRef index_diameter As Dictionary(Of Integer, Double) = Nothing)
        Dim realpt As pipetable = CType(pipetables.Item(pindex), pipetable)
        Dim origdiameter As Double = realpt.diameter
        If realpt.preid > 0 Then
            realpt = CType(pipetables.Item(realpt.preid), pipetable)
        End If

        If realpt.postpipeids.Count > 1 Then

            If realpt.maxdiameter < origdiameter Then
                WriteError(realpt.psr, "Nem illeszkedik legalább az egyik fej felé eső cső átmérőjéhez, de az átmérője tovább nem növelhető!")
            End If
            If realpt.mindiameter < origdiameter Then
                realpt.mindiameter = origdiameter
                If realpt.maxdiameter < realpt.mindiameter Then
                    realpt.maxdiameter = realpt.mindiameter
                    WriteError(realpt.psr, "Nem illeszkedik a fej felé eső cső átmérőjéhez, de az átmérője tovább nem változtatható!")
                End If
                If realpt.processed = 1 Then
                    If realpt.diameter > realpt.maxdiameter OrElse realpt.diameter < realpt.mindiameter Then
                        WriteError(realpt.psr, "Nem illeszkedik a fej felé eső cső átmérőjéhez, de az átmérője tovább nem változtatható!")
                        Exit Sub
                    End If
                End If
                MinMaxDiamChanged(realpt.number, index_diameter)
                MinMaxDiamChanged_Down(realpt.number, index_diameter)
            End If
        ElseIf realpt.postpipeids.Count = 1 Then
            Dim awaitingpipetable As pipetable = CType(pipetables.Item(realpt.postpipeids(0)), pipetable)
            'Minimum
            Dim actualdiameter As Integer = family_diameter(awaitingpipetable.family).IndexOf(awaitingpipetable.diameter)
            Dim actrealptdiameter As Integer = family_diameter(realpt.family).IndexOf(realpt.mindiameter)
            Dim refleshneeded As Integer = 0
            ' With sizes 50, 63, 75, 90, a successor at 75 (index 2) and both differences 1, the
            ' lower pipe's min rises to at least 63 and its max falls to at most 90.
            If actrealptdiameter < actualdiameter - realpt.maxsmallerdifference Then

                realpt.mindiameter = family_diameter(realpt.family)(actualdiameter - realpt.maxsmallerdifference)
                actrealptdiameter = family_diameter(realpt.family).IndexOf(realpt.mindiameter)
                refleshneeded = 1
            End If
            If actrealptdiameter > actualdiameter + realpt.maxgreaterdifference Then
                WriteError(realpt.psr, "Nem illeszkedik a fej felé eső cső átmérőjéhez, de az átmérője tovább nem csökkenthető a nyomás miatt!")
            End If
            'Maximum
            actrealptdiameter = family_diameter(realpt.family).IndexOf(realpt.maxdiameter)
            If actrealptdiameter > actualdiameter + realpt.maxgreaterdifference Then
                realpt.maxdiameter = family_diameter(realpt.family)(actualdiameter + realpt.maxgreaterdifference)
                actrealptdiameter = family_diameter(realpt.family).IndexOf(realpt.maxdiameter)
                refleshneeded = 1
            End If
            If actrealptdiameter < actualdiameter - realpt.maxsmallerdifference Then
                WriteError(realpt.psr, "Nem illeszkedik a fej felé eső cső átmérőjéhez, de az átmérője tovább nem növelhető a sebesség miatt!")
            End If
            If realpt.maxdiameter < realpt.mindiameter Then
                realpt.maxdiameter = realpt.mindiameter
                WriteError(realpt.psr, "Nem illeszkedik a fej felé eső cső átmérőjéhez, de az átmérője tovább nem változtatható!")
                refleshneeded = 1
            End If

            If refleshneeded = 1 Then
                If realpt.processed = 1 Then
                    If realpt.diameter > realpt.maxdiameter OrElse realpt.diameter < realpt.mindiameter Then
                        WriteError(realpt.psr, "Nem illeszkedik a fej felé eső cső átmérőjéhez, de az átmérője tovább nem változtatható!")

                        Exit Sub
                    End If
                End If
                MinMaxDiamChanged_Down(realpt.number, index_diameter)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Reports each element once; the first message wins. Sets the error flag and adds the
    ''' element's document name to the comma-separated list unless it is already listed.
    ''' </summary>
    Private Sub WriteError(ByVal tpsr As PipeSystemReplacer, ByVal str As String)
        If Not failedpsrs.Contains(tpsr) Then
            failedpsrs.Add(tpsr)
            docr.showError(tpsr, str)
            volthiba_nl = 1
            ' Padding both sides with ", " matches whole names only: with a list "A, AB", the name
            ' B is not found inside AB.
            If Not (", " & docnames_nl & ", ").Contains(", " & tpsr.Doc.Name & ", ") Then
                If Not docnames_nl = "" Then docnames_nl &= ", "
                docnames_nl &= tpsr.Doc.Name
            End If
        End If

    End Sub

    ''' <summary>
    ''' Brings a pipe's size inside its limits after they moved: above maxdiameter it drops to the
    ''' max, below mindiameter it rises to the min. Fixed or frozen pipes are only reported, with
    ''' the message chosen by optimized. After a change it recomputes, updates index_diameter when
    ''' the pipe is listed there, and once optimized is set propagates upward through
    ''' PipeDiameterChanged, which can call back here for the next pipe.
    ''' </summary>
    Private Sub MinMaxDiamChanged(ByVal pindex As Integer, Optional ByVal index_diameter As Dictionary(Of Integer, Double) = Nothing, Optional ByVal finalized As Integer = 0)

        ' Check pipe diameter, maybe it was changed because of minmax diameter

        Dim realpt As pipetable = CType(pipetables.Item(pindex), pipetable)
        If realpt.diameter > realpt.maxdiameter Then
            If realpt.fix Then
                If optimized = 0 Then
                    WriteError(realpt.psr, "A csőben a sebesség nem éri el a minimális sebességet, de átmérője nem változtatható")
                Else
                    WriteError(realpt.psr, "Összeillesztési Hiba")
                End If
            ElseIf realpt.processed = 1 Then
                If optimized = 0 Then
                    WriteError(realpt.psr, "A csőben a sebesség nem éri el a minimális sebességet, de átmérője nem változtatható")
                Else
                    WriteError(realpt.psr, "Összeillesztési Hiba")
                End If
            Else
                realpt.diameter = realpt.maxdiameter
                ParameterCalc(realpt)
                If Not index_diameter Is Nothing AndAlso index_diameter.ContainsKey(realpt.number) Then
                    index_diameter.Item(realpt.number) = realpt.diameter
                End If
                If optimized > 0 Then PipeDiameterChanged(realpt.number, index_diameter)
            End If
        End If
        ' Sizes above 190 but under omindiameter_bigDiam (the smallest large size whose friction
        ' passes, or 1000 when none does) also count as out of range. They are replaced by the
        ' first matching choice in the cascade below: 160, the max, omindiameter_bigDiam, 250, 200
        ' or 315. With omindiameter_bigDiam 1000, min 110 and max 200, 160 is chosen; when nothing
        ' matches, an error is reported if finalized or before optimization.
        If realpt.diameter < realpt.mindiameter OrElse realpt.diameter > 190 AndAlso realpt.diameter < realpt.omindiameter_bigDiam Then
            If realpt.fix Then
                If optimized = 0 Then
                    WriteError(realpt.psr, "Túl kicsi átmérő, de nem változtatható")
                Else
                    WriteError(realpt.psr, "Összeillesztési Hiba")
                End If
            ElseIf realpt.processed = 1 Then
                If optimized = 0 Then
                    WriteError(realpt.psr, "Túl kicsi átmérő, de nem változtatható")
                Else
                    WriteError(realpt.psr, "Összeillesztési Hiba")
                End If
            Else
                If realpt.diameter < realpt.mindiameter Then
                    realpt.diameter = realpt.mindiameter
                End If
                If realpt.diameter > 190 AndAlso realpt.diameter < realpt.omindiameter_bigDiam Then
                    If realpt.omindiameter_bigDiam > 500 AndAlso realpt.mindiameter < 190 AndAlso realpt.maxdiameter > 150 Then
                        realpt.diameter = 160
                    ElseIf realpt.maxdiameter < 190 AndAlso realpt.mindiameter < 190 Then
                        realpt.diameter = realpt.maxdiameter
                    ElseIf realpt.diameter > 240 AndAlso realpt.omindiameter_bigDiam > 0 AndAlso realpt.omindiameter_bigDiam < 500 AndAlso realpt.maxdiameter >= realpt.omindiameter_bigDiam AndAlso realpt.mindiameter <= realpt.omindiameter_bigDiam Then
                        realpt.diameter = realpt.omindiameter_bigDiam
                    ElseIf realpt.diameter < 210 AndAlso realpt.maxdiameter > 150 AndAlso realpt.mindiameter < 190 Then
                        realpt.diameter = 160
                    ElseIf realpt.diameter < 210 AndAlso realpt.maxdiameter > 200 AndAlso realpt.mindiameter < 260 AndAlso realpt.omindiameter_bigDiam < 260 Then
                        realpt.diameter = 250
                    ElseIf realpt.mindiameter < 190 AndAlso realpt.maxdiameter > 150 Then
                        realpt.diameter = 160
                    ElseIf realpt.mindiameter < 210 AndAlso realpt.maxdiameter > 190 AndAlso realpt.omindiameter_bigDiam < 210 Then
                        realpt.diameter = 200
                    ElseIf realpt.mindiameter < 260 AndAlso realpt.maxdiameter > 240 AndAlso realpt.omindiameter_bigDiam < 260 Then
                        realpt.diameter = 250
                    ElseIf realpt.maxdiameter > 300 AndAlso realpt.omindiameter_bigDiam < 500 Then
                        realpt.diameter = 315
                    Else
                        If finalized = 1 OrElse optimized = 0 Then WriteError(realpt.psr, "Az átmérő nem tud megfelelni minden feltételnek!")
                    End If
                End If

                ParameterCalc(realpt)

                If Not index_diameter Is Nothing AndAlso index_diameter.ContainsKey(realpt.number) Then
                    index_diameter.Item(realpt.number) = realpt.diameter
                End If
                If optimized > 0 Then PipeDiameterChanged(realpt.number, index_diameter)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clamps a pipe into its limits and continues downward through PipeDiameterChanged_Down after
    ''' each change. Above the max, a frozen pipe is only reported; below the min, the pipe is
    ''' raised even when frozen.
    ''' </summary>
    Private Sub MinMaxDiamChanged_Down(ByVal pindex As Integer, Optional ByVal index_diameter As Dictionary(Of Integer, Double) = Nothing)
        Dim realpt As pipetable = CType(pipetables.Item(pindex), pipetable)
        If realpt.diameter > realpt.maxdiameter Then
            If realpt.processed = 1 Then
                WriteError(realpt.psr, "Nem illeszkedik a fej felé eső cső átmérőjéhez, de az átmérője tovább nem változtatható!")

            Else
                realpt.diameter = realpt.maxdiameter
                ParameterCalc(realpt)
                If Not index_diameter Is Nothing AndAlso index_diameter.ContainsKey(realpt.number) Then
                    index_diameter.Item(realpt.number) = realpt.diameter
                End If
                PipeDiameterChanged_Down(realpt.number, index_diameter)
            End If
        End If
        If realpt.diameter < realpt.mindiameter Then
            realpt.diameter = realpt.mindiameter
            ParameterCalc(realpt)
            If Not index_diameter Is Nothing AndAlso index_diameter.ContainsKey(realpt.number) Then
                index_diameter.Item(realpt.number) = realpt.diameter
            End If
            PipeDiameterChanged_Down(realpt.number, index_diameter)
        End If
    End Sub

    ''' <summary>
    ''' Runs recursively from pindex through all successors. It saves the current max and min as
    ''' omaxdiameter and omindiameter, then derives the pressure-based minimum and, when max is
    ''' above 190 and min below, omindiameter_bigDiam, with 1000 standing for no passing large size.
    ''' The drawn size is then restored and checked: fixed pipes are frozen and reported when out of
    ''' range, crossed limits force the minimum and freeze, equal limits set it and freeze, and
    ''' anything else goes through MinMaxDiamChanged.
    ''' </summary>
    Private Sub SetMinDiam(ByVal pindex As Integer)
        Dim realpt As pipetable = CType(pipetables.Item(pindex), pipetable)
        Dim origdiameter As Double

        realpt.omaxdiameter = realpt.maxdiameter
        realpt.omindiameter = realpt.mindiameter

        origdiameter = realpt.diameter
        Dim retvarv As Integer = 0

        ' Smallest diameter that keeps the pressure under the limit
        For Each diameter As Double In family_diameter(realpt.family)
            ' If 50 gives friction 90000 and 63 gives 40000 against a limit of 80000, mindiameter
            ' and omindiameter become 63; the stack outlet pipe only takes a size above its
            ' velocity-based minimum.
            realpt.diameter = diameter
            ParameterCalc(realpt)
            If realpt.p_s < PressureLimit(realpt.diameter) Then
                If realpt.preid = 0 AndAlso isstack = 1 Then
                    If realpt.mindiameter < realpt.diameter Then
                        realpt.omindiameter = realpt.diameter
                        realpt.mindiameter = realpt.diameter
                    End If
                Else
                    realpt.omindiameter = realpt.diameter
                    realpt.mindiameter = realpt.diameter
                End If

                retvarv = 1
                Exit For
            End If
        Next
        ' No size passes: the pipe is reported and frozen, and leaving here also skips its
        ' successors.
        If retvarv = 0 Then
            WriteError(realpt.psr, "A csőben túl nagy a nyomás bármilyen átmérő esetén!")
            realpt.processed = 1
            Exit Sub
        End If
        ' When this search does not run, omindiameter_bigDiam keeps its earlier value.
        If realpt.maxdiameter > 190 AndAlso realpt.mindiameter < 190 Then
            ' Smallest big diameter that keeps the pressure under the limit
            retvarv = 0
            For Each diameter As Double In family_diameter(realpt.family)
                If diameter > 190 Then
                    realpt.diameter = diameter
                    ParameterCalc(realpt)
                    If realpt.p_s < PressureLimit(realpt.diameter) Then
                        realpt.omindiameter_bigDiam = realpt.diameter
                        retvarv = 1
                        Exit For
                    End If
                End If
            Next
        End If
        If retvarv = 0 Then
            realpt.omindiameter_bigDiam = 1000
        End If
        realpt.diameter = origdiameter
        ParameterCalc(realpt)
        ' Fixed pipes are frozen whatever their size, and are only reported when outside the
        ' pressure or velocity limits.
        If realpt.fix Then
            realpt.processed = 1
            If realpt.diameter < realpt.mindiameter OrElse (realpt.diameter > 190 AndAlso realpt.maxdiameter > 190 AndAlso realpt.diameter < realpt.omindiameter_bigDiam) Then
                If (realpt.preid = 0 AndAlso isstack = 1) Then
                    WriteError(realpt.psr, "A csőben túl nagy a nyomás vagy a sebesség, de átmérője nem változtatható, mert fix!")
                Else
                    WriteError(realpt.psr, "A csőben túl nagy a nyomás vagy túl kicsi a sebesség, de átmérője nem változtatható, mert fix!")
                End If
            End If
            If realpt.diameter > realpt.maxdiameter Then
                WriteError(realpt.psr, "A csőben túl kicsi a sebesség, de átmérője nem változtatható, mert fix!")
            End If
        ElseIf realpt.maxdiameter < realpt.mindiameter Then
            realpt.maxdiameter = realpt.mindiameter
            realpt.omaxdiameter = realpt.omindiameter
            realpt.diameter = realpt.mindiameter
            ParameterCalc(realpt)
            If (realpt.preid = 0 AndAlso isstack = 1) Then
                WriteError(realpt.psr, "A nyomáshatár vagy a felső sebességkorlát miatt a sebesség mindig a minimum alatt lesz!")
            Else
                WriteError(realpt.psr, "A nyomáshatár miatt a sebesség mindig a minimum alatt lesz!")
            End If
            realpt.processed = 1
        ElseIf realpt.maxdiameter = realpt.mindiameter Then
            realpt.diameter = realpt.mindiameter
            ParameterCalc(realpt)
            realpt.processed = 1
        Else
            MinMaxDiamChanged(pindex)
        End If

        'Postpipeids processed one by one
        For Each pindex2 As Integer In realpt.postpipeids
            SetMinDiam(pindex2)
        Next

    End Sub

    ''' <summary>
    ''' Pushes limits from pindex upward, depth first. It runs while optimized is 0, so
    ''' MinMaxDiamChanged adjusts each successor without recursing and this walk supplies the order.
    ''' </summary>
    Private Sub CheckAll(ByVal pindex As Integer)

        Dim realpt As pipetable = CType(pipetables.Item(pindex), pipetable)
        PipeDiameterChanged(pindex)
        Dim i As Integer
        For Each i In realpt.postpipeids
            CheckAll(i)
        Next

    End Sub

    ''' <summary>
    ''' True when the pipe is above its minimum and is under 210, or is above 190 and still above
    ''' omindiameter_bigDiam or has a minimum under 160. A pipe at 250 with omindiameter_bigDiam 250
    ''' and mindiameter 200 returns False.
    ''' </summary>
    Private Function CanBeSmaller(ByVal pt As pipetable) As Boolean
        If pt.diameter > pt.mindiameter Then
            If pt.diameter < 210 AndAlso pt.diameter > pt.mindiameter Then
                Return True
            ElseIf pt.diameter > 190 Then
                If pt.diameter > pt.omindiameter_bigDiam OrElse pt.mindiameter < 160 Then
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' True when the pipe is under its maximum and is above 190, or is under 190 and either under
    ''' 150 or able to reach a passing large size (mindiameter and omindiameter_bigDiam under 500,
    ''' maxdiameter at least omindiameter_bigDiam). A pipe at exactly 190 returns False.
    ''' </summary>
    Private Function CanBeBigger(ByVal pt As pipetable) As Boolean
        If pt.diameter < pt.maxdiameter Then
            If pt.diameter > 190 AndAlso pt.diameter < pt.maxdiameter Then
                Return True
            ElseIf pt.diameter < 190 AndAlso pt.diameter < pt.maxdiameter Then
                If pt.diameter < 150 OrElse (pt.mindiameter < 500 AndAlso pt.omindiameter_bigDiam < 500 AndAlso pt.maxdiameter >= pt.omindiameter_bigDiam) Then
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' From pindex, sums the lengths of vertical pipes met along a single-successor chain and
    ''' writes that total as sumlength of each of them, then recurses into the successors of the
    ''' pipe where the chain stopped. Verticals of 800 and 600 followed by a horizontal pipe both
    ''' get 1400. VacuumCalcMain calls it after the tail-length pass, so vertical tail pipes end up
    ''' with their column length.
    ''' </summary>
    Private Sub SumLengthCalc(ByVal pindex As Integer)
        Dim pt As pipetable = CType(pipetables.Item(pindex), pipetable)
        Dim suml As Double
        Dim lst As New List(Of Integer)
        suml = 0
        While pt.horizontal = 0
            suml += pt.length
            lst.Add(pt.number)
            If pt.postpipeids.Count = 1 Then
                pt = CType(pipetables.Item(pt.postpipeids(0)), pipetable)
            Else
                Exit While
            End If
        End While

        For Each pindex2 As Integer In lst
            CType(pipetables.Item(pindex2), pipetable).sumlength = suml
        Next
        ' The recursion continues from the pipe where the chain stopped, so a branching vertical
        ' pipe is counted in the chain above and its branches each start a new sum.
        For Each pindex2 As Integer In pt.postpipeids
            SumLengthCalc(pindex2)
        Next
    End Sub

End Class
