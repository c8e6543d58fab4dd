' Builds a material list for one system number from the drawing and shows it as a nine-column
' table in QueryListForm. execute picks the options and splits the elements into one or more
' blocks. For each block it empties the class-level accumulators through ClearLists, fills them
' through elementCollect, and then writes pipe, special-element, fitting and, for system 8,
' fixing, weld and insulation rows into one QueryTable. Most fields are accumulators shared by
' elementCollect, getPipeFullLength, makePipeList and makeFittingList, so collection must finish
' before the list methods read them. Option Compare Text makes the = and Select Case string
' comparisons in this file case-insensitive.
Option Compare Text

Imports WeltaVex.Base
Imports WeltaVex.Calc
Imports WeltaVex.Database
Imports WeltaVex.Drawing
Imports WeltaVex.ProjectMan
Imports WeltaVex.UI
Imports WeltaVex.Objects
Imports ListGenerator
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Namespace WaterCalculation

    ''' <summary>
    ''' Holds the accumulators for one list run. Fields not reset by ClearLists (dryelements,
    ''' wetelements1, wetelements2, wetfastenings, euroconus_elements, checkedelements,
    ''' _fittings_data) keep their contents across blocks and across repeated execute calls on the
    ''' same instance.
    ''' </summary>
    Friend Class ListOfResources

