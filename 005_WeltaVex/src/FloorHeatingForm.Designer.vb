<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FloorHeatingForm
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
        Me.components = New System.ComponentModel.Container()
        Me.label15 = New System.Windows.Forms.Label()
        Me.HeatingPowerLabel = New System.Windows.Forms.Label()
        Me.HeatingPowerTextBox = New System.Windows.Forms.TextBox()
        Me.label12 = New System.Windows.Forms.Label()
        Me.label10 = New System.Windows.Forms.Label()
        Me.PipeLengthLabel = New System.Windows.Forms.Label()
        Me.PipeLengthTextBox = New System.Windows.Forms.TextBox()
        Me.AreaLabel = New System.Windows.Forms.Label()
        Me.PipeDistanceComboBox = New System.Windows.Forms.ComboBox()
        Me.PipeDistanceLabel = New System.Windows.Forms.Label()
        Me.DiameterComboBox = New System.Windows.Forms.ComboBox()
        Me.DiameterLabel = New System.Windows.Forms.Label()
        Me.PlacingModeComboBox = New System.Windows.Forms.ComboBox()
        Me.AreaTextBox = New System.Windows.Forms.TextBox()
        Me.PlacingModeLabel = New System.Windows.Forms.Label()
        Me.label4 = New System.Windows.Forms.Label()
        Me.label3 = New System.Windows.Forms.Label()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ReturnTempTextBox = New System.Windows.Forms.TextBox()
        Me.SupplyTempTextBox = New System.Windows.Forms.TextBox()
        Me.ReturnTempLabel = New System.Windows.Forms.Label()
        Me.SupplyTempLabel = New System.Windows.Forms.Label()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FontSizeTextBox = New System.Windows.Forms.TextBox()
        Me.FontSizeLabel = New System.Windows.Forms.Label()
        Me.ArcCheckBox = New System.Windows.Forms.CheckBox()
        Me.UseWholeCheckBox = New System.Windows.Forms.CheckBox()
        Me.FamilyComboBox = New System.Windows.Forms.ComboBox()
        Me.FamilyLabel = New System.Windows.Forms.Label()
        Me.TypeIdComboBox = New System.Windows.Forms.ComboBox()
        Me.TypeIdLabel = New System.Windows.Forms.Label()
        Me.FixingModeComboBox = New System.Windows.Forms.ComboBox()
        Me.FixingModeLabel = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.RoomHeatingLabel = New System.Windows.Forms.Label()
        Me.RoomHeatingTextBox = New System.Windows.Forms.TextBox()
        Me.FlooringTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.FlooringTypeLabel = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ThermalFactorTextBox = New System.Windows.Forms.TextBox()
        Me.ThermalFactorLabel = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.HeatingPowerPerAreaLabel = New System.Windows.Forms.Label()
        Me.HeatingPowerPerAreaTextBox = New System.Windows.Forms.TextBox()
        Me.ZoneTypeLabel = New System.Windows.Forms.Label()
        Me.ZoneTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.AverageTemperatureLabel = New System.Windows.Forms.Label()
        Me.AverageTemperatureTextBox = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.DisableHatchCheckBox = New System.Windows.Forms.CheckBox()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'label15
        '
        Me.label15.AutoSize = True
        Me.label15.Location = New System.Drawing.Point(368, 446)
        Me.label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.label15.Name = "label15"
        Me.label15.Size = New System.Drawing.Size(21, 17)
        Me.label15.TabIndex = 30
        Me.label15.Text = "W"
        '
        'HeatingPowerLabel
        '
        Me.HeatingPowerLabel.AutoSize = True
        Me.HeatingPowerLabel.Location = New System.Drawing.Point(16, 446)
        Me.HeatingPowerLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.HeatingPowerLabel.Name = "HeatingPowerLabel"
        Me.HeatingPowerLabel.Size = New System.Drawing.Size(99, 17)
        Me.HeatingPowerLabel.TabIndex = 25
        Me.HeatingPowerLabel.Text = "Heating power"
        '
        'HeatingPowerTextBox
        '
        Me.HeatingPowerTextBox.Location = New System.Drawing.Point(268, 442)
        Me.HeatingPowerTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.HeatingPowerTextBox.Name = "HeatingPowerTextBox"
        Me.HeatingPowerTextBox.ReadOnly = True
        Me.HeatingPowerTextBox.Size = New System.Drawing.Size(91, 22)
        Me.HeatingPowerTextBox.TabIndex = 26
        Me.HeatingPowerTextBox.TabStop = False
        '
        'label12
        '
        Me.label12.AutoSize = True
        Me.label12.Location = New System.Drawing.Point(368, 185)
        Me.label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.label12.Name = "label12"
        Me.label12.Size = New System.Drawing.Size(30, 17)
        Me.label12.TabIndex = 14
        Me.label12.Text = "mm"
        '
        'label10
        '
        Me.label10.AutoSize = True
        Me.label10.Location = New System.Drawing.Point(368, 379)
        Me.label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(19, 17)
        Me.label10.TabIndex = 27
        Me.label10.Text = "m"
        '
        'PipeLengthLabel
        '
        Me.PipeLengthLabel.AutoSize = True
        Me.PipeLengthLabel.Location = New System.Drawing.Point(16, 379)
        Me.PipeLengthLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.PipeLengthLabel.Name = "PipeLengthLabel"
        Me.PipeLengthLabel.Size = New System.Drawing.Size(79, 17)
        Me.PipeLengthLabel.TabIndex = 22
        Me.PipeLengthLabel.Text = "Pipe length"
        '
        'PipeLengthTextBox
        '
        Me.PipeLengthTextBox.Location = New System.Drawing.Point(268, 375)
        Me.PipeLengthTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PipeLengthTextBox.Name = "PipeLengthTextBox"
        Me.PipeLengthTextBox.ReadOnly = True
        Me.PipeLengthTextBox.Size = New System.Drawing.Size(91, 22)
        Me.PipeLengthTextBox.TabIndex = 23
        Me.PipeLengthTextBox.TabStop = False
        '
        'AreaLabel
        '
        Me.AreaLabel.AutoSize = True
        Me.AreaLabel.Location = New System.Drawing.Point(16, 347)
        Me.AreaLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.AreaLabel.Name = "AreaLabel"
        Me.AreaLabel.Size = New System.Drawing.Size(38, 17)
        Me.AreaLabel.TabIndex = 19
        Me.AreaLabel.Text = "Area"
        '
        'PipeDistanceComboBox
        '
        Me.PipeDistanceComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PipeDistanceComboBox.FormattingEnabled = True
        Me.PipeDistanceComboBox.Items.AddRange(New Object() {"100", "150", "200", "250"})
        Me.PipeDistanceComboBox.Location = New System.Drawing.Point(205, 181)
        Me.PipeDistanceComboBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PipeDistanceComboBox.Name = "PipeDistanceComboBox"
        Me.PipeDistanceComboBox.Size = New System.Drawing.Size(153, 24)
        Me.PipeDistanceComboBox.TabIndex = 11
        '
        'PipeDistanceLabel
        '
        Me.PipeDistanceLabel.AutoSize = True
        Me.PipeDistanceLabel.Location = New System.Drawing.Point(16, 185)
        Me.PipeDistanceLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.PipeDistanceLabel.Name = "PipeDistanceLabel"
        Me.PipeDistanceLabel.Size = New System.Drawing.Size(93, 17)
        Me.PipeDistanceLabel.TabIndex = 10
        Me.PipeDistanceLabel.Text = "Pipe distance"
        '
        'DiameterComboBox
        '
        Me.DiameterComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DiameterComboBox.FormattingEnabled = True
        Me.DiameterComboBox.Items.AddRange(New Object() {"16", "18", "20"})
        Me.DiameterComboBox.Location = New System.Drawing.Point(205, 48)
        Me.DiameterComboBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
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
        'PlacingModeComboBox
        '
        Me.PlacingModeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PlacingModeComboBox.FormattingEnabled = True
        Me.PlacingModeComboBox.Location = New System.Drawing.Point(205, 148)
        Me.PlacingModeComboBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PlacingModeComboBox.Name = "PlacingModeComboBox"
        Me.PlacingModeComboBox.Size = New System.Drawing.Size(153, 24)
        Me.PlacingModeComboBox.TabIndex = 9
        '
        'AreaTextBox
        '
        Me.AreaTextBox.Location = New System.Drawing.Point(268, 343)
        Me.AreaTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.AreaTextBox.Name = "AreaTextBox"
        Me.AreaTextBox.ReadOnly = True
        Me.AreaTextBox.Size = New System.Drawing.Size(91, 22)
        Me.AreaTextBox.TabIndex = 20
        Me.AreaTextBox.TabStop = False
        '
        'PlacingModeLabel
        '
        Me.PlacingModeLabel.AutoSize = True
        Me.PlacingModeLabel.Location = New System.Drawing.Point(16, 151)
        Me.PlacingModeLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.PlacingModeLabel.Name = "PlacingModeLabel"
        Me.PlacingModeLabel.Size = New System.Drawing.Size(93, 17)
        Me.PlacingModeLabel.TabIndex = 8
        Me.PlacingModeLabel.Text = "Placing mode"
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Location = New System.Drawing.Point(368, 315)
        Me.label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(23, 17)
        Me.label4.TabIndex = 21
        Me.label4.Text = "°C"
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(368, 283)
        Me.label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(23, 17)
        Me.label3.TabIndex = 18
        Me.label3.Text = "°C"
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'ReturnTempTextBox
        '
        Me.ReturnTempTextBox.Location = New System.Drawing.Point(268, 311)
        Me.ReturnTempTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ReturnTempTextBox.Name = "ReturnTempTextBox"
        Me.ReturnTempTextBox.Size = New System.Drawing.Size(91, 22)
        Me.ReturnTempTextBox.TabIndex = 16
        '
        'SupplyTempTextBox
        '
        Me.SupplyTempTextBox.Location = New System.Drawing.Point(268, 279)
        Me.SupplyTempTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.SupplyTempTextBox.Name = "SupplyTempTextBox"
        Me.SupplyTempTextBox.Size = New System.Drawing.Size(91, 22)
        Me.SupplyTempTextBox.TabIndex = 13
        '
        'ReturnTempLabel
        '
        Me.ReturnTempLabel.AutoSize = True
        Me.ReturnTempLabel.Location = New System.Drawing.Point(16, 315)
        Me.ReturnTempLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ReturnTempLabel.Name = "ReturnTempLabel"
        Me.ReturnTempLabel.Size = New System.Drawing.Size(183, 17)
        Me.ReturnTempLabel.TabIndex = 15
        Me.ReturnTempLabel.Text = "Return heating temperature"
        '
        'SupplyTempLabel
        '
        Me.SupplyTempLabel.AutoSize = True
        Me.SupplyTempLabel.Location = New System.Drawing.Point(16, 283)
        Me.SupplyTempLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.SupplyTempLabel.Name = "SupplyTempLabel"
        Me.SupplyTempLabel.Size = New System.Drawing.Size(183, 17)
        Me.SupplyTempLabel.TabIndex = 12
        Me.SupplyTempLabel.Text = "Supply heating temperature"
        '
        'CancelBtn
        '
        Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Location = New System.Drawing.Point(288, 662)
        Me.CancelBtn.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(100, 28)
        Me.CancelBtn.TabIndex = 99
        Me.CancelBtn.Text = "Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButton.Location = New System.Drawing.Point(180, 662)
        Me.OkButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(100, 28)
        Me.OkButton.TabIndex = 98
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(368, 577)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(30, 17)
        Me.Label1.TabIndex = 33
        Me.Label1.Text = "mm"
        '
        'FontSizeTextBox
        '
        Me.FontSizeTextBox.Location = New System.Drawing.Point(268, 574)
        Me.FontSizeTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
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
        'ArcCheckBox
        '
        Me.ArcCheckBox.AutoSize = True
        Me.ArcCheckBox.Location = New System.Drawing.Point(268, 606)
        Me.ArcCheckBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ArcCheckBox.Name = "ArcCheckBox"
        Me.ArcCheckBox.Size = New System.Drawing.Size(51, 21)
        Me.ArcCheckBox.TabIndex = 32
        Me.ArcCheckBox.Text = "Arc"
        Me.ArcCheckBox.UseVisualStyleBackColor = True
        '
        'UseWholeCheckBox
        '
        Me.UseWholeCheckBox.AutoSize = True
        Me.UseWholeCheckBox.Checked = True
        Me.UseWholeCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.UseWholeCheckBox.Location = New System.Drawing.Point(20, 606)
        Me.UseWholeCheckBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.UseWholeCheckBox.Name = "UseWholeCheckBox"
        Me.UseWholeCheckBox.Size = New System.Drawing.Size(131, 21)
        Me.UseWholeCheckBox.TabIndex = 31
        Me.UseWholeCheckBox.Text = "Use whole room"
        Me.UseWholeCheckBox.UseVisualStyleBackColor = True
        '
        'FamilyComboBox
        '
        Me.FamilyComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FamilyComboBox.FormattingEnabled = True
        Me.FamilyComboBox.Location = New System.Drawing.Point(205, 15)
        Me.FamilyComboBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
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
        'TypeIdComboBox
        '
        Me.TypeIdComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TypeIdComboBox.FormattingEnabled = True
        Me.TypeIdComboBox.Location = New System.Drawing.Point(205, 81)
        Me.TypeIdComboBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TypeIdComboBox.Name = "TypeIdComboBox"
        Me.TypeIdComboBox.Size = New System.Drawing.Size(153, 24)
        Me.TypeIdComboBox.TabIndex = 5
        '
        'TypeIdLabel
        '
        Me.TypeIdLabel.AutoSize = True
        Me.TypeIdLabel.Location = New System.Drawing.Point(16, 85)
        Me.TypeIdLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TypeIdLabel.Name = "TypeIdLabel"
        Me.TypeIdLabel.Size = New System.Drawing.Size(51, 17)
        Me.TypeIdLabel.TabIndex = 4
        Me.TypeIdLabel.Text = "TypeId"
        '
        'FixingModeComboBox
        '
        Me.FixingModeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FixingModeComboBox.FormattingEnabled = True
        Me.FixingModeComboBox.Location = New System.Drawing.Point(205, 114)
        Me.FixingModeComboBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.FixingModeComboBox.Name = "FixingModeComboBox"
        Me.FixingModeComboBox.Size = New System.Drawing.Size(153, 24)
        Me.FixingModeComboBox.TabIndex = 7
        '
        'FixingModeLabel
        '
        Me.FixingModeLabel.AutoSize = True
        Me.FixingModeLabel.Location = New System.Drawing.Point(16, 118)
        Me.FixingModeLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.FixingModeLabel.Name = "FixingModeLabel"
        Me.FixingModeLabel.Size = New System.Drawing.Size(83, 17)
        Me.FixingModeLabel.TabIndex = 6
        Me.FixingModeLabel.Text = "Fixing mode"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(368, 347)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 17)
        Me.Label2.TabIndex = 100
        Me.Label2.Text = "m²"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(368, 412)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(21, 17)
        Me.Label5.TabIndex = 103
        Me.Label5.Text = "W"
        '
        'RoomHeatingLabel
        '
        Me.RoomHeatingLabel.AutoSize = True
        Me.RoomHeatingLabel.Location = New System.Drawing.Point(16, 412)
        Me.RoomHeatingLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RoomHeatingLabel.Name = "RoomHeatingLabel"
        Me.RoomHeatingLabel.Size = New System.Drawing.Size(96, 17)
        Me.RoomHeatingLabel.TabIndex = 101
        Me.RoomHeatingLabel.Text = "Room heating"
        '
        'RoomHeatingTextBox
        '
        Me.RoomHeatingTextBox.Location = New System.Drawing.Point(268, 409)
        Me.RoomHeatingTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RoomHeatingTextBox.Name = "RoomHeatingTextBox"
        Me.RoomHeatingTextBox.ReadOnly = True
        Me.RoomHeatingTextBox.Size = New System.Drawing.Size(91, 22)
        Me.RoomHeatingTextBox.TabIndex = 102
        Me.RoomHeatingTextBox.TabStop = False
        '
        'FlooringTypeComboBox
        '
        Me.FlooringTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FlooringTypeComboBox.FormattingEnabled = True
        Me.FlooringTypeComboBox.Location = New System.Drawing.Point(205, 214)
        Me.FlooringTypeComboBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.FlooringTypeComboBox.Name = "FlooringTypeComboBox"
        Me.FlooringTypeComboBox.Size = New System.Drawing.Size(153, 24)
        Me.FlooringTypeComboBox.TabIndex = 105
        '
        'FlooringTypeLabel
        '
        Me.FlooringTypeLabel.AutoSize = True
        Me.FlooringTypeLabel.Location = New System.Drawing.Point(16, 218)
        Me.FlooringTypeLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.FlooringTypeLabel.Name = "FlooringTypeLabel"
        Me.FlooringTypeLabel.Size = New System.Drawing.Size(91, 17)
        Me.FlooringTypeLabel.TabIndex = 104
        Me.FlooringTypeLabel.Text = "FlooringType"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(368, 52)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(30, 17)
        Me.Label6.TabIndex = 106
        Me.Label6.Text = "mm"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(368, 251)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(50, 17)
        Me.Label7.TabIndex = 109
        Me.Label7.Text = "m²K/W"
        '
        'ThermalFactorTextBox
        '
        Me.ThermalFactorTextBox.Enabled = False
        Me.ThermalFactorTextBox.Location = New System.Drawing.Point(268, 247)
        Me.ThermalFactorTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ThermalFactorTextBox.Name = "ThermalFactorTextBox"
        Me.ThermalFactorTextBox.Size = New System.Drawing.Size(91, 22)
        Me.ThermalFactorTextBox.TabIndex = 108
        '
        'ThermalFactorLabel
        '
        Me.ThermalFactorLabel.AutoSize = True
        Me.ThermalFactorLabel.Location = New System.Drawing.Point(16, 251)
        Me.ThermalFactorLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ThermalFactorLabel.Name = "ThermalFactorLabel"
        Me.ThermalFactorLabel.Size = New System.Drawing.Size(104, 17)
        Me.ThermalFactorLabel.TabIndex = 107
        Me.ThermalFactorLabel.Text = "Thermal Factor"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(368, 479)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(41, 17)
        Me.Label8.TabIndex = 112
        Me.Label8.Text = "W/m²"
        '
        'HeatingPowerPerAreaLabel
        '
        Me.HeatingPowerPerAreaLabel.AutoSize = True
        Me.HeatingPowerPerAreaLabel.Location = New System.Drawing.Point(16, 479)
        Me.HeatingPowerPerAreaLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.HeatingPowerPerAreaLabel.Name = "HeatingPowerPerAreaLabel"
        Me.HeatingPowerPerAreaLabel.Size = New System.Drawing.Size(161, 17)
        Me.HeatingPowerPerAreaLabel.TabIndex = 110
        Me.HeatingPowerPerAreaLabel.Text = "Heating power per area:"
        '
        'HeatingPowerPerAreaTextBox
        '
        Me.HeatingPowerPerAreaTextBox.Location = New System.Drawing.Point(268, 475)
        Me.HeatingPowerPerAreaTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.HeatingPowerPerAreaTextBox.Name = "HeatingPowerPerAreaTextBox"
        Me.HeatingPowerPerAreaTextBox.ReadOnly = True
        Me.HeatingPowerPerAreaTextBox.Size = New System.Drawing.Size(91, 22)
        Me.HeatingPowerPerAreaTextBox.TabIndex = 111
        Me.HeatingPowerPerAreaTextBox.TabStop = False
        '
        'ZoneTypeLabel
        '
        Me.ZoneTypeLabel.AutoSize = True
        Me.ZoneTypeLabel.Location = New System.Drawing.Point(16, 512)
        Me.ZoneTypeLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ZoneTypeLabel.Name = "ZoneTypeLabel"
        Me.ZoneTypeLabel.Size = New System.Drawing.Size(77, 17)
        Me.ZoneTypeLabel.TabIndex = 113
        Me.ZoneTypeLabel.Text = "Zone Type"
        '
        'ZoneTypeComboBox
        '
        Me.ZoneTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ZoneTypeComboBox.FormattingEnabled = True
        Me.ZoneTypeComboBox.Location = New System.Drawing.Point(205, 508)
        Me.ZoneTypeComboBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ZoneTypeComboBox.Name = "ZoneTypeComboBox"
        Me.ZoneTypeComboBox.Size = New System.Drawing.Size(153, 24)
        Me.ZoneTypeComboBox.TabIndex = 114
        '
        'AverageTemperatureLabel
        '
        Me.AverageTemperatureLabel.AutoSize = True
        Me.AverageTemperatureLabel.Location = New System.Drawing.Point(16, 545)
        Me.AverageTemperatureLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.AverageTemperatureLabel.Name = "AverageTemperatureLabel"
        Me.AverageTemperatureLabel.Size = New System.Drawing.Size(142, 17)
        Me.AverageTemperatureLabel.TabIndex = 115
        Me.AverageTemperatureLabel.Text = "Average temperature"
        '
        'AverageTemperatureTextBox
        '
        Me.AverageTemperatureTextBox.Location = New System.Drawing.Point(268, 542)
        Me.AverageTemperatureTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.AverageTemperatureTextBox.Name = "AverageTemperatureTextBox"
        Me.AverageTemperatureTextBox.ReadOnly = True
        Me.AverageTemperatureTextBox.Size = New System.Drawing.Size(91, 22)
        Me.AverageTemperatureTextBox.TabIndex = 116
        Me.AverageTemperatureTextBox.TabStop = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(368, 545)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(23, 17)
        Me.Label9.TabIndex = 117
        Me.Label9.Text = "°C"
        '
        'DisableHatchCheckBox
        '
        Me.DisableHatchCheckBox.AutoSize = True
        Me.DisableHatchCheckBox.Location = New System.Drawing.Point(20, 634)
        Me.DisableHatchCheckBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DisableHatchCheckBox.Name = "DisableHatchCheckBox"
        Me.DisableHatchCheckBox.Size = New System.Drawing.Size(135, 21)
        Me.DisableHatchCheckBox.TabIndex = 33
        Me.DisableHatchCheckBox.Text = "Disable hatching"
        Me.DisableHatchCheckBox.UseVisualStyleBackColor = True
        '
        'FloorHeatingForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(427, 705)
        Me.Controls.Add(Me.DisableHatchCheckBox)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.AverageTemperatureTextBox)
        Me.Controls.Add(Me.AverageTemperatureLabel)
        Me.Controls.Add(Me.ZoneTypeComboBox)
        Me.Controls.Add(Me.ZoneTypeLabel)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.HeatingPowerPerAreaLabel)
        Me.Controls.Add(Me.HeatingPowerPerAreaTextBox)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.ThermalFactorTextBox)
        Me.Controls.Add(Me.ThermalFactorLabel)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.FlooringTypeComboBox)
        Me.Controls.Add(Me.FlooringTypeLabel)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.RoomHeatingLabel)
        Me.Controls.Add(Me.RoomHeatingTextBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.FixingModeComboBox)
        Me.Controls.Add(Me.FixingModeLabel)
        Me.Controls.Add(Me.TypeIdComboBox)
        Me.Controls.Add(Me.TypeIdLabel)
        Me.Controls.Add(Me.FamilyComboBox)
        Me.Controls.Add(Me.FamilyLabel)
        Me.Controls.Add(Me.UseWholeCheckBox)
        Me.Controls.Add(Me.ArcCheckBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.FontSizeTextBox)
        Me.Controls.Add(Me.FontSizeLabel)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.label15)
        Me.Controls.Add(Me.HeatingPowerLabel)
        Me.Controls.Add(Me.HeatingPowerTextBox)
        Me.Controls.Add(Me.label12)
        Me.Controls.Add(Me.label10)
        Me.Controls.Add(Me.PipeLengthLabel)
        Me.Controls.Add(Me.PipeLengthTextBox)
        Me.Controls.Add(Me.AreaLabel)
        Me.Controls.Add(Me.PipeDistanceComboBox)
        Me.Controls.Add(Me.PipeDistanceLabel)
        Me.Controls.Add(Me.DiameterComboBox)
        Me.Controls.Add(Me.DiameterLabel)
        Me.Controls.Add(Me.PlacingModeComboBox)
        Me.Controls.Add(Me.AreaTextBox)
        Me.Controls.Add(Me.PlacingModeLabel)
        Me.Controls.Add(Me.label4)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.ReturnTempTextBox)
        Me.Controls.Add(Me.SupplyTempTextBox)
        Me.Controls.Add(Me.ReturnTempLabel)
        Me.Controls.Add(Me.SupplyTempLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "FloorHeatingForm"
        Me.Text = "FloorHeatingForm"
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents label15 As System.Windows.Forms.Label
    Private WithEvents HeatingPowerLabel As System.Windows.Forms.Label
    Private WithEvents HeatingPowerTextBox As System.Windows.Forms.TextBox
    Private WithEvents label12 As System.Windows.Forms.Label
    Private WithEvents label10 As System.Windows.Forms.Label
    Private WithEvents PipeLengthLabel As System.Windows.Forms.Label
    Private WithEvents PipeLengthTextBox As System.Windows.Forms.TextBox
    Private WithEvents AreaLabel As System.Windows.Forms.Label
    Private WithEvents PipeDistanceComboBox As System.Windows.Forms.ComboBox
    Private WithEvents PipeDistanceLabel As System.Windows.Forms.Label
    Private WithEvents DiameterComboBox As System.Windows.Forms.ComboBox
    Private WithEvents DiameterLabel As System.Windows.Forms.Label
    Private WithEvents PlacingModeComboBox As System.Windows.Forms.ComboBox
    Public WithEvents AreaTextBox As System.Windows.Forms.TextBox
    Private WithEvents PlacingModeLabel As System.Windows.Forms.Label
    Private WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Private WithEvents ReturnTempTextBox As System.Windows.Forms.TextBox
    Private WithEvents SupplyTempTextBox As System.Windows.Forms.TextBox
    Private WithEvents ReturnTempLabel As System.Windows.Forms.Label
    Private WithEvents SupplyTempLabel As System.Windows.Forms.Label
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FontSizeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FontSizeLabel As System.Windows.Forms.Label
    Friend WithEvents ArcCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents UseWholeCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents TypeIdComboBox As System.Windows.Forms.ComboBox
    Private WithEvents TypeIdLabel As System.Windows.Forms.Label
    Private WithEvents FamilyComboBox As System.Windows.Forms.ComboBox
    Private WithEvents FamilyLabel As System.Windows.Forms.Label
    Private WithEvents FixingModeComboBox As System.Windows.Forms.ComboBox
    Private WithEvents FixingModeLabel As System.Windows.Forms.Label
    Private WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents Label5 As System.Windows.Forms.Label
    Private WithEvents RoomHeatingLabel As System.Windows.Forms.Label
    Private WithEvents RoomHeatingTextBox As System.Windows.Forms.TextBox
    Private WithEvents FlooringTypeComboBox As System.Windows.Forms.ComboBox
    Private WithEvents FlooringTypeLabel As System.Windows.Forms.Label
    Private WithEvents Label6 As System.Windows.Forms.Label
    Private WithEvents Label7 As System.Windows.Forms.Label
    Private WithEvents ThermalFactorTextBox As System.Windows.Forms.TextBox
    Private WithEvents ThermalFactorLabel As System.Windows.Forms.Label
    Private WithEvents Label8 As System.Windows.Forms.Label
    Private WithEvents HeatingPowerPerAreaLabel As System.Windows.Forms.Label
    Private WithEvents HeatingPowerPerAreaTextBox As System.Windows.Forms.TextBox
    Private WithEvents ZoneTypeLabel As System.Windows.Forms.Label
    Private WithEvents ZoneTypeComboBox As System.Windows.Forms.ComboBox
    Private WithEvents AverageTemperatureTextBox As System.Windows.Forms.TextBox
    Private WithEvents AverageTemperatureLabel As System.Windows.Forms.Label
    Private WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents DisableHatchCheckBox As System.Windows.Forms.CheckBox
End Class
