<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PipeForm
    Inherits System.Windows.Forms.Form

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
        Me.components = New System.ComponentModel.Container()
        Me.SystemComboBox = New System.Windows.Forms.ComboBox()
        Me.SystemLabel = New System.Windows.Forms.Label()
        Me.ElevationTextBox = New System.Windows.Forms.TextBox()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.OKBtn = New System.Windows.Forms.Button()
        Me.ElevationLabel = New System.Windows.Forms.Label()
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.DoubleCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FixedCheckBox = New System.Windows.Forms.CheckBox()
        Me.DualDrawingGroupBox = New System.Windows.Forms.GroupBox()
        Me.OffsetLabel = New System.Windows.Forms.Label()
        Me.DualZTextBox = New System.Windows.Forms.TextBox()
        Me.ZLabel = New System.Windows.Forms.Label()
        Me.DualYTextBox = New System.Windows.Forms.TextBox()
        Me.YLabel = New System.Windows.Forms.Label()
        Me.DualXTextBox = New System.Windows.Forms.TextBox()
        Me.XLabel = New System.Windows.Forms.Label()
        Me.DualSystemComboBox = New System.Windows.Forms.ComboBox()
        Me.DualSystemLabel = New System.Windows.Forms.Label()
        Me.DualDrawingCheckBox = New System.Windows.Forms.CheckBox()
        Me.TeeLabel = New System.Windows.Forms.Label()
        Me.TeeComboBox = New System.Windows.Forms.ComboBox()
        Me.ElbowLabel = New System.Windows.Forms.Label()
        Me.FlexCheckBox = New System.Windows.Forms.CheckBox()
        Me.ElbowComboBox = New System.Windows.Forms.ComboBox()
        Me.DiameterComboBox = New System.Windows.Forms.ComboBox()
        Me.DiameterLabel = New System.Windows.Forms.Label()
        Me.FamilyComboBox = New System.Windows.Forms.ComboBox()
        Me.FamilyLabel = New System.Windows.Forms.Label()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.MainPanel.SuspendLayout()
        Me.DualDrawingGroupBox.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SystemComboBox
        '
        Me.SystemComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SystemComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SystemComboBox.FormattingEnabled = True
        Me.SystemComboBox.Location = New System.Drawing.Point(118, 63)
        Me.SystemComboBox.Name = "SystemComboBox"
        Me.SystemComboBox.Size = New System.Drawing.Size(317, 21)
        Me.SystemComboBox.TabIndex = 2
        '
        'SystemLabel
        '
        Me.SystemLabel.AutoSize = True
        Me.SystemLabel.Location = New System.Drawing.Point(9, 66)
        Me.SystemLabel.Name = "SystemLabel"
        Me.SystemLabel.Size = New System.Drawing.Size(41, 13)
        Me.SystemLabel.TabIndex = 13
        Me.SystemLabel.Text = "System"
        '
        'ElevationTextBox
        '
        Me.ElevationTextBox.Location = New System.Drawing.Point(118, 144)
        Me.ElevationTextBox.Name = "ElevationTextBox"
        Me.ElevationTextBox.Size = New System.Drawing.Size(67, 20)
        Me.ElevationTextBox.TabIndex = 7
        '
        'CancelBtn
        '
        Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Location = New System.Drawing.Point(374, 250)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(75, 23)
        Me.CancelBtn.TabIndex = 10
        Me.CancelBtn.Text = "Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'OKBtn
        '
        Me.OKBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKBtn.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKBtn.Location = New System.Drawing.Point(293, 250)
        Me.OKBtn.Name = "OKBtn"
        Me.OKBtn.Size = New System.Drawing.Size(75, 23)
        Me.OKBtn.TabIndex = 9
        Me.OKBtn.Text = "OK"
        Me.OKBtn.UseVisualStyleBackColor = True
        '
        'ElevationLabel
        '
        Me.ElevationLabel.AutoSize = True
        Me.ElevationLabel.Location = New System.Drawing.Point(9, 147)
        Me.ElevationLabel.Name = "ElevationLabel"
        Me.ElevationLabel.Size = New System.Drawing.Size(51, 13)
        Me.ElevationLabel.TabIndex = 16
        Me.ElevationLabel.Text = "Elevation"
        '
        'MainPanel
        '
        Me.MainPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MainPanel.Controls.Add(Me.DoubleCheckBox)
        Me.MainPanel.Controls.Add(Me.Label1)
        Me.MainPanel.Controls.Add(Me.FixedCheckBox)
        Me.MainPanel.Controls.Add(Me.DualDrawingGroupBox)
        Me.MainPanel.Controls.Add(Me.TeeLabel)
        Me.MainPanel.Controls.Add(Me.TeeComboBox)
        Me.MainPanel.Controls.Add(Me.ElbowLabel)
        Me.MainPanel.Controls.Add(Me.FlexCheckBox)
        Me.MainPanel.Controls.Add(Me.ElbowComboBox)
        Me.MainPanel.Controls.Add(Me.DiameterComboBox)
        Me.MainPanel.Controls.Add(Me.DiameterLabel)
        Me.MainPanel.Controls.Add(Me.SystemComboBox)
        Me.MainPanel.Controls.Add(Me.SystemLabel)
        Me.MainPanel.Controls.Add(Me.ElevationTextBox)
        Me.MainPanel.Controls.Add(Me.CancelBtn)
        Me.MainPanel.Controls.Add(Me.OKBtn)
        Me.MainPanel.Controls.Add(Me.ElevationLabel)
        Me.MainPanel.Controls.Add(Me.FamilyComboBox)
        Me.MainPanel.Controls.Add(Me.FamilyLabel)
        Me.MainPanel.Location = New System.Drawing.Point(1, 2)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(460, 276)
        Me.MainPanel.TabIndex = 0
        '
        'DoubleCheckBox
        '
        Me.DoubleCheckBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DoubleCheckBox.AutoSize = True
        Me.DoubleCheckBox.Location = New System.Drawing.Point(353, 92)
        Me.DoubleCheckBox.Name = "DoubleCheckBox"
        Me.DoubleCheckBox.Size = New System.Drawing.Size(94, 17)
        Me.DoubleCheckBox.TabIndex = 4
        Me.DoubleCheckBox.Text = "DoubleDouble"
        Me.DoubleCheckBox.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(188, 147)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(23, 13)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "mm"
        '
        'FixedCheckBox
        '
        Me.FixedCheckBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FixedCheckBox.AutoSize = True
        Me.FixedCheckBox.Location = New System.Drawing.Point(353, 146)
        Me.FixedCheckBox.Name = "FixedCheckBox"
        Me.FixedCheckBox.Size = New System.Drawing.Size(102, 17)
        Me.FixedCheckBox.TabIndex = 8
        Me.FixedCheckBox.Text = "FixedFIxedFixed"
        Me.FixedCheckBox.UseVisualStyleBackColor = True
        '
        'DualDrawingGroupBox
        '
        Me.DualDrawingGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DualDrawingGroupBox.Controls.Add(Me.OffsetLabel)
        Me.DualDrawingGroupBox.Controls.Add(Me.DualZTextBox)
        Me.DualDrawingGroupBox.Controls.Add(Me.ZLabel)
        Me.DualDrawingGroupBox.Controls.Add(Me.DualYTextBox)
        Me.DualDrawingGroupBox.Controls.Add(Me.YLabel)
        Me.DualDrawingGroupBox.Controls.Add(Me.DualXTextBox)
        Me.DualDrawingGroupBox.Controls.Add(Me.XLabel)
        Me.DualDrawingGroupBox.Controls.Add(Me.DualSystemComboBox)
        Me.DualDrawingGroupBox.Controls.Add(Me.DualSystemLabel)
        Me.DualDrawingGroupBox.Controls.Add(Me.DualDrawingCheckBox)
        Me.DualDrawingGroupBox.Location = New System.Drawing.Point(12, 170)
        Me.DualDrawingGroupBox.Name = "DualDrawingGroupBox"
        Me.DualDrawingGroupBox.Size = New System.Drawing.Size(437, 77)
        Me.DualDrawingGroupBox.TabIndex = 9
        Me.DualDrawingGroupBox.TabStop = False
        '
        'OffsetLabel
        '
        Me.OffsetLabel.AutoSize = True
        Me.OffsetLabel.Location = New System.Drawing.Point(75, 52)
        Me.OffsetLabel.Name = "OffsetLabel"
        Me.OffsetLabel.Size = New System.Drawing.Size(35, 13)
        Me.OffsetLabel.TabIndex = 2
        Me.OffsetLabel.Text = "Offset"
        '
        'DualZTextBox
        '
        Me.DualZTextBox.Location = New System.Drawing.Point(367, 49)
        Me.DualZTextBox.Name = "DualZTextBox"
        Me.DualZTextBox.Size = New System.Drawing.Size(39, 20)
        Me.DualZTextBox.TabIndex = 5
        '
        'ZLabel
        '
        Me.ZLabel.AutoSize = True
        Me.ZLabel.Location = New System.Drawing.Point(346, 52)
        Me.ZLabel.Name = "ZLabel"
        Me.ZLabel.Size = New System.Drawing.Size(17, 13)
        Me.ZLabel.TabIndex = 9
        Me.ZLabel.Text = "Z:"
        '
        'DualYTextBox
        '
        Me.DualYTextBox.Location = New System.Drawing.Point(265, 49)
        Me.DualYTextBox.Name = "DualYTextBox"
        Me.DualYTextBox.Size = New System.Drawing.Size(39, 20)
        Me.DualYTextBox.TabIndex = 4
        '
        'YLabel
        '
        Me.YLabel.AutoSize = True
        Me.YLabel.Location = New System.Drawing.Point(245, 52)
        Me.YLabel.Name = "YLabel"
        Me.YLabel.Size = New System.Drawing.Size(17, 13)
        Me.YLabel.TabIndex = 8
        Me.YLabel.Text = "Y:"
        '
        'DualXTextBox
        '
        Me.DualXTextBox.Location = New System.Drawing.Point(159, 49)
        Me.DualXTextBox.Name = "DualXTextBox"
        Me.DualXTextBox.Size = New System.Drawing.Size(39, 20)
        Me.DualXTextBox.TabIndex = 3
        '
        'XLabel
        '
        Me.XLabel.AutoSize = True
        Me.XLabel.Location = New System.Drawing.Point(139, 52)
        Me.XLabel.Name = "XLabel"
        Me.XLabel.Size = New System.Drawing.Size(17, 13)
        Me.XLabel.TabIndex = 7
        Me.XLabel.Text = "X:"
        '
        'DualSystemComboBox
        '
        Me.DualSystemComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DualSystemComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DualSystemComboBox.FormattingEnabled = True
        Me.DualSystemComboBox.ItemHeight = 13
        Me.DualSystemComboBox.Location = New System.Drawing.Point(142, 22)
        Me.DualSystemComboBox.Name = "DualSystemComboBox"
        Me.DualSystemComboBox.Size = New System.Drawing.Size(281, 21)
        Me.DualSystemComboBox.TabIndex = 1
        '
        'DualSystemLabel
        '
        Me.DualSystemLabel.AutoSize = True
        Me.DualSystemLabel.Location = New System.Drawing.Point(75, 25)
        Me.DualSystemLabel.Name = "DualSystemLabel"
        Me.DualSystemLabel.Size = New System.Drawing.Size(41, 13)
        Me.DualSystemLabel.TabIndex = 0
        Me.DualSystemLabel.Text = "System"
        '
        'DualDrawingCheckBox
        '
        Me.DualDrawingCheckBox.AutoSize = True
        Me.DualDrawingCheckBox.Location = New System.Drawing.Point(6, 8)
        Me.DualDrawingCheckBox.Name = "DualDrawingCheckBox"
        Me.DualDrawingCheckBox.Size = New System.Drawing.Size(88, 17)
        Me.DualDrawingCheckBox.TabIndex = 6
        Me.DualDrawingCheckBox.Text = "Dual drawing"
        Me.DualDrawingCheckBox.UseVisualStyleBackColor = True
        '
        'TeeLabel
        '
        Me.TeeLabel.AutoSize = True
        Me.TeeLabel.Location = New System.Drawing.Point(9, 120)
        Me.TeeLabel.Name = "TeeLabel"
        Me.TeeLabel.Size = New System.Drawing.Size(26, 13)
        Me.TeeLabel.TabIndex = 15
        Me.TeeLabel.Text = "Tee"
        '
        'TeeComboBox
        '
        Me.TeeComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TeeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TeeComboBox.FormattingEnabled = True
        Me.TeeComboBox.Location = New System.Drawing.Point(118, 117)
        Me.TeeComboBox.Name = "TeeComboBox"
        Me.TeeComboBox.Size = New System.Drawing.Size(217, 21)
        Me.TeeComboBox.TabIndex = 5
        '
        'ElbowLabel
        '
        Me.ElbowLabel.AutoSize = True
        Me.ElbowLabel.Location = New System.Drawing.Point(9, 93)
        Me.ElbowLabel.Name = "ElbowLabel"
        Me.ElbowLabel.Size = New System.Drawing.Size(36, 13)
        Me.ElbowLabel.TabIndex = 14
        Me.ElbowLabel.Text = "Elbow"
        '
        'FlexCheckBox
        '
        Me.FlexCheckBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FlexCheckBox.AutoSize = True
        Me.FlexCheckBox.Location = New System.Drawing.Point(353, 119)
        Me.FlexCheckBox.Name = "FlexCheckBox"
        Me.FlexCheckBox.Size = New System.Drawing.Size(96, 17)
        Me.FlexCheckBox.TabIndex = 6
        Me.FlexCheckBox.Text = "FlexibleFlexible"
        Me.FlexCheckBox.UseVisualStyleBackColor = True
        '
        'ElbowComboBox
        '
        Me.ElbowComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ElbowComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ElbowComboBox.FormattingEnabled = True
        Me.ElbowComboBox.Location = New System.Drawing.Point(118, 90)
        Me.ElbowComboBox.Name = "ElbowComboBox"
        Me.ElbowComboBox.Size = New System.Drawing.Size(217, 21)
        Me.ElbowComboBox.TabIndex = 3
        '
        'DiameterComboBox
        '
        Me.DiameterComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DiameterComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DiameterComboBox.FormattingEnabled = True
        Me.DiameterComboBox.Location = New System.Drawing.Point(118, 36)
        Me.DiameterComboBox.Name = "DiameterComboBox"
        Me.DiameterComboBox.Size = New System.Drawing.Size(317, 21)
        Me.DiameterComboBox.TabIndex = 1
        '
        'DiameterLabel
        '
        Me.DiameterLabel.AutoSize = True
        Me.DiameterLabel.Location = New System.Drawing.Point(9, 39)
        Me.DiameterLabel.Name = "DiameterLabel"
        Me.DiameterLabel.Size = New System.Drawing.Size(49, 13)
        Me.DiameterLabel.TabIndex = 12
        Me.DiameterLabel.Text = "Diameter"
        '
        'FamilyComboBox
        '
        Me.FamilyComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FamilyComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FamilyComboBox.FormattingEnabled = True
        Me.FamilyComboBox.Location = New System.Drawing.Point(118, 9)
        Me.FamilyComboBox.Name = "FamilyComboBox"
        Me.FamilyComboBox.Size = New System.Drawing.Size(317, 21)
        Me.FamilyComboBox.TabIndex = 0
        '
        'FamilyLabel
        '
        Me.FamilyLabel.AutoSize = True
        Me.FamilyLabel.Location = New System.Drawing.Point(9, 12)
        Me.FamilyLabel.Name = "FamilyLabel"
        Me.FamilyLabel.Size = New System.Drawing.Size(36, 13)
        Me.FamilyLabel.TabIndex = 11
        Me.FamilyLabel.Text = "Family"
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'PipeForm
        '
        Me.AcceptButton = Me.OKBtn
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBtn
        Me.ClientSize = New System.Drawing.Size(458, 280)
        Me.Controls.Add(Me.MainPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "PipeForm"
        Me.Text = "PipeForm"
        Me.MainPanel.ResumeLayout(False)
        Me.MainPanel.PerformLayout()
        Me.DualDrawingGroupBox.ResumeLayout(False)
        Me.DualDrawingGroupBox.PerformLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SystemLabel As System.Windows.Forms.Label
    Friend WithEvents ElevationTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ElevationLabel As System.Windows.Forms.Label
    Friend WithEvents FamilyComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FamilyLabel As System.Windows.Forms.Label
    Friend WithEvents DiameterComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DiameterLabel As System.Windows.Forms.Label
    Friend WithEvents FlexCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ElbowComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ElbowLabel As System.Windows.Forms.Label
    Friend WithEvents TeeLabel As System.Windows.Forms.Label
    Friend WithEvents TeeComboBox As System.Windows.Forms.ComboBox
    Protected Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Protected Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Protected Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Protected Friend WithEvents OKBtn As System.Windows.Forms.Button
    Friend WithEvents DualXTextBox As System.Windows.Forms.TextBox
    Friend WithEvents XLabel As System.Windows.Forms.Label
    Friend WithEvents DualSystemComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DualSystemLabel As System.Windows.Forms.Label
    Friend WithEvents DualDrawingCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents OffsetLabel As System.Windows.Forms.Label
    Friend WithEvents DualZTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ZLabel As System.Windows.Forms.Label
    Friend WithEvents DualYTextBox As System.Windows.Forms.TextBox
    Friend WithEvents YLabel As System.Windows.Forms.Label
    Protected Friend WithEvents DualDrawingGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents FixedCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Protected Friend WithEvents SystemComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DoubleCheckBox As System.Windows.Forms.CheckBox

End Class