#Region "Fields"
        ''' <summary>
        ''' System number being listed, copied from execute's argument. makePipeList,
        ''' makeFittingList, getPipeFullLength and ClearLists branch on it, while elementCollect
        ''' mostly tests its own parameter.
        ''' </summary>
        Private system As Integer

        ' Counter for sorting
        Private eqfittingcounter As Integer = 0

        ' Gomaívhoz tartozó alkatrészek
        Private floorheatingfixes As New Dictionary(Of String, Double)
        ''' <summary>
        ''' Maps a manifold box id to the number of manifolds using it. It is filled in
        ''' elementCollect, and makePipeList leaves out ids of -1 when printing.
        ''' </summary>
        Private floorheatingmanifoldboxes As New Dictionary(Of Integer, Integer)
        ''' <summary>
        ''' Same counting as the box dictionary above, keyed by the manifold's mixing unit id.
        ''' </summary>
        Private floorheatingmanifoldmixings As New Dictionary(Of Integer, Integer)

        ' Csapadékvíz rs-hez tartozó darabok
        Private roofdrains As New Dictionary(Of String, Integer)
        ''' <summary>
        ''' Weld count per diameter text. getPipeFullLength adds one per full 5 m of a run, and the
        ''' Fitting branch of elementCollect adds one per connection to an element not yet in
        ''' fittinglist.
        ''' </summary>
        Private raindrainweldes As New Dictionary(Of String, Integer)
        ''' <summary>
        ''' Fixhold count per parent pipe diameter, filled at the end of elementCollect; a diameter
        ''' above 249 counts twice. execute also subtracts it from raindrainsimplefixes when
        ''' printing the simple fixing rows.
        ''' </summary>
        Private _fixes As New Dictionary(Of String, Integer)
        ''' <summary>
        ''' Simple fixing count per diameter text from getPipeFullLength: run length in mm divided
        ''' by a spacing chosen by diameter band, rounded down.
        ''' </summary>
        Private raindrainsimplefixes As New Dictionary(Of String, Integer)

        ' Meglévő szerelvények (összekötött csövek gyűjteménye)
        Private fittinglist As New List(Of PipeSystemReplacer)

        ' elektrokarmantyúk
        Private vdeks As New Dictionary(Of String, Integer)

        '- meglévő csőhálózat hosszok
        Private rdsin As New List(Of Double)
        ''' <summary>
        ''' Three slots of horizontal run length in metres by diameter band: below 180, below 210,
        ''' and the rest. rdsin above holds rail metres split at 81 and 170. The slots exist only
        ''' after execute appends them for system 8.
        ''' </summary>
        Private threadedrods As New List(Of Double)
        ''' <summary>
        ''' The part of threadedrods that comes from pipes whose FixingMode is 0, in the same three
        ''' bands.
        ''' </summary>
        Private threadedrods0 As New List(Of Double)
        ''' <summary>
        ''' The part that comes from FixingMode 1; pipes with any other mode appear only in
        ''' threadedrods.
        ''' </summary>
        Private threadedrods1 As New List(Of Double)
        ''' <summary>
        ''' Product codes for the three rail slots, index-aligned with rdsin and rdsinname.
        ''' </summary>
        Private rdsintid As New List(Of String)
        Private rdsinname As New List(Of String)
        ''' <summary>
        ''' Two connector counts: slot 0 belongs to rail slot 0, and slot 1 to rail slots 1 and 2
        ''' together. The names and codes in the next two lists use the same indexes.
        ''' </summary>
        Private rdsinosszekoto As New List(Of Integer)
        Private rdsinosszekototid As New List(Of String)
        Private rdsinosszekotoname As New List(Of String)

        ''' <summary>
        ''' Seven display strings per roof drain TypeId: family name, type name, outlet diameter and
        ''' four blanks. They fill columns 2 to 8 of that type's row.
        ''' </summary>
        Private roofdrains_data As New Dictionary(Of String, List(Of String))

        ''' <summary>
        ''' Total run length in mm per diameter text, summed by getPipeFullLength. It feeds the
        ''' system 8 pipe rows and the insulation area rows.
        ''' </summary>
        Private pipeslist As New Dictionary(Of String, Double)
        ''' <summary>
        ''' One prepared system 8 pipe row per numeric diameter, kept sorted so the rows print in
        ''' ascending diameter order.
        ''' </summary>
        Private pipesuilist_for_rd As New SortedDictionary(Of Double, String())

        ''' <summary>
        ''' Document for the current run, set at the start of execute and read by elementCollect and
        ''' getPipeFullLength.
        ''' </summary>
        Private doc As DocumentReplacer

        ' Szerelvénylista
        Private _fittings As New Dictionary(Of String, Dictionary(Of String, Integer))
        ''' <summary>
        ''' _fittings maps a category name to type id to count. This dictionary maps a type id to
        ''' the seven strings of columns 2 to 8. Whichever branch meets a type id first writes its
        ''' strings, and they are kept across blocks.
        ''' </summary>
        Private _fittings_data As New Dictionary(Of String, List(Of String))

        ' Antonius
        Private dryelements As New Dictionary(Of String, Integer)
        ''' <summary>
        ''' One four-string row per wet circuit: the joined object properties, pipe distance,
        ''' register count and per-register lengths.
        ''' </summary>
        Private wetelements1 As New List(Of String())
        ''' <summary>
        ''' Sum of all wet circuit lengths. It is listed as a single pipe of family 0 and diameter
        ''' "10".
        ''' </summary>
        Private wetelements2 As Double = 0
        ''' <summary>
        ''' Rail quantity summed from wet wall and ceiling fields. It is divided by 2000 and rounded
        ''' up when printed.
        ''' </summary>
        Private wetfastenings As Double = 0

        ' Euroconus
        Private checkedelements As New List(Of PipeSystemReplacer)
        ''' <summary>
        ''' Family -&gt; diameter -&gt; (element -&gt; length), shaped like the pipes table in
        ''' execute. WallPipeCollecting fills it with the pipes reached from dry/wet groups.
        ''' </summary>
        Private wallpipes As New Hashtable
        ''' <summary>
        ''' Family -&gt; diameter -&gt; length added per register of dry and wet groups; execute
        ''' merges it into wallpipes before listing.
        ''' </summary>
        Private wallelementpipes As New Dictionary(Of String, Dictionary(Of String, Double))

        ' Hashtables for elements
        Private euroconus_elements As New Dictionary(Of Integer, Dictionary(Of String, Integer))

#End Region

#Region "Mainfunction"
        ''' <summary>
        ''' Entry point that builds and shows the list for system__1 from the given document. It
        ''' returns without output when a dialog is cancelled.
        ''' </summary>
        Public Sub execute(system__1 As Integer, ByVal docr As DocumentReplacer)
            doc = docr

            system = system__1

            Dim pipes As New Hashtable
            Dim pipesName As String

            ' Ez meg ami marad a listához
            Dim fittings As New Hashtable
            ' Padlófűtés csövekhez
            Dim floorheatingpipes As New Hashtable

            'Parameters of listgeneration
            Dim listOfResourcesDialogResult As New ListOfResourcesDialogResult

            Dim result As Boolean = False

            ' Systems 5 and 8 skip the settings dialog and are listed in straight pieces only.
            If system__1 = 5 Or system__1 = 8 Then
                listOfResourcesDialogResult.Coil = False
                listOfResourcesDialogResult.Piece = True
                result = True
            Else
                ' Other systems take Coil and Piece from the dialog. Cancelling ends the run
                ' before anything but doc and system has been set.
                result = getListSettings(listOfResourcesDialogResult)
                If result = False Then Exit Sub
            End If



            ' Created for every system, but shown and read only when system is 8: every later test
            ' on its controls sits behind a system = 8 check.
            Dim rvakques As New ListofResourcesVacuumSelect


            If system = 8 Then
                rvakques.rdpc_count = doc.RoofDrainPublicConnections.Count
                rvakques.docr = doc
                ' The dialog receives the connection count and the document. RDCheckboxesList is
                ' later indexed by the same connection index I.
                Dim dresult As DialogResult = VersionShift.ShowModal(rvakques, True)
                If dresult <> DialogResult.OK Then
                    Exit Sub
                End If
            End If


            Cursor.Current = Cursors.WaitCursor

            ' Three slots per band are appended here, and ClearLists writes slots 0 to 2 of these
            ' lists for system 8. This set-up must therefore come before the first ClearLists
            ' call. For other systems the lists stay empty and untouched.
            If system = 8 Then
                Me.rdsin.Add(0)
                Me.rdsin.Add(0)
                Me.rdsin.Add(0)
                Me.threadedrods.Add(0)
                Me.threadedrods.Add(0)
                Me.threadedrods.Add(0)
                Me.threadedrods0.Add(0)
                Me.threadedrods0.Add(0)
                Me.threadedrods0.Add(0)
                Me.threadedrods1.Add(0)
                Me.threadedrods1.Add(0)
                Me.threadedrods1.Add(0)
                Me.rdsinname.Add("MPC sín 28/30 6M")
                Me.rdsinname.Add("MPC sín 38/40 6M")
                Me.rdsinname.Add("MPC sín 40/60 6M")
                Me.rdsintid.Add("VDSIN28/30-Ü")
                Me.rdsintid.Add("VDSIN38/40-Ü")
                Me.rdsintid.Add("VDSIN40/60-Ü")
                Me.rdsinosszekoto.Add(0)
                Me.rdsinosszekoto.Add(0)
                Me.rdsinosszekotoname.Add("sínösszekötő 27/18 + 28/30")
                Me.rdsinosszekotoname.Add("sínösszekötő 38/40 + 40/60")
                Me.rdsinosszekototid.Add("VDSINÖ1-Ü")
                Me.rdsinosszekototid.Add("VDSINÖ2-Ü")
            End If

            ' Legyártjuk a CSV táblát
            Dim odic As New List(Of Integer)
            ' Widths of the nine table columns, in order; every row below uses nine cells or fewer
            ' to match.
            odic.Add(200)
            odic.Add(150)
            odic.Add(200)
            odic.Add(80)
            odic.Add(50)
            odic.Add(50)
            odic.Add(150)
            odic.Add(150)
            odic.Add(100)

            Dim query As New QueryTable
            query.Titles = New List(Of TitleElement)

            Dim I As Integer
            ' One untitled TitleElement per column; the column headers are written later as bold
            ' rows.
            For I = 0 To 8
                Dim t1 As New TitleElement("", odic(I))
                query.Titles.Add(t1)
            Next

            ' For system 2 the table opens with one row per FurnaceList entry whose PipeSystem is
            ' a Furnace. Each row shows the main type id and UsedPressure rounded to two decimals,
            ' so 1234.567 prints as "1234.57 [Pa]".
            If system = 2 Then
                ' Ha fűtésről van sz.
                ' Kazán adatai betolása
                query.AddBoldRow(New String() {"Kazán", "Rendszerellenállás [Pa]"}, Nothing, Nothing)
                For Each psr As PipeSystemReplacer In docr.FurnaceList
                    Dim bf As Furnace
                    bf = TryCast(psr.PipeSystem, Furnace)
                    If Not bf Is Nothing Then
                        query.AddRow(New String() {bf.MainTypeId, Math.Round(bf.UsedPressure, 2).ToString & " [Pa]"}, Nothing, Nothing)
                    End If
                Next
                query.BlankRow()
            End If

            ' The first dictionary maps a key to the element list listed as one block; the second
            ' maps the key to the block's heading. A heading is used only when there is more than
            ' one block.
            Dim systempipes As New Dictionary(Of Integer, List(Of PipeSystemReplacer))
            Dim systempipeNames As New Dictionary(Of Integer, String)

            ' Collection per connection happens only for system 8 when either the per-connection
            ' checkbox or RadioButton3 is set. Otherwise the whole layer forms one block.
            If system = 8 _
            AndAlso (rvakques.RDCheckBox.Checked _
            Or rvakques.RadioButton3.Checked) Then

                ' Without the per-connection checkbox, all chosen connections feed one block under
                ' key 0, and qqqq stays 0 for every connection.
                If Not rvakques.RDCheckBox.Checked Then
                    systempipes.Add(0, New List(Of PipeSystemReplacer))
                End If

                Dim qqqq As Integer = 0

                For I = 0 To docr.RoofDrainPublicConnections.Count - 1
                    If rvakques.RDCheckBox.Checked Then
                        qqqq = I
                        ' With RadioButton3 off, every connection is taken; with it on, only those
                        ' whose checkbox is ticked. Or does not short-circuit, so
                        ' RDCheckboxesList(I) is read even when RadioButton3 is off.
                        If Not rvakques.RadioButton3.Checked Or rvakques.RDCheckboxesList(I).Checked Then
                            systempipes.Add(qqqq, New List(Of PipeSystemReplacer))
                            Dim rdpctext As String = ""

                            ' The heading falls back to "<Nincs név>" when the element is not a
                            ' RoofDrainPC or its StrangName is empty.
                            If TypeOf docr.RoofDrainPublicConnections(I).PipeSystem Is RoofDrainPC Then
                                If TryCast(docr.RoofDrainPublicConnections(I).PipeSystem, RoofDrainPC).StrangName = "" Then
                                    rdpctext = "<Nincs név>"
                                Else
                                    rdpctext = TryCast(docr.RoofDrainPublicConnections(I).PipeSystem, RoofDrainPC).StrangName
                                End If
                            Else
                                rdpctext = "<Nincs név>"
                            End If


                            systempipeNames.Add(qqqq, rdpctext)
                        End If
                    End If
                    ' Uses the same selection test as above. The connection's whole reachable
                    ' network is appended to the block chosen by qqqq. MakePsrListRecursively
                    ' skips elements already in that list, so a shared block holds each element
                    ' once.
                    If Not rvakques.RadioButton3.Checked Or rvakques.RDCheckboxesList(I).Checked Then
                        MakePsrListRecursively(docr.RoofDrainPublicConnections(I), systempipes(qqqq))
                    End If

                Next
            Else
                ' Otherwise there is one block, under key 0, holding what getEntitiesOnLayer
                ' returns for the argument shown.
                systempipes.Add(0, doc.getEntitiesOnLayer(""))
            End If

            ' Először elemek összegyűjtése
            For Each j As Integer In systempipes.Keys


                ' Hastáblák/gyűjtők ürítése
                pipes.Clear()
                ' Per-block reset: the local tables and the wall tables are cleared here, and the
                ' other accumulators by ClearLists. This must happen before elementCollect so one
                ' block's counts do not leak into the next. checkedelements is not cleared, so
                ' wall pipes marked by WallPipeCollecting stay marked.
                fittings.Clear()
                floorheatingpipes.Clear()
                wallpipes.Clear()
                wallelementpipes.Clear()
                ClearLists()

                ' Fills pipes (family -> diameter -> element -> length), fittings (type name ->
                ' type id -> family -> counter table) and floorheatingpipes, together with the
                ' class fields.
                elementCollect(system__1, systempipes(j), pipes, fittings, floorheatingpipes)
                ' Set again after collection, which pumps messages through Application.DoEvents.
                Cursor.Current = Cursors.WaitCursor

                pipesName = ""

                ' The block heading goes into the first cell of the second header row, and only
                ' when several blocks exist.
                If systempipes.Count > 1 Then
                    pipesName = systempipeNames(j)

                End If


                query.BlankRow()
                ' Csövek kilistázása                
                query.AddBoldRow(New String() _
    {"Termékkód", "Típuscsalád", "Megnevezés", "Méret", "", "", "", "Valós csőhossz", "Mennyiség"}, Nothing, Nothing)
                query.AddRow(New String() _
                {pipesName, "", "", "Ø mm", "Ø mm", "Ø mm", "Egység csőhossz m", "m", "db"}, Nothing, Nothing)


                query.BlankRow()


                ' Ha épptárcsoport, akk kiirjuk a rows-be
                If system = 8 Then
                    ' One row per roof drain type id: the id, its seven stored strings, and the
                    ' count in the last column.
                    query.AddBoldRow("Tetőösszefolyók", Nothing)

                    For Each item As String In roofdrains.Keys
                        query.AddRow(New String() _
                                    {item, roofdrains_data(item)(0), roofdrains_data(item)(1), _
                                    roofdrains_data(item)(2), roofdrains_data(item)(3), roofdrains_data(item)(4), _
                                    roofdrains_data(item)(5), roofdrains_data(item)(6), _
                                    CStr(roofdrains(item))}, Nothing, Nothing)
                    Next

                    query.BlankRow()
                End If

                ' The main pipes are listed with floorh 0. This selects catalogue rows not marked
                ' isfloorpipe and lets couplings be counted for over-long runs.
                query.AddBoldRow(Convert.ToString("Csövek", Globalization.CultureInfo.CurrentUICulture), Nothing)

                ' Falsík/padló
                makePipeList(pipes, query, listOfResourcesDialogResult, 0)

                query.BlankRow()

                ' Sections for system 2 only: floor heating pipes, wall connection pipes, surface
                ' elements and rails.
                If system__1 = 2 Then
                    query.BlankRow()
                    query.AddBoldRow(Convert.ToString("Padlófűtés csövek", Globalization.CultureInfo.CurrentUICulture), Nothing)
                    ' floorh 1 picks floor-pipe catalogue rows and adds no couplings. It also
                    ' makes makePipeList append the fixing-pin and manifold rows after the pipes.
                    makePipeList(floorheatingpipes, query, listOfResourcesDialogResult, 1)


                    query.BlankRow()

                    If wallpipes.Count > 0 Then
                        query.AddBoldRow(Convert.ToString("Falfűtés bekötő cső", Globalization.CultureInfo.CurrentUICulture), Nothing)

                        ' Adds each wallelementpipes total under the entry key "x" of the matching
                        ' family/diameter table in wallpipes, so makePipeList sums it with the
                        ' element lengths. The outer key is the family and the inner key the
                        ' diameter, whatever the loop variable names suggest.
                        For Each wallid As String In wallelementpipes.Keys
                            If Not wallpipes.ContainsKey(wallid) Then
                                wallpipes.Add(wallid, New Hashtable)
                            End If
                            For Each pipefamily As String In wallelementpipes(wallid).Keys
                                If Not DirectCast(wallpipes(wallid), Hashtable).ContainsKey(pipefamily) Then
                                    DirectCast(wallpipes(wallid), Hashtable).Add(pipefamily, New Hashtable)
                                End If
                                DirectCast(DirectCast(wallpipes(wallid), Hashtable)(pipefamily), Hashtable).Add("x", wallelementpipes(wallid)(pipefamily))
                            Next
                        Next
                        ' wallh 1 selects catalogue rows marked iswallpipe; floorh 0 still allows
                        ' couplings for over-long runs.
                        makePipeList(wallpipes, query, listOfResourcesDialogResult, 0, 1)


                        query.BlankRow()
                    End If

                    ' The shared heading is printed once if either dry or wet elements exist.
                    If dryelements.Count > 0 OrElse wetelements1.Count > 0 Then
                        query.AddBoldRow("Felület hűtés/fűtés elemek", Nothing)
                    End If

                    If dryelements.Count > 0 Then
                        query.BlankRow()
                        query.AddBoldRow("Száraz panelek", Nothing)
                        ' One row per dry panel type id, with its count in the last column.
                        ' dryelements is not reset between blocks.
                        For Each item As String In dryelements.Keys
                            query.AddRow(New String() {item, "", "", "", "", "", "", "", dryelements(item).ToString}, Nothing, Nothing)
                        Next

                    End If

                    If wetelements1.Count > 0 Then
                        'szétkapált elemek kilistázása

                        query.BlankRow()
                        ' Replace turns the same source text into "Cső hossz [mm]" and "Cső hossz"
                        ' for the two length columns.
                        query.AddBoldRow(New String() _
        {"Falfűtés cső", "Cső hossz:".Replace(":", " [mm]"), "Regiszterek", "Cső hossz:".Replace(":", "")}, Nothing, Nothing)


                        For I = 0 To wetelements1.Count - 1
                            ' The last circuit row also carries the unit text "[m]" in the
                            ' quantity column, just above the summed pipe row that follows.
                            If I = wetelements1.Count - 1 Then
                                query.AddRow(New String() {wetelements1(I)(0), wetelements1(I)(1), wetelements1(I)(2), wetelements1(I)(3), _
                                                           "", "", "", "", "[m]"}, Nothing, Nothing)
                            Else
                                query.AddRow(New String() {wetelements1(I)(0), wetelements1(I)(1), wetelements1(I)(2), wetelements1(I)(3)}, Nothing, Nothing)
                            End If

                        Next

                        ' Wraps wetelements2 as family 0, diameter "10", entry "x", so
                        ' makePipeList lists it like one pipe. Family 0 takes the summed-cutting
                        ' path, and the String key "x" keeps couplings out. newrow False and
                        ' needfitting False suppress the leading blank row and the couplings.
                        Dim asd As New Hashtable
                        asd.Add(0, New Hashtable)
                        DirectCast(asd(0), Hashtable).Add("10", New Hashtable)
                        DirectCast(DirectCast(asd(0), Hashtable)("10"), Hashtable).Add("x", wetelements2)

                        makePipeList(asd, query, listOfResourcesDialogResult, 0, 1, False, False)

                        query.BlankRow()
                    End If

                    ' The rail count is wetfastenings / 2000 rounded up, so 4500 gives 3. The type
                    ' id is the first fastening row for family 0.
                    If wetfastenings > 0 Then
                        query.BlankRow()
                        query.AddBoldRow(New String() _
                                        {"Rögzítősínek", "", "", "", "", "", "", "", "Darab"}, Nothing, Nothing)
                        query.AddRow(New String() _
                        {GetFastening(0), "", "", "", "", "", "", "", CInt(Math.Ceiling(wetfastenings / 2000)).ToString}, Nothing, Nothing)
                    End If
                End If

                ' One row per family and diameter: the Euroconus type id from the database, the
                ' family name, the diameter and the count. euroconus_elements is not reset by
                ' ClearLists, so its counts accumulate over blocks.
                If euroconus_elements.Count > 0 Then
                    query.BlankRow()
                    query.AddBoldRow(New String() _
                                     {"Euroconus", "", "", "", "", "", "", "", ""}, Nothing, Nothing)
                    For Each fce As Integer In euroconus_elements.Keys
                        For Each dce As String In euroconus_elements(fce).Keys
                            query.AddRow(New String() _
                            {GetEuroconus(fce, dce), SoilCalc.GetFamilyName(fce), "", dce, "", "", "", "", euroconus_elements(fce)(dce).ToString}, Nothing, Nothing)
                        Next
                    Next

                End If

                ' Szerelvények kilistázása
                makeFittingList(fittings, query)

                ' Extra sections for system 8: code rows from vdeks, fixing rows, rail and
                ' threaded-rod rows, weld counts and insulation areas.
                If system = 8 Then
                    Dim test As New SortedDictionary(Of Double, String)
                    query.AddBoldRow("Elektrofitting:", Nothing)
                    For Each ce As String In vdeks.Keys
                        ' Keys are diameter texts. Converting them to Double in a SortedDictionary
                        ' orders the rows numerically, so "90" comes before "110", which a string
                        ' sort would reverse.
                        test.Add(CDbl(ce), CStr(vdeks(ce)))
                    Next
                    For Each ce As Double In test.Keys
                        Dim text As String = CStr(ce)
                        ' Two-character diameters get a leading zero so the codes have three
                        ' digits: 63 gives "VDEK063" and 110 gives "VDEK110".
                        If text.Length = 2 Then text = "0" & text
                        text = "VDEK" & text
                        query.AddRow(New String() {text, "PEHD", "Elektrokarmantyú - " & ce, "", "", "", "", "", test(ce)}, Nothing, Nothing)
                    Next

                    query.BlankRow()
                    query.BlankRow()
                    query.AddBoldRow("Rögzítés:", Nothing)
                    query.BlankRow()

                    test.Clear()
                    For Each ce As String In Me._fixes.Keys
                        test.Add(CDbl(ce), CStr(Me._fixes(ce)))
                    Next
                    For Each ce As Double In test.Keys
                        Dim text As String = CStr(ce)
                        If text.Length = 2 Then text = "0" & text
                        ' Uses the same padding for the fixhold codes, so 63 gives "VDFM063-Ü".
                        text = "VDFM" & text & "-Ü"
                        query.AddRow(New String() {text, "Acél rögzítés", "Fix csőmegfogás" & ce & " mm", "", "", "", "", "", test(ce)}, Nothing, Nothing)
                    Next

                    test.Clear()
                    ' Simple fixings are reduced by the fixholds at the same diameter. Above 210,
                    ' half the fixholds, rounded down, are added back, and the result never goes
                    ' below zero. For example, 10 simple fixings and 4 fixholds give 6 at diameter
                    ' 160 and 8 at diameter 250.
                    For Each ce As String In Me.raindrainsimplefixes.Keys
                        Dim val As Integer = Me.raindrainsimplefixes(ce)
                        If Me._fixes.ContainsKey(ce) Then
                            val = val - Me._fixes(ce)
                            If CDbl(ce) > 210 Then val = CInt(val + Math.Floor(Me._fixes(ce) / 2))
                            If val < 0 Then val = 0
                        End If
                        test.Add(CDbl(ce), CStr(val))
                    Next
                    For Each ce As Double In test.Keys
                        Dim text As String = CStr(ce)
                        If text.Length = 2 Then text = "0" & text
                        text = "VDEM" & text & "-Ü"
                        query.AddRow(New String() {text, "Acél rögzítés", "Egyszerű csőmegfogás" & ce & " mm", "", "", "", "", "", test(ce)}, Nothing, Nothing)
                    Next

                    ' A rail slot is printed only above 1 m, as 6 m lengths rounded up, so 13.2 m
                    ' gives 3.
                    For I = 0 To 2
                        If rdsin(I) > 1 Then
                            query.AddRow(New String() {rdsintid(I), "Acél rögzítés", rdsinname(I), "", "", "", "", "", CInt(Math.Ceiling(rdsin(I) / 6)).ToString}, Nothing, Nothing)
                        End If
                    Next

                    ' Connectors are rail lengths minus one, and slots 1 and 2 share connector
                    ' type 1. For example, 13.2 m in slot 0 gives 2. An empty slot gives -1, which
                    ' the > 0 test below drops.
                    rdsinosszekoto(0) = CInt(Math.Ceiling(rdsin(0) / 6)) - 1
                    rdsinosszekoto(1) = CInt(Math.Ceiling((rdsin(2) + rdsin(1)) / 6)) - 1
                    For I = 0 To 1
                        If rdsinosszekoto(I) > 0 Then
                            query.AddRow(New String() {rdsinosszekototid(I), "Acél rögzítés", rdsinosszekotoname(I), "", "", "", "", "", rdsinosszekoto(I).ToString}, Nothing, Nothing)
                        End If
                    Next

                    ' The threaded-rod, clip, nut and anchor rows are skipped when the project
                    ' property VacuumRoofFixMode equals 2.
                    If CInt(WeltaVex.ProjectMan.ProjectManager.Instance.Project.GetProperty("VacuumRoofFixMode")) <> 2 Then

                        ' Rods per band divide the metres by 2, 1.5 and 1, each rounded up: 5 m, 3
                        ' m and 1.2 m give 3 + 2 + 2 = 7. Math.Ceiling returns Double, and the
                        ' Integer sum relies on implicit conversion.
                        Dim threaded_rods_count As Integer = 0
                        threaded_rods_count += Math.Ceiling(threadedrods(0) / 2)
                        threaded_rods_count += Math.Ceiling(threadedrods(1) / 1.5)
                        threaded_rods_count += Math.Ceiling(threadedrods(2))

                        ' Each of the three rod rows is printed even when its count is 0.
                        query.AddRow(New String() {"VDMEN1M-Ü", "Acél rögzítés", "menetes szár horg. M10/1000", "40-160", "", "", "", "", Math.Ceiling(threadedrods(0) / 2).ToString}, Nothing, Nothing)
                        query.AddRow(New String() {"VDMEN1M-Ü", "Acél rögzítés", "menetes szár horg. M10/1000", "200", "", "", "", "", Math.Ceiling(threadedrods(1) / 1.5).ToString}, Nothing, Nothing)
                        query.AddRow(New String() {"VDMEN1M-Ü", "Acél rögzítés", "menetes szár horg. M10/1000", "250-315", "", "", "", "", Math.Ceiling(threadedrods(2)).ToString}, Nothing, Nothing)

                        ' Clip rows per profile are printed only when their count is above 0. The
                        ' 27/18 and 38/40 counts are rail metres / 2 rounded up.
                        If Math.Ceiling(rdsin(0) / 2) > 0 Then query.AddRow(New String() _
                        {"VDKAP27/18-Ü", "Acél rögzítés", "tartókapocs profil 27/18 M10", "", "", "", "", "", Math.Ceiling(rdsin(0) / 2).ToString}, Nothing, Nothing)

                        If Math.Ceiling(rdsin(1) / 2) > 0 Then query.AddRow(New String() _
                        {"VDKAP38/40-Ü", "Acél rögzítés", "tartókapocs profil 38/40 M10", "", "", "", "", "", Math.Ceiling(rdsin(1) / 2).ToString}, Nothing, Nothing)

                        ' The 40/60 clip count rounds up once over slot 2 plus slot 1 / 1.5, so
                        ' 1.2 + 3 / 1.5 = 3.2 gives 4. This is not the sum of the two rod counts.
                        If Math.Ceiling(threadedrods(2) + threadedrods(1) / 1.5) > 0 Then query.AddRow(New String() _
                        {"VDKAP40/60-Ü", "Acél rögzítés", "tartókapocs profil 40/60 M10", "", "", "", "", "", Math.Ceiling(threadedrods(2) + threadedrods(1) / 1.5).ToString}, Nothing, Nothing)

                        ' Two nuts and two washers per rod, so 7 rods give 14 of each.
                        If threaded_rods_count > 0 Then
                            query.AddRow(New String() {"VDANYAM10-Ü", "Acél rögzítés", "hatlapú anya horg. M10", "", "", "", "", "", (threaded_rods_count * 2).ToString}, Nothing, Nothing)
                            query.AddRow(New String() {"VDAL-Ü", "Acél rögzítés", "alátét horg. 10.5X36X2 MM", "", "", "", "", "", (threaded_rods_count * 2).ToString}, Nothing, Nothing)

                            ' Trapezoid hangers and dowels use the same divisors, applied to the
                            ' FixingMode 0 and FixingMode 1 subsets respectively.
                            Dim threaded_trap_count As Integer = 0
                            threaded_trap_count = Math.Ceiling(threadedrods0(0) / 2)
                            threaded_trap_count += Math.Ceiling(threadedrods0(1) / 1.5)
                            threaded_trap_count += Math.Ceiling(threadedrods0(2))
                            Dim threaded_dubel_count As Integer = 0
                            threaded_dubel_count = Math.Ceiling(threadedrods1(0) / 2)
                            threaded_dubel_count += Math.Ceiling(threadedrods1(1) / 1.5)
                            threaded_dubel_count += Math.Ceiling(threadedrods1(2))
                            If threaded_trap_count > 0 Then
                                query.AddRow(New String() {"VDTRAPFM10-Ü", "Acél rögzítés", "trapézlemez függeszték M10", "", "", "", "", "", threaded_trap_count.ToString}, Nothing, Nothing)
                                query.AddRow(New String() {"VDCSAVM8/100-Ü", "Acél rögzítés", "hatlapfejű csavar M8x100 5.6 horg.", "", "", "", "", "", threaded_trap_count.ToString}, Nothing, Nothing)
                                query.AddRow(New String() {"VDANYAM8-Ü", "Acél rögzítés", "hatlapú-anya horg.M 8", "", "", "", "", "", (threaded_trap_count * 2).ToString}, Nothing, Nothing)
                            End If

                            If threaded_dubel_count > 0 Then
                                query.AddRow(New String() {"VDDÜBM10-Ü", "Acél rögzítés", "Beton dübel", "", "", "", "", "", threaded_dubel_count.ToString}, Nothing, Nothing)
                                query.AddRow(New String() {"VDANYAM10-Ü", "Acél rögzítés", "csavaranya M10", "", "", "", "", "", (threaded_dubel_count * 2).ToString}, Nothing, Nothing)
                                query.AddRow(New String() {"VDAL-Ü", "Acél rögzítés", "10-es alátét", "", "", "", "", "", threaded_dubel_count.ToString}, Nothing, Nothing)
                            End If
                        End If

                    End If

                    query.BlankRow()
                    query.AddBoldRow("Szerelési információk:", Nothing)

                    query.BlankRow()
                    ' Weld rows are sorted by numeric diameter, with the code "HG-" followed by
                    ' the diameter.
                    query.AddBoldRow("Hegesztések száma", Nothing)
                    query.AddRow(New String() {"Átmérő", "", "", "", "", "", "", "", "Darab"}, Nothing, Nothing)
                    test.Clear()
                    For Each ce As String In Me.raindrainweldes.Keys
                        test.Add(CDbl(ce), CStr(Me.raindrainweldes(ce)))
                    Next
                    For Each ce As Double In test.Keys
                        query.AddRow(New String() _
                                    {"HG-" & ce, "", "PE-HD Hegesztés Ø" & ce, "", "", "", "", "", test(ce)}, Nothing, Nothing)
                    Next


                    query.BlankRow()

                    ' Area per diameter in m² is length in mm / 1000 × π × diameter in mm / 1000 ×
                    ' 1.02, rounded to 2 decimals. For example, 10000 mm of diameter 110 gives
                    ' 3.52. The total sums the rounded values.
                    query.AddBoldRow("Hőszigetelés", Nothing)
                    query.AddBoldRow(New String() {"", "", "", "", "", "", "", "", "m²"}, Nothing, Nothing)
                    Dim tst As New SortedDictionary(Of Double, Double)
                    For Each q As String In pipeslist.Keys
                        tst.Add(CDbl(q), pipeslist(q))
                    Next
                    Dim totalinsarea As Double = 0
                    For Each q As Double In tst.Keys
                        totalinsarea += Math.Round(tst(q) / 1000 * 3.141592653589793 * (q / 1000) * 1.02, 2)
                        query.AddRow(New String() _
                        {"", "", "Hőszigetelés Ø" & q, "", "", "", "", "", Math.Round(tst(q) / 1000 * 3.141592653589793 * (q / 1000) * 1.02, 2).ToString}, Nothing, Nothing)
                    Next
                    query.AddRow(New String() _
                                {"", "", "Hőszigetelés összfelület", "", "", "", "", "", totalinsarea.ToString}, Nothing, Nothing)


                End If

            Next


            Cursor.Current = Cursors.Default


            Dim qlf As New QueryListForm
            qlf.licenseeventlog = 1

            ' The file name is the project name, "_anyaglista" and the enum member name for the
            ' system number. Enum.GetName gives Nothing for a number with no member, and
            ' String.Format writes Nothing as no text.
            Dim filename As String = String.Format("{0}_anyaglista{1}", ProjectManager.Instance.Project.Name, _
                                                   [Enum].GetName(GetType(Global.Localization.Localization_Watercalculation.NameBySystemProp), _
                                                                  CType(system__1, Global.Localization.Localization_Watercalculation.NameBySystemProp)))


            qlf.Initialize(query, filename, filename)
            VersionShift.ShowModal(qlf, True)

        End Sub


#End Region

#Region "List generation"
        ' Csövek kilistázása családonként és átmérőnként
        Private Sub makePipeList(ByVal pipes As Hashtable, ByRef qt As QueryTable, ByVal listOfResourcesDialogResult As ListOfResourcesDialogResult, _
                                 ByVal floorh As Integer, Optional ByVal wallh As Integer = 0, Optional ByVal newrow As Boolean = True, _
                                 Optional ByVal needfitting As Boolean = True)

            ' For each family and diameter in pipes, fetches the catalogue type ids and unit
            ' lengths and lists the total either as coils or as straight pieces. Inner values are
            ' run lengths in metres from getPipeFullLength, 0 placeholders, or extra entries such
            ' as "x". floorh and wallh choose the catalogue rows, and needfitting allows couplings
            ' for over-long runs.
            Dim pm As New ProgressMeter
            pm.Start("Csövek adatainak listázása...")
            pm.SetLimit(pipes.Count)

            If newrow Then
                qt.BlankRow()
            End If

            ' Maps a diameter text to the total floor heating length, used for the fixing-pin rows
            ' at the end.
            Dim families As IEnumerator = pipes.Keys.GetEnumerator
            Dim fixlengths As New Dictionary(Of String, Double)

            While families.MoveNext
                Dim diameters As Hashtable = CType(pipes(families.Current), Hashtable)
                Dim diameterkeys As IEnumerator = diameters.Keys.GetEnumerator

                While diameterkeys.MoveNext
                    Dim typeids As New ArrayList
                    Dim lengths As New ArrayList

                    ' typeids and lengths come back index-aligned: lengths(i) is the unit length
                    ' of typeids(i).
                    GetTypeID_Pack_By_Diameter_Family(Integer.Parse(families.Current.ToString), diameterkeys.Current.ToString, typeids, lengths, floorh, wallh)

                    ' With no catalogue row, only an error line is written for this diameter and
                    ' its pipes are not counted.
                    If typeids.Count = 0 Then
                        qt.AddBoldRow("Adatbázis hiba: a cső nem található az adatbázisban!", Nothing)
                    Else
                        Dim psrs As Hashtable = CType(diameters(diameterkeys.Current), Hashtable)
                        Dim psrkeys As IEnumerator = psrs.Keys.GetEnumerator

                        ' Uses coils when the Coil option is on and some unit length is 15 or
                        ' more, or when every unit length is 15 or more. With units {6, 50}, coils
                        ' are used only when Coil is on; with units {50, 100}, coils are used
                        ' either way.
                        If (listOfResourcesDialogResult.Coil AndAlso existsLongerThan15(lengths)) OrElse isMinLongerThan15(lengths) Then
                            ' Tekercs
                            Dim sumlength As Double = 0
                            While psrkeys.MoveNext
                                ' Zero entries are connected pipes whose length is already in the
                                ' run total stored on the run's first pipe.
                                If psrs(psrkeys.Current).Equals(0) Then
                                    sumlength += 0
                                Else
                                    sumlength += CDbl(psrs(psrkeys.Current))
                                End If
                            End While

                            ' The coil is the longest unit length, and coilcount is the total
                            ' divided by that length, rounded down.
                            Dim coilindex As Integer = getCoilType(sumlength, typeids, lengths)
                            Dim coillength As Integer = CInt(lengths(coilindex))
                            Dim coilcount As Integer = CInt(Math.Truncate(Math.Floor(sumlength / coillength)))
                            Dim pieces As String
                            ' The quantity text is "n" when the total fits in n coils and "n+1"
                            ' otherwise, and "0+1" becomes "1". With 50 m coils, 100 gives "2",
                            ' 130 gives "2+1" and 30 gives "1".
                            If sumlength <= coilcount * coillength Then
                                pieces = String.Format("{0}", coilcount)
                            Else
                                pieces = String.Format("{0}+1", coilcount)
                            End If
                            If pieces.Equals("0+1") Then
                                pieces = "1"
                            End If

                            Dim familyname As String = String.Empty
                            familyname = SoilCalc.GetFamilyName(Integer.Parse(families.Current.ToString))
                            Dim diameter As Double
                            Try
                                ' A diameter text that GetDiameterNum cannot convert is shown as
                                ' 0.
                                diameter = DrawingManager.GetDiameterNum(diameterkeys.Current.ToString)
                            Catch ex As Exception
                                diameter = 0
                            End Try

                            qt.AddRow(New String() {typeids(coilindex).ToString, familyname, typeids(coilindex).ToString, diameter.ToString, "", "", _
                                                    lengths(coilindex).ToString & " (Tekercs)", Math.Round(sumlength, 2).ToString, pieces}, Nothing, Nothing)

                            ' Floor heating coils add their total to the fixing-pin length for
                            ' their diameter.
                            If floorh = 1 Then
                                If Not fixlengths.ContainsKey(diameter.ToString) Then fixlengths.Add(diameter.ToString, 0)
                                fixlengths(diameter.ToString) += sumlength
                            End If
                        Else
                            ' Szál
                            Dim pieceindexes As New ArrayList
                            ' In piece mode, pieces maps a unit-length index to a
                            ' SumPiecesAndSumLength with its piece count and length.
                            Dim pieces As New Hashtable
                            Dim maxindex As Integer = -1
                            Dim sumlength As Double = 0

                            ' In this branch at least one unit length is below 15, since otherwise
                            ' isMinLongerThan15 would have chosen coils. The call therefore
                            ' succeeds and leaves maxindex on the longest such length.
                            If getSorterPipesNrFromList(lengths, pieceindexes, maxindex) Then
                                While psrkeys.MoveNext
                                    Dim pipelength As Double
                                    If psrs(psrkeys.Current).Equals(0) Then
                                        pipelength = 0
                                    Else
                                        pipelength = CDbl(psrs(psrkeys.Current))
                                    End If
                                    sumlength += pipelength

                                    ' Families "0", "2" and "14" are cut as one total after the
                                    ' loop; per run, only couplings are counted, one per unit
                                    ' length exceeded. For a 14 run with a longest short unit of
                                    ' 6: 14 > 6, then 8 > 6, then 2 stops the loop, giving 2
                                    ' couplings.
                                    If families.Current.ToString = "0" OrElse families.Current.ToString = "2" OrElse families.Current.ToString = "14" Then
                                        ' Couplings need floorh 0, needfitting and a
                                        ' PipeSystemReplacer key, so entries like "x" never reach
                                        ' CouplingToLongPipe.
                                        If floorh = 0 AndAlso needfitting AndAlso TypeOf psrkeys.Current Is PipeSystemReplacer Then
                                            While pipelength > CDbl(lengths(maxindex))
                                                CouplingToLongPipe(CType(psrkeys.Current, PipeSystemReplacer))
                                                pipelength -= CDbl(lengths(maxindex))
                                            End While
                                        End If
                                    ElseIf pipelength > 0 AndAlso Not isFromOnePiece(lengths, pieceindexes, pieces, maxindex, pipelength) Then
                                        ' Other families are cut run by run. A run that fits one
                                        ' unit takes the shortest fitting unit, and a longer run
                                        ' is split recursively with one coupling per joint. Zero
                                        ' placeholders are skipped.
                                        cutToPiecesRecursive(lengths, pieceindexes, pieces, maxindex, pipelength, TryCast(psrkeys.Current, PipeSystemReplacer), floorh, needfitting AndAlso TypeOf psrkeys.Current Is PipeSystemReplacer)
                                    End If
                                End While

                                ' The summed total is cut with no element and needfitting False,
                                ' so no couplings are added here.
                                If families.Current.ToString = "0" OrElse families.Current.ToString = "2" OrElse families.Current.ToString = "14" Then
                                    If Not isFromOnePiece(lengths, pieceindexes, pieces, maxindex, sumlength) Then
                                        cutToPiecesRecursive(lengths, pieceindexes, pieces, maxindex, sumlength, Nothing, floorh, False)
                                    End If
                                End If
                            End If

                            ' One row per unit-length index used, with its piece count and
                            ' recorded length.
                            Dim piecekeys As IEnumerator = pieces.Keys.GetEnumerator
                            While piecekeys.MoveNext
                                Dim piececount As Integer = CType(pieces(piecekeys.Current), SumPiecesAndSumLength).SumPieces
                                Dim piecelength As Double = CType(pieces(piecekeys.Current), SumPiecesAndSumLength).SumLength
                                Dim familyname As String = SoilCalc.GetFamilyName(Integer.Parse(families.Current.ToString))
                                Dim diameter As Double
                                Try
                                    diameter = DrawingManager.GetDiameterNum(diameterkeys.Current.ToString)
                                Catch ex As Exception
                                    diameter = 0
                                End Try

                                ' For system 8, the row for this diameter is built from pipeslist:
                                ' metres are mm / 1000 and the quantity is mm / 5000 rounded up,
                                ' so 12300 mm gives 12.3 and 3. Each piece index overwrites the
                                ' same diameter entry, so the last index enumerated supplies the
                                ' type id.
                                If system = 8 Then
                                    pipesuilist_for_rd(diameter) = New String() {typeids(CInt(piecekeys.Current)).ToString, familyname, _
                                                                                   typeids(CInt(piecekeys.Current)).ToString, diameter.ToString, "", "", _
                                                                                   lengths(CInt(piecekeys.Current)).ToString & " (Szál)", _
                                                                                   Math.Round(pipeslist(diameter.ToString) / 1000, 2).ToString, _
                                                                                   Convert.ToInt32(Math.Ceiling(pipeslist(diameter.ToString) / 5000)).ToString}
                                Else
                                    qt.AddRow(New String() {typeids(CInt(piecekeys.Current)).ToString, familyname, _
                                                            typeids(CInt(piecekeys.Current)).ToString, diameter.ToString, "", "", _
                                                            lengths(CInt(piecekeys.Current)).ToString & " (Szál)", _
                                                            Math.Round(piecelength, 2).ToString, piececount.ToString}, Nothing, Nothing)
                                End If

                                ' Floor heating pieces add their recorded length to the fixing-pin
                                ' total.
                                If floorh = 1 Then
                                    If Not fixlengths.ContainsKey(diameter.ToString) Then fixlengths.Add(diameter.ToString, 0)
                                    fixlengths(diameter.ToString) += piecelength
                                End If
                            End While
                        End If
                    End If
                End While

                ' Progress advances once per family, matching SetLimit(pipes.Count); DoEvents
                ' keeps the window responsive.
                pm.MeterProgress()
                Application.DoEvents()
            End While

            ' System 8 rows print in ascending diameter, and each row's quantity is added to vdeks
            ' for that diameter. This must run before execute prints the vdeks rows.
            If system = 8 Then
                Dim rddiameter As Double
                For Each rdkey As Double In pipesuilist_for_rd.Keys
                    rddiameter = rdkey
                    qt.AddRow(pipesuilist_for_rd(rddiameter), Nothing, Nothing)
                    If Not vdeks.ContainsKey(rddiameter.ToString) Then
                        vdeks.Add(rddiameter.ToString, 0)
                    End If
                    vdeks(rddiameter.ToString) += CInt(pipesuilist_for_rd(rddiameter)(8))
                Next
            End If

            ' Floor heating fixing section: one pin row per diameter with the total metres and
            ' pins = metres / 0.75 rounded, so 30 m gives 40.
            If floorh = 1 Then
                qt.BlankRow()
                qt.AddBoldRow("Padlófűtés szerelvények", Nothing)
                qt.BlankRow()
                qt.AddRow(New String() {"Megnevezés", "Átmérő", "Teljes hossz [m]", "", "", "", "", "", ""}, Nothing, Nothing)

                For Each fixdiameter As String In fixlengths.Keys
                    qt.AddRow(New String() {"Rögzítőtüske", fixdiameter, Convert.ToInt32(Math.Round(fixlengths(fixdiameter))).ToString, "", "", "", "", "", _
                                            Convert.ToInt32(Math.Round(fixlengths(fixdiameter) / 0.75)).ToString}, Nothing, Nothing)
                Next

                ' One row per fixing mode name, with its summed Area rounded to whole m².
                For Each fixmode As String In floorheatingfixes.Keys
                    qt.AddRow(New String() {fixmode & "[m²]", "", "", "", "", "", "", "", _
                                            Convert.ToInt32(Math.Round(floorheatingfixes(fixmode))).ToString}, Nothing, Nothing)
                Next

                qt.BlankRow()
                qt.AddRow(New String() {"Padlófűtés osztógyűjtő Keverőegység:"}, Nothing, Nothing)
                For Each mixing As Integer In floorheatingmanifoldmixings.Keys
                    ' Ids of -1 are not printed; GetAttByID supplies the type id text for the
                    ' others.
                    If mixing > -1 Then
                        qt.AddRow(New String() {GetAttByID(mixing, "floorheatingmixing", "typeid"), "", "", "", "", "", "", "", _
                                                floorheatingmanifoldmixings(mixing).ToString}, Nothing, Nothing)
                    End If
                Next

                qt.BlankRow()
                qt.AddRow(New String() {"Padlófűtés osztógyűjtő Doboz:"}, Nothing, Nothing)
                For Each box As Integer In floorheatingmanifoldboxes.Keys
                    If box > -1 Then
                        qt.AddRow(New String() {GetAttByID(box, "manifoldbox", "typeid"), "", "", "", "", "", "", "", _
                                                floorheatingmanifoldboxes(box).ToString}, Nothing, Nothing)
                    End If
                Next
            End If

            pm.Stop()
        End Sub

        ' Egy darabból kijön-e a cső
        Private Function isFromOnePiece(ByVal lenghts As ArrayList, ByVal nrOfPiecesShorterThan15 As ArrayList, ByRef nrAndPiece As Hashtable, _
                                        ByVal nrMaxLengthShorterThan15 As Integer, ByRef currentLenght As Double) As Boolean
            ' If the length fits in the longest short unit, picks the shortest short unit that
            ' still fits and records one piece with the actual length, not the unit length.
            ' Otherwise returns False and records nothing. With units {3, 6}: 2.5 goes to 3, 4
            ' goes to 6, and 7 returns False. currentLenght is only read.
            Dim maxlength As Integer
            Dim nr As Integer = -1

            maxlength = CInt(lenghts(nrMaxLengthShorterThan15))
            If currentLenght <= maxlength Then
                nr = nrMaxLengthShorterThan15
                For i As Integer = 0 To nrOfPiecesShorterThan15.Count - 1
                    Dim index As Integer = CInt(nrOfPiecesShorterThan15(i))
                    If currentLenght <= CInt(lenghts(index)) AndAlso CInt(lenghts(index)) < CInt(lenghts(nr)) Then
                        nr = CInt(nrOfPiecesShorterThan15(i))
                    End If
                Next
            End If

            If nr <> -1 Then
                If nrAndPiece.ContainsKey(nr) Then
                    CType(nrAndPiece(nr), SumPiecesAndSumLength).Append(1, currentLenght)
                Else
                    nrAndPiece.Add(nr, New SumPiecesAndSumLength(1, currentLenght))
                End If
                Return True
            End If

            Return False
        End Function

        ' Darabolás szálakra
        Private Sub cutToPiecesRecursive(ByVal lenghts As ArrayList, ByVal nrOfPiecesShorterThan15 As ArrayList, ByRef nrAndPiece As Hashtable, _
                                         ByVal nrMaxLengthShorterThan15 As Integer, ByRef currentLenght As Double, ByVal psr As PipeSystemReplacer, _
                                         ByVal floorh As Integer, Optional ByVal needfitting As Boolean = True)
            ' Consumes currentLenght, which is ByRef, so the caller's variable ends at 0. While
            ' the rest is at least the longest short unit, each step takes a full unit of that
            ' length; otherwise it takes the shortest short unit that covers the rest. It records
            ' unit lengths. With units {3, 6} and 14: 6 leaves 8, 6 leaves 2, then 3 is taken.
            If currentLenght = 0 Then Return

            If CInt(lenghts(nrMaxLengthShorterThan15)) <= currentLenght Then
                Dim maxlength As Integer = CInt(lenghts(nrMaxLengthShorterThan15))
                currentLenght = currentLenght - maxlength
                If nrAndPiece.ContainsKey(nrMaxLengthShorterThan15) Then
                    CType(nrAndPiece(nrMaxLengthShorterThan15), SumPiecesAndSumLength).Append(1, maxlength)
                Else
                    nrAndPiece.Add(nrMaxLengthShorterThan15, New SumPiecesAndSumLength(1, maxlength))
                End If
            Else
                Dim piecelength As Integer
                Dim nr As Integer = nrMaxLengthShorterThan15
                For i As Integer = 0 To nrOfPiecesShorterThan15.Count - 1
                    Dim index As Integer = CInt(nrOfPiecesShorterThan15(i))
                    If currentLenght <= CInt(lenghts(index)) AndAlso CInt(lenghts(index)) < CInt(lenghts(nr)) Then
                        nr = CInt(nrOfPiecesShorterThan15(i))
                    End If
                Next
                piecelength = CInt(lenghts(nr))
                currentLenght = currentLenght - piecelength
                If nrAndPiece.ContainsKey(nr) Then
                    CType(nrAndPiece(nr), SumPiecesAndSumLength).Append(1, piecelength)
                Else
                    nrAndPiece.Add(nr, New SumPiecesAndSumLength(1, piecelength))
                End If
            End If

            ' The last unit can be longer than the rest, and the overshoot is dropped.
            If currentLenght < 0 Then
                currentLenght = 0
            End If

            ' Each remainder means another joint, so each recursion step adds one coupling when
            ' floorh is 0 and needfitting is set. The 14 example adds 2.
            If currentLenght > 0 Then
                If floorh = 0 Then
                    If needfitting Then
                        CouplingToLongPipe(psr)
                    End If
                End If
                cutToPiecesRecursive(lenghts, nrOfPiecesShorterThan15, nrAndPiece, nrMaxLengthShorterThan15, currentLenght, psr, floorh, needfitting)
            End If
        End Sub

        ' 15 m-nél rövidebb szálak indexei, és a leghosszabb közülük
        Private Function getSorterPipesNrFromList(ByVal lenghts As ArrayList, ByVal nrOfPiecesShorterThan15 As ArrayList, ByRef nrMAxLength As Integer) As Boolean
            ' Collects the indexes of unit lengths below 15 and leaves the longest of them in
            ' nrMAxLength, which callers pass in as -1. For {6, 3, 50} this gives indexes {0, 1}
            ' and 0. Returns False when no length is below 15.
            For i As Integer = 0 To lenghts.Count - 1
                If CInt(lenghts(i)) < 15 Then
                    nrOfPiecesShorterThan15.Add(i)
                    If nrMAxLength = -1 OrElse CInt(lenghts(nrMAxLength)) < CInt(lenghts(i)) Then
                        nrMAxLength = i
                    End If
                End If
            Next

            Return Not (nrOfPiecesShorterThan15.Count = 0)
        End Function

        ' Toldó a hosszú csövekhez
        Private Sub CouplingToLongPipe(ByVal psr As PipeSystemReplacer)
            ' Adds one coupling at the pipe's own diameter when its UseCoupling is set. Callers
            ' pass needfitting False whenever the element may be Nothing, because this cast needs
            ' an element.
            Dim longpipe As Pipe = CType(psr.PipeSystem, Pipe)

            If longpipe.UseCoupling Then
                Dim coup As String = String.Empty
                Dim coup2 As String = ""

                ' Both ends use Connectivity0 and the same diameter, and only the first result,
                ' coup, is used.
                Calculations.GetFitCouplings(longpipe.Connectivity0, longpipe.Connectivity0, longpipe.Diameter, longpipe.Diameter, psr.PipeSystem.Family, coup, coup2)
                If coup <> "" Then
                    ' The seven display strings are stored once per type id: family name, type
                    ' name, the diameter twice and three blanks.
                    If Not Me._fittings_data.ContainsKey(coup) Then
                        Me._fittings_data.Add(coup, New List(Of String))
                        Me._fittings_data(coup).Add(SoilCalc.GetFamilyName(psr.PipeSystem.Family))
                        Me._fittings_data(coup).Add(CStr(DatabaseManager.Instance.GetTypeNameById(coup)))
                        Me._fittings_data(coup).Add(longpipe.Diameter)
                        Me._fittings_data(coup).Add(longpipe.Diameter)
                        Me._fittings_data(coup).Add("")
                        Me._fittings_data(coup).Add("")
                        Me._fittings_data(coup).Add("")
                    End If

                    FittingListManage("Coupling", coup)
                End If
            End If
        End Sub

        ' A leghosszabb tekercs indexe
        Private Function getCoilType(ByVal summLength As Double, ByVal typeIds As ArrayList, ByVal lenghts As ArrayList) As Integer
            ' Returns the index of the largest unit length. Ties keep the earlier index, and a
            ' length that does not parse counts as 0. The result depends only on lenghts.
            Dim maxindex As Integer = 0
            Dim maxlength As Integer
            Dim currlength As Integer

            For i As Integer = 0 To lenghts.Count - 1
                Integer.TryParse(lenghts(maxindex).ToString, maxlength)
                Integer.TryParse(lenghts(i).ToString, currlength)
                If currlength > maxlength Then
                    maxindex = i
                End If
            Next

            Return maxindex
        End Function

        ''' <summary>
        ''' True if any unit length is 15 or more; False for an empty list.
        ''' </summary>
        Private Function existsLongerThan15(ByVal lenghts As ArrayList) As Boolean
            Dim lengthenum As IEnumerator = lenghts.GetEnumerator
            While lengthenum.MoveNext
                If CInt(lengthenum.Current) >= 15 Then
                    Return True
                End If
            End While
            Return False
        End Function

        ''' <summary>
        ''' True if no unit length is below 15, which includes an empty list. makePipeList calls it
        ''' only after finding at least one catalogue row.
        ''' </summary>
        Private Function isMinLongerThan15(ByVal lenghts As ArrayList) As Boolean
            Dim lengthenum As IEnumerator = lenghts.GetEnumerator
            While lengthenum.MoveNext
                If CInt(lengthenum.Current) < 15 Then
                    Return False
                End If
            End While
            Return True
        End Function

        ' Szerelvények kilistázása
        Private Sub makeFittingList(ByVal eqfittings As Hashtable, ByRef qt As QueryTable)
            ' Writes one block per category in _fittings, then the other elements from eqfittings.
            ' Category names map to fixed labels, and for system 8 "Coupling" gets a different
            ' label. A category not in the Select Case gets an empty heading.
            qt.BlankRow()
            qt.AddBoldRow("Szerelvények", Nothing)
            qt.BlankRow()

            For Each fittingtype As String In Me._fittings.Keys
                Dim fittingname As String = ""
                Select Case fittingtype
                    Case "Elbow"
                        fittingname = "Könyök"
                    Case "Tee"
                        fittingname = "T-idom"
                    Case "Cross"
                        fittingname = "Keresztidom"
                    Case "WallPiece"
                        fittingname = "Falikorong"
                    Case "Coupling"
                        fittingname = "Toldó"
                        If system = 8 Then
                            fittingname = "Szűkítő / Toldó"
                        End If
                End Select

                qt.AddBoldRow(fittingname, Nothing)

                For Each typeid As String In Me._fittings(fittingtype).Keys
                    ' Columns 2 to 8 come from _fittings_data, which elementCollect or
                    ' CouplingToLongPipe filled before counting the type id. The count goes in the
                    ' last column.
                    qt.AddRow(New String() {typeid, _fittings_data(typeid)(0), _fittings_data(typeid)(1), _fittings_data(typeid)(2), _
                                            _fittings_data(typeid)(3), _fittings_data(typeid)(4), _fittings_data(typeid)(5), _
                                            _fittings_data(typeid)(6), CStr(Me._fittings(fittingtype)(typeid))}, Nothing, Nothing)
                Next

                qt.BlankRow()
            Next

            Dim sc As New SoilCalc
            Dim typenames As IEnumerator = eqfittings.Keys.GetEnumerator
            ' eqfittings is type name -> type id -> family -> counter table. The quantity is the
            ' number of counter entries, since each piece was added under its own counter key.
            While typenames.MoveNext
                qt.AddRow("Egyéb", Nothing)
                qt.AddRow(New String() {"Termékkód", "Típuscsalád", "", "", "", "", "", "", "Darab"}, Nothing, Nothing)

                Dim typeidtable As Hashtable = CType(eqfittings(typenames.Current), Hashtable)
                Dim typeidkeys As IEnumerator = typeidtable.Keys.GetEnumerator
                While typeidkeys.MoveNext
                    Dim familytable As Hashtable = CType(typeidtable(typeidkeys.Current), Hashtable)
                    Dim familykeys As IEnumerator = familytable.Keys.GetEnumerator
                    While familykeys.MoveNext
                        Dim counter As Hashtable = CType(familytable(familykeys.Current), Hashtable)
                        Dim familyname As String = SoilCalc.GetFamilyName(Integer.Parse(familykeys.Current.ToString))
                        qt.AddRow(New String() {typeidkeys.Current.ToString, familyname, "", "", "", "", "", "", counter.Count.ToString}, Nothing, Nothing)
                    End While
                End While

                qt.BlankRow()
            End While
        End Sub
