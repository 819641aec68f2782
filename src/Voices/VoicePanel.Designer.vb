Namespace Voices
Partial Class VoicePanel
	Inherits System.Windows.Forms.UserControl

	'UserControl overrides dispose to clean up the component list.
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
	Private Sub InitializeComponent()
		Me.label1 = New System.Windows.Forms.Label
		Me.label2 = New System.Windows.Forms.Label
		Me.lblPhraseId = New System.Windows.Forms.Label
		Me.lblPhrase = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'label1
		'
		Me.label1.AutoSize = True
		Me.label1.Location = New System.Drawing.Point(13, 13)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(55, 13)
		Me.label1.TabIndex = 0
		Me.label1.Text = "Phrase Id:"
		'
		'label2
		'
		Me.label2.AutoSize = True
		Me.label2.Location = New System.Drawing.Point(25, 36)
		Me.label2.Name = "label2"
		Me.label2.Size = New System.Drawing.Size(43, 13)
		Me.label2.TabIndex = 1
		Me.label2.Text = "Phrase:"
		'
		'lblPhraseId
		'
		Me.lblPhraseId.AutoSize = True
		Me.lblPhraseId.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPhraseId.Location = New System.Drawing.Point(74, 13)
		Me.lblPhraseId.Name = "lblPhraseId"
		Me.lblPhraseId.Size = New System.Drawing.Size(0, 13)
		Me.lblPhraseId.TabIndex = 2
		'
		'lblPhrase
		'
		Me.lblPhrase.AutoSize = True
		Me.lblPhrase.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPhrase.Location = New System.Drawing.Point(74, 36)
		Me.lblPhrase.Name = "lblPhrase"
		Me.lblPhrase.Size = New System.Drawing.Size(0, 13)
		Me.lblPhrase.TabIndex = 3
		'
		'VoicePanel
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.lblPhrase)
		Me.Controls.Add(Me.lblPhraseId)
		Me.Controls.Add(Me.label2)
		Me.Controls.Add(Me.label1)
		Me.Name = "VoicePanel"
		Me.Size = New System.Drawing.Size(358, 195)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Private label1 As System.Windows.Forms.Label
	Private label2 As System.Windows.Forms.Label
	Private lblPhraseId As System.Windows.Forms.Label
	Private lblPhrase As System.Windows.Forms.Label

End Class
End Namespace
