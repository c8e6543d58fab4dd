<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EQConnFittingsUserControl
    Inherits System.Windows.Forms.UserControl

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
        Me.ConnPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.SuspendLayout()
        '
        'ConnPanel
        '
        Me.ConnPanel.AutoScroll = True
        Me.ConnPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ConnPanel.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.ConnPanel.Location = New System.Drawing.Point(0, 0)
        Me.ConnPanel.Name = "ConnPanel"
        Me.ConnPanel.Size = New System.Drawing.Size(444, 145)
        Me.ConnPanel.TabIndex = 0
        Me.ConnPanel.WrapContents = False
        '
        'EQConnFittingsUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ConnPanel)
        Me.Name = "EQConnFittingsUserControl"
        Me.Size = New System.Drawing.Size(444, 145)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ConnPanel As System.Windows.Forms.FlowLayoutPanel
End Class
