' Collects the inputs for a soil-bedded industrial floor heating system and shows, live, the
' heating power, the power per area, the average surface temperature and the pipe length. Shared
' fields keep the last accepted inputs for the life of the process. FillCtrls restores them into
' the controls, and SaveParameters writes them back after an OK close passes validation. Each
' change to a calculation input reruns ValueChanged, which reads the control text, calls the
' FloorHeating_Industrial_Soil routines and writes rounded results. Callers must call Initialize
' before showing the form, because the constructor leaves the inputs empty.
Option Compare Text
Public Class IndustrialFloorHeatingForm_Soil

	''' <summary>
	''' Shared means these values survive from one dialog instance to the next. SaveParameters is
	''' their only writer, so values are remembered only after an accepted OK close.
	''' </summary>
	Protected Shared m_SaveFamily As Int32 = 0
	''' <summary>
	''' Holds the diameter combo's Text rather than an item value, so it is a string unlike the
	''' other combo fields.
	''' </summary>
	Protected Shared m_SavePipeDiameter As String
	Protected Shared m_SaveBasePipeDiameter As Int32 = 0
    Protected Shared m_SavePipeDistance As Int32 = 0
	Protected Shared m_SaveWindSpeed As Int32 = 0
    Protected Shared m_SaveSoilType As Int32 = 0
	Protected Shared m_SaveSupplyTemp As Double
	Protected Shared m_SaveReturnTemp As Double
	Protected Shared m_SaveWinterTemp As Double = 0.0
    ''' <summary>
    ''' Default of 4.0 is shown until the first accepted save replaces it.
    ''' </summary>
    Protected Shared m_SaveBasePipeMaxDistFromActArea As Double = 4.0
    Protected Shared m_SaveFontSize As Double = 125.0
	''' <summary>
	''' Stays True until the first accepted OK close. While True, FillCtrls takes temperatures from
	''' the project defaults; after that it takes the values the user last accepted.
	''' </summary>
	Protected Shared m_InitTempFromPrj As Boolean = True
	Protected m_Area As Double = 0.0
	Protected m_BasePipeMaxDistFromActArea As Double = 0.0

	''' <summary>
	''' Only builds the designer controls; no lists, values or labels exist until Initialize runs.
	''' </summary>
	Public Sub New()
		' This call is required by the Windows Form Designer.
		InitializeComponent()
		' Add any initialization after the InitializeComponent() call.
	End Sub

	Public Property Family() As Int32
		Get
			Return FormSupport.GetComboValueInt(FamilyComboBox)
		End Get
		Set(ByVal value As Int32)
			FormSupport.SetComboValue(FamilyComboBox, value)
		End Set
	End Property

	''' <summary>
	''' Returns the combo's visible text rather than a selected item's value, so it can hold text
	''' that matches no item.
	''' </summary>
	Public Property Diameter() As String
		Get
			Try
				Return DiameterComboBox.Text
			Catch
				Return Nothing
			End Try
		End Get
		Set(ByVal value As String)
			DiameterComboBox.Text = value
		End Set
    End Property

    Public Property BasePipeDiameter() As Int32
        Get
            Return FormSupport.GetComboValueInt(BasePipeDiameterComboBox)
        End Get
        Set(ByVal value As Int32)
            FormSupport.SetComboValue(BasePipeDiameterComboBox, value)
        End Set
    End Property

    Public Property PipeDistance() As Int32
        Get
            Return FormSupport.GetComboValueInt(PipeDistanceComboBox)
        End Get
        Set(ByVal value As Int32)
            FormSupport.SetComboValue(PipeDistanceComboBox, value)
        End Set
    End Property

    Public Property WindSpeed() As Int32
		Get
			Return FormSupport.GetComboValueInt(WindSpeedComboBox)
		End Get
        Set(ByVal value As Int32)
            FormSupport.SetComboValue(WindSpeedComboBox, value)
        End Set
    End Property

    Public Property SoilType() As Int32
        Get
            Return FormSupport.GetComboValueInt(SoilTypeComboBox)
        End Get
        Set(ByVal value As Int32)
            FormSupport.SetComboValue(SoilTypeComboBox, value)
        End Set
    End Property

	Public Property Area() As Double
		Get
			Try
				Return FormSupport.ToDouble(AreaTextBox.Text)
			Catch
				Return Nothing
			End Try
		End Get
		Set(ByVal value As Double)
			AreaTextBox.Text = value.ToString
		End Set
    End Property

    Public Property BasePipeMaxDistFromActArea() As Double
        Get
            Try
                Return FormSupport.ToDouble(BasePipeMaxDistFromActAreaTextBox.Text)
            Catch
                Return Nothing
            End Try
        End Get
        Set(ByVal value As Double)
            BasePipeMaxDistFromActAreaTextBox.Text = value.ToString
        End Set
    End Property

    Public Property SupplyTemp() As Double
		Get
			Try
				Return FormSupport.ToDouble(SupplyTempTextBox.Text)
			Catch
				Return Nothing
			End Try
		End Get
		Set(ByVal value As Double)
			SupplyTempTextBox.Text = value.ToString
		End Set
	End Property

	Public Property ReturnTemp() As Double
		Get
			Try
				Return FormSupport.ToDouble(ReturnTempTextBox.Text)
			Catch
				Return Nothing
			End Try
		End Get
		Set(ByVal value As Double)
			ReturnTempTextBox.Text = value.ToString
		End Set
	End Property

	Public Property WinterTemp() As Double
		Get
			Try
				Return FormSupport.ToDouble(WinterTempTextBox.Text)
			Catch
				Return Nothing
			End Try
		End Get
		Set(ByVal value As Double)
			WinterTempTextBox.Text = value.ToString
		End Set
	End Property
	''' <summary>
	''' Reads back the text that ValueChanged wrote, so it shows the last successful calculation or
	''' reflects the cleared, empty state.
	''' </summary>
	Public ReadOnly Property HeatingPower() As Double
		Get
			Try
				Return FormSupport.ToDouble(HeatingPowerTextBox.Text)
			Catch
				Return Nothing
			End Try
		End Get
	End Property

	Public ReadOnly Property HeatingPowerPerArea() As Double
		Get
			Try
				Return FormSupport.ToDouble(HeatingPowerPerAreaTextBox.Text)
			Catch
				Return Nothing
			End Try
		End Get
	End Property

	Public ReadOnly Property AverageTemperature() As Double
		Get
			Try
				Return FormSupport.ToDouble(AverageTemperatureTextBox.Text)
			Catch
				Return Nothing
			End Try
		End Get
	End Property
	''' <summary>
	''' Only stored and restored here; no calculation in this form uses it.
	''' </summary>
	Public Property FontSize() As Double
		Get
			Try
				Return FormSupport.ToDouble(FontSizeTextBox.Text)
			Catch
				Return Nothing
			End Try
		End Get
		Set(ByVal value As Double)
			FontSizeTextBox.Text = value.ToString
		End Set
	End Property

	''' <summary>
	''' Order matters. FillCtrls must run before ValueChanged so the inputs exist. Text setters in
	''' FillCtrls fire TextChanged, so ValueChanged may already run on partly filled controls; the
	''' final call computes on the complete set.
	''' </summary>
	Public Sub Initialize()
		FillCtrls()
		FillLabelText()
		ValueChanged()
	End Sub

	Protected Sub IndustrialFloorHeatingForm_Soil_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		' Cancel or any other result closes without validating or saving, so edits made in that
		' session are discarded.
		If DialogResult <> Windows.Forms.DialogResult.OK Then Exit Sub

		ErrorProvider.Clear()
		' Only a supply below return is rejected; equal values pass. For example, supply 40 with
		' return 45 blocks the close. Because the getters read unparsable text as 0, an empty
		' supply with return 30 also blocks it.
		If SupplyTemp < ReturnTemp Then
			ErrorProvider.SetError(ReturnTempTextBox, "Return temperature must be lower then supply temperature!")
			ReturnTempTextBox.Select()
			e.Cancel = True
		End If
		' Saving happens only when the close was not cancelled above, so rejected values never
		' reach the shared fields.
		If Not e.Cancel Then
			SaveParameters()
			' From now on, new dialogs restore the user's accepted temperatures instead of
			' reloading the project defaults.
			m_InitTempFromPrj = False
		End If
	End Sub

	Protected Sub FillLabelText()
        Text = "Soil heating system"
		FamilyLabel.Text = "Family:"
		DiameterLabel.Text = "Diameter:"
        BasePipeDiameterLabel.Text = "Base pipe diameter"
        PipeDistanceLabel.Text = "Pipe distance:"
		WindSpeedLabel.Text = "Wind speed"
		SoilTypeLabel.Text = "Flooring type:"
		SupplyTempLabel.Text = "Supply temperature:"
		ReturnTempLabel.Text = "Return temperature:"
		WinterTempLabel.Text = "Outdoor desing temperature"
		AreaLabel.Text = "Area:"
		PipeLengthLabel.Text = "Pipe length:"
        BasePipeMaxDistFromActAreaLabel.Text = "Base pipe max. distance"
		HeatingPowerLabel.Text = "Heating power:"
		HeatingPowerPerAreaLabel.Text = "Heating power per area:"
		AverageTemperatureLabel.Text = "Average surface temperature:"
        FontSizeLabel.Text = "Font size:"
		CancelBtn.Text = "Cancel"
	End Sub

	Protected Sub FillCtrls()
		' The family list comes from FormSupport; the saved family id is then selected. It is 0
		' before any save.
		FormSupport.FillComboBox(FamilyComboBox, "floorheatingpipe_0", "familyid", "family", True)
		Family = m_SaveFamily
		' The diameter, base pipe, distance, wind and soil lists are fixed here and do not depend
		' on the chosen family.
		FillDiameterComboBox()
        FillBasePipeDiameter()
        FillPipeDistance()
		FillWindSpeed()
        FillSoilType()
		' Temperatures are the only inputs that switch source, depending on m_InitTempFromPrj.
		If m_InitTempFromPrj Then
			FillTemperature()
		Else
			SupplyTemp = m_SaveSupplyTemp
			ReturnTemp = m_SaveReturnTemp
			WinterTemp = m_SaveWinterTemp
		End If
		' Font size and base pipe distance are always taken from the shared fields, including
		' their initial defaults of 125 and 4.0.
		FontSize = m_SaveFontSize
		BasePipeMaxDistFromActArea = m_SaveBasePipeMaxDistFromActArea
	End Sub

	Protected Sub FillDiameterComboBox()
		DiameterComboBox.Items.Clear()
        Dim cmbObject As Object = New ComboItem(20, "20")
        DiameterComboBox.Items.Add(cmbObject)
        cmbObject = New ComboItem(25, "25")
        DiameterComboBox.Items.Add(cmbObject)
		' m_SavePipeDiameter holds the combo's Text (see SaveParameters). Val reads an empty or
		' non-numeric string as 0, which selects no item.
		FormSupport.SetComboValue(DiameterComboBox, CInt(Val(m_SavePipeDiameter)))
	End Sub

	''' <summary>
	''' Only two wind speeds are offered. The initial saved value of 0 matches neither, so no item
	''' is preselected until a save.
	''' </summary>
	Protected Sub FillWindSpeed()
		WindSpeedComboBox.Items.Clear()
		Dim cmbObject As Object = New ComboItem(3, "3")
		WindSpeedComboBox.Items.Add(cmbObject)
		cmbObject = New ComboItem(15, "15")
		WindSpeedComboBox.Items.Add(cmbObject)
		FormSupport.SetComboValue(WindSpeedComboBox, m_SaveWindSpeed)
	End Sub

    ''' <summary>
    ''' The saved value of 0 matches none of these items, so nothing is selected on first use.
    ''' </summary>
    Protected Sub FillBasePipeDiameter()
        BasePipeDiameterComboBox.Items.Clear()
        Dim cmbObject As Object = New ComboItem(110, "110")
        BasePipeDiameterComboBox.Items.Add(cmbObject)
        cmbObject = New ComboItem(125, "125")
        BasePipeDiameterComboBox.Items.Add(cmbObject)
        cmbObject = New ComboItem(160, "160")
        BasePipeDiameterComboBox.Items.Add(cmbObject)
        cmbObject = New ComboItem(200, "200")
        BasePipeDiameterComboBox.Items.Add(cmbObject)
        FormSupport.SetComboValue(BasePipeDiameterComboBox, m_SaveBasePipeDiameter)
    End Sub

    Private Sub FillPipeDistance()
        PipeDistanceComboBox.Items.Clear()
        Dim cmbObject As Object = New ComboItem(200, "200")
        PipeDistanceComboBox.Items.Add(cmbObject)
        cmbObject = New ComboItem(250, "250")
        PipeDistanceComboBox.Items.Add(cmbObject)
        cmbObject = New ComboItem(300, "300")
        PipeDistanceComboBox.Items.Add(cmbObject)
        FormSupport.SetComboValue(PipeDistanceComboBox, m_SavePipeDistance)
    End Sub

    Private Sub FillSoilType()
        SoilTypeComboBox.Items.Clear()
        ' Item values are the enum members, so SoilType and ValueChanged can cast the combo value
        ' straight back to the enum.
        Dim cmbObject As Object = New ComboItem(Objects.FloorHeating_Industrial_Soil.eFloorHeatingFlooringType_Soil.Sand, "Sand")
        SoilTypeComboBox.Items.Add(cmbObject)
        cmbObject = New ComboItem(Objects.FloorHeating_Industrial_Soil.eFloorHeatingFlooringType_Soil.Mixed, "Mixed soil")
        SoilTypeComboBox.Items.Add(cmbObject)
        cmbObject = New ComboItem(Objects.FloorHeating_Industrial_Soil.eFloorHeatingFlooringType_Soil.GermanStandard, "German standard")
        SoilTypeComboBox.Items.Add(cmbObject)
        FormSupport.SetComboValue(SoilTypeComboBox, CType(m_SaveSoilType, Objects.FloorHeating_Industrial_Soil.eFloorHeatingFlooringType_Soil))
    End Sub

    ''' <summary>
    ''' Pulls the current project defaults from shared members of FloorHeating_Industrial_Soil.
    ''' </summary>
    Protected Sub FillTemperature()
        SupplyTemp = Objects.FloorHeating_Industrial_Soil.GetSupplyTemperature
        ReturnTemp = Objects.FloorHeating_Industrial_Soil.GetReturnTemperature
        WinterTemp = Objects.FloorHeating_Industrial_Soil.GetWinterTemperature
    End Sub

    ''' <summary>
    ''' Clears every output first, so an early exit or a failed calculation leaves the fields blank
    ''' rather than showing stale results.
    ''' </summary>
    Protected Overridable Sub ValueChanged()
        HeatingPowerTextBox.Text = ""
        HeatingPowerPerAreaTextBox.Text = ""
        AverageTemperatureTextBox.Text = ""
        PipeLengthTextBox.Text = ""
        Try
            ' Pipe distance is parsed from the combo text and diameter is converted from the combo
            ' text, while wind speed and soil type use the item values.
            Dim pipeDistanceValue As Double = FormSupport.ToDouble(PipeDistanceComboBox.Text)
            Dim diameterValue As Double = Drawing.DrawingManager.GetDiameterNum(DiameterComboBox.Text)
            Dim windSpeedValue As Double = FormSupport.GetComboValueInt(WindSpeedComboBox)
            Dim soilTypeValue As Objects.FloorHeating_Industrial_Soil.eFloorHeatingFlooringType_Soil = CType(FormSupport.GetComboValueInt(SoilTypeComboBox), Objects.FloorHeating_Industrial_Soil.eFloorHeatingFlooringType_Soil)
            Dim supplyTempValue As Double = FormSupport.ToDouble(SupplyTempTextBox.Text)
            Dim returnTempValue As Double = FormSupport.ToDouble(ReturnTempTextBox.Text)
            Dim winterTempValue As Double = FormSupport.ToDouble(WinterTempTextBox.Text)
            Dim areaValue As Double = FormSupport.ToDouble(AreaTextBox.Text)
            Dim power As Double = 0
            power = Objects.FloorHeating_Industrial_Soil.Calculate_HeatingPower_Industrial_Soil(areaValue, pipeDistanceValue, soilTypeValue, windSpeedValue, diameterValue, supplyTempValue, returnTempValue, winterTempValue)
            ' A result is shown only when power and area are both nonzero and not NaN. For
            ' example, an area of "0" exits here and leaves all four outputs blank.
            If power = 0 OrElse Double.IsNaN(power) OrElse areaValue = 0 OrElse Double.IsNaN(areaValue) Then Exit Sub
            ' Pipe length depends only on area and spacing, with the panel type left at NotSet.
            PipeLengthTextBox.Text = Math.Round(Objects.FloorHeating.CalculatePipeLength(areaValue, pipeDistanceValue, DryField.PanelTypeEnum.NotSet), 2).ToString
            HeatingPowerTextBox.Text = Math.Round(power, 2).ToString
            ' Power per area is rounded before it feeds the surface temperature. For example,
            ' 123.456 becomes 123.46, and that rounded value is what the temperature uses.
            Dim powerPerArea As Double = Math.Round(Objects.FloorHeating_Industrial_Soil.CalcHeatingPowerPerArea(power, areaValue), 2)
            HeatingPowerPerAreaTextBox.Text = powerPerArea.ToString
            AverageTemperatureTextBox.Text = Math.Round(Objects.FloorHeating_Industrial_Soil.Calculate_SurfaceTemperature_Industrial_Soil(powerPerArea, windSpeedValue, winterTempValue), 2).ToString
        Catch ex As Exception
            HeatingPowerTextBox.Text = ""
            HeatingPowerPerAreaTextBox.Text = ""
            AverageTemperatureTextBox.Text = ""
            PipeLengthTextBox.Text = ""
            Exit Sub
        End Try
    End Sub

	''' <summary>
	''' Reads through the properties, so a text box that fails to parse is stored as 0.
	''' </summary>
	Protected Sub SaveParameters()
		m_SaveFamily = Family
		m_SavePipeDiameter = Diameter
        m_SaveBasePipeDiameter = BasePipeDiameter
		m_SavePipeDistance = PipeDistance
		m_SaveWindSpeed = WindSpeed
		m_SaveSoilType = SoilType
        m_SaveBasePipeMaxDistFromActArea = BasePipeMaxDistFromActArea
        m_SaveSupplyTemp = SupplyTemp
		m_SaveReturnTemp = ReturnTemp
		m_SaveWinterTemp = WinterTemp
		m_SaveFontSize = FontSize
	End Sub

	''' <summary>
	''' Each calculation input has a handler like this one that recomputes the results. Family, base
	''' pipe diameter, base pipe distance and font size have none here and do not feed the
	''' calculation.
	''' </summary>
	Private Sub DiameterComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DiameterComboBox.SelectedIndexChanged
		ValueChanged()
	End Sub
    Private Sub PipeDistanceComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PipeDistanceComboBox.SelectedIndexChanged
        ValueChanged()
    End Sub
	Private Sub WindSpeedComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WindSpeedComboBox.SelectedIndexChanged
		ValueChanged()
	End Sub
    Private Sub SoilTypeComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SoilTypeComboBox.SelectedIndexChanged
        ValueChanged()
    End Sub
	Private Sub SupplyTempTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SupplyTempTextBox.TextChanged
		ValueChanged()
	End Sub
	Private Sub ReturnTempTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReturnTempTextBox.TextChanged
		ValueChanged()
	End Sub
	Private Sub WinterTempTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WinterTempTextBox.TextChanged
		ValueChanged()
	End Sub
	Private Sub AreaTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AreaTextBox.TextChanged
		ValueChanged()
	End Sub
End Class
