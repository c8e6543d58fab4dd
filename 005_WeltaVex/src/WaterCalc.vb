' Sizes the pipes of a water network and computes their pressure losses; the network is held in
' hashtables keyed by pipe, fitting and equipment id. WaterCalcMain first links fittings and
' equipment to their upstream pipes and adds each equipment's unique value to every pipe up to the
' root. It then evaluates one branch at a time with WaterCalc_OneBranch, which walks from a branch
' end up the preid chain, sizing pipes for velocity and summing losses. When a branch exceeds the
' available pressure, pipes on its path are stepped to larger selectable diameters and all
' branches are evaluated again. Results go back into the shared pipetable objects, speed warnings
' collect in volthiba_nl and docnames_nl, and PressureLossTill finally stores cumulative losses
' from the root down.
Option Compare Text
Imports System.Math
Imports System.Collections.Generic
Imports WeltaVex.Objects
Imports WeltaVex.Database
Imports WeltaVex.ProjectMan
Imports WeltaVex.Objects.WrapperCache
Imports WeltaVex.Drawing


Public Class WaterCalc
    ''' <summary>
    ''' These three are set on each WaterCalcMain call. docr marks speed errors on the drawing,
    ''' while volthiba_nl and docnames_nl collect the warning flag and the comma-separated document
    ''' names, which WaterCalcMain copies back to its ByRef arguments after every branch evaluation.
    ''' </summary>
    Private docr As DocumentReplacer
    Private volthiba_nl As Integer
    Private docnames_nl As String
    Dim pipetables As New Hashtable
    Dim fittingtables As New Hashtable
    Dim equipmenttables As New Hashtable

    ''' <summary>
    ''' Holds, per pipe, the sum of the uniquevalue of every equipment downstream of it;
    ''' WaterCalc_OneBranch reads it as the load when computing flow.
    ''' </summary>
    Dim pipetables_equipmentunique As New Hashtable
    Dim pipetables_f As New Hashtable
    Dim pipetables_fi As New Hashtable
    Dim outputtables As New Hashtable
    Dim projectdata As New ProjectTable()

    ''' <summary>
    ''' Holds the pipe ids of the last branch walked by WaterCalc_OneBranch, from the branch end at
    ''' index 0 up to the root at the last index.
    ''' </summary>
    Dim actualpath As New ArrayList
    Dim minp As Double
    ''' <summary>
    ''' maxp is the highest total loss of any branch that stayed within the available pressure, and
    ''' minbranchendpipe is that branch's end pipe. minbranchendpipe is reset to 0 whenever a branch
    ''' exceeds the pressure, and success requires it to be non-zero.
    ''' </summary>
    Dim maxp As Double
    Dim minbranchendpipe As Integer

    Dim calculating_velocity As Double = 0 'm/s)
    Dim waterstrangvelocity As Double = 0 'm/s)
    Dim temperature As Double
    Dim ttable As TemperatureTable
    ''' <summary>
    ''' Pipes already reported for a speed problem; they are neither resized for velocity nor
    ''' reported again.
    ''' </summary>
    Dim notgoodpipes As New List(Of Integer)

    ''' <summary>
    ''' Returns watercons from the first buildingtype record whose family matches id. The While
    ''' returns on its first pass; with no matching record the function falls through and yields 0.
    ''' </summary>
    Private Function getaparam(ByVal id As Integer) As Integer
        Dim table_BuildingType = DatabaseManager.Instance.Item("buildingtype")
        If (table_BuildingType IsNot Nothing) Then
            Dim indextable_BuildingType = table_BuildingType.GetIndex("family", "id")
            indextable_BuildingType.SetFilter(id)
            If (indextable_BuildingType.FilterDataSet.RecordCount > 0) Then
                indextable_BuildingType.FilterDataSet.First()
                While Not indextable_BuildingType.FilterDataSet.Eof()
                    Return indextable_BuildingType.FilterDataSet.Fields.FieldByName("watercons").Value
                End While
            End If
        Else
            Throw New System.Exception("PipeGraph tábla nem található")
        End If
    End Function
    ''' <summary>
    ''' Fills the selectable diameters of a pipe family, for cold or warm water, from the pipegraph
    ''' table in record order. Only the first record of each numeric diameter counts, and its y0 and
    ''' grad go into the two hashtables keyed by that diameter. The Contains check keeps
    ''' Hashtable.Add from failing on repeats, provided the lists start empty.
    ''' </summary>
    Public Sub GetDiameter_Y0_Grad(ByVal f As Integer, ByVal isCold As Boolean, ByRef diameterlist As ArrayList, ByRef parameterlist As Hashtable, ByRef parameterlist2 As Hashtable)
        Dim table_PipeGraph = DatabaseManager.Instance.Item("pipegraph")
        If (table_PipeGraph IsNot Nothing) Then
            Dim indextable_PipeGraph = table_PipeGraph.GetIndex("family_iscold", "family", "iscold")
            indextable_PipeGraph.SetFilter(f, isCold)
            If (indextable_PipeGraph.FilterDataSet.RecordCount > 0) Then
                Dim temp_D As Double
                Dim temp_grad As Double
                Dim temp_y0 As Double

                indextable_PipeGraph.FilterDataSet.First()
                While Not indextable_PipeGraph.FilterDataSet.Eof()
                    temp_D = DrawingManager.GetDiameterNum(indextable_PipeGraph.FilterDataSet.Fields.FieldByName("diameter").Value)
                    temp_y0 = indextable_PipeGraph.FilterDataSet.Fields.FieldByName("y0").Value
                    temp_grad = indextable_PipeGraph.FilterDataSet.Fields.FieldByName("grad").Value
                    If (Not diameterlist.Contains(temp_D)) Then
                        diameterlist.Add(temp_D)
                        parameterlist.Add(temp_D, temp_y0)
                        parameterlist2.Add(temp_D, temp_grad)
                    End If
                    indextable_PipeGraph.FilterDataSet.Next()
                End While
            End If
        Else
            Throw New System.Exception("PipeGraph tábla nem található")
        End If

    End Sub
    ''' <summary>
    ''' Picks the a and k parameters from the band the value falls in. The loop runs from the
    ''' largest threshold down and overwrites on every threshold above the value, so the smallest
    ''' such threshold wins; if none is above it, the last pair applies. Example: 180 is below 400
    ''' through 200 but not below 150, so the loop ends at index 3 and gives a = 2.14, k = 0.002. A
    ''' value of 400 or more gives a = 1.8, k = 0.004.
    ''' </summary>
    Public Sub SetAKValues(ByVal tempaparam As Integer)
        Dim dn As Integer()
        dn = {100, 125, 150, 200, 250, 300, 350, 400}
        Dim a As Double()
        a = {2.2, 2.16, 2.15, 2.14, 2.05, 2.0, 1.9, 1.85, 1.8}
        Dim k As Double()
        k = {0.002, 0.002, 0.002, 0.002, 0.002, 0.002, 0.003, 0.003, 0.004}

        projectdata.a = a(a.Length - 1)
        projectdata.k = k(k.Length - 1)
        For i = dn.Length - 1 To 0 Step -1
            If (tempaparam < dn(i)) Then
                projectdata.a = a(i)
                projectdata.k = k(i)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Returns 1 with returnstring "OK" when every branch fits within the available pressure,
    ''' otherwise 0 with a message. The hashtables are used by reference, so diameters and results
    ''' are written into the caller's pipetable objects.
    ''' </summary>
    Public Function WaterCalcMain(ByVal isCool As Boolean, ByRef returnstring As String, ByRef outputt As Hashtable, ByRef pipet As Hashtable, ByRef fittingt As Hashtable, ByRef equipmentt As Hashtable, ByVal projectd As ProjectTable, ByVal doc As DocumentReplacer, ByRef volthiba_nemleallas As Integer, ByRef docnames_nemleallas As String) As Integer
        docr = doc
        volthiba_nl = volthiba_nemleallas
        docnames_nl = docnames_nemleallas
        outputtables = outputt
        pipetables = pipet
        fittingtables = fittingt
        equipmenttables = equipmentt
        projectdata = projectd
        minp = 1000000000.0
        maxp = 0
        minbranchendpipe = 0

        Dim equipmenttable_ As EquipmentTable
        Dim akt_equipmentid As Integer
        Dim fittingtable_ As FittingTable
        Dim minendpipecounter As Integer
        Dim invalidminendpipecounter As Integer
        Dim tempivenumerator As IEnumerator
        Dim br, bw As Integer

        Dim actualpipe As New pipetable

        'Calculating velocity
        calculating_velocity = ProjectMan.ProjectManager.Instance.Project.GetProperty("WaterCalcVelocity")
        waterstrangvelocity = ProjectMan.ProjectManager.Instance.Project.GetProperty("WaterStrangVelocity")
        Dim bldtype As Integer
        bldtype = ProjectMan.ProjectManager.Instance.Project.GetProperty("WaterConsumption")

        ' Cold water uses a fixed 15; otherwise the project's HWTemperature, converted with CInt,
        ' selects the TemperatureTable whose Suruseg serves as density in the loss formulas.
        If isCool Then
            temperature = 15
        Else
            temperature = CInt(ProjectMan.ProjectManager.Instance.Project.GetProperty("HWTemperature"))
        End If

        ttable = New TemperatureTable(temperature)


        SetAKValues(bldtype)

        ' For each pipe, this loads the selectable diameters and, once per family, the shared
        ' diameter and inner-diameter data in Calculations. The table name comes from the pipe's
        ' system when that system is a Pipe, otherwise "waterpipe". Any database failure aborts
        ' the whole calculation with 0.
        tempivenumerator = pipetables.Keys.GetEnumerator()
        While (tempivenumerator.MoveNext())
            Dim PipeGraphParameters As New ArrayList
            Dim additionalparam1 As New Hashtable
            Dim additionalparam2 As New Hashtable
            actualpipe = pipetables.Item(tempivenumerator.Current)
            Try
                GetDiameter_Y0_Grad(actualpipe.family, isCool, PipeGraphParameters, additionalparam1, additionalparam2)

                If (Not Calculations.family_diameter_innerdiameter_else.ContainsKey(actualpipe.family)) Then
                    Dim pip = TryCast(actualpipe.psr.PipeSystem, Pipe)

                    Dim p_tablename = "waterpipe"
                    If (pip IsNot Nothing) Then
                        p_tablename = pip.TableName
                    End If

                    Calculations.GetDiameters_ElseParams(actualpipe.family, p_tablename, Calculations.family_diameter, Calculations.family_diameter_innerdiameter_else, False, False)
                End If

            Catch ex As Exception
                returnstring = "Adatbázis hiba"
                Return 0
            End Try

            actualpipe.selectablediameters = PipeGraphParameters
            ' The accumulators are filled only here, and Hashtable.Add rejects existing keys, so
            ' one instance serves one run.
            pipetables_equipmentunique.Add(CInt(tempivenumerator.Current), 0.0)
            pipetables_f.Add(CInt(tempivenumerator.Current), 0.0)
            pipetables_fi.Add(CInt(tempivenumerator.Current), 0.0)
        End While

        fittingtable_ = New FittingTable
        tempivenumerator = fittingtables.Keys.GetEnumerator()
        While (tempivenumerator.MoveNext())
            fittingtable_ = fittingtables.Item(tempivenumerator.Current)
            actualpipe = New pipetable
            ' Fittings with a prepipeid of 0 or less are attached to no pipe; the others later add
            ' their k factor to that pipe's losses.
            If (fittingtable_.prepipeid > 0) Then
                actualpipe = pipetables.Item(CInt(fittingtable_.prepipeid))
                actualpipe.postfittingids.Add(CInt(tempivenumerator.Current))
            End If
        End While

        invalidminendpipecounter = 0
        equipmenttable_ = New EquipmentTable

        tempivenumerator = equipmenttables.Keys.GetEnumerator()
        While (tempivenumerator.MoveNext())
            equipmenttable_ = equipmenttables.Item(tempivenumerator.Current)
            Dim tempnextpipeid As Integer
            actualpipe = New pipetable
            actualpipe = pipetables.Item(equipmenttable_.prepipeid)
            actualpipe.postequipmentids.Add(CInt(tempivenumerator.Current))
            tempnextpipeid = equipmenttable_.prepipeid
            Dim visitedpipeids As New List(Of Integer)
            ' Walks from the equipment's pipe up the preid chain to the root, adding the
            ' equipment's uniquevalue to each pipe, so a trunk carries the sum of everything below
            ' it. For example, equipment of 3 and 5 on separate branches gives their shared trunk
            ' 8. A repeated id means the chain loops, and the run fails.
            While tempnextpipeid > 0
                If visitedpipeids.Contains(tempnextpipeid) Then
                    returnstring = "Hibás rajz. Kör!  " & tempnextpipeid.ToString
                    Return 0
                End If
                visitedpipeids.Add(tempnextpipeid)
                ' Ends as the topmost pipe of the last equipment's chain, which is where
                ' PressureLossTill later starts.
                invalidminendpipecounter = tempnextpipeid
                Dim aa As Double = CDbl(pipetables_equipmentunique.Item(tempnextpipeid))
                pipetables_equipmentunique.Item(tempnextpipeid) = aa + equipmenttable_.uniquevalue
                actualpipe = pipetables.Item(tempnextpipeid)
                tempnextpipeid = actualpipe.preid
            End While
        End While
        ' Takes the first pipe with no downstream pipes as the starting branch end;
        ' minendpipecounter keeps it for restarts after resizing. akt_equipmentid holds a pipe id.
        tempivenumerator = pipetables.Keys.GetEnumerator()
        br = 0
        While (tempivenumerator.MoveNext() And br = 0)
            actualpipe = pipetables.Item(tempivenumerator.Current)
            If (actualpipe.postpipeids.Count = 0) Then
                akt_equipmentid = tempivenumerator.Current
                br = 1
            End If
        End While

        minendpipecounter = akt_equipmentid
        bw = 0

        While (bw = 0 And akt_equipmentid > 0)
            actualpipe = pipetables.Item(akt_equipmentid)
            If (actualpipe.postequipmentids.Count = 0) Then
                returnstring = "Hibás rajz. A cső nincs lezárva." & akt_equipmentid.ToString
                Return 0
            End If

            Dim miertlepettki As Integer = -1

            ' Returns -1 for a loop, the root's preid when the branch fits, and the root pipe id
            ' when losses exceed the available pressure. With a root preid of 0, these are -1, 0
            ' and a positive id.
            bw = WaterCalc_OneBranch(akt_equipmentid, miertlepettki)
            volthiba_nemleallas = volthiba_nl
            docnames_nemleallas = docnames_nl
            If bw = -1 Then
                returnstring = "Hibás rajz. Kör!  " & akt_equipmentid.ToString
                Return 0
            ElseIf bw = 0 Then
                'End of Branch
                akt_equipmentid = 0
                tempivenumerator = pipetables.Keys.GetEnumerator()
                Dim brr As Integer = 0
                While (tempivenumerator.MoveNext())
                    If (brr = 0) Then
                        actualpipe = pipetables.Item(tempivenumerator.Current)
                        If (actualpipe.processed = 0 And actualpipe.postpipeids.Count = 0) Then
                            akt_equipmentid = tempivenumerator.Current
                            brr = 1
                        End If
                    End If
                End While

            Else
                ' WaterCalc_OneBranch always sets miertlepettki to 0, so this body runs once per
                ' overload and the inner loop is the one that repeats.
                Dim tempmiertlepettki As Integer = miertlepettki
                While (tempmiertlepettki = miertlepettki And bw > 0)
                    tempmiertlepettki = 1 - miertlepettki
                    minbranchendpipe = 0
                    maxp = 0
                    Dim jj, tempprocessed As Integer
                    tempprocessed = 1
                    ' Each pass walks the failing path from the root end back to the branch end.
                    ' It moves every non-fixed pipe to the first selectable diameter larger than
                    ' its current one and re-evaluates the branch after each change; once the
                    ' branch fits, the remaining pipes are left alone. Passes repeat while some
                    ' enlarged pipe still had later entries in its list.
                    While (bw > 0 And tempprocessed = 1 And miertlepettki = 0)
                        jj = actualpath.Count - 1
                        tempprocessed = 0
                        While jj > -1
                            If (bw > 0) Then
                                Dim tempid As Integer
                                tempid = actualpath.Item(jj)
                                actualpipe = pipetables.Item(tempid)
                                If Not actualpipe.fix Then
                                    Dim kk, k As Integer
                                    Dim akt_diameter As Double
                                    akt_diameter = actualpipe.diameter
                                    kk = 0
                                    k = 0
                                    While (kk < actualpipe.selectablediameters.Count And k = 0)
                                        Dim tempselectablediameter As Double
                                        tempselectablediameter = actualpipe.selectablediameters.Item(kk)
                                        If (tempselectablediameter > akt_diameter) Then
                                            actualpipe.diameter = tempselectablediameter
                                            actualpipe.changed = 1
                                            ' Clearing processed forces the next branch walk to
                                            ' recalculate this pipe with its new diameter.
                                            actualpipe.processed = 0
                                            bw = WaterCalc_OneBranch(akt_equipmentid, miertlepettki)
                                            volthiba_nemleallas = volthiba_nl
                                            docnames_nemleallas = docnames_nl
                                            If (kk < actualpipe.selectablediameters.Count - 1) Then
                                                tempprocessed = 1
                                            End If
                                            k = 1
                                        End If
                                        kk = kk + 1
                                    End While
                                End If
                            End If
                            jj = jj - 1
                        End While
                    End While
                    ' Enlarged pipes may be shared with branches already accepted, so every pipe
                    ' is marked unprocessed and evaluation restarts from the first branch end.
                    If bw = 0 Then
                        tempivenumerator = pipetables.Keys.GetEnumerator()
                        While (tempivenumerator.MoveNext())
                            actualpipe = pipetables.Item(tempivenumerator.Current)
                            actualpipe.processed = 0
                        End While
                        akt_equipmentid = minendpipecounter
                    End If

                End While
            End If

        End While

        ' Success needs the last evaluation to fit and an end pipe to have been recorded;
        ' cumulative losses are then stored from the root down.
        If (minbranchendpipe > 0) And (bw = 0) Then
            PressureLossTill(invalidminendpipecounter)
            returnstring = "OK"
            Return 1
        Else
            returnstring = "Nem találok megfelelő méretezést!"
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Walks from the given branch end up the preid chain, rebuilding actualpath and summing each
    ''' pipe's p_sum. Pipes not yet processed get their flow, diameter, speed check and losses
    ''' computed here; processed pipes contribute their stored p_sum.
    ''' </summary>
    Private Function WaterCalc_OneBranch(ByVal pipecounter As Integer, ByRef miertlepettki As Integer) As Integer
        actualpath.Clear()
        Dim counter As Integer
        counter = pipecounter
        Dim akt_pipetable As New pipetable
        akt_pipetable = pipetables.Item(pipecounter)
        Dim akt_pressure As Double
        Dim tempsumpressure As Double
        Dim akt_fittingtable As FittingTable
        Dim kfactors As Double
        ' The available pressure for the branch, scaled by 100000 before it is compared with the
        ' summed losses.
        akt_pressure = projectdata.p_working - projectdata.otherpressures
        tempsumpressure = 0

        akt_fittingtable = New FittingTable
        While (counter > 0)
            Dim i As Integer
            For i = 0 To actualpath.Count - 1
                If (CInt(actualpath.Item(i)) = counter) Then
                    Return -1
                End If
            Next

            akt_pipetable = pipetables.Item(counter)
            If (akt_pipetable.processed = 0) Then
                ' Flow is computed from the accumulated load U as 0.2·(U·(k+1))^(1/a). Example: U
                ' = 16, k = 0.002, a = 2.2 gives 16.032^0.4545 ≈ 3.53, so flow ≈ 0.706.
                akt_pipetable.flow = 0.2 * (CDbl(pipetables_equipmentunique.Item(counter)) * (projectdata.k + 1)) ^ (1 / projectdata.a)

                ' Speed uses the first inner-diameter parameter stored for the family and the
                ' current diameter.
                akt_pipetable.v_flow = Calculations.VelocityCalc(Calculations.family_diameter_innerdiameter_else.Item(akt_pipetable.family).Item(akt_pipetable.diameter)(0), akt_pipetable.flow)

                If (Not notgoodpipes.Contains(counter)) Then
                    Dim akt_calculating_velocity As Double
                    akt_calculating_velocity = calculating_velocity

                    If akt_pipetable.isstrang Then
                        akt_calculating_velocity = waterstrangvelocity
                    End If

                    If (Not akt_pipetable.fix) Then
                        ' Steps up the family's diameter list until the speed is within the limit
                        ' or the largest size is reached. If the current diameter is not in the
                        ' list, IndexOf gives -1 and the first step goes to the list's first
                        ' entry.
                        Dim d_index As Integer = Calculations.family_diameter(akt_pipetable.family).IndexOf(akt_pipetable.diameter)

                        While (akt_pipetable.v_flow > akt_calculating_velocity AndAlso d_index < Calculations.family_diameter(akt_pipetable.family).Count - 1)
                            akt_pipetable.diameter = Calculations.family_diameter(akt_pipetable.family)(d_index + 1)
                            akt_pipetable.v_flow = Calculations.VelocityCalc(Calculations.family_diameter_innerdiameter_else.Item(akt_pipetable.family).Item(akt_pipetable.diameter)(0), akt_pipetable.flow)
                            d_index += 1
                        End While
                    End If

                    ' A pipe that is still too fast is marked on the drawing, and its document
                    ' name is appended to docnames_nl. Wrapping both sides in comma delimiters
                    ' matches whole names, so with "A, B" already listed, B is not added again.
                    ' The calculation continues with that pipe.
                    If akt_pipetable.v_flow > akt_calculating_velocity Then
                        notgoodpipes.Add(counter)
                        docr.showError(akt_pipetable.psr, "Sebesség probléma")
                        volthiba_nl = 1
                        If Not (", " & docnames_nl & ", ").Contains(", " & akt_pipetable.psr.Doc.Name & ", ") Then
                            If docnames_nl <> "" Then
                                docnames_nl = docnames_nl + ", "
                            End If
                            docnames_nl = docnames_nl + akt_pipetable.psr.Doc.Name
                        End If
                    End If
                End If

                ' Total loss is the friction from PipePressureCalc plus the fitting losses
                ' Σk·ρ·v²/2 over the fittings after this pipe, with ρ taken from ttable.Suruseg.
                akt_pipetable.p_s = Calculations.PipePressureCalc(akt_pipetable.flow, Calculations.family_diameter_innerdiameter_else.Item(akt_pipetable.family).Item(akt_pipetable.diameter)(0), akt_pipetable.length, ttable)
                kfactors = 0
                For k = 0 To akt_pipetable.postfittingids.Count - 1
                    akt_fittingtable = fittingtables.Item(akt_pipetable.postfittingids.Item(k))
                    kfactors = kfactors + akt_fittingtable.kfactor
                Next

                akt_pipetable.p_sum = akt_pipetable.p_s + kfactors * ttable.Suruseg * akt_pipetable.v_flow * akt_pipetable.v_flow / 2
                ' Pipes with horizontal 0 add or subtract ρ·9.81·deltaz/1000, depending on whether
                ' the connection opposite pcdirectionconnection is higher. With ρ = 1000 and
                ' deltaz = 3000, that is 29430.
                If (akt_pipetable.horizontal = 0) Then
                    Dim pco As Autodesk.AutoCAD.Geometry.Point3d = akt_pipetable.psr.Connections(1 - akt_pipetable.pcdirectionconnection).Connection.Point
                    If pco.Z > akt_pipetable.psr.Connections(akt_pipetable.pcdirectionconnection).Connection.Point.Z Then
                        akt_pipetable.p_sum = akt_pipetable.p_sum + ttable.Suruseg * 9.81 * (akt_pipetable.deltaz / 1000)
                    Else
                        akt_pipetable.p_sum = akt_pipetable.p_sum - ttable.Suruseg * 9.81 * (akt_pipetable.deltaz / 1000)
                    End If
                End If
            End If
            tempsumpressure = tempsumpressure + akt_pipetable.p_sum
            actualpath.Add(counter)
            akt_pipetable.processed = 1
            counter = akt_pipetable.preid
        End While
        miertlepettki = 0
        ' When losses exceed the available pressure, the returned value becomes the root pipe id
        ' (the last path entry) and minbranchendpipe is cleared. Otherwise the branch with the
        ' largest loss so far is remembered.
        If (akt_pressure * 100000 < tempsumpressure) Then
            counter = actualpath.Item(actualpath.Count - 1)
            minbranchendpipe = 0

        Else
            If maxp < tempsumpressure Then

                maxp = tempsumpressure

                minbranchendpipe = pipecounter

            End If
        End If
        Return counter
    End Function
    Private Function WaterCalc_MinBranch(ByVal pipecounter As Integer) As Integer
    End Function

    ''' <summary>
    ''' Recursively stores in p_losstill the sum of p_sum from the starting pipe down to each pipe,
    ''' following postpipeids depth first. A root with p_sum 100 and a child with 50 give the child
    ''' 150.
    ''' </summary>
    Private Sub PressureLossTill(ByVal pipecounter As Integer, Optional ByVal p As Double = 0)
        Dim akt_pipetable As pipetable = pipetables.Item(pipecounter)
        p = p + akt_pipetable.p_sum
        akt_pipetable.p_losstill = p
        For Each ID As Integer In akt_pipetable.postpipeids
            PressureLossTill(ID, p)
        Next
    End Sub
End Class
