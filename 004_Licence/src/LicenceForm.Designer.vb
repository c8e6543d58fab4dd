<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LicenceForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LicenceForm))
        Me.RegisterButton = New System.Windows.Forms.Button()
        Me.SendOfflineButton = New System.Windows.Forms.Button()
        Me.AddKeyButton = New System.Windows.Forms.Button()
        Me.SendProvisionButton = New System.Windows.Forms.Button()
        Me.NameLabel = New System.Windows.Forms.Label()
        Me.CompanyLabel = New System.Windows.Forms.Label()
        Me.AddressLabel = New System.Windows.Forms.Label()
        Me.EmailLabel = New System.Windows.Forms.Label()
        Me.PhoneLabel = New System.Windows.Forms.Label()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.CompanyTextBox = New System.Windows.Forms.TextBox()
        Me.AddressTextBox = New System.Windows.Forms.TextBox()
        Me.EmailTextBox = New System.Windows.Forms.TextBox()
        Me.PhoneTextBox = New System.Windows.Forms.TextBox()
        Me.StateLabel = New System.Windows.Forms.Label()
        Me.StateTextBox = New System.Windows.Forms.TextBox()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.NumericUpDown_Port = New System.Windows.Forms.NumericUpDown()
        Me.TextBox_Address = New System.Windows.Forms.TextBox()
        Me.ProvisionButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CheckButton = New System.Windows.Forms.Button()
        Me.Label_State = New System.Windows.Forms.Label()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_Port, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RegisterButton
        '
        resources.ApplyResources(Me.RegisterButton, "RegisterButton")
        Me.ErrorProvider.SetIconAlignment(Me.RegisterButton, CType(resources.GetObject("RegisterButton.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.RegisterButton.Name = "RegisterButton"
        Me.RegisterButton.UseVisualStyleBackColor = True
        '
        'SendOfflineButton
        '
        resources.ApplyResources(Me.SendOfflineButton, "SendOfflineButton")
        Me.ErrorProvider.SetIconAlignment(Me.SendOfflineButton, CType(resources.GetObject("SendOfflineButton.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.SendOfflineButton.Name = "SendOfflineButton"
        Me.SendOfflineButton.UseVisualStyleBackColor = True
        '
        'AddKeyButton
        '
        resources.ApplyResources(Me.AddKeyButton, "AddKeyButton")
        Me.ErrorProvider.SetIconAlignment(Me.AddKeyButton, CType(resources.GetObject("AddKeyButton.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.AddKeyButton.Name = "AddKeyButton"
        Me.AddKeyButton.UseVisualStyleBackColor = True
        '
        'SendProvisionButton
        '
        resources.ApplyResources(Me.SendProvisionButton, "SendProvisionButton")
        Me.ErrorProvider.SetIconAlignment(Me.SendProvisionButton, CType(resources.GetObject("SendProvisionButton.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.SendProvisionButton.Name = "SendProvisionButton"
        Me.SendProvisionButton.UseVisualStyleBackColor = True
        '
        'NameLabel
        '
        Me.ErrorProvider.SetIconAlignment(Me.NameLabel, CType(resources.GetObject("NameLabel.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        resources.ApplyResources(Me.NameLabel, "NameLabel")
        Me.NameLabel.Name = "NameLabel"
        '
        'CompanyLabel
        '
        Me.ErrorProvider.SetIconAlignment(Me.CompanyLabel, CType(resources.GetObject("CompanyLabel.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        resources.ApplyResources(Me.CompanyLabel, "CompanyLabel")
        Me.CompanyLabel.Name = "CompanyLabel"
        '
        'AddressLabel
        '
        Me.ErrorProvider.SetIconAlignment(Me.AddressLabel, CType(resources.GetObject("AddressLabel.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        resources.ApplyResources(Me.AddressLabel, "AddressLabel")
        Me.AddressLabel.Name = "AddressLabel"
        '
        'EmailLabel
        '
        Me.ErrorProvider.SetIconAlignment(Me.EmailLabel, CType(resources.GetObject("EmailLabel.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        resources.ApplyResources(Me.EmailLabel, "EmailLabel")
        Me.EmailLabel.Name = "EmailLabel"
        '
        'PhoneLabel
        '
        Me.ErrorProvider.SetIconAlignment(Me.PhoneLabel, CType(resources.GetObject("PhoneLabel.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        resources.ApplyResources(Me.PhoneLabel, "PhoneLabel")
        Me.PhoneLabel.Name = "PhoneLabel"
        '
        'NameTextBox
        '
        resources.ApplyResources(Me.NameTextBox, "NameTextBox")
        Me.ErrorProvider.SetIconAlignment(Me.NameTextBox, CType(resources.GetObject("NameTextBox.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.NameTextBox.Name = "NameTextBox"
        '
        'CompanyTextBox
        '
        resources.ApplyResources(Me.CompanyTextBox, "CompanyTextBox")
        Me.ErrorProvider.SetIconAlignment(Me.CompanyTextBox, CType(resources.GetObject("CompanyTextBox.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.CompanyTextBox.Name = "CompanyTextBox"
        '
        'AddressTextBox
        '
        resources.ApplyResources(Me.AddressTextBox, "AddressTextBox")
        Me.ErrorProvider.SetIconAlignment(Me.AddressTextBox, CType(resources.GetObject("AddressTextBox.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.AddressTextBox.Name = "AddressTextBox"
        '
        'EmailTextBox
        '
        resources.ApplyResources(Me.EmailTextBox, "EmailTextBox")
        Me.ErrorProvider.SetIconAlignment(Me.EmailTextBox, CType(resources.GetObject("EmailTextBox.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.EmailTextBox.Name = "EmailTextBox"
        '
        'PhoneTextBox
        '
        resources.ApplyResources(Me.PhoneTextBox, "PhoneTextBox")
        Me.ErrorProvider.SetIconAlignment(Me.PhoneTextBox, CType(resources.GetObject("PhoneTextBox.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.PhoneTextBox.Name = "PhoneTextBox"
        '
        'StateLabel
        '
        Me.ErrorProvider.SetIconAlignment(Me.StateLabel, CType(resources.GetObject("StateLabel.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        resources.ApplyResources(Me.StateLabel, "StateLabel")
        Me.StateLabel.Name = "StateLabel"
        '
        'StateTextBox
        '
        resources.ApplyResources(Me.StateTextBox, "StateTextBox")
        Me.StateTextBox.BackColor = System.Drawing.Color.White
        Me.StateTextBox.ForeColor = System.Drawing.Color.Gray
        Me.ErrorProvider.SetIconAlignment(Me.StateTextBox, CType(resources.GetObject("StateTextBox.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.StateTextBox.Name = "StateTextBox"
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'NumericUpDown_Port
        '
        resources.ApplyResources(Me.NumericUpDown_Port, "NumericUpDown_Port")
        Me.ErrorProvider.SetIconAlignment(Me.NumericUpDown_Port, CType(resources.GetObject("NumericUpDown_Port.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.NumericUpDown_Port.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.NumericUpDown_Port.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_Port.Name = "NumericUpDown_Port"
        Me.NumericUpDown_Port.Value = New Decimal(New Integer() {8080, 0, 0, 0})
        '
        'TextBox_Address
        '
        resources.ApplyResources(Me.TextBox_Address, "TextBox_Address")
        Me.ErrorProvider.SetIconAlignment(Me.TextBox_Address, CType(resources.GetObject("TextBox_Address.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.TextBox_Address.Name = "TextBox_Address"
        '
        'ProvisionButton
        '
        resources.ApplyResources(Me.ProvisionButton, "ProvisionButton")
        Me.ErrorProvider.SetIconAlignment(Me.ProvisionButton, CType(resources.GetObject("ProvisionButton.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ProvisionButton.Name = "ProvisionButton"
        Me.ProvisionButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.ErrorProvider.SetIconAlignment(Me.Label1, CType(resources.GetObject("Label1.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'CheckButton
        '
        resources.ApplyResources(Me.CheckButton, "CheckButton")
        Me.ErrorProvider.SetIconAlignment(Me.CheckButton, CType(resources.GetObject("CheckButton.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.CheckButton.Name = "CheckButton"
        Me.CheckButton.UseVisualStyleBackColor = True
        '
        'Label_State
        '
        resources.ApplyResources(Me.Label_State, "Label_State")
        Me.Label_State.ForeColor = System.Drawing.Color.Silver
        Me.ErrorProvider.SetIconAlignment(Me.Label_State, CType(resources.GetObject("Label_State.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.Label_State.Name = "Label_State"
        '
        'LicenceForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = My.Resources.Resources.header1
        Me.Controls.Add(Me.Label_State)
        Me.Controls.Add(Me.CheckButton)
        Me.Controls.Add(Me.TextBox_Address)
        Me.Controls.Add(Me.NumericUpDown_Port)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ProvisionButton)
        Me.Controls.Add(Me.StateTextBox)
        Me.Controls.Add(Me.StateLabel)
        Me.Controls.Add(Me.PhoneTextBox)
        Me.Controls.Add(Me.EmailTextBox)
        Me.Controls.Add(Me.AddressTextBox)
        Me.Controls.Add(Me.CompanyTextBox)
        Me.Controls.Add(Me.NameTextBox)
        Me.Controls.Add(Me.PhoneLabel)
        Me.Controls.Add(Me.EmailLabel)
        Me.Controls.Add(Me.AddressLabel)
        Me.Controls.Add(Me.CompanyLabel)
        Me.Controls.Add(Me.NameLabel)
        Me.Controls.Add(Me.SendProvisionButton)
        Me.Controls.Add(Me.AddKeyButton)
        Me.Controls.Add(Me.SendOfflineButton)
        Me.Controls.Add(Me.RegisterButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "LicenceForm"
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_Port, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RegisterButton As System.Windows.Forms.Button
    Friend WithEvents SendOfflineButton As System.Windows.Forms.Button
    Friend WithEvents AddKeyButton As System.Windows.Forms.Button
    Friend WithEvents SendProvisionButton As System.Windows.Forms.Button
    Friend WithEvents NameLabel As System.Windows.Forms.Label
    Friend WithEvents CompanyLabel As System.Windows.Forms.Label
    Friend WithEvents AddressLabel As System.Windows.Forms.Label
    Friend WithEvents EmailLabel As System.Windows.Forms.Label
    Friend WithEvents PhoneLabel As System.Windows.Forms.Label
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CompanyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AddressTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EmailTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PhoneTextBox As System.Windows.Forms.TextBox
    Friend WithEvents StateLabel As System.Windows.Forms.Label
    Friend WithEvents StateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents ProvisionButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Address As System.Windows.Forms.TextBox
    Friend WithEvents NumericUpDown_Port As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckButton As System.Windows.Forms.Button
    Friend WithEvents Label_State As System.Windows.Forms.Label

End Class
