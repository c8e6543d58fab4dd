<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ListOfResourcesDialog
    Inherits System.Windows.Forms.Form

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
        Me.PipeGroupBox = New System.Windows.Forms.GroupBox()
        Me.CoilRadioButton = New System.Windows.Forms.RadioButton()
        Me.PieceRadioButton = New System.Windows.Forms.RadioButton()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.PipeGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'PipeGroupBox
        '
        Me.PipeGroupBox.Controls.Add(Me.PieceRadioButton)
        Me.PipeGroupBox.Controls.Add(Me.CoilRadioButton)
        Me.PipeGroupBox.Location = New System.Drawing.Point(12, 12)
        Me.PipeGroupBox.Name = "PipeGroupBox"
        Me.PipeGroupBox.Size = New System.Drawing.Size(293, 70)
        Me.PipeGroupBox.TabIndex = 0
        Me.PipeGroupBox.TabStop = False
        Me.PipeGroupBox.Text = "Pipes"
        '
        'CoilRadioButton
        '
        Me.CoilRadioButton.AutoSize = True
        Me.CoilRadioButton.Checked = True
        Me.CoilRadioButton.Location = New System.Drawing.Point(15, 20)
        Me.CoilRadioButton.Name = "CoilRadioButton"
        Me.CoilRadioButton.TabIndex = 0
        Me.CoilRadioButton.TabStop = True
        Me.CoilRadioButton.Text = "In coils"
        Me.CoilRadioButton.UseVisualStyleBackColor = True
        '
        'PieceRadioButton
        '
        Me.PieceRadioButton.AutoSize = True
        Me.PieceRadioButton.Location = New System.Drawing.Point(15, 43)
        Me.PieceRadioButton.Name = "PieceRadioButton"
        Me.PieceRadioButton.TabIndex = 1
        Me.PieceRadioButton.Text = "In pieces"
        Me.PieceRadioButton.UseVisualStyleBackColor = True
        '
        'OKButton
        '
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(149, 92)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 1
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'CancelBtn
        '
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Location = New System.Drawing.Point(230, 92)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(75, 23)
        Me.CancelBtn.TabIndex = 2
        Me.CancelBtn.Text = "Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'ListOfResourcesDialog
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBtn
        Me.ClientSize = New System.Drawing.Size(317, 127)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.PipeGroupBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ListOfResourcesDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "List of resources"
        Me.PipeGroupBox.ResumeLayout(False)
        Me.PipeGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PipeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents CoilRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents PieceRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
End Class
