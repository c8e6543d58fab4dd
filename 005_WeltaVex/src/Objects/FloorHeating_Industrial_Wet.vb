' Computes pipe length, heating power and surface temperature for a wet industrial floor heating,
' based on the FloorHeating base class. UpdateHeatingPower resolves the owning Room and passes
' area, pipe spacing, flooring type, diameter and the supply, return and room temperatures to
' Calculate_HeatingPower_Industrial_Wet. That function and CalcSurfaceTemperature share one
' pipeline: CheckInputParameters rejects unsupported combinations, Calculate_OverTemperature forms
' a logarithmic mean over-temperature, and Transform_OverTemperature rescales it. A per-flooring
' table method then picks a linear formula by diameter and spacing. The static functions keep no
' state, so they can also be called directly without an instance.
#If ARDUCAD Then
Imports Com.ArduCAD.Services
#Else
Imports Autodesk.AutoCAD.Runtime
#End If
Imports Autodesk.AutoCAD.DatabaseServices
Imports WeltaVex.Database.Table.Index
Imports WeltaVex.Drawing

Namespace Objects
    ''' <summary>
    ''' Layout spacing is the pipe spacing, and thermal factor and fixing mode are fixed hidden
    ''' values, so only the flooring type, diameter, spacing and the temperatures drive the
    ''' calculation.
    ''' </summary>
    Public Class FloorHeating_Industrial_Wet
        Inherits FloorHeating

        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal h As Handle)
            MyBase.New(h)
        End Sub

        Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
            MyBase.SetValue(name, value)
        End Sub

        Protected Overrides Sub Init(ByVal ds As IndexDataSet)
            MyBase.Init(ds)
        End Sub
        ''' <summary>
        ''' Hidden from the property grid; the generic distance is the pipe spacing itself.
        ''' </summary>
        <WrapperProperty(Visible:=False)>
        Public Overrides ReadOnly Property Distance As Double
            Get
                Return PipeDistance
            End Get
        End Property

        ''' <summary>
        ''' Fixed at 0, hidden and not stored, because the wet industrial formulas take no thermal
        ''' factor.
        ''' </summary>
        <WrapperProperty(Visible:=False, Store:=False)>
        Public Overrides ReadOnly Property ThermalFact() As Double
            Get
                Return 0 ' Not Used for this type
            End Get
        End Property

        ''' <summary>
        ''' Always reports NotSpecified, hidden and not stored, since the wet industrial formulas do
        ''' not depend on how the pipe is fixed.
        ''' </summary>
        <WrapperProperty(Visible:=False, Store:=False)>
        Public Overrides ReadOnly Property FixingMode() As Integer
            Get
                Return eFloorHeatingFixingMode.NotSpecified
            End Get
        End Property

        ''' <summary>
        ''' Recomputes the pipe length first, then the heating power and the power per area; the
        ''' power fields change only when the Room handle resolves to a Room object.
        ''' </summary>
        Public Overrides Sub UpdateHeatingPower()
            ' The pipe length is refreshed even when no room is found, so it is current on both
            ' paths.
            m_PipeLength = CalculatePipeLength(Area, PipeDistance, DryField.PanelTypeEnum.NotSet)

            ' Looks up the wrapper for the Room handle in the active drawing; if the object is
            ' missing or not a Room, the previous power values stay in place.
            Dim oRoom = TryCast(WrapperCache.Instance.Retrieve(DrawingManager.Instance.Document, Me.Room, False), Room)
            If Not oRoom Is Nothing Then
                m_HeatingPower = 0
                ' Casts the stored integer to the wet enum; 0 maps to Invalid, and the calculation
                ' then returns 0.
                Dim nFlooringType As eFloorHeatingFlooringType_Wet = CType(FlooringType, eFloorHeatingFlooringType_Wet)
                m_HeatingPower = Calculate_HeatingPower_Industrial_Wet(Me.Area, Me.PipeDistance, nFlooringType, Drawing.DrawingManager.GetDiameterNum(Me.Diameter), Me.SupplyTemp, Me.ReturnTemp, oRoom.Temperature)
                ' Guards against dividing by zero; for example, 439 W over 10 m² gives 43.9.
                m_HeatingPowerPerArea = If(Area = 0, 0, Math.Round(HeatingPower / Area, 2))
                ' A zero result means the inputs were rejected or the area is empty; the message
                ' box is compiled only into DeployExpiration builds.
                If HeatingPower = 0 Or HeatingPowerPerArea = 0 Or Area = 0 Then
#If DeployExpiration Then
                    MsgBox("Heizleistung Fehler:" & vbCrLf & "Es konnte kein Wert für die Heizleistung ermittelt werden. Bitte überprüfen Sie die Eingaben.")
