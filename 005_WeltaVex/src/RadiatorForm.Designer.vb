Option Compare Text
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RadiatorForm
    Inherits WeltaVex.EQConnFittingsForm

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
        Me.UC = New WeltaVex.RadiatorUserControl()
        Me.TabControl.SuspendLayout()
        Me.MainTabPage.SuspendLayout()
        Me.ConnectionsTabPage.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl
        '
        Me.TabControl.Size = New System.Drawing.Size(432, 497)
        '
        'MainTabPage
        '
        Me.MainTabPage.Controls.Add(Me.UC)
        Me.MainTabPage.Size = New System.Drawing.Size(424, 471)
        '
        'ConnectionsTabPage
        '
        Me.ConnectionsTabPage.Size = New System.Drawing.Size(424, 471)
        '
        'ConnUserControl
        '
        Me.ConnUserControl.Size = New System.Drawing.Size(424, 471)
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Location = New System.Drawing.Point(1, 500)
        Me.ButtonPanel.Size = New System.Drawing.Size(433, 29)
        '
        'CancelBtn
        '
        Me.CancelBtn.Location = New System.Drawing.Point(355, 3)
        '
        'OKBtn
        '
        Me.OKBtn.Location = New System.Drawing.Point(274, 3)
        '
        'UC
        '
        Me.UC.Location = New System.Drawing.Point(0, 0)
        Me.UC.Name = "UC"
        Me.UC.Size = New System.Drawing.Size(424, 471)
        Me.UC.TabIndex = 1
        '
        'RadiatorForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(434, 532)
        Me.Name = "RadiatorForm"
        Me.Text = "RadiatorForm"
        Me.TabControl.ResumeLayout(False)
        Me.MainTabPage.ResumeLayout(False)
        Me.ConnectionsTabPage.ResumeLayout(False)
        Me.ButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UC As WeltaVex.RadiatorUserControl
End Class
