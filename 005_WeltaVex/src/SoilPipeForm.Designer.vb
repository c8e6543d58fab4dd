<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SoilPipeForm
    Inherits WeltaVex.PipeForm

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
        Me.GradientTextBox = New System.Windows.Forms.TextBox()
        Me.GradientLabel = New System.Windows.Forms.Label()
        Me.GradientDimensionLabel = New System.Windows.Forms.Label()
        Me.Label_FixHold = New System.Windows.Forms.Label()
        Me.ComboBox_FixHold = New System.Windows.Forms.ComboBox()
        Me.MainPanel.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.ComboBox_FixHold)
        Me.MainPanel.Controls.Add(Me.Label_FixHold)
        Me.MainPanel.Controls.Add(Me.GradientDimensionLabel)
        Me.MainPanel.Controls.Add(Me.GradientTextBox)
        Me.MainPanel.Controls.Add(Me.GradientLabel)
        Me.MainPanel.Size = New System.Drawing.Size(443, 268)
        Me.MainPanel.Controls.SetChildIndex(Me.SystemComboBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.DualDrawingGroupBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.OKBtn, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.CancelBtn, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.GradientLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.GradientTextBox, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.GradientDimensionLabel, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.Label_FixHold, 0)
        Me.MainPanel.Controls.SetChildIndex(Me.ComboBox_FixHold, 0)
        '
        'CancelBtn
        '
        Me.CancelBtn.Location = New System.Drawing.Point(358, 242)
        Me.CancelBtn.TabIndex = 9
        Me.CancelBtn.Text = "Mégsem"
        '
        'OKBtn
        '
        Me.OKBtn.Location = New System.Drawing.Point(277, 242)
        Me.OKBtn.TabIndex = 8
        '
        'DualDrawingGroupBox
        '
        Me.DualDrawingGroupBox.Location = New System.Drawing.Point(13, 224)
        Me.DualDrawingGroupBox.Size = New System.Drawing.Size(422, 77)
        Me.DualDrawingGroupBox.Visible = False
        '
        'GradientTextBox
        '
        Me.GradientTextBox.Location = New System.Drawing.Point(118, 198)
        Me.GradientTextBox.Name = "GradientTextBox"
        Me.GradientTextBox.Size = New System.Drawing.Size(67, 20)
        Me.GradientTextBox.TabIndex = 7
        '
        'GradientLabel
        '
        Me.GradientLabel.AutoSize = True
        Me.GradientLabel.Location = New System.Drawing.Point(9, 201)
        Me.GradientLabel.Name = "GradientLabel"
        Me.GradientLabel.Size = New System.Drawing.Size(47, 13)
        Me.GradientLabel.TabIndex = 26
        Me.GradientLabel.Text = "Gradient"
        '
        'GradientDimensionLabel
        '
        Me.GradientDimensionLabel.AutoSize = True
        Me.GradientDimensionLabel.Location = New System.Drawing.Point(188, 201)
        Me.GradientDimensionLabel.Name = "GradientDimensionLabel"
        Me.GradientDimensionLabel.Size = New System.Drawing.Size(24, 13)
        Me.GradientDimensionLabel.TabIndex = 27
        Me.GradientDimensionLabel.Text = "°/°°"
        '
        'Label_FixHold
        '
        Me.Label_FixHold.AutoSize = True
        Me.Label_FixHold.Location = New System.Drawing.Point(9, 174)
        Me.Label_FixHold.Name = "Label_FixHold"
        Me.Label_FixHold.Size = New System.Drawing.Size(42, 13)
        Me.Label_FixHold.TabIndex = 28
        Me.Label_FixHold.Text = "FixHold"
        '
        'ComboBox_FixHold
        '
        Me.ComboBox_FixHold.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_FixHold.FormattingEnabled = True
        Me.ComboBox_FixHold.Location = New System.Drawing.Point(118, 171)
        Me.ComboBox_FixHold.Name = "ComboBox_FixHold"
        Me.ComboBox_FixHold.Size = New System.Drawing.Size(317, 21)
        Me.ComboBox_FixHold.TabIndex = 29
        '
        'SoilPipeForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(446, 273)
        Me.Name = "SoilPipeForm"
        Me.Text = "SoilPipeForm"
        Me.MainPanel.ResumeLayout(False)
        Me.MainPanel.PerformLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GradientTextBox As System.Windows.Forms.TextBox
    Friend WithEvents GradientLabel As System.Windows.Forms.Label
    Friend WithEvents GradientDimensionLabel As System.Windows.Forms.Label
    Friend WithEvents ComboBox_FixHold As System.Windows.Forms.ComboBox
    Friend WithEvents Label_FixHold As System.Windows.Forms.Label
End Class
