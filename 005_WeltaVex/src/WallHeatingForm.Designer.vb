Partial Class WallHeatingForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label_temp2 = New System.Windows.Forms.Label()
        Me.Label_temp = New System.Windows.Forms.Label()
        Me.TextBox_Thickness = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label_Thickness = New System.Windows.Forms.Label()
        Me.CheckBox_Hatching = New System.Windows.Forms.CheckBox()
        Me.Label_AverageTempCooling = New System.Windows.Forms.Label()
        Me.TextBox_AVTemp_Cooling = New System.Windows.Forms.TextBox()
        Me.Label_AverageTempHeating = New System.Windows.Forms.Label()
        Me.TextBox_AVTemp_Heating = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label_Cooling2 = New System.Windows.Forms.Label()
        Me.TextBox_Cooling_Return = New System.Windows.Forms.TextBox()
        Me.Label_Heating2 = New System.Windows.Forms.Label()
        Me.TextBox_Heating_Return = New System.Windows.Forms.TextBox()
        Me.Label_Cooling1 = New System.Windows.Forms.Label()
        Me.TextBox_Cooling_Supply = New System.Windows.Forms.TextBox()
        Me.Label_Heating1 = New System.Windows.Forms.Label()
        Me.TextBox_FontSize = New System.Windows.Forms.TextBox()
        Me.Label_FontSize = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label_AverageTemp = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.TextBox_CoolingPowerPArea = New System.Windows.Forms.TextBox()
        Me.Label_CoolingPowerPerArea = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.TextBox_CoolingPower = New System.Windows.Forms.TextBox()
        Me.Label_CoolingPower = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.TextBox_HeatingPowerPArea = New System.Windows.Forms.TextBox()
        Me.Label_HeatingPowerPerArea = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TextBox_HeatingPower = New System.Windows.Forms.TextBox()
        Me.Label_HeatingPower = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TextBox_RoomHL = New System.Windows.Forms.TextBox()
        Me.Label_HeatLoad = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TextBox_RoomHP = New System.Windows.Forms.TextBox()
        Me.Label_RoomHeating = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label_Return = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBox_Heating_Supply = New System.Windows.Forms.TextBox()
        Me.Label_Supply = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBox_Lambda = New System.Windows.Forms.TextBox()
        Me.Label_Lambda = New System.Windows.Forms.Label()
        Me.ComboBox_Cladding = New System.Windows.Forms.ComboBox()
        Me.Label_Cladding = New System.Windows.Forms.Label()
        Me.ComboBox_Diameter = New System.Windows.Forms.ComboBox()
        Me.Label_Diameter = New System.Windows.Forms.Label()
        Me.CheckBox_Cooling = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Heating = New System.Windows.Forms.CheckBox()
        Me.Label_Function = New System.Windows.Forms.Label()
        Me.ComboBox_Family = New System.Windows.Forms.ComboBox()
        Me.Label_Family = New System.Windows.Forms.Label()
        Me.Label_PipeLength = New System.Windows.Forms.Label()
        Me.ComboBox4 = New System.Windows.Forms.ComboBox()
        Me.Label_Selected = New System.Windows.Forms.Label()
        Me.Button_Add = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnFinish = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Label_SelectedItem = New System.Windows.Forms.Label()
        Me.Label_Circ = New System.Windows.Forms.Label()
        Me.TextBox_Circ = New System.Windows.Forms.TextBox()
        Me.Label_Area = New System.Windows.Forms.Label()
        Me.Label_PipeDist = New System.Windows.Forms.Label()
        Me.ComboBox_PipeDist = New System.Windows.Forms.ComboBox()
        Me.GroupBox_Circ1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label_PD3 = New System.Windows.Forms.Label()
        Me.TextBox_PD3 = New System.Windows.Forms.TextBox()
        Me.Label_PD2 = New System.Windows.Forms.Label()
        Me.TextBox_PD2 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label_PD1 = New System.Windows.Forms.Label()
        Me.TextBox_PD1 = New System.Windows.Forms.TextBox()
        Me.Label_PL = New System.Windows.Forms.Label()
        Me.ComboBox_Register = New System.Windows.Forms.ComboBox()
        Me.Label_Register = New System.Windows.Forms.Label()
        Me.GroupBox_Circ2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label_PD32 = New System.Windows.Forms.Label()
        Me.TextBox_PD32 = New System.Windows.Forms.TextBox()
        Me.Label_PD22 = New System.Windows.Forms.Label()
        Me.TextBox_PD22 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label_PD12 = New System.Windows.Forms.Label()
        Me.TextBox_PD12 = New System.Windows.Forms.TextBox()
        Me.Label_PL2 = New System.Windows.Forms.Label()
        Me.ComboBox_Register2 = New System.Windows.Forms.ComboBox()
        Me.Label_Register2 = New System.Windows.Forms.Label()
        Me.Label_PipeDist2 = New System.Windows.Forms.Label()
        Me.ComboBox_PipeDist2 = New System.Windows.Forms.ComboBox()
        Me.GroupBox_Circ3 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label_PD33 = New System.Windows.Forms.Label()
        Me.TextBox_PD33 = New System.Windows.Forms.TextBox()
        Me.Label_PD23 = New System.Windows.Forms.Label()
        Me.TextBox_PD23 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label_PD13 = New System.Windows.Forms.Label()
        Me.TextBox_PD13 = New System.Windows.Forms.TextBox()
        Me.Label_PL3 = New System.Windows.Forms.Label()
        Me.ComboBox_Register3 = New System.Windows.Forms.ComboBox()
        Me.Label_Register3 = New System.Windows.Forms.Label()
        Me.Label_PipeDist3 = New System.Windows.Forms.Label()
        Me.ComboBox_PipeDist3 = New System.Windows.Forms.ComboBox()
        Me.Label_PD0 = New System.Windows.Forms.Label()
        Me.ComboBox_PD0 = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.TextBox_DryNumber = New System.Windows.Forms.TextBox()
        Me.Label_DryRegister55 = New System.Windows.Forms.Label()
        Me.Label_DryNumber = New System.Windows.Forms.Label()
        Me.Label_DryRegister1 = New System.Windows.Forms.Label()
        Me.Label_DryRegister2 = New System.Windows.Forms.Label()
        Me.Label_DryRegister3 = New System.Windows.Forms.Label()
        Me.CheckBox_NeedLabel = New System.Windows.Forms.CheckBox()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox_Circ1.SuspendLayout()
        Me.GroupBox_Circ2.SuspendLayout()
        Me.GroupBox_Circ3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label_temp2
        '
        Me.Label_temp2.Location = New System.Drawing.Point(15, 240)
        Me.Label_temp2.Name = "Label_temp2"
        Me.Label_temp2.Size = New System.Drawing.Size(431, 16)
        Me.Label_temp2.TabIndex = 61
        '
        'Label_temp
        '
        Me.Label_temp.Location = New System.Drawing.Point(13, 163)
        Me.Label_temp.Name = "Label_temp"
        Me.Label_temp.Size = New System.Drawing.Size(433, 16)
        Me.Label_temp.TabIndex = 60
        '
        'TextBox_Thickness
        '
        Me.TextBox_Thickness.Location = New System.Drawing.Point(97, 179)
        Me.TextBox_Thickness.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBox_Thickness.Name = "TextBox_Thickness"
        Me.TextBox_Thickness.Size = New System.Drawing.Size(40, 22)
        Me.TextBox_Thickness.TabIndex = 59
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(144, 182)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(30, 17)
        Me.Label5.TabIndex = 58
        Me.Label5.Text = "mm"
        '
        'Label_Thickness
        '
        Me.Label_Thickness.AutoSize = True
        Me.Label_Thickness.Location = New System.Drawing.Point(16, 182)
        Me.Label_Thickness.Name = "Label_Thickness"
        Me.Label_Thickness.Size = New System.Drawing.Size(79, 17)
        Me.Label_Thickness.TabIndex = 57
        Me.Label_Thickness.Text = "Vastagság:"
        '
        'CheckBox_Hatching
        '
        Me.CheckBox_Hatching.AutoSize = True
        Me.CheckBox_Hatching.Location = New System.Drawing.Point(275, 291)
        Me.CheckBox_Hatching.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBox_Hatching.Name = "CheckBox_Hatching"
        Me.CheckBox_Hatching.Size = New System.Drawing.Size(67, 21)
        Me.CheckBox_Hatching.TabIndex = 56
        Me.CheckBox_Hatching.Text = "Hatch"
        Me.CheckBox_Hatching.UseVisualStyleBackColor = True
        Me.CheckBox_Hatching.Visible = False
        '
        'Label_AverageTempCooling
        '
        Me.Label_AverageTempCooling.AutoSize = True
        Me.Label_AverageTempCooling.Location = New System.Drawing.Point(313, 258)
        Me.Label_AverageTempCooling.Name = "Label_AverageTempCooling"
        Me.Label_AverageTempCooling.Size = New System.Drawing.Size(49, 17)
        Me.Label_AverageTempCooling.TabIndex = 55
        Me.Label_AverageTempCooling.Text = "Hűtés:"
        '
        'TextBox_AVTemp_Cooling
        '
        Me.TextBox_AVTemp_Cooling.Enabled = False
        Me.TextBox_AVTemp_Cooling.Location = New System.Drawing.Point(368, 256)
        Me.TextBox_AVTemp_Cooling.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBox_AVTemp_Cooling.Name = "TextBox_AVTemp_Cooling"
        Me.TextBox_AVTemp_Cooling.Size = New System.Drawing.Size(39, 22)
        Me.TextBox_AVTemp_Cooling.TabIndex = 54
        '
        'Label_AverageTempHeating
        '
        Me.Label_AverageTempHeating.AutoSize = True
        Me.Label_AverageTempHeating.Location = New System.Drawing.Point(213, 258)
        Me.Label_AverageTempHeating.Name = "Label_AverageTempHeating"
        Me.Label_AverageTempHeating.Size = New System.Drawing.Size(47, 17)
        Me.Label_AverageTempHeating.TabIndex = 53
        Me.Label_AverageTempHeating.Text = "Fűtés:"
        '
        'TextBox_AVTemp_Heating
        '
        Me.TextBox_AVTemp_Heating.Enabled = False
        Me.TextBox_AVTemp_Heating.Location = New System.Drawing.Point(267, 256)
        Me.TextBox_AVTemp_Heating.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBox_AVTemp_Heating.Name = "TextBox_AVTemp_Heating"
        Me.TextBox_AVTemp_Heating.Size = New System.Drawing.Size(39, 22)
        Me.TextBox_AVTemp_Heating.TabIndex = 52
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(208, 293)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(30, 17)
        Me.Label33.TabIndex = 51
        Me.Label33.Text = "mm"
        '
        'Label_Cooling2
        '
        Me.Label_Cooling2.AutoSize = True
        Me.Label_Cooling2.Location = New System.Drawing.Point(316, 258)
        Me.Label_Cooling2.Name = "Label_Cooling2"
        Me.Label_Cooling2.Size = New System.Drawing.Size(49, 17)
        Me.Label_Cooling2.TabIndex = 50
        Me.Label_Cooling2.Text = "Hűtés:"
        '
        'TextBox_Cooling_Return
        '
        Me.TextBox_Cooling_Return.Enabled = False
        Me.TextBox_Cooling_Return.Location = New System.Drawing.Point(373, 254)
        Me.TextBox_Cooling_Return.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBox_Cooling_Return.Name = "TextBox_Cooling_Return"
        Me.TextBox_Cooling_Return.Size = New System.Drawing.Size(39, 22)
        Me.TextBox_Cooling_Return.TabIndex = 49
        '
        'Label_Heating2
        '
        Me.Label_Heating2.AutoSize = True
        Me.Label_Heating2.Location = New System.Drawing.Point(221, 258)
        Me.Label_Heating2.Name = "Label_Heating2"
        Me.Label_Heating2.Size = New System.Drawing.Size(47, 17)
        Me.Label_Heating2.TabIndex = 48
        Me.Label_Heating2.Text = "Fűtés:"
        '
        'TextBox_Heating_Return
        '
        Me.TextBox_Heating_Return.Enabled = False
        Me.TextBox_Heating_Return.Location = New System.Drawing.Point(271, 254)
        Me.TextBox_Heating_Return.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBox_Heating_Return.Name = "TextBox_Heating_Return"
        Me.TextBox_Heating_Return.Size = New System.Drawing.Size(39, 22)
        Me.TextBox_Heating_Return.TabIndex = 47
        '
        'Label_Cooling1
        '
        Me.Label_Cooling1.AutoSize = True
        Me.Label_Cooling1.Location = New System.Drawing.Point(316, 220)
        Me.Label_Cooling1.Name = "Label_Cooling1"
        Me.Label_Cooling1.Size = New System.Drawing.Size(49, 17)
        Me.Label_Cooling1.TabIndex = 46
        Me.Label_Cooling1.Text = "Hűtés:"
        '
        'TextBox_Cooling_Supply
        '
        Me.TextBox_Cooling_Supply.Enabled = False
        Me.TextBox_Cooling_Supply.Location = New System.Drawing.Point(373, 218)
        Me.TextBox_Cooling_Supply.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBox_Cooling_Supply.Name = "TextBox_Cooling_Supply"
        Me.TextBox_Cooling_Supply.Size = New System.Drawing.Size(39, 22)
        Me.TextBox_Cooling_Supply.TabIndex = 45
        '
        'Label_Heating1
        '
        Me.Label_Heating1.AutoSize = True
        Me.Label_Heating1.Location = New System.Drawing.Point(221, 220)
        Me.Label_Heating1.Name = "Label_Heating1"
        Me.Label_Heating1.Size = New System.Drawing.Size(47, 17)
        Me.Label_Heating1.TabIndex = 44
        Me.Label_Heating1.Text = "Fűtés:"
        '
        'TextBox_FontSize
        '
        Me.TextBox_FontSize.Location = New System.Drawing.Point(137, 289)
        Me.TextBox_FontSize.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBox_FontSize.Name = "TextBox_FontSize"
        Me.TextBox_FontSize.Size = New System.Drawing.Size(65, 22)
        Me.TextBox_FontSize.TabIndex = 43
        '
        'Label_FontSize
        '
        Me.Label_FontSize.AutoSize = True
        Me.Label_FontSize.Location = New System.Drawing.Point(17, 293)
        Me.Label_FontSize.Name = "Label_FontSize"
        Me.Label_FontSize.Size = New System.Drawing.Size(89, 17)
        Me.Label_FontSize.TabIndex = 42
        Me.Label_FontSize.Text = "Betű mérete:"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(409, 258)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(23, 17)
        Me.Label26.TabIndex = 41
        Me.Label26.Text = "°C"
        '
        'Label_AverageTemp
        '
        Me.Label_AverageTemp.AutoSize = True
        Me.Label_AverageTemp.Location = New System.Drawing.Point(17, 258)
        Me.Label_AverageTemp.Name = "Label_AverageTemp"
        Me.Label_AverageTemp.Size = New System.Drawing.Size(185, 17)
        Me.Label_AverageTemp.TabIndex = 39
        Me.Label_AverageTemp.Text = "Átlagos felületi hőmérséklet:"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(391, 220)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(41, 17)
        Me.Label24.TabIndex = 38
        Me.Label24.Text = "W/m²"
        '
        'TextBox_CoolingPowerPArea
        '
        Me.TextBox_CoolingPowerPArea.Enabled = False
        Me.TextBox_CoolingPowerPArea.Location = New System.Drawing.Point(216, 217)
        Me.TextBox_CoolingPowerPArea.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBox_CoolingPowerPArea.Name = "TextBox_CoolingPowerPArea"
        Me.TextBox_CoolingPowerPArea.Size = New System.Drawing.Size(169, 22)
        Me.TextBox_CoolingPowerPArea.TabIndex = 37
        '
        'Label_CoolingPowerPerArea
        '
        Me.Label_CoolingPowerPerArea.AutoSize = True
        Me.Label_CoolingPowerPerArea.Location = New System.Drawing.Point(13, 220)
        Me.Label_CoolingPowerPerArea.Name = "Label_CoolingPowerPerArea"
        Me.Label_CoolingPowerPerArea.Size = New System.Drawing.Size(182, 17)
        Me.Label_CoolingPowerPerArea.TabIndex = 36
        Me.Label_CoolingPowerPerArea.Text = "Hűtési teljesítmény / terület:"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(391, 182)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(21, 17)
        Me.Label22.TabIndex = 35
        Me.Label22.Text = "W"
        '
        'TextBox_CoolingPower
        '
        Me.TextBox_CoolingPower.Enabled = False
        Me.TextBox_CoolingPower.Location = New System.Drawing.Point(216, 179)
        Me.TextBox_CoolingPower.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBox_CoolingPower.Name = "TextBox_CoolingPower"
        Me.TextBox_CoolingPower.Size = New System.Drawing.Size(169, 22)
        Me.TextBox_CoolingPower.TabIndex = 34
        '
        'Label_CoolingPower
        '
        Me.Label_CoolingPower.AutoSize = True
        Me.Label_CoolingPower.Location = New System.Drawing.Point(13, 182)
        Me.Label_CoolingPower.Name = "Label_CoolingPower"
        Me.Label_CoolingPower.Size = New System.Drawing.Size(130, 17)
        Me.Label_CoolingPower.TabIndex = 33
        Me.Label_CoolingPower.Text = "Hűtési teljesítmény:"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(392, 143)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(41, 17)
        Me.Label20.TabIndex = 32
        Me.Label20.Text = "W/m²"
        '
        'TextBox_HeatingPowerPArea
        '
        Me.TextBox_HeatingPowerPArea.Enabled = False
        Me.TextBox_HeatingPowerPArea.Location = New System.Drawing.Point(217, 141)
        Me.TextBox_HeatingPowerPArea.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBox_HeatingPowerPArea.Name = "TextBox_HeatingPowerPArea"
        Me.TextBox_HeatingPowerPArea.Size = New System.Drawing.Size(169, 22)
        Me.TextBox_HeatingPowerPArea.TabIndex = 31
        '
        'Label_HeatingPowerPerArea
        '
        Me.Label_HeatingPowerPerArea.AutoSize = True
        Me.Label_HeatingPowerPerArea.Location = New System.Drawing.Point(15, 143)
        Me.Label_HeatingPowerPerArea.Name = "Label_HeatingPowerPerArea"
        Me.Label_HeatingPowerPerArea.Size = New System.Drawing.Size(180, 17)
        Me.Label_HeatingPowerPerArea.TabIndex = 30
        Me.Label_HeatingPowerPerArea.Text = "Fűtési teljesítmény / terület:"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(392, 107)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(21, 17)
        Me.Label18.TabIndex = 29
        Me.Label18.Text = "W"
        '
        'TextBox_HeatingPower
        '
        Me.TextBox_HeatingPower.Enabled = False
        Me.TextBox_HeatingPower.Location = New System.Drawing.Point(217, 103)
        Me.TextBox_HeatingPower.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBox_HeatingPower.Name = "TextBox_HeatingPower"
        Me.TextBox_HeatingPower.Size = New System.Drawing.Size(169, 22)
        Me.TextBox_HeatingPower.TabIndex = 28
        '
        'Label_HeatingPower
        '
        Me.Label_HeatingPower.AutoSize = True
        Me.Label_HeatingPower.Location = New System.Drawing.Point(15, 107)
        Me.Label_HeatingPower.Name = "Label_HeatingPower"
        Me.Label_HeatingPower.Size = New System.Drawing.Size(128, 17)
        Me.Label_HeatingPower.TabIndex = 27
        Me.Label_HeatingPower.Text = "Fűtési teljesítmény:"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(392, 67)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(21, 17)
        Me.Label16.TabIndex = 26
        Me.Label16.Text = "W"
        '
        'TextBox_RoomHL
        '
        Me.TextBox_RoomHL.Enabled = False
        Me.TextBox_RoomHL.Location = New System.Drawing.Point(217, 64)
        Me.TextBox_RoomHL.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBox_RoomHL.Name = "TextBox_RoomHL"
        Me.TextBox_RoomHL.Size = New System.Drawing.Size(169, 22)
        Me.TextBox_RoomHL.TabIndex = 25
        '
        'Label_HeatLoad
        '
        Me.Label_HeatLoad.AutoSize = True
        Me.Label_HeatLoad.Location = New System.Drawing.Point(15, 67)
        Me.Label_HeatLoad.Name = "Label_HeatLoad"
        Me.Label_HeatLoad.Size = New System.Drawing.Size(137, 17)
        Me.Label_HeatLoad.TabIndex = 24
        Me.Label_HeatLoad.Text = "Helyiség hőterhelés:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(391, 30)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(21, 17)
        Me.Label15.TabIndex = 23
        Me.Label15.Text = "W"
        '
        'TextBox_RoomHP
        '
        Me.TextBox_RoomHP.Enabled = False
        Me.TextBox_RoomHP.Location = New System.Drawing.Point(216, 27)
        Me.TextBox_RoomHP.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBox_RoomHP.Name = "TextBox_RoomHP"
        Me.TextBox_RoomHP.Size = New System.Drawing.Size(169, 22)
        Me.TextBox_RoomHP.TabIndex = 22
        '
        'Label_RoomHeating
        '
        Me.Label_RoomHeating.AutoSize = True
        Me.Label_RoomHeating.Location = New System.Drawing.Point(14, 30)
        Me.Label_RoomHeating.Name = "Label_RoomHeating"
        Me.Label_RoomHeating.Size = New System.Drawing.Size(153, 17)
        Me.Label_RoomHeating.TabIndex = 21
        Me.Label_RoomHeating.Text = "Helyiség hőszükséglet:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(420, 258)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(23, 17)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "°C"
        '
        'Label_Return
        '
        Me.Label_Return.AutoSize = True
        Me.Label_Return.Location = New System.Drawing.Point(15, 258)
        Me.Label_Return.Name = "Label_Return"
        Me.Label_Return.Size = New System.Drawing.Size(176, 17)
        Me.Label_Return.TabIndex = 16
        Me.Label_Return.Text = "Visszatérő vízhőmérséklet:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(417, 220)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(23, 17)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "°C"
        '
        'TextBox_Heating_Supply
        '
        Me.TextBox_Heating_Supply.Enabled = False
        Me.TextBox_Heating_Supply.Location = New System.Drawing.Point(271, 218)
        Me.TextBox_Heating_Supply.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBox_Heating_Supply.Name = "TextBox_Heating_Supply"
        Me.TextBox_Heating_Supply.Size = New System.Drawing.Size(39, 22)
        Me.TextBox_Heating_Supply.TabIndex = 14
        '
        'Label_Supply
        '
        Me.Label_Supply.AutoSize = True
        Me.Label_Supply.Location = New System.Drawing.Point(15, 220)
        Me.Label_Supply.Name = "Label_Supply"
        Me.Label_Supply.Size = New System.Drawing.Size(178, 17)
        Me.Label_Supply.TabIndex = 13
        Me.Label_Supply.Text = "Előremenő vízhőmérséklet:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(403, 182)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(45, 17)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "W/mK"
        '
        'TextBox_Lambda
        '
        Me.TextBox_Lambda.Location = New System.Drawing.Point(328, 179)
        Me.TextBox_Lambda.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBox_Lambda.Name = "TextBox_Lambda"
        Me.TextBox_Lambda.Size = New System.Drawing.Size(67, 22)
        Me.TextBox_Lambda.TabIndex = 11
        '
        'Label_Lambda
        '
        Me.Label_Lambda.AutoSize = True
        Me.Label_Lambda.Location = New System.Drawing.Point(189, 182)
        Me.Label_Lambda.Name = "Label_Lambda"
        Me.Label_Lambda.Size = New System.Drawing.Size(136, 17)
        Me.Label_Lambda.TabIndex = 9
        Me.Label_Lambda.Text = "Hővezetési tényező:"
        '
        'ComboBox_Cladding
        '
        Me.ComboBox_Cladding.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Cladding.FormattingEnabled = True
        Me.ComboBox_Cladding.Location = New System.Drawing.Point(224, 141)
        Me.ComboBox_Cladding.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboBox_Cladding.Name = "ComboBox_Cladding"
        Me.ComboBox_Cladding.Size = New System.Drawing.Size(232, 24)
        Me.ComboBox_Cladding.TabIndex = 8
        '
        'Label_Cladding
        '
        Me.Label_Cladding.AutoSize = True
        Me.Label_Cladding.Location = New System.Drawing.Point(15, 144)
        Me.Label_Cladding.Name = "Label_Cladding"
        Me.Label_Cladding.Size = New System.Drawing.Size(106, 17)
        Me.Label_Cladding.TabIndex = 7
        Me.Label_Cladding.Text = "Burkolat típusa:"
        '
        'ComboBox_Diameter
        '
        Me.ComboBox_Diameter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Diameter.FormattingEnabled = True
        Me.ComboBox_Diameter.Location = New System.Drawing.Point(224, 103)
        Me.ComboBox_Diameter.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboBox_Diameter.Name = "ComboBox_Diameter"
        Me.ComboBox_Diameter.Size = New System.Drawing.Size(232, 24)
        Me.ComboBox_Diameter.TabIndex = 6
        '
        'Label_Diameter
        '
        Me.Label_Diameter.AutoSize = True
        Me.Label_Diameter.Location = New System.Drawing.Point(15, 106)
        Me.Label_Diameter.Name = "Label_Diameter"
        Me.Label_Diameter.Size = New System.Drawing.Size(155, 17)
        Me.Label_Diameter.TabIndex = 5
        Me.Label_Diameter.Text = "Csatlakozó cső átmérő:"
        '
        'CheckBox_Cooling
        '
        Me.CheckBox_Cooling.AutoSize = True
        Me.CheckBox_Cooling.Location = New System.Drawing.Point(325, 67)
        Me.CheckBox_Cooling.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBox_Cooling.Name = "CheckBox_Cooling"
        Me.CheckBox_Cooling.Size = New System.Drawing.Size(67, 21)
        Me.CheckBox_Cooling.TabIndex = 4
        Me.CheckBox_Cooling.Text = "Hűtés"
        Me.CheckBox_Cooling.UseVisualStyleBackColor = True
        '
        'CheckBox_Heating
        '
        Me.CheckBox_Heating.AutoSize = True
        Me.CheckBox_Heating.Location = New System.Drawing.Point(224, 67)
        Me.CheckBox_Heating.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBox_Heating.Name = "CheckBox_Heating"
        Me.CheckBox_Heating.Size = New System.Drawing.Size(65, 21)
        Me.CheckBox_Heating.TabIndex = 3
        Me.CheckBox_Heating.Text = "Fűtés"
        Me.CheckBox_Heating.UseVisualStyleBackColor = True
        '
        'Label_Function
        '
        Me.Label_Function.AutoSize = True
        Me.Label_Function.Location = New System.Drawing.Point(15, 67)
        Me.Label_Function.Name = "Label_Function"
        Me.Label_Function.Size = New System.Drawing.Size(61, 17)
        Me.Label_Function.TabIndex = 2
        Me.Label_Function.Text = "Funkció:"
        '
        'ComboBox_Family
        '
        Me.ComboBox_Family.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Family.FormattingEnabled = True
        Me.ComboBox_Family.Location = New System.Drawing.Point(224, 27)
        Me.ComboBox_Family.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboBox_Family.Name = "ComboBox_Family"
        Me.ComboBox_Family.Size = New System.Drawing.Size(232, 24)
        Me.ComboBox_Family.TabIndex = 1
        '
        'Label_Family
        '
        Me.Label_Family.AutoSize = True
        Me.Label_Family.Location = New System.Drawing.Point(15, 30)
        Me.Label_Family.Name = "Label_Family"
        Me.Label_Family.Size = New System.Drawing.Size(55, 17)
        Me.Label_Family.TabIndex = 0
        Me.Label_Family.Text = "Család:"
        '
        'Label_PipeLength
        '
        Me.Label_PipeLength.AutoSize = True
        Me.Label_PipeLength.Location = New System.Drawing.Point(261, 20)
        Me.Label_PipeLength.Name = "Label_PipeLength"
        Me.Label_PipeLength.Size = New System.Drawing.Size(73, 17)
        Me.Label_PipeLength.TabIndex = 19
        Me.Label_PipeLength.Text = "Csőhossz:"
        '
        'ComboBox4
        '
        Me.ComboBox4.FormattingEnabled = True
        Me.ComboBox4.Items.AddRange(New Object() {"16", "18", "20"})
        Me.ComboBox4.Location = New System.Drawing.Point(904, 18)
        Me.ComboBox4.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboBox4.Name = "ComboBox4"
        Me.ComboBox4.Size = New System.Drawing.Size(23, 24)
        Me.ComboBox4.TabIndex = 10
        Me.ComboBox4.Visible = False
        '
        'Label_Selected
        '
        Me.Label_Selected.AutoSize = True
        Me.Label_Selected.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label_Selected.Location = New System.Drawing.Point(13, 21)
        Me.Label_Selected.Name = "Label_Selected"
        Me.Label_Selected.Size = New System.Drawing.Size(100, 17)
        Me.Label_Selected.TabIndex = 19
        Me.Label_Selected.Text = "Kiválasztva: "
        '
        'Button_Add
        '
        Me.Button_Add.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.Button_Add.Location = New System.Drawing.Point(764, 17)
        Me.Button_Add.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Button_Add.Name = "Button_Add"
        Me.Button_Add.Size = New System.Drawing.Size(93, 26)
        Me.Button_Add.TabIndex = 20
        Me.Button_Add.Text = "Hozzáad"
        Me.Button_Add.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(749, 580)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(93, 26)
        Me.btnCancel.TabIndex = 24
        Me.btnCancel.Text = "Mégsem"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnFinish
        '
        Me.btnFinish.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnFinish.Location = New System.Drawing.Point(856, 580)
        Me.btnFinish.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.Size = New System.Drawing.Size(92, 26)
        Me.btnFinish.TabIndex = 23
        Me.btnFinish.Text = "Befejez"
        Me.btnFinish.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(863, 17)
        Me.Button4.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(36, 26)
        Me.Button4.TabIndex = 25
        Me.Button4.Text = "Eltávolít"
        Me.Button4.UseVisualStyleBackColor = True
        Me.Button4.Visible = False
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'Label_SelectedItem
        '
        Me.Label_SelectedItem.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label_SelectedItem.Location = New System.Drawing.Point(125, 21)
        Me.Label_SelectedItem.Name = "Label_SelectedItem"
        Me.Label_SelectedItem.Size = New System.Drawing.Size(425, 16)
        Me.Label_SelectedItem.TabIndex = 26
        Me.Label_SelectedItem.Text = "száraz falf"
        '
        'Label_Circ
        '
        Me.Label_Circ.AutoSize = True
        Me.Label_Circ.Location = New System.Drawing.Point(7, 20)
        Me.Label_Circ.Name = "Label_Circ"
        Me.Label_Circ.Size = New System.Drawing.Size(49, 17)
        Me.Label_Circ.TabIndex = 57
        Me.Label_Circ.Text = "Körök:"
        '
        'TextBox_Circ
        '
        Me.TextBox_Circ.Location = New System.Drawing.Point(64, 16)
        Me.TextBox_Circ.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBox_Circ.Name = "TextBox_Circ"
        Me.TextBox_Circ.Size = New System.Drawing.Size(33, 22)
        Me.TextBox_Circ.TabIndex = 57
        '
        'Label_Area
        '
        Me.Label_Area.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label_Area.Location = New System.Drawing.Point(556, 21)
        Me.Label_Area.Name = "Label_Area"
        Me.Label_Area.Size = New System.Drawing.Size(207, 16)
        Me.Label_Area.TabIndex = 58
        Me.Label_Area.Text = "Terület: "
        '
        'Label_PipeDist
        '
        Me.Label_PipeDist.AutoSize = True
        Me.Label_PipeDist.Location = New System.Drawing.Point(5, 23)
        Me.Label_PipeDist.Name = "Label_PipeDist"
        Me.Label_PipeDist.Size = New System.Drawing.Size(77, 17)
        Me.Label_PipeDist.TabIndex = 59
        Me.Label_PipeDist.Text = "Csőosztás:"
        '
        'ComboBox_PipeDist
        '
        Me.ComboBox_PipeDist.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_PipeDist.FormattingEnabled = True
        Me.ComboBox_PipeDist.Location = New System.Drawing.Point(89, 25)
        Me.ComboBox_PipeDist.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboBox_PipeDist.Name = "ComboBox_PipeDist"
        Me.ComboBox_PipeDist.Size = New System.Drawing.Size(51, 24)
        Me.ComboBox_PipeDist.TabIndex = 60
        '
        'GroupBox_Circ1
        '
        Me.GroupBox_Circ1.Controls.Add(Me.Label2)
        Me.GroupBox_Circ1.Controls.Add(Me.Label_PD3)
        Me.GroupBox_Circ1.Controls.Add(Me.TextBox_PD3)
        Me.GroupBox_Circ1.Controls.Add(Me.Label_PD2)
        Me.GroupBox_Circ1.Controls.Add(Me.TextBox_PD2)
        Me.GroupBox_Circ1.Controls.Add(Me.Label3)
        Me.GroupBox_Circ1.Controls.Add(Me.Label_PD1)
        Me.GroupBox_Circ1.Controls.Add(Me.TextBox_PD1)
        Me.GroupBox_Circ1.Controls.Add(Me.Label_PL)
        Me.GroupBox_Circ1.Controls.Add(Me.ComboBox_Register)
        Me.GroupBox_Circ1.Controls.Add(Me.Label_Register)
        Me.GroupBox_Circ1.Controls.Add(Me.Label_PipeDist)
        Me.GroupBox_Circ1.Controls.Add(Me.ComboBox_PipeDist)
        Me.GroupBox_Circ1.Location = New System.Drawing.Point(10, 46)
        Me.GroupBox_Circ1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox_Circ1.Name = "GroupBox_Circ1"
        Me.GroupBox_Circ1.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox_Circ1.Size = New System.Drawing.Size(285, 114)
        Me.GroupBox_Circ1.TabIndex = 61
        Me.GroupBox_Circ1.TabStop = False
        Me.GroupBox_Circ1.Text = "1. kör"
        Me.GroupBox_Circ1.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(5, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 17)
        Me.Label2.TabIndex = 70
        Me.Label2.Text = "[mm]"
        '
        'Label_PD3
        '
        Me.Label_PD3.AutoSize = True
        Me.Label_PD3.Location = New System.Drawing.Point(227, 60)
        Me.Label_PD3.Name = "Label_PD3"
        Me.Label_PD3.Size = New System.Drawing.Size(0, 17)
        Me.Label_PD3.TabIndex = 69
        '
        'TextBox_PD3
        '
        Me.TextBox_PD3.Location = New System.Drawing.Point(225, 82)
        Me.TextBox_PD3.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBox_PD3.Name = "TextBox_PD3"
        Me.TextBox_PD3.Size = New System.Drawing.Size(47, 22)
        Me.TextBox_PD3.TabIndex = 68
        '
        'Label_PD2
        '
        Me.Label_PD2.AutoSize = True
        Me.Label_PD2.Location = New System.Drawing.Point(157, 60)
        Me.Label_PD2.Name = "Label_PD2"
        Me.Label_PD2.Size = New System.Drawing.Size(0, 17)
        Me.Label_PD2.TabIndex = 67
        '
        'TextBox_PD2
        '
        Me.TextBox_PD2.Location = New System.Drawing.Point(157, 82)
        Me.TextBox_PD2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBox_PD2.Name = "TextBox_PD2"
        Me.TextBox_PD2.Size = New System.Drawing.Size(47, 22)
        Me.TextBox_PD2.TabIndex = 66
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(5, 78)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(27, 17)
        Me.Label3.TabIndex = 65
        Me.Label3.Text = "[m]"
        '
        'Label_PD1
        '
        Me.Label_PD1.AutoSize = True
        Me.Label_PD1.Location = New System.Drawing.Point(91, 60)
        Me.Label_PD1.Name = "Label_PD1"
        Me.Label_PD1.Size = New System.Drawing.Size(0, 17)
        Me.Label_PD1.TabIndex = 64
        '
        'TextBox_PD1
        '
        Me.TextBox_PD1.Location = New System.Drawing.Point(89, 82)
        Me.TextBox_PD1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBox_PD1.Name = "TextBox_PD1"
        Me.TextBox_PD1.Size = New System.Drawing.Size(47, 22)
        Me.TextBox_PD1.TabIndex = 62
        '
        'Label_PL
        '
        Me.Label_PL.AutoSize = True
        Me.Label_PL.Location = New System.Drawing.Point(5, 60)
        Me.Label_PL.Name = "Label_PL"
        Me.Label_PL.Size = New System.Drawing.Size(73, 17)
        Me.Label_PL.TabIndex = 63
        Me.Label_PL.Text = "Csőhossz:"
        '
        'ComboBox_Register
        '
        Me.ComboBox_Register.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Register.FormattingEnabled = True
        Me.ComboBox_Register.Location = New System.Drawing.Point(235, 25)
        Me.ComboBox_Register.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboBox_Register.Name = "ComboBox_Register"
        Me.ComboBox_Register.Size = New System.Drawing.Size(40, 24)
        Me.ComboBox_Register.TabIndex = 62
        '
        'Label_Register
        '
        Me.Label_Register.AutoSize = True
        Me.Label_Register.Location = New System.Drawing.Point(147, 28)
        Me.Label_Register.Name = "Label_Register"
        Me.Label_Register.Size = New System.Drawing.Size(87, 17)
        Me.Label_Register.TabIndex = 61
        Me.Label_Register.Text = "Regiszterek:"
        '
        'GroupBox_Circ2
        '
        Me.GroupBox_Circ2.Controls.Add(Me.Label1)
        Me.GroupBox_Circ2.Controls.Add(Me.Label_PD32)
        Me.GroupBox_Circ2.Controls.Add(Me.TextBox_PD32)
        Me.GroupBox_Circ2.Controls.Add(Me.Label_PD22)
        Me.GroupBox_Circ2.Controls.Add(Me.TextBox_PD22)
        Me.GroupBox_Circ2.Controls.Add(Me.Label7)
        Me.GroupBox_Circ2.Controls.Add(Me.Label_PD12)
        Me.GroupBox_Circ2.Controls.Add(Me.TextBox_PD12)
        Me.GroupBox_Circ2.Controls.Add(Me.Label_PL2)
        Me.GroupBox_Circ2.Controls.Add(Me.ComboBox_Register2)
        Me.GroupBox_Circ2.Controls.Add(Me.Label_Register2)
        Me.GroupBox_Circ2.Controls.Add(Me.Label_PipeDist2)
        Me.GroupBox_Circ2.Controls.Add(Me.ComboBox_PipeDist2)
        Me.GroupBox_Circ2.Location = New System.Drawing.Point(312, 46)
        Me.GroupBox_Circ2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox_Circ2.Name = "GroupBox_Circ2"
        Me.GroupBox_Circ2.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox_Circ2.Size = New System.Drawing.Size(288, 114)
        Me.GroupBox_Circ2.TabIndex = 71
        Me.GroupBox_Circ2.TabStop = False
        Me.GroupBox_Circ2.Text = "2. kör"
        Me.GroupBox_Circ2.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(5, 38)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 17)
        Me.Label1.TabIndex = 70
        Me.Label1.Text = "[mm]"
        '
        'Label_PD32
        '
        Me.Label_PD32.AutoSize = True
        Me.Label_PD32.Location = New System.Drawing.Point(227, 60)
        Me.Label_PD32.Name = "Label_PD32"
        Me.Label_PD32.Size = New System.Drawing.Size(0, 17)
        Me.Label_PD32.TabIndex = 69
        '
        'TextBox_PD32
        '
        Me.TextBox_PD32.Location = New System.Drawing.Point(225, 82)
        Me.TextBox_PD32.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBox_PD32.Name = "TextBox_PD32"
        Me.TextBox_PD32.Size = New System.Drawing.Size(47, 22)
        Me.TextBox_PD32.TabIndex = 68
        '
        'Label_PD22
        '
        Me.Label_PD22.AutoSize = True
        Me.Label_PD22.Location = New System.Drawing.Point(157, 60)
        Me.Label_PD22.Name = "Label_PD22"
        Me.Label_PD22.Size = New System.Drawing.Size(0, 17)
        Me.Label_PD22.TabIndex = 67
        '
        'TextBox_PD22
        '
        Me.TextBox_PD22.Location = New System.Drawing.Point(157, 82)
        Me.TextBox_PD22.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBox_PD22.Name = "TextBox_PD22"
        Me.TextBox_PD22.Size = New System.Drawing.Size(47, 22)
        Me.TextBox_PD22.TabIndex = 66
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(5, 78)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(27, 17)
        Me.Label7.TabIndex = 65
        Me.Label7.Text = "[m]"
        '
        'Label_PD12
        '
        Me.Label_PD12.AutoSize = True
        Me.Label_PD12.Location = New System.Drawing.Point(91, 60)
        Me.Label_PD12.Name = "Label_PD12"
        Me.Label_PD12.Size = New System.Drawing.Size(0, 17)
        Me.Label_PD12.TabIndex = 64
        '
        'TextBox_PD12
        '
        Me.TextBox_PD12.Location = New System.Drawing.Point(89, 82)
        Me.TextBox_PD12.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBox_PD12.Name = "TextBox_PD12"
        Me.TextBox_PD12.Size = New System.Drawing.Size(47, 22)
        Me.TextBox_PD12.TabIndex = 62
        '
        'Label_PL2
        '
        Me.Label_PL2.AutoSize = True
        Me.Label_PL2.Location = New System.Drawing.Point(5, 60)
        Me.Label_PL2.Name = "Label_PL2"
        Me.Label_PL2.Size = New System.Drawing.Size(73, 17)
        Me.Label_PL2.TabIndex = 63
        Me.Label_PL2.Text = "Csőhossz:"
        '
        'ComboBox_Register2
        '
        Me.ComboBox_Register2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Register2.FormattingEnabled = True
        Me.ComboBox_Register2.Location = New System.Drawing.Point(235, 25)
        Me.ComboBox_Register2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboBox_Register2.Name = "ComboBox_Register2"
        Me.ComboBox_Register2.Size = New System.Drawing.Size(40, 24)
        Me.ComboBox_Register2.TabIndex = 62
        '
        'Label_Register2
        '
        Me.Label_Register2.AutoSize = True
        Me.Label_Register2.Location = New System.Drawing.Point(147, 28)
        Me.Label_Register2.Name = "Label_Register2"
        Me.Label_Register2.Size = New System.Drawing.Size(87, 17)
        Me.Label_Register2.TabIndex = 61
        Me.Label_Register2.Text = "Regiszterek:"
        '
        'Label_PipeDist2
        '
        Me.Label_PipeDist2.AutoSize = True
        Me.Label_PipeDist2.Location = New System.Drawing.Point(5, 23)
        Me.Label_PipeDist2.Name = "Label_PipeDist2"
        Me.Label_PipeDist2.Size = New System.Drawing.Size(77, 17)
        Me.Label_PipeDist2.TabIndex = 59
        Me.Label_PipeDist2.Text = "Csőosztás:"
        '
        'ComboBox_PipeDist2
        '
        Me.ComboBox_PipeDist2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_PipeDist2.FormattingEnabled = True
        Me.ComboBox_PipeDist2.Location = New System.Drawing.Point(89, 25)
        Me.ComboBox_PipeDist2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboBox_PipeDist2.Name = "ComboBox_PipeDist2"
        Me.ComboBox_PipeDist2.Size = New System.Drawing.Size(51, 24)
        Me.ComboBox_PipeDist2.TabIndex = 60
        '
        'GroupBox_Circ3
        '
        Me.GroupBox_Circ3.Controls.Add(Me.Label4)
        Me.GroupBox_Circ3.Controls.Add(Me.Label_PD33)
        Me.GroupBox_Circ3.Controls.Add(Me.TextBox_PD33)
        Me.GroupBox_Circ3.Controls.Add(Me.Label_PD23)
        Me.GroupBox_Circ3.Controls.Add(Me.TextBox_PD23)
        Me.GroupBox_Circ3.Controls.Add(Me.Label11)
        Me.GroupBox_Circ3.Controls.Add(Me.Label_PD13)
        Me.GroupBox_Circ3.Controls.Add(Me.TextBox_PD13)
        Me.GroupBox_Circ3.Controls.Add(Me.Label_PL3)
        Me.GroupBox_Circ3.Controls.Add(Me.ComboBox_Register3)
        Me.GroupBox_Circ3.Controls.Add(Me.Label_Register3)
        Me.GroupBox_Circ3.Controls.Add(Me.Label_PipeDist3)
        Me.GroupBox_Circ3.Controls.Add(Me.ComboBox_PipeDist3)
        Me.GroupBox_Circ3.Location = New System.Drawing.Point(621, 46)
        Me.GroupBox_Circ3.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox_Circ3.Name = "GroupBox_Circ3"
        Me.GroupBox_Circ3.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox_Circ3.Size = New System.Drawing.Size(288, 114)
        Me.GroupBox_Circ3.TabIndex = 72
        Me.GroupBox_Circ3.TabStop = False
        Me.GroupBox_Circ3.Text = "3. kör"
        Me.GroupBox_Circ3.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(5, 38)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 17)
        Me.Label4.TabIndex = 70
        Me.Label4.Text = "[mm]"
        '
        'Label_PD33
        '
        Me.Label_PD33.AutoSize = True
        Me.Label_PD33.Location = New System.Drawing.Point(227, 60)
        Me.Label_PD33.Name = "Label_PD33"
        Me.Label_PD33.Size = New System.Drawing.Size(0, 17)
        Me.Label_PD33.TabIndex = 69
        '
        'TextBox_PD33
        '
        Me.TextBox_PD33.Location = New System.Drawing.Point(225, 82)
        Me.TextBox_PD33.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBox_PD33.Name = "TextBox_PD33"
        Me.TextBox_PD33.Size = New System.Drawing.Size(47, 22)
        Me.TextBox_PD33.TabIndex = 68
        '
        'Label_PD23
        '
        Me.Label_PD23.AutoSize = True
        Me.Label_PD23.Location = New System.Drawing.Point(157, 60)
        Me.Label_PD23.Name = "Label_PD23"
        Me.Label_PD23.Size = New System.Drawing.Size(0, 17)
        Me.Label_PD23.TabIndex = 67
        '
        'TextBox_PD23
        '
        Me.TextBox_PD23.Location = New System.Drawing.Point(157, 82)
        Me.TextBox_PD23.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBox_PD23.Name = "TextBox_PD23"
        Me.TextBox_PD23.Size = New System.Drawing.Size(47, 22)
        Me.TextBox_PD23.TabIndex = 66
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(5, 78)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(27, 17)
        Me.Label11.TabIndex = 65
        Me.Label11.Text = "[m]"
        '
        'Label_PD13
        '
        Me.Label_PD13.AutoSize = True
        Me.Label_PD13.Location = New System.Drawing.Point(91, 60)
        Me.Label_PD13.Name = "Label_PD13"
        Me.Label_PD13.Size = New System.Drawing.Size(0, 17)
        Me.Label_PD13.TabIndex = 64
        '
        'TextBox_PD13
        '
        Me.TextBox_PD13.Location = New System.Drawing.Point(89, 82)
        Me.TextBox_PD13.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBox_PD13.Name = "TextBox_PD13"
        Me.TextBox_PD13.Size = New System.Drawing.Size(47, 22)
        Me.TextBox_PD13.TabIndex = 62
        '
        'Label_PL3
        '
        Me.Label_PL3.AutoSize = True
        Me.Label_PL3.Location = New System.Drawing.Point(5, 60)
        Me.Label_PL3.Name = "Label_PL3"
        Me.Label_PL3.Size = New System.Drawing.Size(73, 17)
        Me.Label_PL3.TabIndex = 63
        Me.Label_PL3.Text = "Csőhossz:"
        '
        'ComboBox_Register3
        '
        Me.ComboBox_Register3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Register3.FormattingEnabled = True
        Me.ComboBox_Register3.Location = New System.Drawing.Point(235, 25)
        Me.ComboBox_Register3.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboBox_Register3.Name = "ComboBox_Register3"
        Me.ComboBox_Register3.Size = New System.Drawing.Size(40, 24)
        Me.ComboBox_Register3.TabIndex = 62
        '
        'Label_Register3
        '
        Me.Label_Register3.AutoSize = True
        Me.Label_Register3.Location = New System.Drawing.Point(147, 28)
        Me.Label_Register3.Name = "Label_Register3"
        Me.Label_Register3.Size = New System.Drawing.Size(87, 17)
        Me.Label_Register3.TabIndex = 61
        Me.Label_Register3.Text = "Regiszterek:"
        '
        'Label_PipeDist3
        '
        Me.Label_PipeDist3.AutoSize = True
        Me.Label_PipeDist3.Location = New System.Drawing.Point(5, 23)
        Me.Label_PipeDist3.Name = "Label_PipeDist3"
        Me.Label_PipeDist3.Size = New System.Drawing.Size(77, 17)
        Me.Label_PipeDist3.TabIndex = 59
        Me.Label_PipeDist3.Text = "Csőosztás:"
        '
        'ComboBox_PipeDist3
        '
        Me.ComboBox_PipeDist3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_PipeDist3.FormattingEnabled = True
        Me.ComboBox_PipeDist3.Location = New System.Drawing.Point(89, 25)
        Me.ComboBox_PipeDist3.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboBox_PipeDist3.Name = "ComboBox_PipeDist3"
        Me.ComboBox_PipeDist3.Size = New System.Drawing.Size(51, 24)
        Me.ComboBox_PipeDist3.TabIndex = 60
        '
        'Label_PD0
        '
        Me.Label_PD0.AutoSize = True
        Me.Label_PD0.Location = New System.Drawing.Point(112, 20)
        Me.Label_PD0.Name = "Label_PD0"
        Me.Label_PD0.Size = New System.Drawing.Size(77, 17)
        Me.Label_PD0.TabIndex = 71
        Me.Label_PD0.Text = "Csőosztás:"
        '
        'ComboBox_PD0
        '
        Me.ComboBox_PD0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_PD0.FormattingEnabled = True
        Me.ComboBox_PD0.Location = New System.Drawing.Point(195, 16)
        Me.ComboBox_PD0.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboBox_PD0.Name = "ComboBox_PD0"
        Me.ComboBox_PD0.Size = New System.Drawing.Size(51, 24)
        Me.ComboBox_PD0.TabIndex = 71
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CheckBox_NeedLabel)
        Me.GroupBox1.Controls.Add(Me.TextBox_Thickness)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label_Thickness)
        Me.GroupBox1.Controls.Add(Me.CheckBox_Hatching)
        Me.GroupBox1.Controls.Add(Me.Label33)
        Me.GroupBox1.Controls.Add(Me.Label_Cooling2)
        Me.GroupBox1.Controls.Add(Me.TextBox_Cooling_Return)
        Me.GroupBox1.Controls.Add(Me.Label_Heating2)
        Me.GroupBox1.Controls.Add(Me.TextBox_Heating_Return)
        Me.GroupBox1.Controls.Add(Me.Label_Cooling1)
        Me.GroupBox1.Controls.Add(Me.TextBox_Cooling_Supply)
        Me.GroupBox1.Controls.Add(Me.Label_Heating1)
        Me.GroupBox1.Controls.Add(Me.TextBox_FontSize)
        Me.GroupBox1.Controls.Add(Me.Label_FontSize)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label_Return)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.TextBox_Heating_Supply)
        Me.GroupBox1.Controls.Add(Me.Label_Supply)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.TextBox_Lambda)
        Me.GroupBox1.Controls.Add(Me.Label_Lambda)
        Me.GroupBox1.Controls.Add(Me.ComboBox_Cladding)
        Me.GroupBox1.Controls.Add(Me.Label_Cladding)
        Me.GroupBox1.Controls.Add(Me.ComboBox_Diameter)
        Me.GroupBox1.Controls.Add(Me.Label_Diameter)
        Me.GroupBox1.Controls.Add(Me.CheckBox_Cooling)
        Me.GroupBox1.Controls.Add(Me.CheckBox_Heating)
        Me.GroupBox1.Controls.Add(Me.Label_Function)
        Me.GroupBox1.Controls.Add(Me.ComboBox_Family)
        Me.GroupBox1.Controls.Add(Me.Label_Family)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 240)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox1.Size = New System.Drawing.Size(473, 332)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label_temp)
        Me.GroupBox2.Controls.Add(Me.Label_temp2)
        Me.GroupBox2.Controls.Add(Me.Label_RoomHeating)
        Me.GroupBox2.Controls.Add(Me.Label20)
        Me.GroupBox2.Controls.Add(Me.TextBox_HeatingPowerPArea)
        Me.GroupBox2.Controls.Add(Me.Label_CoolingPower)
        Me.GroupBox2.Controls.Add(Me.Label_HeatingPowerPerArea)
        Me.GroupBox2.Controls.Add(Me.TextBox_CoolingPower)
        Me.GroupBox2.Controls.Add(Me.Label_AverageTempCooling)
        Me.GroupBox2.Controls.Add(Me.Label18)
        Me.GroupBox2.Controls.Add(Me.Label22)
        Me.GroupBox2.Controls.Add(Me.TextBox_AVTemp_Cooling)
        Me.GroupBox2.Controls.Add(Me.TextBox_HeatingPower)
        Me.GroupBox2.Controls.Add(Me.Label_CoolingPowerPerArea)
        Me.GroupBox2.Controls.Add(Me.Label_AverageTempHeating)
        Me.GroupBox2.Controls.Add(Me.Label_HeatingPower)
        Me.GroupBox2.Controls.Add(Me.TextBox_CoolingPowerPArea)
        Me.GroupBox2.Controls.Add(Me.TextBox_AVTemp_Heating)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.Label24)
        Me.GroupBox2.Controls.Add(Me.TextBox_RoomHL)
        Me.GroupBox2.Controls.Add(Me.Label_HeatLoad)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.Label_AverageTemp)
        Me.GroupBox2.Controls.Add(Me.TextBox_RoomHP)
        Me.GroupBox2.Controls.Add(Me.Label26)
        Me.GroupBox2.Location = New System.Drawing.Point(496, 240)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Size = New System.Drawing.Size(452, 332)
        Me.GroupBox2.TabIndex = 73
        Me.GroupBox2.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Button_Add)
        Me.GroupBox3.Controls.Add(Me.ComboBox4)
        Me.GroupBox3.Controls.Add(Me.Label_Area)
        Me.GroupBox3.Controls.Add(Me.Button4)
        Me.GroupBox3.Controls.Add(Me.Label_Selected)
        Me.GroupBox3.Controls.Add(Me.Label_SelectedItem)
        Me.GroupBox3.Location = New System.Drawing.Point(16, 9)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Size = New System.Drawing.Size(932, 53)
        Me.GroupBox3.TabIndex = 74
        Me.GroupBox3.TabStop = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.TextBox_DryNumber)
        Me.GroupBox4.Controls.Add(Me.Label_DryRegister55)
        Me.GroupBox4.Controls.Add(Me.Label_DryNumber)
        Me.GroupBox4.Controls.Add(Me.Label_Circ)
        Me.GroupBox4.Controls.Add(Me.ComboBox_PD0)
        Me.GroupBox4.Controls.Add(Me.TextBox_Circ)
        Me.GroupBox4.Controls.Add(Me.Label_PD0)
        Me.GroupBox4.Controls.Add(Me.Label_PipeLength)
        Me.GroupBox4.Controls.Add(Me.GroupBox_Circ2)
        Me.GroupBox4.Controls.Add(Me.GroupBox_Circ3)
        Me.GroupBox4.Controls.Add(Me.GroupBox_Circ1)
        Me.GroupBox4.Controls.Add(Me.Label_DryRegister1)
        Me.GroupBox4.Controls.Add(Me.Label_DryRegister2)
        Me.GroupBox4.Controls.Add(Me.Label_DryRegister3)
        Me.GroupBox4.Location = New System.Drawing.Point(16, 65)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Size = New System.Drawing.Size(932, 172)
        Me.GroupBox4.TabIndex = 75
        Me.GroupBox4.TabStop = False
        '
        'TextBox_DryNumber
        '
        Me.TextBox_DryNumber.Location = New System.Drawing.Point(611, 16)
        Me.TextBox_DryNumber.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBox_DryNumber.Name = "TextBox_DryNumber"
        Me.TextBox_DryNumber.Size = New System.Drawing.Size(298, 22)
        Me.TextBox_DryNumber.TabIndex = 78
        '
        'Label_DryRegister55
        '
        Me.Label_DryRegister55.AutoSize = True
        Me.Label_DryRegister55.Location = New System.Drawing.Point(433, 27)
        Me.Label_DryRegister55.Name = "Label_DryRegister55"
        Me.Label_DryRegister55.Size = New System.Drawing.Size(73, 17)
        Me.Label_DryRegister55.TabIndex = 77
        Me.Label_DryRegister55.Text = "Csőhossz:"
        Me.Label_DryRegister55.Visible = False
        '
        'Label_DryNumber
        '
        Me.Label_DryNumber.AutoSize = True
        Me.Label_DryNumber.Location = New System.Drawing.Point(536, 20)
        Me.Label_DryNumber.Name = "Label_DryNumber"
        Me.Label_DryNumber.Size = New System.Drawing.Size(67, 17)
        Me.Label_DryNumber.TabIndex = 76
        Me.Label_DryNumber.Text = "Sorszám:"
        '
        'Label_DryRegister1
        '
        Me.Label_DryRegister1.AutoSize = True
        Me.Label_DryRegister1.Location = New System.Drawing.Point(10, 50)
        Me.Label_DryRegister1.Name = "Label_DryRegister1"
        Me.Label_DryRegister1.Size = New System.Drawing.Size(73, 17)
        Me.Label_DryRegister1.TabIndex = 73
        Me.Label_DryRegister1.Text = "Csőhossz:"
        '
        'Label_DryRegister2
        '
        Me.Label_DryRegister2.AutoSize = True
        Me.Label_DryRegister2.Location = New System.Drawing.Point(10, 77)
        Me.Label_DryRegister2.Name = "Label_DryRegister2"
        Me.Label_DryRegister2.Size = New System.Drawing.Size(73, 17)
        Me.Label_DryRegister2.TabIndex = 74
        Me.Label_DryRegister2.Text = "Csőhossz:"
        '
        'Label_DryRegister3
        '
        Me.Label_DryRegister3.AutoSize = True
        Me.Label_DryRegister3.Location = New System.Drawing.Point(10, 104)
        Me.Label_DryRegister3.Name = "Label_DryRegister3"
        Me.Label_DryRegister3.Size = New System.Drawing.Size(73, 17)
        Me.Label_DryRegister3.TabIndex = 75
        Me.Label_DryRegister3.Text = "Csőhossz:"
        '
        'CheckBox_NeedLabel
        '
        Me.CheckBox_NeedLabel.AutoSize = True
        Me.CheckBox_NeedLabel.Location = New System.Drawing.Point(258, 291)
        Me.CheckBox_NeedLabel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CheckBox_NeedLabel.Name = "CheckBox_NeedLabel"
        Me.CheckBox_NeedLabel.Size = New System.Drawing.Size(67, 21)
        Me.CheckBox_NeedLabel.TabIndex = 60
        Me.CheckBox_NeedLabel.Text = "Hatch"
        Me.CheckBox_NeedLabel.UseVisualStyleBackColor = True
        Me.CheckBox_NeedLabel.Visible = False
        '
        'WallHeatingForm
        '
        Me.AcceptButton = Me.btnFinish
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(967, 617)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnFinish)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox4)
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.MinimumSize = New System.Drawing.Size(981, 654)
        Me.Name = "WallHeatingForm"
        Me.ShowIcon = False
        Me.Text = "Felület hűtés/fűtés elem létrehozása"
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox_Circ1.ResumeLayout(False)
        Me.GroupBox_Circ1.PerformLayout()
        Me.GroupBox_Circ2.ResumeLayout(False)
        Me.GroupBox_Circ2.PerformLayout()
        Me.GroupBox_Circ3.ResumeLayout(False)
        Me.GroupBox_Circ3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
