Option Compare Text

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RoofDrainUserControl
    Inherits WeltaVex.EquipmentUserControl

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
        Me.RoofDrainNameLabel = New System.Windows.Forms.Label()
        Me.RoofDrainNameTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.EmergencyOverFlowLabel = New System.Windows.Forms.Label()
        Me.EmergencyOverFlowCheckBox = New System.Windows.Forms.CheckBox()
        Me.MainPanel.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.EmergencyOverFlowCheckBox)
        Me.MainPanel.Controls.Add(Me.EmergencyOverFlowLabel)
        Me.MainPanel.Controls.Add(Me.Label2)
        Me.MainPanel.Controls.Add(Me.RoofDrainNameTextBox)
        Me.MainPanel.Controls.Add(Me.RoofDrainNameLabel)
        Me.MainPanel.Size = New System.Drawing.Size(427, 194)
        Me.MainPanel.Controls.SetChildIndex(Me.PictureBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.RoofDrainNameLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.RoofDrainNameTextBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.FamilyLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.FamilyComboBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.TypeIdLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.TypeIdComboBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.ElevationLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.ElevationTextBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.ElevationmmLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.Label2, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.EmergencyOverFlowLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.EmergencyOverFlowCheckBox, 0)
        '
        'TypeIdComboBox
        '
        Me.TypeIdComboBox.Size = New System.Drawing.Size(174, 21)
        '
        'FamilyComboBox
        '
        Me.FamilyComboBox.Size = New System.Drawing.Size(174, 21)
        '
        'PictureBox
        '
        Me.PictureBox.Location = New System.Drawing.Point(348, 3)
        '
        'RoofDrainNameLabel
        '
        Me.RoofDrainNameLabel.AutoSize = True
        Me.RoofDrainNameLabel.Location = New System.Drawing.Point(9, 146)
        Me.RoofDrainNameLabel.Name = "RoofDrainNameLabel"
        Me.RoofDrainNameLabel.Size = New System.Drawing.Size(30, 13)
        Me.RoofDrainNameLabel.TabIndex = 0
        Me.RoofDrainNameLabel.Text = "Név:"
        '
        'RoofDrainNameTextBox
        '
        Me.RoofDrainNameTextBox.Location = New System.Drawing.Point(168, 143)
        Me.RoofDrainNameTextBox.Name = "RoofDrainNameTextBox"
        Me.RoofDrainNameTextBox.Size = New System.Drawing.Size(114, 20)
        Me.RoofDrainNameTextBox.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(294, 146)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(23, 13)
        Me.Label2.TabIndex = 1000
        Me.Label2.Text = "mm"
        Me.Label2.Visible = False
        '
        'EmergencyOverFlowLabel
        '
        Me.EmergencyOverFlowLabel.AutoSize = True
        Me.EmergencyOverFlowLabel.Location = New System.Drawing.Point(9, 173)
        Me.EmergencyOverFlowLabel.Name = "EmergencyOverFlowLabel"
        Me.EmergencyOverFlowLabel.Size = New System.Drawing.Size(30, 13)
        Me.EmergencyOverFlowLabel.TabIndex = 1001
        Me.EmergencyOverFlowLabel.Text = "Név:"
        '
        'EmergencyOverFlowCheckBox
        '
        Me.EmergencyOverFlowCheckBox.AutoSize = True
        Me.EmergencyOverFlowCheckBox.Location = New System.Drawing.Point(168, 172)
        Me.EmergencyOverFlowCheckBox.Name = "EmergencyOverFlowCheckBox"
        Me.EmergencyOverFlowCheckBox.Size = New System.Drawing.Size(15, 14)
        Me.EmergencyOverFlowCheckBox.TabIndex = 1002
        Me.EmergencyOverFlowCheckBox.UseVisualStyleBackColor = True
        '
        'RoofDrainUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "RoofDrainUserControl"
        Me.Size = New System.Drawing.Size(427, 194)
        Me.MainPanel.ResumeLayout(False)
        Me.MainPanel.PerformLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RoofDrainNameLabel As System.Windows.Forms.Label
    Friend WithEvents RoofDrainNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents EmergencyOverFlowCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents EmergencyOverFlowLabel As System.Windows.Forms.Label

End Class
