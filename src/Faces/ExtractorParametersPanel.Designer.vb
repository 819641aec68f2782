Namespace Faces
Partial Class ExtractorParametersPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer = Nothing

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.label8 = New System.Windows.Forms.Label()
        Me.cbIdentificationTemplateSize = New System.Windows.Forms.ComboBox()
        Me.label7 = New System.Windows.Forms.Label()
        Me.cbEnrollTemplateSize = New System.Windows.Forms.ComboBox()
        Me.nudMaxRollAngleDeviation = New System.Windows.Forms.NumericUpDown()
        Me.label6 = New System.Windows.Forms.Label()
        Me.nudMaxIOD = New System.Windows.Forms.NumericUpDown()
        Me.nudMinIOD = New System.Windows.Forms.NumericUpDown()
        Me.nudFaceQualityThreshold = New System.Windows.Forms.NumericUpDown()
        Me.label1 = New System.Windows.Forms.Label()
        Me.label5 = New System.Windows.Forms.Label()
        Me.label2 = New System.Windows.Forms.Label()
        Me.label4 = New System.Windows.Forms.Label()
        Me.label3 = New System.Windows.Forms.Label()
        Me.errorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.toolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.chbFavorLargestFace = New System.Windows.Forms.CheckBox()
        Me.chbUseLivenessCheck = New System.Windows.Forms.CheckBox()
        Me.nudLivenessThreshold = New System.Windows.Forms.NumericUpDown()
        Me.label9 = New System.Windows.Forms.Label()
        Me.label10 = New System.Windows.Forms.Label()
        Me.nudLiveEnrollFrameCount = New System.Windows.Forms.NumericUpDown()
        Me.nudFaceConfidenceThreshold = New System.Windows.Forms.NumericUpDown()
        Me.nudYaw = New System.Windows.Forms.NumericUpDown()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.chbDetectAllFeatures = New System.Windows.Forms.CheckBox()
        CType(Me.nudMaxRollAngleDeviation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMaxIOD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMinIOD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudFaceQualityThreshold, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.errorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudLivenessThreshold, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudLiveEnrollFrameCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudFaceConfidenceThreshold, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudYaw, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'label8
        '
        Me.label8.Location = New System.Drawing.Point(14, 219)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(173, 16)
        Me.label8.TabIndex = 29
        Me.label8.Text = "Template size (for identification):"
        Me.label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbIdentificationTemplateSize
        '
        Me.cbIdentificationTemplateSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbIdentificationTemplateSize.FormattingEnabled = True
        Me.cbIdentificationTemplateSize.Location = New System.Drawing.Point(193, 218)
        Me.cbIdentificationTemplateSize.Name = "cbIdentificationTemplateSize"
        Me.cbIdentificationTemplateSize.Size = New System.Drawing.Size(121, 21)
        Me.cbIdentificationTemplateSize.TabIndex = 28
        '
        'label7
        '
        Me.label7.Location = New System.Drawing.Point(17, 192)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(170, 16)
        Me.label7.TabIndex = 27
        Me.label7.Text = "Template size (for enroll):"
        Me.label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbEnrollTemplateSize
        '
        Me.cbEnrollTemplateSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbEnrollTemplateSize.FormattingEnabled = True
        Me.cbEnrollTemplateSize.Location = New System.Drawing.Point(193, 191)
        Me.cbEnrollTemplateSize.Name = "cbEnrollTemplateSize"
        Me.cbEnrollTemplateSize.Size = New System.Drawing.Size(121, 21)
        Me.cbEnrollTemplateSize.TabIndex = 26
        '
        'nudMaxRollAngleDeviation
        '
        Me.nudMaxRollAngleDeviation.Location = New System.Drawing.Point(193, 138)
        Me.nudMaxRollAngleDeviation.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.nudMaxRollAngleDeviation.Name = "nudMaxRollAngleDeviation"
        Me.nudMaxRollAngleDeviation.Size = New System.Drawing.Size(56, 20)
        Me.nudMaxRollAngleDeviation.TabIndex = 25
        '
        'label6
        '
        Me.label6.Location = New System.Drawing.Point(11, 140)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(176, 16)
        Me.label6.TabIndex = 24
        Me.label6.Text = "Max roll angle deviation:"
        Me.label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'nudMaxIOD
        '
        Me.nudMaxIOD.Location = New System.Drawing.Point(193, 60)
        Me.nudMaxIOD.Maximum = New Decimal(New Integer() {32768, 0, 0, 0})
        Me.nudMaxIOD.Minimum = New Decimal(New Integer() {40, 0, 0, 0})
        Me.nudMaxIOD.Name = "nudMaxIOD"
        Me.nudMaxIOD.Size = New System.Drawing.Size(56, 20)
        Me.nudMaxIOD.TabIndex = 20
        Me.nudMaxIOD.Value = New Decimal(New Integer() {40, 0, 0, 0})
        '
        'nudMinIOD
        '
        Me.nudMinIOD.Location = New System.Drawing.Point(193, 36)
        Me.nudMinIOD.Maximum = New Decimal(New Integer() {32768, 0, 0, 0})
        Me.nudMinIOD.Minimum = New Decimal(New Integer() {40, 0, 0, 0})
        Me.nudMinIOD.Name = "nudMinIOD"
        Me.nudMinIOD.Size = New System.Drawing.Size(56, 20)
        Me.nudMinIOD.TabIndex = 18
        Me.nudMinIOD.Value = New Decimal(New Integer() {40, 0, 0, 0})
        '
        'nudFaceQualityThreshold
        '
        Me.nudFaceQualityThreshold.Location = New System.Drawing.Point(193, 112)
        Me.nudFaceQualityThreshold.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.nudFaceQualityThreshold.Name = "nudFaceQualityThreshold"
        Me.nudFaceQualityThreshold.Size = New System.Drawing.Size(56, 20)
        Me.nudFaceQualityThreshold.TabIndex = 23
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(3, 10)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(184, 16)
        Me.label1.TabIndex = 15
        Me.label1.Text = "Face confidence threshold:"
        Me.label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'label5
        '
        Me.label5.Location = New System.Drawing.Point(118, 83)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(131, 16)
        Me.label5.TabIndex = 21
        Me.label5.Text = "* - Inter ocular distance"
        Me.label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'label2
        '
        Me.label2.Location = New System.Drawing.Point(17, 112)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(170, 16)
        Me.label2.TabIndex = 22
        Me.label2.Text = "Face quality threshold:"
        Me.label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'label4
        '
        Me.label4.Location = New System.Drawing.Point(3, 60)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(184, 16)
        Me.label4.TabIndex = 19
        Me.label4.Text = "Maximal IOD*:"
        Me.label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'label3
        '
        Me.label3.Location = New System.Drawing.Point(3, 38)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(184, 16)
        Me.label3.TabIndex = 17
        Me.label3.Text = "Minimal IOD*:"
        Me.label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'errorProvider
        '
        Me.errorProvider.ContainerControl = Me
        '
        'toolTip
        '
        Me.toolTip.IsBalloon = True
        '
        'chbFavorLargestFace
        '
        Me.chbFavorLargestFace.AutoSize = True
        Me.chbFavorLargestFace.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chbFavorLargestFace.Location = New System.Drawing.Point(96, 245)
        Me.chbFavorLargestFace.Name = "chbFavorLargestFace"
        Me.chbFavorLargestFace.Size = New System.Drawing.Size(111, 17)
        Me.chbFavorLargestFace.TabIndex = 30
        Me.chbFavorLargestFace.Text = "Favor largest face"
        Me.chbFavorLargestFace.UseVisualStyleBackColor = True
        '
        'chbUseLivenessCheck
        '
        Me.chbUseLivenessCheck.AutoSize = True
        Me.chbUseLivenessCheck.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chbUseLivenessCheck.Location = New System.Drawing.Point(88, 268)
        Me.chbUseLivenessCheck.Name = "chbUseLivenessCheck"
        Me.chbUseLivenessCheck.Size = New System.Drawing.Size(119, 17)
        Me.chbUseLivenessCheck.TabIndex = 31
        Me.chbUseLivenessCheck.Text = "Use liveness check"
        Me.chbUseLivenessCheck.UseVisualStyleBackColor = True
        '
        'nudLivenessThreshold
        '
        Me.nudLivenessThreshold.Location = New System.Drawing.Point(193, 292)
        Me.nudLivenessThreshold.Name = "nudLivenessThreshold"
        Me.nudLivenessThreshold.Size = New System.Drawing.Size(120, 20)
        Me.nudLivenessThreshold.TabIndex = 32
        '
        'label9
        '
        Me.label9.AutoSize = True
        Me.label9.Location = New System.Drawing.Point(92, 299)
        Me.label9.Name = "label9"
        Me.label9.Size = New System.Drawing.Size(95, 13)
        Me.label9.TabIndex = 33
        Me.label9.Text = "Liveness threshold"
        '
        'label10
        '
        Me.label10.AutoSize = True
        Me.label10.Location = New System.Drawing.Point(28, 320)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(159, 13)
        Me.label10.TabIndex = 34
        Me.label10.Text = "Live enrollment max frame count"
        '
        'nudLiveEnrollFrameCount
        '
        Me.nudLiveEnrollFrameCount.Location = New System.Drawing.Point(193, 318)
        Me.nudLiveEnrollFrameCount.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.nudLiveEnrollFrameCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudLiveEnrollFrameCount.Name = "nudLiveEnrollFrameCount"
        Me.nudLiveEnrollFrameCount.Size = New System.Drawing.Size(120, 20)
        Me.nudLiveEnrollFrameCount.TabIndex = 35
        Me.nudLiveEnrollFrameCount.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'nudFaceConfidenceThreshold
        '
        Me.nudFaceConfidenceThreshold.Location = New System.Drawing.Point(194, 10)
        Me.nudFaceConfidenceThreshold.Name = "nudFaceConfidenceThreshold"
        Me.nudFaceConfidenceThreshold.Size = New System.Drawing.Size(55, 20)
        Me.nudFaceConfidenceThreshold.TabIndex = 36
        '
        'nudYaw
        '
        Me.nudYaw.Location = New System.Drawing.Point(194, 164)
        Me.nudYaw.Maximum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.nudYaw.Name = "nudYaw"
        Me.nudYaw.Size = New System.Drawing.Size(56, 20)
        Me.nudYaw.TabIndex = 38
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(12, 166)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(176, 16)
        Me.Label11.TabIndex = 37
        Me.Label11.Text = "Max yaw angle deviation:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(28, 344)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(159, 29)
        Me.Label12.TabIndex = 39
        Me.Label12.Text = "Detect all facial features when extracting from file"
        '
        'chbDetectAllFeatures
        '
        Me.chbDetectAllFeatures.AutoSize = True
        Me.chbDetectAllFeatures.Location = New System.Drawing.Point(193, 344)
        Me.chbDetectAllFeatures.Name = "chbDetectAllFeatures"
        Me.chbDetectAllFeatures.Size = New System.Drawing.Size(15, 14)
        Me.chbDetectAllFeatures.TabIndex = 40
        Me.chbDetectAllFeatures.UseVisualStyleBackColor = True
        '
        'ExtractorParametersPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chbDetectAllFeatures)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.nudYaw)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.nudFaceConfidenceThreshold)
        Me.Controls.Add(Me.nudLiveEnrollFrameCount)
        Me.Controls.Add(Me.label10)
        Me.Controls.Add(Me.label9)
        Me.Controls.Add(Me.nudLivenessThreshold)
        Me.Controls.Add(Me.chbUseLivenessCheck)
        Me.Controls.Add(Me.chbFavorLargestFace)
        Me.Controls.Add(Me.label8)
        Me.Controls.Add(Me.cbIdentificationTemplateSize)
        Me.Controls.Add(Me.label7)
        Me.Controls.Add(Me.cbEnrollTemplateSize)
        Me.Controls.Add(Me.nudMaxRollAngleDeviation)
        Me.Controls.Add(Me.label6)
        Me.Controls.Add(Me.nudMaxIOD)
        Me.Controls.Add(Me.nudMinIOD)
        Me.Controls.Add(Me.nudFaceQualityThreshold)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.label5)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.label4)
        Me.Controls.Add(Me.label3)
        Me.Name = "ExtractorParametersPanel"
        Me.Size = New System.Drawing.Size(339, 373)
        CType(Me.nudMaxRollAngleDeviation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMaxIOD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMinIOD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudFaceQualityThreshold, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.errorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudLivenessThreshold, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudLiveEnrollFrameCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudFaceConfidenceThreshold, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudYaw, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private label8 As System.Windows.Forms.Label
    Private cbIdentificationTemplateSize As System.Windows.Forms.ComboBox
    Private label7 As System.Windows.Forms.Label
    Private cbEnrollTemplateSize As System.Windows.Forms.ComboBox
    Private WithEvents nudMaxRollAngleDeviation As System.Windows.Forms.NumericUpDown
    Private label6 As System.Windows.Forms.Label
    Private WithEvents nudMaxIOD As System.Windows.Forms.NumericUpDown
    Private WithEvents nudMinIOD As System.Windows.Forms.NumericUpDown
    Private WithEvents nudFaceQualityThreshold As System.Windows.Forms.NumericUpDown
    Private label1 As System.Windows.Forms.Label
    Private label5 As System.Windows.Forms.Label
    Private label2 As System.Windows.Forms.Label
    Private label4 As System.Windows.Forms.Label
    Private label3 As System.Windows.Forms.Label
    Private errorProvider As System.Windows.Forms.ErrorProvider
    Private toolTip As System.Windows.Forms.ToolTip
    Private chbFavorLargestFace As System.Windows.Forms.CheckBox
    Private chbUseLivenessCheck As System.Windows.Forms.CheckBox
    Private nudLivenessThreshold As System.Windows.Forms.NumericUpDown
    Private label9 As System.Windows.Forms.Label
    Private nudLiveEnrollFrameCount As System.Windows.Forms.NumericUpDown
    Private label10 As System.Windows.Forms.Label
    Private nudFaceConfidenceThreshold As System.Windows.Forms.NumericUpDown
    Private WithEvents nudYaw As System.Windows.Forms.NumericUpDown
    Private WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents chbDetectAllFeatures As System.Windows.Forms.CheckBox
    Friend WithEvents Label12 As System.Windows.Forms.Label

End Class
End Namespace
