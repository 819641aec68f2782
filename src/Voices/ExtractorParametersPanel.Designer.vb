Namespace Voices
Partial Class ExtractorParametersPanel
	Private components As System.ComponentModel.IContainer = Nothing

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	Private Sub InitializeComponent()
		Me.lblMaxPhraseDuration = New System.Windows.Forms.Label()
		Me.nudMaxPhraseDuration = New System.Windows.Forms.NumericUpDown()
		Me.lblMaxPauseDuration = New System.Windows.Forms.Label()
		Me.nudMaxPauseDuration = New System.Windows.Forms.NumericUpDown()
		Me.chbUseSpeakerDetection = New System.Windows.Forms.CheckBox()
		CType(Me.nudMaxPhraseDuration, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.nudMaxPauseDuration, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'lblMaxPhraseDuration
		'
		Me.lblMaxPhraseDuration.AutoSize = True
		Me.lblMaxPhraseDuration.Location = New System.Drawing.Point(4, 6)
		Me.lblMaxPhraseDuration.Name = "lblMaxPhraseDuration"
		Me.lblMaxPhraseDuration.Size = New System.Drawing.Size(151, 13)
		Me.lblMaxPhraseDuration.TabIndex = 0
		Me.lblMaxPhraseDuration.Text = "Maximal &phrase duration (ms):"
		'
		'nudMaxPhraseDuration
		'
		Me.nudMaxPhraseDuration.Increment = New Decimal(New Integer() {100, 0, 0, 0})
		Me.nudMaxPhraseDuration.Location = New System.Drawing.Point(170, 4)
		Me.nudMaxPhraseDuration.Maximum = New Decimal(New Integer() {600000, 0, 0, 0})
		Me.nudMaxPhraseDuration.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
		Me.nudMaxPhraseDuration.Name = "nudMaxPhraseDuration"
		Me.nudMaxPhraseDuration.Size = New System.Drawing.Size(80, 20)
		Me.nudMaxPhraseDuration.TabIndex = 1
		'
		'lblMaxPauseDuration
		'
		Me.lblMaxPauseDuration.AutoSize = True
		Me.lblMaxPauseDuration.Location = New System.Drawing.Point(4, 32)
		Me.lblMaxPauseDuration.Name = "lblMaxPauseDuration"
		Me.lblMaxPauseDuration.Size = New System.Drawing.Size(148, 13)
		Me.lblMaxPauseDuration.TabIndex = 2
		Me.lblMaxPauseDuration.Text = "Maximal p&ause duration (ms):"
		'
		'nudMaxPauseDuration
		'
		Me.nudMaxPauseDuration.Increment = New Decimal(New Integer() {100, 0, 0, 0})
		Me.nudMaxPauseDuration.Location = New System.Drawing.Point(170, 30)
		Me.nudMaxPauseDuration.Maximum = New Decimal(New Integer() {600000, 0, 0, 0})
		Me.nudMaxPauseDuration.Name = "nudMaxPauseDuration"
		Me.nudMaxPauseDuration.Size = New System.Drawing.Size(80, 20)
		Me.nudMaxPauseDuration.TabIndex = 3
		'
		'chbUseSpeakerDetection
		'
		Me.chbUseSpeakerDetection.AutoSize = True
		Me.chbUseSpeakerDetection.Location = New System.Drawing.Point(7, 57)
		Me.chbUseSpeakerDetection.Name = "chbUseSpeakerDetection"
		Me.chbUseSpeakerDetection.Size = New System.Drawing.Size(135, 17)
		Me.chbUseSpeakerDetection.TabIndex = 4
		Me.chbUseSpeakerDetection.Text = "Use &speaker detection"
		Me.chbUseSpeakerDetection.UseVisualStyleBackColor = True
		'
		'ExtractorParametersPanel
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.lblMaxPhraseDuration)
		Me.Controls.Add(Me.nudMaxPhraseDuration)
		Me.Controls.Add(Me.lblMaxPauseDuration)
		Me.Controls.Add(Me.nudMaxPauseDuration)
		Me.Controls.Add(Me.chbUseSpeakerDetection)
		Me.Name = "ExtractorParametersPanel"
		Me.Size = New System.Drawing.Size(260, 82)
		CType(Me.nudMaxPhraseDuration, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.nudMaxPauseDuration, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub

	Private lblMaxPhraseDuration As System.Windows.Forms.Label
	Private nudMaxPhraseDuration As System.Windows.Forms.NumericUpDown
	Private lblMaxPauseDuration As System.Windows.Forms.Label
	Private nudMaxPauseDuration As System.Windows.Forms.NumericUpDown
	Private chbUseSpeakerDetection As System.Windows.Forms.CheckBox
End Class
End Namespace
