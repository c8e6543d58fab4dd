<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SiteDataPage
    Inherits WizardPage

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
        Me.PropertyIDLabel = New System.Windows.Forms.Label()
        Me.PropertyIDTextBox = New System.Windows.Forms.TextBox()
        Me.tbAddress = New System.Windows.Forms.TextBox()
        Me.lbAddress = New System.Windows.Forms.Label()
        Me.lbZip = New System.Windows.Forms.Label()
        Me.tbZip = New System.Windows.Forms.TextBox()
        Me.lbCity = New System.Windows.Forms.Label()
        Me.tbCity = New System.Windows.Forms.TextBox()
        Me.lbCountry = New System.Windows.Forms.Label()
        Me.tbCountry = New System.Windows.Forms.ComboBox()
        Me.LongitudeLabel = New System.Windows.Forms.Label()
        Me.LongitudeTextBox = New System.Windows.Forms.TextBox()
        Me.LatitudeLabel = New System.Windows.Forms.Label()
        Me.LatitudeTextBox = New System.Windows.Forms.TextBox()
        Me.NorthAngleLabel = New System.Windows.Forms.Label()
        Me.NorthAngleTextBox = New System.Windows.Forms.TextBox()
        Me.AboveLabel = New System.Windows.Forms.Label()
        Me.ElevationLabel = New System.Windows.Forms.Label()
        Me.ElevationTextBox = New System.Windows.Forms.TextBox()
        Me.AboveComboBox = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'PropertyIDLabel
        '
        Me.PropertyIDLabel.AutoSize = True
        Me.PropertyIDLabel.Location = New System.Drawing.Point(19, 24)
        Me.PropertyIDLabel.Name = "PropertyIDLabel"
        Me.PropertyIDLabel.Size = New System.Drawing.Size(60, 13)
        Me.PropertyIDLabel.TabIndex = 14
        Me.PropertyIDLabel.Text = "Property ID"
        '
        'PropertyIDTextBox
        '
        Me.PropertyIDTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PropertyIDTextBox.Location = New System.Drawing.Point(145, 19)
        Me.PropertyIDTextBox.Name = "PropertyIDTextBox"
        Me.PropertyIDTextBox.Size = New System.Drawing.Size(334, 20)
        Me.PropertyIDTextBox.TabIndex = 0
        '
        'tbAddress
        '
        Me.tbAddress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbAddress.Location = New System.Drawing.Point(145, 100)
        Me.tbAddress.Multiline = True
        Me.tbAddress.Name = "tbAddress"
        Me.tbAddress.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbAddress.Size = New System.Drawing.Size(333, 79)
        Me.tbAddress.TabIndex = 4
        '
        'lbAddress
        '
        Me.lbAddress.AutoSize = True
        Me.lbAddress.Location = New System.Drawing.Point(20, 103)
        Me.lbAddress.Name = "lbAddress"
        Me.lbAddress.Size = New System.Drawing.Size(45, 13)
        Me.lbAddress.TabIndex = 10
        Me.lbAddress.Text = "Address"
        '
        'lbZip
        '
        Me.lbZip.AutoSize = True
        Me.lbZip.Location = New System.Drawing.Point(296, 77)
        Me.lbZip.Name = "lbZip"
        Me.lbZip.Size = New System.Drawing.Size(22, 13)
        Me.lbZip.TabIndex = 11
        Me.lbZip.Text = "Zip"
        '
        'tbZip
        '
        Me.tbZip.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbZip.Location = New System.Drawing.Point(369, 74)
        Me.tbZip.Name = "tbZip"
        Me.tbZip.Size = New System.Drawing.Size(109, 20)
        Me.tbZip.TabIndex = 3
        '
        'lbCity
        '
        Me.lbCity.AutoSize = True
        Me.lbCity.Location = New System.Drawing.Point(20, 77)
        Me.lbCity.Name = "lbCity"
        Me.lbCity.Size = New System.Drawing.Size(24, 13)
        Me.lbCity.TabIndex = 12
        Me.lbCity.Text = "City"
        '
        'tbCity
        '
        Me.tbCity.Location = New System.Drawing.Point(145, 74)
        Me.tbCity.Name = "tbCity"
        Me.tbCity.Size = New System.Drawing.Size(145, 20)
        Me.tbCity.TabIndex = 2
        '
        'lbCountry
        '
        Me.lbCountry.AutoSize = True
        Me.lbCountry.Location = New System.Drawing.Point(20, 50)
        Me.lbCountry.Name = "lbCountry"
        Me.lbCountry.Size = New System.Drawing.Size(43, 13)
        Me.lbCountry.TabIndex = 13
        Me.lbCountry.Text = "Country"
        '
        'tbCountry
        '
        Me.tbCountry.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbCountry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tbCountry.Location = New System.Drawing.Point(145, 47)
        Me.tbCountry.Name = "tbCountry"
        Me.tbCountry.Size = New System.Drawing.Size(334, 21)
        Me.tbCountry.TabIndex = 1
        '
        'LongitudeLabel
        '
        Me.LongitudeLabel.AutoSize = True
        Me.LongitudeLabel.Location = New System.Drawing.Point(8, 48)
        Me.LongitudeLabel.Name = "LongitudeLabel"
        Me.LongitudeLabel.Size = New System.Drawing.Size(54, 13)
        Me.LongitudeLabel.TabIndex = 8
        Me.LongitudeLabel.Text = "Longitude"
        '
        'LongitudeTextBox
        '
        Me.LongitudeTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LongitudeTextBox.Location = New System.Drawing.Point(123, 45)
        Me.LongitudeTextBox.Name = "LongitudeTextBox"
        Me.LongitudeTextBox.Size = New System.Drawing.Size(310, 20)
        Me.LongitudeTextBox.TabIndex = 7
        '
        'LatitudeLabel
        '
        Me.LatitudeLabel.AutoSize = True
        Me.LatitudeLabel.Location = New System.Drawing.Point(8, 22)
        Me.LatitudeLabel.Name = "LatitudeLabel"
        Me.LatitudeLabel.Size = New System.Drawing.Size(45, 13)
        Me.LatitudeLabel.TabIndex = 7
        Me.LatitudeLabel.Text = "Latitude"
        '
        'LatitudeTextBox
        '
        Me.LatitudeTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LatitudeTextBox.Location = New System.Drawing.Point(123, 19)
        Me.LatitudeTextBox.Name = "LatitudeTextBox"
        Me.LatitudeTextBox.Size = New System.Drawing.Size(310, 20)
        Me.LatitudeTextBox.TabIndex = 6
        '
        'NorthAngleLabel
        '
        Me.NorthAngleLabel.AutoSize = True
        Me.NorthAngleLabel.Location = New System.Drawing.Point(8, 74)
        Me.NorthAngleLabel.Name = "NorthAngleLabel"
        Me.NorthAngleLabel.Size = New System.Drawing.Size(101, 13)
        Me.NorthAngleLabel.TabIndex = 10
        Me.NorthAngleLabel.Text = "North angle from +X"
        '
        'NorthAngleTextBox
        '
        Me.NorthAngleTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NorthAngleTextBox.Location = New System.Drawing.Point(190, 71)
        Me.NorthAngleTextBox.Name = "NorthAngleTextBox"
        Me.NorthAngleTextBox.Size = New System.Drawing.Size(243, 20)
        Me.NorthAngleTextBox.TabIndex = 8
        '
        'AboveLabel
        '
        Me.AboveLabel.AutoSize = True
        Me.AboveLabel.Location = New System.Drawing.Point(7, 50)
        Me.AboveLabel.Name = "AboveLabel"
        Me.AboveLabel.Size = New System.Drawing.Size(38, 13)
        Me.AboveLabel.TabIndex = 12
        Me.AboveLabel.Text = "Above"
        '
        'ElevationLabel
        '
        Me.ElevationLabel.AutoSize = True
        Me.ElevationLabel.Location = New System.Drawing.Point(7, 22)
        Me.ElevationLabel.Name = "ElevationLabel"
        Me.ElevationLabel.Size = New System.Drawing.Size(51, 13)
        Me.ElevationLabel.TabIndex = 11
        Me.ElevationLabel.Text = "Elevation"
        '
        'ElevationTextBox
        '
        Me.ElevationTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ElevationTextBox.Location = New System.Drawing.Point(122, 19)
        Me.ElevationTextBox.Name = "ElevationTextBox"
        Me.ElevationTextBox.Size = New System.Drawing.Size(310, 20)
        Me.ElevationTextBox.TabIndex = 10
        '
        'AboveComboBox
        '
        Me.AboveComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AboveComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AboveComboBox.Location = New System.Drawing.Point(122, 45)
        Me.AboveComboBox.Name = "AboveComboBox"
        Me.AboveComboBox.Size = New System.Drawing.Size(327, 21)
        Me.AboveComboBox.TabIndex = 11
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(439, 74)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(11, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "°"
        Me.Label5.UseMnemonic = False
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(434, 22)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(15, 13)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "m"
        Me.Label6.UseMnemonic = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.ElevationTextBox)
        Me.GroupBox2.Controls.Add(Me.ElevationLabel)
        Me.GroupBox2.Controls.Add(Me.AboveLabel)
        Me.GroupBox2.Controls.Add(Me.AboveComboBox)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Location = New System.Drawing.Point(23, 293)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(455, 82)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.LatitudeTextBox)
        Me.GroupBox3.Controls.Add(Me.LatitudeLabel)
        Me.GroupBox3.Controls.Add(Me.LongitudeTextBox)
        Me.GroupBox3.Controls.Add(Me.LongitudeLabel)
        Me.GroupBox3.Controls.Add(Me.NorthAngleTextBox)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.NorthAngleLabel)
        Me.GroupBox3.Location = New System.Drawing.Point(22, 185)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(456, 102)
        Me.GroupBox3.TabIndex = 5
        Me.GroupBox3.TabStop = False
        '
        'SiteDataPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = False
        Me.Caption = "Project site datas"
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.tbAddress)
        Me.Controls.Add(Me.lbAddress)
        Me.Controls.Add(Me.lbZip)
        Me.Controls.Add(Me.tbZip)
        Me.Controls.Add(Me.lbCity)
        Me.Controls.Add(Me.tbCity)
        Me.Controls.Add(Me.lbCountry)
        Me.Controls.Add(Me.tbCountry)
        Me.Controls.Add(Me.PropertyIDLabel)
        Me.Controls.Add(Me.PropertyIDTextBox)
        Me.Name = "SiteDataPage"
        Me.Size = New System.Drawing.Size(524, 378)
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PropertyIDLabel As System.Windows.Forms.Label
    Public WithEvents PropertyIDTextBox As System.Windows.Forms.TextBox
    Protected WithEvents tbAddress As System.Windows.Forms.TextBox
    Friend WithEvents lbAddress As System.Windows.Forms.Label
    Friend WithEvents lbZip As System.Windows.Forms.Label
    Protected WithEvents tbZip As System.Windows.Forms.TextBox
    Friend WithEvents lbCity As System.Windows.Forms.Label
    Protected WithEvents tbCity As System.Windows.Forms.TextBox
    Friend WithEvents lbCountry As System.Windows.Forms.Label
    Protected WithEvents tbCountry As System.Windows.Forms.ComboBox
    Friend WithEvents LongitudeLabel As System.Windows.Forms.Label
    Protected WithEvents LongitudeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LatitudeLabel As System.Windows.Forms.Label
    Protected WithEvents LatitudeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NorthAngleLabel As System.Windows.Forms.Label
    Protected WithEvents NorthAngleTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AboveLabel As System.Windows.Forms.Label
    Friend WithEvents ElevationLabel As System.Windows.Forms.Label
    Protected WithEvents ElevationTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AboveComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
End Class
