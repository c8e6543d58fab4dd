<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ValveForm
    Inherits WeltaVex.EQFittingBaseForm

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
        Me.UC = New WeltaVex.ValveUserControl()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Location = New System.Drawing.Point(1, 199)
        Me.ButtonPanel.Size = New System.Drawing.Size(501, 29)
        '
        'CancelBtn
        '
        Me.CancelBtn.Location = New System.Drawing.Point(423, 3)
        Me.CancelBtn.Text = "Mégsem"
        '
        'OKBtn
        '
        Me.OKBtn.Location = New System.Drawing.Point(342, 3)
        '
        'UC
        '
        Me.UC.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UC.Location = New System.Drawing.Point(1, 1)
        Me.UC.Name = "UC"
        Me.UC.Size = New System.Drawing.Size(498, 195)
        Me.UC.TabIndex = 0
        '
        'ValveForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(502, 229)
        Me.Controls.Add(Me.UC)
        Me.Name = "ValveForm"
        Me.Text = "ValveForm"
        Me.Controls.SetChildIndex(Me.ButtonPanel, 0)
        Me.Controls.SetChildIndex(Me.UC, 0)
        Me.ButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UC As ValveUserControl
End Class