#End Region

#Region "Forms?"
        ' A lista létrehozásával kapcsolato kijelölések beállítása
        Private Function getListSettings(ByRef listOfResourcesDialogResult As ListOfResourcesDialogResult) As Boolean


            ' Shows the options dialog. On OK it copies the dialog's result into the ByRef
            ' argument and returns True; otherwise it returns False and leaves the argument
            ' unchanged.
            Dim dres As New DialogResult
            Dim rrf As New ListOfResourcesDialog

            dres = VersionShift.ShowModal(rrf, True)

            If dres = DialogResult.OK Then
                listOfResourcesDialogResult = rrf.getListOfResourcesDialogResult()
                Return True
            Else
                Return False
            End If

        End Function


#End Region

#Region "helper methods"
        ' Elemek összegyűjtése
        Private Function elementCollect(system__1 As Integer, ByVal wrs As List(Of PipeSystemReplacer), ByVal pipes As Hashtable, ByVal eqfittings As Hashtable, _
                                        ByVal floorheatingpipes As Hashtable) As Boolean

            ' For system 2, first walks from every dry/wet group into its connected pipes. Those
            ' pipes go into wallpipes and checkedelements and are skipped in the loop below. The
            ' only value returned is True.
            If system__1 = 2 Then
                For Each e In doc.DryWetGroupList
                    WallPipeCollecting(e, Nothing)
                Next
            End If

            ' Handles of pipes met while listing system 8. Fixholds are counted only when their
            ' parent pipe's handle is in here.
            Dim rdsinpipes As New List(Of String)

            For Each wr As PipeSystemReplacer In wrs


                ' Elements marked by WallPipeCollecting are skipped so wall pipes are not listed
                ' twice.
                If Not wr Is Nothing AndAlso Not checkedelements.Contains(wr) Then


                    ' Cső
                    If TypeOf wr.PipeSystem Is Pipe Then

                        Dim _pipe As Pipe = TryCast(wr.PipeSystem, Pipe)
                        ' A pipe belongs to the list when its system equals the listed one, when
                        ' the list is 1 and the pipe's system is 4, or when the list is 2 and the
                        ' pipe's system is 3. Fitting and EQFitting use the same rule. Pipes with
                        ' the diameter text "76.1" are left out of the main table.
                        If _pipe.System = system__1 OrElse (1 = system__1 AndAlso _pipe.System = 4) _
                        OrElse (_pipe.System = 3 AndAlso system__1 = 2) Then

                            ' Böhler csővek kivétele a listából
                            If TryCast(wr.PipeSystem, Pipe).Diameter <> "76.1" Then

                                ' Hastabla a csöveknek
                                Dim ht As Hashtable = checkAndCreateHashtable(pipes, CStr(TryCast(wr.PipeSystem, Pipe).Family), TryCast(wr.PipeSystem, Pipe).Diameter, Nothing)

                                ' A pipe already present was reached from an earlier pipe of the
                                ' same run and is counted in that run's total.
                                If ht.ContainsKey(wr) Then
                                    ' already collected
                                Else
                                    getPipeFullLength(wr, ht)
                                End If
                            End If
                        ElseIf system__1 = 2 AndAlso (_pipe.System = 7 Or _pipe.System = 6) Then
                            '11.07.19. autofűtés kizárása a falfűtésből
                            Dim ht As Hashtable = checkAndCreateHashtable(floorheatingpipes, CStr(TryCast(wr.PipeSystem, Pipe).Family), TryCast(wr.PipeSystem, Pipe).Diameter, Nothing)

                            ' In list 2, pipes of systems 6 and 7 go to the floor heating table
                            ' instead, using the same run traversal.
                            If ht.ContainsKey(wr) Then
                                ' already collected
                            Else
                                getPipeFullLength(wr, ht)
                            End If

                        End If

                        ' For system 8, every pipe handle is recorded, whether or not the pipe
                        ' matched the system rule.
                        If system__1 = 8 Then
                            If Not rdsinpipes.Contains(wr.PipeSystem.Handle.ToString) Then
                                rdsinpipes.Add(wr.PipeSystem.Handle.ToString)
                            End If
                        End If

                    ElseIf system__1 = 2 AndAlso TypeOf wr.PipeSystem Is DryWetGroup Then


                        ' Darabszámok meghatározása
                        Dim c As Integer = 0 'Csak antonius
                        Dim pipelengths As Dictionary(Of String, Double)

                        ' For dry groups, parts are counted per TypeId, and c is the length of the
                        ' parts array, Nothing entries included.
                        If TypeOf wr.PipeSystem Is DryGroup Then

                            Using l As New WeltaVex.Base.Document(wr.Doc)

                                Dim dryparts As Wrapper() = l.GetParts(wr.PipeSystem)
                                For Each wrapperobj As Wrapper In dryparts
                                    If Not wrapperobj Is Nothing Then

                                        Dim newtypeid As String = (DirectCast(wrapperobj, DryField)).TypeId
                                        If Not dryelements.ContainsKey(newtypeid) Then
                                            dryelements.Add(newtypeid, 0)
                                        End If

                                        dryelements(newtypeid) += 1

                                    End If
                                Next
                                c = dryparts.Count
                            End Using


                            'A falfűtés cső összegyűjtése
                            If c > 1 Then
                                ' With more than one part, the number of 10-to-10 couplings is
                                ' parts minus registers, so 5 parts and 2 registers give 3. The
                                ' loop adds none when that difference is below 1.
                                Dim dryg As DryWetGroup = wr.PipeSystem
                                Dim coup As String = String.Empty

                                Calculations.GetFitCouplingsByDiamsAndFamily("10", "10", dryg.Family, coup)
                                If Not coup = "" Then
                                    If Not Me._fittings_data.ContainsKey(coup) Then
                                        Me._fittings_data.Add(coup, New List(Of String))
                                        Me._fittings_data(coup).Add(SoilCalc.GetFamilyName(dryg.Family))
                                        Me._fittings_data(coup).Add(CStr(DatabaseManager.Instance.GetTypeNameById(coup)))
                                        Me._fittings_data(coup).Add("10")
                                        Me._fittings_data(coup).Add("10")
                                        Me._fittings_data(coup).Add("")
                                        Me._fittings_data(coup).Add("")
                                        Me._fittings_data(coup).Add("")
                                    End If

                                    For couplingscounter = 1 To c - DirectCast(dryg, DryGroup).RegisterCount
                                        FittingListManage("Coupling", coup)
                                    Next

                                End If
                            End If

                            ' Adds 3.6 per register to the group's family/diameter total, so 2
                            ' registers add 7.2.
                            pipelength_dictionary_init(wallelementpipes, wr.PipeSystem.Family, DirectCast(wr.PipeSystem, DryWetGroup).Diameter)
                            pipelengths = wallelementpipes(wr.PipeSystem.Family)

                            ' Az utolsó elem csak fele hosszúságban van számítva
                            pipelengths(DirectCast(wr.PipeSystem, DryWetGroup).Diameter) += 3.6 * (DirectCast(wr.PipeSystem, DryGroup).RegisterCount)

                        Else

                            ' Joins the object's property list in pairs as "a - b; c - d" to label
                            ' each wet circuit row.
                            Dim pv As String = ""
                            For ies As Integer = 0 To doc.Objects_Properties(wr).Count - 1
                                If ies Mod 2 = 0 Then
                                    If ies > 0 Then pv = pv & "; "
                                    pv = pv & doc.Objects_Properties(wr)(ies)
                                Else
                                    pv = pv & " - " & doc.Objects_Properties(wr)(ies)
                                End If
                            Next

                            ' Per circuit, adds a row and the summed register lengths. If reading
                            ' the registers throws, Length1 to Length3 are used instead.
                            ' wetelements2 is increased only after the loop, so a failed attempt
                            ' adds nothing before the fallback.
                            For a = 0 To CType(wr.PipeSystem, WetGroup).CircuitCount - 1
                                Dim cr As Circuit = CType(wr.PipeSystem, WetGroup)(a)


                                Try
                                    Dim acel As String = ""
                                    Dim crLength As Double = 0
                                    For acel_i = 0 To cr.Register - 1
                                        crLength += cr(acel_i)
                                        acel &= " [" & (acel_i + 1).ToString & "]" & cr.Length_s(acel_i) & "m"
                                    Next
                                    wetelements1.Add(New String() {pv, String.Format("{0}", cr.PipeDist), String.Format("{0}", cr.Register), acel})
                                    wetelements2 += crLength
                                Catch ex As Exception
                                    wetelements2 += cr.Length1 + cr.Length2 + cr.Length3
                                    ' The fallback text shows [2] and [3] only when Register is
                                    ' above 1 and above 2. The empty first argument fills {0},
                                    ' which the format does not use.
                                    wetelements1.Add(New String() {pv, String.Format("{0}", cr.PipeDist), String.Format("{0}", cr.Register), _
                                                                   String.Format("[1]{1}m" & If(cr.Register > 1, " [2]{2}m", "") & If(cr.Register > 2, " [3]{3}m", ""), _
                                                                                 "", cr.Length1, cr.Length2, cr.Length3)})
                                End Try



                                pipelength_dictionary_init(wallelementpipes, wr.PipeSystem.Family, DirectCast(wr.PipeSystem, DryWetGroup).Diameter)
                                pipelengths = wallelementpipes(wr.PipeSystem.Family)
                                ' Adds 3.6 per register of each circuit to the family/diameter
                                ' total, as for dry groups.
                                pipelengths(DirectCast(wr.PipeSystem, DryWetGroup).Diameter) += 3.6 * cr.Register

                            Next

                            ' Rögzítősínek hossza
                            Using wetdoc As New WeltaVex.Base.Document(wr.Doc)
                                Dim wetparts As Wrapper() = wetdoc.GetParts(wr.PipeSystem)
                                For Each wetpart As Wrapper In wetparts
                                    If Not wetpart Is Nothing Then
                                        If TypeOf wetpart Is WetWallField Then
                                            ' For wall fields, rails are 2 below height 1000 and
                                            ' otherwise height / 500 rounded up, scaled by the
                                            ' field's indexer value over its height. Height 2400
                                            ' and value 3600 give 5 × 3600 / 2400 = 7.5. Ceiling
                                            ' fields add value × 2 / 1000.
                                            Dim railcount As Integer = DirectCast(wetpart, WetWallField).Height
                                            If railcount < 1000 Then
                                                railcount = 2
                                            Else
                                                railcount = CInt(Math.Ceiling(railcount / 500))
                                            End If
                                            wetfastenings += railcount * DirectCast(wetpart, WetWallField)(wr.Doc) / DirectCast(wetpart, WetWallField).Height
                                        ElseIf TypeOf wetpart Is WetCeilingField Then
                                            wetfastenings += DirectCast(wetpart, WetCeilingField)(wr.Doc) * 2 / 1000
                                        End If
                                    End If
                                Next
                            End Using
                        End If

                        ' Csatlakozó szerelvények számítása: többes illesztés, falfűrat
                        For Each connection As ConnectionReplacer In wr.Connections

                            ' Per connection of the group, adds one coupling from 10 to the group
                            ' diameter, even when nothing is connected. It also adds a fitting box
                            ' chosen by the diameter of the first pipe reached through that
                            ' connection.
                            Dim dwg As DryWetGroup = wr.PipeSystem
                            Dim coup As String = String.Empty

                            Calculations.GetFitCouplingsByDiamsAndFamily("10", dwg.Diameter, dwg.Family, coup)
                            If Not coup = "" Then
                                If Not Me._fittings_data.ContainsKey(coup) Then
                                    Me._fittings_data.Add(coup, New List(Of String))
                                    Me._fittings_data(coup).Add(SoilCalc.GetFamilyName(dwg.Family))
                                    Me._fittings_data(coup).Add(CStr(DatabaseManager.Instance.GetTypeNameById(coup)))
                                    Me._fittings_data(coup).Add("10")
                                    Me._fittings_data(coup).Add(dwg.Diameter)
                                    Me._fittings_data(coup).Add("")
                                    Me._fittings_data(coup).Add("")
                                    Me._fittings_data(coup).Add("")
                                End If

                                FittingListManage("Coupling", coup)

                            End If

                            ' Falfűrat
                            Dim pipe_diameter As String = GetFirstConnectedPipeDiameter(connection.Connected, wr)

                            Dim fittingboxTypeId As String = String.Empty

                            ' Only diameters 10, 16 and 20 map to a box type; other diameters add
                            ' no box.
                            If pipe_diameter = "10" Then
                                fittingboxTypeId = "WH-T10"
                            ElseIf pipe_diameter = "16" Then
                                fittingboxTypeId = "WH-T16/10/16"
                            ElseIf pipe_diameter = "20" Then
                                fittingboxTypeId = "WH-T20/10/20"
                            End If

                            If fittingboxTypeId <> "" Then
                                If Not Me._fittings_data.ContainsKey(fittingboxTypeId) Then
                                    Me._fittings_data.Add(fittingboxTypeId, New List(Of String))
                                    Me._fittings_data(fittingboxTypeId).Add(SoilCalc.GetFamilyName(dwg.Family))
                                    Me._fittings_data(fittingboxTypeId).Add(CStr(DatabaseManager.Instance.GetTypeNameById(fittingboxTypeId)))
                                    Me._fittings_data(fittingboxTypeId).Add(pipe_diameter)
                                    Me._fittings_data(fittingboxTypeId).Add("10")
                                    Me._fittings_data(fittingboxTypeId).Add(pipe_diameter)
                                    Me._fittings_data(fittingboxTypeId).Add("")
                                    Me._fittings_data(fittingboxTypeId).Add("")
                                End If

                                ' The box count per connection is registers minus one. Dry groups
                                ' use RegisterCount; wet groups use the circuit at
                                ' Connection.Index \ 2, so index 3 reads circuit 1.
                                If TypeOf dwg Is DryGroup Then
                                    For couplingscounter = 1 To DirectCast(dwg, DryGroup).RegisterCount - 1
                                        FittingListManage("Tee", fittingboxTypeId)
                                    Next
                                Else
                                    For couplingscounter = 1 To DirectCast(dwg, WetGroup)(connection.Connection.Index \ 2).Register - 1
                                        FittingListManage("Tee", fittingboxTypeId)
                                    Next
                                End If

                            End If

                        Next


                        ' Fittingek
                    ElseIf TypeOf wr.PipeSystem Is Fitting Then

                        ' Fitting rows store the family, the type name, up to three connection
                        ' diameters padded to three, then two blanks, which always makes seven
                        ' strings. Two connections give d0, d1 and three blanks; four connections
                        ' keep only the first three diameters.
                        Dim fitting As Fitting = TryCast(wr.PipeSystem, Fitting)

                        If fitting.System = system__1 OrElse (1 = system__1 AndAlso fitting.System = 4) _
                            OrElse (fitting.System = 3 AndAlso system__1 = 2) Then



                            If Not _fittings_data.ContainsKey(fitting.TypeId) Then
                                Me._fittings_data.Add(fitting.TypeId, New List(Of String))
                                Me._fittings_data(fitting.TypeId).Add(SoilCalc.GetFamilyName(DirectCast(wr.PipeSystem, Fitting).Family))
                                Dim type_name As String = CStr(DatabaseManager.Instance.GetTypeNameById(fitting.TypeId))
                                Me._fittings_data(fitting.TypeId).Add(type_name)
                                For i As Integer = 0 To fitting.ConnectionCount - 1
                                    If i < 3 Then
                                        Me._fittings_data(fitting.TypeId).Add(fitting(i).Diameter)
                                    End If
                                Next
                                For i As Integer = fitting.ConnectionCount To 2
                                    Me._fittings_data(fitting.TypeId).Add("")
                                Next
                                Me._fittings_data(fitting.TypeId).Add("")
                                Me._fittings_data(fitting.TypeId).Add("")
                            End If

                            ' The category is the runtime class name, which makeFittingList
                            ' matches against Elbow, Tee, Cross, WallPiece and Coupling.
                            FittingListManage(wr.PipeSystem.GetType.Name, fitting.TypeId)

                            ' Vdeksi és csőösszefolyók összegyüjtése
                            If system = 8 Then
                                ' For system 8, adds a weld per connection whose neighbour is not
                                ' yet in fittinglist, so a joint between two fittings is counted
                                ' once, by the first fitting. Connection 1 of a Tee also adds one
                                ' to vdeks at its diameter.
                                For Each c As ConnectionReplacer In wr.Connections

                                    If Not c.Connected Is Nothing Then
                                        If Not Me.fittinglist.Contains(c.Connected) Then
                                            If Not raindrainweldes.ContainsKey(c.Connection.Diameter) Then
                                                raindrainweldes.Add(c.Connection.Diameter, 0)
                                            End If
                                            raindrainweldes(c.Connection.Diameter) += 1
                                        End If
                                        If TypeOf fitting Is Tee AndAlso c.Connection.Index = 1 Then
                                            If Not Me.vdeks.ContainsKey(c.Connection.Diameter) Then
                                                Me.vdeks.Add(c.Connection.Diameter, 0)
                                            End If
                                            Me.vdeks(c.Connection.Diameter) += 1
                                        End If
                                    End If
                                Next
                            End If

                            ' Added after the loop, so this fitting's own joints are judged only
                            ' against fittings met earlier.
                            fittinglist.Add(wr)
                        End If

                        ' Szakasztoldó
                    ElseIf TypeOf wr.PipeSystem Is EQFitting Then

                        ' sys comes from the first connected Pipe or Fitting and stays -1 when
                        ' none is connected; it then goes through the same system rule as pipes.
                        Dim pf As EQFitting = TryCast(wr.PipeSystem, EQFitting)
                        Dim sys As Integer = -1

                        ' Ha fazekhoz kapcsolódik, csak akkor tesszük hozzá a listához, ha fazekhozkapcsolodjon a cső..
                        ' Ha cső / fitting kapcsolodik hozzá, akkor csak az az esetem adjuk hozzá a listához, ha ugyanazt
                        ' a rend.-t szolgálni akkor az a rendszer, amire ki akarunk listázni

                        For Each c As ConnectionReplacer In wr.Connections
                            If c.Connected Is Nothing Then
                            ElseIf TypeOf c.Connected.PipeSystem Is Pipe OrElse _
                            TypeOf c.Connected.PipeSystem Is Fitting Then

                                If TypeOf c.Connected.PipeSystem Is Fitting Then
                                    Dim intpuntfitting = DirectCast(c.Connected.PipeSystem, Fitting)
                                    sys = intpuntfitting.System
                                Else
                                    Dim interesspipe = DirectCast(c.Connected.PipeSystem, Pipe)
                                    sys = interesspipe.System
                                End If

                                Exit For
                            End If

                        Next

                        If sys = system__1 OrElse (1 = system__1 AndAlso sys = 4) _
                            OrElse (sys = 3 AndAlso system__1 = 2) Then


                            ' Each piece gets a new counter key, so the innermost table's Count is
                            ' the piece count for that type name, type id and family.
                            Dim ht As Hashtable = checkAndCreateHashtable(eqfittings, wr.PipeSystem.GetType.Name, pf.TypeId, CType(wr.PipeSystem, EQFitting).Family.ToString)
                            eqfittingcounter += 1
                            ht.Add(eqfittingcounter, 1)

                        End If

                        ' Padlófűtés manifold?
                        If TypeOf wr.PipeSystem Is FloorHeatingManifold Then
                            ' Manifold boxes and mixing units are counted whether or not the
                            ' system rule above matched.
                            Dim com As FloorHeatingManifold = TryCast(wr.PipeSystem, FloorHeatingManifold)

                            If Not com Is Nothing Then

                                If Not floorheatingmanifoldboxes.ContainsKey(com.FHMBox) Then floorheatingmanifoldboxes.Add(com.FHMBox, 0)
                                floorheatingmanifoldboxes(com.FHMBox) += 1
                                If Not floorheatingmanifoldmixings.ContainsKey(com.FHMixing) Then floorheatingmanifoldmixings.Add(com.FHMixing, 0)
                                floorheatingmanifoldmixings(com.FHMixing) += 1

                            End If

                            ' Ha a psr-hez kapcsolt elemek ha falipipe, akkor mindegyikkel a fuggvény meghivása
                            For Each wr_connection As ConnectionReplacer In wr.Connections

                                ' Connections 0 and 1 are skipped. In the heating list, each further
                                ' outlet adds one Euroconus for the diameter of its first pipe.
                                ' Outlets with no pipe found are skipped.
                                If system__1 = 2 AndAlso Not (wr_connection.Connection.Index <= 1) Then

                                    ' FirstPipeDiameter walks only through elements with two
                                    ' connections and stops at manifolds, returning an empty
                                    ' string when no pipe is reached.
                                    Dim fpd As String = FirstPipeDiameter(wr_connection.Connected, wr)

                                    If Not fpd = "" Then
                                        dictionary_init_and_add(euroconus_elements, wr.PipeSystem.Family, fpd)
                                    End If

                                End If

                            Next

                        End If

                        ' Fűtés?
                    ElseIf system__1 = 2 AndAlso TypeOf wr.PipeSystem Is FloorHeating Then


                        ' Floor heating elements store their own PipeLength under the element
                        ' directly, with no run traversal. They also add their Area to the total
                        ' for their fixing mode name.
                        Dim pl As FloorHeating = wr.PipeSystem

                        Dim ht As Hashtable = checkAndCreateHashtable(floorheatingpipes, CStr(pl.Family), pl.Diameter, Nothing)
                        ht.Add(wr, pl.PipeLength)

                        Dim _fh As String = GetFixingMode(pl.FixingMode)
                        If Not Me.floorheatingfixes.ContainsKey(_fh) Then Me.floorheatingfixes.Add(_fh, 0)
                        Me.floorheatingfixes(_fh) += pl.Area

                    ElseIf system__1 = 8 Then 'Csapadékvíz

                        ' Roof drains add one vdeks count at outlet 0's diameter and one to the
                        ' count for their type. The seven display strings are stored once per
                        ' type.
                        If TypeOf wr.PipeSystem Is RoofDrain Then
                            Dim csapadek As RoofDrain = DirectCast(wr.PipeSystem, RoofDrain)
                            If Not Me.vdeks.ContainsKey(csapadek(0).Diameter) Then Me.vdeks.Add(csapadek(0).Diameter, 0)
                            Me.vdeks(csapadek(0).Diameter) += 1
                            If Not Me.roofdrains.ContainsKey(csapadek.TypeId) Then
                                Me.roofdrains.Add(csapadek.TypeId, 0)

                                If Not Me.roofdrains_data.ContainsKey(csapadek.TypeId) Then
                                    Me.roofdrains_data.Add(csapadek.TypeId, New List(Of String))
                                    Me.roofdrains_data(csapadek.TypeId).Add(SoilCalc.GetFamilyName(csapadek.Family))
                                    Me.roofdrains_data(csapadek.TypeId).Add(csapadek.TypeName)
                                    Me.roofdrains_data(csapadek.TypeId).Add(csapadek(0).Diameter)
                                    Me.roofdrains_data(csapadek.TypeId).Add("")
                                    Me.roofdrains_data(csapadek.TypeId).Add("")
                                    Me.roofdrains_data(csapadek.TypeId).Add("")
                                    Me.roofdrains_data(csapadek.TypeId).Add("")
                                End If
                            End If

                            Me.roofdrains(csapadek.TypeId) += 1
                        End If
                    End If
                End If
                Application.DoEvents()
            Next

            ' Fixholds whose parent pipe was listed add one per fixhold to _fixes at that
            ' diameter, and two above 249.
            For Each fh As FixholdReplacer In doc.FixholdList
                Dim parentpipe As VacuumPipe = fh.Fixhold.ParentPipe(fh.Doc)
                If Not parentpipe Is Nothing Then
                    If rdsinpipes.Contains(parentpipe.Handle.ToString) Then
                        Dim _dq As String = parentpipe.Diameter
                        If Not Me._fixes.ContainsKey(_dq) Then
                            Me._fixes.Add(_dq, 0)
                        End If
                        Me._fixes(_dq) += 1
                        If DrawingManager.GetDiameterNum(_dq) > 249 Then
                            Me._fixes(_dq) += 1
                        End If
                    End If
                End If
            Next fh

            Return True
        End Function

        ''' <summary>
        ''' Walks pipe to pipe from ps with a stack, adding each pipe's Length and marking it in ht2
        ''' with 0, then stores the run total in metres on ps itself. Fittings and other elements
        ''' end the walk. Pipes of 2000, 3000 and 1500 mm give 6.5 on ps and 0 on the other two,
        ''' which elementCollect then skips as already present.
        ''' </summary>
        Private Sub getPipeFullLength(ByVal ps As PipeSystemReplacer, ByVal ht2 As Hashtable)
            ' Ez lest itt nem ciklikus felépítésb, mivel nem biztos hogy amúgy működne a backward search

            Dim fulllength As Double = 0

            Dim stack As New Stack()
            stack.Push(ps)

            Dim interess As Pipe
            Dim currpsr As PipeSystemReplacer
            Dim currPipe As Pipe

            While stack.Count > 0

                currpsr = stack.Pop()
                currPipe = currpsr.PipeSystem
                fulllength += currPipe.Length

                ht2.Add(currpsr, 0)

                For Each c As ConnectionReplacer In currpsr.Connections

                    If Not c.Connected Is Nothing _
                        AndAlso TypeOf c.Connected.PipeSystem Is Pipe _
                        AndAlso Not ht2.ContainsKey(c.Connected) Then

                        Dim npipe As PipeSystemReplacer = c.Connected
                        stack.Push(npipe)

                    End If

                Next

            End While

            Dim fulllengthm As Double = fulllength / 1000

            ht2(ps) = fulllengthm

            ' A pipeslist feltöltése
            interess = ps.PipeSystem

            ' pipeslist receives the run length in mm, not metres.
            If Not Me.pipeslist.ContainsKey(interess.Diameter) Then Me.pipeslist.Add(interess.Diameter, 0.0)
            Me.pipeslist(interess.Diameter) += fulllength


            If Me.system = 8 Then
                If Not Me.raindrainweldes.ContainsKey(interess.Diameter) Then
                    Me.raindrainweldes.Add(interess.Diameter, 0)
                End If

                ' One weld per full 5 m of runs longer than 5 m, so 12.3 m gives 2 and exactly 5 m
                ' gives none.
                If fulllengthm > 5 Then
                    Me.raindrainweldes(interess.Diameter) += Math.Floor(fulllengthm / 5)
                End If

                ' The drawing entity is needed only for its geometry test and is disposed in
                ' Finally.
                Dim tline As Entity = doc.getEntity(ps)
                Try
                    If TypeOf tline Is Line Then

                        If Not Me.raindrainsimplefixes.ContainsKey(interess.Diameter) Then Me.raindrainsimplefixes.Add(interess.Diameter, 0)
                        Dim csdiameter As Double = DrawingManager.GetDiameterNum(interess.Diameter)
                        Dim cswidth As Integer
                        ' Spacing in mm by diameter band. Simple fixings are run mm / spacing,
                        ' rounded down, so diameter 110 uses 1100 and a 6500 mm run gives 5.
                        If csdiameter < 81 Then
                            cswidth = 800
                        ElseIf csdiameter < 101 Then
                            cswidth = 900
                        ElseIf csdiameter < 121 Then
                            cswidth = 1100
                        ElseIf csdiameter < 131 Then
                            cswidth = 1250
                        ElseIf csdiameter < 181 Then
                            cswidth = 1600
                        Else
                            cswidth = 2000
                        End If

                        Me.raindrainsimplefixes(interess.Diameter) += Math.Floor(fulllength / cswidth)

                        ' Only horizontal runs (tested with the argument 46) longer than 0.5 m add
                        ' to rail and rod metres. Rail bands split at 81 and 170 and rod bands at
                        ' 180 and 210. FixingMode 0 or 1 also adds to threadedrods0 or
                        ' threadedrods1.
                        If Collect.PipeIsHorizontal(DirectCast(tline, Line), 46) = Collect.LineOrientation.Horizontal AndAlso fulllengthm > 0.5 Then
                            If csdiameter < 81 Then
                                Me.rdsin(0) = Me.rdsin(0) + fulllength / 1000
                            ElseIf csdiameter < 170 Then
                                Me.rdsin(1) = Me.rdsin(1) + fulllength / 1000
                            Else
                                Me.rdsin(2) = Me.rdsin(2) + fulllength / 1000
                            End If

                            If csdiameter < 180 Then
                                Me.threadedrods(0) = Me.threadedrods(0) + fulllength / 1000
                                If DirectCast(interess, VacuumPipe).FixingMode = 0 Then
                                    Me.threadedrods0(0) = Me.threadedrods0(0) + fulllength / 1000
                                ElseIf (DirectCast(interess, VacuumPipe).FixingMode = 1) Then
                                    Me.threadedrods1(0) = Me.threadedrods1(0) + fulllength / 1000
                                End If
                            ElseIf csdiameter < 210 Then
                                Me.threadedrods(1) = Me.threadedrods(1) + fulllength / 1000
                                If DirectCast(interess, VacuumPipe).FixingMode = 0 Then
                                    Me.threadedrods0(1) = Me.threadedrods0(1) + fulllength / 1000
                                ElseIf (DirectCast(interess, VacuumPipe).FixingMode = 1) Then
                                    Me.threadedrods1(1) = Me.threadedrods1(1) + fulllength / 1000
                                End If
                            Else
                                Me.threadedrods(2) = Me.threadedrods(2) + fulllength / 1000
                                If DirectCast(interess, VacuumPipe).FixingMode = 0 Then
                                    Me.threadedrods0(2) = Me.threadedrods0(2) + fulllength / 1000
                                ElseIf (DirectCast(interess, VacuumPipe).FixingMode = 1) Then
                                    Me.threadedrods1(2) = Me.threadedrods1(2) + fulllength / 1000
                                End If
                            End If

                        End If

                    End If
                Finally
                    If Not tline Is Nothing Then tline.Dispose()
                End Try


            End If


        End Sub
