' Writes the results of a hydraulic calculation back into drawing objects, then swaps fittings for
' catalogue types that match the new pipe diameters. writeHash is the only entry point and works
' in stages. It pushes pressures onto public connections, copies each pipe's result row onto the
' pipe and its ends, and balances radiator valves for the heating systems. Last, it sorts the
' fittings and asks GetSuitableTypeID and resizeElement to replace them. ErrorToPsr queues
' messages that ErrorToPsrFlush shows only after the fitting pass. The shared fields hold the
' error queue, the failing documents and the tee diameters between these calls, and writeHash
' resets them at its start. Option Compare Text makes every = and <> on strings here
' case-insensitive, including comparisons of diameter text and of the "Removed" and "OK" markers.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports WeltaVex.Objects
Imports WeltaVex.Drawing
Imports WeltaVex.Drawing.DrawingManager
Imports Autodesk.AutoCAD.EditorInput

Namespace WaterCalculation
''' <summary>
''' Every member is Shared, so no instance is ever created. The fields below act as scratch space
''' that the next writeHash call clears before use.
''' </summary>
Public Class WriteDb
    ''' <summary>
    ''' errorelements, errordocs and errorstrings run in parallel. Entry i of each list belongs to
    ''' the same queued message. ErrorToPsr appends to all three together, and ErrorToPsrFlush reads
    ''' them by the common index.
    ''' </summary>
    Private Shared errorelements As New List(Of PipeSystemReplacer)
    Private Shared errordocs As New List(Of DocumentReplacer)
    Private Shared errorstrings As New List(Of String)
    ''' <summary>
    ''' Holds one diameter text per connection index of the last multi-connection fitting that
    ''' GetSuitableTypeID resolved. writeHash seeds four "0" slots, one for each connection of a
    ''' Cross, so the slots can be assigned by index without growing the list.
    ''' </summary>
    Private Shared teepluselbows_tee_newdiameters As New List(Of String)
    ''' <summary>
    ''' Used as a set of documents that had a failure, with the document name as value. Keying by
    ''' document keeps each document to one entry in docnames at the end of writeHash.
    ''' </summary>
    Private Shared httemp As New Hashtable()

    ''' <summary>
    ''' hash maps a pipe number to its result row (pipetable, Soilpipetable or circpipetable).
    ''' fittinghash maps a fitting number to a FittingTable, and eqtable maps an equipment number to
    ''' an EquipmentTable. retval is only incremented, and docnames only grows, so the caller can
    ''' accumulate them over several systems.
    ''' </summary>
    Public Shared Sub writeHash(ByVal doc As DocumentReplacer, ByVal hash As Hashtable, ByVal fittinghash As Hashtable, ByVal fittingList As List(Of PipeSystemReplacer), _
                                ByVal eqfittingList As List(Of PipeSystemReplacer), ByVal system__1 As PipeSys, ByRef retval As Integer, ByVal hotpubconns As ArrayList, ByVal pubconn_pressure As Double, _
                                ByVal eqtable As Hashtable, ByVal radiatorList As List(Of PipeSystemReplacer), ByRef docnames As String, ByVal furnacepsr As PipeSystemReplacer, Optional ByVal tempobject As Object = Nothing)
        Dim entities As List(Of PipeSystemReplacer) = doc.getEntitiesOnLayer("")
        ' Clear the shared state first. Messages and failing documents from an earlier call are
        ' then neither shown again nor counted against this run.
        errorelements.Clear()
        errordocs.Clear()
        errorstrings.Clear()
        httemp.Clear()
        ' Only the cold system does this step. For each public connection on the elements in
        ' hotpubconns, it sums the pressure losses along that element's pipe chain in hash and
        ' writes the remainder onto the connection's pressure base connection.
        If system__1 = PipeSys.Cold Then
            For Each psr As PipeSystemReplacer In hotpubconns
                For Each connection As ConnectionReplacer In psr.Connections
                    If TypeOf connection.Connection Is EquipmentConnection Then
                        Dim conn As EquipmentConnection = connection.Connection
                        If conn.IsPublicConnection Then
                            'Find this connection's pressurebaseconnection and its pressure
                            Dim pressurebaseconn As EquipmentConnection = psr.Connections(conn.PressureBaseConnection).Connection
                            Dim pressure As Double = 0.0
                            Dim pressurebaseconnconnection As ConnectionReplacer = psr.Connections(conn.PressureBaseConnection)
                            ' The element's own number finds its EquipmentTable. If there is no
                            ' entry, or its prepipeid is missing from hash, the base connection
                            ' keeps its old pressure and nothing is stored.
                            If eqtable.ContainsKey(psr.PipeSystem.Number) Then
                                Dim tmpequipmenttable As EquipmentTable = eqtable(psr.PipeSystem.Number)
                                If hash.ContainsKey(tmpequipmenttable.prepipeid) Then
                                    Dim bpipe As pipetable = hash(tmpequipmenttable.prepipeid)
                                    pressure = pressure + bpipe.p_s
                                    Dim previd As Integer = bpipe.preid
                                    ' Walks upstream through preid links until an id of 0 or less,
                                    ' adding p_s from each row. Example: the first pipe has p_s
                                    ' 1200 and points to a pipe with p_s 800 and preid 0, so the
                                    ' total is 2000.
                                    While previd > 0
                                        bpipe = hash(previd)
                                        pressure = pressure + bpipe.p_s
                                        previd = bpipe.preid
                                    End While
                                    ' The given pressure is scaled by 100000 before the chain
                                    ' total is subtracted. Example: pubconn_pressure 3 and a total
                                    ' of 2000 give 298000.
                                    pressurebaseconn.SetValue("Pressure", pubconn_pressure * 100000 - pressure)
                                    psr.store()
                                End If
                            End If
                        End If
                    End If
                Next
            Next
        End If
        ' Stays 1 while every step succeeds. Any failure below sets it to 0, and only a final 1
        ' increments retval.
        Dim allok As Integer = 1
        Dim done As Boolean = False
        ' The pass normally runs once, because done is set after the For Each. A successful pipe
        ' cut jumps back with Continue While and rescans the same entities from the start. The cut
        ' flag is cleared first, so the same pipe is not cut a second time.
        While done = False
            For Each entity As PipeSystemReplacer In entities
                Dim _pubconn As PipeSystem = entity.PipeSystem
                ' A public connection of this system takes the diameter of the connection it is
                ' attached to at its first connection. For the Circulate system, public
                ' connections whose System is 1 are handled as well.
                If Not _pubconn Is Nothing AndAlso TypeOf _pubconn Is PublicConnection Then
                    If DirectCast(_pubconn, PublicConnection).System = system__1 OrElse (system__1 = PipeSys.Circulate AndAlso DirectCast(_pubconn, PublicConnection).System = 1) Then
                        Dim _conn As ConnectionReplacer = entity.Connections(0)
                        If Not _conn.Connected Is Nothing Then
                            Dim connected As PipeSystemReplacer = _conn.Connected
                            Dim _connconnection As PipeSystemConnection = connected.Connections(_conn.ConnectedIndex).Connection
                            Dim _thisconnection As PipeSystemConnection = entity.Connections(0).Connection
                            ' The value is set on the connection object and reported through
                            ' WrapperCache rather than stored through entity.store(), and only
                            ' when the diameters actually differ.
                            If Not _thisconnection.Diameter.Equals(_connconnection.Diameter) Then
                                _thisconnection.SetValue("Diameter", _connconnection.Diameter)
                                WrapperCache.Instance.Modified(entity.Doc, _thisconnection.Owner)
                            End If
                        End If
                    End If
                End If

                Dim obj As PipeSystem = entity.PipeSystem
                ' Only pipes of the system being written that have a row in hash receive results.
                ' The run-time type of the row selects which branch maps its fields.
                If Not obj Is Nothing AndAlso TypeOf obj Is Pipe Then
                    If DirectCast(obj, Pipe).System = system__1 Then
                        If hash.ContainsKey(obj.Number) Then
                            ' For RainDrain rows the pipe is read as a VacuumPipe. If it is not
                            ' one, TryCast yields Nothing, the first SetValue throws, and the
                            ' Catch below reports the element and clears allok.
                            If TypeOf hash(obj.Number) Is pipetable And system__1 = PipeSys.RainDrain Then
                                Try
                                    Dim _vp As VacuumPipe = TryCast(obj, VacuumPipe)
                                    Dim _pt As pipetable = hash(obj.Number)
                                    ' In this branch v_flow receives the row's flow and Velocity
                                    ' its v_flow. The water branches pair those two fields the
                                    ' other way round, so copy field mappings per branch.
                                    _vp.SetValue("Diameter", _pt.diameter.ToString())
                                    _vp.SetValue("p_s", _pt.p_s)
                                    _vp.SetValue("p_sum", _pt.p_sum)
                                    _vp.SetValue("v_flow", _pt.flow)
                                    _vp.SetValue("IsStrang", _pt.isstrang)
                                    _vp.SetValue("Velocity", _pt.v_flow)

                                    ' Every connection of the pipe gets the new diameter. The
                                    ' fitting checks later in writeHash compare connection
                                    ' diameters with pipe diameters, and they rely on this.
                                    Dim _conns As List(Of PipeSystemConnection) = _vp.Get_Conns
                                    For i As Integer = 0 To _vp.ConnectionCount - 1
                                        _conns(i).SetValue("Diameter", _pt.diameter.ToString())
                                    Next
                                    'Check if something should be cut here

                                    If _pt.cut = 1 Then
                                        ' The index passed to CutPipe is the pipe's other end, 1 -
                                        ' pcdirectionconnection. If no VacuumPipe comes back, an
                                        ' error is shown on the pipe and execution falls through
                                        ' to store the values already written.
                                        Dim cutvp As VacuumPipe = TryCast(DrawingManager.CutPipe(doc, _pt.psr, (1 - _pt.pcdirectionconnection), _pt.cutlen, _pt.cutdiameter.ToString), VacuumPipe)
                                        If cutvp Is Nothing Then
                                            'Hiba
                                            doc.showError(_pt.psr, "Ezt a csövet vágni kell")


                                        Else
                                            ' The new piece gets the cut values. Its p_sum adds
                                            ' the coupling pressure to its own loss, so cutps 150
                                            ' and cutcouplingpressure 40 give 190. Velocity reuses
                                            ' the whole pipe's v_flow.
                                            cutvp.SetValue("Diameter", _pt.cutdiameter.ToString())
                                            cutvp.SetValue("p_s", _pt.cutps)
                                            cutvp.SetValue("p_sum", _pt.cutps + _pt.cutcouplingpressure)
                                            cutvp.SetValue("v_flow", _pt.cutflow)
                                            cutvp.SetValue("Velocity", _pt.v_flow)
                                            cutvp.Modified(entity.Doc)
                                            ' Clearing the flag before the restart keeps the
                                            ' rescan from cutting again. On that rescan this
                                            ' pipe's values are written once more and then stored,
                                            ' because store is skipped on the jump.
                                            _pt.cut = 0
                                            Continue While
                                        End If
                                    End If

                                    ' Reached only when no cut happened in this pass. A failure in
                                    ' any SetValue above skips it and goes to the Catch instead.
                                    entity.store()
                                Catch ex As Exception
                                    'hiba az elem beszurasnal
                                    doc.sendError(entity, "Hiba az elem beszúrásánál")
                                    allok = 0
                                End Try
                            ElseIf TypeOf hash(obj.Number) Is pipetable Then
                                Dim _wp As WaterPipe = obj
                                Dim _pt As pipetable = hash(obj.Number)
                                Try
                                    _wp.SetValue("Diameter", _pt.diameter.ToString())
                                    _wp.SetValue("p_s", _pt.p_s)
                                    _wp.SetValue("p_sum", _pt.p_sum)
                                    ' p_losstill is written only for water and circulation pipes.
                                    ' Soil pipes get hperd and gradient instead of pressure
                                    ' values.
                                    _wp.SetValue("p_losstill", _pt.p_losstill)
                                    _wp.SetValue("v_flow", _pt.v_flow)
                                    _wp.SetValue("IsStrang", _pt.isstrang)
                                    _wp.SetValue("Velocity", _pt.flow)

                                    Dim _conns As List(Of PipeSystemConnection) = _wp.Get_Conns
                                    For i As Integer = 0 To _wp.ConnectionCount - 1
                                        _conns(i).SetValue("Diameter", _pt.diameter.ToString())
                                    Next
                                    entity.store()
                                Catch ex As Exception
                                    'hiba az elem beszurasnal
                                    doc.sendError(entity, "Hiba az elem beszúrásánál")
                                    allok = 0
                                End Try


                            ElseIf TypeOf hash(obj.Number) Is Soilpipetable Then
                                Dim _sp As SoilPipe = obj
                                Dim _pt As Soilpipetable = hash(obj.Number)
                                Try
                                    _sp.SetValue("Diameter", _pt.diameter.ToString())
                                    ' The row's grad field goes to the "gradient" property. Soil
                                    ' pipes carry no p_s or p_sum.
                                    _sp.SetValue("hperd", _pt.hperd)
                                    _sp.SetValue("gradient", _pt.grad)
                                    _sp.SetValue("v_flow", _pt.v_flow)
                                    _sp.SetValue("Velocity", _pt.flow)

                                    Dim _conns As List(Of PipeSystemConnection) = _sp.Get_Conns
                                    For i As Integer = 0 To _sp.ConnectionCount - 1
                                        _conns(i).SetValue("Diameter", _pt.diameter.ToString())
                                    Next
                                    entity.store()
                                Catch ex As Exception
                                    'hiba az elem beszurasnal
                                    doc.sendError(entity, "Hiba az elem beszúrásánál")
                                    allok = 0
                                End Try

                            ElseIf TypeOf hash(obj.Number) Is circpipetable Then
                                Dim _wp As WaterPipe = obj
                                Dim _pt As circpipetable = hash(obj.Number)
                                Try
                                    _wp.SetValue("Diameter", _pt.diameter.ToString())
                                    ' Only circulation rows overwrite the pipe's Length, in
                                    ' addition to the pressure and flow fields shared with water
                                    ' pipes.
                                    _wp.SetValue("Length", _pt.length)
                                    _wp.SetValue("p_s", _pt.p_s)
                                    _wp.SetValue("p_sum", _pt.p_sum)
                                    _wp.SetValue("v_flow", _pt.v_flow)
                                    _wp.SetValue("Velocity", _pt.flow)
                                    _wp.SetValue("p_losstill", _pt.p_losstill)

                                    Dim _conns As List(Of PipeSystemConnection) = _wp.Get_Conns
                                    For i As Integer = 0 To _wp.ConnectionCount - 1
                                        _conns(i).SetValue("Diameter", _pt.diameter.ToString())
                                    Next
                                    entity.store()
                                Catch ex As Exception
                                    'hiba az elem beszurasnal
                                    doc.sendError(entity, "Hiba az elem beszúrásánál")
                                    allok = 0
                                End Try

                            End If
                        End If
                    End If
                End If
            Next
            ' Set after a full pass without a cut, which ends the While loop.
            done = True
        End While


        'radiator beszabalyozasa. a "writeHash" radiatorList parametere csakis a hotwater eseten van feltoltve
        If Not radiatorList Is Nothing AndAlso radiatorList.Count > 0 AndAlso system__1 = PipeSys.HS Then
            ' On the heating supply system each radiator or manifold is matched to its
            ' EquipmentTable by a linear search over eqtable. Elements without a match keep their
            ' old values. This pass writes the forward pressure drop and flow.
            For Each psr As PipeSystemReplacer In radiatorList
                Dim eq As EquipmentTable = Nothing
                For Each eqtmp As EquipmentTable In eqtable.Values
                    If eqtmp.psr.Equals(psr) Then
                        eq = eqtmp
                        Exit For
                    End If
                Next
                If Not eq Is Nothing Then
                    If TypeOf psr.PipeSystem Is Radiator Then
                        Dim rad As Radiator = psr.PipeSystem
                        ' Radiators get the forward drop and Flow1. The return pass on PipeSys.HR
                        ' later adds PressureDrop2 and Flow2, and the totals are compared only
                        ' there.
                        rad.SetValue("PressureDrop1", eq.heatingpressureforw)
                        rad.Flow1 = eq.flow
                        psr.store()

                    ElseIf TypeOf psr.PipeSystem Is FloorHeatingManifold Then
                        ' Manifolds store one Flow. The return pass averages it with the return
                        ' flow.
                        Dim fhmax As FloorHeatingManifold = psr.PipeSystem
                        fhmax.SetValue("PressureDrop1", eq.heatingpressureforw)
                        fhmax.SetValue("Flow", eq.flow)
                        psr.store()
                    End If
                End If
            Next
        End If

        ' Supply results are kept on the document. The return pass reads doc.temp1 and doc.temp2
        ' to walk the supply chain, so the HS call must come before the HR call on the same
        ' document.
        If system__1 = PipeSys.HS Then
            doc.temp1 = hash
            doc.temp2 = eqtable
        End If

        ' The return pass has four steps. It writes return drops and flows, and finds the element
        ' with the largest total demand. It stores the furnace's used length along that element's
        ' supply and return chains. Finally it sets the valves of the critical radiator and raises
        ' every other radiator's total toward it by picking valve positions.
        If Not radiatorList Is Nothing AndAlso radiatorList.Count > 0 AndAlso system__1 = PipeSys.HR Then
            'keell keresni egy olyat, amelyik maximalis nyomasvesztesegu, es azt alapertelmezett kotesuknek betallitani

            'Teljes vezetek keresesehez. (Kazamészhez vagy Tágitotartályhoz)
            Dim criticalReserv As Double = 0
            ' Largest total over radiators and manifolds. It sets the furnace's used length and is
            ' one candidate for its used pressure.
            Dim criticalPathReserv As PipeSystemReplacer = Nothing

            'Csak lokális + visszatöltési vezeték keresés
            Dim criticalLocal As Double = 0
            ' Largest total over radiators only, pressure plus both drops. It becomes the target
            ' that the other radiators' valves are set to reach.
            Dim criticalPathLocal As PipeSystemReplacer = Nothing

            ' Total demand per manifold, kept so that after balancing each manifold can be
            ' compared with the highest radiator total.
            Dim criticalFHMixDict As New Dictionary(Of PipeSystemReplacer, Double)
            Dim suzero As Double

            For Each psr As PipeSystemReplacer In radiatorList
                Dim eq As EquipmentTable = Nothing
                For Each eqtmp As EquipmentTable In eqtable.Values
                    If eqtmp.psr.Equals(psr) Then
                        eq = eqtmp
                        Exit For
                    End If
                Next
                If Not eq Is Nothing Then
                    If TypeOf psr.PipeSystem Is Radiator Then
                        Dim rad As Radiator = psr.PipeSystem
                        rad.SetValue("PressureDrop2", eq.heatingpressurebacw)
                        rad.Flow2 = eq.flow
                        ' A new critical element needs a total strictly greater than the current
                        ' best, which starts at 0. A total of 0 or less never qualifies, and on a
                        ' tie the earlier element in radiatorList is kept.
                        psr.store()
                        'Setup critical path 1 (total)
                        If rad.Pressure + rad.PressureDrop1 + rad.PressureDrop2 > criticalReserv Then
                            criticalReserv = rad.Pressure + rad.PressureDrop1 + rad.PressureDrop2
                            criticalPathReserv = psr
                        End If
                        'Setup critical path 2 (local)
                        If rad.Pressure + rad.PressureDrop1 + rad.PressureDrop2 > criticalLocal Then
                            criticalLocal = rad.Pressure + rad.PressureDrop1 + rad.PressureDrop2
                            criticalPathLocal = psr
                        End If

                    ElseIf TypeOf psr.PipeSystem Is FloorHeatingManifold Then
                        Dim fhmax As FloorHeatingManifold = psr.PipeSystem
                        fhmax.SetValue("PressureDrop2", eq.heatingpressurebacw)
                        ' The stored Flow is averaged with the return flow. Example: 0.10 from the
                        ' supply pass and 0.12 now give 0.11.
                        fhmax.SetValue("Flow", (fhmax.Flow + eq.flow) / 2)
                        psr.store()

                        suzero = 0
                        ' The manifold's own Pressure counts only when FHMixing is -1. Example:
                        ' Pressure 5000 and drops 3000 and 2500 give 10500, otherwise 5500.
                        If fhmax.FHMixing = -1 Then suzero = fhmax.Pressure
                        ' If radiatorList holds the same manifold twice, this line throws, because
                        ' Dictionary.Add rejects a duplicate key.
                        criticalFHMixDict.Add(psr, suzero + fhmax.PressureDrop1 + fhmax.PressureDrop2)
                        'Setup critical path 1 (total)
                        If suzero + fhmax.PressureDrop1 + fhmax.PressureDrop2 > criticalReserv Then
                            criticalReserv = suzero + fhmax.PressureDrop1 + fhmax.PressureDrop2
                            criticalPathReserv = psr
                        End If
                    End If
                End If
            Next

            ' The furnace's used length is the sum of pipe lengths from the critical element back
            ' to the start of the chain. The return chain comes from this call's tables and the
            ' supply chain from doc.temp1 and doc.temp2. Example: return pipes 12 and 8 plus
            ' supply pipes 11 and 9 give 40.
            If Not furnacepsr Is Nothing AndAlso TypeOf furnacepsr.PipeSystem Is Furnace Then
                Dim totUsedLength As Double = 0.0

                Dim pt As New pipetable

                Dim tE As New EquipmentTable

                'BackFLow
                For Each key As Object In eqtable.Keys
                    ' The keys are scanned rather than looked up, because the critical element is
                    ' known only by its replacer. The first table whose psr equals it is walked.
                    tE = eqtable(key)
                    If tE.psr.Equals(criticalPathReserv) Then
                        'megvan az utólagosan beszabályozott radiátor
                        Dim prepipeid As Integer = tE.prepipeid
                        While prepipeid > 0
                            pt = hash(prepipeid)
                            totUsedLength = totUsedLength + pt.length
                            prepipeid = pt.preid
                        End While
                        Exit For
                    End If
                Next

                'Return flow
                For Each key As Object In doc.temp2.Keys
                    ' doc.temp2 and doc.temp1 hold the tables saved by the supply pass. If that
                    ' pass did not run on this document, they are not these tables.
                    tE = doc.temp2(key)
                    If tE.psr.Equals(criticalPathReserv) Then
                        'megvan az utólagosan beszabályozott radiátor
                        Dim prepipeid As Integer = tE.prepipeid
                        While prepipeid > 0
                            pt = doc.temp1(prepipeid)
                            totUsedLength = totUsedLength + pt.length
                            prepipeid = pt.preid
                        End While
                        Exit For
                    End If
                Next

                ' The value is stored even when no critical element was found, in which case both
                ' walks added nothing and it is 0.
                furnacepsr.PipeSystem.SetValue("UsedLength", Convert.ToDouble(totUsedLength))
                furnacepsr.store()
            End If


            ' Tells whether any radiator is present at all. A list of manifolds only has no local
            ' critical path by design and gets no message.
            Dim criticalfound As Boolean = False
            For Each psr As PipeSystemReplacer In radiatorList
                If TypeOf psr.PipeSystem Is Radiator Then
                    criticalfound = True
                    Exit For
                End If
            Next
            ' No radiator reached a positive total. The message appears only if radiators exist,
            ' and the manifold markers further down still run.
            If criticalPathLocal Is Nothing Then
                If criticalfound Then
                    MessageBox.Show("Nem elvégezhető a radiátor beszabályozás.", "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Else

                ' The critical radiator is taken out of the caller's list object, so the balancing
                ' loop below skips it. The caller sees the shortened list afterwards.
                radiatorList.Remove(criticalPathLocal)
                Dim counter As Integer = 0
                Dim rad As Radiator = Nothing
                ' Keyed by valve name. Each SortedDictionary maps a numeric key to a position
                ' label and is walked in ascending key order. The code passes 1 divided by the key
                ' as the valve value to GetValvePressure.
                Dim suggestedPositions As New Dictionary(Of String, SortedDictionary(Of Double, String))
                Dim selval As Double = -1

                ' The critical radiator's valves are set first. Each valve uses its opened value,
                ' or if that is negative, 1 divided by the smallest suggested key; a smallest key
                ' of 0.25 gives 4. Each resolved valve's pressure is added to the target and
                ' written as TP1 or TP2.
                If TypeOf criticalPathLocal.PipeSystem Is Radiator Then
                    rad = criticalPathLocal.PipeSystem
                    selval = Calculations.GetOpenedValue(rad.Valve1)
                    If selval < 0 Then
                        Calculations.GetValvePositions(rad.Valve1, suggestedPositions)
                        If suggestedPositions(rad.Valve1).Count > 0 Then
                            selval = 1 / suggestedPositions(rad.Valve1).First.Key
                        End If
                    End If
                    If selval > 0 Then
                        criticalLocal = criticalLocal + Calculations.GetValvePressure(rad.Flow1, selval)
                        ' counter adds 1 for Valve1 and 2 for Valve2. A final 0 means neither
                        ' valve could be resolved, 3 means both were.
                        counter = counter + 1
                        rad.SetValue("TP1", Calculations.GetValvePressure(rad.Flow1, selval))
                    End If


                    selval = -1
                    selval = Calculations.GetOpenedValue(rad.Valve2)
                    If selval < 0 Then
                        Calculations.GetValvePositions(rad.Valve2, suggestedPositions)
                        If suggestedPositions(rad.Valve2).Count > 0 Then
                            selval = 1 / suggestedPositions(rad.Valve2).First.Key
                        End If
                    End If
                    If selval > 0 Then
                        criticalLocal = criticalLocal + Calculations.GetValvePressure(rad.Flow2, selval)
                        counter = counter + 2
                        rad.SetValue("TP2", Calculations.GetValvePressure(rad.Flow2, selval))
                    End If
                End If

                ' Starts as the target and is later raised to the highest total any balanced
                ' radiator reaches. The furnace pressure and the manifold markers use it, while
                ' criticalLocal stays the fixed target.
                Dim criticalLocalOrig As Double = criticalLocal


                ' A critical radiator with no resolvable valve stops the balancing. Both of its
                ' connections are marked, and the furnace pressure is not written.
                If counter = 0 AndAlso TypeOf criticalPathLocal.PipeSystem Is Radiator Then
                    allok = 0
                    doc.showError(criticalPathLocal, criticalPathLocal.Connections(0).Connection.Point, "Adatbázis hiba")
                    doc.showError(criticalPathLocal, criticalPathLocal.Connections(1).Connection.Point, "Adatbázis hiba")
                    MessageBox.Show("Nem elvégezhető a radiátor beszabályozás.", "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    If Not rad Is Nothing Then
                        ' "N" is stored as the critical radiator's position. A manifold as
                        ' critical element has no rad, so nothing is written for it.
                        rad.SetValue("ValvePosition", "N")
                    End If
                    criticalPathLocal.store()


                    ' Counts radiators that could not be balanced, either because no valve had
                    ' positions or because the result stayed far from the target or went above the
                    ' limit.
                    Dim cntr As Integer = 0
                    For Each psr As PipeSystemReplacer In radiatorList
                        If TypeOf psr.PipeSystem Is Radiator Then
                            Dim _rad As Radiator = psr.PipeSystem
                            ' Starting total for this radiator before any valve setting, using the
                            ' same formula as the critical search.
                            Dim raddp As Double = _rad.Pressure + _rad.PressureDrop1 + _rad.PressureDrop2

                            ' Valve1 is the adjusted valve by default. The branch below switches
                            ' to Valve2 when Valve1 has no suggested positions.
                            Dim valstring As String = _rad.Valve1
                            Dim valflow As Double = _rad.Flow1

                            'Check if there's another path to Rx where Value1 isn't present
                            Calculations.GetValvePositions(_rad.Valve1, suggestedPositions)
                            ' Valve1 has positions, so it is adjusted. Valve2 then contributes its
                            ' opened pressure, or the pressure at its smallest suggested key, or
                            ' nothing with TP2 set to 0.
                            If suggestedPositions(_rad.Valve1).Count > 0 Then
                                selval = -1
                                selval = Calculations.GetOpenedValue(_rad.Valve2)
                                If selval > 0 Then
                                    raddp = raddp + Calculations.GetValvePressure(_rad.Flow2, selval)
                                    _rad.SetValue("TP2", Calculations.GetValvePressure(_rad.Flow2, selval))
                                Else
                                    Calculations.GetValvePositions(_rad.Valve2, suggestedPositions)
                                    If suggestedPositions(_rad.Valve2).Count > 0 Then
                                        raddp = raddp + Calculations.GetValvePressure(_rad.Flow2, 1 / suggestedPositions(_rad.Valve2).First.Key)
                                        _rad.SetValue("TP2", Calculations.GetValvePressure(_rad.Flow2, 1 / suggestedPositions(_rad.Valve2).First.Key))
                                    Else
                                        _rad.SetValue("TP2", 0)
                                    End If
                                End If
                            Else
                                'Check if there's another path to Rx where Value2 isn't present
                                Calculations.GetValvePositions(_rad.Valve2, suggestedPositions)
                                ' Valve1 has no positions but Valve2 has, so Valve2 is adjusted.
                                ' Valve1 contributes its opened pressure or nothing. If neither
                                ' valve has positions, both connections are marked and the
                                ' radiator is counted as failed.
                                If suggestedPositions(_rad.Valve2).Count > 0 Then
                                    selval = -1
                                    selval = Calculations.GetOpenedValue(_rad.Valve1)
                                    If selval > 0 Then
                                        raddp = raddp + Calculations.GetValvePressure(_rad.Flow1, selval)
                                        _rad.SetValue("TP1", Calculations.GetValvePressure(_rad.Flow1, selval))
                                    Else
                                        _rad.SetValue("TP1", 0)
                                    End If
                                    valstring = _rad.Valve2
                                    valflow = _rad.Flow2
                                Else
                                    doc.showError(psr, psr.Connections(0).Connection.Point, "Adatbázis hiba")
                                    doc.showError(psr, psr.Connections(1).Connection.Point, "Adatbázis hiba")
                                    cntr = cntr + 1
                                    Continue For
                                End If
                            End If

                            ' The total reached by the last position written for this radiator. It
                            ' stays 0 if no position was tried.
                            Dim maxdp As Double = 0
                            'vegigmegyunk a szabalyozasi tablan, ameddig a szulo kisebb, mint az irany radiator. mikozben folyamatosan kiirjuk.
                            For Each keyvalue As KeyValuePair(Of Double, String) In suggestedPositions(valstring)
                                ' Positions are tried in ascending key order. While the total
                                ' stays at or below the target, each one is written and
                                ' remembered. The first total above the target is written only if
                                ' nothing was below, or if it is closer to the target than the
                                ' last one; then the walk stops.
                                Dim actdp As Double = raddp + Calculations.GetValvePressure(valflow, 1 / keyvalue.Key)
                                If actdp > criticalLocal Then
                                    'ha nagyobba a kulcs, akkor kivalasztjuk a 0.1-t kovetot, ha a point horizonton belul van, es kiirjuk azt, es KILEPUNK A CIKLUSBOL. ha azon beluli, akkor feljebb allitjuk
                                    If maxdp < 0.1 OrElse Math.Abs(actdp - criticalLocal) < Math.Abs(maxdp - criticalLocal) Then
                                        ' Example: target 20000 with totals 18500, 19800 and 21000
                                        ' keeps 19800, because 1000 is farther than 200. If the
                                        ' third total were 20100, it would replace 19800, because
                                        ' 100 is nearer than 200.
                                        _rad.SetValue("ValvePosition", keyvalue.Value)
                                        If valstring = _rad.Valve1 Then
                                            _rad.SetValue("TP1", Calculations.GetValvePressure(valflow, 1 / keyvalue.Key))
                                        Else
                                            _rad.SetValue("TP2", Calculations.GetValvePressure(valflow, 1 / keyvalue.Key))
                                        End If
                                        psr.store()
                                        maxdp = actdp
                                    End If
                                    ' The walk always ends at the first total above the target,
                                    ' whether or not that position replaced the previous one.
                                    Exit For
                                Else
                                    'Visszaállítandó, mert enélkül az elsőnél nem megy ki a ciklusból.
                                    maxdp = actdp

                                    ' Each position at or below the target is written and stored
                                    ' at once. The last such position stands if no later one is
                                    ' chosen.
                                    _rad.SetValue("ValvePosition", keyvalue.Value)
                                    If valstring = _rad.Valve1 Then
                                        _rad.SetValue("TP1", Calculations.GetValvePressure(valflow, 1 / keyvalue.Key))
                                    Else
                                        _rad.SetValue("TP2", Calculations.GetValvePressure(valflow, 1 / keyvalue.Key))
                                    End If
                                    psr.store()
                                End If
                            Next
                            'hagyjuk kimeneti hibanak, ha a tartomany felso feleben van a maxdp
                            'hiba, ha kritikus, valamint dp tullepes, ha kritikus
                            If (Math.Abs(criticalLocal - maxdp) / criticalLocal) > 0.1 Then
                                ' The deviation is relative to the target, which is positive
                                ' because a critical radiator exists. Example: target 20000 and
                                ' result 17500 give 0.125, which is above 0.1, so both connections
                                ' are marked.
                                doc.showError(psr, psr.Connections(0).Connection.Point, "")
                                doc.showError(psr, psr.Connections(1).Connection.Point, "")
                                cntr = cntr + 1
                            ElseIf maxdp > 35000 Then
                                ' Within the 10% band but above 35000, the message goes to the
                                ' connection of the adjusted valve: index 0 for Valve1, 1 for
                                ' Valve2.
                                If valstring = _rad.Valve1 Then
                                    doc.showError(psr, psr.Connections(0).Connection.Point, "Túl kicsi a szelep")
                                Else
                                    doc.showError(psr, psr.Connections(1).Connection.Point, "Túl kicsi a szelep")
                                End If
                                cntr = cntr + 1
                            End If

                            ' Failed radiators still raise the maximum here, so the furnace
                            ' pressure covers every total actually written.
                            If maxdp > criticalLocalOrig Then
                                criticalLocalOrig = maxdp
                            End If
                        End If
                    Next
                    ' One summary message reports the count of failed radiators and marks the run
                    ' as failed.
                    If cntr > 0 Then
                        MessageBox.Show(String.Format("{0} radiátornál nem elvégezhető a beszabályozás.", cntr.ToString()), "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        allok = 0
                    End If

                    'virtual radiator
                    If Not furnacepsr Is Nothing AndAlso TypeOf furnacepsr.PipeSystem Is Furnace Then
                        ' The furnace gets the larger of the balanced maximum and the full
                        ' critical total, plus 2000. Example: 24000 against 26000 gives 28000.
                        Dim _criticalReserv As Double = criticalLocalOrig
                        If criticalLocalOrig < criticalReserv Then _criticalReserv = criticalReserv

                        furnacepsr.PipeSystem.SetValue("UsedPressure", _criticalReserv + 2000.0)
                        furnacepsr.store()
                    End If
                End If

                ' Each manifold's supply chain is walked upstream until a pipe with a radiator
                ' among its downstream equipment is found. One of its two outgoing pipes then gets
                ' a marker with the pressure difference to the balanced maximum and that pipe's
                ' flow. Any failure for a manifold is ignored and the next manifold is tried.
                For Each key As PipeSystemReplacer In criticalFHMixDict.Keys
                    Try
                        Dim eq As New EquipmentTable
                        ' Looked up by the manifold's number. A manifold without an entry throws
                        ' and is skipped by the Catch.
                        eq = eqtable(DirectCast(key.PipeSystem, FloorHeatingManifold).Number)
                        Dim prepipeid As Integer = eq.prepipeid
                        Dim prepipe As New pipetable

                        Dim prep2 As pipetable


                        ' prep2 is the pipe visited one step below the current one, so it names
                        ' the branch the walk came up through. On the first step it is an empty
                        ' row.
                        While prepipeid > 0
                            prep2 = prepipe
                            prepipe = hash(prepipeid)
                            For Each equipmentnr As Integer In prepipe.postequipmentids_full
                                If TypeOf DirectCast(eqtable(equipmentnr), EquipmentTable).psr.PipeSystem Is Radiator Then
                                    Dim nr As Integer = 0
                                    Dim flow As Double = DirectCast(hash(prepipe.postpipeids(0)), pipetable).flow
                                    ' nr becomes the index of the outgoing pipe that is not the
                                    ' branch the walk came from. Branch 0 is used unless branch 0
                                    ' is that branch.
                                    If CInt(prepipe.postpipeids(0)) = prep2.number Then
                                        flow = DirectCast(hash(prepipe.postpipeids(1)), pipetable).flow
                                        nr = 1
                                    End If

                                    Dim p As pipetable = hash(prepipe.postpipeids(0))
                                    ' A manifold whose demand exceeds the balanced maximum is
                                    ' marked on the other branch. Otherwise it is marked on its
                                    ' own branch. Example: 30000 against 26000 shows dP = 4000 on
                                    ' branch nr.
                                    If criticalFHMixDict(key) - criticalLocalOrig > 0 Then
                                        p = hash(prepipe.postpipeids(nr))
                                    Else
                                        p = hash(prepipe.postpipeids(1 - nr))
                                    End If

                                    ' The marker sits at the pipe end given by
                                    ' pcdirectionconnection. The difference is rounded to 2
                                    ' decimals and the flow to 4.
                                    doc.showError(p.psr, p.psr.Connections(p.pcdirectionconnection).Connection.Point, "dP = " & Math.Round(Math.Abs(criticalFHMixDict(key) - criticalLocalOrig), 2).ToString & " Pa" & vbCrLf & "Vf = " & Math.Round(p.flow, 4).ToString & "l/s")
                                    Exit While
                                End If
                            Next
                            prepipeid = prepipe.preid
                        End While
                    Catch ex As Exception

                    End Try
                Next
            End If
        End If




        ' Pass over the equipment fittings. A connected pipe whose diameter no longer matches the
        ' connection is disconnected on both sides and stored, and the document is recorded as
        ' failing.
        For Each psr As PipeSystemReplacer In eqfittingList
            For Each connection As ConnectionReplacer In psr.Connections
                If connection.Connected Is Nothing Then
                    Continue For
                End If
                ' Floor heating manifold connections with index above 1 are exempt while system__1
                ' is below 5, so only its first two connections are checked in those systems.
                If TypeOf psr.PipeSystem Is FloorHeatingManifold AndAlso connection.Connection.Index > 1 AndAlso system__1 < 5 Then
                    Continue For
                End If
                Dim connected As PipeSystem = connection.Connected.PipeSystem
                If TypeOf connected Is Pipe Then
                    If Not connection.Connection.Diameter = DirectCast(connected, Pipe).Diameter AndAlso Not connected Is Nothing Then
                        allok = 0
                        If Not httemp.ContainsKey(psr.Doc) Then httemp.Add(psr.Doc, psr.Doc.Name)
                        doc.showError(psr, connection.Connection.Point, "Átméretezési hiba")
                        ' Both ends are cleared, Connected to Nothing and ConnectedIndex to -1.
                        ' The link is severed in both directions before either side is stored.
                        connection.Connected.Connections(connection.ConnectedIndex).Connection.SetValue("Connected", Nothing)
                        connection.Connected.Connections(connection.ConnectedIndex).Connection.SetValue("ConnectedIndex", -1)
                        connection.Connection.SetValue("Connected", Nothing)
                        connection.Connection.SetValue("ConnectedIndex", -1)
                        psr.store()
                        connection.Connected.store()
                    End If

                End If
            Next
        Next

        'Data preparation
        Dim fittingpipesystems As New List(Of PipeSystemReplacer)
        ' couplingelements collects fittings that touch another fitting or equipment. They are
        ' reported, not resized, in the main pass.
        Dim couplingelements As New List(Of PipeSystemReplacer)
        ' vacuumelbows and vacuumelbowdic hold RainDrain elbows in vacuum pipe runs together with
        ' the single diameter both their ends must take.
        Dim vacuumelbows As New List(Of PipeSystemReplacer)
        ' RainDrain couplings between a vacuum pipe and a roof drain. They go through
        ' GetSuitableTypeID with trycoupling set, so they are kept rather than removed.
        Dim cleanerconnectedcouplings As New List(Of PipeSystemReplacer)
        Dim vacuumelbowdic As New Dictionary(Of PipeSystemReplacer, String)
        ' Elbows and couplings chained to a multi-connection fitting that needs resizing. The
        ' coupling removal pass uses them to decide whether a coupling next to them must go.
        Dim elbowelements As New List(Of PipeSystemReplacer)
        ' Every elbow or coupling reached in a chain from a multi-connection fitting. The main
        ' pass skips them, because they are resized in one batch with their fitting.
        Dim teeconnelbows As New List(Of PipeSystemReplacer)
        ' For each multi-connection fitting: connection index, then each chain member reached from
        ' it, then the index by which that member was entered.
        Dim teepluselbows_tee As New Dictionary(Of PipeSystemReplacer, Dictionary(Of Integer, Dictionary(Of PipeSystemReplacer, Integer)))
        ' For each multi-connection fitting: connection index mapped to the diameter of the pipe
        ' at the end of that connection's chain.
        Dim fittingpipesystem_indexedrequireddiameter As New Dictionary(Of PipeSystemReplacer, Dictionary(Of Integer, String))
        ' Elbow number mapped to the diameter chosen for its pair. The second elbow of a pair
        ' finds its number here and reuses the first one's result.
        Dim vacuumelbownumberdic As New Dictionary(Of Integer, String)
        ' Couplings of this system. After all fittings are classified they are checked for
        ' removal, because that depends on which neighbours need resizing.
        Dim coupling_tryagains As New List(Of PipeSystemReplacer)
        For Each fittingpsr As PipeSystemReplacer In fittingList

            'Coupling prep
            Dim obj As PipeSystem = fittingpsr.PipeSystem
            ' Couplings are listed here in addition to, not instead of, the classification below.
            If Not obj Is Nothing AndAlso TypeOf obj Is Coupling Then
                If DirectCast(obj, Fitting).System = system__1 OrElse system__1 = PipeSys.Circulate AndAlso DirectCast(obj, Fitting).System = 1 Then
                    coupling_tryagains.Add(fittingpsr)
                End If
            End If

            If Not obj Is Nothing AndAlso TypeOf obj Is Fitting Then
                If DirectCast(obj, Fitting).System = system__1 OrElse system__1 = PipeSys.Circulate AndAlso DirectCast(obj, Fitting).System = 1 Then
                    Dim twopipeconnected As Boolean = False
                    Dim morethanonenotfitting As Boolean = False
                    Dim fittingelement As Fitting = DirectCast(obj, Fitting)
                    Dim vacuumelbowdone As Integer = 0
                    ' vpc and rdc are flags, not counts, so a sum of 2 means at least one vacuum
                    ' pipe and at least one roof drain are attached.
                    If system__1 = PipeSys.RainDrain AndAlso TypeOf fittingelement Is Coupling Then
                        Dim vpc As Integer = 0
                        Dim rdc As Integer = 0
                        For Each connection As ConnectionReplacer In fittingpsr.Connections
                            Dim connected_pipesys As PipeSystem = connection.Connected.PipeSystem
                            If TypeOf connected_pipesys Is VacuumPipe Then
                                vpc = 1
                            ElseIf TypeOf connected_pipesys Is RoofDrain Then
                                rdc = 1
                            End If
                        Next
                        If vpc + rdc = 2 Then
                            vacuumelbowdone = 1
                            cleanerconnectedcouplings.Add(fittingpsr)
                            twopipeconnected = True
                            fittingpipesystems.Add(fittingpsr)
                            morethanonenotfitting = False
                        End If
                    Else
                        Dim elbowdiameterok As Integer = 1
                        Dim reqdia As String = ""
                        ' RainDrain elbows in vacuum pipe runs get one required diameter for both
                        ' ends. Any other fitting falls through to the generic classification.
                        If system__1 = PipeSys.RainDrain AndAlso TypeOf fittingelement Is Elbow Then
                            ' The partner elbow already recorded this elbow's number. Its diameter
                            ' is reused if every neighbour is an elbow, a vacuum pipe, or a
                            ' coupling whose far side is a vacuum pipe.
                            If vacuumelbownumberdic.ContainsKey(fittingelement.Number) Then
                                'Check if every pipe is ok
                                'If Not ok then elbowelement
                                'Else vacuumelbow
                                For Each connection As ConnectionReplacer In fittingpsr.Connections
                                    If Not (TypeOf connection.Connected.PipeSystem Is Elbow OrElse TypeOf connection.Connected.PipeSystem Is VacuumPipe OrElse (TypeOf connection.Connected.PipeSystem Is Coupling AndAlso TypeOf connection.Connected.Connections(1 - connection.Connection.ConnectedIndex).Connected.PipeSystem Is VacuumPipe)) Then
                                        elbowdiameterok = 0
                                    End If
                                Next
                                If elbowdiameterok = 1 Then
                                    twopipeconnected = True
                                    morethanonenotfitting = False
                                    vacuumelbows.Add(fittingpsr)
                                    reqdia = vacuumelbownumberdic(fittingelement.Number)
                                    vacuumelbowdic.Add(fittingpsr, reqdia)
                                End If
                            Else
                                ' cdl records this elbow's own connection diameters in connection
                                ' order. The pair is only taken when the chosen diameter differs
                                ' from one of them.
                                Dim cdl As New List(Of String)
                                Dim dic As New Dictionary(Of Integer, String)
                                For Each connection As ConnectionReplacer In fittingpsr.Connections
                                    cdl.Add(connection.Connection.Diameter)
                                Next
                                ' newi receives the number of the neighbouring elbow. It is stored
                                ' in vacuumelbownumberdic so that elbow reuses this result. fs and
                                ' vps are flags checked together below.
                                Dim newi As Integer = -1
                                Dim fs As Integer = 0
                                Dim vps As Integer = 0
                                Dim onediamconn As Boolean = False
                                For Each connection As ConnectionReplacer In fittingpsr.Connections
                                    If elbowdiameterok = 1 Then
                                        Dim _fittingpsr As PipeSystem = connection.Connected.PipeSystem
                                        ' A vacuum pipe reached directly or through one coupling
                                        ' adds its number and diameter to dic. onediamconn is set
                                        ' if the pipe end seen here differs from the pipe's own
                                        ' diameter.
                                        If TypeOf _fittingpsr Is VacuumPipe Or (TypeOf _fittingpsr Is Coupling AndAlso TypeOf connection.Connected.Connections(1 - connection.Connection.ConnectedIndex).Connected.PipeSystem Is VacuumPipe) Then
                                            Dim vp As VacuumPipe
                                            Dim vpd As String = "0"
                                            If TypeOf _fittingpsr Is VacuumPipe Then
                                                vp = CType(_fittingpsr, VacuumPipe)
                                                vpd = connection.Connection.Diameter
                                            Else
                                                vp = CType(connection.Connected.Connections(1 - connection.Connection.ConnectedIndex).Connected.PipeSystem, VacuumPipe)
                                                vpd = connection.Connected.Connections(1 - connection.Connection.ConnectedIndex).Connection.Diameter
                                            End If

                                            dic.Add(vp.Number, vp.Diameter)
                                            If vpd <> vp.Diameter Then
                                                onediamconn = True
                                            End If
                                        ElseIf TypeOf _fittingpsr Is Elbow Then
                                            ' For a neighbour elbow, each of its connections is
                                            ' inspected. A vacuum pipe sets fs. The connection
                                            ' leading back to this elbow sets vps and newi, and
                                            ' anything else rules the pair out.
                                            For Each subconnection As ConnectionReplacer In connection.Connected.Connections
                                                Dim vpd As String = "0"
                                                If TypeOf subconnection.Connected.PipeSystem Is VacuumPipe Or (TypeOf subconnection.Connected.PipeSystem Is Coupling AndAlso TypeOf subconnection.Connected.Connections(1 - subconnection.Connection.ConnectedIndex).Connected.PipeSystem Is VacuumPipe) Then
                                                    Dim vp As VacuumPipe
                                                    If TypeOf subconnection.Connected.PipeSystem Is VacuumPipe Then
                                                        vp = CType(subconnection.Connected.PipeSystem, VacuumPipe)
                                                        vpd = subconnection.Connection.Diameter
                                                    Else
                                                        vp = CType(subconnection.Connected.Connections(1 - subconnection.Connection.ConnectedIndex).Connected.PipeSystem, VacuumPipe)
                                                        vpd = subconnection.Connected.Connections(1 - subconnection.Connection.ConnectedIndex).Connection.Diameter
                                                    End If
                                                    dic.Add(vp.Number, vp.Diameter)
                                                    If vpd <> vp.Diameter Then
                                                        onediamconn = True
                                                    End If
                                                    fs = 1
                                                ElseIf TypeOf subconnection.Connected.PipeSystem Is Elbow Then
                                                    newi = _fittingpsr.Number
                                                    vps = 1
                                                Else
                                                    elbowdiameterok = 0
                                                End If
                                            Next
                                        Else
                                            elbowdiameterok = 0
                                        End If
                                    End If
                                Next
                                ' Both flags set means the pattern is vacuum pipe, this elbow, a
                                ' neighbour elbow, vacuum pipe. Any other layout makes the elbow a
                                ' generic fitting.
                                If fs + vps <> 2 Then elbowdiameterok = 0
                                If elbowdiameterok = 1 Then
                                    If dic.Count <> 2 Then
                                        elbowdiameterok = 0
                                    Else
                                        ' Two distinct pipe numbers are needed. The diameter of
                                        ' the pipe with the higher number wins. Example: pipe 14
                                        ' with "110" and pipe 9 with "90" give "110" in either
                                        ' order.
                                        Dim firstkey As Integer = -1
                                        For Each key As Integer In dic.Keys
                                            If firstkey = -1 Then
                                                firstkey = key
                                                reqdia = dic(key)
                                            Else
                                                If key > firstkey Then
                                                    reqdia = dic(key)
                                                End If
                                            End If
                                        Next
                                    End If
                                    ' The pair is resized only if an end diameter differs from the
                                    ' chosen one or a pipe end disagrees with its pipe. Otherwise
                                    ' it is left alone and classified as a generic fitting.
                                    If reqdia <> cdl(0) OrElse reqdia <> cdl(1) OrElse onediamconn Then
                                        twopipeconnected = True
                                        morethanonenotfitting = False
                                        vacuumelbownumberdic.Add(newi, reqdia)
                                        vacuumelbows.Add(fittingpsr)
                                        vacuumelbowdic.Add(fittingpsr, reqdia)
                                    Else
                                        elbowdiameterok = 0
                                    End If
                                End If

                            End If
                        Else
                            elbowdiameterok = 0
                        End If
                        Try
                            ' On RainDrain a non-empty reqdiameter in the fitting table overrides
                            ' the result above. If both vacuum pipes found around the elbow have
                            ' the same diameter, that diameter wins instead. Any failure, such as
                            ' a fitting missing from fittinghash, leaves the earlier result.
                            If system__1 = PipeSys.RainDrain AndAlso Not CType(fittinghash(fittingpsr.PipeSystem.Number), FittingTable).reqdiameter = "" Then
                                reqdia = CType(fittinghash(fittingpsr.PipeSystem.Number), FittingTable).reqdiameter
                                Dim vacuumcouplingelbowpipes As New List(Of String)
                                vacuumcouplingelbowpipes = GetVacuumElbowConnectedPipeDiameters(fittingpsr)
                                If Not vacuumcouplingelbowpipes Is Nothing AndAlso vacuumcouplingelbowpipes(0) <> "0" AndAlso vacuumcouplingelbowpipes(0) = vacuumcouplingelbowpipes(1) Then
                                    reqdia = vacuumcouplingelbowpipes(0)
                                End If
                                elbowdiameterok = 1
                                twopipeconnected = True
                                morethanonenotfitting = False
                            End If
                        Catch ex As Exception

                        End Try

                        ' Multi-connection fittings follow each connection through chains of
                        ' elbows and couplings to the first other element. That element's diameter
                        ' and type decide whether a resize is needed and whether the fitting
                        ' touches another fitting or equipment.
                        If elbowdiameterok = 0 Then
                            If fittingpsr.Connections.Count > 2 Then
                                Dim dia_coll As New List(Of PipeSystemReplacer)
                                ' Each fitting gets both maps once. A fitting listed twice in
                                ' fittingList would throw on these Add calls.
                                fittingpipesystem_indexedrequireddiameter.Add(fittingpsr, New Dictionary(Of Integer, String))
                                teepluselbows_tee.Add(fittingpsr, New Dictionary(Of Integer, Dictionary(Of PipeSystemReplacer, Integer)))
                                For Each connection As ConnectionReplacer In fittingpsr.Connections
                                    teepluselbows_tee(fittingpsr).Add(connection.Connection.Index, New Dictionary(Of PipeSystemReplacer, Integer))
                                    Dim connected_pipesys As PipeSystem = connection.Connected.PipeSystem
                                    Dim connected_conind As Integer = connection.Connection.ConnectedIndex
                                    Dim connected_repl As PipeSystemReplacer = connection.Connected
                                    Dim conn_conn As ConnectionReplacer = connection
                                    While TypeOf connected_pipesys Is Elbow Or TypeOf connected_pipesys Is Coupling
                                        dia_coll.Add(connected_repl)
                                        teeconnelbows.Add(connected_repl)
                                        teepluselbows_tee(fittingpsr)(connection.Connection.Index).Add(connected_repl, connected_conind)
                                        ' Chain members are treated as two-ended. The walk leaves
                                        ' by the opposite connection, 1 - entry index, and follows
                                        ' it to the next element.
                                        conn_conn = connected_repl.Connections(1 - connected_conind)
                                        connected_conind = conn_conn.ConnectedIndex
                                        connected_repl = conn_conn.Connected
                                        connected_pipesys = connected_repl.PipeSystem
                                    End While

                                    ' A resize is needed when the end pipe's diameter differs from
                                    ' the chain end facing it. Without a chain, that is the
                                    ' fitting's own connection.
                                    twopipeconnected = twopipeconnected OrElse (TypeOf connected_pipesys Is Pipe AndAlso Not conn_conn.Connection.Diameter = CType(connected_pipesys, Pipe).Diameter)
                                    If TypeOf connected_pipesys Is Pipe Then
                                        fittingpipesystem_indexedrequireddiameter(fittingpsr).Add(connection.Connection.Index, CType(connected_pipesys, Pipe).Diameter)
                                    End If
                                    ' A chain ending at another fitting or at equipment marks the
                                    ' fitting as not resizable.
                                    morethanonenotfitting = morethanonenotfitting OrElse TypeOf connected_pipesys Is Fitting OrElse TypeOf connected_pipesys Is Equipment
                                Next
                                ' Chain members join elbowelements only when the fitting needs
                                ' resizing.
                                If twopipeconnected Then
                                    For Each elbit As PipeSystemReplacer In dia_coll
                                        elbowelements.Add(elbit)
                                    Next
                                End If
                            Else
                                ' Fittings with two or fewer connections look only at their direct
                                ' neighbours, with the same two tests.
                                For Each connection As ConnectionReplacer In fittingpsr.Connections
                                    Dim connection_pipesys As PipeSystem = connection.Connected.PipeSystem
                                    twopipeconnected = twopipeconnected OrElse (TypeOf connection_pipesys Is Pipe AndAlso Not connection.Connection.Diameter = CType(connection_pipesys, Pipe).Diameter)
                                    morethanonenotfitting = morethanonenotfitting OrElse TypeOf connection_pipesys Is Fitting OrElse TypeOf connection_pipesys Is Equipment
                                Next
                            End If

                        End If
                        ' fittingpipesystems is the set the main pass treats as needing a resize,
                        ' and couplingelements the set it reports as blocked.
                        If twopipeconnected Then
                            fittingpipesystems.Add(fittingpsr)
                        End If
                        If morethanonenotfitting Then
                            couplingelements.Add(fittingpsr)
                        End If
                    End If
                End If
            End If
        Next

        ' Collects the couplings removed in each removal pass, so they can be dropped from the
        ' lists after the loop rather than during it.
        Dim radcriticalsizerList As New List(Of PipeSystemReplacer)

        ' A coupling between a pipe and a fitting is removed and its neighbouring fitting queued
        ' for resizing, with one exception. It is kept when the pipe already matches the coupling
        ' end and the fitting is not already queued.
        For Each connectedelement As PipeSystemReplacer In coupling_tryagains
            Dim pipecount As Integer = 0
            Dim fittingcount As Integer = 0
            For Each connection As ConnectionReplacer In connectedelement.Connections
                Dim msys As PipeSystem = connection.Connected.PipeSystem
                If TypeOf msys Is Pipe Then
                    pipecount = 1
                ElseIf TypeOf msys Is Fitting Then
                    fittingcount = 1
                End If
            Next
            ' Again flags: 2 means one side is a pipe and the other a fitting. Couplings between
            ' two pipes or between fittings are not touched.
            If pipecount + fittingcount = 2 Then
                ' Index of the coupling's pipe side, 0 when connection 0 holds a pipe, otherwise
                ' 1. The other side is assumed to be the fitting.
                Dim pipeconnection As Integer = 1
                If TypeOf connectedelement.Connections(0).Connected.PipeSystem Is Pipe Then
                    pipeconnection = 0
                End If
                If connectedelement.Connections(pipeconnection).Connection.Diameter = CType(connectedelement.Connections(pipeconnection).Connected.PipeSystem, Pipe).Diameter Then
                    If fittingpipesystems.Contains(connectedelement.Connections(1 - pipeconnection).Connected) OrElse elbowelements.Contains(connectedelement.Connections(1 - pipeconnection).Connected) Then
                        'nothing
                    Else
                        Continue For
                    End If
                End If

                'Remove the connectedelement
                RemoveCoupling(connectedelement, pipeconnection)
                radcriticalsizerList.Add(connectedelement)
                ' After removal the fitting meets the pipe directly, so it is added to the resize
                ' set unless it is already there.
                If Not fittingpipesystems.Contains(connectedelement.Connections(1 - pipeconnection).Connected) Then
                    fittingpipesystems.Add(connectedelement.Connections(1 - pipeconnection).Connected)
                End If

            End If
        Next
        ' Removed couplings leave fittingList and the retry list. The second identical pass can
        ' then catch couplings whose neighbour was only queued by the first pass.
        For Each psr As PipeSystemReplacer In radcriticalsizerList
            fittingList.Remove(psr)
            coupling_tryagains.Remove(psr)
        Next
        radcriticalsizerList.Clear()
        For Each connectedelement As PipeSystemReplacer In coupling_tryagains
            Dim pipecount As Integer = 0
            Dim fittingcount As Integer = 0
            For Each connection As ConnectionReplacer In connectedelement.Connections
                Dim msys As PipeSystem = connection.Connected.PipeSystem
                If TypeOf msys Is Pipe Then
                    pipecount = 1
                ElseIf TypeOf msys Is Fitting Then
                    fittingcount = 1
                End If
            Next
            If pipecount + fittingcount = 2 Then
                Dim pipeconnection As Integer = 1
                If TypeOf connectedelement.Connections(0).Connected.PipeSystem Is Pipe Then
                    pipeconnection = 0
                End If
                If connectedelement.Connections(pipeconnection).Connection.Diameter = CType(connectedelement.Connections(pipeconnection).Connected.PipeSystem, Pipe).Diameter Then
                    If fittingpipesystems.Contains(connectedelement.Connections(1 - pipeconnection).Connected) OrElse elbowelements.Contains(connectedelement.Connections(1 - pipeconnection).Connected) Then
                        'nothing
                    Else
                        Continue For
                    End If
                End If
                'Remove the connectedelement
                RemoveCoupling(connectedelement, pipeconnection)
                radcriticalsizerList.Add(connectedelement)
                If Not fittingpipesystems.Contains(connectedelement.Connections(1 - pipeconnection).Connected) Then
                    fittingpipesystems.Add(connectedelement.Connections(1 - pipeconnection).Connected)
                End If
            End If
        Next

        ' Couplings removed in the second pass leave fittingList only, because the retry list is
        ' cleared right after.
        For Each psr As PipeSystemReplacer In radcriticalsizerList
            fittingList.Remove(psr)
        Next
        coupling_tryagains.Clear()

        ' A vacuum elbow waiting for its partner, mapped to the type id already chosen for it. The
        ' partner's turn resizes both at once.
        Dim requiredtypeids As New Dictionary(Of PipeSystemReplacer, String)
        ' requiredtypeids_original and resizedteriddict form the batch for one multi-connection
        ' fitting and its chain elbows. The dictionary holds each member's type id and the list
        ' keeps their order.
        Dim requiredtypeids_original As New Dictionary(Of PipeSystemReplacer, String)
        Dim resizedteriddict As New List(Of PipeSystemReplacer)
        ' Reset to four "0" slots, so a fitting resolved in this run never sees diameters from an
        ' earlier run.
        teepluselbows_tee_newdiameters.Clear()
        teepluselbows_tee_newdiameters.Add("0")
        teepluselbows_tee_newdiameters.Add("0")
        teepluselbows_tee_newdiameters.Add("0")
        teepluselbows_tee_newdiameters.Add("0")

        For Each fittingpsr As PipeSystemReplacer In fittingList
            ' Chain members are skipped here. They are resized within their fitting's batch.
            If teeconnelbows.Contains(fittingpsr) Then
                Continue For
            End If

            Dim obj As PipeSystem = fittingpsr.PipeSystem
            If Not obj Is Nothing AndAlso TypeOf obj Is Fitting Then
                If DirectCast(obj, Fitting).System = system__1 OrElse system__1 = PipeSys.Circulate AndAlso DirectCast(obj, Fitting).System = 1 Then
                    Dim morethanonenotfitting As Boolean = False
                    Dim twopipeconnected As Boolean = False
                    Dim fittingelement As Fitting = DirectCast(obj, Fitting)
                    ' The flags from the classification pass are the starting point. Two-ended
                    ' fittings recompute them below.
                    If fittingpipesystems.Contains(fittingpsr) Then
                        twopipeconnected = True
                    End If
                    If couplingelements.Contains(fittingpsr) Then
                        morethanonenotfitting = True
                    End If
                    ' The vacuum coupling test is repeated for RainDrain couplings not already
                    ' collected in cleanerconnectedcouplings.
                    Dim is_vacuumcoupling As Integer = 0
                    If cleanerconnectedcouplings.Contains(fittingpsr) Then
                        is_vacuumcoupling = 1
                    ElseIf system__1 = PipeSys.RainDrain AndAlso TypeOf fittingelement Is Coupling Then
                        Dim vpc As Integer = 0
                        Dim rdc As Integer = 0
                        For Each connection As ConnectionReplacer In fittingpsr.Connections
                            Dim connected_pipesys As PipeSystem = connection.Connected.PipeSystem
                            If TypeOf connected_pipesys Is VacuumPipe Then
                                vpc = 1
                            ElseIf TypeOf connected_pipesys Is RoofDrain Then
                                rdc = 1
                            End If
                        Next
                        If vpc + rdc = 2 Then
                            is_vacuumcoupling = 1
                            twopipeconnected = True
                            morethanonenotfitting = False
                        End If

                    End If
                    Dim is_vacuumelbow As Integer = 0
                    Dim req_dia_vp As String = ""
                    Dim fitting_nr_int As Integer = -1
                    Dim newdiameterrequiredlist As New Dictionary(Of Integer, String)
                    ' A vacuum elbow uses the diameter chosen for its pair. The RainDrain override
                    ' below can replace it.
                    If vacuumelbows.Contains(fittingpsr) Then
                        is_vacuumelbow = 1
                        req_dia_vp = vacuumelbowdic(fittingpsr)
                    End If

                    Try
                        If system__1 = PipeSys.RainDrain AndAlso Not CType(fittinghash(fittingpsr.PipeSystem.Number), FittingTable).reqdiameter = "" Then
                            req_dia_vp = CType(fittinghash(fittingpsr.PipeSystem.Number), FittingTable).reqdiameter
                            Dim vacuumcouplingelbowpipes As New List(Of String)
                            vacuumcouplingelbowpipes = GetVacuumElbowConnectedPipeDiameters(fittingpsr)
                            If Not vacuumcouplingelbowpipes Is Nothing AndAlso vacuumcouplingelbowpipes(0) <> "0" AndAlso vacuumcouplingelbowpipes(0) = vacuumcouplingelbowpipes(1) Then
                                req_dia_vp = vacuumcouplingelbowpipes(0)
                            End If
                            is_vacuumelbow = 1
                            twopipeconnected = True
                            morethanonenotfitting = False

                        End If
                    Catch ex As Exception

                    End Try


                    ' For multi-connection fittings that need resizing, the required diameter is
                    ' the largest end-pipe diameter by numeric value. Example: {0: "90", 1: "110",
                    ' 2: "110"} gives "110", and connection 1 becomes the index passed in
                    ' newdiameterrequiredlist.
                    If fittingpsr.Connections.Count > 2 AndAlso fittingpipesystems.Contains(fittingpsr) Then
                        'feltölteni a dictionary-vel lévő dolgokat
                        Dim inton As New List(Of Double)
                        ' inton and stroometric run in parallel, so the position of the maximum
                        ' number points at its diameter text.
                        Dim stroometric As New List(Of String)
                        For Each diavl As String In fittingpipesystem_indexedrequireddiameter(fittingpsr).Values
                            inton.Add(GetDiameterNum(diavl))
                            stroometric.Add(diavl)
                        Next
                        If inton.Count > 0 Then
                            req_dia_vp = stroometric(inton.IndexOf(Calculations.MaxOfAList(inton, True)))
                            'meghatározzuk a req_dia_vp-vel megyező értékű key-t, azzal írjuk tele az index_required_diameter_listjetet
                            For Each k As Integer In fittingpipesystem_indexedrequireddiameter(fittingpsr).Keys
                                ' The first connection index whose end-pipe diameter text equals
                                ' the chosen one.
                                If fittingpipesystem_indexedrequireddiameter(fittingpsr)(k) = req_dia_vp Then
                                    fitting_nr_int = k
                                    Exit For
                                End If
                            Next
                        End If
                        newdiameterrequiredlist.Add(fitting_nr_int, req_dia_vp)
                    End If

                    ' Set to 1 for a two-ended fitting between equipment and a pipe.
                    ' GetSuitableTypeID receives it as eqcoupling, which keeps such a coupling
                    ' from being removed.
                    Dim fittinginn_fittingout As Integer = 0
                    ' Plain two-ended fittings recompute both flags from their direct neighbours,
                    ' replacing the classification result.
                    If is_vacuumelbow = 0 And is_vacuumcoupling = 0 And fittingpsr.Connections.Count < 3 Then
                        twopipeconnected = False
                        morethanonenotfitting = False
                        For Each connection As ConnectionReplacer In fittingpsr.Connections
                            Dim connected_pipesys As PipeSystem = connection.Connected.PipeSystem
                            twopipeconnected = twopipeconnected OrElse (TypeOf connected_pipesys Is Pipe AndAlso Not connection.Connection.Diameter = CType(connected_pipesys, Pipe).Diameter)
                            morethanonenotfitting = morethanonenotfitting OrElse TypeOf connected_pipesys Is Fitting OrElse TypeOf connected_pipesys Is Equipment
                        Next
                        If twopipeconnected AndAlso fittingpsr.Connections.Count = 2 Then
                            ' A fitting between equipment and a pipe may be resized even though it
                            ' touches equipment, so the blocking flag is cleared.
                            If (TypeOf fittingpsr.Connections(0).Connected.PipeSystem Is Equipment And TypeOf fittingpsr.Connections(1).Connected.PipeSystem Is Pipe) OrElse (TypeOf fittingpsr.Connections(0).Connected.PipeSystem Is Pipe And TypeOf fittingpsr.Connections(1).Connected.PipeSystem Is Equipment) Then
                                morethanonenotfitting = False
                                fittinginn_fittingout = 1
                            End If

                        End If
                    End If

                    If twopipeconnected Then
                        Dim reqdiameters As New ArrayList
                        Dim retstr As String
                        Dim formatstring As String
                        ' A fitting touching another fitting or equipment is reported, and no type
                        ' lookup is done.
                        If morethanonenotfitting Then
                            ErrorToPsr(fittingpsr, doc, "Egymáshoz kapcsolódó idomok nem átméretezhetők")
                            allok = 0
                            If Not httemp.ContainsKey(fittingpsr.Doc) Then httemp.Add(fittingpsr.Doc, fittingpsr.Doc.Name)
                        ElseIf is_vacuumelbow = 0 Then
                            If fittingpsr.Connections.Count > 2 Then
                                ' Required diameters are read by connection index 0 to Count-1, so
                                ' every index must have an end pipe in the map. isRequired is not
                                ' set, so these entries are only scored, never used to filter.
                                For i As Integer = 0 To fittingpipesystem_indexedrequireddiameter(fittingpsr).Count - 1
                                    Dim diameter As New Diameters
                                    diameter.diameter = fittingpipesystem_indexedrequireddiameter(fittingpsr)(i)
                                    reqdiameters.Add(diameter)
                                Next
                            Else
                                For Each connection As ConnectionReplacer In fittingpsr.Connections
                                    If Not connection.Connected Is Nothing Then
                                        Dim diameter As New Diameters
                                        ' The neighbour's diameter at the attached index is taken.
                                        ' It becomes a hard requirement only when the neighbour is
                                        ' equipment or a fitting, because a pipe neighbour could
                                        ' take a coupling instead.
                                        diameter.diameter = connection.Connected.PipeSystem(connection.ConnectedIndex).Diameter
                                        If TypeOf connection.Connected.PipeSystem Is Equipment OrElse TypeOf connection.Connected.PipeSystem Is Fitting Then
                                            diameter.isRequired = True
                                        Else
                                            diameter.isRequired = False
                                        End If
                                        reqdiameters.Add(diameter)
                                    End If
                                Next
                            End If
                        Else
                            ' A vacuum elbow requires the same diameter at both ends.
                            Dim diameter As New Diameters
                            diameter.diameter = req_dia_vp
                            diameter.isRequired = True
                            reqdiameters.Add(diameter)
                            diameter = New Diameters
                            diameter.diameter = req_dia_vp
                            diameter.isRequired = True
                            reqdiameters.Add(diameter)
                        End If

                        If Not morethanonenotfitting Then
                            retstr = "Átméretezési hiba"
                            Dim _typeIDout As String = ""
                            ' GetSuitableTypeID can return False, return the "Removed" marker, or
                            ' return a type id. On False the message is queued and, for a
                            ' multi-connection fitting, a batch starts with an empty id. Resizing
                            ' that batch then reports every member.
                            If GetSuitableTypeID(fittingpsr, reqdiameters, retstr, newdiameterrequiredlist, _typeIDout, is_vacuumelbow, req_dia_vp, is_vacuumcoupling, fittinginn_fittingout) = False Then
                                ErrorToPsr(fittingpsr, doc, retstr)
                                'nincs idom
                                allok = 0
                                If Not httemp.ContainsKey(fittingpsr.Doc) Then httemp.Add(fittingpsr.Doc, fittingpsr.Doc.Name)
                                If teepluselbows_tee.ContainsKey(fittingpsr) Then
                                    requiredtypeids_original.Clear()
                                    resizedteriddict.Clear()
                                    requiredtypeids_original.Add(fittingpsr, _typeIDout)
                                    resizedteriddict.Add(fittingpsr)
                                End If
                            ElseIf _typeIDout = "Removed" Then
                                'ne csináljon semmit
                            Else
                                If is_vacuumelbow = 1 Then
                                    ' The partner elbow is found through two fittinghash lookups:
                                    ' this elbow's partnerelbow number, then that number's psr.
                                    Dim relp As PipeSystemReplacer = CType(fittinghash(CType(fittinghash(fittingpsr.PipeSystem.Number), FittingTable).partnerelbow), FittingTable).psr
                                    ' Only the second elbow of a pair triggers the joint resize.
                                    ' The first is parked in requiredtypeids until then.
                                    If requiredtypeids.ContainsKey(relp) Then
                                        Dim resizedtlist As New List(Of PipeSystemReplacer)
                                        Dim stringlist As New List(Of String)
                                        resizedtlist.Add(relp)
                                        stringlist.Add(requiredtypeids(relp))
                                        resizedtlist.Add(fittingpsr)
                                        stringlist.Add(_typeIDout)
                                        If Not resizeElement(doc, resizedtlist, stringlist) Then
                                            allok = 0
                                        End If
                                    Else
                                        requiredtypeids.Add(fittingpsr, _typeIDout)
                                    End If
                                ElseIf teepluselbows_tee.ContainsKey(fittingpsr) Then
                                    ' Multi-connection fittings are not resized alone. The batch
                                    ' starts with the fitting, and its chain elbows are added
                                    ' below.
                                    requiredtypeids_original.Clear()
                                    resizedteriddict.Clear()
                                    requiredtypeids_original.Add(fittingpsr, _typeIDout)
                                    resizedteriddict.Add(fittingpsr)
                                ElseIf resizeElement(doc, fittingpsr, _typeIDout) = False Then
                                    allok = 0
                                End If
                            End If
                            ' Each chain elbow gets its own type lookup. The end facing the
                            ' fitting must take the fitting's new diameter at that connection. The
                            ' other end prefers the end pipe's diameter. Couplings in the chain
                            ' are not resized.
                            If teepluselbows_tee.ContainsKey(fittingpsr) Then
                                For Each connection As ConnectionReplacer In fittingpsr.Connections
                                    For Each subelbow As PipeSystemReplacer In teepluselbows_tee(fittingpsr)(connection.Connection.Index).Keys
                                        If TypeOf subelbow.PipeSystem Is Elbow Then
                                            newdiameterrequiredlist.Clear()
                                            ' connind is the elbow connection by which the walk
                                            ' entered it, which is the end facing the fitting.
                                            Dim connind As Integer = teepluselbows_tee(fittingpsr)(connection.Connection.Index)(subelbow)
                                            ' Read from the slots GetSuitableTypeID filled for the
                                            ' fitting just resolved. The fitting's lookup must
                                            ' therefore run before its elbows.
                                            Dim newdiam As String = teepluselbows_tee_newdiameters(connection.Connection.Index)
                                            newdiameterrequiredlist.Add(connind, newdiam)

                                            'Business with reqdiameters
                                            reqdiameters.Clear()
                                            Dim _diam As New Diameters
                                            ' Element 0 of reqdiameters describes elbow connection
                                            ' 0, element 1 connection 1. The entry for connind is
                                            ' required to equal newdiam.
                                            If connind = 1 Then
                                                _diam.diameter = fittingpipesystem_indexedrequireddiameter(fittingpsr)(connection.Connection.Index)
                                                _diam.isRequired = False
                                            Else
                                                _diam.diameter = newdiam
                                                _diam.isRequired = True
                                            End If
                                            reqdiameters.Add(_diam)
                                            _diam = New Diameters
                                            If connind = 0 Then
                                                _diam.diameter = fittingpipesystem_indexedrequireddiameter(fittingpsr)(connection.Connection.Index)
                                                _diam.isRequired = False
                                            Else
                                                _diam.diameter = newdiam
                                                _diam.isRequired = True
                                            End If
                                            reqdiameters.Add(_diam)
                                            Dim requiredtypeidretuval As String = ""
                                            formatstring = "Átméretezési hiba"
                                            If GetSuitableTypeID(subelbow, reqdiameters, formatstring, newdiameterrequiredlist, requiredtypeidretuval, is_vacuumelbow, req_dia_vp, is_vacuumcoupling, 0) = False Then
                                                ErrorToPsr(subelbow, doc, formatstring)
                                                allok = 0
                                                If Not httemp.ContainsKey(subelbow.Doc) Then httemp.Add(subelbow.Doc, subelbow.Doc.Name)
                                            End If
                                            ' The elbow joins the batch even when its lookup
                                            ' failed. Its empty id then makes resizeElement report
                                            ' the whole batch.
                                            requiredtypeids_original.Add(subelbow, requiredtypeidretuval)
                                            resizedteriddict.Add(subelbow)
                                        End If
                                    Next
                                Next
                                'here do the re-size of the orig fitting and after that call the reSizeElements method.
                                Dim resizedtlist As New List(Of PipeSystemReplacer)
                                ' The batch keeps insertion order, fitting first, then its elbows
                                ' by connection index.
                                Dim stringlist As New List(Of String)
                                For i As Integer = 0 To resizedteriddict.Count - 1
                                    resizedtlist.Add(resizedteriddict(i))
                                    stringlist.Add(requiredtypeids_original(resizedteriddict(i)))
                                Next
                                If Not resizeElement(doc, resizedtlist, stringlist) Then
                                    allok = 0
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' Queued messages are shown here, after the whole fitting pass. The disconnection the
        ' flush performs therefore never happens during the pass.
        ErrorToPsrFlush()

        ' Outer connections take the diameter of the connection they are attached to. The attached
        ' element is looked up through the document's handle map.
        For Each pconn As PipeSystemReplacer In doc.OuterConns
            Dim oc As OuterConnection = pconn.PipeSystem
            If Not oc Is Nothing Then
                Dim ec As EquipmentConnection = oc.Get_Conns(0)
                If Not ec Is Nothing Then
                    Dim fittingpsr As PipeSystem = doc.PipeSystems(pconn.Handle)(ec.Connected).PipeSystem
                    If Not fittingpsr Is Nothing Then
                        Dim fittingconnection As PipeSystemConnection = fittingpsr.Get_Conns(ec.ConnectedIndex)
                        If Not fittingconnection Is Nothing AndAlso Not fittingconnection.Diameter = ec.Diameter Then
                            ec.SetValue("Diameter", fittingconnection.Diameter)
                            WrapperCache.Instance.Modified(pconn.Doc, ec.Owner)
                        End If
                    End If
                End If
            End If
        Next

        ' Public connections of roof drains take the diameter of an attached pipe. Both sides are
        ' stored only when the diameters differ.
        For Each pconn As PipeSystemReplacer In doc.RoofDrainPublicConnections
            For Each connectionrepl As ConnectionReplacer In pconn.Connections
                If Not connectionrepl Is Nothing AndAlso Not connectionrepl.Connected Is Nothing AndAlso Not connectionrepl.Connected.PipeSystem Is Nothing AndAlso TypeOf connectionrepl.Connected.PipeSystem Is Pipe Then
                    Dim _pipe As Pipe = CType(connectionrepl.Connected.PipeSystem, Pipe)
                    If connectionrepl.Connection.Diameter <> _pipe.Diameter Then
                        connectionrepl.Connection.SetValue("Diameter", _pipe.Diameter)
                        pconn.store()
                        connectionrepl.Connected.store()
                    End If
                End If
            Next
        Next

        ' retval rises only for a fully successful run. On failure, each flagged document's file
        ' name (text after the last backslash) is appended on a new line, once.
        If allok = 1 Then
            retval = retval + 1
        Else
            For Each dr As Autodesk.AutoCAD.ApplicationServices.Document In httemp.Keys
                Dim aslname As String = httemp(dr).ToString
                ' Only the text after the last backslash is kept. Example: "x\y\name" becomes
                ' "name".
                If aslname.Contains("\") Then aslname = aslname.Substring(aslname.LastIndexOf("\") + 1)
                ' Matching between line feeds compares whole lines. A name "plan" is therefore not
                ' taken as already present when docnames holds only "plan2".
                If Not (docnames & vbLf).Contains(vbLf & aslname & vbLf) Then
                    docnames = docnames & vbLf & aslname
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Single-element form: the element and its type id are wrapped into one-item lists for the
    ''' batch overload.
    ''' </summary>
    Private Shared Function resizeElement(ByVal doc As DocumentReplacer, ByVal psr As PipeSystemReplacer, ByVal newtypeid As String) As Boolean
        Dim _tmpL1 As New List(Of PipeSystemReplacer)
        _tmpL1.Add(psr)
        Dim _tmpL2 As New List(Of String)
        _tmpL2.Add(newtypeid)
        Return resizeElement(doc, _tmpL1, _tmpL2)
    End Function

    ''' <summary>
    ''' Replaces a batch of fittings together. Any empty type id fails the whole batch before the
    ''' drawing changes. A single "OK" id skips replacement. Otherwise replacements are built,
    ''' wrappers and links are swapped in, and couplings are inserted where a pipe meets a replaced
    ''' end. Returns True only when every step succeeded.
    ''' </summary>
    Private Shared Function resizeElement(ByVal doc As DocumentReplacer, ByVal li_psr As List(Of PipeSystemReplacer), ByVal li_newtypeid As List(Of String)) As Boolean
        Dim newtypeid As Boolean = True
        For Each _typeid As String In li_newtypeid
            If _typeid = "" Then
                newtypeid = False
            End If
        Next
        If Not newtypeid Then
            For Each _psr As PipeSystemReplacer In li_psr
                ErrorToPsr(_psr, doc, "Nem található megfelelő idom")
                If Not httemp.ContainsKey(_psr.Doc) Then httemp.Add(_psr.Doc, _psr.Doc.Name)
            Next
            Return False
        End If
        ' InnerReplaceFittings receives the fittings and the type ids in the same order, and
        ' li_success is read back by the same index.
        Dim li_fitting As New List(Of Fitting)
        For i As Integer = 0 To li_psr.Count - 1
            li_fitting.Add(li_psr(i).PipeSystem)
        Next
        Dim li_success As New List(Of Boolean)
        Dim neweles As List(Of Fitting) = Nothing

        Dim caneinl As Integer = 0
        ' "OK" comes from GetSuitableTypeID when trycoupling is set. The fitting stays, and only
        ' the coupling insertion below applies.
        If li_psr.Count = 1 And li_newtypeid(0) = "OK" Then
            caneinl = 1
        Else
            neweles = DrawingManager.InnerReplaceFittings(li_fitting, li_newtypeid, li_psr(0).Doc, li_success)
        End If
        ' No replacement list means the whole batch failed. Messages with the prefix are shown on
        ' the element itself by ErrorToPsrFlush.
        If neweles Is Nothing AndAlso caneinl = 0 Then
            'hiba üzenet.
            For Each _psr As PipeSystemReplacer In li_psr
                ErrorToPsr(_psr, doc, "DirecmalvNem található megfelelő idom")
                If Not httemp.ContainsKey(_psr.Doc) Then httemp.Add(_psr.Doc, _psr.Doc.Name)
            Next
            Return False
        End If
        For i As Integer = 0 To li_psr.Count - 1
            ' A member that could not be placed is reported, but the other members are still
            ' swapped in.
            If caneinl = 0 AndAlso Not li_success(i) Then
                newtypeid = False
                ErrorToPsr(li_psr(i), doc, "DirecmalvAz új idom nem beilleszthető. Lehet, hogy nincs elég hely.")
                If Not httemp.ContainsKey(li_psr(i).Doc) Then httemp.Add(li_psr(i).Doc, li_psr(i).Doc.Name)
            End If
            If Not neweles Is Nothing AndAlso Not neweles(i) Is Nothing AndAlso caneinl = 0 Then
                doc.ReplaceWrapper(li_psr(i), neweles(i))
            End If
        Next
        ' Wrappers for the whole batch are replaced before any member's connections are rewired.
        For i As Integer = 0 To li_psr.Count - 1
            If caneinl = 0 AndAlso Not neweles Is Nothing AndAlso Not neweles(i) Is Nothing Then
                doc.ReplaceWrapper_Conns(li_psr(i), neweles(i))
            End If
        Next
        For i As Integer = 0 To li_psr.Count - 1

            For Each connection As ConnectionReplacer In li_psr(i).Connections
                If Not connection.Connected Is Nothing AndAlso TypeOf connection.Connected.PipeSystem Is Pipe Then
                    Dim _newcoupling As Coupling = Nothing
                    ' Each connection attached to a pipe goes through InsertCoupling. Failure is
                    ' reported, and a coupling that was created is registered with the document.
                    Dim success As Boolean = DrawingManager.InsertCoupling(connection.Connected.PipeSystem, connection.ConnectedIndex, connection.Connected.Doc, _newcoupling)
                    If Not success Then
                        newtypeid = False
                        ErrorToPsr(li_psr(i), doc, "Szűkítő beillesztése szükséges, de nem sikerült. Lehet, hogy nincs elég hely, vagy nincs megfelelő szűkítő.")
                        If Not httemp.ContainsKey(li_psr(i).Doc) Then httemp.Add(li_psr(i).Doc, li_psr(i).Doc.Name)
                    ElseIf Not _newcoupling Is Nothing Then
                        doc.InsertCoupling(li_psr(i), _newcoupling)
                    End If
                End If
            Next
        Next
        ' False if any id was empty, any member could not be placed, or any coupling insertion
        ' failed.
        Return newtypeid
    End Function

    ''' <summary>
    ''' Looks up catalogue candidates for the fitting's type and family. typeIDs and one diameter
    ''' list per connection run in parallel, so row k describes candidate k. Candidates that miss a
    ''' required diameter are dropped, and the remaining ones are scored. A coupling whose two pipes
    ''' already match is removed instead and "Removed" is returned.
    ''' </summary>
    Private Shared Function GetSuitableTypeID(ByVal psr As PipeSystemReplacer, ByVal reqDiameters As ArrayList, ByRef retstring As String, ByVal newdiameterrequiredlist As Dictionary(Of Integer, String), ByRef rettid As String, Optional ByVal tryelbow As Integer = 0, Optional ByVal newdia As String = "", Optional ByVal trycoupling As Integer = 0, Optional ByVal eqcoupling As Integer = 0) As Boolean
        ' Cleared first, so every False return leaves an empty id. resizeElement treats an empty
        ' id as no suitable fitting.
        rettid = ""
        Dim _fitting As Fitting = psr.PipeSystem
        If _fitting Is Nothing Then
            Return False
        End If
        Dim elementList As New ArrayList
        Dim soilcalc As New SoilCalc
        Dim typeIDs As New ArrayList
        Dim diameters1 As New ArrayList
        Dim diameters2 As New ArrayList
        Dim diameters3 As New ArrayList
        Dim diameters4 As New ArrayList
        Dim suitableIndex As Integer = -1

        'ArrayList felepitese: Sorok fittingnak megfelelo sorrendben.
        Dim fittingtypename As String = _fitting.GetType().Name
        ' The run-time type name picks the lookup. A type name not listed here leaves elementList
        ' empty.
        Select Case fittingtypename
            Case "Plug"
                soilcalc.GetFit1FittingsDiametersConns(_fitting.GetType().Name.ToLower(), _fitting.Family, typeIDs, diameters1, _fitting.Connectivity0)
                elementList.Add(diameters1)
            Case "Coupling", "ShortCoupling", "LongCoupling", "CleanerCoupling"
                ' With trycoupling set, no catalogue lookup is done for couplings, and the
                ' selection below is skipped.
                If trycoupling = 0 Then
                    ' eqcoupling marks a coupling between equipment and a pipe. Such a coupling is
                    ' never removed, even when diameters match.
                    If eqcoupling = 0 Then
                        Dim _pt0 As Pipe = psr.Connections(1).Connected.PipeSystem
                        Dim _pt1 As Pipe = psr.Connections(0).Connected.PipeSystem
                        If Not _pt0 Is Nothing And Not _pt1 Is Nothing Then
                            ' Both neighbours are read as pipes. Equal diameters make the coupling
                            ' unnecessary, so it is removed with connection 0 as the pipe side.
                            If _pt0.Diameter = _pt1.Diameter Then
                                Try
                                    RemoveCoupling(psr, 0)
                                Catch ex As Exception
                                    Return False
                                End Try
                                rettid = "Removed"
                                Return True
                            End If
                        End If
                    End If
                    ' 1000 is passed where angled types pass an angle. Valves and the second angle
                    ' of a Tee get the same constant.
                    soilcalc.GetFit2FittingsDiametersConns(_fitting.GetType().Name.ToLower(), _fitting.Family, 1000, typeIDs, diameters1, diameters2, _fitting.Connectivity0, DirectCast(_fitting, Coupling).Connectivity1, Nothing)
                    elementList.Add(diameters1)
                    elementList.Add(diameters2)
                End If
            Case "Elbow"
                soilcalc.GetFit2FittingsDiametersConns(_fitting.GetType().Name.ToLower(), _fitting.Family, DirectCast(_fitting, Elbow).Angle, typeIDs, diameters1, diameters2, _fitting.Connectivity0, DirectCast(_fitting, Elbow).Connectivity1, newdiameterrequiredlist)
                'tovabbi mukvet kell vegezni
                If tryelbow = 1 Then
                    ' For a vacuum elbow the candidates shrink to one row whose first diameter
                    ' equals newdia, and both ends are forced to newdia. The last matching row
                    ' wins. With no match the id stays empty, and resizeElement later reports no
                    ' fitting.
                    Dim _tid As String = ""
                    For i As Integer = 0 To diameters1.Count - 1
                        If diameters1(i).ToString = newdia Then
                            _tid = typeIDs(i).ToString
                        End If
                    Next
                    diameters1.Clear()
                    diameters1.Add(newdia)
                    diameters2.Clear()
                    diameters2.Add(newdia)
                    typeIDs.Clear()
                    typeIDs.Add(_tid)
                End If
                elementList.Add(diameters1)
                elementList.Add(diameters2)
            Case "Valve"
                soilcalc.GetFit2FittingsDiametersConns(_fitting.GetType().Name.ToLower(), _fitting.Family, 1000, typeIDs, diameters1, diameters2, _fitting.Connectivity0, DirectCast(_fitting, Valve).Connectivity1, Nothing)
                elementList.Add(diameters1)
                elementList.Add(diameters2)
            Case "WallPiece"
                soilcalc.GetFit2FittingsDiametersConns(_fitting.GetType().Name.ToLower(), _fitting.Family, DirectCast(_fitting, WallPiece).Angle, typeIDs, diameters1, diameters2, _fitting.Connectivity0, DirectCast(_fitting, WallPiece).Connectivity1, Nothing)
                elementList.Add(diameters1)
                elementList.Add(diameters2)
            Case "Y"
                soilcalc.GetFit3FittingsDiametersConns(_fitting.GetType().Name.ToLower(), _fitting.Family, DirectCast(_fitting, Y).Angle0, DirectCast(_fitting, Y).Angle1, typeIDs, diameters1, diameters2, diameters3, DirectCast(_fitting, Tee).Connectivity0, DirectCast(_fitting, Tee).Connectivity1, DirectCast(_fitting, Tee).Connectivity2, newdiameterrequiredlist)
                elementList.Add(diameters1)
                elementList.Add(diameters2)
                elementList.Add(diameters3)
            Case "Tee"
                soilcalc.GetFit3FittingsDiametersConns(_fitting.GetType().Name.ToLower(), _fitting.Family, DirectCast(_fitting, Tee).Angle, 1000, typeIDs, diameters1, diameters2, diameters3, DirectCast(_fitting, Tee).Connectivity0, DirectCast(_fitting, Tee).Connectivity1, DirectCast(_fitting, Tee).Connectivity2, newdiameterrequiredlist)
                elementList.Add(diameters1)
                elementList.Add(diameters2)
                elementList.Add(diameters3)
            Case "Cross"
                soilcalc.GetFit4FittingsDiametersConns(_fitting.GetType().Name.ToLower(), _fitting.Family, DirectCast(_fitting, Cross).Angle0, DirectCast(_fitting, Cross).Angle1, DirectCast(_fitting, Cross).Angle2, typeIDs, diameters1, diameters2, diameters3, diameters4, _fitting.Connectivity0, DirectCast(_fitting, Cross).Connectivity1, DirectCast(_fitting, Cross).Connectivity2, DirectCast(_fitting, Cross).Connectivity3, newdiameterrequiredlist)
                elementList.Add(diameters1)
                elementList.Add(diameters2)
                elementList.Add(diameters3)
                elementList.Add(diameters4)
        End Select

        'Itt kell kivalasztani a legmegfelelobb idomot
        If trycoupling = 0 Then
            ' Vacuum elbows skip the filter, because their single row is already fixed.
            If Not tryelbow = 1 Then
                delReqButNotEqualItems(reqDiameters, elementList, typeIDs)
            End If
            ' Leaves suitableIndex at -1 when no candidate scores at least 1 after rounding.
            findSuitableItemIndex(reqDiameters, elementList, suitableIndex)
        Else
            ' trycoupling bypasses selection and always succeeds with index 0.
            suitableIndex = 0
        End If

        ' Set before the outcome is known, so any message the caller passed in is replaced on
        ' every path from here.
        retstring = "Nem található megfelelő idom"

        If Not suitableIndex > -1 Then
            'Nincs idom
            Return False

        Else
            If trycoupling = 0 Then
                rettid = typeIDs(suitableIndex).ToString
                ' For multi-connection fittings the chosen row's diameters are published by
                ' connection index. writeHash reads them when sizing the elbows chained to this
                ' fitting. Slots above the connection count keep earlier values.
                If _fitting.ConnectionCount > 2 Then
                    For i As Integer = 0 To elementList.Count - 1
                        teepluselbows_tee_newdiameters(i) = CStr(CType(elementList(i), ArrayList)(suitableIndex))
                    Next
                End If
            Else
                rettid = "OK"
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Scores each candidate row against the required diameters. An exact text match adds 10, any
    ''' other diameter adds its rankDiameter score. Example: required "110" and "90" with column
    ''' sizes 75, 90 and 110. Row ("110","110") gets 10+5 = 15, row ("110","90") gets 20, so the
    ''' second wins.
    ''' </summary>
    Private Shared Sub findSuitableItemIndex(ByVal reqDiameters As ArrayList, ByVal availableItems As ArrayList, ByRef suitable As Integer)
        Dim wght As Integer
        Dim weights As New ArrayList
        ' One weight per row of the first column. The other columns have the same row count,
        ' because delReqButNotEqualItems removes rows from all columns together.
        For i As Integer = 0 To DirectCast(availableItems(0), ArrayList).Count - 1
            weights.Insert(i, 0.0)
        Next
        ' reqDiameters must not outnumber the columns. Requirement j is scored against column j,
        ' the fitting's connection j.
        For j As Integer = 0 To reqDiameters.Count - 1
            Dim reqdiam As Diameters = reqDiameters(j)
            Dim pipes As ArrayList = availableItems(j)
            For k As Integer = 0 To pipes.Count - 1
                If pipes(k).ToString = reqdiam.diameter Then
                    If CDbl(weights(k)) <> -1 Then
                        weights(k) = CDbl(weights(k)) + 10
                    End If
                Else
                    weights(k) = CDbl(weights(k)) + rankDiameter(GetDiameterNum(reqdiam.diameter), GetDiameterNum(pipes(k).ToString), pipes)
                End If
            Next
        Next

        wght = 0
        suitable = -1
        For i As Integer = 0 To weights.Count - 1
            ' Totals are rounded to integers before comparing, and the best must beat 0. A row
            ' scoring below 0.5 can never win, and on a tie the lower index stays.
            If wght < Convert.ToInt32(weights(i)) Then
                wght = Convert.ToInt32(weights(i))
                suitable = i
            End If
        Next
    End Sub

    Private Shared Function convertArrayToDouble(ByVal list As ArrayList) As ArrayList
        Dim newlist As New ArrayList
        For i As Integer = 0 To list.Count - 1
            Dim strnum As String = list(i).ToString
            newlist.Add(GetDiameterNum(strnum))
        Next
        Return newlist
    End Function

    Private Shared Function getClosestDiameter(ByVal diameter As Double, ByVal diamList As ArrayList) As Double
        Dim returner As Double = 0
        Dim sortedlist As ArrayList = CType(diamList.Clone, ArrayList)
        sortedlist.Sort()

        If CDbl(sortedlist(sortedlist.Count - 1)) <= diameter Then
            Return CDbl(sortedlist(sortedlist.Count - 1))
        End If
        For Each pdiameter As Double In sortedlist
            If pdiameter = diameter Then
                Return diameter
            ElseIf pdiameter > diameter Then
                Return pdiameter
            End If
        Next
        Return returner
    End Function

    ''' <summary>
    ''' Scores how far a candidate diameter is from the ideal one in the sorted catalogue column.
    ''' The ideal is the smallest size not below the requirement, or one step past the end if all
    ''' are smaller. The result is 10/(steps+1): 10 at the ideal size, 5 one step away, about 3.33
    ''' two steps away.
    ''' </summary>
    Private Shared Function rankDiameter(ByVal reqDiam As Double, ByVal actDiam As Double, ByVal diamList As ArrayList) As Double
        Dim itemCount, actItem As Integer
        Dim sortedlist As New ArrayList
        Dim tempdouble As Double
        Dim tempstring As String
        ' Duplicate diameters are collapsed, so distance counts distinct sizes, not rows.
        For Each tempstring In diamList
            tempdouble = GetDiameterNum(tempstring)
            If sortedlist.IndexOf(tempdouble) = -1 Then sortedlist.Add(tempdouble)
        Next
        sortedlist.Sort()
        itemCount = sortedlist.Count
        ' Example: sizes 75, 90 and 110 with a requirement of 100. The ideal index is 2 (110), so
        ' 90 at index 1 scores 5.
        For i As Integer = 0 To sortedlist.Count - 1
            If Convert.ToDouble(sortedlist(i)) >= reqDiam Then
                itemCount = i
                Exit For
            End If
        Next
        ' A diameter missing from the column gets index -1, so its distance is measured from just
        ' before the first entry.
        actItem = sortedlist.IndexOf(actDiam)

        Return Convert.ToDouble(10 / (Math.Abs(itemCount - actItem) + 1))
    End Function

    Private Shared Sub getConnectedDiameter(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal connection As PipeSystemConnection, ByRef diameters As ArrayList, ByRef fittings As ArrayList)
        Dim remainingList As New Stack
    End Sub

    ''' <summary>
    ''' Removes every candidate row whose diameter at a required connection differs from the
    ''' requirement. The row goes from each column and from typeids, so the lists stay parallel for
    ''' findSuitableItemIndex.
    ''' </summary>
    Private Shared Sub delReqButNotEqualItems(ByVal reqDiameters As ArrayList, ByRef availableItems As ArrayList, ByRef typeids As ArrayList)
        For i As Integer = 0 To reqDiameters.Count - 1
            Dim reqdiam As Diameters = reqDiameters(i)
            If reqdiam.isRequired Then
                Dim pipes As ArrayList = availableItems(i)
                ' Indexes are collected in ascending order before anything is removed. delindex
                ' shifts each later index by the count already removed. Example: rows 1 and 3
                ' become RemoveAt(1) and then RemoveAt(2).
                Dim typeIDsToBeRemoved As New List(Of Integer)
                For j As Integer = 0 To pipes.Count - 1
                    If Not pipes(j).ToString = reqdiam.diameter Then
                        typeIDsToBeRemoved.Add(j)
                    End If
                Next
                Dim delindex As Integer = 0
                For Each j As Integer In typeIDsToBeRemoved
                    For k As Integer = 0 To reqDiameters.Count - 1
                        ' Only the first reqDiameters.Count columns are trimmed, one per required
                        ' diameter.
                        DirectCast(availableItems(k), ArrayList).RemoveAt(j - delindex)
                    Next
                    typeids.RemoveAt(j - delindex)
                    delindex = delindex + 1
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removes a two-ended coupling. pipeconn is the side attached to a pipe, which gets stretched.
    ''' The far side may be any element. Both neighbours are relinked to each other in the stored
    ''' values and in the replacer objects, the pipe is stretched to the coupling's far end, both
    ''' are stored, and the coupling is erased.
    ''' </summary>
    Private Shared Sub RemoveCoupling(ByVal psr As PipeSystemReplacer, ByVal pipeconn As Integer)
        Dim fittingelement As Fitting = psr.PipeSystem
        Dim pipe0 As Pipe = psr.Connections(pipeconn).Connected.PipeSystem
        Dim pipe1 As PipeSystem = psr.Connections(1 - pipeconn).Connected.PipeSystem
        If Not pipe0 Is Nothing And Not pipe1 Is Nothing And Not fittingelement Is Nothing Then
            ' Stored links swap: each neighbour now names the other's handle and the connection
            ' index it used on the coupling.
            pipe0.Get_Conns(psr.Connections(pipeconn).ConnectedIndex).SetValue("Connected", pipe1.Handle.Value)
            pipe0.Get_Conns(psr.Connections(pipeconn).ConnectedIndex).SetValue("ConnectedIndex", psr.Connections(1 - pipeconn).ConnectedIndex)
            pipe1.Get_Conns(psr.Connections(1 - pipeconn).ConnectedIndex).SetValue("Connected", pipe0.Handle.Value)
            pipe1.Get_Conns(psr.Connections(1 - pipeconn).ConnectedIndex).SetValue("ConnectedIndex", psr.Connections(pipeconn).ConnectedIndex)
            ' The replacer graph is updated to match, so writeHash's later walks see the new
            ' neighbours without reloading. The Connection objects are refreshed from the pipes.
            psr.Connections(pipeconn).Connected.Connections(psr.Connections(pipeconn).ConnectedIndex).Connected = psr.Connections(1 - pipeconn).Connected
            psr.Connections(pipeconn).Connected.Connections(psr.Connections(pipeconn).ConnectedIndex).ConnectedIndex = psr.Connections(1 - pipeconn).ConnectedIndex
            psr.Connections(pipeconn).Connected.Connections(psr.Connections(pipeconn).ConnectedIndex).Connection = pipe0.Get_Conns(psr.Connections(pipeconn).ConnectedIndex)
            psr.Connections(1 - pipeconn).Connected.Connections(psr.Connections(1 - pipeconn).ConnectedIndex).Connected = psr.Connections(pipeconn).Connected
            psr.Connections(1 - pipeconn).Connected.Connections(psr.Connections(1 - pipeconn).ConnectedIndex).ConnectedIndex = psr.Connections(pipeconn).ConnectedIndex
            psr.Connections(1 - pipeconn).Connected.Connections(psr.Connections(1 - pipeconn).ConnectedIndex).Connection = pipe1.Get_Conns(psr.Connections(1 - pipeconn).ConnectedIndex)

            ' If the pipe meets the coupling at its connection 0, the start point moves to the
            ' coupling's far end. Otherwise the end point moves and the start stays.
            If psr.Connections(pipeconn).ConnectedIndex = 0 Then
                pipe0.Transform(psr.Connections(1 - pipeconn).Connection.Point, pipe0.Get_Conns(1).Point, psr.Doc)
            Else
                pipe0.Transform(pipe0.Get_Conns(0).Point, psr.Connections(1 - pipeconn).Connection.Point, psr.Doc)
            End If
            psr.Connections(pipeconn).Connected.store()
            psr.Connections(1 - pipeconn).Connected.store()
            ' Erased only after both neighbours were stored with their new links.
            fittingelement.EraseWithoutConnections(psr.Doc)
        End If
    End Sub

    ''' <summary>
    ''' Nothing is shown here. The message waits in the shared queue until ErrorToPsrFlush after the
    ''' fitting pass.
    ''' </summary>
    Private Shared Sub ErrorToPsr(ByVal psr As PipeSystemReplacer, ByVal doc As DocumentReplacer, ByVal errorstring As String)
        errorelements.Add(psr)
        errordocs.Add(doc)
        errorstrings.Add(errorstring)
    End Sub

    ''' <summary>
    ''' Shows each queued message. A message with the prefix is shown once on the element with the
    ''' prefix cut off. Each connection whose diameter differs from its partner's, or that has no
    ''' partner, is marked and disconnected on both sides. If neither applies, a generic message
    ''' goes on the element.
    ''' </summary>
    Private Shared Sub ErrorToPsrFlush()
        For i As Integer = 0 To errorelements.Count - 1
            Dim psr As PipeSystemReplacer = errorelements(i)
            Dim doc As DocumentReplacer = errordocs(i)
            Dim errstr As String = errorstrings(i)
            Dim noout As Boolean = False
            If errstr.StartsWith("Direcmalv") Then
                ' The 9 characters cut off are exactly the length of the prefix tested above.
                errstr = errstr.Substring(9)
                doc.showError(psr, errstr)
                noout = True
            End If
            For Each connection As ConnectionReplacer In psr.Connections
                If Not connection.Connection Is Nothing Then
                    ' Connections whose diameter agrees with the attached connection are left
                    ' connected and unmarked.
                    If Not connection.Connected Is Nothing AndAlso Not connection.Connected.Connections(connection.ConnectedIndex) Is Nothing AndAlso Not connection.Connected.Connections(connection.ConnectedIndex).Connection Is Nothing AndAlso connection.Connection.Diameter = connection.Connected.Connections(connection.ConnectedIndex).Connection.Diameter Then
                        Continue For
                    End If
                    ' The mark comes before the disconnection, so it is placed at a point that
                    ' still belongs to the mismatched link.
                    doc.showError(psr, connection.Connection.Point, errstr)
                    noout = True
                    connection.Connection.SetValue("Connected", Nothing)
                    connection.Connection.SetValue("ConnectedIndex", -1)
                    psr.store()
                    ' The partner side is cleared and stored only when it can be reached. The
                    ' element's own side is cleared regardless.
                    If Not connection.Connected Is Nothing AndAlso Not connection.Connected.Connections(connection.ConnectedIndex) Is Nothing AndAlso Not connection.Connected.Connections(connection.ConnectedIndex).Connection Is Nothing Then
                        connection.Connected.Connections(connection.ConnectedIndex).Connection.SetValue("Connected", Nothing)
                        connection.Connected.Connections(connection.ConnectedIndex).Connection.SetValue("ConnectedIndex", -1)
                        connection.Connected.store()
                    End If
                End If
            Next
            ' Covers a queued element whose connections all match. It still gets a message on the
            ' element.
            If Not noout Then
                doc.showError(psr, "Egymáshoz kapcsolódó idomok nem átméretezhetők")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns two diameter slots filled with the diameters of vacuum pipes found around an elbow,
    ''' the first one found in slot 0 and any later one in slot 1. A pipe counts when reached
    ''' directly, through a coupling, through an element followed by a coupling with exactly one
    ''' other neighbour, or through a neighbouring elbow.
    ''' </summary>
    Private Shared Function GetVacuumElbowConnectedPipeDiameters(ByVal psr As PipeSystemReplacer) As List(Of String)
        ' "0" marks an empty slot. Callers use the result only when slot 0 is filled and both
        ' slots are equal.
        Dim vacuumelbowpipediameters As New List(Of String)
        vacuumelbowpipediameters.Add("0")
        vacuumelbowpipediameters.Add("0")
        For Each conn As ConnectionReplacer In psr.Connections
            Dim _fittingpsr As PipeSystem = conn.Connected.PipeSystem
            ' The third case reads past a non-coupling neighbour. Its far side must be a coupling
            ' that is linked back to it and has exactly one other neighbour, and that neighbour
            ' must be a vacuum pipe.
            If TypeOf _fittingpsr Is VacuumPipe OrElse (TypeOf _fittingpsr Is Coupling AndAlso TypeOf conn.Connected.Connections(1 - conn.Connection.ConnectedIndex).Connected.PipeSystem Is VacuumPipe) OrElse (Not TypeOf _fittingpsr Is Coupling AndAlso TypeOf conn.Connected.Connections(1 - conn.Connection.ConnectedIndex).Connected.PipeSystem Is Coupling AndAlso NextElementIfExists(conn.Connected, conn.Connected.Connections(1 - conn.Connection.ConnectedIndex).Connected).Count = 1 AndAlso TypeOf NextElementIfExists(conn.Connected, conn.Connected.Connections(1 - conn.Connection.ConnectedIndex).Connected)(0).PipeSystem Is VacuumPipe) Then
                Dim _vp As VacuumPipe
                If TypeOf _fittingpsr Is VacuumPipe Then
                    _vp = _fittingpsr
                ElseIf TypeOf conn.Connected.Connections(1 - conn.Connection.ConnectedIndex).Connected.PipeSystem Is VacuumPipe Then
                    _vp = conn.Connected.Connections(1 - conn.Connection.ConnectedIndex).Connected.PipeSystem
                Else
                    _vp = NextElementIfExists(conn.Connected, conn.Connected.Connections(1 - conn.Connection.ConnectedIndex).Connected)(0).PipeSystem
                End If
                ' A third pipe found would overwrite slot 1, so only the first and last pipes
                ' found are kept.
                If vacuumelbowpipediameters(0) = "0" Then
                    vacuumelbowpipediameters(0) = _vp.Diameter
                Else
                    vacuumelbowpipediameters(1) = _vp.Diameter
                End If
            ElseIf TypeOf _fittingpsr Is Elbow Then
                ' A neighbouring elbow is searched one level deeper at each of its connections,
                ' for vacuum pipes reached directly or through a coupling.
                For Each _conn As ConnectionReplacer In conn.Connected.Connections
                    Dim _fittingpsr2 As PipeSystem = _conn.Connected.PipeSystem
                    If TypeOf _fittingpsr2 Is VacuumPipe OrElse (TypeOf _fittingpsr2 Is Coupling AndAlso TypeOf _conn.Connected.Connections(1 - _conn.Connection.ConnectedIndex).Connected.PipeSystem Is VacuumPipe) Then
                        Dim _vp As VacuumPipe
                        If TypeOf _fittingpsr2 Is VacuumPipe Then
                            _vp = _fittingpsr2
                        Else
                            _vp = _conn.Connected.Connections(1 - _conn.Connection.ConnectedIndex).Connected.PipeSystem
                        End If
                        If vacuumelbowpipediameters(0) = "0" Then
                            vacuumelbowpipediameters(0) = _vp.Diameter
                        Else
                            vacuumelbowpipediameters(1) = _vp.Diameter
                        End If
                    End If
                Next

            End If
        Next
        Return vacuumelbowpipediameters
    End Function

    ''' <summary>
    ''' Returns the neighbours of secondpsr other than firstpsr, but only when secondpsr is actually
    ''' connected to firstpsr. Example: a coupling between elbow E and pipe P gives [P] for E and an
    ''' empty list for any other element.
    ''' </summary>
    Private Shared Function NextElementIfExists(ByVal firstpsr As PipeSystemReplacer, ByVal secondpsr As PipeSystemReplacer) As List(Of PipeSystemReplacer)
        Dim psrlist As New List(Of PipeSystemReplacer)
        Dim firstpsrconnectivity As Integer = 0
        For Each conn As ConnectionReplacer In secondpsr.Connections
            If conn.Connected.Equals(firstpsr) Then
                firstpsrconnectivity = 1
            Else
                psrlist.Add(conn.Connected)
            End If
        Next
        ' Without a link back to firstpsr the collected neighbours are discarded. The caller's
        ' test for exactly one neighbour then fails.
        If firstpsrconnectivity = 0 Then
            psrlist.Clear()
        End If
        Return psrlist
    End Function

End Class

End Namespace
