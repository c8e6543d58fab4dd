<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StructureUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.DeleteButton = New System.Windows.Forms.Button()
        Me.InnerPartLabel = New System.Windows.Forms.Label()
        Me.OuterPartLabel = New System.Windows.Forms.Label()
        Me.DescriptionTextBox = New System.Windows.Forms.TextBox()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.AdjustmentTextBox = New System.Windows.Forms.TextBox()
        Me.AdjustmentLabel = New System.Windows.Forms.Label()
        Me.TypeComboBox = New System.Windows.Forms.ComboBox()
        Me.PartsLabel = New System.Windows.Forms.Label()
        Me.TypeLabel = New System.Windows.Forms.Label()
        Me.PartListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader9 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader10 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.LaminatedListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.DownButton = New System.Windows.Forms.Button()
        Me.UpButton = New System.Windows.Forms.Button()
        Me.PartDeleteButton = New System.Windows.Forms.Button()
        Me.UTextBox = New System.Windows.Forms.TextBox()
        Me.ULabel = New System.Windows.Forms.Label()
        Me.StoreButton = New System.Windows.Forms.Button()
        Me.NameComboBox = New System.Windows.Forms.ComboBox()
        Me.LaminatedMainGroupComboBox = New System.Windows.Forms.ComboBox()
        Me.LaminatedGroupComboBox = New System.Windows.Forms.ComboBox()
        Me.AffordableULabel = New System.Windows.Forms.Label()
        Me.UValueLabel = New System.Windows.Forms.Label()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ThermalResUnitLabel = New System.Windows.Forms.Label()
        Me.NewButton = New System.Windows.Forms.Button()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DeleteButton
        '
        Me.DeleteButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeleteButton.Enabled = False
        Me.DeleteButton.Location = New System.Drawing.Point(548, 1)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(60, 23)
        Me.DeleteButton.TabIndex = 2
        Me.DeleteButton.Text = "Delete"
        Me.DeleteButton.UseVisualStyleBackColor = True
        '
        'InnerPartLabel
        '
        Me.InnerPartLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.InnerPartLabel.AutoSize = True
        Me.InnerPartLabel.Location = New System.Drawing.Point(3, 319)
        Me.InnerPartLabel.Name = "InnerPartLabel"
        Me.InnerPartLabel.Size = New System.Drawing.Size(52, 13)
        Me.InnerPartLabel.TabIndex = 10
        Me.InnerPartLabel.Text = "Inner part"
        '
        'OuterPartLabel
        '
        Me.OuterPartLabel.AutoSize = True
        Me.OuterPartLabel.Location = New System.Drawing.Point(3, 35)
        Me.OuterPartLabel.Name = "OuterPartLabel"
        Me.OuterPartLabel.Size = New System.Drawing.Size(54, 13)
        Me.OuterPartLabel.TabIndex = 3
        Me.OuterPartLabel.Text = "Outer part"
        '
        'DescriptionTextBox
        '
        Me.DescriptionTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescriptionTextBox.Location = New System.Drawing.Point(94, 376)
        Me.DescriptionTextBox.Name = "DescriptionTextBox"
        Me.DescriptionTextBox.Size = New System.Drawing.Size(624, 20)
        Me.DescriptionTextBox.TabIndex = 18
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DescriptionLabel.AutoSize = True
        Me.DescriptionLabel.Location = New System.Drawing.Point(3, 379)
        Me.DescriptionLabel.Name = "DescriptionLabel"
        Me.DescriptionLabel.Size = New System.Drawing.Size(63, 13)
        Me.DescriptionLabel.TabIndex = 17
        Me.DescriptionLabel.Text = "Description:"
        '
        'AdjustmentTextBox
        '
        Me.AdjustmentTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AdjustmentTextBox.Location = New System.Drawing.Point(94, 350)
        Me.AdjustmentTextBox.Name = "AdjustmentTextBox"
        Me.AdjustmentTextBox.Size = New System.Drawing.Size(55, 20)
        Me.AdjustmentTextBox.TabIndex = 12
        '
        'AdjustmentLabel
        '
        Me.AdjustmentLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AdjustmentLabel.AutoSize = True
        Me.AdjustmentLabel.Location = New System.Drawing.Point(3, 353)
        Me.AdjustmentLabel.Name = "AdjustmentLabel"
        Me.AdjustmentLabel.Size = New System.Drawing.Size(73, 13)
        Me.AdjustmentLabel.TabIndex = 11
        Me.AdjustmentLabel.Text = "Adjustment %:"
        '
        'TypeComboBox
        '
        Me.TypeComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TypeComboBox.FormattingEnabled = True
        Me.TypeComboBox.Location = New System.Drawing.Point(191, 350)
        Me.TypeComboBox.Name = "TypeComboBox"
        Me.TypeComboBox.Size = New System.Drawing.Size(207, 21)
        Me.TypeComboBox.TabIndex = 14
        '
        'PartsLabel
        '
        Me.PartsLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PartsLabel.AutoSize = True
        Me.PartsLabel.Location = New System.Drawing.Point(413, 35)
        Me.PartsLabel.Name = "PartsLabel"
        Me.PartsLabel.Size = New System.Drawing.Size(34, 13)
        Me.PartsLabel.TabIndex = 5
        Me.PartsLabel.Text = "Parts:"
        '
        'TypeLabel
        '
        Me.TypeLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TypeLabel.AutoSize = True
        Me.TypeLabel.Location = New System.Drawing.Point(154, 353)
        Me.TypeLabel.Name = "TypeLabel"
        Me.TypeLabel.Size = New System.Drawing.Size(34, 13)
        Me.TypeLabel.TabIndex = 13
        Me.TypeLabel.Text = "Type:"
        '
        'PartListView
        '
        Me.PartListView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PartListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader9, Me.ColumnHeader10})
        Me.PartListView.FullRowSelect = True
        Me.PartListView.GridLines = True
        Me.PartListView.Location = New System.Drawing.Point(416, 107)
        Me.PartListView.MultiSelect = False
        Me.PartListView.Name = "PartListView"
        Me.PartListView.Size = New System.Drawing.Size(302, 206)
        Me.PartListView.TabIndex = 6
        Me.PartListView.UseCompatibleStateImageBehavior = False
        Me.PartListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Name"
        Me.ColumnHeader4.Width = 186
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Thickness"
        Me.ColumnHeader5.Width = 0
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "id"
        Me.ColumnHeader6.Width = 0
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "ThermalFact"
        Me.ColumnHeader9.Width = 110
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = ""
        Me.ColumnHeader10.Width = 0
        '
        'LaminatedListView
        '
        Me.LaminatedListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LaminatedListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader7, Me.ColumnHeader8})
        Me.LaminatedListView.FullRowSelect = True
        Me.LaminatedListView.GridLines = True
        Me.LaminatedListView.Location = New System.Drawing.Point(6, 52)
        Me.LaminatedListView.MultiSelect = False
        Me.LaminatedListView.Name = "LaminatedListView"
        Me.LaminatedListView.Size = New System.Drawing.Size(392, 261)
        Me.LaminatedListView.TabIndex = 4
        Me.LaminatedListView.UseCompatibleStateImageBehavior = False
        Me.LaminatedListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = ""
        Me.ColumnHeader1.Width = 30
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Name"
        Me.ColumnHeader2.Width = 153
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Thickness [mm]"
        Me.ColumnHeader3.Width = 91
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "id"
        Me.ColumnHeader7.Width = 0
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "lambda"
        Me.ColumnHeader8.Width = 110
        '
        'DownButton
        '
        Me.DownButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DownButton.Enabled = False
        Me.DownButton.Location = New System.Drawing.Point(287, 319)
        Me.DownButton.Name = "DownButton"
        Me.DownButton.Size = New System.Drawing.Size(44, 23)
        Me.DownButton.TabIndex = 8
        Me.DownButton.Text = "Down"
        Me.DownButton.UseVisualStyleBackColor = True
        '
        'UpButton
        '
        Me.UpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UpButton.Enabled = False
        Me.UpButton.Location = New System.Drawing.Point(237, 319)
        Me.UpButton.Name = "UpButton"
        Me.UpButton.Size = New System.Drawing.Size(44, 23)
        Me.UpButton.TabIndex = 7
        Me.UpButton.Text = "Up"
        Me.UpButton.UseVisualStyleBackColor = True
        '
        'PartDeleteButton
        '
        Me.PartDeleteButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PartDeleteButton.Enabled = False
        Me.PartDeleteButton.Location = New System.Drawing.Point(345, 319)
        Me.PartDeleteButton.Name = "PartDeleteButton"
        Me.PartDeleteButton.Size = New System.Drawing.Size(53, 23)
        Me.PartDeleteButton.TabIndex = 9
        Me.PartDeleteButton.Text = "Delete"
        Me.PartDeleteButton.UseVisualStyleBackColor = True
        '
        'UTextBox
        '
        Me.UTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UTextBox.Location = New System.Drawing.Point(609, 350)
        Me.UTextBox.Name = "UTextBox"
        Me.UTextBox.Size = New System.Drawing.Size(61, 20)
        Me.UTextBox.TabIndex = 16
        '
        'ULabel
        '
        Me.ULabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ULabel.AutoSize = True
        Me.ULabel.Location = New System.Drawing.Point(585, 354)
        Me.ULabel.Name = "ULabel"
        Me.ULabel.Size = New System.Drawing.Size(18, 13)
        Me.ULabel.TabIndex = 15
        Me.ULabel.Text = "U:"
        '
        'StoreButton
        '
        Me.StoreButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StoreButton.Enabled = False
        Me.StoreButton.Location = New System.Drawing.Point(416, 1)
        Me.StoreButton.Name = "StoreButton"
        Me.StoreButton.Size = New System.Drawing.Size(60, 23)
        Me.StoreButton.TabIndex = 1
        Me.StoreButton.Text = "Store"
        Me.StoreButton.UseVisualStyleBackColor = True
        '
        'NameComboBox
        '
        Me.NameComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NameComboBox.FormattingEnabled = True
        Me.NameComboBox.Location = New System.Drawing.Point(3, 3)
        Me.NameComboBox.Name = "NameComboBox"
        Me.NameComboBox.Size = New System.Drawing.Size(395, 21)
        Me.NameComboBox.TabIndex = 0
        '
        'LaminatedMainGroupComboBox
        '
        Me.LaminatedMainGroupComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LaminatedMainGroupComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LaminatedMainGroupComboBox.FormattingEnabled = True
        Me.LaminatedMainGroupComboBox.Location = New System.Drawing.Point(416, 52)
        Me.LaminatedMainGroupComboBox.Name = "LaminatedMainGroupComboBox"
        Me.LaminatedMainGroupComboBox.Size = New System.Drawing.Size(301, 21)
        Me.LaminatedMainGroupComboBox.TabIndex = 19
        '
        'LaminatedGroupComboBox
        '
        Me.LaminatedGroupComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LaminatedGroupComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LaminatedGroupComboBox.FormattingEnabled = True
        Me.LaminatedGroupComboBox.Location = New System.Drawing.Point(416, 79)
        Me.LaminatedGroupComboBox.Name = "LaminatedGroupComboBox"
        Me.LaminatedGroupComboBox.Size = New System.Drawing.Size(301, 21)
        Me.LaminatedGroupComboBox.TabIndex = 20
        '
        'AffordableULabel
        '
        Me.AffordableULabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AffordableULabel.AutoSize = True
        Me.AffordableULabel.Location = New System.Drawing.Point(451, 354)
        Me.AffordableULabel.Name = "AffordableULabel"
        Me.AffordableULabel.Size = New System.Drawing.Size(69, 13)
        Me.AffordableULabel.TabIndex = 21
        Me.AffordableULabel.Text = "Affordable U:"
        '
        'UValueLabel
        '
        Me.UValueLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UValueLabel.AutoSize = True
        Me.UValueLabel.Location = New System.Drawing.Point(534, 354)
        Me.UValueLabel.Name = "UValueLabel"
        Me.UValueLabel.Size = New System.Drawing.Size(42, 13)
        Me.UValueLabel.TabIndex = 22
        Me.UValueLabel.Text = "UValue"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'ThermalResUnitLabel
        '
        Me.ThermalResUnitLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ThermalResUnitLabel.AutoSize = True
        Me.ThermalResUnitLabel.Location = New System.Drawing.Point(676, 354)
        Me.ThermalResUnitLabel.Name = "ThermalResUnitLabel"
        Me.ThermalResUnitLabel.Size = New System.Drawing.Size(38, 13)
        Me.ThermalResUnitLabel.TabIndex = 23
        Me.ThermalResUnitLabel.Text = "W/mK"
        '
        'NewButton
        '
        Me.NewButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewButton.Location = New System.Drawing.Point(482, 1)
        Me.NewButton.Name = "NewButton"
        Me.NewButton.Size = New System.Drawing.Size(60, 23)
        Me.NewButton.TabIndex = 24
        Me.NewButton.Text = "New"
        Me.NewButton.UseVisualStyleBackColor = True
        '
        'StructureUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.NewButton)
        Me.Controls.Add(Me.ThermalResUnitLabel)
        Me.Controls.Add(Me.UValueLabel)
        Me.Controls.Add(Me.AffordableULabel)
        Me.Controls.Add(Me.LaminatedGroupComboBox)
        Me.Controls.Add(Me.LaminatedMainGroupComboBox)
        Me.Controls.Add(Me.DeleteButton)
        Me.Controls.Add(Me.InnerPartLabel)
        Me.Controls.Add(Me.OuterPartLabel)
        Me.Controls.Add(Me.DescriptionTextBox)
        Me.Controls.Add(Me.DescriptionLabel)
        Me.Controls.Add(Me.AdjustmentTextBox)
        Me.Controls.Add(Me.AdjustmentLabel)
        Me.Controls.Add(Me.TypeComboBox)
        Me.Controls.Add(Me.PartsLabel)
        Me.Controls.Add(Me.TypeLabel)
        Me.Controls.Add(Me.PartListView)
        Me.Controls.Add(Me.LaminatedListView)
        Me.Controls.Add(Me.DownButton)
        Me.Controls.Add(Me.UpButton)
        Me.Controls.Add(Me.PartDeleteButton)
        Me.Controls.Add(Me.UTextBox)
        Me.Controls.Add(Me.ULabel)
        Me.Controls.Add(Me.StoreButton)
        Me.Controls.Add(Me.NameComboBox)
        Me.Name = "StructureUserControl"
        Me.Size = New System.Drawing.Size(733, 396)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DeleteButton As System.Windows.Forms.Button
    Friend WithEvents InnerPartLabel As System.Windows.Forms.Label
    Friend WithEvents OuterPartLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents AdjustmentTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AdjustmentLabel As System.Windows.Forms.Label
    Friend WithEvents TypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents PartsLabel As System.Windows.Forms.Label
    Friend WithEvents TypeLabel As System.Windows.Forms.Label
    Friend WithEvents PartListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents LaminatedListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents DownButton As System.Windows.Forms.Button
    Friend WithEvents UpButton As System.Windows.Forms.Button
    Friend WithEvents PartDeleteButton As System.Windows.Forms.Button
    Friend WithEvents UTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ULabel As System.Windows.Forms.Label
    Friend WithEvents StoreButton As System.Windows.Forms.Button
    Friend WithEvents NameComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents LaminatedMainGroupComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents LaminatedGroupComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents AffordableULabel As System.Windows.Forms.Label
    Friend WithEvents UValueLabel As System.Windows.Forms.Label
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents ThermalResUnitLabel As System.Windows.Forms.Label
    Friend WithEvents NewButton As System.Windows.Forms.Button

End Class
