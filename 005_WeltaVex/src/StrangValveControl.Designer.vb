<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StrangValveControl
    Inherits WeltaVex.EQFittingBaseUserControl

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
        Me.SystemComboBox = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MainPanel.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.SystemComboBox)
        Me.MainPanel.Controls.Add(Me.Label1)
        Me.MainPanel.Size = New System.Drawing.Size(408, 176)
        Me.MainPanel.Controls.SetChildIndex(Me.ElevationmmLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.ElevationLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.ElevationTextBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.Label1, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.SystemComboBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.FamilyLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.FamilyComboBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.TypeIdLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.TypeIdComboBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.PictureBox, 0)
        '
        'ElevationTextBox
        '
        Me.ElevationTextBox.Location = New System.Drawing.Point(168, 91)
        Me.ElevationTextBox.TabIndex = 3
        '
        'ElevationLabel
        '
        Me.ElevationLabel.Location = New System.Drawing.Point(9, 94)
        '
        'FamilyLabel
        '
        Me.FamilyLabel.Size = New System.Drawing.Size(70, 13)
        Me.FamilyLabel.Text = "Manufacturer"
        '
        'ElevationmmLabel
        '
        Me.ElevationmmLabel.Location = New System.Drawing.Point(294, 93)
        '
        'SystemComboBox
        '
        Me.SystemComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SystemComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SystemComboBox.Items.AddRange(New Object() {"-"})
        Me.SystemComboBox.Location = New System.Drawing.Point(168, 64)
        Me.SystemComboBox.Name = "SystemComboBox"
        Me.SystemComboBox.Size = New System.Drawing.Size(155, 21)
        Me.SystemComboBox.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 67)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 1002
        Me.Label1.Text = "System"
        '
        'StrangValveControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Name = "StrangValveControl"
        Me.Size = New System.Drawing.Size(408, 179)
        Me.MainPanel.ResumeLayout(False)
        Me.MainPanel.PerformLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SystemComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
