<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LabelDialog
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
        Me.gbDefault = New System.Windows.Forms.GroupBox()
        Me.cbPipeLength = New System.Windows.Forms.CheckBox()
        Me.cbUsedPressure = New System.Windows.Forms.CheckBox()
        Me.cbPressure = New System.Windows.Forms.CheckBox()
        Me.cbSpeed = New System.Windows.Forms.CheckBox()
        Me.cbPipeType = New System.Windows.Forms.CheckBox()
        Me.cbDiameter = New System.Windows.Forms.CheckBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.gbHot = New System.Windows.Forms.GroupBox()
        Me.cbIsoType = New System.Windows.Forms.CheckBox()
        Me.cbIsoThickness = New System.Windows.Forms.CheckBox()
        Me.gbSewage = New System.Windows.Forms.GroupBox()
        Me.cbAngle = New System.Windows.Forms.CheckBox()
        Me.cbFill = New System.Windows.Forms.CheckBox()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.mTBTextSize = New System.Windows.Forms.MaskedTextBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.gbRainDrain = New System.Windows.Forms.GroupBox()
        Me.cbRDRunoff = New System.Windows.Forms.CheckBox()
        Me.cbRDRainFlow = New System.Windows.Forms.CheckBox()
        Me.cbRDNumber = New System.Windows.Forms.CheckBox()
        Me.cbRDName = New System.Windows.Forms.CheckBox()
        Me.gbDefault.SuspendLayout()
        Me.gbHot.SuspendLayout()
        Me.gbSewage.SuspendLayout()
        Me.groupBox1.SuspendLayout()
        Me.gbRainDrain.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbDefault
        '
        Me.gbDefault.Controls.Add(Me.cbPipeLength)
        Me.gbDefault.Controls.Add(Me.cbUsedPressure)
        Me.gbDefault.Controls.Add(Me.cbPressure)
        Me.gbDefault.Controls.Add(Me.cbSpeed)
        Me.gbDefault.Controls.Add(Me.cbPipeType)
        Me.gbDefault.Controls.Add(Me.cbDiameter)
        Me.gbDefault.Location = New System.Drawing.Point(12, 12)
        Me.gbDefault.Name = "gbDefault"
        Me.gbDefault.Size = New System.Drawing.Size(386, 93)
        Me.gbDefault.TabIndex = 0
        Me.gbDefault.TabStop = False
        Me.gbDefault.Text = "Általános paraméterek"
        '
        'cbPipeLength
        '
        Me.cbPipeLength.AutoSize = True
        Me.cbPipeLength.Location = New System.Drawing.Point(7, 43)
        Me.cbPipeLength.Name = "cbPipeLength"
        Me.cbPipeLength.Size = New System.Drawing.Size(71, 17)
        Me.cbPipeLength.TabIndex = 2
        Me.cbPipeLength.Text = "Csohossz"
        Me.cbPipeLength.UseVisualStyleBackColor = True
        '
        'cbUsedPressure
        '
        Me.cbUsedPressure.AutoSize = True
        Me.cbUsedPressure.Location = New System.Drawing.Point(167, 67)
        Me.cbUsedPressure.Name = "cbUsedPressure"
        Me.cbUsedPressure.Size = New System.Drawing.Size(119, 17)
        Me.cbUsedPressure.TabIndex = 5
        Me.cbUsedPressure.Text = "Elhasznált  nyomás "
        Me.cbUsedPressure.UseVisualStyleBackColor = True
        '
        'cbPressure
        '
        Me.cbPressure.AutoSize = True
        Me.cbPressure.Location = New System.Drawing.Point(167, 43)
        Me.cbPressure.Name = "cbPressure"
        Me.cbPressure.Size = New System.Drawing.Size(197, 17)
        Me.cbPressure.TabIndex = 3
        Me.cbPressure.Text = "Nyomásesés az adott csőszakaszon"
        Me.cbPressure.UseVisualStyleBackColor = True
        '
        'cbSpeed
        '
        Me.cbSpeed.AutoSize = True
        Me.cbSpeed.Location = New System.Drawing.Point(7, 67)
        Me.cbSpeed.Name = "cbSpeed"
        Me.cbSpeed.Size = New System.Drawing.Size(113, 17)
        Me.cbSpeed.TabIndex = 4
        Me.cbSpeed.Text = "Aramlasi sebesseg"
        Me.cbSpeed.UseVisualStyleBackColor = True
        '
        'cbPipeType
        '
        Me.cbPipeType.AutoSize = True
        Me.cbPipeType.Location = New System.Drawing.Point(167, 19)
        Me.cbPipeType.Name = "cbPipeType"
        Me.cbPipeType.Size = New System.Drawing.Size(77, 17)
        Me.cbPipeType.TabIndex = 1
        Me.cbPipeType.Text = "Cső típusa"
        Me.cbPipeType.UseVisualStyleBackColor = True
        '
        'cbDiameter
        '
        Me.cbDiameter.AutoSize = True
        Me.cbDiameter.Location = New System.Drawing.Point(7, 20)
        Me.cbDiameter.Name = "cbDiameter"
        Me.cbDiameter.Size = New System.Drawing.Size(87, 17)
        Me.cbDiameter.TabIndex = 0
        Me.cbDiameter.Text = "Cső átmérője"
        Me.cbDiameter.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(52, 290)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 24)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(287, 290)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 24)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Mégsem"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'gbHot
        '
        Me.gbHot.Controls.Add(Me.cbIsoType)
        Me.gbHot.Controls.Add(Me.cbIsoThickness)
        Me.gbHot.Location = New System.Drawing.Point(12, 111)
        Me.gbHot.Name = "gbHot"
        Me.gbHot.Size = New System.Drawing.Size(386, 45)
        Me.gbHot.TabIndex = 3
        Me.gbHot.TabStop = False
        Me.gbHot.Text = "Melegvíz paraméterek"
        '
        'cbIsoType
        '
        Me.cbIsoType.AutoSize = True
        Me.cbIsoType.Enabled = False
        Me.cbIsoType.Location = New System.Drawing.Point(167, 19)
        Me.cbIsoType.Name = "cbIsoType"
        Me.cbIsoType.Size = New System.Drawing.Size(123, 17)
        Me.cbIsoType.TabIndex = 1
        Me.cbIsoType.Text = "Csőszigetelés típusa"
        Me.cbIsoType.UseVisualStyleBackColor = True
        '
        'cbIsoThickness
        '
        Me.cbIsoThickness.AutoSize = True
        Me.cbIsoThickness.Enabled = False
        Me.cbIsoThickness.Location = New System.Drawing.Point(6, 19)
        Me.cbIsoThickness.Name = "cbIsoThickness"
        Me.cbIsoThickness.Size = New System.Drawing.Size(148, 17)
        Me.cbIsoThickness.TabIndex = 0
        Me.cbIsoThickness.Text = "Csőszigetelés vastagsága"
        Me.cbIsoThickness.UseVisualStyleBackColor = True
        '
        'gbSewage
        '
        Me.gbSewage.Controls.Add(Me.cbAngle)
        Me.gbSewage.Controls.Add(Me.cbFill)
        Me.gbSewage.Location = New System.Drawing.Point(12, 162)
        Me.gbSewage.Name = "gbSewage"
        Me.gbSewage.Size = New System.Drawing.Size(386, 48)
        Me.gbSewage.TabIndex = 4
        Me.gbSewage.TabStop = False
        Me.gbSewage.Text = "Szennyvíz paraméterek"
        '
        'cbAngle
        '
        Me.cbAngle.AutoSize = True
        Me.cbAngle.Location = New System.Drawing.Point(6, 19)
        Me.cbAngle.Name = "cbAngle"
        Me.cbAngle.Size = New System.Drawing.Size(95, 17)
        Me.cbAngle.TabIndex = 0
        Me.cbAngle.Text = "Lejtés mértéke"
        Me.cbAngle.UseVisualStyleBackColor = True
        '
        'cbFill
        '
        Me.cbFill.AutoSize = True
        Me.cbFill.Location = New System.Drawing.Point(167, 19)
        Me.cbFill.Name = "cbFill"
        Me.cbFill.Size = New System.Drawing.Size(97, 17)
        Me.cbFill.TabIndex = 1
        Me.cbFill.Text = "Telítettségi fok"
        Me.cbFill.UseVisualStyleBackColor = True
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.mTBTextSize)
        Me.groupBox1.Controls.Add(Me.label1)
        Me.groupBox1.Location = New System.Drawing.Point(12, 217)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(386, 54)
        Me.groupBox1.TabIndex = 5
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "Egyéb beállítás"
        '
        'mTBTextSize
        '
        Me.mTBTextSize.Location = New System.Drawing.Point(155, 19)
        Me.mTBTextSize.Mask = "000"
        Me.mTBTextSize.Name = "mTBTextSize"
        Me.mTBTextSize.Size = New System.Drawing.Size(33, 20)
        Me.mTBTextSize.TabIndex = 0
        Me.mTBTextSize.Text = "125"
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(6, 22)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(143, 13)
        Me.label1.TabIndex = 0
        Me.label1.Text = "Adja meg a felíratok méretét!"
        '
        'gbRainDrain
        '
        Me.gbRainDrain.Controls.Add(Me.cbRDRunoff)
        Me.gbRainDrain.Controls.Add(Me.cbRDRainFlow)
        Me.gbRainDrain.Controls.Add(Me.cbRDNumber)
        Me.gbRainDrain.Controls.Add(Me.cbRDName)
        Me.gbRainDrain.Location = New System.Drawing.Point(12, 124)
        Me.gbRainDrain.Name = "gbRainDrain"
        Me.gbRainDrain.Size = New System.Drawing.Size(386, 75)
        Me.gbRainDrain.TabIndex = 2
        Me.gbRainDrain.TabStop = False
        '
        'cbRDRunoff
        '
        Me.cbRDRunoff.AutoSize = True
        Me.cbRDRunoff.Location = New System.Drawing.Point(167, 48)
        Me.cbRDRunoff.Name = "cbRDRunoff"
        Me.cbRDRunoff.Size = New System.Drawing.Size(128, 17)
        Me.cbRDRunoff.TabIndex = 5
        Me.cbRDRunoff.Text = "Tető lefolyási tényező"
        Me.cbRDRunoff.UseVisualStyleBackColor = True
        '
        'cbRDRainFlow
        '
        Me.cbRDRainFlow.AutoSize = True
        Me.cbRDRainFlow.Location = New System.Drawing.Point(6, 43)
        Me.cbRDRainFlow.Name = "cbRDRainFlow"
        Me.cbRDRainFlow.Size = New System.Drawing.Size(89, 17)
        Me.cbRDRainFlow.TabIndex = 4
        Me.cbRDRainFlow.Text = "Térfogatáram [l/s]"
        Me.cbRDRainFlow.UseVisualStyleBackColor = True
        '
        'cbRDNumber
        '
        Me.cbRDNumber.AutoSize = True
        Me.cbRDNumber.Location = New System.Drawing.Point(167, 20)
        Me.cbRDNumber.Name = "cbRDNumber"
        Me.cbRDNumber.Size = New System.Drawing.Size(66, 17)
        Me.cbRDNumber.TabIndex = 3
        Me.cbRDNumber.Text = "Sorszám"
        Me.cbRDNumber.UseVisualStyleBackColor = True
        '
        'cbRDName
        '
        Me.cbRDName.AutoSize = True
        Me.cbRDName.Location = New System.Drawing.Point(6, 20)
        Me.cbRDName.Name = "cbRDName"
        Me.cbRDName.Size = New System.Drawing.Size(46, 17)
        Me.cbRDName.TabIndex = 2
        Me.cbRDName.Text = "Név"
        Me.cbRDName.UseVisualStyleBackColor = True
        '
        'LabelDialog
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(411, 334)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.gbSewage)
        Me.Controls.Add(Me.gbHot)
        Me.Controls.Add(Me.gbRainDrain)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.gbDefault)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "LabelDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Címkézés"
        Me.gbDefault.ResumeLayout(False)
        Me.gbDefault.PerformLayout()
        Me.gbHot.ResumeLayout(False)
        Me.gbHot.PerformLayout()
        Me.gbSewage.ResumeLayout(False)
        Me.gbSewage.PerformLayout()
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        Me.gbRainDrain.ResumeLayout(False)
        Me.gbRainDrain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private gbDefault As System.Windows.Forms.GroupBox
    Private cbUsedPressure As System.Windows.Forms.CheckBox
    Private cbPressure As System.Windows.Forms.CheckBox
    Private cbSpeed As System.Windows.Forms.CheckBox
    Private cbPipeType As System.Windows.Forms.CheckBox
    Private cbDiameter As System.Windows.Forms.CheckBox
    Private btnCancel As System.Windows.Forms.Button
    Private gbHot As System.Windows.Forms.GroupBox
    Private cbIsoType As System.Windows.Forms.CheckBox
    Private cbIsoThickness As System.Windows.Forms.CheckBox
    Private gbSewage As System.Windows.Forms.GroupBox
    Private cbAngle As System.Windows.Forms.CheckBox
    Private cbFill As System.Windows.Forms.CheckBox
    Private groupBox1 As System.Windows.Forms.GroupBox
    Private mTBTextSize As System.Windows.Forms.MaskedTextBox
    Private label1 As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Private WithEvents cbPipeLength As System.Windows.Forms.CheckBox
    Private WithEvents gbRainDrain As System.Windows.Forms.GroupBox
    Private WithEvents cbRDRainFlow As System.Windows.Forms.CheckBox
    Private WithEvents cbRDNumber As System.Windows.Forms.CheckBox
    Private WithEvents cbRDName As System.Windows.Forms.CheckBox
    Private WithEvents cbRDRunoff As System.Windows.Forms.CheckBox

End Class
