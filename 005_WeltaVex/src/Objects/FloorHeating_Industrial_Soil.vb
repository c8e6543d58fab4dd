' Models one industrial floor heating area laid in soil. Values arrive by name through SetValue,
' from InitByForm, from the block placement or from the base class. They are kept in private
' fields and exposed as read-only properties, and heating power, flow and pressure drop are
' derived from them. UpdateHeatingPower recomputes pipe length and heating power using linear fits
' chosen by soil type, wind speed, pipe diameter and pipe spacing. Flow follows from that heating
' power, and PressureDropCalculation adds register and base pipe drops into one stored
' PressureDrop, so it should run once the heating power is current. Shared helpers give surface
' temperature, power per area and project-level default temperatures.
Imports WeltaVex.Elements.DryField

Namespace Objects
    Public Class FloorHeating_Industrial_Soil
        Inherits FloorHeating

        ''' <summary>
        ''' Soil types accepted by the heating power fits. UpdateHeatingPower casts the numeric
        ''' FlooringType into this enum, so the stored numbers must match these values. Zero
        ''' (Invalid) and anything below it is rejected by CheckInputParameters, which makes the
        ''' heating power 0.
        ''' </summary>
        Enum eFloorHeatingFlooringType_Soil
            Invalid = 0
            Sand = 1
            Mixed = 2
            GermanStandard = 3
        End Enum

#Region "Member"

        ''' <summary>
        ''' Kept as Integer, so fractional wind speeds are cut to whole numbers on the way in. Only
        ''' 3 and 15 later select a fit; any other value gives zero power.
        ''' </summary>
        Private m_WindSpeed As Integer = 0
        Private m_BasePipeDiameter As Integer = 0
        ''' <summary>
        ''' Set from the form's BasePipeMaxDistFromActArea. It is exposed as a property but is not
        ''' used in any calculation in this class.
        ''' </summary>
        Private m_BasePipeMaxDistFromActArea As Double = 0.0
        ''' <summary>
        ''' Length of the base line, the input to both RegisterNumber and SumBaseLineLength. No code
        ''' in this class assigns it other than SetValue("BaseLineLength").
        ''' </summary>
        Private m_BaseLineLength As Double = 0.0
        ''' <summary>
        ''' No SetValue key writes the base pipe family or table name, so every instance uses family
        ''' 2 from the "WaterPipe" table when PressureDropCalculation looks up the base pipe inner
        ''' diameter.
        ''' </summary>
        Private m_BasePipeFamiy As Integer = 2
        Private m_BasePipeTypeTableName As String = "WaterPipe"

        ''' <summary>
        ''' Outdoor design temperature. It is the reference that Calculate_OverTemperature measures
        ''' the supply and return temperatures against, and it is written under the key
        ''' "WinterTemp".
        ''' </summary>
        Private m_WinterTemperature As Double = 0.0

#End Region

#Region "Constructors"

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(h As Autodesk.AutoCAD.DatabaseServices.Handle)
            MyBase.New(h)
        End Sub

        ''' <summary>
        ''' Adds nothing to the base initialisation. It exists only as the override point for this
        ''' type.
        ''' </summary>
        Protected Overrides Sub Init(ByVal ds As WeltaVex.Database.Table.Index.IndexDataSet)
            MyBase.Init(ds)
        End Sub

#End Region

        ''' <summary>
        ''' The base class sees every name first, so shared keys such as Area or PipeDistance are
        ''' stored there. The checks below then copy the matching soil-specific keys into local
        ''' fields. Matching is exact and case-sensitive: "windspeed" would reach only the base. A
        ''' value that cannot be converted to the field's type makes CType throw, and no field is
        ''' changed by the failing check.
        ''' </summary>
        Public Overrides Sub SetValue(name As String, value As Object)

            MyBase.SetValue(name, value)

            If name.Equals("WindSpeed") Then
                m_WindSpeed = CType(value, Integer)
            End If

            If name.Equals("BasePipeDiameter") Then
                m_BasePipeDiameter = CType(value, Integer)
            End If

            If name.Equals("BasePipeSpacing") Then
                Dim m_BasePipeSpacing As Integer = CType(value, Integer)
            End If

            If name.Equals("BasePipeMaxDistFromActArea") Then
                m_BasePipeMaxDistFromActArea = CType(value, Double)
            End If

            If name.Equals("BaseLineLength") Then
                m_BaseLineLength = CType(value, Double)
            End If

            If name.Equals("WinterTemp") Then
                m_WinterTemperature = CType(value, Double)
            End If

        End Sub

#Region "Properties"

        <WrapperProperty(Category:="Physical", Name:="Wind speed [m/s]", Description:="Wind speed", Domain:="WindSpeed")>
        Public ReadOnly Property WindSpeed As Integer
            Get
                Return m_WindSpeed
            End Get
        End Property

        <WrapperProperty(Category:="Commercial", Name:="Base pipe diameter [mm]", Description:="Base pipe diameter", Domain:="BasePipeDiameter")>
        Public ReadOnly Property BasePipeDiameter As Integer
            Get
                Return m_BasePipeDiameter
            End Get
        End Property


        <WrapperProperty(Category:="Commercial", Name:="Base pipe max. distance [m]", Description:="Base pipe max. distance", Domain:="BasePipeMaxDistFromActArea")>
        Public ReadOnly Property BasePipeMaxDistFromActArea As Double
            Get
                Return m_BasePipeMaxDistFromActArea
            End Get
        End Property

        <WrapperProperty(Visible:=False)>
        Public ReadOnly Property BaseLineLength As Double
            Get
                Return m_BaseLineLength
            End Get
        End Property

        ''' <summary>
        ''' Base line length scaled by a fixed 3.1. For example, a BaseLineLength of 10 gives 31.
        ''' This scaled length, not BaseLineLength itself, is what PressureDropCalculation uses for
        ''' the base pipe run.
        ''' </summary>
        <WrapperProperty(Visible:=False)>
        Public ReadOnly Property SumBaseLineLength As Double
            Get
                Return BaseLineLength * 3.1
            End Get
        End Property

        ''' <summary>
        ''' Number of registers: the base line length divided by twice the pipe distance, rounded by
        ''' CInt to the nearest whole number, with halves going to even. For example, 1200 / (200 *
        ''' 2) = 3. With a PipeDistance of 0 the quotient is not finite and CInt throws. Inside
        ''' PressureDropCalculation that exception is caught and shown.
        ''' </summary>
        <WrapperProperty(Visible:=False, Store:=False)>
        Public ReadOnly Property RegisterNumber As Integer
            Get
                Dim iRegisterNumber As Integer = 0

                iRegisterNumber = CInt(m_BaseLineLength / (Me.PipeDistance * 2))

                Return iRegisterNumber

            End Get

        End Property

        ''' <summary>
        ''' This soil type has no thermal factor, so the base value is replaced by a constant 0. The
        ''' same holds for PlacingMode and FixingMode below.
        ''' </summary>
        <WrapperProperty(Visible:=False, Store:=False)>
        Public Overrides ReadOnly Property ThermalFact As Double
            Get
                Return 0.0
            End Get
        End Property

        <WrapperProperty(Visible:=False, Store:=False)>
        Public Overrides ReadOnly Property PlacingMode As Integer
            Get
                Return 0
            End Get
        End Property

        <WrapperProperty(Visible:=False, Store:=False)>
        Public Overrides ReadOnly Property FixingMode As Integer
            Get
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Read-only view of the fixed base pipe family. PressureDropCalculation passes it with
        ''' BasePipeTypeTableName to GetInnerDiameter.
        ''' </summary>
        <WrapperProperty(Visible:=False, Store:=False)>
        Public ReadOnly Property BasePipeFamily As Integer
            Get
                Return m_BasePipeFamiy
            End Get
        End Property

        <WrapperProperty(Visible:=False, Store:=False)>
        Public ReadOnly Property BasePipeTypeTableName As String
            Get
                Return m_BasePipeTypeTableName
            End Get
        End Property

