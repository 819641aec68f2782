Namespace TenPrintCards
	<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
	Partial Class TenPrintCardForm
		Inherits System.Windows.Forms.Form

		Private components As System.ComponentModel.IContainer

		Protected Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
			MyBase.Dispose(disposing)
		End Sub

		Private Sub InitializeComponent()
			Me.pbCard = New System.Windows.Forms.PictureBox()
			Me.panelButtons = New System.Windows.Forms.FlowLayoutPanel()
			Me.btnCancel = New System.Windows.Forms.Button()
			Me.btnOk = New System.Windows.Forms.Button()
			Me.btnOpen = New System.Windows.Forms.Button()
			Me.openFileDialog = New System.Windows.Forms.OpenFileDialog()
			CType(Me.pbCard, System.ComponentModel.ISupportInitialize).BeginInit()
			Me.panelButtons.SuspendLayout()
			Me.SuspendLayout()
			'
			'pbCard
			'
			Me.pbCard.Dock = System.Windows.Forms.DockStyle.Fill
			Me.pbCard.Name = "pbCard"
			Me.pbCard.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
			'
			'panelButtons
			'
			Me.panelButtons.Controls.Add(Me.btnCancel)
			Me.panelButtons.Controls.Add(Me.btnOk)
			Me.panelButtons.Controls.Add(Me.btnOpen)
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
			Me.btnOk.Enabled = False
			Me.btnOk.Name = "btnOk"
			Me.btnOk.Text = "OK"
			'
			'btnOpen
			'
			Me.btnOpen.AutoSize = True
			Me.btnOpen.Name = "btnOpen"
			Me.btnOpen.Text = "Open card image..."
			'
			'TenPrintCardForm
			'
			Me.CancelButton = Me.btnCancel
			Me.ClientSize = New System.Drawing.Size(484, 517)
			Me.Controls.Add(Me.pbCard)
			Me.Controls.Add(Me.panelButtons)
			Me.MinimizeBox = False
			Me.Name = "TenPrintCardForm"
			Me.ShowInTaskbar = False
			Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
			Me.Text = "Ten print card"
			CType(Me.pbCard, System.ComponentModel.ISupportInitialize).EndInit()
			Me.panelButtons.ResumeLayout(False)
			Me.panelButtons.PerformLayout()
			Me.ResumeLayout(False)
		End Sub

		Private pbCard As System.Windows.Forms.PictureBox
		Private panelButtons As System.Windows.Forms.FlowLayoutPanel
		Private btnCancel As System.Windows.Forms.Button
		Private WithEvents btnOk As System.Windows.Forms.Button
		Private WithEvents btnOpen As System.Windows.Forms.Button
		Private openFileDialog As System.Windows.Forms.OpenFileDialog
	End Class
End Namespace
