Partial Class SettingsForm
	Private components As System.ComponentModel.IContainer = Nothing

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	Private Sub InitializeComponent()
		Me.lbPanels = New System.Windows.Forms.ListBox()
		Me.pnlContainer = New System.Windows.Forms.Panel()
		Me.btnDefault = New System.Windows.Forms.Button()
		Me.btnOk = New System.Windows.Forms.Button()
		Me.btnCancel = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		'
		'lbPanels
		'
		Me.lbPanels.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
		Me.lbPanels.IntegralHeight = False
		Me.lbPanels.Location = New System.Drawing.Point(12, 12)
		Me.lbPanels.Name = "lbPanels"
		Me.lbPanels.Size = New System.Drawing.Size(100, 380)
		Me.lbPanels.TabIndex = 0
		'
		'pnlContainer
		'
		Me.pnlContainer.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.pnlContainer.AutoScroll = True
		Me.pnlContainer.Location = New System.Drawing.Point(118, 12)
		Me.pnlContainer.Name = "pnlContainer"
		Me.pnlContainer.Size = New System.Drawing.Size(350, 380)
		Me.pnlContainer.TabIndex = 1
		'
		'btnDefault
		'
		Me.btnDefault.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
		Me.btnDefault.CausesValidation = False
		Me.btnDefault.Location = New System.Drawing.Point(12, 401)
		Me.btnDefault.Name = "btnDefault"
		Me.btnDefault.Size = New System.Drawing.Size(75, 23)
		Me.btnDefault.TabIndex = 2
		Me.btnDefault.Text = "&Default"
		Me.btnDefault.UseVisualStyleBackColor = True
		'
		'btnOk
		'
		Me.btnOk.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.btnOk.Location = New System.Drawing.Point(312, 401)
		Me.btnOk.Name = "btnOk"
		Me.btnOk.Size = New System.Drawing.Size(75, 23)
		Me.btnOk.TabIndex = 3
		Me.btnOk.Text = "&OK"
		Me.btnOk.UseVisualStyleBackColor = True
		'
		'btnCancel
		'
		Me.btnCancel.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.btnCancel.CausesValidation = False
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.Location = New System.Drawing.Point(393, 401)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(75, 23)
		Me.btnCancel.TabIndex = 4
		Me.btnCancel.Text = "&Cancel"
		Me.btnCancel.UseVisualStyleBackColor = True
		'
		'SettingsForm
		'
		Me.AcceptButton = Me.btnOk
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me.btnCancel
		Me.ClientSize = New System.Drawing.Size(480, 436)
		Me.Controls.Add(Me.lbPanels)
		Me.Controls.Add(Me.pnlContainer)
		Me.Controls.Add(Me.btnDefault)
		Me.Controls.Add(Me.btnOk)
		Me.Controls.Add(Me.btnCancel)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "SettingsForm"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Settings"
		Me.ResumeLayout(False)
	End Sub

	Private WithEvents lbPanels As System.Windows.Forms.ListBox
	Private pnlContainer As System.Windows.Forms.Panel
	Private WithEvents btnDefault As System.Windows.Forms.Button
	Private WithEvents btnOk As System.Windows.Forms.Button
	Private btnCancel As System.Windows.Forms.Button
End Class
