<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OpeningForm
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
        Me.OpeningListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.OpeningTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.HeightTextBox = New System.Windows.Forms.TextBox()
        Me.WidthTextBox = New System.Windows.Forms.TextBox()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.UTextBox = New System.Windows.Forms.TextBox()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.OpeningRemoveButton = New System.Windows.Forms.Button()
        Me.UValueLabel = New System.Windows.Forms.Label()
        Me.AffordableULabel = New System.Windows.Forms.Label()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OpeningListView
        '
        Me.OpeningListView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.OpeningListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6})
        Me.OpeningListView.FullRowSelect = True
        Me.OpeningListView.GridLines = True
        Me.OpeningListView.Location = New System.Drawing.Point(12, 12)
        Me.OpeningListView.MultiSelect = False
        Me.OpeningListView.Name = "OpeningListView"
        Me.OpeningListView.Size = New System.Drawing.Size(662, 318)
        Me.OpeningListView.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.OpeningListView.TabIndex = 0
        Me.OpeningListView.UseCompatibleStateImageBehavior = False
        Me.OpeningListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = ""
        Me.ColumnHeader1.Width = 30
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Name"
        Me.ColumnHeader2.Width = 160
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Width mm"
        Me.ColumnHeader3.Width = 83
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Height mm"
        Me.ColumnHeader4.Width = 89
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "U [W/m2K]"
        Me.ColumnHeader5.Width = 89
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Type"
        Me.ColumnHeader6.Width = 170
        '
        'OpeningTypeComboBox
        '
        Me.OpeningTypeComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OpeningTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OpeningTypeComboBox.Enabled = False
        Me.OpeningTypeComboBox.FormattingEnabled = True
        Me.OpeningTypeComboBox.Location = New System.Drawing.Point(471, 350)
        Me.OpeningTypeComboBox.Name = "OpeningTypeComboBox"
        Me.OpeningTypeComboBox.Size = New System.Drawing.Size(203, 21)
        Me.OpeningTypeComboBox.TabIndex = 5
        '
        'HeightTextBox
        '
        Me.HeightTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.HeightTextBox.Enabled = False
        Me.HeightTextBox.Location = New System.Drawing.Point(293, 350)
        Me.HeightTextBox.Name = "HeightTextBox"
        Me.HeightTextBox.Size = New System.Drawing.Size(89, 20)
        Me.HeightTextBox.TabIndex = 3
        '
        'WidthTextBox
        '
        Me.WidthTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.WidthTextBox.Enabled = False
        Me.WidthTextBox.Location = New System.Drawing.Point(204, 350)
        Me.WidthTextBox.Name = "WidthTextBox"
        Me.WidthTextBox.Size = New System.Drawing.Size(89, 20)
        Me.WidthTextBox.TabIndex = 2
        '
        'NameTextBox
        '
        Me.NameTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.NameTextBox.Enabled = False
        Me.NameTextBox.Location = New System.Drawing.Point(12, 350)
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(192, 20)
        Me.NameTextBox.TabIndex = 1
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'UTextBox
        '
        Me.UTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.UTextBox.Enabled = False
        Me.UTextBox.Location = New System.Drawing.Point(382, 350)
        Me.UTextBox.Name = "UTextBox"
        Me.UTextBox.Size = New System.Drawing.Size(89, 20)
        Me.UTextBox.TabIndex = 4
        '
        'AddButton
        '
        Me.AddButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AddButton.Location = New System.Drawing.Point(12, 404)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(78, 24)
        Me.AddButton.TabIndex = 6
        Me.AddButton.Text = "Add"
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'CancelBtn
        '
        Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Location = New System.Drawing.Point(552, 404)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(78, 24)
        Me.CancelBtn.TabIndex = 9
        Me.CancelBtn.Text = "Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(460, 404)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(78, 24)
        Me.OKButton.TabIndex = 8
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'OpeningRemoveButton
        '
        Me.OpeningRemoveButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.OpeningRemoveButton.Enabled = False
        Me.OpeningRemoveButton.Location = New System.Drawing.Point(96, 404)
        Me.OpeningRemoveButton.Name = "OpeningRemoveButton"
        Me.OpeningRemoveButton.Size = New System.Drawing.Size(78, 24)
        Me.OpeningRemoveButton.TabIndex = 7
        Me.OpeningRemoveButton.Text = "Remove"
        Me.OpeningRemoveButton.UseVisualStyleBackColor = True
        '
        'UValueLabel
        '
        Me.UValueLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UValueLabel.AutoSize = True
        Me.UValueLabel.Location = New System.Drawing.Point(560, 374)
        Me.UValueLabel.Name = "UValueLabel"
        Me.UValueLabel.Size = New System.Drawing.Size(42, 13)
        Me.UValueLabel.TabIndex = 0
        Me.UValueLabel.Text = "UValue"
        '
        'AffordableULabel
        '
        Me.AffordableULabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AffordableULabel.AutoSize = True
        Me.AffordableULabel.Location = New System.Drawing.Point(475, 374)
        Me.AffordableULabel.Name = "AffordableULabel"
        Me.AffordableULabel.Size = New System.Drawing.Size(69, 13)
        Me.AffordableULabel.TabIndex = 1
        Me.AffordableULabel.Text = "Affordable U:"
        '
        'OpeningForm
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(726, 448)
        Me.Controls.Add(Me.UValueLabel)
        Me.Controls.Add(Me.AffordableULabel)
        Me.Controls.Add(Me.OpeningRemoveButton)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.AddButton)
        Me.Controls.Add(Me.UTextBox)
        Me.Controls.Add(Me.NameTextBox)
        Me.Controls.Add(Me.WidthTextBox)
        Me.Controls.Add(Me.HeightTextBox)
        Me.Controls.Add(Me.OpeningTypeComboBox)
        Me.Controls.Add(Me.OpeningListView)
        Me.Name = "OpeningForm"
        Me.ShowIcon = False
        Me.Text = "OpeningForm"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OpeningListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents OpeningTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents HeightTextBox As System.Windows.Forms.TextBox
    Friend WithEvents WidthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents UTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents OpeningRemoveButton As System.Windows.Forms.Button
    Friend WithEvents UValueLabel As System.Windows.Forms.Label
    Friend WithEvents AffordableULabel As System.Windows.Forms.Label
End Class
