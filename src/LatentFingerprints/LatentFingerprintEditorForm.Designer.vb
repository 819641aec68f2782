Namespace LatentFingerprints
	<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
	Partial Class LatentFingerprintEditorForm
		Inherits System.Windows.Forms.Form

		Private components As System.ComponentModel.IContainer

		Protected Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
			MyBase.Dispose(disposing)
		End Sub

		Private Sub InitializeComponent()
			Me.nfView = New Neurotec.Biometrics.Gui.NFView()
			Me.panelButtons = New System.Windows.Forms.FlowLayoutPanel()
			Me.btnCancel = New System.Windows.Forms.Button()
			Me.btnOk = New System.Windows.Forms.Button()
			Me.btnExtract = New System.Windows.Forms.Button()
			Me.btnStretch = New System.Windows.Forms.Button()
			Me.btnRotate = New System.Windows.Forms.Button()
			Me.panelButtons.SuspendLayout()
			Me.SuspendLayout()
			'
			'nfView
			'
			Me.nfView.AutoScroll = True
			Me.nfView.Dock = System.Windows.Forms.DockStyle.Fill
			Me.nfView.Name = "nfView"
			'
			'panelButtons
			'
			Me.panelButtons.Controls.Add(Me.btnCancel)
			Me.panelButtons.Controls.Add(Me.btnOk)
			Me.panelButtons.Controls.Add(Me.btnExtract)
			Me.panelButtons.Controls.Add(Me.btnStretch)
			Me.panelButtons.Controls.Add(Me.btnRotate)
			Me.panelButtons.Dock = System.Windows.Forms.DockStyle.Bottom
			Me.panelButtons.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
			Me.panelButtons.Name = "panelButtons"
			Me.panelButtons.Size = New System.Drawing.Size(484, 33)
			'
			'btnCancel
			'
			Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
			Me.btnCancel.Name = "btnCancel"
			Me.btnCancel.Text = "Cancel"
			'
			'btnOk
			'
			Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
			Me.btnOk.Name = "btnOk"
			Me.btnOk.Text = "OK"
			'
			'btnExtract
			'
			Me.btnExtract.AutoSize = True
			Me.btnExtract.Name = "btnExtract"
			Me.btnExtract.Text = "Extract template"
			'
			'btnStretch
			'
			Me.btnStretch.AutoSize = True
			Me.btnStretch.Name = "btnStretch"
			Me.btnStretch.Text = "Stretch contrast"
			'
			'btnRotate
			'
			Me.btnRotate.AutoSize = True
			Me.btnRotate.Name = "btnRotate"
			Me.btnRotate.Text = "Rotate 90°"
			'
			'LatentFingerprintEditorForm
			'
			Me.AcceptButton = Me.btnOk
			Me.CancelButton = Me.btnCancel
			Me.ClientSize = New System.Drawing.Size(484, 461)
			Me.Controls.Add(Me.nfView)
			Me.Controls.Add(Me.panelButtons)
			Me.MinimizeBox = False
			Me.Name = "LatentFingerprintEditorForm"
			Me.ShowInTaskbar = False
			Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
			Me.Text = "Latent fingerprint editor"
			Me.panelButtons.ResumeLayout(False)
			Me.panelButtons.PerformLayout()
			Me.ResumeLayout(False)
		End Sub

		Private nfView As Neurotec.Biometrics.Gui.NFView
		Private panelButtons As System.Windows.Forms.FlowLayoutPanel
		Private btnCancel As System.Windows.Forms.Button
		Private btnOk As System.Windows.Forms.Button
		Private WithEvents btnExtract As System.Windows.Forms.Button
		Private WithEvents btnStretch As System.Windows.Forms.Button
		Private WithEvents btnRotate As System.Windows.Forms.Button
	End Class
End Namespace