#End Region

#Region "Simple functions (helping) (could be extentions or modules)"

        ' Többszintű hashtáblát készít a megadott kulcsokkal. Ha már van ilyen, akkor visszatér vele
        Private Function checkAndCreateHashtable(ByVal ht0 As Hashtable, key0 As String, key1 As String, key2 As String) As Hashtable
            ' Returns the table at ht0[key0][key1], or at ht0[key0][key1][key2] when key2 is
            ' given, creating any missing level. When key2 is Nothing it stops at two levels, as
            ' for the pipe tables keyed by family and diameter.
            Dim htr As Hashtable
            If Not ht0.ContainsKey(key0) Then
                htr = New Hashtable
                ht0.Add(key0, htr)
            Else
                htr = ht0(key0)
            End If

            Dim htr_key1 As Hashtable
            If Not htr.ContainsKey(key1) Then
                htr_key1 = New Hashtable
                htr.Add(key1, htr_key1)
            Else
                htr_key1 = htr(key1)
            End If

            If key2 Is Nothing Then Return htr_key1

            Dim htr_key2 As Hashtable
            If Not htr_key1.ContainsKey(key2) Then
                htr_key2 = New Hashtable
                htr_key1.Add(key2, htr_key2)
            Else
                htr_key2 = htr_key1(key2)
            End If
            Return htr_key2

        End Function
        ''' <summary>
        ''' Adds one to the count for a category and type id, creating entries at 0 first;
        ''' makeFittingList prints these counts.
        ''' </summary>
        Private Sub FittingListManage(ByVal fittingtype As String, typeid As String)
            ' Mindenképp foglalkozunk vele ha, (bekötés / tollazo / stb) kérdésesek, hogy IGEN akkor szerepeltetjük
            If Not Me._fittings.ContainsKey(fittingtype) Then
                Me._fittings.Add(fittingtype, New Dictionary(Of String, Integer))
            End If

            If Not Me._fittings(fittingtype).ContainsKey(typeid) Then
                Me._fittings(fittingtype).Add(typeid, 0)
            End If

            Me._fittings(fittingtype)(typeid) += 1
        End Sub
