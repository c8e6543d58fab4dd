<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RadiatorUserControl
    Inherits WeltaVex.EquipmentUserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.ConnectTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.ConnectTypeLabel = New System.Windows.Forms.Label()
        Me.Valve1TextBox = New System.Windows.Forms.TextBox()
        Me.Valve1Label = New System.Windows.Forms.Label()
        Me.Valve1Button = New System.Windows.Forms.Button()
        Me.Valve2Button = New System.Windows.Forms.Button()
        Me.Valve2TextBox = New System.Windows.Forms.TextBox()
        Me.Valve2Label = New System.Windows.Forms.Label()
        Me.RoomGroupBox = New System.Windows.Forms.GroupBox()
        Me.HeatingPowerWLabel = New System.Windows.Forms.Label()
        Me.RadiatorPowerWLabel = New System.Windows.Forms.Label()
        Me.HeatedPowerWLabel = New System.Windows.Forms.Label()
        Me.RadiatorPowerTextBox = New System.Windows.Forms.TextBox()
        Me.RadiatorPowerLabel = New System.Windows.Forms.Label()
        Me.HeatedPowerTextBox = New System.Windows.Forms.TextBox()
        Me.HeatingPowerTextBox = New System.Windows.Forms.TextBox()
        Me.HeatedPowerLabel = New System.Windows.Forms.Label()
        Me.HeatingPowerLabel = New System.Windows.Forms.Label()
        Me.WaterTemperatureGroupBox = New System.Windows.Forms.GroupBox()
        Me.ReturnCLabel = New System.Windows.Forms.Label()
        Me.SupplyCLabel = New System.Windows.Forms.Label()
        Me.ReturnTextBox = New System.Windows.Forms.TextBox()
        Me.SupplyTextBox = New System.Windows.Forms.TextBox()
        Me.ReturnLabel = New System.Windows.Forms.Label()
        Me.SupplyLabel = New System.Windows.Forms.Label()
        Me.HeightComboBox = New System.Windows.Forms.ComboBox()
        Me.HeightLabel = New System.Windows.Forms.Label()
        Me.HeightmmLabel = New System.Windows.Forms.Label()
        Me.LengthmmLabel = New System.Windows.Forms.Label()
        Me.LengthComboBox = New System.Windows.Forms.ComboBox()
        Me.LengthLabel = New System.Windows.Forms.Label()
        Me.MainPanel.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RoomGroupBox.SuspendLayout()
        Me.WaterTemperatureGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.LengthmmLabel)
        Me.MainPanel.Controls.Add(Me.LengthComboBox)
        Me.MainPanel.Controls.Add(Me.LengthLabel)
        Me.MainPanel.Controls.Add(Me.HeightmmLabel)
        Me.MainPanel.Controls.Add(Me.HeightComboBox)
        Me.MainPanel.Controls.Add(Me.HeightLabel)
        Me.MainPanel.Controls.Add(Me.WaterTemperatureGroupBox)
        Me.MainPanel.Controls.Add(Me.RoomGroupBox)
        Me.MainPanel.Controls.Add(Me.Valve2Button)
        Me.MainPanel.Controls.Add(Me.Valve2TextBox)
        Me.MainPanel.Controls.Add(Me.Valve2Label)
        Me.MainPanel.Controls.Add(Me.Valve1Button)
        Me.MainPanel.Controls.Add(Me.Valve1TextBox)
        Me.MainPanel.Controls.Add(Me.Valve1Label)
        Me.MainPanel.Controls.Add(Me.ConnectTypeComboBox)
        Me.MainPanel.Controls.Add(Me.ConnectTypeLabel)
        Me.MainPanel.Size = New System.Drawing.Size(424, 471)
        Me.MainPanel.Controls.SetChildIndex(Me.PictureBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.ElevationmmLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.ElevationTextBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.ElevationLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.FamilyLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.FamilyComboBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.TypeIdLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.TypeIdComboBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.ConnectTypeLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.ConnectTypeComboBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.Valve1Label, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.Valve1TextBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.Valve1Button, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.Valve2Label, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.Valve2TextBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.Valve2Button, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.RoomGroupBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.WaterTemperatureGroupBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.HeightLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.HeightComboBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.HeightmmLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.LengthLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.LengthComboBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.LengthmmLabel, 0)
        '
        'ElevationTextBox
        '
        Me.ElevationTextBox.Location = New System.Drawing.Point(168, 390)
        '
        'ElevationLabel
        '
        Me.ElevationLabel.Location = New System.Drawing.Point(9, 393)
        '
        'TypeIdComboBox
        '
        Me.TypeIdComboBox.Location = New System.Drawing.Point(168, 90)
        Me.TypeIdComboBox.Size = New System.Drawing.Size(231, 21)
        Me.TypeIdComboBox.TabIndex = 3
        '
        'TypeIdLabel
        '
        Me.TypeIdLabel.Location = New System.Drawing.Point(9, 93)
        '
        'FamilyComboBox
        '
        Me.FamilyComboBox.Size = New System.Drawing.Size(171, 21)
        '
        'ElevationmmLabel
        '
        Me.ElevationmmLabel.Location = New System.Drawing.Point(294, 392)
        '
        'PictureBox
        '
        Me.PictureBox.Location = New System.Drawing.Point(345, 3)
        '
        'ConnectTypeComboBox
        '
        Me.ConnectTypeComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConnectTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ConnectTypeComboBox.FormattingEnabled = True
        Me.ConnectTypeComboBox.Location = New System.Drawing.Point(168, 117)
        Me.ConnectTypeComboBox.Name = "ConnectTypeComboBox"
        Me.ConnectTypeComboBox.Size = New System.Drawing.Size(230, 21)
        Me.ConnectTypeComboBox.TabIndex = 4
        '
        'ConnectTypeLabel
        '
        Me.ConnectTypeLabel.AutoSize = True
        Me.ConnectTypeLabel.Location = New System.Drawing.Point(9, 120)
        Me.ConnectTypeLabel.Name = "ConnectTypeLabel"
        Me.ConnectTypeLabel.Size = New System.Drawing.Size(70, 13)
        Me.ConnectTypeLabel.TabIndex = 108
        Me.ConnectTypeLabel.Text = "Connect type"
        '
        'Valve1TextBox
        '
        Me.Valve1TextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Valve1TextBox.Location = New System.Drawing.Point(168, 144)
        Me.Valve1TextBox.Name = "Valve1TextBox"
        Me.Valve1TextBox.ReadOnly = True
        Me.Valve1TextBox.Size = New System.Drawing.Size(163, 20)
        Me.Valve1TextBox.TabIndex = 5
        Me.Valve1TextBox.TabStop = False
        '
        'Valve1Label
        '
        Me.Valve1Label.AutoSize = True
        Me.Valve1Label.Location = New System.Drawing.Point(9, 148)
        Me.Valve1Label.Name = "Valve1Label"
        Me.Valve1Label.Size = New System.Drawing.Size(45, 13)
        Me.Valve1Label.TabIndex = 106
        Me.Valve1Label.Text = "1. valve"
        '
        'Valve1Button
        '
        Me.Valve1Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Valve1Button.Location = New System.Drawing.Point(337, 144)
        Me.Valve1Button.Name = "Valve1Button"
        Me.Valve1Button.Size = New System.Drawing.Size(61, 20)
        Me.Valve1Button.TabIndex = 6
        Me.Valve1Button.Text = "Select"
        Me.Valve1Button.UseVisualStyleBackColor = True
        '
        'Valve2Button
        '
        Me.Valve2Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Valve2Button.Location = New System.Drawing.Point(338, 170)
        Me.Valve2Button.Name = "Valve2Button"
        Me.Valve2Button.Size = New System.Drawing.Size(61, 20)
        Me.Valve2Button.TabIndex = 8
        Me.Valve2Button.Text = "Select"
        Me.Valve2Button.UseVisualStyleBackColor = True
        '
        'Valve2TextBox
        '
        Me.Valve2TextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Valve2TextBox.Location = New System.Drawing.Point(169, 170)
        Me.Valve2TextBox.Name = "Valve2TextBox"
        Me.Valve2TextBox.ReadOnly = True
        Me.Valve2TextBox.Size = New System.Drawing.Size(163, 20)
        Me.Valve2TextBox.TabIndex = 7
        Me.Valve2TextBox.TabStop = False
        '
        'Valve2Label
        '
        Me.Valve2Label.AutoSize = True
        Me.Valve2Label.Location = New System.Drawing.Point(9, 173)
        Me.Valve2Label.Name = "Valve2Label"
        Me.Valve2Label.Size = New System.Drawing.Size(45, 13)
        Me.Valve2Label.TabIndex = 103
        Me.Valve2Label.Text = "2. valve"
        '
        'RoomGroupBox
        '
        Me.RoomGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RoomGroupBox.Controls.Add(Me.HeatingPowerWLabel)
        Me.RoomGroupBox.Controls.Add(Me.RadiatorPowerWLabel)
        Me.RoomGroupBox.Controls.Add(Me.HeatedPowerWLabel)
        Me.RoomGroupBox.Controls.Add(Me.RadiatorPowerTextBox)
        Me.RoomGroupBox.Controls.Add(Me.RadiatorPowerLabel)
        Me.RoomGroupBox.Controls.Add(Me.HeatedPowerTextBox)
        Me.RoomGroupBox.Controls.Add(Me.HeatingPowerTextBox)
        Me.RoomGroupBox.Controls.Add(Me.HeatedPowerLabel)
        Me.RoomGroupBox.Controls.Add(Me.HeatingPowerLabel)
        Me.RoomGroupBox.Location = New System.Drawing.Point(12, 196)
        Me.RoomGroupBox.Name = "RoomGroupBox"
        Me.RoomGroupBox.Size = New System.Drawing.Size(387, 103)
        Me.RoomGroupBox.TabIndex = 9
        Me.RoomGroupBox.TabStop = False
        Me.RoomGroupBox.Text = "Room"
        '
        'HeatingPowerWLabel
        '
        Me.HeatingPowerWLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HeatingPowerWLabel.AutoSize = True
        Me.HeatingPowerWLabel.Location = New System.Drawing.Point(364, 22)
        Me.HeatingPowerWLabel.Name = "HeatingPowerWLabel"
        Me.HeatingPowerWLabel.Size = New System.Drawing.Size(18, 13)
        Me.HeatingPowerWLabel.TabIndex = 118
        Me.HeatingPowerWLabel.Text = "W"
        '
        'RadiatorPowerWLabel
        '
        Me.RadiatorPowerWLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RadiatorPowerWLabel.AutoSize = True
        Me.RadiatorPowerWLabel.Location = New System.Drawing.Point(363, 78)
        Me.RadiatorPowerWLabel.Name = "RadiatorPowerWLabel"
        Me.RadiatorPowerWLabel.Size = New System.Drawing.Size(18, 13)
        Me.RadiatorPowerWLabel.TabIndex = 117
        Me.RadiatorPowerWLabel.Text = "W"
        '
        'HeatedPowerWLabel
        '
        Me.HeatedPowerWLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HeatedPowerWLabel.AutoSize = True
        Me.HeatedPowerWLabel.Location = New System.Drawing.Point(364, 48)
        Me.HeatedPowerWLabel.Name = "HeatedPowerWLabel"
        Me.HeatedPowerWLabel.Size = New System.Drawing.Size(18, 13)
        Me.HeatedPowerWLabel.TabIndex = 116
        Me.HeatedPowerWLabel.Text = "W"
        '
        'RadiatorPowerTextBox
        '
        Me.RadiatorPowerTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RadiatorPowerTextBox.Location = New System.Drawing.Point(156, 71)
        Me.RadiatorPowerTextBox.Name = "RadiatorPowerTextBox"
        Me.RadiatorPowerTextBox.ReadOnly = True
        Me.RadiatorPowerTextBox.Size = New System.Drawing.Size(201, 20)
        Me.RadiatorPowerTextBox.TabIndex = 114
        Me.RadiatorPowerTextBox.TabStop = False
        '
        'RadiatorPowerLabel
        '
        Me.RadiatorPowerLabel.AutoSize = True
        Me.RadiatorPowerLabel.Location = New System.Drawing.Point(7, 74)
        Me.RadiatorPowerLabel.Name = "RadiatorPowerLabel"
        Me.RadiatorPowerLabel.Size = New System.Drawing.Size(80, 13)
        Me.RadiatorPowerLabel.TabIndex = 115
        Me.RadiatorPowerLabel.Text = "Radiator Power"
        '
        'HeatedPowerTextBox
        '
        Me.HeatedPowerTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HeatedPowerTextBox.Location = New System.Drawing.Point(156, 45)
        Me.HeatedPowerTextBox.Name = "HeatedPowerTextBox"
        Me.HeatedPowerTextBox.ReadOnly = True
        Me.HeatedPowerTextBox.Size = New System.Drawing.Size(202, 20)
        Me.HeatedPowerTextBox.TabIndex = 111
        Me.HeatedPowerTextBox.TabStop = False
        '
        'HeatingPowerTextBox
        '
        Me.HeatingPowerTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HeatingPowerTextBox.Location = New System.Drawing.Point(157, 19)
        Me.HeatingPowerTextBox.Name = "HeatingPowerTextBox"
        Me.HeatingPowerTextBox.ReadOnly = True
        Me.HeatingPowerTextBox.Size = New System.Drawing.Size(201, 20)
        Me.HeatingPowerTextBox.TabIndex = 110
        Me.HeatingPowerTextBox.TabStop = False
        '
        'HeatedPowerLabel
        '
        Me.HeatedPowerLabel.AutoSize = True
        Me.HeatedPowerLabel.Location = New System.Drawing.Point(7, 48)
        Me.HeatedPowerLabel.Name = "HeatedPowerLabel"
        Me.HeatedPowerLabel.Size = New System.Drawing.Size(75, 13)
        Me.HeatedPowerLabel.TabIndex = 112
        Me.HeatedPowerLabel.Text = "Heated Power"
        '
        'HeatingPowerLabel
        '
        Me.HeatingPowerLabel.AutoSize = True
        Me.HeatingPowerLabel.Location = New System.Drawing.Point(7, 22)
        Me.HeatingPowerLabel.Name = "HeatingPowerLabel"
        Me.HeatingPowerLabel.Size = New System.Drawing.Size(77, 13)
        Me.HeatingPowerLabel.TabIndex = 113
        Me.HeatingPowerLabel.Text = "Hetaing Power"
        '
        'WaterTemperatureGroupBox
        '
        Me.WaterTemperatureGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WaterTemperatureGroupBox.Controls.Add(Me.ReturnCLabel)
        Me.WaterTemperatureGroupBox.Controls.Add(Me.SupplyCLabel)
        Me.WaterTemperatureGroupBox.Controls.Add(Me.ReturnTextBox)
        Me.WaterTemperatureGroupBox.Controls.Add(Me.SupplyTextBox)
        Me.WaterTemperatureGroupBox.Controls.Add(Me.ReturnLabel)
        Me.WaterTemperatureGroupBox.Controls.Add(Me.SupplyLabel)
        Me.WaterTemperatureGroupBox.Location = New System.Drawing.Point(12, 304)
        Me.WaterTemperatureGroupBox.Name = "WaterTemperatureGroupBox"
        Me.WaterTemperatureGroupBox.Size = New System.Drawing.Size(387, 77)
        Me.WaterTemperatureGroupBox.TabIndex = 10
        Me.WaterTemperatureGroupBox.TabStop = False
        Me.WaterTemperatureGroupBox.Text = "Water temp"
        '
        'ReturnCLabel
        '
        Me.ReturnCLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReturnCLabel.AutoSize = True
        Me.ReturnCLabel.Location = New System.Drawing.Point(363, 48)
        Me.ReturnCLabel.Name = "ReturnCLabel"
        Me.ReturnCLabel.Size = New System.Drawing.Size(18, 13)
        Me.ReturnCLabel.TabIndex = 119
        Me.ReturnCLabel.Text = "°C"
        '
        'SupplyCLabel
        '
        Me.SupplyCLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SupplyCLabel.AutoSize = True
        Me.SupplyCLabel.Location = New System.Drawing.Point(363, 22)
        Me.SupplyCLabel.Name = "SupplyCLabel"
        Me.SupplyCLabel.Size = New System.Drawing.Size(18, 13)
        Me.SupplyCLabel.TabIndex = 118
        Me.SupplyCLabel.Text = "°C"
        '
        'ReturnTextBox
        '
        Me.ReturnTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReturnTextBox.Location = New System.Drawing.Point(156, 45)
        Me.ReturnTextBox.Name = "ReturnTextBox"
        Me.ReturnTextBox.ReadOnly = True
        Me.ReturnTextBox.Size = New System.Drawing.Size(201, 20)
        Me.ReturnTextBox.TabIndex = 111
        Me.ReturnTextBox.TabStop = False
        '
        'SupplyTextBox
        '
        Me.SupplyTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SupplyTextBox.Location = New System.Drawing.Point(156, 19)
        Me.SupplyTextBox.Name = "SupplyTextBox"
        Me.SupplyTextBox.ReadOnly = True
        Me.SupplyTextBox.Size = New System.Drawing.Size(201, 20)
        Me.SupplyTextBox.TabIndex = 110
        Me.SupplyTextBox.TabStop = False
        '
        'ReturnLabel
        '
        Me.ReturnLabel.AutoSize = True
        Me.ReturnLabel.Location = New System.Drawing.Point(7, 48)
        Me.ReturnLabel.Name = "ReturnLabel"
        Me.ReturnLabel.Size = New System.Drawing.Size(39, 13)
        Me.ReturnLabel.TabIndex = 112
        Me.ReturnLabel.Text = "Return"
        '
        'SupplyLabel
        '
        Me.SupplyLabel.AutoSize = True
        Me.SupplyLabel.Location = New System.Drawing.Point(7, 22)
        Me.SupplyLabel.Name = "SupplyLabel"
        Me.SupplyLabel.Size = New System.Drawing.Size(39, 13)
        Me.SupplyLabel.TabIndex = 113
        Me.SupplyLabel.Text = "Supply"
        '
        'HeightComboBox
        '
        Me.HeightComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HeightComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HeightComboBox.FormattingEnabled = True
        Me.HeightComboBox.Location = New System.Drawing.Point(168, 36)
        Me.HeightComboBox.Name = "HeightComboBox"
        Me.HeightComboBox.Size = New System.Drawing.Size(142, 21)
        Me.HeightComboBox.TabIndex = 1
        '
        'HeightLabel
        '
        Me.HeightLabel.AutoSize = True
        Me.HeightLabel.Location = New System.Drawing.Point(9, 39)
        Me.HeightLabel.Name = "HeightLabel"
        Me.HeightLabel.Size = New System.Drawing.Size(38, 13)
        Me.HeightLabel.TabIndex = 120
        Me.HeightLabel.Text = "Height"
        '
        'HeightmmLabel
        '
        Me.HeightmmLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HeightmmLabel.AutoSize = True
        Me.HeightmmLabel.Location = New System.Drawing.Point(316, 39)
        Me.HeightmmLabel.Name = "HeightmmLabel"
        Me.HeightmmLabel.Size = New System.Drawing.Size(23, 13)
        Me.HeightmmLabel.TabIndex = 121
        Me.HeightmmLabel.Text = "mm"
        '
        'LengthmmLabel
        '
        Me.LengthmmLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LengthmmLabel.AutoSize = True
        Me.LengthmmLabel.Location = New System.Drawing.Point(376, 66)
        Me.LengthmmLabel.Name = "LengthmmLabel"
        Me.LengthmmLabel.Size = New System.Drawing.Size(23, 13)
        Me.LengthmmLabel.TabIndex = 124
        Me.LengthmmLabel.Text = "mm"
        '
        'LengthComboBox
        '
        Me.LengthComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LengthComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LengthComboBox.FormattingEnabled = True
        Me.LengthComboBox.Location = New System.Drawing.Point(168, 63)
        Me.LengthComboBox.Name = "LengthComboBox"
        Me.LengthComboBox.Size = New System.Drawing.Size(202, 21)
        Me.LengthComboBox.TabIndex = 2
        '
        'LengthLabel
        '
        Me.LengthLabel.AutoSize = True
        Me.LengthLabel.Location = New System.Drawing.Point(9, 66)
        Me.LengthLabel.Name = "LengthLabel"
        Me.LengthLabel.Size = New System.Drawing.Size(40, 13)
        Me.LengthLabel.TabIndex = 123
        Me.LengthLabel.Text = "Length"
        '
        'RadiatorUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "RadiatorUserControl"
        Me.Size = New System.Drawing.Size(424, 471)
        Me.MainPanel.ResumeLayout(False)
        Me.MainPanel.PerformLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RoomGroupBox.ResumeLayout(False)
        Me.RoomGroupBox.PerformLayout()
        Me.WaterTemperatureGroupBox.ResumeLayout(False)
        Me.WaterTemperatureGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Protected Friend WithEvents ConnectTypeComboBox As System.Windows.Forms.ComboBox
    Protected Friend WithEvents ConnectTypeLabel As System.Windows.Forms.Label
    Friend WithEvents Valve2Button As System.Windows.Forms.Button
    Protected Friend WithEvents Valve2TextBox As System.Windows.Forms.TextBox
    Protected Friend WithEvents Valve2Label As System.Windows.Forms.Label
    Friend WithEvents Valve1Button As System.Windows.Forms.Button
    Protected Friend WithEvents Valve1TextBox As System.Windows.Forms.TextBox
    Protected Friend WithEvents Valve1Label As System.Windows.Forms.Label
    Friend WithEvents RoomGroupBox As System.Windows.Forms.GroupBox
    Protected Friend WithEvents HeatedPowerTextBox As System.Windows.Forms.TextBox
    Protected Friend WithEvents HeatingPowerTextBox As System.Windows.Forms.TextBox
    Protected Friend WithEvents HeatedPowerLabel As System.Windows.Forms.Label
    Protected Friend WithEvents HeatingPowerLabel As System.Windows.Forms.Label
    Protected Friend WithEvents RadiatorPowerTextBox As System.Windows.Forms.TextBox
    Protected Friend WithEvents RadiatorPowerLabel As System.Windows.Forms.Label
    Friend WithEvents WaterTemperatureGroupBox As System.Windows.Forms.GroupBox
    Protected Friend WithEvents ReturnTextBox As System.Windows.Forms.TextBox
    Protected Friend WithEvents SupplyTextBox As System.Windows.Forms.TextBox
    Protected Friend WithEvents ReturnLabel As System.Windows.Forms.Label
    Protected Friend WithEvents SupplyLabel As System.Windows.Forms.Label
    Protected Friend WithEvents ReturnCLabel As System.Windows.Forms.Label
    Protected Friend WithEvents SupplyCLabel As System.Windows.Forms.Label
    Protected Friend WithEvents RadiatorPowerWLabel As System.Windows.Forms.Label
    Protected Friend WithEvents HeatedPowerWLabel As System.Windows.Forms.Label
    Protected Friend WithEvents HeightComboBox As System.Windows.Forms.ComboBox
    Protected Friend WithEvents HeightLabel As System.Windows.Forms.Label
    Protected Friend WithEvents HeightmmLabel As System.Windows.Forms.Label
    Protected Friend WithEvents LengthmmLabel As System.Windows.Forms.Label
    Protected Friend WithEvents LengthComboBox As System.Windows.Forms.ComboBox
    Protected Friend WithEvents LengthLabel As System.Windows.Forms.Label
    Protected Friend WithEvents HeatingPowerWLabel As System.Windows.Forms.Label
End Class
