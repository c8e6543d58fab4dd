' Builds the rain and roof drain part of a resource list in a QueryTable, and gathers the drawing
' entities that feed it. CollectVDPLDN75Elements is called once per drain to tally DN75 drain
' heads, collars and heating cables into a VDPL75. AddRainDrainsVDPL75 then writes those tallies
' as rows. AddRainDrainsAdditionalElements turns pipe lengths per support type and diameter band
' into couplings, brackets, rails, connectors and suspension hardware, then adds weld counts and
' insulation areas. CollectRainAndRoofDrainEntities fills the entity lists per public connection
' from the dialog's selections. Option Compare Text makes string comparisons in this file
' case-insensitive.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Math
Imports WeltaVex.KOLL1_Covered.m_VisibilityName
Imports WeltaVex.KOLL1_Covered.m_Colours
Imports WeltaVex.Objects
Imports WeltaVex.LoadOriginalRoofDrainsBlocks

''' <summary>
''' Catalogue codes written into the first column of resource rows.
''' </summary>
Public Class RainAndRoofDrainsProductIds
    Public Shared ReadOnly VDSIN2830T As String = "VDSIN28/30-T"
    Public Shared ReadOnly VDSIN3840T As String = "VDSIN38/40-T"
    Public Shared ReadOnly VDSINO1U As String = "VDSINO1-U"
    Public Shared ReadOnly VDSINO2U As String = "VDSINO2-U"
    Public Shared ReadOnly VDKAP2830T As String = "VDKAP28/30-T"
    Public Shared ReadOnly VDKAP3840T As String = "VDKAP38/40-T"
    Public Shared ReadOnly VDMEN1MT As String = "VDMEN1M-T"
    Public Shared ReadOnly VDANYAM8T As String = "VDANYAM8-T"
    Public Shared ReadOnly VDANYAM10T As String = "VDANYAM10-T"
    Public Shared ReadOnly VDALT As String = "VDAL-T"
    Public Shared ReadOnly VDCSAVM8100T As String = "VDCSAVM8/100-T"
    Public Shared ReadOnly VDTRAPFM10T As String = "VDTRAPFM10-T"

    ''' <summary>
    ''' Codes for the DN75 drain head family that AddRainDrainsVDPL75 writes out.
    ''' </summary>
    Public Shared ReadOnly VDPL_BITUMEN As String = "VDPL-BITUMEN"
    Public Shared ReadOnly VDPL_VBC75 As String = "VDPL-VBC75"
    Public Shared ReadOnly VDPL_DN75 As String = "VDPL-DN75"
    Public Shared ReadOnly VDPL_DN75_PVC As String = "VDPL-DN75-PVC"
    Public Shared ReadOnly VDPL_DN75_FPO As String = "VDPL-DN75-FPO"
    Public Shared ReadOnly VDHM_HE As String = "VDHM-HE"
End Class

