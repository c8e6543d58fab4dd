<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EquipmentConnUserControl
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
        Me.ConnectedCheckBox = New System.Windows.Forms.CheckBox()
        Me.KindLabel = New System.Windows.Forms.Label()
        Me.FamilyLabel = New System.Windows.Forms.Label()
        Me.TypeIdLabel = New System.Windows.Forms.Label()
        Me.DirectionLabel = New System.Windows.Forms.Label()
        Me.KindComboBox = New System.Windows.Forms.ComboBox()
        Me.FamilyComboBox = New System.Windows.Forms.ComboBox()
        Me.TypeIdComboBox = New System.Windows.Forms.ComboBox()
        Me.DirectionComboBox = New System.Windows.Forms.ComboBox()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ConnectedCheckBox
        '
        Me.ConnectedCheckBox.AutoSize = True
        Me.ConnectedCheckBox.Location = New System.Drawing.Point(3, 3)
        Me.ConnectedCheckBox.Name = "ConnectedCheckBox"
        Me.ConnectedCheckBox.Size = New System.Drawing.Size(83, 17)
        Me.ConnectedCheckBox.TabIndex = 0
        Me.ConnectedCheckBox.Text = ". connected"
        Me.ConnectedCheckBox.UseVisualStyleBackColor = True
        '
        'KindLabel
        '
        Me.KindLabel.AutoSize = True
        Me.KindLabel.Location = New System.Drawing.Point(14, 29)
        Me.KindLabel.Name = "KindLabel"
        Me.KindLabel.Size = New System.Drawing.Size(28, 13)
        Me.KindLabel.TabIndex = 5
        Me.KindLabel.Text = "Kind"
        '
        'FamilyLabel
        '
        Me.FamilyLabel.AutoSize = True
        Me.FamilyLabel.Location = New System.Drawing.Point(195, 29)
        Me.FamilyLabel.Name = "FamilyLabel"
        Me.FamilyLabel.Size = New System.Drawing.Size(36, 13)
        Me.FamilyLabel.TabIndex = 6
        Me.FamilyLabel.Text = "Family"
        '
        'TypeIdLabel
        '
        Me.TypeIdLabel.AutoSize = True
        Me.TypeIdLabel.Location = New System.Drawing.Point(14, 56)
        Me.TypeIdLabel.Name = "TypeIdLabel"
        Me.TypeIdLabel.Size = New System.Drawing.Size(40, 13)
        Me.TypeIdLabel.TabIndex = 7
        Me.TypeIdLabel.Text = "TypeId"
        '
        'DirectionLabel
        '
        Me.DirectionLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DirectionLabel.AutoSize = True
        Me.DirectionLabel.Location = New System.Drawing.Point(269, 56)
        Me.DirectionLabel.Name = "DirectionLabel"
        Me.DirectionLabel.Size = New System.Drawing.Size(49, 13)
        Me.DirectionLabel.TabIndex = 8
        Me.DirectionLabel.Text = "Direction"
        '
        'KindComboBox
        '
        Me.KindComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.KindComboBox.FormattingEnabled = True
        Me.KindComboBox.Location = New System.Drawing.Point(70, 26)
        Me.KindComboBox.Name = "KindComboBox"
        Me.KindComboBox.Size = New System.Drawing.Size(119, 21)
        Me.KindComboBox.TabIndex = 1
        '
        'FamilyComboBox
        '
        Me.FamilyComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FamilyComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FamilyComboBox.FormattingEnabled = True
        Me.FamilyComboBox.Location = New System.Drawing.Point(240, 26)
        Me.FamilyComboBox.Name = "FamilyComboBox"
        Me.FamilyComboBox.Size = New System.Drawing.Size(147, 21)
        Me.FamilyComboBox.TabIndex = 2
        '
        'TypeIdComboBox
        '
        Me.TypeIdComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TypeIdComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TypeIdComboBox.FormattingEnabled = True
        Me.TypeIdComboBox.Location = New System.Drawing.Point(70, 53)
        Me.TypeIdComboBox.Name = "TypeIdComboBox"
        Me.TypeIdComboBox.Size = New System.Drawing.Size(193, 21)
        Me.TypeIdComboBox.TabIndex = 3
        '
        'DirectionComboBox
        '
        Me.DirectionComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DirectionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DirectionComboBox.FormattingEnabled = True
        Me.DirectionComboBox.Location = New System.Drawing.Point(324, 53)
        Me.DirectionComboBox.Name = "DirectionComboBox"
        Me.DirectionComboBox.Size = New System.Drawing.Size(63, 21)
        Me.DirectionComboBox.TabIndex = 4
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'EquipmentConnUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DirectionComboBox)
        Me.Controls.Add(Me.TypeIdComboBox)
        Me.Controls.Add(Me.FamilyComboBox)
        Me.Controls.Add(Me.KindComboBox)
        Me.Controls.Add(Me.DirectionLabel)
        Me.Controls.Add(Me.TypeIdLabel)
        Me.Controls.Add(Me.FamilyLabel)
        Me.Controls.Add(Me.KindLabel)
        Me.Controls.Add(Me.ConnectedCheckBox)
        Me.Name = "EquipmentConnUserControl"
        Me.Size = New System.Drawing.Size(406, 84)
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ConnectedCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents KindLabel As System.Windows.Forms.Label
    Friend WithEvents FamilyLabel As System.Windows.Forms.Label
    Friend WithEvents TypeIdLabel As System.Windows.Forms.Label
    Friend WithEvents DirectionLabel As System.Windows.Forms.Label
    Friend WithEvents KindComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FamilyComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TypeIdComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DirectionComboBox As System.Windows.Forms.ComboBox

    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
End Class
