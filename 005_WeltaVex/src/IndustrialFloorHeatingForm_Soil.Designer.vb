<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IndustrialFloorHeatingForm_Soil
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
		Me.FamilyComboBox = New System.Windows.Forms.ComboBox
		Me.FamilyLabel = New System.Windows.Forms.Label
		Me.DiameterComboBox = New System.Windows.Forms.ComboBox
		Me.DiameterLabel = New System.Windows.Forms.Label
		Me.DiameterUnit = New System.Windows.Forms.Label
		Me.BasePipeDiameterLabel = New System.Windows.Forms.Label
		Me.BasePipeDiameterComboBox = New System.Windows.Forms.ComboBox
		Me.BasePipeDiameterUnit = New System.Windows.Forms.Label
		Me.PipeDistanceLabel = New System.Windows.Forms.Label
		Me.PipeDistanceComboBox = New System.Windows.Forms.ComboBox
		Me.PipeDistanceUnit = New System.Windows.Forms.Label
		Me.WindSpeedLabel = New System.Windows.Forms.Label
		Me.WindSpeedComboBox = New System.Windows.Forms.ComboBox
		Me.WindSpeedLabelUnit = New System.Windows.Forms.Label
		Me.SoilTypeLabel = New System.Windows.Forms.Label
		Me.SoilTypeComboBox = New System.Windows.Forms.ComboBox
		Me.ReturnTempLabel = New System.Windows.Forms.Label
		Me.ReturnTempTextBox = New System.Windows.Forms.TextBox
		Me.ReturnTempUnit = New System.Windows.Forms.Label
		Me.SupplyTempLabel = New System.Windows.Forms.Label
		Me.SupplyTempTextBox = New System.Windows.Forms.TextBox
		Me.SupplyTempUnit = New System.Windows.Forms.Label
		Me.WinterTempTextBox = New System.Windows.Forms.TextBox
		Me.WinterTempLabel = New System.Windows.Forms.Label
		Me.WinterTempUnit = New System.Windows.Forms.Label
		Me.AreaLabel = New System.Windows.Forms.Label
		Me.AreaTextBox = New System.Windows.Forms.TextBox
		Me.AreaUnit = New System.Windows.Forms.Label
		Me.PipeLengthLabel = New System.Windows.Forms.Label
		Me.PipeLengthTextBox = New System.Windows.Forms.TextBox
		Me.PipeLengthUnit = New System.Windows.Forms.Label
		Me.BasePipeMaxDistFromActAreaLabel = New System.Windows.Forms.Label
		Me.BasePipeMaxDistFromActAreaTextBox = New System.Windows.Forms.TextBox
		Me.BasePipeMaxDistFromActAreaUnit = New System.Windows.Forms.Label
		Me.HeatingPowerLabel = New System.Windows.Forms.Label
		Me.HeatingPowerTextBox = New System.Windows.Forms.TextBox
		Me.HeatingPowerUnit = New System.Windows.Forms.Label
		Me.HeatingPowerPerAreaLabel = New System.Windows.Forms.Label
		Me.HeatingPowerPerAreaTextBox = New System.Windows.Forms.TextBox
		Me.HeatingPowerPerAreaUnit = New System.Windows.Forms.Label
		Me.AverageTemperatureLabel = New System.Windows.Forms.Label
		Me.AverageTemperatureTextBox = New System.Windows.Forms.TextBox
		Me.AverageTemperatureUnit = New System.Windows.Forms.Label
		Me.FontSizeTextBox = New System.Windows.Forms.TextBox
		Me.FontSizeLabel = New System.Windows.Forms.Label
		Me.FontSizeUnit = New System.Windows.Forms.Label
		Me.OkButton = New System.Windows.Forms.Button
		Me.CancelBtn = New System.Windows.Forms.Button
		CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'ErrorProvider
		'
		Me.ErrorProvider.ContainerControl = Me
		'
		'FamilyComboBox
		'
		Me.FamilyComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.FamilyComboBox.FormattingEnabled = True
		Me.FamilyComboBox.Location = New System.Drawing.Point(205, 15)
		Me.FamilyComboBox.Margin = New System.Windows.Forms.Padding(4)
		Me.FamilyComboBox.Name = "FamilyComboBox"
		Me.FamilyComboBox.Size = New System.Drawing.Size(153, 24)
		Me.FamilyComboBox.TabIndex = 1
		'
		'FamilyLabel
		'
		Me.FamilyLabel.AutoSize = True
		Me.FamilyLabel.Location = New System.Drawing.Point(16, 18)
		Me.FamilyLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.FamilyLabel.Name = "FamilyLabel"
		Me.FamilyLabel.Size = New System.Drawing.Size(48, 17)
		Me.FamilyLabel.TabIndex = 0
		Me.FamilyLabel.Text = "Family"
		'
		'DiameterComboBox
		'
		Me.DiameterComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.DiameterComboBox.FormattingEnabled = True
		Me.DiameterComboBox.Items.AddRange(New Object() {"16", "18", "20"})
		Me.DiameterComboBox.Location = New System.Drawing.Point(205, 48)
		Me.DiameterComboBox.Margin = New System.Windows.Forms.Padding(4)
		Me.DiameterComboBox.Name = "DiameterComboBox"
		Me.DiameterComboBox.Size = New System.Drawing.Size(153, 24)
		Me.DiameterComboBox.TabIndex = 3
		'
		'DiameterLabel
		'
		Me.DiameterLabel.AutoSize = True
		Me.DiameterLabel.Location = New System.Drawing.Point(16, 52)
		Me.DiameterLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.DiameterLabel.Name = "DiameterLabel"
		Me.DiameterLabel.Size = New System.Drawing.Size(65, 17)
		Me.DiameterLabel.TabIndex = 2
		Me.DiameterLabel.Text = "Diameter"
		'
		'DiameterUnit
		'
		Me.DiameterUnit.AutoSize = True
		Me.DiameterUnit.Location = New System.Drawing.Point(368, 52)
		Me.DiameterUnit.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.DiameterUnit.Name = "DiameterUnit"
		Me.DiameterUnit.Size = New System.Drawing.Size(30, 17)
		Me.DiameterUnit.TabIndex = 4
		Me.DiameterUnit.Text = "mm"
		'
		'BasePipeDiameterLabel
		'
		Me.BasePipeDiameterLabel.AutoSize = True
		Me.BasePipeDiameterLabel.Location = New System.Drawing.Point(16, 85)
		Me.BasePipeDiameterLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.BasePipeDiameterLabel.Name = "BasePipeDiameterLabel"
		Me.BasePipeDiameterLabel.Size = New System.Drawing.Size(160, 17)
		Me.BasePipeDiameterLabel.TabIndex = 5
		Me.BasePipeDiameterLabel.Text = "BasePipeDiameterLabel"
		'
		'BasePipeDiameterComboBox
		'
		Me.BasePipeDiameterComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.BasePipeDiameterComboBox.FormattingEnabled = True
		Me.BasePipeDiameterComboBox.Location = New System.Drawing.Point(205, 81)
		Me.BasePipeDiameterComboBox.Margin = New System.Windows.Forms.Padding(4)
		Me.BasePipeDiameterComboBox.Name = "BasePipeDiameterComboBox"
		Me.BasePipeDiameterComboBox.Size = New System.Drawing.Size(153, 24)
		Me.BasePipeDiameterComboBox.TabIndex = 6
		'
		'BasePipeDiameterUnit
		'
		Me.BasePipeDiameterUnit.AutoSize = True
		Me.BasePipeDiameterUnit.Location = New System.Drawing.Point(368, 85)
		Me.BasePipeDiameterUnit.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.BasePipeDiameterUnit.Name = "BasePipeDiameterUnit"
		Me.BasePipeDiameterUnit.Size = New System.Drawing.Size(30, 17)
		Me.BasePipeDiameterUnit.TabIndex = 7
		Me.BasePipeDiameterUnit.Text = "mm"
		'
		'PipeDistanceLabel
		'
		Me.PipeDistanceLabel.AutoSize = True
		Me.PipeDistanceLabel.Location = New System.Drawing.Point(16, 118)
		Me.PipeDistanceLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.PipeDistanceLabel.Name = "PipeDistanceLabel"
		Me.PipeDistanceLabel.Size = New System.Drawing.Size(93, 17)
		Me.PipeDistanceLabel.TabIndex = 8
		Me.PipeDistanceLabel.Text = "Pipe distance"
		'
		'PipeDistanceComboBox
		'
		Me.PipeDistanceComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.PipeDistanceComboBox.FormattingEnabled = True
		Me.PipeDistanceComboBox.Items.AddRange(New Object() {"100", "150", "200", "250"})
		Me.PipeDistanceComboBox.Location = New System.Drawing.Point(205, 114)
		Me.PipeDistanceComboBox.Margin = New System.Windows.Forms.Padding(4)
		Me.PipeDistanceComboBox.Name = "PipeDistanceComboBox"
		Me.PipeDistanceComboBox.Size = New System.Drawing.Size(153, 24)
		Me.PipeDistanceComboBox.TabIndex = 9
		'
		'PipeDistanceUnit
		'
		Me.PipeDistanceUnit.AutoSize = True
		Me.PipeDistanceUnit.Location = New System.Drawing.Point(368, 118)
		Me.PipeDistanceUnit.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.PipeDistanceUnit.Name = "PipeDistanceUnit"
		Me.PipeDistanceUnit.Size = New System.Drawing.Size(30, 17)
		Me.PipeDistanceUnit.TabIndex = 10
		Me.PipeDistanceUnit.Text = "mm"
		'
		'WindSpeedLabel
		'
		Me.WindSpeedLabel.AutoSize = True
		Me.WindSpeedLabel.Location = New System.Drawing.Point(16, 151)
		Me.WindSpeedLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.WindSpeedLabel.Name = "WindSpeedLabel"
		Me.WindSpeedLabel.Size = New System.Drawing.Size(81, 17)
		Me.WindSpeedLabel.TabIndex = 11
		Me.WindSpeedLabel.Text = "WindSpeed"
		'
		'WindSpeedComboBox
		'
		Me.WindSpeedComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.WindSpeedComboBox.FormattingEnabled = True
		Me.WindSpeedComboBox.Items.AddRange(New Object() {"3", "15"})
		Me.WindSpeedComboBox.Location = New System.Drawing.Point(205, 148)
		Me.WindSpeedComboBox.Margin = New System.Windows.Forms.Padding(4)
		Me.WindSpeedComboBox.Name = "WindSpeedComboBox"
		Me.WindSpeedComboBox.Size = New System.Drawing.Size(153, 24)
		Me.WindSpeedComboBox.TabIndex = 12
		'
		'WindSpeedLabelUnit
		'
		Me.WindSpeedLabelUnit.AutoSize = True
		Me.WindSpeedLabelUnit.Location = New System.Drawing.Point(368, 151)
		Me.WindSpeedLabelUnit.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.WindSpeedLabelUnit.Name = "WindSpeedLabelUnit"
		Me.WindSpeedLabelUnit.Size = New System.Drawing.Size(30, 17)
		Me.WindSpeedLabelUnit.TabIndex = 13
		Me.WindSpeedLabelUnit.Text = "m/s"
		'
		'SoilTypeLabel
		'
		Me.SoilTypeLabel.AutoSize = True
		Me.SoilTypeLabel.Location = New System.Drawing.Point(16, 185)
		Me.SoilTypeLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.SoilTypeLabel.Name = "SoilTypeLabel"
		Me.SoilTypeLabel.Size = New System.Drawing.Size(98, 17)
		Me.SoilTypeLabel.TabIndex = 14
		Me.SoilTypeLabel.Text = "SoilTypeLabel"
		'
		'SoilTypeComboBox
		'
		Me.SoilTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.SoilTypeComboBox.FormattingEnabled = True
		Me.SoilTypeComboBox.Location = New System.Drawing.Point(205, 181)
		Me.SoilTypeComboBox.Margin = New System.Windows.Forms.Padding(4)
		Me.SoilTypeComboBox.Name = "SoilTypeComboBox"
		Me.SoilTypeComboBox.Size = New System.Drawing.Size(153, 24)
		Me.SoilTypeComboBox.TabIndex = 15
		'
		'ReturnTempLabel
		'
		Me.ReturnTempLabel.AutoSize = True
		Me.ReturnTempLabel.Location = New System.Drawing.Point(16, 254)
		Me.ReturnTempLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.ReturnTempLabel.Name = "ReturnTempLabel"
		Me.ReturnTempLabel.Size = New System.Drawing.Size(183, 17)
		Me.ReturnTempLabel.TabIndex = 19
		Me.ReturnTempLabel.Text = "Return heating temperature"
		'
		'ReturnTempTextBox
		'
		Me.ReturnTempTextBox.Location = New System.Drawing.Point(268, 250)
		Me.ReturnTempTextBox.Margin = New System.Windows.Forms.Padding(4)
		Me.ReturnTempTextBox.Name = "ReturnTempTextBox"
		Me.ReturnTempTextBox.Size = New System.Drawing.Size(91, 22)
		Me.ReturnTempTextBox.TabIndex = 20
		'
		'ReturnTempUnit
		'
		Me.ReturnTempUnit.AutoSize = True
		Me.ReturnTempUnit.Location = New System.Drawing.Point(368, 254)
		Me.ReturnTempUnit.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.ReturnTempUnit.Name = "ReturnTempUnit"
		Me.ReturnTempUnit.Size = New System.Drawing.Size(23, 17)
		Me.ReturnTempUnit.TabIndex = 21
		Me.ReturnTempUnit.Text = "°C"
		'
		'SupplyTempLabel
		'
		Me.SupplyTempLabel.AutoSize = True
		Me.SupplyTempLabel.Location = New System.Drawing.Point(16, 222)
		Me.SupplyTempLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.SupplyTempLabel.Name = "SupplyTempLabel"
		Me.SupplyTempLabel.Size = New System.Drawing.Size(183, 17)
		Me.SupplyTempLabel.TabIndex = 22
		Me.SupplyTempLabel.Text = "Supply heating temperature"
		'
		'SupplyTempTextBox
		'
		Me.SupplyTempTextBox.Location = New System.Drawing.Point(268, 218)
		Me.SupplyTempTextBox.Margin = New System.Windows.Forms.Padding(4)
		Me.SupplyTempTextBox.Name = "SupplyTempTextBox"
		Me.SupplyTempTextBox.Size = New System.Drawing.Size(91, 22)
		Me.SupplyTempTextBox.TabIndex = 23
		'
		'SupplyTempUnit
		'
		Me.SupplyTempUnit.AutoSize = True
		Me.SupplyTempUnit.Location = New System.Drawing.Point(368, 222)
		Me.SupplyTempUnit.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.SupplyTempUnit.Name = "SupplyTempUnit"
		Me.SupplyTempUnit.Size = New System.Drawing.Size(23, 17)
		Me.SupplyTempUnit.TabIndex = 24
		Me.SupplyTempUnit.Text = "°C"
		'
		'WinterTempTextBox
		'
		Me.WinterTempTextBox.Location = New System.Drawing.Point(268, 282)
		Me.WinterTempTextBox.Margin = New System.Windows.Forms.Padding(4)
		Me.WinterTempTextBox.Name = "WinterTempTextBox"
		Me.WinterTempTextBox.ShortcutsEnabled = False
		Me.WinterTempTextBox.Size = New System.Drawing.Size(91, 22)
		Me.WinterTempTextBox.TabIndex = 25
		Me.WinterTempTextBox.TabStop = False
		'
		'WinterTempLabel
		'
		Me.WinterTempLabel.AutoSize = True
		Me.WinterTempLabel.Location = New System.Drawing.Point(16, 286)
		Me.WinterTempLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.WinterTempLabel.Name = "WinterTempLabel"
		Me.WinterTempLabel.Size = New System.Drawing.Size(131, 17)
		Me.WinterTempLabel.TabIndex = 26
		Me.WinterTempLabel.Text = "WinterTemperature"
		'
		'WinterTempUnit
		'
		Me.WinterTempUnit.AutoSize = True
		Me.WinterTempUnit.Location = New System.Drawing.Point(368, 286)
		Me.WinterTempUnit.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.WinterTempUnit.Name = "WinterTempUnit"
		Me.WinterTempUnit.Size = New System.Drawing.Size(23, 17)
		Me.WinterTempUnit.TabIndex = 27
		Me.WinterTempUnit.Text = "°C"
		'
		'AreaLabel
		'
		Me.AreaLabel.AutoSize = True
		Me.AreaLabel.Location = New System.Drawing.Point(16, 320)
		Me.AreaLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.AreaLabel.Name = "AreaLabel"
		Me.AreaLabel.Size = New System.Drawing.Size(73, 17)
		Me.AreaLabel.TabIndex = 26
		Me.AreaLabel.Text = "AreaLabel"
		'
		'AreaTextBox
		'
		Me.AreaTextBox.Location = New System.Drawing.Point(268, 317)
		Me.AreaTextBox.Margin = New System.Windows.Forms.Padding(4)
		Me.AreaTextBox.Name = "AreaTextBox"
		Me.AreaTextBox.ReadOnly = True
		Me.AreaTextBox.Size = New System.Drawing.Size(91, 22)
		Me.AreaTextBox.TabIndex = 25
		Me.AreaTextBox.TabStop = False
		'
		'AreaUnit
		'
		Me.AreaUnit.AutoSize = True
		Me.AreaUnit.Location = New System.Drawing.Point(368, 321)
		Me.AreaUnit.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.AreaUnit.Name = "AreaUnit"
		Me.AreaUnit.Size = New System.Drawing.Size(24, 17)
		Me.AreaUnit.TabIndex = 27
		Me.AreaUnit.Text = "m²"
		'
		'PipeLengthLabel
		'
		Me.PipeLengthLabel.AutoSize = True
		Me.PipeLengthLabel.Location = New System.Drawing.Point(16, 351)
		Me.PipeLengthLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.PipeLengthLabel.Name = "PipeLengthLabel"
		Me.PipeLengthLabel.Size = New System.Drawing.Size(115, 17)
		Me.PipeLengthLabel.TabIndex = 26
		Me.PipeLengthLabel.Text = "PipeLengthLabel"
		'
		'PipeLengthTextBox
		'
		Me.PipeLengthTextBox.Location = New System.Drawing.Point(268, 347)
		Me.PipeLengthTextBox.Margin = New System.Windows.Forms.Padding(4)
		Me.PipeLengthTextBox.Name = "PipeLengthTextBox"
		Me.PipeLengthTextBox.ReadOnly = True
		Me.PipeLengthTextBox.ShortcutsEnabled = False
		Me.PipeLengthTextBox.Size = New System.Drawing.Size(91, 22)
		Me.PipeLengthTextBox.TabIndex = 25
		Me.PipeLengthTextBox.TabStop = False
		'
		'PipeLengthUnit
		'
		Me.PipeLengthUnit.AutoSize = True
		Me.PipeLengthUnit.Location = New System.Drawing.Point(368, 351)
		Me.PipeLengthUnit.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.PipeLengthUnit.Name = "PipeLengthUnit"
		Me.PipeLengthUnit.Size = New System.Drawing.Size(19, 17)
		Me.PipeLengthUnit.TabIndex = 27
		Me.PipeLengthUnit.Text = "m"
		'
		'BasePipeMaxDistFromActAreaLabel
		'
		Me.BasePipeMaxDistFromActAreaLabel.AutoSize = True
		Me.BasePipeMaxDistFromActAreaLabel.Location = New System.Drawing.Point(16, 384)
		Me.BasePipeMaxDistFromActAreaLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.BasePipeMaxDistFromActAreaLabel.Name = "BasePipeMaxDistFromActAreaLabel"
		Me.BasePipeMaxDistFromActAreaLabel.Size = New System.Drawing.Size(209, 17)
		Me.BasePipeMaxDistFromActAreaLabel.TabIndex = 16
		Me.BasePipeMaxDistFromActAreaLabel.Text = "BasePipeDistFromActAreaLabel"
		'
		'BasePipeMaxDistFromActAreaTextBox
		'
		Me.BasePipeMaxDistFromActAreaTextBox.Location = New System.Drawing.Point(268, 380)
		Me.BasePipeMaxDistFromActAreaTextBox.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.BasePipeMaxDistFromActAreaTextBox.Name = "BasePipeMaxDistFromActAreaTextBox"
		Me.BasePipeMaxDistFromActAreaTextBox.ReadOnly = True
		Me.BasePipeMaxDistFromActAreaTextBox.Size = New System.Drawing.Size(91, 22)
		Me.BasePipeMaxDistFromActAreaTextBox.TabIndex = 17
		Me.BasePipeMaxDistFromActAreaTextBox.Text = "BasePipeDistFromActAreaTextBox"
		'
		'BasePipeMaxDistFromActAreaUnit
		'
		Me.BasePipeMaxDistFromActAreaUnit.AutoSize = True
		Me.BasePipeMaxDistFromActAreaUnit.Location = New System.Drawing.Point(368, 384)
		Me.BasePipeMaxDistFromActAreaUnit.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.BasePipeMaxDistFromActAreaUnit.Name = "BasePipeMaxDistFromActAreaUnit"
		Me.BasePipeMaxDistFromActAreaUnit.Size = New System.Drawing.Size(19, 17)
		Me.BasePipeMaxDistFromActAreaUnit.TabIndex = 18
		Me.BasePipeMaxDistFromActAreaUnit.Text = "m"
		'
		'HeatingPowerLabel
		'
		Me.HeatingPowerLabel.AutoSize = True
		Me.HeatingPowerLabel.Location = New System.Drawing.Point(16, 418)
		Me.HeatingPowerLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.HeatingPowerLabel.Name = "HeatingPowerLabel"
		Me.HeatingPowerLabel.Size = New System.Drawing.Size(99, 17)
		Me.HeatingPowerLabel.TabIndex = 28
		Me.HeatingPowerLabel.Text = "Heating power"
		'
		'HeatingPowerTextBox
		'
		Me.HeatingPowerTextBox.Location = New System.Drawing.Point(268, 414)
		Me.HeatingPowerTextBox.Margin = New System.Windows.Forms.Padding(4)
		Me.HeatingPowerTextBox.Name = "HeatingPowerTextBox"
		Me.HeatingPowerTextBox.ReadOnly = True
		Me.HeatingPowerTextBox.Size = New System.Drawing.Size(91, 22)
		Me.HeatingPowerTextBox.TabIndex = 29
		Me.HeatingPowerTextBox.TabStop = False
		'
		'HeatingPowerUnit
		'
		Me.HeatingPowerUnit.AutoSize = True
		Me.HeatingPowerUnit.Location = New System.Drawing.Point(368, 418)
		Me.HeatingPowerUnit.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.HeatingPowerUnit.Name = "HeatingPowerUnit"
		Me.HeatingPowerUnit.Size = New System.Drawing.Size(21, 17)
		Me.HeatingPowerUnit.TabIndex = 30
		Me.HeatingPowerUnit.Text = "W"
		'
		'HeatingPowerPerAreaLabel
		'
		Me.HeatingPowerPerAreaLabel.AutoSize = True
		Me.HeatingPowerPerAreaLabel.Location = New System.Drawing.Point(16, 452)
		Me.HeatingPowerPerAreaLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.HeatingPowerPerAreaLabel.Name = "HeatingPowerPerAreaLabel"
		Me.HeatingPowerPerAreaLabel.Size = New System.Drawing.Size(157, 17)
		Me.HeatingPowerPerAreaLabel.TabIndex = 28
		Me.HeatingPowerPerAreaLabel.Text = "Heating power per area"
		'
		'HeatingPowerPerAreaTextBox
		'
		Me.HeatingPowerPerAreaTextBox.Location = New System.Drawing.Point(268, 448)
		Me.HeatingPowerPerAreaTextBox.Margin = New System.Windows.Forms.Padding(4)
		Me.HeatingPowerPerAreaTextBox.Name = "HeatingPowerPerAreaTextBox"
		Me.HeatingPowerPerAreaTextBox.ReadOnly = True
		Me.HeatingPowerPerAreaTextBox.Size = New System.Drawing.Size(91, 22)
		Me.HeatingPowerPerAreaTextBox.TabIndex = 29
		Me.HeatingPowerPerAreaTextBox.TabStop = False
		'
		'HeatingPowerPerAreaUnit
		'
		Me.HeatingPowerPerAreaUnit.AutoSize = True
		Me.HeatingPowerPerAreaUnit.Location = New System.Drawing.Point(368, 452)
		Me.HeatingPowerPerAreaUnit.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.HeatingPowerPerAreaUnit.Name = "HeatingPowerPerAreaUnit"
		Me.HeatingPowerPerAreaUnit.Size = New System.Drawing.Size(41, 17)
		Me.HeatingPowerPerAreaUnit.TabIndex = 30
		Me.HeatingPowerPerAreaUnit.Text = "W/m²"
		'
		'AverageTemperatureLabel
		'
		Me.AverageTemperatureLabel.AutoSize = True
		Me.AverageTemperatureLabel.Location = New System.Drawing.Point(16, 485)
		Me.AverageTemperatureLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.AverageTemperatureLabel.Name = "AverageTemperatureLabel"
		Me.AverageTemperatureLabel.Size = New System.Drawing.Size(142, 17)
		Me.AverageTemperatureLabel.TabIndex = 28
		Me.AverageTemperatureLabel.Text = "Average temperature"
		'
		'AverageTemperatureTextBox
		'
		Me.AverageTemperatureTextBox.Location = New System.Drawing.Point(268, 481)
		Me.AverageTemperatureTextBox.Margin = New System.Windows.Forms.Padding(4)
		Me.AverageTemperatureTextBox.Name = "AverageTemperatureTextBox"
		Me.AverageTemperatureTextBox.ReadOnly = True
		Me.AverageTemperatureTextBox.Size = New System.Drawing.Size(91, 22)
		Me.AverageTemperatureTextBox.TabIndex = 29
		Me.AverageTemperatureTextBox.TabStop = False
		'
		'AverageTemperatureUnit
		'
		Me.AverageTemperatureUnit.AutoSize = True
		Me.AverageTemperatureUnit.Location = New System.Drawing.Point(368, 483)
		Me.AverageTemperatureUnit.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.AverageTemperatureUnit.Name = "AverageTemperatureUnit"
		Me.AverageTemperatureUnit.Size = New System.Drawing.Size(23, 17)
		Me.AverageTemperatureUnit.TabIndex = 30
		Me.AverageTemperatureUnit.Text = "°C"
		'
		'FontSizeTextBox
		'
		Me.FontSizeTextBox.Location = New System.Drawing.Point(268, 574)
		Me.FontSizeTextBox.Margin = New System.Windows.Forms.Padding(4)
		Me.FontSizeTextBox.Name = "FontSizeTextBox"
		Me.FontSizeTextBox.Size = New System.Drawing.Size(91, 22)
		Me.FontSizeTextBox.TabIndex = 29
		'
		'FontSizeLabel
		'
		Me.FontSizeLabel.AutoSize = True
		Me.FontSizeLabel.Location = New System.Drawing.Point(16, 577)
		Me.FontSizeLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.FontSizeLabel.Name = "FontSizeLabel"
		Me.FontSizeLabel.Size = New System.Drawing.Size(65, 17)
		Me.FontSizeLabel.TabIndex = 28
		Me.FontSizeLabel.Text = "Font size"
		'
		'FontSizeUnit
		'
		Me.FontSizeUnit.AutoSize = True
		Me.FontSizeUnit.Location = New System.Drawing.Point(368, 577)
		Me.FontSizeUnit.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.FontSizeUnit.Name = "FontSizeUnit"
		Me.FontSizeUnit.Size = New System.Drawing.Size(30, 17)
		Me.FontSizeUnit.TabIndex = 33
		Me.FontSizeUnit.Text = "mm"
		'
		'OkButton
		'
		Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.OkButton.Location = New System.Drawing.Point(180, 516)
		Me.OkButton.Margin = New System.Windows.Forms.Padding(4)
		Me.OkButton.Name = "OkButton"
		Me.OkButton.Size = New System.Drawing.Size(100, 28)
		Me.OkButton.TabIndex = 98
		Me.OkButton.Text = "OK"
		Me.OkButton.UseVisualStyleBackColor = True
		'
		'CancelBtn
		'
		Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.CancelBtn.Location = New System.Drawing.Point(288, 516)
		Me.CancelBtn.Margin = New System.Windows.Forms.Padding(4)
		Me.CancelBtn.Name = "CancelBtn"
		Me.CancelBtn.Size = New System.Drawing.Size(100, 28)
		Me.CancelBtn.TabIndex = 99
		Me.CancelBtn.Text = "Cancel"
		Me.CancelBtn.UseVisualStyleBackColor = True
		'
		'IndustrialFloorHeatingForm_Soil
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(427, 559)
		Me.Controls.Add(Me.FamilyLabel)
		Me.Controls.Add(Me.FamilyComboBox)
		Me.Controls.Add(Me.DiameterLabel)
		Me.Controls.Add(Me.DiameterComboBox)
		Me.Controls.Add(Me.DiameterUnit)
		Me.Controls.Add(Me.BasePipeDiameterLabel)
		Me.Controls.Add(Me.BasePipeDiameterComboBox)
		Me.Controls.Add(Me.BasePipeDiameterUnit)
		Me.Controls.Add(Me.PipeDistanceLabel)
		Me.Controls.Add(Me.PipeDistanceComboBox)
		Me.Controls.Add(Me.PipeDistanceUnit)
		Me.Controls.Add(Me.WindSpeedLabel)
		Me.Controls.Add(Me.WindSpeedComboBox)
		Me.Controls.Add(Me.WindSpeedLabelUnit)
		Me.Controls.Add(Me.SoilTypeLabel)
		Me.Controls.Add(Me.SoilTypeComboBox)
		Me.Controls.Add(Me.SupplyTempLabel)
		Me.Controls.Add(Me.SupplyTempTextBox)
		Me.Controls.Add(Me.SupplyTempUnit)
		Me.Controls.Add(Me.ReturnTempLabel)
		Me.Controls.Add(Me.ReturnTempTextBox)
		Me.Controls.Add(Me.ReturnTempUnit)
		Me.Controls.Add(Me.WinterTempTextBox)
		Me.Controls.Add(Me.WinterTempLabel)
		Me.Controls.Add(Me.WinterTempUnit)
		Me.Controls.Add(Me.AreaLabel)
		Me.Controls.Add(Me.AreaTextBox)
		Me.Controls.Add(Me.AreaUnit)
		Me.Controls.Add(Me.PipeLengthLabel)
		Me.Controls.Add(Me.PipeLengthTextBox)
		Me.Controls.Add(Me.PipeLengthUnit)
		Me.Controls.Add(Me.BasePipeMaxDistFromActAreaLabel)
		Me.Controls.Add(Me.BasePipeMaxDistFromActAreaTextBox)
		Me.Controls.Add(Me.BasePipeMaxDistFromActAreaUnit)
		Me.Controls.Add(Me.HeatingPowerLabel)
		Me.Controls.Add(Me.HeatingPowerTextBox)
		Me.Controls.Add(Me.HeatingPowerUnit)
		Me.Controls.Add(Me.HeatingPowerPerAreaLabel)
		Me.Controls.Add(Me.HeatingPowerPerAreaTextBox)
		Me.Controls.Add(Me.HeatingPowerPerAreaUnit)
		Me.Controls.Add(Me.AverageTemperatureLabel)
		Me.Controls.Add(Me.AverageTemperatureTextBox)
		Me.Controls.Add(Me.AverageTemperatureUnit)
		Me.Controls.Add(Me.OkButton)
		Me.Controls.Add(Me.CancelBtn)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.Name = "IndustrialFloorHeatingForm_Soil"
		Me.Text = "Industrial FloorHeating Form Soil Heating"
		CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

	Protected WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
	Protected WithEvents FamilyComboBox As System.Windows.Forms.ComboBox
	Protected WithEvents FamilyLabel As System.Windows.Forms.Label
	Protected WithEvents DiameterComboBox As System.Windows.Forms.ComboBox
	Protected WithEvents DiameterLabel As System.Windows.Forms.Label
	Protected WithEvents DiameterUnit As System.Windows.Forms.Label
    Protected WithEvents BasePipeDiameterLabel As System.Windows.Forms.Label
    Protected WithEvents BasePipeDiameterComboBox As System.Windows.Forms.ComboBox
    Protected WithEvents BasePipeDiameterUnit As System.Windows.Forms.Label
	Protected WithEvents PipeDistanceLabel As System.Windows.Forms.Label
	Protected WithEvents PipeDistanceComboBox As System.Windows.Forms.ComboBox
    Protected WithEvents PipeDistanceUnit As System.Windows.Forms.Label
	Protected WithEvents WindSpeedLabel As System.Windows.Forms.Label
	Protected WithEvents WindSpeedComboBox As System.Windows.Forms.ComboBox
	Protected WithEvents WindSpeedLabelUnit As System.Windows.Forms.Label
	Protected WithEvents SoilTypeLabel As System.Windows.Forms.Label
    Protected WithEvents SoilTypeComboBox As System.Windows.Forms.ComboBox
	Protected WithEvents SupplyTempLabel As System.Windows.Forms.Label
	Protected WithEvents SupplyTempTextBox As System.Windows.Forms.TextBox
    Protected WithEvents SupplyTempUnit As System.Windows.Forms.Label
	Protected WithEvents ReturnTempTextBox As System.Windows.Forms.TextBox
	Protected WithEvents ReturnTempLabel As System.Windows.Forms.Label
    Protected WithEvents ReturnTempUnit As System.Windows.Forms.Label
    Protected WithEvents WinterTempLabel As System.Windows.Forms.Label
    Protected WithEvents WinterTempTextBox As System.Windows.Forms.TextBox
	Protected WithEvents WinterTempUnit As System.Windows.Forms.Label
	Protected WithEvents AreaLabel As System.Windows.Forms.Label
	Protected WithEvents AreaTextBox As System.Windows.Forms.TextBox
	Protected WithEvents AreaUnit As System.Windows.Forms.Label
	Protected WithEvents PipeLengthLabel As System.Windows.Forms.Label
	Protected WithEvents PipeLengthTextBox As System.Windows.Forms.TextBox
	Protected WithEvents PipeLengthUnit As System.Windows.Forms.Label
    Protected WithEvents BasePipeMaxDistFromActAreaLabel As System.Windows.Forms.Label
    Protected WithEvents BasePipeMaxDistFromActAreaTextBox As System.Windows.Forms.TextBox
    Protected WithEvents BasePipeMaxDistFromActAreaUnit As System.Windows.Forms.Label
	Protected WithEvents HeatingPowerLabel As System.Windows.Forms.Label
	Protected WithEvents HeatingPowerTextBox As System.Windows.Forms.TextBox
	Protected WithEvents HeatingPowerUnit As System.Windows.Forms.Label
	Protected WithEvents HeatingPowerPerAreaLabel As System.Windows.Forms.Label
	Protected WithEvents HeatingPowerPerAreaTextBox As System.Windows.Forms.TextBox
	Protected WithEvents HeatingPowerPerAreaUnit As System.Windows.Forms.Label
	Protected WithEvents AverageTemperatureLabel As System.Windows.Forms.Label
    Protected WithEvents AverageTemperatureTextBox As System.Windows.Forms.TextBox
	Protected WithEvents AverageTemperatureUnit As System.Windows.Forms.Label
    Protected WithEvents FontSizeTextBox As System.Windows.Forms.TextBox
    Protected WithEvents FontSizeLabel As System.Windows.Forms.Label
    Protected WithEvents FontSizeUnit As System.Windows.Forms.Label
	Protected WithEvents OkButton As System.Windows.Forms.Button
	Protected WithEvents CancelBtn As System.Windows.Forms.Button
End Class
