Namespace Fingers
Partial Class MatcherParametersPanel
	''' <summary> 
	''' Required designer variable.
	''' </summary>
	Private components As System.ComponentModel.IContainer = Nothing

	''' <summary> 
	''' Clean up any resources being used.
	''' </summary>
	''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
	Protected Overrides Sub Dispose(disposing As Boolean)
		If disposing AndAlso (components IsNot Nothing) Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	#Region "Component Designer generated code"

	''' <summary> 
	''' Required method for Designer support - do not modify 
	''' the contents of this method with the code editor.
	''' </summary>
	Private Sub InitializeComponent()
		Me.cbSpeed = New System.Windows.Forms.ComboBox()
		Me.cbMode = New System.Windows.Forms.ComboBox()
		Me.nudMaxRotation = New System.Windows.Forms.NumericUpDown()
		Me.nudMinMatchedFingerCount = New System.Windows.Forms.NumericUpDown()
		Me.cbMinMatchedFingerCountThreshold = New System.Windows.Forms.ComboBox()
		Me.label1 = New System.Windows.Forms.Label()
		Me.label2 = New System.Windows.Forms.Label()
		Me.label3 = New System.Windows.Forms.Label()
		Me.label4 = New System.Windows.Forms.Label()
		Me.label5 = New System.Windows.Forms.Label()
		DirectCast(Me.nudMaxRotation, System.ComponentModel.ISupportInitialize).BeginInit()
		DirectCast(Me.nudMinMatchedFingerCount, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		' 
		' cbSpeed
		' 
		Me.cbSpeed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cbSpeed.FormattingEnabled = True
		Me.cbSpeed.Location = New System.Drawing.Point(185, 3)
		Me.cbSpeed.Name = "cbSpeed"
		Me.cbSpeed.Size = New System.Drawing.Size(89, 21)
		Me.cbSpeed.TabIndex = 1
		' 
		' cbMode
		' 
		Me.cbMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cbMode.FormattingEnabled = True
		Me.cbMode.Location = New System.Drawing.Point(185, 30)
		Me.cbMode.Name = "cbMode"
		Me.cbMode.Size = New System.Drawing.Size(89, 21)
		Me.cbMode.TabIndex = 6
		' 
		' nudMaxRotation
		' 
		Me.nudMaxRotation.Location = New System.Drawing.Point(185, 57)
		Me.nudMaxRotation.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
		Me.nudMaxRotation.Name = "nudMaxRotation"
		Me.nudMaxRotation.Size = New System.Drawing.Size(89, 20)
		Me.nudMaxRotation.TabIndex = 7
		' 
		' nudMinMatchedFingerCount
		' 
		Me.nudMinMatchedFingerCount.Location = New System.Drawing.Point(185, 83)
		Me.nudMinMatchedFingerCount.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
		Me.nudMinMatchedFingerCount.Name = "nudMinMatchedPalmsCount"
		Me.nudMinMatchedFingerCount.Size = New System.Drawing.Size(89, 20)
		Me.nudMinMatchedFingerCount.TabIndex = 8
		' 
		' cbMinMatchedFingerCountThreshold
		' 
		Me.cbMinMatchedFingerCountThreshold.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cbMinMatchedFingerCountThreshold.FormattingEnabled = True
		Me.cbMinMatchedFingerCountThreshold.Location = New System.Drawing.Point(185, 107)
		Me.cbMinMatchedFingerCountThreshold.Name = "cbMinMatchedPalmsCountThreshold"
		Me.cbMinMatchedFingerCountThreshold.Size = New System.Drawing.Size(89, 21)
		Me.cbMinMatchedFingerCountThreshold.TabIndex = 9
		' 
		' label1
		' 
		Me.label1.AutoSize = True
		Me.label1.Location = New System.Drawing.Point(3, 5)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(38, 13)
		Me.label1.TabIndex = 10
		Me.label1.Text = "Speed"
		' 
		' label2
		' 
		Me.label2.AutoSize = True
		Me.label2.Location = New System.Drawing.Point(3, 33)
		Me.label2.Name = "label2"
		Me.label2.Size = New System.Drawing.Size(34, 13)
		Me.label2.TabIndex = 11
		Me.label2.Text = "Mode"
		' 
		' label3
		' 
		Me.label3.AutoSize = True
		Me.label3.Location = New System.Drawing.Point(3, 59)
		Me.label3.Name = "label3"
		Me.label3.Size = New System.Drawing.Size(83, 13)
		Me.label3.TabIndex = 12
		Me.label3.Text = "Maximal rotation"
		' 
		' label4
		' 
		Me.label4.AutoSize = True
		Me.label4.Location = New System.Drawing.Point(3, 90)
		Me.label4.Name = "label4"
		Me.label4.Size = New System.Drawing.Size(145, 13)
		Me.label4.TabIndex = 13
		Me.label4.Text = "Minimal matched finger count"
		' 
		' label5
		' 
		Me.label5.AutoSize = True
		Me.label5.Location = New System.Drawing.Point(3, 115)
		Me.label5.Name = "label5"
		Me.label5.Size = New System.Drawing.Size(176, 13)
		Me.label5.TabIndex = 14
		Me.label5.Text = "Min. matched finger count threshold"
		' 
		' MatcherParametersPanel
		' 
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6F, 13F)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.label5)
		Me.Controls.Add(Me.label4)
		Me.Controls.Add(Me.label3)
		Me.Controls.Add(Me.label2)
		Me.Controls.Add(Me.label1)
		Me.Controls.Add(Me.cbMinMatchedFingerCountThreshold)
		Me.Controls.Add(Me.nudMinMatchedFingerCount)
		Me.Controls.Add(Me.nudMaxRotation)
		Me.Controls.Add(Me.cbMode)
		Me.Controls.Add(Me.cbSpeed)
		Me.Name = "MatcherParametersPanel"
		Me.Size = New System.Drawing.Size(286, 138)
		DirectCast(Me.nudMaxRotation, System.ComponentModel.ISupportInitialize).EndInit()
		DirectCast(Me.nudMinMatchedFingerCount, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub

	#End Region
	Private cbSpeed As System.Windows.Forms.ComboBox
	Private cbMode As System.Windows.Forms.ComboBox
	Private nudMaxRotation As System.Windows.Forms.NumericUpDown
	Private nudMinMatchedFingerCount As System.Windows.Forms.NumericUpDown
	Private cbMinMatchedFingerCountThreshold As System.Windows.Forms.ComboBox
	Private label1 As System.Windows.Forms.Label
	Private label2 As System.Windows.Forms.Label
	Private label3 As System.Windows.Forms.Label
	Private label4 As System.Windows.Forms.Label
	Private label5 As System.Windows.Forms.Label
End Class
End Namespace
