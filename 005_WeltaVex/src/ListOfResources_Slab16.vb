' Builds the Slab16 sections of a resource list in a QueryTable from a dictionary that maps panel
' type names such as Slab16-10x10-10-TOP to quantities. Each public report passes every name
' through Slab16CalculateDetailedPanelInfo, which decodes it with Slab16ExplodeName, sizes it with
' Slab16CalculatePanelInfo and totals it for the quantity; names that fail any step are skipped.
' The reports are a one-row summary, a per-type list with a sum row, and a fittings list derived
' from the total connecting pipe length and the count of type 2 dry/wet groups. AddSlabPipes
' merges per-layer pipe lengths into the slab pipe table before handing it to the shared pipe-list
' builder. Option Compare Text makes the string comparisons here case-insensitive.
Option Compare Text

Public Class ListOfResources_Slab16

    ''' <summary>
    ''' Results for one panel type: width and length are in mm (the name's value times 10), dArea,
    ''' dPipesLengthInPanel and dProtectiveTube are per panel, and the Total fields cover the whole
    ''' quantity.
    ''' </summary>
    Public Structure SLAB16DetailedInfo
        Public strPanelName As String
        Public nPanelNumber As Integer
        Public nWide As Integer
        Public nLength As Integer
        Public dConnectedPipeLength As Double
        Public strDirection As String
        Public dArea As Double
        Public dPipesLengthInPanel As Double
        Public dProtectiveTube As Double
        Public dTotalPanelArea As Double
        Public dTotalConnectedPipeLength As Double
        Public dTotalProtectiveTube As Double
    End Structure

    ''' <summary>
    ''' Writes a header and one row with the sums over all accepted panel types and their total
    ''' piece count.
    ''' </summary>
    Public Shared Sub Slab16PanelSummarizedInfo(ByRef p_Slab16Elements As Dictionary(Of String, Integer),
                                                ByRef qt As QueryTable)
        If p_Slab16Elements.Count = 0 Then
            Exit Sub
        End If

        ' One value is reused for every key; that is sound because a failed calculation returns
        ' before writing to it and the fields are read only after a True result.
        Dim tSLAB16DetailedInfo As New SLAB16DetailedInfo ' kvadrati
        Dim dTotalConnectedPipeLength As Double = 0
        Dim dTotalPanelArea As Double = 0
        Dim dTotalProtectiveTube As Double = 0
        Dim nAllPanels As Integer = 0

        For Each strKey As String In p_Slab16Elements.Keys
            Dim nPanelQuantity = p_Slab16Elements(strKey)

            Dim bRes = Slab16CalculateDetailedPanelInfo(strKey, nPanelQuantity, tSLAB16DetailedInfo)
            If Not bRes Then
                Continue For
            End If

            dTotalPanelArea += tSLAB16DetailedInfo.dTotalPanelArea
            dTotalConnectedPipeLength += tSLAB16DetailedInfo.dTotalConnectedPipeLength
            dTotalProtectiveTube += tSLAB16DetailedInfo.dTotalProtectiveTube
            nAllPanels += tSLAB16DetailedInfo.nPanelNumber
        Next

        ' Any zero total ends the method with nothing written, which covers a dictionary in which
        ' no name was accepted.
        If dTotalPanelArea = 0 Then Exit Sub
        If dTotalConnectedPipeLength = 0 Then Exit Sub
        If dTotalProtectiveTube = 0 Then Exit Sub
        If nAllPanels = 0 Then Exit Sub

        qt.BlankRow()
        qt.AddBoldRow(New String() {"Slab16 panels"})

        ' Blank strings hold the column positions, so the totals sit in columns four to six and
        ' the piece count in column nine.
        qt.AddRow(New String() {"Slab16", "", "", "Total surface", "Total length of connecting pipes", "Total length of protective tubes", "", "", ""})
        qt.AddRow(New String() {"", "", "", "m2", "m", "m", "", "", "pcs"})

        qt.AddRow(New String() {"", "", "", dTotalPanelArea.ToString, dTotalConnectedPipeLength.ToString, dTotalProtectiveTube.ToString, "", "", nAllPanels.ToString})
    End Sub

    ''' <summary>
    ''' Writes one row per accepted panel type with its per-panel and total figures, then a row of
    ''' sums.
    ''' </summary>
    Public Shared Sub AddSlab16PanelDetailedInfo(ByRef p_Slab16Elements As Dictionary(Of String, Integer),
                                    ByRef qt As QueryTable)
        If p_Slab16Elements.Count = 0 Then
            Exit Sub
        End If

        Dim bInitializeQueryTable As Boolean = False
        Dim dTotalPanelArea As Double = 0
        Dim dTotalConnectedPipeLength As Double = 0
        Dim dTotalProtectiveTube As Double = 0
        Dim nAllPanels As Integer = 0

        For Each strKey As String In p_Slab16Elements.Keys
            ' strKey => Slab16-10x10-10-TOP
            Dim nPanelQuantity = p_Slab16Elements(strKey)
            Dim tSLAB16DetailedInfo As New SLAB16DetailedInfo ' kvadrati

            Dim bRes = Slab16CalculateDetailedPanelInfo(strKey, nPanelQuantity, tSLAB16DetailedInfo)
            If Not bRes Then
                Continue For
            End If

            ' The header is written lazily on the first accepted type, so a dictionary holding
            ' only rejected names adds no section at all.
            If Not bInitializeQueryTable Then
                qt.BlankRow()
                qt.AddBoldRow(New String() {"Slab16 panel list"})

                qt.AddBoldRow(New String() {"Type ID", "Width", "Length", "Direction of connection", "Surface", "Connecting pipe length",
                                            "Total length of pipes in panel", "Total length of protective tubes in panel",
                                            "Quantity", "Total surface", "Total length of connecting pipes", "Total length of protective tubes"})
                qt.AddRow(New String() {"", "mm", "mm", "", "m2", "m", "m", "m", "pcs", "m2", "m", "m"})

                bInitializeQueryTable = True
            End If

            qt.AddRow(New String() {tSLAB16DetailedInfo.strPanelName, tSLAB16DetailedInfo.nWide.ToString, tSLAB16DetailedInfo.nLength.ToString,
                                    tSLAB16DetailedInfo.strDirection, tSLAB16DetailedInfo.dArea.ToString, tSLAB16DetailedInfo.dConnectedPipeLength.ToString,
                                    tSLAB16DetailedInfo.dPipesLengthInPanel.ToString, tSLAB16DetailedInfo.dProtectiveTube.ToString,
                                    tSLAB16DetailedInfo.nPanelNumber.ToString, tSLAB16DetailedInfo.dTotalPanelArea.ToString,
                                    tSLAB16DetailedInfo.dTotalConnectedPipeLength.ToString, tSLAB16DetailedInfo.dTotalProtectiveTube.ToString})

            nAllPanels += tSLAB16DetailedInfo.nPanelNumber
            dTotalPanelArea += tSLAB16DetailedInfo.dTotalPanelArea
            dTotalConnectedPipeLength += tSLAB16DetailedInfo.dTotalConnectedPipeLength
            dTotalProtectiveTube += tSLAB16DetailedInfo.dTotalProtectiveTube
        Next

        ' The sum row appears only when the header was written, so it never stands alone.
        If bInitializeQueryTable Then

            qt.AddRow(New String() {"", "", "", "", "", "", "", "Sum of quantities:", nAllPanels.ToString, dTotalPanelArea.ToString,
                                    dTotalConnectedPipeLength.ToString, dTotalProtectiveTube.ToString})
        End If
    End Sub

    ''' <summary>
    ''' The name must split into exactly four parts, for example Slab16-10x10-10-TOP. If the part
    ''' count or the WxL part is wrong, the outputs are left as they were, and the caller's zeros
    ''' then reject the name. A non-numeric width or length also leaves the outputs as they were.
    ''' </summary>
    Private Shared Sub Slab16ExplodeName(ByVal strName As String,
                                         ByRef nWide As Integer,
                                         ByRef nLength As Integer,
                                         ByRef dConnectedPipeLength As Double,
                                         ByRef strDirection As String)

        ' For Slab16-10x10-10-TOP the parts are Slab16, 10x10, 10 and TOP; a name with an extra
        ' dash gives five parts and is left unparsed.
        Dim ar As String() = Split(strName, "-", , vbTextCompare) ' Slab16-10x10-10-TOP

        If ar.Count <> 4 Then
            Exit Sub
        End If

        ' vbTextCompare lets 10X10 split the same way as 10x10.
        Dim sar As String() = Split(ar(1), "x", , vbTextCompare)
        If sar.Count <> 2 Then
            Exit Sub
        End If

        If Not IsNumeric(sar(0)) OrElse Not IsNumeric(sar(1)) Then
            Exit Sub
        End If

        ' CInt rounds a fractional value such as 10.6 to 11, since IsNumeric accepts decimals.
        nWide = CInt(sar(0))
        nLength = CInt(sar(1))
        ' A non-numeric pipe part gives 0, which the caller treats as a rejected name.
        If IsNumeric(ar(2)) Then
            dConnectedPipeLength = CDbl(ar(2))
        Else
            dConnectedPipeLength = 0
        End If

        strDirection = ar(3)
    End Sub

    ''' <summary>
    ''' Leaves all three outputs unchanged when any input is zero; the caller's zero-initialised
    ''' outputs then reject the panel.
    ''' </summary>
    Private Shared Sub Slab16CalculatePanelInfo(ByVal nWide As Integer,
                                      ByVal nLength As Integer,
                                      ByVal dConnectedPipeLength As Double,
                                      ByRef dArea As Double,
                                      ByRef dPipesLengthInPanel As Double,
                                      ByRef dProtectiveTube As Double)

        If nWide = 0 Then Exit Sub
        If nLength = 0 Then Exit Sub
        If dConnectedPipeLength = 0 Then Exit Sub

        ' Example: 10x10 gives 100 divided by 10000, so 0.01 m2, consistent with the name's sizes
        ' being in cm as the caller's times 10 conversion to mm shows.
        dArea = Math.Round(nWide * nLength, 2) / 10000
        ' 0.01 m2 gives 0.1 m; a 1x1 name gives 0.0001 m2, whose pipe length rounds to 0, so the
        ' caller rejects it.
        dPipesLengthInPanel = Math.Round(dArea * 10, 2)
        ' A connecting length of 10 gives 10 times 2 times 0.8, so 16.
        dProtectiveTube = Math.Round(dConnectedPipeLength * 2 * 0.8, 2)
    End Sub

    ''' <summary>
    ''' Returns True and fills the structure only when the name decodes and every per-panel and
    ''' total figure is nonzero; otherwise the structure keeps its previous contents.
    ''' </summary>
    Private Shared Function Slab16CalculateDetailedPanelInfo(ByVal strName As String,
                                                             ByVal nPanelNumber As Integer,
                                                             ByRef tSLAB16DetailedInfo As SLAB16DetailedInfo) As Boolean

        ' An empty name or zero quantity is rejected before any parsing.
        If strName = "" OrElse nPanelNumber = 0 Then
            Return False
        End If

        Dim nWide As Integer = 0
        Dim nLength As Integer = 0
        Dim dConnectedPipeLength As Double = 0
        Dim strDirection As String = ""
        Slab16ExplodeName(strName, nWide, nLength, dConnectedPipeLength, strDirection)
        If nWide = 0 OrElse nLength = 0 OrElse dConnectedPipeLength = 0 OrElse strDirection = "" Then
            Return False
        End If

        Dim dArea As Double = 0
        Dim dPipesLengthInPanel As Double = 0
        Dim dProtectiveTube As Double = 0
        Slab16CalculatePanelInfo(nWide, nLength, dConnectedPipeLength, dArea, dPipesLengthInPanel, dProtectiveTube)
        If dArea = 0 OrElse dPipesLengthInPanel = 0 OrElse dProtectiveTube = 0 Then
            Return False
        End If

        ' With 10x10-10 and quantity 3: total area 0.03 m2, total connecting pipe 3 times 2 times
        ' 10 = 60 m (two lengths per panel), total protective tube 3 times 16 = 48 m.
        Dim dTotalPanelArea As Double = Math.Round(nPanelNumber * dArea, 2)
        Dim dTotalConnectedPipeLength As Double = Math.Round(nPanelNumber * 2 * dConnectedPipeLength, 2)
        Dim dTotalProtectiveTube As Double = Math.Round(nPanelNumber * dProtectiveTube, 2)
        If dTotalPanelArea = 0 OrElse dTotalConnectedPipeLength = 0 OrElse dTotalProtectiveTube = 0 Then
            Return False
        End If

        tSLAB16DetailedInfo.strPanelName = strName
        tSLAB16DetailedInfo.nPanelNumber = nPanelNumber
        ' The name's 10 becomes 100, matching the mm unit in the detailed list header.
        tSLAB16DetailedInfo.nWide = nWide * 10 ' Slab16-10x10-10-TOP
        tSLAB16DetailedInfo.nLength = nLength * 10 ' Slab16-10x10-10-TOP
        tSLAB16DetailedInfo.dConnectedPipeLength = dConnectedPipeLength ' Slab16-10x10-10-TOP
        tSLAB16DetailedInfo.strDirection = strDirection
        tSLAB16DetailedInfo.dArea = dArea
        tSLAB16DetailedInfo.dPipesLengthInPanel = dPipesLengthInPanel
        tSLAB16DetailedInfo.dProtectiveTube = dProtectiveTube

        tSLAB16DetailedInfo.dTotalPanelArea = dTotalPanelArea
        tSLAB16DetailedInfo.dTotalConnectedPipeLength = dTotalConnectedPipeLength

        tSLAB16DetailedInfo.dTotalProtectiveTube = dTotalProtectiveTube

        Return True
    End Function

    ''' <summary>
    ''' Writes fittings quantities derived from the summed connecting pipe length and panel area of
    ''' accepted types and from the dry/wet groups in p_DryWetGroupList.
    ''' </summary>
    Public Shared Sub CollectAdditionalFittingsForSlab16(ByRef p_Slab16Elements As Dictionary(Of String, Integer),
                                       ByRef p_DryWetGroupList As List(Of PipeSystemReplacer),
                                       pipes As System.Collections.Hashtable,
                                       ByRef qt As QueryTable)

        Dim dwgroup As WeltaVex.Objects.DryWetGroup

        Dim dTotalConnectedPipeLength As Double = 0
        Dim dTotalPanelArea As Double = 0
        For Each strKey As String In p_Slab16Elements.Keys
            Dim nPanelQuantity = p_Slab16Elements(strKey)
            Dim tSLAB16DetailedInfo As New SLAB16DetailedInfo ' kvadrati

            Dim bRes = Slab16CalculateDetailedPanelInfo(strKey, nPanelQuantity, tSLAB16DetailedInfo)
            If Not bRes Then
                Continue For
            End If
            dTotalConnectedPipeLength += tSLAB16DetailedInfo.dTotalConnectedPipeLength
            dTotalPanelArea += tSLAB16DetailedInfo.dTotalPanelArea
        Next

        ' Each DryWetGroup whose PanelType is 2 counts as one head; other pipe systems are
        ' ignored.
        Dim nPipeCouplingsNumber As Integer = 0
        For Each ps As PipeSystemReplacer In p_DryWetGroupList
            If TypeOf (ps.PipeSystem) Is Objects.DryWetGroup Then
                dwgroup = CType(ps.PipeSystem, Objects.DryWetGroup)
                If dwgroup.PanelType = 2 Then
                    nPipeCouplingsNumber += 1
                End If
            End If
        Next

        ' The fittings section is written only when at least one such group exists and some
        ' connecting pipe length was accepted.
        If nPipeCouplingsNumber > 0 AndAlso dTotalConnectedPipeLength > 0 Then

            Dim nVADisHeads As Integer = nPipeCouplingsNumber
            Dim nVADisHeadsCables As Integer = nVADisHeads * 2
            ' The division is floating point, so 3 heads give Ceiling(1.5) = 2 isolation boxes of
            ' two pieces.
            Dim nRPM4P3Q4 As Integer = CInt(Math.Ceiling(nVADisHeads / 2)) ' manifold isolation set
            Dim nRPM16 As Integer = nVADisHeadsCables ' couplings
            Dim nPipeLen_20x2 As Integer = nVADisHeadsCables

            ' LL carries the article for each CalculateCoilPieces call and is cleared between
            ' calls, while l20x2 with its single 50 entry is shared by all three calls and by the
            ' roll labels below.
            Dim LL As New ArrayList
            LL.Add("RP20x2-50-IS-B")
            Dim l20x2 As New ArrayList
            l20x2.Add("50")
            Dim LLPieces As New ArrayList
            Dim idx As Integer = 0
            ListOfResources_CoilHelpers.CalculateCoilPieces(nPipeLen_20x2, LL, l20x2, LLPieces, idx)

            ' Example: 3 heads give Ceiling(2.4) = 3.
            Dim nProtective As Integer = CInt(Math.Ceiling(nVADisHeads * 0.8))
            LL.Clear()
            LL.Add("RP-PROT16-50B")
            Dim LSP As New ArrayList
            ListOfResources_CoilHelpers.CalculateCoilPieces(nProtective, LL, l20x2, LSP, idx)

            LL.Clear()
            LL.Add("WH-SLCON")
            Dim LLSumLength As New ArrayList
            ListOfResources_CoilHelpers.CalculateCoilPieces(dTotalConnectedPipeLength, LL, l20x2, LLSumLength, idx)

            ' Example: 60 m of connecting pipe gives 48 divided by 2.5 = 19.2, rounded up to 20.
            Dim nFR20_2M_P As Integer = CInt(Math.Ceiling(dTotalConnectedPipeLength * 0.8 / 2.5))

            ' Example: 20 gives 20 times 2.5 times 0.05 = 2.5, rounded up to 3.
            Dim nSPV_P As Integer = CInt(Math.Ceiling(nFR20_2M_P * 2.5 / 1 * 0.05))
            Dim nActuator_P As Integer = 1

            qt.BlankRow()
            qt.AddBoldRow(New String() {"Slab16 Fittings", "", "", "", "", "", "",
                                    "", ""})
            qt.AddRow(New String() {"RP-KVA16/3/4", "", "3/4'', for tube 16",
                                    "16", "", "", "", "", nVADisHeadsCables.ToString})
            qt.AddRow(New String() {"RP-ACT1", "", "Piston mover 2-cores 230V closed in default state",
                                    "", "", "", "", "", nVADisHeads.ToString})
            qt.AddRow(New String() {"RP-MI-6", "", "Isolation for manifold, 2 pcs / box", "1''/16", "", "", "", "", nRPM4P3Q4.ToString})
            qt.AddRow(New String() {"RP-M16", "", "Copper coupling", "20", "", "", "", "", nRPM16.ToString})
            qt.AddRow(New String() {"PEP20/2.5MMU.II", "", "PVC light protective tube",
                                    "20", "", "", "", "", nFR20_2M_P.ToString})
            qt.AddRow(New String() {"WH-FR20/2M", "", "Mounting rail for protective tube",
                                    "", "", "", "", "", nSPV_P.ToString})
            qt.AddRow(New String() {"WH-SPV", "", "Bouble separator",
                                    "1''", "", "", "", "", nActuator_P.ToString})
            ' The roll label and the piece count are read at the same idx from l20x2 and from the
            ' CalculateCoilPieces result list.
            qt.AddRow(New String() {"WH-SLCON", "", "Five layer tube with aluminium lining in silver colour", "16x2", "", "",
                                                           l20x2(idx).ToString + " (Roll)", Math.Round(dTotalConnectedPipeLength, 2).ToString,
                                                                                                     LLSumLength(idx).ToString})

            qt.AddRow(New String() {"RP-PROT16-50B", "", "PE ribbed protective tube, BLUE", "", "", "",
                                                           l20x2(idx).ToString + " (Roll)", nProtective.ToString, LSP(idx).ToString})
            qt.AddRow(New String() {"WH-SL16", "", "SLAB16 cooling-heating panel which can be installed in monolithic concrete structures",
                                    "", "", "", "", "", Math.Round(dTotalPanelArea, 2).ToString, "m2"})
        End If
    End Sub

    ''' <summary>
    ''' Merges per-layer pipe lengths from p_slabelementpipes into p_slabpipes, then builds the pipe
    ''' list from the merged table.
    ''' </summary>
    Public Shared Sub AddSlabPipes(ByRef qt As QueryTable, p_system As PipeSys, p_bCollectPipeInCoil As Boolean,
                                       ByRef p_slabpipes As System.Collections.Hashtable,
                                       ByRef p_slabelementpipes As Dictionary(Of String, Dictionary(Of String, Double)))


        ' Nothing is written or merged when p_slabpipes is empty, even if p_slabelementpipes holds
        ' lengths.
        If p_slabpipes.Count > 0 Then
            qt.BlankRow()
            qt.AddBoldRow(Convert.ToString("Slabheating pipes", Globalization.CultureInfo.CurrentUICulture))

            For Each strHandle As String In p_slabelementpipes.Keys
                ' Missing handle and layer entries are created as empty Hashtables so the nested
                ' lookup below cannot fail on them.
                If Not p_slabpipes.ContainsKey(strHandle) Then
                    p_slabpipes.Add(strHandle, New System.Collections.Hashtable)
                End If

                For Each strLayer As String In p_slabelementpipes(strHandle).Keys
                    If Not DirectCast(p_slabpipes(strHandle), System.Collections.Hashtable).ContainsKey(strLayer) Then
                        DirectCast(p_slabpipes(strHandle), System.Collections.Hashtable).Add(strLayer,
                                                                  New System.Collections.Hashtable)
                    End If
                    ' Hashtable.Add throws when the layer table already holds PipeLengthInPanel,
                    ' so this merge can run only once on a given set of tables.
                    DirectCast(DirectCast(p_slabpipes(strHandle), System.Collections.Hashtable)(strLayer), System.Collections.Hashtable).
                                    Add("PipeLengthInPanel", p_slabelementpipes(strHandle)(strLayer))
                Next

            Next

            If p_slabpipes.Count > 0 Then
                ListOfResources_MakePipeList.makePipeList(qt,
                             p_system,
                             p_bCollectPipeInCoil,
                             p_slabpipes,
                             False, False, False, False, Nothing, Nothing, False, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            End If
        End If
    End Sub

End Class
