Namespace Fingers
Partial Class ExtractorParametersPanel
	Inherits System.Windows.Forms.UserControl

	'The Windows Form Designer requires this code:
	''' <summary> 
	''' Required designer variable.
	''' </summary>
	Private components As System.ComponentModel.IContainer = Nothing

	''' <summary> 
	''' Clean up any resources being used.
	''' </summary>
	''' 
	''' <param name="disposing">
	''' true if managed resources should be disposed;
	''' otherwise false.
	''' </param>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso (components IsNot Nothing) Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	''' <summary>
	''' Required method for Designer support - do not modify
	''' the contents of this method with the code editor.
	''' </summary>
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.cbMode = New System.Windows.Forms.ComboBox()
		Me.label1 = New System.Windows.Forms.Label()
		Me.cbReturnedImage = New System.Windows.Forms.ComboBox()
		Me.cbTemplateSize = New System.Windows.Forms.ComboBox()
		Me.vfeReturnedImageLabel = New System.Windows.Forms.Label()
		Me.vfeTemplateSizeLabel = New System.Windows.Forms.Label()
		Me.errorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
		Me.nudMinimalMinutiaCount = New System.Windows.Forms.NumericUpDown()
		Me.chbMinimalMinutiaCount = New System.Windows.Forms.CheckBox()
		Me.vfeQualityThresholdPercentLabel = New System.Windows.Forms.Label()
		Me.nudQualityThreshold = New System.Windows.Forms.NumericUpDown()
		Me.chbUseQuality = New System.Windows.Forms.CheckBox()
		Me.label2 = New System.Windows.Forms.Label()
		Me.cbRidgeCounts = New System.Windows.Forms.ComboBox()
		Me.chbCheckForDuplicates = New System.Windows.Forms.CheckBox()
		CType(Me.errorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.nudMinimalMinutiaCount, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.nudQualityThreshold, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		' 
		' cbMode
		' 
		Me.cbMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cbMode.FormattingEnabled = True
		Me.cbMode.Location = New System.Drawing.Point(137, 3)
		Me.cbMode.Name = "cbMode"
		Me.cbMode.Size = New System.Drawing.Size(147, 21)
		Me.cbMode.TabIndex = 14
		' 
		' label1
		' 
		Me.label1.AutoSize = True
		Me.label1.Location = New System.Drawing.Point(4, 6)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(127, 13)
		Me.label1.TabIndex = 15
		Me.label1.Text = "Template extractor mode:"
		' 
		' cbReturnedImage
		' 
		Me.cbReturnedImage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cbReturnedImage.FormattingEnabled = True
		Me.cbReturnedImage.Location = New System.Drawing.Point(137, 57)
		Me.cbReturnedImage.Name = "cbReturnedImage"
		Me.cbReturnedImage.Size = New System.Drawing.Size(147, 21)
		Me.cbReturnedImage.TabIndex = 20
		' 
		' cbTemplateSize
		' 
		Me.cbTemplateSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cbTemplateSize.FormattingEnabled = True
		Me.cbTemplateSize.Location = New System.Drawing.Point(137, 30)
		Me.cbTemplateSize.Name = "cbTemplateSize"
		Me.cbTemplateSize.Size = New System.Drawing.Size(147, 21)
		Me.cbTemplateSize.TabIndex = 19
		' 
		' vfeReturnedImageLabel
		' 
		Me.vfeReturnedImageLabel.AutoSize = True
		Me.vfeReturnedImageLabel.Location = New System.Drawing.Point(4, 60)
		Me.vfeReturnedImageLabel.Name = "vfeReturnedImageLabel"
		Me.vfeReturnedImageLabel.Size = New System.Drawing.Size(85, 13)
		Me.vfeReturnedImageLabel.TabIndex = 22
		Me.vfeReturnedImageLabel.Text = "Returned &image:"
		' 
		' vfeTemplateSizeLabel
		' 
		Me.vfeTemplateSizeLabel.AutoSize = True
		Me.vfeTemplateSizeLabel.Location = New System.Drawing.Point(4, 33)
		Me.vfeTemplateSizeLabel.Name = "vfeTemplateSizeLabel"
		Me.vfeTemplateSizeLabel.Size = New System.Drawing.Size(75, 13)
		Me.vfeTemplateSizeLabel.TabIndex = 21
		Me.vfeTemplateSizeLabel.Text = "&Template size:"
		' 
		' errorProvider
		' 
		Me.errorProvider.ContainerControl = Me
		' 
		' nudMinimalMinutiaCount
		' 
		Me.nudMinimalMinutiaCount.Location = New System.Drawing.Point(137, 111)
		Me.nudMinimalMinutiaCount.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
		Me.nudMinimalMinutiaCount.Name = "nudMinimalMinutiaCount"
		Me.nudMinimalMinutiaCount.Size = New System.Drawing.Size(58, 20)
		Me.nudMinimalMinutiaCount.TabIndex = 24
		Me.nudMinimalMinutiaCount.Value = New Decimal(New Integer() {10, 0, 0, 0})
		' 
		' chbMinimalMinutiaCount
		' 
		Me.chbMinimalMinutiaCount.AutoSize = True
		Me.chbMinimalMinutiaCount.Checked = True
		Me.chbMinimalMinutiaCount.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chbMinimalMinutiaCount.Location = New System.Drawing.Point(7, 112)
		Me.chbMinimalMinutiaCount.Name = "chbMinimalMinutiaCount"
		Me.chbMinimalMinutiaCount.Size = New System.Drawing.Size(127, 17)
		Me.chbMinimalMinutiaCount.TabIndex = 23
		Me.chbMinimalMinutiaCount.Text = "Mi&nimal minutia count"
		Me.chbMinimalMinutiaCount.UseVisualStyleBackColor = True
		' 
		' vfeQualityThresholdPercentLabel
		' 
		Me.vfeQualityThresholdPercentLabel.AutoSize = True
		Me.vfeQualityThresholdPercentLabel.Location = New System.Drawing.Point(201, 139)
		Me.vfeQualityThresholdPercentLabel.Name = "vfeQualityThresholdPercentLabel"
		Me.vfeQualityThresholdPercentLabel.Size = New System.Drawing.Size(15, 13)
		Me.vfeQualityThresholdPercentLabel.TabIndex = 28
		Me.vfeQualityThresholdPercentLabel.Text = "%"
		' 
		' nudQualityThreshold
		' 
		Me.nudQualityThreshold.Location = New System.Drawing.Point(137, 137)
		Me.nudQualityThreshold.Name = "nudQualityThreshold"
		Me.nudQualityThreshold.Size = New System.Drawing.Size(58, 20)
		Me.nudQualityThreshold.TabIndex = 27
		' 
		' chbUseQuality
		' 
		Me.chbUseQuality.AutoSize = True
		Me.chbUseQuality.Location = New System.Drawing.Point(7, 138)
		Me.chbUseQuality.Name = "chbUseQuality"
		Me.chbUseQuality.Size = New System.Drawing.Size(127, 17)
		Me.chbUseQuality.TabIndex = 25
		Me.chbUseQuality.Text = "Use quality threshold:"
		Me.chbUseQuality.UseVisualStyleBackColor = True
		' 
		' label2
		' 
		Me.label2.AutoSize = True
		Me.label2.Location = New System.Drawing.Point(4, 87)
		Me.label2.Name = "label2"
		Me.label2.Size = New System.Drawing.Size(73, 13)
		Me.label2.TabIndex = 29
		Me.label2.Text = "Ridge counts:"
		' 
		' cbRidgeCounts
		' 
		Me.cbRidgeCounts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cbRidgeCounts.FormattingEnabled = True
		Me.cbRidgeCounts.Location = New System.Drawing.Point(137, 84)
		Me.cbRidgeCounts.Name = "cbRidgeCounts"
		Me.cbRidgeCounts.Size = New System.Drawing.Size(147, 21)
		Me.cbRidgeCounts.TabIndex = 30
		' 
		' chbCheckForDuplicates
		' 
		Me.chbCheckForDuplicates.AutoSize = True
		Me.chbCheckForDuplicates.Location = New System.Drawing.Point(7, 162)
		Me.chbCheckForDuplicates.Name = "chbCheckForDuplicates"
		Me.chbCheckForDuplicates.Size = New System.Drawing.Size(261, 17)
		Me.chbCheckForDuplicates.TabIndex = 31
		Me.chbCheckForDuplicates.Text = "Check for duplicated fingerprints during enrollment"
		Me.chbCheckForDuplicates.UseVisualStyleBackColor = True
		' 
		' ExtractorParametersPanel
		' 
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6F, 13F)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.chbCheckForDuplicates)
		Me.Controls.Add(Me.cbRidgeCounts)
		Me.Controls.Add(Me.label2)
		Me.Controls.Add(Me.vfeQualityThresholdPercentLabel)
		Me.Controls.Add(Me.nudQualityThreshold)
		Me.Controls.Add(Me.chbUseQuality)
		Me.Controls.Add(Me.nudMinimalMinutiaCount)
		Me.Controls.Add(Me.chbMinimalMinutiaCount)
		Me.Controls.Add(Me.vfeReturnedImageLabel)
		Me.Controls.Add(Me.vfeTemplateSizeLabel)
		Me.Controls.Add(Me.cbReturnedImage)
		Me.Controls.Add(Me.cbTemplateSize)
		Me.Controls.Add(Me.label1)
		Me.Controls.Add(Me.cbMode)
		Me.Name = "ExtractorParametersPanel"
		Me.Size = New System.Drawing.Size(297, 192)
		CType(Me.errorProvider, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.nudMinimalMinutiaCount, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.nudQualityThreshold, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Private cbMode As System.Windows.Forms.ComboBox
	Private label1 As System.Windows.Forms.Label
	Private cbReturnedImage As System.Windows.Forms.ComboBox
	Private cbTemplateSize As System.Windows.Forms.ComboBox
	Private vfeReturnedImageLabel As System.Windows.Forms.Label
	Private vfeTemplateSizeLabel As System.Windows.Forms.Label
	Private errorProvider As System.Windows.Forms.ErrorProvider
	Private WithEvents chbMinimalMinutiaCount As System.Windows.Forms.CheckBox
	Private nudMinimalMinutiaCount As System.Windows.Forms.NumericUpDown
	Private vfeQualityThresholdPercentLabel As System.Windows.Forms.Label
	Private WithEvents nudQualityThreshold As System.Windows.Forms.NumericUpDown
	Private WithEvents chbUseQuality As System.Windows.Forms.CheckBox
	Private cbRidgeCounts As System.Windows.Forms.ComboBox
	Private label2 As System.Windows.Forms.Label
	Private chbCheckForDuplicates As System.Windows.Forms.CheckBox
End Class
End Namespace
