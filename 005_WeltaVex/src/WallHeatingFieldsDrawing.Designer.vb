<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WallHeatingFieldsDrawing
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
        Me.Label_System = New System.Windows.Forms.Label()
        Me.ComboBox_System = New System.Windows.Forms.ComboBox()
        Me.Button_Draw = New System.Windows.Forms.Button()
        Me.Label_Type = New System.Windows.Forms.Label()
        Me.ComboBox_Type = New System.Windows.Forms.ComboBox()
        Me.Button_End = New System.Windows.Forms.Button()
        Me.Label_Drawn = New System.Windows.Forms.Label()
        Me.Label_LastDrawn = New System.Windows.Forms.Label()
        Me.Label_PositionB = New System.Windows.Forms.Label()
        Me.TextBox_PosT = New System.Windows.Forms.TextBox()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Label_Dry = New System.Windows.Forms.Label()
        Me.ComboBox_PanelType = New System.Windows.Forms.ComboBox()
        Me.Label_Dry2 = New System.Windows.Forms.Label()
        Me.Label_PositionT = New System.Windows.Forms.Label()
        Me.TextBox_PosB = New System.Windows.Forms.TextBox()
        Me.Label_mm = New System.Windows.Forms.Label()
        Me.Label_mm_2 = New System.Windows.Forms.Label()
        Me.cbHatch = New System.Windows.Forms.CheckBox()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label_System
        '
        Me.Label_System.AutoSize = True
        Me.Label_System.Location = New System.Drawing.Point(22, 28)
        Me.Label_System.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label_System.Name = "Label_System"
        Me.Label_System.Size = New System.Drawing.Size(41, 13)
        Me.Label_System.TabIndex = 0
        Me.Label_System.Text = "System"
        '
        'ComboBox_System
        '
        Me.ComboBox_System.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_System.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_System.FormattingEnabled = True
        Me.ComboBox_System.Location = New System.Drawing.Point(153, 25)
        Me.ComboBox_System.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.ComboBox_System.Name = "ComboBox_System"
        Me.ComboBox_System.Size = New System.Drawing.Size(114, 21)
        Me.ComboBox_System.TabIndex = 1
        '
        'Button_Draw
        '
        Me.Button_Draw.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Draw.Location = New System.Drawing.Point(120, 206)
        Me.Button_Draw.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Button_Draw.Name = "Button_Draw"
        Me.Button_Draw.Size = New System.Drawing.Size(68, 24)
        Me.Button_Draw.TabIndex = 5
        Me.Button_Draw.Text = "Button1"
        Me.Button_Draw.UseVisualStyleBackColor = True
        '
        'Label_Type
        '
        Me.Label_Type.AutoSize = True
        Me.Label_Type.Location = New System.Drawing.Point(22, 58)
        Me.Label_Type.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label_Type.Name = "Label_Type"
        Me.Label_Type.Size = New System.Drawing.Size(31, 13)
        Me.Label_Type.TabIndex = 3
        Me.Label_Type.Text = "Type"
        '
        'ComboBox_Type
        '
        Me.ComboBox_Type.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_Type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Type.FormattingEnabled = True
        Me.ComboBox_Type.Location = New System.Drawing.Point(153, 58)
        Me.ComboBox_Type.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.ComboBox_Type.Name = "ComboBox_Type"
        Me.ComboBox_Type.Size = New System.Drawing.Size(114, 21)
        Me.ComboBox_Type.TabIndex = 2
        '
        'Button_End
        '
        Me.Button_End.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_End.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button_End.Location = New System.Drawing.Point(199, 206)
        Me.Button_End.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Button_End.Name = "Button_End"
        Me.Button_End.Size = New System.Drawing.Size(68, 24)
        Me.Button_End.TabIndex = 6
        Me.Button_End.Text = "Button2"
        Me.Button_End.UseVisualStyleBackColor = True
        '
        'Label_Drawn
        '
        Me.Label_Drawn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label_Drawn.AutoSize = True
        Me.Label_Drawn.Location = New System.Drawing.Point(22, 176)
        Me.Label_Drawn.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label_Drawn.Name = "Label_Drawn"
        Me.Label_Drawn.Size = New System.Drawing.Size(64, 13)
        Me.Label_Drawn.TabIndex = 6
        Me.Label_Drawn.Text = "Kiválasztva:"
        '
        'Label_LastDrawn
        '
        Me.Label_LastDrawn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_LastDrawn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label_LastDrawn.Location = New System.Drawing.Point(128, 176)
        Me.Label_LastDrawn.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label_LastDrawn.Name = "Label_LastDrawn"
        Me.Label_LastDrawn.Size = New System.Drawing.Size(138, 13)
        Me.Label_LastDrawn.TabIndex = 7
        Me.Label_LastDrawn.Text = "area"
        Me.Label_LastDrawn.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label_PositionB
        '
        Me.Label_PositionB.AutoSize = True
        Me.Label_PositionB.Location = New System.Drawing.Point(22, 89)
        Me.Label_PositionB.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label_PositionB.Name = "Label_PositionB"
        Me.Label_PositionB.Size = New System.Drawing.Size(39, 13)
        Me.Label_PositionB.TabIndex = 8
        Me.Label_PositionB.Text = "Label1"
        '
        'TextBox_PosT
        '
        Me.TextBox_PosT.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_PosT.Location = New System.Drawing.Point(204, 111)
        Me.TextBox_PosT.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.TextBox_PosT.Name = "TextBox_PosT"
        Me.TextBox_PosT.Size = New System.Drawing.Size(36, 20)
        Me.TextBox_PosT.TabIndex = 4
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'Label_Dry
        '
        Me.Label_Dry.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_Dry.Location = New System.Drawing.Point(22, 133)
        Me.Label_Dry.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label_Dry.Name = "Label_Dry"
        Me.Label_Dry.Size = New System.Drawing.Size(245, 13)
        Me.Label_Dry.TabIndex = 10
        Me.Label_Dry.Text = "dry"
        Me.Label_Dry.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComboBox_PanelType
        '
        Me.ComboBox_PanelType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_PanelType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_PanelType.FormattingEnabled = True
        Me.ComboBox_PanelType.Location = New System.Drawing.Point(153, 86)
        Me.ComboBox_PanelType.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.ComboBox_PanelType.Name = "ComboBox_PanelType"
        Me.ComboBox_PanelType.Size = New System.Drawing.Size(114, 21)
        Me.ComboBox_PanelType.TabIndex = 3
        '
        'Label_Dry2
        '
        Me.Label_Dry2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_Dry2.Location = New System.Drawing.Point(22, 146)
        Me.Label_Dry2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label_Dry2.Name = "Label_Dry2"
        Me.Label_Dry2.Size = New System.Drawing.Size(245, 13)
        Me.Label_Dry2.TabIndex = 12
        Me.Label_Dry2.Text = "dry"
        Me.Label_Dry2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_PositionT
        '
        Me.Label_PositionT.AutoSize = True
        Me.Label_PositionT.Location = New System.Drawing.Point(22, 114)
        Me.Label_PositionT.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label_PositionT.Name = "Label_PositionT"
        Me.Label_PositionT.Size = New System.Drawing.Size(65, 13)
        Me.Label_PositionT.TabIndex = 13
        Me.Label_PositionT.Text = "Top position"
        '
        'TextBox_PosB
        '
        Me.TextBox_PosB.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_PosB.Location = New System.Drawing.Point(204, 86)
        Me.TextBox_PosB.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.TextBox_PosB.Name = "TextBox_PosB"
        Me.TextBox_PosB.Size = New System.Drawing.Size(36, 20)
        Me.TextBox_PosB.TabIndex = 3
        '
        'Label_mm
        '
        Me.Label_mm.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_mm.AutoSize = True
        Me.Label_mm.Location = New System.Drawing.Point(244, 89)
        Me.Label_mm.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label_mm.Name = "Label_mm"
        Me.Label_mm.Size = New System.Drawing.Size(23, 13)
        Me.Label_mm.TabIndex = 15
        Me.Label_mm.Text = "mm"
        '
        'Label_mm_2
        '
        Me.Label_mm_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_mm_2.AutoSize = True
        Me.Label_mm_2.Location = New System.Drawing.Point(244, 114)
        Me.Label_mm_2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label_mm_2.Name = "Label_mm_2"
        Me.Label_mm_2.Size = New System.Drawing.Size(23, 13)
        Me.Label_mm_2.TabIndex = 16
        Me.Label_mm_2.Text = "mm"
        '
        'cbHatch
        '
        Me.cbHatch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbHatch.AutoSize = True
        Me.cbHatch.Location = New System.Drawing.Point(25, 211)
        Me.cbHatch.Name = "cbHatch"
        Me.cbHatch.Size = New System.Drawing.Size(55, 17)
        Me.cbHatch.TabIndex = 17
        Me.cbHatch.Text = "Hatch"
        Me.cbHatch.UseVisualStyleBackColor = True
        '
        'WallHeatingFieldsDrawing
        '
        Me.AcceptButton = Me.Button_Draw
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Button_End
        Me.ClientSize = New System.Drawing.Size(278, 241)
        Me.Controls.Add(Me.cbHatch)
        Me.Controls.Add(Me.Label_mm_2)
        Me.Controls.Add(Me.Label_mm)
        Me.Controls.Add(Me.TextBox_PosB)
        Me.Controls.Add(Me.Label_PositionT)
        Me.Controls.Add(Me.Label_Dry2)
        Me.Controls.Add(Me.Label_Dry)
        Me.Controls.Add(Me.TextBox_PosT)
        Me.Controls.Add(Me.Label_PositionB)
        Me.Controls.Add(Me.Label_LastDrawn)
        Me.Controls.Add(Me.Label_Drawn)
        Me.Controls.Add(Me.Button_End)
        Me.Controls.Add(Me.ComboBox_Type)
        Me.Controls.Add(Me.Label_Type)
        Me.Controls.Add(Me.Button_Draw)
        Me.Controls.Add(Me.ComboBox_System)
        Me.Controls.Add(Me.Label_System)
        Me.Controls.Add(Me.ComboBox_PanelType)
        Me.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.MinimumSize = New System.Drawing.Size(294, 267)
        Me.Name = "WallHeatingFieldsDrawing"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "WallHeatingPartsDrawing"
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label_System As System.Windows.Forms.Label
    Friend WithEvents ComboBox_System As System.Windows.Forms.ComboBox
    Friend WithEvents Button_Draw As System.Windows.Forms.Button
    Friend WithEvents Label_Type As System.Windows.Forms.Label
    Friend WithEvents ComboBox_Type As System.Windows.Forms.ComboBox
    Friend WithEvents Button_End As System.Windows.Forms.Button
    Friend WithEvents Label_Drawn As System.Windows.Forms.Label
    Friend WithEvents Label_LastDrawn As System.Windows.Forms.Label
    Friend WithEvents Label_PositionB As System.Windows.Forms.Label
    Friend WithEvents TextBox_PosT As System.Windows.Forms.TextBox
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents Label_Dry As System.Windows.Forms.Label
    Friend WithEvents ComboBox_PanelType As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Dry2 As System.Windows.Forms.Label
    Friend WithEvents Label_PositionT As System.Windows.Forms.Label
    Friend WithEvents TextBox_PosB As System.Windows.Forms.TextBox
    Friend WithEvents Label_mm As System.Windows.Forms.Label
    Friend WithEvents Label_mm_2 As System.Windows.Forms.Label
    Friend WithEvents cbHatch As System.Windows.Forms.CheckBox
End Class
