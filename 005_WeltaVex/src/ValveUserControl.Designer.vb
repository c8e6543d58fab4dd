<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ValveUserControl
    Inherits WeltaVex.FittingUserControl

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
        Me.PressureTextBox = New System.Windows.Forms.TextBox()
        Me.PressureLabel = New System.Windows.Forms.Label()
        Me.MainPanel.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.PressureLabel)
        Me.MainPanel.Controls.Add(Me.PressureTextBox)
        Me.MainPanel.Size = New System.Drawing.Size(408, 198)
        Me.MainPanel.Controls.SetChildIndex(Me.PressureTextBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.ElevationmmLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.ElevationLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.SystemComboBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.FamilyComboBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.TypeIdComboBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.ElevationTextBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.PressureLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.SystemLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.FamilyLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.TypeIdLabel, 0)
        '
        'ElevationTextBox
        '
        Me.ElevationTextBox.Location = New System.Drawing.Point(168, 117)
        '
        'ElevationLabel
        '
        Me.ElevationLabel.Location = New System.Drawing.Point(9, 120)
        '
        'ElevationmmLabel
        '
        Me.ElevationmmLabel.Location = New System.Drawing.Point(288, 120)
        '
        'PressureTextBox
        '
        Me.PressureTextBox.Location = New System.Drawing.Point(168, 90)
        Me.PressureTextBox.Name = "PressureTextBox"
        Me.PressureTextBox.Size = New System.Drawing.Size(114, 20)
        Me.PressureTextBox.TabIndex = 3
        '
        'PressureLabel
        '
        Me.PressureLabel.AutoSize = True
        Me.PressureLabel.Location = New System.Drawing.Point(9, 93)
        Me.PressureLabel.Name = "PressureLabel"
        Me.PressureLabel.Size = New System.Drawing.Size(48, 13)
        Me.PressureLabel.TabIndex = 14
        Me.PressureLabel.Text = "Pressure"
        '
        'ValveUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "ValveUserControl"
        Me.Size = New System.Drawing.Size(408, 198)
        Me.MainPanel.ResumeLayout(False)
        Me.MainPanel.PerformLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PressureTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PressureLabel As System.Windows.Forms.Label

End Class
