Namespace Voices
	Partial Class EditPhrasesForm
		Inherits System.Windows.Forms.Form

		''' <summary>
		''' Required designer variable.
		''' </summary>
		Private components As System.ComponentModel.IContainer = Nothing
		Private WithEvents lbPhrases As System.Windows.Forms.ListBox
		Private tbPhrase As System.Windows.Forms.TextBox
		Private WithEvents btnAdd As System.Windows.Forms.Button
		Private WithEvents btnChange As System.Windows.Forms.Button
		Private WithEvents btnRemove As System.Windows.Forms.Button
		Private WithEvents btnOk As System.Windows.Forms.Button
		Private btnCancel As System.Windows.Forms.Button

		Protected Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing AndAlso (components IsNot Nothing) Then
				components.Dispose()
			End If
			MyBase.Dispose(disposing)
		End Sub

#Region "Windows Form Designer generated code"

		Private Sub InitializeComponent()
			Me.lbPhrases = New System.Windows.Forms.ListBox
			Me.tbPhrase = New System.Windows.Forms.TextBox
			Me.btnAdd = New System.Windows.Forms.Button
			Me.btnChange = New System.Windows.Forms.Button
			Me.btnRemove = New System.Windows.Forms.Button
			Me.btnOk = New System.Windows.Forms.Button
			Me.btnCancel = New System.Windows.Forms.Button
			Me.SuspendLayout()
			'
			'lbPhrases
			'
			Me.lbPhrases.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			            Or System.Windows.Forms.AnchorStyles.Left) _
			            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.lbPhrases.IntegralHeight = False
			Me.lbPhrases.Location = New System.Drawing.Point(12, 12)
			Me.lbPhrases.Name = "lbPhrases"
			Me.lbPhrases.Size = New System.Drawing.Size(368, 180)
			Me.lbPhrases.TabIndex = 0
			'
			'tbPhrase
			'
			Me.tbPhrase.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
			            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.tbPhrase.Location = New System.Drawing.Point(12, 200)
			Me.tbPhrase.Name = "tbPhrase"
			Me.tbPhrase.Size = New System.Drawing.Size(368, 20)
			Me.tbPhrase.TabIndex = 1
			'
			'btnAdd
			'
			Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
			Me.btnAdd.Location = New System.Drawing.Point(12, 228)
			Me.btnAdd.Name = "btnAdd"
			Me.btnAdd.Size = New System.Drawing.Size(75, 23)
			Me.btnAdd.TabIndex = 2
			Me.btnAdd.Text = "&Add"
			'
			'btnChange
			'
			Me.btnChange.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
			Me.btnChange.Enabled = False
			Me.btnChange.Location = New System.Drawing.Point(93, 228)
			Me.btnChange.Name = "btnChange"
			Me.btnChange.Size = New System.Drawing.Size(75, 23)
			Me.btnChange.TabIndex = 3
			Me.btnChange.Text = "&Change"
			'
			'btnRemove
			'
			Me.btnRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
			Me.btnRemove.Enabled = False
			Me.btnRemove.Location = New System.Drawing.Point(174, 228)
			Me.btnRemove.Name = "btnRemove"
			Me.btnRemove.Size = New System.Drawing.Size(75, 23)
			Me.btnRemove.TabIndex = 4
			Me.btnRemove.Text = "&Remove"
			'
			'btnOk
			'
			Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
			Me.btnOk.Location = New System.Drawing.Point(224, 264)
			Me.btnOk.Name = "btnOk"
			Me.btnOk.Size = New System.Drawing.Size(75, 23)
			Me.btnOk.TabIndex = 5
			Me.btnOk.Text = "OK"
			'
			'btnCancel
			'
			Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
			Me.btnCancel.Location = New System.Drawing.Point(305, 264)
			Me.btnCancel.Name = "btnCancel"
			Me.btnCancel.Size = New System.Drawing.Size(75, 23)
			Me.btnCancel.TabIndex = 6
			Me.btnCancel.Text = "Cancel"
			'
			'EditPhrasesForm
			'
			Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
			Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
			Me.CancelButton = Me.btnCancel
			Me.ClientSize = New System.Drawing.Size(392, 299)
			Me.Controls.Add(Me.lbPhrases)
			Me.Controls.Add(Me.tbPhrase)
			Me.Controls.Add(Me.btnAdd)
			Me.Controls.Add(Me.btnChange)
			Me.Controls.Add(Me.btnRemove)
			Me.Controls.Add(Me.btnOk)
			Me.Controls.Add(Me.btnCancel)
			Me.MaximizeBox = False
			Me.MinimizeBox = False
			Me.Name = "EditPhrasesForm"
			Me.ShowInTaskbar = False
			Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
			Me.Text = "Edit phrases"
			Me.ResumeLayout(False)
			Me.PerformLayout()

		End Sub

#End Region

	End Class
End Namespace
