<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FittingUserControl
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
        Me.SystemLabel = New System.Windows.Forms.Label()
        Me.MainPanel.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.SystemComboBox)
        Me.MainPanel.Controls.Add(Me.SystemLabel)
        Me.MainPanel.Size = New System.Drawing.Size(408, 120)
        '
        'SystemComboBox
        '
        Me.SystemComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SystemComboBox.FormattingEnabled = True
        Me.SystemComboBox.Location = New System.Drawing.Point(168, 63)
        Me.SystemComboBox.Name = "SystemComboBox"
        Me.SystemComboBox.Size = New System.Drawing.Size(155, 21)
        Me.SystemComboBox.TabIndex = 2
        '
        'SystemLabel
        '
        Me.SystemLabel.AutoSize = True
        Me.SystemLabel.Location = New System.Drawing.Point(9, 66)
        Me.SystemLabel.Name = "SystemLabel"
        Me.SystemLabel.Size = New System.Drawing.Size(41, 13)
        Me.SystemLabel.TabIndex = 2
        Me.SystemLabel.Text = "System"
        '
        'ElevationTextBox
        '
        Me.ElevationTextBox.Location = New System.Drawing.Point(168, 90)
        '
        'ElevationLabel
        '
        Me.ElevationLabel.Location = New System.Drawing.Point(9, 93)
        '
        'ElevationmmLabel
        '
        Me.ElevationmmLabel.Location = New System.Drawing.Point(288, 93)
        '
        'FittingUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "FittingUserControl"
        Me.Size = New System.Drawing.Size(408, 120)
        Me.MainPanel.ResumeLayout(False)
        Me.MainPanel.PerformLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Protected Friend WithEvents SystemComboBox As System.Windows.Forms.ComboBox
    Protected Friend WithEvents SystemLabel As System.Windows.Forms.Label
End Class
