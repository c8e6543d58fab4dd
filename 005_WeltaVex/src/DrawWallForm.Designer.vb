<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DrawWallForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.WallListView = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.LaminatedColumnHeader = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.SitingColumnHeader = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.InnerColumnHeader = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.BesideColumnHeader = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.OpeningsColumnHeader = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.FloorHeightColumnHeader = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.InclinationColumnHeader = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.DrawButton = New System.Windows.Forms.Button
        Me.EndButton = New System.Windows.Forms.Button
        Me.CancelBtn = New System.Windows.Forms.Button
        Me.ArcCheckBox = New System.Windows.Forms.CheckBox
        Me.BackButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'WallListView
        '
        Me.WallListView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WallListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.LaminatedColumnHeader, Me.SitingColumnHeader, Me.InnerColumnHeader, Me.BesideColumnHeader, Me.OpeningsColumnHeader, Me.FloorHeightColumnHeader, Me.InclinationColumnHeader})
        Me.WallListView.FullRowSelect = True
        Me.WallListView.GridLines = True
        Me.WallListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.WallListView.HideSelection = False
        Me.WallListView.Location = New System.Drawing.Point(12, 12)
        Me.WallListView.MultiSelect = False
        Me.WallListView.Name = "WallListView"
        Me.WallListView.Size = New System.Drawing.Size(799, 137)
        Me.WallListView.TabIndex = 0
        Me.WallListView.UseCompatibleStateImageBehavior = False
        Me.WallListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = ""
        Me.ColumnHeader1.Width = 20
        '
        'LaminatedColumnHeader
        '
        Me.LaminatedColumnHeader.Text = "Laminated structure"
        Me.LaminatedColumnHeader.Width = 257
        '
        'SitingColumnHeader
        '
        Me.SitingColumnHeader.Text = "Siteing"
        Me.SitingColumnHeader.Width = 80
        '
        'InnerColumnHeader
        '
        Me.InnerColumnHeader.Text = "Inner"
        Me.InnerColumnHeader.Width = 50
        '
        'BesideColumnHeader
        '
        Me.BesideColumnHeader.Text = "Beside °C"
        Me.BesideColumnHeader.Width = 80
        '
        'OpeningsColumnHeader
        '
        Me.OpeningsColumnHeader.Text = "Openings"
        Me.OpeningsColumnHeader.Width = 100
        '
        'FloorHeightColumnHeader
        '
        Me.FloorHeightColumnHeader.Text = "FloorHeigt [mm]"
        Me.FloorHeightColumnHeader.Width = 99
        '
        'InclinationColumnHeader
        '
        Me.InclinationColumnHeader.Text = "Inclination"
        Me.InclinationColumnHeader.Width = 103
        '
        'DrawButton
        '
        Me.DrawButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DrawButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.DrawButton.Enabled = False
        Me.DrawButton.Location = New System.Drawing.Point(492, 165)
        Me.DrawButton.Name = "DrawButton"
        Me.DrawButton.Size = New System.Drawing.Size(75, 23)
        Me.DrawButton.TabIndex = 2
        Me.DrawButton.Text = "Draw"
        Me.DrawButton.UseVisualStyleBackColor = True
        '
        'EndButton
        '
        Me.EndButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EndButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.EndButton.Enabled = False
        Me.EndButton.Location = New System.Drawing.Point(573, 165)
        Me.EndButton.Name = "EndButton"
        Me.EndButton.Size = New System.Drawing.Size(75, 23)
        Me.EndButton.TabIndex = 3
        Me.EndButton.Text = "End"
        Me.EndButton.UseVisualStyleBackColor = True
        '
        'CancelBtn
        '
        Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Location = New System.Drawing.Point(655, 165)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(75, 23)
        Me.CancelBtn.TabIndex = 4
        Me.CancelBtn.Text = "Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'ArcCheckBox
        '
        Me.ArcCheckBox.AutoSize = True
        Me.ArcCheckBox.Location = New System.Drawing.Point(12, 155)
        Me.ArcCheckBox.Name = "ArcCheckBox"
        Me.ArcCheckBox.Size = New System.Drawing.Size(42, 17)
        Me.ArcCheckBox.TabIndex = 1
        Me.ArcCheckBox.Text = "Arc"
        Me.ArcCheckBox.UseVisualStyleBackColor = True
        '
        'BackButton
        '
        Me.BackButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BackButton.DialogResult = System.Windows.Forms.DialogResult.Retry
        Me.BackButton.Location = New System.Drawing.Point(736, 165)
        Me.BackButton.Name = "BackButton"
        Me.BackButton.Size = New System.Drawing.Size(75, 23)
        Me.BackButton.TabIndex = 5
        Me.BackButton.Text = "Back"
        Me.BackButton.UseVisualStyleBackColor = True
        '
        'DrawWallForm
        '
        Me.AcceptButton = Me.EndButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBtn
        Me.ClientSize = New System.Drawing.Size(823, 200)
        Me.Controls.Add(Me.BackButton)
        Me.Controls.Add(Me.ArcCheckBox)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.EndButton)
        Me.Controls.Add(Me.DrawButton)
        Me.Controls.Add(Me.WallListView)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "DrawWallForm"
        Me.Text = "DrawWallForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents WallListView As System.Windows.Forms.ListView
    Friend WithEvents DrawButton As System.Windows.Forms.Button
    Friend WithEvents EndButton As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents ArcCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents LaminatedColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents SitingColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents InnerColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents BesideColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents OpeningsColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents BackButton As System.Windows.Forms.Button
    Friend WithEvents FloorHeightColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents InclinationColumnHeader As System.Windows.Forms.ColumnHeader

End Class
