Namespace Matching
Partial Class GeneralParametersPanel
	''' <summary> 
	''' Required designer variable.
	''' </summary>
	Private components As System.ComponentModel.IContainer = Nothing

	''' <summary> 
	''' Clean up any resources being used.
	''' </summary>
	''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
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
		Me.label2 = New System.Windows.Forms.Label()
		Me.label1 = New System.Windows.Forms.Label()
		Me.cbFusionType = New System.Windows.Forms.ComboBox()
		Me.cbMatchingThreshold = New System.Windows.Forms.ComboBox()
		Me.SuspendLayout()
		'
		'label2
		'
		Me.label2.AutoSize = True
		Me.label2.Location = New System.Drawing.Point(3, 33)
		Me.label2.Name = "label2"
		Me.label2.Size = New System.Drawing.Size(67, 13)
		Me.label2.TabIndex = 13
		Me.label2.Text = "Fusion mode"
		'
		'label1
		'
		Me.label1.AutoSize = True
		Me.label1.Location = New System.Drawing.Point(3, 6)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(97, 13)
		Me.label1.TabIndex = 12
		Me.label1.Text = "Matching threshold"
		'
		'cbFusionType
		'
		Me.cbFusionType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cbFusionType.FormattingEnabled = True
		Me.cbFusionType.Location = New System.Drawing.Point(119, 30)
		Me.cbFusionType.Name = "cbFusionType"
		Me.cbFusionType.Size = New System.Drawing.Size(99, 21)
		Me.cbFusionType.TabIndex = 11
		'
		'cbMatchingThreshold
		'
		Me.cbMatchingThreshold.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cbMatchingThreshold.FormattingEnabled = True
		Me.cbMatchingThreshold.Location = New System.Drawing.Point(119, 3)
		Me.cbMatchingThreshold.Name = "cbMatchingThreshold"
		Me.cbMatchingThreshold.Size = New System.Drawing.Size(99, 21)
		Me.cbMatchingThreshold.TabIndex = 10
		'
		'GeneralParametersPanel
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.label2)
		Me.Controls.Add(Me.label1)
		Me.Controls.Add(Me.cbFusionType)
		Me.Controls.Add(Me.cbMatchingThreshold)
		Me.Name = "GeneralParametersPanel"
		Me.Size = New System.Drawing.Size(233, 67)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

	#End Region

	Private label2 As System.Windows.Forms.Label
	Private label1 As System.Windows.Forms.Label
	Private cbFusionType As System.Windows.Forms.ComboBox
	Private cbMatchingThreshold As System.Windows.Forms.ComboBox
End Class
End Namespace
