<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FloorHeatingManifoldForm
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
        Me.MixingComboBox = New System.Windows.Forms.ComboBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.MixingLabel = New System.Windows.Forms.Label
        Me.BoxLabel = New System.Windows.Forms.Label
        Me.BoxComboBox = New System.Windows.Forms.ComboBox
        Me.TypeLabel = New System.Windows.Forms.Label
        Me.TypeIDTextBox = New System.Windows.Forms.TextBox
        Me.ResistanceLabel = New System.Windows.Forms.Label
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.FileButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'MixingComboBox
        '
        Me.MixingComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MixingComboBox.FormattingEnabled = True
        Me.MixingComboBox.Location = New System.Drawing.Point(143, 38)
        Me.MixingComboBox.Name = "MixingComboBox"
        Me.MixingComboBox.Size = New System.Drawing.Size(240, 21)
        Me.MixingComboBox.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button1.Location = New System.Drawing.Point(162, 408)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "OK"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'MixingLabel
        '
        Me.MixingLabel.AutoSize = True
        Me.MixingLabel.Location = New System.Drawing.Point(12, 41)
        Me.MixingLabel.Name = "MixingLabel"
        Me.MixingLabel.Size = New System.Drawing.Size(40, 13)
        Me.MixingLabel.TabIndex = 2
        Me.MixingLabel.Text = "Mixing:"
        '
        'BoxLabel
        '
        Me.BoxLabel.AutoSize = True
        Me.BoxLabel.Location = New System.Drawing.Point(12, 68)
        Me.BoxLabel.Name = "BoxLabel"
        Me.BoxLabel.Size = New System.Drawing.Size(28, 13)
        Me.BoxLabel.TabIndex = 4
        Me.BoxLabel.Text = "Box:"
        '
        'BoxComboBox
        '
        Me.BoxComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BoxComboBox.FormattingEnabled = True
        Me.BoxComboBox.Location = New System.Drawing.Point(143, 65)
        Me.BoxComboBox.Name = "BoxComboBox"
        Me.BoxComboBox.Size = New System.Drawing.Size(240, 21)
        Me.BoxComboBox.TabIndex = 3
        '
        'TypeLabel
        '
        Me.TypeLabel.AutoSize = True
        Me.TypeLabel.Location = New System.Drawing.Point(12, 15)
        Me.TypeLabel.Name = "TypeLabel"
        Me.TypeLabel.Size = New System.Drawing.Size(34, 13)
        Me.TypeLabel.TabIndex = 6
        Me.TypeLabel.Text = "Type:"
        '
        'TypeIDTextBox
        '
        Me.TypeIDTextBox.Enabled = False
        Me.TypeIDTextBox.Location = New System.Drawing.Point(143, 12)
        Me.TypeIDTextBox.Name = "TypeIDTextBox"
        Me.TypeIDTextBox.Size = New System.Drawing.Size(240, 20)
        Me.TypeIDTextBox.TabIndex = 7
        '
        'ResistanceLabel
        '
        Me.ResistanceLabel.AutoSize = True
        Me.ResistanceLabel.Location = New System.Drawing.Point(12, 112)
        Me.ResistanceLabel.Name = "ResistanceLabel"
        Me.ResistanceLabel.Size = New System.Drawing.Size(68, 13)
        Me.ResistanceLabel.TabIndex = 8
        Me.ResistanceLabel.Text = "Resistances:"
        '
        'ListView1
        '
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.Location = New System.Drawing.Point(15, 137)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(368, 259)
        Me.ListView1.TabIndex = 9
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'FileButton
        '
        Me.FileButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FileButton.Location = New System.Drawing.Point(15, 406)
        Me.FileButton.Name = "FileButton"
        Me.FileButton.Size = New System.Drawing.Size(78, 27)
        Me.FileButton.TabIndex = 10
        Me.FileButton.Text = "Save To File"
        Me.FileButton.UseVisualStyleBackColor = True
        '
        'FloorHeatingManifoldForm
        '
        Me.AcceptButton = Me.Button1
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(399, 443)
        Me.Controls.Add(Me.FileButton)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.ResistanceLabel)
        Me.Controls.Add(Me.TypeIDTextBox)
        Me.Controls.Add(Me.TypeLabel)
        Me.Controls.Add(Me.BoxLabel)
        Me.Controls.Add(Me.BoxComboBox)
        Me.Controls.Add(Me.MixingLabel)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.MixingComboBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FloorHeatingManifoldForm"
        Me.Text = "FloorHeatingManifoldForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MixingComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents MixingLabel As System.Windows.Forms.Label
    Friend WithEvents BoxLabel As System.Windows.Forms.Label
    Friend WithEvents BoxComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TypeLabel As System.Windows.Forms.Label
    Friend WithEvents TypeIDTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ResistanceLabel As System.Windows.Forms.Label
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents FileButton As System.Windows.Forms.Button
End Class