Public Class ListOfResources_RainAndRoofDrains
    ''' <summary>
    ''' Writes one row per nonzero VDPL75 tally, and only for the rain drain system.
    ''' </summary>
    Public Shared Sub AddRainDrainsVDPL75(ByRef qt As QueryTable,
                                          ByVal p_system As PipeSys,
                                          ByRef p_pVDPL75 As VDPL75)

        If p_system <> PipeSys.RainDrain Then Exit Sub
        ' Only the three head counts open the section: with heads at 0/0/0 and VBC75 at 2, nothing
        ' is written, so collars or heating cables without a head are never listed.
        If p_pVDPL75.m_nVDPL_DN75 = 0 And p_pVDPL75.m_nVDPL_DN75_PVC = 0 And p_pVDPL75.m_nVDPL_DN75_FPO = 0 Then Exit Sub

        qt.BlankRow()
        qt.AddBoldRow("Roofdrains")

        ' An upper bound of 5 gives six entries, each holding (count, product code, description).
        Dim ProductData(5) As Tuple(Of Integer, String, String)
        ProductData(0) = New Tuple(Of Integer, String, String)(p_pVDPL75.m_nVDPL_DN75, RainAndRoofDrainsProductIds.VDPL_DN75, "clamping-flange roof drain head, DN75")
        ProductData(1) = New Tuple(Of Integer, String, String)(p_pVDPL75.m_nVDPL_DN75_PVC, RainAndRoofDrainsProductIds.VDPL_DN75_PVC, "PVC sealing-collar roof drain head, DN75")
        ProductData(2) = New Tuple(Of Integer, String, String)(p_pVDPL75.m_nVDPL_DN75_FPO, RainAndRoofDrainsProductIds.VDPL_DN75_FPO, "FPO sealing-collar roof drain head, DN75")
        ProductData(3) = New Tuple(Of Integer, String, String)(p_pVDPL75.m_nVDPL_BITUMEN, RainAndRoofDrainsProductIds.VDPL_BITUMEN, "galvanized steel clamping-flange sealing collar For bitumen waterproofing, DN75")
        ProductData(4) = New Tuple(Of Integer, String, String)(p_pVDPL75.m_nVDPL_VBC75, RainAndRoofDrainsProductIds.VDPL_VBC75, "galvanized steel clamping-flange sealing collar For vapor barrier waterproofing, DN75")
        ProductData(5) = New Tuple(Of Integer, String, String)(p_pVDPL75.m_nVDHM_HE, RainAndRoofDrainsProductIds.VDHM_HE, " self-regulating heating cable, 230 V / 10 W")
        For Each item As Tuple(Of Integer, String, String) In ProductData
            If item.Item1 > 0 Then
                ' Row layout: code, family, description, diameter, four empty columns, quantity.
                ' The Integer count is converted implicitly into the String array.
                qt.AddRow(New String() {item.Item2, p_pVDPL75.m_strFamily, item.Item3, p_pVDPL75.m_strDiameter, "", "", "", "", item.Item1})
            End If
        Next
    End Sub

    ''' <summary>
    ''' Every quantity here comes from pipe lengths per diameter band and support type (trapezoidal
    ''' metal and concrete) held in p_pMaterial, plus its per-diameter piece dictionaries.
    ''' </summary>
    Public Shared Sub AddRainDrainsAdditionalElements(ByRef qt As QueryTable,
                                                      ByVal p_system As PipeSys,
                                                      ByRef p_pMaterial As RainAndRoofDrainsMaterial,
                                                      ByRef p_RainAndRoofDrainsPipeslist As Dictionary(Of String, Double))

        If p_system <> PipeSys.RainDrain Then Exit Sub

        ' The dictionary indexers throw if a band key is missing, so the material object must hold
        ' all three bands for both support types.
        Dim dPipeLengthTMetal_DN40_DN63 As Double = p_pMaterial.m_dictRailTypeToPipeLength_for_Trapezoidal(RainAndRoofDrainsFixingRules.eVDSINByDN.eVDSIN2830T_DN40_DN63)
        Dim dPipeLengthTMetal_DN75_DN90 As Double = p_pMaterial.m_dictRailTypeToPipeLength_for_Trapezoidal(RainAndRoofDrainsFixingRules.eVDSINByDN.eVDSIN3840T_DN75_DN90)
        Dim dPipeLengthTMetal_DN110_DN315 As Double = p_pMaterial.m_dictRailTypeToPipeLength_for_Trapezoidal(RainAndRoofDrainsFixingRules.eVDSINByDN.eVDSIN3840T_DN110_DN315)
        Dim dPipeLengthConcrete_DN40_DN63 As Double = p_pMaterial.m_dictRailTypeToPipeLength_for_Concrete(RainAndRoofDrainsFixingRules.eVDSINByDN.eVDSIN2830T_DN40_DN63)
        Dim dPipeLengthConcrete_DN75_DN90 As Double = p_pMaterial.m_dictRailTypeToPipeLength_for_Concrete(RainAndRoofDrainsFixingRules.eVDSINByDN.eVDSIN3840T_DN75_DN90)
        Dim dPipeLengthConcrete_DN110_DN315 As Double = p_pMaterial.m_dictRailTypeToPipeLength_for_Concrete(RainAndRoofDrainsFixingRules.eVDSINByDN.eVDSIN3840T_DN110_DN315)

        ' Fixing points per band are the length divided by that band's fixing distance, rounded
        ' up. A length of 2500 with a distance of 1000 gives Ceiling(2.5) = 3, and a length of 0
        ' gives 0.
        Dim nTunitLengthSin_DN40_DN63 As Integer = Ceiling(dPipeLengthConcrete_DN40_DN63 / RainAndRoofDrainsFixingRules.m_nFixDist_VDSIN2830T_DN40_DN63)
        Dim nBunitLengthSin_DN75_DN90 As Integer = Ceiling(dPipeLengthConcrete_DN75_DN90 / RainAndRoofDrainsFixingRules.m_nFixDist_VDSIN3840T_DN75_DN90)
        Dim nCunitLengthSin_DN110_DN315 As Integer = Ceiling(dPipeLengthConcrete_DN110_DN315 / RainAndRoofDrainsFixingRules.m_nFixDist_VDSIN3840T_DN110_DN315)
        Dim nTunitLengthTrapez_DN40_DN63 As Integer = Ceiling(dPipeLengthTMetal_DN40_DN63 / RainAndRoofDrainsFixingRules.m_nFixDist_VDSIN2830T_DN40_DN63)
        Dim nBunitLengthTrapez_DN75_DN90 As Integer = Ceiling(dPipeLengthTMetal_DN75_DN90 / RainAndRoofDrainsFixingRules.m_nFixDist_VDSIN3840T_DN75_DN90)
        Dim nCunitLengthTrapez_DN110_DN315 As Integer = Ceiling(dPipeLengthTMetal_DN110_DN315 / RainAndRoofDrainsFixingRules.m_nFixDist_VDSIN3840T_DN110_DN315)

        ' Per-band totals across both supports drive the threaded rods and the suspension
        ' elements.
        Dim nSumAGeneral_DN40_DN63 As Integer = nTunitLengthSin_DN40_DN63 + nTunitLengthTrapez_DN40_DN63
        Dim nSumBGeneral_DN75_DN90 As Integer = nBunitLengthSin_DN75_DN90 + nBunitLengthTrapez_DN75_DN90
        Dim nSumCGeneral_DN110_DN315 As Integer = nCunitLengthSin_DN110_DN315 + nCunitLengthTrapez_DN110_DN315

        ' Per-support totals across all bands drive the concrete-only and trapezoid-only hardware.
        Dim nSumTsin_GeneralBsin_GeneralCsin As Integer = nTunitLengthSin_DN40_DN63 + nBunitLengthSin_DN75_DN90 + nCunitLengthSin_DN110_DN315
        Dim nSumTTrapez_GeneralBTrapez_GeneralCTrapez As Integer = nTunitLengthTrapez_DN40_DN63 + nBunitLengthTrapez_DN75_DN90 +
                                                                   nCunitLengthTrapez_DN110_DN315

        Dim nSumGeneral As Integer = nSumTsin_GeneralBsin_GeneralCsin + nSumTTrapez_GeneralBTrapez_GeneralCTrapez
        ' Each fixing point takes two M10 nuts and two washers in the general rows.
        Dim nVDANYAM10T_Needs As Integer = nSumGeneral * 2
        Dim nVDALT_Needs As Integer = nSumGeneral * 2

        ' The 28/30 suspension element covers the DN40–63 band, and the 38/40 element covers the
        ' two larger bands together.
        Dim nVDKAP2830T_NeedsFor_DN40_DN63 As Integer = nSumAGeneral_DN40_DN63
        Dim nVDKAP3840T_NeedsFor_DN75_DN90_and_DN110_DN315 As Integer = nSumBGeneral_DN75_DN90 + nSumCGeneral_DN110_DN315

        Dim nVDMEN1MT_NeedsSin As Integer = nSumTsin_GeneralBsin_GeneralCsin
        Dim nVDANYAM10T_NeedsSin As Integer = nSumTsin_GeneralBsin_GeneralCsin * 2
        Dim nVDALT_NeedsSin As Integer = nSumTsin_GeneralBsin_GeneralCsin

        ' On trapezoidal supports each fixing point takes one V-holder, one M8 bolt and two M8
        ' nuts.
        Dim nVDTRAPFM10T_Needs As Integer = nSumTTrapez_GeneralBTrapez_GeneralCTrapez
        Dim nVDCSAVM8100T_Needs As Integer = nSumTTrapez_GeneralBTrapez_GeneralCTrapez
        Dim nVDANYAM8T_Needs As Integer = nSumTTrapez_GeneralBTrapez_GeneralCTrapez * 2

        Dim dictVDEK As New SortedDictionary(Of Integer, String)

        qt.BlankRow()
        qt.AddBoldRow("Electrofitting:")

        ' String diameter keys are converted with CInt so the SortedDictionary orders them
        ' numerically, with "90" before "110". A non-numeric key throws, and two keys that convert
        ' to the same number make Add throw.
        For Each strKey As String In p_pMaterial.m_dictDiamToPcs_VDEK.Keys
            dictVDEK.Add(CInt(strKey), p_pMaterial.m_dictDiamToPcs_VDEK(strKey))
        Next

        For Each nKey As Integer In dictVDEK.Keys
            Dim strNum As String = CStr(nKey)
            ' Two-digit diameters are padded to three digits: 75 becomes VDEK075C and 110 becomes
            ' VDEK110C.
            If CStr(nKey).Length = 2 Then strNum = "0" + CStr(nKey)
            Dim strProd = "VDEK" & strNum & "C"
            qt.AddRow(New String() {strProd, "PEHD", "Electrofusion coupling - " & nKey, "", "", "", "", "", dictVDEK(nKey)})
        Next

        '-------------------------------

        Dim dictVDEM As New SortedDictionary(Of Integer, String)

        qt.BlankRow()
        qt.AddBoldRow("Bracket:")

        For Each strKey As String In p_pMaterial.m_dictDiamToPcs_VDEM.Keys
            ' nDiam holds the bracket piece count for this diameter. Fixing points replace
            ' brackets, and at or above the double-bracket start diameter half of them, rounded
            ' down, are added back. For 10 brackets and 4 fixes this gives 10 − 4 + 2 = 8 above
            ' the threshold and 6 below it, never less than 0.
            Dim nDiam As Integer = p_pMaterial.m_dictDiamToPcs_VDEM(strKey)
            If p_pMaterial.m_dictDiamToPcs_Fixes.ContainsKey(strKey) Then
                nDiam -= p_pMaterial.m_dictDiamToPcs_Fixes(strKey)
                If CInt(strKey) >= RainAndRoofDrainsFixingRules.m_nStartDiamForDoubleVDEM Then
                    nDiam += Floor(p_pMaterial.m_dictDiamToPcs_Fixes(strKey) / 2)
                End If
                If nDiam < 0 Then nDiam = 0
            End If
            dictVDEM.Add(CInt(strKey), CStr(nDiam))
        Next

        For Each nKey As Integer In dictVDEM.Keys
            Dim strNum As String = CStr(nKey)
            If strNum.Length = 2 Then strNum = "0" + CStr(nKey)
            ' Uses the same three-digit padding as the couplings, for example VDEM075-T.
            Dim strProd = "VDEM" & strNum & "-T"
            qt.AddRow(New String() {strProd, "Steel bracket", "Simple bracket " & CStr(nKey) & " mm", "", "", "", "", "", dictVDEM(nKey)})
        Next

        '-------------------------------

        Dim OriginalBlockNames As New List(Of String) From {
            RainAndRoofDrainsProductIds.VDSIN2830T, RainAndRoofDrainsProductIds.VDSIN3840T
        }
        Dim NewBlockNames As New List(Of String) From {
            "MPC mounting rails 28/30 6M", "MPC mounting rails 38/40 6M"
        }

        ' Rail length is pooled from both supports: the 28/30 rail carries DN40–63, and the 38/40
        ' rail carries all bands from DN75 up.
        Dim dPipeLengths As New List(Of Double) From {
            dPipeLengthTMetal_DN40_DN63 + dPipeLengthConcrete_DN40_DN63,
            dPipeLengthTMetal_DN75_DN90 + dPipeLengthConcrete_DN75_DN90 +
            dPipeLengthTMetal_DN110_DN315 + dPipeLengthConcrete_DN110_DN315
        }

        ' Rails are the pooled length divided by the unit rail length, rounded up.
        Dim nBarQuantity As New List(Of Integer) From {
            Ceiling(dPipeLengths(0) / RainAndRoofDrainsFixingRules.m_nUnitLengthOfRail),
            Ceiling(dPipeLengths(1) / RainAndRoofDrainsFixingRules.m_nUnitLengthOfRail)
        }

        ' The name lists and nBarQuantity are parallel and indexed together.
        For n As Integer = 0 To OriginalBlockNames.Count - 1
            ' A rail row is added only when at least one rail is needed.
            If nBarQuantity(n) > 0 Then
                qt.AddRow(New String() {OriginalBlockNames(n), "Steel bracket", NewBlockNames(n), "", "", "", "", "", nBarQuantity(n)})
            End If
        Next

        '-----------------------------------------------

        Dim OriginalBlockNames2 As New List(Of String) From {
            RainAndRoofDrainsProductIds.VDSINO1U, RainAndRoofDrainsProductIds.VDSINO2U
        }
        Dim NewBlockNames2 As New List(Of String) From {
            "Mounting rails connection elements 27/18 + 28/30", "Mounting rails connection elements 38/40 + 40/60"
        }
        ' Joining n rails takes n − 1 connectors, so one rail gives 0 and no rails gives −1; both
        ' are skipped by the check below.
        Dim nPieces As New List(Of Integer) From {
            nBarQuantity(0) - 1, nBarQuantity(1) - 1
        }

        For n As Integer = 0 To nPieces.Count - 1
            If nPieces(n) > 0 Then
                qt.AddRow(New String() {OriginalBlockNames2(n), "Steel bracket", NewBlockNames2(n), "", "", "", "", "", nPieces(n)})
            End If
        Next

        '-----------------------------------------------

        If CInt(ProjectMan.ProjectManager.Instance.Project.GetProperty("VacuumRoofFixMode")) <> 2 Then

            ' Everything from here to the matching End If is written only when the project
            ' property VacuumRoofFixMode is not 2. These three rod rows carry no zero check, so a
            ' band with no fixing points still gets a row with quantity 0.
            qt.AddRow(New String() {RainAndRoofDrainsProductIds.VDMEN1MT, "Steel bracket", "Threaded rods galvanized steel M10/1000", "40-63", "", "", "", "", nSumAGeneral_DN40_DN63})
            qt.AddRow(New String() {RainAndRoofDrainsProductIds.VDMEN1MT, "Steel bracket", "Threaded rods galvanized steel M10/1000", "75-90", "", "", "", "", nSumBGeneral_DN75_DN90})
            qt.AddRow(New String() {RainAndRoofDrainsProductIds.VDMEN1MT, "Steel bracket", "Threaded rods galvanized steel M10/1000", "110-315", "", "", "", "", nSumCGeneral_DN110_DN315})

            Dim OriginalBlockNames3 As New List(Of String) From {
                RainAndRoofDrainsProductIds.VDKAP2830T, RainAndRoofDrainsProductIds.VDKAP3840T
            }
            Dim NewBlockNames3 As New List(Of String) From {
                "Suspension elements 28/30 M10", "Suspension elements 38/40 M10"
            }
            Dim nPieces2 As New List(Of Integer) From {
                nVDKAP2830T_NeedsFor_DN40_DN63, nVDKAP3840T_NeedsFor_DN75_DN90_and_DN110_DN315
            }

            ' The bound comes from OriginalBlockNames, which has the same two entries as the lists
            ' used inside the loop.
            For n As Integer = 0 To OriginalBlockNames.Count - 1
                ' A suspension element row is added only when the count is above 0.
                If nPieces2(n) > 0 Then
                    qt.AddRow(New String() {OriginalBlockNames3(n), "Steel bracket", NewBlockNames3(n), "", "", "", "", "", nPieces2(n)})
                End If
            Next

            ' These general nut and washer rows are written unconditionally in this mode. The
            ' support-specific rows below can repeat the same codes on separate rows.
            qt.AddRow(New String() {RainAndRoofDrainsProductIds.VDANYAM10T, "Steel bracket", "Hexagonal nuts M10", "", "", "", "", "", nVDANYAM10T_Needs})
            qt.AddRow(New String() {RainAndRoofDrainsProductIds.VDALT, "Steel bracket", "Galvanized Washers 10.5X36X2 MM", "", "", "", "", "", nVDALT_Needs})
            ' Trapezoid hardware is listed only if at least one trapezoidal fixing point exists.
            If nSumTTrapez_GeneralBTrapez_GeneralCTrapez > 0 Then
                qt.AddRow(New String() {RainAndRoofDrainsProductIds.VDTRAPFM10T, "Steel bracket", "V-holder M10", "", "", "", "", "", nVDTRAPFM10T_Needs})
                qt.AddRow(New String() {RainAndRoofDrainsProductIds.VDCSAVM8100T, "Steel bracket", "Hexagonal bolts M8x100 5.6", "", "", "", "", "", nVDCSAVM8100T_Needs})
                qt.AddRow(New String() {RainAndRoofDrainsProductIds.VDANYAM8T, "Steel bracket", "Hexagonal nuts M8", "", "", "", "", "", nVDANYAM8T_Needs})
            End If
            ' Concrete hardware is listed only if at least one concrete fixing point exists.
            If nSumTsin_GeneralBsin_GeneralCsin > 0 Then
                qt.AddRow(New String() {RainAndRoofDrainsProductIds.VDMEN1MT, "Steel bracket", "Threaded rods galvanized steel M10/1000", "", "", "", "", "", nVDMEN1MT_NeedsSin})
                qt.AddRow(New String() {RainAndRoofDrainsProductIds.VDANYAM10T, "Steel bracket", "Hexagonal nuts M10", "", "", "", "", "", nVDANYAM10T_NeedsSin})
                qt.AddRow(New String() {RainAndRoofDrainsProductIds.VDALT, "Steel bracket", "Galvanized Washers 10.5X36X2 MM", "", "", "", "", "", nVDALT_NeedsSin})
            End If
        End If

        ' The installation information is written whatever the fixing mode is.
        qt.BlankRow()
        qt.AddBoldRow("Installation information:")

        qt.BlankRow()
        qt.AddBoldRow("Number of welds")
        qt.AddRow(New String() {"Diameter", "", "", "", "", "", "", "", "Piece"})

        ' Weld counts are sorted numerically by diameter, and the same CInt conversion rules as
        ' for the couplings apply.
        Dim dictWeld As New SortedDictionary(Of Integer, String)
        For Each strKey As String In p_pMaterial.m_dictDiamToPcs_Welds.Keys
            dictWeld.Add(CInt(strKey), p_pMaterial.m_dictDiamToPcs_Welds(strKey))
        Next
        For Each nKey As Integer In dictWeld.Keys
            ' Weld codes use the diameter without padding, for example HG-75.
            qt.AddRow(New String() {"HG-" & CStr(nKey), "", "PE-HD welding Ø" & CStr(nKey), "", "", "", "", "", dictWeld(nKey)})
        Next

        qt.BlankRow()
        qt.AddBoldRow("Insulation")

        ' A bold header row puts the m² unit over the quantity column.
        qt.AddBoldRow(New String() {"", "", "", "", "", "", "", "", "m²"})

        ' CDbl parses keys with the current culture. Keys that parse to the same value make Add
        ' throw.
        Dim dictInsul As New SortedDictionary(Of Double, Double)
        For Each strKey As String In p_RainAndRoofDrainsPipeslist.Keys
            dictInsul.Add(CDbl(strKey), p_RainAndRoofDrainsPipeslist(strKey))
        Next

        Dim dTemp As Double = 0.0
        For Each dKey As Double In dictInsul.Keys
            ' The total adds the same rounded values that are shown on each row, so it matches
            ' their sum.
            dTemp = dTemp + GetPipeArea(dKey, dictInsul(dKey))
            qt.AddRow(New String() {"", "", "Insulation Ø" & dKey, "", "", "", "", "", GetPipeArea(dKey, dictInsul(dKey))})
        Next
        qt.AddRow(New String() {"", "", "Insulation area", "", "", "", "", "", dTemp})
     End Sub

    ''' <summary>
    ''' Lateral pipe surface: (length/1000) × π × (diam/1000) × 1.02, rounded to 2 decimals with
    ''' Math.Round's default to-even rule. For diameter 110 and length 5000: 5 × π × 0.11 × 1.02 ≈
    ''' 1.762, which gives 1.76. The 1.02 factor adds 2%.
    ''' </summary>
    Public Shared Function GetPipeArea(p_dDiam As Double, p_PipeLenth As Double) As Double
        Dim result As Double = Round(((p_PipeLenth / 1000.0) * Math.PI * (p_dDiam / 1000.0) * 1.02), 2)
        Return result
    End Function

    ''' <summary>
    ''' Adds one drain's parts to the running VDPL75 tallies. Bitumen adds both a head and a bitumen
    ''' collar, PVC and FPO add only their own head, and any other isolation type adds no head. The
    ''' vapor barrier collar and the heating cable are counted independently of the isolation type.
    ''' </summary>
    Public Shared Sub CollectVDPLDN75Elements(ByVal p_nIsolationType As Objects.Roof.m_eRoofIsolationType,
                                              ByVal p_bVaporBarrierMembrane As Boolean,
                                              ByVal p_bHeatingCable As Boolean,
                                              ByRef p_pVDPL75 As VDPL75)

        Select Case p_nIsolationType
            Case WeltaVex.Objects.Roof.m_eRoofIsolationType.PVC
                p_pVDPL75.m_nVDPL_DN75_PVC += 1
            Case WeltaVex.Objects.Roof.m_eRoofIsolationType.FPO
                p_pVDPL75.m_nVDPL_DN75_FPO += 1
            Case WeltaVex.Objects.Roof.m_eRoofIsolationType.Bitumen
                p_pVDPL75.m_nVDPL_DN75 += 1
                p_pVDPL75.m_nVDPL_BITUMEN += 1
        End Select
        If p_bVaporBarrierMembrane Then
            p_pVDPL75.m_nVDPL_VBC75 += 1
        End If
        If p_bHeatingCable Then
            p_pVDPL75.m_nVDHM_HE += 1
        End If
    End Sub


    ''' <summary>
    ''' Fills entitydictionary (key → entity list) and rdpcnames (key → connection name) from the
    ''' dialog state. Both dictionaries must start without the keys added here, or Add throws.
    ''' </summary>
    Public Shared Sub CollectRainAndRoofDrainEntities(ByVal p_Doc As DocumentReplacer,
                                         ByVal p_system As PipeSys,
                                         ByVal lrv As ListofResourcesVacuumSelect,
                                         ByRef entitydictionary As Dictionary(Of Integer, List(Of PipeSystemReplacer)),
                                         ByRef rdpcnames As Dictionary(Of Integer, String))

        ' Otherwise, the result of getEntitiesOnLayer is stored as the only list, under key 0.
        If p_system = PipeSys.RainDrain AndAlso (lrv.RDCheckBox.Checked Or lrv.RadioButton3.Checked) Then
            ' Without RDCheckBox, RadioButton3 must be checked here, so one shared list at key 0
            ' collects every ticked connection and actindex stays 0.
            If Not lrv.RDCheckBox.Checked Then entitydictionary.Add(0, New List(Of PipeSystemReplacer))
            Dim actindex As Integer = 0
            For i As Integer = 0 To p_Doc.RoofDrainPublicConnections.Count - 1
                If lrv.RDCheckBox.Checked Then
                    actindex = i
                    ' With RDCheckBox, each connection gets its own key i, when RadioButton3 is
                    ' off or its own checkbox is ticked. Or does not short-circuit, so
                    ' RDCheckboxesList needs an item for every connection index in both cases.
                    If Not lrv.RadioButton3.Checked Or lrv.RDCheckboxesList.Item(i).Checked Then
                        entitydictionary.Add(actindex, New List(Of PipeSystemReplacer))
                        Dim strangname As String = ""
                        If TypeOf p_Doc.RoofDrainPublicConnections(i).PipeSystem Is Objects.RoofDrainPC Then
                            ' An empty StrangName, or a pipe system that is not a RoofDrainPC, is
                            ' listed as "<No name>".
                            If CType(p_Doc.RoofDrainPublicConnections(i).PipeSystem, Objects.RoofDrainPC).StrangName = "" Then
                                strangname = "<No name>"
                            Else
                                strangname = CType(p_Doc.RoofDrainPublicConnections(i).PipeSystem, Objects.RoofDrainPC).StrangName
                            End If
                        Else
                            strangname = "<No name>"
                        End If
                        rdpcnames.Add(actindex, strangname)
                    End If
                End If
                ' This uses the same selection test as above, so the list at actindex always
                ' exists when it is filled. With RDCheckBox on, an unselected connection is
                ' skipped entirely.
                If Not lrv.RadioButton3.Checked Or lrv.RDCheckboxesList.Item(i).Checked Then ListOfResources_PipeHelpers.MakePsrListRecursively(p_Doc.RoofDrainPublicConnections(i), entitydictionary.Item(actindex), Nothing)
            Next
        Else
            entitydictionary.Add(0, p_Doc.getEntitiesOnLayer(""))
        End If
    End Sub

End Class
