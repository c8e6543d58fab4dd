' Tallies a bill of materials for one pipe system by walking the document's elements and adding
' their lengths, piece counts and fitting details into the collections passed by reference. For
' the HS system it first collects wall and ceiling pipes from the document's dry/wet groups. It
' then dispatches on each element's type: pipes, dry/wet panel groups, fittings, equipment
' fittings (manifolds and transfer boxes), floor heating areas and roof drains. Pipe handles seen
' while processing RainDrain are kept in a local list, and a final pass over the document's
' fixholds uses that list to count fixings per diameter. Option Compare Text makes every string =
' and <> in the file case-insensitive, including the checks against "" and "76.1".
Option Compare Text

Imports WeltaVex.Objects

''' <summary>
''' Holds no state of its own. Every total lives in the collections the caller supplies, so a second
''' call with the same collections adds onto the earlier counts rather than replacing them.
''' </summary>
Public Class ListOfResources_CollectElement
    'třída získává z elementu, který je typu PipeSystemReplacer, jeho délku, počet průchodek atd.
    'odděleno zde, abychom to mohli volat z více míst kódu
    'vstupní parametry:
    ' p_Doc - dokument do kterého chci vykreslit soupis či ocenění
    ' p_system - systém ze kterého chci vykreslit soupis či ocenění
    ' p_wrs - seznam prvků v aktuálním dokumentu, které je potřeba k soupisu či ocenění zpracovat
    ' p_checkedelements - seznam prvků, které již byly zahrnuty do soupisu či ocenění, je to dáno tím, že prvek může mít více koncových bodů, tomu je potřeba předejít
    ' p_pipes - seznam obsahující trubky, rozdělený podle výrobce a DN systém
    ' p_eqfittings - seznam obsahující EQFittings
    ' p_slabpipes - seznam obsahující trubky ve stropě
    ' p_wallpipes - seznam trubek ve stěně
    ' p_wallelementpipes - seznam trubek v nosných stěnách
    ' p_slabelementpipes - seznam trubek ve stropě obecně
    ' p_floorheatingpipes - seznam trubek soustav na podlahové vytápění/chlazení
    ' p_fittings - seznam fittingů
    ' p_fittings_data - formátované informace o fittingech, využijeme při kreslení a to kvůli textům v KL apod.
    ' p_floorheatingfixes - údaje o kotvení
    ' p_floorheatingmanifoldboxes - informace o boxech
    ' p_floorheatingmanifoldmixings - informace o mísících
    ' p_Slab16Elements - seznam Slab16 prvků DRY Prvky
    ' p_dryelements - položky u stěn "Suché systémy"
    ' p_InduSoilElements - seznam prvků Průmyslové podlahové vytápění v zemi
    ' p_euroconus_elements - seznam bloků EUROCONUS
    'p_RainAndRoofDrainsFittinglist = list tvarovek na odpadu RainAndRoofDrains
    'p_RainAndRoofDrainsPipeslist = list trubek na odpadu RainAndRoofDrains
    'p_RainAndRoofDrainsMaterial = materiál pro RainAndRoofDrains

    Public Shared Function CollectElement(ByRef p_Doc As DocumentReplacer, p_system As PipeSys,
                                          p_wrs As List(Of PipeSystemReplacer),
                                          ByRef p_checkedelements As List(Of PipeSystemReplacer),
                                          p_pipes As Hashtable,
                                          ByRef p_eqfittings As Hashtable,
                                          ByRef p_slabpipes As Hashtable,
                                          ByRef p_wallpipes As Hashtable,
                                          ByRef p_wallelementpipes As Dictionary(Of String, Dictionary(Of String, Double)),
                                          ByRef p_slabelementpipes As Dictionary(Of String, Dictionary(Of String, Double)),
                                          ByRef p_floorheatingpipes As Hashtable,
                                          ByRef p_floorheatingpipes_Industrial As Hashtable,
                                          ByRef p_fittings As Dictionary(Of String, Dictionary(Of String, Integer)),
                                          ByRef p_fittings_data As Dictionary(Of String, List(Of String)),
                                          ByRef p_floorheatingfixes As Dictionary(Of String, Double),
                                          ByRef p_floorheatingmanifoldboxes As Dictionary(Of Integer, Integer),
                                          ByRef p_floorheatingmanifoldmixings As Dictionary(Of Integer, Integer),
                                          ByRef p_Slab16Elements As Dictionary(Of String, Integer),
                                          ByRef p_dryelements As Dictionary(Of String, Integer),
                                          ByRef p_InduSoilElements As List(Of PipeSystemReplacer),
                                          ByRef p_euroconus_elements As Dictionary(Of Integer, Dictionary(Of String, Integer)),
                                          ByRef p_wetelements1 As List(Of String()),
                                          ByRef p_wetelements2 As Double,
                                          ByRef p_wetfastenings As Double,
                                          ByRef p_RainAndRoofDrainsFittinglist As List(Of PipeSystemReplacer),
                                          ByRef p_RainAndRoofDrainsPipeslist As Dictionary(Of String, Double),
                                          ByRef p_RainAndRoofDrainsMaterial As RainAndRoofDrainsMaterial) As Boolean


        'u systému HS se nejprve posbírají trubky ve stěnách a stropech (p_slabpipes, p_wallpipes)
        If p_system = PipeSys.HS Then

            ' HS gets this pre-pass over every dry/wet group in the document. WallPipeCollecting
            ' also receives p_checkedelements, which the main loop below consults to skip elements
            ' already handled.
            For Each wr In p_Doc.DryWetGroupList
                ListOfResources_WallPipes.WallPipeCollecting(p_system, wr, p_slabpipes, p_wallpipes, p_checkedelements, 0, Nothing)
            Next
        End If

        ' Filled only while p_system is RainDrain and read only by the fixhold loop at the end.
        ' For any other system it stays empty, so no fixholds are counted.
        Dim RainDrainPipeSys As New List(Of String) 'v této proměnné si stavím seznam pipe systémů na odpadech
        ' Elements that are Nothing or already in p_checkedelements are skipped. Every other
        ' element falls into exactly one branch below, chosen by the runtime type of its
        ' PipeSystem.
        For Each wr In p_wrs
            'jestli už neni jednou prošlej
            If wr IsNot Nothing AndAlso Not p_checkedelements.Contains(wr) Then
                ' Pipes are counted when their own system equals p_system, or when p_system is Hot
                ' and the pipe's system is 4, or when p_system is HS and the pipe's system is 3.
                If TypeOf wr.PipeSystem Is Objects.Pipe Then
                    Dim pipe As Objects.Pipe = TryCast(wr.PipeSystem, Objects.Pipe)
                    If (pipe.System = p_system OrElse ((p_system = PipeSys.Hot AndAlso pipe.System = 4) OrElse
                                                       (pipe.System = 3 AndAlso p_system = PipeSys.HS))) Then

                        ' The exact diameter string "76.1" is excluded from the pipe totals; any
                        ' other diameter goes on.
                        If pipe.Diameter <> "76.1" Then    'zatím ignoruju 76.1
                            ' Looks up (creating if needed) the hashtable for this family and
                            ' diameter inside p_pipes. A pipe already present as a key there is
                            ' not measured twice. getPipeFullLength also receives the rain drain
                            ' collections.
                            Dim pipeList As Hashtable = ListOfResources_UtilityFunc.checkAndCreateHashtable(p_pipes, DirectCast(wr.PipeSystem, Objects.Pipe).Family.ToString, DirectCast(wr.PipeSystem, Objects.Pipe).Diameter, Nothing)
                            If Not pipeList.ContainsKey(wr) Then
                                ListOfResources_PipeHelpers.getPipeFullLength(p_Doc, p_system, wr, pipeList, p_RainAndRoofDrainsPipeslist, p_RainAndRoofDrainsMaterial)
                            End If
                        End If

                    ElseIf p_system = PipeSys.HS AndAlso (pipe.System = 7 Or pipe.System = 6) Then
                        ' Same family/diameter lookup and duplicate check as above, but against
                        ' p_floorheatingpipes.
                        Dim pipeList As Hashtable = ListOfResources_UtilityFunc.checkAndCreateHashtable(p_floorheatingpipes, DirectCast(wr.PipeSystem, Objects.Pipe).Family.ToString, CType(wr.PipeSystem, Objects.Pipe).Diameter, Nothing)
                        If Not pipeList.ContainsKey(wr) Then
                            ListOfResources_PipeHelpers.getPipeFullLength(p_Doc, p_system, wr, pipeList, p_RainAndRoofDrainsPipeslist, p_RainAndRoofDrainsMaterial)
                        End If
                    End If


                    'u odpadů si zaznamenávám, které pipe systémy (handle) jsou na odpadech
                    If p_system = PipeSys.RainDrain Then
                        ' Runs for every pipe while p_system is RainDrain, whether or not the
                        ' pipe's system matched above. Each handle string is stored once.
                        If Not RainDrainPipeSys.Contains(wr.PipeSystem.Handle.ToString) Then
                            RainDrainPipeSys.Add(wr.PipeSystem.Handle.ToString)
                        End If
                    End If

                ElseIf TypeOf wr.PipeSystem Is Objects.DryWetGroup Then  'sem přišlo i DryGroup

                    ' Number of panel registers found for a dry group. The coupling loop below
                    ' compares it with the group's own RegisterCount property.
                    Dim registerCount As Integer = 0
                    ' DryGroup is handled here. Any other DryWetGroup takes the Else branch and is
                    ' cast to WetGroup.
                    If TypeOf wr.PipeSystem Is Objects.DryGroup Then
                        Dim dwg As Objects.DryWetGroup = DirectCast(wr.PipeSystem, Objects.DryWetGroup)
                        Using doc As New Base.Document(wr.Doc)
                            Dim id As String = ""  'proměnná pro uchování Id typu hledaného prvku
                            ' PanelType 2 counts as a single Slab16 element keyed by Slab16TypeId,
                            ' and registerCount is fixed at 1. An empty id adds nothing.
                            If dwg.PanelType = 2 Then
                                registerCount = 1
                                id = DirectCast(dwg, Objects.DryGroup).Slab16TypeId
                                If id = "" Then
                                    'tenhle případ by neměl nastat nikdy
                                Else
                                    'pokud prvek uložený pod zadaným ID již v kolekci existuje, pouze se navýší jeho počet
                                    If Not p_Slab16Elements.ContainsKey(id) Then p_Slab16Elements.Add(id, 0)
                                    p_Slab16Elements(id) += 1
                                End If
                            Else
                                ' For other panel types, each non-Nothing part is counted in
                                ' p_dryelements under its DryField TypeId.
                                Dim parts() As Objects.Wrapper = doc.GetParts(wr.PipeSystem)
                                For Each part In parts
                                    If Not part Is Nothing Then
                                        id = CType(part, DryField).TypeId
                                        'pokud prvek uložený pod zadaným ID již v kolekci existuje, pouze se navýší jeho počet
                                        If Not p_dryelements.ContainsKey(id) Then p_dryelements.Add(id, 0)
                                        p_dryelements(id) += 1
                                    End If
                                Next
                                ' parts.Count is the array length, so Nothing slots skipped above
                                ' are still included in registerCount.
                                registerCount = parts.Count
                            End If
                        End Using

                        ' VB binds And tighter than Or, so this reads (registerCount > 1 And
                        ' PanelType <> 2) Or PanelType = 2. A multi-part dry group, or any slab
                        ' group, gets couplings and pipe lengths. For example, a wall group with 1
                        ' part gets neither.
                        If registerCount > 1 And dwg.PanelType <> 2 Or dwg.PanelType = 2 Then

                            Dim coupling As String = String.Empty
                            ' Looks up a 10/10 coupling for the group's family. An empty id means
                            ' none was found and no coupling is recorded.
                            Calculations.GetFitCouplingsByDiamsAndFamily("10", "10", dwg.Family, coupling)
                            If Not coupling = "" Then
                                ' A fitting's data row is created only on its first occurrence. It
                                ' holds seven strings: family name, type name, Dn1, Dn2, Dn3 and
                                ' two blanks. The same layout is used for every entry added to
                                ' p_fittings_data in this file.
                                If Not p_fittings_data.ContainsKey(coupling) Then
                                    p_fittings_data.Add(coupling, New List(Of String))
                                    p_fittings_data(coupling).Add(SoilCalc.GetFamilyName(dwg.Family))
                                    p_fittings_data(coupling).Add(Database.DatabaseManager.Instance.GetTypeNameById(coupling)) 'Type
                                    p_fittings_data(coupling).Add("10") 'Dn1
                                    p_fittings_data(coupling).Add("10") 'Dn2
                                    p_fittings_data(coupling).Add("") 'Dn3
                                    p_fittings_data(coupling).Add("")
                                    p_fittings_data(coupling).Add("")
                                End If
                                ' Adds one coupling for each counted register beyond the group's
                                ' RegisterCount. For example, with 4 parts and RegisterCount 1 the
                                ' loop runs from 1 to 3, giving 3 couplings. When the difference
                                ' is zero or negative, nothing is added.
                                For x As Integer = 1 To registerCount - DirectCast(dwg, Objects.DryGroup).RegisterCount
                                    ListOfResources_FittingsHelper.FittingListManage(p_fittings, "Coupling", coupling)
                                Next
                            End If

                            ' Pipe length per family and diameter depends on panel type. Slab
                            ' panels add 10 times CalcArea, so an area of 2.5 adds 25.
                            If dwg.PanelType = 2 Then
                                ListOfResources_UtilityFunc.pipelength_dictionary_init(p_slabelementpipes, DirectCast(wr.PipeSystem, Objects.DryGroup).Family.ToString, DirectCast(wr.PipeSystem, Objects.DryGroup).Diameter)
                                p_slabelementpipes(DirectCast(wr.PipeSystem, Objects.DryGroup).Family.ToString)(DirectCast(wr.PipeSystem, Objects.DryGroup).Diameter) += 10 * DirectCast(wr.PipeSystem, Objects.DryGroup).CalcArea
                            Else

                                ' Wall panels add a fixed length per register: 1.2 for PanelType 1
                                ' and 3.6 otherwise. With RegisterCount 3 that is 3.6 or 10.8.
                                If dwg.PanelType = 1 Then
                                    ListOfResources_UtilityFunc.pipelength_dictionary_init(p_wallelementpipes, DirectCast(wr.PipeSystem, Objects.DryGroup).Family.ToString, DirectCast(wr.PipeSystem, Objects.DryGroup).Diameter)
                                    p_wallelementpipes(DirectCast(wr.PipeSystem, Objects.DryGroup).Family.ToString)(DirectCast(wr.PipeSystem, Objects.DryGroup).Diameter) += (1.2 * DirectCast(wr.PipeSystem, Objects.DryGroup).RegisterCount)
                                Else
                                    ListOfResources_UtilityFunc.pipelength_dictionary_init(p_wallelementpipes, DirectCast(wr.PipeSystem, Objects.DryGroup).Family.ToString, DirectCast(wr.PipeSystem, Objects.DryGroup).Diameter)
                                    p_wallelementpipes(DirectCast(wr.PipeSystem, Objects.DryGroup).Family.ToString)(DirectCast(wr.PipeSystem, Objects.DryGroup).Diameter) += (3.6 * DirectCast(wr.PipeSystem, Objects.DryGroup).RegisterCount)
                                End If
                            End If
                        End If
                    Else 'wet systém
                        ' Joins the element's property list, read as alternating name/value
                        ' entries, into one label. For example, entries a, b, c, d become "a - b;
                        ' c - d". The label is repeated on every circuit row below.
                        Dim s As String = ""
                        For i = 0 To p_Doc.Objects_Properties(wr).Count - 1
                            If i Mod 2 = 0 Then
                                If i > 0 Then
                                    s += "; "
                                End If
                                s += p_Doc.Objects_Properties(wr).Item(i)
                            Else
                                s += " - " + p_Doc.Objects_Properties(wr).Item(i)
                            End If
                        Next

                        ' Each wet circuit adds one row to p_wetelements1 (label, pipe distance,
                        ' register count, per-register lengths) and adds its total length to
                        ' p_wetelements2.
                        For i = 0 To DirectCast(wr.PipeSystem, WetGroup).CircuitCount - 1
                            Dim circuit As Circuit = DirectCast(wr.PipeSystem, WetGroup).Circuits(i)

                            Try
                                Dim str As String = ""
                                Dim circuitLength As Double = 0
                                ' Reads one length per register through the circuit's default
                                ' indexer and builds a text such as " [1]2.5m [2]3m".
                                For j As Integer = 0 To circuit.Register - 1
                                    circuitLength += circuit(j)
                                    str += " [" & (j + 1).ToString & "]" & circuit.Length_s(j) & "m"
                                Next
                                p_wetelements1.Add({s, String.Format("{0}", circuit.PipeDist), String.Format("{0}", circuit.Register), str})
                                p_wetelements2 += circuitLength

                            Catch ex As Exception    'při chybě se berou délky Length1 až Length3

                                ' If reading the per-register lengths throws, Length1 to Length3
                                ' are summed instead. The text lists as many of them as Register
                                ' allows, up to three; placeholder {0} is fed an empty string so
                                ' the lengths start at {1}.
                                p_wetelements2 += circuit.Length1 + circuit.Length2 + circuit.Length3
                                p_wetelements1.Add({s, String.Format("{0}", circuit.PipeDist), String.Format("{0}", circuit.Register), String.Format("[1]{1}m" & If(circuit.Register > 1, " [2]{2}m", "") & If(circuit.Register > 2, " [3]{3}m", ""), "", circuit.Length1, circuit.Length2, circuit.Length3)})

                            End Try

                            ' Each circuit also adds 3.6 per register to the wall element pipes
                            ' under the group's family and diameter.
                            ListOfResources_UtilityFunc.pipelength_dictionary_init(p_wallelementpipes, DirectCast(wr.PipeSystem, Objects.WetGroup).Family.ToString, DirectCast(wr.PipeSystem, Objects.WetGroup).Diameter)
                            p_wallelementpipes(DirectCast(wr.PipeSystem, Objects.WetGroup).Family.ToString)(DirectCast(wr.PipeSystem, Objects.WetGroup).Diameter) += (3.6 * circuit.Register)
                        Next

                        'v případě WetWallField se počítá i počet kotvení
                        Using doc As New Base.Document(wr.Doc)

                            ' Fixings are counted only for WetWallField and WetCeilingField parts;
                            ' other part types and Nothing slots are ignored.
                            Dim parts() As Objects.Wrapper = doc.GetParts(wr.PipeSystem)


                            For Each part In parts
                                If Not part Is Nothing Then
                                    If TypeOf part Is WetWallField Then
                                        ' Fixings per wall field: 2 below a height of 1000,
                                        ' otherwise Math.Ceiling(height / 500). For example, a
                                        ' height of 1200 gives 3.
                                        Dim height As Integer = DirectCast(part, WetWallField).Height

                                        If height < 1000 Then
                                            height = 2
                                        Else
                                            height = Math.Ceiling(height / 500)
                                        End If
                                        ' The fixing count is scaled by the field's default
                                        ' indexed value for wr.Doc, divided by the field's Height.
                                        ' For example, with height 1200 the value is multiplied by
                                        ' 3 / 1200.
                                        p_wetfastenings += (height * DirectCast(part, WetWallField)(wr.Doc)) / DirectCast(part, WetWallField).Height
                                    ElseIf TypeOf part Is WetCeilingField Then
                                        ' Ceiling fields add 2 per 1000 units of their indexed
                                        ' value, so a value of 1500 adds 3.
                                        p_wetfastenings += DirectCast(part, WetCeilingField)(wr.Doc) * 2 / 1000
                                    End If
                                End If
                            Next
                        End Using
                    End If

                    ' Runs for both dry and wet groups. Every connection of the group can add one
                    ' coupling and, depending on the neighbouring pipe's diameter, several tees.
                    For Each cr In wr.Connections
                        ' Assigns from PipeSystem without a cast, relying on the implicit
                        ' conversion of this project's option settings. Reaching this branch
                        ' already proved the type is DryWetGroup.
                        Dim dwg As Objects.DryWetGroup = wr.PipeSystem
                        'kód pro hledání propojovacího fittingu
                        Dim CoupId As String = String.Empty
                        ' Slab panels (PanelType 2) get no connection coupling. Other panel types
                        ' look up a coupling from 10 to the group's diameter.
                        If dwg.PanelType <> 2 Then
                            Calculations.GetFitCouplingsByDiamsAndFamily("10", dwg.Diameter, dwg.Family, CoupId)
                            If Not CoupId = "" Then
                                If Not p_fittings_data.ContainsKey(CoupId) Then
                                    p_fittings_data.Add(CoupId, New List(Of String))
                                    p_fittings_data(CoupId).Add(SoilCalc.GetFamilyName(dwg.Family))
                                    p_fittings_data(CoupId).Add(Database.DatabaseManager.Instance.GetTypeNameById(CoupId)) 'Type
                                    p_fittings_data(CoupId).Add("10") 'Dn1
                                    p_fittings_data(CoupId).Add(dwg.Diameter) 'Dn2
                                    p_fittings_data(CoupId).Add("") 'Dn3
                                    p_fittings_data(CoupId).Add("")
                                    p_fittings_data(CoupId).Add("")
                                End If
                                ListOfResources_FittingsHelper.FittingListManage(p_fittings, "Coupling", CoupId)
                            End If
                        End If

                        ' The tee id depends only on the diameter of the first pipe reached
                        ' through this connection. Diameters other than 10, 16 and 20 leave TeeId
                        ' empty, so no tee is counted.
                        Dim DiamyLaterals As String = ListOfResources_PipeHelpers.GetFirstConnectedPipeDiameter(cr.Connected, wr)
                        Dim TeeId As String = String.Empty

                        If DiamyLaterals = "10" Then
                            TeeId = "WH-T10"
                        ElseIf DiamyLaterals = "16" Then
                            TeeId = "WH-T16/10/16"
                        ElseIf DiamyLaterals = "20" Then
                            TeeId = "WH-T20/10/20"
                        End If
                        If TeeId <> "" Then
                            If Not p_fittings_data.ContainsKey(TeeId) Then
                                p_fittings_data.Add(TeeId, New List(Of String))
                                p_fittings_data(TeeId).Add(SoilCalc.GetFamilyName(dwg.Family))
                                p_fittings_data(TeeId).Add(Database.DatabaseManager.Instance.GetTypeNameById(TeeId)) 'Type
                                ' Tee rows store the lateral diameter as Dn1 and Dn3, with 10 as
                                ' Dn2.
                                p_fittings_data(TeeId).Add(DiamyLaterals)
                                p_fittings_data(TeeId).Add("10")
                                p_fittings_data(TeeId).Add(DiamyLaterals)
                                p_fittings_data(TeeId).Add("")
                                p_fittings_data(TeeId).Add("")
                            End If
                            'u dry systému je na každý registr kromě prvního jedno Tee, u wet podle registrů okruhu

                            If TypeOf dwg Is Objects.DryGroup Then
                                For i As Integer = 1 To DirectCast(dwg, Objects.DryGroup).RegisterCount - 1
                                    ListOfResources_FittingsHelper.FittingListManage(p_fittings, "Tee", TeeId)
                                Next
                            Else
                                ' For wet groups, integer division maps connection indexes 0 and 1
                                ' to circuit 0, 2 and 3 to circuit 1, and so on. That circuit's
                                ' Register - 1 gives the tee count.
                                For i As Integer = 1 To CType(dwg, Objects.WetGroup).Circuits(cr.Connection.Index \ 2).Register - 1

                                    ListOfResources_FittingsHelper.FittingListManage(p_fittings, "Tee", TeeId)
                                Next
                            End If
                        End If
                    Next
                ElseIf TypeOf wr.PipeSystem Is Objects.Fitting Then
                    Dim fitting As Objects.Fitting = TryCast(wr.PipeSystem, Objects.Fitting)
                    ' Uses the same system-matching rule as pipes: an equal system, Hot with 4, or
                    ' HS with 3.
                    If (fitting.System = p_system OrElse ((p_system = PipeSys.Hot AndAlso fitting.System = 4) OrElse (fitting.System = 3 AndAlso p_system = PipeSys.HS))) Then

                        If Not p_fittings_data.ContainsKey(fitting.TypeId) Then
                            p_fittings_data.Add(fitting.TypeId, New List(Of String))
                            p_fittings_data(fitting.TypeId).Add(SoilCalc.GetFamilyName(CType(wr.PipeSystem, Objects.Fitting).Family))
                            Dim Fittingnam As String = Database.DatabaseManager.Instance.GetTypeNameById(fitting.TypeId)
                            p_fittings_data(fitting.TypeId).Add(Fittingnam) 'Type
                            Dim i As Integer
                            ' Stores the diameters of at most the first three connections. After
                            ' the loop, i equals ConnectionCount.
                            For i = 0 To fitting.ConnectionCount - 1
                                If i < 3 Then p_fittings_data(fitting.TypeId).Add(fitting(i).Diameter)
                            Next
                            ' Pads the diameters up to three entries. With 2 connections one blank
                            ' is added; with 4 or more the loop does not run. Together with the
                            ' two blanks that follow, the row reaches the seven-entry layout.
                            For i = i To 2
                                p_fittings_data(fitting.TypeId).Add("")
                            Next

                            p_fittings_data(fitting.TypeId).Add("")
                            p_fittings_data(fitting.TypeId).Add("")
                        End If
                        ' Fittings are counted under the runtime class name of the pipe system
                        ' together with the type id.
                        ListOfResources_FittingsHelper.FittingListManage(p_fittings, wr.PipeSystem.GetType.Name, fitting.TypeId)

                        'pravidla pro odpady RainAndRoofDrains
                        If p_system = PipeSys.RainDrain Then
                            ' A weld per connection diameter is counted only when the neighbour is
                            ' not already in the fitting list. A joint between two fittings is
                            ' therefore counted once: by whichever fitting is processed first,
                            ' since each fitting is appended to the list afterwards.
                            For Each connector1 As ConnectionReplacer In wr.Connections
                                If connector1.Connected IsNot Nothing Then
                                    If Not p_RainAndRoofDrainsFittinglist.Contains(connector1.Connected) Then
                                        If Not p_RainAndRoofDrainsMaterial.m_dictDiamToPcs_Welds.ContainsKey(connector1.Connection.Diameter) Then p_RainAndRoofDrainsMaterial.m_dictDiamToPcs_Welds.Add(connector1.Connection.Diameter, 0)
                                        p_RainAndRoofDrainsMaterial.m_dictDiamToPcs_Welds(connector1.Connection.Diameter) += 1
                                    End If
                                    ' And evaluates both sides. A tee's connection with index 1
                                    ' also adds one piece per diameter to m_dictDiamToPcs_VDEK.
                                    If TypeOf fitting Is Objects.Tee And connector1.Connection.Index = 1 Then
                                        If Not p_RainAndRoofDrainsMaterial.m_dictDiamToPcs_VDEK.ContainsKey(connector1.Connection.Diameter) Then p_RainAndRoofDrainsMaterial.m_dictDiamToPcs_VDEK.Add(connector1.Connection.Diameter, 0)
                                        p_RainAndRoofDrainsMaterial.m_dictDiamToPcs_VDEK(connector1.Connection.Diameter) += 1
                                    End If
                                End If
                            Next
                        End If

                        ' Appended for every matching fitting, not only under RainDrain. The weld
                        ' check above depends on this list.
                        p_RainAndRoofDrainsFittinglist.Add(wr)
                    End If

                ElseIf TypeOf (wr.PipeSystem) Is Objects.EQFitting Then
                    Dim eqfitting As Objects.EQFitting = TryCast(wr.PipeSystem, Objects.EQFitting)

                    ' Stays -1 when no neighbouring pipe or fitting is found. -1 matches none of
                    ' the fixed values in the system check below.
                    Dim sys As Integer = -1
                    Dim FHMan As Objects.FloorHeatingManifold = Nothing
                    Dim TransferBox As Objects.TransferBox = Nothing
                    If TypeOf wr.PipeSystem Is Objects.TransferBox Then
                        TransferBox = wr.PipeSystem
                    ElseIf TypeOf wr.PipeSystem Is Objects.FloorHeatingManifold Then
                        FHMan = wr.PipeSystem
                    End If
                    ' Takes the system of the first neighbour that is a pipe or fitting. A
                    ' manifold's connections 0 and 1 are skipped, as are transfer box connections
                    ' whose Connected value is 0.
                    For Each connector1 As ConnectionReplacer In wr.Connections
                        If connector1.Connected Is Nothing Then
                            Continue For
                        End If

                        If Not FHMan Is Nothing Then
                            'u FloorHeatingManifold se první dvě připojení přeskakují
                            If connector1.Connection.Index < 2 Then Continue For

                        End If
                        Dim connectionReplacer As PipeSystemConnection = connector1.Connection
                        If Not TransferBox Is Nothing Then

                            If connectionReplacer.Connected.Value = 0 Then Continue For
                        End If

                        If TypeOf connector1.Connected.PipeSystem Is Objects.Pipe OrElse
                           TypeOf connector1.Connected.PipeSystem Is Objects.Fitting Then

                            If TypeOf connector1.Connected.PipeSystem Is Objects.Fitting Then
                                Dim fitting As Objects.Fitting = connector1.Connected.PipeSystem
                                sys = fitting.System
                            Else
                                Dim pipe As Objects.Pipe = connector1.Connected.PipeSystem
                                sys = pipe.System
                            End If
                            Exit For
                        End If
                    Next

                    'sys 14 a 15 se počítají také
                    If sys = p_system OrElse sys = 14 OrElse sys = 15 OrElse
                ((p_system = PipeSys.Hot AndAlso sys = 4) OrElse (sys = 3 AndAlso p_system = PipeSys.HS) OrElse
                 (sys = 6 OrElse sys = 7)) Then
                        ' Reached when the neighbour's system equals p_system or is 14 or 15, is 4
                        ' with p_system Hot, is 3 with p_system HS, or is 6 or 7 for any p_system.
                        If Not TransferBox Is Nothing Then
                            'u transferového boxu se počítají boxy podle počtu připojení

                            Dim count As Integer = TransferBox.ConnectionCount / 2
                            ' Transfer box counts accumulate under key 0 of the table for the
                            ' class name, the "WH-SLBOX" id and the family.
                            Dim tbhash As Hashtable = ListOfResources_UtilityFunc.checkAndCreateHashtable(p_eqfittings, wr.PipeSystem.GetType.Name, "WH-SLBOX", DirectCast(wr.PipeSystem, Objects.EQFitting).Family.ToString)

                            If tbhash.ContainsKey(0) Then
                                Dim val As Integer = tbhash.Item(0)
                                tbhash.Item(0) = val + count
                            Else
                                tbhash.Add(0, count)
                            End If

                            ' With automatic manifold connection, a manifold type is also chosen
                            ' from the "floorHeatingManifold" table by connection count. If the
                            ' table or index is missing, nothing is added.
                            If TransferBox.AutoManifoldConnection Then
                                Dim manifoldFixed As Boolean = False

                                Dim tb As Database.Table = Database.DatabaseManager.Instance("floorHeatingManifold")

                                If tb IsNot Nothing Then

                                    Dim tbi As Database.Table.Index = tb.GetIndex("connectioncount", "connectioncount")
                                    If tbi IsNot Nothing Then
                                        ' The required manifold size is half the box's connections
                                        ' plus 2. Each series group of n circuits removes 2n - 2.
                                        ' For example, 12 connections give 8, and one group of 3
                                        ' circuits brings that down to 4.
                                        Dim cn As Integer = CInt(TransferBox.ConnectionCount / 2) + 2

                                        If TransferBox.UseSeriesConnectionOfCircuits Then
                                            Dim circs = TransferBox.GetSeriesConnectionCircuits()

                                            If circs.Count = 0 Then
                                                ' This Continue For belongs to the outer loop over
                                                ' p_wrs. The element's manifold block and its
                                                ' DoEvents call are skipped too.
                                                Continue For
                                            End If

                                            For Each c In circs
                                                cn -= (c.Count * 2) - 2
                                            Next
                                        End If

                                        ' Filters the index to rows with the computed connection
                                        ' count and takes the first one. A Nothing typeid value
                                        ' leaves the id empty.
                                        tbi.SetFilter(cn)
                                        tbi.FilterDataSet.First()

                                        Dim typeId = ""
                                        If tbi.FilterDataSet.Fields.FieldByName("typeid").Value IsNot Nothing Then
                                            typeId = tbi.FilterDataSet.Fields.FieldByName("typeid").Value.ToString()
                                        End If

                                        ' The "_2D_" marker is removed before the id is used as a
                                        ' key; the manifold branch below does the same.
                                        typeId = Replace(typeId, "_2D_", "")

                                        ' Each manifold is added under a new integer key equal to
                                        ' the table's current count, with value 1. The number of
                                        ' entries is the number of manifolds.
                                        Dim h = ListOfResources_UtilityFunc.checkAndCreateHashtable(p_eqfittings, GetType(Objects.FloorHeatingManifold).Name, typeId, "0")

                                        Dim cnt = h.Count

                                        h.Add(cnt, 1)
                                        manifoldFixed = True
                                    End If
                                End If
                            End If

                        ElseIf Not FHMan Is Nothing Then
                            Dim typeid As String = Replace(eqfitting.TypeId, "_2D_", "")

                            Dim h As Hashtable = ListOfResources_UtilityFunc.checkAndCreateHashtable(p_eqfittings, wr.PipeSystem.GetType.Name, typeid, DirectCast(wr.PipeSystem, Objects.EQFitting).Family.ToString)
                            Dim cnt As Integer = h.Count
                            h.Add(cnt, 1)
                        End If
                    End If

                    If TypeOf wr.PipeSystem Is Objects.FloorHeatingManifold Then
                        If FHMan IsNot Nothing Then
                            ' FHMBox and FHMixing values of -1 are not counted. Any other value
                            ' counts one piece under that number.
                            If FHMan.FHMBox <> -1 Then
                                If Not p_floorheatingmanifoldboxes.ContainsKey(FHMan.FHMBox) Then p_floorheatingmanifoldboxes.Add(FHMan.FHMBox, 0)
                                p_floorheatingmanifoldboxes(FHMan.FHMBox) += 1
                            End If

                            If FHMan.FHMixing <> -1 Then
                                If Not p_floorheatingmanifoldmixings.ContainsKey(FHMan.FHMixing) Then p_floorheatingmanifoldmixings.Add(FHMan.FHMixing, 0)
                                p_floorheatingmanifoldmixings(FHMan.FHMixing) += 1
                            End If
                        End If

                        ' Connection pieces are collected per manifold connection unless a
                        ' transfer box is involved, or the manifold is industrial with "KVSR" in
                        ' its MainTypeId.
                        Dim addFloorHeatingVacuumPipe As Boolean = True

                        If Not TransferBox Is Nothing Then 'u transfer boxu se připojení neřeší na úrovni manifoldů
                            addFloorHeatingVacuumPipe = False
                        End If
                        If FHMan IsNot Nothing AndAlso (TypeOf FHMan Is Objects.IndustrialFloorHeatingManifold And FHMan.MainTypeId.IndexOf("KVSR") >= 0) Then
                            addFloorHeatingVacuumPipe = False
                        End If

                        If addFloorHeatingVacuumPipe Then

                            For Each connector As ConnectionReplacer In wr.Connections
                                ' The first two manifold connections are skipped again. Each other
                                ' connection whose first pipe has a known diameter adds a piece
                                ' under the manifold's family and that diameter.
                                If FHMan IsNot Nothing AndAlso connector.Connection.Index < 2 Then Continue For

                                Dim diam As String = ListOfResources_PipeHelpers.FirstPipeDiameter(connector.Connected, wr)
                                If diam <> "" Then
                                    ListOfResources_UtilityFunc.dictionary_init_and_add(p_euroconus_elements, wr.PipeSystem.Family, diam)
                                End If
                            Next
                        End If
                    End If

                Else
                    ' Floor heating is collected only for HS. Industrial soil heating is queued
                    ' whole in p_InduSoilElements for separate processing.
                    If p_system = PipeSys.HS AndAlso TypeOf wr.PipeSystem Is Objects.FloorHeating Then

                        Dim fh As Objects.FloorHeating = TryCast(wr.PipeSystem, Objects.FloorHeating)


                        If TypeOf wr.PipeSystem Is Objects.FloorHeating_Industrial_Soil Then
                            'průmyslové podlahové vytápění v zemi se zpracuje zvlášť
                            p_InduSoilElements.Add(wr)
                        Else
                            Dim bConsiderFloorHeatingArea As Boolean = False

                            Dim hash As Hashtable

                            ' Industrial wet and dry heating go to a separate pipe table and get
                            ' no fixing-by-area tally. Hashtable.Add throws if the same element is
                            ' already a key, so each element may arrive here only once per table.
                            If TypeOf wr.PipeSystem Is Objects.FloorHeating_Industrial_Wet Or TypeOf wr.PipeSystem Is Objects.FloorHeating_Industrial_Dry Then
                                hash = ListOfResources_UtilityFunc.checkAndCreateHashtable(p_floorheatingpipes_Industrial, fh.Family.ToString, fh.Diameter, Nothing)
                                hash.Add(wr, fh.PipeLength)
                            Else
                                bConsiderFloorHeatingArea = True
                                hash = ListOfResources_UtilityFunc.checkAndCreateHashtable(p_floorheatingpipes, fh.Family.ToString, fh.Diameter, Nothing)
                                hash.Add(wr, fh.PipeLength)
                            End If

                            If (bConsiderFloorHeatingArea) Then
                                'následuje soupis kotvení podle plochy
                                Dim fixingMode As String = ListOfResources_DatabaseHelpers.GetFixingMode(fh.FixingMode)
                                ' Fixing area is summed per fixing mode name. A mode that resolves
                                ' to an empty string adds nothing.
                                If fixingMode <> "" Then
                                    If Not p_floorheatingfixes.ContainsKey(fixingMode) Then p_floorheatingfixes.Add(fixingMode, 0.0)
                                    p_floorheatingfixes(fixingMode) += fh.Area
                                End If
                            End If

                        End If
                    ElseIf p_system = PipeSys.RainDrain Then     'zde se řeší RoofDrain
                        ' Each roof drain adds one piece per diameter of its connection 0 to
                        ' m_dictDiamToPcs_VDEK.
                        If TypeOf wr.PipeSystem Is Objects.RoofDrain Then

                            Dim roof As Objects.RoofDrain = CType(CType(wr.PipeSystem, Objects.RoofDrain), Objects.RoofDrain)
                            If Not p_RainAndRoofDrainsMaterial.m_dictDiamToPcs_VDEK.ContainsKey(roof(0).Diameter) Then p_RainAndRoofDrainsMaterial.m_dictDiamToPcs_VDEK.Add(roof(0).Diameter, 0)
                            p_RainAndRoofDrainsMaterial.m_dictDiamToPcs_VDEK(roof(0).Diameter) += 1

                            ' For the "VDPL-DN75" type, the family and diameter are filled only
                            ' the first time, while still empty. The roof's isolation type, vapour
                            ' barrier flag and heating cable flag are then passed on to accumulate
                            ' more parts.
                            If roof.TypeId.Equals("VDPL-DN75") Then
                                If p_RainAndRoofDrainsMaterial.m_pVDPL75.m_strFamily.Equals("") Then p_RainAndRoofDrainsMaterial.m_pVDPL75.m_strFamily = SoilCalc.GetFamilyName(roof.Family)
                                If p_RainAndRoofDrainsMaterial.m_pVDPL75.m_strDiameter.Equals("") Then p_RainAndRoofDrainsMaterial.m_pVDPL75.m_strDiameter = roof(0).Diameter

                                ListOfResources_RainAndRoofDrains.CollectVDPLDN75Elements(CType(roof.RoofObject.IsolationType, Objects.Roof.m_eRoofIsolationType), roof.RoofObject.VaporBarrierMembrane <> 0, roof.HeatingCable <> 0, p_RainAndRoofDrainsMaterial.m_pVDPL75)
                            End If
                        End If
                    End If
                End If

            End If

            ' Processes pending window messages once per element, so the user interface keeps
            ' responding during a long tally.
            System.Windows.Forms.Application.DoEvents()

        Next

        'kotvení (Fixhold) se započítá k trubce, na kterou se odkazuje, pokud ta trubka patří k odpadům
        For Each fix As FixholdReplacer In p_Doc.FixholdList
            Dim _dp As Objects.VacuumPipe = fix.Fixhold.ParentPipe(fix.Doc)

            If (_dp IsNot Nothing) Then
                If RainDrainPipeSys.Contains(_dp.Handle.ToString) Then
                    Dim diamstr = _dp.Diameter
                    If Not p_RainAndRoofDrainsMaterial.m_dictDiamToPcs_Fixes.ContainsKey(diamstr) Then p_RainAndRoofDrainsMaterial.m_dictDiamToPcs_Fixes.Add(diamstr, 0)
                    p_RainAndRoofDrainsMaterial.m_dictDiamToPcs_Fixes(diamstr) += 1
                    ' A diameter at or above m_nStartDiamForDoubleVDEM counts two pieces per
                    ' fixhold; a diameter equal to the threshold already counts two.
                    If Drawing.DrawingManager.GetDiameterNum(diamstr) > (RainAndRoofDrainsFixingRules.m_nStartDiamForDoubleVDEM - 1) Then
                        p_RainAndRoofDrainsMaterial.m_dictDiamToPcs_Fixes(diamstr) += 1
                    End If
                End If
            End If
        Next

        ' Always True. All results reach the caller through the collections passed in.
        Return True

    End Function


End Class
