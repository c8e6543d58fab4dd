<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EQConnFittingsForm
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
        Me.TabControl = New System.Windows.Forms.TabControl()
        Me.MainTabPage = New System.Windows.Forms.TabPage()
        Me.ConnectionsTabPage = New System.Windows.Forms.TabPage()
        Me.ConnUserControl = New WeltaVex.EQConnFittingsUserControl()
        Me.TabControl.SuspendLayout()
        Me.ConnectionsTabPage.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl
        '
        Me.TabControl.Controls.Add(Me.MainTabPage)
        Me.TabControl.Controls.Add(Me.ConnectionsTabPage)
        Me.TabControl.Location = New System.Drawing.Point(1, 1)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.Size = New System.Drawing.Size(452, 171)
        Me.TabControl.TabIndex = 0
        '
        'MainTabPage
        '
        Me.MainTabPage.Location = New System.Drawing.Point(4, 22)
        Me.MainTabPage.Name = "MainTabPage"
        Me.MainTabPage.Size = New System.Drawing.Size(444, 145)
        Me.MainTabPage.TabIndex = 0
        Me.MainTabPage.Text = "Fő"
        Me.MainTabPage.UseVisualStyleBackColor = True
        '
        'ConnectionsTabPage
        '
        Me.ConnectionsTabPage.Controls.Add(Me.ConnUserControl)
        Me.ConnectionsTabPage.Location = New System.Drawing.Point(4, 22)
        Me.ConnectionsTabPage.Name = "ConnectionsTabPage"
        Me.ConnectionsTabPage.Size = New System.Drawing.Size(444, 145)
        Me.ConnectionsTabPage.TabIndex = 1
        Me.ConnectionsTabPage.Text = "Kapcsolatok"
        Me.ConnectionsTabPage.UseVisualStyleBackColor = True
        '
        'ConnUserControl
        '
        Me.ConnUserControl.Location = New System.Drawing.Point(0, 0)
        Me.ConnUserControl.Name = "ConnUserControl"
        Me.ConnUserControl.Size = New System.Drawing.Size(444, 145)
        Me.ConnUserControl.TabIndex = 0
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Location = New System.Drawing.Point(1, 174)
        Me.ButtonPanel.Size = New System.Drawing.Size(453, 29)
        '
        'EQConnFittingsForm
        '
        Me.ClientSize = New System.Drawing.Size(454, 206)
        Me.Controls.Add(Me.TabControl)
        Me.Name = "EQConnFittingsForm"
        Me.Text = "EQConnFittingsForm"
        Me.Controls.SetChildIndex(Me.ButtonPanel, 0)
        Me.Controls.SetChildIndex(Me.TabControl, 0)
        Me.TabControl.ResumeLayout(False)
        Me.ConnectionsTabPage.ResumeLayout(False)
        Me.ButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Protected Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Protected Friend WithEvents MainTabPage As System.Windows.Forms.TabPage
    Protected Friend WithEvents ConnectionsTabPage As System.Windows.Forms.TabPage
    Protected Friend WithEvents ConnUserControl As WeltaVex.EQConnFittingsUserControl
End Class
