<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class RoofDrainPCUserControl
    Inherits WeltaVex.EQFittingBaseUserControl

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
        Me.Family0ComboBox = New System.Windows.Forms.ComboBox()
        Me.Family0Label = New System.Windows.Forms.Label()
        Me.Family1ComboBox = New System.Windows.Forms.ComboBox()
        Me.Family1Label = New System.Windows.Forms.Label()
        Me.HeightmmLabel = New System.Windows.Forms.Label()
        Me.HeightTextBox = New System.Windows.Forms.TextBox()
        Me.HeightLabel = New System.Windows.Forms.Label()
        Me.Diameter0ComboBox = New System.Windows.Forms.ComboBox()
        Me.Diameter0Label = New System.Windows.Forms.Label()
        Me.Diameter1ComboBox = New System.Windows.Forms.ComboBox()
        Me.Dialmeter1Label = New System.Windows.Forms.Label()
        Me.NameLabel = New System.Windows.Forms.Label()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.MainPanel.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.NameTextBox)
        Me.MainPanel.Controls.Add(Me.NameLabel)
        Me.MainPanel.Controls.Add(Me.Diameter1ComboBox)
        Me.MainPanel.Controls.Add(Me.Dialmeter1Label)
        Me.MainPanel.Controls.Add(Me.Diameter0ComboBox)
        Me.MainPanel.Controls.Add(Me.Diameter0Label)
        Me.MainPanel.Controls.Add(Me.HeightmmLabel)
        Me.MainPanel.Controls.Add(Me.HeightTextBox)
        Me.MainPanel.Controls.Add(Me.HeightLabel)
        Me.MainPanel.Controls.Add(Me.Family1ComboBox)
        Me.MainPanel.Controls.Add(Me.Family1Label)
        Me.MainPanel.Controls.Add(Me.Family0ComboBox)
        Me.MainPanel.Controls.Add(Me.Family0Label)
        Me.MainPanel.Size = New System.Drawing.Size(408, 324)
        Me.MainPanel.Controls.SetChildIndex(Me.PictureBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.FamilyLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.FamilyComboBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.ElevationmmLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.ElevationLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.ElevationTextBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.TypeIdLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.TypeIdComboBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.Family0Label, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.Family0ComboBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.Family1Label, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.Family1ComboBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.HeightLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.HeightTextBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.HeightmmLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.Diameter0Label, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.Diameter0ComboBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.Dialmeter1Label, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.Diameter1ComboBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.NameLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.NameTextBox, 0)
        '
        'ElevationTextBox
        '
        Me.ElevationTextBox.Location = New System.Drawing.Point(168, 224)
        '
        'ElevationLabel
        '
        Me.ElevationLabel.Location = New System.Drawing.Point(9, 227)
        '
        'ElevationmmLabel
        '
        Me.ElevationmmLabel.Location = New System.Drawing.Point(294, 226)
        '
        'Family0ComboBox
        '
        Me.Family0ComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Family0ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Family0ComboBox.FormattingEnabled = True
        Me.Family0ComboBox.Location = New System.Drawing.Point(168, 90)
        Me.Family0ComboBox.Name = "Family0ComboBox"
        Me.Family0ComboBox.Size = New System.Drawing.Size(215, 21)
        Me.Family0ComboBox.TabIndex = 2
        '
        'Family0Label
        '
        Me.Family0Label.AutoSize = True
        Me.Family0Label.Location = New System.Drawing.Point(9, 93)
        Me.Family0Label.Name = "Family0Label"
        Me.Family0Label.Size = New System.Drawing.Size(123, 13)
        Me.Family0Label.TabIndex = 1000
        Me.Family0Label.Text = "Family of first connection"
        '
        'Family1ComboBox
        '
        Me.Family1ComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Family1ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Family1ComboBox.FormattingEnabled = True
        Me.Family1ComboBox.Location = New System.Drawing.Point(168, 144)
        Me.Family1ComboBox.Name = "Family1ComboBox"
        Me.Family1ComboBox.Size = New System.Drawing.Size(215, 21)
        Me.Family1ComboBox.TabIndex = 4
        '
        'Family1Label
        '
        Me.Family1Label.AutoSize = True
        Me.Family1Label.Location = New System.Drawing.Point(9, 147)
        Me.Family1Label.Name = "Family1Label"
        Me.Family1Label.Size = New System.Drawing.Size(142, 13)
        Me.Family1Label.TabIndex = 1002
        Me.Family1Label.Text = "Family of second connection"
        '
        'HeightmmLabel
        '
        Me.HeightmmLabel.AutoSize = True
        Me.HeightmmLabel.Location = New System.Drawing.Point(294, 200)
        Me.HeightmmLabel.Name = "HeightmmLabel"
        Me.HeightmmLabel.Size = New System.Drawing.Size(23, 13)
        Me.HeightmmLabel.TabIndex = 1006
        Me.HeightmmLabel.Text = "mm"
        '
        'HeightTextBox
        '
        Me.HeightTextBox.Location = New System.Drawing.Point(168, 198)
        Me.HeightTextBox.Name = "HeightTextBox"
        Me.HeightTextBox.Size = New System.Drawing.Size(114, 20)
        Me.HeightTextBox.TabIndex = 6
        '
        'HeightLabel
        '
        Me.HeightLabel.AutoSize = True
        Me.HeightLabel.Location = New System.Drawing.Point(9, 201)
        Me.HeightLabel.Name = "HeightLabel"
        Me.HeightLabel.Size = New System.Drawing.Size(38, 13)
        Me.HeightLabel.TabIndex = 1004
        Me.HeightLabel.Text = "Height"
        '
        'Diameter0ComboBox
        '
        Me.Diameter0ComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Diameter0ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Diameter0ComboBox.FormattingEnabled = True
        Me.Diameter0ComboBox.Location = New System.Drawing.Point(168, 117)
        Me.Diameter0ComboBox.Name = "Diameter0ComboBox"
        Me.Diameter0ComboBox.Size = New System.Drawing.Size(215, 21)
        Me.Diameter0ComboBox.TabIndex = 3
        '
        'Diameter0Label
        '
        Me.Diameter0Label.AutoSize = True
        Me.Diameter0Label.Location = New System.Drawing.Point(9, 120)
        Me.Diameter0Label.Name = "Diameter0Label"
        Me.Diameter0Label.Size = New System.Drawing.Size(136, 13)
        Me.Diameter0Label.TabIndex = 1008
        Me.Diameter0Label.Text = "Diameter of first connection"
        '
        'Diameter1ComboBox
        '
        Me.Diameter1ComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Diameter1ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Diameter1ComboBox.FormattingEnabled = True
        Me.Diameter1ComboBox.Location = New System.Drawing.Point(168, 171)
        Me.Diameter1ComboBox.Name = "Diameter1ComboBox"
        Me.Diameter1ComboBox.Size = New System.Drawing.Size(215, 21)
        Me.Diameter1ComboBox.TabIndex = 5
        '
        'Dialmeter1Label
        '
        Me.Dialmeter1Label.AutoSize = True
        Me.Dialmeter1Label.Location = New System.Drawing.Point(9, 174)
        Me.Dialmeter1Label.Name = "Dialmeter1Label"
        Me.Dialmeter1Label.Size = New System.Drawing.Size(155, 13)
        Me.Dialmeter1Label.TabIndex = 1010
        Me.Dialmeter1Label.Text = "Diameter of second connection"
        '
        'NameLabel
        '
        Me.NameLabel.AutoSize = True
        Me.NameLabel.Location = New System.Drawing.Point(9, 67)
        Me.NameLabel.Name = "NameLabel"
        Me.NameLabel.Size = New System.Drawing.Size(35, 13)
        Me.NameLabel.TabIndex = 1011
        Me.NameLabel.Text = "Name"
        '
        'NameTextBox
        '
        Me.NameTextBox.Location = New System.Drawing.Point(168, 64)
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(155, 20)
        Me.NameTextBox.TabIndex = 1012
        '
        'RoofDrainPCUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "RoofDrainPCUserControl"
        Me.Size = New System.Drawing.Size(408, 324)
        Me.MainPanel.ResumeLayout(False)
        Me.MainPanel.PerformLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Protected Friend WithEvents Family1ComboBox As System.Windows.Forms.ComboBox
    Protected Friend WithEvents Family1Label As System.Windows.Forms.Label
    Protected Friend WithEvents Family0ComboBox As System.Windows.Forms.ComboBox
    Protected Friend WithEvents Family0Label As System.Windows.Forms.Label
    Protected Friend WithEvents HeightmmLabel As System.Windows.Forms.Label
    Protected Friend WithEvents HeightTextBox As System.Windows.Forms.TextBox
    Protected Friend WithEvents HeightLabel As System.Windows.Forms.Label
    Protected Friend WithEvents Diameter1ComboBox As System.Windows.Forms.ComboBox
    Protected Friend WithEvents Dialmeter1Label As System.Windows.Forms.Label
    Protected Friend WithEvents Diameter0ComboBox As System.Windows.Forms.ComboBox
    Protected Friend WithEvents Diameter0Label As System.Windows.Forms.Label
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NameLabel As System.Windows.Forms.Label
End Class
