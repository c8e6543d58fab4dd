<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VacuumPage
    Inherits WizardPage

    'UserControl overrides dispose to clean up the component list.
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
        Me.RainStrengthLabel = New System.Windows.Forms.Label
        Me.DimensionLabel_lsecha = New System.Windows.Forms.Label
        Me.RainStrengthTextBox = New System.Windows.Forms.TextBox
        Me.RainWaterTempLabel = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.RainStrength100Label = New System.Windows.Forms.Label
        Me.RainStrength100TextBox = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.EmergencyOverflowCheckBox = New System.Windows.Forms.CheckBox
        Me.VacuumRiskfactorLabel = New System.Windows.Forms.Label
        Me.RainWaterTemperatureTextBox = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.VacuumBuildingTypeLabel = New System.Windows.Forms.Label
        Me.ComboBox_VacuumBuildingType = New System.Windows.Forms.ComboBox
        Me.VacuumRiskFactorTextBox = New System.Windows.Forms.TextBox
        Me.RoofFixModeLabel = New System.Windows.Forms.Label
        Me.ComboBox_RoofFixMode = New System.Windows.Forms.ComboBox
        Me.VerticalBorderTextBox = New System.Windows.Forms.TextBox
        Me.LabelVerticalBorder = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RainStrengthLabel
        '
        Me.RainStrengthLabel.AutoSize = True
        Me.RainStrengthLabel.Location = New System.Drawing.Point(10, 25)
        Me.RainStrengthLabel.Name = "RainStrengthLabel"
        Me.RainStrengthLabel.Size = New System.Drawing.Size(83, 13)
        Me.RainStrengthLabel.TabIndex = 15
        Me.RainStrengthLabel.Text = "Rainfall intensity"
        '
        'DimensionLabel_lsecha
        '
        Me.DimensionLabel_lsecha.AutoSize = True
        Me.DimensionLabel_lsecha.Location = New System.Drawing.Point(266, 25)
        Me.DimensionLabel_lsecha.Name = "DimensionLabel_lsecha"
        Me.DimensionLabel_lsecha.Size = New System.Drawing.Size(48, 13)
        Me.DimensionLabel_lsecha.TabIndex = 14
        Me.DimensionLabel_lsecha.Text = "l/sec/ha"
        '
        'RainStrengthTextBox
        '
        Me.RainStrengthTextBox.Location = New System.Drawing.Point(165, 22)
        Me.RainStrengthTextBox.Name = "RainStrengthTextBox"
        Me.RainStrengthTextBox.Size = New System.Drawing.Size(95, 20)
        Me.RainStrengthTextBox.TabIndex = 0
        '
        'RainWaterTempLabel
        '
        Me.RainWaterTempLabel.AutoSize = True
        Me.RainWaterTempLabel.Location = New System.Drawing.Point(10, 99)
        Me.RainWaterTempLabel.Name = "RainWaterTempLabel"
        Me.RainWaterTempLabel.Size = New System.Drawing.Size(117, 13)
        Me.RainWaterTempLabel.TabIndex = 13
        Me.RainWaterTempLabel.Text = "Rainwater temperature:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 275)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(83, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Rainfall intensity"
        Me.Label2.Visible = False
        '
        'RainStrength100Label
        '
        Me.RainStrength100Label.AutoSize = True
        Me.RainStrength100Label.Location = New System.Drawing.Point(10, 62)
        Me.RainStrength100Label.Name = "RainStrength100Label"
        Me.RainStrength100Label.Size = New System.Drawing.Size(124, 13)
        Me.RainStrength100Label.TabIndex = 11
        Me.RainStrength100Label.Text = "Rainfall intensity 100year"
        '
        'RainStrength100TextBox
        '
        Me.RainStrength100TextBox.Location = New System.Drawing.Point(165, 59)
        Me.RainStrength100TextBox.Name = "RainStrength100TextBox"
        Me.RainStrength100TextBox.Size = New System.Drawing.Size(95, 20)
        Me.RainStrength100TextBox.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(266, 62)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "l/sec/ha"
        '
        'EmergencyOverflowCheckBox
        '
        Me.EmergencyOverflowCheckBox.AutoSize = True
        Me.EmergencyOverflowCheckBox.Location = New System.Drawing.Point(95, 228)
        Me.EmergencyOverflowCheckBox.Name = "EmergencyOverflowCheckBox"
        Me.EmergencyOverflowCheckBox.Size = New System.Drawing.Size(176, 17)
        Me.EmergencyOverflowCheckBox.TabIndex = 6
        Me.EmergencyOverflowCheckBox.Text = "Emergency overflow calculation"
        Me.EmergencyOverflowCheckBox.UseVisualStyleBackColor = True
        Me.EmergencyOverflowCheckBox.Visible = False
        '
        'VacuumRiskfactorLabel
        '
        Me.VacuumRiskfactorLabel.AutoSize = True
        Me.VacuumRiskfactorLabel.Location = New System.Drawing.Point(10, 173)
        Me.VacuumRiskfactorLabel.Name = "VacuumRiskfactorLabel"
        Me.VacuumRiskfactorLabel.Size = New System.Drawing.Size(58, 13)
        Me.VacuumRiskfactorLabel.TabIndex = 9
        Me.VacuumRiskfactorLabel.Text = "Risk factor"
        '
        'RainWaterTemperatureTextBox
        '
        Me.RainWaterTemperatureTextBox.Location = New System.Drawing.Point(165, 96)
        Me.RainWaterTemperatureTextBox.Name = "RainWaterTemperatureTextBox"
        Me.RainWaterTemperatureTextBox.Size = New System.Drawing.Size(95, 20)
        Me.RainWaterTemperatureTextBox.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(266, 99)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(18, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "°C"
        '
        'VacuumBuildingTypeLabel
        '
        Me.VacuumBuildingTypeLabel.AutoSize = True
        Me.VacuumBuildingTypeLabel.Location = New System.Drawing.Point(10, 136)
        Me.VacuumBuildingTypeLabel.Name = "VacuumBuildingTypeLabel"
        Me.VacuumBuildingTypeLabel.Size = New System.Drawing.Size(58, 13)
        Me.VacuumBuildingTypeLabel.TabIndex = 7
        Me.VacuumBuildingTypeLabel.Text = "Risk factor"
        '
        'ComboBox_VacuumBuildingType
        '
        Me.ComboBox_VacuumBuildingType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_VacuumBuildingType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_VacuumBuildingType.FormattingEnabled = True
        Me.ComboBox_VacuumBuildingType.Location = New System.Drawing.Point(165, 133)
        Me.ComboBox_VacuumBuildingType.Name = "ComboBox_VacuumBuildingType"
        Me.ComboBox_VacuumBuildingType.Size = New System.Drawing.Size(149, 21)
        Me.ComboBox_VacuumBuildingType.TabIndex = 3
        '
        'VacuumRiskFactorTextBox
        '
        Me.VacuumRiskFactorTextBox.Location = New System.Drawing.Point(165, 170)
        Me.VacuumRiskFactorTextBox.Name = "VacuumRiskFactorTextBox"
        Me.VacuumRiskFactorTextBox.Size = New System.Drawing.Size(95, 20)
        Me.VacuumRiskFactorTextBox.TabIndex = 4
        '
        'RoofFixModeLabel
        '
        Me.RoofFixModeLabel.AutoSize = True
        Me.RoofFixModeLabel.Location = New System.Drawing.Point(10, 210)
        Me.RoofFixModeLabel.Name = "RoofFixModeLabel"
        Me.RoofFixModeLabel.Size = New System.Drawing.Size(76, 13)
        Me.RoofFixModeLabel.TabIndex = 6
        Me.RoofFixModeLabel.Text = "Roof Fix Mode"
        '
        'ComboBox_RoofFixMode
        '
        Me.ComboBox_RoofFixMode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_RoofFixMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_RoofFixMode.FormattingEnabled = True
        Me.ComboBox_RoofFixMode.Location = New System.Drawing.Point(165, 207)
        Me.ComboBox_RoofFixMode.Name = "ComboBox_RoofFixMode"
        Me.ComboBox_RoofFixMode.Size = New System.Drawing.Size(149, 21)
        Me.ComboBox_RoofFixMode.TabIndex = 5
        '
        'VerticalBorderTextBox
        '
        Me.VerticalBorderTextBox.Location = New System.Drawing.Point(165, 249)
        Me.VerticalBorderTextBox.Name = "VerticalBorderTextBox"
        Me.VerticalBorderTextBox.Size = New System.Drawing.Size(95, 20)
        Me.VerticalBorderTextBox.TabIndex = 16
        '
        'LabelVerticalBorder
        '
        Me.LabelVerticalBorder.AutoSize = True
        Me.LabelVerticalBorder.Location = New System.Drawing.Point(10, 252)
        Me.LabelVerticalBorder.Name = "LabelVerticalBorder"
        Me.LabelVerticalBorder.Size = New System.Drawing.Size(107, 13)
        Me.LabelVerticalBorder.TabIndex = 17
        Me.LabelVerticalBorder.Text = "Vertical borderlength:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(266, 251)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(23, 13)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "mm"
        '
        'VacuumPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = False
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.VerticalBorderTextBox)
        Me.Controls.Add(Me.LabelVerticalBorder)
        Me.Controls.Add(Me.ComboBox_RoofFixMode)
        Me.Controls.Add(Me.RoofFixModeLabel)
        Me.Controls.Add(Me.ComboBox_VacuumBuildingType)
        Me.Controls.Add(Me.VacuumRiskFactorTextBox)
        Me.Controls.Add(Me.VacuumBuildingTypeLabel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.RainWaterTemperatureTextBox)
        Me.Controls.Add(Me.VacuumRiskfactorLabel)
        Me.Controls.Add(Me.EmergencyOverflowCheckBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.RainStrength100TextBox)
        Me.Controls.Add(Me.RainStrength100Label)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.RainWaterTempLabel)
        Me.Controls.Add(Me.RainStrengthTextBox)
        Me.Controls.Add(Me.DimensionLabel_lsecha)
        Me.Controls.Add(Me.RainStrengthLabel)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "VacuumPage"
        Me.Size = New System.Drawing.Size(330, 307)
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RainStrengthLabel As System.Windows.Forms.Label
    Friend WithEvents DimensionLabel_lsecha As System.Windows.Forms.Label
    Friend WithEvents RainStrengthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RainWaterTempLabel As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents RainStrength100Label As System.Windows.Forms.Label
    Friend WithEvents RainStrength100TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents EmergencyOverflowCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents VacuumRiskfactorLabel As System.Windows.Forms.Label
    Friend WithEvents RainWaterTemperatureTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents VacuumBuildingTypeLabel As System.Windows.Forms.Label
    Friend WithEvents ComboBox_VacuumBuildingType As System.Windows.Forms.ComboBox
    Friend WithEvents VacuumRiskFactorTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RoofFixModeLabel As System.Windows.Forms.Label
    Friend WithEvents ComboBox_RoofFixMode As System.Windows.Forms.ComboBox
    Friend WithEvents VerticalBorderTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LabelVerticalBorder As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label

End Class
