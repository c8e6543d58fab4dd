' Computes heating power and surface temperature for an industrial dry floor heating field. The
' computation uses linear fits chosen by flooring type, pipe diameter (16, 20 or 25) and pipe
' distance (100, 150 or 200). UpdateHeatingPower is the instance entry point: it sets the pipe
' length, looks up the Room and, if one is found, stores area-scaled power and power per area in
' the inherited fields. Both shared pipelines follow the same order: CheckInputParameters, then
' Calculate_OverTemperature, then Transform_OverTemperature, then one per-flooring fit function.
' Any combination the fits do not cover gives 0. ThermalFact and FixingMode are fixed at 0 and are
' hidden and not stored.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports WeltaVex.Database.Table.Index
Imports WeltaVex.Drawing
Imports WeltaVex.Log
Namespace Objects
    Public Class FloorHeating_Industrial_Dry
        Inherits FloorHeating
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(h As Handle)
            MyBase.New(h)
        End Sub

        Public Overrides Sub SetValue(name As String, value As Object)
            MyBase.SetValue(name, value)
        End Sub

        Protected Overrides Sub Init(ds As IndexDataSet)
            MyBase.Init(ds)
        End Sub

        ''' <summary>
        ''' Exposes PipeDistance as the editable distance in mm. The calculations accept only 100,
        ''' 150 or 200 after CInt rounding.
        ''' </summary>
        <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Physical", Name:="Pipe distance: [mm]", Description:="Distance", Domain:="PipeDistance")>
        Public Overrides ReadOnly Property Distance() As Double
            Get
                Return PipeDistance
            End Get
        End Property


        ''' <summary>
        ''' Always 0. Visible:=False and Store:=False keep it out of the property grid and out of
        ''' storage.
        ''' </summary>
        <WrapperProperty("", "", "", True, "", True, 4, "", "", Visible:=False, Store:=False)>
        Public Overrides ReadOnly Property ThermalFact() As Double
            Get
                Return 0
            End Get
        End Property
        ''' <summary>
        ''' Always 0, and hidden and not stored, like ThermalFact.
        ''' </summary>
        <WrapperProperty("", "", "", True, "", True, 4, "", "", Visible:=False, Store:=False)>
        Public Overrides ReadOnly Property FixingMode() As Integer
            Get
                Return 0
            End Get
        End Property


        Public Overrides Sub UpdateHeatingPower()
            ' The pipe length is updated even when no Room is found below. It is passed
            ' PanelTypeEnum.NotSet.
            m_PipeLength = FloorHeating.CalculatePipeLength(Area, PipeDistance, DryField.PanelTypeEnum.NotSet)
            Dim oRoom = TryCast(WrapperCache.Instance.Retrieve(DrawingManager.Instance.Document, Room, False), Room)
            ' If the Room lookup fails, m_HeatingPower and m_HeatingPowerPerArea keep whatever
            ' values they held before.
            If oRoom IsNot Nothing Then
                m_HeatingPower = 0

                ' Any integer FlooringType other than 1, 2 or 3 ends with a heating power of 0.
                ' Value 0 is rejected by CheckInputParameters; other undefined values match no
                ' Case.
                Dim flooringType As eFloorHeatingFlooringType_Dry = CType(Me.FlooringType(), eFloorHeatingFlooringType_Dry)

                ' The diameter number must come out as 16, 20 or 25, or the result is 0. The room
                ' temperature is the reference for the log-mean over-temperature.
                m_HeatingPower = Calculate_HeatingPower_Industrial_Dry(Area, PipeDistance, flooringType, DrawingManager.GetDiameterNum(Diameter), SupplyTemp, ReturnTemp, oRoom.Temperature)
                ' Zero area gives 0 instead of a division error. For example, 1936 W on 20 m²
                ' gives 96.8.
                m_HeatingPowerPerArea = If(Area <> 0, Math.Round(Me.HeatingPower / Area, 2), 0.0)
            End If

        End Sub



        '#Region "Enum Types"

        Enum eFloorHeatingFlooringType_Dry
            ''' <summary>
            ''' Invalid is the only value CheckInputParameters rejects by name.
            ''' </summary>
            Invalid = 0
            PVC = 1
            WoodSolid = 2
            WoodCellular = 3
        End Enum
        '#Region "Base Functions to Calculate Temperatures"


        ' </summary>
        ' <param name="p_Supplytemp">Supply temperature of floor heating system</param>
        ' <param name="p_Returntemp">Return temperature of floor heating system</param>
        ' <param name="p_Roomtemp">Ambient temperature of room</param>
        ' <returns>Returns Overtemperauture</returns>
        ' <remarks></remarks>
        Private Shared Function Calculate_OverTemperature(ByVal p_Supplytemp As Double, ByVal p_Returntemp As Double, ByVal p_Roomtemp As Double) As Double
            Dim temp As Double = 0
            ' Log-mean over-temperature (Ts-Tr)/ln((Ts-Ti)/(Tr-Ti)). For example, 45/35 in a 20
            ' degree room gives 10/ln(25/15) = 10/0.5108 = 19.58. Equal supply and return gives
            ' 0/0, which is NaN. A return temperature at or below room temperature gives NaN or an
            ' infinity. There is no guard, so such values flow on into the results.
            temp = (p_Supplytemp - p_Returntemp) / Math.Log((p_Supplytemp - p_Roomtemp) / (p_Returntemp - p_Roomtemp))
            Return temp
        End Function
        Private Shared Function Transform_OverTemperature(ByVal p_dOverTemperature As Double) As Double
            ' Maps the over-temperature linearly so that 11.5 becomes 1 and each further 5 K adds
            ' 1. For example, 19.58 becomes 0.2 * 8.08 + 1 = 2.616, which is the x value every fit
            ' function expects.
            Dim dp_dOverTemp As Double = 0.2 * (p_dOverTemperature - 11.5)
            Return dp_dOverTemp + 1
        End Function

        '#End Region
        '#Region "Calculation of Heating and Surface Temperature"

        Private Shared Function CheckInputParameters(ByVal p_dPipedist As Double, ByVal p_eFlooringType As eFloorHeatingFlooringType_Dry, ByVal p_Diameter As Double) As Boolean
            ' Only Invalid is tested here. Undefined enum values above 3 pass and later produce 0.
            If p_eFlooringType = eFloorHeatingFlooringType_Dry.Invalid Then
                Return False
            End If
            ' CInt rounds half to even, so 15.5 and 16.5 both pass as 16, while 16.6 is rounded to
            ' 17 and rejected.
            If CInt(p_Diameter) <> 16 And CInt(p_Diameter) <> 20 And CInt(p_Diameter) <> 25 Then
                Return False
            End If
            ' Same rounding rule for the distance. For example, 149.7 is accepted as 150.
            If CInt(p_dPipedist) <> 100 And CInt(p_dPipedist) <> 150 And CInt(p_dPipedist) <> 200 Then
                Return False
            End If
            Return True
        End Function
        ''' <param name="p_dArea">Surface area of building object. Unit: m²</param>
        ''' <param name="p_dPipedist">Pipe distance in mm</param>
        ''' <param name="p_eFlooringType">Flooring type of floor heating system. Must not be Invalid</param>
        ''' <param name="p_Diameter">Pipe diameter in mm. Valid diameters are: 16, 20, 25</param>
        ''' <param name="p_Supplytemp">Supply temperature of floor heating system</param>
        ''' <param name="p_Returntemp">Return temperature of floor heating system</param>
        ''' <param name="p_Roomtemp">Ambient temperature of room</param>
        Public Shared Function Calculate_HeatingPower_Industrial_Dry(ByVal p_dArea As Double, ByVal p_dPipedist As Double, ByVal p_eFlooringType As eFloorHeatingFlooringType_Dry, ByVal p_Diameter As Double, ByVal p_Supplytemp As Double, ByVal p_Returntemp As Double, ByVal p_Roomtemp As Double) As Double
            Dim dp_dHeatingPower As Double = 0
            Dim p_dOverTemperature As Double = 0
            ' Zero or negative area returns 0 before any input check or temperature math.
            If p_dArea <= 0 Then
                Return dp_dHeatingPower
            End If
            'Check input parameteres
            If Not CheckInputParameters(p_dPipedist, p_eFlooringType, p_Diameter) Then
                Return dp_dHeatingPower
            End If
            'Calculate OverTemperature
            p_dOverTemperature = Calculate_OverTemperature(p_Supplytemp, p_Returntemp, p_Roomtemp)
            'Transform OverTemperature into table readable value
            p_dOverTemperature = Transform_OverTemperature(p_dOverTemperature)
            ' There is no Case Else, so an undefined flooring value that passed the check leaves
            ' the power at 0.
            Select Case p_eFlooringType
                Case eFloorHeatingFlooringType_Dry.PVC
                    dp_dHeatingPower = Calculate_HeatingPower_Industrial_Dry_PVC(p_dOverTemperature, p_Diameter, p_dPipedist)

                Case eFloorHeatingFlooringType_Dry.WoodSolid
                    dp_dHeatingPower = Calculate_HeatingPower_Industrial_Dry_WoodSolid(p_dOverTemperature, p_Diameter, p_dPipedist)

                Case eFloorHeatingFlooringType_Dry.WoodCellular
                    dp_dHeatingPower = Calculate_HeatingPower_Industrial_Dry_WoodCellular(p_dOverTemperature, p_Diameter, p_dPipedist)
            End Select

            ' The fits give power per square metre, which is scaled by area and rounded to a whole
            ' number (half to even). For example, PVC with 16 mm pipe at 100 mm and x = 2.616
            ' gives 26.957 * 2.616 + 26.301 = 96.82 per m². Over 20 m² that is 1936.4, which
            ' rounds to 1936.
            dp_dHeatingPower = Math.Round(dp_dHeatingPower * p_dArea)
            Return dp_dHeatingPower
        End Function

        ''' <summary>
        ''' Heatingpower with overtemperature
        ''' </summary>
        ''' <param name="dOverTemperature">Transformed overtemperature according to sub TransformOverTemepratur()</param>
        ''' <param name="p_Diameter">Valid diameters are: 16, 20, 25</param>
        ''' <param name="p_dPipedist">Pipe distance in mm</param>
        ''' <remarks>Heatingpower can be calculated as linearized function of overtemperature and Temperature result can be calculated as linearized function.</remarks>
        Public Shared Function Calculate_HeatingPower_Industrial_Dry_PVC(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double) As Double
            ' Public and unchecked, so a direct caller with an unsupported diameter or distance
            ' gets 0 rather than an error.
            Dim dp_dHeatingPower As Double = 0

            ' Selects on diameter first, then pipe distance, giving nine slope/offset pairs. At
            ' one diameter, a wider spacing gives a smaller slope and offset.
            Select Case CInt(p_Diameter)
                Case 16
                    Select Case CInt(p_dPipedist)
                        Case 100
                            dp_dHeatingPower = 26.957 * dOverTemperature + 26.301
                        Case 150
                            dp_dHeatingPower = 23.809 * dOverTemperature + 23.841
                        Case 200
                            dp_dHeatingPower = 20.612 * dOverTemperature + 20.673
                    End Select
                Case 20
                    Select Case CInt(p_dPipedist)
                        Case 100
                            dp_dHeatingPower = 27.724 * dOverTemperature + 27.833
                        Case 150
                            dp_dHeatingPower = 24.401 * dOverTemperature + 26.195
                        Case 200
                            dp_dHeatingPower = 22.121 * dOverTemperature + 23.084
                    End Select
                Case 25
                    Select Case CInt(p_dPipedist)
                        Case 100
                            dp_dHeatingPower = 29.187 * dOverTemperature + 28.373
                        Case 150
                            dp_dHeatingPower = 25.72 * dOverTemperature + 26.614
                        Case 200
                            dp_dHeatingPower = 23.022 * dOverTemperature + 23.876
                    End Select
            End Select

            Return dp_dHeatingPower
        End Function
        ''' <summary>
        ''' Same nine-case layout as the PVC version, with slopes around half as large. Unmatched
        ''' combinations return 0.
        ''' </summary>
        Public Shared Function Calculate_HeatingPower_Industrial_Dry_WoodSolid(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double) As Double
            Dim dp_dHeatingPower As Double = 0

            Select Case CInt(p_Diameter)
                Case 16
                    Select Case CInt(p_dPipedist)
                        Case 100
                            dp_dHeatingPower = 15.095 * dOverTemperature + 16.808
                        Case 150
                            dp_dHeatingPower = 14.103 * dOverTemperature + 16.035
                        Case 200
                            dp_dHeatingPower = 12.81 * dOverTemperature + 15.005
                    End Select
                Case 20
                    Select Case CInt(p_dPipedist)
                        Case 100
                            dp_dHeatingPower = 15.288 * dOverTemperature + 17.322
                        Case 150
                            dp_dHeatingPower = 14.444 * dOverTemperature + 16.409
                        Case 200
                            dp_dHeatingPower = 13.603 * dOverTemperature + 15.202
                    End Select
                Case 25
                    Select Case CInt(p_dPipedist)
                        Case 100
                            dp_dHeatingPower = 15.641 * dOverTemperature + 17.711
                        Case 150
                            dp_dHeatingPower = 14.878 * dOverTemperature + 16.89
                        Case 200
                            dp_dHeatingPower = 13.873 * dOverTemperature + 15.494
                    End Select
            End Select


            Return dp_dHeatingPower
        End Function
        ''' <summary>
        ''' Same layout again with the smallest coefficients of the three coverings. Unmatched
        ''' combinations return 0.
        ''' </summary>
        Public Shared Function Calculate_HeatingPower_Industrial_Dry_WoodCellular(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double) As Double
            Dim dp_dHeatingPower As Double = 0

            Select Case CInt(p_Diameter)
                Case 16
                    Select Case CInt(p_dPipedist)
                        Case 100
                            dp_dHeatingPower = 6.981 * dOverTemperature + 9.6516
                        Case 150
                            dp_dHeatingPower = 7.341 * dOverTemperature + 7.7287
                        Case 200
                            dp_dHeatingPower = 6.2761 * dOverTemperature + 6.5025
                    End Select
                Case 20
                    Select Case CInt(p_dPipedist)
                        Case 100
                            dp_dHeatingPower = 7.9203 * dOverTemperature + 8.4529
                        Case 150
                            dp_dHeatingPower = 7.8381 * dOverTemperature + 8.3973
                        Case 200
                            dp_dHeatingPower = 6.4755 * dOverTemperature + 6.7339
                    End Select
                Case 25
                    Select Case CInt(p_dPipedist)
                        Case 100
                            dp_dHeatingPower = 8.0767 * dOverTemperature + 8.6894
                        Case 150
                            dp_dHeatingPower = 8.0497 * dOverTemperature + 8.5965
                        Case 200
                            dp_dHeatingPower = 6.6244 * dOverTemperature + 6.9527
                    End Select
            End Select


            Return dp_dHeatingPower
        End Function

        ''' <summary>
        ''' Runs the same check and over-temperature steps as the heating power pipeline but takes
        ''' no area, so there is no area guard. Invalid input returns 0, which is not a plausible
        ''' temperature, so callers can tell it apart from a result.
        ''' </summary>
        Public Shared Function CalcSurfaceTemperature(ByVal p_dPipedist As Double, ByVal p_eFlooringType As eFloorHeatingFlooringType_Dry, ByVal p_Diameter As Double, ByVal p_Supplytemp As Double, ByVal p_Returntemp As Double, ByVal p_Roomtemp As Double) As Double

            Dim dp_dTemp As Double = 0
            Dim p_dOverTemperature As Double
            'Check input parameteres
            If Not CheckInputParameters(p_dPipedist, p_eFlooringType, p_Diameter) Then
                Return dp_dTemp
            End If
            'Calculate OverTemperature
            p_dOverTemperature = Calculate_OverTemperature(p_Supplytemp, p_Returntemp, p_Roomtemp)
            'Transform OverTemperature into table readable value
            p_dOverTemperature = Transform_OverTemperature(p_dOverTemperature)

            ' There is no Case Else. An undefined flooring value leaves 0, as it does for heating
            ' power.
            Select Case p_eFlooringType
                Case eFloorHeatingFlooringType_Dry.PVC
                    dp_dTemp = Calculate_SurfaceTemperature_Industrial_Dry_PVC(p_dOverTemperature, p_Diameter, p_dPipedist)
                Case eFloorHeatingFlooringType_Dry.WoodSolid
                    dp_dTemp = Calculate_SurfaceTemperature_Industrial_Dry_WoodSolid(p_dOverTemperature, p_Diameter, p_dPipedist)
                Case eFloorHeatingFlooringType_Dry.WoodCellular
                    dp_dTemp = Calculate_SurfaceTemperature_Industrial_Dry_WoodCellular(p_dOverTemperature, p_Diameter, p_dPipedist)
            End Select
            ' Rounded to two decimals. For example, PVC with 16 mm pipe at 100 mm and x = 2.616
            ' gives 3.05 * 2.616 + 20.467 = 28.446, which becomes 28.45.
            dp_dTemp = Math.Round(dp_dTemp, 2)
            Return dp_dTemp
        End Function
        ''' <summary>
        ''' The fits are linear in the transformed over-temperature. The offsets near 19 to 21 are
        ''' the values reached at x = 0.
        ''' </summary>
        Public Shared Function Calculate_SurfaceTemperature_Industrial_Dry_PVC(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double) As Double
            Dim dp_dTemp As Double = 0

            Select Case CInt(p_Diameter)
                Case 16
                    Select Case CInt(p_dPipedist)
                        Case 100
                            dp_dTemp = 3.05 * dOverTemperature + 20.467
                        Case 150
                            dp_dTemp = 2.7 * dOverTemperature + 19.967
                        Case 200
                            dp_dTemp = 2.3 * dOverTemperature + 19.333
                    End Select
                Case 20
                    Select Case CInt(p_dPipedist)
                        Case 100
                            dp_dTemp = 3.15 * dOverTemperature + 20.667
                        Case 150
                            dp_dTemp = 2.7 * dOverTemperature + 20.1
                        Case 200
                            dp_dTemp = 2.4 * dOverTemperature + 19.833
                    End Select
                Case 25
                    Select Case CInt(p_dPipedist)
                        Case 100
                            dp_dTemp = 3.25 * dOverTemperature + 20.767
                        Case 150
                            dp_dTemp = 2.85 * dOverTemperature + 20.267
                        Case 200
                            dp_dTemp = 2.5 * dOverTemperature + 19.993
                    End Select
            End Select

            Return dp_dTemp
        End Function
        ''' <summary>
        ''' Same diameter-then-distance selection with smaller slopes than PVC. Unmatched
        ''' combinations return 0.
        ''' </summary>
        Public Shared Function Calculate_SurfaceTemperature_Industrial_Dry_WoodSolid(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double) As Double
            Dim dp_dTemp As Double = 0

            Select Case CInt(p_Diameter)
                Case 16
                    Select Case CInt(p_dPipedist)
                        Case 100
                            dp_dTemp = 1.9 * dOverTemperature + 19.067
                        Case 150
                            dp_dTemp = 1.8 * dOverTemperature + 18.7
                        Case 200
                            dp_dTemp = 1.65 * dOverTemperature + 18.467
                    End Select
                Case 20
                    Select Case CInt(p_dPipedist)
                        Case 100
                            dp_dTemp = 2 * dOverTemperature + 19
                        Case 150
                            dp_dTemp = 1.8 * dOverTemperature + 18.833
                        Case 200
                            dp_dTemp = 1.65 * dOverTemperature + 18.733
                    End Select
                Case 25
                    Select Case CInt(p_dPipedist)
                        Case 100
                            dp_dTemp = 2 * dOverTemperature + 19.133
                        Case 150
                            dp_dTemp = 1.9 * dOverTemperature + 18.9
                        Case 200
                            dp_dTemp = 1.7 * dOverTemperature + 18.8
                    End Select
            End Select

            Return dp_dTemp
        End Function
        ''' <summary>
        ''' Has the flattest fits, with slopes near 1 per unit of x. Unmatched combinations return
        ''' 0.
        ''' </summary>
        Public Shared Function Calculate_SurfaceTemperature_Industrial_Dry_WoodCellular(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double) As Double
            Dim dp_dTemp As Double = 0

            Select Case CInt(p_Diameter)
                Case 16
                    Select Case CInt(p_dPipedist)
                        Case 100
                            dp_dTemp = 1 * dOverTemperature + 17.933
                        Case 150
                            dp_dTemp = 1.05 * dOverTemperature + 17.567
                        Case 200
                            dp_dTemp = 0.95 * dOverTemperature + 17.447
                    End Select
                Case 20
                    Select Case CInt(p_dPipedist)
                        Case 100
                            dp_dTemp = 1.15 * dOverTemperature + 17.767
                        Case 150
                            dp_dTemp = 1.15 * dOverTemperature + 17.633
                        Case 200
                            dp_dTemp = 0.97 * dOverTemperature + 17.517
                    End Select
                Case 25
                    Select Case CInt(p_dPipedist)
                        Case 100
                            dp_dTemp = 1.15 * dOverTemperature + 17.867
                        Case 150
                            dp_dTemp = 1.1 * dOverTemperature + 17.8
                        Case 200
                            dp_dTemp = 1.005 * dOverTemperature + 17.517
                    End Select
            End Select

            Return dp_dTemp
        End Function


        '#End Region


    End Class
End Namespace
