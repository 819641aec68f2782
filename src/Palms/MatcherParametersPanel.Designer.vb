Namespace Palms
Partial Class MatcherParametersPanel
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
        Me.label5 = New System.Windows.Forms.Label()
        Me.label4 = New System.Windows.Forms.Label()
        Me.label3 = New System.Windows.Forms.Label()
        Me.label1 = New System.Windows.Forms.Label()
        Me.cbMinMatchedPalmsCountThreshold = New System.Windows.Forms.ComboBox()
        Me.nudMinMatchedPalmsCount = New System.Windows.Forms.NumericUpDown()
        Me.nudMaxRotation = New System.Windows.Forms.NumericUpDown()
        Me.cbSpeed = New System.Windows.Forms.ComboBox()
        CType(Me.nudMinMatchedPalmsCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMaxRotation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'label5
        '
        Me.label5.AutoSize = True
        Me.label5.Location = New System.Drawing.Point(3, 88)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(177, 13)
        Me.label5.TabIndex = 22
        Me.label5.Text = "Min. matched palms count threshold"
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Location = New System.Drawing.Point(3, 63)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(146, 13)
        Me.label4.TabIndex = 21
        Me.label4.Text = "Minimal matched palms count"
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(3, 32)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(83, 13)
        Me.label3.TabIndex = 20
        Me.label3.Text = "Maximal rotation"
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(3, 5)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(38, 13)
        Me.label1.TabIndex = 19
        Me.label1.Text = "Speed"
        '
        'cbMinMatchedPalmsCountThreshold
        '
        Me.cbMinMatchedPalmsCountThreshold.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbMinMatchedPalmsCountThreshold.FormattingEnabled = True
        Me.cbMinMatchedPalmsCountThreshold.Location = New System.Drawing.Point(185, 80)
        Me.cbMinMatchedPalmsCountThreshold.Name = "cbMinMatchedPalmsCountThreshold"
        Me.cbMinMatchedPalmsCountThreshold.Size = New System.Drawing.Size(89, 21)
        Me.cbMinMatchedPalmsCountThreshold.TabIndex = 18
        '
        'nudMinMatchedPalmsCount
        '
        Me.nudMinMatchedPalmsCount.Location = New System.Drawing.Point(185, 56)
        Me.nudMinMatchedPalmsCount.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.nudMinMatchedPalmsCount.Name = "nudMinMatchedPalmsCount"
        Me.nudMinMatchedPalmsCount.Size = New System.Drawing.Size(89, 20)
        Me.nudMinMatchedPalmsCount.TabIndex = 17
        '
        'nudMaxRotation
        '
        Me.nudMaxRotation.Location = New System.Drawing.Point(185, 30)
        Me.nudMaxRotation.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.nudMaxRotation.Name = "nudMaxRotation"
        Me.nudMaxRotation.Size = New System.Drawing.Size(89, 20)
        Me.nudMaxRotation.TabIndex = 16
        '
        'cbSpeed
        '
        Me.cbSpeed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSpeed.FormattingEnabled = True
        Me.cbSpeed.Location = New System.Drawing.Point(185, 3)
        Me.cbSpeed.Name = "cbSpeed"
        Me.cbSpeed.Size = New System.Drawing.Size(89, 21)
        Me.cbSpeed.TabIndex = 15
        '
        'MatcherParametersPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.label5)
        Me.Controls.Add(Me.label4)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.cbMinMatchedPalmsCountThreshold)
        Me.Controls.Add(Me.nudMinMatchedPalmsCount)
        Me.Controls.Add(Me.nudMaxRotation)
        Me.Controls.Add(Me.cbSpeed)
        Me.Name = "MatcherParametersPanel"
        Me.Size = New System.Drawing.Size(281, 109)
        CType(Me.nudMinMatchedPalmsCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMaxRotation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

	End Sub
	#End Region

    Private label5 As System.Windows.Forms.Label
    Private label4 As System.Windows.Forms.Label
    Private label3 As System.Windows.Forms.Label
    Private label1 As System.Windows.Forms.Label
    Private cbMinMatchedPalmsCountThreshold As System.Windows.Forms.ComboBox
    Private nudMinMatchedPalmsCount As System.Windows.Forms.NumericUpDown
    Private nudMaxRotation As System.Windows.Forms.NumericUpDown
    Private cbSpeed As System.Windows.Forms.ComboBox
End Class
End Namespace