#End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Invalid (0) is rejected by CheckInputParameters; Estrich, Ceramic and SyntheticResin (1
        ''' to 3) each select their own coefficient tables.
        ''' </summary>
        Public Enum eFloorHeatingFlooringType_Wet
            Invalid = 0
            Estrich
            Ceramic
            SyntheticResin
        End Enum

        ''' <summary>
        ''' Accepts only a valid flooring type, a diameter of 20 or 25 and a spacing of 200, 250 or
        ''' 300. Because CInt rounds, 200.4 counts as 200.
        ''' </summary>
        Private Shared Function CheckInputParameters(ByVal p_dPipedist As Double, ByVal p_eFlooringType As eFloorHeatingFlooringType_Wet, ByVal p_Diameter As Double) As Boolean
            If (p_eFlooringType = eFloorHeatingFlooringType_Wet.Invalid) Then Return False
            If (CInt(p_Diameter) <> 20 And CInt(p_Diameter) <> 25) Then Return False
            If (CInt(p_dPipedist) <> 200 And CInt(p_dPipedist) <> 250 And CInt(p_dPipedist) <> 300) Then Return False
            Return True
        End Function

        ''' <summary>
        ''' Logarithmic mean over-temperature of the water above the room. For supply 35, return 30
        ''' and room 20, it is 5 / ln(15/10) ≈ 12.33. Both temperatures must be above the room
        ''' temperature, and supply must differ from return; otherwise the logarithm or the division
        ''' yields NaN or infinity, which passes through unchanged.
        ''' </summary>
        Private Shared Function Calculate_OverTemperature(ByVal p_Supplytemp As Double, ByVal p_Returntemp As Double, ByVal p_Roomtemp As Double) As Double
            Dim dOverTemperature As Double = 0
            dOverTemperature = (p_Supplytemp - p_Returntemp) / Math.Log((p_Supplytemp - p_Roomtemp) / (p_Returntemp - p_Roomtemp))
            Return dOverTemperature
        End Function
        ''' <summary>
        ''' Linear rescaling so that 9.5 maps to 1 and each further degree adds 0.2; for example,
        ''' 12.33 becomes 0.2 × 2.83 + 1 ≈ 1.566, the input the coefficient tables expect.
        ''' </summary>
        Private Shared Function Transform_OverTemperature(ByVal p_dOverTemperature As Double) As Double
            Dim dOverTemperature As Double = 0
            ' Tranform Overtemp in a new Range
            dOverTemperature = 0.2 * (p_dOverTemperature - 9.5) + 1
            Return dOverTemperature
        End Function
        ''' <summary>
        ''' Returns the total heating power for the area, rounded to a whole number; a non-positive
        ''' area or a rejected parameter set returns 0 before any temperature math.
        ''' </summary>
        Public Shared Function Calculate_HeatingPower_Industrial_Wet(ByVal p_dArea As Double, ByVal p_dPipedist As Double, ByVal p_eFlooringType As eFloorHeatingFlooringType_Wet, ByVal p_Diameter As Double,
                                                                     ByVal p_Supplytemp As Double, ByVal p_Returntemp As Double, ByVal p_Roomtemp As Double) As Double
            Dim dHeatingPower As Double = 0
            If (p_dArea <= 0) Then Return dHeatingPower

            If (CheckInputParameters(p_dPipedist, p_eFlooringType, p_Diameter) = False) Then Return dHeatingPower

            ' Calculate Overtemperature
            Dim dOverTemperature As Double = Calculate_OverTemperature(p_Supplytemp, p_Returntemp, p_Roomtemp)
            ' Both the power and the surface temperature tables take this transformed value, not
            ' the raw over-temperature.
            dOverTemperature = Transform_OverTemperature(dOverTemperature)
            ' Calculate HeatingPower
            Select Case p_eFlooringType
                Case eFloorHeatingFlooringType_Wet.SyntheticResin
                    dHeatingPower = Calculate_HeatingPower_Industrial_Wet_SyntheticResin(dOverTemperature, p_Diameter, p_dPipedist)
                Case eFloorHeatingFlooringType_Wet.Ceramic
                    dHeatingPower = Calculate_HeatingPower_Industrial_Wet_Ceramic(dOverTemperature, p_Diameter, p_dPipedist)
                Case eFloorHeatingFlooringType_Wet.Estrich
                    dHeatingPower = Calculate_HeatingPower_Industrial_Wet_Estrich(dOverTemperature, p_Diameter, p_dPipedist)
            End Select

            If (dHeatingPower <= 0) Then
            End If
            ' Scales the per-area value by the area and rounds with Math.Round's default banker's
            ' rounding; 43.93 × 10 gives 439.
            Return Math.Round(dHeatingPower * p_dArea)
        End Function
        ''' <summary>
        ''' Per-area power as slope × transformed over-temperature + intercept, one formula per
        ''' diameter and spacing pair; any other pair leaves the result at 0.
        ''' </summary>
        Public Shared Function Calculate_HeatingPower_Industrial_Wet_SyntheticResin(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double) As Double
            Dim dHeatingPower As Double = 0
            Select Case CInt(p_Diameter)
                Case 20
                    Select Case CInt(p_dPipedist)
                        Case 200 ' From formula
                            dHeatingPower = 19.943 * dOverTemperature + 12.698
                        Case 250 ' From formula
                            dHeatingPower = 17.474 * dOverTemperature + 10.858
                        Case 300 ' From formula
                            dHeatingPower = 15.5 * dOverTemperature + 9.9424
                    End Select
                Case 25
                    Select Case CInt(p_dPipedist)
                        Case 200 ' From formula
                            dHeatingPower = 20.842 * dOverTemperature + 13.513
                        Case 250 ' From formula
                            dHeatingPower = 19.168 * dOverTemperature + 11.84
                        Case 300 ' From formula
                            dHeatingPower = 16.853 * dOverTemperature + 10.246
                    End Select
            End Select
            Return dHeatingPower
        End Function
        ''' <summary>
        ''' Same structure as the synthetic resin table, with ceramic coefficients that are slightly
        ''' lower at each diameter and spacing.
        ''' </summary>
        Public Shared Function Calculate_HeatingPower_Industrial_Wet_Ceramic(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double) As Double
            Dim dHeatingPower As Double = 0
            Select Case CInt(p_Diameter)
                Case 20
                    Select Case CInt(p_dPipedist)
                        Case 200 ' From formula
                            dHeatingPower = 18.108 * dOverTemperature + 11.829
                        Case 250 ' From formula
                            dHeatingPower = 16.081 * dOverTemperature + 10.107
                        Case 300 ' From formula
                            dHeatingPower = 14.492 * dOverTemperature + 8.9772
                    End Select
                Case 25
                    Select Case CInt(p_dPipedist)
                        Case 200 ' From formula
                            dHeatingPower = 18.933 * dOverTemperature + 12.349
                        Case 250 ' From formula
                            dHeatingPower = 17.37 * dOverTemperature + 11.194
                        Case 300 ' From formula
                            dHeatingPower = 15.439 * dOverTemperature + 9.7598
                    End Select
            End Select
            Return dHeatingPower
        End Function
        ''' <summary>
        ''' Screed coefficients. The larger diameter and the tighter spacing both give higher slopes
        ''' and intercepts, as in the other two tables.
        ''' </summary>
        Public Shared Function Calculate_HeatingPower_Industrial_Wet_Estrich(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double) As Double
            Dim dHeatingPower As Double = 0
            Select Case CInt(p_Diameter)
                Case 20
                    Select Case CInt(p_dPipedist)
                        Case 200 ' From formula
                            dHeatingPower = 19.955 * dOverTemperature + 12.902
                        Case 250 ' From formula
                            dHeatingPower = 17.51 * dOverTemperature + 10.961
                        Case 300 ' From formula
                            dHeatingPower = 15.664 * dOverTemperature + 9.6343
                    End Select
                Case 25
                    Select Case CInt(p_dPipedist)
                        Case 200 ' From formula
                            dHeatingPower = 21.081 * dOverTemperature + 13.324
                        Case 250 ' From formula
                            dHeatingPower = 19.162 * dOverTemperature + 12.088
                        Case 300 ' From formula
                            dHeatingPower = 16.786 * dOverTemperature + 10.424
                    End Select
            End Select
            Return dHeatingPower
        End Function
        ''' <summary>
        ''' Surface temperature from the same validated, transformed over-temperature, rounded to
        ''' two decimals; rejected inputs return 0, and area plays no part.
        ''' </summary>
        Public Shared Function CalcSurfaceTemperature(ByVal p_dPipedist As Double, ByVal p_eFlooringType As eFloorHeatingFlooringType_Wet, ByVal p_Diameter As Double,
                                                      ByVal p_Supplytemp As Double, ByVal p_Returntemp As Double, ByVal p_Roomtemp As Double) As Double
            Dim dSurfaceTemperature As Double = 0

            If (CheckInputParameters(p_dPipedist, p_eFlooringType, p_Diameter) = False) Then Return dSurfaceTemperature

            ' Calculate Overtemperature
            Dim dOverTemperature As Double = Calculate_OverTemperature(p_Supplytemp, p_Returntemp, p_Roomtemp)
            ' With 1.566 and screed at diameter 20 and spacing 200, the result is 2.35 × 1.566 +
            ' 20.4 ≈ 24.08.
            dOverTemperature = Transform_OverTemperature(dOverTemperature)

            Select Case p_eFlooringType
                Case eFloorHeatingFlooringType_Wet.SyntheticResin
                    dSurfaceTemperature = Calculate_SurfaceTemperature_Industrial_Wet_SyntheticResin(dOverTemperature, p_Diameter, p_dPipedist)
                Case eFloorHeatingFlooringType_Wet.Ceramic
                    dSurfaceTemperature = Calculate_SurfaceTemperature_Industrial_Wet_Ceramic(dOverTemperature, p_Diameter, p_dPipedist)
                Case eFloorHeatingFlooringType_Wet.Estrich
                    dSurfaceTemperature = Calculate_SurfaceTemperature_Industrial_Wet_Estrich(dOverTemperature, p_Diameter, p_dPipedist)
            End Select
            Return Math.Round(dSurfaceTemperature, 2)
        End Function
        ''' <summary>
        ''' Linear surface temperature formulas. Intercepts near 20 mean the surface stays close to
        ''' 20 when the transformed over-temperature is near 0; a pair not matched here gives 0.
        ''' </summary>
        Public Shared Function Calculate_SurfaceTemperature_Industrial_Wet_SyntheticResin(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double) As Double
            Dim dSurfaceTemperature As Double = 0
            Select Case CInt(p_Diameter)
                Case 20
                    Select Case CInt(p_dPipedist)
                        Case 200 ' From formula
                            dSurfaceTemperature = 2.335 * dOverTemperature + 20.42
                        Case 250 ' From formula
                            dSurfaceTemperature = 2.0 * dOverTemperature + 20.037
                        Case 300 ' From formula
                            dSurfaceTemperature = 1.775 * dOverTemperature + 19.64
                    End Select
                Case 25
                    Select Case CInt(p_dPipedist)
                        Case 200 ' From formula
                            dSurfaceTemperature = 2.43 * dOverTemperature + 20.523
                        Case 250 ' From formula
                            dSurfaceTemperature = 2.135 * dOverTemperature + 20.25
                        Case 300 ' From formula
                            dSurfaceTemperature = 1.83 * dOverTemperature + 19.863
                    End Select
            End Select
            Return dSurfaceTemperature
        End Function
        ''' <summary>
        ''' Ceramic surface temperature table, keyed by diameter and spacing in the same way as the
        ''' other two.
        ''' </summary>
        Public Shared Function Calculate_SurfaceTemperature_Industrial_Wet_Ceramic(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double) As Double
            Dim dSurfaceTemperature As Double = 0
            Select Case CInt(p_Diameter)
                Case 20
                    Select Case CInt(p_dPipedist)
                        Case 200 ' From formula
                            dSurfaceTemperature = 2.19 * dOverTemperature + 20.317
                        Case 250 ' From formula
                            dSurfaceTemperature = 1.915 * dOverTemperature + 19.997
                        Case 300 ' From formula
                            dSurfaceTemperature = 1.65 * dOverTemperature + 19.73
                    End Select
                Case 25
                    Select Case CInt(p_dPipedist)
                        Case 200 ' From formula
                            dSurfaceTemperature = 2.26 * dOverTemperature + 20.437
                        Case 250 ' From formula
                            dSurfaceTemperature = 2.05 * dOverTemperature + 20.177
                        Case 300 ' From formula
                            dSurfaceTemperature = 1.795 * dOverTemperature + 19.84
                    End Select
            End Select
            Return dSurfaceTemperature
        End Function
        ''' <summary>
        ''' Screed surface temperature table; a combination outside 20/25 and 200/250/300 gives 0.
        ''' </summary>
        Public Shared Function Calculate_SurfaceTemperature_Industrial_Wet_Estrich(ByVal dOverTemperature As Double, ByVal p_Diameter As Double, ByVal p_dPipedist As Double) As Double
            Dim dSurfaceTemperature As Double = 0
            Select Case CInt(p_Diameter)
                Case 20
                    Select Case CInt(p_dPipedist)
                        Case 200 ' From formula
                            dSurfaceTemperature = 2.35 * dOverTemperature + 20.4
                        Case 250 ' From formula
                            dSurfaceTemperature = 2.0 * dOverTemperature + 20.027
                        Case 300 ' From formula
                            dSurfaceTemperature = 1.74 * dOverTemperature + 19.717
                    End Select
                Case 25
                    Select Case CInt(p_dPipedist)
                        Case 200 ' From formula
                            dSurfaceTemperature = 2.42 * dOverTemperature + 20.55
                        Case 250 ' From formula
                            dSurfaceTemperature = 2.15 * dOverTemperature + 20.217
                        Case 300 ' From formula
                            dSurfaceTemperature = 1.84 * dOverTemperature + 19.857
                    End Select
            End Select
            Return dSurfaceTemperature
        End Function
    End Class
End Namespace
