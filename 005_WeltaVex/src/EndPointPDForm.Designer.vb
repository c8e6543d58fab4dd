<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EndPointPDForm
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
        Me.EquivalenceTextBox = New System.Windows.Forms.TextBox()
        Me.EquivalenceLabel = New System.Windows.Forms.Label()
        Me.EquivalenceWLabel = New System.Windows.Forms.Label()
        Me.EquivalenceWTextbox = New System.Windows.Forms.TextBox()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OKBtn
        '
        Me.OKBtn.Location = New System.Drawing.Point(160, 160)
        '
        'CancelBtn
        '
        Me.CancelBtn.Location = New System.Drawing.Point(241, 160)
        Me.CancelBtn.Text = "Mégsem"
        '
        'SystemComboBox
        '
        Me.SystemComboBox.Sorted = True
        '
        'EquivalenceTextBox
        '
        Me.EquivalenceTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EquivalenceTextBox.Location = New System.Drawing.Point(145, 93)
        Me.EquivalenceTextBox.Name = "EquivalenceTextBox"
        Me.EquivalenceTextBox.Size = New System.Drawing.Size(153, 20)
        Me.EquivalenceTextBox.TabIndex = 17
        '
        'EquivalenceLabel
        '
        Me.EquivalenceLabel.AutoSize = True
        Me.EquivalenceLabel.Location = New System.Drawing.Point(3, 96)
        Me.EquivalenceLabel.Name = "EquivalenceLabel"
        Me.EquivalenceLabel.Size = New System.Drawing.Size(96, 13)
        Me.EquivalenceLabel.TabIndex = 18
        Me.EquivalenceLabel.Text = "Stuck equivalence"
        '
        'EquivalenceWLabel
        '
        Me.EquivalenceWLabel.AutoSize = True
        Me.EquivalenceWLabel.Location = New System.Drawing.Point(4, 123)
        Me.EquivalenceWLabel.Name = "EquivalenceWLabel"
        Me.EquivalenceWLabel.Size = New System.Drawing.Size(97, 13)
        Me.EquivalenceWLabel.TabIndex = 100
        Me.EquivalenceWLabel.Text = "Water equivalance"
        '
        'EquivalenceWTextbox
        '
        Me.EquivalenceWTextbox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EquivalenceWTextbox.Location = New System.Drawing.Point(145, 120)
        Me.EquivalenceWTextbox.Name = "EquivalenceWTextbox"
        Me.EquivalenceWTextbox.Size = New System.Drawing.Size(153, 20)
        Me.EquivalenceWTextbox.TabIndex = 18
        '
        'EndPointPDForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(328, 195)
        Me.Controls.Add(Me.EquivalenceWTextbox)
        Me.Controls.Add(Me.EquivalenceWLabel)
        Me.Controls.Add(Me.EquivalenceTextBox)
        Me.Controls.Add(Me.EquivalenceLabel)
        Me.Name = "EndPointPDForm"
        Me.Text = "EndPointPDForm"
        Me.Controls.SetChildIndex(Me.SystemComboBox, 0)
        Me.Controls.SetChildIndex(Me.OKBtn, 0)
        Me.Controls.SetChildIndex(Me.CancelBtn, 0)
        Me.Controls.SetChildIndex(Me.EquivalenceLabel, 0)
        Me.Controls.SetChildIndex(Me.EquivalenceTextBox, 0)
        Me.Controls.SetChildIndex(Me.EquivalenceWLabel, 0)
        Me.Controls.SetChildIndex(Me.EquivalenceWTextbox, 0)
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents EquivalenceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EquivalenceLabel As System.Windows.Forms.Label
    Friend WithEvents EquivalenceWLabel As System.Windows.Forms.Label
    Friend WithEvents EquivalenceWTextbox As System.Windows.Forms.TextBox
End Class
