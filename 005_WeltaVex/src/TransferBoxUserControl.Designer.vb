<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TransferBoxUserControl
    Inherits WeltaVex.FittingUserControl

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.AutoConnectToManifoldCheckBox = New System.Windows.Forms.CheckBox()
        Me.DistanceFromManifoldLabel = New System.Windows.Forms.Label()
        Me.DistanceFromManifoldmmLabel = New System.Windows.Forms.Label()
        Me.DistanceFromManifoldEditBox = New System.Windows.Forms.TextBox()
        Me.SeriesConnectionsCheckBox = New System.Windows.Forms.CheckBox()
        Me.SeriesConnections1Label = New System.Windows.Forms.Label()
        Me.SeriesConnections2Label = New System.Windows.Forms.Label()
        Me.SeriesConnections3Label = New System.Windows.Forms.Label()
        Me.SeriesConnections4Label = New System.Windows.Forms.Label()
        Me.SeriesConnections5Label = New System.Windows.Forms.Label()
        Me.SeriesConnections6Label = New System.Windows.Forms.Label()
        Me.SeriesConnections1EditBox = New System.Windows.Forms.TextBox()
        Me.SeriesConnections2EditBox = New System.Windows.Forms.TextBox()
        Me.SeriesConnections3EditBox = New System.Windows.Forms.TextBox()
        Me.SeriesConnections4EditBox = New System.Windows.Forms.TextBox()
        Me.SeriesConnections5EditBox = New System.Windows.Forms.TextBox()
        Me.SeriesConnections6EditBox = New System.Windows.Forms.TextBox()
        Me.SystemLabel.Hide()
        Me.SystemComboBox.Hide()
        Me.ElevationLabel.Location = New System.Drawing.Point(9, 66)
        Me.ElevationTextBox.Location = New System.Drawing.Point(168, 63)
        Me.ElevationmmLabel.Location = New System.Drawing.Point(288, 66)
        Me.MainPanel.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'AutoConnectToManifoldCheckBox
        '
        Me.AutoConnectToManifoldCheckBox.AutoSize = True
        Me.AutoConnectToManifoldCheckBox.Location = New System.Drawing.Point(11, 92)
        Me.AutoConnectToManifoldCheckBox.Name = "AutoConnectToManifoldCheckBox"
        Me.AutoConnectToManifoldCheckBox.Size = New System.Drawing.Size(188, 17)
        Me.AutoConnectToManifoldCheckBox.TabIndex = 4
        Me.AutoConnectToManifoldCheckBox.Text = "Osztógyûjtõ automatikus bekötése"
        Me.AutoConnectToManifoldCheckBox.UseVisualStyleBackColor = True
        Me.AutoConnectToManifoldCheckBox.Checked = True
        '
        'DistanceFromManifoldLabel
        '
        Me.DistanceFromManifoldLabel.AutoSize = True
        Me.DistanceFromManifoldLabel.Location = New System.Drawing.Point(11, 117)
        Me.DistanceFromManifoldLabel.Name = "DistanceFromManifoldLabel"
        Me.DistanceFromManifoldLabel.Size = New System.Drawing.Size(140, 17)
        Me.DistanceFromManifoldLabel.TabIndex = 2
        Me.DistanceFromManifoldLabel.Text = "Osztógyûjtõtõl való távolság"
        '
        'DistanceFromManifoldEditBox
        '
        Me.DistanceFromManifoldEditBox.Location = New System.Drawing.Point(168, 117)
        Me.DistanceFromManifoldEditBox.Name = "DistanceFromManifoldEditBox"
        Me.DistanceFromManifoldEditBox.Size = New System.Drawing.Size(114, 20)
        Me.DistanceFromManifoldEditBox.TabIndex = 5
        Me.DistanceFromManifoldEditBox.Text = "0"
        '
        'DistanceFromManifoldmmLabel
        '
        Me.DistanceFromManifoldmmLabel.AutoSize = True
        Me.DistanceFromManifoldmmLabel.Location = New System.Drawing.Point(289, 117)
        Me.DistanceFromManifoldmmLabel.Name = "DistanceFromManifoldmmLabel"
        Me.DistanceFromManifoldmmLabel.Size = New System.Drawing.Size(23, 13)
        Me.DistanceFromManifoldmmLabel.TabIndex = 997
        Me.DistanceFromManifoldmmLabel.Text = "m"
        '
        'SeriesConnectionsCheckBox
        '
        Me.SeriesConnectionsCheckBox.AutoSize = True
        Me.SeriesConnectionsCheckBox.Location = New System.Drawing.Point(11, 142)
        Me.SeriesConnectionsCheckBox.Name = "SeriesConnectionsCheckBox"
        Me.SeriesConnectionsCheckBox.Size = New System.Drawing.Size(188, 17)
        Me.SeriesConnectionsCheckBox.TabIndex = 6
        Me.SeriesConnectionsCheckBox.Text = "Körök sorba kapcsolása"
        Me.SeriesConnectionsCheckBox.UseVisualStyleBackColor = True
        Me.SeriesConnectionsCheckBox.Checked = False
        '
        'SeriesConnections1Label
        '
        Me.SeriesConnections1Label.AutoSize = True
        Me.SeriesConnections1Label.Location = New System.Drawing.Point(22, 167)
        Me.SeriesConnections1Label.Name = "SeriesConnections1Label"
        Me.SeriesConnections1Label.Size = New System.Drawing.Size(140, 17)
        Me.SeriesConnections1Label.TabIndex = 7
        Me.SeriesConnections1Label.Text = "1. kapcsolat"
        '
        'SeriesConnections2Label
        '
        Me.SeriesConnections2Label.AutoSize = True
        Me.SeriesConnections2Label.Location = New System.Drawing.Point(22, 192)
        Me.SeriesConnections2Label.Name = "SeriesConnections2Label"
        Me.SeriesConnections2Label.Size = New System.Drawing.Size(140, 17)
        Me.SeriesConnections2Label.TabIndex = 9
        Me.SeriesConnections2Label.Text = "2. kapcsolat"
        '
        'SeriesConnections3Label
        '
        Me.SeriesConnections3Label.AutoSize = True
        Me.SeriesConnections3Label.Location = New System.Drawing.Point(22, 217)
        Me.SeriesConnections3Label.Name = "SeriesConnections3Label"
        Me.SeriesConnections3Label.Size = New System.Drawing.Size(140, 17)
        Me.SeriesConnections3Label.TabIndex = 11
        Me.SeriesConnections3Label.Text = "3. kapcsolat"
        '
        'SeriesConnections4Label
        '
        Me.SeriesConnections4Label.AutoSize = True
        Me.SeriesConnections4Label.Location = New System.Drawing.Point(22, 242)
        Me.SeriesConnections4Label.Name = "SeriesConnections4Label"
        Me.SeriesConnections4Label.Size = New System.Drawing.Size(140, 17)
        Me.SeriesConnections4Label.TabIndex = 13
        Me.SeriesConnections4Label.Text = "4. kapcsolat"
        '
        'SeriesConnections5Label
        '
        Me.SeriesConnections5Label.AutoSize = True
        Me.SeriesConnections5Label.Location = New System.Drawing.Point(22, 267)
        Me.SeriesConnections5Label.Name = "SeriesConnections5Label"
        Me.SeriesConnections5Label.Size = New System.Drawing.Size(140, 17)
        Me.SeriesConnections5Label.TabIndex = 15
        Me.SeriesConnections5Label.Text = "5. kapcsolat"
        '
        'SeriesConnections6Label
        '
        Me.SeriesConnections6Label.AutoSize = True
        Me.SeriesConnections6Label.Location = New System.Drawing.Point(22, 292)
        Me.SeriesConnections6Label.Name = "SeriesConnections6Label"
        Me.SeriesConnections6Label.Size = New System.Drawing.Size(140, 17)
        Me.SeriesConnections6Label.TabIndex = 17
        Me.SeriesConnections6Label.Text = "6. kapcsolat"
        '
        'SeriesConnections1EditBox
        '
        Me.SeriesConnections1EditBox.AutoSize = True
        Me.SeriesConnections1EditBox.Location = New System.Drawing.Point(168, 167)
        Me.SeriesConnections1EditBox.Name = "SeriesConnections1EditBox"
        Me.SeriesConnections1EditBox.Size = New System.Drawing.Size(114, 20)
        Me.SeriesConnections1EditBox.TabIndex = 8
        '
        'SeriesConnections2EditBox
        '
        Me.SeriesConnections2EditBox.AutoSize = True
        Me.SeriesConnections2EditBox.Location = New System.Drawing.Point(168, 192)
        Me.SeriesConnections2EditBox.Name = "SeriesConnections2EditBox"
        Me.SeriesConnections2EditBox.Size = New System.Drawing.Size(114, 20)
        Me.SeriesConnections2EditBox.TabIndex = 10
        '
        'SeriesConnections3EditBox
        '
        Me.SeriesConnections3EditBox.AutoSize = True
        Me.SeriesConnections3EditBox.Location = New System.Drawing.Point(168, 217)
        Me.SeriesConnections3EditBox.Name = "SeriesConnections3EditBox"
        Me.SeriesConnections3EditBox.Size = New System.Drawing.Size(114, 20)
        Me.SeriesConnections3EditBox.TabIndex = 12
        '
        'SeriesConnections4EditBox
        '
        Me.SeriesConnections4EditBox.AutoSize = True
        Me.SeriesConnections4EditBox.Location = New System.Drawing.Point(168, 242)
        Me.SeriesConnections4EditBox.Name = "SeriesConnections4EditBox"
        Me.SeriesConnections4EditBox.Size = New System.Drawing.Size(114, 20)
        Me.SeriesConnections4EditBox.TabIndex = 14
        '
        'SeriesConnections5EditBox
        '
        Me.SeriesConnections5EditBox.AutoSize = True
        Me.SeriesConnections5EditBox.Location = New System.Drawing.Point(168, 267)
        Me.SeriesConnections5EditBox.Name = "SeriesConnections5EditBox"
        Me.SeriesConnections5EditBox.Size = New System.Drawing.Size(114, 20)
        Me.SeriesConnections5EditBox.TabIndex = 16
        '
        'SeriesConnections6EditBox
        '
        Me.SeriesConnections6EditBox.AutoSize = True
        Me.SeriesConnections6EditBox.Location = New System.Drawing.Point(168, 292)
        Me.SeriesConnections6EditBox.Name = "SeriesConnections6EditBox"
        Me.SeriesConnections6EditBox.Size = New System.Drawing.Size(114, 20)
        Me.SeriesConnections6EditBox.TabIndex = 18
        '
        'TransferBoxUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(398, 150)
        Me.MainPanel.Controls.Add(Me.DistanceFromManifoldLabel)
        Me.MainPanel.Controls.Add(Me.DistanceFromManifoldmmLabel)
        Me.MainPanel.Controls.Add(Me.DistanceFromManifoldEditBox)
        Me.MainPanel.Controls.Add(Me.AutoConnectToManifoldCheckBox)
        Me.MainPanel.Controls.Add(Me.SeriesConnectionsCheckBox)
        Me.MainPanel.Controls.Add(Me.SeriesConnections1Label)
        Me.MainPanel.Controls.Add(Me.SeriesConnections2Label)
        Me.MainPanel.Controls.Add(Me.SeriesConnections3Label)
        Me.MainPanel.Controls.Add(Me.SeriesConnections4Label)
        Me.MainPanel.Controls.Add(Me.SeriesConnections5Label)
        Me.MainPanel.Controls.Add(Me.SeriesConnections6Label)
        Me.MainPanel.Controls.Add(Me.SeriesConnections1EditBox)
        Me.MainPanel.Controls.Add(Me.SeriesConnections2EditBox)
        Me.MainPanel.Controls.Add(Me.SeriesConnections3EditBox)
        Me.MainPanel.Controls.Add(Me.SeriesConnections4EditBox)
        Me.MainPanel.Controls.Add(Me.SeriesConnections5EditBox)
        Me.MainPanel.Controls.Add(Me.SeriesConnections6EditBox)
        Me.MainPanel.Size = New System.Drawing.Size(408, 150)
        Me.Name = "TransferBoxForm"
        Me.Text = "TransferBox"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "TransferBoxUserControl"
        Me.Size = New System.Drawing.Size(408, 150)
        Me.MainPanel.ResumeLayout(False)
        Me.MainPanel.PerformLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents DistanceFromManifoldLabel As Label
    Friend WithEvents DistanceFromManifoldmmLabel As Label
    Friend WithEvents DistanceFromManifoldEditBox As TextBox
    Friend WithEvents AutoConnectToManifoldCheckBox As CheckBox
    Friend WithEvents SeriesConnectionsCheckBox As CheckBox
    Friend WithEvents SeriesConnections1Label As Label
    Friend WithEvents SeriesConnections2Label As Label
    Friend WithEvents SeriesConnections3Label As Label
    Friend WithEvents SeriesConnections4Label As Label
    Friend WithEvents SeriesConnections5Label As Label
    Friend WithEvents SeriesConnections6Label As Label
    Friend WithEvents SeriesConnections1EditBox As TextBox
    Friend WithEvents SeriesConnections2EditBox As TextBox
    Friend WithEvents SeriesConnections3EditBox As TextBox
    Friend WithEvents SeriesConnections4EditBox As TextBox
    Friend WithEvents SeriesConnections5EditBox As TextBox
    Friend WithEvents SeriesConnections6EditBox As TextBox
End Class
