<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlanPipeForm
    Inherits System.Windows.Forms.Form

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
        Me.components = New System.ComponentModel.Container()
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.DiameterComboBox = New System.Windows.Forms.ComboBox()
        Me.DiameterLabel = New System.Windows.Forms.Label()
        Me.SystemComboBox = New System.Windows.Forms.ComboBox()
        Me.SystemLabel = New System.Windows.Forms.Label()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.OKBtn = New System.Windows.Forms.Button()
        Me.FamilyComboBox = New System.Windows.Forms.ComboBox()
        Me.FamilyLabel = New System.Windows.Forms.Label()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.MainPanel.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainPanel
        '
        Me.MainPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MainPanel.Controls.Add(Me.DiameterComboBox)
        Me.MainPanel.Controls.Add(Me.DiameterLabel)
        Me.MainPanel.Controls.Add(Me.SystemComboBox)
        Me.MainPanel.Controls.Add(Me.SystemLabel)
        Me.MainPanel.Controls.Add(Me.CancelBtn)
        Me.MainPanel.Controls.Add(Me.OKBtn)
        Me.MainPanel.Controls.Add(Me.FamilyComboBox)
        Me.MainPanel.Controls.Add(Me.FamilyLabel)
        Me.MainPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(447, 128)
        Me.MainPanel.TabIndex = 3
        '
        'DiameterComboBox
        '
        Me.DiameterComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DiameterComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DiameterComboBox.FormattingEnabled = True
        Me.DiameterComboBox.Location = New System.Drawing.Point(90, 36)
        Me.DiameterComboBox.Name = "DiameterComboBox"
        Me.DiameterComboBox.Size = New System.Drawing.Size(332, 21)
        Me.DiameterComboBox.TabIndex = 1
        '
        'DiameterLabel
        '
        Me.DiameterLabel.AutoSize = True
        Me.DiameterLabel.Location = New System.Drawing.Point(9, 39)
        Me.DiameterLabel.Name = "DiameterLabel"
        Me.DiameterLabel.Size = New System.Drawing.Size(49, 13)
        Me.DiameterLabel.TabIndex = 16
        Me.DiameterLabel.Text = "Diameter"
        '
        'SystemComboBox
        '
        Me.SystemComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SystemComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SystemComboBox.FormattingEnabled = True
        Me.SystemComboBox.Location = New System.Drawing.Point(90, 63)
        Me.SystemComboBox.Name = "SystemComboBox"
        Me.SystemComboBox.Size = New System.Drawing.Size(332, 21)
        Me.SystemComboBox.TabIndex = 2
        '
        'SystemLabel
        '
        Me.SystemLabel.AutoSize = True
        Me.SystemLabel.Location = New System.Drawing.Point(9, 66)
        Me.SystemLabel.Name = "SystemLabel"
        Me.SystemLabel.Size = New System.Drawing.Size(41, 13)
        Me.SystemLabel.TabIndex = 12
        Me.SystemLabel.Text = "System"
        '
        'CancelBtn
        '
        Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Location = New System.Drawing.Point(361, 102)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(75, 23)
        Me.CancelBtn.TabIndex = 14
        Me.CancelBtn.Text = "Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'OKBtn
        '
        Me.OKBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKBtn.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKBtn.Location = New System.Drawing.Point(280, 102)
        Me.OKBtn.Name = "OKBtn"
        Me.OKBtn.Size = New System.Drawing.Size(75, 23)
        Me.OKBtn.TabIndex = 13
        Me.OKBtn.Text = "OK"
        Me.OKBtn.UseVisualStyleBackColor = True
        '
        'FamilyComboBox
        '
        Me.FamilyComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FamilyComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FamilyComboBox.FormattingEnabled = True
        Me.FamilyComboBox.Location = New System.Drawing.Point(90, 9)
        Me.FamilyComboBox.Name = "FamilyComboBox"
        Me.FamilyComboBox.Size = New System.Drawing.Size(332, 21)
        Me.FamilyComboBox.TabIndex = 0
        '
        'FamilyLabel
        '
        Me.FamilyLabel.AutoSize = True
        Me.FamilyLabel.Location = New System.Drawing.Point(9, 12)
        Me.FamilyLabel.Name = "FamilyLabel"
        Me.FamilyLabel.Size = New System.Drawing.Size(36, 13)
        Me.FamilyLabel.TabIndex = 0
        Me.FamilyLabel.Text = "Family"
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'PlanPipeForm
        '
        Me.AcceptButton = Me.OKBtn
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBtn
        Me.ClientSize = New System.Drawing.Size(446, 128)
        Me.Controls.Add(Me.MainPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "PlanPipeForm"
        Me.Text = "PlanPipeForm"
        Me.MainPanel.ResumeLayout(False)
        Me.MainPanel.PerformLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Protected Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents DiameterComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DiameterLabel As System.Windows.Forms.Label
    Friend WithEvents SystemComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SystemLabel As System.Windows.Forms.Label
    Protected Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Protected Friend WithEvents OKBtn As System.Windows.Forms.Button
    Friend WithEvents FamilyComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FamilyLabel As System.Windows.Forms.Label
    Protected Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
End Class
