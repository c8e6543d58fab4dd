<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IsometricPlanForm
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
        Me.UnitTextBox = New System.Windows.Forms.TextBox
        Me.UnitLabel = New System.Windows.Forms.Label
        Me.BlockMultTextBox = New System.Windows.Forms.TextBox
        Me.BlockMultLabel = New System.Windows.Forms.Label
        Me.VerticalGroupBox = New System.Windows.Forms.GroupBox
        Me.VertGT3TextBox = New System.Windows.Forms.TextBox
        Me.Vert3LTETextBox = New System.Windows.Forms.TextBox
        Me.VertGT3Label = New System.Windows.Forms.Label
        Me.VertLTE3Label = New System.Windows.Forms.Label
        Me.HorizontalGroupBox = New System.Windows.Forms.GroupBox
        Me.HorizGT07LTE15TextBox = New System.Windows.Forms.TextBox
        Me.HorizLTE07TextBox = New System.Windows.Forms.TextBox
        Me.HorizGT07LTE15Label = New System.Windows.Forms.Label
        Me.HorizLTE07Label = New System.Windows.Forms.Label
        Me.HorizGT3TextBox = New System.Windows.Forms.TextBox
        Me.HorizGT15LTE3TextBox = New System.Windows.Forms.TextBox
        Me.HorizGT3Label = New System.Windows.Forms.Label
        Me.HorizGT15LTE3Label = New System.Windows.Forms.Label
        Me.BlockGroupBox = New System.Windows.Forms.GroupBox
        Me.HoriHoriCheckBox = New System.Windows.Forms.CheckBox
        Me.VertHoriCheckBox = New System.Windows.Forms.CheckBox
        Me.TightenCheckBox = New System.Windows.Forms.CheckBox
        Me.OKBtn = New System.Windows.Forms.Button
        Me.CancelBtn = New System.Windows.Forms.Button
        Me.DefaultBtn = New System.Windows.Forms.Button
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBox_LSize = New System.Windows.Forms.TextBox
        Me.VerticalGroupBox.SuspendLayout()
        Me.HorizontalGroupBox.SuspendLayout()
        Me.BlockGroupBox.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UnitTextBox
        '
        Me.UnitTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UnitTextBox.Location = New System.Drawing.Point(154, 225)
        Me.UnitTextBox.Name = "UnitTextBox"
        Me.UnitTextBox.Size = New System.Drawing.Size(156, 20)
        Me.UnitTextBox.TabIndex = 3
        '
        'UnitLabel
        '
        Me.UnitLabel.AutoSize = True
        Me.UnitLabel.Location = New System.Drawing.Point(18, 228)
        Me.UnitLabel.Name = "UnitLabel"
        Me.UnitLabel.Size = New System.Drawing.Size(130, 13)
        Me.UnitLabel.TabIndex = 2
        Me.UnitLabel.Text = "Rajzi egység [1/1000 mm]"
        '
        'BlockMultTextBox
        '
        Me.BlockMultTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BlockMultTextBox.Location = New System.Drawing.Point(154, 251)
        Me.BlockMultTextBox.Name = "BlockMultTextBox"
        Me.BlockMultTextBox.Size = New System.Drawing.Size(156, 20)
        Me.BlockMultTextBox.TabIndex = 5
        '
        'BlockMultLabel
        '
        Me.BlockMultLabel.AutoSize = True
        Me.BlockMultLabel.Location = New System.Drawing.Point(18, 254)
        Me.BlockMultLabel.Name = "BlockMultLabel"
        Me.BlockMultLabel.Size = New System.Drawing.Size(90, 13)
        Me.BlockMultLabel.TabIndex = 4
        Me.BlockMultLabel.Text = "Szimbólum szorzó"
        '
        'VerticalGroupBox
        '
        Me.VerticalGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VerticalGroupBox.Controls.Add(Me.VertGT3TextBox)
        Me.VerticalGroupBox.Controls.Add(Me.Vert3LTETextBox)
        Me.VerticalGroupBox.Controls.Add(Me.VertGT3Label)
        Me.VerticalGroupBox.Controls.Add(Me.VertLTE3Label)
        Me.VerticalGroupBox.Location = New System.Drawing.Point(12, 12)
        Me.VerticalGroupBox.Name = "VerticalGroupBox"
        Me.VerticalGroupBox.Size = New System.Drawing.Size(322, 75)
        Me.VerticalGroupBox.TabIndex = 0
        Me.VerticalGroupBox.TabStop = False
        Me.VerticalGroupBox.Text = "Függőleges"
        '
        'VertGT3TextBox
        '
        Me.VertGT3TextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VertGT3TextBox.Location = New System.Drawing.Point(142, 19)
        Me.VertGT3TextBox.Name = "VertGT3TextBox"
        Me.VertGT3TextBox.Size = New System.Drawing.Size(156, 20)
        Me.VertGT3TextBox.TabIndex = 1
        '
        'Vert3LTETextBox
        '
        Me.Vert3LTETextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Vert3LTETextBox.Location = New System.Drawing.Point(142, 45)
        Me.Vert3LTETextBox.Name = "Vert3LTETextBox"
        Me.Vert3LTETextBox.Size = New System.Drawing.Size(156, 20)
        Me.Vert3LTETextBox.TabIndex = 3
        '
        'VertGT3Label
        '
        Me.VertGT3Label.AutoSize = True
        Me.VertGT3Label.Location = New System.Drawing.Point(6, 22)
        Me.VertGT3Label.Name = "VertGT3Label"
        Me.VertGT3Label.Size = New System.Drawing.Size(33, 13)
        Me.VertGT3Label.TabIndex = 0
        Me.VertGT3Label.Text = "> 3 m"
        '
        'VertLTE3Label
        '
        Me.VertLTE3Label.AutoSize = True
        Me.VertLTE3Label.Location = New System.Drawing.Point(6, 48)
        Me.VertLTE3Label.Name = "VertLTE3Label"
        Me.VertLTE3Label.Size = New System.Drawing.Size(39, 13)
        Me.VertLTE3Label.TabIndex = 2
        Me.VertLTE3Label.Text = "<= 3 m"
        '
        'HorizontalGroupBox
        '
        Me.HorizontalGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HorizontalGroupBox.Controls.Add(Me.HorizGT07LTE15TextBox)
        Me.HorizontalGroupBox.Controls.Add(Me.HorizLTE07TextBox)
        Me.HorizontalGroupBox.Controls.Add(Me.HorizGT07LTE15Label)
        Me.HorizontalGroupBox.Controls.Add(Me.HorizLTE07Label)
        Me.HorizontalGroupBox.Controls.Add(Me.HorizGT3TextBox)
        Me.HorizontalGroupBox.Controls.Add(Me.HorizGT15LTE3TextBox)
        Me.HorizontalGroupBox.Controls.Add(Me.HorizGT3Label)
        Me.HorizontalGroupBox.Controls.Add(Me.HorizGT15LTE3Label)
        Me.HorizontalGroupBox.Location = New System.Drawing.Point(12, 93)
        Me.HorizontalGroupBox.Name = "HorizontalGroupBox"
        Me.HorizontalGroupBox.Size = New System.Drawing.Size(322, 126)
        Me.HorizontalGroupBox.TabIndex = 1
        Me.HorizontalGroupBox.TabStop = False
        Me.HorizontalGroupBox.Text = "Vízszintes"
        '
        'HorizGT07LTE15TextBox
        '
        Me.HorizGT07LTE15TextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HorizGT07LTE15TextBox.Location = New System.Drawing.Point(142, 71)
        Me.HorizGT07LTE15TextBox.Name = "HorizGT07LTE15TextBox"
        Me.HorizGT07LTE15TextBox.Size = New System.Drawing.Size(156, 20)
        Me.HorizGT07LTE15TextBox.TabIndex = 5
        '
        'HorizLTE07TextBox
        '
        Me.HorizLTE07TextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HorizLTE07TextBox.Location = New System.Drawing.Point(142, 100)
        Me.HorizLTE07TextBox.Name = "HorizLTE07TextBox"
        Me.HorizLTE07TextBox.Size = New System.Drawing.Size(156, 20)
        Me.HorizLTE07TextBox.TabIndex = 7
        '
        'HorizGT07LTE15Label
        '
        Me.HorizGT07LTE15Label.AutoSize = True
        Me.HorizGT07LTE15Label.Location = New System.Drawing.Point(6, 74)
        Me.HorizGT07LTE15Label.Name = "HorizGT07LTE15Label"
        Me.HorizGT07LTE15Label.Size = New System.Drawing.Size(100, 13)
        Me.HorizGT07LTE15Label.TabIndex = 4
        Me.HorizGT07LTE15Label.Text = "0,7 m < és <= 1,5 m"
        '
        'HorizLTE07Label
        '
        Me.HorizLTE07Label.AutoSize = True
        Me.HorizLTE07Label.Location = New System.Drawing.Point(6, 100)
        Me.HorizLTE07Label.Name = "HorizLTE07Label"
        Me.HorizLTE07Label.Size = New System.Drawing.Size(48, 13)
        Me.HorizLTE07Label.TabIndex = 6
        Me.HorizLTE07Label.Text = "<= 0,7 m"
        '
        'HorizGT3TextBox
        '
        Me.HorizGT3TextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HorizGT3TextBox.Location = New System.Drawing.Point(142, 19)
        Me.HorizGT3TextBox.Name = "HorizGT3TextBox"
        Me.HorizGT3TextBox.Size = New System.Drawing.Size(156, 20)
        Me.HorizGT3TextBox.TabIndex = 1
        '
        'HorizGT15LTE3TextBox
        '
        Me.HorizGT15LTE3TextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HorizGT15LTE3TextBox.Location = New System.Drawing.Point(142, 45)
        Me.HorizGT15LTE3TextBox.Name = "HorizGT15LTE3TextBox"
        Me.HorizGT15LTE3TextBox.Size = New System.Drawing.Size(156, 20)
        Me.HorizGT15LTE3TextBox.TabIndex = 3
        '
        'HorizGT3Label
        '
        Me.HorizGT3Label.AutoSize = True
        Me.HorizGT3Label.Location = New System.Drawing.Point(6, 22)
        Me.HorizGT3Label.Name = "HorizGT3Label"
        Me.HorizGT3Label.Size = New System.Drawing.Size(33, 13)
        Me.HorizGT3Label.TabIndex = 0
        Me.HorizGT3Label.Text = "> 3 m"
        '
        'HorizGT15LTE3Label
        '
        Me.HorizGT15LTE3Label.AutoSize = True
        Me.HorizGT15LTE3Label.Location = New System.Drawing.Point(6, 48)
        Me.HorizGT15LTE3Label.Name = "HorizGT15LTE3Label"
        Me.HorizGT15LTE3Label.Size = New System.Drawing.Size(91, 13)
        Me.HorizGT15LTE3Label.TabIndex = 2
        Me.HorizGT15LTE3Label.Text = "1,5 m < és <= 3 m"
        '
        'BlockGroupBox
        '
        Me.BlockGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BlockGroupBox.Controls.Add(Me.HoriHoriCheckBox)
        Me.BlockGroupBox.Controls.Add(Me.VertHoriCheckBox)
        Me.BlockGroupBox.Controls.Add(Me.TightenCheckBox)
        Me.BlockGroupBox.Location = New System.Drawing.Point(21, 308)
        Me.BlockGroupBox.Name = "BlockGroupBox"
        Me.BlockGroupBox.Size = New System.Drawing.Size(322, 86)
        Me.BlockGroupBox.TabIndex = 6
        Me.BlockGroupBox.TabStop = False
        Me.BlockGroupBox.Text = "Megjelenítendő blokkok"
        '
        'HoriHoriCheckBox
        '
        Me.HoriHoriCheckBox.Location = New System.Drawing.Point(16, 65)
        Me.HoriHoriCheckBox.Name = "HoriHoriCheckBox"
        Me.HoriHoriCheckBox.Size = New System.Drawing.Size(300, 17)
        Me.HoriHoriCheckBox.TabIndex = 3
        Me.HoriHoriCheckBox.Text = "Vízszintes-vízszintes iránytörés"
        Me.HoriHoriCheckBox.UseVisualStyleBackColor = True
        '
        'VertHoriCheckBox
        '
        Me.VertHoriCheckBox.Location = New System.Drawing.Point(16, 42)
        Me.VertHoriCheckBox.Name = "VertHoriCheckBox"
        Me.VertHoriCheckBox.Size = New System.Drawing.Size(300, 17)
        Me.VertHoriCheckBox.TabIndex = 2
        Me.VertHoriCheckBox.Text = "Függőleges-vízszintes iránytörés"
        Me.VertHoriCheckBox.UseVisualStyleBackColor = True
        '
        'TightenCheckBox
        '
        Me.TightenCheckBox.Location = New System.Drawing.Point(16, 19)
        Me.TightenCheckBox.Name = "TightenCheckBox"
        Me.TightenCheckBox.Size = New System.Drawing.Size(138, 17)
        Me.TightenCheckBox.TabIndex = 0
        Me.TightenCheckBox.Text = "Szűkítő"
        Me.TightenCheckBox.UseVisualStyleBackColor = True
        '
        'OKBtn
        '
        Me.OKBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKBtn.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKBtn.Location = New System.Drawing.Point(178, 400)
        Me.OKBtn.Name = "OKBtn"
        Me.OKBtn.Size = New System.Drawing.Size(75, 23)
        Me.OKBtn.TabIndex = 7
        Me.OKBtn.Text = "OK"
        Me.OKBtn.UseVisualStyleBackColor = True
        '
        'CancelBtn
        '
        Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Location = New System.Drawing.Point(259, 400)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(75, 23)
        Me.CancelBtn.TabIndex = 8
        Me.CancelBtn.Text = "Mégsem"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'DefaultBtn
        '
        Me.DefaultBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DefaultBtn.Location = New System.Drawing.Point(12, 400)
        Me.DefaultBtn.Name = "DefaultBtn"
        Me.DefaultBtn.Size = New System.Drawing.Size(97, 23)
        Me.DefaultBtn.TabIndex = 9
        Me.DefaultBtn.Text = "Alapértelmezés"
        Me.DefaultBtn.UseVisualStyleBackColor = True
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 281)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Letörési méret"
        '
        'TextBox_LSize
        '
        Me.TextBox_LSize.Location = New System.Drawing.Point(154, 278)
        Me.TextBox_LSize.Name = "TextBox_LSize"
        Me.TextBox_LSize.Size = New System.Drawing.Size(156, 20)
        Me.TextBox_LSize.TabIndex = 11
        '
        'IsometricPlanForm
        '
        Me.AcceptButton = Me.OKBtn
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBtn
        Me.ClientSize = New System.Drawing.Size(346, 429)
        Me.Controls.Add(Me.TextBox_LSize)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DefaultBtn)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.OKBtn)
        Me.Controls.Add(Me.BlockGroupBox)
        Me.Controls.Add(Me.HorizontalGroupBox)
        Me.Controls.Add(Me.VerticalGroupBox)
        Me.Controls.Add(Me.BlockMultTextBox)
        Me.Controls.Add(Me.BlockMultLabel)
        Me.Controls.Add(Me.UnitTextBox)
        Me.Controls.Add(Me.UnitLabel)
        Me.Name = "IsometricPlanForm"
        Me.ShowIcon = False
        Me.Text = "Izometria"
        Me.VerticalGroupBox.ResumeLayout(False)
        Me.VerticalGroupBox.PerformLayout()
        Me.HorizontalGroupBox.ResumeLayout(False)
        Me.HorizontalGroupBox.PerformLayout()
        Me.BlockGroupBox.ResumeLayout(False)
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents UnitTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UnitLabel As System.Windows.Forms.Label
    Friend WithEvents BlockMultTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BlockMultLabel As System.Windows.Forms.Label
    Friend WithEvents VerticalGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents VertGT3Label As System.Windows.Forms.Label
    Friend WithEvents VertLTE3Label As System.Windows.Forms.Label
    Friend WithEvents VertGT3TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Vert3LTETextBox As System.Windows.Forms.TextBox
    Friend WithEvents HorizontalGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents HorizGT07LTE15TextBox As System.Windows.Forms.TextBox
    Friend WithEvents HorizLTE07TextBox As System.Windows.Forms.TextBox
    Friend WithEvents HorizGT07LTE15Label As System.Windows.Forms.Label
    Friend WithEvents HorizLTE07Label As System.Windows.Forms.Label
    Friend WithEvents HorizGT3TextBox As System.Windows.Forms.TextBox
    Friend WithEvents HorizGT15LTE3TextBox As System.Windows.Forms.TextBox
    Friend WithEvents HorizGT3Label As System.Windows.Forms.Label
    Friend WithEvents HorizGT15LTE3Label As System.Windows.Forms.Label
    Friend WithEvents BlockGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents HoriHoriCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents VertHoriCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TightenCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents OKBtn As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents DefaultBtn As System.Windows.Forms.Button
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents TextBox_LSize As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
