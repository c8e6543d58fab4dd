<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PCEPPDForm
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
        Me.components = New System.ComponentModel.Container
        Me.CancelBtn = New System.Windows.Forms.Button
        Me.OKBtn = New System.Windows.Forms.Button
        Me.SystemComboBox = New System.Windows.Forms.ComboBox
        Me.SystemLabel = New System.Windows.Forms.Label
        Me.ConnectivityComboBox = New System.Windows.Forms.ComboBox
        Me.ConnectivityLabel = New System.Windows.Forms.Label
        Me.DiameterComboBox = New System.Windows.Forms.ComboBox
        Me.DiameterLabel = New System.Windows.Forms.Label
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CancelBtn
        '
        Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Location = New System.Drawing.Point(241, 97)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(75, 23)
        Me.CancelBtn.TabIndex = 99
        Me.CancelBtn.Text = "Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'OKBtn
        '
        Me.OKBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKBtn.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKBtn.Location = New System.Drawing.Point(160, 97)
        Me.OKBtn.Name = "OKBtn"
        Me.OKBtn.Size = New System.Drawing.Size(75, 23)
        Me.OKBtn.TabIndex = 98
        Me.OKBtn.Text = "OK"
        Me.OKBtn.UseVisualStyleBackColor = True
        '
        'SystemComboBox
        '
        Me.SystemComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SystemComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SystemComboBox.FormattingEnabled = True
        Me.SystemComboBox.Location = New System.Drawing.Point(84, 12)
        Me.SystemComboBox.Name = "SystemComboBox"
        Me.SystemComboBox.Size = New System.Drawing.Size(214, 21)
        Me.SystemComboBox.TabIndex = 0
        '
        'SystemLabel
        '
        Me.SystemLabel.AutoSize = True
        Me.SystemLabel.Location = New System.Drawing.Point(3, 15)
        Me.SystemLabel.Name = "SystemLabel"
        Me.SystemLabel.Size = New System.Drawing.Size(41, 13)
        Me.SystemLabel.TabIndex = 10
        Me.SystemLabel.Text = "System"
        '
        'ConnectivityComboBox
        '
        Me.ConnectivityComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConnectivityComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ConnectivityComboBox.FormattingEnabled = True
        Me.ConnectivityComboBox.Location = New System.Drawing.Point(84, 39)
        Me.ConnectivityComboBox.Name = "ConnectivityComboBox"
        Me.ConnectivityComboBox.Size = New System.Drawing.Size(214, 21)
        Me.ConnectivityComboBox.TabIndex = 1
        '
        'ConnectivityLabel
        '
        Me.ConnectivityLabel.AutoSize = True
        Me.ConnectivityLabel.Location = New System.Drawing.Point(3, 42)
        Me.ConnectivityLabel.Name = "ConnectivityLabel"
        Me.ConnectivityLabel.Size = New System.Drawing.Size(65, 13)
        Me.ConnectivityLabel.TabIndex = 12
        Me.ConnectivityLabel.Text = "Connectivity"
        '
        'DiameterComboBox
        '
        Me.DiameterComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DiameterComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DiameterComboBox.FormattingEnabled = True
        Me.DiameterComboBox.Location = New System.Drawing.Point(84, 66)
        Me.DiameterComboBox.Name = "DiameterComboBox"
        Me.DiameterComboBox.Size = New System.Drawing.Size(214, 21)
        Me.DiameterComboBox.TabIndex = 2
        '
        'DiameterLabel
        '
        Me.DiameterLabel.AutoSize = True
        Me.DiameterLabel.Location = New System.Drawing.Point(3, 69)
        Me.DiameterLabel.Name = "DiameterLabel"
        Me.DiameterLabel.Size = New System.Drawing.Size(49, 13)
        Me.DiameterLabel.TabIndex = 14
        Me.DiameterLabel.Text = "Diameter"
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'PCEPPDForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(328, 132)
        Me.Controls.Add(Me.DiameterComboBox)
        Me.Controls.Add(Me.DiameterLabel)
        Me.Controls.Add(Me.ConnectivityComboBox)
        Me.Controls.Add(Me.ConnectivityLabel)
        Me.Controls.Add(Me.SystemComboBox)
        Me.Controls.Add(Me.SystemLabel)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.OKBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "PCEPPDForm"
        Me.Text = "PublicConnectionPostDrawingForm"
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SystemLabel As System.Windows.Forms.Label
    Friend WithEvents ConnectivityComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ConnectivityLabel As System.Windows.Forms.Label
    Friend WithEvents DiameterComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DiameterLabel As System.Windows.Forms.Label
    Protected Friend WithEvents OKBtn As System.Windows.Forms.Button
    Protected Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Protected WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Protected Friend WithEvents SystemComboBox As System.Windows.Forms.ComboBox
End Class
