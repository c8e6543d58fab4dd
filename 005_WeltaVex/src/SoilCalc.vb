' Sizes the diameters of a tree of soil pipes from the equipment that drains into them, and reads
' fitting catalogues from the database. SoilCalcMain keeps the caller's tables in fields and links
' each pipe to its children through preid. It then walks from every equipment up its preid chain,
' adding uniquevalue to each pipe and setting flag and mindiameter, and extends isstrang along
' vertical runs. Next it derives each pipe's flow from the building-type factor k, and
' CalcRecursive sizes the tree children first, checking horizontal pipes with PipeDataCalc. Sizing
' errors are collected in volthiba_nl and docnames_nl and copied back to the caller's ByRef
' arguments at the end.
Option Compare Text

Imports System.Drawing
Imports WeltaVex.Objects
Imports WeltaVex.ProjectMan


''' <summary>
''' All state lives in instance fields that SoilCalcMain fills and never resets, so
''' pipetables_equipmentunique and outputtables1 are expected to be empty when it starts; a second
''' call on the same instance would add to the old sums, and outputtables1.Add would throw on a
''' repeated pipe id.
''' </summary>
Public Class SoilCalc

    ''' <summary>
    ''' Receives showError calls for pipes whose size cannot be matched; it is set from the doc
    ''' argument at the start of SoilCalcMain.
    ''' </summary>
    Dim docr As DocumentReplacer
    ''' <summary>
    ''' Working copy of the caller's error indicator: CalcRecursive sets it to 1 on any sizing
    ''' error, and SoilCalcMain writes it back at the end.
    ''' </summary>
    Dim volthiba_nl As Integer
    ''' <summary>
    ''' Comma-separated list of the names of documents holding a failing pipe, each name added at
    ''' most once.
    ''' </summary>
    Dim docnames_nl As String
    ''' <summary>
    ''' Pipe id to Soilpipetable, the caller's table; every pass of the calculation reads and
    ''' updates its entries.
    ''' </summary>
    Dim pipetables As Hashtable = New Hashtable
    ''' <summary>
    ''' Equipment id to EquipmentTable; each entry's prepipeid is the pipe it drains into, which
    ''' starts the walk up the tree.
    ''' </summary>
    Dim equipmenttables As Hashtable = New Hashtable
    ''' <summary>
    ''' Pipe id to the SoilOutputTable built by SoilCalc_BaseTable.
    ''' </summary>
    Dim outputtables1 As Hashtable = New Hashtable
    ''' <summary>
    ''' Factor read from the buildingtype table for the project's BuildingType; SoilCalc_BaseTable
    ''' multiplies the square root of each pipe's summed unique values by it.
    ''' </summary>
    Dim k As Double
    ''' <summary>
    ''' Pipe id to the sum of uniquevalue over all equipment downstream of that pipe. A missing key
    ''' reads as Nothing, which becomes 0 when converted to Double.
    ''' </summary>
    Dim pipetables_equipmentunique As Hashtable = New Hashtable
    Dim actualpath As ArrayList = New ArrayList
    ''' <summary>
    ''' Family to catalogue diameter to a list of values; PipeDataCalc takes element 0 of that list
    ''' as the inner diameter.
    ''' </summary>
    Private family_diameter_innerdiameter_else As New Dictionary(Of Integer, Dictionary(Of Double, List(Of Double)))
    ''' <summary>
    ''' Family to its list of catalogue diameters. CalcRecursive snaps calculated sizes to these
    ''' entries, and its shrink and grow loops step to the neighbouring entry at index - 1 or index
    ''' + 1.
    ''' </summary>
    Private family_diameter As New Dictionary(Of Integer, List(Of Double))

    ''' <summary>
    ''' Returns the language-dependent name field of the first family record whose ID equals f, or
    ''' "Unknown" if no record matches. The loop returns on its first pass, so only the first match
    ''' is read. It throws if the family table is missing.
    ''' </summary>
    Shared Function GetFamilyName(ByVal f As Integer) As String
        Dim s As String
        s = "Unknown"
        Dim t As Database.Table
        t = Database.DatabaseManager.Instance("family")
        If Not t Is Nothing Then
            Dim idx As Database.Table.Index
            idx = t.GetIndex("ID", "ID")
            idx.SetFilter(f)
            If idx.FilterDataSet.RecordCount > 0 Then
                idx.FilterDataSet.First()
                While (Not idx.FilterDataSet.Eof)
                    s = idx.FilterDataSet.Fields.FieldByNameLang("name").Value
                    Return s
                End While
            End If
        Else
            Throw New Exception("PipeGraph tábla nem található")
        End If
        Return s
    End Function


    ''' <summary>
    ''' Looks up the "param" field of the first buildingtype record indexed under family = id. If no
    ''' record matches, the function ends without a Return and yields Double's default 0; then k is
    ''' 0, every flow is 0, and CalcRecursive sizes nothing.
    ''' </summary>
    Private Function getkparam(ByVal id As Integer) As Double
        Dim t As Database.Table
        t = Database.DatabaseManager.Instance("buildingtype")
        If Not t Is Nothing Then
            Dim idx As Database.Table.Index
            idx = t.GetIndex("family", "id")
            idx.SetFilter(id)
            If idx.FilterDataSet.RecordCount > 0 Then
                idx.FilterDataSet.First()
                While (Not idx.FilterDataSet.Eof)
                    Return idx.FilterDataSet.Fields("param").Value
                End While
            End If
        Else
            Throw New Exception("Adatbázis hiba")
        End If

    End Function

    ''' <summary>
    ''' Runs the whole calculation in a fixed order. It loads the catalogues and builds the child
    ''' links, then walks from the equipment, then propagates isstrang, then computes flows, and
    ''' last sizes the pipes. Each later step reads what the earlier ones wrote: the isstrang pass
    ''' needs postpipeids, and CalcRecursive needs both flows and catalogues. It returns 0 in every
    ''' case; a database failure is reported only through returnstring.
    ''' </summary>
    Public Function SoilCalcMain(ByRef returnstring As String, ByRef pipet As Hashtable, ByRef equipmentt As Hashtable, ByVal doc As DocumentReplacer, _
                                  ByRef volthiba_nemleallas As Integer, ByRef docnames_nemleallas As String) As Integer
        ' Copies the arguments into fields so the private helpers and CalcRecursive can reach them
        ' without passing them along.
        docr = doc
        volthiba_nl = volthiba_nemleallas
        docnames_nl = docnames_nemleallas
        pipetables = pipet
        equipmenttables = equipmentt

        Dim actualequipmenttable As EquipmentTable
        Dim actualpipetable As New Soilpipetable
        Dim equipmentenumerator As IEnumerator
        Dim pipeenumerator As IEnumerator

        Dim actualpipeid, startid As Integer

        ' startid ends up as a pipe with no parent (preid not above 0). If several pipes have
        ' none, the last one enumerated wins and only its tree is calculated.
        startid = 0
        pipeenumerator = pipetables.Keys.GetEnumerator
        While pipeenumerator.MoveNext

            actualpipetable = pipetables(pipeenumerator.Current)

            Try
                ' Catalogues are loaded once per family. The table name defaults to "soilpipe"
                ' unless the pipe's system object is a Pipe with its own TableName. Any exception
                ' here aborts the run with returnstring set.
                If Not family_diameter_innerdiameter_else.ContainsKey(actualpipetable.family) Then
                    Dim pipeobject As Pipe = TryCast(actualpipetable.psr.PipeSystem, Pipe)
                    Dim pipeParamTableName As String = "soilpipe"
                    If pipeobject IsNot Nothing Then
                        pipeParamTableName = pipeobject.TableName
                    End If
                    Calculations.GetDiameters_ElseParams(actualpipetable.family, pipeParamTableName, family_diameter, family_diameter_innerdiameter_else, False, False)
                End If
            Catch ex As Exception
                returnstring = "Adatbázis hiba"
                Return 0
            End Try

            ' Horizontal pipes get grad clamped to 1..50, the range of the gradient tables in
            ' GetDiameter. For example, grad 0 becomes 1 and grad 60 becomes 50. Vertical pipes
            ' keep their grad unchanged.
            If actualpipetable.horizontal = 1 Then
                If actualpipetable.grad < 1 Then
                    actualpipetable.grad = 1
                End If
                If actualpipetable.grad > 50 Then
                    actualpipetable.grad = 50
                End If
            End If

            ' Builds the reverse links. Each pipe adds its own id to its parent's postpipeids, so
            ' CalcRecursive can descend from startid and the isstrang pass can walk downward.
            If actualpipetable.preid > 0 Then
                Dim tmpsetable As Soilpipetable
                tmpsetable = pipetables(actualpipetable.preid)
                tmpsetable.postpipeids.Add(CInt(pipeenumerator.Current))
            Else
                startid = pipeenumerator.Current


            End If

        End While
        ' For each equipment, the walk climbs from the pipe it drains into up to the pipe with no
        ' parent. Along the way it adds the equipment's uniquevalue to every pipe it passes, and
        ' raises mindiameter to mind where it is smaller.
        actualequipmenttable = New EquipmentTable
        equipmentenumerator = equipmenttables.Keys.GetEnumerator

        While equipmentenumerator.MoveNext
            Dim mind As Double = 0
            Dim flag As Integer = 0
            actualequipmenttable = equipmenttables(equipmentenumerator.Current)
            ' The kind of equipment decides the mark left on its chain. A Fitting stamps every
            ' pipe above it with -10, an EndPoint with &H75BCD15, and any other equipment counts
            ' through flag. Each stamp overwrites what an earlier equipment wrote, so the result
            ' depends on the enumeration order.
            If TypeOf actualequipmenttable.psr.PipeSystem Is Fitting Then

                flag = -10

            ElseIf TypeOf actualequipmenttable.psr.PipeSystem Is Equipment Then
                'equipment
                If TypeOf actualequipmenttable.psr.PipeSystem Is EndPoint Then

                    flag = &H75BCD15

                Else

                    Dim equipmentobject As Equipment = TryCast(actualequipmenttable.psr.PipeSystem, Equipment)
                    ' Equipment of family -101 sets mind to 100, so every pipe up its chain gets
                    ' mindiameter of at least 100.
                    If Not equipmentobject Is Nothing AndAlso equipmentobject.Family = -101 Then 'Szenny
                        mind = 100
                    End If

                End If

            End If
            Dim actualprepipeid As Integer
            actualprepipeid = actualequipmenttable.prepipeid
            Dim runningcounter As Integer
            runningcounter = 1
            While actualprepipeid > 0
                Dim d As Double
                ' A pipe not yet in the hashtable reads as 0, so the first equipment creates the
                ' entry and later ones add to it.
                d = pipetables_equipmentunique(actualprepipeid)
                pipetables_equipmentunique(actualprepipeid) = d + actualequipmenttable.uniquevalue
                actualpipetable = pipetables(actualprepipeid)
                If actualpipetable.mindiameter < mind Then
                    actualpipetable.mindiameter = mind
                End If
                ' The next step is read before flag is changed, so the walk ends once a pipe with
                ' preid 0 or below has been handled.
                actualprepipeid = actualpipetable.preid
                If flag = -10 Then
                    actualpipetable.flag = -10
                ElseIf flag = &H75BCD15 Then
                    actualpipetable.flag = &H75BCD15
                    ' Only the first pipe above an EndPoint, and only while its mindiameter is
                    ' below 1, takes the DiameterNum of the equipment's System 5 connection. If
                    ' several System 5 connections exist, the last one wins.
                    If runningcounter = 1 Then
                        If actualpipetable.mindiameter < 1 Then
                            For Each conn As ConnectionReplacer In actualequipmenttable.psr.Connections
                                If TypeOf conn.Connection Is EquipmentConnection AndAlso CType(conn.Connection, EquipmentConnection).System = 5 Then
                                    actualpipetable.mindiameter = conn.Connection.DiameterNum
                                End If
                            Next
                        End If
                    End If
                Else
                    ' For ordinary equipment, the pipe directly attached gets flag 0 and, if it
                    ' has no minimum yet, the System 5 connection size. Each pipe further up gets
                    ' flag + 1 when flag is already 0 or more, or 1 when it was negative. So a
                    ' pipe that starts at 0 and sits above three ordinary fixtures (not directly
                    ' attached to any) ends with flag 3. A pipe that a Fitting had set to -10
                    ' restarts at 1.
                    If runningcounter = 1 Then
                        'It was the last pipe into equipment
                        actualpipetable.flag = 0
                        If actualpipetable.mindiameter < 1 Then
                            For Each conn As ConnectionReplacer In actualequipmenttable.psr.Connections
                                If TypeOf conn.Connection Is EquipmentConnection AndAlso CType(conn.Connection, EquipmentConnection).System = 5 Then
                                    actualpipetable.mindiameter = conn.Connection.DiameterNum
                                End If
                            Next
                        End If

                    Else
                        If actualpipetable.flag > -1 Then
                            actualpipetable.flag = actualpipetable.flag + 1

                        Else
                            actualpipetable.flag = 1

                        End If

                    End If
                End If
                runningcounter = runningcounter + 1
            End While

        End While
        'Cleanup
        pipeenumerator = pipetables.Keys.GetEnumerator
        ' Spreads the isstrang mark over connected vertical pipes that also have flag > 1. It goes
        ' upward through parents and downward through pipes with exactly one child, starting from
        ' each pipe already marked.
        While pipeenumerator.MoveNext
            actualpipetable = pipetables(pipeenumerator.Current)

            If actualpipetable.isstrang AndAlso actualpipetable.flag > 1 Then


                If actualpipetable.preid > 0 Then
                    actualpipetable = pipetables(actualpipetable.preid)
                    ' The loop always ends. Each pass sets isstrang to True, so even when there is
                    ' no parent or single child to move to, the next check of Not isstrang fails.
                    While actualpipetable.horizontal = 0 AndAlso actualpipetable.flag > 1 AndAlso Not actualpipetable.isstrang
                        actualpipetable.isstrang = True
                        If actualpipetable.preid > 0 Then
                            actualpipetable = pipetables(actualpipetable.preid)
                        End If

                    End While
                End If
                actualpipetable = pipetables(pipeenumerator.Current)
                If actualpipetable.postpipeids.Count = 1 Then
                    actualpipetable = pipetables(actualpipetable.postpipeids(0))
                    While actualpipetable.horizontal = 0 _
                    AndAlso actualpipetable.flag > 1 _
                    AndAlso Not actualpipetable.isstrang
                        actualpipetable.isstrang = True
                        If actualpipetable.postpipeids.Count = 1 Then
                            actualpipetable = pipetables(actualpipetable.postpipeids(0))
                        End If

                    End While
                End If

            End If
        End While


        Dim bt As Integer = 0

        ' The project's BuildingType property selects k. It must be set before SoilCalc_BaseTable
        ' runs, because every flow is derived from k.
        bt = ProjectManager.Instance.Project.GetProperty("BuildingType")
        k = getkparam(bt)

        pipeenumerator = pipetables.Keys.GetEnumerator

        While pipeenumerator.MoveNext
            actualpipeid = pipeenumerator.Current
            SoilCalc_BaseTable(actualpipeid)
        End While

        ' Sizing runs only after every pipe has its flow.
        CalcRecursive(startid)

        ' Writes the collected error state back to the caller's ByRef arguments; before this
        ' point, the changes exist only in the fields.
        volthiba_nemleallas = volthiba_nl
        docnames_nemleallas = docnames_nl
        Return 0
    End Function


    ''' <summary>
    ''' Sizes pipes in post-order: children are sized first, so their diameters can raise the
    ''' parent's mindiameter. A pipe is handled only if flow &gt; 0 and flag &gt; -1. flag selects
    ''' the method: the vertical table, the simple table, the gradient table, or keeping or passing
    ''' through the existing size. The result is then snapped to the family catalogue and checked.
    ''' </summary>
    Private Sub CalcRecursive(ByVal pipecounter As Integer)

        Dim actpipe As Soilpipetable
        actpipe = pipetables(pipecounter)

        For Each id As Integer In actpipe.postpipeids
            CalcRecursive(id)
        Next
        If actpipe.flow > 0 AndAlso actpipe.flag > -1 Then 'when flag==-10, then it is a pipe before a crossing, which means that it should not be calculated

            Dim actualflag As Integer = 0
            ' The parent must be at least as wide as its widest child. For example, children of 75
            ' and 110 raise a mindiameter of 50 to 110.
            If CDbl(pipetables_equipmentunique(pipecounter)) > 0 Then
                For Each postpipeid As Integer In actpipe.postpipeids
                    Dim postpipetable As Soilpipetable = pipetables(postpipeid)
                    If postpipetable.diameter > actpipe.mindiameter Then
                        actpipe.mindiameter = postpipetable.diameter
                    End If
                Next
                Dim calculateddiameter As Double = 0


                ' flag > 1 on a vertical stack (isstrang, or a vertical pipe longer than 1000)
                ' uses the vertical table. If flow is below 0.5, it keeps mindiameter instead.
                ' actualflag 3 marks this case, so the hperd loops below never resize the pipe.
                If actpipe.flag > 1 Then
                    If actpipe.isstrang OrElse (actpipe.horizontal = 0 AndAlso actpipe.length > 1000) Then


                        If actpipe.flow < 0.5 Then
                            calculateddiameter = actpipe.mindiameter
                        Else
                            calculateddiameter = GetVerticalDiameter(actpipe.flow, actpipe.mindiameter, actpipe.family)
                        End If

                        actualflag = 3
                        GoTo letYourempathyflow
                    End If
                End If

                ' Other pipes with flag > 1 use the simple table below flow 2.5 (actualflag 1),
                ' and the gradient table at 2.5 or more (actualflag 2). For example, flow 3.0 at
                ' grad 10 gives 160 from GetDiameter.
                If actpipe.flag > 1 Then
                    If actpipe.flow < 2.5 Then
                        calculateddiameter = GetSimpleDiameter(actpipe.flow, actpipe.mindiameter, actpipe.family)
                        actualflag = 1
                    Else
                        calculateddiameter = GetDiameter(actpipe.flow, actpipe.grad, actpipe.mindiameter)
                        actualflag = 2
                    End If
                ElseIf actpipe.flag = 0 Then
                    ' A pipe directly attached to equipment (flag 0) takes its minimum size, or
                    ' keeps its current diameter if no minimum is set.
                    If actpipe.mindiameter > 0 Then
                        calculateddiameter = actpipe.mindiameter
                    Else
                        calculateddiameter = actpipe.diameter
                    End If
                Else
                    ' The remaining case is flag 1. A pipe with a single child takes mindiameter
                    ' when that is larger; otherwise it keeps its diameter.
                    If actpipe.postpipeids.Count = 1 AndAlso actpipe.mindiameter > actpipe.diameter Then
                        calculateddiameter = actpipe.mindiameter
                    Else
                        calculateddiameter = actpipe.diameter
                    End If

                End If
letYourempathyflow:
                ' Pipes marked fix keep their diameter. Otherwise an exact catalogue match is used
                ' as is.
                If Not actpipe.fix Then
                    If family_diameter(actpipe.family).Contains(calculateddiameter) Then
                        actpipe.diameter = calculateddiameter
                    Else
                        ' Nearest catalogue size. Because the test uses <=, a tie goes to the
                        ' later entry. If the result is below mindiameter, the size steps to the
                        ' next entry. For example, with catalogue {50, 75, 110} and calculated 90:
                        ' the distances are 40, 15 and 20, so 75 is chosen, and a mindiameter of
                        ' 80 bumps it to 110.
                        Dim min_db As Double = 1000
                        Dim min_i As Integer = 0

                        For i As Integer = 0 To family_diameter(actpipe.family).Count - 1
                            If Math.Abs(calculateddiameter - family_diameter(actpipe.family)(i)) <= min_db Then
                                min_db = Math.Abs(calculateddiameter - family_diameter(actpipe.family)(i))
                                min_i = i
                            End If
                        Next
                        actpipe.diameter = family_diameter(actpipe.family)(min_i)
                        If actpipe.diameter < actpipe.mindiameter AndAlso min_i < family_diameter(actpipe.family).Count - 1 Then
                            actpipe.diameter = family_diameter(actpipe.family)(min_i + 1)
                        End If
                    End If
                End If

                ' The size is accepted if it meets mindiameter and the calculated value lies
                ' within ±50% of it. For example, diameter 110 accepts calculated values from 55
                ' to 165; anything outside is reported on the pipe.
                If actpipe.diameter >= actpipe.mindiameter AndAlso _
                (actpipe.diameter - actpipe.diameter * 0.5 <= calculateddiameter AndAlso actpipe.diameter + actpipe.diameter * 0.5 >= calculateddiameter) Then
                Else
                    docr.showError(actpipe.psr, "Nem találok megfelelő méretezést! A megjelölt cső helyére valószínüleg más családból származó csövet kell tenni.")
                    volthiba_nl = 1
                    ' Wrapping the list and the name in ", " matches only whole names. For
                    ' example, for list "A, B" and name "B", ", A, B, " contains ", B, ", while
                    ' name "A" would not be found by a partial match inside "AB".
                    If Not (", " & docnames_nl & ", ").Contains(", " & actpipe.psr.Doc.Name & ", ") Then
                        If docnames_nl <> "" Then
                            docnames_nl = docnames_nl & ", "
                        End If
                        docnames_nl = docnames_nl & actpipe.psr.Doc.Name
                    End If
                End If
            End If
            ' Horizontal pipes are checked against the hperd band 0.3..0.8 that PipeDataCalc
            ' computes. This check runs whenever flow > 0 and flag > -1, even if the pipe was not
            ' resized above.
            If actpipe.horizontal = 1 Then


                PipeDataCalc(actpipe)
                If Not actpipe.fix AndAlso actpipe.flag > 1 Then
                    Dim index As Integer = family_diameter(actpipe.family).IndexOf(actpipe.diameter)
                    ' Shrinking is allowed only for gradient-table sizes (actualflag 2), and only
                    ' while the next smaller catalogue size still meets mindiameter. Each step
                    ' recomputes hperd.
                    While actpipe.hperd < 0.3 AndAlso index > 0 AndAlso family_diameter(actpipe.family)(index - 1) >= actpipe.mindiameter
                        If actualflag <> 2 Then
                            Exit While
                        End If
                        actpipe.diameter = family_diameter(actpipe.family)(index - 1)
                        PipeDataCalc(actpipe)
                        index = index - 1
                    End While
                    ' Growing applies to actualflag 1 and 2, one catalogue step at a time, until
                    ' hperd is 0.8 or less or the largest size is reached.
                    While actpipe.hperd > 0.8 AndAlso index < family_diameter(actpipe.family).Count - 1 AndAlso actualflag > 0 AndAlso actualflag < 3
                        actpipe.diameter = family_diameter(actpipe.family)(index + 1)
                        PipeDataCalc(actpipe)
                        index = index + 1
                    End While
                End If
                ' If the band is still missed after resizing, the pipe is reported the same way as
                ' a failed size match: hperd above 0.8 for table sizes, or below 0.3 for gradient
                ' sizes.
                If (actpipe.hperd > 0.8 AndAlso actualflag < 3 AndAlso actualflag > 0) OrElse (actpipe.hperd < 0.3 AndAlso actualflag = 2) Then
                    docr.showError(actpipe.psr, "Nem találok megfelelő méretezést!")
                    volthiba_nl = 1
                    If Not (", " & docnames_nl & ", ").Contains(", " & actpipe.psr.Doc.Name & ", ") Then
                        If docnames_nl <> "" Then
                            docnames_nl = docnames_nl & ", "
                        End If
                        docnames_nl = docnames_nl & actpipe.psr.Doc.Name
                    End If
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Computes hperd and v_flow for a horizontal pipe from its current diameter, grad and flow. It
    ''' does this with two friction-formula capacities based on the inner diameter and a fixed
    ''' roughness of 0.0001, then reads the filling table in Calc.
    ''' </summary>
    Private Sub PipeDataCalc(ByVal pipetemp As Soilpipetable)

        ' The catalogue's inner diameter is divided by 1000 before the formulas use it. This
        ' throws if the current diameter is not a key for the family.
        Dim innerdiameter As Double = family_diameter_innerdiameter_else(pipetemp.family)(pipetemp.diameter)(0) / 1000
        Dim multi As Double

        Const roughness As Double = 0.0001

        Dim qmax As Double = -2 * Math.Log10((3.2881E-06 / (innerdiameter * Math.Sqrt(19.62 * pipetemp.grad * 0.001 * innerdiameter)) + roughness / (3.71 * innerdiameter))) _
                * Math.Sqrt(19.62 * pipetemp.grad * 0.001 * innerdiameter)
        multi = -6.95 * Math.Log10(7.4E-07 / (innerdiameter * Math.Sqrt(innerdiameter * pipetemp.grad * 0.001)) + roughness / (3.71 * innerdiameter)) * innerdiameter * innerdiameter * Math.Sqrt(innerdiameter * pipetemp.grad * 0.001)

        ' Calc in mode 1 returns the table's first column as hperd, for the flow divided by multi
        ' * 1000. Through its ByRef argument, it sets v_flow to the second column, which is then
        ' scaled by qmax.
        pipetemp.hperd = Calc(pipetemp.flow / (multi * 1000), 1, pipetemp.v_flow)
        pipetemp.v_flow = pipetemp.v_flow * qmax

    End Sub
    ''' <summary>
    ''' Picks a diameter from a threshold table. Sizes 32 to 63 are always listed; 70 to 110 are
    ''' added only if the family offers them. The result may be outside the catalogue; CalcRecursive
    ''' snaps it afterwards.
    ''' </summary>
    Private Function GetSimpleDiameter(ByVal qmax As Double, ByVal mindiam As Double, ByVal f As Integer) As Double
        Dim diameters As List(Of Double)
        Dim qmaxindex, diameterindex As Integer
        'Original diagram
        Dim qmaxs As New List(Of Double)
        Dim diams As New List(Of Double)
        qmaxs.Add(0.4)
        diams.Add(32)
        qmaxs.Add(0.5)
        diams.Add(40)
        qmaxs.Add(0.8)
        diams.Add(50)

        qmaxs.Add(1.0)
        diams.Add(63)
        If family_diameter(f).Contains(70) Then
            qmaxs.Add(1.5)
            diams.Add(70)

        End If
        If family_diameter(f).Contains(75) Then
            qmaxs.Add(1.5)
            diams.Add(75.0)

        End If
        If family_diameter(f).Contains(80) Then

            qmaxs.Add(2.0)
            diams.Add(80)

        End If
        If family_diameter(f).Contains(90) Then

            qmaxs.Add(2.25)
            diams.Add(90)

        End If
        If family_diameter(f).Contains(100) Then

            qmaxs.Add(2.5)
            diams.Add(100)

        End If
        If family_diameter(f).Contains(110) Then

            qmaxs.Add(2.5)
            diams.Add(110)

        End If

        diameters = diams
        diameterindex = 0
        qmaxindex = 0

        'Cut the list if necessary
        If mindiam > diameters.Max Then
            ' A minimum above every table size is returned unchanged.
            Return mindiam
        End If

        ' The search starts at the first size not below mindiam. From there, it picks the first
        ' entry whose threshold exceeds the flow, or the last entry if none does. For example, in
        ' a family with 75 and 110, flow 1.2 gives 75; with mindiam 80 it gives 110.
        For i As Integer = 0 To diameters.Count - 1
            If diameters(i) >= mindiam Then
                diameterindex = i
                Exit For
            End If

        Next

        For i As Integer = diameterindex To qmaxs.Count - 1

            qmaxindex = i
            If qmax < qmaxs(i) Then
                Exit For
            End If
        Next

        Return diams(qmaxindex)

    End Function
    ''' <summary>
    ''' Same method as GetSimpleDiameter, with the thresholds for vertical stacks. For example, in a
    ''' family with 75, 110, 125 and 160, flow 7 passes 1.5, 2.7 and 6.0 and stops at 10, giving
    ''' 125.
    ''' </summary>
    Private Function GetVerticalDiameter(ByVal qmax As Double, ByVal mindiam As Double, ByVal f As Integer) As Double
        Dim diameters As List(Of Double)
        Dim qmaxindex, diameterindex As Integer
        Dim qmaxs As New List(Of Double)
        Dim diams As New List(Of Double)
        qmaxs.Add(1.5)
        diams.Add(63)
        If family_diameter(f).Contains(70) Then
            qmaxs.Add(2.7)
            diams.Add(70)
        End If
        If family_diameter(f).Contains(75) Then
            qmaxs.Add(2.7)
            diams.Add(75)

        End If
        If family_diameter(f).Contains(90) Then
            qmaxs.Add(5.0)
            diams.Add(90)

        End If
        If family_diameter(f).Contains(100) Then
            qmaxs.Add(6.0)
            diams.Add(100)

        End If
        If family_diameter(f).Contains(110) Then

            qmaxs.Add(6.0)
            diams.Add(110)

        End If
        If family_diameter(f).Contains(125) Then

            qmaxs.Add(10.0)
            diams.Add(125)

        End If
        If family_diameter(f).Contains(150) Then

            qmaxs.Add(16.0)
            diams.Add(150)

        End If
        If family_diameter(f).Contains(160) Then

            qmaxs.Add(16.0)
            diams.Add(160)

        End If
        If family_diameter(f).Contains(200) Then

            ' The threshold of 16000 for 200 makes that size catch nearly every larger flow when
            ' the family has it.
            qmaxs.Add(16000)
            diams.Add(200)

        End If

        diameters = diams

        diameterindex = 0
        qmaxindex = 0

        'Cut the list if necessary
        If mindiam > diameters.Max Then
            Return mindiam
        End If

        For i As Integer = 0 To diameters.Count - 1
            If diameters(i) >= mindiam Then
                diameterindex = i
                Exit For
            End If

        Next

        For i As Integer = diameterindex To qmaxs.Count - 1

            qmaxindex = i
            If qmax < qmaxs(i) Then
                Exit For
            End If
        Next

        Return diams(qmaxindex)

    End Function
    ''' <summary>
    ''' Chooses among sizes 110 to 300 by the capacity row for the nearest tabulated gradient. The
    ''' search starts at the first size not below mindiam and takes the first size whose capacity
    ''' exceeds the flow, or 300 if none does.
    ''' </summary>
    Private Function GetDiameter(ByVal qmax As Double, ByVal grad As Integer, ByVal mindiam As Double) As Double
        Dim diameters() As Double = {110, 125, 160, 200, 225, 250, 300}
        Dim gradscolls As New Dictionary(Of Integer, List(Of Double))

        gradscolls.Add(5, New List(Of Double))
        gradscolls(5).AddRange({1.8, 2.8, 5.4, 10, 15.9, 18.9, 34.1})
        gradscolls.Add(10, New List(Of Double))
        gradscolls(10).AddRange({2.5, 4.1, 7.7, 14.2, 22.5, 26.9, 48.3})
        gradscolls.Add(15, New List(Of Double))
        gradscolls(15).AddRange({3.1, 5, 9.4, 17.4, 27.6, 32.9, 59.2})
        gradscolls.Add(20, New List(Of Double))
        gradscolls(20).AddRange({3.5, 5.7, 10.9, 20.1, 31.9, 38.1, 68.4})
        gradscolls.Add(25, New List(Of Double))
        gradscolls(25).AddRange({4, 6.4, 12.2, 22.5, 35.7, 42.6, 76.6})
        gradscolls.Add(30, New List(Of Double))
        gradscolls(30).AddRange({4.4, 7.1, 13.3, 24.7, 38.9, 46.7, 83.9})
        gradscolls.Add(35, New List(Of Double))
        gradscolls(35).AddRange({4.7, 7.6, 14.4, 26.6, 42.3, 50.4, 90.7})
        gradscolls.Add(40, New List(Of Double))
        gradscolls(40).AddRange({5, 8.2, 15.4, 28.5, 45.2, 53.9, 96.9})
        gradscolls.Add(45, New List(Of Double))
        gradscolls(45).AddRange({5.3, 8.7, 16.3, 30.2, 48, 57.2, 102.8})
        gradscolls.Add(50, New List(Of Double))
        gradscolls(50).AddRange({5.6, 9.1, 17.2, 31.9, 50.6, 60.3, 108.4})
        Dim qmaxindex, diameterindex As Integer
        Dim g As Integer
        If gradscolls.Keys.Contains(grad) Then
            g = grad
        Else
            Dim min_g As Double = 1000
            Dim min_i As Integer = 0

            ' Nearest gradient key; strict < keeps the earlier key on a tie. Since grad is an
            ' integer and the keys are multiples of 5, ties do not occur. For example, grad 12 is
            ' 2 from 10 and 3 from 15, so the row for 10 is used.
            For i As Integer = 0 To gradscolls.Keys.Count - 1
                If Math.Abs(grad - gradscolls.Keys(i)) < min_g Then
                    min_g = Math.Abs(grad - gradscolls.Keys(i))
                    min_i = i
                End If
            Next
            g = gradscolls.Keys(min_i)
        End If

        diameterindex = 0

        If mindiam > diameters.Max Then
            Return mindiam
        End If

        For i As Integer = 0 To diameters.Count - 1
            If diameters(i) >= mindiam Then
                diameterindex = i
                Exit For
            End If
        Next

        qmaxindex = 0
        ' For example, flow 6 at grad 20 with no minimum: 3.5 and 5.7 are too small, 10.9 exceeds
        ' 6, so the result is 160.
        For i As Integer = diameterindex To gradscolls(g).Count - 1

            qmaxindex = i
            If qmax < gradscolls(g)(i) Then
                Exit For
            End If
        Next
        Return diameters(qmaxindex)
    End Function
    ''' <summary>
    ''' Builds the output row for one pipe, filing the id as horizontal or vertical. It sets flow =
    ''' k * sqrt(summed unique values); for example, k 0.5 and a sum of 16 give flow 2.0.
    ''' </summary>
    Private Sub SoilCalc_BaseTable(ByVal pipecounter As Integer)
        Dim actpipe As New Soilpipetable
        actpipe = pipetables(pipecounter)
        Dim soa As New SoilOutputTable
        If actpipe.horizontal = 1 Then
            soa.pipeid = pipecounter
            soa.vertical_pipeid = 0
        Else
            soa.pipeid = 0
            soa.vertical_pipeid = pipecounter
        End If

        soa.uniquevalues = pipetables_equipmentunique(pipecounter)

        soa.v = k * soa.uniquevalues ^ 0.5

        actpipe.flow = soa.v

        ' Add throws if this pipe id already has a row, so each pipe must pass through here only
        ' once per instance.
        outputtables1.Add(pipecounter, soa)
    End Sub
    ''' <summary>
    ''' Reads a pair from a 30-row table indexed by grad - 1, so grad must be 1..30. The band of dia
    ''' picks one of six pairs. dia is overwritten with the pair's first value and the second is
    ''' returned. For example, grad 3 and dia 150 give band 2, set dia to 12.35 and return 0.7.
    ''' </summary>
    Private Function Velocity(ByVal grad As Integer, ByRef dia As Double) As Double

        Dim e As Integer
        Dim velocity_table()() As Double
        Dim grad1() As Double = {2.4, 0.31, 4.38, 0.36, 7.13, 0.4, 15.34, 0.49, 27.71, 0.56, 44.82, 0.63}
        Dim grad2() As Double = {3.4, 0.43, 6.19, 0.5, 10.09, 0.57, 21.7, 0.69, 39.18, 0.8, 63.38, 0.9}
        Dim grad3() As Double = {4.16, 0.53, 7.59, 0.62, 12.35, 0.7, 26.57, 0.85, 47.99, 0.98, 77.63, 1.1}
        Dim grad4() As Double = {4.81, 0.61, 8.76, 0.71, 14.27, 0.81, 30.68, 0.98, 55.41, 1.13, 89.64, 1.27}
        Dim grad5() As Double = {5.38, 0.68, 9.79, 0.8, 15.95, 0.9, 34.31, 1.09, 61.95, 1.26, 100.22, 1.42}
        Dim grad6() As Double = {5.89, 0.75, 10.73, 0.87, 17.47, 0.99, 37.58, 1.2, 67.86, 1.38, 109.78, 1.55}
        Dim grad7() As Double = {6.36, 0.81, 11.59, 0.94, 18.84, 1.07, 40.59, 1.29, 73.3, 1.49, 118.58, 1.68}
        Dim grad8() As Double = {6.8, 0.87, 12.39, 1.01, 20.17, 1.14, 43.39, 1.38, 78.36, 1.6, 126.77, 1.799}
        Dim grad9() As Double = {7.21, 0.92, 13.14, 1.07, 21.4, 1.21, 46.03, 1.47, 83.12, 1.69, 134.46, 1.9}
        Dim grad10() As Double = {7.6, 0.97, 13.85, 1.13, 22.56, 1.28, 48.52, 1.55, 87.61, 1.79, 141.73, 2.01}
        Dim grad11() As Double = {7.97, 1.02, 14.52, 1.18, 23.66, 1.34, 50.88, 1.62, 91.89, 1.87, 148.65, 2.1}
        Dim grad12() As Double = {8.33, 1.06, 15.17, 1.24, 24.71, 1.4, 53.15, 1.69, 95.97, 1.96, 155.26, 2.2}
        Dim grad13() As Double = {8.67, 1.1, 15.79, 1.29, 25.72, 1.46, 55.32, 1.76, 99.89, 2.04, 161.6, 2.29}
        Dim grad14() As Double = {9.0, 1.15, 16.39, 1.34, 26.69, 1.51, 57.4, 1.83, 103.66, 2.11, 167.7, 2.37}
        Dim grad15() As Double = {9.31, 1.19, 16.96, 1.38, 27.62, 1.56, 59.42, 1.89, 107.3, 2.19, 173.58, 2.46}
        Dim grad16() As Double = {9.62, 1.23, 17.52, 1.43, 28.53, 1.62, 61.37, 1.95, 110.82, 2.226, 179.28, 2.54}
        Dim grad17() As Double = {9.91, 1.26, 18.06, 1.47, 29.41, 1.67, 63.37, 2.01, 114.23, 2.33, 184.79, 2.62}
        Dim grad18() As Double = {10.2, 1.3, 18.58, 1.51, 30.26, 1.71, 65.09, 2.07, 117.54, 2.4, 190.15, 2.69}
        Dim grad19() As Double = {10.48, 1.34, 19.09, 1.56, 31.09, 1.76, 66.09, 2.13, 120.76, 2.46, 195.36, 2.77}
        Dim grad20() As Double = {10.75, 1.37, 19.59, 1.6, 31.9, 1.81, 68.61, 2.19, 123.9, 2.53, 200.44, 2.84}
        Dim grad21() As Double = {11.02, 1.4, 20.07, 1.64, 32.69, 1.85, 70.31, 2.24, 126.96, 2.59, 205.39, 2.91}
        Dim grad22() As Double = {11.28, 1.44, 20.54, 1.67, 33.46, 1.89, 71.96, 2.29, 129.95, 2.65, 210.22, 2.98}
        Dim grad23() As Double = {11.53, 1.47, 21.0, 1.71, 34.21, 1.94, 73.58, 2.34, 132.87, 2.71, 214.94, 3.04}
        Dim grad24() As Double = {11.78, 1.5, 21.45, 1.75, 34.94, 1.98, 75.16, 2.39, 135.73, 2.77, 219.57, 3.11}
        Dim grad25() As Double = {12.02, 1.53, 21.9, 1.79, 35.66, 2.02, 76.71, 2.44, 138.53, 2.82, 224.1, 3.17}
        Dim grad26() As Double = {12.26, 1.56, 22.33, 1.82, 36.37, 2.06, 78.23, 2.49, 141.27, 2.88, 228.53, 3.23}
        Dim grad27() As Double = {12.49, 1.59, 22.76, 1.86, 37.06, 2.1, 79.72, 2.54, 143.96, 2.93, 232.89, 3.3}
        Dim grad28() As Double = {12.72, 1.62, 23.17, 1.89, 37.74, 2.14, 81.18, 2.59, 146.6, 2.99, 237.16, 3.36}
        Dim grad29() As Double = {12.95, 1.65, 23.58, 1.92, 38.41, 2.17, 82.62, 2.63, 149.2, 3.04, 241.36, 3.42}
        Dim grad30() As Double = {13.17, 1.68, 23.99, 1.96, 39.07, 2.21, 84.03, 2.68, 151.75, 3.09, 245.48, 3.47}
        Dim tmp(29)() As Double

        tmp(0) = grad1
        tmp(1) = grad2
        tmp(2) = grad3
        tmp(3) = grad4
        tmp(4) = grad5
        tmp(5) = grad6
        tmp(6) = grad7
        tmp(7) = grad8
        tmp(8) = grad9
        tmp(9) = grad10
        tmp(10) = grad11
        tmp(11) = grad12
        tmp(12) = grad13
        tmp(13) = grad14
        tmp(14) = grad15
        tmp(15) = grad16
        tmp(16) = grad17
        tmp(17) = grad18
        tmp(18) = grad19
        tmp(19) = grad20
        tmp(20) = grad21
        tmp(21) = grad22
        tmp(22) = grad23
        tmp(23) = grad24
        tmp(24) = grad25
        tmp(25) = grad26
        tmp(26) = grad27
        tmp(27) = grad28
        tmp(28) = grad29
        tmp(29) = grad30

        velocity_table = tmp

        If dia < 100 Then
            e = 0
        ElseIf dia < 130 Then
            e = 1
        ElseIf dia < 170 Then
            e = 2
        ElseIf dia < 220 Then
            e = 3
        ElseIf dia < 270 Then
            e = 4
        Else
            e = 5

        End If
        dia = velocity_table(grad - 1)(e * 2)
        Return velocity_table(grad - 1)(e * 2 + 1)

    End Function
    ''' <summary>
    ''' Tries every integer gradient from 1 to 100 and returns the one whose GetQt value is closest
    ''' to qt. Strict &lt; keeps the smaller gradient on a tie, and the result stays 0 if every
    ''' difference reaches 10000.
    ''' </summary>
    Private Function GetGrad(ByVal qt As Double, ByVal diameter As Double) As Integer
        Dim gradmin As Integer
        Dim mindiff As Double = 10000
        Dim tempqt As Double
        For i As Integer = 1 To 100
            tempqt = GetQt(i, diameter)

            If Math.Abs(tempqt - qt) < mindiff Then
                mindiff = Math.Abs(tempqt - qt)
                gradmin = i

            End If
        Next

        Return gradmin

    End Function
    ''' <summary>
    ''' For each pair of consecutive keys as enumerated, it evaluates Y * (grad / X) ^ -1.301 at
    ''' both points. If qt_c lies strictly between the lower and higher values, it interpolates the
    ''' key linearly. With no bracketing pair, it returns 0.1.
    ''' </summary>
    Private Function GetVt(ByVal grad As Double, ByVal diameter As Double, ByVal qt_c As Double) As Double

        Dim n As Double = -1.301
        Dim qtlower, qthigher As Double
        Dim tomerok As New Dictionary(Of Double, PointF)

        tomerok.Add(0.1, New PointF(0.3, 1))
        tomerok.Add(0.25, New PointF(4, 1))
        tomerok.Add(0.5, New PointF(33, 1))
        tomerok.Add(0.75, New PointF(100, 1))
        tomerok.Add(1.0, New PointF(100, 2.65))
        tomerok.Add(1.25, New PointF(17, 50))
        tomerok.Add(1.5, New PointF(30, 43))
        tomerok.Add(1.75, New PointF(30, 85))
        tomerok.Add(2.0, New PointF(40, 80))
        tomerok.Add(2.5, New PointF(80, 100))

        Dim prevkey As Double = -1
        For Each actkey As Double In tomerok.Keys
            If prevkey > 0 Then
                qtlower = tomerok(prevkey).Y * (grad / tomerok(prevkey).X) ^ n
                qthigher = tomerok(actkey).Y * (grad / tomerok(actkey).X) ^ n

                If qtlower < qt_c And qthigher > qt_c Then


                    ' Linear interpolation between the two keys. For example, if qt_c lies a
                    ' quarter of the way from qtlower to qthigher between keys 1.0 and 1.25, the
                    ' result is 1.0625.
                    Dim vt As Double = (qt_c - qtlower) / (qthigher - qtlower) * (actkey - prevkey) + prevkey
                    Return vt
                End If
            End If
            prevkey = actkey


        Next
        Return 0.1

    End Function


    ''' <summary>
    ''' Takes the table diameter nearest to diameter, starting from 50, and returns Y * (grad / X) ^
    ''' 0.4625 for its point. Strict &lt; keeps the first key on a tie, so 105 maps to 100, not 110.
    ''' For example, diameter 110 at grad 1 gives (1 / 0.3) ^ 0.4625, about 1.75.
    ''' </summary>
    Private Function GetQt(ByVal grad As Double, ByVal diameter As Double) As Double
        Dim qtmax As PointF
        Dim qtmin As Double
        Dim kappa_array As New Dictionary(Of Double, PointF)
        Dim n As Double

        n = 0.4625

        kappa_array.Add(32, New PointF(100, 1.4))
        kappa_array.Add(40, New PointF(100, 1.6))
        kappa_array.Add(50, New PointF(100, 1.7))
        kappa_array.Add(65, New PointF(100, 3))
        kappa_array.Add(75, New PointF(3, 1))
        kappa_array.Add(90, New PointF(1, 1))
        kappa_array.Add(100, New PointF(0.65, 1))
        kappa_array.Add(110, New PointF(0.3, 1))
        kappa_array.Add(125, New PointF(0.2, 1))
        kappa_array.Add(160, New PointF(100, 50))
        kappa_array.Add(200, New PointF(3, 16))
        kappa_array.Add(250, New PointF(0.1, 5))
        kappa_array.Add(315, New PointF(0.1, 10))
        kappa_array.Add(400, New PointF(0.1, 20))
        kappa_array.Add(500, New PointF(0.1, 33))

        Dim mindiff As Double = Math.Abs(50 - diameter)
        Dim mindiffdiameter As Double = 50

        For Each actkey As Double In kappa_array.Keys
            If Math.Abs(actkey - diameter) < mindiff Then
                mindiff = Math.Abs(actkey - diameter)
                mindiffdiameter = actkey
            End If
        Next
        qtmax = kappa_array(mindiffdiameter)
        qtmin = qtmax.Y * (grad / qtmax.X) ^ n

        Return qtmin

    End Function

    ''' <summary>
    ''' Looks up input in the third column of the filling table. v always receives the second column
    ''' of the chosen row, and the function returns the second column in mode 0 or the first column
    ''' otherwise. Any input of 1.08 or more returns 0.925 with v = 1.125 without searching.
    ''' </summary>
    Private Function Calc(ByVal input As Double, ByVal mode As Integer, ByRef v As Double) As Double
        If input >= 1.08 Then
            v = 1.125
            Return 0.925
        End If

        Dim waterarray()() As Double
        Dim c As Integer

        Dim x0() As Double = {0, 0, 0}
        Dim x1() As Double = {0.025, 0.15, 0.0001}
        Dim x2() As Double = {0.05, 0.225, 0.001}
        Dim x3() As Double = {0.075, 0.3, 0.01}
        Dim x4() As Double = {0.1, 0.36, 0.02}
        Dim x5() As Double = {0.125, 0.425, 0.035}
        Dim x6() As Double = {0.15, 0.475, 0.05}
        Dim x7() As Double = {0.175, 0.525, 0.07}
        Dim x8() As Double = {0.2, 0.575, 0.08}
        Dim x9() As Double = {0.225, 0.625, 0.115}
        Dim x10() As Double = {0.275, 0.7125, 0.16}
        Dim x11() As Double = {0.3, 0.7375, 0.1875}
        Dim x12() As Double = {0.325, 0.775, 0.225}
        Dim x13() As Double = {0.4, 0.875, 0.325}
        Dim x14() As Double = {0.425, 0.92, 0.37}
        Dim x15() As Double = {0.45, 0.9375, 0.4}
        Dim x16() As Double = {0.475, 0.96, 0.45}
        Dim x17() As Double = {0.5, 1, 0.5}
        Dim x18() As Double = {0.525, 1.02, 0.54}
        Dim x19() As Double = {0.55, 1.04, 0.585}
        Dim x20() As Double = {0.575, 1.06, 0.625}
        Dim x21() As Double = {0.6, 1.075, 0.675}
        Dim x22() As Double = {0.625, 1.09, 0.7125}
        Dim x23() As Double = {0.65, 1.1125, 0.76}
        Dim x24() As Double = {0.675, 1.125, 0.7875}
        Dim x25() As Double = {0.7, 1.14, 0.85}
        Dim x26() As Double = {0.725, 1.15, 0.875}
        Dim x27() As Double = {0.75, 1.16, 0.925}
        Dim x28() As Double = {0.775, 1.17, 0.97}
        Dim x29() As Double = {0.8, 1.175, 1}
        Dim x30() As Double = {0.825, 1.175, 1.025}
        Dim x31() As Double = {0.85, 1.175, 1.05}
        Dim x32() As Double = {0.875, 1.17, 1.07}
        Dim x33() As Double = {0.9, 1.15, 1.075}
        Dim x34() As Double = {0.925, 1.125, 1.08}
        Dim x35() As Double = {0.95, 1.1, 1.075}
        Dim x36() As Double = {0.975, 1.08, 1.05}
        Dim x37() As Double = {1.0, 1.025, 1.025}

        Dim tmp(37)() As Double
        tmp(0) = x0
        tmp(1) = x1
        tmp(2) = x2
        tmp(3) = x3
        tmp(4) = x4
        tmp(5) = x5
        tmp(6) = x6
        tmp(7) = x7
        tmp(8) = x8
        tmp(9) = x9
        tmp(10) = x10
        tmp(11) = x11
        tmp(12) = x12
        tmp(13) = x13
        tmp(14) = x14
        tmp(15) = x15
        tmp(16) = x16
        tmp(17) = x17
        tmp(18) = x18
        tmp(19) = x19
        tmp(20) = x20
        tmp(21) = x21
        tmp(22) = x22
        tmp(23) = x23
        tmp(24) = x24
        tmp(25) = x25
        tmp(26) = x26
        tmp(27) = x27
        tmp(28) = x28
        tmp(29) = x29
        tmp(30) = x30
        tmp(31) = x31
        tmp(32) = x32
        tmp(33) = x33
        tmp(34) = x34
        tmp(35) = x35
        tmp(36) = x36
        tmp(37) = x37
        waterarray = tmp
        c = 1
        'For irterations if the first value is not lower than the input ( q/Q )
        Dim lowerindex As Double
        Dim out1 As Integer = 0
        Dim min_c As Integer = 0

        ' Finds the first row from 1 on whose third column exceeds input, then keeps that row or
        ' the one before, whichever is closer. For example, input 0.3 first falls below 0.325 in
        ' row 13. It is 0.025 from that row and 0.075 from 0.225, so row 13 is used, returning 0.4
        ' with v 0.875. If no row matches, min_c stays 0 and the zero row is used.
        While c < waterarray.Length - 1 And out1 = 0
            If input < waterarray(c)(2) Then
                out1 = 1
                lowerindex = waterarray(c)(2) - input
                ' If the actual index is closer to the input than to the previous, then it is a good index
                If lowerindex < input - waterarray(c - 1)(2) Then
                    min_c = c
                Else
                    min_c = c - 1
                End If

            End If
            c = c + 1
        End While

        v = waterarray(min_c)(1)
        If mode = 0 Then
            Return waterarray(min_c)(1)
        Else
            Return waterarray(min_c)(0)
        End If
    End Function

    ''' <summary>
    ''' Appends the typeid and diameter0 of every record matching family f and connectivity0 c0 to
    ''' the caller's lists. The lists are added to, not cleared, and stay aligned by index. It
    ''' throws if the named table is missing.
    ''' </summary>
    Public Sub GetFit1FittingsDiametersConns(ByVal tablename As String, ByVal f As Integer, ByRef typeids As ArrayList, ByRef diameters As ArrayList, ByVal c0 As Integer)

        Dim t As Database.Table
        t = Database.DatabaseManager.Instance(tablename)
        If Not t Is Nothing Then
            Dim idx As Database.Table.Index
            idx = t.GetIndex("family_connectivity0", "family", "connectivity0")

            idx.SetFilter(f, c0)
            If idx.FilterDataSet.RecordCount > 0 Then
                Dim typeid As String
                Dim diameter0 As String

                idx.FilterDataSet.First()
                While (Not idx.FilterDataSet.Eof)

                    diameter0 = idx.FilterDataSet.Fields("diameter0").Value

                    typeid = idx.FilterDataSet.Fields("typeid").Value
                    typeids.Add(typeid)
                    Dim diameter As String = idx.FilterDataSet.Fields("diameter0").Value
                    diameters.Add(diameter)

                    idx.FilterDataSet.Next()
                End While
            End If
        Else
            Throw New Exception("PipeGraph tábla nem található")
        End If
    End Sub
    ''' <summary>
    ''' Builds the index name, its field list and the filter values in step, so each field lines up
    ''' with its value. For example, a = 90 with {1: "110"} gives
    ''' "family_angle_connectivity0_connectivity1_diameter1" with values f, 90, c0, c1, "110". An
    ''' angle of 990 or more leaves angle out of the filter.
    ''' </summary>
    Public Sub GetFit2FittingsDiametersConns(ByVal tablename As String, ByVal f As Integer, ByVal a As Double, _
                               ByRef typeids As ArrayList, ByRef diameters0 As ArrayList, ByRef diameters1 As ArrayList, ByVal c0 As Integer, ByVal c1 As Integer, Optional ByVal newdiameterrequiredlist As Dictionary(Of Integer, String) = Nothing)

        Dim t As Database.Table
        t = Database.DatabaseManager.Instance(tablename)
        If Not t Is Nothing Then
            Dim idx As Database.Table.Index
            Dim idxname As String = "family"
            Dim idxfields() As String = {"family"}
            Dim values() As Object = {f}

            If a < 990 Then
                idxname += "_angle"
                Array.Resize(idxfields, idxfields.Length + 1)
                idxfields.SetValue("angle", idxfields.Length - 1)
                Array.Resize(values, values.Length + 1)
                values.SetValue(a, values.Length - 1)
            End If
            idxname += "_connectivity0_connectivity1"
            Array.Resize(idxfields, idxfields.Length + 1)
            idxfields.SetValue("connectivity0", idxfields.Length - 1)
            Array.Resize(idxfields, idxfields.Length + 1)
            idxfields.SetValue("connectivity1", idxfields.Length - 1)
            Array.Resize(values, values.Length + 1)
            values.SetValue(c0, values.Length - 1)
            Array.Resize(values, values.Length + 1)
            values.SetValue(c1, values.Length - 1)
            ' Each required-diameter entry adds a "diameterN" field with its string value, in the
            ' dictionary's key order.
            If newdiameterrequiredlist IsNot Nothing AndAlso newdiameterrequiredlist.Count > 0 Then
                For Each actid As Integer In newdiameterrequiredlist.Keys

                    Dim diameterstr As String = "diameter" & actid
                    idxname += "_" & diameterstr
                    Array.Resize(idxfields, idxfields.Length + 1)
                    idxfields.SetValue(diameterstr, idxfields.Length - 1)
                    Array.Resize(values, values.Length + 1)
                    values.SetValue(newdiameterrequiredlist(actid), values.Length - 1)
                Next
            End If




            idx = t.GetIndex(idxname, idxfields)



            idx.SetFilter(values)


            If idx.FilterDataSet.RecordCount > 0 Then
                Dim typeid As String
                Dim diameter0 As String
                Dim diameter1 As String
                idx.FilterDataSet.First()
                While (Not idx.FilterDataSet.Eof)
                    typeid = idx.FilterDataSet.Fields("typeid").Value
                    typeids.Add(typeid)
                    diameter0 = idx.FilterDataSet.Fields("diameter0").Value
                    diameters0.Add(diameter0)
                    diameter1 = idx.FilterDataSet.Fields("diameter1").Value
                    ' A record without diameter1 repeats diameter0, so all three lists stay the
                    ' same length.
                    If diameter1 IsNot Nothing Then
                        diameters1.Add(diameter1)
                    Else
                        diameters1.Add(diameter0)
                    End If

                    idx.FilterDataSet.Next()
                End While
            End If
        Else
            Throw New Exception("PipeGraph tábla nem található")
        End If
    End Sub

    ''' <summary>
    ''' Filters by family, angle and connectivity0 through the index, then checks connectivity1 for
    ''' each record in code. A record with no connectivity1 is accepted only when c0 equals c1;
    ''' otherwise its connectivity1 must equal c1.
    ''' </summary>
    Public Sub GetFit2FittingsDiametersConnsNEMDBSZINTENACONN(ByVal reqd As ArrayList, ByVal tablename As String, ByVal f As Integer, ByVal a As Double, ByRef typeids As ArrayList, ByRef diameters0 As ArrayList, ByRef diameters1 As ArrayList, ByVal c0 As Integer, ByVal c1 As Integer)

        Dim t As Database.Table
        t = Database.DatabaseManager.Instance(tablename)
        If Not t Is Nothing Then
            Dim idx As Database.Table.Index
            idx = t.GetIndex("family_angle_connectivity0", "family", "angle", "connectivity0")

            idx.SetFilter(f, a, c0)
            If idx.FilterDataSet.RecordCount > 0 Then
                Dim typeid As String
                Dim diameter0 As String
                Dim diameter1 As String
                idx.FilterDataSet.First()
                While (Not idx.FilterDataSet.Eof)
                    If (idx.FilterDataSet.Fields("connectivity1").Value Is Nothing And c0 = c1) Or (Not idx.FilterDataSet.Fields("connectivity1").Value Is Nothing And c1 = CInt(idx.FilterDataSet.Fields("connectivity1").Value)) Then
                        typeid = idx.FilterDataSet.Fields("typeid").Value
                        typeids.Add(typeid)

                        diameter0 = idx.FilterDataSet.Fields("diameter0").Value
                        diameters0.Add(diameter0)
                        diameter1 = idx.FilterDataSet.Fields("diameter1").Value
                        If diameter1 IsNot Nothing Then
                            diameters1.Add(diameter1)
                        Else
                            diameters1.Add(diameter0)
                        End If
                    End If
                    idx.FilterDataSet.Next()
                End While
            End If
        Else
            Throw New Exception("PipeGraph tábla nem található")
        End If
    End Sub
    ''' <summary>
    ''' Queries three-way fittings by family, angle(s) and three connectivities, plus one required
    ''' diameter. newdiameterrequiredlist must hold exactly one entry: otherwise diameterstr stays
    ''' empty and diameterstr.Substring(1) throws. The key -1 is filed as diameter0.
    ''' </summary>
    Public Sub GetFit3FittingsDiametersConns(ByVal tablename As String, ByVal f As Integer, ByVal a As Double, ByVal a1 As Double, ByRef typeids As ArrayList, ByRef diameters0 As ArrayList, ByRef diameters1 As ArrayList, ByRef diameters2 As ArrayList, ByVal c0 As Integer, ByVal c1 As Integer, ByVal c2 As Integer, ByVal newdiameterrequiredlist As Dictionary(Of Integer, String))

        Dim t As Database.Table
        t = Database.DatabaseManager.Instance(tablename)
        If Not t Is Nothing Then
            Dim idx As Database.Table.Index
            Dim diameterstr As String = ""
            Dim diameterval As String = ""
            If newdiameterrequiredlist.Count = 1 Then
                For Each actid As Integer In newdiameterrequiredlist.Keys
                    Dim diameterint As Integer = actid
                    If actid = -1 Then
                        diameterint = 0
                    End If
                    diameterstr = diameterstr & "_diameter" & diameterint
                    diameterval = newdiameterrequiredlist(actid)


                Next
            End If
            ' An a1 above 990 selects the single-angle index; otherwise angle0 and angle1 are both
            ' filtered, with a and a1.
            If a1 > 990 Then
                idx = t.GetIndex("family_angle_connectivity0_connectivity1_connectivity2" & diameterstr, "family", "angle", "connectivity0", "connectivity1", "connectivity2", diameterstr.Substring(1))

                idx.SetFilter(f, a, c0, c1, c2, diameterval)


            Else
                idx = t.GetIndex("family_angle0_angle1_connectivity0_connectivity1_connectivity2_diameter0", "family", "angle0", "angle1", "connectivity0", "connectivity1", "connectivity2", diameterstr.Substring(1))
                idx.SetFilter(f, a, a1, c0, c1, c2, diameterval)

            End If
            If idx.FilterDataSet.RecordCount > 0 Then
                Dim typeid As String
                Dim diameter0 As String
                Dim diameter1 As String
                Dim diameter2 As String
                idx.FilterDataSet.First()
                While (Not idx.FilterDataSet.Eof)
                    typeid = idx.FilterDataSet.Fields("typeid").Value
                    typeids.Add(typeid)
                    diameter0 = idx.FilterDataSet.Fields("diameter0").Value
                    diameters0.Add(diameter0)
                    diameter1 = idx.FilterDataSet.Fields("diameter1").Value
                    diameter2 = idx.FilterDataSet.Fields("diameter2").Value
                    ' Missing diameter1 or diameter2 values are filled with diameter0, keeping the
                    ' four lists aligned.
                    If diameter1 IsNot Nothing Then
                        diameters1.Add(diameter1)
                    Else
                        diameters1.Add(diameter0)
                    End If
                    If diameter2 IsNot Nothing Then
                        diameters2.Add(diameter2)
                    Else
                        diameters2.Add(diameter0)
                    End If

                    idx.FilterDataSet.Next()
                End While
            End If
        Else
            Throw New Exception("PipeGraph tábla nem található")
        End If

    End Sub


    ''' <summary>
    ''' Four-way version of GetFit3FittingsDiametersConns, with three angles and four
    ''' connectivities. newdiameterrequiredlist must likewise hold exactly one entry so that
    ''' Substring(1) has a field name to return.
    ''' </summary>
    Public Sub GetFit4FittingsDiametersConns(ByVal tablename As String, ByVal f As Integer, ByVal a0 As Double, ByVal a1 As Double, ByVal a2 As Double, ByRef typeids As ArrayList, ByRef diameters0 As ArrayList, ByRef diameters1 As ArrayList, ByRef diameters2 As ArrayList, ByRef diameters3 As ArrayList, ByVal c0 As Integer, ByVal c1 As Integer, ByVal c2 As Integer, ByVal c3 As Integer, ByVal newdiameterrequiredlist As Dictionary(Of Integer, String))

        Dim t As Database.Table
        t = Database.DatabaseManager.Instance(tablename)
        If Not t Is Nothing Then
            Dim idx As Database.Table.Index
            Dim diameterstr As String = ""
            Dim diameterval As String = ""
            If newdiameterrequiredlist.Count = 1 Then
                For Each actid As Integer In newdiameterrequiredlist.Keys
                    Dim diameterint As Integer = actid
                    If actid = -1 Then
                        diameterint = 0
                    End If
                    diameterstr = diameterstr & "_diameter" & diameterint
                    diameterval = newdiameterrequiredlist(actid)


                Next
            End If
            idx = t.GetIndex("family_angle0_angle1_angle2_connectivity0_connectivity1_connectivity2_connectivity3" & diameterstr, "family", "angle0", "angle1", "angle2", "connectivity0", "connectivity1", "connectivity2", "connectivity3", diameterstr.Substring(1))

            idx.SetFilter(f, a0, a1, a2, c0, c1, c2, c3, diameterval)


            If idx.FilterDataSet.RecordCount > 0 Then
                Dim typeid As String
                Dim diameter0 As String
                Dim diameter1 As String
                Dim diameter2 As String
                Dim diameter3 As String
                idx.FilterDataSet.First()
                While (Not idx.FilterDataSet.Eof)
                    typeid = idx.FilterDataSet.Fields("typeid").Value
                    typeids.Add(typeid)
                    diameter0 = idx.FilterDataSet.Fields("diameter0").Value
                    diameters0.Add(diameter0)
                    diameter1 = idx.FilterDataSet.Fields("diameter1").Value
                    diameter2 = idx.FilterDataSet.Fields("diameter2").Value
                    diameter3 = idx.FilterDataSet.Fields("diameter3").Value
                    If diameter1 IsNot Nothing Then
                        diameters1.Add(diameter1)
                    Else
                        diameters1.Add(diameter0)
                    End If
                    If diameter2 IsNot Nothing Then
                        diameters2.Add(diameter2)
                    Else
                        diameters2.Add(diameter0)
                    End If
                    ' Any missing branch diameter falls back to diameter0, so all five lists grow
                    ' by one per record.
                    If diameter3 IsNot Nothing Then
                        diameters3.Add(diameter3)
                    Else
                        diameters3.Add(diameter0)
                    End If

                    idx.FilterDataSet.Next()
                End While
            End If
        Else
            Throw New Exception("PipeGraph tábla nem található")
        End If

    End Sub


End Class
