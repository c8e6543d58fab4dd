<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProjectManUserControl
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProjectManUserControl))
        Me.ComboBox = New System.Windows.Forms.ComboBox()
        Me.SplitContainer = New System.Windows.Forms.SplitContainer()
        Me.ProjectElementsGroupBox = New System.Windows.Forms.GroupBox()
        Me.ProjectElementsTreeView = New System.Windows.Forms.TreeView()
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.DetailsGroupBox = New System.Windows.Forms.GroupBox()
        Me.DetailsTextBox = New System.Windows.Forms.TextBox()
        Me.OpenDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SheetContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenReadonlyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RootContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TransformToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewSubsetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewSheetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddSheetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SubsetContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.NewSubsetToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewSheetToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddSheetToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AllFloorsContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EditFloorsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConnectFloorsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FloorContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.NewSheetToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddSheetToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AllDocsContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SplitContainer.Panel1.SuspendLayout()
        Me.SplitContainer.Panel2.SuspendLayout()
        Me.SplitContainer.SuspendLayout()
        Me.ProjectElementsGroupBox.SuspendLayout()
        Me.DetailsGroupBox.SuspendLayout()
        Me.SheetContextMenuStrip.SuspendLayout()
        Me.RootContextMenuStrip.SuspendLayout()
        Me.SubsetContextMenuStrip.SuspendLayout()
        Me.AllFloorsContextMenuStrip.SuspendLayout()
        Me.FloorContextMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'ComboBox
        '
        Me.ComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox.FormattingEnabled = True
        Me.ComboBox.Location = New System.Drawing.Point(3, 3)
        Me.ComboBox.Name = "ComboBox"
        Me.ComboBox.Size = New System.Drawing.Size(297, 21)
        Me.ComboBox.TabIndex = 0
        '
        'SplitContainer
        '
        Me.SplitContainer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer.Location = New System.Drawing.Point(3, 30)
        Me.SplitContainer.Name = "SplitContainer"
        Me.SplitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer.Panel1
        '
        Me.SplitContainer.Panel1.Controls.Add(Me.ProjectElementsGroupBox)
        '
        'SplitContainer.Panel2
        '
        Me.SplitContainer.Panel2.Controls.Add(Me.DetailsGroupBox)
        Me.SplitContainer.Size = New System.Drawing.Size(297, 389)
        Me.SplitContainer.SplitterDistance = 166
        Me.SplitContainer.TabIndex = 1
        '
        'ProjectElementsGroupBox
        '
        Me.ProjectElementsGroupBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProjectElementsGroupBox.Controls.Add(Me.ProjectElementsTreeView)
        Me.ProjectElementsGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.ProjectElementsGroupBox.Name = "ProjectElementsGroupBox"
        Me.ProjectElementsGroupBox.Size = New System.Drawing.Size(297, 163)
        Me.ProjectElementsGroupBox.TabIndex = 0
        Me.ProjectElementsGroupBox.TabStop = False
        Me.ProjectElementsGroupBox.Text = "Project elements"
        '
        'ProjectElementsTreeView
        '
        Me.ProjectElementsTreeView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProjectElementsTreeView.HideSelection = False
        Me.ProjectElementsTreeView.ImageIndex = 0
        Me.ProjectElementsTreeView.ImageList = Me.ImageList
        Me.ProjectElementsTreeView.Location = New System.Drawing.Point(0, 19)
        Me.ProjectElementsTreeView.Name = "ProjectElementsTreeView"
        Me.ProjectElementsTreeView.SelectedImageIndex = 0
        Me.ProjectElementsTreeView.Size = New System.Drawing.Size(297, 144)
        Me.ProjectElementsTreeView.TabIndex = 0
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList.Images.SetKeyName(0, "proj.bmp")
        Me.ImageList.Images.SetKeyName(1, "floor.bmp")
        Me.ImageList.Images.SetKeyName(2, "floors.bmp")
        Me.ImageList.Images.SetKeyName(3, "ss.bmp")
        Me.ImageList.Images.SetKeyName(4, "s.bmp")
        '
        'DetailsGroupBox
        '
        Me.DetailsGroupBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DetailsGroupBox.Controls.Add(Me.DetailsTextBox)
        Me.DetailsGroupBox.Location = New System.Drawing.Point(0, -1)
        Me.DetailsGroupBox.Name = "DetailsGroupBox"
        Me.DetailsGroupBox.Size = New System.Drawing.Size(297, 192)
        Me.DetailsGroupBox.TabIndex = 1
        Me.DetailsGroupBox.TabStop = False
        Me.DetailsGroupBox.Text = "Details"
        '
        'DetailsTextBox
        '
        Me.DetailsTextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DetailsTextBox.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.DetailsTextBox.Location = New System.Drawing.Point(0, 19)
        Me.DetailsTextBox.Multiline = True
        Me.DetailsTextBox.Name = "DetailsTextBox"
        Me.DetailsTextBox.ReadOnly = True
        Me.DetailsTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DetailsTextBox.Size = New System.Drawing.Size(297, 179)
        Me.DetailsTextBox.TabIndex = 0
        '
        'OpenDialog
        '
        Me.OpenDialog.FileName = "OpenFileDialog1"
        '
        'SheetContextMenuStrip
        '
        Me.SheetContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenToolStripMenuItem, Me.OpenReadonlyToolStripMenuItem, Me.RenameToolStripMenuItem, Me.RemoveToolStripMenuItem})
        Me.SheetContextMenuStrip.Name = "SheetContextMenuStrip"
        Me.SheetContextMenuStrip.Size = New System.Drawing.Size(161, 92)
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.OpenToolStripMenuItem.Text = "Open"
        '
        'OpenReadonlyToolStripMenuItem
        '
        Me.OpenReadonlyToolStripMenuItem.Name = "OpenReadonlyToolStripMenuItem"
        Me.OpenReadonlyToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.OpenReadonlyToolStripMenuItem.Text = "Open read-only"
        '
        'RenameToolStripMenuItem
        '
        Me.RenameToolStripMenuItem.Name = "RenameToolStripMenuItem"
        Me.RenameToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.RenameToolStripMenuItem.Text = "Rename"
        '
        'RemoveToolStripMenuItem
        '
        Me.RemoveToolStripMenuItem.Name = "RemoveToolStripMenuItem"
        Me.RemoveToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.RemoveToolStripMenuItem.Text = "Remove"
        '
        'RootContextMenuStrip
        '
        Me.RootContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CloseToolStripMenuItem, Me.EditToolStripMenuItem, Me.TransformToolStripMenuItem, Me.NewSubsetToolStripMenuItem, Me.NewSheetToolStripMenuItem, Me.AddSheetToolStripMenuItem})
        Me.RootContextMenuStrip.Name = "RootContextMenuStrip"
        Me.RootContextMenuStrip.Size = New System.Drawing.Size(142, 136)
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.CloseToolStripMenuItem.Text = "Close"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'TransformToolStripMenuItem
        '
        Me.TransformToolStripMenuItem.Name = "TransformToolStripMenuItem"
        Me.TransformToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.TransformToolStripMenuItem.Text = "Transform"
        '
        'NewSubsetToolStripMenuItem
        '
        Me.NewSubsetToolStripMenuItem.Name = "NewSubsetToolStripMenuItem"
        Me.NewSubsetToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.NewSubsetToolStripMenuItem.Text = "New subset"
        '
        'NewSheetToolStripMenuItem
        '
        Me.NewSheetToolStripMenuItem.Name = "NewSheetToolStripMenuItem"
        Me.NewSheetToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.NewSheetToolStripMenuItem.Text = "New sheet"
        '
        'AddSheetToolStripMenuItem
        '
        Me.AddSheetToolStripMenuItem.Name = "AddSheetToolStripMenuItem"
        Me.AddSheetToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.AddSheetToolStripMenuItem.Text = "Add sheet"
        '
        'SubsetContextMenuStrip
        '
        Me.SubsetContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewSubsetToolStripMenuItem1, Me.NewSheetToolStripMenuItem1, Me.AddSheetToolStripMenuItem1, Me.RenameToolStripMenuItem1, Me.RemoveToolStripMenuItem1})
        Me.SubsetContextMenuStrip.Name = "SubsetContextMenuStrip"
        Me.SubsetContextMenuStrip.Size = New System.Drawing.Size(142, 114)
        '
        'NewSubsetToolStripMenuItem1
        '
        Me.NewSubsetToolStripMenuItem1.Name = "NewSubsetToolStripMenuItem1"
        Me.NewSubsetToolStripMenuItem1.Size = New System.Drawing.Size(141, 22)
        Me.NewSubsetToolStripMenuItem1.Text = "New subset"
        '
        'NewSheetToolStripMenuItem1
        '
        Me.NewSheetToolStripMenuItem1.Name = "NewSheetToolStripMenuItem1"
        Me.NewSheetToolStripMenuItem1.Size = New System.Drawing.Size(141, 22)
        Me.NewSheetToolStripMenuItem1.Text = "New sheet"
        '
        'AddSheetToolStripMenuItem1
        '
        Me.AddSheetToolStripMenuItem1.Name = "AddSheetToolStripMenuItem1"
        Me.AddSheetToolStripMenuItem1.Size = New System.Drawing.Size(141, 22)
        Me.AddSheetToolStripMenuItem1.Text = "Add sheet"
        '
        'RenameToolStripMenuItem1
        '
        Me.RenameToolStripMenuItem1.Name = "RenameToolStripMenuItem1"
        Me.RenameToolStripMenuItem1.Size = New System.Drawing.Size(141, 22)
        Me.RenameToolStripMenuItem1.Text = "Rename"
        '
        'RemoveToolStripMenuItem1
        '
        Me.RemoveToolStripMenuItem1.Name = "RemoveToolStripMenuItem1"
        Me.RemoveToolStripMenuItem1.Size = New System.Drawing.Size(141, 22)
        Me.RemoveToolStripMenuItem1.Text = "Remove"
        '
        'AllFloorsContextMenuStrip
        '
        Me.AllFloorsContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditFloorsToolStripMenuItem, Me.ConnectFloorsToolStripMenuItem})
        Me.AllFloorsContextMenuStrip.Name = "AllFloorsContextMenuStrip"
        Me.AllFloorsContextMenuStrip.Size = New System.Drawing.Size(156, 48)
        '
        'EditFloorsToolStripMenuItem
        '
        Me.EditFloorsToolStripMenuItem.Name = "EditFloorsToolStripMenuItem"
        Me.EditFloorsToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.EditFloorsToolStripMenuItem.Text = "Edit floors"
        '
        'ConnectFloorsToolStripMenuItem
        '
        Me.ConnectFloorsToolStripMenuItem.Name = "ConnectFloorsToolStripMenuItem"
        Me.ConnectFloorsToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.ConnectFloorsToolStripMenuItem.Text = "Connect floors"
        '
        'FloorContextMenuStrip
        '
        Me.FloorContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewSheetToolStripMenuItem2, Me.AddSheetToolStripMenuItem2})
        Me.FloorContextMenuStrip.Name = "FloorContextMenuStrip"
        Me.FloorContextMenuStrip.Size = New System.Drawing.Size(137, 48)
        '
        'NewSheetToolStripMenuItem2
        '
        Me.NewSheetToolStripMenuItem2.Name = "NewSheetToolStripMenuItem2"
        Me.NewSheetToolStripMenuItem2.Size = New System.Drawing.Size(136, 22)
        Me.NewSheetToolStripMenuItem2.Text = "New sheet"
        '
        'AddSheetToolStripMenuItem2
        '
        Me.AddSheetToolStripMenuItem2.Name = "AddSheetToolStripMenuItem2"
        Me.AddSheetToolStripMenuItem2.Size = New System.Drawing.Size(136, 22)
        Me.AddSheetToolStripMenuItem2.Text = "Add sheet"
        '
        'AllDocsContextMenuStrip
        '
        Me.AllDocsContextMenuStrip.Name = "AllDocsContextMenuStrip"
        Me.AllDocsContextMenuStrip.Size = New System.Drawing.Size(61, 4)
        '
        'ProjectManUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer)
        Me.Controls.Add(Me.ComboBox)
        Me.Name = "ProjectManUserControl"
        Me.Size = New System.Drawing.Size(303, 422)
        Me.SplitContainer.Panel1.ResumeLayout(False)
        Me.SplitContainer.Panel2.ResumeLayout(False)
        Me.SplitContainer.ResumeLayout(False)
        Me.ProjectElementsGroupBox.ResumeLayout(False)
        Me.DetailsGroupBox.ResumeLayout(False)
        Me.DetailsGroupBox.PerformLayout()
        Me.SheetContextMenuStrip.ResumeLayout(False)
        Me.RootContextMenuStrip.ResumeLayout(False)
        Me.SubsetContextMenuStrip.ResumeLayout(False)
        Me.AllFloorsContextMenuStrip.ResumeLayout(False)
        Me.FloorContextMenuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents ProjectElementsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents DetailsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ProjectElementsTreeView As System.Windows.Forms.TreeView
    Friend WithEvents DetailsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OpenDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SheetContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenReadonlyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RenameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RootContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SubsetContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AllFloorsContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents FloorContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TransformToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewSubsetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewSheetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddSheetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewSubsetToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewSheetToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddSheetToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RenameToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditFloorsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewSheetToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddSheetToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents ConnectFloorsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AllDocsContextMenuStrip As System.Windows.Forms.ContextMenuStrip

End Class
