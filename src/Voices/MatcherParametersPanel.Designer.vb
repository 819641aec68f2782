Namespace Voices
Partial Class MatcherParametersPanel
	Private components As System.ComponentModel.IContainer = Nothing

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	Private Sub InitializeComponent()
		Me.chbUniquePhrasesOnly = New System.Windows.Forms.CheckBox()
		Me.SuspendLayout()
		'
		'chbUniquePhrasesOnly
		'
		Me.chbUniquePhrasesOnly.AutoSize = True
		Me.chbUniquePhrasesOnly.Location = New System.Drawing.Point(7, 6)
		Me.chbUniquePhrasesOnly.Name = "chbUniquePhrasesOnly"
		Me.chbUniquePhrasesOnly.Size = New System.Drawing.Size(124, 17)
		Me.chbUniquePhrasesOnly.TabIndex = 0
		Me.chbUniquePhrasesOnly.Text = "&Unique phrases only"
		Me.chbUniquePhrasesOnly.UseVisualStyleBackColor = True
		'
		'MatcherParametersPanel
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.chbUniquePhrasesOnly)
		Me.Name = "MatcherParametersPanel"
		Me.Size = New System.Drawing.Size(201, 32)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub

	Private chbUniquePhrasesOnly As System.Windows.Forms.CheckBox
End Class
End Namespace
