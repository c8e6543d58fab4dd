<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LevelHeights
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
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.LevelColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StartColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EndColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DiameterComboBox = New System.Windows.Forms.ComboBox()
        Me.DiameterLabel = New System.Windows.Forms.Label()
        Me.SystemComboBox = New System.Windows.Forms.ComboBox()
        Me.SystemLabel = New System.Windows.Forms.Label()
        Me.FamilyComboBox = New System.Windows.Forms.ComboBox()
        Me.FamilyLabel = New System.Windows.Forms.Label()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.OKBtn = New System.Windows.Forms.Button()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LevelColumn, Me.StartColumn, Me.EndColumn, Me.Column4})
        Me.DataGridView1.Location = New System.Drawing.Point(22, 93)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(566, 359)
        Me.DataGridView1.TabIndex = 6
        '
        'LevelColumn
        '
        Me.LevelColumn.HeaderText = "Floor"
        Me.LevelColumn.MinimumWidth = 20
        Me.LevelColumn.Name = "LevelColumn"
        Me.LevelColumn.ReadOnly = True
        Me.LevelColumn.Width = 250
        '
        'StartColumn
        '
        Me.StartColumn.HeaderText = "Start"
        Me.StartColumn.Name = "StartColumn"
        Me.StartColumn.Width = 80
        '
        'EndColumn
        '
        Me.EndColumn.HeaderText = "End"
        Me.EndColumn.Name = "EndColumn"
        Me.EndColumn.Width = 80
        '
        'Column4
        '
        Me.Column4.HeaderText = "Height"
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.Width = 80
        '
        'DiameterComboBox
        '
        Me.DiameterComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DiameterComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DiameterComboBox.FormattingEnabled = True
        Me.DiameterComboBox.Location = New System.Drawing.Point(100, 39)
        Me.DiameterComboBox.Name = "DiameterComboBox"
        Me.DiameterComboBox.Size = New System.Drawing.Size(278, 21)
        Me.DiameterComboBox.TabIndex = 1
        '
        'DiameterLabel
        '
        Me.DiameterLabel.AutoSize = True
        Me.DiameterLabel.Location = New System.Drawing.Point(19, 42)
        Me.DiameterLabel.Name = "DiameterLabel"
        Me.DiameterLabel.Size = New System.Drawing.Size(49, 13)
        Me.DiameterLabel.TabIndex = 3
        Me.DiameterLabel.Text = "Diameter"
        '
        'SystemComboBox
        '
        Me.SystemComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SystemComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SystemComboBox.FormattingEnabled = True
        Me.SystemComboBox.Location = New System.Drawing.Point(100, 66)
        Me.SystemComboBox.Name = "SystemComboBox"
        Me.SystemComboBox.Size = New System.Drawing.Size(278, 21)
        Me.SystemComboBox.TabIndex = 5
        '
        'SystemLabel
        '
        Me.SystemLabel.AutoSize = True
        Me.SystemLabel.Location = New System.Drawing.Point(19, 69)
        Me.SystemLabel.Name = "SystemLabel"
        Me.SystemLabel.Size = New System.Drawing.Size(41, 13)
        Me.SystemLabel.TabIndex = 6
        Me.SystemLabel.Text = "System"
        '
        'FamilyComboBox
        '
        Me.FamilyComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FamilyComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FamilyComboBox.FormattingEnabled = True
        Me.FamilyComboBox.Location = New System.Drawing.Point(100, 12)
        Me.FamilyComboBox.Name = "FamilyComboBox"
        Me.FamilyComboBox.Size = New System.Drawing.Size(278, 21)
        Me.FamilyComboBox.TabIndex = 3
        '
        'FamilyLabel
        '
        Me.FamilyLabel.AutoSize = True
        Me.FamilyLabel.Location = New System.Drawing.Point(19, 15)
        Me.FamilyLabel.Name = "FamilyLabel"
        Me.FamilyLabel.Size = New System.Drawing.Size(36, 13)
        Me.FamilyLabel.TabIndex = 7
        Me.FamilyLabel.Text = "Family"
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'CancelBtn
        '
        Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Location = New System.Drawing.Point(513, 471)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(75, 23)
        Me.CancelBtn.TabIndex = 2
        Me.CancelBtn.Text = "Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'OKBtn
        '
        Me.OKBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKBtn.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKBtn.Location = New System.Drawing.Point(432, 471)
        Me.OKBtn.Name = "OKBtn"
        Me.OKBtn.Size = New System.Drawing.Size(75, 23)
        Me.OKBtn.TabIndex = 1
        Me.OKBtn.Text = "OK"
        Me.OKBtn.UseVisualStyleBackColor = True
        '
        'LevelHeights
        '
        Me.AcceptButton = Me.OKBtn
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBtn
        Me.ClientSize = New System.Drawing.Size(614, 506)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.OKBtn)
        Me.Controls.Add(Me.DiameterComboBox)
        Me.Controls.Add(Me.DiameterLabel)
        Me.Controls.Add(Me.SystemComboBox)
        Me.Controls.Add(Me.SystemLabel)
        Me.Controls.Add(Me.FamilyComboBox)
        Me.Controls.Add(Me.FamilyLabel)
        Me.Controls.Add(Me.DataGridView1)
        Me.Name = "LevelHeights"
        Me.ShowIcon = False
        Me.Text = "LevelHeights"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents DiameterComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DiameterLabel As System.Windows.Forms.Label
    Friend WithEvents SystemComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SystemLabel As System.Windows.Forms.Label
    Friend WithEvents FamilyComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FamilyLabel As System.Windows.Forms.Label
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Protected Friend WithEvents OKBtn As System.Windows.Forms.Button
    Protected Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents LevelColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StartColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents EndColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
