Imports System.Windows.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfirmPage
    Inherits WeltaVex.WizardPage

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
        Me.SplitContainer = New System.Windows.Forms.SplitContainer
        Me.PreviewGroupBox = New System.Windows.Forms.GroupBox
        Me.PreviewTreeView = New System.Windows.Forms.TreeView
        Me.ProjectGroupBox = New System.Windows.Forms.GroupBox
        Me.ProjectDataGridView = New System.Windows.Forms.DataGridView
        Me.prop = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.data = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer.Panel1.SuspendLayout()
        Me.SplitContainer.Panel2.SuspendLayout()
        Me.SplitContainer.SuspendLayout()
        Me.PreviewGroupBox.SuspendLayout()
        Me.ProjectGroupBox.SuspendLayout()
        CType(Me.ProjectDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer
        '
        Me.SplitContainer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SplitContainer.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer.Name = "SplitContainer"
        Me.SplitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer.Panel1
        '
        Me.SplitContainer.Panel1.Controls.Add(Me.PreviewGroupBox)
        '
        'SplitContainer.Panel2
        '
        Me.SplitContainer.Panel2.Controls.Add(Me.ProjectGroupBox)
        Me.SplitContainer.Size = New System.Drawing.Size(361, 369)
        Me.SplitContainer.SplitterDistance = 173
        Me.SplitContainer.TabIndex = 12
        '
        'PreviewGroupBox
        '
        Me.PreviewGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.PreviewGroupBox.Controls.Add(Me.PreviewTreeView)
        Me.PreviewGroupBox.Location = New System.Drawing.Point(3, 3)
        Me.PreviewGroupBox.Name = "PreviewGroupBox"
        Me.PreviewGroupBox.Size = New System.Drawing.Size(355, 161)
        Me.PreviewGroupBox.TabIndex = 0
        Me.PreviewGroupBox.TabStop = False
        Me.PreviewGroupBox.Text = "Preview"
        '
        'PreviewTreeView
        '
        Me.PreviewTreeView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.PreviewTreeView.BackColor = System.Drawing.SystemColors.Control
        Me.PreviewTreeView.Location = New System.Drawing.Point(8, 19)
        Me.PreviewTreeView.Name = "PreviewTreeView"
        Me.PreviewTreeView.Size = New System.Drawing.Size(339, 136)
        Me.PreviewTreeView.TabIndex = 0
        '
        'ProjectGroupBox
        '
        Me.ProjectGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ProjectGroupBox.Controls.Add(Me.ProjectDataGridView)
        Me.ProjectGroupBox.Location = New System.Drawing.Point(3, 3)
        Me.ProjectGroupBox.Name = "ProjectGroupBox"
        Me.ProjectGroupBox.Size = New System.Drawing.Size(355, 186)
        Me.ProjectGroupBox.TabIndex = 1
        Me.ProjectGroupBox.TabStop = False
        Me.ProjectGroupBox.Text = "Project datas"
        '
        'ProjectDataGridView
        '
        Me.ProjectDataGridView.AllowUserToAddRows = False
        Me.ProjectDataGridView.AllowUserToDeleteRows = False
        Me.ProjectDataGridView.AllowUserToResizeRows = False
        Me.ProjectDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ProjectDataGridView.BackgroundColor = System.Drawing.SystemColors.Control
        Me.ProjectDataGridView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ProjectDataGridView.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
        Me.ProjectDataGridView.ColumnHeadersHeight = 18
        Me.ProjectDataGridView.ColumnHeadersVisible = False
        Me.ProjectDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.prop, Me.data})
        Me.ProjectDataGridView.Location = New System.Drawing.Point(8, 19)
        Me.ProjectDataGridView.MultiSelect = False
        Me.ProjectDataGridView.Name = "ProjectDataGridView"
        Me.ProjectDataGridView.ReadOnly = True
        Me.ProjectDataGridView.RowHeadersVisible = False
        Me.ProjectDataGridView.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.SystemColors.Control
        Me.ProjectDataGridView.RowTemplate.Height = 18
        Me.ProjectDataGridView.Size = New System.Drawing.Size(339, 161)
        Me.ProjectDataGridView.TabIndex = 0
        '
        'prop
        '
        Me.prop.HeaderText = "Column1"
        Me.prop.Name = "prop"
        Me.prop.ReadOnly = True
        Me.prop.Width = 170
        '
        'data
        '
        Me.data.HeaderText = "Column1"
        Me.data.Name = "data"
        Me.data.ReadOnly = True
        Me.data.Width = 150
        '
        'ConfirmPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = False
        Me.Controls.Add(Me.SplitContainer)
        Me.Name = "ConfirmPage"
        Me.Size = New System.Drawing.Size(367, 378)
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer.Panel1.ResumeLayout(False)
        Me.SplitContainer.Panel2.ResumeLayout(False)
        Me.SplitContainer.ResumeLayout(False)
        Me.PreviewGroupBox.ResumeLayout(False)
        Me.ProjectGroupBox.ResumeLayout(False)
        CType(Me.ProjectDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents PreviewGroupBox As System.Windows.Forms.GroupBox
    Protected WithEvents PreviewTreeView As System.Windows.Forms.TreeView
    Friend WithEvents ProjectGroupBox As System.Windows.Forms.GroupBox
    Protected WithEvents ProjectDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents prop As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents data As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
