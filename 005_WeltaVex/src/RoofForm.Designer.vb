<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated(), _
 Global.System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726")> _
Partial Class RoofForm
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
    Me.OKButton = New System.Windows.Forms.Button()
    Me.RunoffLabel = New System.Windows.Forms.Label()
    Me.RunoffTextBox = New System.Windows.Forms.TextBox()
    Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
    Me.Label1 = New System.Windows.Forms.Label()
    Me.FontSizeTextBox = New System.Windows.Forms.TextBox()
    Me.FontSizeLabel = New System.Windows.Forms.Label()
    Me.AreaTextBox = New System.Windows.Forms.TextBox()
    Me.RoofGradTextBox = New System.Windows.Forms.TextBox()
    Me.RoofGradLabel = New System.Windows.Forms.Label()
    Me.RoofHeightTextBox = New System.Windows.Forms.TextBox()
    Me.RoofHeightLabel = New System.Windows.Forms.Label()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.RoofGradRadTextBox = New System.Windows.Forms.TextBox()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.RoofTypeLabel = New System.Windows.Forms.Label()
    Me.ComboBox_RoofType = New System.Windows.Forms.ComboBox()
    Me.Label5 = New System.Windows.Forms.Label()
    Me.FictiveCheckBox = New System.Windows.Forms.CheckBox()
    Me.RoofPlusRainLabel = New System.Windows.Forms.Label()
    Me.RoofPlusRainTextBox = New System.Windows.Forms.TextBox()
    Me.Label7 = New System.Windows.Forms.Label()
    Me.RadioButton_Area = New System.Windows.Forms.RadioButton()
    Me.RadioButton_Qty = New System.Windows.Forms.RadioButton()
    Me.TextBox_Waterqty = New System.Windows.Forms.TextBox()
    Me.Label_lps = New System.Windows.Forms.Label()
    Me.Label_Area = New System.Windows.Forms.Label()
    Me.Label_Waterqty = New System.Windows.Forms.Label()
    CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'OKButton
    '
    Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.OKButton.Location = New System.Drawing.Point(191, 372)
    Me.OKButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.OKButton.Name = "OKButton"
    Me.OKButton.Size = New System.Drawing.Size(100, 28)
    Me.OKButton.TabIndex = 8
    Me.OKButton.Text = "OK"
    Me.OKButton.UseVisualStyleBackColor = True
    '
    'RunoffLabel
    '
    Me.RunoffLabel.AutoSize = True
    Me.RunoffLabel.Location = New System.Drawing.Point(16, 62)
    Me.RunoffLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.RunoffLabel.Name = "RunoffLabel"
    Me.RunoffLabel.Size = New System.Drawing.Size(98, 17)
    Me.RunoffLabel.TabIndex = 1
    Me.RunoffLabel.Text = "Runoff Factor:"
    '
    'RunoffTextBox
    '
    Me.RunoffTextBox.Location = New System.Drawing.Point(191, 58)
    Me.RunoffTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.RunoffTextBox.Name = "RunoffTextBox"
    Me.RunoffTextBox.Size = New System.Drawing.Size(132, 22)
    Me.RunoffTextBox.TabIndex = 1
    '
    'ErrorProvider
    '
    Me.ErrorProvider.ContainerControl = Me
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(327, 235)
    Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(30, 17)
    Me.Label1.TabIndex = 38
    Me.Label1.Text = "mm"
    '
    'FontSizeTextBox
    '
    Me.FontSizeTextBox.Location = New System.Drawing.Point(191, 231)
    Me.FontSizeTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.FontSizeTextBox.Name = "FontSizeTextBox"
    Me.FontSizeTextBox.Size = New System.Drawing.Size(132, 22)
    Me.FontSizeTextBox.TabIndex = 5
    '
    'FontSizeLabel
    '
    Me.FontSizeLabel.AutoSize = True
    Me.FontSizeLabel.Location = New System.Drawing.Point(16, 235)
    Me.FontSizeLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.FontSizeLabel.Name = "FontSizeLabel"
    Me.FontSizeLabel.Size = New System.Drawing.Size(65, 17)
    Me.FontSizeLabel.TabIndex = 36
    Me.FontSizeLabel.Text = "Font size"
    '
    'AreaTextBox
    '
    Me.AreaTextBox.Enabled = False
    Me.AreaTextBox.Location = New System.Drawing.Point(191, 294)
    Me.AreaTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.AreaTextBox.Name = "AreaTextBox"
    Me.AreaTextBox.Size = New System.Drawing.Size(132, 22)
    Me.AreaTextBox.TabIndex = 7
    '
    'RoofGradTextBox
    '
    Me.RoofGradTextBox.Location = New System.Drawing.Point(191, 122)
    Me.RoofGradTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.RoofGradTextBox.Name = "RoofGradTextBox"
    Me.RoofGradTextBox.Size = New System.Drawing.Size(132, 22)
    Me.RoofGradTextBox.TabIndex = 3
    '
    'RoofGradLabel
    '
    Me.RoofGradLabel.AutoSize = True
    Me.RoofGradLabel.Location = New System.Drawing.Point(16, 94)
    Me.RoofGradLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.RoofGradLabel.Name = "RoofGradLabel"
    Me.RoofGradLabel.Size = New System.Drawing.Size(67, 17)
    Me.RoofGradLabel.TabIndex = 0
    Me.RoofGradLabel.Text = "Gradient:"
    '
    'RoofHeightTextBox
    '
    Me.RoofHeightTextBox.Location = New System.Drawing.Point(191, 154)
    Me.RoofHeightTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.RoofHeightTextBox.Name = "RoofHeightTextBox"
    Me.RoofHeightTextBox.Size = New System.Drawing.Size(132, 22)
    Me.RoofHeightTextBox.TabIndex = 4
    '
    'RoofHeightLabel
    '
    Me.RoofHeightLabel.AutoSize = True
    Me.RoofHeightLabel.Location = New System.Drawing.Point(16, 158)
    Me.RoofHeightLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.RoofHeightLabel.Name = "RoofHeightLabel"
    Me.RoofHeightLabel.Size = New System.Drawing.Size(53, 17)
    Me.RoofHeightLabel.TabIndex = 41
    Me.RoofHeightLabel.Text = "Height:"
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(327, 126)
    Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(14, 17)
    Me.Label2.TabIndex = 43
    Me.Label2.Text = "°"
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Location = New System.Drawing.Point(327, 158)
    Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(30, 17)
    Me.Label3.TabIndex = 44
    Me.Label3.Text = "mm"
    '
    'RoofGradRadTextBox
    '
    Me.RoofGradRadTextBox.Location = New System.Drawing.Point(191, 90)
    Me.RoofGradRadTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.RoofGradRadTextBox.Name = "RoofGradRadTextBox"
    Me.RoofGradRadTextBox.Size = New System.Drawing.Size(132, 22)
    Me.RoofGradRadTextBox.TabIndex = 2
    '
    'Label4
    '
    Me.Label4.AutoSize = True
    Me.Label4.Location = New System.Drawing.Point(327, 94)
    Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(20, 17)
    Me.Label4.TabIndex = 46
    Me.Label4.Text = "%"
    '
    'RoofTypeLabel
    '
    Me.RoofTypeLabel.AutoSize = True
    Me.RoofTypeLabel.Location = New System.Drawing.Point(16, 30)
    Me.RoofTypeLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.RoofTypeLabel.Name = "RoofTypeLabel"
    Me.RoofTypeLabel.Size = New System.Drawing.Size(73, 17)
    Me.RoofTypeLabel.TabIndex = 47
    Me.RoofTypeLabel.Text = "Roof type:"
    '
    'ComboBox_RoofType
    '
    Me.ComboBox_RoofType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.ComboBox_RoofType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.ComboBox_RoofType.FormattingEnabled = True
    Me.ComboBox_RoofType.Location = New System.Drawing.Point(191, 26)
    Me.ComboBox_RoofType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.ComboBox_RoofType.Name = "ComboBox_RoofType"
    Me.ComboBox_RoofType.Size = New System.Drawing.Size(197, 24)
    Me.ComboBox_RoofType.TabIndex = 0
    '
    'Label5
    '
    Me.Label5.AutoSize = True
    Me.Label5.Location = New System.Drawing.Point(332, 298)
    Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(24, 17)
    Me.Label5.TabIndex = 48
    Me.Label5.Text = "m²"
    '
    'FictiveCheckBox
    '
    Me.FictiveCheckBox.AutoSize = True
    Me.FictiveCheckBox.Location = New System.Drawing.Point(191, 266)
    Me.FictiveCheckBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.FictiveCheckBox.Name = "FictiveCheckBox"
    Me.FictiveCheckBox.Size = New System.Drawing.Size(70, 21)
    Me.FictiveCheckBox.TabIndex = 6
    Me.FictiveCheckBox.Text = "Fictive"
    Me.FictiveCheckBox.UseVisualStyleBackColor = True
    '
    'RoofPlusRainLabel
    '
    Me.RoofPlusRainLabel.AutoSize = True
    Me.RoofPlusRainLabel.Location = New System.Drawing.Point(16, 190)
    Me.RoofPlusRainLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.RoofPlusRainLabel.Name = "RoofPlusRainLabel"
    Me.RoofPlusRainLabel.Size = New System.Drawing.Size(100, 17)
    Me.RoofPlusRainLabel.TabIndex = 49
    Me.RoofPlusRainLabel.Text = "Plus water qty:"
    '
    'RoofPlusRainTextBox
    '
    Me.RoofPlusRainTextBox.Location = New System.Drawing.Point(191, 186)
    Me.RoofPlusRainTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.RoofPlusRainTextBox.Name = "RoofPlusRainTextBox"
    Me.RoofPlusRainTextBox.Size = New System.Drawing.Size(132, 22)
    Me.RoofPlusRainTextBox.TabIndex = 50
    '
    'Label7
    '
    Me.Label7.AutoSize = True
    Me.Label7.Location = New System.Drawing.Point(327, 190)
    Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label7.Name = "Label7"
    Me.Label7.Size = New System.Drawing.Size(22, 17)
    Me.Label7.TabIndex = 51
    Me.Label7.Text = "l/s"
    '
    'RadioButton_Area
    '
    Me.RadioButton_Area.AutoSize = True
    Me.RadioButton_Area.Checked = True
    Me.RadioButton_Area.Location = New System.Drawing.Point(164, 298)
    Me.RadioButton_Area.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.RadioButton_Area.Name = "RadioButton_Area"
    Me.RadioButton_Area.Size = New System.Drawing.Size(17, 16)
    Me.RadioButton_Area.TabIndex = 52
    Me.RadioButton_Area.TabStop = True
    Me.RadioButton_Area.UseVisualStyleBackColor = True
    '
    'RadioButton_Qty
    '
    Me.RadioButton_Qty.AutoSize = True
    Me.RadioButton_Qty.Location = New System.Drawing.Point(164, 331)
    Me.RadioButton_Qty.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.RadioButton_Qty.Name = "RadioButton_Qty"
    Me.RadioButton_Qty.Size = New System.Drawing.Size(17, 16)
    Me.RadioButton_Qty.TabIndex = 53
    Me.RadioButton_Qty.UseVisualStyleBackColor = True
    '
    'TextBox_Waterqty
    '
    Me.TextBox_Waterqty.Enabled = False
    Me.TextBox_Waterqty.Location = New System.Drawing.Point(191, 327)
    Me.TextBox_Waterqty.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.TextBox_Waterqty.Name = "TextBox_Waterqty"
    Me.TextBox_Waterqty.Size = New System.Drawing.Size(132, 22)
    Me.TextBox_Waterqty.TabIndex = 54
    '
    'Label_lps
    '
    Me.Label_lps.AutoSize = True
    Me.Label_lps.Location = New System.Drawing.Point(332, 331)
    Me.Label_lps.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label_lps.Name = "Label_lps"
    Me.Label_lps.Size = New System.Drawing.Size(22, 17)
    Me.Label_lps.TabIndex = 55
    Me.Label_lps.Text = "l/s"
    '
    'Label_Area
    '
    Me.Label_Area.AutoSize = True
    Me.Label_Area.Location = New System.Drawing.Point(16, 298)
    Me.Label_Area.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label_Area.Name = "Label_Area"
    Me.Label_Area.Size = New System.Drawing.Size(38, 17)
    Me.Label_Area.TabIndex = 56
    Me.Label_Area.Text = "Area"
    '
    'Label_Waterqty
    '
    Me.Label_Waterqty.AutoSize = True
    Me.Label_Waterqty.Location = New System.Drawing.Point(16, 327)
    Me.Label_Waterqty.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label_Waterqty.Name = "Label_Waterqty"
    Me.Label_Waterqty.Size = New System.Drawing.Size(100, 17)
    Me.Label_Waterqty.TabIndex = 57
    Me.Label_Waterqty.Text = "Water quantity"
    '
    'RoofForm
    '
    Me.AcceptButton = Me.OKButton
    Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(472, 415)
    Me.Controls.Add(Me.Label_Waterqty)
    Me.Controls.Add(Me.Label_Area)
    Me.Controls.Add(Me.Label_lps)
    Me.Controls.Add(Me.TextBox_Waterqty)
    Me.Controls.Add(Me.RadioButton_Qty)
    Me.Controls.Add(Me.RadioButton_Area)
    Me.Controls.Add(Me.Label7)
    Me.Controls.Add(Me.RoofPlusRainTextBox)
    Me.Controls.Add(Me.RoofPlusRainLabel)
    Me.Controls.Add(Me.FictiveCheckBox)
    Me.Controls.Add(Me.Label5)
    Me.Controls.Add(Me.ComboBox_RoofType)
    Me.Controls.Add(Me.RoofTypeLabel)
    Me.Controls.Add(Me.Label4)
    Me.Controls.Add(Me.RoofGradRadTextBox)
    Me.Controls.Add(Me.Label3)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.RoofHeightTextBox)
    Me.Controls.Add(Me.RoofHeightLabel)
    Me.Controls.Add(Me.RoofGradTextBox)
    Me.Controls.Add(Me.RoofGradLabel)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.FontSizeTextBox)
    Me.Controls.Add(Me.FontSizeLabel)
    Me.Controls.Add(Me.AreaTextBox)
    Me.Controls.Add(Me.RunoffTextBox)
    Me.Controls.Add(Me.RunoffLabel)
    Me.Controls.Add(Me.OKButton)
    Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.Name = "RoofForm"
    Me.ShowIcon = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "RoofForm"
    CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout

End Sub
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents RunoffLabel As System.Windows.Forms.Label
    Friend WithEvents RunoffTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FontSizeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FontSizeLabel As System.Windows.Forms.Label
    Friend WithEvents AreaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RoofGradTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RoofGradLabel As System.Windows.Forms.Label
    Friend WithEvents RoofHeightTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RoofHeightLabel As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents RoofGradRadTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents RoofTypeLabel As System.Windows.Forms.Label
    Friend WithEvents ComboBox_RoofType As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents FictiveCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents RoofPlusRainTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RoofPlusRainLabel As System.Windows.Forms.Label
    Friend WithEvents Label_Waterqty As System.Windows.Forms.Label
    Friend WithEvents Label_Area As System.Windows.Forms.Label
    Friend WithEvents Label_lps As System.Windows.Forms.Label
    Friend WithEvents TextBox_Waterqty As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton_Qty As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_Area As System.Windows.Forms.RadioButton
End Class