#End Region


        ''' <summary>
        ''' Reads the value that SetValue stores under the key "WinterTemp". UpdateHeatingPower
        ''' passes it on as the reference temperature for the over-temperature.
        ''' </summary>
        <WrapperProperty(Category:="Physical", Name:="Outdoor desing temperature [°C]", Description:="Outdoor desing temperature")>
        Public ReadOnly Property WinterTemp As Double
            Get
                Return m_WinterTemperature
            End Get
        End Property

#Region "Properties - hide"

        ''' <summary>
        ''' Hidden and not stored. Pressure, CirclePower and CircleFlow are forced to 0 for this
        ''' type, and NFactorW and NFactor are likewise always 0.
        ''' </summary>
        <WrapperProperty(Visible:=False, Store:=False)>
        Public Overrides ReadOnly Property Pressure As Double
            Get
                Return 0.0
            End Get
        End Property

        <WrapperProperty(Visible:=False, Store:=False)>
        Public ReadOnly Property NFactorW As Double
            Get
                Return 0.0
            End Get
        End Property

        <WrapperProperty(Visible:=False, Store:=False)>
        Public ReadOnly Property NFactor As Double
            Get
                Return 0.0
            End Get
        End Property

        <WrapperProperty(Visible:=False, Store:=False)>
        Public Overrides ReadOnly Property CirclePower As Double
            Get
                Return 0.0
            End Get
        End Property

        <WrapperProperty(Visible:=False, Store:=False)>
        Public Overrides ReadOnly Property CircleFlow As Double
            Get
                Return 0.0
            End Get
        End Property

#End Region

