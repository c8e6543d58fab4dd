Option Compare Text
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EQFittingBaseUserControl
    Inherits System.Windows.Forms.UserControl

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
		Me.components = New System.ComponentModel.Container()
		Me.MainPanel = New System.Windows.Forms.Panel()
		Me.PictureBox = New System.Windows.Forms.PictureBox()
		Me.ElevationmmLabel = New System.Windows.Forms.Label()
		Me.ElevationTextBox = New System.Windows.Forms.TextBox()
		Me.ElevationLabel = New System.Windows.Forms.Label()
		Me.TypeIdComboBox = New System.Windows.Forms.ComboBox()
		Me.TypeIdLabel = New System.Windows.Forms.Label()
		Me.FamilyComboBox = New System.Windows.Forms.ComboBox()
		Me.FamilyLabel = New System.Windows.Forms.Label()
		Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
		Me.MainPanel.SuspendLayout()
		CType(Me.PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'MainPanel
		'
		Me.MainPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.MainPanel.Controls.Add(Me.PictureBox)
		Me.MainPanel.Controls.Add(Me.ElevationmmLabel)
		Me.MainPanel.Controls.Add(Me.ElevationTextBox)
		Me.MainPanel.Controls.Add(Me.ElevationLabel)
		Me.MainPanel.Controls.Add(Me.TypeIdComboBox)
		Me.MainPanel.Controls.Add(Me.TypeIdLabel)
		Me.MainPanel.Controls.Add(Me.FamilyComboBox)
		Me.MainPanel.Controls.Add(Me.FamilyLabel)
		Me.MainPanel.Location = New System.Drawing.Point(0, 0)
		Me.MainPanel.Name = "MainPanel"
		Me.MainPanel.Size = New System.Drawing.Size(408, 92)
		Me.MainPanel.TabIndex = 2
		'
		'PictureBox
		'
		Me.PictureBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.PictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.PictureBox.Location = New System.Drawing.Point(329, 3)
		Me.PictureBox.Name = "PictureBox"
		Me.PictureBox.Size = New System.Drawing.Size(76, 57)
		Me.PictureBox.TabIndex = 1000
		Me.PictureBox.TabStop = False
		'
		'ElevationmmLabel
		'
		Me.ElevationmmLabel.AutoSize = True
		Me.ElevationmmLabel.Location = New System.Drawing.Point(294, 65)
		Me.ElevationmmLabel.Name = "ElevationmmLabel"
		Me.ElevationmmLabel.Size = New System.Drawing.Size(23, 13)
		Me.ElevationmmLabel.TabIndex = 997
		Me.ElevationmmLabel.Text = "mm"
		'
		'ElevationTextBox
		'
		Me.ElevationTextBox.Location = New System.Drawing.Point(168, 63)
		Me.ElevationTextBox.Name = "ElevationTextBox"
		Me.ElevationTextBox.Size = New System.Drawing.Size(114, 20)
		Me.ElevationTextBox.TabIndex = 997
		'
		'ElevationLabel
		'
		Me.ElevationLabel.AutoSize = True
		Me.ElevationLabel.Location = New System.Drawing.Point(9, 66)
		Me.ElevationLabel.Name = "ElevationLabel"
		Me.ElevationLabel.Size = New System.Drawing.Size(51, 13)
		Me.ElevationLabel.TabIndex = 997
		Me.ElevationLabel.Text = "Elevation"
		'
		'TypeIdComboBox
		'
		Me.TypeIdComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TypeIdComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.TypeIdComboBox.FormattingEnabled = True
		Me.TypeIdComboBox.Location = New System.Drawing.Point(168, 36)
		Me.TypeIdComboBox.Name = "TypeIdComboBox"
		Me.TypeIdComboBox.Size = New System.Drawing.Size(155, 21)
		Me.TypeIdComboBox.TabIndex = 1
		'
		'TypeIdLabel
		'
		Me.TypeIdLabel.AutoSize = True
		Me.TypeIdLabel.Location = New System.Drawing.Point(9, 39)
		Me.TypeIdLabel.Name = "TypeIdLabel"
		Me.TypeIdLabel.Size = New System.Drawing.Size(40, 13)
		Me.TypeIdLabel.TabIndex = 1
		Me.TypeIdLabel.Text = "TypeId"
		'
		'FamilyComboBox
		'
		Me.FamilyComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.FamilyComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.FamilyComboBox.FormattingEnabled = True
		Me.FamilyComboBox.Location = New System.Drawing.Point(168, 9)
		Me.FamilyComboBox.Name = "FamilyComboBox"
		Me.FamilyComboBox.Size = New System.Drawing.Size(155, 21)
		Me.FamilyComboBox.TabIndex = 0
		'
		'FamilyLabel
		'
		Me.FamilyLabel.AutoSize = True
		Me.FamilyLabel.Location = New System.Drawing.Point(9, 12)
		Me.FamilyLabel.Name = "FamilyLabel"
		Me.FamilyLabel.Size = New System.Drawing.Size(36, 13)
		Me.FamilyLabel.TabIndex = 0
		Me.FamilyLabel.Text = "Family"
		'
		'ErrorProvider
		'
		Me.ErrorProvider.ContainerControl = Me
		'
		'EQFittingBaseUserControl
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.MainPanel)
		Me.Name = "EQFittingBaseUserControl"
		Me.Size = New System.Drawing.Size(408, 95)
		Me.MainPanel.ResumeLayout(False)
		Me.MainPanel.PerformLayout()
		CType(Me.PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Protected Friend WithEvents MainPanel As System.Windows.Forms.Panel
	Protected Friend WithEvents ElevationTextBox As System.Windows.Forms.TextBox
	Protected Friend WithEvents ElevationLabel As System.Windows.Forms.Label
	Protected Friend WithEvents TypeIdComboBox As System.Windows.Forms.ComboBox
	Protected Friend WithEvents TypeIdLabel As System.Windows.Forms.Label
	Protected Friend WithEvents FamilyComboBox As System.Windows.Forms.ComboBox
	Protected Friend WithEvents FamilyLabel As System.Windows.Forms.Label
	Protected Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
	Protected Friend WithEvents ElevationmmLabel As System.Windows.Forms.Label
	Protected Friend WithEvents PictureBox As System.Windows.Forms.PictureBox
End Class
