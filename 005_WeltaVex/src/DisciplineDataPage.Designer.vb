<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DisciplineDataPage
    Inherits WizardPage

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.WinterLabel = New System.Windows.Forms.Label()
        Me.WinterTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBox_BuildingType = New System.Windows.Forms.ComboBox()
        Me.HWLabel = New System.Windows.Forms.Label()
        Me.ComboBox_HWT = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Ceiling_heightTextBox = New System.Windows.Forms.TextBox()
        Me.Slab_thicknessTextBox = New System.Windows.Forms.TextBox()
        Me.CeilingHeightLabel = New System.Windows.Forms.Label()
        Me.SlabThicknessLabel = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.WaterConsumptionTextBox = New System.Windows.Forms.TextBox()
        Me.WaterConsLabel = New System.Windows.Forms.Label()
        Me.WaterGroupBox = New System.Windows.Forms.GroupBox()
        Me.WVelocityLabel = New System.Windows.Forms.Label()
        Me.WaterStrangVelocityLabel = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.WVelocityTextBox = New System.Windows.Forms.TextBox()
        Me.WaterStrangVelocityTextBox = New System.Windows.Forms.TextBox()
        Me.HeatingGroupBox = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.HeatingStrangVelocityLabel = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.HeatingStrangVelocityTextBox = New System.Windows.Forms.TextBox()
        Me.FixedLabel = New System.Windows.Forms.Label()
        Me.FixedReturnRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.FixedSupplyRadioButton = New System.Windows.Forms.RadioButton()
        Me.VelocityLabel = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.SupplyHeatingTemperatureLabel = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.ReturnHeatingTemperatureLabel = New System.Windows.Forms.Label()
        Me.ReturnHeatingTemperatureTextBox = New System.Windows.Forms.TextBox()
        Me.VelocityTextBox = New System.Windows.Forms.TextBox()
        Me.SupplyHeatingTemperatureTextBox = New System.Windows.Forms.TextBox()
        Me.FloorHeatingGroupBox = New System.Windows.Forms.GroupBox()
        Me.ReturnFloorHeatingTemperatureTextBox = New System.Windows.Forms.TextBox()
        Me.SupplyFloorHeatingTemperatureLabel = New System.Windows.Forms.Label()
        Me.SupplyFloorHeatingTemperatureTextBox = New System.Windows.Forms.TextBox()
        Me.ReturnFloorHeatingTemperatureLabel = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.CoolingForw = New System.Windows.Forms.Label()
        Me.CoolingBack = New System.Windows.Forms.Label()
        Me.CoolingGroupBox = New System.Windows.Forms.GroupBox()
        Me.txtCoolingForw = New System.Windows.Forms.TextBox()
        Me.txtCoolingBack = New System.Windows.Forms.TextBox()
        Me.CoolingForwC = New System.Windows.Forms.Label()
        Me.CoolingBackC = New System.Windows.Forms.Label()
        Me.Refrigerant = New System.Windows.Forms.Label()
        Me.ComboBox_Refrigerant = New System.Windows.Forms.ComboBox()
        Me.ViscosityLabel = New System.Windows.Forms.Label()
        Me.DensityLabel = New System.Windows.Forms.Label()
        Me.ViscosityULabel = New System.Windows.Forms.Label()
        Me.DensityULabel = New System.Windows.Forms.Label()
        Me.ViscosityTextBox = New System.Windows.Forms.TextBox()
        Me.DensityTextBox = New System.Windows.Forms.TextBox()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.WaterGroupBox.SuspendLayout()
        Me.HeatingGroupBox.SuspendLayout()
        Me.FloorHeatingGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'WinterLabel
        '
        Me.WinterLabel.AutoSize = True
        Me.WinterLabel.Location = New System.Drawing.Point(16, 22)
        Me.WinterLabel.Name = "WinterLabel"
        Me.WinterLabel.Size = New System.Drawing.Size(97, 13)
        Me.WinterLabel.TabIndex = 13
        Me.WinterLabel.Text = "Winter temperature"
        '
        'WinterTextBox
        '
        Me.WinterTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WinterTextBox.Location = New System.Drawing.Point(188, 19)
        Me.WinterTextBox.Name = "WinterTextBox"
        Me.WinterTextBox.Size = New System.Drawing.Size(177, 20)
        Me.WinterTextBox.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(67, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Building type"
        '
        'ComboBox_BuildingType
        '
        Me.ComboBox_BuildingType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_BuildingType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_BuildingType.FormattingEnabled = True
        Me.ComboBox_BuildingType.Location = New System.Drawing.Point(188, 19)
        Me.ComboBox_BuildingType.Name = "ComboBox_BuildingType"
        Me.ComboBox_BuildingType.Size = New System.Drawing.Size(206, 21)
        Me.ComboBox_BuildingType.TabIndex = 0
        '
        'HWLabel
        '
        Me.HWLabel.AutoSize = True
        Me.HWLabel.Location = New System.Drawing.Point(16, 22)
        Me.HWLabel.Name = "HWLabel"
        Me.HWLabel.Size = New System.Drawing.Size(112, 13)
        Me.HWLabel.TabIndex = 7
        Me.HWLabel.Text = "Hot water temperature"
        '
        'ComboBox_HWT
        '
        Me.ComboBox_HWT.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_HWT.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_HWT.FormattingEnabled = True
        Me.ComboBox_HWT.Location = New System.Drawing.Point(188, 19)
        Me.ComboBox_HWT.Name = "ComboBox_HWT"
        Me.ComboBox_HWT.Size = New System.Drawing.Size(177, 21)
        Me.ComboBox_HWT.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(371, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(18, 13)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "°C"
        Me.Label3.UseMnemonic = False
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(371, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(18, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "°C"
        Me.Label4.UseMnemonic = False
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(371, 101)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(23, 13)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "mm"
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(371, 75)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(23, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "mm"
        '
        'Ceiling_heightTextBox
        '
        Me.Ceiling_heightTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ceiling_heightTextBox.Location = New System.Drawing.Point(188, 98)
        Me.Ceiling_heightTextBox.Name = "Ceiling_heightTextBox"
        Me.Ceiling_heightTextBox.Size = New System.Drawing.Size(177, 20)
        Me.Ceiling_heightTextBox.TabIndex = 3
        '
        'Slab_thicknessTextBox
        '
        Me.Slab_thicknessTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Slab_thicknessTextBox.Location = New System.Drawing.Point(188, 72)
        Me.Slab_thicknessTextBox.Name = "Slab_thicknessTextBox"
        Me.Slab_thicknessTextBox.Size = New System.Drawing.Size(177, 20)
        Me.Slab_thicknessTextBox.TabIndex = 2
        '
        'CeilingHeightLabel
        '
        Me.CeilingHeightLabel.AutoSize = True
        Me.CeilingHeightLabel.Location = New System.Drawing.Point(16, 101)
        Me.CeilingHeightLabel.Name = "CeilingHeightLabel"
        Me.CeilingHeightLabel.Size = New System.Drawing.Size(70, 13)
        Me.CeilingHeightLabel.TabIndex = 7
        Me.CeilingHeightLabel.Text = "Ceiling height"
        '
        'SlabThicknessLabel
        '
        Me.SlabThicknessLabel.AutoSize = True
        Me.SlabThicknessLabel.Location = New System.Drawing.Point(16, 75)
        Me.SlabThicknessLabel.Name = "SlabThicknessLabel"
        Me.SlabThicknessLabel.Size = New System.Drawing.Size(76, 13)
        Me.SlabThicknessLabel.TabIndex = 6
        Me.SlabThicknessLabel.Text = "Slab thickness"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.WaterConsumptionTextBox)
        Me.GroupBox2.Controls.Add(Me.WaterConsLabel)
        Me.GroupBox2.Controls.Add(Me.ComboBox_BuildingType)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.SlabThicknessLabel)
        Me.GroupBox2.Controls.Add(Me.Ceiling_heightTextBox)
        Me.GroupBox2.Controls.Add(Me.CeilingHeightLabel)
        Me.GroupBox2.Controls.Add(Me.Slab_thicknessTextBox)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(437, 134)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        '
        'Label14
        '
        Me.Label14.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(371, 49)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(0, 13)
        Me.Label14.TabIndex = 0
        '
        'WaterConsumptionTextBox
        '
        Me.WaterConsumptionTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WaterConsumptionTextBox.Location = New System.Drawing.Point(188, 46)
        Me.WaterConsumptionTextBox.Name = "WaterConsumptionTextBox"
        Me.WaterConsumptionTextBox.Size = New System.Drawing.Size(177, 20)
        Me.WaterConsumptionTextBox.TabIndex = 1
        '
        'WaterConsLabel
        '
        Me.WaterConsLabel.AutoSize = True
        Me.WaterConsLabel.Location = New System.Drawing.Point(16, 49)
        Me.WaterConsLabel.Name = "WaterConsLabel"
        Me.WaterConsLabel.Size = New System.Drawing.Size(99, 13)
        Me.WaterConsLabel.TabIndex = 2
        Me.WaterConsLabel.Text = "Water consumption"
        '
        'WaterGroupBox
        '
        Me.WaterGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WaterGroupBox.Controls.Add(Me.WVelocityLabel)
        Me.WaterGroupBox.Controls.Add(Me.WaterStrangVelocityLabel)
        Me.WaterGroupBox.Controls.Add(Me.Label15)
        Me.WaterGroupBox.Controls.Add(Me.Label12)
        Me.WaterGroupBox.Controls.Add(Me.WVelocityTextBox)
        Me.WaterGroupBox.Controls.Add(Me.WaterStrangVelocityTextBox)
        Me.WaterGroupBox.Controls.Add(Me.HWLabel)
        Me.WaterGroupBox.Controls.Add(Me.Label4)
        Me.WaterGroupBox.Controls.Add(Me.ComboBox_HWT)
        Me.WaterGroupBox.Location = New System.Drawing.Point(16, 143)
        Me.WaterGroupBox.Name = "WaterGroupBox"
        Me.WaterGroupBox.Size = New System.Drawing.Size(437, 104)
        Me.WaterGroupBox.TabIndex = 1
        Me.WaterGroupBox.TabStop = False
        Me.WaterGroupBox.Text = "Water"
        '
        'WVelocityLabel
        '
        Me.WVelocityLabel.AutoSize = True
        Me.WVelocityLabel.Location = New System.Drawing.Point(16, 49)
        Me.WVelocityLabel.Name = "WVelocityLabel"
        Me.WVelocityLabel.Size = New System.Drawing.Size(44, 13)
        Me.WVelocityLabel.TabIndex = 0
        Me.WVelocityLabel.Text = "Velocity"
        '
        'WaterStrangVelocityLabel
        '
        Me.WaterStrangVelocityLabel.AutoSize = True
        Me.WaterStrangVelocityLabel.Location = New System.Drawing.Point(16, 75)
        Me.WaterStrangVelocityLabel.Name = "WaterStrangVelocityLabel"
        Me.WaterStrangVelocityLabel.Size = New System.Drawing.Size(77, 13)
        Me.WaterStrangVelocityLabel.TabIndex = 1
        Me.WaterStrangVelocityLabel.Text = "Strang velocity"
        '
        'Label15
        '
        Me.Label15.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(371, 49)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(25, 13)
        Me.Label15.TabIndex = 2
        Me.Label15.Text = "m/s"
        '
        'Label12
        '
        Me.Label12.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(371, 75)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(25, 13)
        Me.Label12.TabIndex = 3
        Me.Label12.Text = "m/s"
        '
        'WVelocityTextBox
        '
        Me.WVelocityTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WVelocityTextBox.Location = New System.Drawing.Point(188, 46)
        Me.WVelocityTextBox.Name = "WVelocityTextBox"
        Me.WVelocityTextBox.Size = New System.Drawing.Size(177, 20)
        Me.WVelocityTextBox.TabIndex = 5
        '
        'WaterStrangVelocityTextBox
        '
        Me.WaterStrangVelocityTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WaterStrangVelocityTextBox.Location = New System.Drawing.Point(188, 72)
        Me.WaterStrangVelocityTextBox.Name = "WaterStrangVelocityTextBox"
        Me.WaterStrangVelocityTextBox.Size = New System.Drawing.Size(177, 20)
        Me.WaterStrangVelocityTextBox.TabIndex = 6
        '
        'HeatingGroupBox
        '
        Me.HeatingGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HeatingGroupBox.Controls.Add(Me.Label2)
        Me.HeatingGroupBox.Controls.Add(Me.HeatingStrangVelocityLabel)
        Me.HeatingGroupBox.Controls.Add(Me.Label13)
        Me.HeatingGroupBox.Controls.Add(Me.HeatingStrangVelocityTextBox)
        Me.HeatingGroupBox.Controls.Add(Me.FixedLabel)
        Me.HeatingGroupBox.Controls.Add(Me.FixedReturnRadioButton)
        Me.HeatingGroupBox.Controls.Add(Me.Label9)
        Me.HeatingGroupBox.Controls.Add(Me.WinterTextBox)
        Me.HeatingGroupBox.Controls.Add(Me.WinterLabel)
        Me.HeatingGroupBox.Controls.Add(Me.FixedSupplyRadioButton)
        Me.HeatingGroupBox.Controls.Add(Me.Label3)
        Me.HeatingGroupBox.Controls.Add(Me.VelocityLabel)
        Me.HeatingGroupBox.Controls.Add(Me.Label10)
        Me.HeatingGroupBox.Controls.Add(Me.SupplyHeatingTemperatureLabel)
        Me.HeatingGroupBox.Controls.Add(Me.Label11)
        Me.HeatingGroupBox.Controls.Add(Me.ReturnHeatingTemperatureLabel)
        Me.HeatingGroupBox.Controls.Add(Me.ReturnHeatingTemperatureTextBox)
        Me.HeatingGroupBox.Controls.Add(Me.VelocityTextBox)
        Me.HeatingGroupBox.Controls.Add(Me.SupplyHeatingTemperatureTextBox)
        Me.HeatingGroupBox.Location = New System.Drawing.Point(16, 253)
        Me.HeatingGroupBox.Name = "HeatingGroupBox"
        Me.HeatingGroupBox.Size = New System.Drawing.Size(437, 162)
        Me.HeatingGroupBox.TabIndex = 2
        Me.HeatingGroupBox.TabStop = False
        Me.HeatingGroupBox.Text = "Heating"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(328, 74)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(25, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "m/s"
        '
        'HeatingStrangVelocityLabel
        '
        Me.HeatingStrangVelocityLabel.AutoSize = True
        Me.HeatingStrangVelocityLabel.Location = New System.Drawing.Point(16, 74)
        Me.HeatingStrangVelocityLabel.Name = "HeatingStrangVelocityLabel"
        Me.HeatingStrangVelocityLabel.Size = New System.Drawing.Size(77, 13)
        Me.HeatingStrangVelocityLabel.TabIndex = 1
        Me.HeatingStrangVelocityLabel.Text = "Strang velocity"
        '
        'Label13
        '
        Me.Label13.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(328, 48)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(25, 13)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "m/s"
        '
        'HeatingStrangVelocityTextBox
        '
        Me.HeatingStrangVelocityTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HeatingStrangVelocityTextBox.Location = New System.Drawing.Point(188, 71)
        Me.HeatingStrangVelocityTextBox.Name = "HeatingStrangVelocityTextBox"
        Me.HeatingStrangVelocityTextBox.Size = New System.Drawing.Size(134, 20)
        Me.HeatingStrangVelocityTextBox.TabIndex = 9
        '
        'FixedLabel
        '
        Me.FixedLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FixedLabel.AutoSize = True
        Me.FixedLabel.Location = New System.Drawing.Point(370, 74)
        Me.FixedLabel.Name = "FixedLabel"
        Me.FixedLabel.Size = New System.Drawing.Size(32, 13)
        Me.FixedLabel.TabIndex = 10
        Me.FixedLabel.Text = "Fixed"
        '
        'FixedReturnRadioButton
        '
        Me.FixedReturnRadioButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FixedReturnRadioButton.AutoSize = True
        Me.FixedReturnRadioButton.Location = New System.Drawing.Point(373, 126)
        Me.FixedReturnRadioButton.Name = "FixedReturnRadioButton"
        Me.FixedReturnRadioButton.Size = New System.Drawing.Size(14, 13)
        Me.FixedReturnRadioButton.TabIndex = 11
        Me.FixedReturnRadioButton.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(328, 126)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(18, 13)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "°C"
        '
        'FixedSupplyRadioButton
        '
        Me.FixedSupplyRadioButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FixedSupplyRadioButton.AutoSize = True
        Me.FixedSupplyRadioButton.Checked = True
        Me.FixedSupplyRadioButton.Location = New System.Drawing.Point(373, 100)
        Me.FixedSupplyRadioButton.Name = "FixedSupplyRadioButton"
        Me.FixedSupplyRadioButton.Size = New System.Drawing.Size(14, 13)
        Me.FixedSupplyRadioButton.TabIndex = 14
        Me.FixedSupplyRadioButton.TabStop = True
        Me.FixedSupplyRadioButton.UseVisualStyleBackColor = True
        '
        'VelocityLabel
        '
        Me.VelocityLabel.AutoSize = True
        Me.VelocityLabel.Location = New System.Drawing.Point(16, 48)
        Me.VelocityLabel.Name = "VelocityLabel"
        Me.VelocityLabel.Size = New System.Drawing.Size(44, 13)
        Me.VelocityLabel.TabIndex = 16
        Me.VelocityLabel.Text = "Velocity"
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(328, 100)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(18, 13)
        Me.Label10.TabIndex = 17
        Me.Label10.Text = "°C"
        '
        'SupplyHeatingTemperatureLabel
        '
        Me.SupplyHeatingTemperatureLabel.AutoSize = True
        Me.SupplyHeatingTemperatureLabel.Location = New System.Drawing.Point(16, 100)
        Me.SupplyHeatingTemperatureLabel.Name = "SupplyHeatingTemperatureLabel"
        Me.SupplyHeatingTemperatureLabel.Size = New System.Drawing.Size(142, 13)
        Me.SupplyHeatingTemperatureLabel.TabIndex = 18
        Me.SupplyHeatingTemperatureLabel.Text = "Supply heating temperature: "
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(328, 22)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(25, 13)
        Me.Label11.TabIndex = 19
        Me.Label11.Text = "m/s"
        '
        'ReturnHeatingTemperatureLabel
        '
        Me.ReturnHeatingTemperatureLabel.AutoSize = True
        Me.ReturnHeatingTemperatureLabel.Location = New System.Drawing.Point(16, 126)
        Me.ReturnHeatingTemperatureLabel.Name = "ReturnHeatingTemperatureLabel"
        Me.ReturnHeatingTemperatureLabel.Size = New System.Drawing.Size(142, 13)
        Me.ReturnHeatingTemperatureLabel.TabIndex = 20
        Me.ReturnHeatingTemperatureLabel.Text = "Return heating temperature: "
        '
        'ReturnHeatingTemperatureTextBox
        '
        Me.ReturnHeatingTemperatureTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReturnHeatingTemperatureTextBox.Location = New System.Drawing.Point(188, 123)
        Me.ReturnHeatingTemperatureTextBox.Name = "ReturnHeatingTemperatureTextBox"
        Me.ReturnHeatingTemperatureTextBox.Size = New System.Drawing.Size(134, 20)
        Me.ReturnHeatingTemperatureTextBox.TabIndex = 11
        '
        'VelocityTextBox
        '
        Me.VelocityTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VelocityTextBox.Location = New System.Drawing.Point(188, 45)
        Me.VelocityTextBox.Name = "VelocityTextBox"
        Me.VelocityTextBox.Size = New System.Drawing.Size(134, 20)
        Me.VelocityTextBox.TabIndex = 8
        '
        'SupplyHeatingTemperatureTextBox
        '
        Me.SupplyHeatingTemperatureTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SupplyHeatingTemperatureTextBox.Location = New System.Drawing.Point(188, 97)
        Me.SupplyHeatingTemperatureTextBox.Name = "SupplyHeatingTemperatureTextBox"
        Me.SupplyHeatingTemperatureTextBox.Size = New System.Drawing.Size(134, 20)
        Me.SupplyHeatingTemperatureTextBox.TabIndex = 10
        '
        'FloorHeatingGroupBox
        '
        Me.FloorHeatingGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FloorHeatingGroupBox.Controls.Add(Me.ReturnFloorHeatingTemperatureTextBox)
        Me.FloorHeatingGroupBox.Controls.Add(Me.SupplyFloorHeatingTemperatureLabel)
        Me.FloorHeatingGroupBox.Controls.Add(Me.SupplyFloorHeatingTemperatureTextBox)
        Me.FloorHeatingGroupBox.Controls.Add(Me.ReturnFloorHeatingTemperatureLabel)
        Me.FloorHeatingGroupBox.Controls.Add(Me.Label18)
        Me.FloorHeatingGroupBox.Controls.Add(Me.Label19)
        Me.FloorHeatingGroupBox.Location = New System.Drawing.Point(16, 421)
        Me.FloorHeatingGroupBox.Name = "FloorHeatingGroupBox"
        Me.FloorHeatingGroupBox.Size = New System.Drawing.Size(437, 104)
        Me.FloorHeatingGroupBox.TabIndex = 3
        Me.FloorHeatingGroupBox.TabStop = False
        Me.FloorHeatingGroupBox.Text = "Floor heating"
        '
        'ReturnFloorHeatingTemperatureTextBox
        '
        Me.ReturnFloorHeatingTemperatureTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReturnFloorHeatingTemperatureTextBox.Location = New System.Drawing.Point(188, 56)
        Me.ReturnFloorHeatingTemperatureTextBox.Name = "ReturnFloorHeatingTemperatureTextBox"
        Me.ReturnFloorHeatingTemperatureTextBox.Size = New System.Drawing.Size(134, 20)
        Me.ReturnFloorHeatingTemperatureTextBox.TabIndex = 13
        '
        'SupplyFloorHeatingTemperatureLabel
        '
        Me.SupplyFloorHeatingTemperatureLabel.AutoSize = True
        Me.SupplyFloorHeatingTemperatureLabel.Location = New System.Drawing.Point(16, 32)
        Me.SupplyFloorHeatingTemperatureLabel.Name = "SupplyFloorHeatingTemperatureLabel"
        Me.SupplyFloorHeatingTemperatureLabel.Size = New System.Drawing.Size(136, 13)
        Me.SupplyFloorHeatingTemperatureLabel.TabIndex = 14
        Me.SupplyFloorHeatingTemperatureLabel.Text = "Supply heating temperature"
        '
        'SupplyFloorHeatingTemperatureTextBox
        '
        Me.SupplyFloorHeatingTemperatureTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SupplyFloorHeatingTemperatureTextBox.Location = New System.Drawing.Point(188, 29)
        Me.SupplyFloorHeatingTemperatureTextBox.Name = "SupplyFloorHeatingTemperatureTextBox"
        Me.SupplyFloorHeatingTemperatureTextBox.Size = New System.Drawing.Size(134, 20)
        Me.SupplyFloorHeatingTemperatureTextBox.TabIndex = 12
        '
        'ReturnFloorHeatingTemperatureLabel
        '
        Me.ReturnFloorHeatingTemperatureLabel.AutoSize = True
        Me.ReturnFloorHeatingTemperatureLabel.Location = New System.Drawing.Point(16, 59)
        Me.ReturnFloorHeatingTemperatureLabel.Name = "ReturnFloorHeatingTemperatureLabel"
        Me.ReturnFloorHeatingTemperatureLabel.Size = New System.Drawing.Size(136, 13)
        Me.ReturnFloorHeatingTemperatureLabel.TabIndex = 15
        Me.ReturnFloorHeatingTemperatureLabel.Text = "Return heating temperature"
        '
        'Label18
        '
        Me.Label18.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(328, 59)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(18, 13)
        Me.Label18.TabIndex = 16
        Me.Label18.Text = "°C"
        Me.Label18.UseMnemonic = False
        '
        'Label19
        '
        Me.Label19.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(328, 32)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(18, 13)
        Me.Label19.TabIndex = 17
        Me.Label19.Text = "°C"
        Me.Label19.UseMnemonic = False
        '
        'CoolingGroupBox
        '
        Me.CoolingGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CoolingGroupBox.Controls.Add(Me.txtCoolingBack)
        Me.CoolingGroupBox.Controls.Add(Me.txtCoolingForw)
        Me.CoolingGroupBox.Controls.Add(Me.CoolingBack)
        Me.CoolingGroupBox.Controls.Add(Me.CoolingBackC)
        Me.CoolingGroupBox.Controls.Add(Me.CoolingForw)
        Me.CoolingGroupBox.Controls.Add(Me.CoolingForwC)
        Me.CoolingGroupBox.Controls.Add(Me.Refrigerant)
        Me.CoolingGroupBox.Controls.Add(Me.ComboBox_Refrigerant)
        Me.CoolingGroupBox.Controls.Add(Me.ViscosityLabel)
        Me.CoolingGroupBox.Controls.Add(Me.DensityLabel)
        Me.CoolingGroupBox.Controls.Add(Me.ViscosityULabel)
        Me.CoolingGroupBox.Controls.Add(Me.DensityULabel)
        Me.CoolingGroupBox.Controls.Add(Me.ViscosityTextBox)
        Me.CoolingGroupBox.Controls.Add(Me.DensityTextBox)
        Me.CoolingGroupBox.Location = New System.Drawing.Point(16, 535)
        Me.CoolingGroupBox.Name = "CoolingGroupBox"
        Me.CoolingGroupBox.Size = New System.Drawing.Size(437, 164)
        Me.CoolingGroupBox.TabIndex = 3
        Me.CoolingGroupBox.TabStop = False
        Me.CoolingGroupBox.Text = "Cooling"
        '
        'txtCoolingForw
        '
        Me.txtCoolingForw.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCoolingForw.Location = New System.Drawing.Point(188, 29)
        Me.txtCoolingForw.Name = "txtCoolingForw"
        Me.txtCoolingForw.Size = New System.Drawing.Size(134, 20)
        Me.txtCoolingForw.TabIndex = 12
        '
        'CoolingForw
        '
        Me.CoolingForw.AutoSize = True
        Me.CoolingForw.Location = New System.Drawing.Point(16, 32)
        Me.CoolingForw.Name = "CoolingForw"
        Me.CoolingForw.Size = New System.Drawing.Size(136, 13)
        Me.CoolingForw.TabIndex = 14
        Me.CoolingForw.Text = "Forward temperature"
        '
        'txtCoolingBack
        '
        Me.txtCoolingBack.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCoolingBack.Location = New System.Drawing.Point(188, 56)
        Me.txtCoolingBack.Name = "txtCoolingBack"
        Me.txtCoolingBack.Size = New System.Drawing.Size(134, 20)
        Me.txtCoolingBack.TabIndex = 13
        '
        'CoolingBack
        '
        Me.CoolingBack.AutoSize = True
        Me.CoolingBack.Location = New System.Drawing.Point(16, 59)
        Me.CoolingBack.Name = "CoolingBack"
        Me.CoolingBack.Size = New System.Drawing.Size(136, 13)
        Me.CoolingBack.TabIndex = 15
        Me.CoolingBack.Text = "Return temperature"
        '
        'CoolingBackC
        '
        Me.CoolingBackC.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CoolingBackC.AutoSize = True
        Me.CoolingBackC.Location = New System.Drawing.Point(328, 59)
        Me.CoolingBackC.Name = "CoolingBackC"
        Me.CoolingBackC.Size = New System.Drawing.Size(18, 13)
        Me.CoolingBackC.TabIndex = 16
        Me.CoolingBackC.Text = "°C"
        Me.CoolingBackC.UseMnemonic = False
        '
        'CoolingForwC
        '
        Me.CoolingForwC.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CoolingForwC.AutoSize = True
        Me.CoolingForwC.Location = New System.Drawing.Point(328, 32)
        Me.CoolingForwC.Name = "CoolingForwC"
        Me.CoolingForwC.Size = New System.Drawing.Size(18, 13)
        Me.CoolingForwC.TabIndex = 17
        Me.CoolingForwC.Text = "°C"
        Me.CoolingForwC.UseMnemonic = False
        '
        'Refrigerant
        '
        Me.Refrigerant.AutoSize = True
        Me.Refrigerant.Location = New System.Drawing.Point(16, 86)
        Me.Refrigerant.Name = "Refrigerant"
        Me.Refrigerant.Size = New System.Drawing.Size(18, 13)
        Me.Refrigerant.TabIndex = 18
        Me.Refrigerant.Text = "Refrigerant"
        '
        'ComboBox_Refrigerant
        '
        Me.ComboBox_Refrigerant.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_Refrigerant.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.ComboBox_Refrigerant.FormattingEnabled = True
        Me.ComboBox_Refrigerant.Location = New System.Drawing.Point(188, 83)
        Me.ComboBox_Refrigerant.Name = "ComboBox_Refrigerant"
        Me.ComboBox_Refrigerant.Size = New System.Drawing.Size(206, 21)
        Me.ComboBox_Refrigerant.TabIndex = 20
        '
        'ViscosityLabel
        '
        Me.ViscosityLabel.AutoSize = True
        Me.ViscosityLabel.Location = New System.Drawing.Point(16, 113)
        Me.ViscosityLabel.Name = "Viscosity"
        Me.ViscosityLabel.Size = New System.Drawing.Size(18, 13)
        Me.ViscosityLabel.TabIndex = 21
        Me.ViscosityLabel.Text = "Viscosity"
        '
        'DensityLabel
        '
        Me.DensityLabel.AutoSize = True
        Me.DensityLabel.Location = New System.Drawing.Point(188, 113)
        Me.DensityLabel.Name = "Density"
        Me.DensityLabel.Size = New System.Drawing.Size(18, 13)
        Me.DensityLabel.TabIndex = 22
        Me.DensityLabel.Text = "Density"
        '
        'ViscosityTextBox
        '
        Me.ViscosityTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ViscosityTextBox.Location = New System.Drawing.Point(90, 111)
        Me.ViscosityTextBox.Name = "ViscosityTextBox"
        Me.ViscosityTextBox.Size = New System.Drawing.Size(55, 20)
        Me.ViscosityTextBox.TabIndex = 23
        '
        'DensityTextBox
        '
        Me.DensityTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DensityTextBox.Location = New System.Drawing.Point(240, 111)
        Me.DensityTextBox.Name = "DensityTextBox"
        Me.DensityTextBox.Size = New System.Drawing.Size(55, 20)
        Me.DensityTextBox.TabIndex = 24
        '
        'ViscosityULabel
        '
        Me.ViscosityULabel.AutoSize = True
        Me.ViscosityULabel.Location = New System.Drawing.Point(148, 113)
        Me.ViscosityULabel.Name = "ViscosityuNIT"
        Me.ViscosityULabel.Size = New System.Drawing.Size(18, 13)
        Me.ViscosityULabel.TabIndex = 28
        Me.ViscosityULabel.Text = "Pa*s"
        '
        'DensityULabel
        '
        Me.DensityULabel.AutoSize = True
        Me.DensityULabel.Location = New System.Drawing.Point(298, 113)
        Me.DensityULabel.Name = "DensityUnit"
        Me.DensityULabel.Size = New System.Drawing.Size(18, 13)
        Me.DensityULabel.TabIndex = 29
        Me.DensityULabel.Text = "kg/m³"
        '
        'DisciplineDataPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = False
        Me.AutoScroll = True
        Me.Caption = "Project site datas"
        Me.Controls.Add(Me.FloorHeatingGroupBox)
        Me.Controls.Add(Me.HeatingGroupBox)
        Me.Controls.Add(Me.WaterGroupBox)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.CoolingGroupBox)
        Me.Name = "DisciplineDataPage"
        Me.Size = New System.Drawing.Size(470, 728)
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.WaterGroupBox.ResumeLayout(False)
        Me.WaterGroupBox.PerformLayout()
        Me.HeatingGroupBox.ResumeLayout(False)
        Me.HeatingGroupBox.PerformLayout()
        Me.FloorHeatingGroupBox.ResumeLayout(False)
        Me.FloorHeatingGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WinterLabel As System.Windows.Forms.Label
    Protected WithEvents WinterTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_BuildingType As System.Windows.Forms.ComboBox
    Friend WithEvents HWLabel As System.Windows.Forms.Label
    Friend WithEvents ComboBox_HWT As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Private WithEvents Label5 As System.Windows.Forms.Label
    Private WithEvents Label6 As System.Windows.Forms.Label
    Private WithEvents Ceiling_heightTextBox As System.Windows.Forms.TextBox
    Private WithEvents Slab_thicknessTextBox As System.Windows.Forms.TextBox
    Private WithEvents CeilingHeightLabel As System.Windows.Forms.Label
    Private WithEvents SlabThicknessLabel As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents WaterGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents HeatingGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents VelocityLabel As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents SupplyHeatingTemperatureLabel As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ReturnHeatingTemperatureLabel As System.Windows.Forms.Label
    Friend WithEvents ReturnHeatingTemperatureTextBox As System.Windows.Forms.TextBox
    Friend WithEvents VelocityTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SupplyHeatingTemperatureTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FixedLabel As System.Windows.Forms.Label
    Friend WithEvents FixedReturnRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FixedSupplyRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FloorHeatingGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents SupplyFloorHeatingTemperatureLabel As System.Windows.Forms.Label
    Protected WithEvents SupplyFloorHeatingTemperatureTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ReturnFloorHeatingTemperatureLabel As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents ReturnFloorHeatingTemperatureTextBox As System.Windows.Forms.TextBox
    Friend WithEvents WaterStrangVelocityLabel As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents WaterStrangVelocityTextBox As System.Windows.Forms.TextBox
    Friend WithEvents HeatingStrangVelocityLabel As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents HeatingStrangVelocityTextBox As System.Windows.Forms.TextBox
    Friend WithEvents WaterConsumptionTextBox As System.Windows.Forms.TextBox
    Private WithEvents WaterConsLabel As System.Windows.Forms.Label
    Private WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents WVelocityLabel As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents WVelocityTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CoolingForw As System.Windows.Forms.Label
    Friend WithEvents CoolingBack As System.Windows.Forms.Label
    Friend WithEvents CoolingGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents txtCoolingForw As System.Windows.Forms.TextBox
    Friend WithEvents txtCoolingBack As System.Windows.Forms.TextBox
    Friend WithEvents CoolingForwC As System.Windows.Forms.Label
    Friend WithEvents CoolingBackC As System.Windows.Forms.Label
    Friend WithEvents Refrigerant As System.Windows.Forms.Label
    Friend WithEvents ComboBox_Refrigerant As System.Windows.Forms.ComboBox
    Friend WithEvents ViscosityLabel As System.Windows.Forms.Label
    Friend WithEvents DensityLabel As System.Windows.Forms.Label
    Friend WithEvents ViscosityTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DensityTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ViscosityULabel As System.Windows.Forms.Label
    Friend WithEvents DensityULabel As System.Windows.Forms.Label

End Class