#Region "Calculated properties"

        ''' <summary>
        ''' Computed on every read, with nothing cached. The two factors read from a
        ''' TemperatureTable at the mean of the supply and return temperatures go to CalcFlow along
        ''' with HeatingPower and both temperatures. For supply 45 and return 35, the table is built
        ''' at 40. The result therefore changes whenever HeatingPower or either temperature changes.
        ''' </summary>
        Public Overrides ReadOnly Property Flow As Double
            Get
                Dim nFlow As Double = 0.0

                Dim temperatureFactors As TemperatureTable = New TemperatureTable((SupplyTemp + ReturnTemp) / 2)

                Dim nDensity As Double = temperatureFactors.Suruseg
                Dim nSpec As Double = temperatureFactors.Fajho
                ' Flow mode 1 is always passed to CalcFlow for this heating type.
                Dim nFlowMode As Integer = 1

                nFlow = Calculations.CalcFlow(HeatingPower, nSpec, SupplyTemp, ReturnTemp, nDensity, nFlowMode)

                Return nFlow

            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Takes the placed soil heating block as this object's entity, as FloorHeating.SetBlock
        ''' does with a block reference.
        ''' </summary>
        Public Sub SetIndustrialSoilBlock(ByVal h As Autodesk.AutoCAD.DatabaseServices.Handle, ByVal position As Autodesk.AutoCAD.Geometry.Point3d, ByVal normal As Autodesk.AutoCAD.Geometry.Vector3d, ByVal rotation As Double)
            ' The handle is written straight to the base field. Position, normal and rotation go
            ' through SetValue so that the base class stores them under its own keys.
            Me.m_Handle = h
            Me.SetValue("Position", position)
            Me.SetValue("Normal", normal)
            Me.SetValue("Rotation", rotation)
        End Sub

        ''' <summary>
        ''' Copies every form value into this object by name. FlooringType takes the form's
        ''' SoilType, which UpdateHeatingPower later reads as an eFloorHeatingFlooringType_Soil.
        ''' Nothing is recalculated here: HeatingPower, HeatingPowerPerArea and AverageTemperature
        ''' are taken from the form as given, until UpdateHeatingPower or PressureDropCalculation is
        ''' called.
        ''' </summary>
        Public Sub InitByForm(ByVal IndustrialFloorHeatingFormSoil As IndustrialFloorHeatingForm_Soil)
            SetValue("Family", IndustrialFloorHeatingFormSoil.Family)
            SetValue("Diameter", IndustrialFloorHeatingFormSoil.Diameter)
            SetValue("BasePipeDiameter", IndustrialFloorHeatingFormSoil.BasePipeDiameter)
            SetValue("PipeDistance", IndustrialFloorHeatingFormSoil.PipeDistance)
            SetValue("FlooringType", IndustrialFloorHeatingFormSoil.SoilType)
            SetValue("WindSpeed", IndustrialFloorHeatingFormSoil.WindSpeed)
            SetValue("SupplyTemp", IndustrialFloorHeatingFormSoil.SupplyTemp)
            SetValue("ReturnTemp", IndustrialFloorHeatingFormSoil.ReturnTemp)
            SetValue("WinterTemp", IndustrialFloorHeatingFormSoil.WinterTemp)
            SetValue("Area", IndustrialFloorHeatingFormSoil.Area)

            SetValue("BasePipeMaxDistFromActArea", IndustrialFloorHeatingFormSoil.BasePipeMaxDistFromActArea)
            SetValue("HeatingPower", IndustrialFloorHeatingFormSoil.HeatingPower)
            SetValue("HeatingPowerPerArea", IndustrialFloorHeatingFormSoil.HeatingPowerPerArea)
            SetValue("AverageTemperature", IndustrialFloorHeatingFormSoil.AverageTemperature)
        End Sub
        ''' <summary>
        ''' The total drop is the drop along the register pipes plus the drop along the base pipe.
        ''' Each run's length is lengthened by one part of the pair returned by the fittings
        ''' calculation. The TemperatureTable is built before the Try, so a failure there is not
        ''' caught here.
        ''' </summary>
        Public Overrides Sub PressureDropCalculation()
            Dim nPressureDrop As Double = 0.0

            Dim tempsFactor As TemperatureTable = New TemperatureTable((SupplyTemp + ReturnTemp) / 2)

            Try

                ' The pair comes from the base pipe diameter, the register diameter and the
                ' register count. Its Key is added to the base pipe length and its Value to the
                ' register pipe length, as extra length standing for fittings.
                Dim nResult As KeyValuePair(Of Double, Double)
                nResult = Calculations.Pressuredrop_calc_fittings_industrial_heating(BasePipeDiameter, CType(Diameter, Double), RegisterNumber)
                Dim nxPosPressureDrop As Double = nResult.Key
                Dim nyPosPressureDrop As Double = nResult.Value

                ' Register part: flow through the inner diameter of Family/Diameter in the
                ' "waterpipe" table, spread over RegisterNumber registers, along PipeLength plus
                ' the fitting length. Flow is read again below, and since it recomputes each time
                ' it reflects the current HeatingPower.
                nPressureDrop = Calculations.Pressuredrop_calc_direct(Flow, tempsFactor, SupplyTemp, ReturnTemp, Me.GetInnerDiameter(Me.Family, Me.Diameter, "waterpipe"), Me.RegisterNumber, PipeLength + nyPosPressureDrop)

                ' Base pipe part: the same flow through the base pipe inner diameter, along
                ' SumBaseLineLength plus the other fitting length.
                nPressureDrop = nPressureDrop + Calculations.PipePressureCalc(Flow, Me.GetInnerDiameter(BasePipeFamily, BasePipeDiameter.ToString, BasePipeTypeTableName), SumBaseLineLength + nxPosPressureDrop, tempsFactor)



                ' Stored rounded to two decimals through SetValue, so the base class keeps the
                ' value under "PressureDrop".
                SetValue("PressureDrop", Math.Round(nPressureDrop, 2))

            Catch ex As Exception
                ' Any failure in the calculation is shown to the user, and PressureDrop keeps its
                ' previous value instead of being changed.
                MessageBox.Show(ex.Message, "WeltaVex", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try


        End Sub
        ''' <summary>
        ''' Recomputes the pipe length first and then the heating power, both from the current Area
        ''' and PipeDistance. The pipe length is later read by PressureDropCalculation, and the
        ''' heating power feeds Flow.
        ''' </summary>
        Public Overrides Sub UpdateHeatingPower()

            m_PipeLength = CalculatePipeLength(Area, PipeDistance, DryField.PanelTypeEnum.NotSet)

            ' Cleared before the call so that nothing from an earlier calculation survives. Any
            ' rejected input leaves the value at 0.
            m_HeatingPower = 0.0

            Dim eFlooringType As eFloorHeatingFlooringType_Soil = CType(FlooringType, eFloorHeatingFlooringType_Soil)
            ' Diameter is held as text in the base class. GetDiameterNum turns it into the number
            ' that the fits compare against 20 and 25.
            m_HeatingPower = Calculate_HeatingPower_Industrial_Soil(Area, PipeDistance, eFlooringType, WindSpeed, WeltaVex.Drawing.DrawingManager.GetDiameterNum(Diameter), SupplyTemp, ReturnTemp, WinterTemp)

        End Sub

#End Region


