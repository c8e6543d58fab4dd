' Sizes the pipes of a heating or cooling network and sums pressure losses from each terminal pipe
' back to the root. HeatingCalcMain loads diameter data for each pipe family and links fittings
' and equipment to their upstream pipes. It then walks every equipment's preid chain to add up
' heat load and to choose heating or cooling temperatures for each pipe. Next it calls
' WaterCalc_OneBranch for every pipe with no downstream pipes; that routine computes flow, upsizes
' diameters against a velocity limit and writes the summed loss onto the terminal's first
' equipment. Results are cached in calculatedpipes, so the instance's dictionaries carry state
' from one branch to the next.
Option Compare Text

Imports WeltaVex.Database
Imports WeltaVex.Objects
Imports WeltaVex.ProjectMan


Public Class HeatingCalc

    Private pipetables As New Hashtable
    Private fittingtables As New Hashtable
    Private equipmenttables As New Hashtable
    ''' <summary>
    ''' Pipe id to the summed uniquevalue of all equipment downstream of it; WaterCalc_OneBranch
    ''' uses it as the heat load.
    ''' </summary>
    Private pipetables_equipmentunique As New Hashtable
    ''' <summary>
    ''' Pipe id to mode: 1 selects the CC_ temperature pair, any other value the HC_ pair.
    ''' </summary>
    Private pipetables_calctype As New Hashtable
    Private outputtables As New Hashtable
    Private projectdata As New ProjectTable

    Private temperature_forward As Double
    Private temperature_backward As Double
    Private temperature_ccforward As Double
    Private temperature_ccbackward As Double

    Private calculation_velocity As Double
    Private heatingstrangvelocity As Double

    ''' <summary>
    ''' Pipes whose velocity still exceeds the limit after upsizing; HeatingCalcMain reports them as
    ''' errors at the end.
    ''' </summary>
    Private notgoodpipes As New List(Of Integer)
    ''' <summary>
    ''' Pipe id to its computed p_sum, so a pipe shared by several branches is calculated once and
    ''' its loss is reused.
    ''' </summary>
    Private calculatedpipes As New Hashtable

    ''' <summary>
    ''' For each family, maps diameter to a parameter list whose first entry is passed as the
    ''' diameter to VelocityCalc and PipePressureCalc.
    ''' </summary>
    Private family_diameter_innerdiameter_else As New Dictionary(Of Integer, Dictionary(Of Double, List(Of Double)))
    ''' <summary>
    ''' For each family, the diameter list used to step to the next size; it is filled in the same
    ''' call as the dictionary above.
    ''' </summary>
    Private family_diameter As New Dictionary(Of Integer, List(Of Double))

    ''' <summary>
    ''' Returns watercons from the first buildingtype row whose family matches id; with no match the
    ''' function falls through and returns 0.
    ''' </summary>
    Private Function getaparam(ByVal id As Integer) As Integer
        Dim bt As Integer
        Dim t As Table
        t = DatabaseManager.Instance("buildingtype")
        If Not t Is Nothing Then
            Dim i As Table.Index = t.GetIndex("family", "id")
            i.SetFilter(id)

            If i.FilterDataSet.RecordCount > 0 Then
                i.FilterDataSet.First()
                While Not i.FilterDataSet.Eof
                    bt = i.FilterDataSet.Fields.FieldByName("watercons").Value
                    Return bt
                End While
            End If
        Else
            Throw New Exception("PipeGraph tábla nem található")
        End If
    End Function


    ''' <summary>
    ''' Returns typeid from the first radiatorvalve row with this name, -2 when no row matches, and
    ''' -1 when any step throws, including a failed conversion.
    ''' </summary>
    Public Function GetValveTypeID(ByVal valvename As String) As Integer
        Dim i As Table.Index
        Dim t As Table
        Try
            t = DatabaseManager.Instance("radiatorvalve")
            i = t.GetIndex("name", "name")
            i.SetFilter(valvename)
            If i.FilterDataSet.RecordCount > 0 Then
                i.FilterDataSet.First()
                While Not i.FilterDataSet.Eof
                    Return CInt(i.FilterDataSet.Fields.FieldByName("typeid").Value)
                End While
            Else
                Return -2
            End If
        Catch ex As Exception
            Return -1
        End Try
    End Function

    Public Function HeatingCalcMain(ByVal isCool As Boolean, ByRef returnstring As String, ByRef outputt As Hashtable, ByRef pipet As Hashtable, ByRef fittingt As Hashtable, ByRef equipmentt As Hashtable, ByVal projectd As ProjectTable, ByRef actualpc As Integer, ByVal doc As DocumentReplacer, ByRef volthiba As Integer) As Integer

        temperature_forward = ProjectManager.Instance.Project.GetProperty("HC_Forw")
        temperature_backward = ProjectManager.Instance.Project.GetProperty("HC_Bacw")

        temperature_ccforward = ProjectManager.Instance.Project.GetProperty("CC_Forw")
        temperature_ccbackward = ProjectManager.Instance.Project.GetProperty("CC_Bacw")

        calculation_velocity = ProjectManager.Instance.Project.GetProperty("HeatingCalcVelocity")
        heatingstrangvelocity = ProjectManager.Instance.Project.GetProperty("HeatingStrangVelocity")

        ' The same Hashtable instances the caller passed are used, not copies.
        outputtables = outputt
        pipetables = pipet
        fittingtables = fittingt
        equipmenttables = equipmentt

        'pipetable feltöltése elősző és unique értékkel, elosztóra pedig unique érték csak...

        Dim emptypipetable As New pipetable
        For Each i As Integer In pipetables.Keys
            Dim bey As New ArrayList
            Dim equipunique As New Hashtable
            Dim postequipall As New Hashtable

            emptypipetable = pipetables(i)
            Try
                ' Diameter data is loaded once per family; a Pipe object supplies its TableName as
                ' the source table, and anything else defaults to waterpipe.
                If Not family_diameter_innerdiameter_else.ContainsKey(emptypipetable.family) Then
                    Dim pipeobj As WeltaVex.Objects.Pipe = TryCast(emptypipetable.psr.PipeSystem, WeltaVex.Objects.Pipe)
                    Dim isWater As String = "waterpipe"
                    If pipeobj IsNot Nothing Then
                        isWater = pipeobj.TableName
                    End If
                    Calculations.GetDiameters_ElseParams(emptypipetable.family, isWater, family_diameter, family_diameter_innerdiameter_else, False, False)
                End If
            Catch ex As Exception
                returnstring = "Adatbázis hiba"
                Return 0
            End Try

            ' Every pipe starts with zero heat load and no mode yet (-1, treated as heating). The
            ' equipment walk below adds to the load and sets the mode.
            pipetables_equipmentunique.Add(i, 0.0)
            pipetables_calctype.Add(i, -1)
        Next

        Dim emptyfittingtable As New FittingTable
        For Each i As Integer In fittingtables.Keys
            emptyfittingtable = fittingtables(i)
            Dim emptypipetable_fitt As New pipetable
            ' Attaches each fitting to the pipe it follows, so its kfactor is counted in that
            ' pipe's p_sum; fittings with prepipeid 0 or below are ignored.
            If emptyfittingtable.prepipeid > 0 Then
                emptypipetable_fitt = pipetables(emptyfittingtable.prepipeid)
                emptypipetable_fitt.postfittingids.Add(i)
            End If
        Next

        Dim emptyequipmenttable As New EquipmentTable
        For Each i As Integer In equipmenttables.Keys

            emptyequipmenttable = equipmenttables(i)

            Dim emptypipetable_equip As New pipetable
            emptypipetable_equip = pipetables(emptyequipmenttable.prepipeid)
            emptypipetable_equip.postequipmentids.Add(i)
            ' Walks upstream through preid to the root (0 or below), adding this equipment's
            ' uniquevalue to every pipe on the path and recording it in postequipmentids_full.
            Dim backward As Integer = emptyequipmenttable.prepipeid
            Do Until backward <= 0
                pipetables_equipmentunique(backward) = pipetables_equipmentunique(backward) + emptyequipmenttable.uniquevalue
                ' Any equipment other than a cooling-only manifold forces 0, while a cooling-only
                ' manifold sets 1 only if the pipe is still -1. So a pipe feeding one cooling-only
                ' manifold and one other equipment ends at 0 in either order.
                If TypeOf emptyequipmenttable.psr.PipeSystem Is FloorHeatingManifold Then
                    Dim fh As FloorHeatingManifold = emptyequipmenttable.psr.PipeSystem
                    If Not fh.CoolingJust Then
                        pipetables_calctype(backward) = 0
                    ElseIf CInt(pipetables_calctype(backward)) = -1 Then
                        pipetables_calctype(backward) = 1
                    End If
                Else
                    pipetables_calctype(backward) = 0
                End If
                emptypipetable = pipetables(backward)
                emptypipetable.postequipmentids_full.Add(i)
                backward = emptypipetable.preid
            Loop
        Next

        Dim startpipe As Integer
        Dim endb As Integer = 0
        ' Checks that at least one pipe has no downstream pipes; without such a terminal there is
        ' no branch to start from.
        For Each i As Integer In pipetables.Keys
            If endb = 0 Then
                emptypipetable = pipetables(i)
                If emptypipetable.postpipeids.Count = 0 Then
                    startpipe = i
                    endb = 1
                End If
            End If
        Next

        If endb = 0 Then
            ' The error is attached to whichever pipe the search loop left in emptypipetable.
            doc.showError(emptypipetable.psr, "Nem találok megfelelő méretezést!")
            returnstring = "Nem találok megfelelő méretezést!"
            volthiba = 1
            Return 0
        End If

        For Each i As Integer In pipetables.Keys
            emptypipetable = pipetables(i)
            ' Each terminal pipe must end at equipment, since WaterCalc_OneBranch writes onto
            ' postequipmentids(0); an open end returns 0 and leaves any branches already
            ' calculated in place.
            If emptypipetable.postpipeids.Count = 0 Then
                If emptypipetable.postequipmentids.Count = 0 Then
                    doc.showError(emptypipetable.psr, "Hibás rajz. A cső nincs lezárva.")
                    returnstring = "Hibás rajz. A cső nincs lezárva."
                    volthiba = 1
                    Return 0
                End If
                startpipe = i

                WaterCalc_OneBranch(startpipe)
            End If
        Next

        ' Velocity problems set volthiba, but the function still returns 1 with OK.
        For Each i As Integer In notgoodpipes
            emptypipetable = pipetables(i)
            doc.showError(emptypipetable.psr, "Sebesség probléma")
            volthiba = 1
        Next

        returnstring = "OK"

        Return 1

    End Function

    ''' <summary>
    ''' Walks from a terminal pipe up through preid to the root, summing each pipe's p_sum into
    ''' backq; pipes already in calculatedpipes add their cached value and are not recalculated.
    ''' </summary>
    Private Sub WaterCalc_OneBranch(ByVal pipecounter As Integer)

        Dim actualfitting As FittingTable
        Dim emptypipetable As pipetable

        Dim actualequipment As EquipmentTable
        Dim backq As Double

        ' terke keeps the starting terminal pipe, because the walk uses up pipecounter.
        Dim terke As Integer = pipecounter
        emptypipetable = New pipetable
        backq = 0
        actualfitting = New FittingTable
        Do Until pipecounter <= 0
            emptypipetable = pipetables(pipecounter)
            If calculatedpipes.ContainsKey(pipecounter) Then
                backq += CDbl(calculatedpipes(pipecounter))
            Else

                'sebességero leellenorzease
                Dim tempt As TemperatureTable
                Dim forwt As Double
                Dim backt As Double

                If CInt(pipetables_calctype(pipecounter)) = 1 Then
                    forwt = temperature_ccforward
                    backt = temperature_ccbackward
                Else
                    forwt = temperature_forward
                    backt = temperature_backward
                End If

                ' System 2 builds the TemperatureTable from the forward temperature, and any other
                ' system from the backward one; suruseg and fajho come from it.
                If emptypipetable.system = 2 Then
                    tempt = New TemperatureTable(forwt)
                Else
                    tempt = New TemperatureTable(backt)
                End If

                Dim suruseg As Double = tempt.Suruseg
                Dim fajho As Double = tempt.Fajho
                Dim calorie As Double = pipetables_equipmentunique(pipecounter)
                ' For example, calorie 10, fajho 4, a difference of 20 and suruseg 1000 give 10000
                ' / 80000 = 0.125. Equal forward and backward temperatures make the divisor zero,
                ' so the Double result is infinite or NaN.
                emptypipetable.flow = (calorie * 1000) / (fajho * Math.Abs(forwt - backt) * suruseg)

                'a v_flow számítása ezt követően
                emptypipetable.v_flow = Calculations.VelocityCalc(family_diameter_innerdiameter_else(emptypipetable.family)(emptypipetable.diameter)(0), emptypipetable.flow)
                Dim maxvelocity As Double = calculation_velocity
                ' Pipes flagged isstrang are checked against HeatingStrangVelocity instead of
                ' HeatingCalcVelocity.
                If emptypipetable.isstrang Then maxvelocity = heatingstrangvelocity

                ' Steps to the next diameter in the family list while velocity is too high,
                ' stopping at the list's last entry or when fix is set, and sets changed to 1 on
                ' each step. A diameter missing from the list gives IndexOf -1, so the step goes
                ' to the first entry.
                Do While emptypipetable.v_flow > maxvelocity AndAlso emptypipetable.diameter < family_diameter(emptypipetable.family)(family_diameter(emptypipetable.family).Count - 1) AndAlso Not emptypipetable.fix
                    emptypipetable.diameter = family_diameter(emptypipetable.family)(family_diameter(emptypipetable.family).IndexOf(emptypipetable.diameter) + 1)
                    emptypipetable.v_flow = Calculations.VelocityCalc(family_diameter_innerdiameter_else(emptypipetable.family)(emptypipetable.diameter)(0), emptypipetable.flow)
                    emptypipetable.changed = 1
                Loop

                ' A pipe still above the limit at this point had no larger size left or is fixed;
                ' HeatingCalcMain reports it.
                If emptypipetable.v_flow > maxvelocity Then
                    notgoodpipes.Add(pipecounter)
                End If

                ' Pressure loss uses the final, possibly upsized diameter.
                emptypipetable.p_s = Calculations.PipePressureCalc(emptypipetable.flow, family_diameter_innerdiameter_else(emptypipetable.family)(emptypipetable.diameter)(0), emptypipetable.length, tempt)

                Dim zeta_sum As Double = 0.0
                Dim z As Integer
                ' Sums the kfactor of every fitting that HeatingCalcMain attached to this pipe.
                For z = 0 To emptypipetable.postfittingids.Count - 1
                    actualfitting = fittingtables(emptypipetable.postfittingids(z))
                    zeta_sum = zeta_sum + actualfitting.kfactor
                Next
                ' Local losses add zeta_sum * suruseg / 2 * v_flow squared; for example, zeta_sum
                ' 2, suruseg 1000 and v_flow 0.5 add 2 * 500 * 0.25 = 250 to p_s.
                emptypipetable.p_sum = emptypipetable.p_s + zeta_sum * (suruseg / 2) * (emptypipetable.v_flow ^ 2)

                backq = backq + emptypipetable.p_sum
                ' Caching here lets later branches reuse this pipe's loss without calculating it
                ' again.
                calculatedpipes.Add(pipecounter, emptypipetable.p_sum)
            End If
            pipecounter = emptypipetable.preid

        Loop
        Dim firstpipe As pipetable = pipetables(terke)
        firstpipe.processed = 1
        ' The summed loss goes to the first equipment on the terminal pipe, in the forward or
        ' backward pressure field chosen by the pipe's system value, and that equipment takes the
        ' terminal pipe's flow.
        actualequipment = equipmenttables(firstpipe.postequipmentids(0))
        If firstpipe.system = 2 Then
            actualequipment.heatingpressureforw = backq
        Else
            actualequipment.heatingpressurebacw = backq
        End If

        actualequipment.flow = firstpipe.flow
    End Sub
End Class
