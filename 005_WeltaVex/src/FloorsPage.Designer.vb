<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FloorsPage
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
        Me.tblFloors = New System.Windows.Forms.DataGridView()
        Me.btnDelFloor = New System.Windows.Forms.Button()
        Me.btnNewFloor = New System.Windows.Forms.Button()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tblFloors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tblFloors
        '
        Me.tblFloors.AllowUserToAddRows = False
        Me.tblFloors.AllowUserToDeleteRows = False
        Me.tblFloors.AllowUserToResizeRows = False
        Me.tblFloors.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tblFloors.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.tblFloors.BackgroundColor = System.Drawing.SystemColors.Control
        Me.tblFloors.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.tblFloors.Location = New System.Drawing.Point(49, 55)
        Me.tblFloors.Name = "tblFloors"
        Me.tblFloors.RowHeadersVisible = False
        Me.tblFloors.Size = New System.Drawing.Size(414, 259)
        Me.tblFloors.TabIndex = 2
        '
        'btnDelFloor
        '
        Me.btnDelFloor.Location = New System.Drawing.Point(182, 26)
        Me.btnDelFloor.Name = "btnDelFloor"
        Me.btnDelFloor.Size = New System.Drawing.Size(132, 23)
        Me.btnDelFloor.TabIndex = 1
        Me.btnDelFloor.Text = "btnDelFloor"
        Me.btnDelFloor.UseVisualStyleBackColor = True
        '
        'btnNewFloor
        '
        Me.btnNewFloor.Location = New System.Drawing.Point(49, 26)
        Me.btnNewFloor.Name = "btnNewFloor"
        Me.btnNewFloor.Size = New System.Drawing.Size(127, 23)
        Me.btnNewFloor.TabIndex = 0
        Me.btnNewFloor.Text = "btnNewFloor"
        Me.btnNewFloor.UseVisualStyleBackColor = True
        '
        'FloorsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = False
        Me.Caption = "Floors..."
        Me.Controls.Add(Me.tblFloors)
        Me.Controls.Add(Me.btnDelFloor)
        Me.Controls.Add(Me.btnNewFloor)
        Me.Name = "FloorsPage"
        Me.Size = New System.Drawing.Size(527, 366)
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tblFloors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents tblFloors As System.Windows.Forms.DataGridView
    Protected WithEvents btnDelFloor As System.Windows.Forms.Button
    Protected WithEvents btnNewFloor As System.Windows.Forms.Button
End Class
