<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ClientDataPage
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
        Me.gbClientData = New System.Windows.Forms.GroupBox()
        Me.tbAddress = New System.Windows.Forms.TextBox()
        Me.lbAddress = New System.Windows.Forms.Label()
        Me.lbZip = New System.Windows.Forms.Label()
        Me.tbZip = New System.Windows.Forms.TextBox()
        Me.lbCity = New System.Windows.Forms.Label()
        Me.tbCity = New System.Windows.Forms.TextBox()
        Me.lbCountry = New System.Windows.Forms.Label()
        Me.tbCountry = New System.Windows.Forms.ComboBox()
        Me.lbName = New System.Windows.Forms.Label()
        Me.tbName = New System.Windows.Forms.TextBox()
        Me.lbProjectName = New System.Windows.Forms.Label()
        Me.tbProjectName = New System.Windows.Forms.TextBox()
        Me.PathLabel = New System.Windows.Forms.Label()
        Me.PathTextBox = New System.Windows.Forms.TextBox()
        Me.ProjectPathButton = New System.Windows.Forms.Button()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.DescriptionTextBox = New System.Windows.Forms.TextBox()
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbClientData.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbClientData
        '
        Me.gbClientData.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbClientData.Controls.Add(Me.tbAddress)
        Me.gbClientData.Controls.Add(Me.lbAddress)
        Me.gbClientData.Controls.Add(Me.lbZip)
        Me.gbClientData.Controls.Add(Me.tbZip)
        Me.gbClientData.Controls.Add(Me.lbCity)
        Me.gbClientData.Controls.Add(Me.tbCity)
        Me.gbClientData.Controls.Add(Me.lbCountry)
        Me.gbClientData.Controls.Add(Me.tbCountry)
        Me.gbClientData.Controls.Add(Me.lbName)
        Me.gbClientData.Controls.Add(Me.tbName)
        Me.gbClientData.Location = New System.Drawing.Point(21, 117)
        Me.gbClientData.Name = "gbClientData"
        Me.gbClientData.Size = New System.Drawing.Size(537, 191)
        Me.gbClientData.TabIndex = 4
        Me.gbClientData.TabStop = False
        Me.gbClientData.Text = "Client data"
        '
        'tbAddress
        '
        Me.tbAddress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbAddress.Location = New System.Drawing.Point(109, 100)
        Me.tbAddress.Multiline = True
        Me.tbAddress.Name = "tbAddress"
        Me.tbAddress.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbAddress.Size = New System.Drawing.Size(402, 79)
        Me.tbAddress.TabIndex = 8
        '
        'lbAddress
        '
        Me.lbAddress.AutoSize = True
        Me.lbAddress.Location = New System.Drawing.Point(18, 103)
        Me.lbAddress.Name = "lbAddress"
        Me.lbAddress.Size = New System.Drawing.Size(45, 13)
        Me.lbAddress.TabIndex = 9
        Me.lbAddress.Text = "Address"
        '
        'lbZip
        '
        Me.lbZip.AutoSize = True
        Me.lbZip.Location = New System.Drawing.Point(284, 79)
        Me.lbZip.Name = "lbZip"
        Me.lbZip.Size = New System.Drawing.Size(22, 13)
        Me.lbZip.TabIndex = 10
        Me.lbZip.Text = "Zip"
        '
        'tbZip
        '
        Me.tbZip.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbZip.Location = New System.Drawing.Point(339, 74)
        Me.tbZip.Name = "tbZip"
        Me.tbZip.Size = New System.Drawing.Size(172, 20)
        Me.tbZip.TabIndex = 7
        '
        'lbCity
        '
        Me.lbCity.AutoSize = True
        Me.lbCity.Location = New System.Drawing.Point(18, 79)
        Me.lbCity.Name = "lbCity"
        Me.lbCity.Size = New System.Drawing.Size(24, 13)
        Me.lbCity.TabIndex = 11
        Me.lbCity.Text = "City"
        '
        'tbCity
        '
        Me.tbCity.Location = New System.Drawing.Point(110, 74)
        Me.tbCity.Name = "tbCity"
        Me.tbCity.Size = New System.Drawing.Size(149, 20)
        Me.tbCity.TabIndex = 6
        '
        'lbCountry
        '
        Me.lbCountry.AutoSize = True
        Me.lbCountry.Location = New System.Drawing.Point(18, 52)
        Me.lbCountry.Name = "lbCountry"
        Me.lbCountry.Size = New System.Drawing.Size(43, 13)
        Me.lbCountry.TabIndex = 12
        Me.lbCountry.Text = "Country"
        '
        'tbCountry
        '
        Me.tbCountry.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbCountry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tbCountry.Location = New System.Drawing.Point(110, 49)
        Me.tbCountry.Name = "tbCountry"
        Me.tbCountry.Size = New System.Drawing.Size(401, 21)
        Me.tbCountry.TabIndex = 5
        '
        'lbName
        '
        Me.lbName.AutoSize = True
        Me.lbName.Location = New System.Drawing.Point(18, 26)
        Me.lbName.Name = "lbName"
        Me.lbName.Size = New System.Drawing.Size(35, 13)
        Me.lbName.TabIndex = 13
        Me.lbName.Text = "Name"
        '
        'tbName
        '
        Me.tbName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbName.Location = New System.Drawing.Point(110, 23)
        Me.tbName.Name = "tbName"
        Me.tbName.Size = New System.Drawing.Size(401, 20)
        Me.tbName.TabIndex = 4
        '
        'lbProjectName
        '
        Me.lbProjectName.AutoSize = True
        Me.lbProjectName.Location = New System.Drawing.Point(36, 18)
        Me.lbProjectName.Name = "lbProjectName"
        Me.lbProjectName.Size = New System.Drawing.Size(69, 13)
        Me.lbProjectName.TabIndex = 5
        Me.lbProjectName.Text = "Project name"
        '
        'tbProjectName
        '
        Me.tbProjectName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbProjectName.Location = New System.Drawing.Point(131, 13)
        Me.tbProjectName.Name = "tbProjectName"
        Me.tbProjectName.Size = New System.Drawing.Size(401, 20)
        Me.tbProjectName.TabIndex = 0
        '
        'PathLabel
        '
        Me.PathLabel.AutoSize = True
        Me.PathLabel.Enabled = False
        Me.PathLabel.Location = New System.Drawing.Point(36, 44)
        Me.PathLabel.Name = "PathLabel"
        Me.PathLabel.Size = New System.Drawing.Size(64, 13)
        Me.PathLabel.TabIndex = 4
        Me.PathLabel.Text = "Project path"
        '
        'PathTextBox
        '
        Me.PathTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PathTextBox.Location = New System.Drawing.Point(131, 39)
        Me.PathTextBox.Name = "PathTextBox"
        Me.PathTextBox.ReadOnly = True
        Me.PathTextBox.Size = New System.Drawing.Size(370, 20)
        Me.PathTextBox.TabIndex = 1
        '
        'ProjectPathButton
        '
        Me.ProjectPathButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProjectPathButton.Location = New System.Drawing.Point(507, 39)
        Me.ProjectPathButton.Name = "ProjectPathButton"
        Me.ProjectPathButton.Size = New System.Drawing.Size(25, 23)
        Me.ProjectPathButton.TabIndex = 2
        Me.ProjectPathButton.Text = "..."
        Me.ProjectPathButton.UseVisualStyleBackColor = True
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.AutoSize = True
        Me.DescriptionLabel.Location = New System.Drawing.Point(36, 71)
        Me.DescriptionLabel.Name = "DescriptionLabel"
        Me.DescriptionLabel.Size = New System.Drawing.Size(60, 13)
        Me.DescriptionLabel.TabIndex = 0
        Me.DescriptionLabel.Text = "Description"
        '
        'DescriptionTextBox
        '
        Me.DescriptionTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescriptionTextBox.Location = New System.Drawing.Point(131, 66)
        Me.DescriptionTextBox.Multiline = True
        Me.DescriptionTextBox.Name = "DescriptionTextBox"
        Me.DescriptionTextBox.Size = New System.Drawing.Size(401, 45)
        Me.DescriptionTextBox.TabIndex = 3
        '
        'ClientDataPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = False
        Me.Caption = "Client project datas"
        Me.Controls.Add(Me.DescriptionLabel)
        Me.Controls.Add(Me.DescriptionTextBox)
        Me.Controls.Add(Me.ProjectPathButton)
        Me.Controls.Add(Me.PathLabel)
        Me.Controls.Add(Me.PathTextBox)
        Me.Controls.Add(Me.gbClientData)
        Me.Controls.Add(Me.lbProjectName)
        Me.Controls.Add(Me.tbProjectName)
        Me.Name = "ClientDataPage"
        Me.Size = New System.Drawing.Size(582, 311)
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbClientData.ResumeLayout(False)
        Me.gbClientData.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbClientData As System.Windows.Forms.GroupBox
    Protected WithEvents tbAddress As System.Windows.Forms.TextBox
    Friend WithEvents lbAddress As System.Windows.Forms.Label
    Friend WithEvents lbZip As System.Windows.Forms.Label
    Protected WithEvents tbZip As System.Windows.Forms.TextBox
    Friend WithEvents lbCity As System.Windows.Forms.Label
    Protected WithEvents tbCity As System.Windows.Forms.TextBox
    Friend WithEvents lbCountry As System.Windows.Forms.Label
    Protected WithEvents tbCountry As System.Windows.Forms.ComboBox
    Friend WithEvents lbName As System.Windows.Forms.Label
    Protected WithEvents tbName As System.Windows.Forms.TextBox
    Friend WithEvents lbProjectName As System.Windows.Forms.Label
    Public WithEvents tbProjectName As System.Windows.Forms.TextBox
    Friend WithEvents PathLabel As System.Windows.Forms.Label
    Public WithEvents PathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ProjectPathButton As System.Windows.Forms.Button
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Public WithEvents DescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog

End Class
