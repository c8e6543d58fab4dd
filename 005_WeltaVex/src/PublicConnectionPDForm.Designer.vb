<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PublicConnectionPDForm
    Inherits WeltaVex.PCEPPDForm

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
        Me.PressureTextBox = New System.Windows.Forms.TextBox
        Me.PressureLabel = New System.Windows.Forms.Label
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OKBtn
        '
        Me.OKBtn.Location = New System.Drawing.Point(160, 125)
        '
        'CancelBtn
        '
        Me.CancelBtn.Location = New System.Drawing.Point(241, 125)
        Me.CancelBtn.Text = "Mégsem"
        '
        'PressureTextBox
        '
        Me.PressureTextBox.Location = New System.Drawing.Point(84, 93)
        Me.PressureTextBox.Name = "PressureTextBox"
        Me.PressureTextBox.Size = New System.Drawing.Size(214, 20)
        Me.PressureTextBox.TabIndex = 19
        '
        'PressureLabel
        '
        Me.PressureLabel.AutoSize = True
        Me.PressureLabel.Location = New System.Drawing.Point(3, 96)
        Me.PressureLabel.Name = "PressureLabel"
        Me.PressureLabel.Size = New System.Drawing.Size(48, 13)
        Me.PressureLabel.TabIndex = 20
        Me.PressureLabel.Text = "Pressure"
        '
        'PublicConnectionPDForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(328, 160)
        Me.Controls.Add(Me.PressureTextBox)
        Me.Controls.Add(Me.PressureLabel)
        Me.Name = "PublicConnectionPDForm"
        Me.Text = "PublicConnectionPDForm"
        Me.Controls.SetChildIndex(Me.OKBtn, 0)
        Me.Controls.SetChildIndex(Me.CancelBtn, 0)
        Me.Controls.SetChildIndex(Me.PressureLabel, 0)
        Me.Controls.SetChildIndex(Me.PressureTextBox, 0)
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PressureTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PressureLabel As System.Windows.Forms.Label

End Class
