<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RadiatorValveForm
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
		Me.ManufacturerComboBox = New System.Windows.Forms.ComboBox()
		Me.ManufacturerLabel = New System.Windows.Forms.Label()
		Me.GroupComboBox = New System.Windows.Forms.ComboBox()
		Me.GroupLabel = New System.Windows.Forms.Label()
		Me.TypeIdComboBox = New System.Windows.Forms.ComboBox()
		Me.NameLabel = New System.Windows.Forms.Label()
		Me.CancelBtn = New System.Windows.Forms.Button()
		Me.OKBtn = New System.Windows.Forms.Button()
		Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
		CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'ManufacturerComboBox
		'
		Me.ManufacturerComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ManufacturerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ManufacturerComboBox.FormattingEnabled = True
		Me.ManufacturerComboBox.Location = New System.Drawing.Point(95, 12)
		Me.ManufacturerComboBox.Name = "ManufacturerComboBox"
		Me.ManufacturerComboBox.Size = New System.Drawing.Size(306, 21)
		Me.ManufacturerComboBox.TabIndex = 2
		'
		'ManufacturerLabel
		'
		Me.ManufacturerLabel.AutoSize = True
		Me.ManufacturerLabel.Location = New System.Drawing.Point(14, 15)
		Me.ManufacturerLabel.Name = "ManufacturerLabel"
		Me.ManufacturerLabel.Size = New System.Drawing.Size(70, 13)
		Me.ManufacturerLabel.TabIndex = 1
		Me.ManufacturerLabel.Text = "Manufacturer"
		'
		'GroupComboBox
		'
		Me.GroupComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.GroupComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.GroupComboBox.FormattingEnabled = True
		Me.GroupComboBox.Location = New System.Drawing.Point(95, 39)
		Me.GroupComboBox.Name = "GroupComboBox"
		Me.GroupComboBox.Size = New System.Drawing.Size(306, 21)
		Me.GroupComboBox.TabIndex = 4
		'
		'GroupLabel
		'
		Me.GroupLabel.AutoSize = True
		Me.GroupLabel.Location = New System.Drawing.Point(14, 42)
		Me.GroupLabel.Name = "GroupLabel"
		Me.GroupLabel.Size = New System.Drawing.Size(36, 13)
		Me.GroupLabel.TabIndex = 3
		Me.GroupLabel.Text = "Group"
		'
		'TypeIdComboBox
		'
		Me.TypeIdComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TypeIdComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.TypeIdComboBox.FormattingEnabled = True
		Me.TypeIdComboBox.Location = New System.Drawing.Point(95, 66)
		Me.TypeIdComboBox.Name = "TypeIdComboBox"
		Me.TypeIdComboBox.Size = New System.Drawing.Size(306, 21)
		Me.TypeIdComboBox.TabIndex = 6
		'
		'NameLabel
		'
		Me.NameLabel.AutoSize = True
		Me.NameLabel.Location = New System.Drawing.Point(14, 69)
		Me.NameLabel.Name = "NameLabel"
		Me.NameLabel.Size = New System.Drawing.Size(35, 13)
		Me.NameLabel.TabIndex = 5
		Me.NameLabel.Text = "Name"
		'
		'CancelBtn
		'
		Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.CancelBtn.Location = New System.Drawing.Point(349, 106)
		Me.CancelBtn.Name = "CancelBtn"
		Me.CancelBtn.Size = New System.Drawing.Size(75, 23)
		Me.CancelBtn.TabIndex = 102
		Me.CancelBtn.Text = "Cancel"
		Me.CancelBtn.UseVisualStyleBackColor = True
		'
		'OKBtn
		'
		Me.OKBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.OKBtn.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.OKBtn.Location = New System.Drawing.Point(268, 106)
		Me.OKBtn.Name = "OKBtn"
		Me.OKBtn.Size = New System.Drawing.Size(75, 23)
		Me.OKBtn.TabIndex = 101
		Me.OKBtn.Text = "OK"
		Me.OKBtn.UseVisualStyleBackColor = True
		'
		'ErrorProvider
		'
		Me.ErrorProvider.ContainerControl = Me
		'
		'RadiatorValveForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(436, 141)
		Me.Controls.Add(Me.CancelBtn)
		Me.Controls.Add(Me.OKBtn)
		Me.Controls.Add(Me.TypeIdComboBox)
		Me.Controls.Add(Me.NameLabel)
		Me.Controls.Add(Me.GroupComboBox)
		Me.Controls.Add(Me.GroupLabel)
		Me.Controls.Add(Me.ManufacturerComboBox)
		Me.Controls.Add(Me.ManufacturerLabel)
		Me.Name = "RadiatorValveForm"
		Me.ShowIcon = False
		Me.Text = "RadiatorValveForm"
		CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Protected Friend WithEvents ManufacturerComboBox As System.Windows.Forms.ComboBox
	Protected Friend WithEvents ManufacturerLabel As System.Windows.Forms.Label
	Protected Friend WithEvents GroupComboBox As System.Windows.Forms.ComboBox
	Protected Friend WithEvents GroupLabel As System.Windows.Forms.Label
	Protected Friend WithEvents TypeIdComboBox As System.Windows.Forms.ComboBox
	Protected Friend WithEvents NameLabel As System.Windows.Forms.Label
	Protected Friend WithEvents CancelBtn As System.Windows.Forms.Button
	Protected Friend WithEvents OKBtn As System.Windows.Forms.Button
	Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
End Class