#Region "Calculated properties"

        ''' <summary>
        ''' Accepts only the combinations the fits cover: a soil type above Invalid, a wind speed of
        ''' 3 or 15, a diameter of 20 or 25, and a pipe spacing of 200, 250 or 300. Each value goes
        ''' through CInt first, so 3.4 passes as 3 while 2.5 rounds to 2 and fails. A soil value
        ''' above 3 passes here but matches no fit, which also yields 0.
        ''' </summary>
        Private Shared Function CheckInputParameters(ByVal p_dPipedist As Double, ByVal p_eFlooringType As eFloorHeatingFlooringType_Soil, ByVal p_dWindVelocity As Double, ByVal p_dDiameter As Double) As Boolean
            If p_eFlooringType <= eFloorHeatingFlooringType_Soil.Invalid Then
                Return False
            End If

            If Not CInt(p_dWindVelocity) = 3 And Not CInt(p_dWindVelocity) = 15 Then
                Return False
            End If

            If Not CInt(p_dDiameter) = 20 And Not CInt(p_dDiameter) = 25 Then
                Return False
            End If

            If Not CInt(p_dPipedist) = 200 And Not CInt(p_dPipedist) = 250 And Not CInt(p_dPipedist) = 300 Then
                Return False
            End If

            Return True
        End Function
        ''' <summary>
        ''' Logarithmic mean of the water temperature above the winter temperature. For supply 45,
        ''' return 35 and winter -15: 10 / ln(60 / 50) = 10 / 0.1823, about 54.85. If supply equals
        ''' return the result is 0 / 0, which is NaN. If return is at or below winter, the logarithm
        ''' is undefined or the divisor is zero. These non-finite values then pass through to the
        ''' heating power.
        ''' </summary>
        Private Shared Function Calculate_OverTemperature(ByVal p_Supplytemp As Double, ByVal p_Returntemp As Double, ByVal p_Wintertemp As Double) As Double
            Dim nOverTemperature As Double = 0.0

            nOverTemperature = (p_Supplytemp - p_Returntemp) / Math.Log((p_Supplytemp - p_Wintertemp) / (p_Returntemp - p_Wintertemp))

            Return nOverTemperature
        End Function
        ''' <summary>
        ''' Rescales the over-temperature onto the fits' input axis, where 30 maps to 1 and each
        ''' further 10 adds 1. For example, 54.85 becomes 0.1 * 24.85 + 1, which is 3.485.
        ''' </summary>
        Private Shared Function Transform_OverTemperature(ByVal p_dOverTemperature As Double) As Double
            Dim dOverTemperature_Transformed As Double = 0.1 * (p_dOverTemperature - 30.0) + 1.0

            Return dOverTemperature_Transformed
        End Function
        ''' <summary>
        ''' Heating power per unit area from the matching fit, multiplied by the area and rounded to
        ''' a whole number with halves going to even. For example, a sand soil with wind 3, diameter
        ''' 20, spacing 200 and a transformed over-temperature of 3.485 gives 38.833 * 3.485 +
        ''' 81.288, about 216.62. Over an area of 100 that rounds to 21662. A non-positive area or a
        ''' rejected input returns 0.
        ''' </summary>
        Public Shared Function Calculate_HeatingPower_Industrial_Soil(ByVal p_dArea As Double, ByVal p_dPipedist As Double, ByVal p_eFlooringType As eFloorHeatingFlooringType_Soil, ByVal p_dWindVelocity As Double, ByVal p_dDiameter As Double, ByVal p_Supplytemp As Double, ByVal p_Returntemp As Double, ByVal p_WinterTemp As Double) As Double
            Dim nHeatingPower As Double = 0.0
            Dim dOverTemperature As Double = 0.0

            If p_dArea <= 0.0 Then
                Return nHeatingPower
            End If

            If Not CheckInputParameters(p_dPipedist, p_eFlooringType, p_dWindVelocity, p_dDiameter) Then
                Return nHeatingPower
            End If

            dOverTemperature = Calculate_OverTemperature(p_Supplytemp, p_Returntemp, p_WinterTemp)

            dOverTemperature = Transform_OverTemperature(dOverTemperature)

            ' Only the three valid soil types have a branch. Any other value leaves the power at
            ' 0.
            Select Case p_eFlooringType
                Case eFloorHeatingFlooringType_Soil.Sand
                    nHeatingPower = Calculate_HeatingPower_Industrial_Soil_Sand(dOverTemperature, p_dDiameter, p_dPipedist, p_dWindVelocity)
                Case eFloorHeatingFlooringType_Soil.Mixed
                    nHeatingPower = Calculate_HeatingPower_Industrial_Soil_Mixed(dOverTemperature, p_dDiameter, p_dPipedist, p_dWindVelocity)
                Case eFloorHeatingFlooringType_Soil.GermanStandard
                    nHeatingPower = Calculate_HeatingPower_Industrial_Soil_GermanStandard(dOverTemperature, p_dDiameter, p_dPipedist, p_dWindVelocity)
            End Select

            Return Math.Round(nHeatingPower * p_dArea)
        End Function
        ''' <summary>
        ''' Chooses the sand fit for wind speed 3 or 15 after CInt rounding. Any other speed returns
        ''' 0. The Mixed and GermanStandard dispatchers follow the same pattern.
        ''' </summary>
        Public Shared Function Calculate_HeatingPower_Industrial_Soil_Sand(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double, ByVal p_dWindVelocity As Double) As Double
            Dim nHeatingPower As Double = 0.0

            Select Case CInt(p_dWindVelocity)
                Case 3
                    nHeatingPower = Calculate_HeatingPower_Industrial_Soil_Sand_Velocity_3(dOverTemperature, p_Diameter, p_dPipedist)
                Case 15
                    nHeatingPower = Calculate_HeatingPower_Industrial_Soil_Sand_Velocity_15(dOverTemperature, p_Diameter, p_dPipedist)
            End Select

            Return nHeatingPower
        End Function
        ''' <summary>
        ''' Each pairing of diameter (20 or 25) and spacing (200, 250 or 300) has its own straight
        ''' line in the transformed over-temperature. An unlisted diameter or spacing returns 0. The
        ''' other five heating power fit functions have the same layout with different coefficients.
        ''' </summary>
        Public Shared Function Calculate_HeatingPower_Industrial_Soil_Sand_Velocity_3(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double) As Double
            Dim nHeatingPower As Double = 0.0

            Select Case CInt(p_Diameter)
                Case 20
                    Select Case CInt(p_dPipedist)
                        Case 200
                            nHeatingPower = 38.833 * dOverTemperature + 81.288
                        Case 250
                            nHeatingPower = 35.262 * dOverTemperature + 75.501
                        Case 300
                            nHeatingPower = 32.52 * dOverTemperature + 70.944
                        Case Else
                            Return nHeatingPower
                    End Select
                Case 25
                    Select Case CInt(p_dPipedist)
                        Case 200
                            nHeatingPower = 39.988 * dOverTemperature + 83.381
                        Case 250
                            nHeatingPower = 37.537 * dOverTemperature + 79.301
                        Case 300
                            nHeatingPower = 34.199 * dOverTemperature + 73.721
                    End Select

            End Select

            Return nHeatingPower

        End Function
        ''' <summary>
        ''' Same layout as the wind 3 sand fit. Every slope and offset here is higher, so the same
        ''' inputs give more power at wind speed 15.
        ''' </summary>
        Public Shared Function Calculate_HeatingPower_Industrial_Soil_Sand_Velocity_15(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double) As Double
            Dim nHeatingPower As Double = 0.0

            Select Case CInt(p_Diameter)
                Case 20
                    Select Case CInt(p_dPipedist)
                        Case 200
                            nHeatingPower = 46.69 * dOverTemperature + 97.682
                        Case 250
                            nHeatingPower = 41.828 * dOverTemperature + 89.44
                        Case 300
                            nHeatingPower = 38.163 * dOverTemperature + 83.149
                        Case Else
                            Return nHeatingPower
                    End Select
                Case 25
                    Select Case CInt(p_dPipedist)
                        Case 200
                            nHeatingPower = 48.318 * dOverTemperature + 100.68
                        Case 250
                            nHeatingPower = 44.901 * dOverTemperature + 94.831
                        Case 300
                            nHeatingPower = 40.361 * dOverTemperature + 87.121
                    End Select
            End Select

            Return nHeatingPower

        End Function
        Public Shared Function Calculate_HeatingPower_Industrial_Soil_Mixed(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double, ByVal p_dWindVelocity As Double) As Double
            Dim nHeatingPower As Double = 0.0

            Select Case CInt(p_dWindVelocity)
                Case 3
                    nHeatingPower = Calculate_HeatingPower_Industrial_Soil_Mixed_Velocity_3(dOverTemperature, p_Diameter, p_dPipedist)
                Case 15
                    nHeatingPower = Calculate_HeatingPower_Industrial_Soil_Mixed_Velocity_15(dOverTemperature, p_Diameter, p_dPipedist)
            End Select

            Return nHeatingPower
        End Function
        ''' <summary>
        ''' Mixed soil fits. Every coefficient here is lower than the sand fit for the same case.
        ''' For example, diameter 20, spacing 200 at 3.485 gives about 170.5 instead of 216.6.
        ''' </summary>
        Public Shared Function Calculate_HeatingPower_Industrial_Soil_Mixed_Velocity_3(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double) As Double
            Dim nHeatingPower As Double = 0.0
            Select Case CInt(p_Diameter)
                Case 20
                    Select Case CInt(p_dPipedist)
                        Case 200
                            nHeatingPower = 30.432 * dOverTemperature + 64.47
                        Case 250
                            nHeatingPower = 27.503 * dOverTemperature + 59.704
                        Case 300
                            nHeatingPower = 25.239 * dOverTemperature + 56.113
                        Case Else
                            Return nHeatingPower
                    End Select
                Case 25
                    Select Case CInt(p_dPipedist)
                        Case 200
                            nHeatingPower = 31.328 * dOverTemperature + 65.968
                        Case 250
                            nHeatingPower = 29.321 * dOverTemperature + 62.724
                        Case 300
                            nHeatingPower = 26.518 * dOverTemperature + 58.306
                    End Select
            End Select

            Return nHeatingPower
        End Function
        Public Shared Function Calculate_HeatingPower_Industrial_Soil_Mixed_Velocity_15(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double) As Double
            Dim nHeatingPower As Double = 0.0

            Select Case CInt(p_Diameter)
                Case 20
                    Select Case CInt(p_dPipedist)
                        Case 200
                            nHeatingPower = 35.089 * dOverTemperature + 74.425
                        Case 250
                            nHeatingPower = 31.392 * dOverTemperature + 68.154
                        Case 300
                            nHeatingPower = 28.571 * dOverTemperature + 63.591
                        Case Else
                            Return nHeatingPower
                    End Select
                Case 25
                    Select Case CInt(p_dPipedist)
                        Case 200
                            nHeatingPower = 36.258 * dOverTemperature + 76.408
                        Case 250
                            nHeatingPower = 33.71 * dOverTemperature + 72.095
                        Case 300
                            nHeatingPower = 30.187 * dOverTemperature + 66.333
                    End Select
            End Select

            Return nHeatingPower
        End Function
        Public Shared Function Calculate_HeatingPower_Industrial_Soil_GermanStandard(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double, ByVal p_dWindVelocity As Double) As Double
            Dim nHeatingPower As Double = 0.0

            Select Case CInt(p_dWindVelocity)
                Case 3
                    nHeatingPower = Calculate_HeatingPower_Industrial_Soil_GermanStandard_Velocity_3(dOverTemperature, p_Diameter, p_dPipedist)
                Case 15
                    nHeatingPower = Calculate_HeatingPower_Industrial_Soil_GermanStandard_Velocity_15(dOverTemperature, p_Diameter, p_dPipedist)
            End Select

            Return nHeatingPower
        End Function
        ''' <summary>
        ''' Coefficients for this soil type lie between those of mixed and sand soil in every case.
        ''' For example, diameter 20, spacing 200 at 3.485 gives about 206.6.
        ''' </summary>
        Public Shared Function Calculate_HeatingPower_Industrial_Soil_GermanStandard_Velocity_3(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double) As Double
            Dim nHeatingPower As Double = 0.0

            Select Case CInt(p_Diameter)
                Case 20
                    Select Case CInt(p_dPipedist)
                        Case 200
                            nHeatingPower = 37.051 * dOverTemperature + 77.517
                        Case 250
                            nHeatingPower = 34.054 * dOverTemperature + 72.518
                        Case 300
                            nHeatingPower = 31.642 * dOverTemperature + 68.631
                        Case Else
                            Return nHeatingPower
                    End Select
                Case 25
                    Select Case CInt(p_dPipedist)
                        Case 200
                            nHeatingPower = 38.068 * dOverTemperature + 79.258
                        Case 250
                            nHeatingPower = 35.989 * dOverTemperature + 75.9
                        Case 300
                            nHeatingPower = 33.158 * dOverTemperature + 71.082
                    End Select

            End Select

            Return nHeatingPower
        End Function
        Public Shared Function Calculate_HeatingPower_Industrial_Soil_GermanStandard_Velocity_15(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double) As Double
            Dim nHeatingPower As Double = 0.0
            Select Case CInt(p_Diameter)
                Case 20
                    Select Case CInt(p_dPipedist)
                        Case 200
                            nHeatingPower = 44.098 * dOverTemperature + 92.267
                        Case 250
                            nHeatingPower = 40.046 * dOverTemperature + 85.379
                        Case 300
                            nHeatingPower = 36.913 * dOverTemperature + 79.979
                        Case Else
                            Return nHeatingPower
                    End Select
                Case 25
                    Select Case CInt(p_dPipedist)
                        Case 200
                            nHeatingPower = 45.489 * dOverTemperature + 94.775
                        Case 250
                            nHeatingPower = 42.662 * dOverTemperature + 89.969
                        Case 300
                            nHeatingPower = 38.907 * dOverTemperature + 83.338
                    End Select
            End Select

            Return nHeatingPower
        End Function


        ''' <summary>
        ''' Surface temperature from power per area and wind speed. Wind speed 3 maps to a divisor
        ''' of 17.21 and wind speed 15 to 58.7. Any other speed, or a non-positive power per area,
        ''' returns 0. For example, with 216.62 per area, wind 3 and a winter temperature of -15:
        ''' -15 + 216.62 / 17.21 gives -2.41 after rounding to two decimals, while wind 15 gives
        ''' -11.31.
        ''' </summary>
        Public Shared Function Calculate_SurfaceTemperature_Industrial_Soil(ByVal p_HeatingPowerPerArea As Double, ByVal p_dWindVelocity As Double, ByVal p_WinterTemp As Double) As Double
            Dim dSurfaceTemperature As Double = 0.0
            Dim dWindSpeedParameter As Double = 0.0

            If Not CInt(p_dWindVelocity) = 3 And Not CInt(p_dWindVelocity) = 15 Then
                Return dSurfaceTemperature
            End If

            If p_HeatingPowerPerArea <= 0.0 Then
                Return dSurfaceTemperature
            End If

            Select Case CInt(p_dWindVelocity)
                Case 3
                    dWindSpeedParameter = 17.21
                Case 15
                    dWindSpeedParameter = 58.7
            End Select

            dSurfaceTemperature = Calculate_SurfaceTemperature_Industrial_Soil_ByWindSpeedParameter(p_HeatingPowerPerArea, p_WinterTemp, dWindSpeedParameter)

            Return Math.Round(dSurfaceTemperature, 2)
        End Function
        ''' <summary>
        ''' Adds the power per area divided by the wind speed parameter to the winter temperature.
        ''' The parameter must not be zero, and the public three-argument overload only passes 17.21
        ''' or 58.7.
        ''' </summary>
        Public Shared Function Calculate_SurfaceTemperature_Industrial_Soil_ByWindSpeedParameter(ByVal p_HeatingPowerPerArea As Double, ByVal p_WinterTemp As Double, ByVal p_dWindSpeedParameter As Double) As Double
            Dim dSurfaceTemperature As Double = 0.0
            dSurfaceTemperature = p_WinterTemp + p_HeatingPowerPerArea * (1.0 / p_dWindSpeedParameter)


            Return dSurfaceTemperature
        End Function
        Public Shared Function Calculate_SurfaceTemperature_Industrial_Soil(ByVal p_dPipedist As Double, ByVal p_eFlooringType As eFloorHeatingFlooringType_Soil, ByVal p_dWindVelocity As Double, ByVal p_dDiameter As Double, ByVal p_Supplytemp As Double, ByVal p_Returntemp As Double, ByVal p_WinterTemp As Double) As Double
            Dim nSurfaceTemperature As Double = 0.0
            Dim dOverTemperature As Double = 0.0

            Return Math.Round(nSurfaceTemperature, 2)
        End Function
        ''' <summary>
        ''' Surface temperature from the transformed over-temperature instead of from power per
        ''' area. It dispatches on wind speed 3 or 15 and returns 0 for any other speed. The Mixed
        ''' and GermanStandard versions below work the same way.
        ''' </summary>
        Public Shared Function Calculate_SurfaceTemperature_Industrial_Soil_Sand(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double, ByVal p_dWindVelocity As Double) As Double
            Dim dSurfaceTemperature As Double = 0.0

            Select Case CInt(p_dWindVelocity)
                Case 3
                    dSurfaceTemperature = Calculate_SurfaceTemperature_Industrial_Soil_Sand_Velocity_3(dOverTemperature, p_Diameter, p_dPipedist)
                Case 15
                    dSurfaceTemperature = Calculate_SurfaceTemperature_Industrial_Soil_Sand_Velocity_15(dOverTemperature, p_Diameter, p_dPipedist)
            End Select

            Return dSurfaceTemperature
        End Function
        ''' <summary>
        ''' Straight lines per diameter and spacing, as in the heating power fits. For example,
        ''' diameter 20, spacing 200 at 3.485 gives 2.275 * 3.485 - 0.3067, about 7.62. Unlisted
        ''' combinations return 0.
        ''' </summary>
        Public Shared Function Calculate_SurfaceTemperature_Industrial_Soil_Sand_Velocity_3(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double) As Double
            Dim dSurfaceTemperature As Double = 0.0
            Select Case CInt(p_Diameter)
                Case 20
                    Select Case CInt(p_dPipedist)
                        Case 200
                            dSurfaceTemperature = 2.275 * dOverTemperature - 0.3067
                        Case 250
                            dSurfaceTemperature = 2.04 * dOverTemperature - 0.62
                        Case 300
                            dSurfaceTemperature = 1.87 * dOverTemperature - 0.8833
                        Case Else
                            Return dSurfaceTemperature
                    End Select
                Case 25
                    Select Case CInt(p_dPipedist)
                        Case 200
                            dSurfaceTemperature = 2.32 * dOverTemperature - 0.1667
                        Case 250
                            dSurfaceTemperature = 2.175 * dOverTemperature - 0.4
                        Case 300
                            dSurfaceTemperature = 1.965 * dOverTemperature - 0.7167
                    End Select
            End Select

            Return dSurfaceTemperature
        End Function
        ''' <summary>
        ''' Every slope here is much smaller and every offset more negative than at wind 3, so low
        ''' over-temperatures give results below zero. For example, 0.8 * 3.485 - 3.3367 is about
        ''' -0.55.
        ''' </summary>
        Public Shared Function Calculate_SurfaceTemperature_Industrial_Soil_Sand_Velocity_15(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double) As Double
            Dim dSurfaceTemperature As Double = 0.0
            Select Case CInt(p_Diameter)
                Case 20
                    Select Case CInt(p_dPipedist)
                        Case 200
                            dSurfaceTemperature = 0.8 * dOverTemperature - 3.3367
                        Case 250
                            dSurfaceTemperature = 0.71 * dOverTemperature - 3.4767
                        Case 300
                            dSurfaceTemperature = 0.645 * dOverTemperature - 3.5967
                        Case Else
                            Return dSurfaceTemperature
                    End Select
                Case 25
                    Select Case CInt(p_dPipedist)
                        Case 200
                            dSurfaceTemperature = 0.84 * dOverTemperature - 3.3
                        Case 250
                            dSurfaceTemperature = 0.77 * dOverTemperature - 3.4
                        Case 300
                            dSurfaceTemperature = 0.675 * dOverTemperature - 3.5033
                    End Select
            End Select

            Return dSurfaceTemperature

        End Function
        Public Shared Function Calculate_SurfaceTemperature_Industrial_Soil_Mixed(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double, ByVal p_dWindVelocity As Double) As Double
            Dim dSurfaceTemperature As Double = 0.0

            Select Case CInt(p_dWindVelocity)
                Case 3
                    dSurfaceTemperature = Calculate_SurfaceTemperature_Industrial_Soil_Mixed_Velocity_3(dOverTemperature, p_Diameter, p_dPipedist)
                Case 15
                    dSurfaceTemperature = Calculate_SurfaceTemperature_Industrial_Soil_Mixed_Velocity_15(dOverTemperature, p_Diameter, p_dPipedist)
            End Select

            Return dSurfaceTemperature
        End Function
        ''' <summary>
        ''' Mixed soil surface fits at wind 3. For example, diameter 20, spacing 200 at 3.485 gives
        ''' 1.75 * 3.485 - 1.26, about 4.84.
        ''' </summary>
        Public Shared Function Calculate_SurfaceTemperature_Industrial_Soil_Mixed_Velocity_3(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double) As Double
            Dim dSurfaceTemperature As Double = 0.0

            Select Case CInt(p_Diameter)
                Case 20
                    Select Case CInt(p_dPipedist)
                        Case 200
                            dSurfaceTemperature = 1.75 * dOverTemperature - 1.26
                        Case 250
                            dSurfaceTemperature = 1.595 * dOverTemperature - 1.5467
                        Case 300
                            dSurfaceTemperature = 1.445 * dOverTemperature - 1.7333
                        Case Else
                            Return dSurfaceTemperature
                    End Select
                Case 25
                    Select Case CInt(p_dPipedist)
                        Case 200
                            dSurfaceTemperature = 1.81 * dOverTemperature - 1.1833
                        Case 250
                            dSurfaceTemperature = 1.7 * dOverTemperature - 1.36
                        Case 300
                            dSurfaceTemperature = 1.53 * dOverTemperature - 1.63
                    End Select
            End Select

            Return dSurfaceTemperature
        End Function
        ''' <summary>
        ''' Mixed soil surface fits at wind 15. They give the lowest values of all six surface
        ''' tables. For example, diameter 20, spacing 200 at 3.485 gives about -1.67.
        ''' </summary>
        Public Shared Function Calculate_SurfaceTemperature_Industrial_Soil_Mixed_Velocity_15(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double) As Double
            Dim dSurfaceTemperature As Double = 0.0
            Select Case CInt(p_Diameter)
                Case 20
                    Select Case CInt(p_dPipedist)
                        Case 200
                            dSurfaceTemperature = 0.59 * dOverTemperature - 3.7267
                        Case 250
                            dSurfaceTemperature = 0.54 * dOverTemperature - 3.85
                        Case 300
                            dSurfaceTemperature = 0.485 * dOverTemperature - 3.92
                        Case Else
                            Return dSurfaceTemperature
                    End Select
                Case 25
                    Select Case CInt(p_dPipedist)
                        Case 200
                            dSurfaceTemperature = 0.605 * dOverTemperature - 3.6867
                        Case 250
                            dSurfaceTemperature = 0.575 * dOverTemperature - 3.7733
                        Case 300
                            dSurfaceTemperature = 0.505 * dOverTemperature - 3.87
                    End Select
            End Select

            Return dSurfaceTemperature

        End Function
        Public Shared Function Calculate_SurfaceTemperature_Industrial_Soil_GermanStandard(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double, ByVal p_dWindVelocity As Double) As Double
            Dim dSurfaceTemperature As Double = 0.0

            Select Case CInt(p_dWindVelocity)
                Case 3
                    dSurfaceTemperature = Calculate_SurfaceTemperature_Industrial_Soil_GermanStandard_Velocity_3(dOverTemperature, p_Diameter, p_dPipedist)
                Case 15
                    dSurfaceTemperature = Calculate_SurfaceTemperature_Industrial_Soil_GermanStandard_Velocity_15(dOverTemperature, p_Diameter, p_dPipedist)
            End Select

            Return dSurfaceTemperature
        End Function
        ''' <summary>
        ''' Surface fits for this soil type at wind 3. For example, diameter 20, spacing 200 at
        ''' 3.485 gives 2.15 * 3.485 - 0.5267, about 6.97.
        ''' </summary>
        Public Shared Function Calculate_SurfaceTemperature_Industrial_Soil_GermanStandard_Velocity_3(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double) As Double
            Dim dSurfaceTemperature As Double = 0.0
            Select Case CInt(p_Diameter)
                Case 20
                    Select Case CInt(p_dPipedist)
                        Case 200
                            dSurfaceTemperature = 2.15 * dOverTemperature - 0.5267
                        Case 250
                            dSurfaceTemperature = 1.965 * dOverTemperature - 0.8033
                        Case 300
                            dSurfaceTemperature = 1.835 * dOverTemperature - 1.0467
                        Case Else
                            Return dSurfaceTemperature
                    End Select
                Case 25
                    Select Case CInt(p_dPipedist)
                        Case 200
                            dSurfaceTemperature = 2.21 * dOverTemperature - 0.4233
                        Case 250
                            dSurfaceTemperature = 2.075 * dOverTemperature - 0.6033
                        Case 300
                            dSurfaceTemperature = 1.91 * dOverTemperature - 0.88
                    End Select
            End Select

            Return dSurfaceTemperature
        End Function
        ''' <summary>
        ''' Surface fits for this soil type at wind 15. For example, diameter 20, spacing 200 at
        ''' 3.485 gives 0.75 * 3.485 - 3.4367, about -0.82.
        ''' </summary>
        Public Shared Function Calculate_SurfaceTemperature_Industrial_Soil_GermanStandard_Velocity_15(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double) As Double
            Dim dSurfaceTemperature As Double = 0.0
            Select Case CInt(p_Diameter)
                Case 20
                    Select Case CInt(p_dPipedist)
                        Case 200
                            dSurfaceTemperature = 0.75 * dOverTemperature - 3.4367
                        Case 250
                            dSurfaceTemperature = 0.67 * dOverTemperature - 3.5333
                        Case 300
                            dSurfaceTemperature = 0.62 * dOverTemperature - 3.6367
                        Case Else
                            Return dSurfaceTemperature
                    End Select
                Case 25
                    Select Case CInt(p_dPipedist)
                        Case 200
                            dSurfaceTemperature = 0.77 * dOverTemperature - 3.38
                        Case 250
                            dSurfaceTemperature = 0.725 * dOverTemperature - 3.4767
                        Case 300
                            dSurfaceTemperature = 0.655 * dOverTemperature - 3.5833
                    End Select
            End Select

            Return dSurfaceTemperature

        End Function

        ''' <summary>
        ''' Returns 0 rather than dividing when either value is zero or negative, which also rules
        ''' out division by zero. For example, 21662 over an area of 100 gives 216.62, the input
        ''' expected by the surface temperature overload with three arguments.
        ''' </summary>
        Public Shared Function CalcHeatingPowerPerArea(ByVal p_dHeatingPower As Double, ByVal p_dArea As Double) As Double
            Dim nHeatingPowerPerArea As Double = 0.0

            If p_dHeatingPower <= 0.0 Or p_dArea <= 0.0 Then
                Return nHeatingPowerPerArea
            End If

            nHeatingPowerPerArea = p_dHeatingPower / p_dArea

            Return nHeatingPowerPerArea
        End Function

        ''' <summary>
        ''' Reads the project property "FH_Forw" as the default supply temperature. It returns 0
        ''' when there is no current project or the property is missing. A value CDbl cannot convert
        ''' makes the call throw.
        ''' </summary>
        Public Shared Function GetSupplyTemperature() As Double
            Dim supplyTemp As Double = 0.0

            Dim project As ProjectMan.Project = ProjectMan.ProjectManager.Instance.Project
            If (Not project Is Nothing) Then
                Dim o = project.GetProperty("FH_Forw")
                If Not o Is Nothing Then
                    supplyTemp = CDbl(o)
                End If
            End If

            Return supplyTemp
        End Function

        ''' <summary>
        ''' Reads the project property "FH_Bacw" as the default return temperature, with the same
        ''' zero fallback and conversion rule as GetSupplyTemperature.
        ''' </summary>
        Public Shared Function GetReturnTemperature() As Double
            Dim returnTemp As Double = 0.0

            Dim project As ProjectMan.Project = ProjectMan.ProjectManager.Instance.Project
            If (Not project Is Nothing) Then
                Dim o = project.GetProperty("FH_Bacw")
                If Not o Is Nothing Then
                    returnTemp = CDbl(o)
                End If
            End If

            Return returnTemp
        End Function

        ''' <summary>
        ''' Reads the project property "WinterTemperature" as the default outdoor design
        ''' temperature. It returns 0 when there is no project or no such property.
        ''' </summary>
        Public Shared Function GetWinterTemperature() As Double
            Dim winterTemp As Double = 0.0

            Dim project As ProjectMan.Project = ProjectMan.ProjectManager.Instance.Project
            If (Not project Is Nothing) Then
                Dim o = project.GetProperty("WinterTemperature")
                If Not o Is Nothing Then
                    winterTemp = CDbl(o)
                End If
            End If

            Return winterTemp
        End Function



#End Region

    End Class
End Namespace
