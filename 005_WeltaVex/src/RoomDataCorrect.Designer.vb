<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RoomDataCorrect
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
        Me.components = New System.ComponentModel.Container()
        Me.NumberLabel = New System.Windows.Forms.Label()
        Me.NumberTextBox = New System.Windows.Forms.TextBox()
        Me.NameLabel = New System.Windows.Forms.Label()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.TypeLabel = New System.Windows.Forms.Label()
        Me.TypeComboBox = New System.Windows.Forms.ComboBox()
        Me.WWTypeLabel = New System.Windows.Forms.Label()
        Me.FloorTemperatureLabel = New System.Windows.Forms.Label()
        Me.FloorTemperatureTextBox = New System.Windows.Forms.TextBox()
        Me.CelsiusLabel = New System.Windows.Forms.Label()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'NumberLabel
        '
        Me.NumberLabel.AutoSize = True
        Me.NumberLabel.Location = New System.Drawing.Point(12, 15)
        Me.NumberLabel.Name = "NumberLabel"
        Me.NumberLabel.TabIndex = 0
        Me.NumberLabel.Text = "Number"
        '
        'NumberTextBox
        '
        Me.NumberTextBox.Location = New System.Drawing.Point(140, 12)
        Me.NumberTextBox.Name = "NumberTextBox"
        Me.NumberTextBox.Size = New System.Drawing.Size(100, 20)
        Me.NumberTextBox.TabIndex = 1
        '
        'NameLabel
        '
        Me.NameLabel.AutoSize = True
        Me.NameLabel.Location = New System.Drawing.Point(12, 41)
        Me.NameLabel.Name = "NameLabel"
        Me.NameLabel.TabIndex = 2
        Me.NameLabel.Text = "Name"
        '
        'NameTextBox
        '
        Me.NameTextBox.Location = New System.Drawing.Point(140, 38)
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(246, 20)
        Me.NameTextBox.TabIndex = 3
        '
        'TypeLabel
        '
        Me.TypeLabel.AutoSize = True
        Me.TypeLabel.Location = New System.Drawing.Point(12, 67)
        Me.TypeLabel.Name = "TypeLabel"
        Me.TypeLabel.TabIndex = 4
        Me.TypeLabel.Text = "Type"
        '
        'TypeComboBox
        '
        Me.TypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TypeComboBox.FormattingEnabled = True
        Me.TypeComboBox.Location = New System.Drawing.Point(140, 64)
        Me.TypeComboBox.Name = "TypeComboBox"
        Me.TypeComboBox.Size = New System.Drawing.Size(246, 21)
        Me.TypeComboBox.TabIndex = 5
        '
        'WWTypeLabel
        '
        Me.WWTypeLabel.AutoSize = True
        Me.WWTypeLabel.Location = New System.Drawing.Point(137, 88)
        Me.WWTypeLabel.Name = "WWTypeLabel"
        Me.WWTypeLabel.TabIndex = 6
        Me.WWTypeLabel.Text = "WinWatt type"
        '
        'FloorTemperatureLabel
        '
        Me.FloorTemperatureLabel.AutoSize = True
        Me.FloorTemperatureLabel.Location = New System.Drawing.Point(12, 113)
        Me.FloorTemperatureLabel.Name = "FloorTemperatureLabel"
        Me.FloorTemperatureLabel.TabIndex = 7
        Me.FloorTemperatureLabel.Text = "Bottom temperature"
        '
        'FloorTemperatureTextBox
        '
        Me.FloorTemperatureTextBox.Location = New System.Drawing.Point(140, 110)
        Me.FloorTemperatureTextBox.Name = "FloorTemperatureTextBox"
        Me.FloorTemperatureTextBox.Size = New System.Drawing.Size(60, 20)
        Me.FloorTemperatureTextBox.TabIndex = 8
        '
        'CelsiusLabel
        '
        Me.CelsiusLabel.AutoSize = True
        Me.CelsiusLabel.Location = New System.Drawing.Point(206, 113)
        Me.CelsiusLabel.Name = "CelsiusLabel"
        Me.CelsiusLabel.TabIndex = 9
        Me.CelsiusLabel.Text = "°C"
        '
        'OKButton
        '
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(230, 145)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 10
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'CancelBtn
        '
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Location = New System.Drawing.Point(311, 145)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(75, 23)
        Me.CancelBtn.TabIndex = 11
        Me.CancelBtn.Text = "Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'RoomDataCorrect
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBtn
        Me.ClientSize = New System.Drawing.Size(398, 180)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.CelsiusLabel)
        Me.Controls.Add(Me.FloorTemperatureTextBox)
        Me.Controls.Add(Me.FloorTemperatureLabel)
        Me.Controls.Add(Me.WWTypeLabel)
        Me.Controls.Add(Me.TypeComboBox)
        Me.Controls.Add(Me.TypeLabel)
        Me.Controls.Add(Me.NameTextBox)
        Me.Controls.Add(Me.NameLabel)
        Me.Controls.Add(Me.NumberTextBox)
        Me.Controls.Add(Me.NumberLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RoomDataCorrect"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Room data"
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NumberLabel As System.Windows.Forms.Label
    Friend WithEvents NumberTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NameLabel As System.Windows.Forms.Label
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TypeLabel As System.Windows.Forms.Label
    Friend WithEvents TypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents WWTypeLabel As System.Windows.Forms.Label
    Friend WithEvents FloorTemperatureLabel As System.Windows.Forms.Label
    Friend WithEvents FloorTemperatureTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CelsiusLabel As System.Windows.Forms.Label
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
End Class
