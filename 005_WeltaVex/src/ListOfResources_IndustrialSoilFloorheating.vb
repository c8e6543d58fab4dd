' Builds the soil-heating section of a resource list from industrial soil floor-heating elements.
' FillIndustrialSoilFloorheatingDetailedInfo walks each element once. It sorts the heating-pipe
' and base-line lengths into two grouped hashtables, and it adds elbows, tees, couplings, plugs
' and a per-register tee assembly into two shared fitting dictionaries.
' AddIndustrialSoilFloorheatingDetailedInfo fills those collections first and then writes the
' headings, the two pipe groups and the fittings to the QueryTable in a fixed order. The private
' lookups map a base-pipe diameter (110, 125, 160, 200) or a heating-pipe diameter (20, 25) to an
' article string, or to a display name with the sizes that fill the size columns.
Option Compare Text
Imports System.Globalization
Imports WeltaVex.Utility
Imports WeltaVex.UtilityFunctions
Imports WeltaVex.Objects
Imports WeltaVex.BranchPlanner.BranchManager

''' <summary>
''' Has only shared members and keeps no state between calls; every collection is created inside a
''' call and handed on by reference.
''' </summary>
Public Class ListOfResources_IndustrialSoilFloorheating


    ''' <summary>
    ''' Entry point for one pipe system: the collections must be filled before anything is written,
    ''' because the pipe and fitting sections are printed from them.
    ''' </summary>
    Public Shared Sub AddIndustrialSoilFloorheatingDetailedInfo(ByRef qt As QueryTable,
                                           ByVal p_system As PipeSys,
                                           ByVal p_bCollectPipeInCoil As Boolean,
                                           ByRef p_InduSoilElements As List(Of PipeSystemReplacer))
        ' An empty element list writes nothing at all, not even the "Soil heating" heading.
        If p_InduSoilElements.Count = 0 Then
            Return
        End If
        ' Heating-pipe lengths of each element, grouped by family and heating-pipe diameter.
        Dim ht_Pipes_InFloorheating As Hashtable = New Hashtable
        ' Base-line lengths of each element, grouped by base-pipe family and base-pipe diameter.
        Dim ht_Pipes_InBaseLine As Hashtable = New Hashtable
        ' Fitting counts and their description rows, filled through AddFittingData and read back
        ' by WriteFittings for the fittings section.
        Dim fh_soil_fittings As Dictionary(Of String, Dictionary(Of String, Integer)) = New Dictionary(Of String, Dictionary(Of String, Integer))
        Dim fh_soil_fittings_data As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))
        FillIndustrialSoilFloorheatingDetailedInfo(p_InduSoilElements, ht_Pipes_InFloorheating, ht_Pipes_InBaseLine, fh_soil_fittings, fh_soil_fittings_data)

        qt.BlankRow()
        qt.AddBoldRow({"Soil heating"})
        qt.BlankRow()
        qt.AddBoldRow({"Soil heating pipes"})


        ' The heating pipes are listed as "Heated area" with the floor-heating flag False and the
        ' industrial flag True, the same flags the base line uses.
        AddIndustrialFloorheatingPipes(qt, p_system, p_bCollectPipeInCoil, ht_Pipes_InFloorheating, "Heated area", False, True)
        AddFloorheatingSoilBaseLinePipes(qt, p_system, p_bCollectPipeInCoil, ht_Pipes_InBaseLine)
        qt.BlankRow()
        qt.AddBoldRow({"Soil heating fittings"})
        ListOfResources_FittingsHelper.WriteFittings(qt, p_system, fh_soil_fittings, fh_soil_fittings_data)

    End Sub

    Public Shared Sub FillIndustrialSoilFloorheatingDetailedInfo(ByRef p_InduSoilElements As List(Of PipeSystemReplacer),
                                           ByRef p_ht_Pipes_InFloorheating As Hashtable,
                                           ByRef p_ht_Pipes_InBaseLine As Hashtable,
                                           ByRef p_fh_soil_fittings As Dictionary(Of String, Dictionary(Of String, Integer)),
                                           ByRef p_fh_soil_fittings_data As Dictionary(Of String, List(Of String)))
        Dim Piping_Diameter As String = ""
        ' Each element contributes pipe lengths and fittings independently; totals for the same
        ' article come from repeated AddFittingData calls on the shared dictionaries.
        For Each fhSoilElement As PipeSystemReplacer In p_InduSoilElements
            Dim ht As Hashtable
            Dim ht_Swages As Hashtable
            Dim fhSoil As WeltaVex.Objects.FloorHeating_Industrial_Soil
            ' The element's PipeSystem is converted to FloorHeating_Industrial_Soil here, so every
            ' element in the list is expected to carry that type.
            fhSoil = fhSoilElement.PipeSystem
            ht = ListOfResources_UtilityFunc.checkAndCreateHashtable(p_ht_Pipes_InFloorheating, fhSoil.Family.ToString(), fhSoil.Diameter)
            ' The element itself is the key, so one element can appear only once per group;
            ' Hashtable.Add rejects a duplicate key.
            ht.Add(fhSoilElement, fhSoil.PipeLength)
            ht_Swages = ListOfResources_UtilityFunc.checkAndCreateHashtable(p_ht_Pipes_InBaseLine, fhSoil.BasePipeFamily.ToString(), fhSoil.BasePipeDiameter.ToString)
            ' The base-line length is divided by 1000 before storing, e.g. 12500 becomes 12.5; the
            ' coupling count below uses the same division.
            ht_Swages.Add(fhSoilElement, fhSoil.SumBaseLineLength / 1000)

            ' Two elbows per element for the base line; a base diameter outside the four known
            ' sizes yields an empty article string.
            Piping_Diameter = GetElbowTypeIdByDiameter(fhSoil.BasePipeDiameter)
            ListOfResources_FittingsHelper.AddFittingData(p_fh_soil_fittings, p_fh_soil_fittings_data, Piping_Diameter, "Elbow", 2, New List(Of String)({SoilCalc.GetFamilyName(fhSoil.BasePipeFamily), "PPR elbow 90 DN" & fhSoil.BasePipeDiameter.ToString(), fhSoil.BasePipeDiameter.ToString(), "", "", "", ""}))

            ' Tee article string: a 20 heating pipe gives "TPEMGA20X1/2C", a 25 pipe
            ' "TPEMGA25X3/4C", and any other diameter leaves plain "TPEMGA".
            Piping_Diameter = "TPEMGA"
            If fhSoil.Diameter = "20" Then
                Piping_Diameter = Piping_Diameter & "20X1/2C"
            ElseIf fhSoil.Diameter = "25" Then
                Piping_Diameter = Piping_Diameter & "25X3/4C"
            End If
            ' Two tees per register, e.g. 4 registers give 8; the three size columns all carry the
            ' heating-pipe diameter.
            ListOfResources_FittingsHelper.AddFittingData(p_fh_soil_fittings, p_fh_soil_fittings_data, Piping_Diameter, "Tee", fhSoil.RegisterNumber * 2, New List(Of String)({SoilCalc.GetFamilyName(fhSoil.Family), "", fhSoil.Diameter, fhSoil.Diameter, fhSoil.Diameter, "", ""}))
            ' The same per-register count is used for each part of the base-line tee assembly.
            FillTeeFittingsInBaseLine(p_fh_soil_fittings, p_fh_soil_fittings_data, fhSoil.BasePipeDiameter, fhSoil.Diameter, fhSoil.BasePipeFamily, fhSoil.RegisterNumber * 2)

            Piping_Diameter = GetCouplingTypeIdByDiameter(fhSoil.BasePipeDiameter)
            ' Couplings are added only for base diameters 110 and 125, because the lookup returns
            ' an empty string for 160, 200 and any other size.
            If Piping_Diameter <> "" Then
                ' One coupling per full 6 units of scaled base-line length, rounded down: 20000
                ' gives 20 / 6 = 3.33, so 3. Anything under 6000 gives 0, and that count is still
                ' passed on.
                Dim CouplingNumber As Integer = Math.Floor(fhSoil.SumBaseLineLength / 1000 / 6)
                ListOfResources_FittingsHelper.AddFittingData(p_fh_soil_fittings, p_fh_soil_fittings_data, Piping_Diameter, "Coupling", CouplingNumber, New List(Of String)({SoilCalc.GetFamilyName(fhSoil.BasePipeFamily), "PPR coupler DN" & fhSoil.BasePipeDiameter.ToString(), fhSoil.BasePipeDiameter.ToString, "", "", "", ""}))
            End If

            Piping_Diameter = GetPlugTypeIdByDiameter(fhSoil.BasePipeDiameter)
            ' One end plug per element, whatever the base-line length.
            ListOfResources_FittingsHelper.AddFittingData(p_fh_soil_fittings, p_fh_soil_fittings_data, Piping_Diameter, "Plug", 1, New List(Of String)({SoilCalc.GetFamilyName(fhSoil.BasePipeFamily), "PPR end cap DN" & fhSoil.BasePipeDiameter.ToString(), fhSoil.BasePipeDiameter.ToString, "", "", "", ""}))
        Next
    End Sub

    ''' <summary>
    ''' Public so that other lists can reuse it. The caller's name is printed as a bold heading, and
    ''' the rows are built by makePipeList using the two flags given.
    ''' </summary>
    Public Shared Sub AddIndustrialFloorheatingPipes(
        ByRef p_qt As QueryTable,
        ByVal p_system As PipeSys,
        ByVal p_bCollectPipeInCoil As Boolean,
        ByVal p_FloorHeatingpipes_Industrial As Hashtable,
        p_strPipeName As String,
        ByVal p_bIsFloorHeatingPipe As Boolean,
        ByVal p_bIsIndustrialFloorHeatingPipe As Boolean
        )

        ' An empty group writes neither the blank row nor the heading.
        If p_FloorHeatingpipes_Industrial.Count > 0 Then
            p_qt.BlankRow()
            p_qt.AddBoldRow(Convert.ToString(p_strPipeName, CultureInfo.CurrentUICulture))
            ListOfResources_MakePipeList.makePipeList(p_qt, p_system, p_bCollectPipeInCoil, p_FloorHeatingpipes_Industrial, p_bIsFloorHeatingPipe, False, p_bIsIndustrialFloorHeatingPipe)
        End If
    End Sub

    ''' <summary>
    ''' Lists the base-line pipes under a "Base line" heading with fixed flags (floor heating False,
    ''' second flag False, industrial True), and only when the group has entries.
    ''' </summary>
    Private Shared Sub AddFloorheatingSoilBaseLinePipes(
       ByRef p_qt As QueryTable,
       ByVal p_system As PipeSys,
       ByVal p_bCollectPipeInCoil As Boolean,
       ByVal p_FloorHeatingpipes_Industrial_Soil_BaseLinePipes As Hashtable
       )

        If p_FloorHeatingpipes_Industrial_Soil_BaseLinePipes.Count > 0 Then
            p_qt.BlankRow()
            p_qt.AddBoldRow(Convert.ToString("Base line", CultureInfo.CurrentUICulture))
            ListOfResources_MakePipeList.makePipeList(p_qt, p_system, p_bCollectPipeInCoil, p_FloorHeatingpipes_Industrial_Soil_BaseLinePipes, False, False, True)
        End If
    End Sub

    ''' <summary>
    ''' Article string for the base-line elbow; only the four listed base diameters have one.
    ''' </summary>
    Private Shared Function GetElbowTypeIdByDiameter(ByVal p_BasePipeDiameter As Integer) As String
        Select Case p_BasePipeDiameter
            Case 110
                Return "3297444203"
            Case 125
                Return "3295414203"
            Case 160
                Return "3295414204"
            Case 200
                Return "3295414205"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Only 110 and 125 map to a coupling article, and the caller skips couplings when this returns
    ''' an empty string.
    ''' </summary>
    Private Shared Function GetCouplingTypeIdByDiameter(ByVal p_BasePipeDiameter As Integer) As String
        Select Case p_BasePipeDiameter
            Case 110
                Return "3297444402"
            Case 125
                Return "3295414414"
            Case 160
                Return ""
            Case 200
                Return ""
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Article string for the base-line end plug; each of the four base diameters has its own, and
    ''' any other size gives an empty string.
    ''' </summary>
    Private Shared Function GetPlugTypeIdByDiameter(ByVal p_BasePipeDiameter As Integer) As String
        Select Case p_BasePipeDiameter
            Case 110
                Return "3297444601"
            Case 125
                Return "3295414601"
            Case 160
                Return "3295414602"
            Case 200
                Return "3295414419"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Maps the four base diameters to base-pipe article strings; any other diameter gives an empty
    ''' string.
    ''' </summary>
    Private Shared Function GetBasePipeTypeIdByDiameter(ByVal p_BasePipeDiameter As Integer) As String


        Select Case p_BasePipeDiameter
            Case 110
                Return "3296454011"
            Case 125
                Return "3296454014"
            Case 160
                Return "3295404001"
            Case 200
                Return "3295404002"
            Case Else
                Return ""
        End Select
    End Function


    ''' <summary>
    ''' Adds the five parts that join the heating pipe to the base line, each counted p_TeeNumber
    ''' times under the "Tee" category. The parts are the saddle, the first short piece, the
    ''' reduction, the second short piece and the mechanical couple.
    ''' </summary>
    Private Shared Sub FillTeeFittingsInBaseLine(
                                          ByRef p_fh_soil_fittings As Dictionary(Of String, Dictionary(Of String, Integer)),
                                          ByRef p_fh_soil_fittings_data As Dictionary(Of String, List(Of String)),
                                          p_BasePipeDiameter As Integer,
                                          p_FloorHeatingPipeDiameter As Integer,
                                          p_Family As Integer,
                                          p_TeeNumber As Integer)
        ' TypeDN_list keeps the article string and name of each part in assembly order.
        ' SeparatorDictionary maps each part name to the sizes that go into its size columns.
        Dim TypeDN_list As List(Of KeyValuePair(Of String, String)) = New List(Of KeyValuePair(Of String, String))
        Dim SeparatorDictionary As Dictionary(Of String, List(Of Integer)) = New Dictionary(Of String, List(Of Integer))
        Dim SaddleTypeId, FirstShortPiece, Reduction, SecondShortPiece, MechanicalCouple As String
        Dim Saddle, FirstShortPieceKVP, ReductionKVP, SecondShortPieceKVP, MechanicalCoupleKVP As KeyValuePair(Of String, List(Of Integer))

        'Saddle
        SaddleTypeId = GetSaddleTypeIdByDiameter(p_BasePipeDiameter, p_FloorHeatingPipeDiameter)
        Saddle = GetSaddleNameByDiameter(p_BasePipeDiameter, p_FloorHeatingPipeDiameter)
        TypeDN_list.Add(New KeyValuePair(Of String, String)(SaddleTypeId, Saddle.Key))
        ' Assigning through Item overwrites rather than throws, so a name repeated across parts
        ' would just keep its last size list.
        SeparatorDictionary.Item(Saddle.Key) = Saddle.Value

        'First Short Piece
        FirstShortPiece = GetFirstShortPieceTypeIdByDiameter(p_FloorHeatingPipeDiameter)
        FirstShortPieceKVP = GetFirstShortPieceNameByDiameter(p_FloorHeatingPipeDiameter)
        TypeDN_list.Add(New KeyValuePair(Of String, String)(FirstShortPiece, FirstShortPieceKVP.Key))
        SeparatorDictionary.Item(FirstShortPieceKVP.Key) = FirstShortPieceKVP.Value

        'Reduction
        Reduction = GetReductionTypeIdByDiameter(p_FloorHeatingPipeDiameter)
        ReductionKVP = GetReductionNameByDiameter(p_FloorHeatingPipeDiameter)
        TypeDN_list.Add(New KeyValuePair(Of String, String)(Reduction, ReductionKVP.Key))
        SeparatorDictionary.Item(ReductionKVP.Key) = ReductionKVP.Value

        'Short Piece
        SecondShortPiece = GetSecondShortPieceTypeIdByDiameter(p_FloorHeatingPipeDiameter)
        SecondShortPieceKVP = GetSecondShortPieceNameByDiameter(p_FloorHeatingPipeDiameter)
        TypeDN_list.Add(New KeyValuePair(Of String, String)(SecondShortPiece, SecondShortPieceKVP.Key))
        SeparatorDictionary.Item(SecondShortPieceKVP.Key) = SecondShortPieceKVP.Value

        'MechanicalCouple
        MechanicalCouple = GetMechanicalCoupleTypeIdByDiameter(p_FloorHeatingPipeDiameter)
        MechanicalCoupleKVP = GetMechanicalCoupleNameByDiameter(p_FloorHeatingPipeDiameter)
        TypeDN_list.Add(New KeyValuePair(Of String, String)(MechanicalCouple, MechanicalCoupleKVP.Key))
        SeparatorDictionary.Item(MechanicalCoupleKVP.Key) = MechanicalCoupleKVP.Value

        For Each si As KeyValuePair(Of String, String) In TypeDN_list
            ' Three size slots are always sent; parts with fewer sizes leave the rest empty. For
            ' heating pipe 20, the reduction sizes {25, 20} become "25", "20", "".
            Dim TransormatedSeparatorList As New List(Of String)({"", "", ""})
            ' The size list is found again by the part name held in the pair's Value.
            Dim SeparatorList As List(Of Integer) = SeparatorDictionary.Item(si.Value)
            If SeparatorList IsNot Nothing Then
                For idx As Integer = 0 To SeparatorList.Count - 1 Step 1
                    TransormatedSeparatorList(idx) = SeparatorList(idx).ToString
                Next

            End If

            ' Each part row carries the base-pipe family name, the part name and up to three
            ' sizes, followed by two empty columns.
            ListOfResources_FittingsHelper.AddFittingData(p_fh_soil_fittings, p_fh_soil_fittings_data, si.Key, "Tee", p_TeeNumber, New List(Of String)({SoilCalc.GetFamilyName(p_Family), si.Value, TransormatedSeparatorList(0), TransormatedSeparatorList(1), TransormatedSeparatorList(2), "", ""}))
        Next
    End Sub

    ''' <summary>
    ''' The article number depends only on the base-diameter group, 110/125 or 160/200.
    ''' GetSaddleNameByDiameter gives 110 and 125 the same name for each heating pipe size, and both
    ''' share one number here.
    ''' </summary>
    Private Shared Function GetSaddleTypeIdByDiameter(ByVal p_BasePipeDiameter As Integer, p_FloorHeatingPipeDiameter As Integer) As String
        Select Case p_BasePipeDiameter
            Case 110, 125
                Select Case p_FloorHeatingPipeDiameter
                    Case 20
                        Return "3295414312"
                    Case 25
                        Return "3295414324"
                End Select
            Case 160, 200
                Select Case p_FloorHeatingPipeDiameter
                    Case 20
                        Return "3295414328"
                    Case 25
                        Return "3295414313"
                End Select

        End Select
        Return ""
    End Function

    ''' <summary>
    ''' 110 and 125 get identical saddles, and so do 160 and 200. For example, base 125 with heating
    ''' pipe 20 gives "Saddle 63/125 x 25" with sizes 63, 125, 25. The last size is one step above
    ''' the heating pipe, matching the first short piece.
    ''' </summary>
    Private Shared Function GetSaddleNameByDiameter(ByVal p_BasePipeDiameter As Integer, p_FloorHeatingPipeDiameter As Integer) As KeyValuePair(Of String, List(Of Integer))
        Dim saddleName As String = Nothing
        Dim l_separatorList As List(Of Integer) = Nothing
        Select Case p_BasePipeDiameter
            Case 110
                Select Case p_FloorHeatingPipeDiameter
                    Case 20
                        saddleName = "Saddle 63/125 x 25"
                        l_separatorList = New List(Of Integer)({63, 125, 25})
                    Case 25
                        saddleName = "Saddle 63/125 x 32"
                        l_separatorList = New List(Of Integer)({63, 125, 32})
                End Select
            Case 125
                Select Case p_FloorHeatingPipeDiameter
                    Case 20
                        saddleName = "Saddle 63/125 x 25"
                        l_separatorList = New List(Of Integer)({63, 125, 25})
                    Case 25
                        saddleName = "Saddle 63/125 x 32"
                        l_separatorList = New List(Of Integer)({63, 125, 32})
                End Select
            Case 160, 200
                Select Case p_FloorHeatingPipeDiameter
                    Case 20
                        saddleName = "Saddle 160/250 x 25"
                        l_separatorList = New List(Of Integer)({160, 250, 25})
                    Case 25
                        saddleName = "Saddle 160/250 x 32"
                        l_separatorList = New List(Of Integer)({160, 250, 32})
                End Select
        End Select
        Return New KeyValuePair(Of String, List(Of Integer))(saddleName, l_separatorList)
    End Function

    ''' <summary>
    ''' Article string for the short piece fitted first into the saddle; only heating diameters 20
    ''' and 25 have one.
    ''' </summary>
    Private Shared Function GetFirstShortPieceTypeIdByDiameter(p_FloorHeatingPipeDiameter As Integer) As String
        Select Case p_FloorHeatingPipeDiameter
            Case 20
                Return "3296451002"
            Case 25
                Return "3296451006"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' The first short piece is one size above the heating pipe (20 gives DN25, 25 gives DN32), the
    ''' same size as the saddle outlet.
    ''' </summary>
    Private Shared Function GetFirstShortPieceNameByDiameter(p_FloorHeatingPipeDiameter As Integer) As KeyValuePair(Of String, List(Of Integer))
        Dim name As String = Nothing
        Dim l_separatorList As List(Of Integer) = Nothing
        Select Case p_FloorHeatingPipeDiameter
            Case 20
                name = "Short piece of DN25 pipe"
                l_separatorList = New List(Of Integer)({25})
            Case 25
                name = "Short piece of DN32 pipe"
                l_separatorList = New List(Of Integer)({32})
        End Select
        Return New KeyValuePair(Of String, List(Of Integer))(name, l_separatorList)
    End Function

    ''' <summary>
    ''' For heating pipe 25 this returns the same article string that the first short piece uses for
    ''' 20, and both are named as DN25 pieces.
    ''' </summary>
    Private Shared Function GetSecondShortPieceTypeIdByDiameter(p_FloorHeatingPipeDiameter As Integer) As String
        Select Case p_FloorHeatingPipeDiameter
            Case 20
                Return "3296450002"
            Case 25
                Return "3296451002"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' The second short piece matches the heating-pipe size itself, 20 giving DN20 and 25 giving
    ''' DN25.
    ''' </summary>
    Private Shared Function GetSecondShortPieceNameByDiameter(p_FloorHeatingPipeDiameter As Integer) As KeyValuePair(Of String, List(Of Integer))
        Dim name As String = Nothing
        Dim l_separatorList As List(Of Integer) = Nothing
        Select Case p_FloorHeatingPipeDiameter
            Case 20
                name = "Short piece of DN20 pipe"
                l_separatorList = New List(Of Integer)({20})
            Case 25
                name = "Short piece of DN25 pipe"
                l_separatorList = New List(Of Integer)({25})
        End Select
        Return New KeyValuePair(Of String, List(Of Integer))(name, l_separatorList)
    End Function

    ''' <summary>
    ''' Article string for the reduction between the first short piece and the heating-pipe size.
    ''' </summary>
    Private Shared Function GetReductionTypeIdByDiameter(p_FloorHeatingPipeDiameter As Integer) As String
        Select Case p_FloorHeatingPipeDiameter
            Case 20
                Return "3297441407"
            Case 25
                Return "3297441422"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' The reduction goes from the first short piece size down to the heating pipe, e.g. 25 gives
    ''' "Reduction 32/25" with sizes 32 and 25.
    ''' </summary>
    Private Shared Function GetReductionNameByDiameter(p_FloorHeatingPipeDiameter As Integer) As KeyValuePair(Of String, List(Of Integer))
        Dim name As String = Nothing
        Dim l_separatorList As List(Of Integer) = Nothing
        Select Case p_FloorHeatingPipeDiameter
            Case 20
                name = "Reduction 25/20"
                l_separatorList = New List(Of Integer)({25, 20})
            Case 25
                name = "Reduction 32/25"
                l_separatorList = New List(Of Integer)({32, 25})
        End Select
        Return New KeyValuePair(Of String, List(Of Integer))(name, l_separatorList)

    End Function

    ''' <summary>
    ''' Article string for the mechanical couple at the heating-pipe size; only 20 and 25 are
    ''' mapped.
    ''' </summary>
    Private Shared Function GetMechanicalCoupleTypeIdByDiameter(p_FloorHeatingPipeDiameter As Integer) As String
        Select Case p_FloorHeatingPipeDiameter
            Case 20
                Return "3295272037"
            Case 25
                Return "3295272038"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' The couple name and its single size follow the heating-pipe diameter directly.
    ''' </summary>
    Private Shared Function GetMechanicalCoupleNameByDiameter(p_FloorHeatingPipeDiameter As Integer) As KeyValuePair(Of String, List(Of Integer))
        Dim name As String = Nothing
        Dim l_separatorList As List(Of Integer) = Nothing
        Select Case p_FloorHeatingPipeDiameter
            Case 20
                name = "Mechanical couples (compression fitting) DN20"
                l_separatorList = New List(Of Integer)({20})
            Case 25
                name = "Mechanical couples (compression fitting) DN25"
                l_separatorList = New List(Of Integer)({25})
        End Select
        Return New KeyValuePair(Of String, List(Of Integer))(name, l_separatorList)

    End Function

End Class
