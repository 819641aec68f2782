Namespace Palms
Partial Class ExtractorParametersPanel
	''' <summary> 
	''' Required designer variable.
	''' </summary>
	Private components As System.ComponentModel.IContainer = Nothing

	''' <summary> 
	''' Clean up any resources being used.
	''' </summary>
	Protected Overrides Sub Dispose(disposing As Boolean)
		If disposing AndAlso (Not components Is Nothing) Then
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
        Me.cbRidgeCounts = New System.Windows.Forms.ComboBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.nudMinimalMinutiaCount = New System.Windows.Forms.NumericUpDown()
        Me.chbMinimalMinutiaCount = New System.Windows.Forms.CheckBox()
        Me.vfeReturnedImageLabel = New System.Windows.Forms.Label()
        Me.cbReturnedImage = New System.Windows.Forms.ComboBox()
        CType(Me.nudMinimalMinutiaCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cbRidgeCounts
        '
        Me.cbRidgeCounts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbRidgeCounts.FormattingEnabled = True
        Me.cbRidgeCounts.Location = New System.Drawing.Point(137, 30)
        Me.cbRidgeCounts.Name = "cbRidgeCounts"
        Me.cbRidgeCounts.Size = New System.Drawing.Size(147, 21)
        Me.cbRidgeCounts.TabIndex = 39
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(4, 33)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(73, 13)
        Me.label2.TabIndex = 38
        Me.label2.Text = "Ridge counts:"
        '
        'nudMinimalMinutiaCount
        '
        Me.nudMinimalMinutiaCount.Location = New System.Drawing.Point(137, 57)
        Me.nudMinimalMinutiaCount.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.nudMinimalMinutiaCount.Name = "nudMinimalMinutiaCount"
        Me.nudMinimalMinutiaCount.Size = New System.Drawing.Size(58, 20)
        Me.nudMinimalMinutiaCount.TabIndex = 34
        Me.nudMinimalMinutiaCount.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'chbMinimalMinutiaCount
        '
        Me.chbMinimalMinutiaCount.AutoSize = True
        Me.chbMinimalMinutiaCount.Checked = True
        Me.chbMinimalMinutiaCount.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbMinimalMinutiaCount.Location = New System.Drawing.Point(7, 58)
        Me.chbMinimalMinutiaCount.Name = "chbMinimalMinutiaCount"
        Me.chbMinimalMinutiaCount.Size = New System.Drawing.Size(127, 17)
        Me.chbMinimalMinutiaCount.TabIndex = 33
        Me.chbMinimalMinutiaCount.Text = "Mi&nimal minutia count"
        Me.chbMinimalMinutiaCount.UseVisualStyleBackColor = True
        '
        'vfeReturnedImageLabel
        '
        Me.vfeReturnedImageLabel.AutoSize = True
        Me.vfeReturnedImageLabel.Location = New System.Drawing.Point(4, 6)
        Me.vfeReturnedImageLabel.Name = "vfeReturnedImageLabel"
        Me.vfeReturnedImageLabel.Size = New System.Drawing.Size(85, 13)
        Me.vfeReturnedImageLabel.TabIndex = 32
        Me.vfeReturnedImageLabel.Text = "Returned &image:"
        '
        'cbReturnedImage
        '
        Me.cbReturnedImage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbReturnedImage.FormattingEnabled = True
        Me.cbReturnedImage.Location = New System.Drawing.Point(137, 3)
        Me.cbReturnedImage.Name = "cbReturnedImage"
        Me.cbReturnedImage.Size = New System.Drawing.Size(147, 21)
        Me.cbReturnedImage.TabIndex = 31
        '
        'ExtractorParametersPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cbRidgeCounts)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.nudMinimalMinutiaCount)
        Me.Controls.Add(Me.chbMinimalMinutiaCount)
        Me.Controls.Add(Me.vfeReturnedImageLabel)
        Me.Controls.Add(Me.cbReturnedImage)
        Me.Name = "ExtractorParametersPanel"
        Me.Size = New System.Drawing.Size(297, 87)
        CType(Me.nudMinimalMinutiaCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

	End Sub
	#End Region

    Private cbRidgeCounts As System.Windows.Forms.ComboBox
    Private label2 As System.Windows.Forms.Label
    Private nudMinimalMinutiaCount As System.Windows.Forms.NumericUpDown
    Private WithEvents chbMinimalMinutiaCount As System.Windows.Forms.CheckBox
    Private vfeReturnedImageLabel As System.Windows.Forms.Label
    Private cbReturnedImage As System.Windows.Forms.ComboBox
End Class
End Namespace
