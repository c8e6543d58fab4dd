Partial Class RoomForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.TabControl = New System.Windows.Forms.TabControl
        Me.MainTabPage = New System.Windows.Forms.TabPage
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtHeatLoad = New System.Windows.Forms.TextBox
        Me.lblHeatLoad = New System.Windows.Forms.Label
        Me.FiltrationUnit2Label = New System.Windows.Forms.Label
        Me.FiltrationPersonTextBox = New System.Windows.Forms.TextBox
        Me.FiltrationUnit1Label = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.RoofComboBox = New System.Windows.Forms.ComboBox
        Me.RoofLabel = New System.Windows.Forms.Label
        Me.RoofTemperatureCheckBox = New System.Windows.Forms.CheckBox
        Me.TextBox_Roof = New System.Windows.Forms.TextBox
        Me.Label_Roof = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label_Ground = New System.Windows.Forms.Label
        Me.FloorLabel = New System.Windows.Forms.Label
        Me.FloorComboBox = New System.Windows.Forms.ComboBox
        Me.TextBox_Ground = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.FloorTemperatureCheckBox = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.FontSizeTextBox = New System.Windows.Forms.TextBox
        Me.FontSizeLabel = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.FiltrationValueTextBox = New System.Windows.Forms.TextBox
        Me.FiltrationComboBox = New System.Windows.Forms.ComboBox
        Me.FiltrationLabel = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.HeatingPowerTextBox = New System.Windows.Forms.TextBox
        Me.HeatingPowerLabel = New System.Windows.Forms.Label
        Me.OuterTemperatureTextBox = New System.Windows.Forms.TextBox
        Me.TemperatureTextBox = New System.Windows.Forms.TextBox
        Me.OtherPowerTextBox = New System.Windows.Forms.TextBox
        Me.TimeFactorTextBox = New System.Windows.Forms.TextBox
        Me.HeightTextBox = New System.Windows.Forms.TextBox
        Me.AreaTextBox = New System.Windows.Forms.TextBox
        Me.TypeComboBox = New System.Windows.Forms.ComboBox
        Me.NumberTextBox = New System.Windows.Forms.TextBox
        Me.NameTextBox = New System.Windows.Forms.TextBox
        Me.OtherPowerLabel = New System.Windows.Forms.Label
        Me.SunHeatingPowerCheckBox = New System.Windows.Forms.CheckBox
        Me.TimeFactorLabel = New System.Windows.Forms.Label
        Me.OuterTemperatureLabel = New System.Windows.Forms.Label
        Me.HeightLabel = New System.Windows.Forms.Label
        Me.AreaLabel = New System.Windows.Forms.Label
        Me.TemperatureLabel = New System.Windows.Forms.Label
        Me.TypeLabel = New System.Windows.Forms.Label
        Me.NumberLabel = New System.Windows.Forms.Label
        Me.NameLabel = New System.Windows.Forms.Label
        Me.WallsTabPage = New System.Windows.Forms.TabPage
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.InclinationTextBox = New System.Windows.Forms.TextBox
        Me.InclinationLabel = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.FloorHeightTextBox = New System.Windows.Forms.TextBox
        Me.FloorHeightLabel = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.CheckBox_Beside = New System.Windows.Forms.CheckBox
        Me.TextBox_Beside = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label_Beside = New System.Windows.Forms.Label
        Me.LaminatedStructureButton = New System.Windows.Forms.Button
        Me.WallListView = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.LaminatedColumnHeader = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.UValueColumnHeader = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.SitingColumnHeader = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.InnerColumnHeader = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.BesideColumnHeader = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.OpeningsColumnHeader = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.FloorHeightHeader = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.InclinationColumnHeader = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.SitingComboBox = New System.Windows.Forms.ComboBox
        Me.SitingLabel = New System.Windows.Forms.Label
        Me.OpeningsGroupBox = New System.Windows.Forms.GroupBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.PieceTextBox = New System.Windows.Forms.TextBox
        Me.PieceLabel = New System.Windows.Forms.Label
        Me.OpeningComboBox = New System.Windows.Forms.ComboBox
        Me.OpeningButton = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.OpeningListView = New System.Windows.Forms.ListView
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.TypeColumnHeader = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.WidthColumnHeader = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.HeightColumnHeader = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.UColumnHeader = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.PieceColumnHeader = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.OpeningUTextBox = New System.Windows.Forms.TextBox
        Me.OpeningHeightTextBox = New System.Windows.Forms.TextBox
        Me.OpeningWidthTextBox = New System.Windows.Forms.TextBox
        Me.OpeningULabel = New System.Windows.Forms.Label
        Me.OpeningHeightLabel = New System.Windows.Forms.Label
        Me.OpeningWidthLabel = New System.Windows.Forms.Label
        Me.OpeningRemoveButton = New System.Windows.Forms.Button
        Me.OpeningAddButton = New System.Windows.Forms.Button
        Me.LaminatedComboBox = New System.Windows.Forms.ComboBox
        Me.WallRemoveButton = New System.Windows.Forms.Button
        Me.WallAddButton = New System.Windows.Forms.Button
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.OkButton = New System.Windows.Forms.Button
        Me.CancelBtn = New System.Windows.Forms.Button
        Me.Label_CoolingTemp = New System.Windows.Forms.Label
        Me.TextBox_CoolingTemp = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.TabControl.SuspendLayout()
        Me.MainTabPage.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.WallsTabPage.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.OpeningsGroupBox.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl
        '
        Me.TabControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabControl.Controls.Add(Me.MainTabPage)
        Me.TabControl.Controls.Add(Me.WallsTabPage)
        Me.TabControl.Location = New System.Drawing.Point(0, 1)
        Me.TabControl.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.Size = New System.Drawing.Size(1084, 613)
        Me.TabControl.TabIndex = 0
        '
        'MainTabPage
        '
        Me.MainTabPage.Controls.Add(Me.Label12)
        Me.MainTabPage.Controls.Add(Me.TextBox_CoolingTemp)
        Me.MainTabPage.Controls.Add(Me.Label_CoolingTemp)
        Me.MainTabPage.Controls.Add(Me.Label11)
        Me.MainTabPage.Controls.Add(Me.txtHeatLoad)
        Me.MainTabPage.Controls.Add(Me.lblHeatLoad)
        Me.MainTabPage.Controls.Add(Me.FiltrationUnit2Label)
        Me.MainTabPage.Controls.Add(Me.FiltrationPersonTextBox)
        Me.MainTabPage.Controls.Add(Me.FiltrationUnit1Label)
        Me.MainTabPage.Controls.Add(Me.GroupBox2)
        Me.MainTabPage.Controls.Add(Me.GroupBox1)
        Me.MainTabPage.Controls.Add(Me.Label2)
        Me.MainTabPage.Controls.Add(Me.Label1)
        Me.MainTabPage.Controls.Add(Me.FontSizeTextBox)
        Me.MainTabPage.Controls.Add(Me.FontSizeLabel)
        Me.MainTabPage.Controls.Add(Me.Label21)
        Me.MainTabPage.Controls.Add(Me.FiltrationValueTextBox)
        Me.MainTabPage.Controls.Add(Me.FiltrationComboBox)
        Me.MainTabPage.Controls.Add(Me.FiltrationLabel)
        Me.MainTabPage.Controls.Add(Me.Label19)
        Me.MainTabPage.Controls.Add(Me.Label18)
        Me.MainTabPage.Controls.Add(Me.HeatingPowerTextBox)
        Me.MainTabPage.Controls.Add(Me.HeatingPowerLabel)
        Me.MainTabPage.Controls.Add(Me.OuterTemperatureTextBox)
        Me.MainTabPage.Controls.Add(Me.TemperatureTextBox)
        Me.MainTabPage.Controls.Add(Me.OtherPowerTextBox)
        Me.MainTabPage.Controls.Add(Me.TimeFactorTextBox)
        Me.MainTabPage.Controls.Add(Me.HeightTextBox)
        Me.MainTabPage.Controls.Add(Me.AreaTextBox)
        Me.MainTabPage.Controls.Add(Me.TypeComboBox)
        Me.MainTabPage.Controls.Add(Me.NumberTextBox)
        Me.MainTabPage.Controls.Add(Me.NameTextBox)
        Me.MainTabPage.Controls.Add(Me.OtherPowerLabel)
        Me.MainTabPage.Controls.Add(Me.SunHeatingPowerCheckBox)
        Me.MainTabPage.Controls.Add(Me.TimeFactorLabel)
        Me.MainTabPage.Controls.Add(Me.OuterTemperatureLabel)
        Me.MainTabPage.Controls.Add(Me.HeightLabel)
        Me.MainTabPage.Controls.Add(Me.AreaLabel)
        Me.MainTabPage.Controls.Add(Me.TemperatureLabel)
        Me.MainTabPage.Controls.Add(Me.TypeLabel)
        Me.MainTabPage.Controls.Add(Me.NumberLabel)
        Me.MainTabPage.Controls.Add(Me.NameLabel)
        Me.MainTabPage.Location = New System.Drawing.Point(4, 25)
        Me.MainTabPage.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MainTabPage.Name = "MainTabPage"
        Me.MainTabPage.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MainTabPage.Size = New System.Drawing.Size(1076, 584)
        Me.MainTabPage.TabIndex = 0
        Me.MainTabPage.Text = "Room"
        Me.MainTabPage.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(264, 183)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(21, 17)
        Me.Label11.TabIndex = 223
        Me.Label11.Text = "W"
        '
        'txtHeatLoad
        '
        Me.txtHeatLoad.Location = New System.Drawing.Point(176, 180)
        Me.txtHeatLoad.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtHeatLoad.Name = "txtHeatLoad"
        Me.txtHeatLoad.Size = New System.Drawing.Size(76, 22)
        Me.txtHeatLoad.TabIndex = 222
        '
        'lblHeatLoad
        '
        Me.lblHeatLoad.AutoSize = True
        Me.lblHeatLoad.Location = New System.Drawing.Point(9, 183)
        Me.lblHeatLoad.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblHeatLoad.Name = "lblHeatLoad"
        Me.lblHeatLoad.Size = New System.Drawing.Size(70, 17)
        Me.lblHeatLoad.TabIndex = 221
        Me.lblHeatLoad.Text = "HeatLoad"
        '
        'FiltrationUnit2Label
        '
        Me.FiltrationUnit2Label.AutoSize = True
        Me.FiltrationUnit2Label.Location = New System.Drawing.Point(640, 377)
        Me.FiltrationUnit2Label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.FiltrationUnit2Label.Name = "FiltrationUnit2Label"
        Me.FiltrationUnit2Label.Size = New System.Drawing.Size(52, 17)
        Me.FiltrationUnit2Label.TabIndex = 0
        Me.FiltrationUnit2Label.Text = "person"
        '
        'FiltrationPersonTextBox
        '
        Me.FiltrationPersonTextBox.Location = New System.Drawing.Point(536, 373)
        Me.FiltrationPersonTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.FiltrationPersonTextBox.Name = "FiltrationPersonTextBox"
        Me.FiltrationPersonTextBox.Size = New System.Drawing.Size(99, 22)
        Me.FiltrationPersonTextBox.TabIndex = 180
        '
        'FiltrationUnit1Label
        '
        Me.FiltrationUnit1Label.AutoSize = True
        Me.FiltrationUnit1Label.Location = New System.Drawing.Point(484, 377)
        Me.FiltrationUnit1Label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.FiltrationUnit1Label.Name = "FiltrationUnit1Label"
        Me.FiltrationUnit1Label.Size = New System.Drawing.Size(20, 17)
        Me.FiltrationUnit1Label.TabIndex = 181
        Me.FiltrationUnit1Label.Text = "/h"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RoofComboBox)
        Me.GroupBox2.Controls.Add(Me.RoofLabel)
        Me.GroupBox2.Controls.Add(Me.RoofTemperatureCheckBox)
        Me.GroupBox2.Controls.Add(Me.TextBox_Roof)
        Me.GroupBox2.Controls.Add(Me.Label_Roof)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Location = New System.Drawing.Point(11, 288)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(773, 66)
        Me.GroupBox2.TabIndex = 125
        Me.GroupBox2.TabStop = False
        '
        'RoofComboBox
        '
        Me.RoofComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RoofComboBox.FormattingEnabled = True
        Me.RoofComboBox.Location = New System.Drawing.Point(123, 23)
        Me.RoofComboBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RoofComboBox.Name = "RoofComboBox"
        Me.RoofComboBox.Size = New System.Drawing.Size(255, 24)
        Me.RoofComboBox.TabIndex = 130
        '
        'RoofLabel
        '
        Me.RoofLabel.AutoSize = True
        Me.RoofLabel.Location = New System.Drawing.Point(8, 27)
        Me.RoofLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RoofLabel.Name = "RoofLabel"
        Me.RoofLabel.Size = New System.Drawing.Size(38, 17)
        Me.RoofLabel.TabIndex = 131
        Me.RoofLabel.Text = "Roof"
        '
        'RoofTemperatureCheckBox
        '
        Me.RoofTemperatureCheckBox.AutoSize = True
        Me.RoofTemperatureCheckBox.Checked = True
        Me.RoofTemperatureCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RoofTemperatureCheckBox.Location = New System.Drawing.Point(384, 27)
        Me.RoofTemperatureCheckBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RoofTemperatureCheckBox.Name = "RoofTemperatureCheckBox"
        Me.RoofTemperatureCheckBox.Size = New System.Drawing.Size(101, 21)
        Me.RoofTemperatureCheckBox.TabIndex = 140
        Me.RoofTemperatureCheckBox.Text = "No Heating"
        Me.RoofTemperatureCheckBox.UseVisualStyleBackColor = True
        '
        'TextBox_Roof
        '
        Me.TextBox_Roof.Enabled = False
        Me.TextBox_Roof.Location = New System.Drawing.Point(668, 23)
        Me.TextBox_Roof.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBox_Roof.Name = "TextBox_Roof"
        Me.TextBox_Roof.Size = New System.Drawing.Size(55, 22)
        Me.TextBox_Roof.TabIndex = 150
        '
        'Label_Roof
        '
        Me.Label_Roof.AutoSize = True
        Me.Label_Roof.Location = New System.Drawing.Point(511, 28)
        Me.Label_Roof.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Roof.Name = "Label_Roof"
        Me.Label_Roof.Size = New System.Drawing.Size(133, 17)
        Me.Label_Roof.TabIndex = 151
        Me.Label_Roof.Text = "Above temperature "
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(732, 28)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(23, 17)
        Me.Label7.TabIndex = 152
        Me.Label7.Text = "°C"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label_Ground)
        Me.GroupBox1.Controls.Add(Me.FloorLabel)
        Me.GroupBox1.Controls.Add(Me.FloorComboBox)
        Me.GroupBox1.Controls.Add(Me.TextBox_Ground)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.FloorTemperatureCheckBox)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 214)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(771, 66)
        Me.GroupBox1.TabIndex = 95
        Me.GroupBox1.TabStop = False
        '
        'Label_Ground
        '
        Me.Label_Ground.AutoSize = True
        Me.Label_Ground.Location = New System.Drawing.Point(508, 28)
        Me.Label_Ground.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Ground.Name = "Label_Ground"
        Me.Label_Ground.Size = New System.Drawing.Size(137, 17)
        Me.Label_Ground.TabIndex = 0
        Me.Label_Ground.Text = "Bottom temperature "
        '
        'FloorLabel
        '
        Me.FloorLabel.AutoSize = True
        Me.FloorLabel.Location = New System.Drawing.Point(5, 27)
        Me.FloorLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.FloorLabel.Name = "FloorLabel"
        Me.FloorLabel.Size = New System.Drawing.Size(40, 17)
        Me.FloorLabel.TabIndex = 1
        Me.FloorLabel.Text = "Floor"
        '
        'FloorComboBox
        '
        Me.FloorComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FloorComboBox.FormattingEnabled = True
        Me.FloorComboBox.Location = New System.Drawing.Point(120, 23)
        Me.FloorComboBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.FloorComboBox.Name = "FloorComboBox"
        Me.FloorComboBox.Size = New System.Drawing.Size(255, 24)
        Me.FloorComboBox.TabIndex = 100
        '
        'TextBox_Ground
        '
        Me.TextBox_Ground.Enabled = False
        Me.TextBox_Ground.Location = New System.Drawing.Point(665, 23)
        Me.TextBox_Ground.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBox_Ground.Name = "TextBox_Ground"
        Me.TextBox_Ground.Size = New System.Drawing.Size(55, 22)
        Me.TextBox_Ground.TabIndex = 120
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(729, 28)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(23, 17)
        Me.Label5.TabIndex = 121
        Me.Label5.Text = "°C"
        '
        'FloorTemperatureCheckBox
        '
        Me.FloorTemperatureCheckBox.AutoSize = True
        Me.FloorTemperatureCheckBox.Checked = True
        Me.FloorTemperatureCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FloorTemperatureCheckBox.Location = New System.Drawing.Point(384, 27)
        Me.FloorTemperatureCheckBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.FloorTemperatureCheckBox.Name = "FloorTemperatureCheckBox"
        Me.FloorTemperatureCheckBox.Size = New System.Drawing.Size(101, 21)
        Me.FloorTemperatureCheckBox.TabIndex = 110
        Me.FloorTemperatureCheckBox.Text = "No Heating"
        Me.FloorTemperatureCheckBox.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(264, 119)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(30, 17)
        Me.Label2.TabIndex = 182
        Me.Label2.Text = "mm"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(240, 421)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(30, 17)
        Me.Label1.TabIndex = 183
        Me.Label1.Text = "mm"
        '
        'FontSizeTextBox
        '
        Me.FontSizeTextBox.Location = New System.Drawing.Point(133, 417)
        Me.FontSizeTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.FontSizeTextBox.Name = "FontSizeTextBox"
        Me.FontSizeTextBox.Size = New System.Drawing.Size(99, 22)
        Me.FontSizeTextBox.TabIndex = 190
        '
        'FontSizeLabel
        '
        Me.FontSizeLabel.AutoSize = True
        Me.FontSizeLabel.Location = New System.Drawing.Point(9, 421)
        Me.FontSizeLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.FontSizeLabel.Name = "FontSizeLabel"
        Me.FontSizeLabel.Size = New System.Drawing.Size(65, 17)
        Me.FontSizeLabel.TabIndex = 191
        Me.FontSizeLabel.Text = "Font size"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(264, 151)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(21, 17)
        Me.Label21.TabIndex = 192
        Me.Label21.Text = "W"
        '
        'FiltrationValueTextBox
        '
        Me.FiltrationValueTextBox.Location = New System.Drawing.Point(380, 373)
        Me.FiltrationValueTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.FiltrationValueTextBox.Name = "FiltrationValueTextBox"
        Me.FiltrationValueTextBox.Size = New System.Drawing.Size(99, 22)
        Me.FiltrationValueTextBox.TabIndex = 170
        '
        'FiltrationComboBox
        '
        Me.FiltrationComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FiltrationComboBox.FormattingEnabled = True
        Me.FiltrationComboBox.Location = New System.Drawing.Point(133, 373)
        Me.FiltrationComboBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.FiltrationComboBox.Name = "FiltrationComboBox"
        Me.FiltrationComboBox.Size = New System.Drawing.Size(237, 24)
        Me.FiltrationComboBox.TabIndex = 160
        '
        'FiltrationLabel
        '
        Me.FiltrationLabel.AutoSize = True
        Me.FiltrationLabel.Location = New System.Drawing.Point(9, 378)
        Me.FiltrationLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.FiltrationLabel.Name = "FiltrationLabel"
        Me.FiltrationLabel.Size = New System.Drawing.Size(62, 17)
        Me.FiltrationLabel.TabIndex = 193
        Me.FiltrationLabel.Text = "Filtration"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(607, 87)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(23, 17)
        Me.Label19.TabIndex = 194
        Me.Label19.Text = "°C"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(261, 87)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(23, 17)
        Me.Label18.TabIndex = 195
        Me.Label18.Text = "°C"
        '
        'HeatingPowerTextBox
        '
        Me.HeatingPowerTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.HeatingPowerTextBox.Location = New System.Drawing.Point(496, 473)
        Me.HeatingPowerTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.HeatingPowerTextBox.Name = "HeatingPowerTextBox"
        Me.HeatingPowerTextBox.ReadOnly = True
        Me.HeatingPowerTextBox.Size = New System.Drawing.Size(132, 23)
        Me.HeatingPowerTextBox.TabIndex = 210
        Me.HeatingPowerTextBox.Visible = False
        '
        'HeatingPowerLabel
        '
        Me.HeatingPowerLabel.AutoSize = True
        Me.HeatingPowerLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.HeatingPowerLabel.Location = New System.Drawing.Point(351, 476)
        Me.HeatingPowerLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.HeatingPowerLabel.Name = "HeatingPowerLabel"
        Me.HeatingPowerLabel.Size = New System.Drawing.Size(112, 17)
        Me.HeatingPowerLabel.TabIndex = 211
        Me.HeatingPowerLabel.Text = "Heating power"
        Me.HeatingPowerLabel.Visible = False
        '
        'OuterTemperatureTextBox
        '
        Me.OuterTemperatureTextBox.Location = New System.Drawing.Point(499, 84)
        Me.OuterTemperatureTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.OuterTemperatureTextBox.Name = "OuterTemperatureTextBox"
        Me.OuterTemperatureTextBox.Size = New System.Drawing.Size(99, 22)
        Me.OuterTemperatureTextBox.TabIndex = 50
        '
        'TemperatureTextBox
        '
        Me.TemperatureTextBox.Location = New System.Drawing.Point(133, 84)
        Me.TemperatureTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TemperatureTextBox.Name = "TemperatureTextBox"
        Me.TemperatureTextBox.Size = New System.Drawing.Size(119, 22)
        Me.TemperatureTextBox.TabIndex = 40
        '
        'OtherPowerTextBox
        '
        Me.OtherPowerTextBox.Location = New System.Drawing.Point(176, 148)
        Me.OtherPowerTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.OtherPowerTextBox.Name = "OtherPowerTextBox"
        Me.OtherPowerTextBox.Size = New System.Drawing.Size(76, 22)
        Me.OtherPowerTextBox.TabIndex = 80
        '
        'TimeFactorTextBox
        '
        Me.TimeFactorTextBox.Location = New System.Drawing.Point(499, 116)
        Me.TimeFactorTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TimeFactorTextBox.Name = "TimeFactorTextBox"
        Me.TimeFactorTextBox.Size = New System.Drawing.Size(131, 22)
        Me.TimeFactorTextBox.TabIndex = 70
        Me.TimeFactorTextBox.Visible = False
        '
        'HeightTextBox
        '
        Me.HeightTextBox.Location = New System.Drawing.Point(133, 116)
        Me.HeightTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.HeightTextBox.Name = "HeightTextBox"
        Me.HeightTextBox.Size = New System.Drawing.Size(119, 22)
        Me.HeightTextBox.TabIndex = 60
        '
        'AreaTextBox
        '
        Me.AreaTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.AreaTextBox.Location = New System.Drawing.Point(133, 473)
        Me.AreaTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.AreaTextBox.Name = "AreaTextBox"
        Me.AreaTextBox.ReadOnly = True
        Me.AreaTextBox.Size = New System.Drawing.Size(132, 23)
        Me.AreaTextBox.TabIndex = 200
        Me.AreaTextBox.Visible = False
        '
        'TypeComboBox
        '
        Me.TypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TypeComboBox.FormattingEnabled = True
        Me.TypeComboBox.Location = New System.Drawing.Point(133, 50)
        Me.TypeComboBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TypeComboBox.Name = "TypeComboBox"
        Me.TypeComboBox.Size = New System.Drawing.Size(160, 24)
        Me.TypeComboBox.TabIndex = 30
        '
        'NumberTextBox
        '
        Me.NumberTextBox.Location = New System.Drawing.Point(133, 18)
        Me.NumberTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.NumberTextBox.Name = "NumberTextBox"
        Me.NumberTextBox.Size = New System.Drawing.Size(71, 22)
        Me.NumberTextBox.TabIndex = 10
        '
        'NameTextBox
        '
        Me.NameTextBox.Location = New System.Drawing.Point(497, 18)
        Me.NameTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(132, 22)
        Me.NameTextBox.TabIndex = 20
        '
        'OtherPowerLabel
        '
        Me.OtherPowerLabel.AutoSize = True
        Me.OtherPowerLabel.Location = New System.Drawing.Point(9, 151)
        Me.OtherPowerLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.OtherPowerLabel.Name = "OtherPowerLabel"
        Me.OtherPowerLabel.Size = New System.Drawing.Size(86, 17)
        Me.OtherPowerLabel.TabIndex = 212
        Me.OtherPowerLabel.Text = "Other power"
        '
        'SunHeatingPowerCheckBox
        '
        Me.SunHeatingPowerCheckBox.AutoSize = True
        Me.SunHeatingPowerCheckBox.Checked = True
        Me.SunHeatingPowerCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SunHeatingPowerCheckBox.Location = New System.Drawing.Point(357, 151)
        Me.SunHeatingPowerCheckBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.SunHeatingPowerCheckBox.Name = "SunHeatingPowerCheckBox"
        Me.SunHeatingPowerCheckBox.Size = New System.Drawing.Size(148, 21)
        Me.SunHeatingPowerCheckBox.TabIndex = 90
        Me.SunHeatingPowerCheckBox.Text = "Sun heating power"
        Me.SunHeatingPowerCheckBox.UseVisualStyleBackColor = True
        '
        'TimeFactorLabel
        '
        Me.TimeFactorLabel.AutoSize = True
        Me.TimeFactorLabel.Location = New System.Drawing.Point(353, 119)
        Me.TimeFactorLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TimeFactorLabel.Name = "TimeFactorLabel"
        Me.TimeFactorLabel.Size = New System.Drawing.Size(79, 17)
        Me.TimeFactorLabel.TabIndex = 213
        Me.TimeFactorLabel.Text = "Time factor"
        Me.TimeFactorLabel.Visible = False
        '
        'OuterTemperatureLabel
        '
        Me.OuterTemperatureLabel.AutoSize = True
        Me.OuterTemperatureLabel.Location = New System.Drawing.Point(353, 87)
        Me.OuterTemperatureLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.OuterTemperatureLabel.Name = "OuterTemperatureLabel"
        Me.OuterTemperatureLabel.Size = New System.Drawing.Size(125, 17)
        Me.OuterTemperatureLabel.TabIndex = 214
        Me.OuterTemperatureLabel.Text = "Outer temperature"
        '
        'HeightLabel
        '
        Me.HeightLabel.AutoSize = True
        Me.HeightLabel.Location = New System.Drawing.Point(9, 119)
        Me.HeightLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.HeightLabel.Name = "HeightLabel"
        Me.HeightLabel.Size = New System.Drawing.Size(49, 17)
        Me.HeightLabel.TabIndex = 215
        Me.HeightLabel.Text = "Height"
        '
        'AreaLabel
        '
        Me.AreaLabel.AutoSize = True
        Me.AreaLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.AreaLabel.Location = New System.Drawing.Point(8, 476)
        Me.AreaLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.AreaLabel.Name = "AreaLabel"
        Me.AreaLabel.Size = New System.Drawing.Size(42, 17)
        Me.AreaLabel.TabIndex = 216
        Me.AreaLabel.Text = "Area"
        Me.AreaLabel.Visible = False
        '
        'TemperatureLabel
        '
        Me.TemperatureLabel.AutoSize = True
        Me.TemperatureLabel.Location = New System.Drawing.Point(9, 87)
        Me.TemperatureLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TemperatureLabel.Name = "TemperatureLabel"
        Me.TemperatureLabel.Size = New System.Drawing.Size(90, 17)
        Me.TemperatureLabel.TabIndex = 217
        Me.TemperatureLabel.Text = "Temperature"
        '
        'TypeLabel
        '
        Me.TypeLabel.AutoSize = True
        Me.TypeLabel.Location = New System.Drawing.Point(9, 54)
        Me.TypeLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TypeLabel.Name = "TypeLabel"
        Me.TypeLabel.Size = New System.Drawing.Size(40, 17)
        Me.TypeLabel.TabIndex = 218
        Me.TypeLabel.Text = "Type"
        '
        'NumberLabel
        '
        Me.NumberLabel.AutoSize = True
        Me.NumberLabel.Location = New System.Drawing.Point(9, 22)
        Me.NumberLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.NumberLabel.Name = "NumberLabel"
        Me.NumberLabel.Size = New System.Drawing.Size(58, 17)
        Me.NumberLabel.TabIndex = 219
        Me.NumberLabel.Text = "Number"
        '
        'NameLabel
        '
        Me.NameLabel.AutoSize = True
        Me.NameLabel.Location = New System.Drawing.Point(353, 22)
        Me.NameLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.NameLabel.Name = "NameLabel"
        Me.NameLabel.Size = New System.Drawing.Size(45, 17)
        Me.NameLabel.TabIndex = 220
        Me.NameLabel.Text = "Name"
        '
        'WallsTabPage
        '
        Me.WallsTabPage.Controls.Add(Me.GroupBox5)
        Me.WallsTabPage.Controls.Add(Me.GroupBox4)
        Me.WallsTabPage.Controls.Add(Me.GroupBox3)
        Me.WallsTabPage.Controls.Add(Me.LaminatedStructureButton)
        Me.WallsTabPage.Controls.Add(Me.WallListView)
        Me.WallsTabPage.Controls.Add(Me.SitingComboBox)
        Me.WallsTabPage.Controls.Add(Me.SitingLabel)
        Me.WallsTabPage.Controls.Add(Me.OpeningsGroupBox)
        Me.WallsTabPage.Controls.Add(Me.LaminatedComboBox)
        Me.WallsTabPage.Controls.Add(Me.WallRemoveButton)
        Me.WallsTabPage.Controls.Add(Me.WallAddButton)
        Me.WallsTabPage.Location = New System.Drawing.Point(4, 25)
        Me.WallsTabPage.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.WallsTabPage.Name = "WallsTabPage"
        Me.WallsTabPage.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.WallsTabPage.Size = New System.Drawing.Size(1076, 584)
        Me.WallsTabPage.TabIndex = 10
        Me.WallsTabPage.Text = "Walls"
        Me.WallsTabPage.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label9)
        Me.GroupBox5.Controls.Add(Me.InclinationTextBox)
        Me.GroupBox5.Controls.Add(Me.InclinationLabel)
        Me.GroupBox5.Location = New System.Drawing.Point(941, 204)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Size = New System.Drawing.Size(121, 80)
        Me.GroupBox5.TabIndex = 130
        Me.GroupBox5.TabStop = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(83, 48)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(14, 17)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "°"
        '
        'InclinationTextBox
        '
        Me.InclinationTextBox.Enabled = False
        Me.InclinationTextBox.Location = New System.Drawing.Point(13, 44)
        Me.InclinationTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.InclinationTextBox.Name = "InclinationTextBox"
        Me.InclinationTextBox.Size = New System.Drawing.Size(68, 22)
        Me.InclinationTextBox.TabIndex = 140
        '
        'InclinationLabel
        '
        Me.InclinationLabel.AutoSize = True
        Me.InclinationLabel.Location = New System.Drawing.Point(8, 20)
        Me.InclinationLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.InclinationLabel.Name = "InclinationLabel"
        Me.InclinationLabel.Size = New System.Drawing.Size(75, 17)
        Me.InclinationLabel.TabIndex = 141
        Me.InclinationLabel.Text = "Inclination:"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.FloorHeightTextBox)
        Me.GroupBox4.Controls.Add(Me.FloorHeightLabel)
        Me.GroupBox4.Location = New System.Drawing.Point(777, 204)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Size = New System.Drawing.Size(141, 80)
        Me.GroupBox4.TabIndex = 110
        Me.GroupBox4.TabStop = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(87, 48)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(30, 17)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "mm"
        '
        'FloorHeightTextBox
        '
        Me.FloorHeightTextBox.Enabled = False
        Me.FloorHeightTextBox.Location = New System.Drawing.Point(13, 44)
        Me.FloorHeightTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.FloorHeightTextBox.Name = "FloorHeightTextBox"
        Me.FloorHeightTextBox.Size = New System.Drawing.Size(68, 22)
        Me.FloorHeightTextBox.TabIndex = 120
        '
        'FloorHeightLabel
        '
        Me.FloorHeightLabel.AutoSize = True
        Me.FloorHeightLabel.Location = New System.Drawing.Point(8, 20)
        Me.FloorHeightLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.FloorHeightLabel.Name = "FloorHeightLabel"
        Me.FloorHeightLabel.Size = New System.Drawing.Size(89, 17)
        Me.FloorHeightLabel.TabIndex = 121
        Me.FloorHeightLabel.Text = "FloorHeight :"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.CheckBox_Beside)
        Me.GroupBox3.Controls.Add(Me.TextBox_Beside)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.Label_Beside)
        Me.GroupBox3.Location = New System.Drawing.Point(497, 204)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(260, 80)
        Me.GroupBox3.TabIndex = 80
        Me.GroupBox3.TabStop = False
        '
        'CheckBox_Beside
        '
        Me.CheckBox_Beside.AutoSize = True
        Me.CheckBox_Beside.Location = New System.Drawing.Point(8, 18)
        Me.CheckBox_Beside.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CheckBox_Beside.Name = "CheckBox_Beside"
        Me.CheckBox_Beside.Size = New System.Drawing.Size(126, 21)
        Me.CheckBox_Beside.TabIndex = 90
        Me.CheckBox_Beside.Text = "Heating Beside"
        Me.CheckBox_Beside.UseVisualStyleBackColor = True
        '
        'TextBox_Beside
        '
        Me.TextBox_Beside.Location = New System.Drawing.Point(168, 44)
        Me.TextBox_Beside.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBox_Beside.Name = "TextBox_Beside"
        Me.TextBox_Beside.Size = New System.Drawing.Size(48, 22)
        Me.TextBox_Beside.TabIndex = 100
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(220, 48)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(23, 17)
        Me.Label8.TabIndex = 101
        Me.Label8.Text = "°C"
        '
        'Label_Beside
        '
        Me.Label_Beside.AutoSize = True
        Me.Label_Beside.Location = New System.Drawing.Point(4, 48)
        Me.Label_Beside.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Beside.Name = "Label_Beside"
        Me.Label_Beside.Size = New System.Drawing.Size(136, 17)
        Me.Label_Beside.TabIndex = 102
        Me.Label_Beside.Text = "Beside temperature "
        '
        'LaminatedStructureButton
        '
        Me.LaminatedStructureButton.Location = New System.Drawing.Point(11, 209)
        Me.LaminatedStructureButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.LaminatedStructureButton.Name = "LaminatedStructureButton"
        Me.LaminatedStructureButton.Size = New System.Drawing.Size(159, 28)
        Me.LaminatedStructureButton.TabIndex = 50
        Me.LaminatedStructureButton.Text = "Laminated Structure"
        Me.LaminatedStructureButton.UseVisualStyleBackColor = True
        '
        'WallListView
        '
        Me.WallListView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WallListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.LaminatedColumnHeader, Me.UValueColumnHeader, Me.SitingColumnHeader, Me.InnerColumnHeader, Me.BesideColumnHeader, Me.OpeningsColumnHeader, Me.FloorHeightHeader, Me.InclinationColumnHeader})
        Me.WallListView.FullRowSelect = True
        Me.WallListView.GridLines = True
        Me.WallListView.HideSelection = False
        Me.WallListView.Location = New System.Drawing.Point(8, 15)
        Me.WallListView.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.WallListView.MultiSelect = False
        Me.WallListView.Name = "WallListView"
        Me.WallListView.Size = New System.Drawing.Size(1060, 139)
        Me.WallListView.TabIndex = 20
        Me.WallListView.UseCompatibleStateImageBehavior = False
        Me.WallListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = ""
        Me.ColumnHeader1.Width = 20
        '
        'LaminatedColumnHeader
        '
        Me.LaminatedColumnHeader.Text = "Laminated structure"
        Me.LaminatedColumnHeader.Width = 199
        '
        'UValueColumnHeader
        '
        Me.UValueColumnHeader.Text = "U [W/mK]"
        Me.UValueColumnHeader.Width = 64
        '
        'SitingColumnHeader
        '
        Me.SitingColumnHeader.Text = "Siting"
        Me.SitingColumnHeader.Width = 80
        '
        'InnerColumnHeader
        '
        Me.InnerColumnHeader.Text = "Inner"
        Me.InnerColumnHeader.Width = 0
        '
        'BesideColumnHeader
        '
        Me.BesideColumnHeader.Text = "Beside °C"
        Me.BesideColumnHeader.Width = 90
        '
        'OpeningsColumnHeader
        '
        Me.OpeningsColumnHeader.Text = "Openings"
        Me.OpeningsColumnHeader.Width = 100
        '
        'FloorHeightHeader
        '
        Me.FloorHeightHeader.Text = "FloorHeight"
        Me.FloorHeightHeader.Width = 105
        '
        'InclinationColumnHeader
        '
        Me.InclinationColumnHeader.Text = "Inclination"
        Me.InclinationColumnHeader.Width = 100
        '
        'SitingComboBox
        '
        Me.SitingComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SitingComboBox.FormattingEnabled = True
        Me.SitingComboBox.Location = New System.Drawing.Point(177, 258)
        Me.SitingComboBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.SitingComboBox.Name = "SitingComboBox"
        Me.SitingComboBox.Size = New System.Drawing.Size(311, 24)
        Me.SitingComboBox.TabIndex = 70
        '
        'SitingLabel
        '
        Me.SitingLabel.AutoSize = True
        Me.SitingLabel.Location = New System.Drawing.Point(11, 262)
        Me.SitingLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.SitingLabel.Name = "SitingLabel"
        Me.SitingLabel.Size = New System.Drawing.Size(43, 17)
        Me.SitingLabel.TabIndex = 8
        Me.SitingLabel.Text = "Siting"
        '
        'OpeningsGroupBox
        '
        Me.OpeningsGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OpeningsGroupBox.Controls.Add(Me.Label10)
        Me.OpeningsGroupBox.Controls.Add(Me.PieceTextBox)
        Me.OpeningsGroupBox.Controls.Add(Me.PieceLabel)
        Me.OpeningsGroupBox.Controls.Add(Me.OpeningComboBox)
        Me.OpeningsGroupBox.Controls.Add(Me.OpeningButton)
        Me.OpeningsGroupBox.Controls.Add(Me.Label4)
        Me.OpeningsGroupBox.Controls.Add(Me.Label3)
        Me.OpeningsGroupBox.Controls.Add(Me.OpeningListView)
        Me.OpeningsGroupBox.Controls.Add(Me.OpeningUTextBox)
        Me.OpeningsGroupBox.Controls.Add(Me.OpeningHeightTextBox)
        Me.OpeningsGroupBox.Controls.Add(Me.OpeningWidthTextBox)
        Me.OpeningsGroupBox.Controls.Add(Me.OpeningULabel)
        Me.OpeningsGroupBox.Controls.Add(Me.OpeningHeightLabel)
        Me.OpeningsGroupBox.Controls.Add(Me.OpeningWidthLabel)
        Me.OpeningsGroupBox.Controls.Add(Me.OpeningRemoveButton)
        Me.OpeningsGroupBox.Controls.Add(Me.OpeningAddButton)
        Me.OpeningsGroupBox.Location = New System.Drawing.Point(8, 295)
        Me.OpeningsGroupBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.OpeningsGroupBox.Name = "OpeningsGroupBox"
        Me.OpeningsGroupBox.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.OpeningsGroupBox.Size = New System.Drawing.Size(1055, 278)
        Me.OpeningsGroupBox.TabIndex = 150
        Me.OpeningsGroupBox.TabStop = False
        Me.OpeningsGroupBox.Text = "Openings"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(587, 241)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(45, 17)
        Me.Label10.TabIndex = 51
        Me.Label10.Text = "W/mK"
        '
        'PieceTextBox
        '
        Me.PieceTextBox.Location = New System.Drawing.Point(704, 238)
        Me.PieceTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PieceTextBox.Name = "PieceTextBox"
        Me.PieceTextBox.Size = New System.Drawing.Size(79, 22)
        Me.PieceTextBox.TabIndex = 240
        '
        'PieceLabel
        '
        Me.PieceLabel.AutoSize = True
        Me.PieceLabel.Location = New System.Drawing.Point(641, 241)
        Me.PieceLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.PieceLabel.Name = "PieceLabel"
        Me.PieceLabel.Size = New System.Drawing.Size(43, 17)
        Me.PieceLabel.TabIndex = 49
        Me.PieceLabel.Text = "Piece"
        '
        'OpeningComboBox
        '
        Me.OpeningComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OpeningComboBox.FormattingEnabled = True
        Me.OpeningComboBox.Location = New System.Drawing.Point(129, 206)
        Me.OpeningComboBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.OpeningComboBox.Name = "OpeningComboBox"
        Me.OpeningComboBox.Size = New System.Drawing.Size(497, 24)
        Me.OpeningComboBox.TabIndex = 200
        '
        'OpeningButton
        '
        Me.OpeningButton.Location = New System.Drawing.Point(21, 203)
        Me.OpeningButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.OpeningButton.Name = "OpeningButton"
        Me.OpeningButton.Size = New System.Drawing.Size(100, 28)
        Me.OpeningButton.TabIndex = 190
        Me.OpeningButton.Text = "Openings"
        Me.OpeningButton.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(413, 241)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(30, 17)
        Me.Label4.TabIndex = 241
        Me.Label4.Text = "mm"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(193, 241)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(30, 17)
        Me.Label3.TabIndex = 242
        Me.Label3.Text = "mm"
        '
        'OpeningListView
        '
        Me.OpeningListView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OpeningListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4, Me.TypeColumnHeader, Me.WidthColumnHeader, Me.HeightColumnHeader, Me.UColumnHeader, Me.PieceColumnHeader})
        Me.OpeningListView.FullRowSelect = True
        Me.OpeningListView.GridLines = True
        Me.OpeningListView.HideSelection = False
        Me.OpeningListView.Location = New System.Drawing.Point(23, 34)
        Me.OpeningListView.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.OpeningListView.MultiSelect = False
        Me.OpeningListView.Name = "OpeningListView"
        Me.OpeningListView.Size = New System.Drawing.Size(912, 127)
        Me.OpeningListView.TabIndex = 160
        Me.OpeningListView.UseCompatibleStateImageBehavior = False
        Me.OpeningListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = ""
        Me.ColumnHeader4.Width = 30
        '
        'TypeColumnHeader
        '
        Me.TypeColumnHeader.Text = "Type"
        Me.TypeColumnHeader.Width = 285
        '
        'WidthColumnHeader
        '
        Me.WidthColumnHeader.Text = "Width"
        Me.WidthColumnHeader.Width = 72
        '
        'HeightColumnHeader
        '
        Me.HeightColumnHeader.Text = "Height"
        Me.HeightColumnHeader.Width = 93
        '
        'UColumnHeader
        '
        Me.UColumnHeader.Text = "U [W/mK]"
        Me.UColumnHeader.Width = 78
        '
        'PieceColumnHeader
        '
        Me.PieceColumnHeader.Text = "Piece"
        '
        'OpeningUTextBox
        '
        Me.OpeningUTextBox.Location = New System.Drawing.Point(503, 238)
        Me.OpeningUTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.OpeningUTextBox.Name = "OpeningUTextBox"
        Me.OpeningUTextBox.Size = New System.Drawing.Size(75, 22)
        Me.OpeningUTextBox.TabIndex = 230
        '
        'OpeningHeightTextBox
        '
        Me.OpeningHeightTextBox.Location = New System.Drawing.Point(325, 238)
        Me.OpeningHeightTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.OpeningHeightTextBox.Name = "OpeningHeightTextBox"
        Me.OpeningHeightTextBox.Size = New System.Drawing.Size(79, 22)
        Me.OpeningHeightTextBox.TabIndex = 220
        '
        'OpeningWidthTextBox
        '
        Me.OpeningWidthTextBox.Location = New System.Drawing.Point(105, 238)
        Me.OpeningWidthTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.OpeningWidthTextBox.Name = "OpeningWidthTextBox"
        Me.OpeningWidthTextBox.Size = New System.Drawing.Size(79, 22)
        Me.OpeningWidthTextBox.TabIndex = 210
        '
        'OpeningULabel
        '
        Me.OpeningULabel.AutoSize = True
        Me.OpeningULabel.Location = New System.Drawing.Point(475, 241)
        Me.OpeningULabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.OpeningULabel.Name = "OpeningULabel"
        Me.OpeningULabel.Size = New System.Drawing.Size(18, 17)
        Me.OpeningULabel.TabIndex = 243
        Me.OpeningULabel.Text = "U"
        '
        'OpeningHeightLabel
        '
        Me.OpeningHeightLabel.AutoSize = True
        Me.OpeningHeightLabel.Location = New System.Drawing.Point(240, 241)
        Me.OpeningHeightLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.OpeningHeightLabel.Name = "OpeningHeightLabel"
        Me.OpeningHeightLabel.Size = New System.Drawing.Size(49, 17)
        Me.OpeningHeightLabel.TabIndex = 244
        Me.OpeningHeightLabel.Text = "Height"
        '
        'OpeningWidthLabel
        '
        Me.OpeningWidthLabel.AutoSize = True
        Me.OpeningWidthLabel.Location = New System.Drawing.Point(19, 241)
        Me.OpeningWidthLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.OpeningWidthLabel.Name = "OpeningWidthLabel"
        Me.OpeningWidthLabel.Size = New System.Drawing.Size(44, 17)
        Me.OpeningWidthLabel.TabIndex = 245
        Me.OpeningWidthLabel.Text = "Width"
        '
        'OpeningRemoveButton
        '
        Me.OpeningRemoveButton.Location = New System.Drawing.Point(129, 170)
        Me.OpeningRemoveButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.OpeningRemoveButton.Name = "OpeningRemoveButton"
        Me.OpeningRemoveButton.Size = New System.Drawing.Size(100, 28)
        Me.OpeningRemoveButton.TabIndex = 180
        Me.OpeningRemoveButton.Text = "Remove"
        Me.OpeningRemoveButton.UseVisualStyleBackColor = True
        '
        'OpeningAddButton
        '
        Me.OpeningAddButton.Location = New System.Drawing.Point(21, 170)
        Me.OpeningAddButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.OpeningAddButton.Name = "OpeningAddButton"
        Me.OpeningAddButton.Size = New System.Drawing.Size(100, 28)
        Me.OpeningAddButton.TabIndex = 170
        Me.OpeningAddButton.Text = "Add"
        Me.OpeningAddButton.UseVisualStyleBackColor = True
        '
        'LaminatedComboBox
        '
        Me.LaminatedComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LaminatedComboBox.FormattingEnabled = True
        Me.LaminatedComboBox.Location = New System.Drawing.Point(177, 212)
        Me.LaminatedComboBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.LaminatedComboBox.Name = "LaminatedComboBox"
        Me.LaminatedComboBox.Size = New System.Drawing.Size(311, 24)
        Me.LaminatedComboBox.TabIndex = 60
        '
        'WallRemoveButton
        '
        Me.WallRemoveButton.Location = New System.Drawing.Point(119, 162)
        Me.WallRemoveButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.WallRemoveButton.Name = "WallRemoveButton"
        Me.WallRemoveButton.Size = New System.Drawing.Size(100, 28)
        Me.WallRemoveButton.TabIndex = 40
        Me.WallRemoveButton.Text = "Remove"
        Me.WallRemoveButton.UseVisualStyleBackColor = True
        '
        'WallAddButton
        '
        Me.WallAddButton.Location = New System.Drawing.Point(11, 162)
        Me.WallAddButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.WallAddButton.Name = "WallAddButton"
        Me.WallAddButton.Size = New System.Drawing.Size(100, 28)
        Me.WallAddButton.TabIndex = 30
        Me.WallAddButton.Text = "Add"
        Me.WallAddButton.UseVisualStyleBackColor = True
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'OkButton
        '
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.Location = New System.Drawing.Point(860, 622)
        Me.OkButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(100, 28)
        Me.OkButton.TabIndex = 250
        Me.OkButton.Text = "Button1"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'CancelBtn
        '
        Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Location = New System.Drawing.Point(968, 622)
        Me.CancelBtn.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(100, 28)
        Me.CancelBtn.TabIndex = 260
        Me.CancelBtn.Text = "Button2"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'Label_CoolingTemp
        '
        Me.Label_CoolingTemp.AutoSize = True
        Me.Label_CoolingTemp.Location = New System.Drawing.Point(354, 183)
        Me.Label_CoolingTemp.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_CoolingTemp.Name = "Label_CoolingTemp"
        Me.Label_CoolingTemp.Size = New System.Drawing.Size(70, 17)
        Me.Label_CoolingTemp.TabIndex = 224
        Me.Label_CoolingTemp.Text = "HeatLoad"
        '
        'TextBox_CoolingTemp
        '
        Me.TextBox_CoolingTemp.Location = New System.Drawing.Point(500, 180)
        Me.TextBox_CoolingTemp.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBox_CoolingTemp.Name = "TextBox_CoolingTemp"
        Me.TextBox_CoolingTemp.Size = New System.Drawing.Size(99, 22)
        Me.TextBox_CoolingTemp.TabIndex = 225
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(607, 183)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(23, 17)
        Me.Label12.TabIndex = 226
        Me.Label12.Text = "°C"
        '
        'RoomForm
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBtn
        Me.ClientSize = New System.Drawing.Size(1084, 665)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.TabControl)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "RoomForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Room"
        Me.TabControl.ResumeLayout(False)
        Me.MainTabPage.ResumeLayout(False)
        Me.MainTabPage.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.WallsTabPage.ResumeLayout(False)
        Me.WallsTabPage.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.OpeningsGroupBox.ResumeLayout(False)
        Me.OpeningsGroupBox.PerformLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
