' Builds the pipe section of a resource list. For each pipe family and diameter in the supplied
' table, it looks up the available pack lengths. It then writes into the query table either roll
' rows, taken from the summed length, or fiber rows, taken from the pieces a cutting helper
' produces. Along the way it can record couplings in the fitting dictionaries, total each
' diameter's length for floor-heating fastening tacks, and hold rain-drain rows by diameter until
' every family is done. After the main loop, the rain-drain rows are written in ascending diameter
' order and their piece counts are added to the material totals. The optional floor-heating block
' then lists tacks, area fixes, manifold mixings and manifold boxes, while one progress meter
' spans the whole call.
Option Compare Text

Public Class ListOfResources_MakePipeList

    ''' <summary>
    ''' p_pipes maps a family key, whose text must parse as Integer, to a Hashtable of diameters,
    ''' each holding a Hashtable of lengths. When p_system is RainDrain, both rain-drain
    ''' dictionaries and p_RainAndRoofDrainsMaterial are dereferenced, so they must be supplied.
    ''' When the floor-heating flag is set, the fixes, manifold box and manifold mixing dictionaries
    ''' must be supplied for the same reason.
    ''' </summary>
    Public Shared Sub makePipeList(ByRef p_querytable As QueryTable,
                                   p_system As PipeSys,
                                   p_bCollectPipeInCoil As Boolean,
                                   p_pipes As Hashtable,
                                   Optional p_floorh As Boolean = False,
                                   Optional p_wallh As Boolean = False,
                                   Optional p_IsIndustrialFloorPipe As Boolean = False,
                                   Optional p_needfitting As Boolean = False,
                                   Optional ByRef p_fittings As Dictionary(Of String, Dictionary(Of String, Integer)) = Nothing,
                                   Optional ByRef p_fittings_data As Dictionary(Of String, List(Of String)) = Nothing,
                                   Optional p_bCollectAdditionalElementForFloorHeating As Boolean = False,
                                   Optional ByRef p_floorheatingfixes As Dictionary(Of String, Double) = Nothing,
                                   Optional ByRef p_floorheatingmanifoldboxes As Dictionary(Of Integer, Integer) = Nothing,
                                   Optional ByRef p_floorheatingmanifoldmixings As Dictionary(Of Integer, Integer) = Nothing,
                                   Optional ByRef p_RainAndRoofDrainsPipeslist As Dictionary(Of String, Double) = Nothing,
                                   Optional ByRef p_RainAndRoofDrainsPipeslistInfo As SortedDictionary(Of Double, String()) = Nothing,
                                   Optional ByRef p_RainAndRoofDrainsMaterial As RainAndRoofDrainsMaterial = Nothing)

        ' nMax is passed to CalculateCoilPieces and is read afterwards as the pack index for roll
        ' rows. It is declared outside both loops, so every diameter shares it.
        Dim nMax As Integer

        'write all pipetypes in Dictionary belonging to each pipediameter
        Dim pm As New Autodesk.AutoCAD.Runtime.ProgressMeter()
        pm.Start("Pipe data listing...")
        ' The limit is the number of families, which matches the single MeterProgress call made at
        ' the end of each pass of the outer loop.
        pm.SetLimit(p_pipes.Count)

        Dim enum_families As IEnumerator = p_pipes.Keys.GetEnumerator()

        ' Total pipe length per diameter text, summed over all families and over both the roll and
        ' fiber paths, later turned into fastening-tack rows. Diameters whose number cannot be
        ' read all collect under "0".
        Dim hash_foam As New Dictionary(Of String, Double)
        While enum_families.MoveNext

            ' Each value in hash_diam is a Hashtable of the lengths drawn for this family and
            ' diameter. Its keys are also passed on as coupling keys.
            Dim hash_diam As Hashtable = p_pipes(enum_families.Current)
            Dim enum_diam As IEnumerator = hash_diam.Keys.GetEnumerator()

            While enum_diam.MoveNext

                Dim list_typeid As New ArrayList
                Dim list_pcs_length As New ArrayList

                'coil listing
                ListOfResources_DatabaseHelpers.GetTypeID_Pack_By_Diameter_Family(Integer.Parse(enum_families.Current.ToString()), enum_diam.Current.ToString(), list_typeid, list_pcs_length, p_floorh, p_wallh, p_IsIndustrialFloorPipe)

                ' The lookup fills list_typeid and list_pcs_length as parallel lists, where the
                ' same index means the same pack. An empty result writes an error row and skips
                ' the diameter without touching fittings or foam.
                If list_typeid.Count = 0 Then
                    p_querytable.AddBoldRow("Database error: the pipe cannot be found in the database!", Nothing)
                    Continue While
                End If

                Dim coil_length As Hashtable = hash_diam(enum_diam.Current)
                Dim enum_length As IEnumerator = coil_length.Keys.GetEnumerator()

                ' ha minden cső 15 métenél hosszabb fütés / hűtés esetén
                If (p_bCollectPipeInCoil = True AndAlso ListOfResources_CoilHelpers.existsLongerThan15(list_pcs_length)) OrElse ListOfResources_CoilHelpers.isMinLongerThan15(list_pcs_length) Then
                    ' The roll path runs when coil collection is requested and any pack exceeds
                    ' 15, or, regardless of that flag, when every pack does. The whole diameter is
                    ' then summed into nRollNum instead of being cut.
                    Dim nRollNum As Double = 0
                    Dim PipeNum As Double = 0
                    While enum_length.MoveNext()

                        ' A value equal to a boxed Integer 0 is taken as zero directly, and
                        ' anything else is converted to Double. NaN lengths are left out of the
                        ' sum, so 12.5, NaN and 7.5 give 20.
                        If coil_length(enum_length.Current).Equals(0) Then
                            PipeNum = 0
                        Else
                            PipeNum = CType(coil_length(enum_length.Current), Double)
                        End If

                        If Double.IsNaN(PipeNum) = False Then
                            nRollNum = nRollNum + PipeNum
                        End If
                    End While

                    Dim arrCoilTable As New ArrayList
                    ' arrCoilTable receives one roll count per output row, and the row loop below
                    ' walks it in order.
                    ListOfResources_CoilHelpers.CalculateCoilPieces(nRollNum, list_typeid, list_pcs_length, arrCoilTable, nMax)

                    Dim familyName As String
                    familyName = String.Empty
                    familyName = SoilCalc.GetFamilyName(Integer.Parse(enum_families.Current.ToString()))
                    Dim nDNum As Double
                    'try get diameter
                    Try
                        ' If GetDiameterNum raises an AutoCAD runtime exception, the diameter
                        ' column shows 0 and foam for it is filed under "0".
                        nDNum = Drawing.DrawingManager.GetDiameterNum(enum_diam.Current.ToString())
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        nDNum = 0
                    End Try
                    Dim numArray As IEnumerator = arrCoilTable.GetEnumerator
                    Dim i As Integer = 0

                    While (numArray.MoveNext())

                        ' With exactly two packs and two table entries, row i uses pack i and half
                        ' of the total, so 40 gives 20 on each row. Otherwise every row repeats
                        ' the nMax pack with the full total.
                        If list_pcs_length.Count = 2 And arrCoilTable.Count = 2 Then
                            p_querytable.AddRow({
                                    list_typeid(i).ToString(),
                                     familyName,
                                     list_typeid(i).ToString(),
                                     nDNum.ToString(),
                                     "",
                                     "",
                                     list_pcs_length(i).ToString() + " (Roll)",
                                     Math.Round(nRollNum / 2, 2).ToString(),
                                    numArray.Current.ToString()}, Nothing, Nothing)
                        Else
                            p_querytable.AddRow({
                                     list_typeid(nMax).ToString(),
                                     familyName,
                                     list_typeid(nMax).ToString(),
                                     nDNum.ToString(),
                                     "",
                                     "",
                                     list_pcs_length(nMax).ToString() + " (Roll)",
                                     Math.Round(nRollNum, 2).ToString(),
                                    numArray.Current.ToString()}, Nothing, Nothing)
                        End If

                        i = i + 1
                    End While


                    ' feltölteni a habbal
                    If p_bCollectAdditionalElementForFloorHeating = True Then
                        ' The roll path adds the whole summed length of the diameter to its foam
                        ' total.
                        If Not hash_foam.ContainsKey(nDNum.ToString) Then
                            hash_foam.Add(nDNum.ToString, 0)
                        End If
                        hash_foam(nDNum.ToString) = hash_foam(nDNum.ToString) + nRollNum
                    End If
                    ' Moves on to the next diameter, so a diameter listed as rolls is never also
                    ' cut into fiber pieces.
                    Continue While

                End If

                ' getSorterPipesNrFromList fills this list and sets nLongestPipeID, the pack index
                ' the cutters and coupling counter treat as the full-length piece.
                Dim list_max_pipe_tomb_15_length As New ArrayList

                ' maximális cső 15 méternél hosszabb-e ?
                Dim coil_length_edit As New Hashtable

                ' coil_length_edit is filled by the cutting helpers with pack index →
                ' ListOfResources_SumPiecesAndSumLength, and only its entries become fiber rows at
                ' list_rows.
                Dim pc_num As Double = 0


                ' ha létezik maximális 15 méternél hosszabb cső: a tetőtől az aljáig kiszámolja a szükséges elemeket
                ' ha nem létezik, sima coil-be tekert csövekről beszélek (mindegyik 15 méternél rövidebb és a bordázatok 
                ' pontosan meghatározzák a tekercs elérhető hosszát (15 kör)
                Dim nLongestPipeID As Integer = -1
                Dim lengthSum_longpipes As Double = 0
                ' On False the jump reaches list_rows with coil_length_edit still empty, so this
                ' diameter writes no rows and adds no foam length.
                If ListOfResources_CoilHelpers.getSorterPipesNrFromList(list_pcs_length, list_max_pipe_tomb_15_length, nLongestPipeID) = False Then
                    GoTo list_rows
                End If

                While enum_length.MoveNext()

                    ' kiszámoljuk a cső teljes hosszát rekurzívan
                    If coil_length(enum_length.Current).Equals(0) Then
                        pc_num = 0
                    Else
                        pc_num = CType(coil_length(enum_length.Current), Double)
                    End If

                    ' The running total over all lengths of this diameter, cut once after the loop
                    ' for families 0, 2 and 14.
                    lengthSum_longpipes = lengthSum_longpipes + pc_num

                    ' Families "0", "2" and "14" are not cut length by length: each length only
                    ' records couplings here, and the cutting is done once on the total below.
                    If enum_families.Current.ToString = "0" OrElse enum_families.Current.ToString = "2" OrElse enum_families.Current.ToString = "14" Then
                        If p_floorh = False AndAlso p_needfitting = True Then
                            ' One coupling is added each time the remainder exceeds the longest
                            ' pack. With a pack of 6, a length of 13 becomes 7 and then 1, giving
                            ' two couplings, while 12 gives one, since 6 is not greater than 6.
                            While pc_num > CDbl(list_pcs_length(nLongestPipeID))
                                pc_num -= CDbl(list_pcs_length(nLongestPipeID))
                                'az adott f,mraátdobjuk a szerelvénykiíráshoz szükséges listaelemekhez a a távolságot.
                                ListOfResources_PipeHelpers.CouplingToLongPipe(p_fittings, p_fittings_data, enum_length.Current)
                            End While
                        End If

                        GoTo go_to_fittings
                    End If

                    ' For other families each length is judged on its own. When it cannot come
                    ' from one piece, the recursive cutter splits it into coil_length_edit and may
                    ' record couplings under the current length key.
                    If Not ListOfResources_CoilHelpers.isFromOnePiece(list_pcs_length, list_max_pipe_tomb_15_length, coil_length_edit, nLongestPipeID, pc_num) Then
                        ListOfResources_CoilHelpers.cutToPiecesRecursive(p_fittings, p_fittings_data, list_pcs_length, list_max_pipe_tomb_15_length, coil_length_edit, nLongestPipeID, pc_num, enum_length.Current, p_floorh, p_needfitting)
                    End If
go_to_fittings:
                End While

                If enum_families.Current.ToString = "0" OrElse enum_families.Current.ToString = "2" OrElse enum_families.Current.ToString = "14" Then
                    'az adott f,mraátdobjuk a szerelvénykiíráshoz szükséges listaelemekhez a a távolságot.
                    If Not ListOfResources_CoilHelpers.isFromOnePiece(list_pcs_length, list_max_pipe_tomb_15_length, coil_length_edit, nLongestPipeID, lengthSum_longpipes) Then
                        ListOfResources_CoilHelpers.cutToPiecesRecursive(p_fittings, p_fittings_data, list_pcs_length, list_max_pipe_tomb_15_length, coil_length_edit, nLongestPipeID, lengthSum_longpipes, Nothing, p_floorh, False)
                    End If
                End If

list_rows:
                ' csoportosított felbontási sor kiírása - excel adatlistába.
                Dim row_enum As IEnumerator = coil_length_edit.Keys.GetEnumerator

                ' Each key is a pack index, cast to Integer, into the two parallel lists, giving
                ' one fiber row per pack the cutters used.
                While row_enum.MoveNext()

                    Dim nPcs As Integer = CType(coil_length_edit(row_enum.Current), ListOfResources_SumPiecesAndSumLength).SumPieces
                    Dim dSumLength As Double = CType(coil_length_edit(row_enum.Current), ListOfResources_SumPiecesAndSumLength).SumLength

                    Dim familyName As String
                    familyName = SoilCalc.GetFamilyName(Integer.Parse(enum_families.Current.ToString()))

                    'try get diameter
                    Dim nDNum As Double
                    Try
                        nDNum = Drawing.DrawingManager.GetDiameterNum(enum_diam.Current.ToString())
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        nDNum = 0
                    End Try

                    ' Rain-drain rows take their length from p_RainAndRoofDrainsPipeslist by
                    ' diameter text rather than from dSumLength, so that dictionary must hold
                    ' every diameter that reaches here.
                    If p_system = PipeSys.RainDrain Then
                        ' Rain-drain rows are held by diameter and written later in ascending
                        ' order. A repeated diameter replaces its earlier row, so one row per
                        ' diameter is kept. The total is divided by
                        ' 1000 for the length column, and pieces are rounded up against the unit
                        ' length times 1000. For example, 7300 with a unit length of 3 gives 7.3
                        ' and 3 pieces.
                        p_RainAndRoofDrainsPipeslistInfo(nDNum) =
                        {list_typeid(CType(row_enum.Current, Integer)).ToString(),
                                    familyName,
                                    list_typeid(CType(row_enum.Current, Integer)).ToString(),
                                    nDNum.ToString(),
                                    "",
                                    "",
                                    list_pcs_length(CType(row_enum.Current, Integer)).ToString() + " (Fiber)",
                                    Math.Round(p_RainAndRoofDrainsPipeslist(nDNum.ToString) / 1000, 2).ToString(),
                                        Convert.ToInt32(Math.Ceiling(p_RainAndRoofDrainsPipeslist(nDNum.ToString) / (RainAndRoofDrainsFixingRules.m_nVDPipeUnitLength * 1000))).ToString()}

                    Else
                        ' For other systems the row is written at once, with the cutter's summed
                        ' length rounded to two places and its piece count.
                        p_querytable.AddRow({
                                    list_typeid(CType(row_enum.Current, Integer)).ToString(),
                                    familyName,
                                    list_typeid(CType(row_enum.Current, Integer)).ToString(),
                                    nDNum.ToString(),
                                    "",
                                    "",
                                    list_pcs_length(CType(row_enum.Current, Integer)).ToString() + " (Fiber)",
                                    Math.Round(dSumLength, 2).ToString(),
                                    nPcs.ToString()}, Nothing, Nothing)
                    End If

                    ' feltölteni a habbal
                    If p_bCollectAdditionalElementForFloorHeating = True Then
                        ' The fiber path adds each pack's summed length, so a diameter cut into
                        ' two pack sizes contributes both to its foam total.
                        If Not hash_foam.ContainsKey(nDNum.ToString) Then
                            hash_foam.Add(nDNum.ToString, 0)
                        End If
                        hash_foam(nDNum.ToString) = hash_foam(nDNum.ToString) + dSumLength
                    End If
                End While


            End While
            ' excel-progress
            pm.MeterProgress()
            ' Lets the user interface handle pending messages once per family during a long
            ' listing.
            System.Windows.Forms.Application.DoEvents()
        End While
        ' excel-progress-end

        If p_system = PipeSys.RainDrain Then
            ' SortedDictionary yields its keys in ascending order, so the held rain-drain rows
            ' follow all other pipe rows, sorted by increasing diameter.
            For Each nDiam As Double In p_RainAndRoofDrainsPipeslistInfo.Keys
                p_querytable.AddRow(p_RainAndRoofDrainsPipeslistInfo(nDiam), Nothing, Nothing)
                If Not p_RainAndRoofDrainsMaterial.m_dictDiamToPcs_VDEK.ContainsKey(nDiam.ToString()) Then
                    p_RainAndRoofDrainsMaterial.m_dictDiamToPcs_VDEK.Add(nDiam.ToString(), 0)
                End If
                ' Column 8 holds the rounded-up piece count, which is added to whatever the
                ' material already holds for that diameter text, starting from 0 for a new one.
                p_RainAndRoofDrainsMaterial.m_dictDiamToPcs_VDEK(nDiam.ToString()) += CType(p_RainAndRoofDrainsPipeslistInfo(nDiam)(8), Integer)
            Next
        End If

        'add floorheating fittings rows
        If p_bCollectAdditionalElementForFloorHeating = True Then

            Dim bAddHeading As Boolean = False
            Dim bAddHeadingMixing As Boolean = False
            Dim bAddHeadingManifold As Boolean = False
            ' The heading appears if any tack or fix row will follow, or if any mixing or box key
            ' is above -1. Keys of -1 or below are treated as empty entries and are never listed.
            If hash_foam.Count > 0 Then
                bAddHeading = True
            End If
            If p_floorheatingfixes.Count > 0 Then
                bAddHeading = True
            End If

            'ellenőrzés: a keverőnek van valós értéke?
            For Each nTypID As Integer In p_floorheatingmanifoldmixings.Keys
                If nTypID > -1 Then
                    bAddHeadingMixing = True
                    Exit For
                End If
            Next

            'ellenőrzés: a dobozoknak van valós értéke?
            For Each nTypID As Integer In p_floorheatingmanifoldboxes.Keys
                If nTypID > -1 Then
                    bAddHeadingManifold = True
                    Exit For
                End If
            Next

            If bAddHeading Or bAddHeadingMixing Or bAddHeadingManifold Then
                p_querytable.BlankRow()
                p_querytable.AddBoldRow("Floorheating fittings", Nothing)
                p_querytable.BlankRow()
                p_querytable.AddRow({
                "Name",
                "Diameter",
                "Full Length [m]",
                "",
                "",
                "",
                "",
                "",
                ""}, Nothing, Nothing)
            End If

            ' Both columns go through Convert.ToInt32, which rounds halves to even. The count is
            ' the length divided by 0.75, so 30 gives 40 tacks and 10 gives 13.
            For Each strDiam As String In hash_foam.Keys
                p_querytable.AddRow({
                                    "Fastening tacks",
                                    strDiam,
                                    Convert.ToInt32(hash_foam(strDiam)).ToString(),
                                    "",
                                    "",
                                    "",
                                    "",
                                    "",
                                    Convert.ToInt32(hash_foam(strDiam) / 0.75).ToString()
            }, Nothing, Nothing)
            Next
            ' Each fix row shows its key with "[m²]" appended and only the rounded quantity in the
            ' last column.
            For Each strText As String In p_floorheatingfixes.Keys
                p_querytable.AddRow({
                                    strText + "[m²]",
                                    "",
                                    "",
                                    "",
                                    "",
                                    "",
                                    "",
                                    "",
                                    Convert.ToInt32(p_floorheatingfixes(strText)).ToString()
            }, Nothing, Nothing)
            Next

            ' Separates the tack and fix rows from the manifold groups whenever either group
            ' follows.
            If bAddHeadingMixing Or bAddHeadingManifold Then
                p_querytable.BlankRow()
            End If
            If bAddHeadingMixing Then
                p_querytable.AddRow({"Floorheating Manifold Mixing:"}, Nothing, Nothing)
                For Each nTypID As Integer In p_floorheatingmanifoldmixings.Keys
                    If nTypID > -1 Then
                        ' The displayed name is the "typeid" attribute of the "floorheatingmixing"
                        ' record with this ID, and the last column is the stored count.
                        p_querytable.AddRow({
                                                    ListOfResources_DatabaseHelpers.GetAttByID(nTypID, "floorheatingmixing", "typeid"),
                                                    "",
                                                     "",
                                                     "",
                                                     "",
                                                     "",
                                                     "",
                                                     "",
                                                     p_floorheatingmanifoldmixings(nTypID).ToString()
                                                }, Nothing, Nothing)
                    End If
                Next

                p_querytable.BlankRow()
            End If

            If bAddHeadingManifold Then
                p_querytable.AddRow({"Floorheating Manifold Box:"}, Nothing, Nothing)
                For Each nTypID As Integer In p_floorheatingmanifoldboxes.Keys
                    If nTypID > -1 Then
                        ' The displayed name is the "typeid" attribute of the "manifoldbox" record
                        ' with this ID, and the last column is the stored count.
                        p_querytable.AddRow({
                                                     ListOfResources_DatabaseHelpers.GetAttByID(nTypID, "manifoldbox", "typeid"),
                                                     "",
                                                     "",
                                                     "",
                                                     "",
                                                     "",
                                                     "",
                                                     "",
                                                     p_floorheatingmanifoldboxes(nTypID).ToString()
                                                 }, Nothing, Nothing)
                    End If
                Next
            End If
        End If
        ' The meter is stopped only after all rain-drain and floor-heating rows have been written.
        pm.Stop()
    End Sub

End Class
