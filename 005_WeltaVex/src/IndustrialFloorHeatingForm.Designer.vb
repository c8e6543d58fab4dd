<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IndustrialFloorHeatingForm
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
        Me.ComboBox_IndustrialFloorHeating_FamilyType = New System.Windows.Forms.ComboBox()
        Me.Label_IndustrialFloorHeating_FamilyType = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ComboBox_IndustrialFloorHeating_FamilyType
        '
        Me.ComboBox_IndustrialFloorHeating_FamilyType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_IndustrialFloorHeating_FamilyType.FormattingEnabled = True
        Me.ComboBox_IndustrialFloorHeating_FamilyType.Location = New System.Drawing.Point(23, 56)
        Me.ComboBox_IndustrialFloorHeating_FamilyType.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboBox_IndustrialFloorHeating_FamilyType.Name = "ComboBox_IndustrialFloorHeating_FamilyType"
        Me.ComboBox_IndustrialFloorHeating_FamilyType.Size = New System.Drawing.Size(272, 24)
        Me.ComboBox_IndustrialFloorHeating_FamilyType.TabIndex = 2
        '
        'Label_IndustrialFloorHeating_FamilyType
        '
        Me.Label_IndustrialFloorHeating_FamilyType.AutoSize = True
        Me.Label_IndustrialFloorHeating_FamilyType.Location = New System.Drawing.Point(20, 20)
        Me.Label_IndustrialFloorHeating_FamilyType.Name = "Label_IndustrialFloorHeating_FamilyType"
        Me.Label_IndustrialFloorHeating_FamilyType.Size = New System.Drawing.Size(269, 17)
        Me.Label_IndustrialFloorHeating_FamilyType.TabIndex = 1
        Me.Label_IndustrialFloorHeating_FamilyType.Text = "Label_IndustrialFloorHeating_FamilyType"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(190, 97)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(105, 32)
        Me.btnCancel.TabIndex = 24
        Me.btnCancel.Text = "Mégsem"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(79, 97)
        Me.btnOk.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(105, 32)
        Me.btnOk.TabIndex = 24
        Me.btnOk.Text = "Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'IndustrialFloorHeatingForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(322, 151)
        Me.Controls.Add(Me.ComboBox_IndustrialFloorHeating_FamilyType)
        Me.Controls.Add(Me.Label_IndustrialFloorHeating_FamilyType)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "IndustrialFloorHeatingForm"
        Me.Text = "IndustrialFloorHeatingForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ComboBox_IndustrialFloorHeating_FamilyType As ComboBox
    Friend WithEvents Label_IndustrialFloorHeating_FamilyType As Label
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnOk As Button
End Class