#End Region

        ''' <summary>
        ''' Returns the att field of the first record with the given id in the named table, as text.
        ''' It returns "" when the table is missing or has no such record, and "Database Failure"
        ''' when a lookup throws. The While returns on its first pass.
        ''' </summary>
        Public Function GetAttByID(ByVal id As Integer, ByVal tablename As String, ByVal att As String) As String

            Try
                Dim tblpipes As WeltaVex.Database.Table
                Dim indexpipes As WeltaVex.Database.Table.Index
                tblpipes = DatabaseManager.Instance(tablename)

                If Not tblpipes Is Nothing Then
                    indexpipes = tblpipes.GetIndex("id", "id")
                    indexpipes.SetFilter(id)

                    If indexpipes.FilterDataSet.RecordCount > 0 Then

                        indexpipes.FilterDataSet.First()

                        While Not indexpipes.FilterDataSet.Eof()

                            Return CStr(indexpipes.FilterDataSet.Fields.FieldByName(att).Value)
                        End While
                    Else
                        Return ""
                    End If
                End If

                Return ""

            Catch ex As Exception

                GetAttByID = "Database Failure"

            End Try

        End Function

        ' A gyűjtők ürítése
        Private Sub ClearLists()

            ' Resets the per-block accumulators. The fixed-slot lists are zeroed rather than
            ' cleared so their indexes stay valid, and only for system 8, the only system that
            ' created them.
            Me.eqfittingcounter = 0

            Me.floorheatingfixes.Clear()
            Me.floorheatingmanifoldboxes.Clear()
            Me.floorheatingmanifoldmixings.Clear()

            Me.roofdrains.Clear()

            Me.raindrainweldes.Clear()
            Me._fixes.Clear()
            Me.raindrainsimplefixes.Clear()

            Me.fittinglist.Clear()

            Me.vdeks.Clear()

            If Me.system = 8 Then
                Me.rdsin(0) = 0
                Me.rdsin(1) = 0
                Me.rdsin(2) = 0

                Me.threadedrods(0) = 0
                Me.threadedrods(1) = 0
                Me.threadedrods(2) = 0

                Me.threadedrods0(0) = 0
                Me.threadedrods0(1) = 0
                Me.threadedrods0(2) = 0

                Me.threadedrods1(0) = 0
                Me.threadedrods1(1) = 0
                Me.threadedrods1(2) = 0

                Me.rdsinosszekoto(0) = 0
                Me.rdsinosszekoto(1) = 0
            End If

            Me.pipeslist.Clear()
            Me.pipesuilist_for_rd.Clear()

            Me._fittings.Clear()

        End Sub

        ''' <summary>
        ''' Depth-first collection; the element just come from and elements already listed are
        ''' skipped.
        ''' </summary>
        Private Sub MakePsrListRecursively(ByVal psr As PipeSystemReplacer, _
        ByVal psrlist As List(Of PipeSystemReplacer), Optional ByVal prepsr As PipeSystemReplacer = Nothing)
            ' Each element is added before its neighbours, so the list is in depth-first visit
            ' order starting at psr.
            psrlist.Add(psr)

            For Each c As ConnectionReplacer In psr.Connections

                If Not c.Connected Is Nothing AndAlso Not c.Connected Is prepsr AndAlso Not psrlist.Contains(c.Connected) Then

                    MakePsrListRecursively(c.Connected, psrlist, psr)

                End If
            Next

        End Sub

        ''' <summary>
        ''' Returns the diameter of the first WaterPipe reached. Otherwise it follows the first
        ''' connection that does not lead back to prepsr, even if nothing is connected there, and
        ''' returns that result, so only one path is tried. Nothing or a dead end gives "".
        ''' </summary>
        Private Function GetFirstConnectedPipeDiameter(ByVal psr As PipeSystemReplacer, Optional ByVal prepsr As PipeSystemReplacer = Nothing) As String
            If psr Is Nothing Then Return ""

            If TypeOf psr.PipeSystem Is WaterPipe Then
                Return TryCast(psr.PipeSystem, WaterPipe).Diameter
            End If

            For Each c As ConnectionReplacer In psr.Connections
                If Not c.Connected Is prepsr Then
                    Return GetFirstConnectedPipeDiameter(c.Connected, psr)
                End If
            Next

            Return ""

        End Function
        ''' <summary>
        ''' Returns the localized name of the fixing mode with this id, or "" when the table or
        ''' record is missing.
        ''' </summary>
        Private Function GetFixingMode(ByVal id As Integer) As String
            Dim tbl As WeltaVex.Database.Table = Nothing

            tbl = DatabaseManager.Instance("fixingmode")

            If Not tbl Is Nothing Then
                Dim index As WeltaVex.Database.Table.Index = tbl.GetIndex("id", "id")
                index.SetFilter(id)

                If index.FilterDataSet.RecordCount > 0 Then
                    index.FilterDataSet.First()
                    While Not index.FilterDataSet.Eof()
                        Return CStr(index.FilterDataSet.Fields.FieldByNameLang("name").Value)
                    End While
                Else
                    Return ""
                End If
            End If


            Return ""
        End Function
        ''' <summary>
        ''' Appends to typeids and lengths the rows for family f and diameter d. With wallh 1 it
        ''' takes rows marked iswallpipe; with floorh 1, rows marked isfloorpipe; with both 0, rows
        ''' not marked isfloorpipe. Lengths are u_length converted to Integer.
        ''' </summary>
        Private Sub GetTypeID_Pack_By_Diameter_Family(ByVal f As Integer, ByVal d As String, ByRef typeids As ArrayList, ByRef lengths As ArrayList, ByVal floorh As Integer, Optional ByVal wallh As Integer = 0)

            Dim _tbl As WeltaVex.Database.Table = Nothing

            _tbl = DatabaseManager.Instance("pipetypeids")

            If Not _tbl Is Nothing Then


                Dim index As WeltaVex.Database.Table.Index = _tbl.GetIndex("typeids_family_diameter", "family", "diameter")
                index.SetFilter(f, d)


                If index.FilterDataSet.RecordCount > 0 Then
                    index.FilterDataSet.First()

                    Dim need_floorheating As Boolean = False
                    Dim need_wallheating As Boolean = False

                    If floorh = 1 Then need_floorheating = True
                    If wallh = 1 Then need_wallheating = True
                    While Not index.FilterDataSet.Eof()

                        If (need_wallheating AndAlso CBool(index.FilterDataSet.Fields.FieldByName("iswallpipe").Value) = need_wallheating) _
                        OrElse (need_floorheating AndAlso CBool(index.FilterDataSet.Fields.FieldByName("isfloorpipe").Value) = need_floorheating) _
                        OrElse (Not need_wallheating AndAlso Not need_floorheating _
                        AndAlso CBool(index.FilterDataSet.Fields.FieldByName("isfloorpipe").Value) = need_floorheating) Then

                            Dim typeid As String = CStr(index.FilterDataSet.Fields.FieldByName("typeid").Value)
                            typeids.Add(typeid)
                            Dim lenght As Integer = CInt(index.FilterDataSet.Fields.FieldByName("u_length").Value)
                            lengths.Add(lenght)
                        End If

                        index.FilterDataSet.Next()
                    End While

                End If
            End If


        End Sub

        ' Fastening
        Private Function GetFastening(ByVal f As Integer) As String
            ' Returns the localized typeid of the first fastening row for family f, or "" when
            ' there is none.
            Dim _tbl As WeltaVex.Database.Table = Nothing

            _tbl = DatabaseManager.Instance("fastening")

            If Not _tbl Is Nothing Then


                Dim index As WeltaVex.Database.Table.Index = _tbl.GetIndex("family", "family")
                index.SetFilter(f)


                If index.FilterDataSet.RecordCount > 0 Then
                    index.FilterDataSet.First()

                    While Not index.FilterDataSet.Eof()

                        Dim typeid As String = CStr(index.FilterDataSet.Fields.FieldByNameLang("typeid").Value)
                        Return typeid

                    End While

                Else

                    Return ""

                End If

            End If

            Return ""

        End Function

        ''' <summary>
        ''' Returns the localized Euroconus typeid of the first row for family f and diameter d, or
        ''' "" when there is none.
        ''' </summary>
        Private Function GetEuroconus(ByVal f As Integer, ByVal d As String) As String
            Dim _tbl As WeltaVex.Database.Table = Nothing

            _tbl = DatabaseManager.Instance("euroconus")

            If Not _tbl Is Nothing Then


                Dim index As WeltaVex.Database.Table.Index = _tbl.GetIndex("family_diameter", "family", "diameter")
                index.SetFilter(f, d)


                If index.FilterDataSet.RecordCount > 0 Then
                    index.FilterDataSet.First()
                    While Not index.FilterDataSet.Eof()
                        Return CStr(index.FilterDataSet.Fields.FieldByNameLang("typeid").Value)
                    End While
                Else
                    Return ""
                End If

            End If

            Return ""

        End Function
        'Felfűtés bekötő csöveinek teljes összegyűjtése a wallelementpipesbe
        Private Sub WallPipeCollecting(ByVal psr As PipeSystemReplacer, Optional ByVal prepsr As PipeSystemReplacer = Nothing)
            ' Walks from a dry/wet group through elements with two connections, recording each
            ' WaterPipe met in wallpipes through getPipeFullLength and in checkedelements. It
            ' stops at manifolds, at elements with another connection count and at pipes already
            ' checked. Elements that are not WaterPipes are not marked.
            If checkedelements.Contains(psr) Then Return
            If TypeOf psr.PipeSystem Is WaterPipe Then
                checkedelements.Add(psr)

                ' Hastabla a csöveknek
                Dim ht As Hashtable = checkAndCreateHashtable(wallpipes, CType(psr.PipeSystem, Pipe).Family.ToString, DirectCast(psr.PipeSystem, Pipe).Diameter, Nothing)

                If ht.ContainsKey(psr) Then
                    ' already collected
                Else
                    getPipeFullLength(psr, ht)
                End If
            End If
            If Not TypeOf psr.PipeSystem Is FloorHeatingManifold Then
                If psr.PipeSystem.ConnectionCount = 2 Then
                    For Each c As ConnectionReplacer In psr.Connections

                        If Not c.Connected Is Nothing AndAlso c.Connected IsNot prepsr Then

                            WallPipeCollecting(c.Connected, psr)
                        End If
                    Next

                End If
            End If
        End Sub
        ''' <summary>
        ''' Works like GetFirstConnectedPipeDiameter but passes only through elements with exactly
        ''' two connections, skips empty connections and does not go past manifolds.
        ''' </summary>
        Private Function FirstPipeDiameter(ByVal psr As PipeSystemReplacer, Optional ByVal prepsr As PipeSystemReplacer = Nothing) As String
            If psr Is Nothing Then Return ""

            If TypeOf psr.PipeSystem Is WaterPipe Then
                Return TryCast(psr.PipeSystem, WaterPipe).Diameter
            End If

            If Not TypeOf psr.PipeSystem Is FloorHeatingManifold Then
                If psr.PipeSystem.ConnectionCount = 2 Then

                    For Each c As ConnectionReplacer In psr.Connections
                        If Not c.Connected Is Nothing AndAlso c.Connected IsNot prepsr Then
                            Return FirstPipeDiameter(c.Connected, psr)
                        End If
                    Next
                End If
            End If



            Return ""
        End Function

        ''' <summary>
        ''' Makes sure dict[f][d] exists, starting at 0.0, so callers can add to it directly.
        ''' </summary>
        Private Sub pipelength_dictionary_init(ByVal dict As Dictionary(Of String, Dictionary(Of String, Double)), ByVal f As String, ByVal d As String)
            If Not dict.ContainsKey(f) Then dict.Add(f, New Dictionary(Of String, Double))
            If Not dict(f).ContainsKey(d) Then dict(f).Add(d, 0.0)
        End Sub
        ''' <summary>
        ''' Adds one to dict[f][d], creating missing levels at 0 first; used for the Euroconus
        ''' counts.
        ''' </summary>
        Private Sub dictionary_init_and_add(ByVal dict As Dictionary(Of Integer, Dictionary(Of String, Integer)), ByVal f As Integer, ByVal d As String)
            If Not dict.ContainsKey(f) Then dict.Add(f, New Dictionary(Of String, Integer))
            If Not dict(f).ContainsKey(d) Then dict(f).Add(d, 0)
            dict(f)(d) += 1
        End Sub


    End Class
End Namespace
