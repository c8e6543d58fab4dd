<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WrapperUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.PropertyGrid = New System.Windows.Forms.PropertyGrid()
        Me.SelectedTextBox = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'PropertyGrid
        '
        Me.PropertyGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PropertyGrid.Location = New System.Drawing.Point(3, 22)
        Me.PropertyGrid.Name = "PropertyGrid"
        Me.PropertyGrid.Size = New System.Drawing.Size(234, 311)
        Me.PropertyGrid.TabIndex = 2
        '
        'SelectedTextBox
        '
        Me.SelectedTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelectedTextBox.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.SelectedTextBox.Enabled = False
        Me.SelectedTextBox.Location = New System.Drawing.Point(3, 3)
        Me.SelectedTextBox.Name = "SelectedTextBox"
        Me.SelectedTextBox.ReadOnly = True
        Me.SelectedTextBox.Size = New System.Drawing.Size(234, 20)
        Me.SelectedTextBox.TabIndex = 3
        '
        'WrapperUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SelectedTextBox)
        Me.Controls.Add(Me.PropertyGrid)
        Me.Name = "WrapperUserControl"
        Me.Size = New System.Drawing.Size(240, 336)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PropertyGrid As System.Windows.Forms.PropertyGrid
    Friend WithEvents SelectedTextBox As System.Windows.Forms.TextBox

End Class
